' Runs the last wizard step: it takes a data source's name, author, date and description, checks
' the name, and saves the data source to an XML file under the project's DataEntry folder. All
' state sits on the shared Program.ConnectionBuilderInstance. Load fills the fields from
' ExistingDataSource when editing, and LoadProperties restores the solution settings either from
' that object or from its saved XML. Finish copies the fields onto DataSource before saving.
' Previous hides this form and shows the child data source step, while Finish and a confirmed
' Cancel close the connection builder.
Imports System.IO
Imports System.Xml

Public Class FinishForm

#Region "Class Variables"

    Dim ProjectName As String = Program.ProjectName

#End Region

#Region "Screen Handling"

    Private Sub bntFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bntFinish.Click

        Dim FileName As String
        Dim ConStrng As String
        Dim OConStrng As String

        Dim value As Char = """"c
        Try
            ' The name only has to be non-empty and free of spaces; other whitespace such as tabs
            ' passes both checks.
            If txtName.Text = String.Empty Then
                MessageBox.Show("Data source name required")
                txtName.Focus()
                Exit Sub
            End If

            If txtName.Text.Contains(" ") Then
                MessageBox.Show("Data source name cannot contains spaces")
                txtName.Focus()
                Exit Sub
            End If

            ' The early exits above and below are inside the Try, so the Finally block always
            ' restores the cursor.
            Cursor = Cursors.WaitCursor
            Program.ConnectionBuilderInstance.DataSource.Name = txtName.Text
            Program.ConnectionBuilderInstance.DataSource.ProjectName = Program.ProjectName
            Program.ConnectionBuilderInstance.DataSource.Author = txtAuthor.Text
            ' CDate parses using the current culture and throws on unparseable text, which the
            ' Catch reports; the properties assigned above stay set on DataSource and nothing is
            ' saved.
            Program.ConnectionBuilderInstance.DataSource.DateCreated = CDate(txtDate.Text)
            Program.ConnectionBuilderInstance.DataSource.Description = txtDescription.Text

            ' For a project directory of C:\P and the name Orders, this gives
            ' C:\P\DataEntry\Orders.xml.
            FileName = UtilityManager.GetProjectDirectory(ProjectName) & _
                        "\DataEntry\" & Program.ConnectionBuilderInstance.DataSource.Name & ".xml"

            ' The duplicate-file check runs for a new data source, and for an edit of an existing
            ' one only when its name is changed.
            If Program.ConnectionBuilderInstance.ExistingDataSource Is Nothing Then
                ' A new data source gets an empty SolutionClassManager when none was assigned, so
                ' Solution is never Nothing when saved.
                If Program.ConnectionBuilderInstance.DataSource.Solution Is Nothing Then
                    Program.ConnectionBuilderInstance.DataSource.Solution = New SolutionClassManager
                End If

                If File.Exists(FileName) Then
                    MessageBox.Show("Data source already exists")
                    txtName.Focus()
                    Exit Sub
                End If
            ElseIf Not String.Equals(Program.ConnectionBuilderInstance.ExistingDataSource.Name, txtName.Text, StringComparison.OrdinalIgnoreCase) AndAlso File.Exists(FileName) Then
                MessageBox.Show("Data source already exists")
                txtName.Focus()
                Exit Sub
            End If

            ' Both strings are written back without quotes before saving, so Provider="X" is
            ' stored as Provider=X.
            ConStrng = Program.ConnectionBuilderInstance.DataSource.DLClass.Connection.ConnectionString.Replace(value, "")
            OConStrng = Program.ConnectionBuilderInstance.DataSource.DLClass.Connection.OledbConnectionString.Replace(value, "")

            Program.ConnectionBuilderInstance.DataSource.DLClass.Connection.OledbConnectionString = OConStrng
            Program.ConnectionBuilderInstance.DataSource.DLClass.Connection.ConnectionString = ConStrng
            ' Stored procedure generation below receives the same path, so it only runs after this
            ' save has succeeded.
            UtilityManager.SaveDataEntryDataSource(FileName)

            ' Stored procedures are generated only for the SQL Server provider, and only when the
            ' checkbox on the command builder form is ticked.
            If Program.ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider = EnumerationManager.ProviderType.SQLServer Then
                If Program.CommandBuilderInstance.chkSP.Checked Then
                    UtilityManager.GenerateStoredProcedures(FileName)
                End If
            End If

            ' Reached only when nothing above threw; after an exception the wizard stays open for
            ' another try.
            Program.ConnectionBuilderInstance.Close()
        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        ' Answering No leaves the wizard open and unchanged.
        If MessageBox.Show("Are you sure you want to cancel?", "Cancel", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            Program.ConnectionBuilderInstance.Close()
        End If
    End Sub

    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click

        Try
            ' Hiding rather than closing keeps this form's entries for a return visit; if there is
            ' no child step form, the form is simply hidden.
            Me.Hide()
            If Program.ChildDataSourceInstance Is Nothing = False Then
                Program.ChildDataSourceInstance.Show()
                Program.ChildDataSourceInstance.BringToFront()
            End If
        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub FinishForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            If Program.ConnectionBuilderInstance.ExistingDataSource Is Nothing = False Then
                LoadProperties()
            Else
                txtDate.Text = Date.Today
            End If
        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        End Try
    End Sub

    ''' <summary>
    ''' Restores the solution settings for an edited data source, either from the in-memory object
    ''' or, failing that, from its saved XML file.
    ''' </summary>
    Private Sub LoadProperties()

        Dim DSFileName As String
        Dim XmlDoc As XmlDocument

        If Program.ConnectionBuilderInstance.ExistingDataSource Is Nothing = False Then
            txtName.Text = Program.ConnectionBuilderInstance.ExistingDataSource.Name
            txtAuthor.Text = Program.ConnectionBuilderInstance.ExistingDataSource.Author
            txtDate.Text = Program.ConnectionBuilderInstance.ExistingDataSource.DateCreated
            txtDescription.Text = Program.ConnectionBuilderInstance.ExistingDataSource.Description

            If Program.ConnectionBuilderInstance.ExistingDataSource.Solution Is Nothing = False Then
                Program.ConnectionBuilderInstance.DataSource.Solution = Program.ConnectionBuilderInstance.ExistingDataSource.Solution
            Else

                XmlDoc = New XmlDocument
                ' With no resolver, external DTDs and entities referenced by the file are not
                ' fetched while loading.
                XmlDoc.XmlResolver = Nothing
                DSFileName = UtilityManager.GetProjectDirectory(ProjectName) & "\DataEntry\" & Program.ConnectionBuilderInstance.ExistingDataSource.Name & ".xml"

                Program.ConnectionBuilderInstance.DataSource.Solution = New SolutionClassManager

                ' A missing or malformed file throws here, and the Load handler catches and shows
                ' the error.
                XmlDoc.Load(DSFileName)

                ' Without a Solution element, the empty SolutionClassManager created above is
                ' kept.
                If XmlDoc.DocumentElement.SelectSingleNode("Solution") Is Nothing = False Then

                    If XmlDoc.DocumentElement.SelectSingleNode("Solution/@Name") Is Nothing = False Then
                        Program.ConnectionBuilderInstance.DataSource.Solution.Name = XmlDoc.DocumentElement.SelectSingleNode("Solution/@Name").Value
                    End If

                    If XmlDoc.DocumentElement.SelectSingleNode("Solution/@Language") Is Nothing = False Then
                        Program.ConnectionBuilderInstance.DataSource.Solution.Language = XmlDoc.DocumentElement.SelectSingleNode("Solution/@Language").Value
                    End If

                    ' Only the element's presence is checked; if it lacks a Name or Type
                    ' attribute, .Value is read on Nothing and throws, which the Load handler
                    ' catches.
                    If XmlDoc.DocumentElement.SelectSingleNode("Solution/BLProject") Is Nothing = False Then
                        Program.ConnectionBuilderInstance.DataSource.Solution.BLProject.Name = XmlDoc.DocumentElement.SelectSingleNode("Solution/BLProject/@Name").Value
                        Program.ConnectionBuilderInstance.DataSource.Solution.BLProject.Type = XmlDoc.DocumentElement.SelectSingleNode("Solution/BLProject/@Type").Value
                    End If

                    If XmlDoc.DocumentElement.SelectSingleNode("Solution/DLProject") Is Nothing = False Then
                        Program.ConnectionBuilderInstance.DataSource.Solution.DLProject.Name = XmlDoc.DocumentElement.SelectSingleNode("Solution/DLProject/@Name").Value
                        Program.ConnectionBuilderInstance.DataSource.Solution.DLProject.Type = XmlDoc.DocumentElement.SelectSingleNode("Solution/DLProject/@Type").Value
                    End If

                    If XmlDoc.DocumentElement.SelectSingleNode("Solution/WinProject") Is Nothing = False Then
                        Program.ConnectionBuilderInstance.DataSource.Solution.WinProject.Name = XmlDoc.DocumentElement.SelectSingleNode("Solution/WinProject/@Name").Value
                        Program.ConnectionBuilderInstance.DataSource.Solution.WinProject.Type = XmlDoc.DocumentElement.SelectSingleNode("Solution/WinProject/@Type").Value
                    End If

                    If XmlDoc.DocumentElement.SelectSingleNode("Solution/WebProject") Is Nothing = False Then
                        Program.ConnectionBuilderInstance.DataSource.Solution.WebProject.Name = XmlDoc.DocumentElement.SelectSingleNode("Solution/WebProject/@Name").Value
                        Program.ConnectionBuilderInstance.DataSource.Solution.WebProject.Type = XmlDoc.DocumentElement.SelectSingleNode("Solution/WebProject/@Type").Value
                    End If
                End If
            End If

        End If
    End Sub


#End Region
End Class

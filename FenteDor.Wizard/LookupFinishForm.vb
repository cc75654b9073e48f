' Collects the final details of a lookup or login data source definition: name, class name,
' namespace, author, date and description. The form then saves the definition as an XML file under
' the project directory and closes the wizard. Every handler reads and writes the shared builder
' state on Program.ConnectionBuilderInstance, which holds the source type, the Lookup and Login
' objects being built, and any existing definition being edited. When an existing definition is
' present, Load fills the fields from it. Finish first runs ValidateForm, copies the fields onto
' the Lookup or Login object, and then writes the file.
Imports System.Xml
Imports FenteDor.CodeGenerator
Imports System.IO


Public Class LookupFinishForm
    ''' <summary>
    ''' Captured once when the form is created, and used to build every file path in this form, so
    ''' all paths point to the project that was current at that moment.
    ''' </summary>
    Private ProjectName As String = Program.ProjectName

#Region "Methods"

#Region "Events"
    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        Try

            ' The wait cursor is restored in the Finally block, so it is reset even if showing the
            ' previous form throws.
            Cursor = Cursors.WaitCursor

            Me.Hide()

            ' A lookup source goes back to the lookup builder, a login source to the roles
            ' builder.
            If Program.ConnectionBuilderInstance.DSourceType = EnumerationManager.DataSourceType.Lookup AndAlso Program.LookupBuilderInstance IsNot Nothing Then

                Program.LookupBuilderInstance.Show()
                Program.LookupBuilderInstance.BringToFront()
            ElseIf Program.RolesBuilderInstance IsNot Nothing Then

                Program.RolesBuilderInstance.Show()
                Program.RolesBuilderInstance.BringToFront()
            End If

        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Asks for confirmation and closes the shared connection builder only on Yes, the same call
    ''' Finish makes after a successful save; on No nothing changes.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        If MessageBox.Show("Are you sure you want to cancel?", "Cancel", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

            Program.ConnectionBuilderInstance.Close()
        End If
    End Sub

    ''' <summary>
    ''' Does nothing unless ValidateForm passes. The field values are written onto the shared Lookup
    ''' or Login object before the save call, because the save methods receive only the target path.
    ''' </summary>
    Private Sub bntFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bntFinish.Click

        Try

            If ValidateForm() Then

                Cursor = Cursors.WaitCursor

                Select Case Program.ConnectionBuilderInstance.DSourceType

                    Case EnumerationManager.DataSourceType.Lookup

                        ' If CDate below throws on an unparsable date, the assignments made up to
                        ' that point stay on the Lookup object, no file is written, the exception
                        ' is shown and the form stays open.
                        Program.ConnectionBuilderInstance.Lookup.Name = Me.txtName.Text
                        Program.ConnectionBuilderInstance.Lookup.ProjectName = Program.ProjectName

                        Program.ConnectionBuilderInstance.Lookup.LPClass.ClassName = Me.txtClassName.Text

                        ' An empty namespace box leaves whatever namespace the class already had.
                        ' For example, clearing the box while editing keeps the earlier namespace
                        ' rather than blanking it.
                        If Me.txtNamespace.Text <> String.Empty Then
                            Program.ConnectionBuilderInstance.Lookup.LPClass.LPNamespace = Me.txtNamespace.Text
                        End If

                        ' Makes sure a Solution object exists, so code that later reads
                        ' Lookup.Solution finds an object even for a new definition.
                        If Program.ConnectionBuilderInstance.Lookup.Solution Is Nothing Then
                            Program.ConnectionBuilderInstance.Lookup.Solution = New SolutionClassManager
                        End If

                        Program.ConnectionBuilderInstance.Lookup.Author = Me.txtAuthor.Text
                        ' CDate parses with the current culture, which matches the
                        ' CStr(Date.Today) default written in Load. A hand-edited date in another
                        ' format can fail here.
                        Program.ConnectionBuilderInstance.Lookup.DateCreated = CDate(Me.txtDate.Text)
                        Program.ConnectionBuilderInstance.Lookup.Description = Me.txtDescription.Text

                        ' For example, a project directory of C:\Proj and the name Countries give
                        ' C:\Proj\Lookup\Countries.xml. This is the same path ValidateForm checked
                        ' and LoadProperties reads.
                        Dim fileName As String = UtilityManager.GetProjectDirectory(ProjectName) & "\Lookup\" & Program.ConnectionBuilderInstance.Lookup.Name & ".xml"

                        UtilityManager.SaveLookupDatasource(fileName)

                    ' Mirrors the Lookup branch, but sets the class's LoginNamespace and saves
                    ' under the Login subfolder.
                    Case EnumerationManager.DataSourceType.Login
                        Program.ConnectionBuilderInstance.Login.Name = Me.txtName.Text
                        Program.ConnectionBuilderInstance.Login.ProjectName = Program.ProjectName

                        Program.ConnectionBuilderInstance.Login.DLClass.ClassName = Me.txtClassName.Text

                        If Me.txtNamespace.Text <> String.Empty Then
                            Program.ConnectionBuilderInstance.Login.DLClass.LoginNamespace = Me.txtNamespace.Text
                        End If

                        If Program.ConnectionBuilderInstance.Login.Solution Is Nothing Then
                            Program.ConnectionBuilderInstance.Login.Solution = New SolutionClassManager
                        End If

                        Program.ConnectionBuilderInstance.Login.Author = Me.txtAuthor.Text
                        Program.ConnectionBuilderInstance.Login.DateCreated = CDate(Me.txtDate.Text)
                        Program.ConnectionBuilderInstance.Login.Description = Me.txtDescription.Text

                        Dim fileName As String = UtilityManager.GetProjectDirectory(ProjectName) & "\Login\" & Program.ConnectionBuilderInstance.Login.Name & ".xml"

                        UtilityManager.SaveLoginDataSource(fileName)

                End Select

                ' Reached only after the Select has run. If the source type matches neither case,
                ' nothing is saved but the builder is still closed.
                Program.ConnectionBuilderInstance.Close()

            End If

        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        Finally
            Cursor = Cursors.Default
        End Try
        
    End Sub

    ''' <summary>
    ''' Chooses between edit mode and new mode. If either existing definition is set, the fields
    ''' come from it; otherwise only the date is given a default, today's date.
    ''' </summary>
    Private Sub LookupFinishForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            ' Or, not OrElse, so both properties are read; the result is the same either way.
            If (Program.ConnectionBuilderInstance.ExistingLookupDataSource IsNot Nothing) _
                Or Program.ConnectionBuilderInstance.ExistingLoginDataSource IsNot Nothing Then

                LoadProperties()

            Else

                Me.txtDate.Text = CStr(Date.Today)
            End If

        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        End Try
    End Sub


    ''' <summary>
    ''' Returns False at the first failed rule, after showing a message and focusing the offending
    ''' box. The order is: class name present, class name without spaces, data source name present,
    ''' data source name without spaces, then the duplicate-file check. Only the space character is
    ''' tested, so tabs or other characters pass.
    ''' </summary>
    Private Function ValidateForm() As Boolean

        If Me.txtClassName.Text = String.Empty Then
            MessageBox.Show("Class name required")
            Me.txtClassName.Focus()
            Return False
        End If

        If Me.txtClassName.Text.Contains(" ") Then
            MessageBox.Show("Class name cannot contains spaces")
            Me.txtClassName.Focus()
            Return False
        End If

        If Me.txtName.Text = String.Empty Then
            MessageBox.Show("Data source name required")
            Me.txtName.Focus()
            Return False
        End If

        If Me.txtName.Text.Contains(" ") Then
            MessageBox.Show("Data source name cannot contains spaces")
            Me.txtName.Focus()
            Return False
        End If

        ' The path is built from the name as typed, not the saved name, so it points to the file
        ' that Finish would write.
        Dim fileName As String = String.Empty

        Select Case Program.ConnectionBuilderInstance.DSourceType
            Case EnumerationManager.DataSourceType.Login
                fileName = UtilityManager.GetProjectDirectory(ProjectName) & "\Login\" & Me.txtName.Text & ".xml"
            Case EnumerationManager.DataSourceType.Lookup
                fileName = UtilityManager.GetProjectDirectory(ProjectName) & "\Lookup\" & Me.txtName.Text & ".xml"
        End Select

        ' The duplicate-file check runs for new definitions, and for an edit only when its name is
        ' changed, so editing can save over the definition's own file.
        If (Program.ConnectionBuilderInstance.ExistingLookupDataSource Is Nothing) _
            AndAlso (Program.ConnectionBuilderInstance.ExistingLoginDataSource Is Nothing) Then

            ' For a new definition, this also makes sure DataSource.Solution exists before Finish
            ' runs. The edit path skips this step.
            If Program.ConnectionBuilderInstance.DataSource.Solution Is Nothing Then

                Program.ConnectionBuilderInstance.DataSource.Solution = New SolutionClassManager
            End If

            ' For a new definition, any existing file with that name blocks the save, regardless
            ' of its contents.
            If System.IO.File.Exists(fileName) Then

                MessageBox.Show("Data source already exists")
                Me.txtName.Focus()
                Return False
            End If
        ElseIf System.IO.File.Exists(fileName) AndAlso Not String.Equals(If(Program.ConnectionBuilderInstance.ExistingLookupDataSource IsNot Nothing, Program.ConnectionBuilderInstance.ExistingLookupDataSource.Name, Program.ConnectionBuilderInstance.ExistingLoginDataSource.Name), Me.txtName.Text, StringComparison.OrdinalIgnoreCase) Then

            MessageBox.Show("Data source already exists")
            Me.txtName.Focus()
            Return False
        End If

        Return True
    End Function


    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click

    End Sub
#End Region

#Region "Load Form"

    ''' <summary>
    ''' Fills the form from the existing definition being edited and gives the Lookup or Login
    ''' object a Solution. The Lookup case is tested first, so it wins if both existing definitions
    ''' are set.
    ''' </summary>
    Private Sub LoadProperties()

        If Program.ConnectionBuilderInstance.ExistingLookupDataSource IsNot Nothing Then

            Me.txtName.Text = Program.ConnectionBuilderInstance.ExistingLookupDataSource.Name
            Me.txtAuthor.Text = Program.ConnectionBuilderInstance.ExistingLookupDataSource.Author
            Me.txtDate.Text = CStr(Program.ConnectionBuilderInstance.ExistingLookupDataSource.DateCreated)
            Me.txtDescription.Text = Program.ConnectionBuilderInstance.ExistingLookupDataSource.Description

            Me.txtClassName.Text = Program.ConnectionBuilderInstance.ExistingLookupDataSource.LPClass.ClassName
            Me.txtNamespace.Text = Program.ConnectionBuilderInstance.ExistingLookupDataSource.LPClass.LPNamespace

            Me.txtName.Text = Program.ConnectionBuilderInstance.ExistingLookupDataSource.Name

            ' If the existing definition carries a Solution, it is assigned directly. Otherwise
            ' the Solution is rebuilt from the definition's saved XML file.
            If Program.ConnectionBuilderInstance.ExistingLookupDataSource.Solution IsNot Nothing Then
                Program.ConnectionBuilderInstance.Lookup.Solution = Program.ConnectionBuilderInstance.ExistingLookupDataSource.Solution
            Else

                Dim xmll As New XmlDocument
                Dim filePath As String = UtilityManager.GetProjectDirectory(ProjectName) & "\Lookup\" & Program.ConnectionBuilderInstance.ExistingLookupDataSource.Name & ".xml"
                ' A fresh Solution is assigned before the file is loaded. If Load throws on a
                ' missing file or bad XML, the Lookup still has an empty Solution, and the
                ' exception is shown by the Load handler.
                Program.ConnectionBuilderInstance.Lookup.Solution = New SolutionClassManager
                xmll.Load(filePath)


                ' Expects a root element with a Solution child. The Name and Language attributes
                ' on Solution are each optional and are skipped when absent.
                If xmll.DocumentElement.SelectSingleNode("Solution") IsNot Nothing Then
                    If xmll.DocumentElement.SelectSingleNode("Solution/@Name") IsNot Nothing Then
                        Program.ConnectionBuilderInstance.Lookup.Solution.Name = xmll.DocumentElement.SelectSingleNode("Solution/@Name").Value
                    End If

                    If xmll.DocumentElement.SelectSingleNode("Solution/@Language") IsNot Nothing Then
                        Program.ConnectionBuilderInstance.Lookup.Solution.Language = xmll.DocumentElement.SelectSingleNode("Solution/@Language").Value
                    End If

                    ' Unlike Name and Language, a project element that is present must carry both
                    ' Name and Type attributes. If one is missing, SelectSingleNode returns
                    ' Nothing and reading .Value throws, which the Load handler reports.
                    If xmll.DocumentElement.SelectSingleNode("Solution/BLProject") IsNot Nothing Then
                        Program.ConnectionBuilderInstance.Lookup.Solution.BLProject.Name = xmll.DocumentElement.SelectSingleNode("Solution/BLProject/@Name").Value
                        Program.ConnectionBuilderInstance.Lookup.Solution.BLProject.Type = xmll.DocumentElement.SelectSingleNode("Solution/BLProject/@Type").Value
                    End If

                    If xmll.DocumentElement.SelectSingleNode("Solution/DLProject") IsNot Nothing Then
                        Program.ConnectionBuilderInstance.Lookup.Solution.DLProject.Name = xmll.DocumentElement.SelectSingleNode("Solution/DLProject/@Name").Value
                        Program.ConnectionBuilderInstance.Lookup.Solution.DLProject.Type = xmll.DocumentElement.SelectSingleNode("Solution/DLProject/@Type").Value
                    End If

                    ' The four project elements, BLProject, DLProject, WinProject and WebProject,
                    ' are read independently, so any subset can appear in the file.
                    If xmll.DocumentElement.SelectSingleNode("Solution/WinProject") IsNot Nothing Then
                        Program.ConnectionBuilderInstance.Lookup.Solution.WinProject.Name = xmll.DocumentElement.SelectSingleNode("Solution/WinProject/@Name").Value
                        Program.ConnectionBuilderInstance.Lookup.Solution.WinProject.Type = xmll.DocumentElement.SelectSingleNode("Solution/WinProject/@Type").Value
                    End If

                    If xmll.DocumentElement.SelectSingleNode("Solution/WebProject") IsNot Nothing Then
                        Program.ConnectionBuilderInstance.Lookup.Solution.WebProject.Name = xmll.DocumentElement.SelectSingleNode("Solution/WebProject/@Name").Value
                        Program.ConnectionBuilderInstance.Lookup.Solution.WebProject.Type = xmll.DocumentElement.SelectSingleNode("Solution/WebProject/@Type").Value
                    End If

                End If

            End If

        ElseIf Program.ConnectionBuilderInstance.ExistingLoginDataSource IsNot Nothing Then

            ' The login branch matches the lookup branch, except that it reads the namespace from
            ' DLClass.LoginNamespace and the file from the Login subfolder.
            Me.txtName.Text = Program.ConnectionBuilderInstance.ExistingLoginDataSource.Name
            Me.txtAuthor.Text = Program.ConnectionBuilderInstance.ExistingLoginDataSource.Author
            Me.txtDate.Text = CStr(Program.ConnectionBuilderInstance.ExistingLoginDataSource.DateCreated)
            Me.txtDescription.Text = Program.ConnectionBuilderInstance.ExistingLoginDataSource.Description

            Me.txtClassName.Text = Program.ConnectionBuilderInstance.ExistingLoginDataSource.DLClass.ClassName
            Me.txtNamespace.Text = Program.ConnectionBuilderInstance.ExistingLoginDataSource.DLClass.LoginNamespace

            If Program.ConnectionBuilderInstance.ExistingLoginDataSource.Solution IsNot Nothing Then

                Program.ConnectionBuilderInstance.Login.Solution = Program.ConnectionBuilderInstance.ExistingLoginDataSource.Solution
            Else

                Dim xmll As New XmlDocument
                Dim filePath As String = UtilityManager.GetProjectDirectory(ProjectName) & "\Login\" & Program.ConnectionBuilderInstance.ExistingLoginDataSource.Name & ".xml"
                ' As in the lookup case, the empty Solution is assigned before the file is read,
                ' so a failed load still leaves Login.Solution set.
                Program.ConnectionBuilderInstance.Login.Solution = New SolutionClassManager
                xmll.Load(filePath)


                If xmll.DocumentElement.SelectSingleNode("Solution") IsNot Nothing Then
                    If xmll.DocumentElement.SelectSingleNode("Solution/@Name") IsNot Nothing Then
                        Program.ConnectionBuilderInstance.Login.Solution.Name = xmll.DocumentElement.SelectSingleNode("Solution/@Name").Value
                    End If

                    If xmll.DocumentElement.SelectSingleNode("Solution/@Language") IsNot Nothing Then
                        Program.ConnectionBuilderInstance.Login.Solution.Language = xmll.DocumentElement.SelectSingleNode("Solution/@Language").Value
                    End If

                    ' Any project element that is present needs both Name and Type attributes, as
                    ' in the lookup case.
                    If xmll.DocumentElement.SelectSingleNode("Solution/BLProject") IsNot Nothing Then
                        Program.ConnectionBuilderInstance.Login.Solution.BLProject.Name = xmll.DocumentElement.SelectSingleNode("Solution/BLProject/@Name").Value
                        Program.ConnectionBuilderInstance.Login.Solution.BLProject.Type = xmll.DocumentElement.SelectSingleNode("Solution/BLProject/@Type").Value
                    End If

                    If xmll.DocumentElement.SelectSingleNode("Solution/DLProject") IsNot Nothing Then
                        Program.ConnectionBuilderInstance.Login.Solution.DLProject.Name = xmll.DocumentElement.SelectSingleNode("Solution/DLProject/@Name").Value
                        Program.ConnectionBuilderInstance.Login.Solution.DLProject.Type = xmll.DocumentElement.SelectSingleNode("Solution/DLProject/@Type").Value
                    End If

                    If xmll.DocumentElement.SelectSingleNode("Solution/WinProject") IsNot Nothing Then
                        Program.ConnectionBuilderInstance.Login.Solution.WinProject.Name = xmll.DocumentElement.SelectSingleNode("Solution/WinProject/@Name").Value
                        Program.ConnectionBuilderInstance.Login.Solution.WinProject.Type = xmll.DocumentElement.SelectSingleNode("Solution/WinProject/@Type").Value
                    End If

                    If xmll.DocumentElement.SelectSingleNode("Solution/WebProject") IsNot Nothing Then
                        Program.ConnectionBuilderInstance.Login.Solution.WebProject.Name = xmll.DocumentElement.SelectSingleNode("Solution/WebProject/@Name").Value
                        Program.ConnectionBuilderInstance.Login.Solution.WebProject.Type = xmll.DocumentElement.SelectSingleNode("Solution/WebProject/@Type").Value
                    End If

                End If

            End If


        End If

    End Sub
#End Region

#End Region



End Class

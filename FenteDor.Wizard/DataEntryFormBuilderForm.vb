' Builds the data-entry form step of a wizard: one grid row per business-layer property, where the
' user picks the label, control name, control type and optional lookup for the generated form.
' GenerateDataEntryFormnMappings fills the grid from Program.ConnectionBuilderInstance.DataSource
' and, before the form's first Load, overlays the values saved in ExistingDataSource. Choosing a
' lookup turns the row into a ComboBox and reads its lookup class from the project's Lookup XML
' file. Next copies the grid back into DataSource.DataEntryFormClass.PLMappingList and shows the
' class properties step, while Previous shows the search screen builder; the steps share form
' instances through Program fields and hide rather than close.
Imports FenteDor.Framework


Public Class DataEntryFormBuilderForm

    ''' <summary>
    ''' Set True in the Load handler, so the saved-data overlay in GenerateDataEntryFormnMappings
    ''' runs only while the form has not yet been loaded.
    ''' </summary>
    Private Shadows Loaded As Boolean = False
    ''' <summary>
    ''' Read once when the form is constructed, so a later change to Program.ProjectName is not seen
    ''' here.
    ''' </summary>
    Dim ProjectName As String = Program.ProjectName

    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNext.Click

        Try
            Me.Cursor = Cursors.WaitCursor
            ' The grid is saved before switching forms so the next step sees the current choices;
            ' if saving throws, the Catch shows the error and this form stays visible.
            GenerateGridSearchMappings()

            If Program.ClassPropertiesInstance Is Nothing Then
                ' Created once and reused, so its state survives moving back and forward through
                ' the wizard.
                Program.ClassPropertiesInstance = New ClassPropertiesForm
            End If
            Me.Hide()
            Program.ClassPropertiesInstance.TopMost = True
            Program.ClassPropertiesInstance.Show()
            Program.ClassPropertiesInstance.BringToFront()

        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnPrevious_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrevious.Click

        Try
            Me.Hide()
            If Program.SearchScreenBuilderInstance IsNot Nothing Then
                Program.SearchScreenBuilderInstance.Show()
                Program.SearchScreenBuilderInstance.BringToFront()
            End If
        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Dim ReturnValue As MsgBoxResult
        ' MessageBox.Show returns a DialogResult; comparing it with MsgBoxResult.Yes works because
        ' both enumerations give Yes the same value.
        ReturnValue = MessageBox.Show("Are you sure you want to cancel?", "Cancel", MessageBoxButtons.YesNo, _
                           MessageBoxIcon.Question)
        If ReturnValue = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    Public Sub GenerateDataEntryFormnMappings()
        Dim NewRow As String()
        Dim ControlLabel As String
        ' Clearing rows and combo items lets repeated calls rebuild the grid instead of appending
        ' duplicates.
        grdDataEntryFormBuilder.Rows.Clear()
        Dim cboControlType As DataGridViewComboBoxColumn = DirectCast(grdDataEntryFormBuilder.Columns("ControlType"), DataGridViewComboBoxColumn)
        Dim cboLookup As DataGridViewComboBoxColumn = DirectCast(grdDataEntryFormBuilder.Columns("Lookup"), DataGridViewComboBoxColumn)
        cboControlType.Items.Clear()
        cboControlType.Items.Add("TextBox")
        cboControlType.Items.Add("Label")
        cboControlType.Items.Add("DateTimePicker")
        cboControlType.Items.Add("ComboBox")
        cboControlType.Items.Add("CheckBox")

        UtilityManager.LoadLookupDataSources(cboLookup, ProjectName)

        For Each bo As BLMappingManager In Program.ConnectionBuilderInstance.DataSource.BLClass.BLMappingList
            ControlLabel = UtilityManager.SplitCamelCaseWord(bo.PropertyName)
            ' Contains matches a substring, so any type name holding "DateTime" gets a
            ' DateTimePicker. Example: property OrderDate gives label name OrderDateLabel and
            ' control OrderDateDateTimePicker; the cells are Parameter, ControlLabelText,
            ' ControlLabelName, ControlName, ControlType, Lookup ("[None]" means no lookup),
            ' LookupClass, DataType, MaxLength.
            If bo.DataType.Contains("DateTime") Then
                NewRow = New String() {bo.PropertyName, ControlLabel, bo.PropertyName & "Label", bo.PropertyName & "DateTimePicker", "DateTimePicker", "[None]", "", bo.DataType, bo.BusinessRules.MaxLength}
            ElseIf bo.DataType.Contains("Boolean") Then
                NewRow = New String() {bo.PropertyName, ControlLabel, bo.PropertyName & "Label", bo.PropertyName & "CheckBox", "CheckBox", "[None]", "", bo.DataType, bo.BusinessRules.MaxLength}
            Else
                NewRow = New String() {bo.PropertyName, ControlLabel, bo.PropertyName & "Label", bo.PropertyName & "TextBox", "TextBox", "[None]", "", bo.DataType, bo.BusinessRules.MaxLength}
            End If

            grdDataEntryFormBuilder.Rows.Add(NewRow)

        Next
        grdDataEntryFormBuilder.AutoResizeColumns()
        'load existing data 
        If Not Loaded AndAlso Program.ConnectionBuilderInstance.ExistingDataSource IsNot Nothing AndAlso Program.ConnectionBuilderInstance.ExistingDataSource.DataEntryFormClass.PLMappingList IsNot Nothing Then

            ' Saved mappings overwrite the defaults of the row with the same property name; rows
            ' with no saved match keep their defaults. Setting Lookup first fires the
            ' CellValueChanged handler, which resets ControlType, ControlName and LookupClass, but
            ' the writes that follow put the saved values back.
            For Each gdr As DataGridViewRow In grdDataEntryFormBuilder.Rows
                For Each pl As PLMappingManager In Program.ConnectionBuilderInstance.ExistingDataSource.DataEntryFormClass.PLMappingList
                    If pl.PropertyName = gdr.Cells("Parameter").Value Then
                        gdr.Cells("Lookup").Value = pl.LookupCommand
                        gdr.Cells("LookupClass").Value = pl.LookupClass
                        gdr.Cells("ControlLabelText").Value = pl.ControlLabelText
                        gdr.Cells("ControlLabelName").Value = pl.ControlLabelName
                        gdr.Cells("ControlName").Value = pl.ControlName
                        gdr.Cells("ControlType").Value = pl.ControlType
                        gdr.Cells("DataType").Value = pl.DataType
                        gdr.Cells("MaxLength").Value = pl.MaxLength
                    End If
                Next
            Next
        End If
    End Sub

    Private Sub grdDataEntryFormBuilder_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdDataEntryFormBuilder.CellValueChanged
        ' Column 5 is Lookup and RowIndex -1 is the header row. The handler's own writes to
        ' columns 3, 4 and 6 fire this event again but fail the column test, so they do not
        ' recurse.
        If e.ColumnIndex = 5 AndAlso e.RowIndex <> -1 Then

            If grdDataEntryFormBuilder.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = "[None]" Then
                grdDataEntryFormBuilder.Rows(e.RowIndex).Cells(4).Value = "TextBox"
                ' Example: property Name with "[None]" becomes control type TextBox with control
                ' name NameTextBox.
                grdDataEntryFormBuilder.Rows(e.RowIndex).Cells(3).Value = grdDataEntryFormBuilder.Rows(e.RowIndex).Cells(0).Value & "TextBox"
            Else

                grdDataEntryFormBuilder.Rows(e.RowIndex).Cells(4).Value = "ComboBox"
                grdDataEntryFormBuilder.Rows(e.RowIndex).Cells(3).Value = grdDataEntryFormBuilder.Rows(e.RowIndex).Cells(0).Value & "ComboBox"
                Dim mydoc As New Xml.XmlDocument
                ' With no resolver, references in the XML to external resources such as DTDs are
                ' not fetched.
                mydoc.XmlResolver = Nothing
                ' LookupClass is cleared first, so if the file is missing or malformed, or has no
                ' LPClass/@ClassName, it stays empty. Load errors are shown to the user.
                grdDataEntryFormBuilder.Rows(e.RowIndex).Cells(6).Value = ""
                Try
                    ' Example: lookup Countries is read from the project directory's
                    ' Lookup\Countries.xml.
                    Dim filepath As String = UtilityManager.GetProjectDirectory(ProjectName) & "\Lookup\" & grdDataEntryFormBuilder.Rows(e.RowIndex).Cells(5).Value & ".xml"
                    mydoc.Load(filepath)
                    ' The path is relative to the root element: the ClassName attribute of its
                    ' LPClass child.
                    Dim node As Xml.XmlNode = mydoc.DocumentElement.SelectSingleNode("LPClass/@ClassName")
                    If Not node Is Nothing Then
                        grdDataEntryFormBuilder.Rows(e.RowIndex).Cells(6).Value = node.Value
                    End If
                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                End Try
            End If
        End If
    End Sub

    Private Sub GenerateGridSearchMappings()
        ' Makes sure the container and its list exist, then clears the list so it holds exactly
        ' one entry per grid row after the loop.
        If Program.ConnectionBuilderInstance.DataSource.DataEntryFormClass Is Nothing Then
            Program.ConnectionBuilderInstance.DataSource.DataEntryFormClass = New FormClassManager()
            Program.ConnectionBuilderInstance.DataSource.DataEntryFormClass.PLMappingList = New List(Of PLMappingManager)
        Else

            If Program.ConnectionBuilderInstance.DataSource.DataEntryFormClass.PLMappingList Is Nothing Then
                Program.ConnectionBuilderInstance.DataSource.DataEntryFormClass.PLMappingList = New List(Of PLMappingManager)
            End If

            Program.ConnectionBuilderInstance.DataSource.DataEntryFormClass.PLMappingList.Clear()
        End If

        For Each gdr As DataGridViewRow In grdDataEntryFormBuilder.Rows
            ' Rows whose first cell holds DBNull are left out of the saved mappings.
            If gdr.Cells(0).Value IsNot DBNull.Value Then
                Dim pl As New PLMappingManager
                pl.PropertyName = gdr.Cells(0).Value
                pl.ControlLabelText = gdr.Cells(1).Value
                pl.ControlLabelName = gdr.Cells(2).Value
                pl.ControlName = gdr.Cells(3).Value
                pl.ControlType = gdr.Cells(4).Value
                ' Lookup fields are copied only when the Lookup cell is not DBNull; "[None]" is
                ' copied as it stands.
                If gdr.Cells(5).Value IsNot DBNull.Value Then
                    pl.LookupCommand = gdr.Cells(5).Value
                    pl.LookupClass = gdr.Cells(6).Value
                End If
                pl.DataType = gdr.Cells(7).Value
                pl.MaxLength = gdr.Cells(8).Value
                Program.ConnectionBuilderInstance.DataSource.DataEntryFormClass.PLMappingList.Add(pl)
            End If
        Next
    End Sub

    Private Sub grdDataEntryFormBuilder_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles grdDataEntryFormBuilder.DataError
        ' Handling this event replaces the grid's default error dialog with a plain message box of
        ' the exception text.
        MessageBox.Show(e.Exception.Message)
    End Sub


    Private Sub DataEntryFormBuilderForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            ' From here on GenerateDataEntryFormnMappings keeps the grid's defaults and does not
            ' reapply the saved mappings.
            Loaded = True
        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        End Try

    End Sub

End Class

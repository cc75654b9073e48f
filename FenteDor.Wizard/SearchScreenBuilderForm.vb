' Step of a code-generation wizard that maps each parameter of the data source's search command to
' a search-screen control through an editable grid. GenerateSearchScreenMappings fills the grid
' with one row per parameter and picks a default control from the parameter's .NET type. Saved
' mappings from an existing data source are restored only if it runs before this form's Load event
' sets Loaded. Next copies the rows into the data source's SearchScreenClass mapping list before
' handing over to the data-entry form builder. Picking a lookup turns a row into a ComboBox.
Imports FenteDor.Services
Imports System.Xml
Imports System.Linq
Partial Public Class SearchScreenBuilderForm
    Inherits WizardTemplate

    ''' <summary>
    ''' Set to True by the Load handler, so GenerateSearchScreenMappings restores saved mappings
    ''' only when it runs before the form is first loaded.
    ''' </summary>
    Private Loaded As Boolean = False

#Region "Declaration Section"


    ''' <summary>
    ''' Read once when the form is created, so a later change to Program.ProjectName does not reach
    ''' the lookup paths built here.
    ''' </summary>
    Private ProjectName As String = Program.ProjectName

#End Region

#Region "Methods"
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub


    ''' <summary>
    ''' Stores the grid's mappings in the data source first, then creates the data-entry builder if
    ''' needed and has it generate its own mappings. The next step is shown only if all of that
    ''' succeeds; the Finally block resets the cursor either way.
    ''' </summary>
    Private Overloads Sub btnNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Try
            'show the wait cursor
            Me.Cursor = Cursors.WaitCursor()

            GenerateGridSearchMappings()

            If (Program.DataEntryFormBuilderInstance Is Nothing) Then
                Program.DataEntryFormBuilderInstance = New DataEntryFormBuilderForm
            End If


            'generate the mappings of the dataEntryScreen
            Program.DataEntryFormBuilderInstance.GenerateDataEntryFormnMappings()

            Me.Hide()
            Program.DataEntryFormBuilderInstance.TopMost = True
            Program.DataEntryFormBuilderInstance.Show()
            Program.DataEntryFormBuilderInstance.BringToFront()

        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' The previous step is shown only when its instance exists, but this form is hidden in both
    ''' cases.
    ''' </summary>
    Private Overloads Sub btnPrevious_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        Try
            Me.Hide()
            If (Not Program.BLRoleInstance Is Nothing) Then
                Program.BLRoleInstance.Show()
                Program.BLRoleInstance.BringToFront()
            End If
        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Closes the form only when the user answers Yes.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Dim result As DialogResult = MessageBox.Show("Are you sure you want to cancel?", _
                                "Cancel", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If result = DialogResult.Yes Then
            Me.Close()
        End If
    End Sub


    ''' <summary>
    ''' Rebuilds the grid from scratch on each call, with columns in the order parameter, label
    ''' text, label name, control name, control type, lookup, lookup class and data type; the other
    ''' handlers read cells by these indexes.
    ''' </summary>
    Public Sub GenerateSearchScreenMappings()


        'clear the data grid
        grdSearchScreenBuilder.Rows.Clear()
        'cast to the combobox
        Dim cbTypes As System.Windows.Forms.DataGridViewComboBoxColumn = CType(grdSearchScreenBuilder.Columns("ControlType"), DataGridViewComboBoxColumn)
        Dim cbLookups As System.Windows.Forms.DataGridViewComboBoxColumn = CType(grdSearchScreenBuilder.Columns("Lookup"), DataGridViewComboBoxColumn)
        ' ComboBox must be in this list so that the lookup handler can set it as a cell value
        ' without raising DataError.
        cbTypes.Items.Clear()


        cbTypes.Items.Add("TextBox")
        cbTypes.Items.Add("Label")
        cbTypes.Items.Add("DateTimePicker")
        cbTypes.Items.Add("ComboBox")
        cbTypes.Items.Add("CheckBox")

        UtilityManager.LoadLookupDataSources(cbLookups, ProjectName)

        ' For a parameter with SourceColumn OrderDate and type System.DateTime, the row becomes
        ' OrderDate, its split caption, OrderDateLabel, OrderDateDateTimePicker, DateTimePicker,
        ' [None], an empty class and System.DateTime.
        For Each kvp As ParameterManager In Program.ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.ParameterList

            'split the words
            Dim splitCaptions As String = UtilityManager.SplitCamelCaseWord(kvp.SourceColumn)
            Dim rowValues As String() = Nothing
            ' Substring match, so any type name that contains DateTime or Boolean gets the picker
            ' or check box; every other type gets a TextBox.
            If (kvp.NetDataType.Contains("DateTime")) Then
                rowValues = New String() {kvp.SourceColumn, splitCaptions, kvp.SourceColumn + "Label", _
                kvp.SourceColumn + "DateTimePicker", "DateTimePicker", "[None]", System.String.Empty, kvp.NetDataType}

            ElseIf (kvp.NetDataType.Contains("Boolean")) Then
                rowValues = New String() {kvp.SourceColumn, splitCaptions, kvp.SourceColumn + "Label", _
                kvp.SourceColumn + "CheckBox", "CheckBox", "[None]", System.String.Empty, kvp.NetDataType}

            Else
                rowValues = New String() {kvp.SourceColumn, splitCaptions, kvp.SourceColumn + "Label", _
                                   kvp.SourceColumn + "TextBox", "TextBox", "[None]", System.String.Empty, kvp.NetDataType}
            End If

            'add a row
            grdSearchScreenBuilder.Rows.Add(rowValues)

        Next
        grdSearchScreenBuilder.AutoResizeColumns()

        ' Either early Return below leaves the grid filled with the defaults built above.
        If (Not Loaded) Then
            If (Program.ConnectionBuilderInstance.ExistingDataSource Is Nothing) Then
                Return
            End If

            If (Program.ConnectionBuilderInstance.ExistingDataSource.SearchScreenClass.PLMappingList Is Nothing) Then
                Return
            End If

            ' Each row is compared with every saved mapping, so if several mappings share a
            ' property name, the last one's values win.
            For Each row As DataGridViewRow In grdSearchScreenBuilder.Rows
                For Each kvp As PLMappingManager In Program.ConnectionBuilderInstance.ExistingDataSource.SearchScreenClass.PLMappingList
                    If kvp.PropertyName = row.Cells("Parameter").Value Then
                        'lookup
                        row.Cells("Lookup").Value = kvp.LookupCommand
                        row.Cells("LookupClass").Value = kvp.LookupClass
                        row.Cells("ControlLabelText").Value = kvp.ControlLabelText
                        row.Cells("ControlLabelName").Value = kvp.ControlLabelName
                        row.Cells("ControlName").Value = kvp.ControlName
                        row.Cells("ControlType").Value = kvp.ControlType
                        row.Cells("DataType").Value = kvp.DataType
                    End If

                Next
            Next

        End If
    End Sub

    ''' <summary>
    ''' Reacts only to edits in the lookup column (index 5) and ignores the header row (index -1).
    ''' The cells it writes are in columns 3, 4 and 6, so those writes do not run this branch again.
    ''' </summary>
    Private Sub grdSearchScreenBuilder_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdSearchScreenBuilder.CellValueChanged
        If (e.ColumnIndex = 5 AndAlso e.RowIndex <> -1) Then
            ' Clearing the lookup resets the row to a TextBox named after the parameter, whatever
            ' its data type.
            If (grdSearchScreenBuilder.Rows.Item(e.RowIndex).Cells(e.ColumnIndex).Value = "[None]") Then
                Me.grdSearchScreenBuilder.Rows.Item(e.RowIndex).Cells(4).Value = "TextBox"
                Me.grdSearchScreenBuilder.Rows.Item(e.RowIndex).Cells(3).Value = Me.grdSearchScreenBuilder.Rows.Item(e.RowIndex).Cells(0).Value & "TextBox"
            Else

                Me.grdSearchScreenBuilder.Rows.Item(e.RowIndex).Cells(4).Value = "ComboBox"
                Me.grdSearchScreenBuilder.Rows.Item(e.RowIndex).Cells(3).Value = Me.grdSearchScreenBuilder.Rows.Item(e.RowIndex).Cells(0).Value & "ComboBox"

                'get the class name
                Dim lookupDocument As New XmlDocument()
                ' With no resolver, Load does not fetch external DTDs or entities that the lookup
                ' file refers to.
                lookupDocument.XmlResolver = Nothing

                ' LookupClass is cleared first, so if the lookup file is missing or unreadable, it
                ' stays empty and the edit still stands. Load errors are shown to the user.
                Me.grdSearchScreenBuilder.Rows.Item(e.RowIndex).Cells(6).Value = ""
                Try
                    'build the file
                    Dim xmlReference As String = UtilityManager.GetProjectDirectory(ProjectName) & "\Lookup\" & Me.grdSearchScreenBuilder.Rows.Item(e.RowIndex).Cells(5).Value & ".xml"
                    lookupDocument.Load(xmlReference)
                    ' The XPath is relative to the root element, so it reads the ClassName
                    ' attribute of an LPClass child of the root.
                    Dim classNode As XmlNode = lookupDocument.DocumentElement.SelectSingleNode("LPClass/@ClassName")
                    'set the grid value to the class name
                    If (Not classNode Is Nothing) Then
                        Me.grdSearchScreenBuilder.Rows.Item(e.RowIndex).Cells(6).Value = classNode.Value
                    End If
                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                End Try

            End If

        End If
    End Sub

    ''' <summary>
    ''' Clears or creates the mapping list first, so pressing Next more than once replaces the
    ''' mappings rather than appending duplicates.
    ''' </summary>
    Private Sub GenerateGridSearchMappings()

        If (Program.ConnectionBuilderInstance.DataSource.SearchScreenClass Is Nothing) Then
            Program.ConnectionBuilderInstance.DataSource.SearchScreenClass = New SearchClassManager
            Program.ConnectionBuilderInstance.DataSource.SearchScreenClass.PLMappingList = New List(Of PLMappingManager)
        Else
            'check if the plMapping is null
            If Program.ConnectionBuilderInstance.DataSource.SearchScreenClass.PLMappingList Is Nothing Then
                Program.ConnectionBuilderInstance.DataSource.SearchScreenClass.PLMappingList = New List(Of PLMappingManager)
            Else
                Program.ConnectionBuilderInstance.DataSource.SearchScreenClass.PLMappingList.Clear()
            End If
        End If


        For Each gridRow As DataGridViewRow In grdSearchScreenBuilder.Rows
            ' Rows whose parameter cell holds DBNull are skipped.
            If gridRow.Cells(0).Value IsNot System.DBNull.Value Then
                Dim mapping As New PLMappingManager
                mapping.PropertyName = CStr(gridRow.Cells(0).Value)
                mapping.ControlLabelText = CStr(gridRow.Cells(1).Value)
                mapping.ControlLabelName = CStr(gridRow.Cells(2).Value)
                mapping.ControlName = CStr(gridRow.Cells(3).Value)
                mapping.ControlType = CStr(gridRow.Cells(4).Value)

                ' The lookup is copied whenever the cell is not DBNull, so [None] itself is stored
                ' as the LookupCommand.
                If gridRow.Cells(5).Value IsNot System.DBNull.Value Then
                    mapping.LookupCommand = CStr(gridRow.Cells(5).Value)
                    mapping.LookupClass = CStr(gridRow.Cells(6).Value)
                End If

                mapping.DataType = CStr(gridRow.Cells(7).Value)
                Program.ConnectionBuilderInstance.DataSource.SearchScreenClass.PLMappingList.Add(mapping)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Handling this event replaces the grid's default error dialog with a plain message box.
    ''' </summary>
    Private Sub grdSearchScreenBuilder_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles grdSearchScreenBuilder.DataError
        MessageBox.Show(e.Exception.Message)
    End Sub

    Private Sub SearchScreenBuilderForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try

            ' Marks the form as loaded, which stops later calls to GenerateSearchScreenMappings
            ' from overwriting grid edits with saved mappings.
            Loaded = True
        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        End Try
    End Sub

#End Region

End Class

Imports FenteDor.Services

Imports FenteDor.CoreFX
Imports Microsoft.VisualBasic.FileIO


Partial Public Class CommandBuilderForm
    Inherits WizardTemplate

#Region " Event Handlers "

    Private Sub tvwTables_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwTables.AfterSelect, tvwInsertTables.AfterSelect, tvwDeleteTables.AfterSelect, tvwUpdateTables.AfterSelect, tvwSearchTables.AfterSelect
        'set the select image
        e.Node.SelectedImageIndex = e.Node.ImageIndex
        Try
            'see if we are doing trop  checked nodes and the form is
            'not busy
            If Loading = False Then
                'save the treeview
                Dim tableTree As TreeView = CType(sender, TreeView)
                ' Each table tree's Tag holds its matching column tree, set in
                ' CommandBuilderForm_Load. One handler then serves all five tabs, and a new table
                ' tree needs that Tag set or this cast fails.
                Dim columns As TreeView = CType(sender.Tag, TreeView)
                Dim tablename As String = tableTree.SelectedNode.Text
                'detect the type
                Select Case tableTree.Name
                    Case "tvwTables"
                        ' Picking the same table again (matched by node text) exits here, so
                        ' column checks and keys already set for that table are kept. The
                        ' Load*Command methods set these fields too, so the restored table counts
                        ' as already chosen.
                        If SelectSelectedNode IsNot Nothing AndAlso SelectSelectedNode.Text = tableTree.SelectedNode.Text Then Exit Sub
                        SelectSelectedNode = tableTree.SelectedNode
                    Case "tvwSearchTables"
                        If SearchSelectedNode IsNot Nothing AndAlso SearchSelectedNode.Text = tableTree.SelectedNode.Text Then Exit Sub
                        SearchSelectedNode = tableTree.SelectedNode
                    Case "tvwUpdateTables"
                        If UpdateSelectedNode IsNot Nothing AndAlso UpdateSelectedNode.Text = tableTree.SelectedNode.Text Then Exit Sub
                        UpdateSelectedNode = tableTree.SelectedNode
                    Case "tvwInsertTables"
                        If InsertSelectedNode IsNot Nothing AndAlso InsertSelectedNode.Text = tableTree.SelectedNode.Text Then Exit Sub
                        InsertSelectedNode = tableTree.SelectedNode
                    Case "tvwDeleteTables"
                        If DeleteSelectedNode IsNot Nothing AndAlso DeleteSelectedNode.Text = tableTree.SelectedNode.Text Then Exit Sub
                        DeleteSelectedNode = tableTree.SelectedNode
                End Select
                ' The table name is the selected node's text, and the columns go into the tree
                ' taken from the Tag.
                ViewColumTables(tablename, tableTree, columns)
            End If
        Catch ex As Exception
            DisplayException(ex, Me)
        End Try
    End Sub

    Private Sub mnuPrimaryKey_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPrimaryKey.Click
        Try
            ' SourceControl is the tree the context menu was opened on, so one menu serves every
            ' column tree. Errors are swallowed, so a node whose Tag is not a ColumnManager does
            ' nothing visible.
            Dim tableTree As TreeView = CType(ColumnContextMenu.SourceControl, System.Windows.Forms.TreeView)
            If Not tableTree.SelectedNode Is Nothing Then
                'get the node
                tableTree.SelectedNode.ImageIndex = 2
                'cast the tag to a column manager and set as primary key
                Dim column As ColumnManager = CType(tableTree.SelectedNode.Tag, ColumnManager)
                ' This only sets the flag. The foreign key flag and the node's check state are
                ' left as they are.
                column.IsPrimaryKey = True
            End If
        Catch
        End Try
    End Sub

    Private Sub mnuSellectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSellectAll.Click
        Try
            Dim tableTree As TreeView = CType(ColumnContextMenu.SourceControl, System.Windows.Forms.TreeView)
            'cycle through the nodes
            For i As Integer = 0 To tableTree.Nodes.Count - 1
                tableTree.Nodes(i).Checked = True
            Next
        Catch
        End Try
    End Sub

    Private Sub mnuDeselectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDeselectAll.Click
        Try
            Dim tableTree As TreeView = CType(ColumnContextMenu.SourceControl, System.Windows.Forms.TreeView)
            'cycle through the nodes
            For i As Integer = 0 To tableTree.Nodes.Count - 1
                tableTree.Nodes(i).Checked = False
            Next
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Same as in tvwTables_AfterSelect: the selected column keeps its key or column icon.
    ''' </summary>
    Private Sub tvwColumns_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwColumns.AfterSelect
        'set the select image
        e.Node.SelectedImageIndex = e.Node.ImageIndex
    End Sub

#End Region

#Region " Method Definitions "

    Private Sub CommandBuilderForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The Finally block always clears Loading, even if restoring a command throws, so the
        ' table trees respond to the user afterwards.
        Try
            'indicate that we are loading
            Loading = True
            'set the next button to accept
            AcceptButton = btnNext
            'set the tags
            btnLoadSQL.Tag = rtfSQL
            btnLoadDeleteSQL.Tag = rtfDeleteSQL
            btnLoadInsertSQL.Tag = rtfInsertSQL
            btnLoadUpdateSQL.Tag = rtfUpdateSQL
            btnLoadSearchSQL.Tag = rtfSearchSQL
            tvwTables.Tag = tvwColumns
            tvwInsertTables.Tag = tvwInsertColumns
            tvwDeleteTables.Tag = tvwDeleteColumns
            tvwUpdateTables.Tag = tvwUpdateColumns
            tvwSearchTables.Tag = tvwSearchColumns
            'create our new datasource commands if they dont exists
            'reset them so we are not dealing with left overs
            ConnectionBuilderInstance.DataSource.DLClass.SelectCommand = New CommandManager()
            ConnectionBuilderInstance.DataSource.DLClass.InsertCommand = New CommandManager()
            ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand = New CommandManager()
            ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand = New CommandManager()
            ConnectionBuilderInstance.DataSource.DLClass.SearchCommand = New CommandManager()
            'see if we are loading an existing datasource
            If ConnectionBuilderInstance.ExistingDataSource IsNot Nothing Then
                'load the select command
                If ConnectionBuilderInstance.ExistingDataSource.DLClass.SelectCommand IsNot Nothing Then LoadSelectCommand()
                'load the searach command
                If ConnectionBuilderInstance.ExistingDataSource.DLClass.SearchCommand IsNot Nothing Then LoadSearchCommand()
                'load the update command
                If ConnectionBuilderInstance.ExistingDataSource.DLClass.UpdateCommand IsNot Nothing Then LoadUpdateCommand()
                'load the insert command
                If ConnectionBuilderInstance.ExistingDataSource.DLClass.InsertCommand IsNot Nothing Then LoadInsertCommand()
                'load the delete command
                If ConnectionBuilderInstance.ExistingDataSource.DLClass.DeleteCommand IsNot Nothing Then LoadDeleteCommand()
            End If

            'disable options if evaluation
            If Program.IsEvaluation Then
                optSearchSP.Enabled = False
                optSearchSQL.Enabled = False
                optSelectSP.Enabled = False
                optSelectSQL.Enabled = False
                optInsertSP.Enabled = False
                optInsertSQL.Enabled = False
                optDeleteSP.Enabled = False
                optDeleteSQL.Enabled = False
                optUpdateSP.Enabled = False
                optUpdateSQL.Enabled = False
            End If
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        Finally
            'set loading to false
            Loading = False
        End Try
    End Sub


    Private Sub LoadSelectCommand()
        Dim node As System.Windows.Forms.TreeNode
        'select the select tab
        Select Case ConnectionBuilderInstance.ExistingDataSource.DLClass.SelectCommand.CommandType
            Case EnumerationManager.CommandType.Table
                'select the tables button
                optSelectTable.Checked = True
                'load the tables
                LoadTables()
                'find and select the table in the list
                For Each node In tvwTables.Nodes
                    ' String.Compare with two arguments is case-sensitive, so a saved name that
                    ' differs only in case matches no node. The command is still restored and its
                    ' columns listed, with no table selected.
                    If String.Compare(node.Text, ConnectionBuilderInstance.ExistingDataSource.DLClass.SelectCommand.ObjectName) = 0 Then
                        tvwTables.SelectedNode = node
                        SelectSelectedNode = node
                        Exit For
                    End If
                Next
                'select the command and dont let select event fire
                ConnectionBuilderInstance.DataSource.DLClass.SelectCommand = ConnectionBuilderInstance.ExistingDataSource.DLClass.SelectCommand
                ' Clear first so that restoring twice does not list each column twice.
                tvwColumns.Nodes.Clear()
                For Each column As ColumnManager In ConnectionBuilderInstance.ExistingDataSource.DLClass.SelectCommand.ColumList
                    node = New System.Windows.Forms.TreeNode
                    node.Text = column.ColumnName
                    'set the node to selected if its selected
                    If column.IsSelected Then node.Checked = True
                    'set the node based on the keys
                    If column.IsPrimaryKey Then
                        node.ImageIndex = 2
                        node.Checked = True
                    ElseIf column.IsForeignKey Then
                        node.ImageIndex = 4
                    Else
                        node.ImageIndex = 3
                    End If
                    'set the node tag to the columnmanager
                    node.Tag = column
                    'add the node to the tag
                    tvwColumns.Nodes.Add(node)
                Next
            Case EnumerationManager.CommandType.StoredProcedure
                'select the procs
                optSelectSP.Checked = True
                'load the sp's
                LoadStoredProcedures()
                'find and select the table in the list
                For Each node In tvwSP.Nodes
                    ' Unlike the table case, only the procedure node is selected here.
                    ' DataSource.DLClass.SelectCommand keeps the empty manager made in Load.
                    If String.Compare(node.Text, ConnectionBuilderInstance.ExistingDataSource.DLClass.SelectCommand.ObjectName) = 0 Then
                        tvwSP.SelectedNode = node
                        Exit For
                    End If
                Next
            Case EnumerationManager.CommandType.SQL
                'set the text
                optSelectSQL.Checked = True
                ' Only the option and the text are restored. The DataSource command stays the
                ' empty one made in Load.
                rtfSQL.Text = ConnectionBuilderInstance.ExistingDataSource.DLClass.SelectCommand.CommandText
        End Select
    End Sub

    Private Sub LoadUpdateCommand()
        Dim node As System.Windows.Forms.TreeNode
        'select the select tab
        Select Case ConnectionBuilderInstance.ExistingDataSource.DLClass.UpdateCommand.CommandType
            Case EnumerationManager.CommandType.Table
                'select the tables button
                optUpdateTable.Checked = True
                'load the tables
                If tvwUpdateTables.Nodes.Count = 0 Then
                    LoadTables()
                End If
                'find and select the table in the list
                For Each node In tvwUpdateTables.Nodes
                    If String.Compare(node.Text, ConnectionBuilderInstance.ExistingDataSource.DLClass.UpdateCommand.ObjectName) = 0 Then
                        tvwUpdateTables.SelectedNode = node
                        UpdateSelectedNode = node
                        Exit For
                    End If
                Next
                'select the command and dont let select event fire
                ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand = ConnectionBuilderInstance.ExistingDataSource.DLClass.UpdateCommand
                tvwUpdateColumns.Nodes.Clear()
                For Each column As ColumnManager In ConnectionBuilderInstance.ExistingDataSource.DLClass.UpdateCommand.ColumList
                    node = New System.Windows.Forms.TreeNode
                    node.Text = column.ColumnName
                    'set the node based on the keys
                    If column.IsPrimaryKey Then
                        node.ImageIndex = 2
                        node.Checked = False
                    ElseIf column.IsForeignKey Then
                        node.ImageIndex = 4
                    Else
                        node.ImageIndex = 3
                    End If
                    'set the node to selected if its selected
                    If column.IsSelected And Not column.IsPrimaryKey Then node.Checked = True
                    'set the node tag to the columnmanager
                    node.Tag = column
                    'add the node to the tag
                    tvwUpdateColumns.Nodes.Add(node)
                Next
            Case EnumerationManager.CommandType.StoredProcedure
                'select the procs
                optUpdateSP.Checked = True
                'load the sp's
                If tvwUpdateSP.Nodes.Count = 0 Then
                    LoadStoredProcedures()
                End If

                'find and select the table in the list
                For Each node In tvwUpdateSP.Nodes
                    If String.Compare(node.Text, ConnectionBuilderInstance.ExistingDataSource.DLClass.UpdateCommand.ObjectName) = 0 Then
                        tvwUpdateSP.SelectedNode = node
                        Exit For
                    End If
                Next
            Case EnumerationManager.CommandType.SQL
                'set the text
                optUpdateSQL.Checked = True
                rtfUpdateSQL.Text = ConnectionBuilderInstance.ExistingDataSource.DLClass.UpdateCommand.CommandText
        End Select
    End Sub

    Private Sub LoadSearchCommand()
        Dim node As System.Windows.Forms.TreeNode
        'select the select tab
        Select Case ConnectionBuilderInstance.ExistingDataSource.DLClass.SearchCommand.CommandType
            Case EnumerationManager.CommandType.Table
                'select the tables button
                optSearchTable.Checked = True
                'load the tables
                If tvwSearchTables.Nodes.Count = 0 Then
                    LoadTables()
                End If
                'find and select the table in the list
                For Each node In tvwSearchTables.Nodes
                    If String.Compare(node.Text, ConnectionBuilderInstance.ExistingDataSource.DLClass.SearchCommand.ObjectName) = 0 Then
                        tvwSearchTables.SelectedNode = node
                        SearchSelectedNode = node
                        Exit For
                    End If
                Next
                'select the command and dont let select event fire
                ConnectionBuilderInstance.DataSource.DLClass.SearchCommand = ConnectionBuilderInstance.ExistingDataSource.DLClass.SearchCommand
                tvwSearchColumns.Nodes.Clear()
                For Each column As ColumnManager In ConnectionBuilderInstance.ExistingDataSource.DLClass.SearchCommand.ColumList
                    node = New System.Windows.Forms.TreeNode
                    node.Text = column.ColumnName
                    'set the node to selected if its selected
                    If column.IsSelected Then node.Checked = True
                    'set the node based on the keys
                    If column.IsPrimaryKey Then
                        node.ImageIndex = 2
                        node.Checked = True
                    ElseIf column.IsForeignKey Then
                        node.ImageIndex = 4
                    Else
                        node.ImageIndex = 3
                    End If
                    'set the node tag to the columnmanager
                    node.Tag = column
                    'add the node to the tag
                    tvwSearchColumns.Nodes.Add(node)
                Next
            Case EnumerationManager.CommandType.StoredProcedure
                'select the procs
                optSearchSP.Checked = True
                'load the sp's
                If tvwSearchSP.Nodes.Count = 0 Then
                    LoadStoredProcedures()
                End If

                'find and select the table in the list
                For Each node In tvwSearchSP.Nodes
                    If String.Compare(node.Text, ConnectionBuilderInstance.ExistingDataSource.DLClass.SearchCommand.ObjectName) = 0 Then
                        tvwSearchSP.SelectedNode = node
                        Exit For
                    End If
                Next
            Case EnumerationManager.CommandType.SQL
                'set the text
                optSearchSQL.Checked = True
                rtfSearchSQL.Text = ConnectionBuilderInstance.ExistingDataSource.DLClass.SearchCommand.CommandText
        End Select
    End Sub

    Private Sub LoadInsertCommand()
        Dim node As System.Windows.Forms.TreeNode
        'select the select tab
        Select Case ConnectionBuilderInstance.ExistingDataSource.DLClass.InsertCommand.CommandType
            Case EnumerationManager.CommandType.Table
                'select the tables button
                optInsertTable.Checked = True
                'load the tables
                If tvwInsertTables.Nodes.Count = 0 Then
                    LoadTables()
                End If
                'find and select the table in the list
                For Each node In tvwInsertTables.Nodes
                    If String.Compare(node.Text, ConnectionBuilderInstance.ExistingDataSource.DLClass.InsertCommand.ObjectName) = 0 Then
                        tvwInsertTables.SelectedNode = node
                        InsertSelectedNode = node
                        Exit For
                    End If
                Next
                'select the command and dont let select event fire
                ConnectionBuilderInstance.DataSource.DLClass.InsertCommand = ConnectionBuilderInstance.ExistingDataSource.DLClass.InsertCommand
                tvwInsertColumns.Nodes.Clear()
                For Each column As ColumnManager In ConnectionBuilderInstance.ExistingDataSource.DLClass.InsertCommand.ColumList
                    node = New System.Windows.Forms.TreeNode
                    node.Text = column.ColumnName
                    'set the node to selected if its selected
                    If column.IsSelected Then node.Checked = True
                    'set the node based on the keys
                    If column.IsPrimaryKey Then
                        node.ImageIndex = 2
                        node.Checked = True
                    ElseIf column.IsForeignKey Then
                        node.ImageIndex = 4
                    Else
                        node.ImageIndex = 3
                    End If
                    'set the node tag to the columnmanager
                    node.Tag = column
                    'add the node to the tag
                    tvwInsertColumns.Nodes.Add(node)
                Next
            Case EnumerationManager.CommandType.StoredProcedure
                'select the procs
                optInsertSP.Checked = True
                'load the sp's
                If tvwInsertSP.Nodes.Count = 0 Then
                    LoadStoredProcedures()
                End If

                'find and select the table in the list
                For Each node In tvwInsertSP.Nodes
                    If String.Compare(node.Text, ConnectionBuilderInstance.ExistingDataSource.DLClass.InsertCommand.ObjectName) = 0 Then
                        tvwInsertSP.SelectedNode = node
                        Exit For
                    End If
                Next
            Case EnumerationManager.CommandType.SQL
                'set the text
                optInsertSQL.Checked = True
                rtfInsertSQL.Text = ConnectionBuilderInstance.ExistingDataSource.DLClass.InsertCommand.CommandText
        End Select
    End Sub

    Private Sub LoadDeleteCommand()
        Dim node As System.Windows.Forms.TreeNode
        'select the select tab
        Select Case ConnectionBuilderInstance.ExistingDataSource.DLClass.DeleteCommand.CommandType
            Case EnumerationManager.CommandType.Table
                'select the tables button
                optDeleteTable.Checked = True
                'load the tables
                If tvwDeleteTables.Nodes.Count = 0 Then
                    LoadTables()
                End If
                'find and select the table in the list
                For Each node In tvwDeleteTables.Nodes
                    If String.Compare(node.Text, ConnectionBuilderInstance.ExistingDataSource.DLClass.DeleteCommand.ObjectName) = 0 Then
                        tvwDeleteTables.SelectedNode = node
                        DeleteSelectedNode = node
                        Exit For
                    End If
                Next
                'select the command and dont let select event fire
                ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand = ConnectionBuilderInstance.ExistingDataSource.DLClass.DeleteCommand
                tvwDeleteColumns.Nodes.Clear()
                For Each column As ColumnManager In ConnectionBuilderInstance.ExistingDataSource.DLClass.DeleteCommand.ColumList
                    node = New System.Windows.Forms.TreeNode
                    node.Text = column.ColumnName
                    'set the node to selected if its selected
                    If column.IsSelected Then node.Checked = True
                    'set the node based on the keys
                    If column.IsPrimaryKey Then
                        node.ImageIndex = 2
                        node.Checked = True
                    ElseIf column.IsForeignKey Then
                        node.ImageIndex = 4
                    Else
                        node.ImageIndex = 3
                    End If
                    'set the node tag to the columnmanager
                    node.Tag = column
                    'add the node to the tag
                    tvwDeleteColumns.Nodes.Add(node)
                Next
            Case EnumerationManager.CommandType.StoredProcedure
                'select the procs
                optDeleteSP.Checked = True
                'load the sp's
                If tvwDeleteSP.Nodes.Count = 0 Then
                    LoadStoredProcedures()
                End If
                'find and select the table in the list
                For Each node In tvwDeleteSP.Nodes
                    If String.Compare(node.Text, ConnectionBuilderInstance.ExistingDataSource.DLClass.DeleteCommand.ObjectName) = 0 Then
                        tvwDeleteSP.SelectedNode = node
                        Exit For
                    End If
                Next
            Case EnumerationManager.CommandType.SQL
                'set the text
                optDeleteSQL.Checked = True
                rtfDeleteSQL.Text = ConnectionBuilderInstance.ExistingDataSource.DLClass.DeleteCommand.CommandText
        End Select

    End Sub


    Private Sub CommandTabControl_Selected(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles CommandTabControl.Selected


    End Sub


    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Try
            ' Select and search are required. The first one that fails is brought to the front and
            ' the wizard stays on this step. Select is checked before search, so it is the one
            ' shown when both fail.
            If Not ValidateSelectCommand() Then
                CommandTabControl.SelectedTab = SelectCommand
                Exit Sub
            End If
            'validate the search command if it wasnt filled out
            If ValidateSearchCommand() = False Then
                CommandTabControl.SelectedTab = SearchCommand
                Exit Sub
            End If
            'validate update command if it isnt filled in
            If ValidateUpdateCommand() = False Then
                ' Update, insert and delete are optional. A command that fails validation is set
                ' to Nothing here instead of blocking the wizard, so later steps must allow these
                ' three to be missing.
                ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand = Nothing
            End If
            'validate insert command if it isnt filled in
            If ValidateInsertCommand() = False Then
                ConnectionBuilderInstance.DataSource.DLClass.InsertCommand = Nothing
            End If
            'validate delete command if it isnt filled in
            If ValidateDeleteCommand() = False Then
                ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand = Nothing
            End If
            'load the parameter form
            If ParameterBuilderInstance Is Nothing Then
                ' The parameter form is created once and reused. Going back and forward keeps its
                ' state, and SetupParamersGrid below rebuilds the grid from the current commands.
                ParameterBuilderInstance = New ParameterBuilderForm
            End If
            ' This form is hidden, not closed, so its choices survive if the user comes back to
            ' it.
            Hide()
            ParameterBuilderInstance.TopMost = True
            ParameterBuilderInstance.SetupParamersGrid()
            ParameterBuilderInstance.AcceptButton = ParameterBuilderInstance.btnNext
            ParameterBuilderInstance.Show()
            ParameterBuilderInstance.BringToFront()
        Catch ex As Exception
            DisplayException(ex, Me)
        End Try
    End Sub


    Private Sub LoadSql(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLoadSQL.Click, btnLoadInsertSQL.Click, btnLoadDeleteSQL.Click, btnLoadUpdateSQL.Click, btnLoadSearchSQL.Click
        Try
            Dim result As DialogResult
            ' The target box comes from the button's Tag, so a new load button needs its Tag set
            ' in CommandBuilderForm_Load.
            Dim sqlTextBox As RichTextBox = CType(sender.tag, System.Windows.Forms.RichTextBox)
            dlgOpen.Filter = "Solution Files (*.sql)|*.sql|All Files (*.*)|*.*"
            dlgOpen.AddExtension = True
            dlgOpen.FileName = String.Empty
            result = dlgOpen.ShowDialog
            If result = DialogResult.OK Then
                ' The file is read as plain text, not RTF, and replaces whatever is in the box.
                sqlTextBox.LoadFile(dlgOpen.FileName, RichTextBoxStreamType.PlainText)
                dlgOpen.Dispose()
            End If
        Catch ex As Exception
            DisplayException(ex, Me)
        End Try
    End Sub

    Private Sub chkReadOnly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkReadOnly.CheckedChanged
        Try
            ' The read-only flag and the tabs are switched together, so what can be edited always
            ' matches DataSource.IsReadOnly.
            If chkReadOnly.Checked = True Then
                DisableTabs()
                ConnectionBuilderInstance.DataSource.IsReadOnly = True
            Else
                EnableTabs()
                ConnectionBuilderInstance.DataSource.IsReadOnly = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A wait cursor is shown during creation and always reset in Finally.
    ''' </summary>
    Private Sub bntFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bntFinish.Click
        Try
            Cursor = Cursors.WaitCursor

            ' Finish uses only the table chosen on the select tab. Exit Sub inside Try still runs
            ' the Finally block, so the wait cursor is reset.
            If tvwTables.SelectedNode Is Nothing Then
                MessageBox.Show("You must select a table")
                Exit Sub
            End If

            UtilityManager.CreateDataEntryDataSourceFromTable(tvwTables.SelectedNode.Text, ProjectName)
            ' Closing ConnectionBuilderInstance ends the wizard here, without going through the
            ' parameter step.
            ConnectionBuilderInstance.Close()

        Catch ex As Exception
            DisplayException(ex, Me)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

#End Region

    Private Sub tvwSearchColumns_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwSearchColumns.AfterSelect
        'set the select image
        e.Node.SelectedImageIndex = e.Node.ImageIndex
    End Sub

    Private Sub tvwUpdateColumns_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwUpdateColumns.AfterSelect
        'set the select image
        e.Node.SelectedImageIndex = e.Node.ImageIndex
    End Sub

    Private Sub tvwInsertColumns_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwInsertColumns.AfterSelect
        'set the select image
        e.Node.SelectedImageIndex = e.Node.ImageIndex
    End Sub

    Private Sub tvwDeleteColumns_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwDeleteColumns.AfterSelect
        'set the select image
        e.Node.SelectedImageIndex = e.Node.ImageIndex
    End Sub
End Class

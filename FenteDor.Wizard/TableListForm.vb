' A wizard step lists a database's tables as checkable nodes in a tree view and passes the checked
' names on to the table-relations step. LoadTables opens a connection of the provider's type,
' using ConnectionBuilderInstance, reads the "Tables" schema collection and filters its rows with
' rules that differ per provider. btnNext_Click calls GetTableList to copy the checked node texts
' into TableList, then hands that same collection to TableRelationsForm. LoadTables must run
' before the user can choose anything, because it is the only place the tree gets filled.
Imports FenteDor.Wizard.Program.WizardEnum
Imports System.Windows.Forms
Imports System.Data.OleDb

Public Class TableListForm
    Inherits WizardTemplate
    ''' <summary>
    ''' Filled only by GetTableList. The same instance is assigned to
    ''' TableRelationsInstance.TableList, so a later refill here is also seen by that form.
    ''' </summary>
    Private TableList As New Collections.Specialized.StringCollection()

#Region "Public Procedure"
    ''' <summary>
    ''' load tables from connection and add them to treeview
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub LoadTables()
        ' The tree is rebuilt from scratch on each call, so calling it again does not duplicate
        ' nodes.
        tvwTables.Nodes.Clear()
        ' Repainting stays suspended until EndUpdate after the Select. Each case catches its own
        ' exceptions, so a failed connection still reaches EndUpdate.
        tvwTables.BeginUpdate()
        Dim tnode As TreeNode
        ' The provider picks the connection class and the schema columns used for filtering. A
        ' provider with no matching case leaves the tree empty.
        Select Case ConnectionBuilderInstance.Connection.Provider
            Case EnumerationManager.ProviderType.SQLServer
                Dim myConnection As New SqlClient.SqlConnection
                Try
                    Me.Cursor = Cursors.WaitCursor
                    myConnection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    myConnection.Open()
                    Dim myTable As DataTable = myConnection.GetSchema("Tables")
                    For Each row As DataRow In myTable.Rows
                        ' Only "BASE TABLE" rows are kept, so views are excluded. The SYS prefix
                        ' check runs on the upper-cased name, so "sysdiagrams" and also
                        ' "System_Log" are both skipped.
                        If row("TABLE_TYPE").ToString.ToUpper = "BASE TABLE" Then
                            If Not row("TABLE_NAME").ToString.ToUpper.StartsWith("SYS", StringComparison.Ordinal) Then
                                ' In evaluation mode only names accepted by
                                ' NorthwindTables.Contains are shown. The check uses the name in
                                ' its original case.
                                If IsEvaluation() Then
                                    If NorthwindTables.Contains(row("TABLE_NAME").ToString) Then
                                        tnode = New TreeNode
                                        tnode.Text = row("TABLE_NAME").ToString
                                        tnode.ImageIndex = 0
                                        tvwTables.Nodes.Add(tnode)
                                    End If
                                Else
                                    tnode = New TreeNode
                                    tnode.Text = row("TABLE_NAME").ToString
                                    tnode.ImageIndex = 0
                                    tvwTables.Nodes.Add(tnode)
                                End If
                            End If
                        End If
                    Next
                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    ' The connection is closed only if Open succeeded. The cursor is reset whether
                    ' loading worked or failed.
                    If myConnection.State = ConnectionState.Open Then
                        myConnection.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try

            Case EnumerationManager.ProviderType.Oracle
                Dim myConnection As New OracleClient.OracleConnection
                Try
                    Me.Cursor = Cursors.WaitCursor
                    myConnection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    myConnection.Open()
                    Dim myTable As DataTable = myConnection.GetSchema("Tables")
                    For Each row As DataRow In myTable.Rows
                        ' Oracle's schema rows use a TYPE column. Every row whose type is not
                        ' SYSTEM, in any case, is listed.
                        If row("TYPE").ToString.ToUpper <> "SYSTEM" Then
                            If IsEvaluation() Then
                                If NorthwindTables.Contains(row("TABLE_NAME").ToString) Then
                                    tnode = New TreeNode
                                    tnode.Text = row("TABLE_NAME").ToString
                                    tnode.ImageIndex = 0
                                    tvwTables.Nodes.Add(tnode)
                                End If
                            Else
                                tnode = New TreeNode
                                tnode.Text = row("TABLE_NAME").ToString
                                tnode.ImageIndex = 0
                                tvwTables.Nodes.Add(tnode)
                            End If
                        End If
                    Next
                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    If myConnection.State = ConnectionState.Open Then
                        myConnection.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try

            Case EnumerationManager.ProviderType.ODBC
                Dim myConnection As New Odbc.OdbcConnection
                Try
                    Me.Cursor = Cursors.WaitCursor
                    myConnection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    myConnection.Open()
                    Dim myTable As DataTable = myConnection.GetSchema("Tables")
                    For Each row As DataRow In myTable.Rows
                        ' ODBC lists everything except system tables, views included. This branch
                        ' has no evaluation-mode filter.
                        If row("TABLE_TYPE").ToString.ToUpper <> "SYSTEM TABLE" Then
                            tnode = New TreeNode
                            tnode.Text = row("TABLE_NAME").ToString
                            tnode.ImageIndex = 0
                            tvwTables.Nodes.Add(tnode)
                        End If
                    Next
                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    If myConnection.State = ConnectionState.Open Then
                        myConnection.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try

            ' Access, Excel and Text sources all go through OLE DB. Only rows whose TABLE_TYPE is
            ' exactly "TABLE", case-sensitive, are kept, so views and system tables are left out.
            Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access, EnumerationManager.ProviderType.Excel, EnumerationManager.ProviderType.Text
                Dim myConnection As New OleDbConnection
                Try
                    Me.Cursor = Cursors.WaitCursor
                    myConnection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    myConnection.Open()
                    Dim myTable As DataTable = myConnection.GetSchema("Tables")
                    For Each row As DataRow In myTable.Rows
                        If row("TABLE_TYPE").ToString = "TABLE" Then
                            If IsEvaluation() Then
                                If NorthwindTables.Contains(row("TABLE_NAME").ToString) Then
                                    tnode = New TreeNode
                                    tnode.Text = row("TABLE_NAME").ToString
                                    tnode.ImageIndex = 0
                                    tvwTables.Nodes.Add(tnode)
                                End If
                            Else
                                tnode = New TreeNode
                                tnode.Text = row("TABLE_NAME").ToString
                                tnode.ImageIndex = 0
                                tvwTables.Nodes.Add(tnode)
                            End If
                        End If
                    Next
                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    If myConnection.State = ConnectionState.Open Then
                        myConnection.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try
        End Select
        tvwTables.EndUpdate()
    End Sub
#End Region

#Region "Controls Event"
    Private Sub bntFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bntFinish.Click
    End Sub
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        ' The wizard is closed through ConnectionBuilderInstance only after the user answers Yes.
        ' Answering No leaves this form as it was.
        If MessageBox.Show("Are you sure you want to cancel?", "Cancel", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            ConnectionBuilderInstance.Close()
        End If
    End Sub

    Private Sub btnPrevious_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrevious.Click
        Try
            'hide current form
            Me.Hide()

            ' The previous step depends on WizardType: a Datasource wizard returns to
            ' SingleSelectionInstance, a Project wizard to LookupListInstance. A step is shown
            ' only if its instance exists.
            Select Case WizardType
                Case Datasource
                    If SingleSelectionInstance IsNot Nothing Then
                        SingleSelectionInstance.Show()
                        SingleSelectionInstance.BringToFront()
                    End If
                Case Project
                    If LookupListInstance IsNot Nothing Then
                        LookupListInstance.Show()
                        LookupListInstance.BringToFront()
                    End If
            End Select
        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' All tables and views will be selected
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mnuSellectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSellectAll.Click
        Try
            ' SourceControl is the control the context menu was opened on. Any failure, such as a
            ' bad cast, is ignored. Only top-level nodes are checked, which are the only nodes
            ' LoadTables adds.
            Dim tv As TreeView = CType(ColumnContextMenu.SourceControl, TreeView)
            For i As Integer = 0 To tv.Nodes.Count - 1
                tv.Nodes(i).Checked = True
            Next
        Catch

        End Try
    End Sub
    ''' <summary>
    ''' All tables and views will be deselected
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mnuDeselectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDeselectAll.Click
        Try
            ' Mirrors the select-all handler: it unchecks every top-level node in the tree the
            ' menu was opened on and ignores errors.
            Dim tv As TreeView = CType(ColumnContextMenu.SourceControl, TreeView)
            For i As Integer = 0 To tv.Nodes.Count - 1
                tv.Nodes(i).Checked = False
            Next
        Catch

        End Try
    End Sub

    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNext.Click
        'start processing
        Me.Cursor = Cursors.WaitCursor

        ' GetTableList's Finally sets the cursor back to Default, so the wait cursor set just
        ' above does not last through the rest of this handler.
        GetTableList()

        'make sure they actually selected at least one table
        If TableList.Count = 0 Then
            MessageBox.Show("You must select at least one table")
            Return
        End If

        ' The relations form is created once and reused, so going back and forward keeps the same
        ' instance. TableList is reassigned before GetTableRelations so that call sees the current
        ' selection.
        If TableRelationsInstance Is Nothing Then TableRelationsInstance = New TableRelationsForm()
        TableRelationsInstance.TableList = TableList
        TableRelationsInstance.GetTableRelations()

        Me.Hide()
        ' TopMost keeps the next step in front after this form is hidden.
        TableRelationsInstance.TopMost = True
        TableRelationsInstance.Show()
        TableRelationsInstance.BringToFront()

    End Sub

    ''' <summary>
    ''' Rebuilds TableList from the checked top-level nodes, in tree order. For example, if Orders
    ''' and Customers are checked among three nodes, TableList ends up holding those two names in
    ''' that order.
    ''' </summary>
    Public Sub GetTableList()
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Clearing first stops names from earlier Next clicks from piling up or staying after
            ' they are unchecked.
            TableList.Clear()
            For Each tnode As TreeNode In tvwTables.Nodes
                If tnode.Checked = True Then TableList.Add(tnode.Text)
            Next
        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

#End Region
End Class

' Drives the command builder wizard's source choice (table, stored procedure or free SQL) for the
' select, update, insert, delete and search commands, and fills a column tree from a chosen
' table's schema. Radio button changes switch which group boxes and load buttons are visible, and
' call LoadTables or LoadStoredProcedures only while the matching tree is still empty.
' ViewColumTables opens a provider-specific connection from ConnectionBuilderInstance and runs a
' query only to read its schema table. It turns each column into a TreeNode whose Tag carries a
' ColumnManager with name, size, provider type, mapped .NET type and key flags. The navigation
' handlers go back to SingleSelectionInstance or ConnectionBuilderInstance, depending on whether
' an existing data source is set.
Imports System.Data.SqlClient
Imports System.Data.OracleClient
Imports FenteDor.Services

Partial Public Class CommandBuilderForm
    Inherits WizardTemplate

    ''' <summary>
    ''' Declared WithEvents so that Handles clauses in this class can bind to the control's events;
    ''' the three search radio buttons below are bound this way by CommandTypeChanged.
    ''' </summary>
    Public WithEvents CommandTabControl As System.Windows.Forms.TabControl
    Public WithEvents optSearchSQL As System.Windows.Forms.RadioButton
    Public WithEvents optSearchSP As System.Windows.Forms.RadioButton
    Public WithEvents optSearchTable As System.Windows.Forms.RadioButton

#Region "Radion buttons options on click"
    ''' <summary>
    ''' One handler serves all fifteen radio buttons: five command kinds times three source modes.
    ''' It dispatches on the control's Name string, so renaming a button in the designer makes it
    ''' match no Case and silently do nothing.
    ''' </summary>
    Private Sub CommandTypeChanged(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles optInsertSP.CheckedChanged, _
    optSelectSP.CheckedChanged, optSelectSQL.CheckedChanged, optSelectTable.CheckedChanged, _
     optUpdateSQL.CheckedChanged, optUpdateSP.CheckedChanged, _
    optUpdateTable.CheckedChanged, optInsertSQL.CheckedChanged, _
    optInsertTable.CheckedChanged, optDeleteSQL.CheckedChanged, _
    optDeleteSP.CheckedChanged, optDeleteTable.CheckedChanged, _
    optSearchTable.CheckedChanged, optSearchSP.CheckedChanged, _
    optSearchSQL.CheckedChanged
        Try
            Dim Radio As RadioButton = CType(sender, RadioButton)
            ' CheckedChanged fires for the button being unchecked as well as the one being
            ' checked; acting only on the checked one stops the group visibility from being set
            ' twice in one switch.
            If Radio.Checked Then
                Select Case Radio.Name
                    'Select
                    Case Is = "optSelectTable"
                        Me.grpSelectTables.Visible = True
                        Me.grpSelectSQL.Visible = False
                        Me.grpSelectSP.Visible = False
                        Me.btnLoadSQL.Visible = False
                        ' Tables are loaded only while the tables tree is empty, so returning to
                        ' table mode keeps the earlier list and any selection in it. The column
                        ' tree is cleared first so no columns from an earlier table remain beside
                        ' a fresh table list.
                        If Me.tvwTables.Nodes.Count = 0 Then
                            Me.tvwColumns.Nodes.Clear()
                            Me.LoadTables()
                        End If
                    Case Is = "optSelectSP"
                        Me.grpSelectTables.Visible = False
                        Me.grpSelectSP.Visible = True
                        Me.grpSelectSQL.Visible = False
                        Me.btnLoadSQL.Visible = False
                        ' Same lazy rule as for tables: stored procedures are fetched only the
                        ' first time this tree has no nodes.
                        If Me.tvwSP.Nodes.Count = 0 Then
                            Me.LoadStoredProcedures()
                        End If
                    ' The SQL mode loads nothing; it only reveals the SQL group and its load
                    ' button.
                    Case Is = "optSelectSQL"
                        Me.grpSelectTables.Visible = False
                        Me.grpSelectSP.Visible = False
                        Me.grpSelectSQL.Visible = True
                        Me.btnLoadSQL.Visible = True
                        ' Update Command
                    Case Is = "optUpdateTable"
                        Me.grpUpdateTable.Visible = True
                        Me.grpUpdateSQL.Visible = False
                        Me.grpUpdateSP.Visible = False
                        Me.btnLoadUpdateSQL.Visible = False
                        If Me.tvwUpdateTables.Nodes.Count = 0 Then
                            Me.tvwUpdateColumns.Nodes.Clear()
                            Me.LoadTables()
                        End If
                    Case Is = "optUpdateSP"
                        Me.grpUpdateTable.Visible = False
                        Me.grpUpdateSQL.Visible = False
                        Me.grpUpdateSP.Visible = True
                        Me.btnLoadUpdateSQL.Visible = False
                        If Me.tvwUpdateSP.Nodes.Count = 0 Then
                            Me.LoadStoredProcedures()
                        End If
                    Case Is = "optUpdateSQL"
                        Me.grpUpdateTable.Visible = False
                        Me.grpUpdateSQL.Visible = True
                        Me.grpUpdateSP.Visible = False
                        Me.btnLoadUpdateSQL.Visible = True
                        'Insert command
                    Case Is = "optInsertTable"
                        Me.grpInsertTables.Visible = True
                        Me.grpInsertSQL.Visible = False
                        Me.grpInsertSP.Visible = False
                        Me.btnLoadInsertSQL.Visible = False
                        If Me.tvwInsertTables.Nodes.Count = 0 Then
                            Me.tvwInsertColumns.Nodes.Clear()
                            Me.LoadTables()
                        End If
                    Case Is = "optInsertSP"
                        Me.grpInsertTables.Visible = False
                        Me.grpInsertSQL.Visible = False
                        Me.grpInsertSP.Visible = True
                        Me.btnLoadInsertSQL.Visible = False
                        If Me.tvwInsertSP.Nodes.Count = 0 Then
                            Me.LoadStoredProcedures()
                        End If
                    Case Is = "optInsertSQL"
                        Me.grpInsertTables.Visible = False
                        Me.grpInsertSQL.Visible = True
                        Me.grpInsertSP.Visible = False
                        Me.btnLoadInsertSQL.Visible = True
                        ' Delete command
                    Case Is = "optDeleteTable"
                        Me.grpDeleteTables.Visible = True
                        Me.grpDeleteSQL.Visible = False
                        Me.grpDeleteSP.Visible = False
                        Me.btnLoadDeleteSQL.Visible = False
                        If Me.tvwDeleteTables.Nodes.Count = 0 Then
                            Me.tvwDeleteColumns.Nodes.Clear()
                            Me.LoadTables()
                        End If
                    Case Is = "optDeleteSP"
                        Me.grpDeleteTables.Visible = False
                        Me.grpDeleteSQL.Visible = False
                        Me.grpDeleteSP.Visible = True
                        Me.btnLoadDeleteSQL.Visible = False
                        If Me.tvwDeleteSP.Nodes.Count = 0 Then
                            Me.LoadStoredProcedures()
                        End If
                    Case Is = "optDeleteSQL"
                        Me.grpDeleteTables.Visible = False
                        Me.grpDeleteSQL.Visible = True
                        Me.grpDeleteSP.Visible = False
                        Me.btnLoadDeleteSQL.Visible = True
                        'Search commands
                    Case Is = "optSearchTable"
                        Me.grpSearchTables.Visible = True
                        Me.grpSearchSQL.Visible = False
                        Me.grpSearchSP.Visible = False
                        Me.btnLoadSearchSQL.Visible = False
                        If Me.tvwSearchTables.Nodes.Count = 0 Then
                            Me.tvwSearchColumns.Nodes.Clear()
                            Me.LoadTables()
                        End If
                    Case Is = "optSearchSP"
                        Me.grpSearchTables.Visible = False
                        Me.grpSearchSQL.Visible = False
                        Me.grpSearchSP.Visible = True
                        Me.btnLoadSearchSQL.Visible = False
                        If Me.tvwSearchSP.Nodes.Count = 0 Then
                            Me.LoadStoredProcedures()
                        End If
                    Case Is = "optSearchSQL"
                        Me.grpSearchTables.Visible = False
                        Me.grpSearchSQL.Visible = True
                        Me.grpSearchSP.Visible = False
                        Me.btnLoadSearchSQL.Visible = True

                End Select
            End If

        Catch ex As Exception
            ' Any failure in switching panels or loading lists is shown to the user instead of
            ' escaping the event handler.
            UtilityManager.DisplayException(ex, Me)
        End Try

    End Sub

#End Region

#Region "Set Navigation buttons"

    ''' <summary>
    ''' On Yes it closes ConnectionBuilderInstance rather than Me; on No nothing changes and the
    ''' wizard stays where it is.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Dim dr As DialogResult
        dr = MessageBox.Show("Are you sure you want to cancel?", "Cancel", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If dr = DialogResult.Yes Then
            ConnectionBuilderInstance.Close()

        End If
    End Sub

    ''' <summary>
    ''' The previous step depends on how the wizard was entered. Without an existing data source it
    ''' goes back to the single-selection wizard, otherwise to the connection builder. This form is
    ''' hidden, not closed, so its state survives a later return.
    ''' </summary>
    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        Try
            If ConnectionBuilderInstance.ExistingDataSource Is Nothing Then
                Me.Hide()
                'Shows the SingleSelection Wizard 
                If SingleSelectionInstance IsNot Nothing Then
                    SingleSelectionInstance.Show()
                    SingleSelectionInstance.BringToFront()
                End If

            Else
                Me.Hide()
                If ConnectionBuilderInstance IsNot Nothing Then
                    ConnectionBuilderInstance.Show()
                    ConnectionBuilderInstance.BringToFront()
                End If
            End If


        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        Finally
            ' Resets the cursor whether or not showing the previous form threw.
            Me.Cursor = Cursors.Default
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Rebuilds tvwColumns with one node per column of TableName for whichever provider the
    ''' connection uses. tvwTables must have a SelectedNode, because its unbracketed text, not
    ''' TableName, is what the key lookups receive. Each node's Tag holds the ColumnManager built
    ''' for that column, so later code can read the metadata back from the checked nodes.
    ''' </summary>
    Private Sub ViewColumTables(ByVal TableName As String, ByVal tvwTables As System.Windows.Forms.TreeView, _
                ByVal tvwColumns As System.Windows.Forms.TreeView)
        tvwColumns.Visible = True
        Dim newNode As TreeNode
        Dim isPk As Boolean = False
        Dim isFk As Boolean = False
        Dim dtSchema As DataTable
        'Clear collection
        ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ColumList.Clear()
        ' Names with spaces are bracketed so the query parses: "Order Details" becomes "[Order
        ' Details]". A name without spaces is used unchanged.
        If TableName.IndexOf(" ") <> -1 Then
            TableName = "[" & TableName & "]"
        End If
        ' Only SQL Server, Oracle, ODBC and the OLE DB family (OLE DB, Access, Excel, text) are
        ' handled; any other provider leaves the column tree as it was.
        Select Case ConnectionBuilderInstance.Connection.Provider
            'SQL Server
            Case EnumerationManager.ProviderType.SQLSERVER
                Dim sqlConn As New SqlConnection
                Try
                    Me.Cursor = Cursors.WaitCursor
                    sqlConn.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    sqlConn.Open()
                    tvwColumns.Nodes.Clear()
                    tvwColumns.BeginUpdate()
                    ' The query exists only to get a reader whose schema table describes the
                    ' columns. GetSchemaTable yields one row per column with ColumnName,
                    ' ColumnSize and ProviderType, which the loop below reads.
                    Dim cmdTable As New SqlCommand("Select * from " & TableName, sqlConn)
                    Dim reader As SqlDataReader = cmdTable.ExecuteReader
                    dtSchema = reader.GetSchemaTable
                    ' Reader and connection are closed before the loop. The Finally block closes
                    ' the connection only when it is still open, so the close here is not
                    ' repeated.
                    reader.Close()
                    sqlConn.Close()
                    For Each drColumns As DataRow In dtSchema.Rows
                        Dim cm As New ColumnManager
                        newNode = New TreeNode
                        newNode.Text = drColumns.Item("ColumnName").ToString
                        cm.ColumnName = drColumns.Item("ColumnName").ToString
                        cm.ColumnSize = drColumns.Item("ColumnSize").ToString
                        ' ProviderType holds the SqlDbType value. Its enum name, such as
                        ' "VarChar", is the string handed to GetNETTypeFromSQLType to obtain the
                        ' .NET type name.
                        cm.SqlDataType = CType(drColumns.Item("ProviderType"), System.Data.SqlDbType)
                        'Set the type as string
                        cm.DataType = UtilityManager.GetNETTypeFromSQLType(cm.SqlDataType.ToString())
                        ' The primary key test runs first, so a column that is both a primary and
                        ' a foreign key is shown and flagged as primary key only. In this branch
                        ' IsForeignKey is not even called for such a column.
                        If SchemaManager.IsPrimaryKey(ConnectionBuilderInstance.Connection.OledbConnectionString, drColumns.Item("ColumnName").ToString, tvwTables.SelectedNode.Text) Then
                            newNode.ImageIndex = 2
                            ' Primary key columns start checked, with image 2; foreign keys get
                            ' image 4 and plain columns image 3.
                            newNode.Checked = True
                            cm.IsPrimaryKey = True
                        ElseIf SchemaManager.IsForeignKey(ConnectionBuilderInstance.Connection.OledbConnectionString, drColumns.Item("ColumnName").ToString, tvwTables.SelectedNode.Text) Then
                            newNode.ImageIndex = 4
                            cm.IsForeignKey = True
                        Else
                            newNode.ImageIndex = 3
                        End If

                        ' The ColumnManager travels with the node, so anything that walks the tree
                        ' gets the column's metadata without another schema query.
                        newNode.Tag = cm
                        'Skip all Blobs
                        If Not cm.DataType.Contains("Byte[]") Then
                            tvwColumns.Nodes.Add(newNode)
                        End If
                    Next
                Catch ex As Exception
                    ' Any failure, including a missing SelectedNode on tvwTables, aborts the rest
                    ' of the loop. Columns added before the failure stay in the tree.
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    ' EndUpdate pairs with the BeginUpdate above so the tree repaints even after a
                    ' failure.
                    tvwColumns.EndUpdate()
                    If sqlConn.State = ConnectionState.Open Then
                        sqlConn.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try
                'Oracle
            Case EnumerationManager.ProviderType.ORACLE
                Dim oraConnection As New OracleConnection
                Try
                    Me.Cursor = Cursors.WaitCursor
                    oraConnection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    oraConnection.Open()
                    tvwColumns.Nodes.Clear()
                    tvwColumns.BeginUpdate()
                    ' Oracle does not accept square brackets, so a bracketed name is quoted
                    ' instead: "[Order Details]" becomes "Order Details" in double quotes.
                    Dim oraCmdTable As New OracleCommand("Select * from " & TableName.Replace("[", """").Replace("]", """"), oraConnection)
                    Dim readerOra As OracleDataReader = oraCmdTable.ExecuteReader
                    dtSchema = readerOra.GetSchemaTable
                    readerOra.Close()
                    For Each drColumns As DataRow In dtSchema.Rows
                        Dim cm As New ColumnManager
                        newNode = New TreeNode
                        newNode.Text = drColumns.Item("ColumnName").ToString
                        cm.ColumnName = drColumns.Item("ColumnName").ToString
                        ' A schema row that lacks a usable ColumnSize leaves the size unset
                        ' instead of stopping the column.
                        Try
                            cm.ColumnSize = drColumns.Item("ColumnSize").ToString
                        Catch ex As Exception

                        End Try
                        cm.OracleDataType = CType(drColumns.Item("ProviderType"), System.Data.OracleClient.OracleType)
                        'Set the type as string
                        cm.DataType = UtilityManager.GetNETTypeFromOracleType(cm.OracleDataType.ToString())
                        ' Both flags are reset per column, so a failed key lookup below cannot
                        ' carry the previous column's result into this one.
                        isPk = False
                        isFk = False
                        'This is needed to avoid errors during schema population
                        Try
                            isPk = SchemaManager.IsPrimaryKey(ConnectionBuilderInstance.Connection.OledbConnectionString, drColumns.Item("ColumnName").ToString, tvwTables.SelectedNode.Text)
                            isFk = SchemaManager.IsForeignKey(ConnectionBuilderInstance.Connection.OledbConnectionString, drColumns.Item("ColumnName").ToString, tvwTables.SelectedNode.Text)
                        Catch
                        End Try

                        ' Unlike the SQL Server branch, both lookups have already run, but the
                        ' ElseIf still makes the primary key win when both are true.
                        If isPk Then
                            newNode.ImageIndex = 2
                            newNode.Checked = True
                            cm.IsPrimaryKey = True
                        ElseIf isFk Then
                            newNode.ImageIndex = 4
                            cm.IsForeignKey = True
                        Else
                            newNode.ImageIndex = 3
                        End If

                        newNode.Tag = cm
                        ' No column is skipped here: binary columns are added like any other.
                        tvwColumns.Nodes.Add(newNode)
                    Next
                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    tvwColumns.EndUpdate()
                    If oraConnection.State = ConnectionState.Open Then
                        oraConnection.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try
            Case EnumerationManager.ProviderType.ODBC
                ' The ODBC branch follows the Oracle flow, except that the table name keeps its
                ' square brackets.
                Dim OdbcConnection As New Data.Odbc.OdbcConnection
                Try
                    Me.Cursor = Cursors.WaitCursor
                    OdbcConnection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    OdbcConnection.Open()
                    tvwColumns.Nodes.Clear()
                    tvwColumns.BeginUpdate()
                    Dim odbcCmdTable As New Data.Odbc.OdbcCommand("Select * from " & TableName, OdbcConnection)
                    Dim readerOdbc As Data.Odbc.OdbcDataReader = odbcCmdTable.ExecuteReader
                    dtSchema = readerOdbc.GetSchemaTable
                    readerOdbc.Close()
                    For Each drColumns As DataRow In dtSchema.Rows
                        Dim cm As New ColumnManager
                        newNode = New TreeNode
                        newNode.Text = drColumns.Item("ColumnName").ToString
                        cm.ColumnName = drColumns.Item("ColumnName").ToString
                        Try
                            cm.ColumnSize = drColumns.Item("ColumnSize").ToString
                        Catch ex As Exception

                        End Try
                        ' ProviderType is read as an OdbcType value, and its enum name is what
                        ' GetNETTypeFromOdbcType maps.
                        cm.OdbcDataType = CType(drColumns.Item("ProviderType"), System.Data.Odbc.OdbcType)
                        'Set the type as string
                        cm.DataType = UtilityManager.GetNETTypeFromOdbcType(cm.OdbcDataType.ToString())
                        isPk = False
                        isFk = False
                        'This is needed to avoid errors during schema population
                        Try
                            ' Key lookups use the OLE DB connection string for every provider, not
                            ' the ODBC one opened above.
                            isPk = SchemaManager.IsPrimaryKey(ConnectionBuilderInstance.Connection.OledbConnectionString, drColumns.Item("ColumnName").ToString, tvwTables.SelectedNode.Text)
                            isFk = SchemaManager.IsForeignKey(ConnectionBuilderInstance.Connection.OledbConnectionString, drColumns.Item("ColumnName").ToString, tvwTables.SelectedNode.Text)
                        Catch
                        End Try

                        If isPk Then
                            newNode.ImageIndex = 2
                            newNode.Checked = True
                            cm.IsPrimaryKey = True
                        ElseIf isFk Then
                            newNode.ImageIndex = 4
                            cm.IsForeignKey = True
                        Else
                            newNode.ImageIndex = 3
                        End If

                        newNode.Tag = cm
                        tvwColumns.Nodes.Add(newNode)
                    Next
                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    tvwColumns.EndUpdate()
                    If OdbcConnection.State = ConnectionState.Open Then
                        OdbcConnection.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try
            ' Access, Excel and text sources share the OLE DB code path, since all of them are
            ' opened through OleDbConnection.
            Case EnumerationManager.ProviderType.OLEDB, _
                EnumerationManager.ProviderType.ACCESS, _
                EnumerationManager.ProviderType.EXCEL, _
                EnumerationManager.ProviderType.TEXT
                Dim Conn As New Data.OleDb.OleDbConnection
                Try
                    Me.Cursor = Cursors.WaitCursor
                    Conn.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    Conn.Open()

                    ' Here the schema is read before the tree is cleared. If the query fails, the
                    ' previous columns remain in the tree.
                    Dim cmdTable As New Data.OleDb.OleDbCommand("Select * from " & TableName, Conn)
                    Dim reader As Data.OleDb.OleDbDataReader = cmdTable.ExecuteReader
                    dtSchema = reader.GetSchemaTable
                    reader.Close()

                    tvwColumns.Nodes.Clear()
                    tvwColumns.BeginUpdate()
                    For Each drColumns As DataRow In dtSchema.Rows
                        Dim cm As New ColumnManager
                        newNode = New TreeNode
                        newNode.Text = drColumns.Item("ColumnName").ToString
                        cm.ColumnName = drColumns.Item("ColumnName").ToString
                        Try
                            cm.ColumnSize = drColumns.Item("ColumnSize").ToString
                        Catch ex As Exception
                            'columnsize is missing
                        End Try
                        ' ProviderType is cast to OleDbType, and GetNETTypeFromOleDbType maps its
                        ' enum name to the .NET type string.
                        cm.OleDbDataType = CType(drColumns.Item("ProviderType"), System.Data.OleDb.OleDbType)
                        'Set the type as string
                        cm.DataType = UtilityManager.GetNETTypeFromOleDbType(cm.OleDbDataType.ToString())
                        isPk = False
                        isFk = False
                        'This is needed to avoid errors during schema population
                        Try
                            isPk = SchemaManager.IsPrimaryKey(ConnectionBuilderInstance.Connection.OledbConnectionString, drColumns.Item("ColumnName").ToString, tvwTables.SelectedNode.Text)
                            isFk = SchemaManager.IsForeignKey(ConnectionBuilderInstance.Connection.OledbConnectionString, drColumns.Item("ColumnName").ToString, tvwTables.SelectedNode.Text)
                        Catch
                        End Try

                        ' Same precedence as the other branches: a primary key column is checked
                        ' with image 2, a foreign key gets image 4 and any other column image 3.
                        If isPk Then
                            newNode.ImageIndex = 2
                            newNode.Checked = True
                            cm.IsPrimaryKey = True
                        ElseIf isFk Then
                            newNode.ImageIndex = 4
                            cm.IsForeignKey = True
                        Else
                            newNode.ImageIndex = 3
                        End If

                        newNode.Tag = cm
                        tvwColumns.Nodes.Add(newNode)

                    Next
                    ' In this branch EndUpdate runs only on the success path, after every column
                    ' has been added.
                    tvwColumns.EndUpdate()
                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    ' The connection is closed here only if it is still open, and the cursor is
                    ' restored after both success and failure.
                    If Conn.State = ConnectionState.Open Then
                        Conn.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try
        End Select
    End Sub

End Class

' Lets the user build a lookup by choosing a table or stored procedure and then a display column
' and a value column, and writes the result into Program.ConnectionBuilderInstance.Lookup.LPClass
' before handing over to the finish form. The two radio buttons fill tvwTables through LoadTables
' or LoadStoredProcedures. Selecting a node there fills tvwDisplayColumns and tvwValueColumns
' through ViewColumTables or GenerateSPColumns, and each column node carries a ColumnManager in
' its Tag. btnNext_Click validates the three selections, builds the select command from those Tags
' and shows LookupFinishForm. On load, a saved lookup in ExistingLookupDataSource is replayed
' through LoadSelectCommand to restore all three selections. Each listing or column load opens its
' own connection from the shared connection settings and picks SqlClient, OracleClient, Odbc or
' OleDb by provider type.
Imports FenteDor.Services
Imports System.Data.SqlClient
Imports System.Data.OracleClient
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Text
''' <summary>
''' The form declares no fields of its own. Its state is the three tree views, the two radio buttons
''' and the objects reached through Program, so the methods here communicate by what they leave
''' selected in tvwTables and in the column trees.
''' </summary>
Public Class LookupBuilderForm
#Region "Functions"

    ''' <summary>
    ''' Fills tvwTables with one node per table or view reported by the provider's Tables schema
    ''' collection, using image 0 for each. The provider type decides which client class is used and
    ''' which type column marks system objects. A provider type with no matching Case leaves the
    ''' tree empty. A failure is shown to the user, and any nodes already added stay in the tree.
    ''' </summary>
    Public Sub LoadTables()
        'Purpose     :   Load all the Objects in the database Given the connection string .
        'Inputs      :   None
        'Outputs     :   Return add all tables found.
        'Notes       :   None

        Dim tblTables As DataTable
        Dim tblNode As TreeNode
        Dim Row As DataRow
        ' Both trees are cleared so the column list of a previously selected object is not shown
        ' next to a new object list.
        tvwTables.Nodes.Clear()
        tvwDisplayColumns.Nodes.Clear()

        ' BeginUpdate stops the tree from repainting on each Add. The matching EndUpdate after End
        ' Select runs for every provider, because each branch catches its own exceptions.
        tvwTables.BeginUpdate()
        ' Each branch repeats the same steps with its own client class: open, read the schema
        ' collection, filter rows, add nodes, then close in Finally.
        Select Case Program.ConnectionBuilderInstance.Connection.Provider
            Case EnumerationManager.ProviderType.SQLServer
                Dim sqlConTables As New SqlConnection()
                Try
                    Me.Cursor = Cursors.WaitCursor

                    ' The connection string is read from Program.ConnectionBuilderInstance on
                    ' every call, so a changed connection is picked up the next time the list is
                    ' reloaded.
                    sqlConTables.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
                    sqlConTables.Open()
                    ' For SqlClient the Tables collection returns one row per table or view, with
                    ' TABLE_NAME and TABLE_TYPE columns.
                    tblTables = sqlConTables.GetSchema("Tables")
                    For Each Row In tblTables.Rows
                        ' Only rows typed BASE TABLE or VIEW are listed. ToUpper makes the match
                        ' case-insensitive, so a type reported as "view" is still kept.
                        If (Row("TABLE_TYPE").ToString.ToUpper = "BASE TABLE") OrElse (Row("TABLE_TYPE").ToString.ToUpper = "VIEW") Then
                            tblNode = New TreeNode
                            tblNode.Text = Row("TABLE_NAME").ToString
                            ' Image 0 marks a node as a table. Stored procedures use image 1, and
                            ' column nodes use 2, 3 and 4.
                            tblNode.ImageIndex = 0
                            tvwTables.Nodes.Add(tblNode)
                        End If
                    Next
                Catch ex As Exception
                    ' Nodes added before the error remain, so the list may be partial after a
                    ' failure.
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    'Clean up connection
                    If sqlConTables.State = ConnectionState.Open Then
                        sqlConTables.Close()
                    End If
                    ' Resetting the cursor in Finally keeps the wait cursor from sticking after an
                    ' error.
                    Me.Cursor = Cursors.Default
                End Try

            Case EnumerationManager.ProviderType.Oracle
                Dim oraConTables As New OracleConnection()
                Try
                    Me.Cursor = Cursors.WaitCursor
                    oraConTables.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
                    oraConTables.Open()
                    tblTables = oraConTables.GetSchema("Tables")
                    For Each Row In tblTables.Rows

                        ' The Oracle Tables collection carries its category in TYPE rather than
                        ' TABLE_TYPE. Every row not marked SYSTEM, in any letter case, is listed.
                        If Row("TYPE").ToString.ToUpper <> "SYSTEM" Then
                            tblNode = New TreeNode
                            tblNode.Text = Row("TABLE_NAME").ToString
                            tblNode.ImageIndex = 0
                            tvwTables.Nodes.Add(tblNode)
                        End If
                    Next
                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    'Clean up connection
                    If oraConTables.State = ConnectionState.Open Then
                        oraConTables.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try

            Case EnumerationManager.ProviderType.ODBC
                Dim odbcConTables As New OdbcConnection()
                Try
                    Me.Cursor = Cursors.WaitCursor
                    odbcConTables.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
                    odbcConTables.Open()
                    tblTables = odbcConTables.GetSchema("Tables")
                    For Each Row In tblTables.Rows
                        ' Here only SYSTEM TABLE rows are dropped, so views and any other table
                        ' type reported by the ODBC driver appear in the list.
                        If Row("TABLE_TYPE").ToString.ToUpper <> "SYSTEM TABLE" Then
                            tblNode = New TreeNode
                            tblNode.Text = Row("TABLE_NAME").ToString
                            tblNode.ImageIndex = 0
                            tvwTables.Nodes.Add(tblNode)
                        End If
                    Next
                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    'Clean up connection
                    If odbcConTables.State = ConnectionState.Open Then
                        odbcConTables.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try

            ' OLEDB, Access, Excel and Text sources all go through OleDbConnection, so only the
            ' connection string distinguishes them.
            Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access, EnumerationManager.ProviderType.Excel, EnumerationManager.ProviderType.Text

                Dim OledbConTables As New OleDbConnection()
                Try

                    Me.Cursor = Cursors.WaitCursor
                    OledbConTables.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
                    OledbConTables.Open()
                    tblTables = OledbConTables.GetSchema("Tables")
                    For Each Row In tblTables.Rows
                        ' Unlike the other branches this test has no ToUpper and is
                        ' case-sensitive. A row is dropped only when its type text is exactly
                        ' SYSTEM TABLE or SYSTEM VIEW.
                        If (Row("TABLE_TYPE").ToString <> "SYSTEM TABLE") AndAlso (Row("TABLE_TYPE").ToString <> "SYSTEM VIEW") Then
                            tblNode = New TreeNode
                            tblNode.Text = Row("TABLE_NAME").ToString
                            tblNode.ImageIndex = 0
                            tvwTables.Nodes.Add(tblNode)
                        End If
                    Next
                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    'Clean up connection
                    If OledbConTables.State = ConnectionState.Open Then
                        OledbConTables.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try
        End Select
        tvwTables.EndUpdate()
    End Sub

    ''' <summary>
    ''' Fills tvwTables with the provider's stored procedures, using image 1, by the same open,
    ''' read, filter and close steps as LoadTables. All three trees are cleared first, since any
    ''' column list belongs to the previous object. Excel and Text providers have no Case here, so
    ''' in stored procedure mode their list stays empty.
    ''' </summary>
    Public Sub LoadStoredProcedures()
        'Purpose     :   Load all stored procedures in the database.
        'Inputs      :   None
        'Outputs     :   Returns add all stopredures foud.
        'Notes       :   None 
        Dim tblProcedures As DataTable
        Dim tblNode As TreeNode
        Dim Row As DataRow
        tvwTables.Nodes.Clear()
        tvwDisplayColumns.Nodes.Clear()
        tvwValueColumns.Nodes.Clear()
        tvwTables.BeginUpdate()
        Select Case Program.ConnectionBuilderInstance.Connection.Provider
            Case EnumerationManager.ProviderType.SQLServer
                Dim sqlConTables As New SqlConnection()
                Try
                    Me.Cursor = Cursors.WaitCursor
                    sqlConTables.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
                    sqlConTables.Open()
                    tblProcedures = sqlConTables.GetSchema("Procedures")
                    For Each Row In tblProcedures.Rows
                        ' A row is kept only when ROUTINE_TYPE is PROCEDURE, which leaves out
                        ' functions, and its name does not begin with sp_ or dt_. The prefix test
                        ' is ordinal and therefore case-sensitive: "sp_Orders" is skipped while
                        ' "SP_Orders" is listed.
                        If (Row("ROUTINE_TYPE").ToString = "PROCEDURE") AndAlso (Not Row("ROUTINE_NAME").ToString.StartsWith("sp_", StringComparison.Ordinal)) AndAlso (Not Row("ROUTINE_NAME").ToString.StartsWith("dt_", StringComparison.Ordinal)) Then
                            tblNode = New TreeNode
                            tblNode.Text = Row("ROUTINE_NAME").ToString
                            tblNode.ImageIndex = 1
                            tvwTables.Nodes.Add(tblNode)
                        End If
                    Next
                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    'Clean up connection
                    If sqlConTables.State = ConnectionState.Open Then
                        sqlConTables.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try

            Case EnumerationManager.ProviderType.Oracle
                Dim oraConTables As New OracleConnection()
                Try
                    Me.Cursor = Cursors.WaitCursor
                    oraConTables.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
                    oraConTables.Open()
                    tblProcedures = oraConTables.GetSchema("Procedures")
                    ' No filter is applied for Oracle. Each row of the Procedures collection
                    ' becomes a node named from OBJECT_NAME.
                    For Each Row In tblProcedures.Rows

                        tblNode = New TreeNode
                        tblNode.Text = Row("OBJECT_NAME").ToString
                        tblNode.ImageIndex = 1
                        tvwTables.Nodes.Add(tblNode)
                    Next
                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    'Clean up connection
                    If oraConTables.State = ConnectionState.Open Then
                        oraConTables.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try

            Case EnumerationManager.ProviderType.ODBC
                Dim odbcConTables As New OdbcConnection()
                Try
                    Me.Cursor = Cursors.WaitCursor
                    odbcConTables.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
                    odbcConTables.Open()
                    tblProcedures = odbcConTables.GetSchema("Procedures")
                    ' Mid is one-based and returns an empty string for a name shorter than two
                    ' characters, so such a name passes the sq_ test and is listed. "~sq_cForm1"
                    ' gives "sq_" and is skipped.
                    For Each Row In tblProcedures.Rows
                        ' Access lists its hidden queries as ~sq_..., so "sq_" is looked for from the
                        ' second character.
                        If (Mid(Row("PROCEDURE_NAME").ToString, 2, 3) <> "sq_") AndAlso (Not Row("PROCEDURE_NAME").ToString.StartsWith("sp_", StringComparison.Ordinal)) AndAlso (Not Row("PROCEDURE_NAME").ToString.StartsWith("dt_", StringComparison.Ordinal)) Then
                            tblNode = New TreeNode
                            tblNode.Text = Row("PROCEDURE_NAME").ToString
                            tblNode.ImageIndex = 1
                            tvwTables.Nodes.Add(tblNode)
                        End If
                    Next
                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    'Clean up connection
                    If odbcConTables.State = ConnectionState.Open Then
                        odbcConTables.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try

            Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access
                Dim OledbConTables As New OleDbConnection()
                Try
                    Me.Cursor = Cursors.WaitCursor
                    OledbConTables.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
                    OledbConTables.Open()
                    tblProcedures = OledbConTables.GetSchema("Procedures")
                    For Each Row In tblProcedures.Rows
                        ' Only rows whose PROCEDURE_TYPE reads as the text "3" are listed, and the
                        ' same sp_ and dt_ prefixes are excluded as for SQL Server.
                        If (Row("PROCEDURE_TYPE").ToString = "3") AndAlso (Not Row("PROCEDURE_NAME").ToString.StartsWith("sp_", StringComparison.Ordinal)) AndAlso (Not Row("PROCEDURE_NAME").ToString.StartsWith("dt_", StringComparison.Ordinal)) Then
                            tblNode = New TreeNode
                            tblNode.Text = Row("PROCEDURE_NAME").ToString
                            tblNode.ImageIndex = 1
                            tvwTables.Nodes.Add(tblNode)
                        End If
                    Next
                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    'Clean up connection
                    If OledbConTables.State = ConnectionState.Open Then
                        OledbConTables.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try
        End Select
        tvwTables.EndUpdate()
    End Sub

    ''' <summary>
    ''' Fills tvwColumns with one node per column of TableName by running a select on it and reading
    ''' the reader's schema table. Each node's Tag gets a ColumnManager holding the column name,
    ''' provider type, mapped .NET type and key flags. Primary keys get image 2 and start checked,
    ''' foreign keys get image 4, and other columns get image 3. The key lookups name the table by
    ''' tvwTables.SelectedNode.Text rather than by TableName, so a node must be selected in
    ''' tvwTables when this runs. The method is called once per column tree, so each tree gets its
    ''' own ColumnManager objects.
    ''' </summary>
    Private Sub ViewColumTables(ByVal TableName As String, ByVal tvwTabes As TreeView, ByVal tvwColumns As TreeView)
        'Purpose     :   Load all the Columns  for the given table.
        'Inputs      :   Table, tree view with all the tables , Tree view to load the Column.
        'Outputs     :   Return all tables found.
        'Notes       :   None
        tvwColumns.Visible = True
        Dim ColumnTreeNode As TreeNode
        Dim IsPrimaryKey As Boolean = False
        Dim IsForeignKey As Boolean = False

        ' Any name containing a space is wrapped in brackets so the query text treats it as one
        ' identifier. For example, Order Details becomes [Order Details]. Other characters are
        ' left as they are.
        If TableName.IndexOf(" ") <> -1 Then
            TableName = "[" + TableName + "]"
        End If
        ' The provider branches differ in how identifiers are quoted, which enum the provider type
        ' code is cast to, and whether a failing key lookup stops the loop.
        Select Case Program.ConnectionBuilderInstance.Connection.Provider
            Case EnumerationManager.ProviderType.SQLServer
                Dim sqlConView As New SqlConnection()
                Try
                    Me.Cursor = Cursors.WaitCursor
                    sqlConView.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
                    sqlConView.Open()

                    ' The tree is cleared only after Open succeeds, so a connection failure leaves
                    ' the previous columns in place.
                    tvwColumns.Nodes.Clear()
                    tvwColumns.BeginUpdate()
                    ' The query runs only so the reader can describe its result columns. No row is
                    ' read before the reader is closed.
                    Dim sqlCmd As New SqlCommand("Select * from " & TableName, sqlConView)
                    Dim sqldr As SqlDataReader = sqlCmd.ExecuteReader()
                    'Get schema of table
                    Dim tblSchema As DataTable = sqldr.GetSchemaTable
                    ' The reader and the SqlClient connection are closed before the loop. The key
                    ' lookups below are given the OLE DB connection string instead.
                    sqldr.Close()
                    'Clean up connection
                    sqlConView.Close()

                    Dim Row As DataRow
                    For Each Row In tblSchema.Rows
                        Dim objColumn As New ColumnManager
                        ColumnTreeNode = New TreeNode
                        ColumnTreeNode.Text = Row("ColumnName").ToString
                        objColumn.ColumnName = Row("ColumnName").ToString
                        ' ProviderType in the schema table is the provider's numeric type code. It
                        ' is cast to SqlDbType, and the enum name is handed to
                        ' GetNETTypeFromSQLType to obtain the .NET type.
                        objColumn.SqlDataType = CType(Row("ProviderType"), System.Data.SqlDbType)
                        objColumn.DataType = UtilityManager.GetNETTypeFromSQLType(objColumn.SqlDataType.ToString)
                        ' The primary key is tested first, and the foreign key check runs only
                        ' when that is false. In this SQL Server branch the lookups have no Try of
                        ' their own, so an exception from either ends the whole loop through the
                        ' outer Catch and later columns are not added.
                        If SchemaManager.IsPrimaryKey(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, Row("ColumnName").ToString, tvwTables.SelectedNode.Text) Then
                            ColumnTreeNode.ImageIndex = 2
                            ' Primary key columns start checked, while foreign keys and plain
                            ' columns do not.
                            ColumnTreeNode.Checked = True
                            objColumn.IsPrimaryKey = True
                        ElseIf SchemaManager.IsForeignKey(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, Row("ColumnName").ToString, tvwTables.SelectedNode.Text) Then
                            ColumnTreeNode.ImageIndex = 4
                            objColumn.IsForeignKey = True
                        Else
                            ColumnTreeNode.ImageIndex = 3
                        End If
                        ' GetSelectCommand and btnNext_Click read this Tag back as the chosen
                        ' ColumnManager, so every node added here must carry one.
                        ColumnTreeNode.Tag = objColumn
                        tvwColumns.Nodes.Add(ColumnTreeNode)
                    Next
                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    tvwColumns.EndUpdate()
                    'Clean up connection
                    If sqlConView.State = ConnectionState.Open Then
                        sqlConView.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try
            ' In this and the remaining branches both key lookups run inside their own Try, so one
            ' failing column does not stop the others.
            Case EnumerationManager.ProviderType.Oracle
                Dim oraConView As New OracleConnection()
                Try
                    Me.Cursor = Cursors.WaitCursor
                    oraConView.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
                    oraConView.Open()

                    tvwColumns.Nodes.Clear()
                    tvwColumns.BeginUpdate()
                    ' Oracle quotes identifiers with double quotes, so the brackets added above
                    ' are swapped. [Order Details] is sent as Order Details enclosed in double
                    ' quotes.
                    Dim oraCmd As New OracleCommand("Select * from " & TableName.Replace("[", """").Replace("]", """"), oraConView)
                    Dim oradr As OracleDataReader = oraCmd.ExecuteReader()
                    ''Get schema of table
                    Dim tblSchema As DataTable = oradr.GetSchemaTable
                    oradr.Close()

                    Dim row As DataRow

                    For Each row In tblSchema.Rows
                        Dim objColumn As New ColumnManager
                        ColumnTreeNode = New TreeNode
                        ColumnTreeNode.Text = row("ColumnName").ToString
                        'Here is the trick to retrieve column properties
                        objColumn.ColumnName = row("ColumnName").ToString
                        objColumn.OracleDataType = CType(row("ProviderType"), System.Data.OracleClient.OracleType)
                        objColumn.DataType = UtilityManager.GetNETTypeFromOracleType(objColumn.OracleDataType.ToString)
                        ' Both flags are declared outside the loop and are reset per column.
                        ' Without the reset, a column whose lookup throws would inherit the
                        ' previous column's key status.
                        IsPrimaryKey = False
                        IsForeignKey = False
                        ' If either key lookup throws, the column keeps both flags False, is shown
                        ' as a plain column with image 3, and loading continues with the next
                        ' column.
                        Try
                            IsPrimaryKey = SchemaManager.IsPrimaryKey(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, row("ColumnName").ToString, tvwTables.SelectedNode.Text)
                            IsForeignKey = SchemaManager.IsForeignKey(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, row("ColumnName").ToString, tvwTables.SelectedNode.Text)
                        Catch
                        End Try
                        ' When a column is both a primary and a foreign key, the primary key
                        ' marking wins and IsForeignKey stays unset on the ColumnManager.
                        If IsPrimaryKey Then
                            ColumnTreeNode.ImageIndex = 2
                            ColumnTreeNode.Checked = True
                            objColumn.IsPrimaryKey = True
                        ElseIf IsForeignKey Then
                            ColumnTreeNode.ImageIndex = 4
                            objColumn.IsForeignKey = True
                        Else
                            ColumnTreeNode.ImageIndex = 3
                        End If
                        ColumnTreeNode.Tag = objColumn
                        tvwColumns.Nodes.Add(ColumnTreeNode)
                    Next
                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    tvwColumns.EndUpdate()
                    'Clean up connection
                    If oraConView.State = ConnectionState.Open Then
                        oraConView.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try

            Case EnumerationManager.ProviderType.ODBC
                Dim odbcConView As New OdbcConnection()
                Try
                    Me.Cursor = Cursors.WaitCursor
                    odbcConView.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
                    odbcConView.Open()

                    tvwColumns.Nodes.Clear()
                    tvwColumns.BeginUpdate()
                    Dim odbcCmd As New OdbcCommand("Select * from " & TableName, odbcConView)
                    Dim odbcdr As OdbcDataReader = odbcCmd.ExecuteReader()
                    'Get schema of table
                    Dim tblSchema As DataTable = odbcdr.GetSchemaTable
                    odbcdr.Close()

                    Dim row As DataRow
                    For Each row In tblSchema.Rows
                        Dim objColumn As New ColumnManager
                        ColumnTreeNode = New TreeNode
                        ColumnTreeNode.Text = row("ColumnName").ToString
                        'Here is the trick to retrieve column properties
                        objColumn.ColumnName = row("ColumnName").ToString
                        ' The ODBC type code is cast to OdbcType, and its enum name is mapped
                        ' through GetNETTypeFromOdbcType.
                        objColumn.OdbcDataType = CType(row("ProviderType"), System.Data.Odbc.OdbcType)
                        objColumn.DataType = UtilityManager.GetNETTypeFromOdbcType(objColumn.OdbcDataType.ToString)
                        IsPrimaryKey = False
                        IsForeignKey = False
                        Try
                            IsPrimaryKey = SchemaManager.IsPrimaryKey(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, row("ColumnName").ToString, tvwTables.SelectedNode.Text)
                            IsForeignKey = SchemaManager.IsForeignKey(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, row("ColumnName").ToString, tvwTables.SelectedNode.Text)
                        Catch
                        End Try
                        If IsPrimaryKey Then
                            ColumnTreeNode.ImageIndex = 2
                            ColumnTreeNode.Checked = True
                            objColumn.IsPrimaryKey = True
                        ElseIf IsForeignKey Then
                            ColumnTreeNode.ImageIndex = 4
                            objColumn.IsForeignKey = True
                        Else
                            ColumnTreeNode.ImageIndex = 3
                        End If
                        ColumnTreeNode.Tag = objColumn
                        tvwColumns.Nodes.Add(ColumnTreeNode)
                    Next
                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    tvwColumns.EndUpdate()
                    'Clean up connection
                    If odbcConView.State = ConnectionState.Open Then
                        odbcConView.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try

            ' Excel and Text sources are read through this OLE DB branch too, with names quoted by
            ' the same bracket rule.
            Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access, EnumerationManager.ProviderType.Excel, EnumerationManager.ProviderType.Text
                Dim OledbConView As New OleDbConnection()
                Try
                    Me.Cursor = Cursors.WaitCursor
                    OledbConView.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
                    OledbConView.Open()

                    ' In this branch the reader is read and closed before the tree is cleared, and
                    ' the connection stays open through the loop until Finally closes it.
                    Dim OledbCmd As New OleDbCommand("Select * from " & TableName, OledbConView)
                    Dim Oledbdr As OleDbDataReader = OledbCmd.ExecuteReader()
                    'Get schema of table
                    Dim tblSchema As DataTable = Oledbdr.GetSchemaTable
                    Oledbdr.Close()

                    tvwColumns.Nodes.Clear()
                    tvwColumns.BeginUpdate()
                    Dim row As DataRow
                    For Each row In tblSchema.Rows
                        Dim objColumn As New ColumnManager
                        ColumnTreeNode = New TreeNode
                        ColumnTreeNode.Text = row("ColumnName").ToString
                        objColumn.ColumnName = row("ColumnName").ToString
                        ' Only the OLE DB branches record ColumnSize, which is stored as text.
                        objColumn.ColumnSize = row("ColumnSize").ToString
                        objColumn.OleDbDataType = CType(row("ProviderType"), System.Data.OleDb.OleDbType)
                        objColumn.DataType = UtilityManager.GetNETTypeFromOleDbType(objColumn.OleDbDataType.ToString)
                        IsPrimaryKey = False
                        IsForeignKey = False
                        Try
                            IsPrimaryKey = SchemaManager.IsPrimaryKey(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, row("ColumnName").ToString, tvwTables.SelectedNode.Text)
                            IsForeignKey = SchemaManager.IsForeignKey(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, row("ColumnName").ToString, tvwTables.SelectedNode.Text)
                        Catch
                        End Try
                        If IsPrimaryKey Then
                            ColumnTreeNode.ImageIndex = 2
                            ColumnTreeNode.Checked = True
                            objColumn.IsPrimaryKey = True
                        ElseIf IsForeignKey Then
                            ColumnTreeNode.ImageIndex = 4
                            objColumn.IsForeignKey = True
                        Else
                            ColumnTreeNode.ImageIndex = 3
                        End If
                        ColumnTreeNode.Tag = objColumn
                        tvwColumns.Nodes.Add(ColumnTreeNode)
                    Next
                    tvwColumns.EndUpdate()

                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    'Clean up connection
                    If OledbConView.State = ConnectionState.Open Then
                        OledbConView.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try
        End Select
    End Sub

    ''' <summary>
    ''' Fills tvwColumns with the result columns of the selected stored procedure by executing it
    ''' and reading the reader's schema table. It then marks keys and attaches ColumnManager Tags
    ''' the same way ViewColumTables does. It returns at once in table mode. Unlike ViewColumTables
    ''' it never clears tvwColumns, so callers clear both column trees first. The procedure name and
    ''' the key lookups use tvwTables.SelectedNode.Text rather than ProcedureName.
    ''' </summary>
    Private Sub GenerateSPColumns(ByVal ProcedureName As String, ByVal tvwTabes As TreeView, ByVal tvwColumns As TreeView)
        'Purpose     :   Load all the columns  for the given Stored Procedure
        'Inputs      :   Table, tree view with all the tables , Tree view to load the Column.
        'Outputs     :   Return all Column added on the tree node.
        'Notes       :   None

        Dim ColumnTreeNode As TreeNode
        Dim IsPrimaryKey As Boolean = False
        Dim IsForeignKey As Boolean = False
        tvwColumns.Visible = True
        'We add columns of SP only if it is a TABLE
        If optSelectTable.Checked Then
            Exit Sub
        End If

        ' A node must be selected in tvwTables; with none selected, this line throws before any
        ' connection is opened.
        Dim ProcName As String = tvwTables.SelectedNode.Text
        Select Case Program.ConnectionBuilderInstance.Connection.Provider
            Case EnumerationManager.ProviderType.SQLServer
                Dim sqlConView As New SqlConnection()
                Try
                    Me.Cursor = Cursors.WaitCursor

                    sqlConView.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
                    sqlConView.Open()

                    ' The SQL Server branch adds no parameters, so a procedure that requires any
                    ' fails in ExecuteReader and the error is shown to the user.
                    Dim sqlCmd As New SqlCommand(ProcName, sqlConView)
                    sqlCmd.CommandType = CommandType.StoredProcedure
                    ' ExecuteReader actually runs the procedure. Whatever the procedure does takes
                    ' effect, even though only its column schema is used here.
                    Dim sqldr As SqlDataReader = sqlCmd.ExecuteReader()

                    'Get schema of table
                    Dim tblSchema As DataTable = sqldr.GetSchemaTable
                    sqldr.Close()
                    'Clean up connection
                    sqlConView.Close()

                    Dim Row As DataRow
                    For Each Row In tblSchema.Rows
                        Dim objColumn As New ColumnManager
                        ColumnTreeNode = New TreeNode
                        ColumnTreeNode.Text = Row("ColumnName").ToString
                        objColumn.ColumnName = Row("ColumnName").ToString
                        objColumn.SqlDataType = CType(Row("ProviderType"), System.Data.SqlDbType)
                        objColumn.DataType = UtilityManager.GetNETTypeFromSQLType(objColumn.SqlDataType.ToString)
                        ' The procedure name is passed as the table name to the key lookups, so a
                        ' column is marked as a key only if the lookups match it under that name.
                        If SchemaManager.IsPrimaryKey(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, Row("ColumnName").ToString, tvwTables.SelectedNode.Text) Then
                            ColumnTreeNode.ImageIndex = 2
                            ColumnTreeNode.Checked = True
                            objColumn.IsPrimaryKey = True
                        ElseIf SchemaManager.IsForeignKey(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, Row("ColumnName").ToString, tvwTables.SelectedNode.Text) Then
                            ColumnTreeNode.ImageIndex = 4
                            objColumn.IsForeignKey = True
                        Else
                            ColumnTreeNode.ImageIndex = 3
                        End If
                        ColumnTreeNode.Tag = objColumn
                        tvwColumns.Nodes.Add(ColumnTreeNode)
                    Next
                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    'Clean up connection
                    If sqlConView.State = ConnectionState.Open Then
                        sqlConView.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try
            ' The Oracle, ODBC and OLE DB branches pass the parameters of
            ' DataSource.DLClass.SelectCommand, while the SQL Server branch above passes none.
            Case EnumerationManager.ProviderType.Oracle
                Dim oraConView As New OracleConnection()
                Try
                    Me.Cursor = Cursors.WaitCursor
                    oraConView.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
                    oraConView.Open()

                    Dim oraCmd As New OracleCommand(ProcName, oraConView)
                    Dim objParam As ParameterManager
                    ' Each entry of the parameter list is converted by GetDBParameter and added
                    ' before execution. With an empty list the procedure is called without
                    ' arguments.
                    For Each objParam In Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ParameterList
                        oraCmd.Parameters.Add(UtilityManager.GetDBParameter(objParam))
                    Next
                    ' Without StoredProcedure, the name alone would be sent as plain command text.
                    oraCmd.CommandType = CommandType.StoredProcedure
                    Dim oraDr As OracleDataReader = oraCmd.ExecuteReader()
                    Dim tblSchema As DataTable = oraDr.GetSchemaTable


                    oraDr.Close()

                    Dim row As DataRow
                    For Each row In tblSchema.Rows
                        Dim objColumn As New ColumnManager
                        ColumnTreeNode = New TreeNode
                        ColumnTreeNode.Text = row("ColumnName").ToString
                        'Here is the trick to retrieve column properties
                        objColumn.ColumnName = row("ColumnName").ToString
                        objColumn.OracleDataType = CType(row("ProviderType"), System.Data.OracleClient.OracleType)
                        objColumn.DataType = UtilityManager.GetNETTypeFromOracleType(objColumn.OracleDataType.ToString)

                        IsPrimaryKey = False
                        IsForeignKey = False
                        Try
                            IsPrimaryKey = SchemaManager.IsPrimaryKey(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, row("ColumnName").ToString, tvwTables.SelectedNode.Text)
                            IsForeignKey = SchemaManager.IsForeignKey(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, row("ColumnName").ToString, tvwTables.SelectedNode.Text)
                        Catch
                        End Try

                        If IsPrimaryKey Then
                            ColumnTreeNode.ImageIndex = 2
                            ColumnTreeNode.Checked = True
                            objColumn.IsPrimaryKey = True
                        ElseIf IsForeignKey Then
                            ColumnTreeNode.ImageIndex = 4
                            objColumn.IsForeignKey = True
                        Else
                            ColumnTreeNode.ImageIndex = 3
                        End If
                        ColumnTreeNode.Tag = objColumn
                        tvwColumns.Nodes.Add(ColumnTreeNode)
                    Next

                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    'Clean up connection
                    If oraConView.State = ConnectionState.Open Then
                        oraConView.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try

            Case EnumerationManager.ProviderType.ODBC
                Dim odbcConView As New OdbcConnection()
                Try
                    Me.Cursor = Cursors.WaitCursor
                    odbcConView.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
                    odbcConView.Open()
                    Dim odbcCmd As New OdbcCommand(ProcName, odbcConView)
                    Dim objParam As ParameterManager
                    For Each objParam In Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ParameterList
                        odbcCmd.Parameters.Add(UtilityManager.GetDBParameter(objParam))
                    Next
                    odbcCmd.CommandType = CommandType.StoredProcedure
                    Dim odbcDr As OdbcDataReader = odbcCmd.ExecuteReader()
                    Dim tblSchema As DataTable = odbcDr.GetSchemaTable
                    odbcDr.Close()
                    Dim row As DataRow
                    For Each row In tblSchema.Rows
                        Dim objColumn As New ColumnManager
                        ColumnTreeNode = New TreeNode
                        ColumnTreeNode.Text = row("ColumnName").ToString
                        'Here is the trick to retrieve column properties
                        objColumn.ColumnName = row("ColumnName").ToString
                        objColumn.OdbcDataType = CType(row("ProviderType"), System.Data.Odbc.OdbcType)
                        objColumn.DataType = UtilityManager.GetNETTypeFromOdbcType(objColumn.OdbcDataType.ToString)

                        IsPrimaryKey = False
                        IsForeignKey = False
                        Try
                            IsPrimaryKey = SchemaManager.IsPrimaryKey(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, row("ColumnName").ToString, tvwTables.SelectedNode.Text)
                            IsForeignKey = SchemaManager.IsForeignKey(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, row("ColumnName").ToString, tvwTables.SelectedNode.Text)
                        Catch
                        End Try

                        If IsPrimaryKey Then
                            ColumnTreeNode.ImageIndex = 2
                            ColumnTreeNode.Checked = True
                            objColumn.IsPrimaryKey = True
                        ElseIf IsForeignKey Then
                            ColumnTreeNode.ImageIndex = 4
                            objColumn.IsForeignKey = True
                        Else
                            ColumnTreeNode.ImageIndex = 3
                        End If
                        ColumnTreeNode.Tag = objColumn
                        tvwColumns.Nodes.Add(ColumnTreeNode)
                    Next
                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    'Clean up connection
                    If odbcConView.State = ConnectionState.Open Then
                        odbcConView.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try

            ' Excel and Text have no Case here, matching LoadStoredProcedures, so nothing is added
            ' for them.
            Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access
                Dim OledbConView As New OleDbConnection()
                Try
                    Me.Cursor = Cursors.WaitCursor
                    OledbConView.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
                    OledbConView.Open()

                    Dim OledbCmd As New OleDbCommand(ProcName, OledbConView)
                    Dim objParam As ParameterManager
                    For Each objParam In Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ParameterList
                        OledbCmd.Parameters.Add(UtilityManager.GetDBParameter(objParam))
                    Next
                    OledbCmd.CommandType = CommandType.StoredProcedure
                    Dim oLedbDr As OleDbDataReader = OledbCmd.ExecuteReader()

                    Dim tblSchema As DataTable = oLedbDr.GetSchemaTable

                    oLedbDr.Close()

                    Dim row As DataRow
                    For Each row In tblSchema.Rows
                        Dim objColumn As New ColumnManager
                        ColumnTreeNode = New TreeNode
                        ColumnTreeNode.Text = row("ColumnName").ToString
                        'Here is the trick to retrieve column properties
                        objColumn.ColumnName = row("ColumnName").ToString
                        ' As in the OLE DB table branch, ColumnSize is recorded here as text.
                        objColumn.ColumnSize = row("ColumnSize").ToString
                        objColumn.OleDbDataType = CType(row("ProviderType"), System.Data.OleDb.OleDbType)
                        objColumn.DataType = UtilityManager.GetNETTypeFromOleDbType(objColumn.OleDbDataType.ToString)
                        IsPrimaryKey = False
                        IsForeignKey = False
                        Try
                            IsPrimaryKey = SchemaManager.IsPrimaryKey(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, row("ColumnName").ToString, tvwTables.SelectedNode.Text)
                            IsForeignKey = SchemaManager.IsForeignKey(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, row("ColumnName").ToString, tvwTables.SelectedNode.Text)
                        Catch
                        End Try
                        If IsPrimaryKey Then
                            ColumnTreeNode.ImageIndex = 2
                            ColumnTreeNode.Checked = True
                            objColumn.IsPrimaryKey = True
                        ElseIf IsForeignKey Then
                            ColumnTreeNode.ImageIndex = 4
                            objColumn.IsForeignKey = True
                        Else
                            ColumnTreeNode.ImageIndex = 3
                        End If
                        ColumnTreeNode.Tag = objColumn
                        tvwColumns.Nodes.Add(ColumnTreeNode)
                    Next

                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    'Clean up connection
                    If OledbConView.State = ConnectionState.Open Then
                        OledbConView.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try
        End Select
    End Sub

    ''' <summary>
    ''' Writes the current choice into Lookup.LPClass.SelectCommand, creating LPClass and its
    ''' SelectCommand if they are missing. In stored procedure mode the command type becomes
    ''' StoredProcedure with empty text, and ColumList is left as it was. In table mode it builds
    ''' the select text and replaces ColumList with the display and value ColumnManagers. All three
    ''' tree selections must be non-null, which Validateform checks before btnNext_Click calls this.
    ''' </summary>
    Private Sub GetSelectCommand()
        'Purpose     :   Get the Select command for the tree selection. 
        'Inputs      :   None.
        'Outputs     :   Add the return the select command list.
        'Notes       :   None

        If Program.ConnectionBuilderInstance.Lookup.LPClass Is Nothing Then
            Program.ConnectionBuilderInstance.Lookup.LPClass = New LPDataClassManager
        End If
        If Program.ConnectionBuilderInstance.Lookup.LPClass.SelectCommand Is Nothing Then
            Program.ConnectionBuilderInstance.Lookup.LPClass.SelectCommand = New CommandManager
        End If
        ' LoadSelectCommand later compares the saved ObjectName with node text, so it must be the
        ' exact text shown in tvwTables.
        Program.ConnectionBuilderInstance.Lookup.LPClass.SelectCommand.ObjectName = tvwTables.SelectedNode.Text
        If optSelectSP.Checked Then
            Program.ConnectionBuilderInstance.Lookup.LPClass.SelectCommand.CommandType = EnumerationManager.CommandType.StoredProcedure
            Program.ConnectionBuilderInstance.Lookup.LPClass.SelectCommand.CommandText = String.Empty
        Else
            Dim TableName As String = tvwTables.SelectedNode.Text
            Dim i As Integer = 0
            Dim selectStringBuilder As New StringBuilder("Select ")
            ' Each column name containing a space is bracketed, and the display column comes
            ' before the value column. With display Customer Name, value Id and table Customers,
            ' the text becomes Select [Customer Name],Id From Customers.
            selectStringBuilder.Append(If(tvwDisplayColumns.SelectedNode.Text.IndexOf(" ") <> -1, "[" + tvwDisplayColumns.SelectedNode.Text + "]", tvwDisplayColumns.SelectedNode.Text) & ",")
            selectStringBuilder.Append(If(tvwValueColumns.SelectedNode.Text.IndexOf(" ") <> -1, "[" + tvwValueColumns.SelectedNode.Text + "]", tvwValueColumns.SelectedNode.Text) & " From ")
            If TableName.IndexOf(" ") <> -1 Then
                TableName = "[" + TableName + "]"
            End If
            selectStringBuilder.Append(TableName)
            ' ColumList is cleared first so repeated Next clicks replace the two entries instead
            ' of appending. Index 0 holds the display column and index 1 the value column.
            Program.ConnectionBuilderInstance.Lookup.LPClass.SelectCommand.ColumList.Clear()
            Program.ConnectionBuilderInstance.Lookup.LPClass.SelectCommand.ColumList.Add(CType(tvwDisplayColumns.SelectedNode.Tag, ColumnManager))
            Program.ConnectionBuilderInstance.Lookup.LPClass.SelectCommand.ColumList.Add(CType(tvwValueColumns.SelectedNode.Tag, ColumnManager))
            Program.ConnectionBuilderInstance.Lookup.LPClass.SelectCommand.CommandType = EnumerationManager.CommandType.Table
            Program.ConnectionBuilderInstance.Lookup.LPClass.SelectCommand.CommandText = selectStringBuilder.ToString
        End If
    End Sub

    ''' <summary>
    ''' Moves to the finish page. After Validateform passes, it stores the select command and the
    ''' display and value ColumnManagers on Lookup.LPClass, hides this form and shows the shared
    ''' LookupFinishForm on top. When validation fails, nothing is stored and this form stays
    ''' visible.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        'Purpose     :   Load the Finish form  that will add  the final command created on this foem
        'Inputs      :   None
        'Outputs     :   Return the screen finish Form.
        'Notes       :   None

        Try
            Me.Cursor = Cursors.WaitCursor
            ' GetSelectCommand and the two Tag casts below depend on the three selections that
            ' Validateform checks.
            If Validateform() Then
                GetSelectCommand()
                ' Store the search key column 
                Program.ConnectionBuilderInstance.Lookup.LPClass.DisplayColumn = CType(tvwDisplayColumns.SelectedNode.Tag, ColumnManager)
                Program.ConnectionBuilderInstance.Lookup.LPClass.ValueColumn = CType(tvwValueColumns.SelectedNode.Tag, ColumnManager)
                ' The finish form is created once and kept in Program, so coming back here and
                ' pressing Next again shows the same instance.
                If Program.LookupFinishInstance Is Nothing Then
                    Program.LookupFinishInstance = New LookupFinishForm
                End If
                Hide()
                Program.LookupFinishInstance.TopMost = True
                Program.LookupFinishInstance.Show()
                Program.LookupFinishInstance.BringToFront()
            End If
        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Goes back by hiding this form and showing SingleLookupSelectionInstance when one exists. The
    ''' current selections are not written to Lookup.LPClass.
    ''' </summary>
    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Me.Hide()
            If Not Program.SingleLookupSelectionInstance Is Nothing Then
                Program.SingleLookupSelectionInstance.Show()
                Program.SingleLookupSelectionInstance.BringToFront()
            End If
        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub bntFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bntFinish.Click
    End Sub

    ''' <summary>
    ''' Checks the object, display column and value column selections in that order. The first
    ''' missing one shows a message, moves focus to its tree and returns False, so at most one
    ''' message appears per click.
    ''' </summary>
    Private Function Validateform() As Boolean

        If tvwTables.SelectedNode Is Nothing Then
            MessageBox.Show(" A lookup table or stored procedure must be selected")
            tvwTables.Focus()
            Return False
        End If
        If tvwDisplayColumns.SelectedNode Is Nothing Then
            MessageBox.Show(" A display column must be selected")
            tvwDisplayColumns.Focus()
            Return False
        End If
        If tvwValueColumns.SelectedNode Is Nothing Then
            MessageBox.Show(" A value column must be selected")
            tvwValueColumns.Focus()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' On Yes this closes Program.ConnectionBuilderInstance rather than only this form. On No
    ''' nothing changes.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        If MessageBox.Show("Are you sure you want to cancel?", "Cancel", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            Program.ConnectionBuilderInstance.Close()
        End If
    End Sub

    ''' <summary>
    ''' Reloads both column trees for the newly selected object, after copying ImageIndex into
    ''' SelectedImageIndex so the node's icon does not change while it is selected. Table mode lets
    ''' ViewColumTables clear each tree itself. Stored procedure mode clears the trees here, because
    ''' GenerateSPColumns only appends.
    ''' </summary>
    Private Sub tvwTables_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwTables.AfterSelect
        'Purpose     :   Load the columns depending  on the object selection
        'Inputs      :   None
        'Outputs     :   Return the Colume tree loaded with selected Command.
        'Notes       :   None
        e.Node.SelectedImageIndex = e.Node.ImageIndex
        Try
            If optSelectTable.Checked Then
                ViewColumTables(tvwTables.SelectedNode.Text, tvwTables, tvwDisplayColumns)
                ViewColumTables(tvwTables.SelectedNode.Text, tvwTables, tvwValueColumns)
            Else
                tvwDisplayColumns.Nodes.Clear()
                tvwValueColumns.Nodes.Clear()
                GenerateSPColumns(tvwTables.SelectedNode.Text, tvwTables, tvwDisplayColumns)
                GenerateSPColumns(tvwTables.SelectedNode.Text, tvwTables, tvwValueColumns)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' CheckedChanged fires both when a radio button becomes checked and when it becomes unchecked.
    ''' The list is reloaded only on the checked side, so switching modes loads exactly one list.
    ''' </summary>
    Private Sub optSelectTable_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optSelectTable.CheckedChanged
        If optSelectTable.Checked Then
            Label3.Text = "Choose a table"
            LoadTables()
        End If
    End Sub

    ''' <summary>
    ''' Same rule as optSelectTable_CheckedChanged: only the newly checked button reloads tvwTables.
    ''' </summary>
    Private Sub optSelectSP_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optSelectSP.CheckedChanged
        If optSelectSP.Checked Then
            Label3.Text = "Choose a stored procedure"
            LoadStoredProcedures()
        End If
    End Sub

    ''' <summary>
    ''' Copying ImageIndex keeps a column's key icon unchanged while it is selected.
    ''' </summary>
    Private Sub tvwDisplayColumns_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwDisplayColumns.AfterSelect
        e.Node.SelectedImageIndex = e.Node.ImageIndex
    End Sub

    ''' <summary>
    ''' Same icon handling as the display column tree.
    ''' </summary>
    Private Sub tvwValueColumns_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwValueColumns.AfterSelect
        e.Node.SelectedImageIndex = e.Node.ImageIndex
    End Sub

    ''' <summary>
    ''' Ensures Lookup.LPClass and its SelectCommand exist so later code can assign into them. It
    ''' then restores an earlier lookup when ExistingLookupDataSource has a SelectCommand. Errors
    ''' here are shown with a plain message box rather than DisplayException.
    ''' </summary>
    Private Sub LookupBuilderForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            If Program.ConnectionBuilderInstance.Lookup.LPClass Is Nothing Then
                Program.ConnectionBuilderInstance.Lookup.LPClass = New LPDataClassManager
            End If
            If Program.ConnectionBuilderInstance.Lookup.LPClass.SelectCommand Is Nothing Then
                Program.ConnectionBuilderInstance.Lookup.LPClass.SelectCommand = New CommandManager
            End If
            If Not Program.ConnectionBuilderInstance.ExistingLookupDataSource Is Nothing Then
                If Not Program.ConnectionBuilderInstance.ExistingLookupDataSource.LPClass.SelectCommand Is Nothing Then
                    LoadSelectCommand()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Replays a saved lookup. It switches the radio button to the saved command type, reloads the
    ''' object list, selects the node whose text equals the saved ObjectName, reloads both column
    ''' trees and selects the saved display and value columns by name. Matching uses String.Compare,
    ''' which is case-sensitive, so a name that differs only in case is not selected by this method.
    ''' If the saved object is no longer listed, it stops before loading any columns.
    ''' </summary>
    Private Sub LoadSelectCommand()
        Select Case Program.ConnectionBuilderInstance.ExistingLookupDataSource.LPClass.SelectCommand.CommandType
            Case EnumerationManager.CommandType.Table
                ' Setting Checked raises CheckedChanged only when the value changes, so LoadTables
                ' is called explicitly to guarantee the list. When the value did change, the list
                ' is simply loaded twice.
                optSelectTable.Checked = True
                LoadTables()
                For Each node As TreeNode In tvwTables.Nodes
                    If String.Compare(node.Text, Program.ConnectionBuilderInstance.ExistingLookupDataSource.LPClass.SelectCommand.ObjectName) = 0 Then
                        'load the column table here
                        tvwTables.SelectedNode = node
                        Exit For
                    End If
                Next
                ' The saved CommandManager object itself is assigned, so both lookups share it and
                ' a later GetSelectCommand writes into the saved command too. This happens before
                ' the check below, so it takes effect even when the saved object is no longer
                ' listed.
                Program.ConnectionBuilderInstance.Lookup.LPClass.SelectCommand = Program.ConnectionBuilderInstance.ExistingLookupDataSource.LPClass.SelectCommand
                ' When no node matched the saved ObjectName, nothing more is restored and the user
                ' has to pick an object again.
                If tvwTables.SelectedNode Is Nothing Then
                    Exit Sub
                End If
                ' Selecting the node above already raised tvwTables_AfterSelect, which loaded
                ' columns. The trees are cleared and loaded again here, so this method does not
                ' depend on what that handler left behind.
                tvwDisplayColumns.Nodes.Clear()
                tvwValueColumns.Nodes.Clear()
                ViewColumTables(tvwTables.SelectedNode.Text, tvwTables, tvwDisplayColumns)
                ViewColumTables(tvwTables.SelectedNode.Text, tvwTables, tvwValueColumns)
                ' The saved DisplayColumn must be set, because its ColumnName is read on every
                ' pass of this loop.
                For Each node As TreeNode In tvwDisplayColumns.Nodes
                    If String.Compare(node.Text, Program.ConnectionBuilderInstance.ExistingLookupDataSource.LPClass.DisplayColumn.ColumnName) = 0 Then
                        ' found the display column
                        tvwDisplayColumns.SelectedNode = node
                        Exit For
                    End If
                Next
                For Each node As TreeNode In tvwValueColumns.Nodes
                    If String.Compare(node.Text, Program.ConnectionBuilderInstance.ExistingLookupDataSource.LPClass.ValueColumn.ColumnName) = 0 Then
                        ' found the value column
                        tvwValueColumns.SelectedNode = node
                        Exit For
                    End If
                Next

            ' This path mirrors the table path but does not copy the saved SelectCommand into
            ' Lookup.LPClass. The command there remains the one already held by Lookup.LPClass.
            Case EnumerationManager.CommandType.StoredProcedure

                ' As in the table case, LoadStoredProcedures is called explicitly because setting
                ' Checked raises CheckedChanged only on a change.
                optSelectSP.Checked = True
                LoadStoredProcedures()
                For Each node As TreeNode In tvwTables.Nodes
                    If String.Compare(node.Text, Program.ConnectionBuilderInstance.ExistingLookupDataSource.LPClass.SelectCommand.ObjectName) = 0 Then
                        ' found the stored procedure
                        tvwTables.SelectedNode = node
                        Exit For
                    End If
                Next

                If tvwTables.SelectedNode Is Nothing Then
                    Exit Sub
                End If
                ' GenerateSPColumns only appends, so both trees must be cleared before it runs.
                ' Otherwise the columns added by the AfterSelect raised above would appear twice.
                tvwDisplayColumns.Nodes.Clear()
                tvwValueColumns.Nodes.Clear()
                GenerateSPColumns(tvwTables.SelectedNode.Text, tvwTables, tvwDisplayColumns)
                GenerateSPColumns(tvwTables.SelectedNode.Text, tvwTables, tvwValueColumns)

                For Each node As TreeNode In tvwDisplayColumns.Nodes
                    If String.Compare(node.Text, Program.ConnectionBuilderInstance.ExistingLookupDataSource.LPClass.DisplayColumn.ColumnName) = 0 Then
                        ' found the display column
                        tvwDisplayColumns.SelectedNode = node
                        Exit For
                    End If
                Next

                For Each node As TreeNode In tvwValueColumns.Nodes
                    If String.Compare(node.Text, Program.ConnectionBuilderInstance.ExistingLookupDataSource.LPClass.ValueColumn.ColumnName) = 0 Then
                        ' found the value column
                        tvwValueColumns.SelectedNode = node
                        Exit For
                    End If
                Next
        End Select
    End Sub
#End Region

End Class

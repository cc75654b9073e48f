' Provides the wizard step in which the user chooses the table, view or stored procedure that
' checks logins, and then the column or parameter that holds the user id and the one that holds
' the password. The two option buttons switch tvwTables between tables and procedures, which are
' read from the schema of whichever provider the connection builder holds. Selecting an entry
' fills both column trees. For a table they come from the result schema of a "Select *" query. For
' a procedure they come from its parameters, gathered into an SPParameters dataset. Each column
' node carries a ColumnManager or ParameterManager in its Tag, which GetLogonSelectCommand reads
' on Next to write LoginCommand, LoginUserID and Password into
' Program.ConnectionBuilderInstance.Login.DLClass. Validateform must pass before that, and on load
' a saved login data source is replayed through LoadLoginCommand to restore the earlier choices.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Data.SqlDbType
Imports System.Data.OracleClient
Imports System.Xml


''' <summary>
''' All state is shared through Program.ConnectionBuilderInstance. Each database connection the form
''' opens itself is created inside the method that needs it and closed in a Finally block, so no
''' connection stays open between user actions.
''' </summary>
Public Class LoginBuilderForm

    Private SelectSelectedNode As TreeNode
    ''' <summary>
    ''' Fills tvwTables with the tables and views of the current connection. It reads the "Tables"
    ''' schema collection through the ADO.NET class that matches the provider and gives each node
    ''' image index 0. The user-id column tree is emptied because its columns belonged to the
    ''' previous selection. A provider that matches no case leaves the list empty, and a failure is
    ''' shown to the user, keeping only the nodes added before it.
    ''' </summary>
    Public Sub LoadTables()
        Dim objTableNode As TreeNode
        Dim objRow As DataRow
        tvwTables.Nodes.Clear()
        tvwUserIDColumns.Nodes.Clear()
        ' BeginUpdate stops the tree repainting for every added node. The matching EndUpdate comes
        ' after the Select, and it still runs when a branch fails, because each branch catches its
        ' own exceptions.
        tvwTables.BeginUpdate()

        ' Each provider names the type column of its "Tables" collection differently and uses
        ' different type values, so every branch has its own filter on the schema rows.
        Select Case Program.ConnectionBuilderInstance.Connection.Provider
            Case EnumerationManager.ProviderType.SQLServer
                Dim objSConn As New SqlConnection
                Try
                    Me.Cursor = Cursors.WaitCursor

                    objSConn.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
                    objSConn.Open()

                    Dim schemaTable As DataTable = objSConn.GetSchema("Tables")
                    For Each objRow In schemaTable.Rows
                        ' Only rows typed BASE TABLE or VIEW are kept, compared in upper case. A
                        ' table named Users with type "BASE TABLE" is listed, while any other type
                        ' string is skipped.
                        If objRow("TABLE_TYPE").ToString.ToUpper = "BASE TABLE" OrElse objRow("TABLE_TYPE").ToString.ToUpper = "VIEW" Then
                            objTableNode = New TreeNode
                            objTableNode.Text = objRow("TABLE_NAME").ToString
                            objTableNode.ImageIndex = 0
                            tvwTables.Nodes.Add(objTableNode)
                        End If
                    Next
                Catch Exp As Exception
                    UtilityManager.DisplayException(Exp, Me)
                Finally
                    ' Open may have thrown before the connection opened, so Close is called only
                    ' when the state is Open.
                    If objSConn.State = ConnectionState.Open Then objSConn.Close()
                    Me.Cursor = Cursors.Default
                End Try
            Case EnumerationManager.ProviderType.Oracle
                Dim objOCCon As New OracleConnection
                Try
                    Me.Cursor = Cursors.WaitCursor
                    objOCCon.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
                    objOCCon.Open()
                    Dim schemaTable As DataTable = objOCCon.GetSchema("Tables")
                    For Each objRow In schemaTable.Rows
                        ' Oracle rows are kept unless their TYPE column reads SYSTEM in any letter
                        ' case, so user tables are listed and system ones are hidden.
                        If objRow("TYPE").ToString.ToUpper <> "SYSTEM" Then
                            objTableNode = New TreeNode
                            objTableNode.Text = objRow("TABLE_NAME").ToString
                            objTableNode.ImageIndex = 0
                            tvwTables.Nodes.Add(objTableNode)
                        End If
                    Next
                Catch Exp As Exception
                    UtilityManager.DisplayException(Exp, Me)
                Finally
                    If objOCCon.State = ConnectionState.Open Then objOCCon.Close()
                    Me.Cursor = Cursors.Default
                End Try
            Case EnumerationManager.ProviderType.ODBC
                Dim dbOdConnect As New OdbcConnection
                Try
                    Me.Cursor = Cursors.WaitCursor
                    dbOdConnect.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString

                    dbOdConnect.Open()

                    Dim schemaTable As DataTable = dbOdConnect.GetSchema("Tables")
                    For Each objRow In schemaTable.Rows
                        ' For ODBC everything except "SYSTEM TABLE" passes, so views and any other
                        ' type the driver reports are offered too.
                        If objRow("TABLE_TYPE").ToString.ToUpper <> "SYSTEM TABLE" Then
                            objTableNode = New TreeNode
                            objTableNode.Text = objRow("TABLE_NAME").ToString
                            objTableNode.ImageIndex = 0
                            tvwTables.Nodes.Add(objTableNode)
                        End If
                    Next
                Catch Exp As Exception
                    UtilityManager.DisplayException(Exp, Me)
                Finally
                    If dbOdConnect.State = ConnectionState.Open Then dbOdConnect.Close()
                    Me.Cursor = Cursors.Default
                End Try
            ' Generic OLE DB, Access, Excel and Text sources all go through OleDbConnection and
            ' share one filter.
            Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access, EnumerationManager.ProviderType.Excel, EnumerationManager.ProviderType.Text
                Dim dbConnection As New OleDbConnection()
                Try

                    Me.Cursor = Cursors.WaitCursor
                    dbConnection.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
                    dbConnection.Open()
                    Dim objRs As DataTable
                    objRs = dbConnection.GetSchema("Tables")

                    For Each objRow In objRs.Rows
                        ' This comparison is case-sensitive, with no ToUpper, and it removes both
                        ' system tables and system views.
                        If objRow.Item("TABLE_TYPE").ToString <> "SYSTEM TABLE" AndAlso objRow.Item("TABLE_TYPE").ToString <> "SYSTEM VIEW" Then
                            objTableNode = New TreeNode
                            objTableNode.Text = objRow.Item("TABLE_NAME").ToString
                            objTableNode.ImageIndex = 0
                            tvwTables.Nodes.Add(objTableNode)
                        End If
                    Next

                Catch Exp As Exception
                    UtilityManager.DisplayException(Exp, Me)
                Finally
                    If dbConnection.State = ConnectionState.Open Then dbConnection.Close()
                    Me.Cursor = Cursors.Default
                End Try

        End Select
        tvwTables.EndUpdate()
    End Sub
    ''' <summary>
    ''' Fills tvwTables with stored procedures instead of tables, using the "Procedures" schema
    ''' collection, and gives each node image index 1. All three trees are cleared first, so no
    ''' column list from a table survives the switch. Excel and Text sources have no case here, so
    ''' for them the list stays empty.
    ''' </summary>
    Public Sub LoadStoredProcedures()
        tvwTables.Nodes.Clear()
        tvwUserIDColumns.Nodes.Clear()
        tvwPasswordColumns.Nodes.Clear()

        Dim objTableNode As TreeNode
        Dim objRow As DataRow
        tvwTables.BeginUpdate()

        Select Case Program.ConnectionBuilderInstance.Connection.Provider
            Case EnumerationManager.ProviderType.SQLServer
                Dim objSConn As New SqlConnection
                Try

                    Me.Cursor = Cursors.WaitCursor

                    objSConn.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
                    objSConn.Open()
                    Dim schemaTable As DataTable = objSConn.GetSchema("Procedures")

                    For Each objRow In schemaTable.Rows
                        ' Only routines whose ROUTINE_TYPE is PROCEDURE are kept, so functions are
                        ' left out. Names that start with sp_ or dt_ are dropped using an ordinal,
                        ' case-sensitive test, so "sp_Login" is hidden while "SP_Login" would be
                        ' shown.
                        If objRow.Item("ROUTINE_TYPE").ToString = "PROCEDURE" AndAlso Not objRow.Item("ROUTINE_NAME").ToString.StartsWith("sp_", StringComparison.Ordinal) AndAlso Not objRow.Item("ROUTINE_NAME").ToString.StartsWith("dt_", StringComparison.Ordinal) Then
                            objTableNode = New TreeNode
                            objTableNode.Text = objRow.Item("ROUTINE_NAME").ToString
                            objTableNode.ImageIndex = 1
                            tvwTables.Nodes.Add(objTableNode)
                        End If
                    Next
                Catch Exp As Exception
                    UtilityManager.DisplayException(Exp, Me)
                Finally
                    If objSConn.State = ConnectionState.Open Then objSConn.Close()
                    Me.Cursor = Cursors.Default
                End Try
            Case EnumerationManager.ProviderType.Oracle
                Dim objOCCon As New OracleConnection
                Try

                    Me.Cursor = Cursors.WaitCursor
                    objOCCon.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
                    objOCCon.Open()
                    Dim schemaTable As DataTable = objOCCon.GetSchema("Procedures")
                    ' Every row of the Oracle "Procedures" collection is listed by its
                    ' OBJECT_NAME, with no filtering.
                    For Each objRow In schemaTable.Rows
                        objTableNode = New TreeNode
                        objTableNode.Text = objRow.Item("OBJECT_NAME").ToString
                        objTableNode.ImageIndex = 1
                        tvwTables.Nodes.Add(objTableNode)
                    Next
                Catch Exp As Exception
                    UtilityManager.DisplayException(Exp, Me)
                Finally
                    If objOCCon.State = ConnectionState.Open Then objOCCon.Close()
                    Me.Cursor = Cursors.Default
                End Try
            Case EnumerationManager.ProviderType.ODBC
                Dim dbOdConnect As New OdbcConnection
                Try
                    Me.Cursor = Cursors.WaitCursor
                    dbOdConnect.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString

                    dbOdConnect.Open()
                    Dim schemaTable As DataTable = dbOdConnect.GetSchema("Procedures")

                    ' A name shorter than two characters makes Mid return an empty string, which
                    ' passes the first test. The sp_ and dt_ prefixes are then excluded with the
                    ' same case-sensitive test used for SQL Server.
                    For Each objRow In schemaTable.Rows
                        ' Access lists its hidden queries as ~sq_..., so "sq_" is looked for from the
                        ' second character.
                        If Mid(objRow.Item("PROCEDURE_NAME").ToString, 2, 3) <> "sq_" AndAlso Not objRow.Item("PROCEDURE_NAME").ToString.StartsWith("sp_", StringComparison.Ordinal) AndAlso Not objRow.Item("PROCEDURE_NAME").ToString.StartsWith("dt_", StringComparison.Ordinal) Then
                            objTableNode = New TreeNode
                            objTableNode.Text = objRow.Item("PROCEDURE_NAME").ToString
                            objTableNode.ImageIndex = 1
                            tvwTables.Nodes.Add(objTableNode)
                        End If
                    Next
                Catch Exp As Exception
                    UtilityManager.DisplayException(Exp, Me)
                Finally
                    If dbOdConnect.State = ConnectionState.Open Then dbOdConnect.Close()
                    Me.Cursor = Cursors.Default
                End Try
            Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access
                Dim dbConnection As New OleDbConnection()
                Try

                    Me.Cursor = Cursors.WaitCursor
                    dbConnection.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
                    dbConnection.Open()
                    Dim objRs As DataTable
                    objRs = dbConnection.GetSchema("Procedures")

                    For Each objRow In objRs.Rows
                        ' Only rows whose PROCEDURE_TYPE reads exactly "3" as text are kept, and
                        ' then the same sp_/dt_ prefix exclusion applies.
                        If objRow.Item("PROCEDURE_TYPE").ToString = "3" AndAlso Not objRow.Item("PROCEDURE_NAME").ToString.StartsWith("sp_", StringComparison.Ordinal) AndAlso Not objRow.Item("PROCEDURE_NAME").ToString.StartsWith("dt_", StringComparison.Ordinal) Then
                            objTableNode = New TreeNode
                            objTableNode.Text = objRow.Item("PROCEDURE_NAME").ToString
                            objTableNode.ImageIndex = 1
                            tvwTables.Nodes.Add(objTableNode)
                        End If
                    Next
                Catch Exp As Exception
                    UtilityManager.DisplayException(Exp, Me)
                Finally
                    If dbConnection.State = ConnectionState.Open Then dbConnection.Close()
                    Me.Cursor = Cursors.Default
                End Try

        End Select
        tvwTables.EndUpdate()
    End Sub
    ''' <summary>
    ''' Fills one column tree with the columns of the named table. It runs "Select * from" the table
    ''' and reads only the reader's schema table, which gives each column's name and provider type,
    ''' so no data rows are fetched. The caller invokes it once per tree, so a selection queries the
    ''' database twice. Each node's Tag holds a ColumnManager. Primary-key columns get image 2 and
    ''' are checked, foreign-key columns get image 4, and all others get image 3. Key lookups use
    ''' tvwTables.SelectedNode.Text, which is the unbracketed name, so a node must be selected
    ''' there.
    ''' </summary>
    Private Sub ViewColumTables(ByVal TableName As String, ByVal tvwTabes As TreeView, ByVal tvwColumns As TreeView)
        Dim analysehaspk As Boolean = False
        Dim analysehasfk As Boolean = False

        Dim columnInfo As ColumnManager
        Dim objNode As TreeNode
        Dim hasPK As Boolean = False
        Dim hasFK As Boolean = False




        tvwColumns.Visible = True
        ' A name containing a space is wrapped in brackets so the query parses: "Order Details"
        ' becomes "[Order Details]". Names without a space are used as they are.
        If TableName.IndexOf(" ") <> -1 Then
            TableName = "[" + TableName + "]"
        End If


        Select Case Program.ConnectionBuilderInstance.Connection.Provider
            Case EnumerationManager.ProviderType.SQLServer
                Dim objSConn As New SqlConnection
                Dim objSCmd As SqlCommand
                Dim objSDr As SqlDataReader
                Try
                    Me.Cursor = Cursors.WaitCursor

                    objSConn.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString

                    objSConn.Open()

                    tvwColumns.Nodes.Clear()
                    tvwColumns.BeginUpdate()
                    ' The query is executed only so that GetSchemaTable can describe its columns.
                    ' The reader is closed right away and nothing is read from it.
                    objSCmd = New SqlCommand("Select * from " + TableName, objSConn)
                    objSDr = objSCmd.ExecuteReader
                    Dim schemaTable As DataTable = objSDr.GetSchemaTable()
                    ' Both the reader and the connection are closed before the loop, because the
                    ' key lookups that follow go through SchemaManager using the OLE DB connection
                    ' string, not this connection.
                    objSDr.Close()
                    objSConn.Close()
                    For Each objRow As DataRow In schemaTable.Rows
                        columnInfo = New ColumnManager
                        objNode = New TreeNode
                        objNode.Text = objRow("ColumnName").ToString
                        columnInfo.ColumnName = objRow("ColumnName").ToString
                        ' The numeric ProviderType is cast to SqlDbType, and the enum's name is
                        ' what GetNETTypeFromSQLType receives. A column reported as NVarChar is
                        ' passed as the text "NVarChar".
                        columnInfo.SqlDataType = CType(objRow.Item("ProviderType"), SqlDbType)
                        columnInfo.DataType = UtilityManager.GetNETTypeFromSQLType(columnInfo.SqlDataType.ToString())
                        ' In this branch the key lookups are not wrapped in their own Try, so a
                        ' failing lookup ends the whole column loop and the error is shown. The
                        ' foreign-key lookup runs only when the column is not a primary key.
                        hasPK = SchemaManager.IsPrimaryKey(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, objRow("ColumnName").ToString, tvwTables.SelectedNode.Text)
                        If hasPK = True Then
                            objNode.ImageIndex = 2
                            objNode.Checked = True
                            columnInfo.IsPrimaryKey = True
                        Else
                            hasFK = SchemaManager.IsForeignKey(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, objRow("ColumnName").ToString, tvwTables.SelectedNode.Text)
                            If hasFK = True Then
                                objNode.ImageIndex = 4
                                columnInfo.IsForeignKey = True
                            Else
                                objNode.ImageIndex = 3
                            End If

                        End If

                        objNode.Tag = columnInfo

                        tvwColumns.Nodes.Add(objNode)

                    Next
                Catch Exp As Exception
                    UtilityManager.DisplayException(Exp, Me)
                Finally
                    tvwColumns.EndUpdate()
                    If objSConn.State = ConnectionState.Open Then objSConn.Close()
                    Me.Cursor = Cursors.Default
                End Try
            Case EnumerationManager.ProviderType.Oracle
                Dim objOCCon As New OracleConnection
                Dim objOCCmd As OracleCommand
                Dim objOCDr As OracleDataReader
                Try
                    Me.Cursor = Cursors.WaitCursor
                    objOCCon.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
                    objOCCon.Open()

                    tvwColumns.Nodes.Clear()
                    tvwColumns.BeginUpdate()
                    ' Oracle quotes identifiers with double quotes, so any brackets added above
                    ' are turned into quotes: "[Order Details]" becomes "\"Order Details\"".
                    objOCCmd = New OracleCommand("Select * from " + TableName.Replace("[", """").Replace("]", """"), objOCCon)
                    objOCDr = objOCCmd.ExecuteReader
                    Dim schemaTable As DataTable = objOCDr.GetSchemaTable
                    objOCDr.Close()

                    For Each objRow As DataRow In schemaTable.Rows
                        columnInfo = New ColumnManager
                        objNode = New TreeNode
                        objNode.Text = objRow("ColumnName").ToString
                        columnInfo.ColumnName = objRow("ColumnName").ToString
                        columnInfo.OracleDataType = CType(objRow.Item("ProviderType"), OracleType)
                        columnInfo.DataType = UtilityManager.GetNETTypeFromOracleType(columnInfo.OracleDataType.ToString())
                        ' The flags are reset for every column so that one column's result cannot
                        ' carry into the next.
                        analysehaspk = False
                        analysehasfk = False
                        ' A failure in either key lookup is swallowed. Any flag not yet set stays
                        ' False, so the column is shown as a plain column with image 3 rather than
                        ' stopping the whole list.
                        Try
                            analysehaspk = SchemaManager.IsPrimaryKey(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, objRow("ColumnName").ToString, tvwTables.SelectedNode.Text)
                            analysehasfk = SchemaManager.IsForeignKey(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, objRow("ColumnName").ToString, tvwTables.SelectedNode.Text)
                        Catch
                        End Try
                        ' A column that is both a primary and a foreign key is shown as a primary
                        ' key, because that test comes first.
                        If analysehaspk = True Then
                            objNode.ImageIndex = 2
                            objNode.Checked = True
                            columnInfo.IsPrimaryKey = True
                        ElseIf analysehasfk = True Then
                            objNode.ImageIndex = 4
                            columnInfo.IsForeignKey = True
                        Else
                            objNode.ImageIndex = 3
                        End If

                        objNode.Tag = columnInfo
                        tvwColumns.Nodes.Add(objNode)

                    Next

                Catch Exp As Exception
                    UtilityManager.DisplayException(Exp, Me)
                Finally
                    tvwColumns.EndUpdate()
                    If objOCCon.State = ConnectionState.Open Then objOCCon.Close()
                    Me.Cursor = Cursors.Default
                End Try
            Case EnumerationManager.ProviderType.ODBC
                Dim dbOdConnect As New OdbcConnection
                Dim objODCmd As OdbcCommand
                Dim objODDr As OdbcDataReader
                Try
                    Me.Cursor = Cursors.WaitCursor
                    dbOdConnect.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString

                    dbOdConnect.Open()

                    tvwColumns.Nodes.Clear()
                    tvwColumns.BeginUpdate()

                    objODCmd = New OdbcCommand("Select * from " + TableName, dbOdConnect)
                    objODDr = objODCmd.ExecuteReader
                    Dim schemaTable As DataTable = objODDr.GetSchemaTable()
                    objODDr.Close()

                    For Each objRow As DataRow In schemaTable.Rows
                        columnInfo = New ColumnManager
                        objNode = New TreeNode
                        objNode.Text = objRow("ColumnName").ToString
                        columnInfo.ColumnName = objRow("ColumnName").ToString
                        ' The ODBC provider type is cast to OdbcType, and its name is what
                        ' GetNETTypeFromOdbcType maps to a .NET type.
                        columnInfo.OdbcDataType = CType(objRow.Item("ProviderType"), OdbcType)

                        columnInfo.DataType = UtilityManager.GetNETTypeFromOdbcType(columnInfo.OdbcDataType.ToString())
                        analysehaspk = False
                        analysehasfk = False
                        Try
                            analysehaspk = SchemaManager.IsPrimaryKey(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, objRow("ColumnName").ToString, tvwTables.SelectedNode.Text)
                            analysehasfk = SchemaManager.IsForeignKey(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, objRow("ColumnName").ToString, tvwTables.SelectedNode.Text)
                        Catch
                        End Try
                        If analysehaspk = True Then
                            objNode.ImageIndex = 2
                            objNode.Checked = True
                            columnInfo.IsPrimaryKey = True
                        ElseIf analysehasfk = True Then
                            objNode.ImageIndex = 4
                            columnInfo.IsForeignKey = True
                        Else
                            objNode.ImageIndex = 3
                        End If

                        objNode.Tag = columnInfo
                        tvwColumns.Nodes.Add(objNode)
                    Next
                Catch Exp As Exception
                    UtilityManager.DisplayException(Exp, Me)
                Finally
                    tvwColumns.EndUpdate()
                    If dbOdConnect.State = ConnectionState.Open Then dbOdConnect.Close()
                    Me.Cursor = Cursors.Default
                End Try
            Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access, EnumerationManager.ProviderType.Excel, EnumerationManager.ProviderType.Text
                Dim dbConnection As New OleDbConnection()
                Dim objCmd As OleDbCommand
                Dim objRs As OleDbDataReader
                Try
                    Me.Cursor = Cursors.WaitCursor
                    dbConnection.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString

                    dbConnection.Open()
                    ' Here the query runs before the tree is cleared, so a table that cannot be
                    ' queried leaves the previous column list in place.
                    objCmd = New OleDbCommand("Select * from " + TableName, dbConnection)
                    objRs = objCmd.ExecuteReader
                    Dim schemaTable As DataTable = objRs.GetSchemaTable
                    objRs.Close()

                    tvwColumns.Nodes.Clear()
                    tvwColumns.BeginUpdate()
                    For Each objRow As DataRow In schemaTable.Rows
                        columnInfo = New ColumnManager
                        objNode = New TreeNode
                        objNode.Text = objRow("ColumnName").ToString
                        columnInfo.ColumnName = objRow("ColumnName").ToString
                        ' Only the OLE DB branches copy ColumnSize from the schema row. The other
                        ' providers leave it at the ColumnManager's default.
                        columnInfo.ColumnSize = objRow("ColumnSize").ToString
                        ' The provider type is cast to OleDbType, and its name, such as
                        ' "VarWChar", drives the .NET type lookup.
                        columnInfo.OleDbDataType = CType(objRow.Item("ProviderType"), OleDbType)
                        columnInfo.DataType = UtilityManager.GetNETTypeFromOleDbType(columnInfo.OleDbDataType.ToString)
                        analysehaspk = False
                        analysehasfk = False
                        Try
                            analysehaspk = SchemaManager.IsPrimaryKey(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, objRow("ColumnName").ToString, tvwTables.SelectedNode.Text)
                            analysehasfk = SchemaManager.IsForeignKey(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, objRow("ColumnName").ToString, tvwTables.SelectedNode.Text)
                        Catch
                        End Try
                        If analysehaspk = True Then
                            objNode.ImageIndex = 2
                            objNode.Checked = True
                            columnInfo.IsPrimaryKey = True
                        ElseIf analysehasfk = True Then
                            objNode.ImageIndex = 4
                            columnInfo.IsForeignKey = True
                        Else
                            objNode.ImageIndex = 3
                        End If
                        objNode.Tag = columnInfo
                        tvwColumns.Nodes.Add(objNode)

                    Next
                    tvwColumns.EndUpdate()
                Catch Exp As Exception
                    UtilityManager.DisplayException(Exp, Me)
                Finally
                    If dbConnection.State = ConnectionState.Open Then dbConnection.Close()
                    Me.Cursor = Cursors.Default
                End Try

        End Select

    End Sub
    'procedures list of columns parameters
    Private Sub ViewSPParameters(ByVal StoredProcedure As String, ByVal tvwColumns As TreeView)
        ' Fills one tree with the parameters of the named procedure. The parameters are loaded
        ' into a fresh SPParameters dataset by GetProcedureParameters, and each row becomes a node
        ' whose Tag is a ParameterManager. Nodes always get image 3 and are never checked, since
        ' parameters carry no key information.
        Dim parameterInfo As ParameterManager
        Dim objNode As TreeNode
        ' A new dataset is created on every call, so each of the two trees filled for one
        ' selection triggers its own parameter lookup and their rows never mix.
        Dim ParameterDataset As New SPParameters
        Try
            ' The bracket wrapping matches ViewColumTables. The bracketed name is what
            ' GetProcedureParameters receives.
            If StoredProcedure.IndexOf(" ") <> -1 Then
                StoredProcedure = "[" + StoredProcedure + "]"
            End If
            tvwColumns.Visible = True
            tvwColumns.Nodes.Clear()
            GetProcedureParameters(StoredProcedure, ParameterDataset)
            tvwColumns.EndUpdate()
            For Each row As SPParameters.ParameterTableRow In ParameterDataset.ParameterTable.Rows

                parameterInfo = New ParameterManager
                objNode = New TreeNode
                objNode.Text = row.Name
                parameterInfo.Name = row.Name
                parameterInfo.NetDataType = row.NetDataType
                ' The provider is read from Login.DLClass.Connection here, while the lists are
                ' loaded from ConnectionBuilderInstance.Connection. The row's DataType text is
                ' parsed case-insensitively into that provider's enum, so "nvarchar" becomes
                ' SqlDbType.NVarChar. A name the enum lacks throws ArgumentException, and the
                ' catch shows it, keeping the nodes added so far.
                Select Case Program.ConnectionBuilderInstance.Login.DLClass.Connection.Provider
                    Case EnumerationManager.ProviderType.SQLServer
                        parameterInfo.SqlDataType = CType([Enum].Parse(GetType(SqlDbType), row.DataType, True), SqlDbType)
                    Case EnumerationManager.ProviderType.Oracle
                        parameterInfo.OracleDataType = CType([Enum].Parse(GetType(OracleType), row.DataType, True), OracleType)
                    Case EnumerationManager.ProviderType.ODBC
                        parameterInfo.OdbcDataType = CType([Enum].Parse(GetType(OdbcType), row.DataType, True), OdbcType)
                    ' Generic OLE DB and Access share OleDbType. For any other provider no
                    ' provider-specific type is set on the ParameterManager.
                    Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access
                        parameterInfo.OleDbDataType = CType([Enum].Parse(GetType(OleDbType), row.DataType, True), OleDbType)
                End Select

                objNode.ImageIndex = 3
                objNode.Tag = parameterInfo
                tvwColumns.Nodes.Add(objNode)
            Next
            tvwColumns.EndUpdate()
        Catch Exp As System.Exception
            UtilityManager.DisplayException(Exp, Me)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub
    ''' <summary>
    ''' Lists the columns of the result set returned by the procedure selected in tvwTables. It
    ''' executes the procedure and reads the reader's schema table, marking key columns exactly as
    ''' ViewColumTables does. The tree is not cleared here, so new nodes are added after any that
    ''' are already present.
    ''' </summary>
    Private Sub GenerateSPColumns(ByVal ProcedureName As String, ByVal tvwTabes As TreeView, ByVal tvwColumns As TreeView)

        Dim columnInfo As ColumnManager
        Dim objNode As TreeNode
        Dim objTableSource As String
        Dim analysehaspk As Boolean = False
        Dim analysehasfk As Boolean = False
        Dim hasPK As Boolean = False
        Dim hasFK As Boolean = False

        tvwColumns.Visible = True
        ' In table mode there is no procedure to run, so the method stops after making the tree
        ' visible.
        If optSelectTable.Checked = True Then Exit Sub
        ' The procedure that runs is always the text of the selected tvwTables node, which must
        ' therefore be set.
        objTableSource = tvwTables.SelectedNode.Text

        Select Case Program.ConnectionBuilderInstance.Connection.Provider
            Case EnumerationManager.ProviderType.SQLServer
                Dim objSConn As New SqlConnection
                Dim objSCmd As SqlCommand
                Dim objSDr As SqlDataReader
                Try
                    Me.Cursor = Cursors.WaitCursor

                    objSConn.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString

                    objSConn.Open()

                    ' The SQL Server call adds no parameters, while the other branches bind the
                    ' login command's parameter list before executing.
                    objSCmd = New SqlCommand(objTableSource, objSConn)
                    objSCmd.CommandType = CommandType.StoredProcedure
                    objSDr = objSCmd.ExecuteReader
                    Dim schemaTable As DataTable = objSDr.GetSchemaTable
                    objSDr.Close()
                    ' The connection is closed before the loop because the key lookups use
                    ' SchemaManager and their own connection string.
                    objSConn.Close()

                    For Each objRow As DataRow In schemaTable.Rows
                        columnInfo = New ColumnManager
                        objNode = New TreeNode
                        objNode.Text = objRow("ColumnName").ToString
                        columnInfo.ColumnName = objRow("ColumnName").ToString
                        columnInfo.SqlDataType = CType(objRow.Item("ProviderType"), SqlDbType)
                        columnInfo.DataType = UtilityManager.GetNETTypeFromSQLType(columnInfo.SqlDataType.ToString())

                        hasPK = SchemaManager.IsPrimaryKey(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, objRow("ColumnName").ToString, tvwTables.SelectedNode.Text)
                        If hasPK = True Then
                            objNode.ImageIndex = 2
                            objNode.Checked = True
                            columnInfo.IsPrimaryKey = True
                        Else
                            hasFK = SchemaManager.IsForeignKey(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, objRow("ColumnName").ToString, tvwTables.SelectedNode.Text)
                            If hasFK = True Then
                                objNode.ImageIndex = 4
                                columnInfo.IsForeignKey = True
                            Else
                                objNode.ImageIndex = 3
                            End If
                        End If
                        objNode.Tag = columnInfo
                        tvwColumns.Nodes.Add(objNode)

                    Next

                Catch Exp As Exception
                    UtilityManager.DisplayException(Exp, Me)
                Finally
                    If objSConn.State = ConnectionState.Open Then objSConn.Close()
                    Me.Cursor = Cursors.Default
                End Try
            Case EnumerationManager.ProviderType.Oracle
                Dim objOCCon As New OracleConnection
                Dim objOCCmd As OracleCommand
                Dim objOCDr As OracleDataReader
                Try
                    Me.Cursor = Cursors.WaitCursor

                    objOCCon.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
                    objOCCon.Open()
                    ' Each ParameterManager in the current login command's ParameterList is
                    ' converted to a provider parameter by GetDBParameter and added before
                    ' execution, so the procedure runs with the parameters already recorded for
                    ' the login.
                    objOCCmd = New OracleCommand(objTableSource, objOCCon)
                    'Create session existing information
                    For Each objParamter As ParameterManager In Program.ConnectionBuilderInstance.Login.DLClass.LoginCommand.ParameterList
                        objOCCmd.Parameters.Add(UtilityManager.GetDBParameter(objParamter))
                    Next
                    ' CommandType.StoredProcedure makes the provider call the procedure by name
                    ' rather than treat the name as SQL text.
                    objOCCmd.CommandType = CommandType.StoredProcedure
                    objOCDr = objOCCmd.ExecuteReader
                    Dim schemaTable As DataTable = objOCDr.GetSchemaTable()
                    objOCDr.Close()
                    For Each objRow As DataRow In schemaTable.Rows
                        columnInfo = New ColumnManager
                        objNode = New TreeNode
                        objNode.Text = objRow("ColumnName").ToString
                        columnInfo.ColumnName = objRow("ColumnName").ToString
                        columnInfo.OracleDataType = CType(objRow.Item("ProviderType"), OracleType)
                        columnInfo.DataType = UtilityManager.GetNETTypeFromOracleType(columnInfo.OracleDataType.ToString())
                        analysehaspk = False
                        analysehasfk = False
                        Try
                            analysehaspk = SchemaManager.IsPrimaryKey(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, objRow("ColumnName").ToString, tvwTables.SelectedNode.Text)
                            analysehasfk = SchemaManager.IsForeignKey(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, objRow("ColumnName").ToString, tvwTables.SelectedNode.Text)
                        Catch
                        End Try
                        If analysehaspk = True Then
                            objNode.ImageIndex = 2
                            objNode.Checked = True
                            columnInfo.IsPrimaryKey = True
                        ElseIf analysehasfk = True Then
                            objNode.ImageIndex = 4
                            columnInfo.IsForeignKey = True
                        Else
                            objNode.ImageIndex = 3
                        End If
                        objNode.Tag = columnInfo
                        tvwColumns.Nodes.Add(objNode)

                    Next
                Catch Exp As Exception
                    UtilityManager.DisplayException(Exp, Me)
                Finally
                    If objOCCon.State = ConnectionState.Open Then objOCCon.Close()
                    Me.Cursor = Cursors.Default
                End Try
            Case EnumerationManager.ProviderType.ODBC
                Dim dbOdConnect As New OdbcConnection
                Dim objODCmd As OdbcCommand
                Dim objODDr As OdbcDataReader
                Try
                    Me.Cursor = Cursors.WaitCursor
                    dbOdConnect.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString

                    dbOdConnect.Open()

                    ' ODBC follows the same pattern as Oracle: the parameters are bound first, the
                    ' procedure is executed, and only the schema table of the result is kept.
                    objODCmd = New OdbcCommand(objTableSource, dbOdConnect)
                    'Create session existing information
                    For Each objParamter As ParameterManager In Program.ConnectionBuilderInstance.Login.DLClass.LoginCommand.ParameterList
                        objODCmd.Parameters.Add(UtilityManager.GetDBParameter(objParamter))
                    Next
                    objODCmd.CommandType = CommandType.StoredProcedure
                    objODDr = objODCmd.ExecuteReader
                    Dim schemaTable As DataTable = objODDr.GetSchemaTable()
                    objODDr.Close()

                    For Each objRow As DataRow In schemaTable.Rows
                        columnInfo = New ColumnManager
                        objNode = New TreeNode
                        objNode.Text = objRow("ColumnName").ToString
                        columnInfo.ColumnName = objRow("ColumnName").ToString
                        columnInfo.OdbcDataType = CType(objRow.Item("ProviderType"), OdbcType)
                        columnInfo.DataType = UtilityManager.GetNETTypeFromOdbcType(columnInfo.OdbcDataType.ToString())
                        analysehaspk = False
                        analysehasfk = False
                        Try
                            analysehaspk = SchemaManager.IsPrimaryKey(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, objRow("ColumnName").ToString, tvwTables.SelectedNode.Text)
                            analysehasfk = SchemaManager.IsForeignKey(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, objRow("ColumnName").ToString, tvwTables.SelectedNode.Text)
                        Catch
                        End Try
                        If analysehaspk = True Then
                            objNode.ImageIndex = 2
                            objNode.Checked = True
                            columnInfo.IsPrimaryKey = True
                        ElseIf analysehasfk = True Then
                            objNode.ImageIndex = 4
                            columnInfo.IsForeignKey = True
                        Else
                            objNode.ImageIndex = 3
                        End If
                        objNode.Tag = columnInfo
                        tvwColumns.Nodes.Add(objNode)
                    Next
                Catch Exp As Exception
                    UtilityManager.DisplayException(Exp, Me)
                Finally
                    If dbOdConnect.State = ConnectionState.Open Then dbOdConnect.Close()
                    Me.Cursor = Cursors.Default
                End Try
            Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access
                Dim dbConnection As New OleDbConnection()
                Dim objCmd As OleDbCommand
                Dim objRs As OleDbDataReader
                Try
                    Me.Cursor = Cursors.WaitCursor
                    dbConnection.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
                    dbConnection.Open()

                    ' OLE DB follows the same pattern and also copies ColumnSize from each result
                    ' column.
                    objCmd = New OleDbCommand(objTableSource, dbConnection)
                    'Create session existing information
                    For Each objParamter As ParameterManager In Program.ConnectionBuilderInstance.Login.DLClass.LoginCommand.ParameterList
                        objCmd.Parameters.Add(UtilityManager.GetDBParameter(objParamter))
                    Next
                    objCmd.CommandType = CommandType.StoredProcedure
                    objRs = objCmd.ExecuteReader
                    Dim schemaTable As DataTable = objRs.GetSchemaTable
                    objRs.Close()

                    For Each objRow As DataRow In schemaTable.Rows
                        columnInfo = New ColumnManager
                        objNode = New TreeNode
                        objNode.Text = objRow("ColumnName").ToString
                        columnInfo.ColumnName = objRow("ColumnName").ToString
                        columnInfo.ColumnSize = objRow("ColumnSize").ToString
                        columnInfo.OleDbDataType = CType(objRow.Item("ProviderType"), OleDbType)
                        columnInfo.DataType = UtilityManager.GetNETTypeFromOleDbType(columnInfo.OleDbDataType.ToString)
                        analysehaspk = False
                        analysehasfk = False
                        Try
                            analysehaspk = SchemaManager.IsPrimaryKey(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, objRow("ColumnName").ToString, tvwTables.SelectedNode.Text)
                            analysehasfk = SchemaManager.IsForeignKey(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, objRow("ColumnName").ToString, tvwTables.SelectedNode.Text)
                        Catch
                        End Try
                        If analysehaspk = True Then
                            objNode.ImageIndex = 2
                            objNode.Checked = True
                            columnInfo.IsPrimaryKey = True
                        ElseIf analysehasfk = True Then
                            objNode.ImageIndex = 4
                            columnInfo.IsForeignKey = True
                        Else
                            objNode.ImageIndex = 3
                        End If
                        objNode.Tag = columnInfo
                        tvwColumns.Nodes.Add(objNode)

                    Next
                Catch Exp As Exception
                    UtilityManager.DisplayException(Exp, Me)
                Finally
                    If dbConnection.State = ConnectionState.Open Then dbConnection.Close()
                    Me.Cursor = Cursors.Default
                End Try

        End Select

    End Sub
    ''' <summary>
    ''' Writes the user's choices into the shared login settings on Next. Login and LoginCommand are
    ''' created if they are missing, and the selected source name is stored as ObjectName. Every
    ''' SelectedNode it reads must be set, which Validateform ensures. In procedure mode the column
    ''' Tags must hold ParameterManager objects, and in table mode ColumnManager objects, or the
    ''' casts throw InvalidCastException.
    ''' </summary>
    Private Sub GetLogonSelectCommand()


        If Program.ConnectionBuilderInstance.Login Is Nothing Then
            Program.ConnectionBuilderInstance.Login = New LoginDataSourceManager
        End If
        If Program.ConnectionBuilderInstance.Login.DLClass.LoginCommand Is Nothing Then
            Program.ConnectionBuilderInstance.Login.DLClass.LoginCommand = New CommandManager
        End If

        Program.ConnectionBuilderInstance.Login.DLClass.LoginCommand.ObjectName = tvwTables.SelectedNode.Text

        If optSelectSP.Checked = True Then
            Program.ConnectionBuilderInstance.Login.DLClass.LoginCommand.CommandType = EnumerationManager.CommandType.StoredProcedure
            Program.ConnectionBuilderInstance.Login.DLClass.LoginCommand.CommandText = tvwTables.SelectedNode.Text
            Dim ObjLoginUserID As New ColumnManager
            Dim ObjPassword As New ColumnManager
            ' These Tags were set by ViewSPParameters, so they describe procedure parameters, not
            ' columns, and are copied into new ColumnManager objects.
            Dim objLoginId As ParameterManager = CType(tvwUserIDColumns.SelectedNode.Tag, ParameterManager)
            Dim objPasswordParameter As ParameterManager = CType(tvwPasswordColumns.SelectedNode.Tag, ParameterManager)
            ' The parameter marker is stripped to get a column name: "@UserName" becomes
            ' "UserName" and ":pUSERID" becomes "USERID". Replace removes every occurrence, not
            ' just a leading one.
            If objLoginId.Name.Contains("@") = True Then
                ObjLoginUserID.ColumnName = objLoginId.Name.Replace("@", "")
            ElseIf objLoginId.Name.Contains(":p") = True Then
                ObjLoginUserID.ColumnName = objLoginId.Name.Replace(":p", "")
            Else
                ObjLoginUserID.ColumnName = objLoginId.Name
            End If
            ' Size, the .NET type and every provider-specific type are copied, so LoginUserID has
            ' the same shape a table column would give it, whatever the provider.
            ObjLoginUserID.ColumnSize = objLoginId.Size
            ObjLoginUserID.DataType = objLoginId.NetDataType
            ObjLoginUserID.SqlDataType = objLoginId.SqlDataType
            ObjLoginUserID.OleDbDataType = objLoginId.OleDbDataType
            ObjLoginUserID.OracleDataType = objLoginId.OracleDataType
            ObjLoginUserID.OleDbDataType = objLoginId.OleDbDataType
            ObjLoginUserID.OdbcDataType = objLoginId.OdbcDataType

            ' The password parameter's name is stripped of its marker by the same rule as the user
            ' id.
            If objPasswordParameter.Name.Contains("@") = True Then
                ObjPassword.ColumnName = objPasswordParameter.Name.Replace("@", "")
            ElseIf objPasswordParameter.Name.Contains(":p") = True Then
                ObjPassword.ColumnName = objPasswordParameter.Name.Replace(":p", "")
            Else
                ObjPassword.ColumnName = objPasswordParameter.Name
            End If

            ObjPassword.ColumnSize = objPasswordParameter.Size
            ObjPassword.DataType = objPasswordParameter.NetDataType
            ObjPassword.SqlDataType = objPasswordParameter.SqlDataType
            ObjPassword.OleDbDataType = objPasswordParameter.OleDbDataType
            ObjPassword.OracleDataType = objPasswordParameter.OracleDataType
            ObjPassword.OleDbDataType = objPasswordParameter.OleDbDataType
            ObjPassword.OdbcDataType = objPasswordParameter.OdbcDataType

            ' Both results replace whatever Password and LoginUserID held before.
            Program.ConnectionBuilderInstance.Login.DLClass.Password = ObjPassword
            Program.ConnectionBuilderInstance.Login.DLClass.LoginUserID = ObjLoginUserID

        Else
            ' In table mode the Tags already hold ColumnManager objects built by ViewColumTables,
            ' so they are stored directly.
            Program.ConnectionBuilderInstance.Login.DLClass.Password = CType(tvwPasswordColumns.SelectedNode.Tag, ColumnManager)
            Program.ConnectionBuilderInstance.Login.DLClass.LoginUserID = CType(tvwUserIDColumns.SelectedNode.Tag, ColumnManager)
            Dim tablesource As String = tvwTables.SelectedNode.Text
            Dim i As Integer = 0
            ' Builds the login query from the two selected column names. For table Users with
            ' columns UserName and Pwd on SQL Server the text becomes "Select UserName,Pwd From
            ' Users Where UserName = @UserName AND Pwd = @Pwd".
            Dim strBuffer As New Text.StringBuilder("Select ")
            strBuffer.Append(tvwUserIDColumns.SelectedNode.Text + ",")
            strBuffer.Append(tvwPasswordColumns.SelectedNode.Text + " From ")

            ' As elsewhere, only a table name containing a space is bracketed. Column names are
            ' used as they are.
            If tablesource.IndexOf(" ") <> -1 Then
                tablesource = "[" + tablesource + "]"
            End If

            strBuffer.Append(tablesource)

            ' Placeholders follow each provider's style. ODBC uses positional "?", giving "Where
            ' UserName = ? AND Pwd = ?". Oracle uses ":p" plus the column name, giving "Where
            ' USERID = :pUSERID". Every other provider uses "@" plus the column name.
            If (Program.ConnectionBuilderInstance.Login.DLClass.Connection.Provider = EnumerationManager.ProviderType.ODBC) Then
                strBuffer.Append(" Where " + tvwUserIDColumns.SelectedNode.Text + " = ?")
                strBuffer.Append(" AND " + tvwPasswordColumns.SelectedNode.Text + " = ?")
            ElseIf (Program.ConnectionBuilderInstance.Login.DLClass.Connection.Provider = EnumerationManager.ProviderType.Oracle) Then
                strBuffer.Append(" Where " + tvwUserIDColumns.SelectedNode.Text + " = :p" + tvwUserIDColumns.SelectedNode.Text)
                strBuffer.Append(" AND " + tvwPasswordColumns.SelectedNode.Text + " = :p" + tvwPasswordColumns.SelectedNode.Text)
            Else
                strBuffer.Append(" Where " + tvwUserIDColumns.SelectedNode.Text + " = @" + tvwUserIDColumns.SelectedNode.Text)
                strBuffer.Append(" AND " + tvwPasswordColumns.SelectedNode.Text + " = @" + tvwPasswordColumns.SelectedNode.Text)
            End If

            ' CommandType Table is recorded for a view as well as a base table, because both come
            ' from the same list.
            Program.ConnectionBuilderInstance.Login.DLClass.LoginCommand.CommandType = EnumerationManager.CommandType.Table
            Program.ConnectionBuilderInstance.Login.DLClass.LoginCommand.CommandText = strBuffer.ToString
        End If
    End Sub
    ''' <summary>
    ''' Moves to the next wizard step. Nothing changes unless Validateform passes. The login command
    ''' is then built, and the roles form is created once, kept in Program.RolesBuilderInstance and
    ''' reused on later clicks. This form is hidden, not closed, so Previous on the next step can
    ''' return to it with its selections intact. Any failure is shown and the user stays on this
    ''' step.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            If Validateform() Then

                GetLogonSelectCommand()
                If Program.RolesBuilderInstance Is Nothing Then
                    Program.RolesBuilderInstance = New RolesBuilderForm
                End If
                Me.Hide()
                ' TopMost and BringToFront put the next step in front of the other wizard windows.
                Program.RolesBuilderInstance.TopMost = True
                Program.RolesBuilderInstance.Show()
                Program.RolesBuilderInstance.BringToFront()
            End If
        Catch Exp As Exception
            UtilityManager.DisplayException(Exp, Me)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Returns to the connection builder. This form is only hidden, so its lists and selections
    ''' remain if the user comes forward again.
    ''' </summary>
    Private Sub btnPrevious_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Me.Hide()
            If Program.ConnectionBuilderInstance IsNot Nothing Then
                Program.ConnectionBuilderInstance.Show()
                Program.ConnectionBuilderInstance.BringToFront()
            End If
        Catch Exp As Exception
            UtilityManager.DisplayException(Exp, Me)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub bntFinish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bntFinish.Click

    End Sub
    ''' <summary>
    ''' Checks in order that a source, a user-id column and a password column are selected. The
    ''' first one missing gets a message and focus, so only one message appears per click. Only the
    ''' presence of a selection is checked, so the same column may be chosen for both.
    ''' </summary>
    Private Function Validateform() As Boolean
        If tvwTables.SelectedNode Is Nothing Then
            MessageBox.Show("A login table or stored procedure must be selected")
            tvwTables.Focus()
            Return False
        ElseIf tvwUserIDColumns.SelectedNode Is Nothing Then
            MessageBox.Show("A user id column must be selected")
            tvwUserIDColumns.Focus()
            Return False
        ElseIf tvwPasswordColumns.SelectedNode Is Nothing Then
            MessageBox.Show("A password column must be selected")
            tvwPasswordColumns.Focus()
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Answering Yes closes the connection builder form, not this one.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        If MessageBox.Show("Are you sure you want to cancel?", "Cancel", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            Program.ConnectionBuilderInstance.Close()
        End If
    End Sub

    ''' <summary>
    ''' Copies ImageIndex to SelectedImageIndex so the node keeps its own icon while selected
    ''' instead of the tree-wide one. It then fills both column trees with either columns or
    ''' parameters, depending on the mode. Exceptions are swallowed here, while the methods it calls
    ''' show their own errors.
    ''' </summary>
    Private Sub tvwTables_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwTables.AfterSelect
        e.Node.SelectedImageIndex = e.Node.ImageIndex
        Try
            If optSelectTable.Checked = True Then
                ViewColumTables(tvwTables.SelectedNode.Text, tvwTables, tvwUserIDColumns)
                ViewColumTables(tvwTables.SelectedNode.Text, tvwTables, tvwPasswordColumns)
            Else
                'procedures selected load the procedures rather than columns
                ViewSPParameters(tvwTables.SelectedNode.Text, tvwUserIDColumns)
                ViewSPParameters(tvwTables.SelectedNode.Text, tvwPasswordColumns)
            End If

        Catch Exp As Exception

        End Try

    End Sub

    ''' <summary>
    ''' CheckedChanged fires both when the option is checked and when it is unchecked. Only the
    ''' checked case reloads, so switching modes loads the list once.
    ''' </summary>
    Private Sub optSelectTable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSelectTable.CheckedChanged
        If optSelectTable.Checked = True Then
            ' The tree-wide selected icon matches the icon of the list being shown: 0 for tables,
            ' 1 for procedures.
            tvwTables.SelectedImageIndex = 0
            Label3.Text = "Choose a table"
            LoadTables()
        End If
    End Sub

    ''' <summary>
    ''' This mirrors the table option: once checked, it sets the procedure icon, changes the label
    ''' and loads the procedures.
    ''' </summary>
    Private Sub optSelectSP_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSelectSP.CheckedChanged
        If optSelectSP.Checked = True Then
            tvwTables.SelectedImageIndex = 1
            Label3.Text = "Choose a stored procedure"
            LoadStoredProcedures()
        End If
    End Sub
    ''' <summary>
    ''' Adds one row per parameter of the named procedure to ParameterDataset. How the rows are read
    ''' depends on the provider held by Login.DLClass.Connection: SQL Server and Oracle read a
    ''' SchemaManager table, OLE DB picks a route from the connection string, and ODBC parses XML.
    ''' Each branch shows its own errors, so the dataset keeps whatever rows were added before a
    ''' failure.
    ''' </summary>
    Public Sub GetProcedureParameters(ByVal StoredProcedure As String, ByVal ParameterDataset As SPParameters)
        Dim strParams As String

        Try

            Me.Cursor = Cursors.Default

            'Load parameters by connector type

            Select Case Program.ConnectionBuilderInstance.Login.DLClass.Connection.Provider
                Case EnumerationManager.ProviderType.SQLServer
                    'Load the sql server parameters
                    Try
                        ' Parameters are read through SchemaManager using the OLE DB form of the
                        ' connection string, not through a SqlConnection.
                        Dim parameterTable As DataTable = SchemaManager.GetProcedureParameters(Program.ConnectionBuilderInstance.Login.DLClass.Connection.OledbConnectionString, StoredProcedure)
                        Dim objrow As DataRow
                        For Each objrow In parameterTable.Rows
                            Dim objMyrow As SPParameters.ParameterTableRow = ParameterDataset.ParameterTable.NewParameterTableRow()
                            Dim ParameterNetDataType As String = UtilityManager.GetNETTypeFromSQLType(objrow("TYPE_NAME").ToString)

                            ' Parameters whose .NET type contains "Byte[]" are skipped, so binary
                            ' parameters are never offered for the user id or password.
                            If Not ParameterNetDataType.Contains("Byte[]") Then
                                objMyrow.Name = objrow("PARAMETER_NAME").ToString
                                objMyrow.DataType = objrow("TYPE_NAME").ToString
                                objMyrow.NetDataType = UtilityManager.GetNETTypeFromSQLType(objMyrow.DataType)
                                ' PARAMETER_TYPE codes are mapped to ParameterDirection names
                                ' using format "G": "1" gives "Input", "2" gives "InputOutput",
                                ' "3" gives "Output" and "4" gives "ReturnValue". Any other code
                                ' leaves Direction unset.
                                Select Case objrow("PARAMETER_TYPE").ToString
                                    Case "1"
                                        objMyrow.Direction = System.Data.ParameterDirection.Input.ToString("G")
                                    Case "2"
                                        objMyrow.Direction = System.Data.ParameterDirection.InputOutput.ToString("G")
                                    Case "3"
                                        objMyrow.Direction = System.Data.ParameterDirection.Output.ToString("G")
                                    Case "4"
                                        objMyrow.Direction = System.Data.ParameterDirection.ReturnValue.ToString("G")
                                End Select
                                ParameterDataset.ParameterTable.AddParameterTableRow(objMyrow)
                            End If

                        Next

                    Catch Exp As Exception
                        UtilityManager.DisplayException(Exp, Me)
                    Finally
                        Me.Cursor = Cursors.Default
                    End Try
                Case EnumerationManager.ProviderType.Oracle
                    Try
                        ' Oracle parameters come through the same SchemaManager call but without
                        ' the binary filter, and their .NET type is mapped with the Oracle table.
                        Dim parameterTable As DataTable = SchemaManager.GetProcedureParameters(Program.ConnectionBuilderInstance.Login.DLClass.Connection.OledbConnectionString, StoredProcedure)
                        Dim objrow As DataRow
                        For Each objrow In parameterTable.Rows
                            Dim objMyrow As SPParameters.ParameterTableRow = ParameterDataset.ParameterTable.NewParameterTableRow()
                            objMyrow.Name = objrow("PARAMETER_NAME").ToString
                            objMyrow.DataType = objrow("TYPE_NAME").ToString
                            objMyrow.NetDataType = UtilityManager.GetNETTypeFromOracleType(objMyrow.DataType)
                            Select Case objrow("PARAMETER_TYPE").ToString
                                Case "1"
                                    objMyrow.Direction = System.Data.ParameterDirection.Input.ToString("G")
                                Case "2"
                                    objMyrow.Direction = System.Data.ParameterDirection.InputOutput.ToString("G")
                                Case "3"
                                    objMyrow.Direction = System.Data.ParameterDirection.Output.ToString("G")
                                Case "4"
                                    objMyrow.Direction = System.Data.ParameterDirection.ReturnValue.ToString("G")
                            End Select

                            ParameterDataset.ParameterTable.AddParameterTableRow(objMyrow)
                        Next

                    Catch Exp As Exception
                        UtilityManager.DisplayException(Exp, Me)
                    Finally
                        Me.Cursor = Cursors.Default
                    End Try
                Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access
                    Dim dbOleConnect As New OleDbConnection
                    Try
                        ' The OLE DB route is chosen from the connection string, ignoring case. A
                        ' string containing "msdasql" is handled as ODBC and looked up by
                        ' LoginCommand.ObjectName instead of the name passed in. One containing
                        ' "jet" is read as Access XML. Any other string uses the schema
                        ' collections. MSDASQL is tested first, so a string containing both takes
                        ' the ODBC route.
                        If Program.ConnectionBuilderInstance.Connection.OledbConnectionString.ToUpper.IndexOf("MSDASQL") > -1 Then
                            strParams = SchemaManager.GetODBCProcedureParameters(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, Program.ConnectionBuilderInstance.Login.DLClass.LoginCommand.ObjectName)
                            GetODBCParameter(strParams, ParameterDataset)
                        ElseIf Program.ConnectionBuilderInstance.Connection.OledbConnectionString.ToUpper.IndexOf("JET") > -1 Then
                            strParams = SchemaManager.GetAccessProcedureParameters(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, StoredProcedure)
                            GetODBCParameter(strParams, ParameterDataset)
                        Else
                            dbOleConnect.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString

                            dbOleConnect.Open()
                            Dim objRs As DataTable
                            ' GetSchema with no argument lists the metadata collections the
                            ' provider supports. Parameters are read only if "ProcedureParameters"
                            ' is among them; otherwise no rows are added.
                            objRs = dbOleConnect.GetSchema

                            dbOleConnect.Close()

                            For Each objRow As DataRow In objRs.Rows
                                If objRow("CollectionName").ToString = "ProcedureParameters" Then
                                    Dim StoredProcedureParameters As DataTable = SchemaManager.GetProcedureParameters(Program.ConnectionBuilderInstance.Login.DLClass.Connection.OledbConnectionString, StoredProcedure)

                                    For Each objTemprow As DataRow In StoredProcedureParameters.Rows
                                        Dim ParameterRow As SPParameters.ParameterTableRow = ParameterDataset.ParameterTable.NewParameterTableRow
                                        ParameterRow.Name = objTemprow("PARAMETER_NAME").ToString
                                        ' DATA_TYPE is parsed as a Long, mapped by
                                        ' SchemaManager.GetDataType and
                                        ' UtilityManager.GetEnumFromValue, and stored by its enum
                                        ' name. A non-numeric value throws FormatException, which
                                        ' the branch catch shows.
                                        ParameterRow.DataType = UtilityManager.GetEnumFromValue(SchemaManager.GetDataType(Long.Parse((objTemprow("DATA_TYPE").ToString)))).ToString("G")
                                        ParameterRow.NetDataType = UtilityManager.GetNETTypeFromOleDbType(ParameterRow.DataType)

                                        Select Case objTemprow("PARAMETER_TYPE").ToString
                                            Case "1"
                                                ParameterRow.Direction = System.Data.ParameterDirection.Input.ToString("G")
                                            Case "2"
                                                ParameterRow.Direction = System.Data.ParameterDirection.InputOutput.ToString("G")
                                            Case "3"
                                                ParameterRow.Direction = System.Data.ParameterDirection.Output.ToString("G")
                                            Case "4"
                                                ParameterRow.Direction = System.Data.ParameterDirection.ReturnValue.ToString("G")
                                        End Select
                                        ParameterDataset.ParameterTable.AddParameterTableRow(ParameterRow)
                                    Next

                                End If
                            Next
                        End If

                    Catch Exp As Exception
                        UtilityManager.DisplayException(Exp, Me)
                    Finally
                        If dbOleConnect.State = ConnectionState.Open Then dbOleConnect.Close()
                        Me.Cursor = Cursors.Default
                    End Try
                Case EnumerationManager.ProviderType.ODBC
                    Try
                        ' The ODBC driver's parameters arrive as an XML string, which
                        ' GetODBCParameter turns into rows.
                        strParams = SchemaManager.GetODBCProcedureParameters(Program.ConnectionBuilderInstance.Connection.OledbConnectionString, StoredProcedure)
                        GetODBCParameter(strParams, ParameterDataset)
                    Catch Exp As Exception
                        UtilityManager.DisplayException(Exp, Me)
                    Finally
                        Me.Cursor = Cursors.Default
                    End Try
            End Select

        Catch Exp As System.Exception
            UtilityManager.DisplayException(Exp, Me)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub
    ''' <summary>
    ''' Parses the XML parameter list and adds one row for each element named Parameter. The name is
    ''' the text of the element's first child. SourceColumn is that name without its marker, and the
    ''' optional ParameterDirection and ParameterDBType children fill Direction and the types. A
    ''' Nothing string adds no rows, while malformed XML throws to the caller's catch.
    ''' </summary>
    Private Sub GetODBCParameter(ByVal XmlParameters As String, ByVal ParameterDataset As SPParameters)
        If XmlParameters IsNot Nothing Then
            Dim objDomdocument As New Xml.XmlDocument
            ' With no resolver, the document does not fetch external resources such as a DTD while
            ' loading.
            objDomdocument.XmlResolver = Nothing
            objDomdocument.LoadXml(XmlParameters)
            Dim List As Xml.XmlNodeList = objDomdocument.GetElementsByTagName("Parameter")
            Dim iCount As Integer = 0
            For Each objNode As XmlNode In List
                iCount += 1
                Dim ParameterRow As SPParameters.ParameterTableRow = ParameterDataset.ParameterTable.NewParameterTableRow
                Dim strName As String = objNode.FirstChild.FirstChild.Value
                ParameterRow.Name = strName

                ' The marker is removed by position: the first two characters are dropped when
                ' ":p" occurs anywhere in the name, or the first one when "@" does. So ":pUSERID"
                ' gives "USERID" and "@UserName" gives "UserName".
                If strName.IndexOf(":p", 0) > -1 Then
                    ParameterRow.SourceColumn = strName.Remove(0, 2)
                ElseIf strName.IndexOf("@", 0) <> -1 Then
                    ParameterRow.SourceColumn = strName.Remove(0, 1)
                Else
                    ParameterRow.SourceColumn = strName
                End If

                ' A missing ParameterDirection or ParameterDBType element leaves that field unset
                ' rather than failing.
                If objNode.SelectSingleNode("ParameterDirection") IsNot Nothing Then
                    ParameterRow.Direction = objNode.SelectSingleNode("ParameterDirection").FirstChild.Value
                End If

                If objNode.SelectSingleNode("ParameterDBType") IsNot Nothing Then

                    ParameterRow.DataType = objNode.SelectSingleNode("ParameterDBType").FirstChild.Value
                    ' The .NET type is always mapped with the OLE DB table, even when the XML came
                    ' from an ODBC driver.
                    ParameterRow.NetDataType = UtilityManager.GetNETTypeFromOleDbType(ParameterRow.DataType)
                End If

                ParameterDataset.ParameterTable.AddParameterTableRow(ParameterRow)

            Next
        End If
    End Sub
    ''' <summary>
    ''' Runs before the form is first shown. It makes sure DLClass and LoginCommand exist so that
    ''' later steps can assign to them. When a saved login data source with a command exists, its
    ''' choices are restored. Any failure is reported by message only and the form opens with
    ''' whatever was loaded.
    ''' </summary>
    Private Sub LoginBuilderForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            If Program.ConnectionBuilderInstance.Login.DLClass Is Nothing Then _
            Program.ConnectionBuilderInstance.Login.DLClass = New DLLoginClassManager

            If Program.ConnectionBuilderInstance.Login.DLClass.LoginCommand Is Nothing Then _
            Program.ConnectionBuilderInstance.Login.DLClass.LoginCommand = New CommandManager

            If Program.ConnectionBuilderInstance.ExistingLoginDataSource IsNot Nothing AndAlso Program.ConnectionBuilderInstance.ExistingLoginDataSource.DLClass.LoginCommand IsNot Nothing Then _
            LoadLoginCommand()

        Catch Exp As System.Exception
            MessageBox.Show(Exp.Message)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Keeps the column's key icon when it is selected, as in the tables tree.
    ''' </summary>
    Private Sub tvwUserIDColumns_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwUserIDColumns.AfterSelect
        e.Node.SelectedImageIndex = e.Node.ImageIndex
    End Sub

    ''' <summary>
    ''' Same icon handling for the password tree.
    ''' </summary>
    Private Sub tvwPasswordColumns_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwPasswordColumns.AfterSelect
        e.Node.SelectedImageIndex = e.Node.ImageIndex
    End Sub

    ''' <summary>
    ''' Restores a saved login: it selects the matching mode, reloads the source list, selects the
    ''' saved source and then the saved user-id and password entries. Checking the option can
    ''' already trigger a load through its CheckedChanged handler, and the explicit load that
    ''' follows leaves the list in the same state. Setting SelectedNode raises AfterSelect, which
    ''' fills the column trees, and they are then cleared and filled again. If no node matches the
    ''' saved name, SelectedNode stays Nothing, reading its Text throws, and the Load handler shows
    ''' the message.
    ''' </summary>
    Private Sub LoadLoginCommand()
        Select Case Program.ConnectionBuilderInstance.ExistingLoginDataSource.DLClass.LoginCommand.CommandType
            Case EnumerationManager.CommandType.Table
                optSelectTable.Checked = True
                LoadTables()
                For Each Node As TreeNode In tvwTables.Nodes
                    ' String.Compare with no options is case-sensitive, so the saved name must
                    ' match the listed name's letter case exactly.
                    If String.Compare(Node.Text, Program.ConnectionBuilderInstance.ExistingLoginDataSource.DLClass.LoginCommand.ObjectName) = 0 Then
                        tvwTables.SelectedNode = Node
                        Exit For
                    End If
                Next
                ' In table mode the saved command object itself becomes the current login command.
                Program.ConnectionBuilderInstance.Login.DLClass.LoginCommand = Program.ConnectionBuilderInstance.ExistingLoginDataSource.DLClass.LoginCommand


                tvwPasswordColumns.Nodes.Clear()
                tvwUserIDColumns.Nodes.Clear()
                ViewColumTables(tvwTables.SelectedNode.Text, tvwTables, tvwUserIDColumns)
                ViewColumTables(tvwTables.SelectedNode.Text, tvwTables, tvwPasswordColumns)


                'Set the User ID
                For Each Node As TreeNode In tvwUserIDColumns.Nodes
                    ' Table columns are matched by their plain name against the saved ColumnName.
                    ' If nothing matches, no selection is made and Validateform will ask for one.
                    If String.Compare(Node.Text, Program.ConnectionBuilderInstance.ExistingLoginDataSource.DLClass.LoginUserID.ColumnName) = 0 Then
                        tvwUserIDColumns.SelectedNode = Node
                        Exit For
                    End If
                Next

                'Set the password
                For Each Node As TreeNode In tvwPasswordColumns.Nodes
                    If String.Compare(Node.Text, Program.ConnectionBuilderInstance.ExistingLoginDataSource.DLClass.Password.ColumnName) = 0 Then
                        tvwPasswordColumns.SelectedNode = Node
                        Exit For
                    End If
                Next
            ' The lists are rebuilt from the procedure's parameters, as selecting it does, and the
            ' saved user id and password are matched by ColumnName, the parameter name without its
            ' "@" or ":p" marker.
            Case EnumerationManager.CommandType.StoredProcedure
                optSelectSP.Checked = True
                LoadStoredProcedures()
                For Each Node As TreeNode In tvwTables.Nodes
                    If String.Compare(Node.Text, Program.ConnectionBuilderInstance.ExistingLoginDataSource.DLClass.LoginCommand.ObjectName) = 0 Then
                        tvwTables.SelectedNode = Node
                        Exit For
                    End If
                Next

                tvwPasswordColumns.Nodes.Clear()
                tvwUserIDColumns.Nodes.Clear()
                ViewSPParameters(tvwTables.SelectedNode.Text, tvwUserIDColumns)
                ViewSPParameters(tvwTables.SelectedNode.Text, tvwPasswordColumns)


                'Set the User ID
                For Each Node As TreeNode In tvwUserIDColumns.Nodes
                    ' Both "@" and ":p" are removed before comparing, matching how
                    ' GetLogonSelectCommand stripped the name it saved.
                    If String.Compare(Node.Text.Replace("@", "").Replace(":p", ""), Program.ConnectionBuilderInstance.ExistingLoginDataSource.DLClass.LoginUserID.ColumnName) = 0 Then
                        tvwUserIDColumns.SelectedNode = Node
                        Exit For
                    End If
                Next

                'Set the password
                For Each Node As TreeNode In tvwPasswordColumns.Nodes
                    If String.Compare(Node.Text.Replace("@", "").Replace(":p", ""), Program.ConnectionBuilderInstance.ExistingLoginDataSource.DLClass.Password.ColumnName) = 0 Then
                        tvwPasswordColumns.SelectedNode = Node
                        Exit For
                    End If
                Next
        End Select
    End Sub

End Class

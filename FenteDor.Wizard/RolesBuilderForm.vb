' Lets the wizard user choose where role data comes from: either a table or view, with a user-id
' column and a role-name column, or a stored procedure, with its user-id parameter. The two option
' buttons fill tvwTables with tables or procedures. Selecting an object fills the column or
' parameter trees, and each node's Tag carries a ColumnManager or ParameterManager. Next validates
' the three selections and writes RoleCommand, RoleUserID and RoleName onto
' ConnectionBuilderInstance.Login.DLClass, then shows the finish step. On load, a saved role
' command is restored by reselecting nodes by their text. Every database step branches per
' provider and repeats one pattern: open, read schema, fill a tree, close in Finally.
Imports FenteDor.Services
Imports FenteDor.Wizard.SchemaManager
Imports FenteDor.Wizard.UtilityManager
Imports FenteDor.Wizard.PropertyManager
Imports FenteDor.Wizard.EnumerationManager
Imports FenteDor.Wizard.DLClassManager
Imports System.Text
Imports System.Windows.Forms
Imports System.Data
Imports System.Data.OleDb
Imports System.Xml
Imports System.Data.OracleClient
Imports System.Data.Odbc


''' <summary>
''' The form's working state lives in three tree views: tvwTables, tvwUserIdColumns and
''' tvwRoleNameColumns. GetRolesSelectCommand reads only their selected nodes and those nodes' Tags.
''' Any code that fills the column trees must therefore put a ColumnManager, or a ParameterManager
''' in procedure mode, into every node's Tag.
''' </summary>
Public Class RolesBuilderForm

    Inherits WizardTemplate

    ''' <summary>
    ''' Load all the tables of the current database source
    ''' </summary>
    Public Sub LoadTables()

        ' The object list and the user-id column list are both emptied first, so no user-id
        ' columns stay behind for an object that is no longer listed. The role-name tree is left
        ' as it is here, whereas LoadStoredProcedures clears it as well.
        Dim TreeNode As TreeNode
        Me.tvwTables.Nodes.Clear()
        Me.tvwUserIdColumns.Nodes.Clear()

        ' BeginUpdate here and EndUpdate after the Select stop the tree from repainting for each
        ' added node. Every branch catches its own exceptions, so EndUpdate is still reached after
        ' a failed load.
        Me.tvwTables.BeginUpdate()

        ' Each provider branch opens a connection from the stored connection string, reads the
        ' "Tables" schema collection, adds one node per kept row and closes the connection in
        ' Finally. A provider value with no Case here leaves the list empty.
        Select Case ConnectionBuilderInstance.Connection.Provider

            Case ProviderType.SQLServer

                Dim SqlConnection As New SqlClient.SqlConnection

                Try

                    'Open the database
                    Me.Cursor = Cursors.WaitCursor
                    SqlConnection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    SqlConnection.Open()

                    ' Get the schema information
                    Dim tblColumns As DataTable

                    'Get the schema table information
                    tblColumns = SqlConnection.GetSchema("Tables")

                    Dim drowColumns As DataRow
                    For Each drowColumns In tblColumns.Rows
                        ' The type text is upper-cased before comparing, so only rows reported as
                        ' BASE TABLE or VIEW in any casing are listed. Rows of any other type,
                        ' such as system objects, are skipped.
                        If drowColumns("TABLE_TYPE").ToString.ToUpper = "BASE TABLE" OrElse drowColumns("TABLE_TYPE").ToString.ToUpper = "VIEW" Then
                            TreeNode = New TreeNode
                            TreeNode.Text = drowColumns("TABLE_NAME").ToString
                            ' Image index 0 marks a table or view. The code elsewhere uses 1 for
                            ' procedures, 2 for primary-key columns, 3 for plain columns and
                            ' parameters, and 4 for foreign-key columns. The AfterSelect handlers
                            ' copy this index into SelectedImageIndex.
                            TreeNode.ImageIndex = 0
                            Me.tvwTables.Nodes.Add(TreeNode)
                        End If
                    Next

                Catch ex As Exception
                    ' A failure is reported through DisplayException. Any nodes added before the
                    ' failure stay in the tree.
                    DisplayException(ex, Me)
                Finally
                    ' The state check covers the case where Open itself threw, and the cursor is
                    ' reset whatever happened.
                    If SqlConnection.State = ConnectionState.Open Then
                        SqlConnection.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try

            Case ProviderType.ORACLE

                Dim OracleConnection As New OracleClient.OracleConnection

                Try

                    'Open the database
                    Me.Cursor = Cursors.WaitCursor
                    OracleConnection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    OracleConnection.Open()

                    ' Get the schema information
                    Dim tblColumns As DataTable

                    'Get the schema table information
                    tblColumns = OracleConnection.GetSchema("Tables")

                    Dim drowColumns As DataRow
                    For Each drowColumns In tblColumns.Rows
                        ' The Oracle Tables collection reports a TYPE column, not TABLE_TYPE.
                        ' Every row except those whose upper-cased type is SYSTEM is listed.
                        If drowColumns("TYPE").ToString.ToUpper <> "SYSTEM" Then
                            TreeNode = New TreeNode
                            TreeNode.Text = drowColumns("TABLE_NAME").ToString
                            TreeNode.ImageIndex = 0
                            Me.tvwTables.Nodes.Add(TreeNode)
                        End If
                    Next

                Catch ex As Exception
                    DisplayException(ex, Me)
                Finally
                    If OracleConnection.State = ConnectionState.Open Then
                        OracleConnection.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try

            Case ProviderType.ODBC

                Dim Odbconnection As New Odbc.OdbcConnection

                Try

                    'Open the database
                    Me.Cursor = Cursors.WaitCursor

                    Odbconnection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    Odbconnection.Open()

                    ' Get the schema information
                    Dim tblColumns As DataTable

                    'Get the schema table information
                    tblColumns = Odbconnection.GetSchema("Tables")

                    Dim drowColumns As DataRow

                    For Each drowColumns In tblColumns.Rows
                        ' For ODBC, only rows whose upper-cased TABLE_TYPE is exactly SYSTEM TABLE
                        ' are dropped. Views and every other reported type remain.
                        If drowColumns("TABLE_TYPE").ToString.ToUpper <> "SYSTEM TABLE" Then


                            TreeNode = New TreeNode
                            TreeNode.Text = drowColumns("TABLE_NAME").ToString
                            TreeNode.ImageIndex = 0
                            Me.tvwTables.Nodes.Add(TreeNode)

                        End If
                    Next

                Catch ex As Exception
                    DisplayException(ex, Me)
                Finally
                    If Odbconnection.State = ConnectionState.Open Then
                        Odbconnection.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try

            ' Access, Excel and Text sources are opened through OLE DB as well, so all four share
            ' this branch and its filter.
            Case ProviderType.OLEDB, ProviderType.Access, ProviderType.Excel, ProviderType.Text


                Dim OleDbConnection As New OleDb.OleDbConnection


                Try

                    'Open the database
                    Me.Cursor = Cursors.WaitCursor

                    OleDbConnection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    OleDbConnection.Open()

                    ' Get the schema information
                    Dim tblColumns As DataTable

                    'Get the schema table information
                    tblColumns = OleDbConnection.GetSchema("Tables")

                    Dim drowColumns As DataRow

                    For Each drowColumns In tblColumns.Rows
                        ' This comparison does not upper-case the value, so it is case-sensitive.
                        ' Only rows typed exactly "SYSTEM TABLE" or "SYSTEM VIEW" are left out,
                        ' and a value such as "TABLE" or "VIEW" is listed.
                        If drowColumns("TABLE_TYPE").ToString <> "SYSTEM TABLE" AndAlso drowColumns("TABLE_TYPE").ToString <> "SYSTEM VIEW" Then

                            TreeNode = New TreeNode
                            TreeNode.Text = drowColumns("TABLE_NAME").ToString
                            TreeNode.ImageIndex = 0
                            Me.tvwTables.Nodes.Add(TreeNode)

                        End If
                    Next

                Catch ex As Exception
                    DisplayException(ex, Me)
                Finally
                    If OleDbConnection.State = ConnectionState.Open Then
                        OleDbConnection.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try
        End Select

        Me.tvwTables.EndUpdate()

    End Sub


    ''' <summary>
    ''' Load all the stored procedures
    ''' </summary>
    Public Sub LoadStoredProcedures()

        ' All three trees are cleared because a procedure list invalidates both column lists. In
        ' procedure mode the role-name tree is refilled only by GenerateSPColumns.
        Dim TreeNode As TreeNode
        Me.tvwTables.Nodes.Clear()
        Me.tvwUserIdColumns.Nodes.Clear()
        Me.tvwRoleNameColumns.Nodes.Clear()

        Me.tvwTables.BeginUpdate()

        ' Same pattern as LoadTables, but it reads the "Procedures" schema collection. Excel and
        ' Text have no Case here, so in procedure mode their list stays empty.
        Select Case ConnectionBuilderInstance.Connection.Provider

            Case ProviderType.SQLServer

                Dim SqlConnection As New SqlClient.SqlConnection

                Try

                    'Open the database
                    Me.Cursor = Cursors.WaitCursor
                    SqlConnection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    SqlConnection.Open()

                    ' Get the schema information
                    Dim tblColumns As DataTable

                    'Get the schema table information
                    tblColumns = SqlConnection.GetSchema("Procedures")

                    Dim drowColumns As DataRow

                    For Each drowColumns In tblColumns.Rows
                        ' The SQL Server collection lists functions too, so ROUTINE_TYPE must be
                        ' PROCEDURE. Names starting with sp_ or dt_ are skipped using an ordinal,
                        ' case-sensitive test. For example, "sp_helpdb" is hidden while
                        ' "SP_GetRoles" and "GetRoles" are listed.
                        If drowColumns("ROUTINE_TYPE").ToString = "PROCEDURE" AndAlso Not drowColumns("ROUTINE_NAME").ToString.StartsWith("sp_", StringComparison.Ordinal) AndAlso Not drowColumns("ROUTINE_NAME").ToString.StartsWith("dt_", StringComparison.Ordinal) Then
                            TreeNode = New TreeNode
                            TreeNode.Text = drowColumns("ROUTINE_NAME").ToString()
                            TreeNode.ImageIndex = 1
                            Me.tvwTables.Nodes.Add(TreeNode)
                        End If
                    Next

                Catch ex As Exception
                    DisplayException(ex, Me)
                Finally
                    If SqlConnection.State = ConnectionState.Open Then
                        SqlConnection.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try

            Case ProviderType.ORACLE

                Dim OracleConnection As New OracleClient.OracleConnection

                Try

                    'Open the database
                    Me.Cursor = Cursors.WaitCursor
                    OracleConnection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    OracleConnection.Open()

                    ' Get the schema information
                    Dim tblColumns As DataTable

                    'Get the schema table information
                    tblColumns = OracleConnection.GetSchema("Procedures")

                    Dim drowColumns As DataRow
                    For Each drowColumns In tblColumns.Rows
                        ' Oracle rows are added without any filter, and the name comes from
                        ' OBJECT_NAME.
                        TreeNode = New TreeNode
                        TreeNode.Text = drowColumns("OBJECT_NAME").ToString
                        TreeNode.ImageIndex = 1
                        Me.tvwTables.Nodes.Add(TreeNode)
                    Next

                Catch ex As Exception
                    DisplayException(ex, Me)
                Finally
                    If OracleConnection.State = ConnectionState.Open Then
                        OracleConnection.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try

            Case ProviderType.ODBC

                Dim Odbconnection As New Odbc.OdbcConnection

                Try

                    'Open the database
                    Me.Cursor = Cursors.WaitCursor
                    Odbconnection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    Odbconnection.Open()

                    ' Get the schema information
                    Dim tblColumns As DataTable

                    'Get the schema table information
                    tblColumns = Odbconnection.GetSchema("Procedures")

                    Dim drowColumns As DataRow

                    ' A name must pass all three tests to be listed. For example, "GetRoles"
                    ' passes, while "sp_who" and "dt_verstamp" fail the prefix tests.
                    For Each drowColumns In tblColumns.Rows
                        ' Access lists its hidden queries as ~sq_..., so "sq_" is looked for from the
                        ' second character.
                        If Mid(drowColumns("PROCEDURE_NAME").ToString, 2, 3) <> "sq_" AndAlso Not drowColumns("PROCEDURE_NAME").ToString.StartsWith("sp_", StringComparison.Ordinal) AndAlso Not drowColumns("PROCEDURE_NAME").ToString.StartsWith("dt_", StringComparison.Ordinal) Then
                            TreeNode = New TreeNode
                            TreeNode.Text = drowColumns("PROCEDURE_NAME").ToString
                            TreeNode.ImageIndex = 1
                            Me.tvwTables.Nodes.Add(TreeNode)
                        End If
                    Next

                Catch ex As Exception
                    DisplayException(ex, Me)
                Finally
                    If Odbconnection.State = ConnectionState.Open Then
                        Odbconnection.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try

            ' Only OLE DB and Access have a procedure branch; Excel and Text are not handled here.
            Case ProviderType.OLEDB, ProviderType.Access


                Dim OleDbConnection As New OleDb.OleDbConnection


                Try

                    'Open the database
                    Me.Cursor = Cursors.WaitCursor
                    OleDbConnection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    OleDbConnection.Open()

                    ' Get the schema information
                    Dim tblColumns As DataTable

                    'Get the schema table information
                    tblColumns = OleDbConnection.GetSchema("Procedures")

                    Dim drowColumns As DataRow
                    For Each drowColumns In tblColumns.Rows
                        ' Only rows whose PROCEDURE_TYPE reads as the text "3" are kept. The same
                        ' case-sensitive sp_ and dt_ prefix filter as SQL Server is then applied.
                        If drowColumns("PROCEDURE_TYPE").ToString = "3" AndAlso Not drowColumns("PROCEDURE_NAME").ToString.StartsWith("sp_", StringComparison.Ordinal) AndAlso Not drowColumns("PROCEDURE_NAME").ToString.StartsWith("dt_", StringComparison.Ordinal) Then
                            TreeNode = New TreeNode
                            TreeNode.Text = drowColumns("PROCEDURE_NAME").ToString
                            TreeNode.ImageIndex = 1
                            Me.tvwTables.Nodes.Add(TreeNode)
                        End If
                    Next

                Catch ex As Exception
                    DisplayException(ex, Me)
                Finally
                    If OleDbConnection.State = ConnectionState.Open Then
                        OleDbConnection.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try

        End Select
        Me.tvwTables.EndUpdate()
    End Sub
    ''' <summary>
    ''' Display the table columns
    ''' </summary>
    Private Sub ViewColumTables(ByVal TableName As String, ByVal tvwTabes As TreeView, ByVal tvwColumns As TreeView)

        ' Fills tvwColumns with one node per column of TableName and tags each node with a
        ' ColumnManager holding the column name, provider type, .NET type and key flags. It runs
        ' "Select * from" on the object but reads only the reader's schema table, never its rows.
        ' The form calls it once per column tree, so one selection reads the schema twice.
        Dim TreeNode As TreeNode
        Dim bolIsPrimary As Boolean = False
        Dim BolIsforeign As Boolean = False
        ' The tree is made visible before anything is loaded, so it shows even when loading fails.
        tvwColumns.Visible = True

        ' Only names containing a space are bracketed, and any closing bracket inside is doubled.
        ' For example, "Order Details" becomes "[Order Details]" and "a]b c" becomes "[a]]b c]",
        ' while "Users" is left unchanged.
        If TableName.IndexOf(" ") <> -1 Then
            TableName = "[" + TableName.Replace("]", "]]") + "]"
        End If

        Select Case ConnectionBuilderInstance.Connection.Provider

            Case ProviderType.SQLServer

                Dim SqlConnection As New SqlClient.SqlConnection
                Try

                    'Open the database
                    Me.Cursor = Cursors.WaitCursor
                    SqlConnection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    SqlConnection.Open()

                    'Clear the nodes
                    tvwColumns.Nodes.Clear()

                    'Begin update
                    tvwColumns.BeginUpdate()

                    'Create the SQL command 
                    Dim sqlCommand As New SqlClient.SqlCommand("Select * from " + TableName, SqlConnection)


                    ' Execute the command and output results
                    ' First get an IDataReader
                    Dim SqlReader As SqlClient.SqlDataReader = sqlCommand.ExecuteReader()
                    Dim tblColumns As DataTable
                    Dim colColumnManager As ColumnManager

                    'Get the schema table information
                    tblColumns = SqlReader.GetSchemaTable()
                    SqlReader.Close()
                    ' GetSchemaTable returns a detached DataTable, so the reader and connection
                    ' can be closed before the loop. The key lookups below use the OLE DB
                    ' connection string, not this connection.
                    SqlConnection.Close()

                    Dim drowColumns As DataRow

                    For Each drowColumns In tblColumns.Rows

                        colColumnManager = New ColumnManager
                        TreeNode = New TreeNode
                        TreeNode.Text = drowColumns("ColumnName").ToString
                        colColumnManager.ColumnName = drowColumns("ColumnName").ToString()
                        ' ProviderType holds the provider's own type code for the column.
                        ' GetNETTypeFromSQLType maps the text form of the stored value to a .NET
                        ' type name.
                        colColumnManager.SqlDataType = drowColumns("ProviderType")
                        colColumnManager.DataType = GetNETTypeFromSQLType(colColumnManager.SqlDataType.ToString)

                        ' The key test uses the unquoted text of the selected tvwTables node, not
                        ' the bracketed TableName. The primary test runs first, so a column that
                        ' is both gets image 2 and only IsPrimaryKey. Errors are not caught per
                        ' column here, so one failing lookup ends the whole listing through the
                        ' outer Catch.
                        If IsPrimaryKey(ConnectionBuilderInstance.Connection.OledbConnectionString, drowColumns("ColumnName").ToString, Me.tvwTables.SelectedNode.Text) Then
                            TreeNode.ImageIndex = 2
                            ' Primary-key nodes are pre-checked. The check mark is only visible if
                            ' the tree shows check boxes.
                            TreeNode.Checked = True
                            colColumnManager.IsPrimaryKey = True
                        ElseIf IsForeignKey(ConnectionBuilderInstance.Connection.OledbConnectionString, drowColumns("ColumnName").ToString, Me.tvwTables.SelectedNode.Text) Then

                            TreeNode.ImageIndex = 4
                            colColumnManager.IsForeignKey = True
                        Else
                            TreeNode.ImageIndex = 3


                        End If
                        ' GetRolesSelectCommand later reads this Tag as RoleUserID or RoleName. A
                        ' node without a ColumnManager here would break that step.
                        TreeNode.Tag = colColumnManager
                        tvwColumns.Nodes.Add(TreeNode)

                    Next

                Catch ex As Exception
                    DisplayException(ex, Me)
                Finally
                    tvwColumns.EndUpdate()
                    If SqlConnection.State = ConnectionState.Open Then
                        SqlConnection.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try

            Case ProviderType.Oracle

                Dim OracleConnection As New OracleClient.OracleConnection

                Try

                    'Open the database
                    Me.Cursor = Cursors.WaitCursor
                    OracleConnection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    OracleConnection.Open()


                    tvwColumns.Nodes.Clear()


                    'Begin update
                    tvwColumns.BeginUpdate()

                    'Create the SQL command 
                    Dim OracleCommand As New OracleClient.OracleCommand("Select * from " + TableName.Replace("[", """").Replace("]", """"), OracleConnection)


                    ' Execute the command and output results
                    ' First get an IDataReader
                    Dim OracleReader As OracleClient.OracleDataReader = OracleCommand.ExecuteReader()
                    Dim tblColumns As DataTable
                    Dim colColumnManager As ColumnManager

                    'Get the schema table information
                    tblColumns = OracleReader.GetSchemaTable()
                    OracleReader.Close()

                    Dim drowColumns As DataRow

                    For Each drowColumns In tblColumns.Rows

                        colColumnManager = New ColumnManager
                        TreeNode = New TreeNode
                        TreeNode.Text = drowColumns("ColumnName").ToString
                        colColumnManager.ColumnName = drowColumns("ColumnName").ToString()
                        colColumnManager.OracleDataType = drowColumns("ProviderType")
                        colColumnManager.DataType = GetNETTypeFromOracleType(colColumnManager.OracleDataType.ToString)
                        ' Both flags are reset for each column and key lookup errors are
                        ' swallowed. As a result, a column whose lookup throws is shown as a plain
                        ' column with image 3, not with the previous column's flags.
                        bolIsPrimary = False
                        BolIsforeign = False
                        Try
                            ' Both lookups always run in this branch. In the SQL Server branch the
                            ' foreign test runs only when the column is not primary.
                            bolIsPrimary = SchemaManager.IsPrimaryKey(ConnectionBuilderInstance.Connection.OledbConnectionString, drowColumns("ColumnName").ToString, Me.tvwTables.SelectedNode.Text)
                            BolIsforeign = SchemaManager.IsForeignKey(ConnectionBuilderInstance.Connection.OledbConnectionString, drowColumns("ColumnName").ToString, Me.tvwTables.SelectedNode.Text)

                        Catch
                        End Try

                        If bolIsPrimary Then
                            TreeNode.ImageIndex = 2
                            TreeNode.Checked = True
                            colColumnManager.IsPrimaryKey = True

                        ElseIf BolIsforeign Then
                            TreeNode.ImageIndex = 4
                            colColumnManager.IsForeignKey = True

                        Else
                            TreeNode.ImageIndex = 3


                        End If
                        TreeNode.Tag = colColumnManager
                        tvwColumns.Nodes.Add(TreeNode)

                    Next

                Catch ex As Exception
                    DisplayException(ex, Me)
                Finally
                    tvwColumns.EndUpdate()
                    If OracleConnection.State = ConnectionState.Open Then
                        OracleConnection.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try


            Case ProviderType.ODBC

                Dim OdbcConnection As New Odbc.OdbcConnection

                Try

                    'Open the database
                    Me.Cursor = Cursors.WaitCursor
                    ' The ODBC branch matches the Oracle one, except that bracketed names are
                    ' passed on unchanged in the query.
                    OdbcConnection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    OdbcConnection.Open()

                    'Clear the nodes
                    tvwColumns.Nodes.Clear()


                    'Begin update
                    tvwColumns.BeginUpdate()

                    'Create the SQL command 
                    Dim odbcCommand As New Odbc.OdbcCommand("Select * from " + TableName, OdbcConnection)


                    ' Execute the command and output results
                    ' First get an IDataReader
                    Dim OdbcReader As Odbc.OdbcDataReader = odbcCommand.ExecuteReader()
                    Dim tblColumns As DataTable
                    Dim colColumnManager As ColumnManager

                    'Get the schema table information
                    tblColumns = OdbcReader.GetSchemaTable()
                    OdbcReader.Close()

                    Dim drowColumns As DataRow

                    For Each drowColumns In tblColumns.Rows

                        colColumnManager = New ColumnManager
                        TreeNode = New TreeNode
                        TreeNode.Text = drowColumns("ColumnName").ToString
                        colColumnManager.ColumnName = drowColumns("ColumnName").ToString()
                        colColumnManager.OdbcDataType = drowColumns("ProviderType")
                        colColumnManager.DataType = GetNETTypeFromOdbcType(colColumnManager.OdbcDataType.ToString)
                        bolIsPrimary = False
                        BolIsforeign = False
                        Try
                            bolIsPrimary = SchemaManager.IsPrimaryKey(ConnectionBuilderInstance.Connection.OledbConnectionString, drowColumns("ColumnName").ToString, Me.tvwTables.SelectedNode.Text)
                            BolIsforeign = SchemaManager.IsForeignKey(ConnectionBuilderInstance.Connection.OledbConnectionString, drowColumns("ColumnName").ToString, Me.tvwTables.SelectedNode.Text)
                        Catch
                        End Try


                        If bolIsPrimary Then
                            TreeNode.ImageIndex = 2
                            TreeNode.Checked = True
                            colColumnManager.IsPrimaryKey = True

                        ElseIf BolIsforeign Then
                            TreeNode.ImageIndex = 4
                            colColumnManager.IsForeignKey = True

                        Else
                            TreeNode.ImageIndex = 3


                        End If
                        TreeNode.Tag = colColumnManager
                        tvwColumns.Nodes.Add(TreeNode)

                    Next

                Catch ex As Exception
                    DisplayException(ex, Me)
                Finally
                    tvwColumns.EndUpdate()
                    If OdbcConnection.State = ConnectionState.Open Then
                        OdbcConnection.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try

            ' In this branch the tree is cleared only after the schema has been read. If Open or
            ' the query fails, the previous column list stays visible.
            Case ProviderType.OLEDB, ProviderType.Access, ProviderType.Excel, ProviderType.Text

                Dim OleDbConnection As New OleDb.OleDbConnection

                Try

                    'Open the database
                    Me.Cursor = Cursors.WaitCursor
                    OleDbConnection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    OleDbConnection.Open()

                    'Create the SQL command 
                    Dim OleDbCommand As New OleDb.OleDbCommand("Select * from " + TableName, OleDbConnection)


                    ' Execute the command and output results
                    ' First get an IDataReader
                    Dim OleDbReader As OleDb.OleDbDataReader = OleDbCommand.ExecuteReader()
                    Dim tblColumns As DataTable
                    Dim colColumnManager As ColumnManager

                    'Get the schema table information
                    tblColumns = OleDbReader.GetSchemaTable()
                    OleDbReader.Close()

                    'Clear the nodes
                    tvwColumns.Nodes.Clear()


                    'Begin update
                    tvwColumns.BeginUpdate()
                    Dim drowColumns As DataRow
                    For Each drowColumns In tblColumns.Rows

                        colColumnManager = New ColumnManager
                        TreeNode = New TreeNode
                        TreeNode.Text = drowColumns("ColumnName").ToString
                        colColumnManager.ColumnName = drowColumns("ColumnName").ToString()
                        ' Only the OLE DB family records ColumnSize, stored as the text of the
                        ' schema's ColumnSize value.
                        colColumnManager.ColumnSize = drowColumns("ColumnSize").ToString()
                        colColumnManager.OleDbDataType = drowColumns("ProviderType")
                        colColumnManager.DataType = GetNETTypeFromOleDbType(colColumnManager.OleDbDataType.ToString)

                        bolIsPrimary = False
                        BolIsforeign = False
                        Try
                            bolIsPrimary = SchemaManager.IsPrimaryKey(ConnectionBuilderInstance.Connection.OledbConnectionString, drowColumns("ColumnName").ToString, Me.tvwTables.SelectedNode.Text)
                            BolIsforeign = SchemaManager.IsForeignKey(ConnectionBuilderInstance.Connection.OledbConnectionString, drowColumns("ColumnName").ToString, Me.tvwTables.SelectedNode.Text)
                        Catch
                        End Try

                        If bolIsPrimary Then
                            TreeNode.ImageIndex = 2
                            TreeNode.Checked = True
                            colColumnManager.IsPrimaryKey = True
                        ElseIf BolIsforeign Then

                            TreeNode.ImageIndex = 4
                            colColumnManager.IsForeignKey = True
                        Else
                            TreeNode.ImageIndex = 3


                        End If
                        TreeNode.Tag = colColumnManager
                        tvwColumns.Nodes.Add(TreeNode)

                    Next


                Catch ex As Exception
                    DisplayException(ex, Me)
                Finally
                    tvwColumns.EndUpdate()
                    If OleDbConnection.State = ConnectionState.Open Then
                        OleDbConnection.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try
        End Select

    End Sub

    ''' <summary>
    ''' Fills tvwColumns with the procedure's parameters and tags each node with a ParameterManager.
    ''' Rows come from GetProcedureParameters into a new SPParameters dataset created for each call,
    ''' so parameters from an earlier selection never carry over.
    ''' </summary>
    Private Sub ViewSPParameters(ByVal StoredProcedure As String, ByVal tvwColumns As TreeView)


        Dim TreeNode As TreeNode
        Dim ParameterDataset As New SPParameters ' Dataset instance

        Try

            ' A name containing a space is bracketed before the lookup; for example, "Get Roles"
            ' becomes "[Get Roles]".
            If StoredProcedure.IndexOf(" ") <> -1 Then
                StoredProcedure = "[" + StoredProcedure + "]"
            End If

            tvwColumns.Visible = True
            tvwColumns.Nodes.Clear()
            GetProcedureParameters(StoredProcedure, ParameterDataset)
            tvwColumns.EndUpdate()

            Dim drowColumns As SPParameters.ParameterTableRow

            For Each drowColumns In ParameterDataset.ParameterTable.Rows

                Dim ParameterManager As New ParameterManager
                TreeNode = New TreeNode
                TreeNode.Text = drowColumns.Name
                ParameterManager.Name = drowColumns.Name
                ParameterManager.NetDataType = drowColumns.NetDataType

                ' The provider is taken from the login's connection. The saved type name is parsed
                ' case-insensitively into that provider's enum; for example, "varchar" parses to
                ' SqlDbType.VarChar. A name that is not a member makes Parse throw, and the outer
                ' Catch stops the listing at that parameter. Providers without a Case leave every
                ' type unset.
                Select Case ConnectionBuilderInstance.Login.DLClass.Connection.Provider

                    Case ProviderType.SQLServer
                        ParameterManager.SqlDataType = [Enum].Parse(GetType(SqlDbType), drowColumns.DataType, True)

                    Case ProviderType.Oracle
                        ParameterManager.OracleDataType = [Enum].Parse(GetType(OracleType), drowColumns.DataType, True)


                    Case ProviderType.ODBC
                        ParameterManager.OdbcDataType = [Enum].Parse(GetType(OdbcType), drowColumns.DataType, True)


                    Case ProviderType.OLEDB, ProviderType.Access

                        ParameterManager.OleDbDataType = [Enum].Parse(GetType(OleDbType), drowColumns.DataType, True)

                End Select

                ' Parameters use image 3, the same as plain columns, because they carry no key
                ' information.
                TreeNode.ImageIndex = 3
                TreeNode.Tag = ParameterManager
                tvwColumns.Nodes.Add(TreeNode)
            Next
            tvwColumns.EndUpdate()

        Catch ex As Exception
            DisplayException(ex, Me)

        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Runs the procedure selected in tvwTables as a stored procedure, with the parameters held in
    ''' RoleCommand.ParameterList. It lists the columns of its first result in tvwColumns, tagged
    ''' with ColumnManagers. Unlike ViewColumTables, it does not clear tvwColumns first.
    ''' </summary>
    Private Sub GenerateSPColumns(ByVal ProcedureName As String, ByVal tvwTabes As TreeView, ByVal tvwColumns As TreeView)

        Dim TreeNode As TreeNode
        Dim strTableName As String
        Dim bolIsPrimary As Boolean = False
        Dim BolIsforeign As Boolean = False
        tvwColumns.Visible = True

        ' In table mode there is no procedure to run, so the method returns at once, with the tree
        ' already made visible.
        If optSelectTable.Checked Then
            Exit Sub
        End If

        strTableName = tvwTables.SelectedNode.Text

        Select Case ConnectionBuilderInstance.Connection.Provider

            Case ProviderType.SQLServer

                Dim SqlConnection As New SqlClient.SqlConnection

                Try

                    'Open the database
                    Me.Cursor = Cursors.WaitCursor
                    SqlConnection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    SqlConnection.Open()

                    'Create the SQL command 
                    Dim SqlCommand As New SqlClient.SqlCommand(strTableName, SqlConnection)

                    ' Each ParameterManager becomes a provider parameter through GetDBParameter.
                    ' The procedure therefore runs with whatever values and directions those
                    ' managers currently hold; an empty list runs it with no parameters.
                    For Each Param As ParameterManager In ConnectionBuilderInstance.Login.DLClass.RoleCommand.ParameterList

                        ' Append the parameter
                        SqlCommand.Parameters.Add(GetDBParameter(Param))

                    Next Param

                    ' This CommandType makes the provider treat the command text as a procedure
                    ' name, not as SQL text.
                    SqlCommand.CommandType = Data.CommandType.StoredProcedure

                    ' Execute the command and output results
                    ' First get an IDataReader
                    Dim SqlReader As SqlClient.SqlDataReader = SqlCommand.ExecuteReader()
                    ' ExecuteReader really executes the procedure. Only GetSchemaTable of the
                    ' first result set is used, so the procedure must return at least one result
                    ' set for columns to appear.
                    Dim tblColumns As DataTable
                    Dim colColumnManager As ColumnManager

                    'Get the schema table information
                    tblColumns = SqlReader.GetSchemaTable()
                    SqlReader.Close()
                    SqlConnection.Close()

                    Dim drowColumns As DataRow

                    For Each drowColumns In tblColumns.Rows

                        colColumnManager = New ColumnManager
                        TreeNode = New TreeNode
                        TreeNode.Text = drowColumns("ColumnName").ToString
                        colColumnManager.ColumnName = drowColumns("ColumnName").ToString()
                        colColumnManager.SqlDataType = drowColumns("ProviderType")
                        colColumnManager.DataType = GetNETTypeFromSQLType(colColumnManager.SqlDataType.ToString)

                        ' Result columns are key-tested against the selected procedure's name, the
                        ' same way table columns are tested against a table name.
                        If IsPrimaryKey(ConnectionBuilderInstance.Connection.OledbConnectionString, drowColumns("ColumnName").ToString, Me.tvwTables.SelectedNode.Text) Then
                            TreeNode.ImageIndex = 2
                            TreeNode.Checked = True
                            colColumnManager.IsPrimaryKey = True
                        ElseIf IsForeignKey(ConnectionBuilderInstance.Connection.OledbConnectionString, drowColumns("ColumnName").ToString, Me.tvwTables.SelectedNode.Text) Then

                            TreeNode.ImageIndex = 4
                            colColumnManager.IsForeignKey = True
                        Else
                            TreeNode.ImageIndex = 3


                        End If
                        TreeNode.Tag = colColumnManager
                        tvwColumns.Nodes.Add(TreeNode)

                    Next

                Catch ex As Exception
                    DisplayException(ex, Me)
                Finally
                    If SqlConnection.State = ConnectionState.Open Then
                        SqlConnection.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try

            Case ProviderType.Oracle

                Dim OracleConnection As New OracleClient.OracleConnection

                Try

                    'Open the database
                    Me.Cursor = Cursors.WaitCursor
                    OracleConnection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    OracleConnection.Open()

                    'Create the SQL command 
                    Dim OracleCommand As New OracleClient.OracleCommand(strTableName, OracleConnection)

                    For Each Param As ParameterManager In ConnectionBuilderInstance.Login.DLClass.RoleCommand.ParameterList

                        ' Append the parameter
                        OracleCommand.Parameters.Add(GetDBParameter(Param))

                    Next Param

                    ' The Oracle, ODBC and OLE DB branches run the procedure the same way. Like
                    ' ViewColumTables, they swallow key lookup errors per column.
                    OracleCommand.CommandType = Data.CommandType.StoredProcedure
                    ' Execute the command and output results
                    ' First get an IDataReader
                    Dim OracleReader As OracleClient.OracleDataReader = OracleCommand.ExecuteReader()
                    Dim tblColumns As DataTable
                    Dim colColumnManager As ColumnManager

                    'Get the schema table information
                    tblColumns = OracleReader.GetSchemaTable()
                    OracleReader.Close()

                    Dim drowColumns As DataRow

                    For Each drowColumns In tblColumns.Rows

                        colColumnManager = New ColumnManager
                        TreeNode = New TreeNode
                        TreeNode.Text = drowColumns("ColumnName").ToString
                        colColumnManager.ColumnName = drowColumns("ColumnName").ToString()
                        colColumnManager.OracleDataType = drowColumns("ProviderType")
                        colColumnManager.DataType = GetNETTypeFromOracleType(colColumnManager.OracleDataType.ToString)
                        bolIsPrimary = False
                        BolIsforeign = False
                        Try
                            bolIsPrimary = SchemaManager.IsPrimaryKey(ConnectionBuilderInstance.Connection.OledbConnectionString, drowColumns("ColumnName").ToString, Me.tvwTables.SelectedNode.Text)
                            BolIsforeign = SchemaManager.IsForeignKey(ConnectionBuilderInstance.Connection.OledbConnectionString, drowColumns("ColumnName").ToString, Me.tvwTables.SelectedNode.Text)

                        Catch
                        End Try

                        If bolIsPrimary Then
                            TreeNode.ImageIndex = 2
                            TreeNode.Checked = True
                            colColumnManager.IsPrimaryKey = True

                        ElseIf BolIsforeign Then
                            TreeNode.ImageIndex = 4
                            colColumnManager.IsForeignKey = True

                        Else
                            TreeNode.ImageIndex = 3


                        End If
                        TreeNode.Tag = colColumnManager
                        tvwColumns.Nodes.Add(TreeNode)

                    Next

                Catch ex As Exception
                    DisplayException(ex, Me)
                Finally
                    If OracleConnection.State = ConnectionState.Open Then
                        OracleConnection.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try


            Case ProviderType.ODBC

                Dim OdbcConnection As New Odbc.OdbcConnection

                Try

                    'Open the database
                    Me.Cursor = Cursors.WaitCursor
                    OdbcConnection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    OdbcConnection.Open()

                    'Create the SQL command 
                    Dim odbcCommand As New Odbc.OdbcCommand(strTableName, OdbcConnection)


                    For Each Param As ParameterManager In ConnectionBuilderInstance.Login.DLClass.RoleCommand.ParameterList


                        ' Set the parameter
                        odbcCommand.Parameters.Add(GetDBParameter(Param))

                    Next Param

                    odbcCommand.CommandType = Data.CommandType.StoredProcedure
                    ' Execute the command and output results
                    ' First get an IDataReader
                    Dim OdbcReader As Odbc.OdbcDataReader = odbcCommand.ExecuteReader()
                    Dim tblColumns As DataTable
                    Dim colColumnManager As ColumnManager

                    'Get the schema table information
                    tblColumns = OdbcReader.GetSchemaTable()
                    OdbcReader.Close()
                    Dim drowColumns As DataRow

                    For Each drowColumns In tblColumns.Rows

                        colColumnManager = New ColumnManager
                        TreeNode = New TreeNode
                        TreeNode.Text = drowColumns("ColumnName").ToString
                        colColumnManager.ColumnName = drowColumns("ColumnName").ToString()
                        colColumnManager.OdbcDataType = drowColumns("ProviderType")
                        colColumnManager.DataType = GetNETTypeFromOdbcType(colColumnManager.OdbcDataType.ToString)

                        bolIsPrimary = False
                        BolIsforeign = False
                        Try
                            bolIsPrimary = SchemaManager.IsPrimaryKey(ConnectionBuilderInstance.Connection.OledbConnectionString, drowColumns("ColumnName").ToString, Me.tvwTables.SelectedNode.Text)
                            BolIsforeign = SchemaManager.IsForeignKey(ConnectionBuilderInstance.Connection.OledbConnectionString, drowColumns("ColumnName").ToString, Me.tvwTables.SelectedNode.Text)
                        Catch
                        End Try

                        If bolIsPrimary Then
                            TreeNode.ImageIndex = 2
                            TreeNode.Checked = True
                            colColumnManager.IsPrimaryKey = True

                        ElseIf BolIsforeign Then
                            TreeNode.ImageIndex = 4
                            colColumnManager.IsForeignKey = True

                        Else
                            TreeNode.ImageIndex = 3


                        End If
                        TreeNode.Tag = colColumnManager
                        tvwColumns.Nodes.Add(TreeNode)

                    Next

                Catch ex As Exception
                    DisplayException(ex, Me)
                Finally
                    If OdbcConnection.State = ConnectionState.Open Then
                        OdbcConnection.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try

            Case ProviderType.OLEDB, ProviderType.Access


                Dim OleDbConnection As New OleDb.OleDbConnection

                Try

                    'Open the database
                    Me.Cursor = Cursors.WaitCursor
                    OleDbConnection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString

                    OleDbConnection.Open()

                    'Create the SQL command 
                    Dim OleDbCommand As New OleDb.OleDbCommand(strTableName, OleDbConnection)

                    For Each Param As ParameterManager In ConnectionBuilderInstance.Login.DLClass.RoleCommand.ParameterList


                        ' Set the parameter
                        OleDbCommand.Parameters.Add(GetDBParameter(Param))

                    Next Param


                    ' Only the OLE DB and Access branch also records ColumnSize for the result
                    ' columns.
                    OleDbCommand.CommandType = Data.CommandType.StoredProcedure
                    ' Execute the command and output results
                    ' First get an IDataReader
                    Dim OleDbReader As OleDb.OleDbDataReader = OleDbCommand.ExecuteReader()
                    Dim tblColumns As DataTable
                    Dim colColumnManager As ColumnManager

                    'Get the schema table information
                    tblColumns = OleDbReader.GetSchemaTable()
                    OleDbReader.Close()
                    Dim drowColumns As DataRow

                    For Each drowColumns In tblColumns.Rows

                        colColumnManager = New ColumnManager
                        TreeNode = New TreeNode
                        TreeNode.Text = drowColumns("ColumnName").ToString
                        colColumnManager.ColumnName = drowColumns("ColumnName").ToString()
                        colColumnManager.ColumnSize = drowColumns("ColumnSize").ToString()
                        colColumnManager.OleDbDataType = drowColumns("ProviderType")
                        colColumnManager.DataType = GetNETTypeFromOleDbType(colColumnManager.OleDbDataType.ToString)

                        bolIsPrimary = False
                        BolIsforeign = False
                        Try
                            bolIsPrimary = SchemaManager.IsPrimaryKey(ConnectionBuilderInstance.Connection.OledbConnectionString, drowColumns("ColumnName").ToString, Me.tvwTables.SelectedNode.Text)
                            BolIsforeign = SchemaManager.IsForeignKey(ConnectionBuilderInstance.Connection.OledbConnectionString, drowColumns("ColumnName").ToString, Me.tvwTables.SelectedNode.Text)
                        Catch
                        End Try

                        If bolIsPrimary Then
                            TreeNode.ImageIndex = 2
                            TreeNode.Checked = True
                            colColumnManager.IsPrimaryKey = True

                        ElseIf BolIsforeign Then
                            TreeNode.ImageIndex = 4
                            colColumnManager.IsForeignKey = True

                        Else
                            TreeNode.ImageIndex = 3


                        End If
                        TreeNode.Tag = colColumnManager
                        tvwColumns.Nodes.Add(TreeNode)

                    Next

                Catch ex As Exception
                    DisplayException(ex, Me)
                Finally
                    If OleDbConnection.State = ConnectionState.Open Then
                        OleDbConnection.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try
        End Select

    End Sub

    ''' <summary>
    ''' Builds RoleCommand, RoleUserID and RoleName on the login's DLClass from the current
    ''' selections. It assumes a node is selected in all three trees, which btnNext ensures by
    ''' calling Validateform first.
    ''' </summary>
    Private Sub GetRolesSelectCommand()
        ' A missing Login is created so that the DLClass assignments below have an owner.
        If ConnectionBuilderInstance.Login Is Nothing Then
            ConnectionBuilderInstance.Login = New LoginDataSourceManager
        End If

        'Initialize the the DLClass of Connection
        If ConnectionBuilderInstance.Login.DLClass.RoleCommand Is Nothing Then
            ConnectionBuilderInstance.Login.DLClass.RoleCommand = New CommandManager
        End If

        If optSelectSP.Checked Then

            ConnectionBuilderInstance.Login.DLClass.RoleCommand.CommandType = EnumerationManager.CommandType.StoredProcedure
            ' In procedure mode, CommandText holds only the procedure name. LoadRoleCommand later
            ' uses that same text to reselect the procedure.
            ConnectionBuilderInstance.Login.DLClass.RoleCommand.CommandText = Me.tvwTables.SelectedNode.Text

            ' In procedure mode, the user-id tree holds parameters, so this Tag is a
            ' ParameterManager. It is copied into a new ColumnManager so that RoleUserID has the
            ' same shape in both modes.
            Dim objParameterColumnManager As ParameterManager = tvwUserIdColumns.SelectedNode.Tag
            Dim objUserIdColumnManager As New ColumnManager
            ' The parameter marker is removed to get a column name. For example, "@UserId" becomes
            ' "UserId" and ":pUserId" becomes "UserId". Replace removes every occurrence, not just
            ' a leading one, and LoadRoleCommand strips node text the same way when restoring.
            If objParameterColumnManager.Name.Contains("@") Then
                objUserIdColumnManager.ColumnName = objParameterColumnManager.Name.Replace("@", "")
            ElseIf objParameterColumnManager.Name.Contains(":p") Then
                objUserIdColumnManager.ColumnName = objParameterColumnManager.Name.Replace(":p", "")
            Else
                objUserIdColumnManager.ColumnName = objParameterColumnManager.Name
            End If
            ' Every provider-specific type is copied, so code that later reads the type for
            ' whichever provider is in use finds it set.
            objUserIdColumnManager.ColumnSize = objParameterColumnManager.Size
            objUserIdColumnManager.DataType = objParameterColumnManager.NetDataType
            objUserIdColumnManager.SqlDataType = objParameterColumnManager.SqlDataType
            objUserIdColumnManager.OleDbDataType = objParameterColumnManager.OleDbDataType
            objUserIdColumnManager.OracleDataType = objParameterColumnManager.OracleDataType
            objUserIdColumnManager.OleDbDataType = objParameterColumnManager.OleDbDataType
            objUserIdColumnManager.OdbcDataType = objParameterColumnManager.OdbcDataType
            ConnectionBuilderInstance.Login.DLClass.RoleUserID = objUserIdColumnManager

        Else

            ' ObjectName keeps the raw table name, which LoadRoleCommand matches against node
            ' text. In table mode the user-id Tag is already the ColumnManager that
            ' ViewColumTables stored.
            ConnectionBuilderInstance.Login.DLClass.RoleCommand.ObjectName = Me.tvwTables.SelectedNode.Text
            ConnectionBuilderInstance.Login.DLClass.RoleUserID = tvwUserIdColumns.SelectedNode.Tag

            Dim StrTable As String = tvwTables.SelectedNode.Text
            ' The query selects the role-name column for one user. For example, with table
            ' "Users", role column "RoleName" and user column "UserId" on SQL Server, it builds
            ' "Select RoleName From Users Where UserId = @UserId".
            Dim strBuffer As New Text.StringBuilder("Select ")
            strBuffer.Append(tvwRoleNameColumns.SelectedNode.Text + " From ")

            ' The table name is quoted the same way as in ViewColumTables, so "User Roles" becomes
            ' "[User Roles]". Column names are inserted exactly as listed.
            If StrTable.IndexOf(" ") <> -1 Then
                StrTable = "[" + StrTable.Replace("]", "]]") + "]"
            End If
            strBuffer.Append(StrTable)

            ' The placeholder depends on the login's provider. ODBC uses the positional "?".
            ' Oracle uses ":p" plus the column name, for example ":pUserId". Every other provider
            ' uses "@" plus the column name, for example "@UserId".
            If ConnectionBuilderInstance.Login.DLClass.Connection.Provider = ProviderType.ODBC Then
                strBuffer.Append(" Where " + tvwUserIdColumns.SelectedNode.Text + " = ?")
            ElseIf ConnectionBuilderInstance.Login.DLClass.Connection.Provider = ProviderType.Oracle Then
                strBuffer.Append(" Where " + tvwUserIdColumns.SelectedNode.Text + " = :p" + tvwUserIdColumns.SelectedNode.Text)
            Else

                strBuffer.Append(" Where " + tvwUserIdColumns.SelectedNode.Text + " = @" + tvwUserIdColumns.SelectedNode.Text)

            End If
            ConnectionBuilderInstance.Login.DLClass.RoleCommand.CommandType = EnumerationManager.CommandType.Table
            ConnectionBuilderInstance.Login.DLClass.RoleCommand.CommandText = strBuffer.ToString

        End If
        ' In both modes the role name comes from the role-name tree, whose Tag must be a
        ' ColumnManager.
        Dim objRoleColumn As ColumnManager = tvwRoleNameColumns.SelectedNode.Tag
        ConnectionBuilderInstance.Login.DLClass.RoleName = objRoleColumn


    End Sub

    ''' <summary>
    ''' Moves to the finish step after writing the role settings when the selections are complete.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            ' There are three outcomes. With complete selections, the role command is written.
            ' With an object selected but a column missing, Validateform has already shown a
            ' message and the method returns. With no object selected at all, Validateform returns
            ' False without a message, and the wizard moves on without writing a role command.
            If Validateform() Then
                GetRolesSelectCommand()
            ElseIf Me.tvwTables.SelectedNode IsNot Nothing Then
                Exit Sub
            End If
            ' The finish form is created once and reused, so it keeps its state across visits.
            If LookupFinishInstance Is Nothing Then
                LookupFinishInstance = New LookupFinishForm
            End If
            ' Hiding, not closing, keeps this form and its tree contents alive after the finish
            ' form is shown.
            Me.Hide()
            LookupFinishInstance.TopMost = True
            LookupFinishInstance.Show()
            LookupFinishInstance.BringToFront()
        Catch ex As Exception
            DisplayException(ex, Me)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Returns to the login step by hiding this form. If LoginBuilderInstance was never created,
    ''' only the hide happens.
    ''' </summary>
    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        Try
            Me.Cursor = Cursors.WaitCursor


            Me.Hide()
            If LoginBuilderInstance IsNot Nothing Then
                LoginBuilderInstance.Show()
                LoginBuilderInstance.BringToFront()
            End If

        Catch ex As Exception
            DisplayException(ex, Me)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub bntFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bntFinish.Click

    End Sub

    ''' <summary>
    ''' Returns False without a message when no table or procedure is selected. Otherwise it checks
    ''' the user-id column first and then the role-name column, and on the first one missing it
    ''' shows a message and focuses that tree.
    ''' </summary>
    Private Function Validateform() As Boolean
        If Not Me.tvwTables.SelectedNode Is Nothing Then

            If Me.tvwUserIdColumns.SelectedNode Is Nothing Then
                MessageBox.Show("A user id column must be selected")
                tvwUserIdColumns.Focus()
                Return False
            End If

            If Me.tvwRoleNameColumns.SelectedNode Is Nothing Then
                MessageBox.Show("A Role name column must be selected")
                tvwRoleNameColumns.Focus()
                Return False
            End If

            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Only a Yes answer closes ConnectionBuilderInstance; No leaves every form and selection
    ''' unchanged.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        If MessageBox.Show("Are you sure you want to cancel?", "Cancel", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            ConnectionBuilderInstance.Close()
        End If
    End Sub

    Private Sub tvwTables_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwTables.AfterSelect

        ' Copying ImageIndex keeps the node's icon unchanged when it becomes selected, because the
        ' tree-wide SelectedImageIndex would otherwise be shown.
        e.Node.SelectedImageIndex = e.Node.ImageIndex
        Try
            ' Table mode fills both column trees from the same columns, reading the schema twice.
            ' Procedure mode fills only the user-id tree, with parameters. Any exception is
            ' swallowed, so a failed selection leaves the trees as the called methods left them.
            If optSelectTable.Checked Then
                ViewColumTables(tvwTables.SelectedNode.Text, tvwTables, tvwUserIdColumns)
                ViewColumTables(tvwTables.SelectedNode.Text, tvwTables, tvwRoleNameColumns)
            Else
                ViewSPParameters(tvwTables.SelectedNode.Text, tvwUserIdColumns)
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' CheckedChanged fires both when the option is checked and when it is unchecked. Acting only
    ''' on the checked side means switching options loads the list once.
    ''' </summary>
    Private Sub optSelectTable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSelectTable.CheckedChanged
        If optSelectTable.Checked Then
            ' This sets the tree-wide default icon used for a selected node whose own
            ' SelectedImageIndex has not been set yet.
            Me.tvwTables.SelectedImageIndex = 0
            Me.Label3.Text = "Choose a table"
            LoadTables()
        End If
    End Sub

    Private Sub optSelectSP_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSelectSP.CheckedChanged
        If optSelectSP.Checked Then
            Me.tvwTables.SelectedImageIndex = 1
            Me.Label3.Text = "Choose a stored procedure"
            LoadStoredProcedures()
        End If
    End Sub

    ''' <summary>
    ''' Appends one ParameterTableRow per procedure parameter to ParameterDataset, choosing the
    ''' source by the login connection's provider. Each provider branch catches its own errors, so a
    ''' failure keeps the rows added so far and is shown through DisplayException.
    ''' </summary>
    Public Sub GetProcedureParameters(ByVal StoredProcedure As String, ByVal ParameterDataset As SPParameters)

        Try

            Me.Cursor = Cursors.Default
            Select Case ConnectionBuilderInstance.Login.DLClass.Connection.Provider

                Case ProviderType.SQLServer

                    Try

                        Dim tblColumns As DataTable = SchemaManager.GetProcedureParameters(ConnectionBuilderInstance.Login.DLClass.Connection.OledbConnectionString, StoredProcedure)

                        Dim drowColumns As DataRow

                        For Each drowColumns In tblColumns.Rows
                            Dim drowNewRow As SPParameters.ParameterTableRow = ParameterDataset.ParameterTable.NewParameterTableRow
                            ' SQL Server parameters whose mapped .NET type contains "Byte[]" are
                            ' not added, so they never appear in the user-id tree.
                            Dim strNewType As String = GetNETTypeFromSQLType(drowColumns("TYPE_NAME").ToString)
                            If Not strNewType.Contains("Byte[]") Then


                                drowNewRow.Name = drowColumns("PARAMETER_NAME").ToString
                                drowNewRow.DataType = drowColumns("TYPE_NAME").ToString
                                drowNewRow.NetDataType = GetNETTypeFromSQLType(drowNewRow.DataType)

                                ' PARAMETER_TYPE text is mapped as follows: "1" to Input, "2" to
                                ' InputOutput, "3" to Output and "4" to ReturnValue. Format "G"
                                ' stores the enum name, such as "Input". Any other value leaves
                                ' Direction unset.
                                Select Case drowColumns("PARAMETER_TYPE").ToString

                                    Case "1"
                                        drowNewRow.Direction = ParameterDirection.Input.ToString("G")

                                    Case "2"
                                        drowNewRow.Direction = ParameterDirection.InputOutput.ToString("G")

                                    Case "3"
                                        drowNewRow.Direction = ParameterDirection.Output.ToString("G")
                                    Case "4"
                                        drowNewRow.Direction = ParameterDirection.ReturnValue.ToString("G")
                                End Select


                                ParameterDataset.ParameterTable.AddParameterTableRow(drowNewRow)
                            End If
                        Next

                    Catch ex As Exception
                        DisplayException(ex, Me)
                    Finally
                        Me.Cursor = Cursors.Default
                    End Try

                ' The Oracle branch adds every parameter without a type filter and maps types with
                ' GetNETTypeFromOracleType.
                Case ProviderType.Oracle


                    Try

                        Dim tblColumns As DataTable = SchemaManager.GetProcedureParameters(ConnectionBuilderInstance.Login.DLClass.Connection.OledbConnectionString, StoredProcedure)

                        Dim drowColumns As DataRow


                        For Each drowColumns In tblColumns.Rows
                            Dim drowNewRow As SPParameters.ParameterTableRow = ParameterDataset.ParameterTable.NewParameterTableRow
                            drowNewRow.Name = drowColumns("PARAMETER_NAME").ToString
                            drowNewRow.DataType = drowColumns("TYPE_NAME").ToString
                            drowNewRow.NetDataType = GetNETTypeFromOracleType(drowNewRow.DataType)
                            Select Case drowColumns("PARAMETER_TYPE").ToString

                                Case "1"
                                    drowNewRow.Direction = ParameterDirection.Input.ToString("G")

                                Case "2"
                                    drowNewRow.Direction = ParameterDirection.InputOutput.ToString("G")

                                Case "3"
                                    drowNewRow.Direction = ParameterDirection.Output.ToString("G")
                                Case "4"
                                    drowNewRow.Direction = ParameterDirection.ReturnValue.ToString("G")
                            End Select
                            ParameterDataset.ParameterTable.AddParameterTableRow(drowNewRow)

                        Next

                    Catch ex As Exception
                        DisplayException(ex, Me)
                    Finally
                        Me.Cursor = Cursors.Default
                    End Try

                Case ProviderType.OLEDB, ProviderType.Access

                    Dim ldataSource As New OleDb.OleDbConnection

                    Try

                        ' The OLE DB connection string is tested upper-cased. If it contains
                        ' MSDASQL, parameters come from the ODBC XML route. Otherwise, if it
                        ' contains JET, as in "Provider=Microsoft.Jet.OLEDB.4.0", they come from
                        ' the Access XML route. Otherwise the provider's schema collections are
                        ' used.
                        If ConnectionBuilderInstance.Connection.OledbConnectionString.ToUpper.IndexOf("MSDASQL") > -1 Then
                            Dim ParameterxmlFile As String = SchemaManager.GetODBCProcedureParameters(ConnectionBuilderInstance.Connection.OledbConnectionString, StoredProcedure)
                            GetODBCParameter(ParameterxmlFile, ParameterDataset)

                        ElseIf ConnectionBuilderInstance.Connection.OledbConnectionString.ToUpper.IndexOf("JET") > -1 Then

                            Dim ParameterxmlFile As String = SchemaManager.GetAccessProcedureParameters(ConnectionBuilderInstance.Connection.OledbConnectionString, StoredProcedure)
                            GetODBCParameter(ParameterxmlFile, ParameterDataset)

                        Else
                            ldataSource.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                            'Open the database
                            ldataSource.Open()

                            ' Get the schema information
                            Dim tblColumns As DataTable

                            'Get the schema table information
                            tblColumns = ldataSource.GetSchema()
                            ldataSource.Close()

                            Dim drowColumns As DataRow

                            For Each drowColumns In tblColumns.Rows
                                If drowColumns("CollectionName").ToString = "ProcedureParameters" Then

                                    ' Reassigning tblColumns does not disturb the outer loop,
                                    ' because its enumerator was taken from the collections table
                                    ' when the loop began.
                                    tblColumns = SchemaManager.GetProcedureParameters(ConnectionBuilderInstance.Login.DLClass.Connection.OledbConnectionString, StoredProcedure)
                                    Dim drowProcedureColumns As DataRow

                                    For Each drowProcedureColumns In tblColumns.Rows
                                        Dim drowNewRow As SPParameters.ParameterTableRow = ParameterDataset.ParameterTable.NewParameterTableRow
                                        drowNewRow.Name = drowProcedureColumns("PARAMETER_NAME").ToString
                                        ' The numeric DATA_TYPE is parsed as a Long, passed
                                        ' through SchemaManager.GetDataType and turned into an
                                        ' OleDbType member name. DataType therefore holds a name
                                        ' that ViewSPParameters can pass to Enum.Parse.
                                        drowNewRow.DataType = [Enum].GetName(GetType(Data.OleDb.OleDbType), SchemaManager.GetDataType([Long].Parse(drowProcedureColumns("DATA_TYPE").ToString)))
                                        drowNewRow.NetDataType = UtilityManager.GetNETTypeFromOleDbType(drowNewRow.DataType)
                                        Select Case drowProcedureColumns("PARAMETER_TYPE").ToString

                                            Case "1"
                                                drowNewRow.Direction = ParameterDirection.Input.ToString("G")

                                            Case "2"
                                                drowNewRow.Direction = ParameterDirection.InputOutput.ToString("G")

                                            Case "3"
                                                drowNewRow.Direction = ParameterDirection.Output.ToString("G")
                                            Case "4"
                                                drowNewRow.Direction = ParameterDirection.ReturnValue.ToString("G")
                                        End Select

                                        ParameterDataset.ParameterTable.AddParameterTableRow(drowNewRow)

                                    Next
                                End If

                            Next
                        End If


                    Catch ex As Exception
                        DisplayException(ex, Me)
                    Finally
                        If ldataSource.State = ConnectionState.Open Then
                            ldataSource.Close()
                        End If
                        Me.Cursor = Cursors.Default
                    End Try

                Case ProviderType.ODBC

                    Try

                        ' The ODBC provider always takes the XML route and never reads schema
                        ' collections.
                        Dim ParameterxmlFile As String = SchemaManager.GetODBCProcedureParameters(ConnectionBuilderInstance.Connection.OledbConnectionString, StoredProcedure)
                        GetODBCParameter(ParameterxmlFile, ParameterDataset)

                    Catch ex As Exception
                        DisplayException(ex, Me)
                    Finally
                        Me.Cursor = Cursors.Default
                    End Try

            End Select

        Catch ex As Exception
            DisplayException(ex, Me)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Reads an XML list of Parameter elements into ParameterDataset, one row per element, in
    ''' document order. A Nothing string adds no rows.
    ''' </summary>
    Private Sub GetODBCParameter(ByVal XmlParameters As String, ByVal ParameterDataset As SPParameters)
        Dim parametersDocument As XmlDocument
        Dim intI As Integer
        Dim xmlnodes As XmlNodeList
        Dim xmlnode As XmlNode

        If Not XmlParameters Is Nothing Then

            parametersDocument = New XmlDocument
            ' With no resolver, loading the string cannot fetch external DTDs or entities.
            parametersDocument.XmlResolver = Nothing
            parametersDocument.LoadXml(XmlParameters)
            xmlnodes = parametersDocument.GetElementsByTagName("Parameter")
            intI = 0

            For Each xmlnode In xmlnodes
                intI = intI + 1

                Dim drowNewRow As SPParameters.ParameterTableRow = ParameterDataset.ParameterTable.NewParameterTableRow
                ' Each Parameter element must begin with an element whose first child is the name
                ' text. That text becomes both Name and the source of SourceColumn.
                Dim strValue As String = xmlnode.FirstChild.FirstChild.Value
                drowNewRow.Name = strValue

                ' SourceColumn is the name without its marker. For example, ":pUserId" becomes
                ' "UserId", "@UserId" becomes "UserId", and "UserId" stays as it is.
                If strValue.IndexOf(":p", 0) > -1 Then
                    drowNewRow.SourceColumn = strValue.Remove(0, 2)
                ElseIf strValue.IndexOf("@", 0) <> -1 Then
                    drowNewRow.SourceColumn = strValue.Remove(0, 1)
                Else
                    drowNewRow.SourceColumn = strValue
                End If
                ' ParameterDirection and ParameterDBType are optional child elements. When either
                ' is absent, the matching fields stay unset.
                If Not xmlnode.SelectSingleNode("ParameterDirection") Is Nothing Then
                    drowNewRow.Direction = xmlnode.SelectSingleNode("ParameterDirection").FirstChild.Value
                End If

                If Not xmlnode.SelectSingleNode("ParameterDBType") Is Nothing Then
                    drowNewRow.DataType = xmlnode.SelectSingleNode("ParameterDBType").FirstChild.Value
                    ' Both the ODBC and Access routes map the type through the OLE DB table, so
                    ' the XML type names are treated as OleDbType names.
                    drowNewRow.NetDataType = UtilityManager.GetNETTypeFromOleDbType(drowNewRow.DataType)
                End If
                ParameterDataset.ParameterTable.AddParameterTableRow(drowNewRow)

            Next
        End If

    End Sub


    ''' <summary>
    ''' Ensures DLClass and RoleCommand exist before anything writes to them. If an existing login
    ''' data source already has a role command, its selections are restored. Any error is shown as a
    ''' plain message box instead of through DisplayException.
    ''' </summary>
    Private Sub RolesBuilderForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            If ConnectionBuilderInstance.Login.DLClass Is Nothing Then
                ConnectionBuilderInstance.Login.DLClass = New DLLoginClassManager
            End If

            'Initialize the the DLClass of Connection
            If ConnectionBuilderInstance.Login.DLClass.RoleCommand Is Nothing Then
                ConnectionBuilderInstance.Login.DLClass.RoleCommand = New CommandManager
            End If
            If Not ConnectionBuilderInstance.ExistingLoginDataSource Is Nothing Then
                If Not ConnectionBuilderInstance.ExistingLoginDataSource.DLClass.RoleCommand Is Nothing Then
                    LoadRoleCommand()
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Restores a saved role setup by checking the matching option, reloading the lists and
    ''' reselecting nodes whose text equals the saved names. Nothing happens when the saved
    ''' CommandText is Nothing.
    ''' </summary>
    Private Sub LoadRoleCommand()

        If Not ConnectionBuilderInstance.ExistingLoginDataSource.DLClass.RoleCommand.CommandText Is Nothing Then
            Select Case ConnectionBuilderInstance.ExistingLoginDataSource.DLClass.RoleCommand.CommandType

                Case EnumerationManager.CommandType.Table

                    ' Checking the option raises optSelectTable_CheckedChanged, which loads the
                    ' tables if the option was not already checked. The explicit call then
                    ' rebuilds the same list.
                    optSelectTable.Checked = True
                    LoadTables()

                    ' String.Compare returns 0 only for an exact, case-sensitive match, and the
                    ' first match wins. The saved ObjectName must still be listed, because the
                    ' code below reads SelectedNode.Text.
                    For Each objTreeNode As TreeNode In tvwTables.Nodes

                        If String.Compare(objTreeNode.Text, ConnectionBuilderInstance.ExistingLoginDataSource.DLClass.RoleCommand.ObjectName) = 0 Then
                            ' Setting SelectedNode raises tvwTables_AfterSelect, which already
                            ' fills the column trees. The trees are still cleared and filled again
                            ' below.
                            tvwTables.SelectedNode = objTreeNode
                            Exit For
                        End If
                    Next objTreeNode

                    ' The login takes the saved role command, so later steps start from the saved
                    ' command text and object name.
                    ConnectionBuilderInstance.Login.DLClass.RoleCommand = ConnectionBuilderInstance.ExistingLoginDataSource.DLClass.RoleCommand
                    tvwRoleNameColumns.Nodes.Clear()
                    tvwUserIdColumns.Nodes.Clear()
                    ViewColumTables(tvwTables.SelectedNode.Text, tvwTables, tvwUserIdColumns)
                    ViewColumTables(tvwTables.SelectedNode.Text, tvwTables, tvwRoleNameColumns)

                    For Each objTreeNode As TreeNode In tvwUserIdColumns.Nodes

                        ' The user-id column is matched against the saved RoleUserID column name,
                        ' and the role-name column against the saved RoleName column name.
                        If String.Compare(objTreeNode.Text, ConnectionBuilderInstance.ExistingLoginDataSource.DLClass.RoleUserID.ColumnName) = 0 Then
                            tvwUserIdColumns.SelectedNode = objTreeNode
                            Exit For
                        End If
                    Next objTreeNode
                    For Each objTreeNode As TreeNode In tvwRoleNameColumns.Nodes

                        If String.Compare(objTreeNode.Text, ConnectionBuilderInstance.ExistingLoginDataSource.DLClass.RoleName.ColumnName) = 0 Then
                            tvwRoleNameColumns.SelectedNode = objTreeNode
                            Exit For
                        End If
                    Next objTreeNode
                Case EnumerationManager.CommandType.StoredProcedure

                    optSelectSP.Checked = True
                    LoadStoredProcedures()

                    For Each objTreeNode As TreeNode In tvwTables.Nodes

                        ' In procedure mode the saved CommandText is the procedure name, as
                        ' written by GetRolesSelectCommand, so it is matched directly against node
                        ' text.
                        If String.Compare(objTreeNode.Text, ConnectionBuilderInstance.ExistingLoginDataSource.DLClass.RoleCommand.CommandText) = 0 Then
                            tvwTables.SelectedNode = objTreeNode
                            Exit For
                        End If
                    Next objTreeNode
                    tvwRoleNameColumns.Nodes.Clear()
                    tvwUserIdColumns.Nodes.Clear()
                    ' The user id is a parameter of the procedure, as selecting it lists, and its
                    ' saved ColumnName is the parameter name without its "@" or ":p" marker.
                    ViewSPParameters(tvwTables.SelectedNode.Text, tvwUserIdColumns)
                    ' GenerateSPColumns runs the selected procedure with RoleCommand.ParameterList
                    ' and lists its result columns in the role-name tree, from which the saved
                    ' role column is then reselected.
                    GenerateSPColumns(tvwTables.SelectedNode.Text, tvwTables, tvwRoleNameColumns)
                    ViewColumTables(tvwTables.SelectedNode.Text, tvwTables, tvwRoleNameColumns)

                    For Each objTreeNode As TreeNode In tvwUserIdColumns.Nodes

                        If String.Compare(objTreeNode.Text.Replace("@", "").Replace(":p", ""), ConnectionBuilderInstance.ExistingLoginDataSource.DLClass.RoleUserID.ColumnName) = 0 Then
                            tvwUserIdColumns.SelectedNode = objTreeNode
                            Exit For
                        End If
                    Next objTreeNode

                    For Each objTreeNode As TreeNode In tvwRoleNameColumns.Nodes

                        If String.Compare(objTreeNode.Text, ConnectionBuilderInstance.ExistingLoginDataSource.DLClass.RoleName.ColumnName) = 0 Then
                            tvwRoleNameColumns.SelectedNode = objTreeNode
                            Exit For
                        End If
                    Next objTreeNode

            End Select

        End If

    End Sub

    Private Sub tvwUserIdColumns_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwUserIdColumns.AfterSelect
        ' Keeps the icon of the selected user-id node the same as its unselected icon.
        e.Node.SelectedImageIndex = e.Node.ImageIndex

    End Sub


    Private Sub tvwRoleNameColumns_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwRoleNameColumns.AfterSelect
        ' Keeps the icon of the selected role-name node the same as its unselected icon.
        e.Node.SelectedImageIndex = e.Node.ImageIndex
    End Sub
End Class

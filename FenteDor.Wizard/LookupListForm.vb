' Runs a wizard step where each grid row pairs a table with a display column, a key column and a
' class name, and turns each completed row into an LPClassManager lookup. LoadTables fills the
' table combo from the connection's schema. Choosing a table calls GetColumnTables, which reads
' that table's columns into both column combos and into DisplayColumnsCol and KeyColumnsCol.
' CreateLookups validates the rows and builds LookupsCol from those stored ColumnManager objects,
' so a row's table must have been picked through the grid first. Finish saves LookupsCol to the
' project, while Next builds it and opens the table list step, reloading that step only when the
' connection string has changed.
Imports System.Text
Imports FenteDor.Services
Imports FenteDor.Classes

Public Class LookupListForm
#Region "Variables"

    ''' <summary>
    ''' Filled by GetColumnTables with one ColumnManager per usable column, each named
    ''' "Table.Column". Nothing in this form clears it, so it grows with every table picked.
    ''' </summary>
    Private DisplayColumnsCol As New List(Of ColumnManager) 'previously selectedDisplayGridColumns
    ''' <summary>
    ''' Holds the very same instances as DisplayColumnsCol. CreateLookups searches it by the key
    ''' cell's qualified name.
    ''' </summary>
    Private KeyColumnsCol As New List(Of ColumnManager) 'previously selected keyGridColumns
    ''' <summary>
    ''' Rebuilt from scratch by each CreateLookups call and handed to UtilityManager.SaveLookups by
    ''' the Finish handler.
    ''' </summary>
    Public LookupsCol As New List(Of LPClassManager) 'collection of lookups for DB

    ''' <summary>
    ''' Declared without a type, so it holds an Object. btnNext compares it with the data source
    ''' connection string to decide whether the table list must reload.
    ''' </summary>
    Private PreviousConnectionString = String.Empty

#End Region 'Variables

#Region "Methods"

    ''' <summary>
    ''' Reacts only to edits in the table column (0) and the key column (2). The empty Catch absorbs
    ''' any exception, including one rethrown by GetColumnTables, so a failed column load shows no
    ''' message.
    ''' </summary>
    Private Sub LookupLIstGrid_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles LookupListGrid.CellValueChanged
        Try
            If e.ColumnIndex = 0 Then

                ' Combo items belong to the whole grid column, so after this call every row offers
                ' the columns of all tables picked so far.
                GetColumnTables(LookupListGrid.Rows(e.RowIndex).Cells(0).Value)

            ElseIf e.ColumnIndex = 2 Then

                Dim Index As Integer = LookupListGrid.Rows(e.RowIndex).Cells(2).Value.ToString.IndexOf(".")
                Dim ColumnText As String = LookupListGrid.Rows(e.RowIndex).Cells(2).Value.ToString.Remove(0, (Index + 1))

                ' Defaults the class name to the row's table plus "List", so table "Orders" gives
                ' "OrdersList". Writing cell 3 raises this handler again with column 3, which
                ' neither branch handles.
                LookupListGrid.Rows(e.RowIndex).Cells(3).Value = LookupListGrid.Rows(e.RowIndex).Cells(0).Value & "List"
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds one LPClassManager per grid row that has a table. First every such row is checked for
    ''' display, key and class name. The first missing value shows a message and returns False.
    ''' </summary>
    Private Function CreateLookups() As Boolean

        'loop through the gridview to validate that a column can be associated with a table
        For k As Integer = 0 To LookupListGrid.Rows.Count - 1
            ' Only rows with a table are checked, so blank rows and the new-row placeholder are
            ' ignored.
            If Not LookupListGrid.Rows(k).Cells(0).Value Is Nothing Then

                If LookupListGrid.Rows(k).Cells(1).Value Is Nothing Then
                    MessageBox.Show("Display column for " & LookupListGrid.Rows(k).Cells(0).Value & " must selected")
                    Return False
                ElseIf LookupListGrid.Rows(k).Cells(2).Value Is Nothing Then
                    MessageBox.Show("Key column for " & LookupListGrid.Rows(k).Cells(0).Value & " must selected")
                    Return False
                ElseIf LookupListGrid.Rows(k).Cells(3).Value Is Nothing Then
                    MessageBox.Show("Class name for " & LookupListGrid.Rows(k).Cells(0).Value & " must entered")
                    Return False
                End If
            End If
        Next

        ' Reached only after every row has passed, so a failed validation leaves the previous
        ' LookupsCol untouched.
        LookupsCol.Clear()

        For i As Integer = 0 To LookupListGrid.Rows.Count - 1 'loop through tables

            ' Second pass: one LPClassManager is added per row that has a table, in grid order.
            If Not LookupListGrid.Rows(i).Cells(0).Value Is Nothing Then

                Dim LPClass As New LPClassManager
                Dim LPDataClass As New LPDataClassManager
                LPDataClass.SelectCommand = New CommandManager
                ' The lookup is named after the key column without its table prefix, so key
                ' "Orders.OrderID" gives "OrderIDLookup".
                Dim ColumnName As String = GetColumnName(LookupListGrid.Rows(i).Cells(2).Value.ToString)

                LPClass.DateCreated = Date.Today
                LPClass.Name = ColumnName & "Lookup"

                LPDataClass.ClassName = LookupListGrid.Rows(i).Cells(3).Value
                ' Every lookup takes its connection from ConnectionBuilderInstance.Lookup, not
                ' from anything in the grid.
                LPDataClass.Connection = ConnectionBuilderInstance.Lookup.LPClass.Connection

                LPDataClass.SelectCommand.ObjectName = LookupListGrid.Rows(i).Cells(0).Value

                Dim TableName As Object = LookupListGrid.Rows(i).Cells(0).Value

                ' With display "Orders.Ship Name", key "Orders.OrderID" and table "Orders", the
                ' text becomes "Select Orders.[Ship Name],Orders.OrderID From Orders".
                Dim FromClause As New StringBuilder("Select ")

                FromClause.Append(BracketColumn(LookupListGrid.Rows(i).Cells(1).Value) & ",")
                FromClause.Append(BracketColumn(LookupListGrid.Rows(i).Cells(2).Value) & " From ")

                ' A table name with a space is bracketed, which matches the prefix that
                ' GetColumnTables already placed inside the stored column names.
                If TableName.IndexOf(" ") <> -1 Then
                    TableName = "[" + TableName + "]"
                End If

                FromClause.Append(TableName)

                ' ColumList is emptied before the display and key columns are added, so it ends
                ' with at most two entries, in that order.
                LPDataClass.SelectCommand.ColumList.Clear()
                LPDataClass.SelectCommand.ObjectName = LookupListGrid.Rows(i).Cells(0).Value
                LPDataClass.SelectCommand.CommandType = EnumerationManager.CommandType.Table
                LPDataClass.SelectCommand.CommandText = FromClause.ToString()

                'add display column to list
                For Each col As ColumnManager In Me.DisplayColumnsCol
                    ' Matches on the qualified name held in the combo cell, such as
                    ' "Orders.ShipName". If no stored column matches, DisplayColumn stays
                    ' unassigned and ColumList lacks that entry.
                    If col.ColumnName = LookupListGrid.Rows(i).Cells(1).Value Then
                        ' The lookup renames its own copy, so the stored instance, which is also
                        ' held in KeyColumnsCol, keeps its qualified name for the key search below
                        ' and for a later call.
                        col = col.Clone()
                        col.ColumnName = GetColumnName(LookupListGrid.Rows(i).Cells(1).Value.ToString)
                        LPDataClass.SelectCommand.ColumList.Add(col)
                        LPDataClass.DisplayColumn = col
                        Exit For
                    End If
                Next

                'add key column to list
                For Each col As ColumnManager In Me.KeyColumnsCol
                    ' Found the same way as the display column. When both cells name the same
                    ' column, both searches hit one shared instance, and each takes its own clone.
                    If col.ColumnName = LookupListGrid.Rows(i).Cells(2).Value Then
                        col = col.Clone()
                        col.ColumnName = GetColumnName(LookupListGrid.Rows(i).Cells(2).Value.ToString)
                        LPDataClass.SelectCommand.ColumList.Add(col)
                        LPDataClass.ValueColumn = col
                        Exit For
                    End If
                Next

                ' The row's data class is attached to the lookup, and DateCreated was set to
                ' today's date above.
                LPClass.LPClass = LPDataClass

                LookupsCol.Add(LPClass)

            End If
        Next

        ' Also returns True when no row has a table, leaving LookupsCol empty.
        Return True
    End Function

    ''' <summary>
    ''' Fills the table combo for the current provider and empties the grid, discarding earlier row
    ''' choices. The column combos and the stored column lists keep their items. A provider not
    ''' listed below leaves the table combo empty.
    ''' </summary>
    Public Sub LoadTables()

        LookupListGrid.Rows.Clear()
        Dim TableListCol As DataGridViewComboBoxColumn = LookupListGrid.Columns("TableName")
        TableListCol.Items.Clear()

        ' Each branch opens its own connection, reads the "Tables" schema collection and filters
        ' it by that provider's columns. Errors are shown to the user rather than thrown, and
        ' Finally closes the connection and restores the cursor.
        Select Case Program.ConnectionBuilderInstance.Connection.Provider
            Case EnumerationManager.ProviderType.SQLServer

                Dim DBConnection As New SqlClient.SqlConnection

                Try
                    Me.Cursor = Cursors.WaitCursor

                    DBConnection.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
                    DBConnection.Open()

                    Dim dt As DataTable

                    dt = DBConnection.GetSchema("Tables")

                    For Each tablerow As DataRow In dt.Rows

                        ' The SQL Server collection also lists views, so only rows whose type
                        ' uppercases to "BASE TABLE" pass.
                        If Not tablerow("TABLE_TYPE").ToString.ToUpper = "BASE TABLE" Then
                            Continue For
                        End If
                        ' Also drops any table whose name starts with "sys" in any letter case,
                        ' such as "sysdiagrams".
                        If tablerow("TABLE_NAME").ToString.StartsWith("SYS", StringComparison.OrdinalIgnoreCase) Then
                            Continue For
                        End If

                        ' In evaluation mode, only names found in Program.NorthwindTables are
                        ' offered.
                        If Program.IsEvaluation Then
                            If Program.NorthwindTables.Contains(tablerow("TABLE_NAME").ToString) Then
                                TableListCol.Items.Add(tablerow("TABLE_NAME").ToString)
                            End If
                        Else
                            TableListCol.Items.Add(tablerow("TABLE_NAME").ToString)
                        End If
                    Next

                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    If DBConnection.State = ConnectionState.Open Then
                        DBConnection.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try

            Case EnumerationManager.ProviderType.Oracle

                Dim DBConnection As New OracleClient.OracleConnection

                Try
                    Me.Cursor = Cursors.WaitCursor

                    DBConnection.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
                    DBConnection.Open()

                    Dim dt As DataTable

                    dt = DBConnection.GetSchema("Tables")

                    For Each tablerow As DataRow In dt.Rows

                        ' Oracle rows are skipped only when TYPE is "SYSTEM"; every other type
                        ' passes.
                        If tablerow("TYPE").ToString.ToUpper = "SYSTEM" Then
                            Continue For
                        End If

                        If Program.IsEvaluation Then
                            If Program.NorthwindTables.Contains(tablerow("TABLE_NAME").ToString) Then
                                TableListCol.Items.Add(tablerow("TABLE_NAME").ToString)
                            End If
                        Else
                            TableListCol.Items.Add(tablerow("TABLE_NAME").ToString)
                        End If

                    Next

                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    If DBConnection.State = ConnectionState.Open Then
                        DBConnection.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try

            Case EnumerationManager.ProviderType.ODBC

                Dim DBConnection As New Odbc.OdbcConnection

                Try
                    Me.Cursor = Cursors.WaitCursor

                    DBConnection.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
                    DBConnection.Open()

                    Dim dt As DataTable

                    dt = DBConnection.GetSchema("Tables")

                    For Each tablerow As DataRow In dt.Rows

                        ' The ODBC branch skips system tables but, unlike the other three
                        ' branches, applies no evaluation filter.
                        If tablerow("TABLE_TYPE").ToString.ToUpper = "SYSTEM TABLE" Then
                            Continue For
                        End If

                        TableListCol.Items.Add(tablerow("TABLE_NAME").ToString)

                    Next

                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    If DBConnection.State = ConnectionState.Open Then
                        DBConnection.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try

            Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access, EnumerationManager.ProviderType.Excel, EnumerationManager.ProviderType.Text

                Dim DBConnection As New OleDb.OleDbConnection

                Try
                    Me.Cursor = Cursors.WaitCursor

                    DBConnection.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
                    DBConnection.Open()

                    Dim dt As DataTable

                    dt = DBConnection.GetSchema("Tables")

                    For Each tablerow As DataRow In dt.Rows

                        ' Only the exact, case-sensitive type "TABLE" is kept, so views and rows
                        ' typed "SYSTEM TABLE" are left out.
                        If tablerow("TABLE_TYPE").ToString = "TABLE" Then
                            If Program.IsEvaluation Then
                                If Program.NorthwindTables.Contains(tablerow("TABLE_NAME").ToString) Then
                                    TableListCol.Items.Add(tablerow("TABLE_NAME").ToString)
                                End If
                            Else
                                TableListCol.Items.Add(tablerow("TABLE_NAME").ToString)
                            End If
                        End If

                    Next

                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    If DBConnection.State = ConnectionState.Open Then
                        DBConnection.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try
        End Select

    End Sub

    ''' <summary>
    ''' Loads one table's columns into the display and key combos and into both stored lists. Unlike
    ''' LoadTables, it rethrows errors to its caller. Each stored ColumnName uses the bracketed
    ''' table name, as in "[Order Details].Quantity".
    ''' </summary>
    Private Sub GetColumnTables(ByVal TableName As String)

        Dim IsPrimary As Boolean = False
        Dim IsForeign As Boolean = False

        ' "Order Details" becomes "[Order Details]". That form is used in the query, as the name
        ' prefix and as the table argument to SchemaManager.
        If TableName.IndexOf(" ") <> -1 Then
            TableName = "[" & TableName & "]"
        End If

        Dim DisplayColumns As DataGridViewComboBoxColumn = LookupListGrid.Columns("DisplayColumn")
        Dim KeyColumns As DataGridViewComboBoxColumn = LookupListGrid.Columns("KeyColumn")

        ' Each branch runs "Select * from" the table only to read the reader's schema table. It
        ' then turns each schema row into a ColumnManager with its provider type, .NET type, size,
        ' identity flag and key flags.
        Select Case Program.ConnectionBuilderInstance.Connection.Provider
            Case EnumerationManager.ProviderType.SQLServer

                Dim DBConnection As New SqlClient.SqlConnection
                Dim Command As SqlClient.SqlCommand

                Try

                    DBConnection.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
                    DBConnection.Open()
                    'hack to gather column schema
                    Command = New SqlClient.SqlCommand("Select * from " & TableName, DBConnection)

                    Dim Reader As SqlClient.SqlDataReader
                    Dim SchemaTable As DataTable

                    Reader = Command.ExecuteReader
                    SchemaTable = Reader.GetSchemaTable()
                    Reader.Close()
                    ' The SQL Server connection is closed before the loop, while the other
                    ' branches keep theirs open until Finally.
                    DBConnection.Close()

                    For Each ColumnRow As DataRow In SchemaTable.Rows

                        ' Leaves the loop as soon as a qualified name is already among
                        ' DisplayColumn's items, so re-picking a table whose names are listed
                        ' there adds nothing more.
                        If DisplayColumn.Items.Contains(TableName & "." & ColumnRow("ColumnName").ToString) Then
                            Exit For
                        End If

                        Dim col As New ColumnManager

                        col.ColumnName = TableName & "." & ColumnRow("ColumnName").ToString
                        col.ColumnSize = ColumnRow("ColumnSize").ToString
                        ' ProviderType holds the numeric SqlDbType, which drives both the .NET
                        ' type name and the binary filter below.
                        col.SqlDataType = CType(ColumnRow("ProviderType"), SqlDbType)
                        col.DataType = UtilityManager.GetNETTypeFromSQLType(col.SqlDataType.ToString)

                        If ColumnRow("IsAutoIncrement").ToString = "True" Then
                            col.IsAutoIncrement = True
                        End If

                        ' A primary key wins over a foreign key, so a column that is both is
                        ' flagged only IsPrimaryKey. In this branch a failing key lookup is not
                        ' caught locally and ends the whole load.
                        If SchemaManager.IsPrimaryKey(ConnectionBuilderInstance.Connection.OledbConnectionString, ColumnRow("ColumnName").ToString, TableName) Then
                            col.IsPrimaryKey = True
                        ElseIf SchemaManager.IsForeignKey(ConnectionBuilderInstance.Connection.OledbConnectionString, ColumnRow("ColumnName").ToString, TableName) Then
                            col.IsForeignKey = True
                        End If

                        ' Binary columns are kept out of both combos and both lists, so they can
                        ' never be chosen as display or key.
                        If Not col.DataType.Contains("Byte[]") AndAlso Not col.SqlDataType = SqlDbType.Binary AndAlso Not col.SqlDataType = SqlDbType.Image AndAlso Not col.SqlDataType = SqlDbType.Timestamp Then
                            DisplayColumns.Items.Add(col.ColumnName)
                            KeyColumns.Items.Add(col.ColumnName)
                            Me.DisplayColumnsCol.Add(col)
                            ' The one instance sits in both lists; that shared reference is why
                            ' CreateLookups clones before renaming.
                            Me.KeyColumnsCol.Add(col)
                        End If
                    Next

                Catch ex As Exception
                    ' Sent on to the caller, and Finally still closes the connection first.
                    Throw ex
                Finally
                    If DBConnection.State = ConnectionState.Open Then
                        DBConnection.Close()
                    End If
                End Try
            Case EnumerationManager.ProviderType.Oracle

                Dim DBConnection As New OracleClient.OracleConnection
                Dim Command As OracleClient.OracleCommand

                Try

                    DBConnection.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
                    DBConnection.Open()
                    'hack to gather column schema
                    Command = New OracleClient.OracleCommand("Select * from " & TableName.Replace("[", """").Replace("]", """"), DBConnection)

                    Dim Reader As OracleClient.OracleDataReader
                    Dim SchemaTable As DataTable

                    Reader = Command.ExecuteReader
                    SchemaTable = Reader.GetSchemaTable()
                    Reader.Close()

                    For Each ColumnRow As DataRow In SchemaTable.Rows

                        If DisplayColumn.Items.Contains(TableName & "." & ColumnRow("ColumnName").ToString) Then
                            Exit For
                        End If

                        Dim col As New ColumnManager

                        col.ColumnName = TableName & "." & ColumnRow("ColumnName").ToString
                        ' ColumnSize and IsAutoIncrement are each read in their own Try, so a
                        ' schema table lacking either field leaves the default instead of dropping
                        ' the column.
                        Try
                            col.ColumnSize = ColumnRow("ColumnSize").ToString
                        Catch ex As Exception

                        End Try
                        Try
                            If ColumnRow("IsAutoIncrement").ToString = "True" Then
                                col.IsAutoIncrement = True
                            End If
                        Catch ex As Exception

                        End Try
                        col.OracleDataType = CType(ColumnRow("ProviderType"), OracleClient.OracleType)
                        col.DataType = UtilityManager.GetNETTypeFromOracleType(col.OracleDataType.ToString)

                        ' The flags are declared once for the whole method, so they are reset for
                        ' every column; a failed key lookup leaves both False.
                        IsPrimary = False
                        IsForeign = False
                        Try
                            IsPrimary = SchemaManager.IsPrimaryKey(ConnectionBuilderInstance.Connection.OledbConnectionString, ColumnRow("ColumnName").ToString, TableName)
                            IsForeign = SchemaManager.IsForeignKey(ConnectionBuilderInstance.Connection.OledbConnectionString, ColumnRow("ColumnName").ToString, TableName)
                        Catch
                        End Try

                        If IsPrimary Then
                            col.IsPrimaryKey = True
                        ElseIf IsForeign Then
                            col.IsForeignKey = True
                        End If
                        ' Only the Oracle branch marks its columns as selected.
                        col.IsSelected = True
                        ' Oracle excludes LOB and timestamp types along with anything mapped to
                        ' Byte[].
                        If Not col.DataType.Contains("Byte[]") AndAlso Not col.OracleDataType = OracleClient.OracleType.Blob AndAlso Not col.OracleDataType = Data.OracleClient.OracleType.Clob AndAlso Not col.OracleDataType = Data.OracleClient.OracleType.Timestamp AndAlso Not col.OracleDataType = Data.OracleClient.OracleType.TimestampLocal AndAlso Not col.OracleDataType = Data.OracleClient.OracleType.TimestampWithTZ Then
                            DisplayColumns.Items.Add(col.ColumnName)
                            KeyColumns.Items.Add(col.ColumnName)
                            Me.DisplayColumnsCol.Add(col)
                            Me.KeyColumnsCol.Add(col)
                        End If
                    Next

                Catch ex As Exception
                    Throw ex
                Finally
                    If DBConnection.State = ConnectionState.Open Then
                        DBConnection.Close()
                    End If
                End Try
            Case EnumerationManager.ProviderType.ODBC

                Dim DBConnection As New Odbc.OdbcConnection
                Dim Command As Odbc.OdbcCommand

                Try

                    DBConnection.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
                    DBConnection.Open()
                    'hack to gather column schema
                    Command = New Odbc.OdbcCommand("Select * from " & TableName, DBConnection)

                    Dim Reader As Odbc.OdbcDataReader
                    Dim SchemaTable As DataTable

                    Reader = Command.ExecuteReader
                    SchemaTable = Reader.GetSchemaTable()
                    Reader.Close()

                    For Each ColumnRow As DataRow In SchemaTable.Rows

                        If DisplayColumn.Items.Contains(TableName & "." & ColumnRow("ColumnName").ToString) Then
                            Exit For
                        End If

                        Dim col As New ColumnManager

                        col.ColumnName = TableName & "." & ColumnRow("ColumnName").ToString
                        Try
                            col.ColumnSize = ColumnRow("ColumnSize").ToString
                        Catch ex As Exception

                        End Try
                        Try
                            If ColumnRow("IsAutoIncrement").ToString = "True" Then
                                col.IsAutoIncrement = True
                            End If
                        Catch ex As Exception

                        End Try
                        col.OdbcDataType = CType(ColumnRow("ProviderType"), Odbc.OdbcType)
                        col.DataType = UtilityManager.GetNETTypeFromOdbcType(col.OdbcDataType.ToString)

                        IsPrimary = False
                        IsForeign = False
                        Try
                            IsPrimary = SchemaManager.IsPrimaryKey(ConnectionBuilderInstance.Connection.OledbConnectionString, ColumnRow("ColumnName").ToString, TableName)
                            IsForeign = SchemaManager.IsForeignKey(ConnectionBuilderInstance.Connection.OledbConnectionString, ColumnRow("ColumnName").ToString, TableName)
                        Catch
                        End Try

                        If IsPrimary Then
                            col.IsPrimaryKey = True
                        ElseIf IsForeign Then
                            col.IsForeignKey = True
                        End If
                        If Not col.DataType.Contains("Byte[]") AndAlso Not col.OdbcDataType = Data.Odbc.OdbcType.Binary AndAlso Not col.OdbcDataType = Data.Odbc.OdbcType.Image AndAlso Not col.OdbcDataType = Data.Odbc.OdbcType.Timestamp AndAlso Not col.OdbcDataType = Data.Odbc.OdbcType.VarBinary Then
                            DisplayColumns.Items.Add(col.ColumnName)
                            KeyColumns.Items.Add(col.ColumnName)
                            Me.DisplayColumnsCol.Add(col)
                            Me.KeyColumnsCol.Add(col)
                        End If
                    Next

                Catch ex As Exception
                    Throw ex
                Finally
                    If DBConnection.State = ConnectionState.Open Then
                        DBConnection.Close()
                    End If
                End Try
            Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access, EnumerationManager.ProviderType.Excel, EnumerationManager.ProviderType.Text

                Dim DBConnection As New OleDb.OleDbConnection
                Dim Command As OleDb.OleDbCommand

                Try

                    DBConnection.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
                    DBConnection.Open()
                    'hack to gather column schema
                    Command = New OleDb.OleDbCommand("Select * from " & TableName, DBConnection)

                    Dim Reader As OleDb.OleDbDataReader
                    Dim SchemaTable As DataTable

                    Reader = Command.ExecuteReader
                    SchemaTable = Reader.GetSchemaTable()
                    Reader.Close()

                    For Each ColumnRow As DataRow In SchemaTable.Rows

                        If DisplayColumn.Items.Contains(TableName & "." & ColumnRow("ColumnName").ToString) Then
                            Exit For
                        End If

                        Dim col As New ColumnManager

                        col.ColumnName = TableName & "." & ColumnRow("ColumnName").ToString
                        Try
                            col.ColumnSize = ColumnRow("ColumnSize").ToString
                        Catch ex As Exception

                        End Try
                        Try
                            If ColumnRow("IsAutoIncrement").ToString = "True" Then
                                col.IsAutoIncrement = True
                            End If
                        Catch ex As Exception

                        End Try
                        col.OleDbDataType = CType(ColumnRow("ProviderType"), OleDb.OleDbType)
                        col.DataType = UtilityManager.GetNETTypeFromOleDbType(col.OleDbDataType.ToString)

                        IsPrimary = False
                        IsForeign = False
                        Try
                            IsPrimary = SchemaManager.IsPrimaryKey(ConnectionBuilderInstance.Connection.OledbConnectionString, ColumnRow("ColumnName").ToString, TableName)
                            IsForeign = SchemaManager.IsForeignKey(ConnectionBuilderInstance.Connection.OledbConnectionString, ColumnRow("ColumnName").ToString, TableName)
                        Catch
                        End Try

                        If IsPrimary Then
                            col.IsPrimaryKey = True
                        ElseIf IsForeign Then
                            col.IsForeignKey = True
                        End If

                        If Not col.DataType.Contains("Byte[]") AndAlso Not col.OleDbDataType = Data.OleDb.OleDbType.LongVarBinary Then
                            DisplayColumns.Items.Add(col.ColumnName)
                            KeyColumns.Items.Add(col.ColumnName)
                            Me.DisplayColumnsCol.Add(col)
                            Me.KeyColumnsCol.Add(col)
                        End If
                    Next

                Catch ex As Exception
                    Throw ex
                Finally
                    If DBConnection.State = ConnectionState.Open Then
                        DBConnection.Close()
                    End If
                End Try
        End Select

    End Sub

#End Region 'Methods

#Region "Event Procedures"

    ''' <summary>
    ''' A data source wizard goes back to the single lookup selection form, and a project wizard to
    ''' the connection builder; any other wizard type only hides this form.
    ''' </summary>
    Private Sub btnPrevious_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        Try
            Me.Hide()
            Select Case Program.WizardType
                Case Program.WizardEnum.Datasource
                    If Not Program.SingleLookupSelectionInstance Is Nothing Then
                        Program.SingleLookupSelectionInstance.Show()
                        Program.SingleLookupSelectionInstance.BringToFront()
                    End If
                Case Program.WizardEnum.Project
                    If Not Program.ConnectionBuilderInstance Is Nothing Then
                        Program.ConnectionBuilderInstance.Show()
                        Program.ConnectionBuilderInstance.BringToFront()
                    End If
            End Select
        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        If MessageBox.Show("Are you sure you want to cancel?", "Cancel", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            ' No leaves everything as it is. Yes closes ConnectionBuilderInstance, the same form
            ' the Finish handler closes.
            Program.ConnectionBuilderInstance.Close()
        End If
    End Sub

    ''' <summary>
    ''' Suppresses the grid's default error dialog, for example when a combo cell holds a value
    ''' missing from its column's items.
    ''' </summary>
    Private Sub LookupListGrid_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles LookupListGrid.DataError
        e.ThrowException = False
    End Sub

    ''' <summary>
    ''' Saves the lookups into the current project, then closes ConnectionBuilderInstance.
    ''' </summary>
    Private Sub bntFinish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bntFinish.Click
        Try
            ' A validation failure has already shown its message, so the form stays open with
            ' nothing saved.
            If Not CreateLookups() Then Return
            UtilityManager.SaveLookups(LookupsCol, Program.ProjectName)
            Program.ConnectionBuilderInstance.Close()
        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Drops everything up to and including the first dot: "Orders.OrderID" gives "OrderID" and
    ''' "[Order Details].Quantity" gives "Quantity". A name without a dot comes back whole, because
    ''' IndexOf returns -1 and Remove(0, 0) removes nothing.
    ''' </summary>
    Private Function GetColumnName(ByVal ColumnName As Object) As String
        Dim Index As Integer

        Index = ColumnName.IndexOf(".")

        Dim NewColumnName As String = ColumnName.Remove(0, (Index + 1))

        Return (NewColumnName)

    End Function

    ''' <summary>
    ''' Brackets the column part of "Table.Column" when it holds a space, so "Orders.Ship Name"
    ''' becomes "Orders.[Ship Name]".
    ''' </summary>
    Private Function BracketColumn(ByVal ColumnName As Object) As String
        Dim Name As String = GetColumnName(ColumnName)
        If Name.IndexOf(" ") = -1 Then
            Return ColumnName.ToString
        End If
        ' "Orders.Ship Name" has length 16 and its column part "Ship Name" length 9, so Remove(7)
        ' keeps "Orders." before "[Ship Name]". A name without a dot, such as "Ship Name", becomes
        ' "[Ship Name]".
        Return ColumnName.ToString.Remove(ColumnName.ToString.Length - Name.Length) & "[" & Name & "]"
    End Function

    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNext.Click

        Try
            ' Next validates and builds LookupsCol just as Finish does, but saves nothing.
            If Not CreateLookups() Then Return

            If Program.TableListInstance Is Nothing Then
                Program.TableListInstance = New TableListForm
            End If

            ' Or evaluates both sides. The table list reloads on the first Next after Load and
            ' whenever the data source's connection string differs from the one stored at the
            ' previous Next.
            If PreviousConnectionString = String.Empty Or Not (String.Compare(CStr(PreviousConnectionString), Program.ConnectionBuilderInstance.DataSource.DLClass.Connection.ConnectionString) = 0) Then
                Program.TableListInstance.LoadTables()
            End If
            PreviousConnectionString = Program.ConnectionBuilderInstance.DataSource.DLClass.Connection.ConnectionString

            Me.Hide()
            ' TopMost keeps the table list above other windows once this form is hidden.
            Program.TableListInstance.TopMost = True
            Program.TableListInstance.Show()
            Program.TableListInstance.BringToFront()

        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub LookupListForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Load runs once per form instance, so hiding and showing this form keeps the stored
        ' string, while a new instance always reloads the table list on its first Next.
        PreviousConnectionString = String.Empty
    End Sub

#End Region 'Event Procedures
End Class

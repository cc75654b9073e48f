' Runs database commands through ADO.NET for four providers (the SQL Server client, the Oracle
' client, OLE DB and ODBC) and moves the results into data readers, DataSets and XML files. The
' query and update methods take either an IDbCommand or a path to an XML definition file.
' GetCommand turns that file into a provider-specific command with its own new connection. Each
' method then tests the command's concrete type to pick the matching reader or data adapter, and a
' command of any other type falls through every branch. Path-based overloads call GetCommand
' first, so each call rereads the file and gets a fresh, unopened connection.
Imports System.Windows.Forms

Public Class DataManager
    ''' <summary>
    ''' Runs once, before the first use of any shared member. When UtilityManager reports an expired
    ''' evaluation copy, it shows a message box and returns, after which the shared methods run as
    ''' usual. The empty Catch swallows any exception from the check, so the type still finishes
    ''' initializing.
    ''' </summary>
    Shared Sub New()

        Try

            'does not install the whole check in the static consturtor just in case errors occur.
            'If they do not do anything now. code will fail elsewhere

            If UtilityManager.IsEvaluation Then
                ' HasExpired is only consulted for evaluation copies.
                If UtilityManager.HasExpired Then
                    MessageBox.Show("The evaluation copy of " & _
                                    "FenteDor has expired. Please contact the vendor.", "FenteDor")
                    Exit Sub
                End If
            End If

        Catch ex As Exception


        End Try
    End Sub
#Region "Public Methods"

#Region "DataReader sub...Gets a datareader"
    ''' <summary>
    ''' Returns the column metadata of the command's result, one row per column, as the provider's
    ''' GetSchemaTable builds it. The command runs with CommandBehavior.CloseConnection, so closing
    ''' the reader also closes the connection. A connection that arrived already open is therefore
    ''' closed when this returns. The Using block disposes the command the caller passed in. A
    ''' command of none of the four provider types, including Nothing, gives Nothing.
    ''' </summary>
    Public Shared Function GetTableSchema(ByVal DBCommand As System.Data.IDbCommand) As DataTable

        If TypeOf (DBCommand) Is SqlClient.SqlCommand Then
            Dim oDBCommand As SqlClient.SqlCommand = CType(DBCommand, SqlClient.SqlCommand)
            Using oDBCommand
                ' Only a Closed connection is opened; a connection that is already Open is used as
                ' it is.
                If oDBCommand.Connection.State = ConnectionState.Closed Then oDBCommand.Connection.Open()
                Dim oSqlReader As SqlClient.SqlDataReader = oDBCommand.ExecuteReader(CommandBehavior.CloseConnection)
                Dim schemaTable As DataTable = oSqlReader.GetSchemaTable
                ' Closing the reader releases the connection before the schema is handed back. The
                ' DataTable from GetSchemaTable stays readable after the reader is gone.
                oSqlReader.Close()
                Return schemaTable
            End Using
        ElseIf TypeOf (DBCommand) Is OracleClient.OracleCommand Then
            ' The Oracle, OLE DB and ODBC branches repeat the SQL Server steps with their own
            ' provider's command and reader types.
            Dim oDBCommand As OracleClient.OracleCommand = CType(DBCommand, OracleClient.OracleCommand)
            Using oDBCommand
                If oDBCommand.Connection.State = ConnectionState.Closed Then oDBCommand.Connection.Open()
                Dim oOracleReader As OracleClient.OracleDataReader = oDBCommand.ExecuteReader(CommandBehavior.CloseConnection)
                Dim schemaTable As DataTable = oOracleReader.GetSchemaTable
                oOracleReader.Close()
                Return schemaTable
            End Using
        ElseIf TypeOf (DBCommand) Is OleDb.OleDbCommand Then
            Dim oDBCommand As OleDb.OleDbCommand = CType(DBCommand, OleDb.OleDbCommand)
            Using oDBCommand
                If oDBCommand.Connection.State = ConnectionState.Closed Then oDBCommand.Connection.Open()
                Dim oOleDbReader As System.Data.OleDb.OleDbDataReader = oDBCommand.ExecuteReader(CommandBehavior.CloseConnection)
                Dim schemaTable As DataTable = oOleDbReader.GetSchemaTable
                oOleDbReader.Close()
                Return schemaTable
            End Using
        ElseIf TypeOf (DBCommand) Is Odbc.OdbcCommand Then
            Dim oDBCommand As Odbc.OdbcCommand = CType(DBCommand, Odbc.OdbcCommand)
            Using oDBCommand
                If oDBCommand.Connection.State = ConnectionState.Closed Then oDBCommand.Connection.Open()
                Dim oOdbcReader As Odbc.OdbcDataReader = oDBCommand.ExecuteReader(CommandBehavior.CloseConnection)
                Dim schemaTable As DataTable = oOdbcReader.GetSchemaTable
                oOdbcReader.Close()
                Return schemaTable
            End Using
        End If

        ' Reached when DBCommand matches no branch, including when it is Nothing, because TypeOf
        ' on Nothing yields False.
        Return Nothing

    End Function
    ''' <summary>
    ''' Opens the command's connection if it is closed and hands back a live reader positioned
    ''' before the first row. Because of CommandBehavior.CloseConnection, the caller owns the
    ''' connection through the reader: closing the returned reader is what closes the connection.
    ''' </summary>
    Public Shared Function GetDataReader(ByVal DBCommand As System.Data.IDbCommand) As System.Data.IDataReader

        If TypeOf (DBCommand) Is SqlClient.SqlCommand Then
            Dim oDBCommand As SqlClient.SqlCommand = CType(DBCommand, SqlClient.SqlCommand)
            Using oDBCommand
                If oDBCommand.Connection.State = ConnectionState.Closed Then oDBCommand.Connection.Open()
                ' Returning from inside Using disposes the command object while the reader it
                ' produced stays open for the caller.
                Dim oSqlReader As SqlClient.SqlDataReader = oDBCommand.ExecuteReader(CommandBehavior.CloseConnection)
                Return oSqlReader
            End Using
        ElseIf TypeOf (DBCommand) Is OracleClient.OracleCommand Then
            Dim oDBCommand As OracleClient.OracleCommand = CType(DBCommand, OracleClient.OracleCommand)
            Using oDBCommand
                If oDBCommand.Connection.State = ConnectionState.Closed Then oDBCommand.Connection.Open()
                Dim oOracleReader As OracleClient.OracleDataReader = oDBCommand.ExecuteReader(CommandBehavior.CloseConnection)
                Return oOracleReader
            End Using
        ElseIf TypeOf (DBCommand) Is OleDb.OleDbCommand Then
            Dim oDBCommand As OleDb.OleDbCommand = CType(DBCommand, OleDb.OleDbCommand)
            Using oDBCommand
                If oDBCommand.Connection.State = ConnectionState.Closed Then oDBCommand.Connection.Open()
                Dim oOleDbReader As System.Data.OleDb.OleDbDataReader = oDBCommand.ExecuteReader(CommandBehavior.CloseConnection)
                Return oOleDbReader
            End Using
        ElseIf TypeOf (DBCommand) Is Odbc.OdbcCommand Then
            Dim oDBCommand As Odbc.OdbcCommand = CType(DBCommand, Odbc.OdbcCommand)
            Using oDBCommand
                If oDBCommand.Connection.State = ConnectionState.Closed Then oDBCommand.Connection.Open()
                Dim oOdbcReader As Odbc.OdbcDataReader = oDBCommand.ExecuteReader(CommandBehavior.CloseConnection)
                Return oOdbcReader
            End Using
        End If

        ' Callers must test for Nothing before reading, since an unknown command type yields no
        ' reader.
        Return Nothing

    End Function
#End Region

#Region "DataSet subs...Gets a dataset"
    ''' <summary>
    ''' Runs the command into a new DataSet whose rows land in a table named TableData. With
    ''' MaxRecords greater than 0, the adapter keeps at most that many rows starting at record 0, so
    ''' 50 on a 200-row result keeps rows 0 to 49. Zero or a negative value loads every row. The
    ''' adapter opens a closed connection for the fill and closes it again. Unlike the
    ''' single-argument overload, an unknown command type returns Nothing rather than an empty
    ''' DataSet.
    ''' </summary>
    Public Shared Function GetDatset(ByVal DBCommand As System.Data.IDbCommand, ByVal FillSchema As Boolean, ByVal MaxRecords As Integer) As System.Data.DataSet
        Dim oDataSet As New System.Data.DataSet

        If TypeOf (DBCommand) Is SqlClient.SqlCommand Then
            Dim oDBCommand As SqlClient.SqlCommand = CType(DBCommand, SqlClient.SqlCommand)
            Dim oDataAdapter As New SqlClient.SqlDataAdapter
            Using oDataAdapter
                oDataAdapter.SelectCommand = oDBCommand
                ' The table is added before Fill so that Fill, given the source name TableData,
                ' loads into this existing table instead of creating one.
                oDataSet.Tables.Add(New DataTable("TableData"))
                ' FillSchema adds the source's schema, keys included, as a second table named
                ' "Table", while the rows go into TableData. The wizard reads its column rules
                ' from that second table.
                If FillSchema Then oDataAdapter.FillSchema(oDataSet, SchemaType.Source)
                ' The start record is always 0; this overload has no paging offset.
                If MaxRecords > 0 Then
                    oDataAdapter.Fill(oDataSet, 0, MaxRecords, "TableData")
                Else
                    oDataAdapter.Fill(oDataSet, "TableData")
                End If
                Return oDataSet 'return the master dataset.
            End Using
        ElseIf TypeOf (DBCommand) Is OracleClient.OracleCommand Then
            Dim oDBCommand As OracleClient.OracleCommand = CType(DBCommand, OracleClient.OracleCommand)
            Dim oDataAdapter As New OracleClient.OracleDataAdapter
            Using oDataAdapter
                oDataAdapter.SelectCommand = oDBCommand
                oDataSet.Tables.Add(New DataTable("TableData"))
                If FillSchema Then oDataAdapter.FillSchema(oDataSet, SchemaType.Source)
                If MaxRecords > 0 Then
                    oDataAdapter.Fill(oDataSet, 0, MaxRecords, "TableData")
                Else
                    oDataAdapter.Fill(oDataSet, "TableData")
                End If
                Return oDataSet 'return the master dataset.
            End Using
        ElseIf TypeOf (DBCommand) Is OleDb.OleDbCommand Then
            Dim oDBCommand As OleDb.OleDbCommand = CType(DBCommand, OleDb.OleDbCommand)
            Dim oDataAdapter As New OleDb.OleDbDataAdapter
            Using oDataAdapter
                oDataAdapter.SelectCommand = oDBCommand
                oDataSet.Tables.Add(New DataTable("TableData"))
                If FillSchema Then oDataAdapter.FillSchema(oDataSet, SchemaType.Source)
                If MaxRecords > 0 Then
                    oDataAdapter.Fill(oDataSet, 0, MaxRecords, "TableData")
                Else
                    oDataAdapter.Fill(oDataSet, "TableData")
                End If
                Return oDataSet 'return the master dataset.
            End Using
        ElseIf TypeOf (DBCommand) Is Odbc.OdbcCommand Then
            Dim oDBCommand As Odbc.OdbcCommand = CType(DBCommand, Odbc.OdbcCommand)
            Dim oDataAdapter As New Odbc.OdbcDataAdapter
            Using oDataAdapter
                oDataAdapter.SelectCommand = oDBCommand
                oDataSet.Tables.Add(New DataTable("TableData"))
                If FillSchema Then oDataAdapter.FillSchema(oDataSet, SchemaType.Source)
                If MaxRecords > 0 Then
                    oDataAdapter.Fill(oDataSet, 0, MaxRecords, "TableData")
                Else
                    oDataAdapter.Fill(oDataSet, "TableData")
                End If
                Return oDataSet 'return the master dataset.
            End Using
        End If

        ' Reached only when no provider branch matched; the DataSet built above is discarded.
        Return Nothing

    End Function
    ''' <summary>
    ''' Fills a DataSet the caller supplies, always into its first table. TableData is added only
    ''' when the DataSet has no tables at all. Rows are appended to whatever that table already
    ''' holds, or merged with existing rows by primary key when the table has one. A Nothing DataSet
    ''' throws NullReferenceException at Tables.Count. An unknown command type leaves the DataSet
    ''' untouched.
    ''' </summary>
    Public Shared Sub GetDatset(ByVal DBCommand As System.Data.IDbCommand, ByVal Dataset As System.Data.DataSet, ByVal FillSchema As Boolean, ByVal MaxRecords As Integer)

        If TypeOf (DBCommand) Is SqlClient.SqlCommand Then
            Dim oDBCommand As SqlClient.SqlCommand = CType(DBCommand, SqlClient.SqlCommand)
            Dim oDataAdapter As New SqlClient.SqlDataAdapter
            Using oDataAdapter
                oDataAdapter.SelectCommand = oDBCommand
                ' Creating TableData only for an empty DataSet means Tables(0) below always
                ' exists.
                If Dataset.Tables.Count = 0 Then
                    Dataset.Tables.Add(New DataTable("TableData"))
                End If
                ' FillSchema adds its schema under the name Table, so when the caller's first
                ' table is itself named Table, schema and rows share that one table.
                If FillSchema Then oDataAdapter.FillSchema(Dataset, SchemaType.Source)
                If MaxRecords > 0 Then
                    ' Using the first table's own name lets a caller-built table of any name
                    ' receive the rows. The row limit works as in the function overload above.
                    oDataAdapter.Fill(Dataset, 0, MaxRecords, Dataset.Tables(0).TableName)
                Else
                    oDataAdapter.Fill(Dataset, Dataset.Tables(0).TableName)
                End If
            End Using
        ElseIf TypeOf (DBCommand) Is OracleClient.OracleCommand Then
            Dim oDBCommand As OracleClient.OracleCommand = CType(DBCommand, OracleClient.OracleCommand)
            Dim oDataAdapter As New OracleClient.OracleDataAdapter
            Using oDataAdapter
                oDataAdapter.SelectCommand = oDBCommand
                If Dataset.Tables.Count = 0 Then
                    Dataset.Tables.Add(New DataTable("TableData"))
                End If
                If FillSchema Then oDataAdapter.FillSchema(Dataset, SchemaType.Source)
                If MaxRecords > 0 Then
                    oDataAdapter.Fill(Dataset, 0, MaxRecords, Dataset.Tables(0).TableName)
                Else
                    oDataAdapter.Fill(Dataset, Dataset.Tables(0).TableName)
                End If
            End Using
        ElseIf TypeOf (DBCommand) Is OleDb.OleDbCommand Then
            Dim oDBCommand As OleDb.OleDbCommand = CType(DBCommand, OleDb.OleDbCommand)
            Dim oDataAdapter As New OleDb.OleDbDataAdapter
            Using oDataAdapter
                oDataAdapter.SelectCommand = oDBCommand
                If Dataset.Tables.Count = 0 Then
                    Dataset.Tables.Add(New DataTable("TableData"))
                End If
                If FillSchema Then oDataAdapter.FillSchema(Dataset, SchemaType.Source)
                If MaxRecords > 0 Then
                    oDataAdapter.Fill(Dataset, 0, MaxRecords, Dataset.Tables(0).TableName)
                Else
                    oDataAdapter.Fill(Dataset, Dataset.Tables(0).TableName)
                End If
            End Using
        ElseIf TypeOf (DBCommand) Is Odbc.OdbcCommand Then
            Dim oDBCommand As Odbc.OdbcCommand = CType(DBCommand, Odbc.OdbcCommand)
            Dim oDataAdapter As New Odbc.OdbcDataAdapter
            Using oDataAdapter
                oDataAdapter.SelectCommand = oDBCommand
                If Dataset.Tables.Count = 0 Then
                    Dataset.Tables.Add(New DataTable("TableData"))
                End If
                If FillSchema Then oDataAdapter.FillSchema(Dataset, SchemaType.Source)
                If MaxRecords > 0 Then
                    oDataAdapter.Fill(Dataset, 0, MaxRecords, Dataset.Tables(0).TableName)
                Else
                    oDataAdapter.Fill(Dataset, Dataset.Tables(0).TableName)
                End If
            End Using
        End If

    End Sub
    ''' <summary>
    ''' The short form of the previous overload: it never calls FillSchema and always loads every
    ''' row into the DataSet's first table, adding TableData first when the DataSet is empty.
    ''' </summary>
    Public Shared Sub GetDatset(ByVal DBCommand As System.Data.IDbCommand, ByVal Dataset As System.Data.DataSet)

        If TypeOf (DBCommand) Is SqlClient.SqlCommand Then
            Dim oDBCommand As SqlClient.SqlCommand = CType(DBCommand, SqlClient.SqlCommand)
            Dim oDataAdapter As New SqlClient.SqlDataAdapter
            Using oDataAdapter
                oDataAdapter.SelectCommand = oDBCommand
                If Dataset.Tables.Count = 0 Then
                    Dataset.Tables.Add(New DataTable("TableData"))
                End If
                ' Fill matches on Tables(0).TableName, so repeated calls keep adding to the same
                ' table.
                oDataAdapter.Fill(Dataset, Dataset.Tables(0).TableName)
            End Using
        ElseIf TypeOf (DBCommand) Is OracleClient.OracleCommand Then
            Dim oDBCommand As OracleClient.OracleCommand = CType(DBCommand, OracleClient.OracleCommand)
            Dim oDataAdapter As New OracleClient.OracleDataAdapter
            Using oDataAdapter
                oDataAdapter.SelectCommand = oDBCommand
                If Dataset.Tables.Count = 0 Then
                    Dataset.Tables.Add(New DataTable("TableData"))
                End If
                oDataAdapter.Fill(Dataset, Dataset.Tables(0).TableName)
            End Using
        ElseIf TypeOf (DBCommand) Is OleDb.OleDbCommand Then
            Dim oDBCommand As OleDb.OleDbCommand = CType(DBCommand, OleDb.OleDbCommand)
            Dim oDataAdapter As New OleDb.OleDbDataAdapter
            Using oDataAdapter
                oDataAdapter.SelectCommand = oDBCommand
                If Dataset.Tables.Count = 0 Then
                    Dataset.Tables.Add(New DataTable("TableData"))
                End If
                oDataAdapter.Fill(Dataset, Dataset.Tables(0).TableName)
            End Using
        ElseIf TypeOf (DBCommand) Is Odbc.OdbcCommand Then
            Dim oDBCommand As Odbc.OdbcCommand = CType(DBCommand, Odbc.OdbcCommand)
            Dim oDataAdapter As New Odbc.OdbcDataAdapter
            Using oDataAdapter
                oDataAdapter.SelectCommand = oDBCommand
                If Dataset.Tables.Count = 0 Then
                    Dataset.Tables.Add(New DataTable("TableData"))
                End If
                oDataAdapter.Fill(Dataset, Dataset.Tables(0).TableName)
            End Using
        End If

    End Sub
    ''' <summary>
    ''' Fills a new DataSet using the adapter's default naming. The first result set becomes a table
    ''' named Table, and further result sets become Table1, Table2 and so on. An unknown command
    ''' type returns the empty DataSet rather than Nothing.
    ''' </summary>
    Public Shared Function GetDatset(ByVal DBCommand As System.Data.IDbCommand) As System.Data.DataSet
        Dim oDataSet As New System.Data.DataSet

        If TypeOf (DBCommand) Is SqlClient.SqlCommand Then
            Dim oDBCommand As SqlClient.SqlCommand = CType(DBCommand, SqlClient.SqlCommand)
            Dim oDataAdapter As New SqlClient.SqlDataAdapter
            Using oDataAdapter
                oDataAdapter.SelectCommand = oDBCommand
                ' With no table name given, Fill creates the tables itself from the result's
                ' columns.
                oDataAdapter.Fill(oDataSet)
            End Using
        ElseIf TypeOf (DBCommand) Is OracleClient.OracleCommand Then
            Dim oDBCommand As OracleClient.OracleCommand = CType(DBCommand, OracleClient.OracleCommand)
            Dim oDataAdapter As New OracleClient.OracleDataAdapter
            Using oDataAdapter
                oDataAdapter.SelectCommand = oDBCommand
                oDataAdapter.Fill(oDataSet)
            End Using
        ElseIf TypeOf (DBCommand) Is OleDb.OleDbCommand Then
            Dim oDBCommand As OleDb.OleDbCommand = CType(DBCommand, OleDb.OleDbCommand)
            Dim oDataAdapter As New OleDb.OleDbDataAdapter
            Using oDataAdapter
                oDataAdapter.SelectCommand = oDBCommand
                oDataAdapter.Fill(oDataSet)
            End Using
        ElseIf TypeOf (DBCommand) Is Odbc.OdbcCommand Then
            Dim oDBCommand As Odbc.OdbcCommand = CType(DBCommand, Odbc.OdbcCommand)
            Dim oDataAdapter As New Odbc.OdbcDataAdapter
            Using oDataAdapter
                oDataAdapter.SelectCommand = oDBCommand
                oDataAdapter.Fill(oDataSet)
            End Using
        End If

        Return oDataSet 'return the master dataset.

    End Function
    ''' <summary>
    ''' Loads the rows into a table named by the caller instead of TableData. When no provider
    ''' branch matches, no table is added and an empty DataSet with no tables comes back.
    ''' </summary>
    Public Shared Function GetDatset(ByVal DBCommand As System.Data.IDbCommand, ByVal TableName As String) As System.Data.DataSet
        Dim oDataSet As New System.Data.DataSet

        If TypeOf (DBCommand) Is SqlClient.SqlCommand Then
            Dim oDBCommand As SqlClient.SqlCommand = CType(DBCommand, SqlClient.SqlCommand)
            Dim oDataAdapter As New SqlClient.SqlDataAdapter
            Using oDataAdapter
                oDataAdapter.SelectCommand = oDBCommand
                ' The named table is added first so Fill finds it by that name and loads into it.
                oDataSet.Tables.Add(New DataTable(TableName))
                oDataAdapter.Fill(oDataSet, oDataSet.Tables(0).TableName)
            End Using
        ElseIf TypeOf (DBCommand) Is OracleClient.OracleCommand Then
            Dim oDBCommand As OracleClient.OracleCommand = CType(DBCommand, OracleClient.OracleCommand)
            Dim oDataAdapter As New OracleClient.OracleDataAdapter
            Using oDataAdapter
                oDataAdapter.SelectCommand = oDBCommand
                oDataSet.Tables.Add(New DataTable(TableName))
                oDataAdapter.Fill(oDataSet, oDataSet.Tables(0).TableName)
            End Using
        ElseIf TypeOf (DBCommand) Is OleDb.OleDbCommand Then
            Dim oDBCommand As OleDb.OleDbCommand = CType(DBCommand, OleDb.OleDbCommand)
            Dim oDataAdapter As New OleDb.OleDbDataAdapter
            Using oDataAdapter
                oDataAdapter.SelectCommand = oDBCommand
                oDataSet.Tables.Add(New DataTable(TableName))
                oDataAdapter.Fill(oDataSet, oDataSet.Tables(0).TableName)
            End Using
        ElseIf TypeOf (DBCommand) Is Odbc.OdbcCommand Then
            Dim oDBCommand As Odbc.OdbcCommand = CType(DBCommand, Odbc.OdbcCommand)
            Dim oDataAdapter As New Odbc.OdbcDataAdapter
            Using oDataAdapter
                oDataAdapter.SelectCommand = oDBCommand
                oDataSet.Tables.Add(New DataTable(TableName))
                oDataAdapter.Fill(oDataSet, oDataSet.Tables(0).TableName)
            End Using
        End If

        Return oDataSet
    End Function
    ''' <summary>
    ''' Builds the select command from the definition file at CommandPath and fills a new DataSet
    ''' named after the file. A path ending in Orders.xml gives the DataSet name OrdersDataset.
    ''' Tables get the adapter's default names, starting with Table. If the file has no
    ''' SelectCommand section or names an unknown provider, GetCommand gives Nothing and the DataSet
    ''' comes back empty but named.
    ''' </summary>
    Public Shared Function GetDatset(ByVal CommandPath As String) As System.Data.DataSet
        Dim oDataSet As New System.Data.DataSet
        Dim dbc As System.Data.IDbCommand
        ' GetFileNameWithoutExtension drops the folder and only the last extension, so
        ' Orders.v2.xml gives Orders.v2.
        Dim _dsName As String = System.IO.Path.GetFileNameWithoutExtension(CommandPath)

        ' Errors while reading the definition file, such as a missing file or a missing required
        ' element, propagate from GetCommand to the caller.
        dbc = GetCommand(CommandPath, EnumerationManager.CommandActionType.SelectCommand)
        ' The DataSet name becomes the root element in GetXml and WriteXml output.
        oDataSet.DataSetName = _dsName + "Dataset"

        If TypeOf (dbc) Is SqlClient.SqlCommand Then
            Dim oDBCommand As SqlClient.SqlCommand = CType(dbc, SqlClient.SqlCommand)
            Dim oDataAdapter As New SqlClient.SqlDataAdapter
            Using oDataAdapter
                oDataAdapter.SelectCommand = oDBCommand
                oDataAdapter.Fill(oDataSet)
            End Using
        ElseIf TypeOf (dbc) Is OracleClient.OracleCommand Then
            Dim oDBCommand As OracleClient.OracleCommand = CType(dbc, OracleClient.OracleCommand)
            Dim oDataAdapter As New OracleClient.OracleDataAdapter
            Using oDataAdapter
                oDataAdapter.SelectCommand = oDBCommand
                oDataAdapter.Fill(oDataSet)
            End Using
        ElseIf TypeOf (dbc) Is OleDb.OleDbCommand Then
            Dim oDBCommand As OleDb.OleDbCommand = CType(dbc, OleDb.OleDbCommand)
            Dim oDataAdapter As New OleDb.OleDbDataAdapter
            Using oDataAdapter
                oDataAdapter.SelectCommand = oDBCommand
                oDataAdapter.Fill(oDataSet)
            End Using
        ElseIf TypeOf (dbc) Is Odbc.OdbcCommand Then
            Dim oDBCommand As Odbc.OdbcCommand = CType(dbc, Odbc.OdbcCommand)
            Dim oDataAdapter As New Odbc.OdbcDataAdapter
            Using oDataAdapter
                oDataAdapter.SelectCommand = oDBCommand
                oDataAdapter.Fill(oDataSet)
            End Using
        End If

        Return oDataSet 'return the master dataset.

    End Function
#End Region

#Region "DataSet:Update"
    ''' <summary>
    ''' Sends the DataSet's pending changes back through a data adapter whose provider is chosen by
    ''' the type of SelectCommand. Insert, update and delete commands are optional, but each one
    ''' supplied is cast to that same provider's command type, so mixing providers throws
    ''' InvalidCastException. Update(DataSet) works on the table mapped from the source name Table,
    ''' so the DataSet must contain a table named Table. For each changed row, Update runs the
    ''' command matching its RowState, and a row whose command was left Nothing makes Update throw.
    ''' </summary>
    Public Shared Sub UpdateDataset(ByVal Dataset As System.Data.DataSet, ByVal SelectCommand As System.Data.IDbCommand, Optional ByVal InsertCommand As System.Data.IDbCommand = Nothing, Optional ByVal UpdateCommand As System.Data.IDbCommand = Nothing, Optional ByVal DeleteCommand As System.Data.IDbCommand = Nothing)

        If TypeOf (SelectCommand) Is SqlClient.SqlCommand Then
            Dim oDBCommand As SqlClient.SqlCommand = CType(SelectCommand, SqlClient.SqlCommand)
            Dim oDataAdapter As New SqlClient.SqlDataAdapter
            Using oDataAdapter
                oDataAdapter.SelectCommand = oDBCommand
                ' A Nothing argument leaves that adapter command unset rather than clearing one,
                ' so only the supplied commands take part.
                If Not InsertCommand Is Nothing Then oDataAdapter.InsertCommand = CType(InsertCommand, SqlClient.SqlCommand)
                If Not UpdateCommand Is Nothing Then oDataAdapter.UpdateCommand = CType(UpdateCommand, SqlClient.SqlCommand)
                If Not DeleteCommand Is Nothing Then oDataAdapter.DeleteCommand = CType(DeleteCommand, SqlClient.SqlCommand)
                ' The adapter opens a closed connection for the update and closes it afterwards.
                oDataAdapter.Update(Dataset)
            End Using
        ElseIf TypeOf (SelectCommand) Is OracleClient.OracleCommand Then
            Dim oDBCommand As OracleClient.OracleCommand = CType(SelectCommand, OracleClient.OracleCommand)
            Dim oDataAdapter As New OracleClient.OracleDataAdapter
            Using oDataAdapter
                oDataAdapter.SelectCommand = oDBCommand
                If Not InsertCommand Is Nothing Then oDataAdapter.InsertCommand = CType(InsertCommand, OracleClient.OracleCommand)
                If Not UpdateCommand Is Nothing Then oDataAdapter.UpdateCommand = CType(UpdateCommand, OracleClient.OracleCommand)
                If Not DeleteCommand Is Nothing Then oDataAdapter.DeleteCommand = CType(DeleteCommand, OracleClient.OracleCommand)
                oDataAdapter.Update(Dataset)
            End Using
        ElseIf TypeOf (SelectCommand) Is OleDb.OleDbCommand Then
            Dim oDBCommand As OleDb.OleDbCommand = CType(SelectCommand, OleDb.OleDbCommand)
            Dim oDataAdapter As New OleDb.OleDbDataAdapter
            Using oDataAdapter
                oDataAdapter.SelectCommand = oDBCommand
                If Not InsertCommand Is Nothing Then oDataAdapter.InsertCommand = CType(InsertCommand, OleDb.OleDbCommand)
                If Not UpdateCommand Is Nothing Then oDataAdapter.UpdateCommand = CType(UpdateCommand, OleDb.OleDbCommand)
                If Not DeleteCommand Is Nothing Then oDataAdapter.DeleteCommand = CType(DeleteCommand, OleDb.OleDbCommand)
                oDataAdapter.Update(Dataset)
            End Using
        ElseIf TypeOf (SelectCommand) Is Odbc.OdbcCommand Then
            Dim oDBCommand As Odbc.OdbcCommand = CType(SelectCommand, Odbc.OdbcCommand)
            Dim oDataAdapter As New Odbc.OdbcDataAdapter
            Using oDataAdapter
                oDataAdapter.SelectCommand = oDBCommand
                If Not InsertCommand Is Nothing Then oDataAdapter.InsertCommand = CType(InsertCommand, Odbc.OdbcCommand)
                If Not UpdateCommand Is Nothing Then oDataAdapter.UpdateCommand = CType(UpdateCommand, Odbc.OdbcCommand)
                If Not DeleteCommand Is Nothing Then oDataAdapter.DeleteCommand = CType(DeleteCommand, Odbc.OdbcCommand)
                oDataAdapter.Update(Dataset)
            End Using
        End If

    End Sub
    ''' <summary>
    ''' Works like the overload above, except that all four commands come from the definition file
    ''' at CommandPath. When the file names an unknown provider or has no SelectCommand section,
    ''' dbc_Slct is Nothing, no branch runs and nothing is written.
    ''' </summary>
    Public Shared Sub UpdateDataset(ByVal Dataset As System.Data.DataSet, ByVal CommandPath As String)
        Dim dbc_Slct, dbc_Ins, dbc_Upd, dbc_Del As System.Data.IDbCommand

        ' Each call reloads the file and creates a separate connection. A command section the
        ' file lacks gives no command, and rows needing it then fail in Update.
        dbc_Slct = GetCommand(CommandPath, EnumerationManager.CommandActionType.SelectCommand)
        dbc_Ins = GetCommand(CommandPath, EnumerationManager.CommandActionType.InsertCommand)
        dbc_Upd = GetCommand(CommandPath, EnumerationManager.CommandActionType.UpdateCommand)
        dbc_Del = GetCommand(CommandPath, EnumerationManager.CommandActionType.DeleteCommand)

        If TypeOf (dbc_Slct) Is SqlClient.SqlCommand Then
            Dim oDBCommand As SqlClient.SqlCommand = CType(dbc_Slct, SqlClient.SqlCommand)
            Dim oDataAdapter As New SqlClient.SqlDataAdapter
            Using oDataAdapter
                oDataAdapter.SelectCommand = oDBCommand

                ' All four commands are built from the same Provider value, so these casts match
                ' the select command's type.
                If Not dbc_Ins Is Nothing Then oDataAdapter.InsertCommand = CType(dbc_Ins, SqlClient.SqlCommand)
                If Not dbc_Upd Is Nothing Then oDataAdapter.UpdateCommand = CType(dbc_Upd, SqlClient.SqlCommand)
                If Not dbc_Del Is Nothing Then oDataAdapter.DeleteCommand = CType(dbc_Del, SqlClient.SqlCommand)

                ' SourceColumn on each parameter from the file is what lets Update copy every
                ' row's column values into the command.
                oDataAdapter.Update(Dataset)
            End Using
        ElseIf TypeOf (dbc_Slct) Is OracleClient.OracleCommand Then
            Dim oDBCommand As OracleClient.OracleCommand = CType(dbc_Slct, OracleClient.OracleCommand)
            Dim oDataAdapter As New OracleClient.OracleDataAdapter
            Using oDataAdapter
                oDataAdapter.SelectCommand = oDBCommand

                If Not dbc_Ins Is Nothing Then oDataAdapter.InsertCommand = CType(dbc_Ins, OracleClient.OracleCommand)
                If Not dbc_Upd Is Nothing Then oDataAdapter.UpdateCommand = CType(dbc_Upd, OracleClient.OracleCommand)
                If Not dbc_Del Is Nothing Then oDataAdapter.DeleteCommand = CType(dbc_Del, OracleClient.OracleCommand)

                oDataAdapter.Update(Dataset)
            End Using
        ElseIf TypeOf (dbc_Slct) Is OleDb.OleDbCommand Then
            Dim oDBCommand As OleDb.OleDbCommand = CType(dbc_Slct, OleDb.OleDbCommand)
            Dim oDataAdapter As New OleDb.OleDbDataAdapter
            Using oDataAdapter
                oDataAdapter.SelectCommand = oDBCommand

                If Not dbc_Ins Is Nothing Then oDataAdapter.InsertCommand = CType(dbc_Ins, OleDb.OleDbCommand)
                If Not dbc_Upd Is Nothing Then oDataAdapter.UpdateCommand = CType(dbc_Upd, OleDb.OleDbCommand)
                If Not dbc_Del Is Nothing Then oDataAdapter.DeleteCommand = CType(dbc_Del, OleDb.OleDbCommand)

                oDataAdapter.Update(Dataset)
            End Using
        ElseIf TypeOf (dbc_Slct) Is Odbc.OdbcCommand Then
            Dim oDBCommand As Odbc.OdbcCommand = CType(dbc_Slct, Odbc.OdbcCommand)
            Dim oDataAdapter As New Odbc.OdbcDataAdapter
            Using oDataAdapter
                oDataAdapter.SelectCommand = oDBCommand

                If Not dbc_Ins Is Nothing Then oDataAdapter.InsertCommand = CType(dbc_Ins, Odbc.OdbcCommand)
                If Not dbc_Upd Is Nothing Then oDataAdapter.UpdateCommand = CType(dbc_Upd, Odbc.OdbcCommand)
                If Not dbc_Del Is Nothing Then oDataAdapter.DeleteCommand = CType(dbc_Del, Odbc.OdbcCommand)

                oDataAdapter.Update(Dataset)
            End Using
        End If

    End Sub
#End Region

#Region "Command:Insert,Update,Delete,Execute"
    ''' <summary>
    ''' Opens a closed connection, runs the command and returns the provider's affected-row count,
    ''' for example 3 after an UPDATE touching three rows, or -1 for statement types that report no
    ''' count. A command of no known provider type returns 0, because Nothing converts to 0 for
    ''' Integer. A 0 result therefore does not tell no rows apart from not run.
    ''' </summary>
    Public Shared Function ExecuteNonQuery(ByVal DBCommand As System.Data.IDbCommand) As Integer

        If TypeOf (DBCommand) Is SqlClient.SqlCommand Then
            Dim oDBCommand As SqlClient.SqlCommand = CType(DBCommand, SqlClient.SqlCommand)
            Using oDBCommand
                If oDBCommand.Connection.State = ConnectionState.Closed Then oDBCommand.Connection.Open()
                Dim result As Integer = oDBCommand.ExecuteNonQuery()
                ' A connection the caller had already opened is closed here too. In this branch
                ' the connection is closed but not disposed.
                oDBCommand.Connection.Close()
                Return result
            End Using
        ElseIf TypeOf (DBCommand) Is OracleClient.OracleCommand Then
            Dim oDBCommand As OracleClient.OracleCommand = CType(DBCommand, OracleClient.OracleCommand)
            Using oDBCommand
                ' In the Oracle, OLE DB and ODBC branches the inner Using also disposes the
                ' connection after it is closed.
                Using oDBCommand.Connection
                    If oDBCommand.Connection.State = ConnectionState.Closed Then oDBCommand.Connection.Open()
                    Dim result As Integer = oDBCommand.ExecuteNonQuery()
                    oDBCommand.Connection.Close()
                    Return result
                End Using
            End Using
        ElseIf TypeOf (DBCommand) Is OleDb.OleDbCommand Then
            Dim oDBCommand As OleDb.OleDbCommand = CType(DBCommand, OleDb.OleDbCommand)
            Using oDBCommand
                Using oDBCommand.Connection
                    If oDBCommand.Connection.State = ConnectionState.Closed Then oDBCommand.Connection.Open()
                    Dim result As Integer = oDBCommand.ExecuteNonQuery()
                    oDBCommand.Connection.Close()
                    Return result
                End Using
            End Using
        ElseIf TypeOf (DBCommand) Is Odbc.OdbcCommand Then
            Dim oDBCommand As Odbc.OdbcCommand = CType(DBCommand, Odbc.OdbcCommand)
            Using oDBCommand
                Using oDBCommand.Connection
                    If oDBCommand.Connection.State = ConnectionState.Closed Then oDBCommand.Connection.Open()
                    Dim result As Integer = oDBCommand.ExecuteNonQuery()
                    oDBCommand.Connection.Close()
                    Return result
                End Using
            End Using
        End If

        ' Converts to 0 for the Integer return type.
        Return Nothing

    End Function
#End Region

#Region "Integration with Xml and Schema"
    ''' <summary>
    ''' Serializes the DataSet's current rows as XML without an inline schema; a Nothing DataSet
    ''' gives Nothing.
    ''' </summary>
    Public Shared Function GetXml(ByVal DataSet As DataSet) As String
        If Not DataSet Is Nothing Then
            Return DataSet.GetXml
        End If
        Return Nothing 'Failed to get the dataset
    End Function
    ''' <summary>
    ''' Runs the definition file's select query on every call and returns the XML of its rows. The
    ''' root element is the DataSet name built from the file name, such as OrdersDataset. Only a
    ''' Nothing path gives Nothing.
    ''' </summary>
    Public Shared Function GetXml(ByVal CommandPath As String) As String
        If Not CommandPath Is Nothing Then
            Dim oDs As DataSet = GetDatset(CommandPath)
            Return oDs.GetXml
        End If

        Return Nothing 'Failed to get the dataset
    End Function
    ''' <summary>
    ''' Returns the XSD describing the DataSet's tables and columns, not its rows.
    ''' </summary>
    Public Shared Function GetSchema(ByVal DataSet As System.Data.DataSet) As String
        If Not DataSet Is Nothing Then
            Return DataSet.GetXmlSchema
        End If
        Return Nothing 'Failed to get the dataset
    End Function
    ''' <summary>
    ''' The schema comes from a freshly filled DataSet, so the query still runs against the database
    ''' even though only the structure is returned.
    ''' </summary>
    Public Shared Function GetSchema(ByVal CommandPath As String) As String
        If Not CommandPath Is Nothing Then
            Dim oDs As DataSet = GetDatset(CommandPath)
            Return oDs.GetXmlSchema
        End If

        Return Nothing 'Failed to get the dataset
    End Function

    ''' <summary>
    ''' Writes the query result to filePath, replacing any existing file. WriteSchema puts the XSD
    ''' inline, IgnoreSchema writes rows only, and DiffGram records current and original values.
    ''' False comes back only for a Nothing CommandPath; failures while querying or writing surface
    ''' as exceptions.
    ''' </summary>
    Public Shared Function SaveXml(ByVal CommandPath As String, ByVal filePath As String, ByVal xmlMode As System.Data.XmlWriteMode) As Boolean
        If Not CommandPath Is Nothing Then
            Dim oDs As DataSet = GetDatset(CommandPath)
            oDs.WriteXml(filePath, xmlMode)
            Return True
        End If

        Return False

    End Function
    ''' <summary>
    ''' Same writing rules as above for a DataSet already in memory; no query runs.
    ''' </summary>
    Public Shared Function SaveXml(ByVal DataSet As System.Data.DataSet, ByVal filePath As String, ByVal xmlMode As System.Data.XmlWriteMode) As Boolean
        If Not DataSet Is Nothing Then
            DataSet.WriteXml(filePath, xmlMode)
            Return True
        End If

        Return False
    End Function
    ''' <summary>
    ''' Writes a single table; the same mode rules apply as for a DataSet.
    ''' </summary>
    Public Shared Function SaveXml(ByVal dt As DataTable, ByVal filePath As String, ByVal xmlMode As System.Data.XmlWriteMode) As Boolean
        If Not dt Is Nothing Then
            dt.WriteXml(filePath, xmlMode)
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Runs the select query and writes only the resulting XSD to filePath.
    ''' </summary>
    Public Shared Function SaveSchema(ByVal CommandPath As String, ByVal filePath As String) As Boolean
        If Not CommandPath Is Nothing Then
            Dim oDs As DataSet = GetDatset(CommandPath)
            oDs.WriteXmlSchema(filePath)
            Return True
        End If

        Return False
    End Function
    ''' <summary>
    ''' Writes the XSD of the given DataSet; False only when it is Nothing.
    ''' </summary>
    Public Shared Function SaveSchema(ByVal DataSet As System.Data.DataSet, ByVal filePath As String) As Boolean
        If Not DataSet Is Nothing Then
            DataSet.WriteXmlSchema(filePath)
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Table-level counterpart that writes only this table's XSD.
    ''' </summary>
    Public Shared Function SaveSchema(ByVal dt As DataTable, ByVal filePath As String) As Boolean
        If Not dt Is Nothing Then
            dt.WriteXmlSchema(filePath)
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' The argument order here, mode before path, differs from SaveXml. ReadXml adds the file's
    ''' rows to what the DataSet already holds rather than replacing them, and with ReadSchema it
    ''' also creates tables from an inline schema. True means ReadXml returned; file or parse errors
    ''' throw.
    ''' </summary>
    Public Shared Function LoadXml(ByVal DataSet As System.Data.DataSet, ByVal xmlMode As System.Data.XmlReadMode, ByVal filePath As String) As Boolean
        If Not DataSet Is Nothing Then
            DataSet.ReadXml(filePath, xmlMode)
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Adds the tables and columns described by the XSD at filePath to the DataSet without loading
    ''' any rows.
    ''' </summary>
    Public Shared Function LoadSchema(ByVal DataSet As System.Data.DataSet, ByVal filePath As String) As Boolean
        If Not DataSet Is Nothing Then
            DataSet.ReadXmlSchema(filePath)
            Return True
        End If
        Return False
    End Function

#End Region

    ''' <summary>
    ''' Reads the XML definition file at CommandPath and builds a provider-specific command for the
    ''' requested action, tied to a new, unopened connection made from the file's connection string.
    ''' The root element must hold a Name element and a DLClass element. DLClass contains
    ''' Connection/Provider, Connection/ConnectionString and one section per action, named like the
    ''' enum member such as SelectCommand. Each section has CommandText and CommandType elements and
    ''' optional Parameters/Parameter elements. The caller owns the returned command and its
    ''' connection.
    ''' </summary>
    Public Shared Function GetCommand(ByVal CommandPath As String, ByVal Type As EnumerationManager.CommandActionType) As System.Data.IDbCommand
        Dim oReturnCmd As System.Data.IDbCommand = Nothing
        Dim oDoc As New System.Xml.XmlDocument
        Dim CmdNodes As System.Xml.XmlNodeList = Nothing
        Dim CmdText, CmdType As String
        Dim ConnProvider, ConnString As String

        'initializes these string but in different method they will be assigend the respecitve values
        CmdText = String.Empty
        CmdType = String.Empty

        ' With no resolver, DTDs and external entities referenced by the file are not fetched
        ' while loading.
        oDoc.XmlResolver = Nothing
        ' Load throws on a missing file or malformed XML; nothing is caught here, so every caller
        ' sees the exception.
        oDoc.Load(CommandPath)
        ' A definition file without the requested command section gives no command.
        If oDoc.DocumentElement.SelectSingleNode("DLClass/" & Type.ToString) Is Nothing Then Return Nothing

        ' Type.ToString gives the enum member's name, which is also the section name, such as
        ' InsertCommand. Once the section exists, a missing CommandText or CommandType makes
        ' SelectSingleNode return Nothing, and the InnerText read throws NullReferenceException.
        Select Case Type
            Case EnumerationManager.CommandActionType.SelectCommand
                CmdText = oDoc.DocumentElement.SelectSingleNode("DLClass/SelectCommand/CommandText").InnerText
                CmdType = oDoc.DocumentElement.SelectSingleNode("DLClass/SelectCommand/CommandType").InnerText
            Case EnumerationManager.CommandActionType.InsertCommand
                CmdText = oDoc.DocumentElement.SelectSingleNode("DLClass/InsertCommand/CommandText").InnerText
                CmdType = oDoc.DocumentElement.SelectSingleNode("DLClass/InsertCommand/CommandType").InnerText
            Case EnumerationManager.CommandActionType.UpdateCommand
                CmdText = oDoc.DocumentElement.SelectSingleNode("DLClass/UpdateCommand/CommandText").InnerText
                CmdType = oDoc.DocumentElement.SelectSingleNode("DLClass/UpdateCommand/CommandType").InnerText
            Case EnumerationManager.CommandActionType.DeleteCommand
                CmdText = oDoc.DocumentElement.SelectSingleNode("DLClass/DeleteCommand/CommandText").InnerText
                CmdType = oDoc.DocumentElement.SelectSingleNode("DLClass/DeleteCommand/CommandType").InnerText
        End Select

        ' Name, Provider and ConnectionString are required the same way: if any one is missing,
        ' the method throws before a command is built.
        Dim CmdName As String = oDoc.DocumentElement.SelectSingleNode("Name").InnerText
        ConnProvider = oDoc.DocumentElement.SelectSingleNode("DLClass/Connection/Provider").InnerText
        ConnString = oDoc.DocumentElement.SelectSingleNode("DLClass/Connection/ConnectionString").InnerText

        'the parameters colletion
        If Not oDoc.DocumentElement.SelectNodes("DLClass/" & Type.ToString & "/Parameters") Is Nothing Then
            ' Parameters are read from the requested command's section. The loop below attaches
            ' each one to the command being built.
            CmdNodes = oDoc.DocumentElement.SelectNodes("DLClass/" & Type.ToString & "/Parameters/Parameter")
        End If

        ' Provider must be exactly "SQLServer", "OleDb" or "OLEDB", "Access", "Oracle", or "Odbc" or
        ' "ODBC" (the wizard writes the upper-case names). Any other
        ' value falls through and the function returns Nothing. Callers then skip every provider
        ' branch.
        Select Case ConnProvider
            Case "SQLServer" 'Sql Client '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                ' The connection is only constructed here; GetDataReader, ExecuteNonQuery or the
                ' data adapters open it later.
                Dim oSQLConn As New SqlClient.SqlConnection(ConnString)
                Dim oSQLCmd As New SqlClient.SqlCommand(CmdText, oSQLConn)

                ' Any CommandType text other than exactly Text or StoredProcedure, such as
                ' TableDirect or a different letter case, leaves the command at its default of
                ' CommandType.Text.
                Select Case CmdType 'gets the sql command type text stored procedure
                    Case "Text" : oSQLCmd.CommandType = CommandType.Text
                    Case "StoredProcedure" : oSQLCmd.CommandType = CommandType.StoredProcedure
                End Select

                If Not CmdNodes Is Nothing Then
                    If CmdNodes.Count > 0 Then
                        ' Each Parameter element needs Name, SqlDataType, Size, SourceColumn and
                        ' Direction attributes. Attributes(...) returns Nothing for a missing one,
                        ' and reading its Value throws NullReferenceException.
                        For Each CmdNode As System.Xml.XmlNode In CmdNodes

                            Dim oSQLParam As New SqlClient.SqlParameter
                            oSQLParam.ParameterName = CmdNode.Attributes("Name").Value
                            ' SqlDataType and Direction are parsed by member name, for example
                            ' "VarChar" and "Input" or "InputOutput".
                            oSQLParam.SqlDbType = CType([Enum].Parse(GetType(SqlDbType), CmdNode.Attributes("SqlDataType").Value), SqlDbType)
                            ' The Size text is implicitly converted for the Integer property: "50"
                            ' becomes 50, while non-numeric text throws InvalidCastException.
                            oSQLParam.Size = CmdNode.Attributes("Size").Value
                            ' SourceColumn ties the parameter to a DataSet column, and this is how
                            ' UpdateDataset feeds each row's values into the insert, update and
                            ' delete commands.
                            oSQLParam.SourceColumn = CmdNode.Attributes("SourceColumn").Value
                            ' Value, where given, must be whole-number text: "42" becomes 42L. Text
                            ' like "4.5", or an empty attribute, throws FormatException and no
                            ' command is returned. Without one (the wizard writes none) it is NULL.
                            oSQLParam.Value = DBNull.Value
                            If Not CmdNode.Attributes("Value") Is Nothing Then oSQLParam.Value = Long.Parse(CmdNode.Attributes("Value").Value)
                            ' Enum.Parse is case-sensitive here, so "input" throws
                            ' ArgumentException while Input, Output, InputOutput and ReturnValue
                            ' are accepted.
                            oSQLParam.Direction = CType([Enum].Parse(GetType(ParameterDirection), CmdNode.Attributes("Direction").Value), ParameterDirection)
                            oSQLCmd.Parameters.Add(oSQLParam)
                            oSQLParam = Nothing

                        Next CmdNode
                    End If
                End If

                ' The command keeps the connection built above; no connection is opened in this
                ' method.
                oReturnCmd = oSQLCmd

            ' Access definitions also take the OLE DB path with an OleDbConnection.
            Case "OleDb", "OLEDB", "Access" ' Ole Db and other Odbc connections''''''''''''''''''''''''''''''''''''''''''''''''

                Dim oOleDbConn As New OleDb.OleDbConnection(ConnString)
                Dim oOleDbCmd As New OleDb.OleDbCommand(CmdText, oOleDbConn)

                Select Case CmdType 'gets the sql command type
                    Case "Text" : oOleDbCmd.CommandType = CommandType.Text
                    Case "StoredProcedure" : oOleDbCmd.CommandType = CommandType.StoredProcedure
                End Select

                If Not CmdNodes Is Nothing Then
                    If CmdNodes.Count > 0 Then
                        For Each CmdNode As System.Xml.XmlNode In CmdNodes

                            Dim oOleDbParam As New OleDb.OleDbParameter
                            oOleDbParam.ParameterName = CmdNode.Attributes("Name").Value
                            ' OLE DB parameters read their type from OleDbDataType instead, parsed
                            ' by OleDbType member name such as VarWChar or Integer.
                            oOleDbParam.OleDbType = CType([Enum].Parse(GetType(System.Data.OleDb.OleDbType), CmdNode.Attributes("OleDbDataType").Value), System.Data.OleDb.OleDbType)
                            oOleDbParam.Size = CmdNode.Attributes("Size").Value
                            oOleDbParam.SourceColumn = CmdNode.Attributes("SourceColumn").Value
                            oOleDbParam.Value = DBNull.Value
                            If Not CmdNode.Attributes("Value") Is Nothing Then oOleDbParam.Value = Long.Parse(CmdNode.Attributes("Value").Value)
                            oOleDbParam.Direction = CType([Enum].Parse(GetType(ParameterDirection), CmdNode.Attributes("Direction").Value), ParameterDirection)
                            ' OLE DB binds ? placeholders in command text by position, not by
                            ' name, so the Parameter elements must appear in the same order as
                            ' their placeholders in CommandText.
                            oOleDbCmd.Parameters.Add(oOleDbParam)
                            oOleDbParam = Nothing

                        Next CmdNode
                    End If
                End If

                oReturnCmd = oOleDbCmd

            Case "Oracle" ' Oracle '''''''''''''''''''''''''''''''''''''''''''''''''''

                ' The Oracle branch builds its command with the OracleClient types but follows the
                ' same steps as the SQL Server branch.
                Dim oOracleConn As New OracleClient.OracleConnection(ConnString)
                Dim oOracleCmd As New OracleClient.OracleCommand(CmdText, oOracleConn)

                Select Case CmdType 'gets the sql command type
                    Case "Text" : oOracleCmd.CommandType = CommandType.Text
                    Case "StoredProcedure" : oOracleCmd.CommandType = CommandType.StoredProcedure
                End Select

                If Not CmdNodes Is Nothing Then
                    If CmdNodes.Count > 0 Then
                        For Each CmdNode As System.Xml.XmlNode In CmdNodes

                            Dim oOracleParam As New OracleClient.OracleParameter
                            oOracleParam.ParameterName = CmdNode.Attributes("Name").Value
                            ' OracleDataType is parsed as an OracleType member name, for example
                            ' VarChar or Number.
                            oOracleParam.OracleType = CType([Enum].Parse(GetType(OracleClient.OracleType), CmdNode.Attributes("OracleDataType").Value), OracleClient.OracleType)
                            ' CInt converts explicitly here, with the same outcome as the implicit
                            ' conversion in the SQL Server and OLE DB branches.
                            oOracleParam.Size = CInt(CmdNode.Attributes("Size").Value)
                            oOracleParam.SourceColumn = CmdNode.Attributes("SourceColumn").Value
                            oOracleParam.Value = DBNull.Value
                            ' Unlike the SQL Server and OLE DB branches, Value keeps its attribute
                            ' text without parsing: "4.5" stays the string "4.5", and conversion
                            ' is left to the provider when the command runs.
                            If Not CmdNode.Attributes("Value") Is Nothing Then oOracleParam.Value = CmdNode.Attributes("Value").Value
                            oOracleParam.Direction = CType([Enum].Parse(GetType(ParameterDirection), CmdNode.Attributes("Direction").Value), ParameterDirection)
                            oOracleCmd.Parameters.Add(oOracleParam)
                            oOracleParam = Nothing

                        Next CmdNode
                    End If
                End If

                oReturnCmd = oOracleCmd

            Case "Odbc", "ODBC" ' Odbc '''''''''''''''''''''''''''''''''''''''''''''''''''

                ' The ODBC branch is selected by either spelling of the provider name and mirrors
                ' the Oracle branch's parameter handling.
                Dim oOdbcConn As New Odbc.OdbcConnection(ConnString)
                Dim oOdbcCmd As New Odbc.OdbcCommand(CmdText, oOdbcConn)

                Select Case CmdType 'gets the sql command type
                    Case "Text" : oOdbcCmd.CommandType = CommandType.Text
                    Case "StoredProcedure" : oOdbcCmd.CommandType = CommandType.StoredProcedure
                End Select

                If Not CmdNodes Is Nothing Then
                    If CmdNodes.Count > 0 Then
                        For Each CmdNode As System.Xml.XmlNode In CmdNodes

                            Dim oOdbcParam As New Odbc.OdbcParameter
                            oOdbcParam.ParameterName = CmdNode.Attributes("Name").Value
                            ' ODBC parameters take their type from the OdbcDataType attribute,
                            ' parsed as an OdbcType member name.
                            oOdbcParam.OdbcType = CType([Enum].Parse(GetType(Odbc.OdbcType), CmdNode.Attributes("OdbcDataType").Value), Odbc.OdbcType)
                            oOdbcParam.Size = CInt(CmdNode.Attributes("Size").Value)
                            oOdbcParam.SourceColumn = CmdNode.Attributes("SourceColumn").Value
                            oOdbcParam.Value = DBNull.Value
                            ' Value is passed on as text here as well, as in the Oracle branch.
                            If Not CmdNode.Attributes("Value") Is Nothing Then oOdbcParam.Value = CmdNode.Attributes("Value").Value
                            oOdbcParam.Direction = CType([Enum].Parse(GetType(ParameterDirection), CmdNode.Attributes("Direction").Value), ParameterDirection)
                            ' ODBC also binds ? placeholders by position, so the file order of
                            ' Parameter elements must follow CommandText.
                            oOdbcCmd.Parameters.Add(oOdbcParam)
                            oOdbcParam = Nothing

                        Next CmdNode
                    End If
                End If

                oReturnCmd = oOdbcCmd

        End Select

        ' Nothing when Provider matched no case; otherwise a command whose connection the caller
        ' is responsible for closing or disposing.
        Return oReturnCmd

    End Function
#End Region

End Class

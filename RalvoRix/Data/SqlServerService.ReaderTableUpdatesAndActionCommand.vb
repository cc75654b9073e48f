' Runs SQL Server reads, data-adapter updates and single action commands for the partial
' SqlServerService class. Each public method builds a SqlCommand from a RalvoRix command object
' into the shared _command field. None of them throws: a failure adds an exception object to the
' caller's collection and returns Nothing or False. The update and action methods can begin a
' transaction on the command's connection and then leave the transaction and connection open,
' recording _inTransaction and _transactionFailed without committing or rolling back. The Local
' update variants keep one connection in GlobalConnection and reuse it and its transaction across
' calls, and every successful execute copies output and input-output parameter values back onto
' the caller's DBParameter objects.
Imports System
Imports System.Data
Imports System.Web
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Web.Mail
Imports RalvoRix.Data
Imports RalvoRix.Exception
Imports RalvoRix.Enum
Imports RalvoRix.Enum.EnumerationService
Namespace Data

Partial Friend Class SqlServerService

#Region " Variables "
#End Region

#Region " ExecuteReader "

    ''' <summary>
    ''' Returns an open SqlDataReader whose connection closes when the reader is closed, so the
    ''' caller owns the reader and must close it to free the connection. On any failure the error
    ''' goes into exceptions, the connection is closed if it was reached, and Nothing is returned,
    ''' so callers must test for Nothing before reading.
    ''' </summary>
    Public Function ExecuteReader(ByVal DBcommand As DBSelectCommand, ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As SqlClient.SqlDataReader
        ' Declared outside the Try so both Catch blocks can close it; it stays Nothing if the
        ' failure happens before a command exists.
        Dim Conn As SqlClient.SqlConnection = Nothing
        Try
            _command = BuildReaderCommand(DBcommand, exceptions)
            ' BuildReaderCommand returning Nothing is reported as a rule exception rather than
            ' thrown, and at this point no connection has been opened, so there is nothing to
            ' close.
            If _command Is Nothing Then
                Dim ex As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, _
                "Failed to generate the SQL command", "SqlServerService Class", _
                DBcommand, "SqlServerService:ExecuteReader")
                exceptions.Add(ex)
                Return Nothing
            End If
            Conn = _command.Connection
            _command.Connection.Open()

            Dim Reader As SqlClient.SqlDataReader

            ' CloseConnection ties the connection's lifetime to the reader; the success path does
            ' not close the connection because that would make the returned reader unusable.
            Reader = _command.ExecuteReader(CommandBehavior.CloseConnection)

            ' Copies values of Output and InputOutput parameters back by name from the SqlCommand
            ' onto the caller's DBParameter objects. Any error here, such as a name missing from
            ' the SqlCommand's parameter collection, is swallowed so the reader is still returned.
            Try
                For Each Param As DBParameter In DBcommand.Parameters
                    If Param.ParameterDirection = ParameterDirection.Output Or _
                            Param.ParameterDirection = ParameterDirection.InputOutput Then
                        Param.ParameterValue = _command.Parameters(Param.ParameterName).Value
                    End If
                Next
            Catch
            End Try
            Return Reader
        Catch ex As SqlClient.SqlException
            Dim Error1 As DBExceptionService
            Error1 = BuildSqlException(ex, _
            DBcommand, "SqlServerService:ExecuteReader")
            exceptions.Add(Error1)
            If Not Conn Is Nothing Then Conn.Close()
            Return Nothing
        Catch ex As System.Exception
            Dim Error1 As DBExceptionService
            Error1 = BuildException(ex, _
                        DBcommand, "SqlServerService:ExecuteReader")
            exceptions.Add(Error1)
            If Not Conn Is Nothing Then Conn.Close()
            Return Nothing
        Finally

        End Try
    End Function


#End Region

#Region " UpdateDataTable "

    ''' <summary>
    ''' Sends the added, modified and deleted rows of dataTable to the database through a
    ''' SqlDataAdapter whose select command is built from DBcommand. Returns True and sets
    ''' TransactionStatus to Success when Update completes, or False with Fail and an entry in
    ''' exceptions otherwise. With UseTransaction set, the connection and transaction stay open in
    ''' _command and _transaction; without it the connection is closed and per-row errors are copied
    ''' into exceptions.
    ''' </summary>
    Public Function UpdateDataTable(ByVal DBcommand As DBSelectCommand, ByVal dataTable As DataTable, ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As Boolean

        Dim tableName As String = Nothing
        Dim recordCount As Integer

        Dim Adapter As SqlClient.SqlDataAdapter = Nothing

        Try
            ' tableName and recordCount are passed to BuildSelectCommand; this DataTable overload
            ' does not read them afterwards.
            _command = BuildSelectCommand(DBcommand, tableName, recordCount, exceptions)

            ' Decides below whether a transaction is begun or ContinueUpdateOnError is turned on;
            ' the Finally block reads DBcommand.UseTransaction itself.
            Dim requiresTransaction As Boolean = DBcommand.UseTransaction

            ' Finally still runs on this early return; its null check on _command is what keeps
            ' the non-transaction cleanup from failing when no command was built.
            If _command Is Nothing Then
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                Dim ex As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, _
                "Failed to generate the SQL command", "SqlServerService Class", _
                DBcommand, "SqlServerService:UpdateDataTable")
                exceptions.Add(ex)
                Return False
            End If

            Dim CommandBuilder As SqlClient.SqlCommandBuilder

            ' Opening the connection first means Update does not open and close it on its own, and
            ' gives a live connection on which a transaction can be begun below.
            _command.Connection.Open()

            Adapter = New SqlClient.SqlDataAdapter
            Adapter.SelectCommand = _command

            ' Constructing the SqlCommandBuilder over the adapter registers it to generate insert,
            ' update and delete statements from the select command for whichever of the three is
            ' not set explicitly.
            CommandBuilder = New System.Data.SqlClient.SqlCommandBuilder(Adapter)
            ' A custom insert command from DBcommand replaces the generated one; if
            ' BuildAdapterCommand returns Nothing the generated command stays in use. The
            ' transaction choice comes from DBcommand.UseTransaction, not from the flag returned
            ' into this local. Update and delete follow the same pattern.
            If Not DBcommand.InsertCommand Is Nothing Then
                Dim AdapterCommand As SqlClient.SqlCommand
                Dim UseTransaction As Boolean
                AdapterCommand = BuildAdapterCommand(DBcommand.InsertCommand, UseTransaction, exceptions)
                If Not AdapterCommand Is Nothing Then
                    Adapter.InsertCommand = AdapterCommand
                End If
            End If

            If Not DBcommand.UpdateCommand Is Nothing Then
                Dim AdapterCommand As SqlClient.SqlCommand
                Dim UseTransaction As Boolean
                AdapterCommand = BuildAdapterCommand(DBcommand.UpdateCommand, UseTransaction, exceptions)
                If Not AdapterCommand Is Nothing Then
                    Adapter.UpdateCommand = AdapterCommand
                End If
            End If

            If Not DBcommand.DeleteCommand Is Nothing Then
                Dim AdapterCommand As SqlClient.SqlCommand
                Dim UseTransaction As Boolean
                AdapterCommand = BuildAdapterCommand(DBcommand.DeleteCommand, UseTransaction, exceptions)
                If Not AdapterCommand Is Nothing Then
                    Adapter.DeleteCommand = AdapterCommand
                End If
            End If

            If requiresTransaction Then
                ' The transaction is begun only after the adapter commands are built, and it is
                ' attached to the select command and to any custom adapter commands.
                _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                _command.Transaction = _transaction
                EnlistAdapterCommands(Adapter)
                ' Decides below whether the success path closes the connection or leaves it open
                ' with the transaction pending.
                _inTransaction = True
            Else
                _inTransaction = False
                ' Without a transaction, ContinueUpdateOnError makes the adapter set RowError on a
                ' failing row and carry on, so one bad row does not stop the rest. In transaction
                ' mode it stays False, so the first failing row throws into a Catch block.
                Adapter.ContinueUpdateOnError = True
            End If

            ' The handler is attached only for this Update and removed in Finally whether or not
            ' Update succeeds.
            AddHandler Adapter.RowUpdated, AddressOf OnRowUpdated

            ' Each row is sent with the command matching its RowState and unchanged rows are
            ' skipped; for example one Added row and two Modified rows run one insert and two
            ' updates.
            Adapter.Update(dataTable)

            ' Same output-parameter copy as in ExecuteReader, read from the select command; errors
            ' are swallowed so they cannot turn a completed update into a failure.
            Try
                For Each Param As DBParameter In DBcommand.Parameters
                    If Param.ParameterDirection = ParameterDirection.Output Or _
                            Param.ParameterDirection = ParameterDirection.InputOutput Then
                        Param.ParameterValue = _command.Parameters(Param.ParameterName).Value
                    End If
                Next
            Catch
            End Try

            ' Outside a transaction each statement has already been committed by the server, so
            ' the connection is closed now. Inside one, _transactionFailed is cleared to mark this
            ' call's success while the transaction stays pending in _transaction.
            If _inTransaction = False Then
                _command.Connection.Close()
            Else
                _transactionFailed = False
            End If

            DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Success

            Return True
        Catch ext As SqlClient.SqlException
            _transactionFailed = True
            DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
            Dim Error1 As DBExceptionService
            Error1 = BuildSqlException(ext, _
            DBcommand, "SqlServerService:UpdateDataTable")
            exceptions.Add(Error1)
            Return False
        Catch exp As System.Exception
            _transactionFailed = True
            DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
            Dim Error1 As DBExceptionService
            Error1 = BuildException(exp, _
                        DBcommand, "SqlServerService:UpdateDataTable")
            exceptions.Add(Error1)
            Return False
        Finally
            ' Cleanup runs only for the non-transaction case; in transaction mode _command and its
            ' open connection are kept, since the pending transaction lives on that connection.
            If Not DBcommand.UseTransaction Then
                If Not _command Is Nothing AndAlso _command.Connection.State = ConnectionState.Open Then
                    _command.Connection.Close()
                End If
                ' HasErrors is read from the table as it stands, so any row carrying a RowError is
                ' reported, including errors set before this call. Each becomes a plain
                ' ExceptionService with zero line and error numbers, so a call that returned True
                ' can still add several entries.
                If dataTable.HasErrors Then
                    For Each dataRow As DataRow In dataTable.Rows
                        If dataRow.HasErrors Then
                            Dim ex As New RalvoRix.Exception.ExceptionService
                            ex.Message = dataRow.RowError
                            ex.ErrorSource = "UpdateDataTable"
                            ex.LineNumber = 0
                            ex.ErrorNumber = 0
                            exceptions.Add(ex)
                        End If
                    Next
                End If
                _command = Nothing
            End If
            If Not Adapter Is Nothing Then
                RemoveHandler Adapter.RowUpdated, AddressOf OnRowUpdated
            End If
            ' Adapter is a local, so this only drops the reference; the adapter is not disposed
            ' here.
            Adapter = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same update flow as UpdateDataTable, but the connection is shared through GlobalConnection:
    ''' the first call opens one and stores it there, and later calls attach their select command to
    ''' that stored connection and reuse any transaction already held in _transaction.
    ''' ContinueUpdateOnError is never set here, so it keeps the adapter's default of False and a
    ''' failing row throws in every mode.
    ''' </summary>
    Public Function UpdateLocalDataTable(ByVal DBcommand As DBSelectCommand, ByVal dataTable As DataTable, ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As Boolean

        Dim tableName As String = Nothing
        Dim recordCount As Integer

        Dim Adapter As SqlClient.SqlDataAdapter = Nothing

        Try
            _command = BuildSelectCommand(DBcommand, tableName, recordCount, exceptions)

            Dim requiresTransaction As Boolean = DBcommand.UseTransaction

            If _command Is Nothing Then
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                Dim ex As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, _
                "Failed to generate the SQL command", "SqlServerService Class", _
                DBcommand, "SqlServerService:UpdateDataTable")
                exceptions.Add(ex)
                Return False
            End If

            Dim CommandBuilder As SqlClient.SqlCommandBuilder
            ' First call: the command's own connection is opened and stored as GlobalConnection.
            ' _command.Transaction takes whatever _transaction holds, a new transaction when
            ' UseTransaction is set or otherwise the field's current value, and _inTransaction
            ' becomes True in both cases.
            If GlobalConnection Is Nothing Then
                _command.Connection.Open()
                If requiresTransaction Then
                    _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                End If
                _command.Transaction = _transaction

                _inTransaction = True
                GlobalConnection = New SqlClient.SqlConnection
                GlobalConnection = _command.Connection
            Else
                ' Later calls: the select command is moved onto the stored connection, which is
                ' not opened here and so must still be open from an earlier call. A transaction is
                ' begun only if _transaction is empty, so a second transactional call joins the
                ' first call's transaction. Without UseTransaction, _inTransaction keeps whatever
                ' value an earlier call left.
                _command.Connection = GlobalConnection
                If requiresTransaction Then
                    If _transaction Is Nothing Then
                        _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                    End If
                    _command.Transaction = _transaction
                    _inTransaction = True
                End If
            End If

            Adapter = New SqlClient.SqlDataAdapter
            Adapter.SelectCommand = _command

            CommandBuilder = New System.Data.SqlClient.SqlCommandBuilder(Adapter)
            If Not DBcommand.InsertCommand Is Nothing Then
                Dim AdapterCommand As SqlClient.SqlCommand
                Dim UseTransaction As Boolean
                AdapterCommand = BuildAdapterCommand(DBcommand.InsertCommand, UseTransaction, exceptions)
                If Not AdapterCommand Is Nothing Then
                    Adapter.InsertCommand = AdapterCommand
                End If
            End If

            If Not DBcommand.UpdateCommand Is Nothing Then
                Dim AdapterCommand As SqlClient.SqlCommand
                Dim UseTransaction As Boolean
                AdapterCommand = BuildAdapterCommand(DBcommand.UpdateCommand, UseTransaction, exceptions)
                If Not AdapterCommand Is Nothing Then
                    Adapter.UpdateCommand = AdapterCommand
                End If
            End If

            If Not DBcommand.DeleteCommand Is Nothing Then
                Dim AdapterCommand As SqlClient.SqlCommand
                Dim UseTransaction As Boolean
                AdapterCommand = BuildAdapterCommand(DBcommand.DeleteCommand, UseTransaction, exceptions)
                If Not AdapterCommand Is Nothing Then
                    Adapter.DeleteCommand = AdapterCommand
                End If
            End If

            ' Adapter commands are moved onto the shared connection and transaction only in
            ' transaction mode; otherwise they keep the connection BuildAdapterCommand gave them.
            If requiresTransaction Then EnlistAdapterCommands(Adapter)

            AddHandler Adapter.RowUpdated, AddressOf OnRowUpdated

            Adapter.Update(dataTable)

            Try
                For Each Param As DBParameter In DBcommand.Parameters
                    If Param.ParameterDirection = ParameterDirection.Output Or _
                            Param.ParameterDirection = ParameterDirection.InputOutput Then
                        Param.ParameterValue = _command.Parameters(Param.ParameterName).Value
                    End If
                Next
            Catch
            End Try

            ' After a first call _inTransaction is True even without UseTransaction, so the
            ' connection is left open here; Finally then closes it when UseTransaction is false.
            If _inTransaction = False Then
                _command.Connection.Close()
            Else
                _transactionFailed = False
            End If

            DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Success

            Return True
        Catch ext As SqlClient.SqlException
            _transactionFailed = True
            DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
            Dim Error1 As DBExceptionService
            Error1 = BuildSqlException(ext, _
            DBcommand, "SqlServerService:UpdateDataTable")
            exceptions.Add(Error1)
            Return False
        Catch exp As System.Exception
            _transactionFailed = True
            DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
            Dim Error1 As DBExceptionService
            Error1 = BuildException(exp, _
                        DBcommand, "SqlServerService:UpdateDataTable")
            exceptions.Add(Error1)
            Return False
        Finally
            If Not DBcommand.UseTransaction Then
                If Not _command Is Nothing AndAlso _command.Connection.State = ConnectionState.Open Then
                    _command.Connection.Close()
                End If
                ' As in UpdateDataTable, every row still carrying a RowError is reported, whether
                ' it was set during this Update or before the call.
                If dataTable.HasErrors Then
                    For Each dataRow As DataRow In dataTable.Rows
                        If dataRow.HasErrors Then
                            Dim ex As New RalvoRix.Exception.ExceptionService
                            ex.Message = dataRow.RowError
                            ex.ErrorSource = "UpdateDataTable"
                            ex.LineNumber = 0
                            ex.ErrorNumber = 0
                            exceptions.Add(ex)
                        End If
                    Next
                End If
                _command = Nothing
            End If
            If Not Adapter Is Nothing Then
                RemoveHandler Adapter.RowUpdated, AddressOf OnRowUpdated
            End If
            Adapter = Nothing
        End Try
    End Function

#End Region

#Region " UpdateDataSet "

    ''' <summary>
    ''' Overload of UpdateDataTable that updates one table of a DataSet, named by tableName as it
    ''' stands after BuildSelectCommand; both Update and the row-error scan use that name.
    ''' Transaction handling, ContinueUpdateOnError and cleanup match the DataTable overload.
    ''' </summary>
    Public Function UpdateDataTable(ByVal DBcommand As DBSelectCommand, ByVal dataSet As DataSet, ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As Boolean

        Dim tableName As String = Nothing
        Dim recordCount As Integer

        Dim Adapter As SqlClient.SqlDataAdapter = Nothing

        Try
            _command = BuildSelectCommand(DBcommand, tableName, recordCount, exceptions)

            Dim requiresTransaction As Boolean = DBcommand.UseTransaction

            If _command Is Nothing Then
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                Dim ex As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, _
                "Failed to generate the SQL command", "SqlServerService Class", _
                DBcommand, "SqlServerService:UpdateDataTable")
                exceptions.Add(ex)
                Return False
            End If

            Dim CommandBuilder As SqlClient.SqlCommandBuilder

            _command.Connection.Open()

            Adapter = New SqlClient.SqlDataAdapter
            Adapter.SelectCommand = _command

            CommandBuilder = New System.Data.SqlClient.SqlCommandBuilder(Adapter)
            If Not DBcommand.InsertCommand Is Nothing Then
                Dim AdapterCommand As SqlClient.SqlCommand
                Dim UseTransaction As Boolean
                AdapterCommand = BuildAdapterCommand(DBcommand.InsertCommand, UseTransaction, exceptions)
                If Not AdapterCommand Is Nothing Then
                    Adapter.InsertCommand = AdapterCommand
                End If
            End If

            If Not DBcommand.UpdateCommand Is Nothing Then
                Dim AdapterCommand As SqlClient.SqlCommand
                Dim UseTransaction As Boolean
                AdapterCommand = BuildAdapterCommand(DBcommand.UpdateCommand, UseTransaction, exceptions)
                If Not AdapterCommand Is Nothing Then
                    Adapter.UpdateCommand = AdapterCommand
                End If
            End If

            If Not DBcommand.DeleteCommand Is Nothing Then
                Dim AdapterCommand As SqlClient.SqlCommand
                Dim UseTransaction As Boolean
                AdapterCommand = BuildAdapterCommand(DBcommand.DeleteCommand, UseTransaction, exceptions)
                If Not AdapterCommand Is Nothing Then
                    Adapter.DeleteCommand = AdapterCommand
                End If
            End If

            If requiresTransaction Then
                _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                _command.Transaction = _transaction
                EnlistAdapterCommands(Adapter)
                _inTransaction = True
            Else
                _inTransaction = False
                Adapter.ContinueUpdateOnError = True
            End If

            AddHandler Adapter.RowUpdated, AddressOf OnRowUpdated

            ' Only the named table's changes are sent, so changes in other tables of the set stay
            ' pending. If no table or mapping by that name exists, the adapter throws and the
            ' Catch reports it.
            Adapter.Update(dataSet, tableName)

            Try
                For Each Param As DBParameter In DBcommand.Parameters
                    If Param.ParameterDirection = ParameterDirection.Output Or _
                            Param.ParameterDirection = ParameterDirection.InputOutput Then
                        Param.ParameterValue = _command.Parameters(Param.ParameterName).Value
                    End If
                Next
            Catch
            End Try

            If _inTransaction = False Then
                _command.Connection.Close()
            Else
                _transactionFailed = False
            End If

            DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Success

            Return True
        Catch ext As SqlClient.SqlException
            _transactionFailed = True
            DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
            Dim Error1 As DBExceptionService
            Error1 = BuildSqlException(ext, _
            DBcommand, "SqlServerService:UpdateDataTable")
            exceptions.Add(Error1)
            Return False
        Catch exp As System.Exception
            _transactionFailed = True
            DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
            Dim Error1 As DBExceptionService
            Error1 = BuildException(exp, _
                        DBcommand, "SqlServerService:UpdateDataTable")
            exceptions.Add(Error1)
            Return False
        Finally
            If Not DBcommand.UseTransaction Then
                If Not _command Is Nothing AndAlso _command.Connection.State = ConnectionState.Open Then
                    _command.Connection.Close()
                End If
                If dataSet.HasErrors Then
                    ' dataSet.HasErrors is true when any table has row errors, but only rows of
                    ' tableName are scanned, so errors in other tables add nothing to exceptions.
                    For Each dataRow As DataRow In dataSet.Tables(tableName).Rows
                        If dataRow.HasErrors Then
                            Dim ex As New RalvoRix.Exception.ExceptionService
                            ex.Message = dataRow.RowError
                            ex.ErrorSource = "UpdateDataTable"
                            ex.LineNumber = 0
                            ex.ErrorNumber = 0
                            exceptions.Add(ex)
                        End If
                    Next
                End If
                _command = Nothing
            End If
            If Not Adapter Is Nothing Then
                RemoveHandler Adapter.RowUpdated, AddressOf OnRowUpdated
            End If
            Adapter = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Local variant of the DataSet overload: shares GlobalConnection and _transaction across calls
    ''' as UpdateLocalDataTable does, and updates only the table named by tableName.
    ''' </summary>
    Public Function UpdateLocalDataTable(ByVal DBcommand As DBSelectCommand, ByVal dataSet As DataSet, ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As Boolean
        Dim tableName As String = Nothing
        Dim recordCount As Integer

        Dim Adapter As SqlClient.SqlDataAdapter = Nothing

        Try
            _command = BuildSelectCommand(DBcommand, tableName, recordCount, exceptions)

            Dim requiresTransaction As Boolean = DBcommand.UseTransaction

            If _command Is Nothing Then
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                Dim ex As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, _
                "Failed to generate the SQL command", "SqlServerService Class", _
                DBcommand, "SqlServerService:UpdateDataTable")
                exceptions.Add(ex)
                Return False
            End If

            Dim CommandBuilder As SqlClient.SqlCommandBuilder

            ' Same first-call and later-call handling of GlobalConnection and _transaction as in
            ' the DataTable Local variant.
            If GlobalConnection Is Nothing Then
                _command.Connection.Open()
                If requiresTransaction Then
                    _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                End If
                _command.Transaction = _transaction

                _inTransaction = True
                GlobalConnection = New SqlClient.SqlConnection
                GlobalConnection = _command.Connection
            Else
                _command.Connection = GlobalConnection
                If requiresTransaction Then
                    If _transaction Is Nothing Then
                        _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                    End If
                    _command.Transaction = _transaction
                    _inTransaction = True
                End If
            End If

            Adapter = New SqlClient.SqlDataAdapter
            Adapter.SelectCommand = _command

            CommandBuilder = New System.Data.SqlClient.SqlCommandBuilder(Adapter)
            If Not DBcommand.InsertCommand Is Nothing Then
                Dim AdapterCommand As SqlClient.SqlCommand
                Dim UseTransaction As Boolean
                AdapterCommand = BuildAdapterCommand(DBcommand.InsertCommand, UseTransaction, exceptions)
                If Not AdapterCommand Is Nothing Then
                    Adapter.InsertCommand = AdapterCommand
                End If
            End If

            If Not DBcommand.UpdateCommand Is Nothing Then
                Dim AdapterCommand As SqlClient.SqlCommand
                Dim UseTransaction As Boolean
                AdapterCommand = BuildAdapterCommand(DBcommand.UpdateCommand, UseTransaction, exceptions)
                If Not AdapterCommand Is Nothing Then
                    Adapter.UpdateCommand = AdapterCommand
                End If
            End If

            If Not DBcommand.DeleteCommand Is Nothing Then
                Dim AdapterCommand As SqlClient.SqlCommand
                Dim UseTransaction As Boolean
                AdapterCommand = BuildAdapterCommand(DBcommand.DeleteCommand, UseTransaction, exceptions)
                If Not AdapterCommand Is Nothing Then
                    Adapter.DeleteCommand = AdapterCommand
                End If
            End If

            ' The custom adapter commands join the shared connection and transaction only when
            ' UseTransaction is set.
            If requiresTransaction Then EnlistAdapterCommands(Adapter)

            AddHandler Adapter.RowUpdated, AddressOf OnRowUpdated

            Adapter.Update(dataSet, tableName)

            Try
                For Each Param As DBParameter In DBcommand.Parameters
                    If Param.ParameterDirection = ParameterDirection.Output Or _
                            Param.ParameterDirection = ParameterDirection.InputOutput Then
                        Param.ParameterValue = _command.Parameters(Param.ParameterName).Value
                    End If
                Next
            Catch
            End Try

            If _inTransaction = False Then
                _command.Connection.Close()
            Else
                _transactionFailed = False
            End If

            DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Success

            Return True
        Catch ext As SqlClient.SqlException
            _transactionFailed = True
            DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
            Dim Error1 As DBExceptionService
            Error1 = BuildSqlException(ext, _
            DBcommand, "SqlServerService:UpdateDataTable")
            exceptions.Add(Error1)
            Return False
        Catch exp As System.Exception
            _transactionFailed = True
            DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
            Dim Error1 As DBExceptionService
            Error1 = BuildException(exp, _
                        DBcommand, "SqlServerService:UpdateDataTable")
            exceptions.Add(Error1)
            Return False
        Finally
            If Not DBcommand.UseTransaction Then
                If Not _command Is Nothing AndAlso _command.Connection.State = ConnectionState.Open Then
                    _command.Connection.Close()
                End If
                If dataSet.HasErrors Then
                    ' Only rows of tableName are reported, although dataSet.HasErrors also
                    ' reflects errors in other tables.
                    For Each dataRow As DataRow In dataSet.Tables(tableName).Rows
                        If dataRow.HasErrors Then
                            Dim ex As New RalvoRix.Exception.ExceptionService
                            ex.Message = dataRow.RowError
                            ex.ErrorSource = "UpdateDataTable"
                            ex.LineNumber = 0
                            ex.ErrorNumber = 0
                            exceptions.Add(ex)
                        End If
                    Next
                End If
                _command = Nothing
            End If
            If Not Adapter Is Nothing Then
                RemoveHandler Adapter.RowUpdated, AddressOf OnRowUpdated
            End If
            Adapter = Nothing
        End Try
    End Function

#End Region

#Region " ExecuteActionCommand "

    ''' <summary>
    ''' Runs one non-query command built from DBcommand and returns True when it completes. Whether
    ''' a transaction is used comes from the UseTransaction value BuildActionCommand leaves in the
    ''' local, not from a property read here. A transaction begun here is left open with its
    ''' connection, as in the update methods.
    ''' </summary>
    Public Function ExecuteActionCommand(ByVal DBcommand As DBActionCommand, ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As Boolean
        Try
            Dim UseTransaction As Boolean
            _command = BuildActionCommand(DBcommand, UseTransaction, exceptions)
            If _command Is Nothing Then
                Dim ex As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, _
                "Failed to generate the SQL command", "SqlServerService Class", _
                DBcommand, "SqlServerService:ExecuteActionCommand")
                exceptions.Add(ex)
                Return False
            End If
            _command.Connection.Open()
            ' A new transaction is begun on the freshly opened connection and stored in
            ' _transaction, replacing whatever reference that field held before.
            If UseTransaction Then
                _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                _command.Transaction = _transaction
                _inTransaction = True
            Else
                _inTransaction = False
            End If
            ' The affected-row count is not used; success means only that no exception was thrown.
            _command.ExecuteNonQuery()

            ' Output values are set on the SqlCommand once ExecuteNonQuery returns, so they are
            ' copied back here; errors are swallowed as in the other methods.
            Try
                For Each Param As DBParameter In DBcommand.Parameters
                    If Param.ParameterDirection = ParameterDirection.Output Or _
                            Param.ParameterDirection = ParameterDirection.InputOutput Then
                        Param.ParameterValue = _command.Parameters(Param.ParameterName).Value
                    End If
                Next
            Catch
            End Try

            ' Without a transaction the statement has already been committed by the server, so the
            ' connection is closed; otherwise it stays open for the pending transaction.
            If _inTransaction = False Then
                _command.Connection.Close()
            Else
                _transactionFailed = False
            End If
            DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Success
            Return True
        Catch ex As SqlClient.SqlException
            ' The transaction, if one was begun, is not rolled back here; only _transactionFailed
            ' and the Fail status record the error.
            _transactionFailed = True
            DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
            Dim Error1 As DBExceptionService
            Error1 = BuildSqlException(ex, _
            DBcommand, "SqlServerService:ExecuteActionCommand")
            exceptions.Add(Error1)
            Return False
        Catch ex As System.Exception
            _transactionFailed = True
            DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
            Dim Error1 As DBExceptionService
            Error1 = BuildException(ex, _
                        DBcommand, "SqlServerService:ExecuteActionCommand")
            exceptions.Add(Error1)
            Return False
        Finally
            ' This cleanup keys on _inTransaction rather than on a DBcommand flag; when the
            ' command ran in a transaction, _command and its open connection are kept.
            If _inTransaction = False Then
                If Not _command Is Nothing AndAlso _command.Connection.State = ConnectionState.Open Then
                    _command.Connection.Close()
                End If
                _command = Nothing
            End If
        End Try
    End Function


#End Region

    ''' <summary>
    ''' Points the explicitly set insert, update and delete commands at the select command's
    ''' connection and at _transaction. SqlClient requires every command run on a connection with a
    ''' pending local transaction to carry that transaction, so without this step Update would throw
    ''' on the first custom command. Commands generated by SqlCommandBuilder are not stored in these
    ''' properties, so the loop leaves them alone. Must be called after _transaction is set and
    ''' after the adapter commands are assigned.
    ''' </summary>
    Private Sub EnlistAdapterCommands(ByVal Adapter As SqlClient.SqlDataAdapter)
        ' The array holds Nothing for each of the three commands that was not assigned, and those
        ' entries are skipped.
        For Each AdapterCommand As SqlClient.SqlCommand In New SqlClient.SqlCommand() {Adapter.InsertCommand, Adapter.UpdateCommand, Adapter.DeleteCommand}
            If Not AdapterCommand Is Nothing Then
                AdapterCommand.Connection = _command.Connection
                AdapterCommand.Transaction = _transaction
            End If
        Next
    End Sub

End Class

End Namespace

' Runs Oracle action, scalar and batch commands through System.Data.OracleClient, plus a package
' of action commands grouped under one transaction. Each method builds an OracleCommand into the
' shared _command field, opens or reuses a connection, executes, and copies Output and InputOutput
' values back onto the caller's DBParameter objects. Failures are not thrown: they are wrapped and
' added to the caller's ExceptionCollection, and the method returns False or Nothing. The Local
' variants reuse one connection held in GlobalConnection and join an existing _transaction.
' _inTransaction and _transactionFailed decide in the Finally blocks whether the connection is
' closed or left open, and since every call overwrites and clears _command, calls on one instance
' run one at a time.
Imports System.Data.OracleClient
Imports RalvoRix.Exception
Imports RalvoRix.Enum
Imports RalvoRix.Enum.EnumerationService

Namespace Data
    Partial Friend Class OracleService

#Region "Fields"

        'Multiple command objects in a same connection

#End Region

#Region "Execute Command Methods"

        ''' <summary>
        ''' Runs one non-query command on the shared connection and returns True on success, or
        ''' False after adding an entry to exceptions. useTransaction starts False and changes only
        ''' if BuildActionCommand takes it by reference.
        ''' </summary>
        Public Function ExecuteLocalActionCommand(ByVal DBcommand As DBActionCommand, ByVal exceptions As ExceptionCollection) As Boolean
            Try
                Dim useTransaction As Boolean

                'Build the OracleCommand object based on the DBCommand object
                _command = BuildActionCommand(DBcommand, useTransaction, exceptions)

                ' A null command means the build failed. A rule exception is recorded and False is
                ' returned before any connection is opened.
                If (_command Is Nothing) Then
                    Dim exception As DBExceptionService
                    exception = BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the SQL command", "OracleService Class", DBcommand, "OracleService:BuildActionCommand")
                    exceptions.Add(exception)
                    exception = Nothing

                    Return False
                End If

                ' On the first Local call this opens the command's own connection, begins a
                ' transaction when asked, and stores the connection in GlobalConnection so later
                ' Local calls reuse it. _inTransaction is set True in both cases, so the Finally
                ' block leaves this connection open.
                If GlobalConnection Is Nothing Then
                    _command.Connection.Open()
                    If useTransaction Then
                        _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                    End If
                    _command.Transaction = _transaction
                    _inTransaction = True
                    GlobalConnection = New OracleConnection()
                    GlobalConnection = _command.Connection
                Else
                    ' Later calls attach to the shared connection. An existing _transaction is
                    ' joined rather than begun again, so several calls run inside the same
                    ' transaction. When useTransaction is False, _inTransaction keeps whatever
                    ' value an earlier call left.
                    _command.Connection = GlobalConnection
                    If useTransaction Then
                        If _transaction Is Nothing Then
                            _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                        End If
                        _command.Transaction = _transaction
                        _inTransaction = True
                    End If
                End If

                ' Output parameter values are only filled in once the command has executed, so the
                ' copy-back must come after this call.
                _command.ExecuteNonQuery()

                ' Each Output or InputOutput DBParameter is matched by name to the OracleCommand
                ' parameter. Any error while reading them is swallowed, so an unmatched name does
                ' not turn a successful execution into a failure.
                Try
                    For Each param As DBParameter In DBcommand.Parameters
                        If param.ParameterDirection = ParameterDirection.Output OrElse param.ParameterDirection = ParameterDirection.InputOutput Then
                            param.ParameterValue = _command.Parameters(param.ParameterName).Value
                        End If
                    Next
                Catch ex As System.Exception
                End Try

                ' Outside a transaction the connection is released at once. Inside one it stays
                ' open, and _transactionFailed is cleared to mark that this step succeeded.
                If _inTransaction = False Then
                    _command.Connection.Close()
                Else
                    _transactionFailed = False
                End If

                DBcommand.TransactionStatus = TransactionStatus.Success
                Return True

            Catch oraEx As OracleException
                Dim exception As DBExceptionService

                ' Any execution error flags the transaction as failed and marks the command Fail.
                ' The error is then wrapped with a method tag and added to exceptions instead of
                ' being rethrown.
                _transactionFailed = True
                DBcommand.TransactionStatus = TransactionStatus.Fail
                exception = BuildOracleException(oraEx, DBcommand, "OracleService:BuildActionCommand")
                exceptions.Add(exception)
                exception = Nothing

                Return False
            Catch ex As System.Exception
                Dim exception As DBExceptionService

                _transactionFailed = True
                DBcommand.TransactionStatus = TransactionStatus.Fail
                exception = BuildException(ex, DBcommand, "Oracle:BuildActionCommand")
                exceptions.Add(exception)
                exception = Nothing

                Return False
            Finally
                ' The connection is closed and _command cleared only when no transaction is open.
                ' Inside a transaction both are kept for the calls that follow.
                If Not _inTransaction Then
                    If _command IsNot Nothing AndAlso _command.Connection.State = ConnectionState.Open Then _command.Connection.Close()
                    _command = Nothing
                End If
            End Try

        End Function

        ''' <summary>
        ''' Runs one query for a single value on the command's own connection, with no transaction
        ''' and no shared state left behind. A build failure returns the boxed Boolean False, an
        ''' execution error returns Nothing, and both add an entry to exceptions.
        ''' </summary>
        Public Function ExecuteScalarCommand(ByVal DBcommand As DBScalarCommand, ByVal exceptions As ExceptionCollection) As Object
            Try
                _command = BuildScalarCommand(DBcommand, exceptions)
                Dim result As Object

                If (_command Is Nothing) Then
                    Dim exception As DBExceptionService
                    exception = BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the SQL command", "OracleService Class", DBcommand, "BuildScalarCommand")
                    exceptions.Add(exception)
                    exception = Nothing

                    Return False
                End If

                ' ExecuteScalar gives the first column of the first row, or Nothing when the query
                ' returns no rows.
                _command.Connection.Open()
                result = _command.ExecuteScalar()

                Try
                    ' Output values are copied back exactly as in ExecuteLocalActionCommand, and
                    ' read errors are swallowed the same way.
                    For Each param As DBParameter In DBcommand.Parameters
                        If param.ParameterDirection = ParameterDirection.Output OrElse param.ParameterDirection = ParameterDirection.InputOutput Then
                            param.ParameterValue = _command.Parameters(param.ParameterName).Value
                        End If
                    Next
                Catch ex As System.Exception
                End Try

                Return result

            Catch oraEx As OracleException
                Dim exception As DBExceptionService

                exception = BuildOracleException(oraEx, DBcommand, "ExecuteActionCommand")
                exceptions.Add(exception)
                exception = Nothing

                Return Nothing
            Catch ex As System.Exception
                Dim exception As DBExceptionService

                exception = BuildException(ex, DBcommand, "ExecuteActionCommand")
                exceptions.Add(exception)
                exception = Nothing

                Return Nothing
            Finally
                ' The Finally block closes the connection whenever it is open and clears _command,
                ' on success and on error alike.
                If _command IsNot Nothing AndAlso _command.Connection.State = ConnectionState.Open Then _command.Connection.Close()
                _command = Nothing
            End Try

        End Function

        ''' <summary>
        ''' Works like ExecuteScalarCommand but runs on the shared GlobalConnection and joins the
        ''' shared transaction, in the same way as ExecuteLocalActionCommand.
        ''' </summary>
        Public Function ExecuteLocalScalarCommand(ByVal DBcommand As DBScalarCommand, ByVal exceptions As ExceptionCollection) As Object
            Dim useTransaction As Boolean

            Try
                _command = BuildScalarCommand(DBcommand, exceptions)
                Dim result As Object

                If (_command Is Nothing) Then
                    Dim exception As DBExceptionService
                    exception = BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the SQL command", "OracleService Class", DBcommand, "BuildScalarCommand")
                    exceptions.Add(exception)
                    exception = Nothing

                    Return False
                End If

                ' Here the transaction choice comes from the DBScalarCommand itself, not from the
                ' builder.
                useTransaction = DBcommand.UseTransaction

                ' Shares the connection and transaction set-up of ExecuteLocalActionCommand. The
                ' first call opens a connection and publishes it in GlobalConnection, and later
                ' calls attach to it.
                If GlobalConnection Is Nothing Then
                    _command.Connection.Open()
                    If useTransaction Then
                        _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                    End If
                    _command.Transaction = _transaction
                    _inTransaction = True
                    GlobalConnection = New OracleConnection()
                    GlobalConnection = _command.Connection
                Else
                    _command.Connection = GlobalConnection
                    If useTransaction Then
                        If _transaction Is Nothing Then
                            _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                        End If
                        _command.Transaction = _transaction
                        _inTransaction = True
                    End If
                End If

                ' The scalar runs inside the joined transaction, so it can see changes made there
                ' that are not yet committed.
                result = _command.ExecuteScalar()

                Try
                    For Each param As DBParameter In DBcommand.Parameters
                        If param.ParameterDirection = ParameterDirection.Output OrElse param.ParameterDirection = ParameterDirection.InputOutput Then
                            param.ParameterValue = _command.Parameters(param.ParameterName).Value
                        End If
                    Next
                Catch ex As System.Exception
                End Try

                Return result

            Catch oraEx As OracleException
                Dim exception As DBExceptionService

                exception = BuildOracleException(oraEx, DBcommand, "ExecuteActionCommand")
                exceptions.Add(exception)
                exception = Nothing

                Return Nothing
            Catch ex As System.Exception
                Dim exception As DBExceptionService

                exception = BuildException(ex, DBcommand, "ExecuteActionCommand")
                exceptions.Add(exception)
                exception = Nothing

                Return Nothing
            Finally
                ' Only _command is cleared. The connection is never closed here, so it stays
                ' available in GlobalConnection after success and after error.
                _command = Nothing
            End Try

        End Function

        ''' <summary>
        ''' Runs each string of DBcommand.CommandText in turn through one OracleCommand on a freshly
        ''' opened connection, optionally inside a transaction. It ignores GlobalConnection and
        ''' begins a new _transaction whenever useTransaction is set.
        ''' </summary>
        Public Function ExecuteBatchCommand(ByVal DBcommand As DBBatchCommand, ByVal exceptions As ExceptionCollection) As Boolean
            Dim useTransaction As Boolean
            Dim sqlstring As String

            Try
                'Build the OracleCommand object based on the DBCommand object
                _command = BuildBatchCommand(DBcommand, useTransaction, exceptions)

                If (_command Is Nothing) Then
                    Dim exception As DBExceptionService
                    exception = BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the SQL command", "OracleService Class", DBcommand, "OracleService:ExecuteBatchCommand")
                    exceptions.Add(exception)
                    exception = Nothing

                    Return False
                End If

                ' _inTransaction is set explicitly in both branches, so a value left by an earlier
                ' call does not change how this batch closes its connection.
                _command.Connection.Open()
                If useTransaction Then
                    _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                    _command.Transaction = _transaction
                    _inTransaction = True
                Else
                    _inTransaction = False
                End If

                ' statementFailed remembers an error when the batch keeps going without a
                ' transaction, so the final result can still be False.
                Dim statementFailed As Boolean = False
                ' With three statements where the second fails and no transaction is used, the
                ' error is recorded, the third still runs, the connection closes and False is
                ' returned. With a transaction, False is returned after the second and the third
                ' never runs.
                For Each sqlstring In DBcommand.CommandText
                    Try
                        _command.CommandText = sqlstring
                        _command.ExecuteNonQuery()

                    Catch oraEx As OracleException
                        Dim exception As DBExceptionService

                        ' Status is marked Fail as soon as any statement fails, whichever path
                        ' follows.
                        DBcommand.TransactionStatus = TransactionStatus.Fail
                        statementFailed = True
                        exception = BuildOracleException(oraEx, DBcommand, "OracleService:ExecuteBatchCommand")
                        exceptions.Add(exception)
                        exception = Nothing

                        ' Inside a transaction the first failing statement ends the batch, and the
                        ' connection stays open because the Finally block only closes when not in
                        ' a transaction. Without a transaction the error is recorded, the next
                        ' statement still runs and the batch reports failure at the end.
                        If _inTransaction Then
                            _transactionFailed = True
                            DBcommand.TransactionStatus = TransactionStatus.Fail

                            Return False
                        End If
                    Catch ex As System.Exception
                        Dim exception As DBExceptionService

                        DBcommand.TransactionStatus = TransactionStatus.Fail
                        statementFailed = True
                        exception = BuildException(ex, DBcommand, "OracleService:ExecuteBatchCommand")
                        exceptions.Add(exception)
                        exception = Nothing

                        If (_inTransaction) Then
                            _transactionFailed = True
                            DBcommand.TransactionStatus = TransactionStatus.Fail

                            Return False
                        End If
                    End Try

                Next

                ' Without a transaction the connection closes once the loop ends. Inside one it
                ' stays open, and the failure flag is cleared because every statement got through.
                If _inTransaction = False Then
                    _command.Connection.Close()
                Else
                    _transactionFailed = False
                End If

                ' Success is recorded only when every statement ran. A failed statement has
                ' already set Fail.
                If statementFailed Then Return False

                DBcommand.TransactionStatus = TransactionStatus.Success
                Return True

            Catch oraEx As OracleException
                Dim exception As DBExceptionService

                _transactionFailed = True
                DBcommand.TransactionStatus = TransactionStatus.Fail
                exception = BuildOracleException(oraEx, DBcommand, "OracleService::ExecuteBatchCommand")
                exceptions.Add(exception)
                exception = Nothing

                Return False
            Catch ex As System.Exception
                Dim exception As DBExceptionService

                _transactionFailed = True
                DBcommand.TransactionStatus = TransactionStatus.Fail
                exception = BuildException(ex, DBcommand, "OracleService::ExecuteBatchCommand")
                exceptions.Add(exception)
                exception = Nothing

                Return False
            Finally
                ' Matches ExecuteLocalActionCommand. Inside a transaction the connection and
                ' _command survive, and that includes the early Return from the statement loop.
                If Not _inTransaction Then
                    If _command IsNot Nothing AndAlso _command.Connection.State = ConnectionState.Open Then _command.Connection.Close()
                    _command = Nothing
                End If
            End Try

        End Function

        ''' <summary>
        ''' Batch counterpart of ExecuteLocalActionCommand on the shared connection. The first
        ''' failing statement ends the batch whether or not a transaction is open, and
        ''' TransactionStatus is set here only on failure.
        ''' </summary>
        Public Function ExecuteLocalBatchCommand(ByVal DBcommand As DBBatchCommand, ByVal exceptions As ExceptionCollection) As Boolean
            Dim useTransaction As Boolean
            Dim sqlstring As String

            Try
                'Build the OracleCommand object based on the DBCommand object
                _command = BuildBatchCommand(DBcommand, useTransaction, exceptions)

                If (_command Is Nothing) Then
                    Dim exception As DBExceptionService
                    exception = BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the SQL command", "OracleService Class", DBcommand, "OracleService:ExecuteBatchCommand")
                    exceptions.Add(exception)
                    exception = Nothing

                    Return False
                End If

                ' Uses the same shared-connection set-up as the other Local methods, so the
                ' statements join any transaction an earlier Local call began.
                If GlobalConnection Is Nothing Then
                    _command.Connection.Open()
                    If useTransaction Then
                        _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                    End If
                    _command.Transaction = _transaction
                    _inTransaction = True
                    GlobalConnection = New OracleConnection()
                    GlobalConnection = _command.Connection
                Else
                    _command.Connection = GlobalConnection
                    If useTransaction Then
                        If _transaction Is Nothing Then
                            _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                        End If
                        _command.Transaction = _transaction
                        _inTransaction = True
                    End If
                End If

                For Each sqlstring In DBcommand.CommandText
                    Try
                        ' The same OracleCommand is reused, and only its text changes between
                        ' statements, so it keeps its parameters and transaction.
                        _command.CommandText = sqlstring
                        _command.ExecuteNonQuery()

                    Catch oraEx As OracleException
                        Dim exception As DBExceptionService

                        DBcommand.TransactionStatus = TransactionStatus.Fail
                        exception = BuildOracleException(oraEx, DBcommand, "OracleService:ExecuteBatchCommand")
                        exceptions.Add(exception)
                        exception = Nothing

                        ' Any failing statement stops the loop. The connection is left open
                        ' because the Finally block only clears _command.
                        Return False
                    Catch ex As System.Exception
                        Dim exception As DBExceptionService

                        DBcommand.TransactionStatus = TransactionStatus.Fail
                        exception = BuildException(ex, DBcommand, "OracleService:ExecuteBatchCommand")
                        exceptions.Add(exception)
                        exception = Nothing

                        Return False
                    End Try

                Next

                Return True

            Catch oraEx As OracleException
                Dim exception As DBExceptionService

                ' Errors outside the statement loop, such as a failure to open the connection,
                ' mark the whole batch Fail.
                DBcommand.TransactionStatus = TransactionStatus.Fail
                exception = BuildOracleException(oraEx, DBcommand, "OracleService::ExecuteBatchCommand")
                exceptions.Add(exception)
                exception = Nothing

                Return False
            Catch ex As System.Exception
                Dim exception As DBExceptionService

                DBcommand.TransactionStatus = TransactionStatus.Fail
                exception = BuildException(ex, DBcommand, "OracleService::ExecuteBatchCommand")
                exceptions.Add(exception)
                exception = Nothing

                Return False
            Finally
                _command = Nothing
            End Try

        End Function

        ''' <summary>
        ''' Runs every command of the package in order under one transaction opened on the first
        ''' command's connection. Commands with UseTransaction run on that connection inside the
        ''' transaction, and the others open their own connection and run outside it. The outer
        ''' Finally commits when no failure was flagged and then closes the connection, and True is
        ''' returned only when _transactionFailed stays False.
        ''' </summary>
        Public Function ExecuteActionPackage(ByVal package As DBActionPackage, ByVal exceptions As ExceptionCollection) As Boolean
            Dim connection As OracleConnection = Nothing

            Try
                Dim useTransaction As Boolean
                ' The package needs at least one command. An empty list makes this index throw,
                ' and with no outer Catch the exception reaches the caller after the Finally block
                ' runs with connection still Nothing.
                Dim firstCommand As DBActionCommand = package.Commands(0)

                ' The first command is built here only to get a connection. It is built and
                ' executed again inside the loop below.
                _command = BuildActionCommand(firstCommand, useTransaction, exceptions)

                If (_command Is Nothing) Then
                    Dim exception As DBExceptionService
                    exception = BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the first command object", "OracleService Class", firstCommand, "OracleService:ExecuteActionPackage")
                    exceptions.Add(exception)
                    exception = Nothing

                    Return False
                End If

                connection = _command.Connection

                ' If the connection cannot be opened, False is returned. The Finally block then
                ' skips the commit because the connection is not Open.
                Try
                    connection.Open()
                Catch oraEx As OracleException
                    Dim exception As DBExceptionService

                    _transactionFailed = True
                    firstCommand.TransactionStatus = TransactionStatus.Fail
                    exception = BuildOracleException(oraEx, firstCommand, "OracleService:ExecuteActionPackage")
                    exceptions.Add(exception)
                    exception = Nothing

                    Return False
                Catch ex As System.Exception
                    Dim exception As DBExceptionService

                    _transactionFailed = True
                    firstCommand.TransactionStatus = TransactionStatus.Fail
                    exception = BuildException(ex, firstCommand, "OracleService:ExecuteActionPackage")
                    exceptions.Add(exception)
                    exception = Nothing

                    Return False
                End Try

                ' One transaction covers the whole package. _transactionFailed is reset so a flag
                ' left by an earlier call cannot block this commit.
                _transaction = connection.BeginTransaction(IsolationLevel)
                _command = Nothing
                _transactionFailed = False

                For Each actionCommand As DBActionCommand In package.Commands
                    Try
                        _command = Nothing
                        ' Each command is built anew, and useTransaction is passed back in on each
                        ' pass.
                        _command = BuildActionCommand(actionCommand, useTransaction, exceptions)

                        If (_command Is Nothing) Then
                            Dim exception As DBExceptionService
                            exception = BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the command object", "OracleService Class", actionCommand, "OracleService:ExecuteActionPackage")
                            exceptions.Add(exception)
                            exception = Nothing

                            ' The work of the commands already run is rolled back and flagged, so
                            ' the Finally block does not commit it.
                            If Not _transactionFailed Then
                                _transactionFailed = True
                                _transaction.Rollback()
                            End If
                            Return False
                        End If

                        ' Transactional commands are moved onto the package connection. The others
                        ' open the connection the builder gave them.
                        If actionCommand.UseTransaction Then
                            _command.Connection = connection
                        Else
                            _command.Connection.Open()
                        End If

                        ' Once _transactionFailed is set, later transactional commands are skipped
                        ' without any status or exception being recorded.
                        If useTransaction Then
                            If Not _transactionFailed Then
                                _command.Transaction = _transaction
                                _command.ExecuteNonQuery()

                                Try
                                    For Each param As DBParameter In actionCommand.Parameters
                                        If param.ParameterDirection = ParameterDirection.Output OrElse param.ParameterDirection = ParameterDirection.InputOutput Then
                                            param.ParameterValue = _command.Parameters(param.ParameterName).Value
                                        End If
                                    Next
                                Catch ex As System.Exception
                                End Try
                            End If
                        Else
                            ' A command outside the transaction executes and closes its own
                            ' connection at once. The values copied back afterwards are the ones
                            ' already held in the OracleCommand parameters.
                            _command.ExecuteNonQuery()
                            If _command.Connection.State = ConnectionState.Open Then _command.Connection.Close()

                            Try
                                For Each param As DBParameter In actionCommand.Parameters
                                    If param.ParameterDirection = ParameterDirection.Output OrElse param.ParameterDirection = ParameterDirection.InputOutput Then
                                        param.ParameterValue = _command.Parameters(param.ParameterName).Value
                                    End If
                                Next
                            Catch ex As System.Exception
                            End Try
                        End If

                    Catch oraEx As OracleException
                        Dim exception As DBExceptionService

                        ' Only a transactional command's error rolls back and flags the package,
                        ' and the loop still moves on to the next command. With A transactional, B
                        ' non-transactional and failing, and C transactional, B's error is
                        ' recorded, A and C are committed and True is returned.
                        If actionCommand.UseTransaction Then
                            _transaction.Rollback()
                            _transactionFailed = True
                        End If
                        actionCommand.TransactionStatus = TransactionStatus.Fail
                        exception = BuildOracleException(oraEx, actionCommand, "OracleService:ExecuteActionPackage")
                        exceptions.Add(exception)
                        exception = Nothing
                    Catch ex As System.Exception
                        Dim exception As DBExceptionService

                        If actionCommand.UseTransaction Then
                            _transaction.Rollback()
                            _transactionFailed = True
                        End If
                        actionCommand.TransactionStatus = TransactionStatus.Fail
                        exception = BuildException(ex, actionCommand, "OracleService:ExecuteActionPackage")
                        exceptions.Add(exception)
                        exception = Nothing
                    Finally
                        ' A command outside the transaction releases its own connection here,
                        ' also when it throws.
                        If _command IsNot Nothing AndAlso Not actionCommand.UseTransaction _
                            AndAlso _command.Connection.State = ConnectionState.Open Then
                            _command.Connection.Close()
                        End If
                    End Try
                Next

                ' The result follows the failure flag alone, so errors recorded for
                ' non-transactional commands do not make it False.
                If Not _transactionFailed Then
                    Return True
                End If

                Return False
            Finally
                ' This Finally also runs on every early Return. The commit is skipped once a
                ' failure was flagged.
                If connection IsNot Nothing Then
                    ' The commit needs both no flagged failure and an open connection. A rollback
                    ' that already ran has set the flag, so it is never followed by a commit.
                    If Not _transactionFailed AndAlso connection.State = ConnectionState.Open Then
                        _transaction.Commit()
                    End If
                    If connection.State = ConnectionState.Open Then connection.Close()
                End If
            End Try

        End Function

#End Region

    End Class
End Namespace

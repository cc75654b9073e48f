' Runs database work through ODBC: scalar queries, multi-statement batches, action packages and
' dataset update packages. Caught failures become entries in the caller's ExceptionCollection
' instead of being thrown. Each method builds an OdbcCommand with a Build helper, keeps it in the
' shared _command field, runs it and copies Output and InputOutput parameter values back onto the
' caller's DBParameter objects. The Local variants reuse GlobalConnection and _transaction across
' calls and never close them. The package methods run all their commands on one connection and
' transaction and commit in Finally only while _transactionFailed stays False. Because _command,
' _transaction and the flags are instance fields, calls on one instance must not overlap.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Data
Imports System.Data.Odbc
Imports System.Data.SqlTypes
Imports RalvoRix.DAL
Imports RalvoRix.Utility
Imports RalvoRix.Exception
Imports RalvoRix.Enum
Imports RalvoRix.Enum.EnumerationService

Namespace Data

    Partial Friend Class OdbcService

#Region " Execute Scalar Command "

        ''' <summary>
        ''' Runs one scalar command on its own connection, which is opened here and closed in
        ''' Finally. Returns the first column of the first row, as ExecuteScalar gives it, or
        ''' Nothing after a caught error. Output values are copied back only after a successful
        ''' execute.
        ''' </summary>
        Public Function ExecuteScalarCommand(ByVal DBcommand As DBScalarCommand, ByVal exceptions As ExceptionCollection) As Object
            Try
                '*******************************************************
                '                   Build Command Object
                '*******************************************************
                _command = Me.BuildScalarCommand(DBcommand, exceptions)
                ' A command that cannot be built is recorded as a rule exception. Nothing is
                ' opened, so Finally has no connection to close.
                If _command Is Nothing Then
                    Dim e As DBExceptionService = Me.BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the SQL command", "SqlServerService Class", DBcommand, "OdbcService:ExecuteScalarCommand")
                    exceptions.Add(e)
                    e = Nothing
                    Return False
                End If
                '*******************************************************
                '              Execute The ExecuteScalar Command
                '*******************************************************
                _command.Connection.Open()
                Dim scalar As Object = _command.ExecuteScalar()
                '*******************************************************
                '              Get Ouput Parameters Values
                '*******************************************************
                Try
                    Dim param As DBParameter
                    ' Parameters are matched by name against the built command. Any error while
                    ' copying, such as a name that is not on the command, silently stops the copy
                    ' of the remaining parameters, but the scalar is still returned.
                    For Each param In DBcommand.Parameters
                        If param.ParameterDirection = ParameterDirection.Output OrElse _
                           param.ParameterDirection = ParameterDirection.InputOutput Then
                            param.ParameterValue = _command.Parameters(param.ParameterName).Value
                        End If
                    Next
                Catch
                End Try
                Return scalar
                '*******************************************************
            Catch e As OdbcException
                ' Driver errors and all other errors are both turned into DBExceptionService
                ' entries. The caller sees Nothing plus a new item in exceptions, never a thrown
                ' exception.
                Dim ex As DBExceptionService = Me.BuildOdbcException(e, DBcommand, "OdbcService:ExecuteScalarCommand")
                exceptions.Add(ex)
                ex = Nothing
                Return Nothing
            Catch e As System.Exception
                Dim ex As DBExceptionService = Me.BuildException(e, DBcommand, "OdbcService:ExecuteScalarCommand")
                exceptions.Add(ex)
                ex = Nothing
                Return Nothing
            Finally
                ' Closing here covers both the success path and the error path. Clearing _command
                ' stops the next call on this instance from seeing this command.
                If Not _command Is Nothing AndAlso _command.Connection.State = ConnectionState.Open _
                Then _command.Connection.Close()
                _command = Nothing
            End Try
        End Function

        ''' <summary>
        ''' Runs a scalar command on the instance's long-lived GlobalConnection. The first local
        ''' call opens the command's own connection, and that connection then becomes
        ''' GlobalConnection. Finally does not close it, so it and any transaction started here stay
        ''' open for later local calls.
        ''' </summary>
        Public Function ExecuteLocalScalarCommand(ByVal DBcommand As DBScalarCommand, ByVal exceptions As ExceptionCollection) As Object
            Try
                '*******************************************************
                '                   Build Command Object
                '*******************************************************
                _command = Me.BuildScalarCommand(DBcommand, exceptions)
                If _command Is Nothing Then
                    Dim e As DBExceptionService = Me.BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the SQL command", "SqlServerService Class", DBcommand, "OdbcService:ExecuteScalarCommand")
                    exceptions.Add(e)
                    e = Nothing
                    Return False
                End If
                '*******************************************************
                '                Assign To Connection
                '*******************************************************
                Dim UseTransaction As Boolean
                UseTransaction = DBcommand.UseTransaction
                ' First local call: the command's connection becomes the shared one. A transaction
                ' is begun only when DBcommand.UseTransaction is set, and it is stored in
                ' _transaction.
                If Me.GlobalConnection Is Nothing Then
                    _command.Connection.Open()
                    If UseTransaction Then
                        _transaction = _command.Connection.BeginTransaction(Me.IsolationLevel)
                    End If
                    ' When no transaction was begun on this call, this assigns whatever
                    ' _transaction already holds. _inTransaction is set on this branch either way.
                    _command.Transaction = _transaction
                    _inTransaction = True
                    Me.GlobalConnection = New OdbcConnection
                    Me.GlobalConnection = _command.Connection
                Else
                    ' Later local calls run on the existing GlobalConnection. A transaction
                    ' already in _transaction is reused, so several local commands can share one
                    ' transaction; a new one is begun only when none exists yet.
                    _command.Connection = Me.GlobalConnection
                    If UseTransaction Then
                        If _transaction Is Nothing Then
                            _transaction = _command.Connection.BeginTransaction(Me.IsolationLevel)
                        End If
                        _command.Transaction = _transaction
                        _inTransaction = True
                    End If
                End If
                '*******************************************************
                '              Execute The ExecuteScalar Command
                '*******************************************************
                Dim scalar As Object = _command.ExecuteScalar()
                '*******************************************************
                '              Get Ouput Parameters Values
                '*******************************************************
                Try
                    Dim param As DBParameter
                    ' Same copy-back as in ExecuteScalarCommand: matched by name, and any failure
                    ' quietly ends the copy.
                    For Each param In DBcommand.Parameters
                        If param.ParameterDirection = ParameterDirection.Output OrElse _
                           param.ParameterDirection = ParameterDirection.InputOutput Then
                            param.ParameterValue = _command.Parameters(param.ParameterName).Value
                        End If
                    Next
                Catch
                End Try
                Return scalar
                '*******************************************************
            Catch e As OdbcException
                Dim ex As DBExceptionService = Me.BuildOdbcException(e, DBcommand, "OdbcService:ExecuteScalarCommand")
                exceptions.Add(ex)
                ex = Nothing
                Return Nothing
            Catch e As System.Exception
                Dim ex As DBExceptionService = Me.BuildException(e, DBcommand, "OdbcService:ExecuteScalarCommand")
                exceptions.Add(ex)
                ex = Nothing
                Return Nothing
            Finally
                ' Only the command reference is dropped. The connection and transaction stay as
                ' GlobalConnection and _transaction for the next local call.
                _command = Nothing
            End Try
        End Function

#End Region

#Region " Execute Batch Command "

        ''' <summary>
        ''' Runs every statement text in DBcommand.CommandText, in order, through one OdbcCommand
        ''' whose CommandText is swapped for each statement. With a transaction, the first failure
        ''' stops the batch, and the connection, _command and _transaction are left in place;
        ''' nothing in this method commits or rolls back. Without a transaction, every statement is
        ''' tried and the connection is closed at the end. Returns True and sets TransactionStatus
        ''' to Success only when no statement failed.
        ''' </summary>
        Public Function ExecuteBatchCommand(ByVal DBcommand As DBBatchCommand, _
                                            ByVal exceptions As ExceptionCollection) As Boolean
            Try
                '*************************************************************************
                '                       build command objects
                '*************************************************************************
                Dim UseTransaction As Boolean
                Try
                    ' BuildBatchCommand is given UseTransaction, and the value it leaves there
                    ' decides below whether a transaction is begun.
                    _command = Me.BuildBatchCommand(DBcommand, UseTransaction, exceptions)
                    If _command Is Nothing Then
                        Dim exError As DBExceptionService = Me.BuildRuleException(ExceptionNumberType.GeneralException, _
                                                            "Failed to generate the SQL command", _
                                                            "SqlServerService Class", _
                                                            DBcommand, _
                                                            "OdbcService:ExecuteBatchCommand")
                        exceptions.Add(exError)
                        exError = Nothing
                        Return False
                    End If
                    '**********************************************************
                    '               open connection
                    '**********************************************************
                    _command.Connection.Open()
                    '*******************************************************
                    '              Begin Transaction If Required
                    '*******************************************************
                    If UseTransaction Then
                        ' Every statement in the loop runs under this one transaction, because the
                        ' same command object is reused for each text.
                        _transaction = _command.Connection.BeginTransaction(Me.IsolationLevel)
                        _command.Transaction = _transaction
                        _inTransaction = True
                    Else
                        _inTransaction = False
                    End If
                    '**********************************************************
                    '               execute batch command
                    '**********************************************************
                    Dim commandText As String
                    ' Kept apart from TransactionStatus so the non-transactional path can keep
                    ' going after a failure and still report False at the end.
                    Dim batchFailed As Boolean = False
                    ' Without a transaction, a failing statement is recorded and the loop goes on.
                    ' For example, with 3 statements where the 2nd fails, the 1st and 3rd still
                    ' run, the status stays Fail and False is returned, with one entry in
                    ' exceptions.
                    For Each commandText In DBcommand.CommandText
                        ' Each statement has its own handler, so an error in one is recorded
                        ' against the whole DBcommand without leaving the loop on the
                        ' non-transactional path.
                        Try
                            _command.CommandText = commandText
                            _command.ExecuteNonQuery()
                        Catch ex As OdbcException
                            DBcommand.TransactionStatus = TransactionStatus.Fail
                            batchFailed = True
                            Dim exDB As DBExceptionService = Me.BuildOdbcException(ex, _
                                                                               DBcommand, _
                                                                               "OdbcService:ExecuteBatchCommand")
                            exceptions.Add(exDB)
                            exDB = Nothing
                            ' In a transaction the batch stops at the first failing statement. For
                            ' example, with 3 statements where the 2nd fails, only the 1st has
                            ' run, the 3rd never runs, and _transactionFailed is set for whoever
                            ' ends the transaction.
                            If _inTransaction Then
                                _transactionFailed = True
                                DBcommand.TransactionStatus = TransactionStatus.Fail
                                Return False
                            End If
                        Catch ex As System.Exception
                            DBcommand.TransactionStatus = TransactionStatus.Fail
                            batchFailed = True
                            Dim exDB As DBExceptionService = Me.BuildException(ex, _
                                                                               DBcommand, _
                                                                               "OdbcService:ExecuteBatchCommand")
                            exceptions.Add(exDB)
                            exDB = Nothing
                            If _inTransaction Then
                                _transactionFailed = True
                                DBcommand.TransactionStatus = TransactionStatus.Fail
                                Return False
                            End If
                        End Try
                    Next
                    ' Without a transaction the connection is done and closed. With one, it stays
                    ' open so the pending transaction can still be finished, and
                    ' _transactionFailed is cleared to mark this batch as good.
                    If Not _inTransaction Then
                        _command.Connection.Close()
                    Else
                        _transactionFailed = False
                    End If

                    ' A batch with any failed statement returns False even though the later
                    ' statements ran. TransactionStatus was already set to Fail in the loop.
                    If batchFailed Then Return False
                    DBcommand.TransactionStatus = TransactionStatus.Success
                    Return True
                Catch exDB As OdbcException
                    ' Reached by failures outside the per-statement handlers, such as opening the
                    ' connection or beginning the transaction. These are always recorded as a
                    ' failed transaction.
                    _transactionFailed = True
                    DBcommand.TransactionStatus = TransactionStatus.Fail
                    Dim exError As DBExceptionService = Me.BuildOdbcException(exDB, _
                                                                              DBcommand, _
                                                                              "OdbcService:ExecuteBatchCommand")
                    exceptions.Add(exError)
                    exError = Nothing
                    Return False
                Catch ex As System.Exception
                    _transactionFailed = True
                    DBcommand.TransactionStatus = TransactionStatus.Fail
                    Dim exError As DBExceptionService = Me.BuildException(ex, _
                                                                          DBcommand, _
                                                                          "OdbcService:ExecuteBatchCommand")
                    exceptions.Add(exError)
                    exError = Nothing
                    Return False
                End Try
            Finally
                ' When a transaction is pending, the connection and _command must survive this
                ' call. They are closed and cleared only on the non-transactional path.
                If Not _inTransaction Then
                    If Not _command Is Nothing AndAlso _command.Connection.State = ConnectionState.Open Then _command.Connection.Close()
                    _command = Nothing
                End If
            End Try
        End Function

        ''' <summary>
        ''' Batch counterpart of ExecuteLocalScalarCommand: the statements run on GlobalConnection,
        ''' creating it from the command's connection on the first call, and may join an existing
        ''' _transaction. Unlike ExecuteBatchCommand, the first failing statement ends the batch
        ''' whether or not a transaction is in use. TransactionStatus is set only on failure; a
        ''' success leaves it as it was.
        ''' </summary>
        Public Function ExecuteLocalBatchCommand(ByVal DBcommand As DBBatchCommand, _
                                                 ByVal exceptions As ExceptionCollection) As Boolean
            Try
                '*************************************************************************
                '                       build command objects
                '*************************************************************************
                Dim UseTransaction As Boolean
                Try
                    _command = Me.BuildBatchCommand(DBcommand, UseTransaction, exceptions)
                    If _command Is Nothing Then
                        Dim exError As DBExceptionService = Me.BuildRuleException(ExceptionNumberType.GeneralException, _
                                                            "Failed to generate the SQL command", _
                                                            "SqlServerService Class", _
                                                            DBcommand, _
                                                            "OdbcService:ExecuteBatchCommand")
                        exceptions.Add(exError)
                        exError = Nothing
                        Return False
                    End If
                    '****************************************************************
                    '           Assign the command to our global connection if
                    '           there is one. If there is no global connection,
                    '           generate one.
                    '****************************************************************
                    If Me.GlobalConnection Is Nothing Then
                        ' First local call: this connection is opened and then kept as
                        ' GlobalConnection, with a transaction only when UseTransaction came back
                        ' set.
                        _command.Connection.Open()
                        If UseTransaction Then
                            _transaction = _command.Connection.BeginTransaction(Me.IsolationLevel)
                        End If
                        _command.Transaction = _transaction
                        _inTransaction = True
                        Me.GlobalConnection = New OdbcConnection()
                        Me.GlobalConnection = _command.Connection
                    Else
                        ' Reuses the shared connection and joins the open transaction, beginning
                        ' one only if none is held yet.
                        _command.Connection = Me.GlobalConnection
                        If UseTransaction Then
                            If _transaction Is Nothing Then
                                _transaction = _command.Connection.BeginTransaction(Me.IsolationLevel)
                            End If
                            _command.Transaction = _transaction
                            _inTransaction = True
                        End If
                    End If
                    '**********************************************************
                    '               execute batch command
                    '**********************************************************
                    Dim commandText As String
                    ' For example, with 3 statements where the 2nd fails, only the 1st has run
                    ' when False is returned, and exceptions gains one entry.
                    For Each commandText In DBcommand.CommandText
                        Try
                            _command.CommandText = commandText
                            _command.ExecuteNonQuery()
                        Catch ex As OdbcException
                            DBcommand.TransactionStatus = TransactionStatus.Fail
                            Dim exDB As DBExceptionService = Me.BuildOdbcException(ex, _
                                                                               DBcommand, _
                                                                               "OdbcService:ExecuteBatchCommand")
                            exceptions.Add(exDB)
                            exDB = Nothing
                            Return False
                        Catch ex As System.Exception
                            DBcommand.TransactionStatus = TransactionStatus.Fail
                            Dim exDB As DBExceptionService = Me.BuildException(ex, _
                                                                               DBcommand, _
                                                                               "OdbcService:ExecuteBatchCommand")
                            exceptions.Add(exDB)
                            exDB = Nothing
                            Return False
                        End Try
                    Next
                    ' True means every statement text ran without error.
                    Return True
                Catch exDB As OdbcException
                    DBcommand.TransactionStatus = TransactionStatus.Fail
                    Dim exError As DBExceptionService = Me.BuildOdbcException(exDB, _
                                                                              DBcommand, _
                                                                              "OdbcService:ExecuteBatchCommand")
                    exceptions.Add(exError)
                    exError = Nothing
                    Return False
                Catch ex As System.Exception
                    DBcommand.TransactionStatus = TransactionStatus.Fail
                    Dim exError As DBExceptionService = Me.BuildException(ex, _
                                                                          DBcommand, _
                                                                          "OdbcService:ExecuteBatchCommand")
                    exceptions.Add(exError)
                    exError = Nothing
                    Return False
                End Try
            Finally
                ' Only _command is released. GlobalConnection and _transaction outlive the call.
                _command = Nothing
            End Try
        End Function

#End Region

#Region " Execute Action Package "

        ''' <summary>
        ''' Runs a list of action commands under one transaction on one connection taken from the
        ''' first command. Commands flagged for the transaction share that connection. Others open
        ''' and close their own connection and are not rolled back. After the first transactional
        ''' failure the transaction is rolled back and later transactional commands are skipped,
        ''' while non-transactional ones still run. Finally commits only when _transactionFailed is
        ''' still False, then closes the shared connection.
        ''' </summary>
        Public Function ExecuteActionPackage(ByVal package As DBActionPackage, _
                                              ByVal exceptions As ExceptionCollection) As Boolean
            Dim UseTransaction As Boolean
            Dim Connection As OdbcConnection = Nothing
            Try
                Dim command As DBActionCommand
                ' The outer block has only a Finally, so an empty Commands list, or
                ' BeginTransaction failing, ends up as an exception thrown to the caller after
                ' Finally has run.
                command = package.Commands(0)
                '******************************************************************
                '              build the first command to open the 
                '              connection object
                '******************************************************************
                _command = Me.BuildActionCommand(command, UseTransaction, exceptions)
                If _command Is Nothing Then
                    Dim exError As DBExceptionService = Me.BuildRuleException(ExceptionNumberType.GeneralException, _
                                                       "Failed to generate the first command object", _
                                                       "OdbcService Class", _
                                                       command, _
                                                       "OdbcService:ExecuteActionPackage")
                    exceptions.Add(exError)
                    exError = Nothing
                    Return False
                End If
                ' This connection is kept for the whole package and is what Finally commits on and
                ' closes.
                Connection = _command.Connection
                Try
                    Connection.Open()
                Catch exDB As OdbcException
                    ' Setting the flag here stops Finally from trying to commit when no
                    ' transaction was ever begun.
                    _transactionFailed = True
                    command.TransactionStatus = TransactionStatus.Fail
                    Dim exError As DBExceptionService = Me.BuildOdbcException(exDB, _
                                                                              command, _
                                                                              "OdbcService:ExecuteActionPackage")
                    exceptions.Add(exError)
                    exError = Nothing
                    Return False
                Catch ex As System.Exception
                    _transactionFailed = True
                    command.TransactionStatus = TransactionStatus.Fail
                    Dim exError As DBExceptionService = Me.BuildException(ex, _
                                                                         command, _
                                                                         "OdbcService:ExecuteActionPackage")
                    exceptions.Add(exError)
                    exError = Nothing
                    Return False
                End Try
                '*************************************************************
                '          begin the transaction
                '*************************************************************
                _transaction = Connection.BeginTransaction(Me.IsolationLevel)
                ' The first command was built only to obtain the connection. It is discarded here
                ' and built again in the loop, where it actually runs.
                _command = Nothing
                ' Cleared only now, so that a value left by an earlier call cannot block the
                ' commit of this package.
                _transactionFailed = False
                '*************************************************************
                '          run through the remaining commands
                '*************************************************************
                For Each command In package.Commands
                    ' The loop starts again from Commands(0), so the first command is executed
                    ' exactly once, inside the loop.
                    Try

                        _command = Nothing
                        ' Each command gets a fresh OdbcCommand. The local UseTransaction is
                        ' written by this call, so it follows the current command.
                        _command = Me.BuildActionCommand(command, UseTransaction, exceptions)
                        If _command Is Nothing Then
                            Dim exError As DBExceptionService = Me.BuildRuleException(ExceptionNumberType.GeneralException, _
                                                               "Failed to generate the command object", _
                                                               "OdbcService Class", _
                                                               command, _
                                                               "OdbcService:ExecuteActionPackage")
                            exceptions.Add(exError)
                            exError = Nothing
                            ' A build failure ends the whole package. The rollback is skipped when
                            ' a previous failure already rolled the transaction back.
                            If Not _transactionFailed Then _transaction.Rollback()
                            _transactionFailed = True
                            Return False
                        End If
                        ' command.UseTransaction picks the connection: the shared, transactional
                        ' one, or the command's own connection opened just for this command.
                        If command.UseTransaction Then
                            _command.Connection = Connection
                        Else
                            _command.Connection.Open()
                        End If
                        ' The local UseTransaction, not command.UseTransaction, picks the
                        ' execution path. Once the transaction has failed, the GoTo skips
                        ' transactional commands to the end of the loop body.
                        If UseTransaction Then
                            If _transactionFailed Then
                                GoTo NextCommand
                            End If
                            _command.Transaction = _transaction
                            ' Runs inside the package transaction, so nothing is durable until the
                            ' commit in Finally.
                            _command.ExecuteNonQuery()
                            '*******************************************************
                            '              Get Ouput Parameters Values
                            '*******************************************************
                            Try
                                Dim param As DBParameter
                                For Each param In command.Parameters
                                    If param.ParameterDirection = ParameterDirection.Output OrElse _
                                      param.ParameterDirection = ParameterDirection.InputOutput Then
                                        param.ParameterValue = _command.Parameters(param.ParameterName).Value
                                    End If
                                Next
                            Catch
                            End Try
                        Else
                            ' This path does not check _transactionFailed, so non-transactional
                            ' commands still run after an earlier transactional failure.
                            _command.ExecuteNonQuery()
                            ' The command's own connection is closed before the copy-back. Output
                            ' values are read from the command's parameter objects, not from the
                            ' connection.
                            If _command.Connection.State = ConnectionState.Open _
                            Then _command.Connection.Close()
                            '*******************************************************
                            '              Get Ouput Parameters Values
                            '*******************************************************
                            Try
                                Dim param As DBParameter
                                For Each param In command.Parameters
                                    If param.ParameterDirection = ParameterDirection.Output OrElse _
                                      param.ParameterDirection = ParameterDirection.InputOutput Then
                                        param.ParameterValue = _command.Parameters(param.ParameterName).Value
                                    End If
                                Next
                            Catch
                            End Try
                        End If
                    Catch exDB As OdbcException
                        '- if we fail at the first step there's
                        '  no need to rollback
                        If Not command.UseTransaction AndAlso Not _command Is Nothing AndAlso _
                           _command.Connection.State = ConnectionState.Open Then _command.Connection.Close()
                        ' A transactional failure rolls back everything done so far in the
                        ' package. The loop carries on, so later non-transactional commands can
                        ' still run and further errors are still recorded.
                        If command.UseTransaction Then
                            _transaction.Rollback()
                            _transactionFailed = True
                        End If
                        ' Only the failing command is marked Fail. The package result comes from
                        ' _transactionFailed.
                        command.TransactionStatus = TransactionStatus.Fail
                        Dim exError As DBExceptionService = Me.BuildOdbcException(exDB, _
                                                                                  command, _
                                                                                  "OdbcService:ExecuteActionPackage")
                        exceptions.Add(exError)
                        exError = Nothing
                    Catch ex As System.Exception
                        '- if we fail at the first step there's
                        '  no need to rollback
                        If Not command.UseTransaction AndAlso Not _command Is Nothing AndAlso _
                           _command.Connection.State = ConnectionState.Open Then _command.Connection.Close()
                        If command.UseTransaction Then
                            _transaction.Rollback()
                            _transactionFailed = True
                        End If
                        command.TransactionStatus = TransactionStatus.Fail
                        Dim exError As DBExceptionService = Me.BuildException(ex, _
                                                           command, _
                                                           "OdbcService:ExecuteActionPackage")
                        exceptions.Add(exError)
                        exError = Nothing
                    End Try
' Target of the GoTo that skips transactional commands once the transaction has failed.
NextCommand:
                Next
                ' For example, with commands A, B and C all transactional and B failing, the
                ' transaction is rolled back at B, C is skipped, the result is False and nothing
                ' is committed.
                If Not _transactionFailed Then
                    Return True
                Else : Return False
                End If

            Finally
                ' Every Return in the Try leaves through here, so the commit depends only on
                ' _transactionFailed. A build failure partway through the loop rolls back and sets
                ' the flag, so the commands that already ran are not committed.
                If Not _transactionFailed Then
                    ' Commit happens only here, after the loop, and only while the shared
                    ' connection is still open.
                    If Not Connection Is Nothing AndAlso Connection.State = ConnectionState.Open Then _
                    _transaction.Commit()
                End If
                ' Closing the shared connection after the commit, or without one, ends this
                ' package's use of it.
                If Not Connection Is Nothing AndAlso Connection.State = ConnectionState.Open Then _
                Connection.Close()
            End Try
        End Function

#End Region

#Region " ExecuteUpdatePackage "

        ''' <summary>
        ''' Writes the changes held in a DataSet back to the database, one select command at a time.
        ''' Each command's table is pushed through a single OdbcDataAdapter whose select command
        ''' comes from the package and whose insert, update and delete commands come from an
        ''' OdbcCommandBuilder or from the package. Transactional commands share one connection and
        ''' transaction and stop the package's later transactional updates once one fails.
        ''' Non-transactional updates keep row errors on the rows, and Finally gathers every row
        ''' error in the DataSet into exceptions.
        ''' </summary>
        Public Function ExecuteUpdatePackage(ByVal package As DBSelectPackage, _
                                             ByVal dataSet As DataSet, _
                                             ByVal exceptions As ExceptionCollection) As Boolean
            ' Filled by BuildSelectCommand with the DataSet table that each command's Update call
            ' writes.
            Dim tableName As String = Nothing
            ' One adapter serves every command in the package, so its commands and handler are
            ' reset for each command in the loop.
            Dim adapter As New OdbcDataAdapter()
            Dim commandBuilder As OdbcCommandBuilder = Nothing
            Dim UseTransaction As Boolean
            Dim Connection As OdbcConnection = Nothing
            Dim numOfRecords As Integer

            Try
                Dim command As DBSelectCommand
                ' As in ExecuteActionPackage, an empty Commands list throws to the caller, because
                ' the outer block has only Finally.
                command = package.Commands(0)
                '******************************************************************
                '              build the first command to open the 
                '              connection object
                '******************************************************************
                _command = Me.BuildSelectCommand(command, tableName, numOfRecords, exceptions)
                If _command Is Nothing Then
                    Dim exError As DBExceptionService = Me.BuildRuleException(ExceptionNumberType.GeneralException, _
                                                       "Failed to generate the first command object", _
                                                       "OdbcService Class", _
                                                       command, _
                                                       "OdbcService:ExecuteUpdatePackage")
                    exceptions.Add(exError)
                    exError = Nothing
                    Return False
                End If
                ' The connection of the first select command becomes the shared transactional
                ' connection for the package.
                Connection = _command.Connection
                Try
                    Connection.Open()
                Catch exDB As OdbcException
                    ' Marked failed so that Finally does not try to commit when no transaction was
                    ' begun.
                    _transactionFailed = True
                    command.TransactionStatus = TransactionStatus.Fail
                    Dim exError As DBExceptionService = Me.BuildOdbcException(exDB, _
                                                                              command, _
                                                                              "OdbcService:ExecuteUpdatePackage")
                    exceptions.Add(exError)
                    exError = Nothing
                    Return False
                Catch ex As System.Exception
                    _transactionFailed = True
                    command.TransactionStatus = TransactionStatus.Fail
                    Dim exError As DBExceptionService = Me.BuildException(ex, _
                                                        command, _
                                                        "SqlServerService:ExecuteUpdatePackage")
                    exceptions.Add(exError)
                    exError = Nothing
                    Return False
                End Try
                '*************************************************************
                '          begin the transaction
                '*************************************************************
                _transaction = Connection.BeginTransaction(Me.IsolationLevel)
                _command = Nothing
                ' Cleared only once the transaction exists, so a flag left from an earlier call
                ' does not block this package's commit.
                _transactionFailed = False
                '*************************************************************
                '          run through the remaining commands
                '*************************************************************
                For Each command In package.Commands
                    Try
                        _command = Nothing
                        ' Building again from Commands(0) means the first command is also updated
                        ' here, and tableName is refreshed for every command.
                        _command = Me.BuildSelectCommand(command, tableName, numOfRecords, exceptions)
                        If _command Is Nothing Then
                            Dim exError As DBExceptionService = Me.BuildRuleException(ExceptionNumberType.GeneralException, _
                                                               "Failed to generate the command object", _
                                                               "OdbcService Class", _
                                                               command, _
                                                               "OdbcService:ExecuteUpdatePackage")
                            exceptions.Add(exError)
                            exError = Nothing
                            If Not _transactionFailed Then _transaction.Rollback()
                            _transactionFailed = True
                            Return False
                        End If
                        ' Transactional commands use the shared connection; the others open their
                        ' own connection for this update only.
                        If command.UseTransaction Then
                            _command.Connection = Connection
                        Else
                            _command.Connection.Open()
                        End If
                        adapter.SelectCommand = _command
                        ' Clears the previous command's explicit insert, update and delete
                        ' commands, which would otherwise still be on the shared adapter for this
                        ' table.
                        adapter.InsertCommand = Nothing
                        adapter.UpdateCommand = Nothing
                        adapter.DeleteCommand = Nothing
                        commandBuilder = Nothing
                        ' The builder supplies insert, update and delete commands from
                        ' SelectCommand. Any of them set explicitly from the package below take
                        ' their place for this command only.
                        commandBuilder = New OdbcCommandBuilder(adapter)
                        If Not command.InsertCommand Is Nothing Then
                            Dim insertCommand As OdbcCommand
                            Dim useInsertTran As Boolean
                            ' If an explicit command cannot be built, the builder's generated
                            ' command stays in use for that operation. Only the exceptions filled
                            ' in by BuildAdapterCommand show that anything failed.
                            insertCommand = BuildAdapterCommand(command.InsertCommand, useInsertTran, exceptions)
                            If Not insertCommand Is Nothing Then
                                insertCommand.Connection = _command.Connection
                                ' Explicit commands join the package transaction only for
                                ' transactional select commands; otherwise they run on the
                                ' command's own connection without one.
                                If command.UseTransaction Then insertCommand.Transaction = _transaction
                                adapter.InsertCommand = insertCommand
                            End If
                        End If
                        If Not command.UpdateCommand Is Nothing Then
                            Dim updateCommand As OdbcCommand
                            Dim useUpdateTran As Boolean
                            updateCommand = BuildAdapterCommand(command.UpdateCommand, useUpdateTran, exceptions)
                            If Not updateCommand Is Nothing Then
                                updateCommand.Connection = _command.Connection
                                If command.UseTransaction Then updateCommand.Transaction = _transaction
                                adapter.UpdateCommand = updateCommand
                            End If
                        End If
                        If Not command.DeleteCommand Is Nothing Then
                            Dim deleteCommand As OdbcCommand
                            Dim useDeleteTran As Boolean
                            deleteCommand = BuildAdapterCommand(command.DeleteCommand, useDeleteTran, exceptions)
                            If Not deleteCommand Is Nothing Then
                                deleteCommand.Connection = _command.Connection
                                If command.UseTransaction Then deleteCommand.Transaction = _transaction
                                adapter.DeleteCommand = deleteCommand
                            End If
                        End If
                        If command.UseTransaction Then
                            ' Once an earlier transactional update has failed, later transactional
                            ' commands are skipped and their rows stay unsaved in the DataSet.
                            If _transactionFailed Then
                                GoTo NextCommand
                            End If
                            _command.Transaction = _transaction
                            ' Removing before adding keeps exactly one OnRowUpdated subscription
                            ' on the shared adapter, however many commands pass through here;
                            ' removing a handler that is not attached has no effect.
                            RemoveHandler adapter.RowUpdated, AddressOf OnRowUpdated
                            AddHandler adapter.RowUpdated, AddressOf OnRowUpdated
                            ' ContinueUpdateOnError is cleared on this path, so a row error
                            ' throws and is handled by the rollback below.
                            adapter.ContinueUpdateOnError = False
                            ' Sends the inserted, changed and deleted rows of the table named
                            ' tableName through the adapter's commands.
                            adapter.Update(dataSet, tableName)
                            '*******************************************************
                            '              Get Ouput Parameters Values
                            '*******************************************************
                            Try
                                Dim param As DBParameter
                                For Each param In command.Parameters
                                    If param.ParameterDirection = ParameterDirection.Output OrElse _
                                       param.ParameterDirection = ParameterDirection.InputOutput Then
                                        param.ParameterValue = _command.Parameters(param.ParameterName).Value
                                    End If
                                Next
                            Catch
                            End Try
                        Else
                            ' Row errors are written to each row's RowError instead of stopping
                            ' the update, and are collected into exceptions in Finally. The
                            ' adapter is shared; transactional commands set it back to False
                            ' before their own update.
                            adapter.ContinueUpdateOnError = True
                            RemoveHandler adapter.RowUpdated, AddressOf OnRowUpdated
                            AddHandler adapter.RowUpdated, AddressOf OnRowUpdated
                            ' Runs on the command's own connection with no transaction, so rows
                            ' that succeed stay saved whatever happens to later commands.
                            adapter.Update(dataSet, tableName)

                            ' Closed before the output values are copied, as in
                            ' ExecuteActionPackage; the values are read from the parameter
                            ' objects.
                            If _command.Connection.State = ConnectionState.Open _
                            Then _command.Connection.Close()
                            '*******************************************************
                            '              Get Ouput Parameters Values
                            '*******************************************************
                            Try
                                Dim param As DBParameter
                                For Each param In command.Parameters
                                    If param.ParameterDirection = ParameterDirection.Output OrElse _
                                      param.ParameterDirection = ParameterDirection.InputOutput Then
                                        param.ParameterValue = _command.Parameters(param.ParameterName).Value
                                    End If
                                Next
                            Catch
                            End Try
                        End If
                    Catch exDB As OdbcException
                        'if we fail at the first step there's
                        'no need to rollback
                        If Not command.UseTransaction AndAlso Not _command Is Nothing AndAlso _
                           _command.Connection.State = ConnectionState.Open Then _command.Connection.Close()
                        ' A transactional failure rolls back every transactional update so far and
                        ' sets the flag that skips later transactional commands.
                        If command.UseTransaction Then
                            _transaction.Rollback()
                            _transactionFailed = True
                        End If
                        ' The failing command is marked Fail and its error recorded, and the loop
                        ' carries on with the next command.
                        command.TransactionStatus = TransactionStatus.Fail
                        Dim exError As DBExceptionService = Me.BuildOdbcException(exDB, _
                                                            command, _
                                                            "OdbcService:ExecuteUpdatePackage")
                        exceptions.Add(exError)
                        exError = Nothing
                    Catch ex As System.Exception
                        'if we fail at the first step there's
                        'no need to rollback
                        If Not command.UseTransaction AndAlso Not _command Is Nothing AndAlso _
                           _command.Connection.State = ConnectionState.Open Then _command.Connection.Close()
                        If command.UseTransaction Then
                            _transaction.Rollback()
                            _transactionFailed = True
                        End If
                        command.TransactionStatus = TransactionStatus.Fail
                        Dim exError As DBExceptionService = Me.BuildException(ex, _
                                                            command, _
                                                            "OdbcService:ExecuteUpdatePackage")
                        exceptions.Add(exError)
                        exError = Nothing
                    End Try
' Target of the GoTo that skips transactional commands after a failure.
NextCommand:
                Next
                ' For example, with two transactional commands where the first update throws, the
                ' transaction is rolled back, the second is skipped and False is returned.
                If Not _transactionFailed Then
                    Return True
                Else : Return False
                End If
            Finally
                ' Commits only when no transactional step failed and the shared connection is
                ' still open.
                If Not _transactionFailed Then
                    If Not Connection Is Nothing AndAlso Connection.State = ConnectionState.Open Then _
                    _transaction.Commit()
                End If
                If Not Connection Is Nothing AndAlso Connection.State = ConnectionState.Open Then _
                Connection.Close()
                ' Rows of every table in the dataset are scanned. Row errors carry no number or
                ' line, so both are reported as 0.
                If dataSet.HasErrors Then
                    ' Runs after the commit or rollback, so rows kept with errors by
                    ' ContinueUpdateOnError are reported whatever the overall result.
                    Dim objRow As DataRow
                    Dim objTable As DataTable
                    For Each objTable In dataSet.Tables
                        For Each objRow In objTable.Rows
                            If objRow.HasErrors Then
                                ' A plain ExceptionService is used here because a row error is
                                ' only text on the row, with no OdbcException behind it.
                                Dim exError As New ExceptionService
                                exError.Message = objRow.RowError
                                exError.ErrorSource = "ExecuteUpdatePackage"
                                exError.LineNumber = 0
                                exError.ErrorNumber = 0
                                exceptions.Add(exError)
                            End If
                        Next
                    Next
                End If
                ' Detaches the handler added in the loop before the adapter reference is dropped.
                RemoveHandler adapter.RowUpdated, AddressOf OnRowUpdated
                adapter = Nothing
            End Try
        End Function

#End Region

    End Class

End Namespace

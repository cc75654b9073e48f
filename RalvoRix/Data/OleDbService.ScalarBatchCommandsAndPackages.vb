' Runs scalar queries, batches of non-query statements, and packages of action or data-adapter
' commands against an OLE DB source, and records each failure in a caller-supplied
' ExceptionCollection rather than throwing it. Each method builds its OleDbCommand through a Build
' helper and keeps it in the shared _command field, which it clears when done. The "Local"
' variants keep one open connection in GlobalConnection across calls and may leave a transaction
' open in _transaction, while the other single-command methods open and close their own
' connection. The package methods open one connection and one transaction from the first command
' and run every command in order. After a transactional failure they roll back, and they commit in
' Finally only when _transactionFailed is still False. Because _command and the transaction fields
' belong to the instance, two calls running at once on one instance would overwrite each other's
' state.
Imports System.Data.OleDb
Imports RalvoRix.Config
Imports RalvoRix.Exception
Imports RalvoRix.Enum
Imports RalvoRix.Enum.EnumerationService

Namespace Data
    Partial Friend Class OleDbService
#Region "Scalar Functions"
        ''' <summary>
        ''' Returns whatever ExecuteScalar yields, which is the first column of the first row. It
        ''' returns Nothing when execution throws, and the Boolean False boxed as Object when the
        ''' command could not be built. It opens its own connection and closes it in Finally on
        ''' every path.
        ''' </summary>
        Public Function ExecuteScalarCommand(ByVal DBcommand As DBScalarCommand, ByVal exceptions As ExceptionCollection) As Object

            Try
                ' BuildScalarCommand also receives the exceptions collection, so it may already
                ' have logged entries of its own before it returns Nothing.
                _command = BuildScalarCommand(DBcommand, exceptions)
                If _command Is Nothing Then
                    exceptions.Add(BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the SQL command", "SqlServerService Class", DBcommand, "OleDbService:BuildScalarCommand"))
                    Return False
                End If

                'open the connection
                _command.Connection.Open()

                ' ExecuteScalar gives Nothing when the query returns no rows and DBNull.Value when
                ' the first cell is null. Output parameters are read only after this call, once
                ' the provider has filled them.
                Dim returnValue As Object = _command.ExecuteScalar()

                'update output parameters
                Try
                    ' Each caller DBParameter is matched to the OleDbCommand parameter by name. An
                    ' unknown name makes the indexer throw, and the empty Catch below then stops
                    ' the loop. Any later output parameters keep their previous values.
                    For Each parameter As DBParameter In DBcommand.Parameters
                        If parameter.ParameterDirection = ParameterDirection.Output OrElse parameter.ParameterDirection = ParameterDirection.InputOutput Then
                            parameter.ParameterValue = _command.Parameters(parameter.ParameterName).Value
                        End If
                    Next
                Catch
                    'do nothing as the consumer did not specify any output parameters
                End Try


                ' Finally still runs after this Return, so the connection is closed before the
                ' value reaches the caller.
                Return returnValue
            Catch ex As OleDbException
                ' Both handlers log the error and return Nothing. Finally then closes the
                ' connection if Open had succeeded.
                exceptions.Add(BuildOleDbException(ex, DBcommand, "OleDbService:ExecuteActionCommand"))
                Return Nothing
            Catch ex As System.Exception
                exceptions.Add(BuildException(ex, DBcommand, "OleDbService:ExecuteActionCommand"))
                Return Nothing
            Finally
                'close the connection
                If _command IsNot Nothing AndAlso _command.Connection.State = ConnectionState.Open Then
                    ' This step is skipped when the build failed, because _command is Nothing, and
                    ' when Open never succeeded, because the state is not Open.
                    _command.Connection.Close()
                End If
                ' Clearing the shared field keeps a later call from seeing this command.
                _command = Nothing
            End Try

        End Function
        ''' <summary>
        ''' Works like ExecuteScalarCommand but keeps the connection open in GlobalConnection, so
        ''' that the following Local calls reuse it. Finally only drops _command. Nothing in this
        ''' method closes the connection, commits or rolls back.
        ''' </summary>
        Public Function ExecuteLocalScalarCommand(ByVal DBcommand As DBScalarCommand, ByVal exceptions As ExceptionCollection) As Object

            Try
                _command = BuildScalarCommand(DBcommand, exceptions)
                If _command Is Nothing Then
                    exceptions.Add(BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the SQL command", "SqlServerService Class", DBcommand, "OleDbService:BuildScalarCommand"))
                    Return False
                End If

                ' UseTransaction decides whether this call begins or joins a transaction on the
                ' shared connection.
                Dim _useTrans As Boolean = DBcommand.UseTransaction
                'open the connection
                If GlobalConnection Is Nothing Then
                    ' This is the first Local call, with no shared connection yet, so the
                    ' command's own connection is opened and becomes the shared one.
                    _command.Connection.Open()
                    If _useTrans Then
                        ' The transaction uses the shared IsolationLevel field.
                        _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                    End If
                    ' When no transaction was begun, this assigns whatever _transaction already
                    ' holds.
                    _command.Transaction = _transaction
                    ' In this branch _inTransaction becomes True whether or not a transaction was
                    ' begun.
                    _inTransaction = True
                    ' GlobalConnection ends up as the command's own open connection object. The
                    ' instance created on this line is replaced straight away.
                    GlobalConnection = New OleDbConnection
                    GlobalConnection = _command.Connection
                Else
                    ' Later calls attach the shared open connection in place of the connection the
                    ' builder created, which is never opened.
                    _command.Connection = GlobalConnection
                    If _useTrans Then
                        ' An existing transaction is reused, so every Local command that asks for
                        ' one joins the same transaction.
                        If _transaction Is Nothing Then
                            _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                        End If
                        _command.Transaction = _transaction
                        _inTransaction = True
                    End If
                End If

                ' The command runs on the shared connection, inside the transaction when one was
                ' attached above.
                Dim returnValue As Object = _command.ExecuteScalar()

                'update output parameters
                Try
                    For Each parameter As DBParameter In DBcommand.Parameters
                        If parameter.ParameterDirection = ParameterDirection.Output OrElse parameter.ParameterDirection = ParameterDirection.InputOutput Then
                            parameter.ParameterValue = _command.Parameters(parameter.ParameterName).Value
                        End If
                    Next
                Catch
                    'do nothing as the consumer did not specify any output parameters
                End Try


                Return returnValue
            Catch ex As OleDbException
                ' On failure the connection and any transaction stay open, because this Finally
                ' does not close anything.
                exceptions.Add(BuildOleDbException(ex, DBcommand, "OleDbService:ExecuteActionCommand"))
                Return Nothing
            Catch ex As System.Exception
                exceptions.Add(BuildException(ex, DBcommand, "OleDbService:ExecuteActionCommand"))
                Return Nothing
            Finally
                ' Only the command reference is dropped. GlobalConnection and _transaction keep
                ' their values for the next Local call.
                _command = Nothing
            End Try

        End Function
#End Region
#Region "Non Query functions"
        ''' <summary>
        ''' Runs every string in DBcommand.CommandText, in order, through one OleDbCommand. With a
        ''' transaction, the first failing statement returns False at once and leaves the connection
        ''' and _command in place for the open transaction. Without one, each failure is logged and
        ''' the rest still run. The result is False if any statement failed.
        ''' </summary>
        Public Function ExecuteBatchCommand(ByVal DBcommand As DBBatchCommand, ByVal exceptions As ExceptionCollection) As Boolean
            Dim _transCommand As Boolean

            Try
                Dim s As String
                Dim _batchFailed As Boolean = False

                ' _transCommand is passed in here and read afterwards to choose transactional
                ' execution. Nothing else in this method assigns it.
                _command = BuildBatchCommand(DBcommand, _transCommand, exceptions)
                If _command Is Nothing Then
                    exceptions.Add(BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the SQL command", _
                    "SqlServerService Class", DBcommand, "ExecuteBatchCommand"))
                    Return False
                End If

                'open the connection
                _command.Connection.Open()

                If _transCommand Then
                    ' This overload uses the provider's default isolation level, unlike the Local
                    ' methods, which pass IsolationLevel.
                    _transaction = _command.Connection.BeginTransaction
                    _command.Transaction = _transaction
                    _inTransaction = True
                Else
                    ' The flag is set explicitly because the post-loop code and Finally use it to
                    ' decide whether this method closes the connection.
                    _inTransaction = False
                End If

                For Each s In DBcommand.CommandText
                    Try
                        ' Each statement replaces CommandText on the same command object, so all
                        ' statements share one connection and one transaction.
                        _command.CommandText = s
                        _command.ExecuteNonQuery()
                    Catch ex As OleDbException
                        ' The Fail status is set before the transaction check, so
                        ' non-transactional failures also leave it.
                        DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                        exceptions.Add(BuildOleDbException(ex, DBcommand, "OleDbService:ExecuteBatchCommand"))
                        _batchFailed = True
                        ' In a transaction the batch stops here. Finally sees _inTransaction as
                        ' True and leaves the connection open, so the transaction is neither
                        ' committed nor rolled back by this method.
                        If _inTransaction Then
                            _transactionFailed = True
                            DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                            Return False
                        End If
                    Catch ex As System.Exception
                        DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                        exceptions.Add(BuildException(ex, DBcommand, "ExecuteBatchCommand"))
                        _batchFailed = True
                        If _inTransaction Then
                            _transactionFailed = True
                            DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                            Return False
                        End If
                    End Try
                Next

                ' Without a transaction the connection is closed at once. With one, it stays open
                ' and _transactionFailed is reset, because every statement succeeded.
                If Not _inTransaction Then
                    _command.Connection.Close()
                Else
                    _transactionFailed = False
                End If
                ' This is also reached after non-transactional failures, which keep the Fail status.
                If _batchFailed Then Return False
                ' Success is set only when no statement failed. For example, with three
                ' non-transactional statements where the second fails, the third still runs, the
                ' status stays Fail and the result is False.
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Success
                Return True
            Catch ex As OleDbException
                ' The outer handlers catch errors from Open and BeginTransaction. They mark
                ' _transactionFailed even when no transaction was requested.
                _transactionFailed = True
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                exceptions.Add(BuildOleDbException(ex, DBcommand, "OleDbService:ExecuteBatchCommand"))
                Return False
            Catch ex As System.Exception
                _transactionFailed = True
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                exceptions.Add(BuildException(ex, DBcommand, "OleDbService:ExecuteBatchCommand"))
                Return False
            Finally
                ' Cleanup happens only outside a transaction. A transactional batch keeps its open
                ' connection and command.
                If Not _inTransaction Then
                    'close the connection
                    If _command IsNot Nothing AndAlso _command.Connection.State = ConnectionState.Open Then
                        _command.Connection.Close()
                    End If
                    _command = Nothing
                End If
            End Try
        End Function
        ''' <summary>
        ''' The Local counterpart of ExecuteBatchCommand shares GlobalConnection and _transaction
        ''' with ExecuteLocalScalarCommand. The first failing statement returns False at once, with
        ''' or without a transaction, and the remaining statements are skipped. The status is set
        ''' only on failure, and Finally clears only _command.
        ''' </summary>
        Public Function ExecuteLocalBatchCommand(ByVal DBcommand As DBBatchCommand, ByVal exceptions As ExceptionCollection) As Boolean
            Dim _transCommand As Boolean

            Try
                Dim s As String

                _command = BuildBatchCommand(DBcommand, _transCommand, exceptions)
                If _command Is Nothing Then
                    exceptions.Add(BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the SQL command", _
                    "SqlServerService Class", DBcommand, "ExecuteBatchCommand"))
                    Return False
                End If

                'open the connection
                If GlobalConnection Is Nothing Then
                    ' The first Local call opens the command's own connection and keeps it as the
                    ' shared one. In this branch _inTransaction becomes True even without a
                    ' transaction.
                    _command.Connection.Open()
                    If _transCommand Then
                        _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                    End If
                    _command.Transaction = _transaction
                    _inTransaction = True
                    GlobalConnection = New OleDbConnection
                    GlobalConnection = _command.Connection
                Else
                    ' Later calls run on the shared connection and join the transaction already
                    ' open there, or begin one when none exists.
                    _command.Connection = GlobalConnection
                    If _transCommand Then
                        If _transaction Is Nothing Then
                            _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                        End If
                        _command.Transaction = _transaction
                        _inTransaction = True
                    End If
                End If

                For Each s In DBcommand.CommandText
                    Try
                        _command.CommandText = s
                        _command.ExecuteNonQuery()
                    Catch ex As OleDbException
                        DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                        exceptions.Add(BuildOleDbException(ex, DBcommand, "OleDbService:ExecuteBatchCommand"))
                        ' The remaining statements are not run, and the connection and any
                        ' transaction stay open.
                        Return False
                    Catch ex As System.Exception
                        DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                        exceptions.Add(BuildException(ex, DBcommand, "ExecuteBatchCommand"))
                        Return False
                    End Try
                Next

                ' TransactionStatus is not set to Success on this path.
                Return True
            Catch ex As OleDbException
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                exceptions.Add(BuildOleDbException(ex, DBcommand, "OleDbService:ExecuteBatchCommand"))
                Return False
            Catch ex As System.Exception
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                exceptions.Add(BuildException(ex, DBcommand, "OleDbService:ExecuteBatchCommand"))
                Return False
            Finally
                _command = Nothing
            End Try
        End Function
#End Region
#Region "All Command Action Package"
        ''' <summary>
        ''' Runs every DBActionCommand in the package in order. Commands with UseTransaction run on
        ''' one shared connection and transaction, and the others open and close their own
        ''' connection. The first transactional failure rolls back and skips later transactional
        ''' commands, while non-transactional commands still run. The result is True only when
        ''' _transactionFailed stays False, so failures outside the transaction are logged but do
        ''' not change the result. The outer Try has no Catch, so errors outside the loop, such as
        ''' an empty package or a failing BeginTransaction, reach the caller after Finally.
        ''' </summary>
        Public Function ExecuteActionPackage(ByVal package As DBActionPackage, ByVal exceptions As ExceptionCollection) As Boolean
            Dim _transCommand As Boolean
            Dim connection As OleDbConnection = Nothing

            Try
                ' The first command only supplies the connection for the package. It is built
                ' again in the loop and run there.
                Dim command As DBActionCommand = package.Commands(0)

                _command = BuildActionCommand(command, _transCommand, exceptions)
                If _command Is Nothing Then
                    exceptions.Add(BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the first command object", _
                    "OledbService Class", command, "OledbService:ExecuteActionPackage"))
                    Return False
                End If

                ' The connection is kept in a local so that Finally can commit and close it after
                ' _command has been replaced.
                connection = _command.Connection
                'make the connection
                Try
                    connection.Open()
                Catch ex As OleDbException
                    ' Setting the flag keeps Finally from committing. Finally then finds the
                    ' connection not open and does nothing with it.
                    _transactionFailed = True
                    command.TransactionStatus = EnumerationService.TransactionStatus.Fail
                    exceptions.Add(BuildOleDbException(ex, command, "OledbService:ExecuteActionPackage"))
                    Return False
                Catch ex As System.Exception
                    _transactionFailed = True
                    command.TransactionStatus = EnumerationService.TransactionStatus.Fail
                    exceptions.Add(BuildException(ex, command, "SqlServerService:ExecuteActionPackage"))
                    Return False
                End Try
                ' The transaction is begun even if no command uses it. It is committed in Finally
                ' when nothing transactional failed.
                _transaction = connection.BeginTransaction(IsolationLevel)
                _command = Nothing
                ' _transactionFailed is instance state and may still be True from an earlier call,
                ' so it is reset before the loop.
                _transactionFailed = False

                For Each command In package.Commands
                    Try
                        _command = Nothing
                        ' BuildActionCommand also receives _transCommand, which decides the branch
                        ' below. command.UseTransaction separately decides which connection the
                        ' command uses.
                        _command = BuildActionCommand(command, _transCommand, exceptions)
                        If _command Is Nothing Then
                            exceptions.Add(BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the command object", _
                            "OledbService Class", command, "OledbService:ExecuteActionPackage"))
                            ' The transaction is rolled back here so that the Finally does not
                            ' commit the earlier commands' work.
                            If Not _transactionFailed Then _transaction.Rollback()
                            ' Once the transaction is rolled back, the flag stops Finally from
                            ' committing.
                            _transactionFailed = True
                            Return False
                        End If

                        If command.UseTransaction Then
                            ' Transactional commands move onto the shared open connection. The
                            ' connection the builder created stays unopened.
                            _command.Connection = connection
                        Else
                            ' Non-transactional commands run on their own connection, which is
                            ' closed after execution or in the handlers below.
                            _command.Connection.Open()
                        End If

                        If _transCommand Then
                            ' After a rollback, later transactional commands are skipped and no
                            ' status is recorded for them.
                            If _transactionFailed Then
                                'don't go on here as the trans failed
                                Continue For
                            End If

                            _command.Transaction = _transaction
                            _command.ExecuteNonQuery()

                            'update output parameters
                            Try
                                For Each parameter As DBParameter In command.Parameters
                                    If parameter.ParameterDirection = ParameterDirection.Output OrElse parameter.ParameterDirection = ParameterDirection.InputOutput Then
                                        ' Output values are copied only after ExecuteNonQuery,
                                        ' once the provider has filled them.
                                        parameter.ParameterValue = _command.Parameters(parameter.ParameterName).Value
                                    End If
                                Next
                            Catch
                                'do nothing as the consumer did not specify any output parameters
                            End Try
                        Else
                            ' Outside the transaction the connection is closed before the output
                            ' values are read. The values stay on the parameter objects after the
                            ' close.
                            _command.ExecuteNonQuery()

                            'close the connection
                            If _command.Connection.State = ConnectionState.Open Then
                                _command.Connection.Close()
                            End If

                            'update output parameters
                            Try
                                For Each parameter As DBParameter In command.Parameters
                                    If parameter.ParameterDirection = ParameterDirection.Output OrElse parameter.ParameterDirection = ParameterDirection.InputOutput Then
                                        parameter.ParameterValue = _command.Parameters(parameter.ParameterName).Value
                                    End If
                                Next
                            Catch
                                'do nothing as the consumer did not specify any output parameters
                            End Try
                        End If

                    Catch ex As OleDbException
                        ' A transactional failure rolls back all earlier transactional work and
                        ' sets the flag. A non-transactional failure only closes that command's
                        ' own connection.
                        If command.UseTransaction Then
                            _transaction.Rollback()
                            _transactionFailed = True
                        ElseIf _command IsNot Nothing AndAlso _command.Connection.State = ConnectionState.Open Then
                            _command.Connection.Close()
                        End If
                        ' The error is logged and the loop continues with the next command.
                        command.TransactionStatus = EnumerationService.TransactionStatus.Fail
                        exceptions.Add(BuildOleDbException(ex, command, "OledbService:ExecuteActionPackage"))
                    Catch ex As System.Exception
                        If command.UseTransaction Then
                            _transaction.Rollback()
                            _transactionFailed = True
                        ElseIf _command IsNot Nothing AndAlso _command.Connection.State = ConnectionState.Open Then
                            _command.Connection.Close()
                        End If
                        command.TransactionStatus = EnumerationService.TransactionStatus.Fail
                        exceptions.Add(BuildException(ex, command, "OledbService:ExecuteActionPackage"))
                    End Try
                Next

                ' The result reflects only transactional failures.
                If Not _transactionFailed Then
                    Return True
                Else
                    Return False
                End If
            Finally
                ' Finally runs after every Return, including the early ones. The connection is
                ' Nothing only when the first build failed or Commands(0) threw.
                If connection IsNot Nothing Then
                    If Not _transactionFailed Then
                        If connection.State = ConnectionState.Open Then
                            ' Commit happens only when no transactional command failed and the
                            ' shared connection is still open.
                            _transaction.Commit()
                        End If
                    End If
                    If connection.State = ConnectionState.Open Then
                        connection.Close()
                    End If
                End If
            End Try
        End Function

#End Region
#Region "All Command Select Package"
        ''' <summary>
        ''' Writes DataSet changes back through one OleDbDataAdapter, once for each DBSelectCommand
        ''' in the package. Each command's select becomes the adapter's SelectCommand. An
        ''' OleDbCommandBuilder generates any insert, update or delete command that
        ''' BuildAdapterCommand did not supply, and the table named by BuildSelectCommand is the one
        ''' updated. Transactional commands share one connection and transaction and stop at the
        ''' first row error. Non-transactional commands record row errors and continue. Finally
        ''' commits, closes, and turns every row error in the DataSet into an exception entry.
        ''' </summary>
        Public Function ExecuteUpdatePackage(ByVal package As DBSelectPackage, ByVal dataSet As DataSet, ByVal exceptions As ExceptionCollection) As Boolean
            ' BuildSelectCommand fills this with the name of the DataTable that Update sends back
            ' for the current command.
            Dim _tableName As String = Nothing
            ' One adapter serves every command in the package. Its insert, update and delete
            ' commands are cleared before each command, so they never carry over to another table.
            Dim _dataAdaptor As New OleDbDataAdapter
            Dim _builder As OleDbCommandBuilder = Nothing
            Dim connection As OleDbConnection = Nothing

            Try
                ' _commandIndex is only passed to BuildSelectCommand and is not read anywhere else
                ' in this method.
                Dim _commandIndex As Integer
                ' An empty package throws here. With no Catch on the outer Try, the error reaches
                ' the caller after Finally.
                Dim command As DBSelectCommand = package.Commands(0)

                _command = BuildSelectCommand(command, _tableName, _commandIndex, exceptions)
                If _command Is Nothing Then
                    exceptions.Add(BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the first command object", _
                    "OledbService Class", command, "OledbService:ExecuteActionPackage"))
                    Return False
                End If

                ' The first command's connection becomes the shared transactional connection that
                ' Finally commits and closes.
                connection = _command.Connection
                'make the connection
                Try
                    connection.Open()
                Catch ex As OleDbException
                    _transactionFailed = True
                    command.TransactionStatus = EnumerationService.TransactionStatus.Fail
                    exceptions.Add(BuildOleDbException(ex, command, "OledbService:ExecuteActionPackage"))
                    Return False
                Catch ex As System.Exception
                    _transactionFailed = True
                    command.TransactionStatus = EnumerationService.TransactionStatus.Fail
                    exceptions.Add(BuildException(ex, command, "SqlServerService:ExecuteActionPackage"))
                    Return False
                End Try
                _transaction = connection.BeginTransaction(IsolationLevel)
                _command = Nothing
                ' The flag is reset because it is instance state that may still be True from an
                ' earlier call.
                _transactionFailed = False

                For Each command In package.Commands
                    Try
                        _command = Nothing
                        _command = BuildSelectCommand(command, _tableName, _commandIndex, exceptions)
                        If _command Is Nothing Then
                            exceptions.Add(BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the command object", _
                            "OledbService Class", command, "OledbService:ExecuteActionPackage"))
                            ' The transaction is rolled back here so that the Finally does not
                            ' commit the earlier work.
                            If Not _transactionFailed Then _transaction.Rollback()
                            ' After the rollback, the flag stops Finally from committing.
                            _transactionFailed = True
                            Return False
                        End If

                        ' Transactional commands use the shared open connection, and the others
                        ' open their own.
                        If command.UseTransaction Then
                            _command.Connection = connection
                        Else
                            _command.Connection.Open()
                        End If

                        ' The adapter's select command is what the command builder reads when it
                        ' generates any insert, update or delete command left as Nothing.
                        _dataAdaptor.SelectCommand = _command
                        _dataAdaptor.InsertCommand = Nothing
                        _dataAdaptor.UpdateCommand = Nothing
                        _dataAdaptor.DeleteCommand = Nothing
                        _builder = Nothing
                        ' A new builder is made for each command, so its generated SQL follows
                        ' this command's select text.
                        _builder = New OleDbCommandBuilder(_dataAdaptor)


                        If command.InsertCommand IsNot Nothing Then
                            Dim insertCmd As OleDbCommand
                            Dim useInsertTran As Boolean
                            ' When BuildAdapterCommand returns Nothing, the builder generates the
                            ' command.
                            insertCmd = BuildAdapterCommand(command.InsertCommand, useInsertTran, exceptions)
                            ' An explicit command replaces the one the builder would generate for
                            ' that operation.
                            If insertCmd IsNot Nothing Then
                                _dataAdaptor.InsertCommand = insertCmd
                            End If
                        End If

                        If command.UpdateCommand IsNot Nothing Then
                            Dim updateCmd As OleDbCommand
                            Dim useUpdateTran As Boolean
                            updateCmd = BuildAdapterCommand(command.UpdateCommand, useUpdateTran, exceptions)
                            If updateCmd IsNot Nothing Then
                                _dataAdaptor.UpdateCommand = updateCmd
                            End If
                        End If

                        If command.DeleteCommand IsNot Nothing Then
                            Dim deleteCmd As OleDbCommand
                            Dim useDeleteTran As Boolean
                            deleteCmd = BuildAdapterCommand(command.DeleteCommand, useDeleteTran, exceptions)
                            If deleteCmd IsNot Nothing Then
                                _dataAdaptor.DeleteCommand = deleteCmd
                            End If
                        End If

                        ' This check uses command.UseTransaction, whereas ExecuteActionPackage
                        ' branches on the flag returned by its builder.
                        If command.UseTransaction Then
                            If _transactionFailed Then
                                'don't go on here as the trans failed
                                Continue For
                            End If

                            ' The select command joins the shared transaction before the adapter
                            ' is passed to EnlistAdapterCommands and Update runs.
                            _command.Transaction = _transaction
                            EnlistAdapterCommands(_dataAdaptor)
                            ' With this False, the first failing row throws. The handler then
                            ' rolls back the whole transaction.
                            _dataAdaptor.ContinueUpdateOnError = False

                            'add the rowupdated event handler
                            RemoveHandler _dataAdaptor.RowUpdated, AddressOf OnRowUpdated
                            AddHandler _dataAdaptor.RowUpdated, AddressOf OnRowUpdated
                            ' Only the rows of the DataTable named _tableName are sent. A missing
                            ' table makes Update throw, and the error lands in the handlers below.
                            _dataAdaptor.Update(dataSet, _tableName)

                            'update output parameters
                            Try
                                For Each parameter As DBParameter In command.Parameters
                                    If parameter.ParameterDirection = ParameterDirection.Output OrElse parameter.ParameterDirection = ParameterDirection.InputOutput Then
                                        parameter.ParameterValue = _command.Parameters(parameter.ParameterName).Value
                                    End If
                                Next
                            Catch
                                'do nothing as the consumer did not specify any output parameters
                            End Try
                        Else
                            ' Row errors are stored on the rows and the remaining rows still
                            ' update. Transactional commands clear the setting before their own
                            ' update. Without it the first failing row throws and triggers the
                            ' rollback below.
                            _dataAdaptor.ContinueUpdateOnError = True
                            'add the rowupdated event handler
                            RemoveHandler _dataAdaptor.RowUpdated, AddressOf OnRowUpdated
                            AddHandler _dataAdaptor.RowUpdated, AddressOf OnRowUpdated
                            ' Failed rows get RowError set instead of throwing, and the connection
                            ' is closed afterwards.
                            _dataAdaptor.Update(dataSet, _tableName)

                            'close the connection
                            If _command.Connection.State = ConnectionState.Open Then
                                _command.Connection.Close()
                            End If

                            'update output parameters
                            Try
                                For Each parameter As DBParameter In command.Parameters
                                    If parameter.ParameterDirection = ParameterDirection.Output OrElse parameter.ParameterDirection = ParameterDirection.InputOutput Then
                                        parameter.ParameterValue = _command.Parameters(parameter.ParameterName).Value
                                    End If
                                Next
                            Catch
                                'do nothing as the consumer did not specify any output parameters
                            End Try
                        End If

                    Catch ex As OleDbException
                        ' A transactional failure rolls back everything and sets the flag, while a
                        ' non-transactional one only closes its own connection. In both cases the
                        ' loop continues.
                        If command.UseTransaction Then
                            _transaction.Rollback()
                            _transactionFailed = True
                        ElseIf _command IsNot Nothing AndAlso _command.Connection.State = ConnectionState.Open Then
                            _command.Connection.Close()
                        End If
                        command.TransactionStatus = EnumerationService.TransactionStatus.Fail
                        exceptions.Add(BuildOleDbException(ex, command, "OledbService:ExecuteActionPackage"))
                    Catch ex As System.Exception
                        If command.UseTransaction Then
                            _transaction.Rollback()
                            _transactionFailed = True
                        ElseIf _command IsNot Nothing AndAlso _command.Connection.State = ConnectionState.Open Then
                            _command.Connection.Close()
                        End If
                        command.TransactionStatus = EnumerationService.TransactionStatus.Fail
                        exceptions.Add(BuildException(ex, command, "OledbService:ExecuteActionPackage"))
                    End Try
                Next

                ' As in ExecuteActionPackage, only a transactional failure makes the result False.
                If Not _transactionFailed Then
                    Return True
                Else
                    Return False
                End If

            Finally
                If connection IsNot Nothing Then
                    If Not _transactionFailed Then
                        If connection.State = ConnectionState.Open Then
                            ' The commit happens only when no transactional command failed and the
                            ' shared connection is still open.
                            _transaction.Commit()
                        End If
                    End If
                    If connection.State = ConnectionState.Open Then
                        connection.Close()
                    End If
                End If

                ' Every table in the DataSet is scanned. Each row error
                ' becomes its own entry.
                If dataSet.HasErrors Then
                    For Each dt As DataTable In dataSet.Tables
                        For Each dr As DataRow In dt.Rows
                            If dr.HasErrors Then
                                Dim ex As New ExceptionService
                                ex.Message = dr.RowError
                                ex.ErrorSource = "UpdateDataTable"
                                ex.LineNumber = 0
                                ' A row error carries only text, so the number fields are set to
                                ' zero.
                                ex.ErrorNumber = 0
                                exceptions.Add(ex)
                            End If
                        Next
                    Next
                End If
                ' The handler is detached so the discarded adapter no longer points to
                ' OnRowUpdated.
                RemoveHandler _dataAdaptor.RowUpdated, AddressOf OnRowUpdated
                _dataAdaptor = Nothing
            End Try

        End Function


#End Region

    End Class
End Namespace

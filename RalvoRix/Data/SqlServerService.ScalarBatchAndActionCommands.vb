Option Explicit On 

Imports System
Imports System.Data
Imports System.Data.SqlClient

Imports RalvoRix.Exception
Imports RalvoRix.Enum.EnumerationService

Namespace Data

    Partial Friend Class SqlServerService

#Region " Properties "

#End Region

#Region " Execute Methods "

#Region " Execute Action Methods "

        ''' <summary>
        ''' Runs one action command on GlobalConnection, or on a new connection that then becomes
        ''' GlobalConnection. Returns True on success. On failure it returns False and adds an
        ''' exception to the collection, without rolling back.
        ''' </summary>
        Public Function ExecuteLocalActionCommand(ByVal DBcommand As DBActionCommand, ByVal exceptions As ExceptionCollection) As Boolean

            ' the first thing we need to do is build the command
            Try
                ' Read after the build to decide whether to begin or join a transaction.
                Dim inTransaction As Boolean

                ' build the command object
                _command = BuildActionCommand(DBcommand, inTransaction, exceptions)

                ' Nothing has been opened yet, so returning here leaves no connection behind.
                If _command Is Nothing Then
                    ' an error occurred building the command
                    ' just return false

                    Dim rex2 As DBExceptionService
                    rex2 = BuildRuleException(ExceptionNumberType.GeneralException, _
                                             "Failed to generate the SQL command", _
                                             "SqlServerService Class", _
                                             DBcommand, _
                                             "SqlServerService:ExecuteActionCommand")

                    ' add to the collection of exceptions
                    exceptions.Add(rex2)

                    Return False
                End If

                ' now open the connection
                ' and start the transaction if required

                If GlobalConnection Is Nothing Then
                    ' GlobalConnection is not set, so we assume
                    ' that this is a local query

                    ' open the connection
                    _command.Connection.Open()

                    ' if there is a transaction, begin it
                    ' and assign to the command
                    If inTransaction Then
                        _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                    End If

                    ' When no transaction was begun, this assigns whatever _transaction already
                    ' holds, which may be Nothing or a transaction left by an earlier call.
                    _command.Transaction = _transaction
                    ' set the _inTransaction flag to prevent
                    ' the command from being re-executed
                    _inTransaction = True

                    ' GlobalConnection ends up as the command's own open connection. Later Local
                    ' calls on this instance attach to it and join _transaction.
                    GlobalConnection = New SqlConnection
                    GlobalConnection = _command.Connection
                Else
                    ' GlobalConnection is set , so we need to
                    ' check for a transaction outside this method
                    _command.Connection = GlobalConnection

                    If inTransaction = True Then

                        ' Only the first transactional command on the shared connection begins the
                        ' transaction. Later ones join it, so they all commit or roll back
                        ' together.
                        If _transaction Is Nothing Then
                            ' this is the first transaction where _transaction is not set
                            _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                        End If

                        _command.Transaction = _transaction
                        ' set the _inTransaction flag to prevent
                        ' the command from being re-executed
                        _inTransaction = True
                    End If
                End If

                ' execute the command
                _command.ExecuteNonQuery()


                ' loop thru the parameters
                ' and get the output and inputoutput values
                ' these are the 2 param types which will return data
                Try
                    Dim param As DBParameter
                    For Each param In DBcommand.Parameters
                        ' Only Output and InputOutput values are copied back. A failed lookup by
                        ' ParameterName is ignored, and the call still counts as a success.
                        If param.ParameterDirection = ParameterDirection.Output OrElse _
                            param.ParameterDirection = ParameterDirection.InputOutput Then
                            param.ParameterValue = _command.Parameters(param.ParameterName).Value
                        End If
                    Next
                Catch
                End Try

                ' close the connection to release back to the pool
                ' only if NOT in transaction!
                If _inTransaction = False Then
                    _command.Connection.Close()
                Else
                    ' A success clears _transactionFailed, even when an earlier command in the
                    ' same transaction set it.
                    _transactionFailed = False
                End If

                DBcommand.TransactionStatus = TransactionStatus.Success

            Catch sqlex As SqlException
                ' an exception was thrown
                ' so we need to rollback the transaction, set the fail flag
                ' set the TransactionStatus for the command and add the exception
                ' to the collection for the parent package to throw back to the client
                _transactionFailed = True
                ' No rollback happens here. The failure is recorded in _transactionFailed and
                ' TransactionStatus, and the open transaction stays on the shared connection.
                DBcommand.TransactionStatus = TransactionStatus.Fail
                Dim sqlex2 As DBExceptionService = BuildSqlException(sqlex, DBcommand, "SqlServerService:ExecuteActionCommand")
                ' add to the collection of exceptions
                exceptions.Add(sqlex2)

                Return False
            Catch ex As System.Exception
                    _transactionFailed = True
                    DBcommand.TransactionStatus = TransactionStatus.Fail
                Dim ex2 As DBExceptionService = BuildException(ex, DBcommand, "SqlServerService:ExecuteActionCommand")
                    ' add to the collection of exceptions
                    exceptions.Add(ex2)

                Return False
            Finally
                ' Finally runs after the Return statements above. While _inTransaction is True,
                ' the command and its connection are left as they are so the transaction can
                ' continue.
                If _inTransaction = False Then
                    ' since its not in transaction and there might not be a 
                    ' a sqlexception, we still need to close the connection in case the error
                    ' happened somewhere else
                    If _command IsNot Nothing AndAlso _command.Connection.State = ConnectionState.Open Then
                        _command.Connection.Close()
                    End If

                    _command = Nothing
                End If
            End Try

            ' if we made it this far, the command succeeded
            Return True
        End Function

#End Region

#Region " Execute Scalar Methods "

        ''' <summary>
        ''' Uses the command's own connection with no transaction and always closes it in Finally,
        ''' so it never touches GlobalConnection or _transaction.
        ''' </summary>
        Public Function ExecuteScalarCommand(ByVal DBcommand As DBScalarCommand, ByVal exceptions As ExceptionCollection) As Object

            ' since this is a normal select command,
            ' the first thing we need to do is build the command
            Try
                ' build the command object
                _command = BuildScalarCommand(DBcommand, exceptions)

                If _command Is Nothing Then
                    ' an error occurred building the command
                    ' just return false


                    Dim rex2 As DBExceptionService
                    rex2 = BuildRuleException(ExceptionNumberType.GeneralException, _
                                             "Failed to generate the SQL command", _
                                             "SqlServerService Class", _
                                             DBcommand, _
                                             "SqlServerService:ExecuteScalarCommand")

                    ' add to the collection of exceptions
                    exceptions.Add(rex2)

                    ' On a build failure the result is the Boolean False, but on execution errors
                    ' it is Nothing. Callers should check the exceptions collection rather than
                    ' the returned object.
                    Return False
                End If

                ' now open the connection
                _command.Connection.Open()


                ' execute the command
                Dim oResult As Object
                ' ExecuteScalar returns the first column of the first row. It returns Nothing when
                ' there are no rows and DBNull when that value is NULL.
                oResult = _command.ExecuteScalar()

                ' loop thru the parameters
                ' and get the output and inputoutput values
                ' these are the 2 param types which will return data
                Try
                    Dim param As DBParameter
                    For Each param In DBcommand.Parameters
                        If param.ParameterDirection = ParameterDirection.Output OrElse _
                            param.ParameterDirection = ParameterDirection.InputOutput Then
                            ' Output values are read after ExecuteScalar has finished with its
                            ' reader.
                            param.ParameterValue = _command.Parameters(param.ParameterName).Value
                        End If
                    Next
                Catch
                End Try

                ' if we made it this far, the command succeeded
                Return oResult

            Catch sqlex As SqlException
                Dim sqlex2 As DBExceptionService = BuildSqlException(sqlex, DBcommand, "SqlServerService:ExecuteScalarCommand")
                ' add to the collection of exceptions
                exceptions.Add(sqlex2)
                Return Nothing

            Catch ex As System.Exception
                Dim ex2 As DBExceptionService = BuildException(ex, DBcommand, "SqlServerService:ExecuteScalarCommand")
                ' add to the collection of exceptions
                exceptions.Add(ex2)
                Return Nothing

            Finally
                ' _command is Nothing here when the build failed, so it is checked before reaching
                ' Connection.
                If _command IsNot Nothing AndAlso _command.Connection.State = ConnectionState.Open Then
                    _command.Connection.Close()
                End If

                _command = Nothing
            End Try

        End Function

        ''' <summary>
        ''' Like ExecuteLocalActionCommand, but the transaction choice comes from
        ''' DBcommand.UseTransaction, and the connection is never closed here.
        ''' </summary>
        Public Function ExecuteLocalScalarCommand(ByVal DBcommand As DBScalarCommand, ByVal exceptions As ExceptionCollection) As Object

            ' since this is a normal select command,
            ' the first thing we need to do is build the command
            Try
                ' build the command object
                _command = BuildScalarCommand(DBcommand, exceptions)

                If _command Is Nothing Then
                    ' an error occurred building the command
                    ' just return false

                    Dim rex2 As DBExceptionService
                    rex2 = BuildRuleException(ExceptionNumberType.GeneralException, _
                                             "Failed to generate the SQL command", _
                                             "SqlServerService Class", _
                                             DBcommand, _
                                             "SqlServerService:ExecuteScalarCommand")

                    ' add to the collection of exceptions
                    exceptions.Add(rex2)

                    Return False
                End If

                ' now open the connection

                Dim inTransaction As Boolean

                ' This is taken from the command itself, not from the build step.
                inTransaction = DBcommand.UseTransaction


                If GlobalConnection Is Nothing Then
                    ' GlobalConnection is not set, so we assume
                    ' that this is a local query

                    ' open the connection
                    _command.Connection.Open()

                    ' if there is a transaction, begin it
                    ' and assign to the command
                    If inTransaction Then
                        _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                    End If

                    _command.Transaction = _transaction
                    ' set the _inTransaction flag to prevent
                    ' the command from being re-executed
                    _inTransaction = True

                    GlobalConnection = New SqlConnection
                    GlobalConnection = _command.Connection
                Else
                    ' GlobalConnection is set , so we need to
                    ' check for a transaction outside this method
                    _command.Connection = GlobalConnection

                    If inTransaction = True Then

                        If _transaction Is Nothing Then
                            ' this is the first transaction where _transaction is not set
                            _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                        End If

                        _command.Transaction = _transaction
                        ' set the _inTransaction flag to prevent
                        ' the command from being re-executed
                        _inTransaction = True
                    End If
                End If

                ' execute the command
                Dim oResult As Object
                oResult = _command.ExecuteScalar()

                ' loop thru the parameters
                ' and get the output and inputoutput values
                ' these are the 2 param types which will return data
                Try
                    Dim param As DBParameter
                    For Each param In DBcommand.Parameters
                        If param.ParameterDirection = ParameterDirection.Output OrElse _
                            param.ParameterDirection = ParameterDirection.InputOutput Then
                            param.ParameterValue = _command.Parameters(param.ParameterName).Value
                        End If
                    Next
                Catch
                End Try

                ' if we made it this far, the command succeeded
                Return oResult

            Catch sqlex As SqlException
                Dim sqlex2 As DBExceptionService = BuildSqlException(sqlex, DBcommand, "SqlServerService:ExecuteScalarCommand")
                ' add to the collection of exceptions
                exceptions.Add(sqlex2)
                Return Nothing

            Catch ex As System.Exception
                Dim ex2 As DBExceptionService = BuildException(ex, DBcommand, "SqlServerService:ExecuteScalarCommand")
                ' add to the collection of exceptions
                exceptions.Add(ex2)
                Return Nothing

            Finally
                ' Only the reference is cleared. The connection stays open as GlobalConnection.
                _command = Nothing
            End Try

        End Function

#End Region

#Region " Execute Batch Methods "

        ''' <summary>
        ''' Opens its own connection on every call. When a transaction is needed, it begins a new
        ''' one and replaces whatever _transaction held. It does not use GlobalConnection.
        ''' </summary>
        Public Function ExecuteBatchCommand(ByVal DBcommand As DBBatchCommand, ByVal exceptions As ExceptionCollection) As Boolean

            ' since this is a batch command,
            ' the first thing we need to do is build the command
            Try
                Dim inTransaction As Boolean

                ' build the command object
                _command = BuildBatchCommand(DBcommand, inTransaction, exceptions)

                If _command Is Nothing Then
                    ' an error occurred building the command
                    ' just return false

                    Dim rex2 As DBExceptionService
                    rex2 = BuildRuleException(ExceptionNumberType.GeneralException, _
                                             "Failed to generate the SQL command", _
                                             "SqlServerService Class", _
                                             DBcommand, _
                                             "SqlServerService:ExecuteBatchCommand")

                    ' add to the collection of exceptions
                    exceptions.Add(rex2)

                    Return False
                End If

                ' open the connection
                _command.Connection.Open()

                ' now begin in transaction if required
                If inTransaction Then
                    ' The transaction has to be begun after Open, because BeginTransaction needs
                    ' an open connection.
                    _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                    _command.Transaction = _transaction
                    ' set _inTransaction flag to prevent the
                    ' connection from being closed by _command
                    _inTransaction = True
                Else
                    ' set the inTransaction flag to false
                    _inTransaction = False
                End If

                ' now we have to loop thru the string collection
                ' that holds the commands to execute
                ' and execute each one in turn
                Dim statementFailed As Boolean = False
                Dim sCommandText As String
                ' Each statement runs in order on the same SqlCommand, so they all share its
                ' parameters.
                For Each sCommandText In DBcommand.CommandText
                    Try
                        ' execute the command
                        _command.CommandText = sCommandText
                        _command.ExecuteNonQuery()

                    Catch sqlex As SqlException
                        DBcommand.TransactionStatus = TransactionStatus.Fail
                        statementFailed = True

                        ' Keeps the text of the last statement that raised a SqlException. Other
                        ' exception types leave it unchanged.
                        Me.failedQuery = sCommandText

                        Dim sqlex2 As DBExceptionService = BuildSqlException(sqlex, DBcommand, "SqlServerService:ExecuteBatchCommand")
                        ' add to the collection of exceptions
                        exceptions.Add(sqlex2)

                        ' check if we are operating in a transaction
                        If _inTransaction = True Then
                            ' we need to fail out of this loop
                            ' set the failure flag
                            _transactionFailed = True

                            ' set the transaction status
                            DBcommand.TransactionStatus = TransactionStatus.Fail

                            ' Inside a transaction, the first failure ends the batch with no
                            ' rollback. Finally leaves the connection open because _inTransaction
                            ' is True.
                            Return False
                        End If

                    Catch ex As System.Exception
                        DBcommand.TransactionStatus = TransactionStatus.Fail
                        statementFailed = True

                        Dim ex2 As DBExceptionService = BuildException(ex, DBcommand, "SqlServerService:ExecuteBatchCommand")
                        ' add to the collection of exceptions
                        exceptions.Add(ex2)

                        ' check if we are operating in a transaction
                        If _inTransaction = True Then
                            ' we need to fail out of this loop
                            ' set the failure flag
                            _transactionFailed = True

                            ' set the transaction status
                            DBcommand.TransactionStatus = TransactionStatus.Fail

                            Return False
                        End If
                    End Try

                Next

                If _inTransaction = False Then
                    ' if we are not in a transaction, close the connection
                    _command.Connection.Close()
                Else
                    ' A completed transactional batch clears any earlier failure flag.
                    _transactionFailed = False
                End If

                ' Outside a transaction, a failing statement does not stop the loop, so the
                ' remaining statements still run and the batch reports failure at the end.
                If statementFailed Then
                    DBcommand.TransactionStatus = TransactionStatus.Fail
                    Return False
                End If

                DBcommand.TransactionStatus = TransactionStatus.Success

            Catch sqlex As SqlException
                ' failure flag
                _transactionFailed = True
                ' set the transaction status
                DBcommand.TransactionStatus = TransactionStatus.Fail

                Dim sqlex2 As DBExceptionService = BuildSqlException(sqlex, DBcommand, "ExecuteBatchCommand")
                ' add to the collection of exceptions
                exceptions.Add(sqlex2)

                Return False

            Catch ex As System.Exception
                ' failure flag
                _transactionFailed = True

                ' set the transaction status
                DBcommand.TransactionStatus = TransactionStatus.Fail

                Dim ex2 As DBExceptionService = BuildException(ex, DBcommand, "ExecuteBatchCommand")
                ' add to the collection of exceptions
                exceptions.Add(ex2)

                Return False

            Finally
                If _inTransaction = False Then
                    ' since its not in transaction and there might not be a 
                    ' a sqlexception, we still need to close the connection in case the error
                    ' happened somewhere else
                    If _command IsNot Nothing AndAlso _command.Connection.State = ConnectionState.Open Then
                        _command.Connection.Close()
                    End If

                    _command = Nothing
                End If
            End Try

            ' if we made it this far, the command succeeded
            Return True
        End Function

        ''' <summary>
        ''' Every failing statement stops the batch, whether or not a transaction is in use.
        ''' TransactionStatus is set only on failure, never to Success.
        ''' </summary>
        Public Function ExecuteLocalBatchCommand(ByVal DBcommand As DBBatchCommand, ByVal exceptions As ExceptionCollection) As Boolean

            ' since this is a batch command,
            ' the first thing we need to do is build the command
            Try
                Dim inTransaction As Boolean

                ' build the command object
                _command = BuildBatchCommand(DBcommand, inTransaction, exceptions)

                If _command Is Nothing Then
                    ' an error occurred building the command
                    ' just return false

                    Dim rex2 As DBExceptionService
                    rex2 = BuildRuleException(ExceptionNumberType.GeneralException, _
                                             "Failed to generate the SQL command", _
                                             "SqlServerService Class", _
                                             DBcommand, _
                                             "SqlServerService:ExecuteBatchCommand")

                    ' add to the collection of exceptions
                    exceptions.Add(rex2)

                    Return False
                End If

                If GlobalConnection Is Nothing Then
                    ' GlobalConnection is not set, so we assume
                    ' that this is a local query

                    ' open the connection
                    _command.Connection.Open()

                    ' if there is a transaction, begin it
                    ' and assign to the command
                    If inTransaction Then
                        _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                    End If

                    ' Without a transaction, this assigns the existing _transaction.
                    ' _inTransaction becomes True either way, so the connection stays open.
                    _command.Transaction = _transaction

                    ' set the inTransaction flag to true
                    _inTransaction = True

                    GlobalConnection = New SqlConnection
                    GlobalConnection = _command.Connection
                Else
                    ' GlobalConnection is set , so we need to
                    ' check for a transaction outside this method
                    _command.Connection = GlobalConnection

                    If inTransaction = True Then

                        If _transaction Is Nothing Then
                            ' this is the first transaction where _transaction is not set
                            _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                        End If

                        _command.Transaction = _transaction
                        ' set the _inTransaction flag to prevent
                        ' the command from being re-executed
                        _inTransaction = True
                    End If
                End If

                ' now we have to loop thru the string collection
                ' that holds the commands to execute
                ' and execute each one in turn
                Dim sCommandText As String
                For Each sCommandText In DBcommand.CommandText
                    Try
                        ' execute the command
                        _command.CommandText = sCommandText
                        _command.ExecuteNonQuery()

                    Catch sqlex As SqlException
                        DBcommand.TransactionStatus = TransactionStatus.Fail

                        Me.failedQuery = sCommandText

                        Dim sqlex2 As DBExceptionService = BuildSqlException(sqlex, DBcommand, "SqlServerService:ExecuteBatchCommand")
                        ' add to the collection of exceptions
                        exceptions.Add(sqlex2)


                        ' No rollback here. The transaction on the shared connection stays open.
                        Return False

                    Catch ex As System.Exception
                        DBcommand.TransactionStatus = TransactionStatus.Fail

                        Dim ex2 As DBExceptionService = BuildException(ex, DBcommand, "SqlServerService:ExecuteBatchCommand")
                        ' add to the collection of exceptions
                        exceptions.Add(ex2)

                        Return False
                    End Try

                Next

                ' if we made it this far, the command succeeded
                Return True

            Catch sqlex As SqlException
                DBcommand.TransactionStatus = TransactionStatus.Fail

                Dim sqlex2 As DBExceptionService = BuildSqlException(sqlex, DBcommand, "ExecuteBatchCommand")
                ' add to the collection of exceptions
                exceptions.Add(sqlex2)

                Return False

            Catch ex As System.Exception
                DBcommand.TransactionStatus = TransactionStatus.Fail

                Dim ex2 As DBExceptionService = BuildException(ex, DBcommand, "ExecuteBatchCommand")
                ' add to the collection of exceptions
                exceptions.Add(ex2)

                Return False

            Finally
                ' unset the command object
                _command = Nothing
            End Try
        End Function

#End Region

#Region " Execute Package Methods "

        ''' <summary>
        ''' Always runs the whole package in one transaction on the first command's connection. The
        ''' commit happens in Finally, and only when no transactional command failed.
        ''' </summary>
        Public Function ExecuteActionPackage(ByVal package As DBActionPackage, ByVal exceptions As ExceptionCollection) As Boolean
            ' we'll be using one connection for the whole package
            Dim conn As SqlConnection = Nothing

            Try
                Dim inTransaction As Boolean

                ' we just need the first command to get the connection
                Dim command As DBActionCommand = package.Commands.Item(0)
                ' The first command is built only to get a connection. It is built again inside
                ' the loop and run there.
                Me._command = Me.BuildActionCommand(command, inTransaction, exceptions)

                If _command Is Nothing Then
                    ' an error occurred building the first command
                    ' just return false

                    Dim rex2 As DBExceptionService
                    rex2 = BuildRuleException(ExceptionNumberType.GeneralException, _
                                             "Failed to generate the first command object", _
                                             "SqlService Class", _
                                             command, _
                                             "SqlService:ExecuteActionPackage")

                    ' add to the collection of exceptions
                    exceptions.Add(rex2)

                    Return False
                End If
                ' grab the connection
                conn = _command.Connection

                ' open the connection
                Try
                    ' If Open fails, the method returns before any transaction exists. The flag
                    ' then keeps Finally from committing.
                    conn.Open()

                Catch sqlex As SqlException
                    ' an exception was thrown
                    ' so we need to set the fail flag
                    ' set the TransactionStatus for the command and add the exception
                    ' to the collection for the parent package to throw back to the client
                    _transactionFailed = True
                    command.TransactionStatus = TransactionStatus.Fail

                    Dim sqlex2 As DBExceptionService = BuildSqlException(sqlex, command, "SqlService:ExecuteActionPackage")
                    exceptions.Add(sqlex2)

                    Return False
                Catch ex As System.Exception
                    _transactionFailed = True
                    command.TransactionStatus = TransactionStatus.Fail

                    Dim ex2 As DBExceptionService = BuildException(ex, command, "SqlService:ExecuteActionPackage")
                    exceptions.Add(ex2)

                    Return False
                End Try

                '  always wrap packages in transactions!
                ' DON'T check the UseTransaction property
                _transaction = conn.BeginTransaction(IsolationLevel)

                ' reset the command object
                _command = Nothing

                ' Clears any failure left by earlier calls, so the commit depends only on this
                ' package.
                _transactionFailed = False

                ' get the dbcommands from package.commands
                For Each dbcommand As DBActionCommand In package.Commands

                    Try
                        ' reset the command object
                        _command = Nothing

                        ' build each command
                        _command = Me.BuildActionCommand(dbcommand, inTransaction, exceptions)

                        If _command Is Nothing Then
                            ' an error occurred building the command
                            ' just return false


                            Dim rex2 As DBExceptionService
                            rex2 = BuildRuleException(ExceptionNumberType.GeneralException, _
                                                     "Failed to generate the command object", _
                                                     "SqlService Class", _
                                                     dbcommand, _
                                                     "SqlService:ExecuteActionPackage")

                            ' add to the collection of exceptions
                            exceptions.Add(rex2)

                            _transactionFailed = True
                            Return False
                        End If

                        ' set the command object to the conn object
                        If dbcommand.UseTransaction Then
                            ' Transactional commands are moved onto the package connection so they
                            ' can share _transaction. The others keep the connection they were
                            ' built with, open it here, and close it again after they run.
                            _command.Connection = conn
                        Else
                            _command.Connection.Open()
                        End If

                        If inTransaction Then
                            ' there will be a transaction

                            If Me._transactionFailed Then
                                ' Once the transaction has failed, the remaining transactional
                                ' commands are skipped. They get no TransactionStatus and add no
                                ' exception. Non-transactional commands after them still run.
                                Exit Try
                            End If

                            ' set the transaction to the command
                            _command.Transaction = _transaction

                            ' call executedbcommand for each command
                            _command.ExecuteNonQuery()

                            ' loop thru the parameters
                            ' and get the output and inputoutput values
                            ' these are the 2 param types which will return data
                            Try
                                Dim param As DBParameter
                                For Each param In dbcommand.Parameters
                                    If param.ParameterDirection = ParameterDirection.Output OrElse _
                                        param.ParameterDirection = ParameterDirection.InputOutput Then
                                        param.ParameterValue = _command.Parameters(param.ParameterName).Value
                                    End If
                                Next
                            Catch
                            End Try

                        Else
                            ' there will be no transaction
                            _command.ExecuteNonQuery()

                            ' close the connection to the server in between
                            If _command.Connection.State = ConnectionState.Open Then _command.Connection.Close()

                            ' loop thru the parameters
                            ' and get the output and inputoutput values
                            ' these are the 2 param types which will return data
                            Try
                                Dim param As DBParameter
                                For Each param In dbcommand.Parameters
                                    If param.ParameterDirection = ParameterDirection.Output OrElse _
                                        param.ParameterDirection = ParameterDirection.InputOutput Then
                                        param.ParameterValue = _command.Parameters(param.ParameterName).Value
                                    End If
                                Next
                            Catch
                            End Try
                        End If

                    Catch sqlex As SqlException
                        ' an exception was thrown
                        ' so we need to rollback the transaction
                        ' set the TransactionStatus for the command and add the exception
                        ' to the collection for the parent package to throw back to the client
                        If dbcommand.UseTransaction Then
                            ' The rollback happens at the first failing transactional command.
                            ' _transactionFailed then makes later transactional commands skip and
                            ' stops the commit in Finally. A failure in a command with
                            ' UseTransaction off leaves the transaction and the flag alone, so the
                            ' package can still commit and return True.
                            _transaction.Rollback()
                            _transactionFailed = True
                        End If
                        dbcommand.TransactionStatus = TransactionStatus.Fail
                        Dim sqlex2 As DBExceptionService = BuildSqlException(sqlex, dbcommand, "SqlService:ExecuteActionPackage")
                        exceptions.Add(sqlex2)

                    Catch ex As System.Exception
                        If dbcommand.UseTransaction Then
                            _transaction.Rollback()
                            _transactionFailed = True
                        End If
                        dbcommand.TransactionStatus = TransactionStatus.Fail
                        Dim ex2 As DBExceptionService = BuildException(ex, dbcommand, "SqlService:ExecuteActionPackage")
                        exceptions.Add(ex2)
                    Finally
                        If Not dbcommand.UseTransaction AndAlso _command IsNot Nothing AndAlso _command.Connection.State = ConnectionState.Open Then _command.Connection.Close()
                    End Try
                Next
                ' end of for each - AS command

                ' only commit the transaction if there were no sql errors
                If _transactionFailed = False Then
                    ' At this point the transaction is still open. Finally commits it or leaves it
                    ' rolled back.
                    Return True
                    ' if there were sql errors return false
                Else : Return False
                End If


            Finally
                ' commit the transaction, then close the connection
                ' only commit the transaction if there were no sql errors
                If Not Me._transactionFailed AndAlso conn IsNot Nothing AndAlso conn.State = ConnectionState.Open Then
                    ' The commit runs in Finally, after the True or False result has already been
                    ' chosen. If Commit throws, the exception reaches the caller in place of that
                    ' result. After a rollback, _transactionFailed is True, so the commit is
                    ' skipped.
                    _transaction.Commit()
                End If

                ' if the connection is open, close the connection
                If conn IsNot Nothing AndAlso conn.State = ConnectionState.Open Then conn.Close()

            End Try

        End Function

#End Region


#End Region


    End Class
End Namespace

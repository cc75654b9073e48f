' Runs packages of SQL Server commands against a DataSet and builds the SqlCommand objects those
' runs need. One runner pushes the DataSet's changes back through a data adapter; the other fills
' tables from select commands. Both runners take the first command's connection as a shared
' connection, open it and begin one transaction on it. Commands flagged for the transaction borrow
' that connection, while the others open and close their own. The _command, _transaction and
' _transactionFailed fields carry state between the command loop, its catch blocks and the Finally
' block that commits. The command builders check the required fields, record any missing field or
' caught exception in the exception collection, and return Nothing instead of throwing.
Imports RalvoRix.Enum.EnumerationService
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Data.OracleClient
Imports System.Data.SqlClient
Imports RalvoRix.Exception
Imports System.Text

Namespace Data
    Partial Friend Class SqlServerService

#Region " ExecuteUpdatePackage - update database "
        '''<summary>
        ''' Run a DBSelectPackage type object containing one or more commands.
        ''' Run the commands in the package inside or outside
        ''' a transaction and update the database from the dataset.
        ''' </summary>
        Public Function ExecuteUpdatePackage(ByVal package As DBSelectPackage _
                                             , ByVal dataSet As DataSet _
                                             , ByVal exceptions As ExceptionCollection) As Boolean
            ' tableName and maxRecords are ByRef outputs of BuildSelectCommand. After each build
            ' they hold that command's table name and row limit, and the Update call below uses
            ' that table name.
            Dim tableName As String = Nothing
            ' One adapter is reused for every command in the package, so its action commands and
            ' its RowUpdated subscription are reset on each pass of the loop.
            Dim dataAdapter As New SqlDataAdapter
            Dim commandBuilder As SqlCommandBuilder = Nothing
            Dim connection As SqlConnection = Nothing
            Dim maxRecords As Integer
            Dim DBcommand As DBSelectCommand
            Try
                ' The first command's connection string decides the connection shared by all
                ' transactional commands. This command is built once here for that connection and
                ' built again inside the loop.
                DBcommand = package.Commands(0)
                'set the database command and open the connection .
                _command = BuildSelectCommand(DBcommand, tableName, maxRecords, exceptions)
                If _command Is Nothing Then
                    Dim err As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the first command object", "SqlService Class", DBcommand, "SqlService:ExecuteUpdatePackage")
                    exceptions.Add(err)
                    err = Nothing
                    Return False
                End If
                connection = _command.Connection
                Try
                    ' If opening fails, the error is recorded and the flag is set so the Finally
                    ' block does not commit. The method then returns False before any command
                    ' runs.
                    connection.Open()
                Catch ex As SqlException
                    _transactionFailed = True
                    DBcommand.TransactionStatus = TransactionStatus.Fail
                    Dim errObj As DBExceptionService = BuildSqlException(ex, DBcommand, "SqlService:ExecuteUpdatePackage")
                    exceptions.Add(errObj)
                    errObj = Nothing
                    Return False
                Catch e As System.Exception
                    _transactionFailed = True
                    DBcommand.TransactionStatus = TransactionStatus.Fail
                    Dim err As DBExceptionService = BuildException(e, DBcommand, "SqlServerService:ExecuteUpdatePackage")
                    exceptions.Add(err)
                    err = Nothing
                    Return False
                End Try

                ' One transaction is begun at the class's IsolationLevel even when no command in
                ' the package uses it. The Finally block commits it when no transactional command
                ' has failed.
                _transaction = connection.BeginTransaction(IsolationLevel)
                _command = Nothing
                ' The field outlives the call, so resetting it here clears a failure left over
                ' from an earlier call on this instance.
                _transactionFailed = False

                For Each DBcommand In package.Commands
                    Try
                        'set the database command.
                        _command = Nothing
                        ' This call overwrites tableName and maxRecords for each command.
                        _command = BuildSelectCommand(DBcommand, tableName, maxRecords, exceptions)

                        If _command Is Nothing Then
                            Dim err As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the command object", "SqlService Class", DBcommand, "SqlService:ExecuteUpdatePackage")
                            exceptions.Add(err)
                            err = Nothing
                            ' The work done so far is rolled back and flagged, so Finally does
                            ' not commit it.
                            If Not _transactionFailed Then
                                _transactionFailed = True
                                _transaction.Rollback()
                            End If
                            Return False
                        End If

                        ' A transactional command drops the fresh connection from
                        ' BuildSelectCommand and takes the shared open one, because it must run on
                        ' the transaction's connection. Any other command opens its own
                        ' connection, which is closed after the update or in the Finally below.
                        If DBcommand.UseTransaction Then
                            _command.Connection = connection

                        Else
                            _command.Connection.Open()

                        End If



                        dataAdapter.SelectCommand = _command
                        ' Clearing the action commands keeps the previous command's insert, update
                        ' or delete from being used against this table, so the command builder can
                        ' supply new ones.
                        dataAdapter.InsertCommand = Nothing
                        dataAdapter.UpdateCommand = Nothing
                        dataAdapter.DeleteCommand = Nothing

                        'build the data adapter . 'We are using the command builder as well .
                        'If you . provide insert, delete or update commands the command .
                        'builder does not generate those commands. 
                        commandBuilder = Nothing

                        ' A SqlCommandBuilder attached to the adapter derives insert, update and
                        ' delete statements from the select command for each action command left
                        ' Nothing. For that, the select must return a primary key or unique
                        ' column.
                        commandBuilder = New SqlCommandBuilder(dataAdapter)

                        'attach the insert, delete and update commands if specified .
                        'BuildAdapterCommand() generates them; the command builder
                        'supplies the commands that are not specified.
                        If Not DBcommand.InsertCommand Is Nothing Then
                            Dim insertCommand As SqlCommand
                            Dim useTransaction As Boolean
                            ' BuildAdapterCommand records its own failures in exceptions. When it
                            ' returns Nothing, the adapter keeps the builder-generated command for
                            ' that action.
                            insertCommand = Me.BuildAdapterCommand(DBcommand.InsertCommand, useTransaction, exceptions)
                            If Not insertCommand Is Nothing Then
                                dataAdapter.InsertCommand = insertCommand

                            End If

                        End If
                        If Not DBcommand.UpdateCommand Is Nothing Then
                            Dim updateCommand As SqlCommand
                            Dim useTransaction As Boolean
                            updateCommand = Me.BuildAdapterCommand(DBcommand.UpdateCommand, useTransaction, exceptions)
                            If Not updateCommand Is Nothing Then
                                dataAdapter.UpdateCommand = updateCommand

                            End If

                        End If
                        If Not DBcommand.DeleteCommand Is Nothing Then
                            Dim deleteCommand As SqlCommand
                            Dim useTransaction As Boolean
                            deleteCommand = Me.BuildAdapterCommand(DBcommand.DeleteCommand, useTransaction, exceptions)
                            If Not deleteCommand Is Nothing Then
                                dataAdapter.DeleteCommand = deleteCommand

                            End If

                        End If

                        If DBcommand.UseTransaction Then
                            'Update the table.
                            If _transactionFailed Then
                                ' After a transactional failure the transaction has already been
                                ' rolled back. Later transactional commands are therefore skipped,
                                ' while non-transactional ones still run.
                                Continue For

                            End If
                            _command.Transaction = _transaction
                            EnlistAdapterCommands(dataAdapter)
                            dataAdapter.ContinueUpdateOnError = False
                            ' Removing before adding keeps exactly one OnRowUpdated subscription
                            ' on the reused adapter. Without the removal, each pass would add
                            ' another, and the handler would fire several times per row.
                            RemoveHandler dataAdapter.RowUpdated, AddressOf OnRowUpdated
                            AddHandler dataAdapter.RowUpdated, New SqlRowUpdatedEventHandler(AddressOf OnRowUpdated)
                            ' ContinueUpdateOnError is cleared on this path, so a failing row
                            ' throws here and the catch below rolls back.
                            dataAdapter.Update(dataSet, tableName)

                            'Read in  output parameter values.
                            Try
                                ' Output and InputOutput values are copied back by name onto the
                                ' caller's DBParameter objects, which is how results reach the
                                ' caller after the call.
                                For Each param As DBParameter In DBcommand.Parameters
                                    If param.ParameterDirection = ParameterDirection.Output OrElse param.ParameterDirection = ParameterDirection.InputOutput Then
                                        param.ParameterValue = _command.Parameters(param.ParameterName).Value
                                    End If
                                Next
                            Catch
                                'If an error occurs, ignore it, most probably there are no output params to get
                                'MSSQLServer for exampleif the SP doesn't have a return statement throws an error
                            End Try

                        Else
                            ' Row failures are stored on the rows instead of thrown. The Finally
                            ' block turns them into exceptions. Transactional commands clear the
                            ' setting again before their own update.
                            dataAdapter.ContinueUpdateOnError = True

                            RemoveHandler dataAdapter.RowUpdated, AddressOf OnRowUpdated
                            AddHandler dataAdapter.RowUpdated, New SqlRowUpdatedEventHandler(AddressOf OnRowUpdated)
                            dataAdapter.Update(dataSet, tableName)
                            ' The Finally block checks the state again, so closing here means it
                            ' later finds the connection closed and skips it.
                            If _command.Connection.State = ConnectionState.Open Then
                                _command.Connection.Close()


                            End If

                            'Read in  output parameter values.
                            Try
                                For Each param As DBParameter In DBcommand.Parameters
                                    If param.ParameterDirection = ParameterDirection.Output OrElse param.ParameterDirection = ParameterDirection.InputOutput Then
                                        param.ParameterValue = _command.Parameters(param.ParameterName).Value
                                    End If
                                Next
                            Catch
                                'If an error occurs, ignore it, most probably there are no output params to get
                                'MSSQLServer for exampleif the SP doesn't have a return statement throws an error
                            End Try


                        End If
                    Catch ex As SqlException
                        'Rollback the transaction and record the error.
                        If DBcommand.UseTransaction Then
                            ' The rollback undoes every transactional command run so far, not just
                            ' this one, and the flag stops the Finally block from committing. A
                            ' failing non-transactional command only marks itself failed.
                            _transaction.Rollback()
                            _transactionFailed = True
                        End If

                        ' TransactionStatus is set on the failing command in both cases, so a
                        ' caller can see which commands failed.
                        DBcommand.TransactionStatus = TransactionStatus.Fail
                        Dim err As DBExceptionService = BuildSqlException(ex, DBcommand, "SqlService:ExecuteActionPackage")
                        exceptions.Add(err)
                        err = Nothing
                    Catch e As System.Exception
                        'Rollback the transaction and record the error.
                        If DBcommand.UseTransaction Then
                            _transaction.Rollback()
                            _transactionFailed = True
                        End If

                        DBcommand.TransactionStatus = TransactionStatus.Fail
                        Dim err As DBExceptionService = BuildException(e, DBcommand, "SqlService:ExecuteUpdatePackage")
                        exceptions.Add(err)
                        err = Nothing

                    Finally
                        ' A command outside the transaction releases its own connection here,
                        ' also when the adapter throws.
                        If _command IsNot Nothing AndAlso Not DBcommand.UseTransaction _
                            AndAlso _command.Connection.State = ConnectionState.Open Then
                            _command.Connection.Close()
                        End If
                    End Try
                Next
                ' The result is True unless a transactional command failed. Errors from
                ' non-transactional commands appear only in exceptions and in their
                ' TransactionStatus.
                If _transactionFailed = False Then
                    Return True
                Else
                    Return False
                End If

            Finally
                ' Commit runs only while the shared connection is still open and no failure is
                ' flagged. An early return before the connection was assigned leaves connection
                ' Nothing, so no commit is attempted.
                If Not _transactionFailed AndAlso connection IsNot Nothing AndAlso connection.State = ConnectionState.Open Then
                    _transaction.Commit()
                End If
                If connection IsNot Nothing AndAlso connection.State = ConnectionState.Open Then
                    connection.Close()
                End If
                ' Every table of the set is scanned for row errors.
                If dataSet.HasErrors Then
                    Dim row As DataRow
                    For Each table As DataTable In dataSet.Tables
                        For Each row In table.Rows
                            If row.HasErrors Then


                                Dim exceptionObject As New ExceptionService
                                exceptionObject.Message = row.RowError
                                exceptionObject.ErrorSource = "ExecuteUpdatePackage"
                                exceptionObject.LineNumber = 0
                                exceptionObject.ErrorNumber = 0
                                exceptions.Add(exceptionObject)

                            End If


                        Next
                    Next
                End If
                ' Unhooking the handler means the adapter no longer holds a reference back to this
                ' instance once the method ends.
                RemoveHandler dataAdapter.RowUpdated, AddressOf OnRowUpdated
                dataAdapter = Nothing
            End Try


        End Function
#End Region

#Region " ExecuteSelectPackage - populate dataset package "
        '<summary>
        '   Run a DBSelectPackage type object containing one or more select statements.
        '   that populate a dataset. 
        '</summary>
        Public Function ExecuteSelectPackage(ByVal package As DBSelectPackage _
                                             , ByVal dataSet As DataSet _
                                             , ByVal exceptions As ExceptionCollection) As Boolean
            Dim tableName As String = Nothing
            Dim rowsReturned As Integer
            Dim dataAdapter As New SqlDataAdapter
            Dim maxRecords As Integer
            Dim connection As SqlConnection = Nothing
            Dim DBcommand As DBSelectCommand

            Try
                ' As in ExecuteUpdatePackage, the first command only supplies the shared
                ' connection for the transaction and is built again inside the loop.
                DBcommand = package.Commands(0)
                'set the database command and open the connection .
                _command = BuildSelectCommand(DBcommand, tableName, maxRecords, exceptions)
                If _command Is Nothing Then
                    Dim err As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the first command object", "SqlService Class", DBcommand, "SqlService:ExecuteUpdatePackage")
                    exceptions.Add(err)
                    err = Nothing
                    Return False
                End If
                connection = _command.Connection
                Try
                    connection.Open()
                Catch ex As SqlException
                    _transactionFailed = True
                    DBcommand.TransactionStatus = TransactionStatus.Fail
                    Dim errObj As DBExceptionService = BuildSqlException(ex, DBcommand, "SqlService:ExecuteUpdatePackage")
                    exceptions.Add(errObj)
                    errObj = Nothing
                    Return False
                Catch e As System.Exception
                    _transactionFailed = True
                    DBcommand.TransactionStatus = TransactionStatus.Fail
                    Dim err As DBExceptionService = BuildException(e, DBcommand, "SqlServerService:ExecuteUpdatePackage")
                    exceptions.Add(err)
                    err = Nothing
                    Return False
                End Try

                ' Selects flagged UseTransaction read inside this one transaction at the class's
                ' IsolationLevel. It is committed in the Finally block when no transactional
                ' select has failed.
                _transaction = connection.BeginTransaction(IsolationLevel)
                _command = Nothing
                _transactionFailed = False

                For Each DBcommand In package.Commands
                    Try
                        ' When Evaluation is true, each command's MaxRecords is overwritten with
                        ' 10 before the build, so each table receives at most ten rows. The change
                        ' stays on the caller's command object.
                        If Common.CommonService.Evaluation Then
                            DBcommand.MaxRecords = 10
                        End If
                        'set the database command.
                        _command = Nothing
                        _command = BuildSelectCommand(DBcommand, tableName, maxRecords, exceptions)

                        ' A command that cannot be built ends the whole package at once with
                        ' False, and the commands after it are not run.
                        If _command Is Nothing Then
                            Dim err As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the command object", "SqlService Class", DBcommand, "SqlService:ExecuteSelectPackage")
                            exceptions.Add(err)
                            err = Nothing
                            Return False
                        End If

                        If DBcommand.UseTransaction Then
                            _command.Connection = connection

                        Else
                            _command.Connection.Open()

                        End If

                        dataAdapter.SelectCommand = _command

                        If DBcommand.UseTransaction Then
                            'Fill the dataset object.
                            'Transaction aborts on error for any data table.
                            If _transactionFailed Then
                                ' Once a transactional select has failed, later transactional
                                ' selects are skipped, while non-transactional ones still fill
                                ' their tables.
                                Continue For

                            End If

                            _command.Transaction = _transaction
                            ' Add datatable to the dataset if not already done.
                            If Not dataSet.Tables.Contains(tableName) Then
                                dataSet.Tables.Add(New DataTable(tableName))
                            End If


                            ' BeginLoadData suspends notifications, index upkeep and constraint
                            ' checks while rows load. EndLoadData turns them back on and can throw
                            ' a ConstraintException when loaded rows break a constraint; the catch
                            ' below records it.
                            dataSet.Tables(tableName).BeginLoadData()
                            If maxRecords > 0 Then
                                ' With a limit, Fill starts at record 0 and keeps at most
                                ' maxRecords rows: a limit of 10 against a 500-row result loads
                                ' rows 0 to 9. A zero or negative limit loads every row.
                                rowsReturned = dataAdapter.Fill(dataSet, 0, maxRecords, tableName)
                            Else
                                rowsReturned = dataAdapter.Fill(dataSet, tableName)
                            End If
                            dataSet.Tables(tableName).EndLoadData()
                            If DBcommand.FillSchema Then
                                ' FillSchema runs after the rows are loaded and executes the
                                ' select command again to read the source schema, such as keys and
                                ' column constraints. It adds that schema to the existing table.
                                dataAdapter.FillSchema(dataSet, SchemaType.Source, tableName)
                            End If

                            'Read in  output parameter values.
                            Try
                                For Each param As DBParameter In DBcommand.Parameters
                                    If param.ParameterDirection = ParameterDirection.Output OrElse param.ParameterDirection = ParameterDirection.InputOutput Then
                                        param.ParameterValue = _command.Parameters(param.ParameterName).Value
                                    End If
                                Next
                            Catch
                                'If an error occurs, ignore it, most probably there are no output params to get
                                'MSSQLServer for exampleif the SP doesn't have a return statement throws an error
                            End Try

                        Else

                            'Fill the dataset object for the table.
                            If dataSet.Tables.Contains(tableName) = False Then
                                dataSet.Tables.Add(New DataTable(tableName))
                            End If
                            dataSet.Tables(tableName).BeginLoadData()
                            If maxRecords > 0 Then
                                rowsReturned = dataAdapter.Fill(dataSet, 0, maxRecords, tableName)
                            Else
                                rowsReturned = dataAdapter.Fill(dataSet, tableName)
                            End If
                            dataSet.Tables(tableName).EndLoadData()
                            If DBcommand.FillSchema Then
                                dataAdapter.FillSchema(dataSet, SchemaType.Source, tableName)

                            End If
                            ' The per-command connection is closed right after the fill and schema
                            ' read, so a connection is not held while the remaining commands run.
                            If _command.Connection.State = ConnectionState.Open Then
                                _command.Connection.Close()


                            End If

                            'Read in  output parameter values.
                            Try
                                For Each param As DBParameter In DBcommand.Parameters
                                    If param.ParameterDirection = ParameterDirection.Output OrElse param.ParameterDirection = ParameterDirection.InputOutput Then
                                        param.ParameterValue = _command.Parameters(param.ParameterName).Value

                                    End If

                                Next
                            Catch
                                'If an error occurs, ignore it, most probably there are no output params to get
                                'MSSQLServer for exampleif the SP doesn't have a return statement throws an error
                            End Try
                        End If
                    Catch ex As SqlException
                        ' Rolling back does not remove rows already filled into the DataSet by
                        ' earlier selects; only the database transaction is ended.
                        If DBcommand.UseTransaction Then
                            _transaction.Rollback()
                            _transactionFailed = True
                        End If

                        DBcommand.TransactionStatus = TransactionStatus.Fail
                        Dim err As DBExceptionService = BuildSqlException(ex, DBcommand, "SqlService:ExecuteActionPackage")
                        exceptions.Add(err)
                        err = Nothing
                    Catch e As System.Exception
                        If DBcommand.UseTransaction Then
                            _transaction.Rollback()
                            _transactionFailed = True
                        End If

                        DBcommand.TransactionStatus = TransactionStatus.Fail
                        Dim err As DBExceptionService = BuildException(e, DBcommand, "SqlService:ExecuteUpdatePackage")
                        exceptions.Add(err)
                        err = Nothing
                    Finally
                        ' A command outside the transaction releases its own connection here,
                        ' also when the fill throws.
                        If _command IsNot Nothing AndAlso Not DBcommand.UseTransaction _
                            AndAlso _command.Connection.State = ConnectionState.Open Then
                            _command.Connection.Close()
                        End If
                    End Try
                Next


                ' Only a transactional failure makes the result False. Failed non-transactional
                ' selects show up in exceptions and in their TransactionStatus.
                If _transactionFailed = False Then
                    Return True
                Else
                    Return False
                End If


            Finally
                If Not _transactionFailed AndAlso connection IsNot Nothing AndAlso connection.State = ConnectionState.Open Then
                    _transaction.Commit()
                End If
                If connection IsNot Nothing AndAlso connection.State = ConnectionState.Open Then
                    connection.Close()
                End If
                ' Only the rows of the table whose name tableName last received are scanned here,
                ' while ExecuteUpdatePackage scans every table of the set.
                If dataSet.HasErrors Then
                    Dim row As DataRow
                    For Each row In dataSet.Tables(tableName).Rows
                        If row.HasErrors Then


                            Dim exceptionObject As New ExceptionService
                            exceptionObject.Message = row.RowError
                            exceptionObject.ErrorSource = "ExecuteUpdatePackage"
                            exceptionObject.LineNumber = 0
                            exceptionObject.ErrorNumber = 0
                            exceptions.Add(exceptionObject)

                        End If


                    Next
                End If
                RemoveHandler dataAdapter.RowUpdated, AddressOf OnRowUpdated
                dataAdapter = Nothing




            End Try


        End Function
#End Region

#Region " BuildDTSCommand - build an dts sql server command "
        ''' <summary>
        ''' Checks that the transfer command has a table name and a connection string, then returns
        ''' a text-type SqlCommand on a new, unopened connection. A missing field or a caught
        ''' exception is recorded and Nothing is returned.
        ''' </summary>
        Private Function BuildDTSCommand(ByVal DBcommand As DBTransferCommand, ByVal exceptions As ExceptionCollection) As SqlCommand

            Dim CommandText As StringBuilder
            Dim command As SqlCommand = Nothing
            Dim connection As SqlConnection = Nothing
            Dim connectionString As String = DBcommand.ConnectionString
            Dim tableName As String = DBcommand.TableName

            CommandText = New StringBuilder

            Try
                If tableName Is Nothing Then
                    Dim err As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "Table name required", "SqlServerService Class", DBcommand, "SqlServerService:BuildDTSCommand")
                    exceptions.Add(err)
                    err = Nothing

                    Return Nothing
                End If

                ' The checks run in order, table name first, so a command missing both fields
                ' reports only the table name.
                If connectionString Is Nothing Then
                    Dim err As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "Connection string required", "SqlServerService Class", DBcommand, "SqlServerService:BuildDTSCommand")
                    exceptions.Add(err)
                    err = Nothing

                    Return Nothing
                End If

                connection = New SqlConnection With {.ConnectionString = connectionString}



                command = New SqlCommand()
                command.Connection = connection
                command.CommandType = CommandType.Text
                Return command


            Catch ex As SqlException
                Dim err As DBExceptionService = BuildSqlException(ex, DBcommand, "SqlServerService:BuildDTSCommand")
                exceptions.Add(err)
                err = Nothing
                Return Nothing

            Catch e As System.Exception
                Dim err As DBExceptionService = BuildException(e, DBcommand, "SqlServerService:BuildDTSCommand")
                exceptions.Add(err)
                err = Nothing
                Return Nothing

            Finally
                ' Clearing the locals here does not change the result, because the Return value is
                ' taken before the Finally block runs.
                command = Nothing
                connection = Nothing

            End Try

        End Function
#End Region

#Region " BuildSelectCommand - build an sql server dataset command "
        ''' <summary>
        ''' Turns a DBSelectCommand into a SqlCommand on a new connection and hands back the table
        ''' name and row limit that the package runners use for Fill and Update.
        ''' </summary>
        Private Function BuildSelectCommand(ByVal DBcommand As DBSelectCommand, ByRef tableName As String, ByRef maxRecords As Integer, ByVal exceptions As ExceptionCollection) As SqlCommand
            Dim command As SqlCommand = Nothing
            Dim connection As SqlConnection
            Dim connectionString As String
            Dim commandText As String
            Dim commandTimeOut As Integer
            Dim commandKind As CommandEnum
            Dim sparam As SqlParameter
            Dim parameterList As DBParameterCollection = Nothing
            Try
                connectionString = DBcommand.ConnectionString
                commandText = DBcommand.CommandText
                commandTimeOut = DBcommand.CommandTimeOut
                ' maxRecords and tableName are written before validation, so the caller sees this
                ' command's values even when Nothing is returned for a missing connection string
                ' or text. Only the catch blocks reset them to 0 and Nothing.
                maxRecords = DBcommand.MaxRecords
                tableName = DBcommand.TableName
                commandKind = DBcommand.CommandType
                parameterList = DBcommand.Parameters

                ' The checks run in the order connection string, table name, command text. The
                ' first missing field produces a single rule exception, and the rest are not
                ' checked.
                If connectionString Is Nothing Then
                    Dim err As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "Connection string required", "SqlServerService Class", DBcommand, "SqlServerService:BuildSelectCommand")
                    exceptions.Add(err)
                    err = Nothing
                    Return Nothing
                End If
                If tableName Is Nothing Then
                    Dim err As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "Table name for the dataset required", "SqlServerService Class", DBcommand, "SqlServerService:BuildSelectCommand")
                    exceptions.Add(err)
                    err = Nothing
                    Return Nothing
                End If

                If commandText Is Nothing Then
                    Dim err As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "SQL command required", "SqlServerService Class", DBcommand, "SqlServerService:BuildSelectCommand")
                    exceptions.Add(err)
                    err = Nothing
                    Return Nothing
                End If


                ' Each build creates a new, unopened connection. The caller either opens it or
                ' replaces it with the shared transactional one.
                connection = New SqlConnection With {.ConnectionString = connectionString}


                command = New SqlCommand()
                command.CommandTimeout = commandTimeOut
                command.Connection = connection
                ' Any CommandEnum value other than the two handled leaves CommandType at the
                ' SqlCommand default, Text.
                Select Case commandKind
                    Case CommandEnum.Sql
                        command.CommandType = CommandType.Text

                    Case CommandEnum.StoredProcedure
                        command.CommandType = CommandType.StoredProcedure

                End Select


                If parameterList IsNot Nothing AndAlso parameterList.Count > 0 Then
                    For Each param As DBParameter In parameterList
                        ' Parameters keep the caller's names, so the SQL text or stored procedure
                        ' must use those names. For example, a DBParameter named "@id" binds to
                        ' @id in the text.
                        sparam = New SqlParameter(param.ParameterName, param.ParameterType) With {.Value = param.ParameterValue, .Size = param.ParameterSize, .Direction = param.ParameterDirection}
                        command.Parameters.Add(sparam)

                    Next


                End If

                command.CommandText = commandText
                Return command

            Catch ex As SqlException
                Dim err As DBExceptionService = BuildSqlException(ex, DBcommand, "SqlServerService:BuildSelectCommand")
                exceptions.Add(err)
                err = Nothing
                maxRecords = 0
                tableName = Nothing
                Return Nothing

            Catch e As System.Exception
                Dim err As DBExceptionService = BuildException(e, DBcommand, "SqlServerService:BuildSelectCommand")
                exceptions.Add(err)
                err = Nothing
                maxRecords = 0
                tableName = Nothing
                Return Nothing


            Finally
                command = Nothing
                connection = Nothing
                sparam = Nothing

            End Try

        End Function
#End Region

#Region " BuildReaderCommand - build an sql server datareader command "
        ''' <summary>
        ''' Builds a command without a table name or row limit. Unlike BuildSelectCommand, plain SQL
        ''' text with parameters is rewritten by ParameterizeSQL, and its parameters are bound by
        ''' position.
        ''' </summary>
        Private Function BuildReaderCommand(ByVal DBcommand As DBSelectCommand, ByVal exceptions As ExceptionCollection) As SqlCommand
            Dim command As SqlCommand = Nothing
            Dim connection As SqlConnection
            Dim connectionString As String
            Dim commandText As String
            Dim commandTimeOut As Integer
            Dim commandKind As CommandEnum
            Dim parameterIndex As Integer
            Dim sparam As SqlParameter
            Dim parameterList As DBParameterCollection = Nothing
            Try
                connectionString = DBcommand.ConnectionString
                commandText = DBcommand.CommandText
                commandTimeOut = DBcommand.CommandTimeOut
                commandKind = DBcommand.CommandType
                parameterList = DBcommand.Parameters

                If connectionString Is Nothing Then
                    Dim err As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "Connection string required", "SqlServerService Class", DBcommand, "SqlServerService:BuildReaderCommand")
                    exceptions.Add(err)
                    err = Nothing
                    Return Nothing
                End If
                If commandText Is Nothing Then
                    Dim err As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "SQL command required", "SqlServerService Class", DBcommand, "SqlServerService:BuildReaderCommand")
                    exceptions.Add(err)
                    err = Nothing
                    Return Nothing
                End If

                connection = New SqlConnection With {.ConnectionString = connectionString}

                command = New SqlCommand()
                command.CommandTimeout = commandTimeOut
                command.Connection = connection
                Select Case commandKind
                    Case CommandEnum.Sql
                        command.CommandType = CommandType.Text

                    Case CommandEnum.StoredProcedure
                        command.CommandType = CommandType.StoredProcedure

                End Select
                'parameters are numbered in the order they are listed
                parameterIndex = 1
                ' When the list is Nothing or empty, the text skips ParameterizeSQL and reaches
                ' the command unchanged.
                If parameterList IsNot Nothing AndAlso parameterList.Count > 0 Then
                    If commandKind = CommandEnum.Sql Then
                        ' The rewritten text replaces the original and is assigned to the command
                        ' only after all parameters are added.
                        commandText = Common.CommonService.ParameterizeSQL(commandText, ProviderEnum.SQLServer)
                        For Each param As DBParameter In parameterList
                            ' Names come from position, not from ParameterName: three parameters
                            ' become @P1, @P2 and @P3 in list order. The list order must therefore
                            ' match the placeholders in the rewritten text.
                            sparam = New SqlParameter("@P" & parameterIndex, param.ParameterType) With {.Value = param.ParameterValue, .Direction = param.ParameterDirection, .Size = param.ParameterSize}

                            command.Parameters.Add(sparam)
                            parameterIndex = parameterIndex + 1

                            sparam = Nothing
                        Next

                    Else
                        ' For a command kind other than Sql or StoredProcedure, no parameters are
                        ' added even when the list has entries.
                        If commandKind = CommandEnum.StoredProcedure Then
                            For Each param As DBParameter In parameterList
                                ' Stored procedures bind by the caller's parameter names, as in
                                ' BuildSelectCommand.
                                sparam = New SqlParameter(param.ParameterName, param.ParameterType) With {.Value = param.ParameterValue, .Size = param.ParameterSize, .Direction = param.ParameterDirection}
                                command.Parameters.Add(sparam)
                                parameterIndex = parameterIndex + 1

                                sparam = Nothing
                            Next
                        End If

                    End If


                End If

                command.CommandText = commandText
                Return command

            Catch ex As SqlException
                Dim err As DBExceptionService = BuildSqlException(ex, DBcommand, "SqlServerService:BuildReaderCommand")
                exceptions.Add(err)
                err = Nothing
                Return Nothing

            Catch e As System.Exception
                Dim err As DBExceptionService = BuildException(e, DBcommand, "SqlServerService:BuildReaderCommand")
                exceptions.Add(err)
                err = Nothing
                Return Nothing


            Finally
                command = Nothing
                connection = Nothing
                sparam = Nothing

            End Try

        End Function
#End Region

    End Class
End Namespace

Imports System.Data.OracleClient
Imports System.Text
Imports RalvoRix.Common
Imports RalvoRix.Enum
Imports RalvoRix.Exception
Imports RalvoRix.Enum.EnumerationService

Namespace Data

    Partial Friend Class OracleService

#Region "Member Data"

#End Region

#Region "Service"

        ''' <summary>
        ''' Execute an update package
        ''' </summary>
        ''' <param name="package">Update package to execute</param>
        ''' <param name="dataSet">Dataset containing commands to execute</param>
        ''' <param name="exceptions">List of exceptions</param>
        ''' <returns>True if successful, false otherwise</returns>
        Public Function ExecuteUpdatePackage(ByVal package As DBSelectPackage, ByVal dataSet As DataSet, _
                                             ByVal exceptions As ExceptionCollection) As Boolean

            Dim dataAdapter As New OracleDataAdapter
            Dim commandBuilder As OracleCommandBuilder = Nothing
            Dim maxRecords As Integer
            Dim connection As OracleConnection = Nothing
            Dim strTable As String = Nothing

            Try
                'get first command of the package as we need to start a transaction
                'using its connection to support multiple engines.
                'the first command must be executed within a transaction
                Dim DBcommand As DBSelectCommand = package.Commands(0)

                'execute command and build datareader
                _command = BuildSelectCommand(DBcommand, strTable, maxRecords, exceptions)

                ' If the first command cannot be built, nothing has been opened yet. The Finally
                ' block has no connection to commit or close.
                If _command Is Nothing Then
                    'exception must be thrown
                    Dim ex As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the first command object", _
                                                                       "OracleService Class", DBcommand, "OracleService:ExecuteUpdatePackage")
                    exceptions.Add(ex)
                    ex = Nothing
                    Return False
                End If

                'initiate transaction
                connection = _command.Connection

                Try
                    connection.Open()
                Catch ex As OracleException
                    ' Setting the flag keeps the Finally block from committing. The connection
                    ' never opened, so it is not closed either.
                    _transactionFailed = True
                    DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                    Dim exception As DBExceptionService = BuildOracleException(ex, DBcommand, "OracleService:ExecuteUpdatePackage")
                    exceptions.Add(exception)
                    exception = Nothing
                    Return False
                Catch ex As System.Exception
                    _transactionFailed = True
                    DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                    Dim exception As DBExceptionService = BuildException(ex, DBcommand, "OracleService:ExecuteUpdatePackage")
                    exceptions.Add(exception)
                    exception = Nothing
                    Return False
                End Try

                ' The transaction lives on the first command's connection. Only commands with
                ' UseTransaction are moved onto this connection below. The others run on their own
                ' connection, and a rollback does not undo their changes.
                _transaction = connection.BeginTransaction(Me.IsolationLevel)
                ' The first command was built only to obtain a connection. The loop starts again
                ' at Commands(0) and rebuilds it, so it still runs once, inside the loop.
                _command = Nothing
                ' The flag is a member, so it is reset here in case an earlier call on this
                ' instance left it set.
                _transactionFailed = False

                'loop thru all commands in the package
                For Each DBcommand In package.Commands

                    Try
                        'clear command
                        _command = Nothing

                        'execute command and build datareader
                        _command = BuildSelectCommand(DBcommand, strTable, maxRecords, exceptions)

                        If (_command Is Nothing) Then
                            'exception must be thrown
                            Dim ex As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the command object", _
                                                                               "OracleService Class", DBcommand, "OracleService:ExecuteUpdatePackage")
                            exceptions.Add(ex)
                            ex = Nothing
                            ' Returning here still passes through the Finally block. The work of
                            ' transactional commands already run is rolled back and flagged, so
                            ' it is not committed.
                            If Not _transactionFailed Then
                                _transactionFailed = True
                                _transaction.Rollback()
                            End If
                            Return False
                        End If

                        'attach connection and open if necessary
                        If DBcommand.UseTransaction Then
                            ' This replaces the fresh, unopened connection made by
                            ' BuildSelectCommand, so the command joins the shared open connection
                            ' and its transaction.
                            _command.Connection = connection
                        Else
                            ' A command outside the transaction opens its own connection, which is
                            ' closed again right after the adapter finishes.
                            _command.Connection.Open()
                        End If

                        'define select command for adapter
                        dataAdapter.SelectCommand = _command
                        dataAdapter.InsertCommand = Nothing
                        dataAdapter.UpdateCommand = Nothing
                        dataAdapter.DeleteCommand = Nothing

                        'build command builder
                        commandBuilder = Nothing
                        ' The builder generates, from the select command, any insert, update or
                        ' delete statement the adapter lacks. Where the explicit commands below
                        ' are given, they are used instead. Generation needs the select to return
                        ' a key column.
                        commandBuilder = New OracleCommandBuilder(dataAdapter)

                        'if needed, create and attach insert command
                        If Not DBcommand.InsertCommand Is Nothing Then
                            Dim insertCommand As OracleCommand
                            Dim isStoredProcedure As Boolean

                            ' A Nothing result does not stop this command. It still runs with
                            ' whatever the adapter already holds for inserts.
                            insertCommand = BuildAdapterCommand(DBcommand.InsertCommand, isStoredProcedure, exceptions)

                            'assign command
                            If Not insertCommand Is Nothing Then
                                dataAdapter.InsertCommand = insertCommand
                            End If
                        End If

                        'if needed, create and attach update command
                        If Not DBcommand.UpdateCommand Is Nothing Then
                            Dim updateCommand As OracleCommand
                            Dim isStoredProcedure As Boolean

                            ' As with inserts, a Nothing result leaves the adapter's current
                            ' update command in place.
                            updateCommand = BuildAdapterCommand(DBcommand.UpdateCommand, isStoredProcedure, exceptions)

                            'assign command
                            If Not updateCommand Is Nothing Then
                                dataAdapter.UpdateCommand = updateCommand
                            End If
                        End If

                        'if needed, create and attach delete command
                        If Not DBcommand.DeleteCommand Is Nothing Then
                            Dim deleteCommand As OracleCommand
                            Dim isStoredProcedure As Boolean

                            ' As with inserts, a Nothing result leaves the adapter's current
                            ' delete command in place.
                            deleteCommand = BuildAdapterCommand(DBcommand.DeleteCommand, isStoredProcedure, exceptions)

                            'assign command
                            If Not deleteCommand Is Nothing Then
                                dataAdapter.DeleteCommand = deleteCommand
                            End If
                        End If

                        ' This path sets ContinueUpdateOnError to False, so a failing row throws
                        ' into the catch below, which rolls back the whole transaction. The
                        ' non-transactional path sets it to True, so failing rows are marked with
                        ' RowError and skipped. Those row errors are reported from the Finally
                        ' block.
                        If DBcommand.UseTransaction Then
                            'exit if transaction failure
                            If _transactionFailed Then
                                ' Once a transactional command has failed, later transactional
                                ' commands are skipped without adding errors, while
                                ' non-transactional ones still run.
                                Exit Try
                            End If

                            'assign command to transaction
                            _command.Transaction = _transaction
                            EnlistAdapterCommands(dataAdapter)
                            dataAdapter.ContinueUpdateOnError = False

                            'add event handler for row updated so that we can 
                            'populate record count and process errors
                            RemoveHandler dataAdapter.RowUpdated, AddressOf OnRowUpdated
                            AddHandler dataAdapter.RowUpdated, AddressOf OnRowUpdated

                            'precess adapter
                            dataAdapter.Update(dataSet, strTable)

                            'update output parameter values
                            Try
                                Dim parameter As DBParameter

                                For Each parameter In DBcommand.Parameters

                                    'if output or input-output
                                    If parameter.ParameterDirection = ParameterDirection.Output _
                                        OrElse parameter.ParameterDirection = ParameterDirection.InputOutput Then
                                        ' Output values are read after Update, since the provider
                                        ' fills them only once the command has run. A name missing
                                        ' from the command throws, and the empty Catch then drops
                                        ' this and all remaining parameters without recording an
                                        ' error.
                                        parameter.ParameterValue = _command.Parameters(parameter.ParameterName).Value
                                    End If

                                Next parameter
                            Catch
                                'suppress errors due to non retrievable values

                            End Try

                        Else

                            'indicate that update should be bypassed in the event of error
                            dataAdapter.ContinueUpdateOnError = True

                            'add event handler for row updated so that we can 
                            'populate record count and process errors
                            RemoveHandler dataAdapter.RowUpdated, AddressOf OnRowUpdated
                            AddHandler dataAdapter.RowUpdated, AddressOf OnRowUpdated

                            'precess adapter
                            dataAdapter.Update(dataSet, strTable)

                            'if connection is still open, close it
                            If _command.Connection.State = ConnectionState.Open Then
                                ' This releases the command's own connection. The shared
                                ' connection stays open for the commit in Finally.
                                _command.Connection.Close()
                            End If

                            'update output parameter values
                            Try
                                Dim parameter As DBParameter

                                For Each parameter In DBcommand.Parameters

                                    'if output or input-output
                                    If parameter.ParameterDirection = ParameterDirection.Output _
                                        OrElse parameter.ParameterDirection = ParameterDirection.InputOutput Then
                                        ' Same name lookup as the transactional path; the first
                                        ' missing name ends the copy silently.
                                        parameter.ParameterValue = _command.Parameters(parameter.ParameterName).Value
                                    End If

                                Next parameter
                            Catch
                                'suppress errors due to non retrievable values

                            End Try

                        End If


                    Catch e As OracleException
                        'rollback transaction and flag to skip proessing on subsequent commands
                        If DBcommand.UseTransaction Then
                            ' The rollback ends the transaction for the whole package. The flag
                            ' then keeps later transactional commands from running and stops the
                            ' commit in Finally.
                            _transaction.Rollback()
                            _transactionFailed = True
                        End If

                        'mark command failed and push rror to stack
                        DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail

                        ' The error is collected and the loop goes on to the next command instead
                        ' of stopping.
                        Dim exception As DBExceptionService = BuildOracleException(e, DBcommand, "OracleService:ExecuteUpdatePackage")
                        exceptions.Add(exception)
                        exception = Nothing
                    Catch exc As System.Exception

                        'rollback transaction and flag to skip proessing on subsequent commands
                        If DBcommand.UseTransaction Then
                            _transaction.Rollback()
                            _transactionFailed = True
                        End If

                        'mark command failed and push rror to stack
                        DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                        Dim exception As DBExceptionService = BuildException(exc, DBcommand, "OracleService:ExecuteUpdatePackage")
                        exceptions.Add(exception)
                        exception = Nothing

                    Finally
                        ' A command outside the transaction releases its own connection here,
                        ' also when the adapter throws.
                        If _command IsNot Nothing AndAlso Not DBcommand.UseTransaction _
                            AndAlso _command.Connection.State = ConnectionState.Open Then
                            _command.Connection.Close()
                        End If
                    End Try

                Next DBcommand

                'return success
                If Not _transactionFailed Then
                    ' _transactionFailed is set only by a failed open or a failed transactional
                    ' command. True can therefore come back while the exception collection holds
                    ' errors from non-transactional commands, adapter command builds or row
                    ' updates.
                    Return True
                End If

                Return False
            Finally
                If connection IsNot Nothing Then
                    If Not _transactionFailed Then
                        If connection.State = ConnectionState.Open Then
                            ' The commit happens in Finally, after the return value is chosen. It
                            ' runs only when no failure was flagged and the shared connection is
                            ' still open. A failed open leaves the flag set, so a transaction that
                            ' never began is never committed.
                            _transaction.Commit()
                        End If
                    End If

                    If connection.State = ConnectionState.Open Then
                        connection.Close()
                    End If
                End If

                'if errors were encountered on update
                If dataSet.HasErrors Then
                    'insert into exception collection
                    Dim row As DataRow
                    For Each table As DataTable In dataSet.Tables
                        For Each row In table.Rows
                            'process rows with errors
                            If row.HasErrors Then
                                'add exception to collection
                                Dim exception As ExceptionService = New ExceptionService
                                ' Row errors carry no provider error number or line, so both are zero.
                                exception.Message = row.RowError
                                exception.ErrorSource = "ExecuteUpdatePackage"
                                exception.LineNumber = 0
                                exception.ErrorNumber = 0
                                exceptions.Add(exception)
                            End If
                        Next
                    Next
                End If

                RemoveHandler dataAdapter.RowUpdated, AddressOf OnRowUpdated

                dataAdapter = Nothing
            End Try

        End Function

        ''' <summary>
        ''' Execute a select package
        ''' </summary>
        ''' <param name="package">Select package to execute</param>
        ''' <param name="dataSet">Dataset containing commands to execute</param>
        ''' <param name="exceptions">List of exceptions</param>
        ''' <returns>True if successful, false otherwise</returns>
        Public Function ExecuteSelectPackage(ByVal package As DBSelectPackage, ByVal dataSet As DataSet, _
                                              ByVal exceptions As ExceptionCollection) As Boolean

            Dim dataAdapter As New OracleDataAdapter
            Dim maxRecords, recordCount As Integer
            Dim connection As OracleConnection = Nothing
            Dim strTable As String = Nothing

            Try
                'get first command of the package as we need to start a transaction
                'using its connection to support multiple engines.
                'the first command must be executed within a transaction
                Dim DBcommand As DBSelectCommand = package.Commands(0)

                'execute command and build datareader
                _command = BuildSelectCommand(DBcommand, strTable, maxRecords, exceptions)

                ' If the first command cannot be built, no connection is open yet, so the Finally
                ' block has nothing to commit or close.
                If _command Is Nothing Then
                    'exception must be thrown
                    Dim ex As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the first command object", _
                                                                       "OracleService Class", DBcommand, "OracleService:ExecuteUpdatePackage")
                    exceptions.Add(ex)
                    ex = Nothing
                    Return False
                End If

                'initiate transaction
                connection = _command.Connection

                'open connection
                Try
                    connection.Open()
                Catch ex As OracleException
                    ' The flag keeps Finally from committing. The connection never opened, so it
                    ' is not closed either.
                    _transactionFailed = True
                    DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                    Dim exception As DBExceptionService = BuildOracleException(ex, DBcommand, "OracleService:ExecuteUpdatePackage")
                    exceptions.Add(exception)
                    exception = Nothing
                    Return False
                Catch ex As System.Exception
                    _transactionFailed = True
                    DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                    Dim exception As DBExceptionService = BuildException(ex, DBcommand, "OracleService:ExecuteUpdatePackage")
                    exceptions.Add(exception)
                    exception = Nothing
                    Return False
                End Try

                ' As in the update package, only commands with UseTransaction join this connection
                ' and its transaction.
                _transaction = connection.BeginTransaction(Me.IsolationLevel)
                _command = Nothing
                _transactionFailed = False

                'loop thru all commands in the package
                For Each DBcommand In package.Commands

                    Try
                        'if evaluation, limit command to first 10 records
                        If CommonService.Evaluation Then
                            ' This overwrites MaxRecords on the caller's command object, and the
                            ' change stays on the package after the call. It must come before
                            ' BuildSelectCommand, which copies the value into maxRecords. Example:
                            ' a query returning 500 rows loads only rows 0 to 9.
                            DBcommand.MaxRecords = 10
                        End If

                        'clear command
                        _command = Nothing

                        'execute command and build datareader
                        _command = BuildSelectCommand(DBcommand, strTable, maxRecords, exceptions)

                        If (_command Is Nothing) Then
                            'exception must be thrown
                            Dim ex As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the command object", _
                                                                               "OracleService Class", DBcommand, "OracleService:ExecuteSelectPackage")
                            exceptions.Add(ex)
                            ex = Nothing
                            ' Returning here still passes through Finally, which commits the
                            ' transactional work done so far unless a failure was flagged.
                            Return False
                        End If

                        'attach connection and open if necessary
                        If DBcommand.UseTransaction Then
                            ' This replaces the unopened connection from BuildSelectCommand, so
                            ' the fill runs inside the shared transaction.
                            _command.Connection = connection
                        Else
                            ' A non-transactional command opens its own connection, which is
                            ' closed again after the fill.
                            _command.Connection.Open()
                        End If

                        'define select command for adapter
                        dataAdapter.SelectCommand = _command

                        If DBcommand.UseTransaction Then
                            'exit if transaction failure
                            If _transactionFailed Then
                                ' After a transactional failure, later transactional commands are
                                ' skipped without adding errors.
                                Exit Try
                            End If

                            'assign command to transaction
                            _command.Transaction = _transaction

                            'add table if necessary
                            If Not dataSet.Tables.Contains(strTable) Then
                                ' Fill would create the table itself. Adding it first lets
                                ' BeginLoadData be called on it before any rows arrive.
                                dataSet.Tables.Add(New DataTable(strTable))
                            End If

                            ' BeginLoadData suspends notifications, index upkeep and constraint
                            ' checks during the fill. EndLoadData turns them back on and throws if
                            ' the loaded rows break a constraint. The catch below records that as
                            ' a failure of this command.
                            dataSet.Tables(strTable).BeginLoadData()

                            'fill the data set
                            If maxRecords > 0 Then
                                ' A start record of 0 with maxRecords caps the rows loaded. With
                                ' maxRecords 10, at most the first 10 rows are added. Zero or a
                                ' negative value means no cap and takes the other branch.
                                recordCount = dataAdapter.Fill(dataSet, 0, maxRecords, strTable)
                            Else
                                recordCount = dataAdapter.Fill(dataSet, strTable)
                            End If

                            dataSet.Tables(strTable).EndLoadData()

                            'fill schema if necessary
                            If DBcommand.FillSchema Then
                                ' FillSchema runs the select command again to read column and key
                                ' information after the rows are loaded.
                                dataAdapter.FillSchema(dataSet, SchemaType.Source, strTable)
                            End If

                            'update output parameter values
                            Try
                                Dim parameter As DBParameter

                                For Each parameter In DBcommand.Parameters

                                    'if output or input-output
                                    If parameter.ParameterDirection = ParameterDirection.Output _
                                        OrElse parameter.ParameterDirection = ParameterDirection.InputOutput Then
                                        ' Output values exist only after the command has run. The
                                        ' first missing name throws, and the empty Catch silently
                                        ' skips it and the rest.
                                        parameter.ParameterValue = _command.Parameters(parameter.ParameterName).Value
                                    End If

                                Next parameter
                            Catch
                                'suppress errors due to non retrievable values

                            End Try

                        Else

                            'add table if necessary
                            If Not dataSet.Tables.Contains(strTable) Then
                                dataSet.Tables.Add(New DataTable(strTable))
                            End If

                            dataSet.Tables(strTable).BeginLoadData()

                            'fill the data set
                            If maxRecords > 0 Then
                                recordCount = dataAdapter.Fill(dataSet, 0, maxRecords, strTable)
                            Else
                                recordCount = dataAdapter.Fill(dataSet, strTable)
                            End If

                            dataSet.Tables(strTable).EndLoadData()

                            'fill schema if necessary
                            If DBcommand.FillSchema Then
                                dataAdapter.FillSchema(dataSet, SchemaType.Source, strTable)
                            End If


                            'if connection is still open, close it
                            If _command.Connection.State = ConnectionState.Open Then
                                ' This closes only the command's own connection. The shared one
                                ' stays open for the commit.
                                _command.Connection.Close()
                            End If

                            'update output parameter values
                            Try
                                Dim parameter As DBParameter

                                For Each parameter In DBcommand.Parameters

                                    'if output or input-output
                                    If parameter.ParameterDirection = ParameterDirection.Output _
                                        OrElse parameter.ParameterDirection = ParameterDirection.InputOutput Then
                                        parameter.ParameterValue = _command.Parameters(parameter.ParameterName).Value
                                    End If

                                Next parameter
                            Catch
                                'suppress errors due to non retrievable values

                            End Try

                        End If


                    Catch e As OracleException
                        'rollback transaction and flag to skip proessing on subsequent commands
                        If DBcommand.UseTransaction Then
                            ' The rollback ends the transaction for the whole package, and the
                            ' flag blocks later transactional commands and the commit in Finally.
                            _transaction.Rollback()
                            _transactionFailed = True
                        End If

                        'mark command failed and push rror to stack
                        DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail

                        ' The error is collected and the loop moves on to the next command.
                        Dim exception As DBExceptionService = BuildOracleException(e, DBcommand, "OracleService:ExecuteUpdatePackage")
                        exceptions.Add(exception)
                        exception = Nothing
                    Catch exc As System.Exception

                        'rollback transaction and flag to skip proessing on subsequent commands
                        If DBcommand.UseTransaction Then
                            _transaction.Rollback()
                            _transactionFailed = True
                        End If

                        'mark command failed and push rror to stack
                        DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                        Dim exception As DBExceptionService = BuildException(exc, DBcommand, "OracleService:ExecuteUpdatePackage")
                        exceptions.Add(exception)
                        exception = Nothing

                    Finally
                        ' A command outside the transaction releases its own connection here,
                        ' also when the fill throws.
                        If _command IsNot Nothing AndAlso Not DBcommand.UseTransaction _
                            AndAlso _command.Connection.State = ConnectionState.Open Then
                            _command.Connection.Close()
                        End If
                    End Try

                Next DBcommand

                'return success
                If Not _transactionFailed Then
                    ' True means no transactional failure. The exception collection can still hold
                    ' errors from non-transactional commands or from building commands.
                    Return True
                End If

                Return False
            Finally
                If connection IsNot Nothing Then
                    If Not _transactionFailed Then
                        If connection.State = ConnectionState.Open Then
                            ' The commit runs after the return value is chosen, and only when no
                            ' failure was flagged and the shared connection is still open.
                            _transaction.Commit()
                        End If
                    End If

                    If connection.State = ConnectionState.Open Then
                        connection.Close()
                    End If
                End If

                'if errors were encountered on update
                If dataSet.HasErrors Then
                    'insert into exception collection
                    Dim row As DataRow
                    For Each row In dataSet.Tables(strTable).Rows
                        'process rows with errors
                        If row.HasErrors Then
                            'add exception to collection
                            Dim exception As ExceptionService = New ExceptionService
                            ' Row errors carry no provider error number or line, so both are zero.
                            exception.Message = row.RowError
                            exception.ErrorSource = "ExecuteUpdatePackage"
                            exception.LineNumber = 0
                            exception.ErrorNumber = 0
                            exceptions.Add(exception)
                        End If
                    Next
                End If

                RemoveHandler dataAdapter.RowUpdated, AddressOf OnRowUpdated

                dataAdapter = Nothing
            End Try

        End Function

#End Region

#Region "Private Methods"

        ''' <summary>
        ''' Build and return a transfer command.  Rule violations 1001 - 999
        ''' </summary>
        ''' <param name="DBcommand">DBCommand object</param>
        ''' <param name="exceptions">ExceptionCollection object</param>
        ''' <returns>OracleCommand object</returns>
        Private Function BuildDTSCommand(ByVal DBcommand As DBTransferCommand, ByVal exceptions As ExceptionCollection) As OracleCommand

            'aggregate properties
            Dim strConnection As String = DBcommand.ConnectionString
            ' The table name is only required to be present. The returned command does not use it.
            Dim strTable As String = DBcommand.TableName

            Dim command As OracleCommand = Nothing
            Dim sql As New StringBuilder
            Dim connection As OracleConnection

            Try
                'validate
                If (strTable Is Nothing) Then
                    'exception
                    Dim ex As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "Table name required", "OracleService Class", _
                     DBcommand, "OracleService:BuildDTSCommand")
                    exceptions.Add(ex)
                    ex = Nothing
                    Return Nothing
                End If

                'validate
                If strConnection Is Nothing Then
                    'exception
                    Dim ex As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "Connection string required", "OracleService Class", _
                     DBcommand, "OracleService:BuildDTSCommand")
                    exceptions.Add(ex)
                    ex = Nothing
                    Return Nothing
                End If

                'instantiate command
                connection = New OracleConnection
                ' The connection is returned unopened, and the command has no text. The caller has
                ' to set the text and open the connection before use.
                connection.ConnectionString = strConnection
                command = New OracleCommand
                command.Connection = connection
                command.CommandType = CommandType.Text
                Return command

            Catch ex As OracleException
                'exception
                Dim exception As DBExceptionService = BuildOracleException(ex, DBcommand, "OracleService:BuildDTSCommand")
                exceptions.Add(exception)
                exception = Nothing
                Return Nothing
            Catch exc As System.Exception
                'exception
                Dim exception As DBExceptionService = BuildException(exc, DBcommand, "OracleService:BuildDTSCommand")
                exceptions.Add(exception)
                exception = Nothing
                Return Nothing
            Finally
                'clean up
                command = Nothing
                ' Clearing these locals does not touch the returned object, since the caller holds
                ' its own reference.
                connection = Nothing
            End Try

        End Function

        ''' <summary>
        ''' Build and return a data reader.  Rule violations 1001 - 999
        ''' </summary>
        ''' <param name="DBcommand">DBCommand object</param>
        ''' <param name="exceptions">ExceptionCollection object</param>
        ''' <returns>OracleCommand object</returns>
        Private Function BuildReaderCommand(ByVal DBcommand As DBSelectCommand,
         ByVal exceptions As ExceptionCollection) As OracleCommand

            'aggregate properties
            Dim command As OracleCommand = Nothing
            Dim strSql As String
            Dim intTimeOut As Integer
            Dim commandType As EnumerationService.CommandEnum
            Dim connection As OracleConnection
            Dim param As OracleParameter
            Dim connectionString As String
            Dim Parameter As Integer
            Dim parameters As DBParameterCollection = Nothing

            Try
                'aggregate properties
                With DBcommand
                    connectionString = .ConnectionString
                    strSql = .CommandText
                    intTimeOut = .CommandTimeOut
                    commandType = .CommandType
                    parameters = .Parameters
                End With

                'validate
                If connectionString Is Nothing Then
                    'exception
                    Dim ex As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "Connection string required", "OracleService Class", _
                     DBcommand, "OracleService:BuildReaderCommand")
                    exceptions.Add(ex)
                    ex = Nothing
                    Return Nothing
                End If

                'validate
                If strSql Is Nothing Then
                    'exception
                    Dim ex As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "SQL command required", "OracleService Class", _
                     DBcommand, "OracleService:BuildReaderCommand")
                    exceptions.Add(ex)
                    ex = Nothing
                    Return Nothing
                End If

                'instantiate command
                connection = New OracleConnection
                connection.ConnectionString = connectionString
                command = New OracleCommand
                command.Connection = connection

                'assign command type
                Select Case commandType
                    ' A CommandEnum value that matches no case leaves the command at its default
                    ' type of Text.
                    Case EnumerationService.CommandEnum.Sql
                        command.CommandType = System.Data.CommandType.Text
                    Case EnumerationService.CommandEnum.StoredProcedure
                        command.CommandType = System.Data.CommandType.StoredProcedure
                End Select


                'set initial param value
                Parameter = 1

                'if parameters exist
                If (parameters IsNot Nothing) AndAlso (parameters.Count > 0) Then
                    'build parameter for SQL statement

                    'SQL statements
                    If commandType = EnumerationService.CommandEnum.Sql Then
                        'get rewritten sql
                        strSql = CommonService.ParameterizeSQL(strSql, EnumerationService.ProviderEnum.SQLServer)

                        'define parameters
                        Dim DBparam As DBParameter

                        For Each DBparam In parameters
                            'append parameters to command
                            param = New OracleParameter(":P" & Parameter, DBparam.ParameterType)
                            param.Value = DBparam.ParameterValue
                            param.Direction = DBparam.ParameterDirection
                            param.Size = DBparam.ParameterSize
                            command.Parameters.Add(param)
                            Parameter = Parameter + 1
                            param = Nothing
                        Next DBparam
                    End If


                    If commandType = EnumerationService.CommandEnum.StoredProcedure Then
                        Dim DBparam As DBParameter
                        'define parameters
                        For Each DBparam In parameters
                            'append parameters to command
                            param = New OracleParameter(DBparam.ParameterName, DBparam.ParameterType)
                            param.Value = DBparam.ParameterValue
                            param.Size = DBparam.ParameterSize
                            param.Direction = DBparam.ParameterDirection
                            command.Parameters.Add(param)
                            Parameter = Parameter + 1
                            param = Nothing
                        Next DBparam
                    End If

                End If

                'assign command text
                command.CommandText = strSql

                'return command
                Return command

            Catch ex As OracleException
                'exception
                Dim exception As DBExceptionService = BuildOracleException(ex, DBcommand, "OracleService:BuildReaderCommand")
                exceptions.Add(exception)
                exception = Nothing
                Return Nothing
            Catch exc As System.Exception
                'exception
                Dim exception As DBExceptionService = BuildException(exc, DBcommand, "OracleService:BuildReaderCommand")
                exceptions.Add(exception)
                exception = Nothing
                Return Nothing
            Finally
                'clean up
                command = Nothing
                ' Clearing these locals does not affect the command already returned to the
                ' caller.
                connection = Nothing
                param = Nothing
            End Try

        End Function

        ''' <summary>
        ''' Build and return a select command.  Rule violations 1001 - 999
        ''' </summary>
        ''' <param name="DBcommand">DBCommand object</param>
        ''' <param name="tableName">String representing return value for the dataset table name</param>
        ''' <param name="maxRecords">Integer representing return value for the maximum record count</param>
        ''' <param name="exceptions">ExceptionCollection object</param>
        ''' <returns>OracleCommand object</returns>
        Private Function BuildSelectCommand(ByVal DBcommand As DBSelectCommand, ByRef tableName As String, ByRef maxRecords As Integer, _
                         ByVal exceptions As ExceptionCollection) As OracleCommand


            'aggregate properties
            Dim command As OracleCommand = Nothing
            Dim strSql As String
            Dim intTimeOut As Integer
            Dim commandType As EnumerationService.CommandEnum
            Dim connection As OracleConnection
            Dim param As OracleParameter
            Dim connectionString As String
            Dim parameters As DBParameterCollection = Nothing

            Try
                'aggregate properties
                With DBcommand
                    connectionString = .ConnectionString
                    strSql = .CommandText
                    intTimeOut = .CommandTimeOut
                    ' tableName and maxRecords are written back before validation. A rule failure
                    ' below therefore returns Nothing with them still set, while an exception
                    ' resets them to 0 and Nothing. Callers treat only a Nothing command as
                    ' failure.
                    maxRecords = .MaxRecords
                    tableName = .TableName
                    commandType = .CommandType
                    parameters = DBcommand.Parameters
                End With

                'validate
                If connectionString Is Nothing Then
                    'exception
                    Dim ex As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "Connection string required", "OracleService Class", _
                     DBcommand, "OracleService:BuildSelectCommand")
                    exceptions.Add(ex)
                    ex = Nothing
                    Return Nothing
                End If

                'validate
                If tableName Is Nothing Then
                    'exception
                    Dim ex As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "Table name for the dataset required", _
                     "OracleService Class", DBcommand, "OracleService:BuildSelectCommand")
                    exceptions.Add(ex)
                    ex = Nothing
                    Return Nothing
                End If

                'validate
                If strSql Is Nothing Then
                    'exception
                    Dim ex As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "SQL command required", "OracleService Class", _
                     DBcommand, "OracleService:BuildSelectCommand")
                    exceptions.Add(ex)
                    ex = Nothing
                    Return Nothing
                End If

                'instantiate command
                connection = New OracleConnection
                ' Each call makes a new, unopened connection. Callers either open it themselves or
                ' replace it with the shared transactional connection.
                connection.ConnectionString = connectionString
                command = New OracleCommand
                command.Connection = connection

                'assign command type
                Select Case commandType
                    Case EnumerationService.CommandEnum.Sql
                        command.CommandType = System.Data.CommandType.Text
                    Case EnumerationService.CommandEnum.StoredProcedure
                        command.CommandType = System.Data.CommandType.StoredProcedure
                End Select

                'if parameters exist
                If (parameters IsNot Nothing) AndAlso (parameters.Count > 0) Then
                    Dim DBparam As DBParameter
                    'define parameters
                    For Each DBparam In parameters
                        'append parameters to command
                        param = New OracleParameter()

                        If DBparam.ParameterType = DbType.DateTime Then
                            param = New OracleParameter(DBparam.ParameterName, OracleType.DateTime)
                        Else
                            ' Parameters keep their own names, and the command text is used as
                            ' given, so its placeholders must match these names.
                            param = New OracleParameter(DBparam.ParameterName, DBparam.ParameterType)
                        End If

                        param.Value = DBparam.ParameterValue
                        param.Direction = DBparam.ParameterDirection
                        param.Size = DBparam.ParameterSize
                        command.Parameters.Add(param)
                        param = Nothing
                    Next DBparam
                End If

                'assign command text
                command.CommandText = strSql

                'return command
                Return command

            Catch ex As OracleException
                'exception
                Dim exception As DBExceptionService = BuildOracleException(ex, DBcommand, "OracleService:BuildSelectCommand")
                exceptions.Add(exception)
                exception = Nothing
                ' This reset keeps callers from seeing a table name or row cap from a build that
                ' failed.
                maxRecords = 0
                tableName = Nothing
                Return Nothing
            Catch exc As System.Exception
                'exception
                Dim exception As DBExceptionService = BuildException(exc, DBcommand, "OracleService:BuildSelectCommand")
                exceptions.Add(exception)
                exception = Nothing
                maxRecords = 0
                tableName = Nothing
                Return Nothing
            Finally
                'clean up
                command = Nothing
                ' Clearing these locals does not affect the command already returned to the
                ' caller.
                connection = Nothing
                param = Nothing
            End Try

        End Function

#End Region

    End Class

End Namespace

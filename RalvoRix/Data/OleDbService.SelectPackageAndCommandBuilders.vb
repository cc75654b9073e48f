' Runs a package of select commands into a DataSet, and turns command descriptions into configured
' OleDbCommand objects for the select, reader, transfer, action, adapter and scalar paths.
' ExecuteSelectPackage builds the first command only to get a connection. It opens that connection
' and starts a transaction on it, then builds and fills each command in turn. Commands that use
' the transaction share that connection, and every other command opens its own. The class fields
' _command, _transaction and _transactionFailed carry state between these steps, so overlapping
' calls on one instance would share them. Each builder checks required values, creates a new
' unopened OleDbConnection from the command's connection string, maps the command kind and copies
' parameters; on any problem it adds an entry to the supplied ExceptionCollection and returns
' Nothing instead of throwing.
Imports System.Text
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports RalvoRix.Enum.EnumerationService
Imports RalvoRix.Exception
Imports RalvoRix.Common

Namespace Data
    Partial Friend Class OleDbService

        ''' <summary>
        ''' Returns True when no command that uses the transaction failed. A failing command that
        ''' does not use the transaction is still added to exceptions, but it leaves the result
        ''' True. Each command fills a DataTable named by its TableName, and output parameter values
        ''' are copied back onto the package's DBParameter objects.
        ''' </summary>
        Public Function ExecuteSelectPackage(ByVal package As DBSelectPackage, _
                                             ByVal dataSet As DataSet, _
                                             ByVal exceptions As ExceptionCollection) _
                                             As Boolean

            ' One adapter serves every command in the package; only its SelectCommand is swapped
            ' on each pass of the loop.
            Dim adapter As New OleDbDataAdapter
            Dim connection As OleDbConnection = Nothing
            ' tableName and maxRecords are overwritten for each command through
            ' BuildSelectCommand's ByRef arguments, just before that command's Fill uses them.
            Dim tableName As String
            Dim maxRecords, rowCount As Integer

            Try
                ' The first command only supplies the connection for the shared transaction. The
                ' OleDbCommand built from it here is discarded before the loop, and the first
                ' command is built again inside the loop like every other one.
                Dim firstCommand As DBSelectCommand = package.Commands(0)


                'Get the first DTO from the DBCommandCollection  
                Dim value As DBParameter
                _command = BuildSelectCommand(firstCommand, tableName, maxRecords, exceptions)
                If _command Is Nothing Then
                    Dim ruleEx As DBExceptionService = BuildRuleException( _
                                       ExceptionNumberType.GeneralException, _
                                       "Failed to generate the first command object", _
                                       "OledbService Class", _
                                       firstCommand, _
                                       "OledbService:ExecuteActionPackage")
                    exceptions.Add(ruleEx)
                    ruleEx = Nothing
                    Return False
                End If

                ' This is the connection the transaction runs on and the one assigned to every
                ' command with UseTransaction set; the Finally block commits on it and closes it.
                connection = _command.Connection

                'Let's open this connection here
                Try
                    ' If opening fails, the first command is marked failed and the method returns
                    ' False. Finally then finds the connection closed, so it neither commits nor
                    ' closes it.
                    connection.Open()
                Catch oledbEx As OleDbException
                    Dim dbEx As DBExceptionService
                    _transactionFailed = True
                    firstCommand.TransactionStatus = TransactionStatus.Fail
                    dbEx = BuildOleDbException(oledbEx, firstCommand, "OledbService:ExecuteActionPackage")
                    exceptions.Add(dbEx)
                    dbEx = Nothing
                    Return False
                Catch ex As System.Exception
                    Dim dbEx As DBExceptionService
                    _transactionFailed = True
                    firstCommand.TransactionStatus = TransactionStatus.Fail
                    dbEx = BuildException(ex, firstCommand, "SqlServerService:ExecuteActionPackage")
                    exceptions.Add(dbEx)
                    dbEx = Nothing
                    Return False
                End Try

                ' IsolationLevel is read from the class. The transaction is begun even if no
                ' command in the package uses it; it is committed in Finally unless a
                ' transactional command failed.
                _transaction = connection.BeginTransaction(IsolationLevel)

                ' Both fields outlive the call, so they are reset here to clear what the first
                ' build and any earlier call on this instance left behind.
                _command = Nothing
                _transactionFailed = False

                'Iterate through commands in the package
                For Each command As DBSelectCommand In package.Commands
                    ' Each command has its own Try, so a failing command is recorded and the loop
                    ' goes on to the next one. An Exit Try inside this block jumps to the Next,
                    ' not out of the loop.
                    Try


                        'Set the max number of records to 10 records
                        'if we are evauating
                        If CommonService.Evaluation Then command.MaxRecords = 10

                        _command = Nothing
                        ' Rebuilding after the evaluation cap matters because BuildSelectCommand
                        ' copies MaxRecords into maxRecords. For example, in evaluation mode a
                        ' MaxRecords of 0 becomes 10, so the Fill below returns at most 10 rows
                        ' instead of all of them.
                        _command = BuildSelectCommand(command, tableName, maxRecords, exceptions)
                        If _command Is Nothing Then
                            Dim ruleEx As DBExceptionService = BuildRuleException( _
                                               ExceptionNumberType.GeneralException, _
                                               "Failed to generate the command object", _
                                               "OledbService Class", _
                                               command, _
                                               "OledbService:ExecuteSelectPackage")
                            exceptions.Add(ruleEx)
                            ruleEx = Nothing
                            Return False
                        End If
                        ' A transactional command drops the unopened connection BuildSelectCommand
                        ' gave it and joins the shared open one. Any other command opens its own
                        ' connection here, and that connection is closed after its fill.
                        If command.UseTransaction Then
                            _command.Connection = connection
                        Else
                            _command.Connection.Open()
                        End If

                        'Assign the connection and transaction to our adapter command
                        adapter.SelectCommand = _command

                        If command.UseTransaction Then
                            ' Once a transactional command has failed and rolled back, every later
                            ' transactional command is skipped without filling and without adding
                            ' to exceptions; commands outside the transaction still run.
                            If _transactionFailed Then Exit Try
                            ' OLE DB refuses to run a command on a connection with a pending local
                            ' transaction unless the command carries that transaction, so this
                            ' must be set before Fill.
                            _command.Transaction = _transaction
                            ' The table is created first so BeginLoadData can be called on it.
                            ' Fill with this source table name then writes into that DataTable,
                            ' and an existing table of the same name is reused, not cleared.
                            If Not dataSet.Tables.Contains(tableName) Then
                                dataSet.Tables.Add(New DataTable(tableName))
                            End If
                            ' BeginLoadData suspends notifications, index upkeep and constraint
                            ' checks while rows load. EndLoadData turns them back on and can throw
                            ' if the loaded rows break a constraint; that exception lands in the
                            ' handler below.
                            dataSet.Tables(tableName).BeginLoadData()
                            ' For example, a maxRecords of 25 calls Fill(dataSet, 0, 25,
                            ' tableName), which starts at record 0 and stops after 25 rows. A
                            ' value of 0 or less loads every row. rowCount receives the number of
                            ' rows Fill added or refreshed.
                            If maxRecords > 0 Then
                                rowCount = adapter.Fill(dataSet, 0, maxRecords, tableName)
                            Else
                                rowCount = adapter.Fill(dataSet, tableName)
                            End If
                            dataSet.Tables(tableName).EndLoadData()

                            ' FillSchema runs after the data, so it adds source column and key
                            ' details to a table that already holds the fetched rows.
                            If command.FillSchema Then
                                adapter.FillSchema(dataSet, SchemaType.Source, tableName)
                            End If
                            'As long as the call to open the connection worked, we will try retrieving any out values from the command
                            Try
                                ' Only Output and InputOutput parameters are copied back, matched
                                ' by ParameterName against the built command's parameters. Any
                                ' error in this copy is ignored by the empty Catch, so it cannot
                                ' turn a completed fill into a failure.
                                For Each value In command.Parameters
                                    If value.ParameterDirection = ParameterDirection.Output OrElse value.ParameterDirection = ParameterDirection.InputOutput Then
                                        value.ParameterValue = _command.Parameters(value.ParameterName).Value
                                    End If
                                Next
                            Catch

                            End Try
                        Else
                            ' These are the same fill steps as the transactional branch, but on
                            ' the command's own connection. Fill leaves a connection open if it
                            ' was already open, so the connection is closed explicitly below.
                            If Not dataSet.Tables.Contains(tableName) Then
                                dataSet.Tables.Add(New DataTable(tableName))
                            End If
                            dataSet.Tables(tableName).BeginLoadData()
                            If maxRecords > 0 Then
                                rowCount = adapter.Fill(dataSet, 0, maxRecords, tableName)
                            Else
                                rowCount = adapter.Fill(dataSet, tableName)
                            End If
                            dataSet.Tables(tableName).EndLoadData()

                            If command.FillSchema Then
                                adapter.FillSchema(dataSet, SchemaType.Source, tableName)
                            End If
                            ' The private connection is closed as soon as the fill and schema load
                            ' finish, before output values are copied back.
                            If _command.Connection.State = ConnectionState.Open Then
                                _command.Connection.Close()
                            End If
                            'As long as the call to open the connection worked, we will try retrieving any out values from the command
                            Try
                                For Each value In command.Parameters
                                    If value.ParameterDirection = ParameterDirection.Output OrElse value.ParameterDirection = ParameterDirection.InputOutput Then
                                        value.ParameterValue = _command.Parameters(value.ParameterName).Value
                                    End If
                                Next
                            Catch

                            End Try
                        End If
                    Catch oledbEx As OleDbException
                        ' On a provider error, a transactional command rolls back the shared
                        ' transaction and sets _transactionFailed, which blocks the commit in
                        ' Finally and makes the call return False. A command outside the
                        ' transaction only gets its own connection closed, if it is still open.
                        Dim dbEx As DBExceptionService
                        If command.UseTransaction Then
                            _transaction.Rollback()
                            _transactionFailed = True
                        ElseIf _command IsNot Nothing AndAlso _command.Connection.State = ConnectionState.Open Then
                            _command.Connection.Close()
                        End If
                        ' The failing command is marked Fail in both cases, so callers can see
                        ' which entry in the package failed.
                        command.TransactionStatus = TransactionStatus.Fail
                        dbEx = BuildOleDbException(oledbEx, command, "OledbService:ExecuteActionPackage")
                        exceptions.Add(dbEx)
                        dbEx = Nothing
                    Catch ex As System.Exception
                        ' Any other exception gets the same handling as the provider error above.
                        ' The Exit Try at the end leaves the handler, and the loop continues with
                        ' the next command.
                        Dim dbEx As DBExceptionService
                        If command.UseTransaction Then
                            _transaction.Rollback()
                            _transactionFailed = True
                        ElseIf _command IsNot Nothing AndAlso _command.Connection.State = ConnectionState.Open Then
                            _command.Connection.Close()
                        End If
                        command.TransactionStatus = TransactionStatus.Fail
                        dbEx = BuildException(ex, command, "OledbService:ExecuteActionPackage")
                        exceptions.Add(dbEx)
                        dbEx = Nothing
                        Exit Try
                    End Try

                Next

                ' The result depends only on _transactionFailed, not on how many entries were
                ' added to exceptions during the loop.
                If Not _transactionFailed Then
                    Return True
                Else
                    Return False
                End If
            Finally
                ' Finally also runs after the early Return False paths. An exception raised
                ' outside the per-command Try, such as one from reading package.Commands(0),
                ' reaches the caller only after this cleanup, because the outer Try has no Catch.
                If connection IsNot Nothing Then
                    ' The commit happens here, after the return value has been chosen. It needs
                    ' the connection still open, so a connection that never opened is skipped and
                    ' only closed if open.
                    If Not _transactionFailed AndAlso connection.State = ConnectionState.Open Then
                        _transaction.Commit()
                    End If
                    If connection.State = ConnectionState.Open Then connection.Close()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Builds a Text command on a new, unopened connection for a transfer command. No
        ''' CommandText is set here, so the caller must supply it before running the command.
        ''' </summary>
        Private Function BuildDTSCommand(ByVal DBcommand As DBTransferCommand, _
                                        ByVal exceptions As ExceptionCollection) As OleDbCommand
            Dim oConnectionString As String = DBcommand.ConnectionString
            Dim tableName As String = DBcommand.TableName
            Dim selectString As New StringBuilder
            Dim oCommand As OleDbCommand = Nothing
            Dim connection As OleDbConnection

            Try

                ' The table name is checked before the connection string, so when both are Nothing
                ' only the table-name exception is recorded.
                If tableName Is Nothing Then
                    Dim ruleEx As DBExceptionService = BuildRuleException( _
                                       ExceptionNumberType.GeneralException, _
                                       "Table name required", _
                                       "OledbService Class", _
                                       DBcommand, _
                                       "OledbService:BuildDTSCommand")
                    exceptions.Add(ruleEx)
                    ruleEx = Nothing
                    Return Nothing
                End If

                If oConnectionString Is Nothing Then
                    Dim ruleEx As DBExceptionService = BuildRuleException( _
                                       ExceptionNumberType.GeneralException, _
                                       "Connection string required", _
                                       "OledbService Class", _
                                       DBcommand, _
                                       "OledbService:BuildDTSCommand")
                    exceptions.Add(ruleEx)
                    ruleEx = Nothing
                    Return Nothing
                End If

                ' The connection is only configured here, never opened; opening it, and any
                ' failure from a bad connection string at that point, is left to the caller.
                connection = New OleDbConnection
                connection.ConnectionString = oConnectionString


                oCommand = New OleDbCommand
                oCommand.Connection = connection
                oCommand.CommandType = CommandType.Text

                ' The return value is taken before Finally runs, so clearing oCommand there does
                ' not affect the object handed back.
                Return oCommand

            Catch oledbEx As OleDbException
                Dim dbEx As DBExceptionService
                dbEx = BuildOleDbException(oledbEx, DBcommand, "OledbService:BuildDTSCommand")
                exceptions.Add(dbEx)
                dbEx = Nothing
                Return Nothing
            Catch ex As System.Exception
                Dim dbEx As DBExceptionService
                dbEx = BuildException(ex, DBcommand, "OledbService:BuildDTSCommand")
                exceptions.Add(dbEx)
                dbEx = Nothing
                Return Nothing
            Finally
                ' These lines only drop local references. The connection stays reachable through
                ' the returned command's Connection property and is neither closed nor disposed.
                oCommand = Nothing
                connection = Nothing
            End Try

        End Function

        ''' <summary>
        ''' Builds an unopened command from a select description, without the table name or record
        ''' limit that BuildSelectCommand also returns. How parameters are added depends on the
        ''' command kind.
        ''' </summary>
        Private Function BuildReaderCommand(ByVal DBcommand As DBSelectCommand, _
                                    ByVal exceptions As ExceptionCollection) As OleDbCommand
            Dim oCommand As OleDbCommand = Nothing
            Dim commandText As String

            Dim commandTimeOut As Integer
            Dim commandKind As CommandEnum
            Dim connection As OleDbConnection
            Dim connectionString As String
            Dim counter As Integer
            Dim parameter As OleDbParameter
            Dim parameters As DBParameterCollection = Nothing

            Try

                connectionString = DBcommand.ConnectionString
                commandText = DBcommand.CommandText
                commandTimeOut = DBcommand.CommandTimeOut
                commandKind = DBcommand.CommandType
                parameters = DBcommand.Parameters

                ' Only Nothing is rejected here. An empty connection string or command text
                ' passes, and fails only when the connection is opened or the command runs.
                If connectionString Is Nothing Then
                    Dim ruleEx As DBExceptionService = BuildRuleException( _
                                       ExceptionNumberType.GeneralException, _
                                       "Connection string required", _
                                       "SqlServerService Class", _
                                       DBcommand, _
                                       "OleDbService:BuildReaderCommand")
                    exceptions.Add(ruleEx)
                    ruleEx = Nothing
                    Return Nothing
                End If

                If commandText Is Nothing Then
                    Dim ruleEx As DBExceptionService = BuildRuleException( _
                                       ExceptionNumberType.GeneralException, _
                                       "SQL command required", _
                                       "SqlServerService Class", _
                                       DBcommand, _
                                       "OleDbService:BuildReaderCommand")
                    exceptions.Add(ruleEx)
                    ruleEx = Nothing
                    Return Nothing
                End If

                ' Each call creates a separate connection, so two commands built from the same
                ' description never share one unless the caller reassigns Connection.
                connection = New OleDbConnection
                connection.ConnectionString = connectionString

                'Get ADO Command 
                oCommand = New OleDbCommand
                ' The timeout is copied as given. OleDbCommand throws ArgumentException for a
                ' negative value, which the general handler below records.
                oCommand.CommandTimeout = commandTimeOut
                oCommand.Connection = connection

                ' CommandEnum values other than Sql and StoredProcedure leave OleDbCommand's
                ' default Text command type in place.
                Select Case commandKind
                    Case CommandEnum.Sql
                        oCommand.CommandType = CommandType.Text
                    Case CommandEnum.StoredProcedure
                        oCommand.CommandType = CommandType.StoredProcedure
                End Select

                counter = 1
                If Not parameters Is Nothing AndAlso parameters.Count > 0 Then
                    ' For SQL text, parameters are added unnamed because OLE DB binds ?
                    ' placeholders by position, so the collection order must match the placeholder
                    ' order. Stored procedure parameters are created with their names. For any
                    ' other kind, no parameters are added at all.
                    If commandKind = CommandEnum.Sql Then
                        For Each param As DBParameter In parameters
                            parameter = New OleDbParameter
                            parameter.DbType = param.ParameterType
                            parameter.Value = param.ParameterValue
                            parameter.Direction = param.ParameterDirection
                            parameter.Size = param.ParameterSize
                            oCommand.Parameters.Add(parameter)
                            counter = counter + 1
                            parameter = Nothing
                        Next
                    ElseIf commandKind = CommandEnum.StoredProcedure Then
                        For Each param As DBParameter In parameters
                            parameter = New OleDbParameter(param.ParameterName, param.ParameterType)
                            parameter.Value = param.ParameterValue
                            parameter.Size = param.ParameterSize
                            parameter.Direction = param.ParameterDirection
                            oCommand.Parameters.Add(parameter)
                            counter = counter + 1
                            parameter = Nothing
                        Next
                    End If

                End If

                oCommand.CommandText = commandText

                Return oCommand

            Catch oledbEx As OleDbException
                Dim dbEx As DBExceptionService
                dbEx = BuildOleDbException(oledbEx, DBcommand, "OleDbService:BuildReaderCommand")
                exceptions.Add(dbEx)
                dbEx = Nothing

                Return Nothing
            Catch ex As System.Exception
                Dim dbEx As DBExceptionService
                dbEx = BuildException(ex, DBcommand, "OleDbService:BuildReaderCommand")
                exceptions.Add(dbEx)
                dbEx = Nothing
                Return Nothing
            Finally
                oCommand = Nothing
                connection = Nothing
                parameter = Nothing
            End Try

        End Function

        ''' <summary>
        ''' Works like BuildReaderCommand, but also returns the command's TableName and MaxRecords
        ''' through ByRef arguments. ExecuteSelectPackage uses these to choose the target table and
        ''' size of each Fill.
        ''' </summary>
        Private Function BuildSelectCommand(ByVal DBcommand As DBSelectCommand, _
                                <Out()> ByRef tableName As String, _
                                <Out()> ByRef maxRecords As Integer, _
                                    ByVal exceptions As ExceptionCollection) As OleDbCommand
            Dim oCommand As OleDbCommand = Nothing
            Dim commandText As String

            Dim commandTimeOut As Integer
            Dim commandKind As CommandEnum
            Dim connection As OleDbConnection
            Dim connectionString As String
            Dim counter As Integer
            Dim parameter As OleDbParameter
            Dim parameters As DBParameterCollection = Nothing


            Try

                connectionString = DBcommand.ConnectionString
                commandText = DBcommand.CommandText
                commandTimeOut = DBcommand.CommandTimeOut
                ' The ByRef values are assigned before any check, so after a rule failure the
                ' caller still receives them. Only the exception handlers reset them to 0 and
                ' Nothing.
                maxRecords = DBcommand.MaxRecords
                tableName = DBcommand.TableName
                commandKind = DBcommand.CommandType
                parameters = DBcommand.Parameters

                ' The checks run in the order connection string, table name, then command text;
                ' the first missing value is the only one reported.
                If connectionString Is Nothing Then
                    Dim ruleEx As DBExceptionService = BuildRuleException( _
                                       ExceptionNumberType.GeneralException, _
                                       "Connection string required", _
                                       "SqlServerService Class", _
                                       DBcommand, _
                                       "OleDbService:BuildSelectCommand")
                    exceptions.Add(ruleEx)
                    ruleEx = Nothing
                    Return Nothing
                End If

                If tableName Is Nothing Then
                    Dim ruleEx As DBExceptionService = BuildRuleException( _
                                       ExceptionNumberType.GeneralException, _
                                       "Table name for the dataset required", _
                                       "SqlServerService Class", _
                                       DBcommand, _
                                       "OleDbService:BuildSelectCommand")
                    exceptions.Add(ruleEx)
                    ruleEx = Nothing
                    Return Nothing
                End If

                If commandText Is Nothing Then
                    Dim ruleEx As DBExceptionService = BuildRuleException( _
                                       ExceptionNumberType.GeneralException, _
                                       "SQL command required", _
                                       "SqlServerService Class", _
                                       DBcommand, _
                                       "OleDbService:BuildSelectCommand")
                    exceptions.Add(ruleEx)
                    ruleEx = Nothing
                    Return Nothing
                End If

                connection = New OleDbConnection
                connection.ConnectionString = connectionString

                'Get ADO Command 
                oCommand = New OleDbCommand
                oCommand.CommandTimeout = commandTimeOut
                oCommand.Connection = connection

                Select Case commandKind
                    Case CommandEnum.Sql
                        oCommand.CommandType = CommandType.Text
                    Case CommandEnum.StoredProcedure
                        oCommand.CommandType = CommandType.StoredProcedure
                End Select

                counter = 1
                ' Parameters are added unnamed and in collection order for both command kinds, so
                ' they bind by position whether the text is SQL or a procedure name.
                If Not parameters Is Nothing AndAlso parameters.Count > 0 Then
                    For Each param As DBParameter In parameters
                        parameter = New OleDbParameter
                        parameter.DbType = param.ParameterType
                        parameter.Value = param.ParameterValue
                        parameter.Size = param.ParameterSize
                        parameter.Direction = param.ParameterDirection
                        oCommand.Parameters.Add(parameter)
                        counter = counter + 1
                        parameter = Nothing
                    Next
                End If

                oCommand.CommandText = commandText

                Return oCommand

            Catch oledbEx As OleDbException
                Dim dbEx As DBExceptionService
                dbEx = BuildOleDbException(oledbEx, DBcommand, "OleDbService:BuildSelectCommand")
                exceptions.Add(dbEx)
                dbEx = Nothing
                maxRecords = 0
                tableName = Nothing
                Return Nothing
            Catch ex As System.Exception
                Dim dbEx As DBExceptionService
                dbEx = BuildException(ex, DBcommand, "OleDbService:BuildSelectCommand")
                exceptions.Add(dbEx)
                dbEx = Nothing
                maxRecords = 0
                tableName = Nothing
                Return Nothing
            Finally
                oCommand = Nothing
                connection = Nothing
                parameter = Nothing
            End Try

        End Function

        ''' <summary>
        ''' Builds an unopened command for an action command. It hands back the command's
        ''' UseTransaction flag through useTransation; the flag is set before validation and again
        ''' in both exception handlers.
        ''' </summary>
        Private Function BuildActionCommand(ByVal DBcommand As DBActionCommand, _
                                        <Out()> ByRef useTransation As Boolean, _
                                    ByVal exceptions As ExceptionCollection) As OleDbCommand
            Dim oCommand As OleDbCommand = Nothing
            Dim commandText As String

            Dim commandTimeOut As Integer
            Dim commandKind As CommandEnum
            Dim connection As OleDbConnection
            Dim connectionString As String
            Dim parameter As OleDbParameter
            Dim parameters As DBParameterCollection = Nothing

            Try

                connectionString = DBcommand.ConnectionString
                commandText = DBcommand.CommandText
                commandTimeOut = DBcommand.CommandTimeOut
                commandKind = DBcommand.CommandType
                parameters = DBcommand.Parameters
                useTransation = DBcommand.UseTransaction

                If connectionString Is Nothing Then
                    Dim ruleEx As DBExceptionService = BuildRuleException( _
                                       ExceptionNumberType.GeneralException, _
                                       "Connection string required", _
                                       "SqlServerService Class", _
                                       DBcommand, _
                                       "OleDbService:BuildActionCommand")
                    exceptions.Add(ruleEx)
                    ruleEx = Nothing
                    Return Nothing
                End If

                If commandText Is Nothing Then
                    Dim ruleEx As DBExceptionService = BuildRuleException( _
                                       ExceptionNumberType.GeneralException, _
                                       "SQL command required", _
                                       "SqlServerService Class", _
                                       DBcommand, _
                                       "OleDbService:BuildActionCommand")
                    exceptions.Add(ruleEx)
                    ruleEx = Nothing
                    Return Nothing
                End If

                connection = New OleDbConnection
                connection.ConnectionString = connectionString

                'Get ADO Command 
                oCommand = New OleDbCommand
                oCommand.CommandTimeout = commandTimeOut
                oCommand.Connection = connection

                Select Case commandKind
                    Case CommandEnum.Sql
                        oCommand.CommandType = CommandType.Text
                    Case CommandEnum.StoredProcedure
                        oCommand.CommandType = CommandType.StoredProcedure
                End Select

                ' Parameters are always created with their names, whatever the command kind.
                If Not parameters Is Nothing AndAlso parameters.Count > 0 Then
                    For Each param As DBParameter In parameters
                        ' DateTime parameters take OleDbType.DBDate and get their name assigned
                        ' separately. Every other type goes through the name-and-type constructor.
                        If param.ParameterType = DbType.DateTime Then
                            parameter = New OleDbParameter
                            parameter.OleDbType = OleDbType.DBDate
                            parameter.ParameterName = param.ParameterName
                        Else
                            parameter = New OleDbParameter(param.ParameterName, param.ParameterType)
                        End If
                        parameter.Value = param.ParameterValue
                        parameter.Size = param.ParameterSize
                        parameter.Direction = param.ParameterDirection
                        oCommand.Parameters.Add(parameter)
                        parameter = Nothing
                    Next
                End If

                oCommand.CommandText = commandText

                Return oCommand

            Catch oledbEx As OleDbException
                Dim dbEx As DBExceptionService
                dbEx = BuildOleDbException(oledbEx, DBcommand, "OleDbService:BuildActionCommand")
                exceptions.Add(dbEx)
                dbEx = Nothing
                useTransation = DBcommand.UseTransaction
                Return Nothing
            Catch ex As System.Exception
                Dim dbEx As DBExceptionService
                dbEx = BuildException(ex, DBcommand, "OleDbService:BuildActionCommand")
                exceptions.Add(dbEx)
                dbEx = Nothing
                useTransation = DBcommand.UseTransaction
                Return Nothing
            Finally
                oCommand = Nothing
                connection = Nothing
                parameter = Nothing
            End Try

        End Function

        ''' <summary>
        ''' Builds a command whose parameters carry no values of their own. Each one is bound to a
        ''' source column and DataRowVersion.Current, so when a data adapter runs this command for a
        ''' changed row, each parameter takes the current value of its column in that row.
        ''' </summary>
        Private Function BuildAdapterCommand(ByVal DBcommand As DBActionCommand, _
                                   <Out()> ByRef useTransation As Boolean, _
                                 ByVal exceptions As ExceptionCollection) As OleDbCommand

            Dim oCommand As OleDbCommand = Nothing
            Dim commandText As String

            Dim commandTimeOut As Integer
            Dim commandKind As CommandEnum
            Dim connection As OleDbConnection
            Dim connectionString As String
            Dim counter As Integer
            Dim parameter As OleDbParameter
            Dim parameters As DBParameterCollection = Nothing


            Try

                connectionString = DBcommand.ConnectionString
                commandText = DBcommand.CommandText
                commandTimeOut = DBcommand.CommandTimeOut
                commandKind = DBcommand.CommandType
                parameters = DBcommand.Parameters
                ' Like BuildActionCommand, the transaction flag is handed back before validation
                ' and again in both exception handlers.
                useTransation = DBcommand.UseTransaction

                If connectionString Is Nothing Then
                    Dim ruleEx As DBExceptionService = BuildRuleException( _
                                       ExceptionNumberType.GeneralException, _
                                       "Connection string required", _
                                       "SqlServerService Class", _
                                       DBcommand, _
                                       "OleDbService:BuildAdapterCommand")
                    exceptions.Add(ruleEx)
                    ruleEx = Nothing
                    Return Nothing
                End If

                If commandText Is Nothing Then
                    Dim ruleEx As DBExceptionService = BuildRuleException( _
                                       ExceptionNumberType.GeneralException, _
                                       "SQL command required", _
                                       "SqlServerService Class", _
                                       DBcommand, _
                                       "OleDbService:BuildAdapterCommand")
                    exceptions.Add(ruleEx)
                    ruleEx = Nothing
                    Return Nothing
                End If

                connection = New OleDbConnection
                connection.ConnectionString = connectionString

                'Get ADO Command
                oCommand = New OleDbCommand
                oCommand.CommandTimeout = commandTimeOut
                oCommand.Connection = connection

                Select Case commandKind
                    Case CommandEnum.Sql
                        oCommand.CommandType = CommandType.Text
                    Case CommandEnum.StoredProcedure
                        oCommand.CommandType = CommandType.StoredProcedure
                End Select

                counter = 1
                If Not parameters Is Nothing AndAlso parameters.Count > 0 Then
                    For Each param As DBParameter In parameters
                        parameter = New OleDbParameter(param.ParameterName, param.ParameterType)
                        parameter.SourceVersion = DataRowVersion.Current
                        ' VB string comparison treats Nothing as equal to an empty string. A
                        ' SourceColumn of Nothing is therefore skipped too, leaving the
                        ' parameter's default SourceColumn.
                        If param.SourceColumn <> "" Then parameter.SourceColumn = param.SourceColumn
                        parameter.Size = param.ParameterSize
                        parameter.Direction = param.ParameterDirection
                        oCommand.Parameters.Add(parameter)
                        counter = counter + 1
                        parameter = Nothing
                    Next
                End If

                oCommand.CommandText = commandText

                Return oCommand


            Catch oledbEx As OleDbException
                Dim dbEx As DBExceptionService
                dbEx = BuildOleDbException(oledbEx, DBcommand, "OleDbService:BuildAdapterCommand")
                exceptions.Add(dbEx)
                dbEx = Nothing
                useTransation = DBcommand.UseTransaction
                Return Nothing
            Catch ex As System.Exception
                Dim dbEx As DBExceptionService
                dbEx = BuildException(ex, DBcommand, "OleDbService:BuildAdapterCommand")
                exceptions.Add(dbEx)
                dbEx = Nothing
                useTransation = DBcommand.UseTransaction
                Return Nothing
            Finally
                oCommand = Nothing
                connection = Nothing
                parameter = Nothing
            End Try

        End Function

        ''' <summary>
        ''' Builds an unopened command for a scalar query, with the same checks and kind mapping as
        ''' the other builders. Parameters are always named and carry their values, whatever the
        ''' command kind.
        ''' </summary>
        Private Function BuildScalarCommand(ByVal DBcommand As DBScalarCommand, ByVal exceptions As ExceptionCollection) As OleDbCommand

            Dim oCommand As OleDbCommand = Nothing
            Dim commandText As String

            Dim commandTimeOut As Integer
            Dim commandKind As CommandEnum
            Dim connection As OleDbConnection
            Dim connectionString As String
            Dim parameter As OleDbParameter
            Dim parameters As DBParameterCollection = Nothing


            Try

                connectionString = DBcommand.ConnectionString
                commandText = DBcommand.CommandText
                commandTimeOut = DBcommand.CommandTimeOut
                commandKind = DBcommand.CommandType
                parameters = DBcommand.Parameters


                ' The connection string is checked before the command text, so only the first
                ' missing value produces a recorded exception.
                If connectionString Is Nothing Then
                    Dim ruleEx As DBExceptionService = BuildRuleException( _
                                       ExceptionNumberType.GeneralException, _
                                       "Connection string required", _
                                       "SqlServerService Class", _
                                       DBcommand, _
                                       "OleDbService:BuildScalarCommand")
                    exceptions.Add(ruleEx)
                    ruleEx = Nothing
                    Return Nothing
                End If

                If commandText Is Nothing Then
                    Dim ruleEx As DBExceptionService = BuildRuleException( _
                                       ExceptionNumberType.GeneralException, _
                                       "SQL command required", _
                                       "SqlServerService Class", _
                                       DBcommand, _
                                       "OleDbService:BuildScalarCommand")
                    exceptions.Add(ruleEx)
                    ruleEx = Nothing
                    Return Nothing
                End If

                connection = New OleDbConnection
                connection.ConnectionString = connectionString

                'Get ADO Command
                oCommand = New OleDbCommand
                oCommand.CommandTimeout = commandTimeOut
                oCommand.Connection = connection

                Select Case commandKind
                    Case CommandEnum.Sql
                        oCommand.CommandType = CommandType.Text
                    Case CommandEnum.StoredProcedure
                        oCommand.CommandType = CommandType.StoredProcedure
                End Select

                ' A Nothing or empty parameter collection leaves the command without parameters
                ' instead of raising an error.
                If Not parameters Is Nothing AndAlso parameters.Count > 0 Then
                    For Each param As DBParameter In parameters
                        parameter = New OleDbParameter(param.ParameterName, param.ParameterType)
                        parameter.Value = param.ParameterValue
                        parameter.Size = param.ParameterSize
                        parameter.Direction = param.ParameterDirection
                        oCommand.Parameters.Add(parameter)
                        parameter = Nothing
                    Next
                End If

                oCommand.CommandText = commandText

                Return oCommand


            Catch oledbEx As OleDbException
                Dim dbEx As DBExceptionService
                dbEx = BuildOleDbException(oledbEx, DBcommand, "OleDbService:BuildScalarCommand")
                exceptions.Add(dbEx)
                dbEx = Nothing
                Return Nothing
            Catch ex As System.Exception
                Dim dbEx As DBExceptionService
                dbEx = BuildException(ex, DBcommand, "OleDbService:BuildScalarCommand")
                exceptions.Add(dbEx)
                dbEx = Nothing
                Return Nothing
            Finally
                oCommand = Nothing
                connection = Nothing
                parameter = Nothing
            End Try

        End Function

    End Class
End Namespace

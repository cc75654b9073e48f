' Runs packages of select commands over ODBC into a DataSet, reads the result schema of a single
' command, and turns the library's command descriptions into OdbcCommand objects ready to run.
' ExecuteSelectPackage builds the package's first command only to get a connection. It opens that
' connection, starts a transaction with IsolationLevel, and then rebuilds each command in turn:
' transactional commands use that shared connection and transaction, and the others open and close
' their own. Rows go into DataSet tables named by each command, and failures are added to the
' caller's exception collection rather than thrown. The methods share the class fields _command,
' _transaction and _transactionFailed, so calls on one instance must not overlap.
Imports System.IO
Imports System.Text
Imports System.Data.Common
Imports System.Data.Odbc
Imports System.Xml.XPath
Imports System.Xml.Serialization

Imports RalvoRix.Business
Imports RalvoRix.Data
Imports RalvoRix.Common
Imports RalvoRix.[Enum]
Imports RalvoRix.Enum.EnumerationService


Namespace Data

    Partial Friend Class OdbcService

#Region " Variables "
#End Region


#Region " Properties "
#End Region


#Region " Databases Methods "

        ''' <summary>
        ''' Returns True only when no transactional command failed, and the shared transaction is
        ''' committed in the Finally block after that result is chosen. When a non-transactional
        ''' command fails, the failure is added to exceptions and recorded on the command's
        ''' TransactionStatus, but the result does not change. A command that cannot be built stops
        ''' the whole run with False.
        ''' </summary>
        Public Function ExecuteSelectPackage(ByVal package As DBSelectPackage, _
                                             ByVal dataSet As DataSet, _
                                             ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As Boolean

            ' BuildSelectCommand fills tableName and maxRecords through ByRef for each command.
            ' They are then used by Fill and by the row-error scan in Finally, which therefore
            ' looks at the table of the last command built.
            Dim tableName As String = Nothing
            Dim dataAdapter As New OdbcDataAdapter
            Dim recordsAffected As Integer
            Dim maxRecords As Integer
            ' Stays Nothing until the first command builds, so a failure that early skips the
            ' commit and close logic in Finally.
            Dim connection As OdbcConnection = Nothing

            Try

                '
                ' Build the first command
                '
                Dim DBcommand As DBSelectCommand
                ' The first command is built here only for its connection and is built again
                ' inside the loop. Its connection object serves every transactional command in the
                ' package, so those commands run against this command's connection string, not
                ' their own.
                DBcommand = package.Commands(0)

                _command = BuildSelectCommand(DBcommand, tableName, maxRecords, exceptions)
                ' BuildSelectCommand has already added the specific reason to exceptions (a
                ' missing connection string, table name or SQL, or a caught exception); this adds
                ' a general entry on top of it.
                If _command Is Nothing Then
                    ' Error in the generation of the command
                    Dim exp As RalvoRix.Exception.DBExceptionService
                    exp = BuildRuleException(ExceptionNumberType.GeneralException, _
                                             "Failed to generate the first command object", _
                                             "OdbcService Class", _
                                             DBcommand, _
                                             "OdbcService:ExecuteUpdatePackage")
                    'Add the error to the exceptions collection
                    exceptions.Add(exp)
                    exp = Nothing
                    Return False
                End If

                '
                ' Now it's fine to start a connection and begin a transaction
                '
                ' Open the connection and initiate a transaction
                connection = _command.Connection
                Try
                    ' If opening fails, both catch branches mark the first command failed and
                    ' return False before any transaction exists, so Finally finds the connection
                    ' closed and commits nothing.
                    connection.Open()
                Catch exp As OdbcException
                    _transactionFailed = True
                    DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                    Dim xmlgExp As RalvoRix.Exception.DBExceptionService
                    xmlgExp = BuildOdbcException(exp, _
                                                 DBcommand, _
                                                 "OdbcService:ExecuteUpdatePackage")
                    'Add the error to the exceptions collection
                    exceptions.Add(xmlgExp)
                    xmlgExp = Nothing
                    Return False
                Catch exp As System.Exception
                    _transactionFailed = True
                    DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                    Dim xmlgExp As RalvoRix.Exception.DBExceptionService
                    xmlgExp = BuildException(exp, _
                                             DBcommand, _
                                             "SqlServerService:ExecuteUpdatePackage")
                    'Add the error to the exceptions collection
                    exceptions.Add(xmlgExp)
                    xmlgExp = Nothing
                    Return False
                End Try
                ' The transaction is kept in the shared _transaction field. It ends either in a
                ' per-command catch, which rolls it back, or in Finally, which commits it.
                _transaction = connection.BeginTransaction(Me.IsolationLevel)

                ' Now that a transaction has begun, release the Command object
                ' as the next command might not be transacted
                _command = Nothing

                ' Reset the transaction failed flag
                _transactionFailed = False

                '
                ' Go through all the command and fire them one by one
                '
                Dim obj As DBSelectCommand
                Dim par As DBParameter
                ' Every command, the first included, is rebuilt here. An exception inside one
                ' iteration is caught for that command only, so the later commands still run.
                For Each obj In package.Commands
                    Try
                        '
                        ' Check if the generated code is to evaluate.
                        ' Altered in version 2.0.
                        '
                        If CommonService.Evaluation Then
                            ' When in evaluation mode limit to 10 recods
                            obj.MaxRecords = 10
                        End If

                        '
                        ' Build the command
                        '
                        ' First erase the previous command
                        _command = Nothing
                        ' The evaluation limit takes effect because BuildSelectCommand reads
                        ' MaxRecords after it was set to 10. For example, a query returning 500
                        ' rows then loads only records 0 to 9.
                        _command = BuildSelectCommand(obj, tableName, maxRecords, exceptions)
                        ' A command that cannot be built stops the remaining commands and returns
                        ' False. Finally still commits the work done so far if no transactional
                        ' command had failed and the shared connection is open.
                        If _command Is Nothing Then
                            Dim exp As RalvoRix.Exception.DBExceptionService
                            exp = BuildRuleException(ExceptionNumberType.GeneralException, _
                                        "Failed to generate the command object", _
                                        "OdbcService Class", _
                                        obj, _
                                        "OdbcService:ExecuteSelectPackage")
                            'Add the error to the exceptions collection
                            exceptions.Add(exp)
                            exp = Nothing
                            Return False
                        End If
                        '
                        ' Execute the command
                        '
                        If obj.UseTransaction Then
                            ' A transactional command drops the new connection it was built with
                            ' and reuses the shared one, which is already open and holds
                            ' _transaction.
                            _command.Connection = connection
                        Else
                            ' A non-transactional command opens its own connection here and closes
                            ' it after the fill. Its work is outside the shared transaction and is
                            ' not rolled back with it.
                            _command.Connection.Open()
                        End If
                        ' One adapter is reused for every command; only its SelectCommand changes
                        ' from one command to the next.
                        dataAdapter.SelectCommand = _command

                        '
                        ' Execute the command against the database
                        '
                        If obj.UseTransaction Then
                            ' After a transactional failure the transaction is already rolled
                            ' back. Later transactional commands are therefore skipped with no
                            ' error entry, while non-transactional commands still run.
                            If _transactionFailed Then
                                Exit Try
                            End If
                            ' The command must carry the shared transaction, because ADO.NET
                            ' providers refuse to run a command on a connection with a pending
                            ' local transaction unless that transaction is assigned to it.
                            _command.Transaction = _transaction
                            ' Check if the table already exists
                            If (Not dataSet.Tables.Contains(tableName)) Then
                                ' The table is created first so that BeginLoadData can be called
                                ' on it. If a table with that name already exists, rows are added
                                ' to it, or merged by primary key if it has one, so two commands
                                ' with the same table name share one table.
                                dataSet.Tables.Add(New DataTable(tableName))
                            End If
                            ' BeginLoadData turns off notifications, index maintenance and
                            ' constraint checks while rows load. EndLoadData turns them back on
                            ' and can throw if the loaded rows break a constraint, which the
                            ' per-command catch then reports.
                            dataSet.Tables(tableName).BeginLoadData()
                            ' A maxRecords above zero limits the fill to that many rows starting
                            ' at record 0; for example, 25 gives at most 25 rows. Zero or a
                            ' negative value loads every row.
                            If maxRecords > 0 Then
                                recordsAffected = dataAdapter.Fill(dataSet, 0, maxRecords, tableName)
                            Else
                                recordsAffected = dataAdapter.Fill(dataSet, tableName)
                            End If
                            dataSet.Tables(tableName).EndLoadData()
                            If obj.FillSchema Then
                                ' Running after Fill, FillSchema adds source schema such as column
                                ' types and key information to the table that was just filled.
                                dataAdapter.FillSchema(dataSet, SchemaType.Source, tableName)
                            End If
                            ' Now apply the output parameters to the DBParameters
                            ' Added: 17/02/03
                            Try
                                ' Output and InputOutput values are copied back onto the caller's
                                ' DBParameter objects by looking up ParameterName on the ODBC
                                ' command. Any failure in this step is swallowed by the empty
                                ' Catch, so it never marks the command failed.
                                For Each par In obj.Parameters
                                    'changed in 2.1
                                    If par.ParameterDirection = ParameterDirection.Output OrElse _
                                       par.ParameterDirection = ParameterDirection.InputOutput Then
                                        par.ParameterValue = _command.Parameters(par.ParameterName).Value
                                    End If
                                Next
                            Catch
                            End Try
                        Else
                            ' Check if the table already exists
                            If (Not dataSet.Tables.Contains(tableName)) Then
                                ' Same table handling as the transactional branch. Rows from a
                                ' non-transactional command stay in the DataSet whatever later
                                ' happens to the transaction.
                                dataSet.Tables.Add(New DataTable(tableName))
                            End If

                            dataSet.Tables(tableName).BeginLoadData()
                            If maxRecords > 0 Then
                                recordsAffected = dataAdapter.Fill(dataSet, 0, maxRecords, tableName)
                            Else
                                recordsAffected = dataAdapter.Fill(dataSet, tableName)
                            End If
                            dataSet.Tables(tableName).EndLoadData()
                            If obj.FillSchema Then
                                dataAdapter.FillSchema(dataSet, SchemaType.Source, tableName)
                            End If
                            ' Fill opens and closes a closed connection by itself but leaves an
                            ' open one open, and this connection was opened above, so it is closed
                            ' here explicitly.
                            If _command.Connection.State = ConnectionState.Open Then
                                _command.Connection.Close()
                            End If
                            ' Now apply the output parameters to the DBParameters
                            ' Added: 1.4
                            Try
                                ' Same copy-back of output values as in the transactional branch,
                                ' done after the command's own connection has been closed.
                                For Each par In obj.Parameters
                                    'changed in 2.1
                                    If par.ParameterDirection = ParameterDirection.Output OrElse _
                                       par.ParameterDirection = ParameterDirection.InputOutput Then
                                        par.ParameterValue = _command.Parameters(par.ParameterName).Value
                                    End If
                                Next
                            Catch
                            End Try
                        End If

                    Catch exp As OdbcException
                        ' Check if a transaction was started
                        If obj.UseTransaction Then
                            ' The rollback also undoes every earlier transactional command in the
                            ' package, because they all share _transaction. Rows already loaded
                            ' into the DataSet stay there. Setting _transactionFailed skips later
                            ' transactional commands and prevents the commit in Finally.
                            _transaction.Rollback()
                            _transactionFailed = True
                        End If
                        ' The failure is recorded on the command itself as well as in exceptions,
                        ' whether or not the command was transactional.
                        obj.TransactionStatus = EnumerationService.TransactionStatus.Fail
                        Dim xmlgExp As RalvoRix.Exception.DBExceptionService
                        xmlgExp = BuildOdbcException(exp, _
                                                     obj, _
                                                     "OdbcService:ExecuteUpdatePackage")
                        'Add the error to the exceptions collection
                        exceptions.Add(xmlgExp)
                        xmlgExp = Nothing

                    Catch exp As System.Exception
                        ' Check if a transaction was started
                        If obj.UseTransaction Then
                            ' Same handling as the ODBC catch above, for exceptions that do not
                            ' come from the ODBC provider, such as a constraint failure from
                            ' EndLoadData.
                            _transaction.Rollback()
                            _transactionFailed = True
                        End If
                        obj.TransactionStatus = EnumerationService.TransactionStatus.Fail
                        Dim xmlgExp As RalvoRix.Exception.DBExceptionService
                        xmlgExp = BuildException(exp, _
                                                 obj, _
                                                 "OdbcService:ExecuteUpdatePackage")
                        'Add the error to the exceptions collection
                        exceptions.Add(xmlgExp)
                        xmlgExp = Nothing
                    End Try
                Next

                '
                ' If no transaction failed, commit the datase batch
                '
                If Not _transactionFailed Then
                    ' True is returned before the transaction is actually committed, because the
                    ' commit runs afterwards in Finally.
                    Return True
                Else
                    Return False
                End If

            Finally

                ' The commit needs the shared connection to still be open. When the connection was
                ' never built or failed to open, nothing is committed.
                If Not connection Is Nothing Then
                    ' Check if the transaction completed file
                    If Not _transactionFailed Then
                        If connection.State = ConnectionState.Open Then
                            _transaction.Commit()
                        End If
                    End If

                    ' Close the connection if it's open
                    If connection.State = ConnectionState.Open Then
                        ' Runs whether the package succeeded or failed, so the shared connection
                        ' is closed at the end of every call that got as far as building the first
                        ' command.
                        connection.Close()
                    End If
                End If

                ' Added 22 mai 2003
                If dataSet.HasErrors Then
                    Dim row As DataRow
                    For Each row In dataSet.Tables(tableName).Rows
                        If row.HasErrors Then
                            Dim exp As New RalvoRix.Exception.ExceptionService
                            exp.Message = row.RowError
                            exp.ErrorSource = "ExecuteUpdatePackage"
                            exp.LineNumber = 0
                            exp.ErrorNumber = 0
                            exceptions.Add(exp)
                            exp = Nothing
                        End If
                    Next
                End If

                ' Detaches OnRowUpdated from the adapter before the adapter reference is released.
                RemoveHandler dataAdapter.RowUpdated, AddressOf OnRowUpdated

                dataAdapter = Nothing
            End Try
        End Function

        ''' <summary>
        ''' Fills a new table named Schema in dataSet with the column schema of one command's
        ''' result, without loading rows. On any failure it returns False and adds entries to
        ''' exceptions. It sets FillSchema on the caller's command object, and that setting stays
        ''' after the call.
        ''' </summary>
        Public Function GetCommandSchema(ByVal DBcommand As DBSelectCommand, _
                                         ByVal dataSet As DataSet, _
                                         ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As Boolean
            Dim dataAdapter As OdbcDataAdapter
            Try
                ' Force the inclusion of the schema in the generation of the command
                DBcommand.FillSchema = True

                Dim tableName As String
                Dim maxRecords As Integer

                ' Only the connection and the command text matter here; tableName and maxRecords
                ' come back but are not used. A command with no table name still fails, because
                ' BuildSelectCommand requires one.
                _command = BuildSelectCommand(DBcommand, tableName, maxRecords, exceptions)
                If _command Is Nothing Then
                    Dim exp As RalvoRix.Exception.DBExceptionService
                    exp = BuildRuleException(ExceptionNumberType.GeneralException, _
                                             "Failed to generate the SQL command", _
                                             "SqlServerService Class", _
                                             DBcommand, _
                                             "OdbcService:GeterateDataTable")
                    'Add the error to the exceptions collection
                    exceptions.Add(exp)
                    exp = Nothing
                    Return False
                End If

                '
                ' Set the schema
                _command.Connection.Open()
                dataAdapter = New OdbcDataAdapter
                dataAdapter.SelectCommand = _command
                ' The table name is fixed, so if dataSet already holds a table called Schema, Add
                ' throws and the general catch returns False.
                dataSet.Tables.Add(New DataTable("Schema"))
                ' With SchemaType.Source, FillSchema reads only schema from the command and
                ' applies column names, types and key information to the Schema table.
                dataAdapter.FillSchema(dataSet, SchemaType.Source, "Schema")
                ' Closed here on success; Finally repeats the check so the connection is also
                ' closed after a failure.
                _command.Connection.Close()

                Return True

            Catch exp As OdbcException
                Dim xmlgExp As RalvoRix.Exception.DBExceptionService
                xmlgExp = BuildOdbcException(exp, _
                                             DBcommand, _
                                             "OdbcService:GenerateDataTable")
                'Add the error to the exceptions collection
                exceptions.Add(xmlgExp)
                xmlgExp = Nothing
                Return False

            Catch exp As System.Exception
                Dim xmlgExp As RalvoRix.Exception.DBExceptionService
                xmlgExp = BuildException(exp, _
                                         DBcommand, _
                                         "OdbcService:GenerateDataTable")
                'Add the error to the exceptions collection
                exceptions.Add(xmlgExp)
                xmlgExp = Nothing
                Return False

            Finally
                ' Close the connection if it's open
                If Not _command Is Nothing Then
                    If _command.Connection.State = ConnectionState.Open Then
                        _command.Connection.Close()
                    End If

                    ' Release the command object
                    _command = Nothing
                    dataAdapter = Nothing
                End If
            End Try
        End Function

#End Region


#Region " Private Methods "

        ''' <summary>
        ''' Creates a text-type OdbcCommand on a new, unopened connection for a transfer command,
        ''' after checking that it has a table name and a connection string. No command text or
        ''' parameters are set here. A missing value adds a rule exception and the method returns
        ''' Nothing.
        ''' </summary>
        Private Function BuildDTSCommand( _
                            ByVal DBcommand As DBTransferCommand, _
                            ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As OdbcCommand

            ' Retrieve the connection string
            Dim connectionString As String = DBcommand.ConnectionString
            Dim tableName As String = DBcommand.TableName
            Dim sql As New StringBuilder()

            Dim oCommand As OdbcCommand = Nothing
            Dim connection As OdbcConnection
            Try
                ' The table name is checked before the connection string, so a command missing
                ' both reports only the table name.
                If tableName Is Nothing Then
                    Dim exp As RalvoRix.Exception.DBExceptionService
                    exp = BuildRuleException(ExceptionNumberType.GeneralException, _
                                             "Table name required", _
                                             "OdbcService Class", _
                                             DBcommand, _
                                             "OdbcService:BuildDTSCommand")
                    'Add the error to the exceptions collection
                    exceptions.Add(exp)
                    exp = Nothing
                    Return Nothing
                End If

                If connectionString Is Nothing Then
                    Dim exp As RalvoRix.Exception.DBExceptionService
                    exp = BuildRuleException(ExceptionNumberType.GeneralException, _
                        "Connection string required", _
                        "OdbcService Class", _
                        DBcommand, _
                        "OdbcService:BuildDTSCommand")
                    'Add the error to the exceptions collection
                    exceptions.Add(exp)
                    exp = Nothing
                    Return Nothing
                End If

                ' Create the connection object
                connection = New OdbcConnection()
                ' Assigning ConnectionString can throw when the keyword syntax is malformed. The
                ' catch blocks turn that into an exception entry and a Nothing result.
                connection.ConnectionString = connectionString

                ' Prepare the create SQL string
                oCommand = New OdbcCommand()
                oCommand.Connection = connection
                oCommand.CommandType = CommandType.Text

                ' The command object itself is returned. Clearing the local oCommand in Finally
                ' happens after the return value has been taken, so it does not affect what the
                ' caller receives.
                Return oCommand

            Catch exp As OdbcException
                Dim xmlgExp As RalvoRix.Exception.DBExceptionService
                xmlgExp = BuildOdbcException(exp, DBcommand, "OdbcService:BuildDTSCommand")
                'Add the error to the exceptions collection
                exceptions.Add(xmlgExp)
                xmlgExp = Nothing
                ' Returns nothing in case of error
                Return Nothing

            Catch exp As System.Exception
                Dim xmlgExp As RalvoRix.Exception.DBExceptionService
                xmlgExp = BuildException(exp, DBcommand, "OdbcService:BuildDTSCommand")
                'Add the error to the exceptions collection
                exceptions.Add(xmlgExp)
                xmlgExp = Nothing
                ' Returns nothing in case of error
                Return Nothing
            Finally
                oCommand = Nothing
                connection = Nothing
            End Try
        End Function

        ''' <summary>
        ''' Builds an unopened OdbcCommand for a select command, without the table-name check and
        ''' row-limit output of BuildSelectCommand. Parameters are bound differently by command
        ''' type: without names for SQL text, and with names for stored procedures.
        ''' </summary>
        Private Function BuildReaderCommand( _
                            ByVal DBcommand As DBSelectCommand, _
                            ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As OdbcCommand

            Dim oCommand As OdbcCommand = Nothing
            Dim parameters As DBParameterCollection = Nothing
            Dim connection As OdbcConnection
            Dim par As OdbcParameter
            Try
                ' Retrieve the connection string
                Dim connectionString As String = DBcommand.ConnectionString
                Dim commandText As String = DBcommand.CommandText
                Dim commandTimeout As Integer = DBcommand.CommandTimeOut
                Dim cmdType As EnumerationService.CommandEnum = DBcommand.CommandType
                parameters = DBcommand.Parameters

                ' Unlike BuildSelectCommand, no table name is required; only a connection string
                ' and command text are checked.
                If connectionString Is Nothing Then
                    Dim exp As RalvoRix.Exception.DBExceptionService
                    exp = BuildRuleException(ExceptionNumberType.GeneralException, _
                                             "Connection string required", _
                                             "SqlServerService Class", _
                                             DBcommand, _
                                             "OdbcService:BuildReaderCommand")
                    'Add the error to the exceptions collection
                    exceptions.Add(exp)
                    exp = Nothing
                    Return Nothing
                End If

                If commandText Is Nothing Then
                    Dim exp As RalvoRix.Exception.DBExceptionService
                    exp = BuildRuleException(ExceptionNumberType.GeneralException, _
                                             "SQL command required", _
                                             "SqlServerService Class", _
                                             DBcommand, _
                                             "OdbcService:BuildReaderCommand")
                    'Add the error to the exceptions collection
                    exceptions.Add(exp)
                    exp = Nothing
                    Return Nothing
                End If

                ' Create the connection object
                connection = New OdbcConnection()
                connection.ConnectionString = connectionString

                ' Prepare the create SQL string
                oCommand = New OdbcCommand()
                ' CommandTimeOut is copied as given. In ADO.NET a timeout of 0 means wait without
                ' limit, and a negative value throws, which the general catch reports.
                oCommand.CommandTimeout = commandTimeout
                oCommand.Connection = connection

                ' Set the type of command
                Select Case cmdType
                    ' Any other CommandEnum value keeps the OdbcCommand's default CommandType of
                    ' Text, and no parameters are added for it below.
                    Case EnumerationService.CommandEnum.Sql
                        oCommand.CommandType = CommandType.Text
                    Case EnumerationService.CommandEnum.StoredProcedure
                        oCommand.CommandType = CommandType.StoredProcedure
                End Select

                ' Now add all the parameters if any
                Dim i As Integer = 1
                If Not parameters Is Nothing Then
                    If parameters.Count > 0 Then

                        '
                        ' In case of SQL command ordinal parameters are used
                        '
                        If cmdType = EnumerationService.CommandEnum.Sql Then
                            Dim dbPar As DBParameter
                            ' ODBC text commands bind parameters by position, so the order of
                            ' DBcommand.Parameters must match the order of the ? markers in
                            ' commandText. For example, the second DBParameter fills the second
                            ' marker.
                            For Each dbPar In parameters
                                par = New OdbcParameter()
                                par.DbType = dbPar.ParameterType
                                par.Value = dbPar.ParameterValue
                                par.Direction = dbPar.ParameterDirection
                                par.Size = dbPar.ParameterSize
                                oCommand.Parameters.Add(par)
                                i += 1
                                par = Nothing
                            Next

                            '
                            ' In case of stored procedure, named parameters are used
                            '
                        ElseIf cmdType = EnumerationService.CommandEnum.StoredProcedure Then
                            Dim dbPar As DBParameter
                            For Each dbPar In parameters
                                ' Stored procedure parameters get the DBParameter's name and type
                                ' through the constructor. The ODBC provider still binds them by
                                ' position, so their order matters here as well.
                                par = New OdbcParameter(dbPar.ParameterName, dbPar.ParameterType)
                                par.Value = dbPar.ParameterValue
                                par.Size = dbPar.ParameterSize
                                par.Direction = dbPar.ParameterDirection

                                oCommand.Parameters.Add(par)
                                i += 1

                                par = Nothing
                            Next
                        End If
                    End If
                End If
                ' Add the SQL statement
                oCommand.CommandText = commandText

                Return oCommand

            Catch exp As OdbcException
                Dim xmlgExp As RalvoRix.Exception.DBExceptionService
                xmlgExp = BuildOdbcException(exp, _
                                             DBcommand, _
                                             "OdbcService:BuildReaderCommand")
                'Add the error to the exceptions collection
                exceptions.Add(xmlgExp)
                xmlgExp = Nothing
                ' Returns nothing in case of error
                Return Nothing
            Catch exp As System.Exception
                Dim xmlgExp As RalvoRix.Exception.DBExceptionService
                xmlgExp = BuildException(exp, _
                                         DBcommand, _
                                         "OdbcService:BuildReaderCommand")
                'Add the error to the exceptions collection
                exceptions.Add(xmlgExp)
                xmlgExp = Nothing
                ' Returns nothing in case of error
                Return Nothing
            Finally
                oCommand = Nothing
                connection = Nothing
                par = Nothing
            End Try
        End Function

        ''' <summary>
        ''' Builds an unopened OdbcCommand for a select command and returns the command's table name
        ''' and row limit through the ByRef arguments. ExecuteSelectPackage uses them to pick the
        ''' DataSet table and the Fill overload. A connection string, a table name and command text
        ''' are required and checked in that order, and only the first missing one is reported.
        ''' </summary>
        Private Function BuildSelectCommand(ByVal DBcommand As DBSelectCommand, _
                                            ByRef tableName As String, _
                                            ByRef maxRecords As Integer, _
                                            ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As OdbcCommand

            Dim oCommand As OdbcCommand = Nothing
            Dim parameters As DBParameterCollection = Nothing
            Dim connection As OdbcConnection
            Dim par As OdbcParameter
            Try
                ' Retrieve the connection string
                Dim connectionString As String = DBcommand.ConnectionString
                Dim commandText As String = DBcommand.CommandText
                Dim commandTimeout As Integer = DBcommand.CommandTimeOut
                ' The ByRef outputs are set before validation, so after a rule failure the caller
                ' still sees the command's own values. Only a caught exception resets them to 0
                ' and Nothing.
                maxRecords = DBcommand.MaxRecords
                tableName = DBcommand.TableName
                Dim cmdType As EnumerationService.CommandEnum = DBcommand.CommandType
                parameters = DBcommand.Parameters

                If connectionString Is Nothing Then
                    Dim exp As RalvoRix.Exception.DBExceptionService
                    exp = BuildRuleException(ExceptionNumberType.GeneralException, _
                                             "Connection string required", _
                                             "SqlServerService Class", _
                                             DBcommand, _
                                             "OdbcService:BuildSelectCommand")
                    'Add the error to the exceptions collection
                    exceptions.Add(exp)
                    exp = Nothing
                    Return Nothing
                End If

                If tableName Is Nothing Then
                    Dim exp As RalvoRix.Exception.DBExceptionService
                    exp = BuildRuleException(ExceptionNumberType.GeneralException, _
                                             "Table name for the dataset required", _
                                             "SqlServerService Class", _
                                             DBcommand, _
                                             "OdbcService:BuildSelectCommand")
                    'Add the error to the exceptions collection
                    exceptions.Add(exp)
                    exp = Nothing
                    Return Nothing
                End If

                If commandText Is Nothing Then
                    Dim exp As RalvoRix.Exception.DBExceptionService
                    exp = BuildRuleException(ExceptionNumberType.GeneralException, _
                                             "SQL command required", _
                                             "SqlServerService Class", _
                                             DBcommand, _
                                             "OdbcService:BuildSelectCommand")
                    'Add the error to the exceptions collection
                    exceptions.Add(exp)
                    exp = Nothing
                    Return Nothing
                End If

                ' Create the connection object
                connection = New OdbcConnection()
                connection.ConnectionString = connectionString

                ' Prepare the create SQL string
                oCommand = New OdbcCommand()
                oCommand.CommandTimeout = commandTimeout
                oCommand.Connection = connection

                ' Set the type of command
                Select Case cmdType
                    Case EnumerationService.CommandEnum.Sql
                        oCommand.CommandType = CommandType.Text
                    Case EnumerationService.CommandEnum.StoredProcedure
                        oCommand.CommandType = CommandType.StoredProcedure
                End Select

                ' Now add all the parameters if any
                If Not parameters Is Nothing Then
                    If parameters.Count > 0 Then
                        ' In case of SQL command ordinal parameters are used
                        Dim dbPar As DBParameter
                        ' Every parameter is added without a name and in list order, for stored
                        ' procedures as well as SQL text, so binding is purely by position.
                        For Each dbPar In parameters
                            par = New OdbcParameter()
                            par.DbType = dbPar.ParameterType
                            par.Value = dbPar.ParameterValue
                            par.Size = dbPar.ParameterSize
                            par.Direction = dbPar.ParameterDirection
                            oCommand.Parameters.Add(par)
                            par = Nothing
                        Next
                    End If
                End If
                ' Add the SQL statement
                oCommand.CommandText = commandText

                Return oCommand

            Catch exp As OdbcException
                Dim xmlgExp As RalvoRix.Exception.DBExceptionService
                xmlgExp = BuildOdbcException(exp, _
                                             DBcommand, _
                                             "OdbcService:BuildSelectCommand")
                'Add the error to the exceptions collection
                exceptions.Add(xmlgExp)
                xmlgExp = Nothing
                ' Returns nothing in case of error (reset some properties too).
                maxRecords = 0
                tableName = Nothing
                Return Nothing

            Catch exp As System.Exception
                Dim xmlgExp As RalvoRix.Exception.DBExceptionService
                xmlgExp = BuildException(exp, _
                                         DBcommand, _
                                         "OdbcService:BuildSelectCommand")
                'Add the error to the exceptions collection
                exceptions.Add(xmlgExp)
                xmlgExp = Nothing
                ' Returns nothing in case of error (reset some properties too).
                maxRecords = 0
                tableName = Nothing
                Return Nothing
            Finally
                oCommand = Nothing
                connection = Nothing
                par = Nothing
            End Try
        End Function

        ''' <summary>
        ''' Builds an unopened OdbcCommand for an action command, with named parameters that carry
        ''' values. It reports through useTransation whether the command asked to run inside a
        ''' transaction.
        ''' </summary>
        Private Function BuildActionCommand(ByVal DBcommand As DBActionCommand, _
                                            ByRef useTransation As Boolean, _
                                            ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As OdbcCommand

            Dim oCommand As OdbcCommand = Nothing
            Dim parameters As DBParameterCollection = Nothing
            Dim connection As OdbcConnection
            Dim par As OdbcParameter
            Try
                ' Retrieve the connection string
                Dim connectionString As String = DBcommand.ConnectionString
                Dim commandText As String = DBcommand.CommandText
                Dim commandTimeout As Integer = DBcommand.CommandTimeOut
                Dim cmdType As EnumerationService.CommandEnum = DBcommand.CommandType
                parameters = DBcommand.Parameters

                ' Set before any check, so the caller gets the flag even when the build fails on a
                ' missing connection string or command text.
                useTransation = DBcommand.UseTransaction

                If connectionString Is Nothing Then
                    Dim exp As RalvoRix.Exception.DBExceptionService
                    exp = BuildRuleException(ExceptionNumberType.GeneralException, _
                                             "Connection string required", _
                                             "SqlServerService Class", _
                                             DBcommand, _
                                             "OdbcService:BuildActionCommand")
                    'Add the error to the exceptions collection
                    exceptions.Add(exp)
                    exp = Nothing
                    Return Nothing
                End If

                ' Unlike BuildSelectCommand, no table name is needed, because an action command
                ' fills no DataSet table.
                If commandText Is Nothing Then
                    Dim exp As RalvoRix.Exception.DBExceptionService
                    exp = BuildRuleException(ExceptionNumberType.GeneralException, _
                                             "SQL command required", _
                                             "SqlServerService Class", _
                                             DBcommand, _
                                             "OdbcService:BuildActionCommand")
                    'Add the error to the exceptions collection
                    exceptions.Add(exp)
                    exp = Nothing
                    Return Nothing
                End If

                ' Create the connection object
                connection = New OdbcConnection()
                connection.ConnectionString = connectionString

                ' Prepare the create SQL string
                oCommand = New OdbcCommand()
                oCommand.CommandTimeout = commandTimeout
                oCommand.Connection = connection

                ' Set the type of command
                Select Case cmdType
                    Case EnumerationService.CommandEnum.Sql
                        oCommand.CommandType = CommandType.Text
                    Case EnumerationService.CommandEnum.StoredProcedure
                        oCommand.CommandType = CommandType.StoredProcedure
                End Select

                ' Now add all the parameters if any
                If Not parameters Is Nothing Then
                    If parameters.Count > 0 Then
                        Dim dbPar As DBParameter
                        For Each dbPar In parameters
                            ' Unlike BuildSelectCommand, each parameter gets its name and type
                            ' through the constructor, for SQL text and stored procedures alike.
                            par = New OdbcParameter(dbPar.ParameterName, dbPar.ParameterType)
                            par.Value = dbPar.ParameterValue
                            par.Size = dbPar.ParameterSize
                            par.Direction = dbPar.ParameterDirection
                            oCommand.Parameters.Add(par)
                            par = Nothing
                        Next
                    End If
                End If
                ' Add the SQL statement
                oCommand.CommandText = commandText

                Return oCommand

            Catch exp As OdbcException
                Dim xmlgExp As RalvoRix.Exception.DBExceptionService
                xmlgExp = BuildOdbcException(exp, _
                                             DBcommand, _
                                             "OdbcService:BuildActionCommand")
                'Add the error to the exceptions collection
                exceptions.Add(xmlgExp)
                xmlgExp = Nothing
                ' Returns nothing in case of error (reset some properties too).
                useTransation = DBcommand.UseTransaction
                Return Nothing

            Catch exp As System.Exception
                Dim xmlgExp As RalvoRix.Exception.DBExceptionService
                xmlgExp = BuildException(exp, _
                                         DBcommand, _
                                         "OdbcService:BuildActionCommand")
                'Add the error to the exceptions collection
                exceptions.Add(xmlgExp)
                xmlgExp = Nothing
                ' Returns nothing in case of error (reset some properties too).
                useTransation = DBcommand.UseTransaction
                Return Nothing
            Finally
                oCommand = Nothing
                connection = Nothing
                par = Nothing
            End Try
        End Function

        ''' <summary>
        ''' Builds an unopened OdbcCommand for a data adapter to run. Its parameters get no values
        ''' here; each one reads a column of the row the adapter is processing. Validation and the
        ''' useTransation output work as in BuildActionCommand.
        ''' </summary>
        Private Function BuildAdapterCommand(ByVal DBcommand As DBActionCommand, _
                                             ByRef useTransation As Boolean, _
                                             ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As OdbcCommand

            Dim oCommand As OdbcCommand = Nothing
            Dim parameters As DBParameterCollection = Nothing
            Dim connection As OdbcConnection
            Dim par As OdbcParameter
            Try
                ' Retrieve the connection string
                Dim connectionString As String = DBcommand.ConnectionString
                Dim commandText As String = DBcommand.CommandText
                Dim commandTimeout As Integer = DBcommand.CommandTimeOut
                Dim cmdType As EnumerationService.CommandEnum = DBcommand.CommandType
                parameters = DBcommand.Parameters

                ' As in BuildActionCommand, set before the checks so the flag reaches the caller
                ' even when the build fails.
                useTransation = DBcommand.UseTransaction

                If connectionString Is Nothing Then
                    Dim exp As RalvoRix.Exception.DBExceptionService
                    exp = BuildRuleException(ExceptionNumberType.GeneralException, _
                                             "Connection string required", _
                                             "SqlServerService Class", _
                                             DBcommand, _
                                             "OdbcService:BuildAdapterCommand")
                    'Add the error to the exceptions collection
                    exceptions.Add(exp)
                    exp = Nothing
                    Return Nothing
                End If

                If commandText Is Nothing Then
                    Dim exp As RalvoRix.Exception.DBExceptionService
                    exp = BuildRuleException(ExceptionNumberType.GeneralException, _
                                             "SQL command required", _
                                             "SqlServerService Class", _
                                             DBcommand, _
                                             "OdbcService:BuildAdapterCommand")
                    'Add the error to the exceptions collection
                    exceptions.Add(exp)
                    exp = Nothing
                    Return Nothing
                End If

                ' Create the connection object
                connection = New OdbcConnection()
                connection.ConnectionString = connectionString

                ' Prepare the create SQL string
                oCommand = New OdbcCommand()
                oCommand.CommandTimeout = commandTimeout
                oCommand.Connection = connection

                ' Set the type of command
                Select Case cmdType
                    Case EnumerationService.CommandEnum.Sql
                        oCommand.CommandType = CommandType.Text
                    Case EnumerationService.CommandEnum.StoredProcedure
                        oCommand.CommandType = CommandType.StoredProcedure
                End Select

                ' Now add all the parameters if any
                Dim i As Integer = 1
                If Not parameters Is Nothing Then
                    If parameters.Count > 0 Then
                        Dim dbPar As DBParameter
                        For Each dbPar In parameters
                            par = New OdbcParameter(dbPar.ParameterName, dbPar.ParameterType)
                            ' Current makes the parameter take the row's present value. For
                            ' example, a column edited from 5 to 7 sends 7, not the original 5.
                            par.SourceVersion = DataRowVersion.Current
                            ' When SourceColumn is empty, the parameter is left without a mapping
                            ' to a row column.
                            If dbPar.SourceColumn <> "" Then
                                par.SourceColumn = dbPar.SourceColumn
                            End If
                            par.Size = dbPar.ParameterSize
                            par.Direction = dbPar.ParameterDirection
                            oCommand.Parameters.Add(par)
                            i += 1
                            par = Nothing
                        Next
                    End If
                End If
                ' Add the SQL statement
                oCommand.CommandText = commandText

                Return oCommand

            Catch exp As OdbcException
                Dim xmlgExp As RalvoRix.Exception.DBExceptionService
                xmlgExp = BuildOdbcException(exp, _
                                             DBcommand, _
                                             "OdbcService:BuildAdapterCommand")
                'Add the error to the exceptions collection
                exceptions.Add(xmlgExp)
                xmlgExp = Nothing
                ' Returns nothing in case of error (reset some properties too).
                useTransation = DBcommand.UseTransaction
                Return Nothing

            Catch exp As System.Exception
                Dim xmlgExp As RalvoRix.Exception.DBExceptionService
                xmlgExp = BuildException(exp, _
                                         DBcommand, _
                                         "OdbcService:BuildAdapterCommand")
                'Add the error to the exceptions collection
                exceptions.Add(xmlgExp)
                xmlgExp = Nothing
                ' Returns nothing in case of error (reset some properties too).
                useTransation = DBcommand.UseTransaction
                Return Nothing
            Finally
                ' As in the other builders, the command and connection built here are returned to
                ' the caller; clearing the locals after the return value is taken does not affect
                ' it.
                oCommand = Nothing
                connection = Nothing
                par = Nothing
            End Try
        End Function

#End Region


    End Class

End Namespace

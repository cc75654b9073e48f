' Copies rows from source queries into OleDb tables, and loads query results into readers and
' DataSet tables. ExecuteDTSPackage opens one connection and transaction from the package's first
' command. For each command it reads the source rows through DataService, applies each field
' mapping's rules, and then inserts or updates each row using positional parameters. Rejected rows
' are kept in the command's FailedRecords. The methods share the fields _command, _transaction,
' _inTransaction and _transactionFailed, so calls on one instance must not overlap. Errors are
' added to the caller's ExceptionCollection rather than thrown, except where ExecuteDTSPackage's
' outer handler rethrows.
Imports System.Data.OleDb
Imports RalvoRix.Data
Imports RalvoRix.Enum
Imports RalvoRix.Enum.EnumerationService
Imports RalvoRix.Exception
Imports RalvoRix.Common
Imports RalvoRix.ConfigInfo
Imports System.Text
Imports RalvoRix.Commom


Namespace Data
    Partial Friend Class OleDbService

#Region "Exceute DTS package"
        ''' <summary>
        ''' Execute multiple DTS commands in a sequence or transactions
        ''' </summary>
        ''' <param name="package">Command sequence list which added in a DTS package</param>
        ''' <param name="exceptions">Exception used to collect the errors</param>
        ''' <returns>Returns true if succeeded</returns>
        ''' <remarks></remarks>
        Public Function ExecuteDTSPackage(ByVal package As DBTransferPackage, ByVal exceptions As ExceptionCollection) As Boolean
            ' Holds the first command's connection, which carries the package transaction and is
            ' the one committed or rolled back and closed in Finally.
            Dim connection As OleDbConnection = Nothing
            Dim useTransaction As Boolean = False
            ' fieldName is a mapping's source column and failedFieldName its destination column;
            ' both are reassigned for each mapping in validation and in statement building.
            Dim fieldName As String = Nothing
            Dim failedFieldName As String = Nothing
            ' These builders hold the statement, the column list and the placeholder list, and
            ' they are replaced with fresh ones for each row.
            Dim sql As New StringBuilder
            Dim sqlField As New StringBuilder
            Dim sqlValue As New StringBuilder
            Dim parameter As OleDbParameter = Nothing
            ' Stays True until a validation rule rejects the current row, and is reset for every
            ' row.
            Dim isValid As Boolean = True

            Try
                ' Only the first command is built here, to get the connection the package
                ' transaction will run on; the loop builds that command again for its own rows.
                Dim dbcommand As DBTransferCommand = package.Commands(0)

                _command = BuildDTSCommand(dbcommand, exceptions)
                If _command Is Nothing Then
                    Dim exception As DBExceptionService = BuildRuleException(ExceptionCodeEnum.CONFIGURATION_SETTING, _
                                                                             "Failed to generate the first command object", _
                                                                             "OledbService Class", _
                                                                             dbcommand, _
                                                                             "OledbService:ExecuteActionPackage")
                    exceptions.Add(exception)
                    exception = Nothing
                    Return False

                End If

                connection = _command.Connection

                'try to open the connection
                Try
                    ' When the open fails, the method returns False at once; the connection is not
                    ' open, so Finally neither commits nor rolls back.
                    connection.Open()

                Catch ex As OleDbException
                    _transactionFailed = True
                    Dim dbException As DBExceptionService = BuildOleDbException(ex, dbcommand, "OledbService:ExecuteDTSPackage")
                    exceptions.Add(dbException)
                    dbException = Nothing
                    Return False
                Catch ex As System.Exception
                    _transactionFailed = True
                    Dim dbException As DBExceptionService = BuildException(ex, dbcommand, "OledbService:ExecuteDTSPackage")
                    exceptions.Add(dbException)
                    dbException = Nothing
                    Return False
                End Try

                ' One transaction, begun with the class's IsolationLevel, covers every command
                ' flagged UseTransaction and is ended only in Finally.
                _transaction = connection.BeginTransaction(IsolationLevel)

                ' _command and _transactionFailed are instance fields that an earlier call may
                ' have left set, so they are cleared before any command runs.
                _command = Nothing
                _transactionFailed = False

                Dim dataService As New DataService
                'retrieve the data using source command
                For Each command As DBTransferCommand In package.Commands
                    ' Copied per command and checked again after its rows, to decide whether that
                    ' command's own connection is closed.
                    useTransaction = command.UseTransaction
                    dataService = Nothing

                    Dim dsDatas As DataSet = Nothing
                    dataService = New DataService

                    ' Source errors are added to the same exceptions collection, and the check
                    ' below counts every entry in it, not only those from this read.
                    dsDatas = dataService.ExecuteSelectCommand(command.SourceCommand, exceptions)
                    ' A source counts as failed only when it returns no dataset and errors were
                    ' collected. Exit For skips the remaining commands, and the package is marked
                    ' failed so that the Finally block rolls back what earlier commands wrote.
                    If dsDatas Is Nothing AndAlso exceptions.Count > 0 Then
                        Dim exception As DBExceptionService = BuildRuleException(ExceptionCodeEnum.CONFIGURATION_SETTING, _
                                                                                 "Failed to generate the data for the source command", _
                                                                                 "OleDbService Class", _
                                                                                 command, _
                                                                                 "OleDbService:ExecuteDTSCommand")
                        exceptions.Add(exception)
                        exception = Nothing
                        _transactionFailed = True
                        Exit For
                    End If

                    ' Each command gets its own OleDbCommand, reused for all of its rows with
                    ' CommandText and Parameters replaced per row.
                    _command = BuildDTSCommand(command, exceptions)
                    If _command Is Nothing Then
                        Dim exception As DBExceptionService = BuildRuleException(ExceptionCodeEnum.CONFIGURATION_SETTING, _
                                                                                 "Failed to generate the DTS command", _
                                                                                 "OleDbService Class", _
                                                                                 command, _
                                                                                 "OleDbService:ExecuteDTSCommand")
                        exceptions.Add(exception)
                        exception = Nothing
                        _transactionFailed = True
                        Exit For
                    End If

                    ' Transactional commands are moved onto the shared connection; other commands
                    ' open the connection BuildDTSCommand gave them, so their writes are not part
                    ' of the package transaction.
                    If command.UseTransaction Then
                        _command.Connection = connection
                    Else
                        _command.Connection.Open()

                    End If

                    ' OleDb will not run a command on a connection with a pending local
                    ' transaction unless the command's Transaction is set. _inTransaction then
                    ' decides whether a row failure fails the whole package.
                    If useTransaction Then
                        _command.Transaction = _transaction
                        _inTransaction = True
                    Else
                        _inTransaction = False

                    End If

                    FailedRecords = Nothing

                    ' For an XML source with a SourceTable name, that table is taken by name, e.g.
                    ' "Orders" picks dsDatas.Tables("Orders"); in every other case the first table
                    ' is used.
                    If command.SourceCommand.ProviderType = ProviderEnum.XML Then
                        If command.SourceTable IsNot Nothing AndAlso command.SourceTable <> String.Empty Then
                            sourceTable = dsDatas.Tables(command.SourceTable)
                        Else
                            sourceTable = dsDatas.Tables(0)
                        End If
                    Else
                        sourceTable = dsDatas.Tables(0)

                    End If

                    ' Clone copies the columns and constraints but no rows, so rejected rows can
                    ' be added through ItemArray. Naming the clone after the command and storing
                    ' it on the command lets the caller read each rejected row and its RowError.
                    FailedRecords = sourceTable.Clone
                    FailedRecords.TableName = command.Name
                    command.FailedRecords = FailedRecords 'add the returned dataset into command object

                    ' Each row has its own Try, so an error is logged and the row is kept in
                    ' FailedRecords while the loop goes on. Only transactional commands turn that
                    ' error into a package failure.
                    For Each row As DataRow In sourceTable.Rows
                        'copy the data
                        Try
                            isValid = True
                            ' Mappings and their rules are checked in order, and the first rule
                            ' that fails stops all further checks for this row.
                            For Each fieldMapping As DBFieldMapping In command.FieldMappings
                                If Not isValid = True Then
                                    'The data did not pass the validation
                                    Exit For
                                End If

                                If fieldMapping.DBRules IsNot Nothing AndAlso _
                                   fieldMapping.DBRules.Count > 0 Then
                                    'we need to validate the data according to
                                    'the validation rules defined in the config file.
                                    For Each dbRule As DBRule In fieldMapping.DBRules
                                        If Not isValid = True Then
                                            'The data did not pass the validation
                                            Exit For
                                        End If

                                        fieldName = fieldMapping.SourceFieldName
                                        failedFieldName = fieldMapping.DestinationFieldName

                                        Dim errorMessage As String

                                        ' DefaultValue writes into the source row itself, so later
                                        ' rules and the statement see the filled value. A default
                                        ' listed after a validation rule on the same field is
                                        ' applied only after that rule has seen the null.
                                        If dbRule.RuleType = DBRuleEnum.DefaultValue Then
                                            'apply the default value when the data 
                                            'has a null value
                                            If row.IsNull(fieldName) Then
                                                row(fieldName) = dbRule.Value
                                            End If
                                        Else

                                            ' Every other rule type goes to
                                            ' ValidationService.ValidateRule with the destination
                                            ' name and the source value, and that call may add
                                            ' entries to exceptions.
                                            isValid = ValidationService.ValidateRule(dbRule, _
                                                                                     failedFieldName, _
                                                                                     row(fieldName), _
                                                                                     exceptions)
                                            If Not isValid Then
                                                ' The rejected row is copied into FailedRecords. Its
                                                ' RowError ends up as the message of the last entry
                                                ' in the exceptions collection followed by ". ".
                                                Dim failedRow As DataRow = FailedRecords.Rows.Add(row.ItemArray)
                                                errorMessage = Nothing
                                                For Each ex As ExceptionService In exceptions
                                                    errorMessage = ex.Message & ". "
                                                Next
                                                failedRow.RowError = errorMessage
                                                ' Both branches leave the rule loop. Inside a
                                                ' transaction the package is also marked failed, so
                                                ' Finally rolls back; outside one, only this row is
                                                ' dropped.
                                                If Not _inTransaction Then
                                                    Exit For
                                                End If
                                                _transactionFailed = True
                                                Exit For
                                            End If

                                        End If
                                    Next
                                End If
                            Next

                            ' A rejected row is neither inserted nor updated.
                            If Not isValid Then
                                'The data did not pass the validation
                                'has to go to next item in for-each loop
                                isValid = True
                                Continue For
                            End If

                            ' OleDb binds ? placeholders by position, so the previous row's
                            ' parameters are cleared, and each statement's parameters must be
                            ' added in exactly the order their ? marks appear.
                            _command.Parameters.Clear()

                            sql = Nothing
                            sqlField = Nothing
                            sqlValue = Nothing

                            sql = New StringBuilder
                            sqlField = New StringBuilder
                            sqlValue = New StringBuilder

                            ' With UpdateData off, each row becomes a plain insert; with it on, a
                            ' key lookup decides between insert and update.
                            If Not command.UpdateData Then
                                'this is a insert statement
                                sql.Append("Insert Into " & command.TableName)
                                For Each fieldMapping As DBFieldMapping In command.FieldMappings
                                    fieldName = fieldMapping.SourceFieldName
                                    failedFieldName = fieldMapping.DestinationFieldName

                                    ' A null source value is left out of both lists, so the insert
                                    ' names only the columns that have values and never sends
                                    ' DBNull.
                                    If Not row.IsNull(fieldName) Then
                                        sqlField.Append(failedFieldName & ",")
                                        sqlValue.Append("?,")
                                        parameter = New OleDbParameter("@" & failedFieldName, _
                                                                       fieldMapping.FieldDataType)
                                        parameter.Value = row(fieldName)
                                        parameter.Direction = ParameterDirection.Input
                                        Select Case fieldMapping.FieldDataType
                                            Case DbType.String, _
                                                DbType.AnsiString, _
                                                DbType.AnsiStringFixedLength, _
                                                DbType.StringFixedLength
                                                ' String parameters are sized to the value itself,
                                                ' e.g. "abc" gives Size 3, and binary values by
                                                ' their byte length. All other types get a fixed
                                                ' size of 50.
                                                Dim parSize As String = CType(row(fieldName), String)
                                                parameter.Size = parSize.Length
                                            Case DbType.Binary
                                                ' Size is left unset, so the whole value is sent.
                                            Case Else
                                                parameter.Size = 50
                                        End Select
                                        _command.Parameters.Add(parameter)
                                        parameter = Nothing
                                    End If
                                Next

                                ' Remove changes the builder itself, so Length afterwards excludes
                                ' the trailing comma, and Length+1 is the end of the "("-prefixed
                                ' text: "A,B," becomes "A,B", then "(A,B", then "(A,B)". If every
                                ' mapped value is null the builder is empty, Remove(-1, 1) throws,
                                ' and the Catch puts the row in FailedRecords.
                                Dim fieldList As String = sqlField.Remove(sqlField.Length - 1, 1).ToString.Insert(0, "(").Insert(sqlField.Length + 1, ")")
                                Dim valueList As String = sqlValue.Remove(sqlValue.Length - 1, 1).ToString.Insert(0, "(").Insert(sqlValue.Length + 1, ")")
                                ' Gives text such as "Insert Into T(A,B) Values(?,?)", with the
                                ' parameters already in matching order.
                                sql.Append(fieldList & " Values" & valueList)

                                _command.CommandText = sql.ToString
                                _command.ExecuteNonQuery()
                            Else
                                ' Update mode cannot work without keys, so the method returns
                                ' False at once and processes no further rows or commands.
                                If command.UpdateKeys Is Nothing OrElse command.UpdateKeys.Count = 0 Then
                                    Dim exception As DBExceptionService = BuildRuleException(ExceptionCodeEnum.CONFIGURATION_SETTING, _
                                                                                             "The primary key for updating the data must be provided", _
                                                                                             "OledbService Class", _
                                                                                             command, _
                                                                                             "OledbService:ExecuteDTSCommand")
                                    exceptions.Add(exception)
                                    exception = Nothing
                                    Return False
                                End If

                                Dim selectString As String = Nothing
                                Dim selectField As String = Nothing
                                Dim SelectSqlString As String = Nothing
                                Dim readerParameter As OleDbParameter = Nothing

                                ' The existence check runs as a separate command on the same
                                ' connection, so its reader has to be closed before _command
                                ' executes there.
                                Dim selectCommand As OleDbCommand = New OleDbCommand()
                                selectCommand.CommandType = CommandType.Text
                                selectCommand.Connection = _command.Connection
                                Dim reader As OleDbDataReader
                                Dim hasRows As Boolean

                                ' Each key adds "Key = ? and " and "Key, " plus a parameter read
                                ' from the source column UpdateSourceKey. String keys are sized to
                                ' their value, e.g. "AB12" gives Size 4; every other type, Binary
                                ' included, gets 50.
                                For Each updateKey As DBUpdateKey In command.UpdateKeys
                                    'to buid the key-value data
                                    selectString += updateKey.UpdateDestinationKey & " = ? and "
                                    selectField += updateKey.UpdateDestinationKey & ", "
                                    readerParameter = New OleDbParameter("@" & updateKey.UpdateDestinationKey, updateKey.UpdateKeyDataType)
                                    readerParameter.Direction = ParameterDirection.Input
                                    readerParameter.Value = row(updateKey.UpdateSourceKey)
                                    Select Case updateKey.UpdateKeyDataType
                                        Case DbType.String, _
                                                DbType.AnsiString, _
                                                DbType.AnsiStringFixedLength, _
                                                DbType.StringFixedLength
                                            Dim parSize As String = CType(row(updateKey.UpdateSourceKey), String)
                                            readerParameter.Size = parSize.Length
                                        Case Else
                                            readerParameter.Size = 50
                                    End Select
                                    selectCommand.Parameters.Add(readerParameter)
                                Next

                                ' Trims the trailing " and " (5 characters) and ", " (2
                                ' characters).
                                Dim keyCondition As String = selectString.Remove(selectString.Length - 5, 5)
                                Dim keyFields As String = selectField.Remove(selectField.Length - 2, 2)

                                ' Keys K1 and K2 on table T give "Select K1, K2 From T Where K1 =
                                ' ? and K2 = ?".
                                SelectSqlString = "Select " & keyFields & " From " & command.TableName & " Where " & keyCondition

                                selectCommand.CommandText = SelectSqlString
                                ' For transactional commands the select is enlisted, as OleDb
                                ' requires on a connection with a pending transaction.
                                If _transaction IsNot Nothing AndAlso command.UseTransaction Then
                                    selectCommand.Transaction = Transaction
                                End If

                                ' SingleRow is enough because only whether a matching row exists
                                ' is used; no key values are read.
                                reader = selectCommand.ExecuteReader(CommandBehavior.SingleRow)
                                hasRows = reader.HasRows
                                reader.Close()
                                selectCommand.Dispose()

                                ' With no match the row is inserted, built the same way as in the
                                ' plain insert path; with a match it is updated.
                                If Not hasRows Then
                                    sql.Append("Insert Into " & command.TableName)
                                    For Each fieldMapping As DBFieldMapping In command.FieldMappings
                                        'predefined field mapping information
                                        fieldName = fieldMapping.SourceFieldName
                                        failedFieldName = fieldMapping.DestinationFieldName

                                        If Not row.IsNull(fieldName) Then
                                            sqlField.Append(failedFieldName & ",")
                                            sqlValue.Append("?,")
                                            parameter = New OleDbParameter("@" & failedFieldName, _
                                                                            fieldMapping.FieldDataType)
                                            parameter.Value = row(fieldName)
                                            parameter.Direction = ParameterDirection.Input

                                            Select Case fieldMapping.FieldDataType
                                                Case DbType.String, _
                                                    DbType.AnsiString, _
                                                    DbType.AnsiStringFixedLength, _
                                                    DbType.StringFixedLength
                                                    Dim parSize As String = CType(row(fieldName), String)
                                                    parameter.Size = parSize.Length
                                                Case DbType.Binary
                                                    ' Size is left unset, so the whole value is sent.
                                                Case Else
                                                    parameter.Size = 50
                                            End Select
                                            _command.Parameters.Add(parameter)
                                            parameter = Nothing
                                        End If
                                    Next

                                    Dim insertFields As String = sqlField.Remove(sqlField.Length - 1, 1).ToString.Insert(0, "(").Insert(sqlField.Length + 1, ")")
                                    Dim insertValues As String = sqlValue.Remove(sqlValue.Length - 1, 1).ToString.Insert(0, "(").Insert(sqlValue.Length + 1, ")")
                                    sql.Append(insertFields & " Values" & insertValues)

                                    _command.CommandText = sql.ToString
                                    _command.ExecuteNonQuery()
                                Else
                                    'The primary key has already record in the database table
                                    'then we do update sql.

                                    sql.Append("Update " & command.TableName & " SET ")

                                    ' A null source value is left out of SET, so that column keeps
                                    ' its current value in the table.
                                    For Each fieldMapping As DBFieldMapping In command.FieldMappings
                                        fieldName = fieldMapping.SourceFieldName
                                        failedFieldName = fieldMapping.DestinationFieldName

                                        If Not row.IsNull(fieldName) Then
                                            sqlField.Append(failedFieldName & "=?,")

                                            parameter = New OleDbParameter("@" & failedFieldName, _
                                                                           fieldMapping.FieldDataType)
                                            parameter.Value = row(fieldName)
                                            parameter.Direction = ParameterDirection.Input
                                            Select Case fieldMapping.FieldDataType
                                                Case DbType.String, _
                                                    DbType.AnsiString, _
                                                    DbType.AnsiStringFixedLength, _
                                                    DbType.StringFixedLength
                                                    Dim parSize As String = CType(row(fieldName), String)
                                                    parameter.Size = parSize.Length
                                                Case DbType.Binary
                                                    ' Size is left unset, so the whole value is sent.
                                                Case Else
                                                    parameter.Size = 50
                                            End Select
                                            _command.Parameters.Add(parameter)
                                            parameter = Nothing
                                        End If
                                    Next
                                    ' "A=?,B=?," becomes "A=?,B=?".
                                    Dim setList As String
                                    setList = sqlField.ToString.Remove(sqlField.Length - 1, 1)
                                    sql.Append(setList)

                                    selectString = " Where "
                                    ' Key parameters are added after all SET parameters, matching
                                    ' the ? order in "Update T SET A=?,B=? Where K1 = ? and K2 =
                                    ' ?".
                                    For Each updateKey As DBUpdateKey In command.UpdateKeys
                                        'predefined key
                                        selectString = selectString & updateKey.UpdateDestinationKey & " = ? and "

                                        parameter = New OleDbParameter("@" & updateKey.UpdateDestinationKey, updateKey.UpdateKeyDataType)
                                        parameter.Direction = ParameterDirection.Input
                                        parameter.Value = row(updateKey.UpdateSourceKey)

                                        Select Case updateKey.UpdateKeyDataType
                                            Case DbType.String, _
                                                    DbType.AnsiString, _
                                                    DbType.AnsiStringFixedLength, _
                                                    DbType.StringFixedLength
                                                Dim parSize As String = CType(row(updateKey.UpdateSourceKey), String)
                                                parameter.Size = parSize.Length
                                            Case Else
                                                parameter.Size = 50
                                        End Select

                                        _command.Parameters.Add(parameter)
                                    Next

                                    Dim whereClause As String
                                    ' Drops the final " and ", the same trim as the key select.
                                    whereClause = selectString.Remove(selectString.Length - 5, 5)
                                    sql.Append(whereClause)
                                    _command.CommandText = sql.ToString
                                    _command.ExecuteNonQuery()
                                End If
                            End If

                        Catch oleEx As OleDbException
                            ' Inside a transaction the connection stays open so the Finally block
                            ' can roll back. Outside one, the next row is tried.
                            If _inTransaction Then
                                _transactionFailed = True
                            End If
                            ' Whether or not a transaction is involved, the row is logged and
                            ' copied into FailedRecords with the provider's message as RowError.
                            Dim dbException As DBExceptionService = BuildOleDbException(oleEx, command, "OleDbService:ExecuteBatchCommand")
                            exceptions.Add(dbException)
                            Dim failedRow As DataRow
                            failedRow = FailedRecords.Rows.Add(row.ItemArray)
                            failedRow.RowError = oleEx.Message
                            dbException = Nothing
                        Catch ex As System.Exception
                            If _inTransaction Then

                                _transactionFailed = True
                            End If
                            ' Any other error, such as a failed string conversion or the Remove on
                            ' an empty list, is handled the same way as an OleDb error.
                            Dim dbException As DBExceptionService = BuildException(ex, command, "ExecuteBatchCommand")
                            exceptions.Add(dbException)
                            Dim failedRow As DataRow
                            failedRow = FailedRecords.Rows.Add(row.ItemArray)
                            failedRow.RowError = ex.Message
                            dbException = Nothing
                        End Try

                    Next

                    ' A non-transactional command's own connection is closed after its rows; the
                    ' shared connection stays open for later commands and for Finally.
                    If Not useTransaction Then
                        If _command.Connection.State = ConnectionState.Open Then
                            _command.Connection.Close()
                        End If
                    End If
                Next

                ' Row failures outside a transaction never set _transactionFailed, so True can
                ' come back while some command's FailedRecords holds rows.
                If Not _transactionFailed Then
                    Return True
                End If
                Return False
            Catch ex As System.Exception
                ' An error that escapes the loop, such as a later command's connection failing to
                ' open, fails the package, so the Finally block does not commit what earlier
                ' commands wrote.
                _transactionFailed = True
                Throw
            Finally
                ' The transaction is committed only when nothing marked the package failed and the
                ' shared connection is still open; otherwise an open connection is rolled back.
                ' Either way it is then closed.
                If connection IsNot Nothing Then
                    If Not _transactionFailed Then
                        If connection.State = ConnectionState.Open Then
                            _transaction.Commit()

                        End If
                    Else
                        If connection.State = ConnectionState.Open Then
                            _transaction.Rollback()


                        End If
                    End If

                    If connection.State = ConnectionState.Open Then
                        connection.Close()

                    End If
                End If
            End Try

        End Function

#End Region

#Region "Generate DataReader"
        ''' <summary>
        ''' Generate data reader for return scala value
        ''' </summary>
        ''' <param name="DBcommand">the command source</param>
        ''' <param name="exceptions">exceptions used to collect error</param>
        ''' <returns> return data reader if success</returns>
        ''' <remarks></remarks>
        Public Function ExecuteReader(ByVal DBcommand As DBSelectCommand, ByVal exceptions As ExceptionCollection) As OleDbDataReader
            ' The reader is returned open and owns the connection: CommandBehavior.CloseConnection
            ' closes the connection when the caller closes the reader.
            Dim reader As OleDbDataReader = Nothing

            Try
                ' A Nothing from BuildReaderCommand becomes a configuration exception and a
                ' Nothing result.
                _command = BuildReaderCommand(DBcommand, exceptions)
                If _command Is Nothing Then
                    'build the command object failed
                    Dim exception As DBExceptionService = BuildRuleException(ExceptionCodeEnum.CONFIGURATION_SETTING, _
                                                                             "Failed to generate the SQL command", _
                                                                             "SqlServerService Class", _
                                                                             DBcommand, _
                                                                             "ExecuteReader")
                    exceptions.Add(exception)
                    exception = Nothing
                    Return Nothing
                End If

                'execute the command

                _command.Connection.Open()

                ' Output and InputOutput values are copied back into the matching DBParameter by
                ' name. The empty Catch stops the copying silently if a lookup fails.
                reader = _command.ExecuteReader(CommandBehavior.CloseConnection)
                Try
                    For Each param As DBParameter In DBcommand.Parameters
                        If param.ParameterDirection = ParameterDirection.Output OrElse _
                            param.ParameterDirection = ParameterDirection.InputOutput Then
                            param.ParameterValue = _command.Parameters(param.ParameterName).Value
                        End If
                    Next
                Catch
                End Try

                Return reader
            Catch oleEx As OleDbException
                ' Errors are collected rather than thrown, and a Nothing result tells the caller
                ' to look in exceptions.
                Dim dbException As DBExceptionService = BuildOleDbException(oleEx, DBcommand, "ExecuteReader")
                exceptions.Add(dbException)
                dbException = Nothing
                Return Nothing
            Catch ex As System.Exception
                Dim dbException As DBExceptionService = BuildException(ex, DBcommand, "ExecuteReader")
                exceptions.Add(dbException)
                dbException = Nothing
                Return Nothing
            Finally
                ' Without a reader nothing else closes the connection opened above.
                If reader Is Nothing AndAlso Not _command Is Nothing AndAlso _command.Connection.State = ConnectionState.Open Then _command.Connection.Close()
            End Try
        End Function

#End Region

#Region "Load Data From OleDb Source"
        ''' <summary>
        ''' Fill a data table with the data returned by the command
        ''' </summary>
        ''' <param name="DBcommand">the command source</param>
        ''' <param name="dataSet">the data will load to</param>
        ''' <param name="exceptions">exceptions used to collect error</param>
        ''' <returns>true if succeeded</returns>
        ''' <remarks></remarks>
        Public Function GeterateDataTable(ByVal DBcommand As DBSelectCommand, ByVal dataSet As DataSet, ByVal exceptions As ExceptionCollection) As Boolean
            Dim adapter As OleDbDataAdapter

            Try
                Dim returnRows As Integer
                Dim numCount As Integer
                Dim tableName As String

                ' BuildSelectCommand also supplies the target table name and a row limit, and both
                ' are used only after this call.
                _command = BuildSelectCommand(DBcommand, tableName, numCount, exceptions)

                If _command Is Nothing Then
                    'build the command object failed
                    Dim exception As DBExceptionService = BuildRuleException(ExceptionCodeEnum.CONFIGURATION_SETTING, _
                                                                             "Failed to generate the SQL command", _
                                                                             "SqlServerService Class", _
                                                                             DBcommand, _
                                                                             "OleDbService:GeterateDataTable")
                    exceptions.Add(exception)
                    exception = Nothing
                    ' Returning Nothing from a Boolean function yields False, so every failure
                    ' path here returns False.
                    Return Nothing
                End If

                'execute the command

                _command.Connection.Open()

                adapter = New OleDbDataAdapter
                adapter.SelectCommand = _command
                ' The target table is created under tableName when the DataSet lacks it; otherwise
                ' Fill adds rows to the existing table.
                If Not dataSet.Tables.Contains(tableName) Then
                    dataSet.Tables.Add(New DataTable(tableName))
                End If

                'call the database and begin to fill the datatable object.
                dataSet.Tables(tableName).BeginLoadData()

                ' startRecord is zero-based, so Fill(dataSet, 0, numCount, ...) loads the first
                ' numCount result rows. With numCount zero or less, all rows are loaded.
                If numCount > 0 Then
                    returnRows = adapter.Fill(dataSet, 0, numCount, tableName)

                Else
                    returnRows = adapter.Fill(dataSet, tableName)

                End If

                ' EndLoadData turns back on the constraints and index upkeep that BeginLoadData
                ' switched off. A constraint broken by the loaded rows throws here and is
                ' collected by the Catch.
                dataSet.Tables(tableName).EndLoadData()

                ' FillSchema runs after the data is loaded, adding the source's key and column
                ' metadata to the table that was just filled.
                If DBcommand.FillSchema Then
                    adapter.FillSchema(dataSet, SchemaType.Source, tableName)
                End If

                Try
                    ' Output values are copied back the same way as in ExecuteReader, and a failed
                    ' lookup is ignored.
                    For Each param As DBParameter In DBcommand.Parameters
                        If param.ParameterDirection = ParameterDirection.Output OrElse _
                            param.ParameterDirection = ParameterDirection.InputOutput Then
                            param.ParameterValue = _command.Parameters(param.ParameterName).Value
                        End If
                    Next
                Catch
                End Try

                ' The connection is closed here and checked again in Finally, which covers the
                ' paths that leave early.
                _command.Connection.Close()
                Return True
            Catch oleEx As OleDbException
                Dim dbException As DBExceptionService = BuildOleDbException(oleEx, DBcommand, "OleDbService:GenerateDataTable")
                exceptions.Add(dbException)
                dbException = Nothing
                Return Nothing
            Catch ex As System.Exception
                Dim dbException As DBExceptionService = BuildException(ex, DBcommand, "OleDbService:GenerateDataTable")
                exceptions.Add(dbException)
                dbException = Nothing
                Return Nothing
            Finally
                ' Clearing _command stops a later call from finding this command in the shared
                ' field.
                If _command IsNot Nothing Then
                    If _command.Connection.State = ConnectionState.Open Then
                        _command.Connection.Close()
                    End If

                    _command = Nothing
                    adapter = Nothing
                End If

            End Try
        End Function


        ''' <summary>
        ''' Load data from OleDb
        ''' </summary>
        ''' <param name="DBcommand">command source</param>
        ''' <param name="dataSet">the data will load to</param>
        ''' <param name="exceptions">the exceptions</param>
        ''' <returns>true if succeeded</returns>
        ''' <remarks></remarks>
        Public Function GeterateLocalDataTable(ByVal DBcommand As DBSelectCommand, ByVal dataSet As DataSet, ByVal exceptions As ExceptionCollection) As Boolean
            ' Unlike GeterateDataTable, this method keeps the connection open across calls in
            ' GlobalConnection, and it never closes that connection or ends _transaction itself.
            Dim adapter As OleDbDataAdapter

            Try
                Dim returnRows As Integer
                Dim numCount As Integer
                Dim tableName As String

                ' Same build step as GeterateDataTable, which also supplies tableName and
                ' numCount.
                _command = BuildSelectCommand(DBcommand, tableName, numCount, exceptions)
                If _command Is Nothing Then
                    'build the command object failed
                    Dim exception As DBExceptionService = BuildRuleException(ExceptionCodeEnum.CONFIGURATION_SETTING, _
                                                                             "Failed to generate the SQL command", _
                                                                             "SqlServerService Class", _
                                                                             DBcommand, _
                                                                             "OleDbService:GeterateDataTable")
                    exceptions.Add(exception)
                    exception = Nothing
                    Return Nothing
                End If

                Dim TransactionCommand As Boolean
                TransactionCommand = DBcommand.UseTransaction
                ' On the first call, the command's connection is opened, a transaction is begun if
                ' UseTransaction is set, and the connection is stored for later calls.
                ' _inTransaction is set True here even when no transaction was begun.
                If GlobalConnection Is Nothing Then
                    _command.Connection.Open()
                    If TransactionCommand Then
                        _transaction = _command.Connection.BeginTransaction(IsolationLevel)

                    End If
                    _command.Transaction = _transaction
                    _inTransaction = True

                    GlobalConnection = New OleDbConnection
                    GlobalConnection = _command.Connection

                Else
                    ' Later calls run on the stored connection. A transactional command joins the
                    ' existing _transaction, or begins one if there is none, so several calls can
                    ' share one transaction.
                    _command.Connection = GlobalConnection
                    If TransactionCommand Then
                        If _transaction Is Nothing Then
                            _transaction = _command.Connection.BeginTransaction(IsolationLevel)

                        End If
                        _command.Transaction = _transaction
                        _inTransaction = True
                    End If
                End If

                ' From here on the steps match GeterateDataTable: create the table if needed, fill
                ' it with the same row limit, optionally fill the schema, and copy output values
                ' back.
                adapter = New OleDbDataAdapter
                adapter.SelectCommand = _command
                If Not dataSet.Tables.Contains(tableName) Then
                    dataSet.Tables.Add(New DataTable(tableName))
                End If

                'call the database and begin to fill the datatable object.
                dataSet.Tables(tableName).BeginLoadData()

                If numCount > 0 Then
                    returnRows = adapter.Fill(dataSet, 0, numCount, tableName)
                Else
                    returnRows = adapter.Fill(dataSet, tableName)

                End If

                dataSet.Tables(tableName).EndLoadData()

                If DBcommand.FillSchema Then
                    adapter.FillSchema(dataSet, SchemaType.Source, tableName)
                End If

                Try
                    For Each param As DBParameter In DBcommand.Parameters
                        If param.ParameterDirection = ParameterDirection.Output OrElse _
                            param.ParameterDirection = ParameterDirection.InputOutput Then

                            param.ParameterValue = _command.Parameters(param.ParameterName).Value
                        End If
                    Next
                Catch
                End Try

                ' Returns with the connection still open; Finally only drops the adapter
                ' reference.
                Return True
            Catch oleEx As OleDbException
                Dim dbException As DBExceptionService = BuildOleDbException(oleEx, DBcommand, "OleDbService:GenerateDataTable")
                exceptions.Add(dbException)
                dbException = Nothing
                Return Nothing
            Catch ex As System.Exception
                Dim dbException As DBExceptionService = BuildException(ex, DBcommand, "OleDbService:GenerateDataTable")
                exceptions.Add(dbException)
                dbException = Nothing
                Return Nothing
            Finally
                ' The connection and _command are left as they are, so the next call can reuse
                ' GlobalConnection and _transaction.
                If _command IsNot Nothing Then
                    adapter = Nothing
                End If

            End Try
        End Function
#End Region
    End Class
End Namespace

#Region " Namespace"
Imports RalvoRix.Enum.EnumerationService
Imports RalvoRix.Common.ValidationService
Imports RalvoRix.Exception
Imports RalvoRix.Exception.ExceptionService
Imports RalvoRix.Exception.DBExceptionService
Imports System.Data.Odbc
Imports System.Text
#End Region

Namespace Data
    Partial Friend Class OdbcService
#Region " Private Variable Declarations"

#End Region

#Region " Public Variable Declarations"
#End Region

#Region " Public Function Definitions"

#Region " Public Function ExecuteLocalDTSCommand"
        ''' <summary>
        ''' Provides an abstraction to perform commands against a database and return the result set in a System.Data.DataTable object that requires
        ''' data to be pulled from the remote source and accesses as a local data source.
        ''' </summary>
        ''' <param name="DBcommand">RalvoRix.Data.DBTransferCommand: The command to be executed against the database</param>
        ''' <param name="dataTable">System.Data.DataTable: The Data Table object containing the values to be passed to the database in order to partially fulfill the query command information within command.</param>
        ''' <param name="exceptions">RalvoRix.Exception.ExceptionCollection: The generic exception collection that should be provided to allow for any exceptions that are encountered to be returned to the client.</param>
        ''' <returns>System.Boolean: The boolean value indicates whether or not the data has been successfully updated.</returns>
        Public Function ExecuteLocalDTSCommand(ByVal DBcommand As DBTransferCommand, ByVal dataTable As DataTable, ByVal exceptions As ExceptionCollection) As Boolean

            Dim useTransaction As Boolean = DBcommand.UseTransaction
            Dim selectFields As String = Nothing
            Dim fieldName As String = Nothing
            Dim sql As New StringBuilder
            Dim insertgValues As New StringBuilder
            Dim insertFields As New StringBuilder
            Dim commandParameter As OdbcParameter = Nothing

            Try
                If dataTable Is Nothing Then
                    exceptions.Add(Me.BuildRuleException(ExceptionNumberType.GeneralException, "The data table supplied is null", "OdbcService Class", DBcommand, "OdbcService:ExecuteDTSCommand"))
                    Return False
                End If

                'Prepare the command object based on the command object rqeuested by the client.
                Me._command = Me.BuildDTSCommand(DBcommand, exceptions)

                'If the command is still nothing then we need to simply return an error specifying that the DTS Command was not prepared.
                If Me._command Is Nothing Then
                    exceptions.Add(Me.BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the DTS command", "OdbcService Class", DBcommand, "OdbcService:ExecuteDTSCommand"))
                    ' In a Boolean function, Return Nothing yields False, so the caller sees the
                    ' same result as for any other failure here.
                    Return Nothing
                End If

                'We use the call to GlobalConnection as a mechanism for controlling when we are receiving calls 
                'from the client and when we are receiving calls from ourselves.  If the class level global connection
                'string is null then we need to be initiating our actions based on the client.  If it is not null then 
                'we are receiving the call from ourselves.
                If Me.GlobalConnection Is Nothing Then

                    'If we are entering into this block it means that this is the first call from the client, or we are 
                    'executing a call that is not a part of a batch call.
                    Me._command.Connection.Open()
                    ' IsolationLevel is passed as is, so it must be set before the first call that
                    ' uses a transaction.
                    If useTransaction Then
                        Me._transaction = Me._command.Connection.BeginTransaction(Me.IsolationLevel)
                    End If
                    ' This assigns whatever _transaction holds, which is Nothing when no
                    ' transaction has been begun.
                    Me._command.Transaction = Me._transaction
                    ' With this flag set, neither the end of the loop nor the Finally block closes
                    ' the connection. It stays open so later calls can reuse it through
                    ' GlobalConnection.
                    Me._inTransaction = True

                    'We need to now instantiate this connection and the command that will be used by every call from this point out.
                    Me.GlobalConnection = New OdbcConnection
                    ' Later calls on this instance take the Else branch and share this open
                    ' connection instead of opening their own.
                    Me.GlobalConnection = Me._command.Connection

                Else
                    ' The connection opened by the first call is reused here; this command's own
                    ' connection is never opened.
                    Me._command.Connection = Me.GlobalConnection
                    If useTransaction Then

                        'We need to check and ensure that a transaction does not exist before requesting a new transaction.
                        'Otherwise we will get an exception.
                        If Me._transaction Is Nothing Then
                            ' One transaction is kept for the whole batch, so every command run
                            ' through this instance joins the same unit of work.
                            Me._transaction = Me._command.Connection.BeginTransaction(Me.IsolationLevel)
                        End If

                        Me._command.Transaction = Me._transaction
                        Me._inTransaction = True
                    End If
                End If

                ' FailedRecords is rebuilt on every call, so it only ever holds this call's
                ' failures.
                Me.FailedRecords = Nothing
                ' Clone copies the columns but no rows, so failed rows can be added with their
                ' ItemArray unchanged.
                Me.FailedRecords = dataTable.Clone
                Me.FailedRecords.TableName = DBcommand.Name
                'Some programming to fix any problems that need to be dealt with the data before sending it to the database.
                DBcommand.FailedRecords = Me.FailedRecords

                ' Each row has its own Try. Outside a transaction, a failing row is recorded and
                ' the remaining rows still run.
                For Each row As DataRow In dataTable.Rows
                    Try
                        Dim ruleIsValid As Boolean = True
                        For Each fieldMapping As DBFieldMapping In DBcommand.FieldMappings
                            ' Once a rule fails for this row, no further mappings are checked.
                            If Not ruleIsValid Then
                                Exit For
                            End If

                            If Not fieldMapping.DBRules Is Nothing AndAlso fieldMapping.DBRules.Count > 0 Then
                                For Each rule As DBRule In fieldMapping.DBRules
                                    If Not ruleIsValid Then
                                        Exit For
                                    End If

                                    'We should execute all of the rules that have been put in place just before we get ready to write the 
                                    'correct value to the database.
                                    selectFields = fieldMapping.SourceFieldName
                                    fieldName = fieldMapping.DestinationFieldName

                                    ' The default is written into the caller's table, so later
                                    ' rules and the insert or update see it. Rules run in list
                                    ' order, so a default placed after a check on the same field
                                    ' is applied only after that check.
                                    If rule.RuleType = DBRuleEnum.DefaultValue Then
                                        If row.IsNull(selectFields) Then
                                            row.Item(selectFields) = rule.Value
                                        End If
                                    Else
                                        'If the value fails to meet the criteria of the rules then we need to write an error
                                        'to the exception collection and automatically push the information into the failed records table
                                        'and add the error that exists to the failed table's error field.
                                        ruleIsValid = ValidateRule(rule, fieldName, row.Item(selectFields), exceptions)

                                        ' The failing row is copied with its current values,
                                        ' including defaults already applied.
                                        If Not ruleIsValid Then
                                            Dim copiedRow As DataRow = Me.FailedRecords.Rows.Add(row.ItemArray)

                                            Dim errorMessage As String = Nothing
                                            For Each failedException As ExceptionService In exceptions
                                                errorMessage = String.Concat(failedException.Message, ". ")
                                            Next

                                            copiedRow.RowError = errorMessage

                                            ' Outside a transaction, only this row is skipped.
                                            ' Inside one, the whole call stops and later rows are
                                            ' never tried.
                                            If Not Me._inTransaction Then
                                                Exit For
                                            Else
                                                Me._transactionFailed = True
                                                Return False
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        Next

                        'We need to determine whether or not we are supposed to be writing the data out now, or the data was invalid for the pre-flush test
                        'and we should continue onto the next record.
                        If Not ruleIsValid Then
                            ' The row is skipped without writing; it already sits in
                            ' FailedRecords.
                            ruleIsValid = True
                            Continue For
                        End If

                        'We have to clear the parameter list just before building the insert that will be used by the system.
                        _command.Parameters.Clear()

                        sql = Nothing
                        insertFields = Nothing
                        insertgValues = Nothing

                        'Getting around the constant reinstantiation that was happending for each request.  Also seeing if we can prevent a memory leak from occuring in this part 
                        'of the code.
                        sql = New StringBuilder
                        insertFields = New StringBuilder
                        insertgValues = New StringBuilder

                        ' A plain insert does no existence check, so a duplicate key surfaces as
                        ' an OdbcException and is caught below.
                        If DBcommand.UpdateData = False Then
                            'We have determined that we will only be performing a straight insert.
                            sql.Append("Insert Into " & DBcommand.TableName)

                            For Each fieldMapping As DBFieldMapping In DBcommand.FieldMappings
                                selectFields = fieldMapping.SourceFieldName
                                fieldName = fieldMapping.DestinationFieldName

                                ' Null fields are left out of the column list. For A=1, B=null,
                                ' C="x" the statement is "Insert Into T(A,C) Values(?,?)".
                                If Not row.IsNull(selectFields) Then
                                    insertFields.Append(fieldName & ",")
                                    insertgValues.Append("?,")

                                    ' ODBC binds "?" markers by position, so the "@" name is only
                                    ' a label. Parameters must be added in the same order as the
                                    ' columns are appended.
                                    commandParameter = New OdbcParameter("@" & fieldName, fieldMapping.FieldDataType)
                                    commandParameter.Value = row.Item(selectFields)
                                    commandParameter.Direction = ParameterDirection.Input

                                    Select Case fieldMapping.FieldDataType
                                        Case System.Data.DbType.String, System.Data.DbType.AnsiString, System.Data.DbType.StringFixedLength, System.Data.DbType.AnsiStringFixedLength
                                            ' The cast to String relies on the value converting; a
                                            ' failed conversion is caught as a row error.
                                            Dim rowValue As String = row.Item(selectFields)
                                            ' String parameters are sized to the value itself, so
                                            ' "abc" gets Size 3.
                                            commandParameter.Size = rowValue.Length
                                        Case System.Data.DbType.Binary
                                            ' Size is left unset, so the whole value is sent.
                                        Case Else
                                            ' Every other type gets a fixed Size of 50.
                                            commandParameter.Size = 50
                                    End Select

                                    Me._command.Parameters.Add(commandParameter)
                                    commandParameter = Nothing
                                End If
                            Next

                            ' This drops the trailing comma and wraps the list in parentheses.
                            ' "A,C," becomes "A,C" (length 3), then "(A,C" (length 4), so the
                            ' closing parenthesis goes in at index 4, the end. If every mapped
                            ' field is null, the length is 0 and Remove throws; the row catch then
                            ' records the row as failed.
                            Dim insertColumns As String = insertFields.Remove(insertFields.Length - 1, 1).ToString.Insert(0, "(").Insert(insertFields.Length + 1, ")")
                            Dim insertValuesString As String = insertgValues.Remove(insertgValues.Length - 1, 1).ToString.Insert(0, "(").Insert(insertgValues.Length + 1, ")")

                            sql.Append(insertColumns & " Values" & insertValuesString)

                            'We need to now set the command text for the command object and execute the command.
                            Me._command.CommandText = sql.ToString
                            Me._command.ExecuteNonQuery()
                        Else

                            'In this particular case a check needs to be made to ensure that the command's key setting is set.  It is possible that
                            'this value has not been set causing a problem with performing an insert because we must know what the 
                            If DBcommand.UpdateKeys Is Nothing OrElse DBcommand.UpdateKeys.Count = 0 Then

                                'We should write an exception to the exception collection and terminate the processing immediately.
                                exceptions.Add(Me.BuildRuleException(ExceptionNumberType.GeneralException, "The primary key for updating the data must be provided", "OdbcService Class", DBcommand, "OdbcService:ExecuteDTSCommand"))
                                ' This stops at the first row, since the keys belong to the
                                ' command and every row would fail alike. No row is added to
                                ' FailedRecords.
                                Return False

                            Else
                                Dim whereClause As String = Nothing
                                Dim selectClause As String = Nothing
                                Dim selectAvailableDataQuery As String = Nothing
                                Dim datareader As OdbcDataReader
                                Dim rowExists As Boolean
                                Dim readerParameter As OdbcParameter = Nothing
                                ' A separate command keeps the lookup parameters apart from those
                                ' of _command.
                                Dim readerCommand As New OdbcCommand()
                                readerCommand.CommandType = CommandType.Text
                                readerCommand.Connection = Me._command.Connection

                                'We first need to validate whether or not the current record has an entry in 
                                'the database before attempting to add the information to the table.  
                                For Each destinationColumn As DBUpdateKey In DBcommand.UpdateKeys
                                    ' For keys Id and Code this builds "Id = ? and Code = ? and ";
                                    ' the tail is trimmed below.
                                    whereClause = whereClause & destinationColumn.UpdateDestinationKey & " = ? and "
                                    selectClause = selectClause & destinationColumn.UpdateDestinationKey & ", "

                                    readerParameter = New OdbcParameter("@" & destinationColumn.UpdateDestinationKey, destinationColumn.UpdateKeyDataType)
                                    readerParameter.Direction = ParameterDirection.Input
                                    ' The value comes from the source column UpdateSourceKey,
                                    ' while the SQL uses UpdateDestinationKey.
                                    readerParameter.Value = row.Item(destinationColumn.UpdateSourceKey)

                                    Select Case destinationColumn.UpdateKeyDataType
                                        Case System.Data.DbType.String, System.Data.DbType.AnsiString, System.Data.DbType.StringFixedLength, System.Data.DbType.AnsiStringFixedLength
                                            Dim rowValue As String = row.Item(destinationColumn.UpdateSourceKey)
                                            readerParameter.Size = rowValue.Length
                                        Case Else
                                            readerParameter.Size = 50
                                    End Select

                                    readerCommand.Parameters.Add(readerParameter)
                                Next

                                ' This removes the trailing " and " (5 characters) and ", " (2
                                ' characters), so "Id = ? and " becomes "Id = ?".
                                Dim newSearchString As String = whereClause.Remove(whereClause.Length - 5, 5)
                                Dim newSelectString As String = selectClause.Remove(selectClause.Length - 2, 2)

                                selectAvailableDataQuery = "Select " & newSelectString & " From " & DBcommand.TableName & " Where " & newSearchString

                                'Building the reader command here.()
                                readerCommand.CommandText = selectAvailableDataQuery

                                ' The lookup runs on a connection that may hold an open
                                ' transaction. A command on such a connection must carry that
                                ' transaction, or ADO.NET rejects it.
                                If Not Me._transaction Is Nothing AndAlso DBcommand.UseTransaction = True Then
                                    readerCommand.Transaction = Me.Transaction
                                End If

                                ' Only the existence of a match matters, so a single row is
                                ' enough.
                                datareader = readerCommand.ExecuteReader(CommandBehavior.SingleRow)

                                rowExists = datareader.HasRows

                                ' The reader is closed before _command runs on the same
                                ' connection, because an open reader keeps the connection busy.
                                datareader.Close()
                                readerCommand.Dispose()

                                ' With no match, the row is inserted exactly as on the plain
                                ' insert path.
                                If Not rowExists Then
                                    'Since there was no row in the database we will assume we have an insert here and
                                    'we are going to start building the insert syntax.
                                    sql.Append("Insert Into " & DBcommand.TableName)

                                    For Each fieldMapping As DBFieldMapping In DBcommand.FieldMappings
                                        selectFields = fieldMapping.SourceFieldName
                                        fieldName = fieldMapping.DestinationFieldName

                                        If Not row.IsNull(selectFields) Then
                                            insertFields.Append(fieldName & ",")
                                            insertgValues.Append("?,")

                                            commandParameter = New OdbcParameter("@" & fieldName, fieldMapping.FieldDataType)
                                            commandParameter.Value = row.Item(selectFields)
                                            commandParameter.Direction = ParameterDirection.Input

                                            Select Case fieldMapping.FieldDataType
                                                Case System.Data.DbType.String, System.Data.DbType.AnsiString, System.Data.DbType.StringFixedLength, System.Data.DbType.AnsiStringFixedLength
                                                    Dim rowValue As String = row.Item(selectFields)
                                                    commandParameter.Size = rowValue.Length
                                                Case System.Data.DbType.Binary
                                                    ' Size is left unset, so the whole value is sent.
                                                Case Else
                                                    commandParameter.Size = 50
                                            End Select

                                            Me._command.Parameters.Add(commandParameter)
                                            commandParameter = Nothing
                                        End If
                                    Next

                                    Dim insertColumns As String = insertFields.Remove(insertFields.Length - 1, 1).ToString.Insert(0, "(").Insert(insertFields.Length + 1, ")")
                                    Dim insertValuesString As String = insertgValues.Remove(insertgValues.Length - 1, 1).ToString.Insert(0, "(").Insert(insertgValues.Length + 1, ")")

                                    sql.Append(insertColumns & " Values" & insertValuesString)

                                    'We need to now set the command text for the command object and execute the command.
                                    Me._command.CommandText = sql.ToString
                                    Me._command.ExecuteNonQuery()

                                Else
                                    'The row was available in the database and therefore an update should 
                                    'be applied to the availalble row using the update keys provided by the 
                                    'command object.  We do not need to worry about checking the keys because prior to this 
                                    'step we have already checked for the keys.
                                    sql.Append("Update " & DBcommand.TableName & " SET ")

                                    For Each fieldMapping As DBFieldMapping In DBcommand.FieldMappings
                                        selectFields = fieldMapping.SourceFieldName
                                        fieldName = fieldMapping.DestinationFieldName

                                        ' Null source fields are left out of SET, so those columns
                                        ' keep their stored values.
                                        If Not row.IsNull(selectFields) Then
                                            insertFields.Append(fieldName & "=?,")

                                            commandParameter = New OdbcParameter("@" & fieldName, fieldMapping.FieldDataType)
                                            commandParameter.Value = row.Item(selectFields)
                                            commandParameter.Direction = ParameterDirection.Input

                                            Select Case fieldMapping.FieldDataType
                                                Case System.Data.DbType.String, System.Data.DbType.AnsiString, System.Data.DbType.StringFixedLength, System.Data.DbType.AnsiStringFixedLength
                                                    Dim rowValue As String = row.Item(selectFields)
                                                    commandParameter.Size = rowValue.Length
                                                Case System.Data.DbType.Binary
                                                    ' Size is left unset, so the whole value is sent.
                                                Case Else
                                                    commandParameter.Size = 50
                                            End Select

                                            Me._command.Parameters.Add(commandParameter)
                                            commandParameter = Nothing
                                        End If
                                    Next

                                    ' If every mapped field is null, the length is 0 and Remove
                                    ' throws; the row catch records the row.
                                    Dim parameterSets As String = insertFields.ToString.Remove(insertFields.Length - 1, 1)

                                    sql.Append(parameterSets)

                                    ' The key parameters go onto _command after all SET
                                    ' parameters. This matches the order of the "?" markers: SET
                                    ' values first, then WHERE keys.
                                    whereClause = " Where "
                                    'Building the where clause.
                                    For Each destinationColumn As DBUpdateKey In DBcommand.UpdateKeys

                                        ' A key column that is also mapped appears in both SET and
                                        ' WHERE, each with its own parameter.
                                        whereClause = whereClause & destinationColumn.UpdateDestinationKey & " = ? and "


                                        commandParameter = New OdbcParameter("@" & destinationColumn.UpdateDestinationKey, destinationColumn.UpdateKeyDataType)
                                        commandParameter.Direction = ParameterDirection.Input
                                        commandParameter.Value = row.Item(destinationColumn.UpdateSourceKey)

                                        Select Case destinationColumn.UpdateKeyDataType
                                            Case System.Data.DbType.String, System.Data.DbType.AnsiString, System.Data.DbType.StringFixedLength, System.Data.DbType.AnsiStringFixedLength
                                                Dim rowValue As String = row.Item(destinationColumn.UpdateSourceKey)
                                                commandParameter.Size = rowValue.Length
                                            Case Else
                                                commandParameter.Size = 50
                                        End Select

                                        Me._command.Parameters.Add(commandParameter)

                                    Next

                                    newSearchString = whereClause.Remove(whereClause.Length - 5, 5)
                                    sql.Append(newSearchString)

                                    'We need to now set the command text for the command object and execute the command.
                                    Me._command.CommandText = sql.ToString
                                    Me._command.ExecuteNonQuery()

                                End If
                            End If
                        End If

                    Catch ex As OdbcException
                        ' The row is copied with the driver's message. Inside a transaction the
                        ' call stops at once.
                        Dim dbException As DBExceptionService = Me.BuildOdbcException(ex, DBcommand, "OdbcService:ExecuteBatchCommand")
                        exceptions.Add(dbException)
                        dbException = Nothing
                        Dim copiedRow As DataRow = Me.FailedRecords.Rows.Add(row.ItemArray)
                        copiedRow.RowError = ex.Message

                        If Me._inTransaction Then
                            Me._transactionFailed = True
                            Return False
                        Else
                            Continue For
                        End If

                        'Check to see that the processing did not incur any errors during the excecution of the command.
                    Catch ex As System.Exception
                        ' Any other error per row is handled the same way as an ODBC error.
                        Dim dbException As DBExceptionService = Me.BuildException(ex, DBcommand, "ExecuteBatchCommand")
                        exceptions.Add(dbException)
                        dbException = Nothing
                        Dim copiedRow As DataRow = Me.FailedRecords.Rows.Add(row.ItemArray)
                        copiedRow.RowError = ex.Message

                        If Me._inTransaction Then
                            Me._transactionFailed = True
                            Return False
                        Else
                            Continue For
                        End If
                    End Try
                Next

                'We need to make sure that once we are completed with the iteratration through the data table that we
                'can make an attempt to close the local connection.
                If Not Me._inTransaction Then
                    Me._command.Connection.Close()
                Else
                    ' Reaching this point means no row stopped the call, so the failure flag is
                    ' cleared.
                    Me._transactionFailed = False
                End If
                Return True

            Catch ex As OdbcException
                ' Failures outside the row loop, such as opening the connection or beginning the
                ' transaction, always mark the call as failed.
                Me._transactionFailed = True
                Dim dbException As DBExceptionService = Me.BuildOdbcException(ex, DBcommand, "OdbcService:ExecuteDTSCommand")
                exceptions.Add(dbException)
                dbException = Nothing
                Return False
            Catch ex As System.Exception
                Me._transactionFailed = True
                Dim dbException As DBExceptionService = Me.BuildException(ex, DBcommand, "OdbcService:ExecuteDTSCommand")
                exceptions.Add(dbException)
                dbException = Nothing
                Return False
            Finally
                '
                ' This is to handle the process of closing the connection based on the environment that the project is being created.
                ' When using this class with the Linux Mono Project there is a process of returning a connection back to the user.  It
                ' should not be handled the same as using this class with the DotNet Framework or without the Mono Project, although
                ' this does work when using those tools as well.
                '
                If Not Me._inTransaction AndAlso Not Me._command Is Nothing Then
                    ' Close is only called on an open connection; _command is cleared so the next
                    ' call builds a new one.
                    If Not Me._command.Connection.State = ConnectionState.Open Then
                    Else
                        Me._command.Connection.Close()
                    End If

                    Me._command = Nothing
                End If
            End Try
        End Function
#End Region

#End Region
    End Class

End Namespace

' Copies the rows of a DataTable into an Oracle table, following the field mappings, rules and
' keys of a DBTransferCommand. Each row is first checked against its mappings' rules, then written
' with named ":p" parameters: as a plain insert, or, when UpdateData is set, as a select on the
' update keys followed by an insert or an update. The connection, transaction and command are
' shared with the rest of OracleService through GlobalConnection, _command, _transaction,
' _inTransaction and _transactionFailed, so several calls can run on one connection and one
' transaction. Rows that fail are copied into FailedRecords, which is also handed back on
' DBcommand.FailedRecords, and every error is appended to the caller's exceptions collection.
Option Explicit On 

Imports RalvoRix.Common
Imports RalvoRix.Exception
Imports RalvoRix.[Enum]
Imports RalvoRix.Enum.EnumerationService

Namespace Data
    Partial Friend Class OracleService

#Region "Member Variables"
#End Region

#Region "Functions"

        ''' <summary>
        ''' Returns True once the row loop finishes, even if some rows landed in FailedRecords
        ''' outside a transaction. Returns False for a null table, a command that cannot be built,
        ''' missing update keys, any row failure while _inTransaction is set, or an error outside
        ''' the row loop.
        ''' </summary>
        Public Function ExecuteLocalDTSCommand(ByVal DBcommand As DBTransferCommand, ByVal dataTable As DataTable, ByVal exceptions As ExceptionCollection) As Boolean
            Dim blnUseTransaction As Boolean = DBcommand.UseTransaction
            Dim SourceField As String = Nothing
            Dim DestinationField As String = Nothing
            Dim strSQL As New Text.StringBuilder
            Dim strFieldsName As New Text.StringBuilder
            Dim strParams As New Text.StringBuilder
            Dim param As OracleClient.OracleParameter = Nothing

            Try
                ' This is checked before any command or connection exists, so a null table leaves
                ' the shared connection state untouched.
                If IsNothing(dataTable) Then
                    Dim exception As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "The data table supplied is null", "OracleService Class", DBcommand, "OracleService:ExecuteDTSCommand")
                    exceptions.Add(exception)
                    exception = Nothing
                    Return False
                End If

                ' BuildDTSCommand supplies the command whose connection is used below, and Nothing
                ' from it counts as failure.
                _command = BuildDTSCommand(DBcommand, exceptions)
                If IsNothing(_command) Then
                    Dim exception As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the DTS command", "OracleService Class", DBcommand, "OracleService:ExecuteDTSCommand")
                    exceptions.Add(exception)
                    exception = Nothing
                    Return False
                End If

                ' The first call opens the command's own connection and publishes it as
                ' GlobalConnection, and later calls attach to that connection instead of opening
                ' another.
                If IsNothing(GlobalConnection) Then
                    _command.Connection.Open()
                    If blnUseTransaction Then
                        _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                    End If
                    ' When UseTransaction is False, no transaction is begun here, and the command
                    ' takes whatever _transaction already holds.
                    _command.Transaction = _transaction
                    ' In this branch _inTransaction is set even without a transaction, so any
                    ' failing row ends the method and neither the end of the method nor Finally
                    ' closes the connection.
                    _inTransaction = True

                    'set up the global connection
                    GlobalConnection = New OracleClient.OracleConnection
                    GlobalConnection = _command.Connection
                Else
                    ' An existing _transaction is reused rather than replaced, so commands run on
                    ' GlobalConnection share one transaction until other code ends it.
                    _command.Connection = GlobalConnection
                    If blnUseTransaction Then
                        If IsNothing(_transaction) Then
                            _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                        End If
                        _command.Transaction = _transaction
                        _inTransaction = True
                    End If
                End If

                FailedRecords = Nothing
                ' Clone copies only the columns, so FailedRecords starts empty with the same
                ' schema and can take failed rows through ItemArray.
                FailedRecords = dataTable.Clone
                FailedRecords.TableName = DBcommand.Name
                ' The caller reads the failed rows from the command after the call.
                DBcommand.FailedRecords = FailedRecords

                For Each row As DataRow In dataTable.Rows
                    Try
                        Dim [continue] As Boolean = True

                        ' Validation pass: every rule of every mapping runs against this row
                        ' before any SQL is built, and the first failing rule stops the pass.
                        For Each mapping As DBFieldMapping In DBcommand.FieldMappings
                            If Not [continue] Then
                                Exit For
                            End If
                            If Not IsNothing(mapping.DBRules) AndAlso mapping.DBRules.Count > 0 Then
                                For Each rule As DBRule In mapping.DBRules
                                    If Not [continue] Then
                                        Exit For
                                    End If

                                    SourceField = mapping.SourceFieldName
                                    DestinationField = mapping.DestinationFieldName

                                    ' A DefaultValue rule writes into the caller's row, so the
                                    ' default is both sent to the database and left in the
                                    ' supplied table.
                                    If rule.RuleType = EnumerationService.DBRuleEnum.DefaultValue Then
                                        If row.IsNull(SourceField) Then row(SourceField) = rule.Value
                                    Else

                                        ' ValidateRule receives the destination name and the
                                        ' source value, and its errors go into the same exceptions
                                        ' collection the method returns.
                                        [continue] = ValidationService.ValidateRule(rule, DestinationField, row(SourceField), exceptions)

                                        If Not [continue] Then
                                            Dim resultRow As DataRow = FailedRecords.Rows.Add(row.ItemArray)
                                            Dim rowError As String = Nothing
                                            ' Each pass overwrites rowError, so the failed row
                                            ' carries only the message of the last exception in
                                            ' the collection, which may come from an earlier row.
                                            For Each exception As ExceptionService In exceptions
                                                rowError = exception.Message & ". "
                                            Next
                                            resultRow.RowError = rowError
                                            ' Exit For leaves only the rule loop; the check at the
                                            ' top of the mapping loop and the one after it then
                                            ' skip the row.
                                            If Not _inTransaction Then
                                                Exit For
                                            Else
                                                _transactionFailed = True
                                                Return False
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        Next

                        ' A row that failed validation is not written, and the loop moves on to
                        ' the next row.
                        If Not [continue] Then
                            [continue] = True
                            Continue For
                        End If

                        ' Parameters and builders are cleared for each row, because _command is
                        ' reused and leftover parameters would not match the new placeholders.
                        _command.Parameters.Clear()
                        strSQL = Nothing
                        strFieldsName = Nothing
                        strParams = Nothing
                        strSQL = New Text.StringBuilder
                        strFieldsName = New Text.StringBuilder
                        strParams = New Text.StringBuilder

                        ' Without UpdateData every row is inserted, with no check for an existing
                        ' record.
                        If Not DBcommand.UpdateData Then
                            ' build the insert statement
                            strSQL.Append("Insert Into " & DBcommand.TableName)

                            For Each map As DBFieldMapping In DBcommand.FieldMappings
                                SourceField = map.SourceFieldName
                                DestinationField = map.DestinationFieldName

                                ' Null source values are left out of both the column list and the
                                ' parameters, so those columns are absent from the insert.
                                If Not row.IsNull(SourceField) Then

                                    strFieldsName.Append(DestinationField & ",")
                                    strParams.Append(":p" & DestinationField & ",")

                                    ' DateTime gets an explicit OracleType; every other type is
                                    ' passed the mapping's FieldDataType.
                                    If map.FieldDataType = DbType.DateTime Then
                                        param = New OracleClient.OracleParameter(":p" & DestinationField, OracleClient.OracleType.DateTime)
                                    Else
                                        param = New OracleClient.OracleParameter(":p" & DestinationField, map.FieldDataType)
                                    End If

                                    param.Value = row(SourceField)
                                    param.Direction = ParameterDirection.Input

                                    ' A string or binary parameter is sized to its value, for
                                    ' example "ABC" gets Size 3. Every other type gets 50.
                                    Select Case map.FieldDataType
                                        Case DbType.String, DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.StringFixedLength
                                            Dim strvalue As String = row(SourceField)
                                            param.Size = strvalue.Length
                                        Case DbType.Binary
                                            ' Size is left unset, so the whole value is sent.
                                        Case Else
                                            param.Size = 50
                                    End Select

                                    _command.Parameters.Add(param)
                                    param = Nothing
                                End If
                            Next

                            ' Trims the trailing comma and wraps the result in brackets; for
                            ' "ID,NAME," Remove gives "ID,NAME" (length 7), "(" makes it
                            ' "(ID,NAME", and Insert at 8 appends ")". If every value is null, the
                            ' builder is empty and Remove throws, so the row goes to
                            ' FailedRecords.
                            Dim strFields As String = strFieldsName.Remove(strFieldsName.Length - 1, 1).ToString.Insert(0, "(").Insert(strFieldsName.Length + 1, ")")
                            Dim strValues As String = strParams.Remove(strParams.Length - 1, 1).ToString.Insert(0, "(").Insert(strParams.Length + 1, ")")

                            ' For example "Insert Into EMP(ID,NAME) Values(:pID,:pNAME)", with
                            ' placeholder names matching the parameters added above.
                            strSQL.Append(strFields & " Values" & strValues)
                            _command.CommandText = strSQL.ToString

                            ' perform inserts
                            _command.ExecuteNonQuery()

                        Else ' update or insert

                            ' Update mode needs keys to find the record; this return adds no row
                            ' to FailedRecords and does not set _transactionFailed.
                            If DBcommand.UpdateKeys Is Nothing OrElse DBcommand.UpdateKeys.Count = 0 Then
                                Dim exception As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "The primary key for updating the data must be provided", "OracleService Class", DBcommand, "OracleService:ExecuteDTSCommand")
                                exceptions.Add(exception)
                                exception = Nothing
                                Return False
                            End If

                            Dim strKeys, strKeysName, strQuery, strWhere As String
                            strKeys = Nothing
                            strKeysName = Nothing
                            strQuery = Nothing
                            Dim paramter As OracleClient.OracleParameter = Nothing
                            ' A separate command runs the existence check on the same connection,
                            ' so the parameters already on _command are not disturbed.
                            Dim command As New OracleClient.OracleCommand
                            command.CommandType = CommandType.Text
                            command.Connection = _command.Connection

                            For Each key As DBUpdateKey In DBcommand.UpdateKeys
                                ' For keys ID and DEPT this builds "ID = :pID and DEPT = :pDEPT
                                ' and " and "ID, DEPT, ".
                                strKeys += key.UpdateDestinationKey & " = :p" & key.UpdateDestinationKey & " and "
                                strKeysName += key.UpdateDestinationKey & ", "

                                If key.UpdateKeyDataType = DbType.DateTime Then
                                    paramter = New OracleClient.OracleParameter(":p" & key.UpdateDestinationKey, OracleClient.OracleType.DateTime)
                                Else
                                    paramter = New OracleClient.OracleParameter(":p" & key.UpdateDestinationKey, key.UpdateKeyDataType)
                                End If
                                paramter.Direction = ParameterDirection.Input
                                paramter.Value = row(key.UpdateSourceKey)

                                Select Case key.UpdateKeyDataType
                                    Case DbType.String, DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.StringFixedLength
                                        Dim strvalue As String = row(key.UpdateSourceKey)
                                        paramter.Size = strvalue.Length
                                    ' Key parameters have no Binary case, so a Binary key also
                                    ' gets Size 50.
                                    Case Else
                                        paramter.Size = 50
                                End Select

                                command.Parameters.Add(paramter)
                            Next
                            ' Cuts the trailing " and " (5 characters) and ", " (2 characters),
                            ' giving "Select ID, DEPT From EMP Where ID = :pID and DEPT = :pDEPT".
                            strWhere = strKeys.Remove(strKeys.Length - 5, 5)
                            strKeysName = strKeysName.Remove(strKeysName.Length - 2, 2)
                            strQuery = "Select " & strKeysName & " From " & DBcommand.TableName & " Where " & strWhere
                            command.CommandText = strQuery
                            ' The check joins the open transaction only when one exists and this
                            ' command asked for one.
                            If Not _transaction Is Nothing AndAlso DBcommand.UseTransaction Then command.Transaction = Transaction
                            ' At most one row is read; whether any row exists decides between
                            ' insert and update.
                            Dim reader As OracleClient.OracleDataReader = command.ExecuteReader(CommandBehavior.SingleRow)
                            Dim found As Boolean = reader.HasRows
                            ' The reader is closed and its command disposed before _command runs
                            ' on the same connection.
                            reader.Close()
                            command.Dispose()

                            ' no records found
                            If Not found Then ' perform insert query
                                ' The insert is built exactly as in the plain insert branch, with
                                ' null values left out.
                                strSQL.Append("Insert Into " & DBcommand.TableName)

                                For Each map As DBFieldMapping In DBcommand.FieldMappings
                                    SourceField = map.SourceFieldName
                                    DestinationField = map.DestinationFieldName

                                    If Not row.IsNull(SourceField) Then

                                        strFieldsName.Append(DestinationField & ",")
                                        strParams.Append(":p" & DestinationField & ",")

                                        If map.FieldDataType = DbType.DateTime Then
                                            param = New OracleClient.OracleParameter(":p" & DestinationField, OracleClient.OracleType.DateTime)
                                        Else
                                            param = New OracleClient.OracleParameter(":p" & DestinationField, map.FieldDataType)
                                        End If

                                        param.Value = row(SourceField)
                                        param.Direction = ParameterDirection.Input

                                        Select Case map.FieldDataType
                                            Case DbType.String, DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.StringFixedLength
                                                Dim strvalue As String = row(SourceField)
                                                param.Size = strvalue.Length
                                            Case DbType.Binary
                                                ' Size is left unset, so the whole value is sent.
                                            Case Else
                                                param.Size = 50
                                        End Select

                                        _command.Parameters.Add(param)
                                        param = Nothing
                                    End If
                                Next

                                ' The same trim and bracket steps as the plain insert, and
                                ' likewise an all-null row throws here and is recorded as failed.
                                Dim strFields As String = strFieldsName.Remove(strFieldsName.Length - 1, 1).ToString.Insert(0, "(").Insert(strFieldsName.Length + 1, ")")
                                Dim strValues As String = strParams.Remove(strParams.Length - 1, 1).ToString.Insert(0, "(").Insert(strParams.Length + 1, ")")

                                strSQL.Append(strFields & " Values" & strValues)
                                _command.CommandText = strSQL.ToString

                                ' perform inserts
                                _command.ExecuteNonQuery()

                            Else ' perform update query

                                ' Update path: mapped non-key columns go into SET, and the key
                                ' columns go into WHERE.
                                strSQL.Append("Update " & DBcommand.TableName & " SET ")

                                For Each map As DBFieldMapping In DBcommand.FieldMappings
                                    SourceField = map.SourceFieldName
                                    DestinationField = map.DestinationFieldName
                                    Dim blnExists As Boolean = False
                                    ' Key columns are matched without regard to case and left out
                                    ' of SET, so no ":p" parameter name is added twice when the
                                    ' key parameters follow.
                                    For Each key As DBUpdateKey In DBcommand.UpdateKeys
                                        If key.UpdateDestinationKey.ToUpper = DestinationField.ToUpper Then
                                            blnExists = True
                                            Exit For
                                        End If
                                    Next
                                    If Not blnExists Then
                                        If Not row.IsNull(SourceField) Then

                                            ' Each column adds "NAME=:pNAME," to the SET list.
                                            strFieldsName.Append(DestinationField & "=:p" & DestinationField & ",")

                                            If map.FieldDataType = DbType.DateTime Then
                                                param = New OracleClient.OracleParameter(":p" & DestinationField, OracleClient.OracleType.DateTime)
                                            Else
                                                param = New OracleClient.OracleParameter(":p" & DestinationField, map.FieldDataType)
                                            End If

                                            param.Value = row(SourceField)
                                            param.Direction = ParameterDirection.Input

                                            Select Case map.FieldDataType
                                                Case DbType.String, DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.StringFixedLength
                                                    Dim strvalue As String = row(SourceField)
                                                    param.Size = strvalue.Length
                                                Case DbType.Binary
                                                    ' Size is left unset, so the whole value is sent.
                                                Case Else
                                                    param.Size = 50
                                            End Select

                                            _command.Parameters.Add(param)
                                            param = Nothing
                                        End If
                                    End If
                                Next

                                ' Only the trailing comma is removed; if every mapped column is a
                                ' key or null, the builder is empty, Remove throws, and the row is
                                ' recorded as failed.
                                Dim strFields As String = strFieldsName.ToString.Remove(strFieldsName.Length - 1, 1)
                                strSQL.Append(strFields)
                                ' The key parameters are built again on _command, since the
                                ' existence-check command that held them has been disposed.
                                strKeys = " Where "
                                For Each key As DBUpdateKey In DBcommand.UpdateKeys
                                    strKeys += key.UpdateDestinationKey & " = :p" & key.UpdateDestinationKey & " and "
                                    If key.UpdateKeyDataType = DbType.DateTime Then
                                        paramter = New OracleClient.OracleParameter(":p" & key.UpdateDestinationKey, OracleClient.OracleType.DateTime)
                                    Else
                                        paramter = New OracleClient.OracleParameter(":p" & key.UpdateDestinationKey, key.UpdateKeyDataType)
                                    End If
                                    paramter.Direction = ParameterDirection.Input
                                    paramter.Value = row(key.UpdateSourceKey)

                                    Select Case key.UpdateKeyDataType
                                        Case DbType.String, DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.StringFixedLength
                                            Dim strvalue As String = row(key.UpdateSourceKey)
                                            paramter.Size = strvalue.Length
                                        Case Else
                                            paramter.Size = 50
                                    End Select

                                    _command.Parameters.Add(paramter)
                                Next
                                ' Gives for example "Update EMP SET NAME=:pNAME Where ID = :pID".
                                strWhere = strKeys.Remove(strKeys.Length - 5, 5)
                                strSQL.Append(strWhere)
                                _command.CommandText = strSQL.ToString

                                ' perform updates
                                _command.ExecuteNonQuery()

                            End If ' insert or update queries

                        End If

                    Catch ex As OracleClient.OracleException
                        ' A database error on one row records the row with its message; outside a
                        ' transaction the loop goes on with the next row.
                        Dim exception As DBExceptionService = BuildOracleException(ex, DBcommand, "OracleService:ExecuteBatchCommand")
                        exceptions.Add(exception)
                        exception = Nothing
                        'failed records
                        Dim resultRow As DataRow = FailedRecords.Rows.Add(row.ItemArray)
                        resultRow.RowError = ex.Message
                        ' Inside a transaction the first failing row ends the call, and
                        ' _transactionFailed marks the shared transaction as failed.
                        If _inTransaction Then
                            _transactionFailed = True
                            Return False
                        End If
                        Continue For
                    Catch ex As System.Exception
                        ' Other errors, including the empty-column cases above, are handled the
                        ' same way as database errors.
                        Dim exception As DBExceptionService = BuildException(ex, DBcommand, "ExecuteBatchCommand")
                        exceptions.Add(exception)
                        exception = Nothing
                        'failed records
                        Dim resultRow As DataRow = FailedRecords.Rows.Add(row.ItemArray)
                        resultRow.RowError = ex.Message
                        If _inTransaction Then
                            _transactionFailed = True
                            Return False
                        End If
                        Continue For
                    End Try
                Next row

                ' Outside a transaction the connection is closed here; otherwise it stays open on
                ' GlobalConnection for later calls.
                If Not _inTransaction Then
                    _command.Connection.Close()
                Else
                    ' Reaching this point means every row was written, so the shared transaction
                    ' is marked as not failed.
                    _transactionFailed = False
                End If

                Return True

            Catch ex As OracleClient.OracleException
                ' Errors outside the row loop, such as a failure to open the connection, mark the
                ' transaction failed whatever the mode.
                _transactionFailed = True

                Dim exception As DBExceptionService = BuildOracleException(ex, DBcommand, "OracleService:ExecuteDTSCommand")
                exceptions.Add(exception)
                exception = Nothing

                Return False
            Catch ex As System.Exception
                _transactionFailed = True

                Dim exception As DBExceptionService = BuildException(ex, DBcommand, "OracleService:ExecuteDTSCommand")
                exceptions.Add(exception)
                exception = Nothing

                Return False
            Finally
                ' Cleanup runs on every return path, but only outside a transaction; while
                ' _inTransaction is set, both the connection and _command are kept.
                If Not _inTransaction Then
                    If Not IsNothing(_command) Then
                        If _command.Connection.State = ConnectionState.Open Then
                            _command.Connection.Close()
                        End If

                        _command = Nothing
                    End If
                End If
            End Try

        End Function

#End Region
    End Class
End Namespace

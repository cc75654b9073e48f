' Copies the rows of a DataTable into a database table over ODBC, running one parameterized
' statement per row after applying each field mapping's rules. ExecuteDTSCommand gets its command
' from BuildDTSCommand, opens the connection, optionally starts a transaction, and collects rows
' that fail validation or execution in a schema copy of the input table, which it hands back
' through DBcommand.FailedRecords. In insert mode every valid row is inserted; in update mode a
' keyed SELECT decides, row by row, between an INSERT and an UPDATE. The fields _command,
' _transaction, _inTransaction and _transactionFailed carry state through the method, and this
' method never commits or rolls back. Errors are added to the caller's exceptions collection
' instead of being thrown.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.Odbc
Imports System.Text
Imports RalvoRix.Common
Imports RalvoRix.Enum
Imports RalvoRix.Enum.EnumerationService
Imports RalvoRix.Common.ValidationService
Imports RalvoRix.Exception
Imports RalvoRix.ExceptionHandler
Imports System.Runtime.InteropServices
Namespace Data
    Partial Friend Class OdbcService

#Region " Constructor "

#End Region

#Region "Public Methods"
        ''' <summary>
        ''' Returns False as soon as the run cannot go on: null input, no command, missing update
        ''' keys, or any row failure while a transaction is active. Without a transaction, failed
        ''' rows are skipped, and the method still returns True once the loop ends. The caller then
        ''' finds those rows in DBcommand.FailedRecords and their errors in exceptions.
        ''' </summary>
        Public Function ExecuteDTSCommand(ByVal DBcommand As DBTransferCommand, ByVal dataTable As DataTable, ByVal exceptions As ExceptionCollection) As Boolean
            ' The flag is read once here and decides whether a transaction is opened; later row
            ' failures check _inTransaction, which is set from it.
            Dim useTransaction As Boolean = DBcommand.UseTransaction
            Dim sourceField As String = Nothing
            Dim destinationField As String = Nothing
            Dim sqlStatement As New System.Text.StringBuilder
            Dim columnNames As New System.Text.StringBuilder
            Dim columnParameterNames As New System.Text.StringBuilder
            Dim param As OdbcParameter = Nothing
            Try
                Dim exception As DBExceptionService
                Dim odbcException As DBExceptionService
                ' A null table is reported through exceptions and ends the call before any
                ' connection is opened.
                If dataTable Is Nothing Then
                    exception = BuildRuleException(ExceptionNumberType.GeneralException, "The data table supplied is null", _
                                                      "OdbcService Class", _
                                                        DBcommand, _
                                                        "OdbcService:ExecuteDTSCommand")
                    exceptions.Add(exception)
                    exception = Nothing
                    Return False
                End If

                'make sure the command to be executed is built correctly
                _command = BuildDTSCommand(DBcommand, exceptions)
                If _command Is Nothing Then
                    odbcException = BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the DTS command", _
                                                  "OdbcService Class", _
                                                    DBcommand, _
                                                    "OdbcService:ExecuteDTSCommand")
                    exceptions.Add(odbcException)
                    odbcException = Nothing
                    Return False
                End If

                ' The connection comes from the built command. If it is Nothing or cannot open,
                ' the outer Catch blocks report the error and return False.
                _command.Connection.Open()
                ' With a transaction, every statement below runs inside it, and any row failure
                ' returns at once with _transactionFailed set. The connection and the transaction
                ' stay open for the caller in that case.
                If useTransaction Then
                    _transaction = _command.Connection.BeginTransaction()
                    _command.Transaction = _transaction
                    _inTransaction = True
                Else
                    _inTransaction = False
                End If

                FailedRecords = Nothing
                ' Clone copies only the schema, so FailedRecords starts empty but can take any
                ' input row's ItemArray unchanged.
                FailedRecords = dataTable.Clone

                FailedRecords.TableName = DBcommand.Name
                ' The failed-rows table is published before the loop starts, so the caller sees
                ' whatever rows were collected even after an early Return.
                DBcommand.FailedRecords = FailedRecords

                Dim row As DataRow
                For Each row In dataTable.Rows
                    Try
                        Dim isRowValid As Boolean = True
                        Dim fieldMapping As DBFieldMapping
                        ' All rules of every mapping run before any SQL is built, and the first
                        ' failing rule stops checking for the rest of the row.
                        For Each fieldMapping In DBcommand.FieldMappings
                            If isRowValid = False Then Exit For
                            If Not fieldMapping.DBRules Is Nothing Then
                                If fieldMapping.DBRules.Count > 0 Then
                                    Dim rule As DBRule
                                    For Each rule In fieldMapping.DBRules
                                        If isRowValid = False Then Exit For
                                        sourceField = fieldMapping.SourceFieldName
                                        destinationField = fieldMapping.DestinationFieldName

                                        ' A DefaultValue rule writes into the caller's own row
                                        ' when the source is null. Rules listed later for that
                                        ' field then validate the default, and the INSERT or
                                        ' UPDATE sends it.
                                        If rule.RuleType = DBRuleEnum.DefaultValue Then
                                            If row.IsNull(sourceField) Then
                                                row(sourceField) = rule.Value
                                            End If
                                        Else
                                            ' ValidateRule checks the value against the
                                            ' destination field name and may add its own entry to
                                            ' exceptions.
                                            isRowValid = ValidateRule(rule, destinationField, row(sourceField), exceptions)
                                            If Not isRowValid Then
                                                'copy row to bad data
                                                Dim dr As DataRow = FailedRecords.Rows.Add(row.ItemArray)
                                                Dim rowErrorMessage As String = Nothing
                                                ' The exceptions collection is shared by all rows,
                                                ' so the loop ends with the message of the last
                                                ' exception in it, followed by ". ".
                                                For Each rowException As ExceptionService In exceptions
                                                    rowErrorMessage = rowException.Message + ". "
                                                Next
                                                dr.RowError = rowErrorMessage
                                                ' Without a transaction, Exit For leaves the rule
                                                ' loop, and the isRowValid check then leaves the
                                                ' mapping loop so the row is skipped. With a
                                                ' transaction, the whole run stops.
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
                            End If
                        Next
                        ' A failed row is skipped before any SQL is built for it, and the flag is
                        ' reset for the next row.
                        If isRowValid = False Then
                            isRowValid = True
                            Continue For
                        End If
                        ' _command is reused for every row, so the previous row's parameters must
                        ' be cleared, or the ? markers would bind to stale values.
                        _command.Parameters.Clear()
                        sqlStatement = Nothing
                        columnNames = Nothing
                        columnParameterNames = Nothing

                        sqlStatement = New System.Text.StringBuilder
                        columnNames = New System.Text.StringBuilder
                        columnParameterNames = New System.Text.StringBuilder

                        ' UpdateData False inserts each row as-is; True runs an existence check
                        ' per row and then either inserts or updates.
                        If Not DBcommand.UpdateData Then

                            sqlStatement.Append("Insert Into " + DBcommand.TableName)

                            For Each fieldMapping In DBcommand.FieldMappings
                                sourceField = fieldMapping.SourceFieldName
                                destinationField = fieldMapping.DestinationFieldName

                                ' Null source values are left out of both the column list and the
                                ' parameters, so each row's INSERT can list different columns.
                                If Not row.IsNull(sourceField) Then
                                    columnNames.Append(destinationField + ",")
                                    columnParameterNames.Append("?,")
                                    ' ODBC text commands bind ? markers by position, so the
                                    ' parameters must be added in the same order as the columns
                                    ' are appended.
                                    param = New OdbcParameter("@" & destinationField, fieldMapping.FieldDataType)
                                    param.Value = row(sourceField)
                                    param.Direction = ParameterDirection.Input


                                    ' String and binary parameters are sized to the value's
                                    ' length; every other type gets a fixed size of 50.
                                    Select Case fieldMapping.FieldDataType
                                        Case DbType.String, DbType.StringFixedLength, _
                                             DbType.AnsiString, DbType.AnsiStringFixedLength
                                            ' CType requires the value to convert to String; a
                                            ' failure is caught below and recorded as a failed
                                            ' row.
                                            Dim data As String = CType(row(sourceField), String)
                                            param.Size = data.Length
                                        Case DbType.Binary
                                            ' Size is left unset, so the whole value is sent.
                                        Case Else
                                            param.Size = 50
                                    End Select
                                    _command.Parameters.Add(param)
                                    param = Nothing
                                End If
                            Next

                            ' Remove changes the builder in place, so the later Length is the
                            ' trimmed one. Example: "A,B," becomes "A,B" (length 3), then "(A,B",
                            ' and inserting at 4 gives "(A,B)". If every mapped value was null,
                            ' Remove(-1, 1) throws and the row is recorded as failed.
                            Dim parsedSqlColumnStatement As String = columnNames.Remove(columnNames.Length - 1, 1).ToString.Insert(0, "(").Insert(columnNames.Length + 1, ")")
                            Dim parsedSqlColumnParameterStatement As String = columnParameterNames.Remove(columnParameterNames.Length - 1, 1).ToString.Insert(0, "(").Insert(columnParameterNames.Length + 1, ")")
                            ' The result takes the form Insert Into T(A,B) Values(?,?).
                            sqlStatement.Append(parsedSqlColumnStatement + " Values" + parsedSqlColumnParameterStatement)
                            _command.CommandText = sqlStatement.ToString
                            _command.ExecuteNonQuery()
                        Else

                            ' This check only runs once a row has passed validation. Without a
                            ' transaction, earlier rows have already been written when it returns
                            ' False.
                            If DBcommand.UpdateKeys Is Nothing OrElse DBcommand.UpdateKeys.Count = 0 Then
                                odbcException = BuildRuleException(ExceptionNumberType.GeneralException, "The primary key for updating the data must be provided", _
                                                                   "OdbcService Class", _
                                                                   DBcommand, _
                                                                   "OdbcService:ExecuteDTSCommand")
                                exceptions.Add(odbcException)
                                odbcException = Nothing
                                Return False
                            End If

                            Dim sqlQueryCommand As String = Nothing
                            Dim sqlColumnStatement As String = Nothing
                            Dim sqlWhereClauseStatement As String = Nothing
                            Dim sqlWhereClauseParam As OdbcParameter = Nothing

                            Dim reader As OdbcDataReader
                            Dim updateKey As DBUpdateKey
                            ' A separate command sends the existence check on the same connection,
                            ' so the parameters of _command are not disturbed.
                            Dim command As New OdbcCommand
                            command.CommandType = CommandType.Text
                            command.Connection = _command.Connection

                            For Each updateKey In DBcommand.UpdateKeys
                                ' In VB, appending to a Nothing string treats it as empty, so the
                                ' first key starts the clause. Example: keys Id and Code give "Id
                                ' = ? and Code = ? and ".
                                sqlWhereClauseStatement += (updateKey.UpdateDestinationKey + " = ? and ")
                                sqlColumnStatement += (updateKey.UpdateDestinationKey & ", ")
                                sqlWhereClauseParam = New OdbcParameter("@" & updateKey.UpdateDestinationKey, updateKey.UpdateKeyDataType)
                                sqlWhereClauseParam.Direction = ParameterDirection.Input
                                ' Key values come from the source column UpdateSourceKey and are
                                ' compared against UpdateDestinationKey in the table.
                                sqlWhereClauseParam.Value = row(updateKey.UpdateSourceKey)


                                ' Key parameters have no Binary case, so any non-string key type
                                ' gets Size 50.
                                Select Case updateKey.UpdateKeyDataType
                                    Case DbType.String, DbType.StringFixedLength, _
                                           DbType.AnsiString, DbType.AnsiStringFixedLength
                                        Dim data As String = CType(row(updateKey.UpdateSourceKey), String)
                                        sqlWhereClauseParam.Size = data.Length
                                    Case Else
                                        sqlWhereClauseParam.Size = 50
                                End Select
                                command.Parameters.Add(sqlWhereClauseParam)
                            Next

                            Dim whereClause As String = sqlWhereClauseStatement.Remove(sqlWhereClauseStatement.Length - 5, 5)
                            Dim sqlColumn As String = sqlColumnStatement.Remove(sqlColumnStatement.Length - 2, 2)
                            sqlQueryCommand = "Select " + sqlColumn + " From " + DBcommand.TableName + " Where " + whereClause

                            command.CommandText = sqlQueryCommand

                            ' In ADO.NET, a command run on a connection with a pending local
                            ' transaction must be given that transaction, or execution fails.
                            If Not _transaction Is Nothing AndAlso DBcommand.UseTransaction Then
                                command.Transaction = Transaction
                            End If

                            ' SingleRow is enough because only the existence of a matching row
                            ' matters; the reader is closed before _command runs on the same
                            ' connection.
                            reader = command.ExecuteReader(CommandBehavior.SingleRow)
                            Dim canUpdate As Boolean = reader.HasRows
                            reader.Close()
                            command.Dispose()

                            ' No matching row means the update falls back to an INSERT, built
                            ' exactly as in insert mode.
                            If canUpdate = False Then
                                sqlStatement.Append("Insert Into " + DBcommand.TableName)

                                For Each fieldMapping In DBcommand.FieldMappings
                                    sourceField = fieldMapping.SourceFieldName
                                    destinationField = fieldMapping.DestinationFieldName

                                    If Not row.IsNull(sourceField) Then
                                        columnNames.Append(destinationField + ",")
                                        columnParameterNames.Append("?,")
                                        param = New OdbcParameter("@" & destinationField, fieldMapping.FieldDataType)
                                        param.Value = row(sourceField)
                                        param.Direction = ParameterDirection.Input


                                        Select Case fieldMapping.FieldDataType
                                            Case DbType.String, DbType.StringFixedLength, _
                                                   DbType.AnsiString, DbType.AnsiStringFixedLength
                                                Dim data As String = CType(row(sourceField), String)
                                                param.Size = data.Length
                                            Case DbType.Binary
                                                ' Size is left unset, so the whole value is sent.
                                            Case Else
                                                param.Size = 50
                                        End Select
                                        _command.Parameters.Add(param)
                                        param = Nothing
                                    End If
                                Next

                                Dim parsedSqlColumnStatement As String = columnNames.Remove(columnNames.Length - 1, 1).ToString.Insert(0, "(").Insert(columnNames.Length + 1, ")")
                                Dim parsedSqlColumnParameterStatement As String = columnParameterNames.Remove(columnParameterNames.Length - 1, 1).ToString.Insert(0, "(").Insert(columnParameterNames.Length + 1, ")")
                                sqlStatement.Append(parsedSqlColumnStatement + " Values" + parsedSqlColumnParameterStatement)
                                _command.CommandText = sqlStatement.ToString
                                _command.ExecuteNonQuery()
                            Else
                                ' A matching row is updated. The SET parameters are added first
                                ' and the key parameters after them, matching the order of the ?
                                ' markers in the text.
                                sqlStatement.Append("Update " + DBcommand.TableName + " SET ")

                                For Each fieldMapping In DBcommand.FieldMappings
                                    sourceField = fieldMapping.SourceFieldName
                                    destinationField = fieldMapping.DestinationFieldName
                                    If Not row.IsNull(sourceField) Then
                                        ' Null source values are left out of SET, so the row in
                                        ' the table keeps the value it already has in those
                                        ' columns.
                                        columnNames.Append(destinationField + "=?,")
                                        param = New OdbcParameter("@" & destinationField, fieldMapping.FieldDataType)
                                        param.Value = row(sourceField)
                                        param.Direction = ParameterDirection.Input


                                        Select Case fieldMapping.FieldDataType
                                            Case DbType.String, DbType.StringFixedLength, _
                                                   DbType.AnsiString, DbType.AnsiStringFixedLength
                                                Dim data As String = CType(row(sourceField), String)
                                                param.Size = data.Length
                                            Case DbType.Binary
                                                ' Size is left unset, so the whole value is sent.
                                            Case Else
                                                param.Size = 50
                                        End Select
                                        _command.Parameters.Add(param)
                                        param = Nothing
                                    End If
                                Next

                                ' Drops the trailing comma: "Name=?,Qty=?," becomes
                                ' "Name=?,Qty=?". If every value was null, the Remove call throws
                                ' and the row is recorded as failed.
                                Dim columns As String = columnNames.ToString.Remove(columnNames.Length - 1, 1)
                                sqlStatement.Append(columns)
                                ' The variable still holds the SELECT's clause, so it is restarted
                                ' here before being rebuilt with the same keys.
                                sqlWhereClauseStatement = " Where "

                                For Each updateKey In DBcommand.UpdateKeys
                                    sqlWhereClauseStatement += (updateKey.UpdateDestinationKey + " = ? and ")
                                    param = New OdbcParameter("@" & updateKey.UpdateDestinationKey, updateKey.UpdateKeyDataType)
                                    param.Direction = ParameterDirection.Input
                                    param.Value = row(updateKey.UpdateSourceKey)


                                    Select Case updateKey.UpdateKeyDataType
                                        Case DbType.String, DbType.StringFixedLength, _
                                               DbType.AnsiString, DbType.AnsiStringFixedLength
                                            Dim data As String = CType(row(updateKey.UpdateSourceKey), String)
                                            param.Size = data.Length
                                        Case Else
                                            param.Size = 50
                                    End Select
                                    _command.Parameters.Add(param)
                                Next

                                ' Cuts the trailing " and ", giving statements such as Update T
                                ' SET Name=?,Qty=? Where Id = ?.
                                whereClause = sqlWhereClauseStatement.Remove(sqlWhereClauseStatement.Length - 5, 5)
                                sqlStatement.Append(whereClause)
                                _command.CommandText = sqlStatement.ToString
                                _command.ExecuteNonQuery()
                            End If
                        End If

                    Catch OdbcEx As OdbcException
                        ' Database errors on a row are recorded both in exceptions and as that
                        ' row's RowError in FailedRecords.
                        Dim newException As DBExceptionService = BuildOdbcException(OdbcEx, _
                                                                DBcommand, "OdbcService:ExecuteBatchCommand")
                        exceptions.Add(newException)
                        newException = Nothing
                        Dim dr As DataRow = FailedRecords.Rows.Add(row.ItemArray)
                        dr.RowError = OdbcEx.Message
                        ' Inside a transaction one failed row ends the run, leaving the connection
                        ' open; otherwise the loop moves on to the next row.
                        If _inTransaction Then
                            _transactionFailed = True
                            Return False
                        Else
                            Continue For
                        End If
                    Catch ex As System.Exception
                        ' Non-ODBC errors, such as a value that cannot convert or empty column
                        ' lists, are handled the same way as database errors.
                        Dim newException As DBExceptionService = BuildException(ex, _
                                                 DBcommand, "ExecuteBatchCommand")
                        exceptions.Add(newException)
                        newException = Nothing
                        Dim dr As DataRow = FailedRecords.Rows.Add(row.ItemArray)
                        dr.RowError = ex.Message
                        If _inTransaction Then
                            _transactionFailed = True
                            Return False
                        Else
                            Continue For
                        End If
                    End Try
                Next
                ' Without a transaction, the connection is closed here. With one, it stays open,
                ' and _transactionFailed is cleared to mark a run in which no row failed.
                If Not _inTransaction Then
                    _command.Connection.Close()
                Else
                    _transactionFailed = False
                End If

                Return True
            Catch OdbcEx As OdbcException
                ' Errors outside the row loop, such as opening the connection or starting the
                ' transaction, mark the transaction as failed and return False.
                _transactionFailed = True
                Dim newException As DBExceptionService = BuildOdbcException(OdbcEx, _
                                              DBcommand, "OdbcService:ExecuteActionCommand")
                exceptions.Add(newException)
                newException = Nothing
                'no updates were made to the database create exception
                Return False
            Catch ex As System.Exception
                _transactionFailed = True
                Dim newException As DBExceptionService = BuildException(ex, _
                                              DBcommand, "OdbcService:ExecuteActionCommand")
                exceptions.Add(newException)
                newException = Nothing
                'no updates were made to the database create exception
                Return False
            Finally
                ' Cleanup runs on every exit path but only releases _command when no transaction
                ' is active; in a transaction, the command, connection and transaction are left as
                ' they are.
                If Not _inTransaction Then
                    If Not _command Is Nothing Then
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

' Copies the rows of a DataTable into a SQL Server table, driven by a DBTransferCommand, and
' checks each row first. ExecuteDTSCommand gets its command and connection from BuildDTSCommand
' and can open a transaction. For each row it applies the rules from the field mappings, then
' inserts the row or, in update mode, looks it up by key and inserts or updates it. Rejected rows
' are copied into FailedRecords, a clone of the source table's schema that is also set on
' DBcommand.FailedRecords, with RowError filled in. The method shares _command, _transaction,
' _inTransaction and _transactionFailed with the rest of the class. Without a transaction the
' connection is closed before returning; with one, a failure returns False and leaves the
' connection and transaction open.
Imports System.Data.SqlClient
Imports System.Text
Imports RalvoRix.Common
Imports RalvoRix.Enum
Imports RalvoRix.Data
Imports RalvoRix.Exception
Imports RalvoRix.Enum.EnumerationService

Namespace Data
Partial Friend Class SqlServerService


#Region " Private Variables "

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Returns True when the loop over rows completes, even if some rows were rejected outside a
    ''' transaction. Returns False when the table is null, the command cannot be built, update keys
    ''' are missing, a row fails inside a transaction, or setup throws. The exceptions collection is
    ''' written to on the error paths, so it must not be null.
    ''' </summary>
    Public Function ExecuteDTSCommand(ByVal DBcommand As DBTransferCommand, ByVal dataTable As DataTable, ByVal exceptions As ExceptionCollection) As Boolean
        Dim OutputFields, ValueFields, InsertFields As StringBuilder
        Dim ValueString, ErrorMessage As String
        Dim FieldList, ParamList As String
        Dim destinationFieldName, SourceFieldName As String
        Dim HasRows, Processed As Boolean
        Dim Param As SqlParameter
        Dim _exceptionService As DBExceptionService
        Dim exceptionItem As ExceptionService
        Dim hasTransaction As Boolean

        Dim record As DataRow
        Dim DBField As DBFieldMapping
        Dim DBRule As DBRule
        Dim failedRecord As DataRow

        ' Read once, so the choice to use a transaction is fixed for the whole run.
        hasTransaction = DBcommand.UseTransaction

        destinationFieldName = Nothing
        SourceFieldName = Nothing
        OutputFields = New StringBuilder
        InsertFields = New StringBuilder
        ValueFields = New StringBuilder
        Param = Nothing

        ' Processed stays True unless a rule fails. It is reset after the mapping loop, so one
        ' rejected row does not cause the rows after it to be skipped.
        Processed = True

        Try
            ' A null table is reported and ends the call before any connection is opened.
            If dataTable Is Nothing Then
                _exceptionService = BuildRuleException(ExceptionNumberType.GeneralException, _
                "The data table supplied is null", _
                "OleDbService Class", _
                DBcommand, _
                "OleDbService:ExecuteDTSCommand")
                exceptions.Add(_exceptionService)
                _exceptionService = Nothing
                Return False
            Else
                ' BuildDTSCommand supplies the command and its connection. It is kept in the
                ' _command field, which the Finally block clears only when no transaction is open.
                _command = BuildDTSCommand(DBcommand, exceptions)

                If _command Is Nothing Then
                    _exceptionService = Me.BuildRuleException(ExceptionNumberType.GeneralException, _
                    "Failed to generate the DTS command", _
                    "SqlServerService Class", _
                    DBcommand, _
                    "SqlServerService:ExecuteDTSCommand")
                    exceptions.Add(_exceptionService)
                    _exceptionService = Nothing
                    Return False
                End If

                ' The connection stays open across all rows, and each row's statements reuse it.
                _command.Connection.Open()

                ' With a transaction, _command carries it for every insert and update.
                ' _inTransaction also changes the error handling below: instead of skipping a bad
                ' row and going on, the run stops at the first failure.
                If (hasTransaction) Then
                    _transaction = _command.Connection.BeginTransaction
                    _command.Transaction = _transaction
                    _inTransaction = True
                Else
                    _inTransaction = False
                End If

                ' FailedRecords gets the source table's columns but no rows, so rejected rows can
                ' be copied in through ItemArray. It is named after the command and attached to
                ' DBcommand, so the rejects can be read from there after the call.
                FailedRecords = Nothing
                FailedRecords = dataTable.Clone
                FailedRecords.TableName = DBcommand.Name
                DBcommand.FailedRecords = FailedRecords

                ' Each row goes through two phases: the rules from the field mappings, then the
                ' SQL write. Exceptions in either phase are caught per row by the handlers at the
                ' end of this loop.
                For Each record In dataTable.Rows
                    Try


                        ' Rules run in mapping order and, within a mapping, in list order. A
                        ' DefaultValue rule only affects the rules after it. If an earlier rule on
                        ' the same field checks a null value, it still sees null.
                        For Each DBField In DBcommand.FieldMappings
                            If Processed = False Then Exit For
                            If (DBField.DBRules IsNot Nothing) AndAlso (DBField.DBRules.Count > 0) Then
                                For Each DBRule In DBField.DBRules
                                    If Processed = False Then Exit For
                                    SourceFieldName = DBField.SourceFieldName
                                    destinationFieldName = DBField.DestinationFieldName
                                    ' The default is written into the caller's source row itself,
                                    ' so the input table changes, and later rules and the write
                                    ' see the filled value.
                                    If (DBRule.RuleType = EnumerationService.DBRuleEnum.DefaultValue) Then
                                        If record.IsNull(SourceFieldName) Then
                                            record.Item(SourceFieldName) = DBRule.Value
                                        End If
                                    Else
                                        ' ValidateRule gets the destination name and the source
                                        ' value; a False result rejects the row.
                                        Processed = ValidationService.ValidateRule(DBRule, destinationFieldName, record(SourceFieldName), exceptions)
                                        If Processed = False Then
                                            failedRecord = Me.FailedRecords.Rows.Add(record.ItemArray)
                                            ErrorMessage = Nothing
                                            ' Each pass overwrites ErrorMessage, so RowError gets
                                            ' the message of the last item in exceptions, the one
                                            ' ValidateRule has just added for this row.
                                            For Each exceptionItem In exceptions
                                                ErrorMessage = exceptionItem.Message & ". "
                                            Next
                                            failedRecord.RowError = ErrorMessage
                                            ' Outside a transaction, Exit For leaves the rule
                                            ' loop, the Processed check then leaves the mapping
                                            ' loop, and the row is skipped below. Inside a
                                            ' transaction, the first rejected row ends the whole
                                            ' run and leaves the connection and transaction open.
                                            If _inTransaction = False Then Exit For
                                            _transactionFailed = True
                                            Return False
                                        End If
                                    End If
                                Next
                            End If
                        Next

                        ' A rejected row is not written. Resetting Processed lets the next row be
                        ' checked from scratch.
                        If Processed = False Then
                            Processed = True
                            Continue For
                        Else
                            ' _command is reused for every row, so its parameters and the three
                            ' builders are cleared first. Otherwise a row would carry parameter
                            ' names and values from the previous one.
                            _command.Parameters.Clear()
                            OutputFields = Nothing
                            ValueFields = Nothing
                            InsertFields = Nothing

                            OutputFields = New StringBuilder
                            ValueFields = New StringBuilder
                            InsertFields = New StringBuilder

                            ' Insert-only mode makes no existence check. If the table rejects the
                            ' row, the SqlException is caught below and the row is recorded as
                            ' failed.
                            If DBcommand.UpdateData = False Then
                                OutputFields.Append("Insert Into " & DBcommand.TableName)
                                For Each DBField In DBcommand.FieldMappings
                                    SourceFieldName = DBField.SourceFieldName
                                    destinationFieldName = DBField.DestinationFieldName
                                    ' Only non-null source values are written. ValueFields
                                    ' collects the column names and InsertFields the matching
                                    ' parameter names, in the same order.
                                    If record.IsNull(SourceFieldName) = False Then
                                        ValueFields.Append(destinationFieldName & ",")
                                        InsertFields.Append("@" & destinationFieldName & ",")
                                        Param = New SqlParameter("@" & destinationFieldName, DBField.FieldDataType)
                                        Param.Value = record(SourceFieldName)
                                        Param.Direction = ParameterDirection.Input
                                        Select Case DBField.FieldDataType
                                            ' String and binary parameters are sized to the actual
                                            ' value, so "abc" gives Size 3. Every other type gets a
                                            ' fixed 50.
                                            Case Is = DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
                                                ValueString = CType(record(SourceFieldName), String)
                                                Param.Size = ValueString.Length
                                            Case DbType.Binary
                                                ' Size is left unset, so the whole value is sent.
                                            Case Else
                                                Param.Size = 50
                                        End Select
                                        _command.Parameters.Add(Param)
                                        Param = Nothing
                                    End If
                                Next      '    For Each DBField

                                ' Strips the trailing comma and wraps the list in parentheses:
                                ' "A,B," becomes "A,B", then "(A,B", and inserting at the
                                ' shortened length plus one appends ")" to give "(A,B)". If every
                                ' mapped value was null, the builder is empty, Remove throws, and
                                ' the catch below puts the row in FailedRecords.
                                FieldList = ValueFields.Remove(ValueFields.Length - 1, 1).ToString.Insert(0, "(").Insert(ValueFields.Length + 1, ")")
                                ParamList = InsertFields.Remove(InsertFields.Length - 1, 1).ToString.Insert(0, "(").Insert(InsertFields.Length + 1, ")")
                                OutputFields.Append(FieldList & " Values" & ParamList)

                                ' For columns A and B in table T, the text is "Insert Into T(A,B)
                                ' Values(@A,@B)".
                                _command.CommandText = OutputFields.ToString
                                _command.ExecuteNonQuery()
                            Else
                                ' Update mode needs at least one key to look up the row. Without a
                                ' key, the whole call stops, not just this row.
                                If DBcommand.UpdateKeys Is Nothing OrElse DBcommand.UpdateKeys.Count = 0 Then
                                    _exceptionService = BuildRuleException(ExceptionNumberType.GeneralException, _
                                    "The primary key for updating the data must be provided", _
                                    "SqlServerService Class", _
                                    DBcommand, _
                                    "SqlServerService:ExecuteDTSCommand")
                                    exceptions.Add(_exceptionService)
                                    _exceptionService = Nothing
                                    Return False
                                Else
                                    Dim UpdateKey As DBUpdateKey
                                    Dim whereUpdateFields As String = Nothing
                                    Dim allUpdateFields As String = Nothing
                                    Dim UpdateView As String = Nothing
                                    Dim Update2Param As SqlParameter = Nothing
                                    ' The lookup uses its own command on the same connection. Its
                                    ' key parameters therefore do not clash with the same @key
                                    ' names that the update branch later adds to _command.
                                    Dim UpdateCmd As New SqlCommand

                                    UpdateCmd.CommandType = CommandType.Text
                                    UpdateCmd.Connection = _command.Connection
                                    ' Each key adds "Key = @Key and " to the filter and "Key, " to
                                    ' the select list, plus a parameter holding the row's value
                                    ' from UpdateSourceKey.
                                    For Each UpdateKey In DBcommand.UpdateKeys
                                        whereUpdateFields &= UpdateKey.UpdateDestinationKey & " = @" & UpdateKey.UpdateDestinationKey & " and "
                                        allUpdateFields &= UpdateKey.UpdateDestinationKey & ", "
                                        Update2Param = New SqlParameter("@" & UpdateKey.UpdateDestinationKey, UpdateKey.UpdateKeyDataType)
                                        Update2Param.Direction = ParameterDirection.Input
                                        Update2Param.Value = record(UpdateKey.UpdateSourceKey)
                                        Select Case UpdateKey.UpdateKeyDataType
                                            Case Is = DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
                                                ValueString = record(UpdateKey.UpdateSourceKey)
                                                Update2Param.Size = ValueString.Length
                                            Case Else
                                                Update2Param.Size = 50
                                        End Select
                                        UpdateCmd.Parameters.Add(Update2Param)
                                    Next
                                    ' Trims the trailing " and " (5 characters) and ", " (2
                                    ' characters). For example, keys Id and Code give "Id = @Id
                                    ' and Code = @Code" and "Id, Code".
                                    whereUpdateFields = whereUpdateFields.Remove(whereUpdateFields.Length - 5, 5)
                                    allUpdateFields = allUpdateFields.Remove(allUpdateFields.Length - 2, 2)

                                    UpdateView = "Select " & allUpdateFields & " From " & DBcommand.TableName & " Where " & whereUpdateFields
                                    UpdateCmd.CommandText = UpdateView
                                    ' Inside a transaction the lookup must be enlisted in it.
                                    ' SqlClient refuses to run a command on a connection with a
                                    ' pending local transaction unless the command's Transaction
                                    ' is set.
                                    If (_transaction IsNot Nothing) AndAlso DBcommand.UseTransaction Then
                                        UpdateCmd.Transaction = Me.Transaction
                                    End If
                                    ' Only whether a matching row exists matters, so a single row
                                    ' is enough.
                                    Dim UpdateReader As SqlDataReader = UpdateCmd.ExecuteReader(CommandBehavior.SingleRow)

                                    HasRows = UpdateReader.HasRows
                                    ' The reader is closed before _command runs, because by
                                    ' default a connection cannot run another command while a
                                    ' reader is open on it.
                                    UpdateReader.Close()

                                    ' No match: the row is inserted exactly as in insert-only
                                    ' mode.
                                    If HasRows = False Then
                                        OutputFields.Append("Insert Into " & DBcommand.TableName)
                                        For Each DBField In DBcommand.FieldMappings
                                            SourceFieldName = DBField.SourceFieldName
                                            destinationFieldName = DBField.DestinationFieldName
                                            If record.IsNull(SourceFieldName) = False Then
                                                ValueFields.Append(destinationFieldName & ",")
                                                InsertFields.Append("@" & destinationFieldName & ",")
                                                Param = New SqlParameter("@" & destinationFieldName, DBField.FieldDataType)
                                                Param.Value = record(SourceFieldName)
                                                Param.Direction = ParameterDirection.Input
                                                Select Case DBField.FieldDataType
                                                    Case Is = DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
                                                        ValueString = CType(record(SourceFieldName), String)
                                                        Param.Size = ValueString.Length
                                                    Case DbType.Binary
                                                        ' Size is left unset, so the whole value is sent.
                                                    Case Else
                                                        Param.Size = 50
                                                End Select
                                                _command.Parameters.Add(Param)
                                                Param = Nothing
                                            End If
                                        Next  ' For Each DBField

                                        FieldList = ValueFields.Remove(ValueFields.Length - 1, 1).ToString.Insert(0, "(").Insert(ValueFields.Length + 1, ")")
                                        ParamList = InsertFields.Remove(InsertFields.Length - 1, 1).ToString.Insert(0, "(").Insert(InsertFields.Length + 1, ")")
                                        OutputFields.Append(FieldList & " Values" & ParamList)

                                        _command.CommandText = OutputFields.ToString
                                        _command.ExecuteNonQuery()
                                    Else
                                        ' Match found: the SET list covers mapped, non-key columns
                                        ' that are not null in the row. A null source value
                                        ' therefore leaves the stored value unchanged.
                                        OutputFields.Append("Update " & DBcommand.TableName & " SET ")
                                        Dim isUpdateKey As Boolean = False
                                        For Each DBField In DBcommand.FieldMappings
                                            SourceFieldName = DBField.SourceFieldName
                                            destinationFieldName = DBField.DestinationFieldName
                                            isUpdateKey = False
                                            ' Key columns are compared case-insensitively and left
                                            ' out of SET, because they appear in the WHERE clause
                                            ' with the same @ parameter names.
                                            For Each UpdateKey In DBcommand.UpdateKeys
                                                If UpdateKey.UpdateDestinationKey.ToUpper = destinationFieldName.ToUpper Then
                                                    isUpdateKey = True
                                                    Exit For
                                                End If
                                            Next
                                            If (isUpdateKey = False) AndAlso (record.IsNull(SourceFieldName) = False) Then
                                                ValueFields.Append(destinationFieldName & "=@" & destinationFieldName & ",")
                                                Param = New SqlParameter("@" & destinationFieldName, DBField.FieldDataType)
                                                Param.Value = record(SourceFieldName)
                                                Param.Direction = ParameterDirection.Input
                                                Select Case DBField.FieldDataType
                                                    Case Is = DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
                                                        ValueString = CType(record(SourceFieldName), String)
                                                        Param.Size = ValueString.Length
                                                    Case DbType.Binary
                                                        ' Size is left unset, so the whole value is sent.
                                                    Case Else
                                                        Param.Size = 50
                                                End Select
                                                _command.Parameters.Add(Param)
                                                Param = Nothing
                                            End If
                                        Next      'For Each DBField

                                        ' Drops the trailing comma. If no non-key column had a
                                        ' value, ValueFields is empty, Remove throws, and the row
                                        ' is reported as failed.
                                        Dim UpdateFields2 As String = ValueFields.ToString.Remove(ValueFields.Length - 1, 1)
                                        'update command and parameters
                                        OutputFields.Append(UpdateFields2)
                                        whereUpdateFields = " Where "
                                        ' The key parameters are added to _command here; the
                                        ' lookup's copies stay on UpdateCmd.
                                        For Each UpdateKey In DBcommand.UpdateKeys
                                            whereUpdateFields &= UpdateKey.UpdateDestinationKey & " = @" & UpdateKey.UpdateDestinationKey & " and "
                                            Param = New SqlParameter("@" & UpdateKey.UpdateDestinationKey, UpdateKey.UpdateKeyDataType)
                                            Param.Direction = ParameterDirection.Input
                                            Param.Value = record(UpdateKey.UpdateSourceKey)
                                            Select Case UpdateKey.UpdateKeyDataType
                                                Case Is = DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
                                                    ValueString = record(UpdateKey.UpdateSourceKey)
                                                    Param.Size = ValueString.Length
                                                Case Else
                                                    Param.Size = 50
                                            End Select
                                            _command.Parameters.Add(Param)
                                        Next
                                        ' After the trailing " and " is trimmed, a row with key Id
                                        ' and column Name gives "Update T SET Name=@Name Where Id
                                        ' = @Id".
                                        whereUpdateFields = whereUpdateFields.Remove(whereUpdateFields.Length - 5, 5)
                                        OutputFields.Append(whereUpdateFields)
                                        _command.CommandText = OutputFields.ToString
                                        _command.ExecuteNonQuery()
                                    End If
                                End If
                            End If

                        End If      ' Processed = False Then

                    Catch sqlex As SqlException
                        ' A database error on one row is logged, and the row is copied to
                        ' FailedRecords with the server's message. Outside a transaction the loop
                        ' goes on to the next row.
                        _exceptionService = BuildSqlException(sqlex, _
                        DBcommand, "SqlServerService:ExecuteBatchCommand")
                        exceptions.Add(_exceptionService)
                        _exceptionService = Nothing

                        failedRecord = Me.FailedRecords.Rows.Add(record.ItemArray)
                        failedRecord.RowError = sqlex.Message
                        ' Inside a transaction the first failing row ends the run and marks the
                        ' transaction failed. The connection and transaction stay open.
                        If _inTransaction Then
                            _transactionFailed = True
                            Return False
                        End If

                    Catch ex As System.Exception
                        ' Any other error in this row is handled the same way, including the
                        ' Remove on an empty column list.
                        _exceptionService = BuildException(ex, _
                        DBcommand, "ExecuteBatchCommand")
                        exceptions.Add(_exceptionService)
                        _exceptionService = Nothing

                        failedRecord = Me.FailedRecords.Rows.Add(record.ItemArray)
                        failedRecord.RowError = ex.Message
                        If _inTransaction Then
                            _transactionFailed = True
                            Return False
                        End If
                    End Try
                Next    'For

                ' Outside a transaction the connection is closed here. Inside one it is left open
                ' with its transaction, and _transactionFailed is cleared, since reaching this
                ' point means every row was written.
                If Not _inTransaction Then
                    _command.Connection.Close()
                Else
                    _transactionFailed = False
                End If

            End If
            ' Also reached when rows were rejected outside a transaction; those rows are in
            ' DBcommand.FailedRecords.
            Return True

        Catch msqlEx As SqlException
            ' Errors outside the per-row handlers end the call and mark the transaction failed.
            ' Examples are opening the connection, starting the transaction or cloning the table.
            _transactionFailed = True
            _exceptionService = BuildSqlException(msqlEx, _
            DBcommand, "SqlServerService:ExecuteActionCommand")
            exceptions.Add(_exceptionService)
            _exceptionService = Nothing
            Return False

        Catch mEx As System.Exception
            _transactionFailed = True
            _exceptionService = BuildException(mEx, _
            DBcommand, "SqlServerService:ExecuteActionCommand")
            exceptions.Add(_exceptionService)
            _exceptionService = Nothing
            Return False

        Finally
            ' Without a transaction, the connection is closed and _command released on every exit
            ' path. With one, both are kept so the open transaction is not lost.
            If Not _inTransaction AndAlso _command IsNot Nothing Then
                If _command.Connection.State = ConnectionState.Open Then
                    _command.Connection.Close()
                End If
                _command = Nothing
            End If
        End Try

    End Function

#End Region

End Class

End Namespace

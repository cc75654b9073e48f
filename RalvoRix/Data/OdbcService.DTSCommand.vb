' Copies the rows returned by a source select command into a destination table over ODBC. Each row
' is inserted, or, when UpdateData is set, updated if a row with the same key values already
' exists and inserted otherwise. The source rows come from DataService.ExecuteSelectCommand and
' the executing command comes from BuildDTSCommand. The method then works through class-level
' state shared with the rest of the partial class: _command, _transaction, _inTransaction,
' _transactionFailed, sourceTable and FailedRecords. Problems are reported in two places: the
' caller's exception collection, and a FailedRecords table that holds a copy of each rejected
' source row.
Imports System.Data.Odbc
Imports RalvoRix.Enum.EnumerationService
Imports RalvoRix.Exception.ExceptionService
Imports RalvoRix.Exception.DBExceptionService
Imports RalvoRix.Common.ValidationService

Namespace Data
    Partial Friend Class OdbcService
#Region "ExecuteDTSCommand"
        ''' <summary>
        ''' Returns True once every source row has been visited, even if some rows failed outside a
        ''' transaction; those rows appear only in exceptions and DBcommand.FailedRecords. Returns
        ''' False when setup fails, when an update has no keys, or when a row fails while a
        ''' transaction is active.
        ''' </summary>
        Public Function ExecuteDTSCommand(ByVal DBcommand As DBTransferCommand, ByVal exceptions As Exception.ExceptionCollection) As Boolean
            ' Captured once so the transaction decision below and the final cleanup agree on one
            ' value for the whole run.
            Dim useTransaction As Boolean = DBcommand.UseTransaction
            Dim exception As Exception.DBExceptionService

            ' Declared outside the loops because the validation pass and the SQL-building pass
            ' both reuse the same two variables for each mapping.
            Dim sourceFieldName As String = Nothing
            Dim dstFieldName As String = Nothing

            '  Build a sql insert statement.  e.g.
            '"Insert Into {DBcommand.TableName}(Col1,Col2,Col3...) Values(Val1,Val2,Val3...)"
            Dim sqlInsert As New Text.StringBuilder
            '  Build the fields list "(Col1,Col2,Col3,...)"
            Dim fieldsList As New Text.StringBuilder
            '  Build the values list "(Val1,Val2,Val3...)"
            Dim valuesList As New Text.StringBuilder

            ' Holds the parameter under construction; reset to Nothing after it is added so each
            ' mapping gets a fresh OdbcParameter.
            Dim fldparm As OdbcParameter = Nothing

            ' The outer Try covers setup and the row loop; per-row failures are caught by the
            ' inner Try so one bad row does not end a non-transactional run.
            Try
                '  Step 1: Issue the source select command
                Dim dataService As New DataService
                Dim dataset As DataSet = Nothing
                dataset = dataService.ExecuteSelectCommand(DBcommand.SourceCommand, exceptions)
                ' Both conditions must hold: a null dataset with an empty collection falls
                ' through, and the table lookup below then fails into the outer Catch.
                If dataset Is Nothing AndAlso exceptions.Count > 0 Then
                    exception = BuildRuleException(ExceptionNumberType.GeneralException, _
                        "Failed to generate the data for the source command", _
                        "OdbcService Class", DBcommand, "OdbcService:ExecuteDTSCommand")
                    exceptions.Add(exception) : exception = Nothing
                    Return False
                End If

                '  Step 2: Build the DTS command statement if any insert, update, delete command found
                _command = BuildDTSCommand(DBcommand, exceptions)

                ' BuildDTSCommand supplies the command whose connection is opened below and reused
                ' for every row and for the existence checks.
                If _command Is Nothing Then
                    exception = BuildRuleException(ExceptionNumberType.GeneralException, _
                        "Failed to generate the DTS command", _
                        "OdbcService Class", DBcommand, "OdbcService:ExecuteDTSCommand")
                    exceptions.Add(exception) : exception = Nothing
                    Return False
                End If

                '  Setp 3: Processing the source data
                '  Open the database
                _command.Connection.Open()
                ' With a transaction, every statement in this run goes through _command on one
                ' connection, and _inTransaction switches row failures from skip-and-continue to
                ' stop-immediately.
                If useTransaction Then
                    _transaction = _command.Connection.BeginTransaction()
                    _command.Transaction = _transaction
                    _inTransaction = True
                Else
                    _inTransaction = False
                End If

                ' Cleared before the source table is chosen so a failure during lookup does not
                ' leave the previous run's table in place.
                FailedRecords = Nothing
                '  Figure out the source table
                If DBcommand.SourceCommand.ProviderType = ProviderEnum.XML Then
                    ' An XML source can yield several tables, so a named SourceTable picks one; an
                    ' empty or missing name, and every other provider, uses the first table.
                    If DBcommand.SourceTable IsNot Nothing AndAlso DBcommand.SourceTable <> String.Empty Then
                        sourceTable = dataset.Tables(DBcommand.SourceTable)
                    Else
                        sourceTable = dataset.Tables(0)
                    End If
                Else
                    sourceTable = dataset.Tables(0)
                End If

                ' DataTable.Clone copies only the columns, so failed rows can be added with the
                ' same ItemArray layout as the source rows.
                FailedRecords = sourceTable.Clone
                FailedRecords.TableName = DBcommand.Name
                ' Published on the command object so the caller can read the rejected rows, each
                ' with RowError set, after this method returns.
                DBcommand.FailedRecords = FailedRecords
                '  *Now the Process++++++++++++++++++++++++++++*
                For Each row As DataRow In sourceTable.Rows
                    ' Each row gets its own Try so an ODBC or general error is recorded against
                    ' that row; the loop then continues unless a transaction is active.
                    Try
                        ' True until a rule fails; once False, the checks on later mappings and
                        ' rules are skipped by the If validated guards.
                        Dim validated As Boolean = True
                        '  Validate the row if it has any rule needs to be validated
                        For Each fldMapping As DBFieldMapping In DBcommand.FieldMappings
                            If validated Then
                                If fldMapping.DBRules IsNot Nothing AndAlso fldMapping.DBRules.Count > 0 Then
                                    For Each rule As DBRule In fldMapping.DBRules
                                        If validated Then
                                            sourceFieldName = fldMapping.SourceFieldName
                                            dstFieldName = fldMapping.DestinationFieldName
                                            ' A DefaultValue rule writes into the source row
                                            ' itself. Later rules and the SQL built below
                                            ' therefore see the default instead of DBNull.
                                            If rule.RuleType = DBRuleEnum.DefaultValue Then
                                                If row.IsNull(sourceFieldName) Then
                                                    row.Item(sourceFieldName) = rule.Value
                                                End If
                                            Else
                                                '  Validate the data with this rule
                                                validated = ValidateRule(rule, dstFieldName, row(sourceFieldName), exceptions)

                                                If Not validated Then
                                                    ' The failing row is copied into FailedRecords
                                                    ' before the decision to stop or skip, so it is
                                                    ' recorded in both modes.
                                                    Dim dstRow As DataRow = FailedRecords.Rows.Add(row.ItemArray)
                                                    Dim msg As String = Nothing
                                                    ' After this loop, msg holds the message of the last
                                                    ' exception in the collection followed by ". ", and
                                                    ' that collection includes any entries already
                                                    ' present.
                                                    For Each singleException As Exception.ExceptionService In exceptions
                                                        msg = singleException.Message & ". "
                                                    Next
                                                    dstRow.RowError = msg
                                                    ' Inside a transaction the first invalid row ends
                                                    ' the run with False and the transaction left open.
                                                    ' Without one, Exit For leaves only the rule loop;
                                                    ' the mapping loop keeps going, but the validated
                                                    ' guard skips its remaining work.
                                                    If _inTransaction Then
                                                        _transactionFailed = True
                                                        Return False
                                                    Else
                                                        Exit For
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        Next

                        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                        If Not validated Then
                            ' A row that failed validation is skipped without building any SQL;
                            ' the reset only matters for clarity since validated is redeclared per
                            ' row.
                            validated = True
                            Continue For
                        End If

                        '  Clear existing parameters
                        _command.Parameters.Clear()
                        ' The builders are recreated for every row because the string trimming
                        ' below mutates them; reusing them would carry the previous row's columns
                        ' forward.
                        sqlInsert = Nothing
                        fieldsList = Nothing
                        valuesList = Nothing
                        sqlInsert = New Text.StringBuilder
                        fieldsList = New Text.StringBuilder
                        valuesList = New Text.StringBuilder

                        '\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\
                        '  This DTS service does not provide option for user to specify the update schemas.
                        '  For both actiontype of Insert and Update the developer need to specified the UpdateKeys
                        '  Checkning the updating schema first by checking if the UpdateKey collection is empty or not.
                        '  For the insert- build the command and execute it
                        '  For the update, constract the update command text and any other related parameters ... 

                        If Not DBcommand.UpdateData Then
                            '  We are trying to insert new record
                            sqlInsert.Append("Insert Into " & DBcommand.TableName)
                            '  Add the fields and fields values in the command
                            For Each mapping As DBFieldMapping In DBcommand.FieldMappings
                                sourceFieldName = mapping.SourceFieldName
                                dstFieldName = mapping.DestinationFieldName
                                ' Null source values are left out of both the column list and the
                                ' parameters, so the database applies its own default or NULL for
                                ' those columns.
                                If Not row.IsNull(sourceFieldName) Then
                                    fieldsList.Append(dstFieldName & ",")
                                    valuesList.Append("?,")
                                    fldparm = New OdbcParameter("@" & dstFieldName, mapping.FieldDataType)
                                    fldparm.Value = row.Item(sourceFieldName)
                                    fldparm.Direction = ParameterDirection.Input

                                    Select Case mapping.FieldDataType
                                        ' String and binary parameters are sized to the value's
                                        ' length. All other types get a fixed size of 50.
                                        Case DbType.String, DbType.AnsiString, DbType.StringFixedLength, DbType.AnsiStringFixedLength
                                            ' The value cannot be DBNull here because of the
                                            ' IsNull check, so the conversion to String succeeds
                                            ' for string data.
                                            Dim value As String = row.Item(sourceFieldName)
                                            fldparm.Size = value.Length
                                        Case DbType.Binary
                                            ' Size is left unset, so the whole value is sent.
                                        Case Else
                                            fldparm.Size = 50
                                    End Select

                                    _command.Parameters.Add(fldparm)
                                    fldparm = Nothing
                                End If
                            Next
                            ' Example: with fieldsList "A,B,", Remove mutates the builder to "A,B"
                            ' (length 3), Insert(0, "(") gives "(A,B", and Insert(3 + 1, ")")
                            ' gives "(A,B)". If every mapped value is null, the builder is empty
                            ' and Remove(-1, 1) throws; the row Catch then records the row.
                            Dim fields As String = fieldsList.Remove(fieldsList.Length() - 1, 1).ToString.Insert(0, "(").Insert(fieldsList.Length() + 1, ")")
                            ' Same trimming for the placeholders: "?,?," becomes "(?,?)", one "?"
                            ' per parameter added above.
                            Dim values As String = valuesList.Remove(valuesList.Length() - 1, 1).ToString.Insert(0, "(").Insert(valuesList.Length() + 1, ")")

                            sqlInsert.Append(fields & " Values" & values)
                            _command.CommandText() = sqlInsert.ToString
                            _command.ExecuteNonQuery()
                        Else
                            '  Update. Provide update type schema. Please check the params which are used for this updateing
                            '  checkning if the UpdateKeys exists in the colleciton and also if the number of update keys
                            '  if the update keys is provided in the params then it continue the update if not it will give an error msg

                            If DBcommand.UpdateKeys Is Nothing OrElse DBcommand.UpdateKeys.Count = 0 Then
                                'raise an error
                                '  We are trying to update data but we didn't provide the schema for updating data.. 
                                exception = BuildRuleException(ExceptionNumberType.GeneralException, _
                                    "The primary key for updating the data must be provided", _
                                    "OdbcService Class", DBcommand, "OdbcService:ExecuteDTSCommand")
                                exceptions.Add(exception) : exception = Nothing
                                Return False
                            Else
                                '  Building query string for selecting data from db based on the values collected from the 
                                '  update table
                                '  Select  from  where   (firstname='Abc' or firstname='Xyz') and lastname=''
                                'This section is for checking if the recordset already exists in the given database table
                                Dim sqlSelectClause As String = Nothing
                                Dim sqlWhereClause As String = Nothing
                                Dim sqlCheckString As String = Nothing
                                Dim sqlFieldParam As OdbcParameter = Nothing
                                ' A separate command on the same connection checks whether the
                                ' target row exists, so _command's parameters for the write are
                                ' not disturbed.
                                Dim sqlSelectCmd As OdbcCommand = New OdbcCommand
                                sqlSelectCmd.CommandType = CommandType.Text
                                sqlSelectCmd.Connection = _command.Connection

                                '  Building where clause for search String and Fields string
                                For Each key As DBUpdateKey In DBcommand.UpdateKeys
                                    ' Each key adds one "= ?" condition and one parameter, in
                                    ' matching order, taking its value from the source row's
                                    ' UpdateSourceKey column.
                                    sqlWhereClause &= key.UpdateDestinationKey & " = ? and "
                                    sqlSelectClause &= key.UpdateDestinationKey & ", "
                                    sqlFieldParam = New OdbcParameter("@" & key.UpdateDestinationKey, key.UpdateKeyDataType)
                                    sqlFieldParam.Direction = ParameterDirection.Input
                                    sqlFieldParam.Value = row.Item(key.UpdateSourceKey)

                                    Select Case key.UpdateKeyDataType
                                        Case DbType.String, DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.StringFixedLength
                                            Dim value As String = row.Item(key.UpdateSourceKey)
                                            sqlFieldParam.Size = value.Length
                                        Case Else
                                            sqlFieldParam.Size = 50
                                    End Select
                                    sqlSelectCmd.Parameters.Add(sqlFieldParam)
                                Next

                                ' Example: "Id = ? and Code = ? and " loses its trailing " and "
                                ' (5 characters) to become "Id = ? and Code = ?"; the select list
                                ' likewise loses its final ", ".
                                Dim whereClause As String = sqlWhereClause.Remove(sqlWhereClause.Length - 5, 5)
                                Dim fieldsClause As String = sqlSelectClause.Remove(sqlSelectClause.Length - 2, 2)
                                sqlCheckString = "Select " & fieldsClause & " From " & DBcommand.TableName & " Where " & whereClause
                                sqlSelectCmd.CommandText = sqlCheckString

                                ' When a transaction is pending on the connection, ADO.NET
                                ' requires every command on it to carry that transaction, so the
                                ' existence check must be enlisted too.
                                If Me._transaction IsNot Nothing AndAlso DBcommand.UseTransaction Then
                                    sqlSelectCmd.Transaction = Me.Transaction
                                End If

                                Dim foundRows As Boolean
                                Try
                                    ' Only existence matters: SingleRow limits the fetch, and
                                    ' HasRows decides between insert and update.
                                    Using dataReader As OdbcDataReader = sqlSelectCmd.ExecuteReader(CommandBehavior.SingleRow)
                                        foundRows = dataReader.HasRows
                                    End Using
                                Finally
                                    ' The check command is disposed whether or not the reader
                                    ' throws; the shared connection stays open for _command.
                                    sqlSelectCmd.Dispose()
                                End Try

                                ' No matching key row means the record is new, so the same insert
                                ' as the non-update path is built from the mappings.
                                If Not foundRows Then
                                    '  Insert query for inserting the recordset in the table
                                    sqlInsert.Append("Insert Into " & DBcommand.TableName)
                                    '  Add the fields and fields values in the command
                                    For Each mapping As DBFieldMapping In DBcommand.FieldMappings
                                        sourceFieldName = mapping.SourceFieldName
                                        dstFieldName = mapping.DestinationFieldName
                                        If Not row.IsNull(sourceFieldName) Then
                                            fieldsList.Append(dstFieldName & ",")
                                            valuesList.Append("?,")
                                            fldparm = New OdbcParameter("@" & dstFieldName, mapping.FieldDataType)
                                            fldparm.Value = row.Item(sourceFieldName)
                                            fldparm.Direction = ParameterDirection.Input

                                            Select Case mapping.FieldDataType
                                                Case DbType.String, DbType.AnsiString, DbType.StringFixedLength, DbType.AnsiStringFixedLength
                                                    Dim value As String = row.Item(sourceFieldName)
                                                    fldparm.Size = value.Length
                                                Case DbType.Binary
                                                    ' Size is left unset, so the whole value is sent.
                                                Case Else
                                                    fldparm.Size = 50
                                            End Select

                                            _command.Parameters.Add(fldparm)
                                            fldparm = Nothing
                                        End If
                                    Next
                                    ' Same builder trimming as the plain insert: "A,B," becomes
                                    ' "(A,B)" and "?,?," becomes "(?,?)".
                                    Dim fields As String = fieldsList.Remove(fieldsList.Length() - 1, 1).ToString.Insert(0, "(").Insert(fieldsList.Length() + 1, ")")
                                    Dim values As String = valuesList.Remove(valuesList.Length() - 1, 1).ToString.Insert(0, "(").Insert(valuesList.Length() + 1, ")")

                                    sqlInsert.Append(fields & " Values" & values)
                                    _command.CommandText() = sqlInsert.ToString
                                    _command.ExecuteNonQuery()
                                Else
                                    '  Build an SQL update statement and execute
                                    sqlInsert.Append("Update " & DBcommand.TableName & " SET ")
                                    ' The SET list is built first so its parameters are added
                                    ' before the key parameters, matching the order of "?" in the
                                    ' final statement.
                                    For Each mapping As DBFieldMapping In DBcommand.FieldMappings
                                        sourceFieldName = mapping.SourceFieldName
                                        dstFieldName = mapping.DestinationFieldName
                                        If Not row.IsNull(sourceFieldName) Then
                                            ' Null source values are omitted from SET, so existing
                                            ' destination values in those columns are kept.
                                            fieldsList.Append(dstFieldName & "=?,")
                                            fldparm = New OdbcParameter("@" & dstFieldName, mapping.FieldDataType)
                                            fldparm.Value = row.Item(sourceFieldName)
                                            fldparm.Direction = ParameterDirection.Input

                                            Select Case mapping.FieldDataType
                                                Case DbType.String, DbType.AnsiString, DbType.StringFixedLength, DbType.AnsiStringFixedLength
                                                    Dim value As String = row.Item(sourceFieldName)
                                                    fldparm.Size = value.Length
                                                Case DbType.Binary
                                                    ' Size is left unset, so the whole value is sent.
                                                Case Else
                                                    fldparm.Size = 50
                                            End Select

                                            _command.Parameters.Add(fldparm)
                                            fldparm = Nothing
                                        End If
                                    Next
                                    ' Here the string is trimmed rather than the builder:
                                    ' "A=?,B=?," becomes "A=?,B=?".
                                    Dim fields As String = fieldsList.ToString.Remove(fieldsList.Length - 1, 1)
                                    sqlInsert.Append(fields)

                                    '  Add the where clause
                                    '  Add the fields and fields values in the command
                                    sqlWhereClause = " Where "
                                    ' The key parameters are appended after the SET parameters on
                                    ' _command, so the WHERE placeholders bind to the key values
                                    ' in key order.
                                    For Each key As DBUpdateKey In DBcommand.UpdateKeys
                                        sqlWhereClause &= key.UpdateDestinationKey & " = ? and "
                                        sqlFieldParam = New OdbcParameter("@" & key.UpdateDestinationKey, key.UpdateKeyDataType)
                                        sqlFieldParam.Direction = ParameterDirection.Input
                                        sqlFieldParam.Value = row.Item(key.UpdateSourceKey)

                                        Select Case key.UpdateKeyDataType
                                            Case DbType.String, DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.StringFixedLength
                                                Dim value As String = row.Item(key.UpdateSourceKey)
                                                sqlFieldParam.Size = value.Length
                                            Case Else
                                                sqlFieldParam.Size = 50
                                        End Select
                                        _command.Parameters.Add(sqlFieldParam)
                                    Next
                                    ' Removes the trailing " and " exactly as in the existence
                                    ' check, giving for example " Where Id = ? and Code = ?".
                                    whereClause = sqlWhereClause.Remove(sqlWhereClause.Length - 5, 5)
                                    sqlInsert.Append(whereClause)

                                    _command.CommandText() = sqlInsert.ToString
                                    _command.ExecuteNonQuery()
                                End If
                            End If
                        End If

                    Catch dbex As OdbcException
                        ' Database errors for one row are logged with that row's copy and the ODBC
                        ' message in FailedRecords; outside a transaction the loop moves on to the
                        ' next row.
                        Dim dbe As Exception.DBExceptionService = Nothing
                        dbe = BuildOdbcException(dbex, DBcommand, "OdbcService:ExecuteBatchCommand")
                        exceptions.Add(dbe) : dbe = Nothing
                        Dim dstRow As DataRow = FailedRecords.Rows.Add(row.ItemArray)
                        dstRow.RowError = dbex.Message
                        If _inTransaction Then
                            _transactionFailed = True
                            Return False
                        End If
                    Catch ex As System.Exception
                        ' Any other per-row error, such as a failed conversion or a missing
                        ' column, is handled the same way as an ODBC error.
                        Dim dbe As Exception.DBExceptionService = Nothing
                        dbe = BuildException(ex, DBcommand, "ExecuteBatchCommand")
                        exceptions.Add(dbe) : dbe = Nothing
                        Dim dstRow As DataRow = FailedRecords.Rows.Add(row.ItemArray)
                        dstRow.RowError = ex.Message
                        If _inTransaction Then
                            _transactionFailed = True
                            Return False
                        End If
                    End Try
                Next
                '  Close the connection unless a transaction is used
                If Not _inTransaction Then
                    _command.Connection.Close()
                Else
                    _transactionFailed = False
                End If
                Return True
            Catch odbcEx As OdbcException
                ' Any failure outside the row loop, including opening the connection or choosing
                ' the table, marks the transaction failed and returns False.
                _transactionFailed = True
                Dim dbe As Exception.DBExceptionService = Nothing
                dbe = BuildOdbcException(odbcEx, DBcommand, "OdbcService:ExecuteActionCommand")
                exceptions.Add(dbe) : dbe = Nothing
                Return False
            Catch ex As System.Exception
                _transactionFailed = True
                Dim dbe As Exception.DBExceptionService = Nothing
                dbe = BuildException(ex, DBcommand, "OdbcService:ExecuteActionCommand")
                exceptions.Add(dbe) : dbe = Nothing
                Return False
            Finally
                ' Cleanup applies only when no transaction is active. In that case it also covers
                ' the early Return False paths; in transaction mode _command and its open
                ' connection are kept.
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

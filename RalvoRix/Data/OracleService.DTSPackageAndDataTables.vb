' Copies rows from source data sets into Oracle tables, and loads Oracle query results into
' DataSet tables. ExecuteDTSPackage takes a connection from the package's first command and begins
' one transaction on it. For each transfer command it then fetches the source data through
' DataService, checks each row against the field rules, and inserts or upserts the row with named
' parameters. Failed rows go into the command's FailedRecords table. The class fields _command,
' _transaction, _transactionFailed and _inTransaction carry state between these steps, and the
' transaction is committed in the Finally block only while _transactionFailed is False.
' GeterateDataTable uses a connection it closes itself, whereas GeterateLocalDataTable keeps its
' connection in GlobalConnection for later calls.
Imports System.Data.OracleClient
Imports System.Web
Imports System.Runtime.Serialization.Formatters.Soap
Imports RalvoRix.Enum
Imports RalvoRix.Exception
Imports RalvoRix.Enum.EnumerationService

Namespace Data

    Partial Friend Class OracleService

        ''' <summary>
        ''' Returns True only when no command running under the shared transaction failed. Rows that
        ''' fail in non-transactional commands are still recorded in exceptions and FailedRecords,
        ''' but they do not make the result False. Every error is reported by adding to the caller's
        ''' exceptions collection, except one that escapes the command loop, which is rethrown.
        ''' </summary>
        Public Function ExecuteDTSPackage(ByVal package As DBTransferPackage, ByVal exceptions As ExceptionCollection) As Boolean
            Dim oracleConn As OracleConnection = Nothing
            Dim useTransaction As Boolean = False
            Dim fieldName As String = Nothing
            Dim destinationFieldName As String = Nothing
            ' The three builders are recreated for every row before a statement is assembled, so
            ' text from one row never leaks into the next.
            Dim sqlStringCommand As New Text.StringBuilder
            Dim fieldList As New Text.StringBuilder
            Dim valueList As New Text.StringBuilder
            Dim param As OracleParameter = Nothing

            Try
                ' The first command is used here only to obtain the connection that transactional
                ' commands will share; the loop below builds a command for it again.
                Dim tempCommand As DBTransferCommand = package.Commands.Item(0)


                ' Get the Dts command based on what provider you utilize.
                _command = BuildDTSCommand(tempCommand, exceptions)

                ' Without a command there is no connection, so the package fails before any
                ' transaction has been begun.
                If _command Is Nothing Then
                    Dim exception As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the first command object", "OracleService Class", tempCommand, "OracleService:ExecuteActionPackage")
                    exceptions.Add(exception)
                    exception = Nothing
                    ExecuteDTSPackage = False
                    Exit Function
                End If

                ' This connection is the one every command with UseTransaction set is rebound to,
                ' and the one the Finally block commits on and closes.
                oracleConn = _command.Connection

                ' Open the connection
                Try
                    ' A failure here sets _transactionFailed, so the Finally block does not try to
                    ' commit a transaction that was never begun.
                    oracleConn.Open()
                Catch myException As OracleException
                    _transactionFailed = True
                    Dim exception As DBExceptionService = BuildOracleException(myException, tempCommand, "OracleService:ExecuteDTSPackage")
                    exceptions.Add(exception)
                    exception = Nothing
                    ExecuteDTSPackage = False
                    Exit Function
                Catch generalException As System.Exception
                    _transactionFailed = True
                    Dim exception As DBExceptionService = BuildException(generalException, tempCommand, "OracleService:ExecuteDTSPackage")
                    exceptions.Add(exception)
                    exception = Nothing
                    ExecuteDTSPackage = False
                    Exit Function
                End Try

                ' Open the Transaction
                _transaction = oracleConn.BeginTransaction(Me.IsolationLevel)

                ' clean up the '_Command" object so it may be used later.
                _command = Nothing

                ' Reset the transaction 
                _transactionFailed = False
                ' A new DataService is created for each command, so each source query runs through
                ' its own instance.
                Dim ds As DataService = New DataService()

                ' Commands run in collection order, and a jump to exitPoint leaves all later
                ' commands unrun.
                For Each DBTransferCommand As DBTransferCommand In package.Commands

                    ' Captured per command and read again after the row loop, to decide whether
                    ' this command's own connection must be closed.
                    useTransaction = DBTransferCommand.UseTransaction
                    ds = Nothing
                    Dim sourceDataSet As DataSet = Nothing
                    ds = New DataService()
                    ' Attempt to generate the DataSet from the command source. 
                    sourceDataSet = ds.ExecuteSelectCommand(DBTransferCommand.SourceCommand, exceptions)

                    ' A null data set jumps to exitPoint only when an error was also reported. The
                    ' jump skips the remaining commands, and the work already done is rolled back
                    ' and flagged, so the package returns False and nothing is committed.
                    If sourceDataSet Is Nothing AndAlso exceptions.Count > 0 Then
                        Dim exception As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the data for the source command", "OracleService Class", DBTransferCommand, "OracleService:ExecuteDTSCommand")
                        exceptions.Add(exception)
                        exception = Nothing
                        If Not _transactionFailed Then _transaction.Rollback()
                        _transactionFailed = True
                        GoTo exitPoint
                    End If

                    ' Get the Dts command based on what provider you utilize.
                    _command = BuildDTSCommand(DBTransferCommand, exceptions)

                    ' A command that cannot be built rolls back the shared transaction, even
                    ' though its source data was already fetched.
                    If _command Is Nothing Then
                        Dim exception As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the DTS command", "OracleService Class", DBTransferCommand, "OracleService:ExecuteDTSCommand")
                        exceptions.Add(exception)
                        exception = Nothing
                        If Not _transactionFailed Then _transaction.Rollback()
                        _transactionFailed = True
                        GoTo exitPoint
                    End If


                    ' A transactional command is rebound to the shared open connection. Otherwise
                    ' the command's own connection is opened here and closed once its rows are
                    ' done.
                    If DBTransferCommand.UseTransaction Then
                        _command.Connection = oracleConn
                    Else
                        _command.Connection.Open()
                    End If

                    ' _inTransaction is what the rule check and the catch blocks use to choose
                    ' between failing the whole package and moving on to the next row.
                    If useTransaction Then
                        _command.Transaction = _transaction
                        _inTransaction = True
                    Else
                        _inTransaction = False
                    End If

                    ' FailedRecords and sourceTable are class fields. After the method returns
                    ' they hold the last command's tables, while each command keeps its own
                    ' FailedRecords reference.
                    FailedRecords = Nothing

                    ' An XML source can hold several tables, so SourceTable picks one by name. For
                    ' example, SourceTable "Orders" selects the Orders table, and an empty name
                    ' falls back to the first table. Other providers always use the first table.
                    If DBTransferCommand.SourceCommand.ProviderType = EnumerationService.ProviderEnum.XML Then

                        If DBTransferCommand.SourceTable IsNot Nothing AndAlso DBTransferCommand.SourceTable <> String.Empty Then
                            sourceTable = sourceDataSet.Tables.Item(DBTransferCommand.SourceTable)
                        Else
                            sourceTable = sourceDataSet.Tables.Item(0)

                        End If

                    Else
                        sourceTable = sourceDataSet.Tables.Item(0)
                    End If

                    ' Clone copies the column schema without any rows, so failed rows can be added
                    ' later from their ItemArray.
                    FailedRecords = sourceTable.Clone
                    FailedRecords.TableName = DBTransferCommand.Name
                    DBTransferCommand.FailedRecords = FailedRecords

                    ' Each row first passes every rule of every mapping and is then written.
                    ' Validation failures skip the write, and database errors are caught per row.
                    For Each dtsDataRow As DataRow In sourceTable.Rows
                        Dim valid As Boolean = True
                        Try

                            For Each mapping As DBFieldMapping In DBTransferCommand.FieldMappings

                                ' Once any rule has failed, the remaining mappings of this row are
                                ' not checked.
                                If valid = False Then Exit For

                                ' A mapping without rules is not validated, but it is still
                                ' written below.
                                If mapping.DBRules Is Nothing = False AndAlso mapping.DBRules.Count > 0 Then
                                    For Each rule As DBRule In mapping.DBRules

                                        If valid = False Then Exit For

                                        fieldName = mapping.SourceFieldName
                                        destinationFieldName = mapping.DestinationFieldName

                                        ' A DefaultValue rule writes into the source row itself,
                                        ' so later rules and the insert or update see the default.
                                        ' Rules run in list order, so a validation rule listed
                                        ' before the default still sees the null value.
                                        If rule.RuleType = EnumerationService.DBRuleEnum.DefaultValue Then
                                            If dtsDataRow.IsNull(fieldName) Then
                                                dtsDataRow.Item(fieldName) = rule.Value
                                            End If

                                        Else

                                            ' The destination name is passed for the message,
                                            ' while the value comes from the source column.
                                            valid = Common.ValidationService.ValidateRule(rule, destinationFieldName, dtsDataRow.Item(fieldName), exceptions)

                                            If valid = False Then
                                                ' ItemArray copies the row's current values,
                                                ' including any defaults applied by earlier rules.
                                                Dim errorDataRow As DataRow = FailedRecords.Rows.Add(dtsDataRow.ItemArray)
                                                Dim validationException As String = Nothing
                                                ' Each pass overwrites validationException, so
                                                ' RowError gets the message of the last entry in
                                                ' exceptions, the one ValidateRule has just added
                                                ' for this row.
                                                For Each dtsException As ExceptionService In exceptions
                                                    validationException = dtsException.Message & ". "

                                                Next

                                                errorDataRow.RowError = validationException

                                                ' Both branches leave the rule loop. Only inside a
                                                ' transaction is the package marked failed, which
                                                ' stops the Finally block from committing; the
                                                ' remaining rows and commands are still processed.
                                                If _inTransaction = False Then
                                                    Exit For
                                                Else
                                                    _transactionFailed = True
                                                    Exit For
                                                End If
                                            End If
                                        End If

                                    Next

                                End If

                            Next

                            ' A row that failed validation is not written, and the loop moves on
                            ' to the next source row.
                            If valid = False Then
                                valid = True
                                Continue For
                            End If

                            ' The same _command is reused for every row of this command, so the
                            ' previous row's parameters must be removed first.
                            _command.Parameters.Clear()
                            sqlStringCommand = Nothing
                            fieldList = Nothing
                            valueList = Nothing

                            sqlStringCommand = New Text.StringBuilder
                            fieldList = New Text.StringBuilder
                            valueList = New Text.StringBuilder

                            ' When UpdateData is False, every row is inserted. When it is True,
                            ' the row's keys are probed first and the row is then inserted or
                            ' updated.
                            If DBTransferCommand.UpdateData = False Then

                                ' Generate the insert command
                                sqlStringCommand.Append("Insert Into " & DBTransferCommand.TableName)

                                ' Generate the parameters and build the param lists
                                For Each mapping As DBFieldMapping In DBTransferCommand.FieldMappings
                                    fieldName = mapping.SourceFieldName
                                    destinationFieldName = mapping.DestinationFieldName


                                    ' A null source value is left out of both lists, so that
                                    ' column gets whatever the table supplies when it is omitted
                                    ' from the insert.
                                    If dtsDataRow.IsNull(fieldName) = False Then

                                        ' Field list
                                        fieldList.Append(destinationFieldName & ",")

                                        ' Value List
                                        valueList.Append(":p" & destinationFieldName & ",")

                                        ' DateTime mappings are bound with OracleType.DateTime
                                        ' explicitly, while the other types are passed as the
                                        ' mapping's data type.
                                        If mapping.FieldDataType = DbType.DateTime Then
                                            param = New OracleParameter(":p" & destinationFieldName, OracleType.DateTime)
                                        Else
                                            param = New OracleParameter(":p" & destinationFieldName, mapping.FieldDataType)
                                        End If

                                        ' Each parameter is named ":p" plus the destination
                                        ' column, matching the placeholder added to valueList
                                        ' above.
                                        param.Value = dtsDataRow.Item(fieldName)
                                        param.Direction = ParameterDirection.Input

                                        Select Case mapping.FieldDataType
                                            Case DbType.String, DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.StringFixedLength
                                                ' Size is the length of this row's string, so "ABC"
                                                ' gives Size 3, or of its bytes. Every other type
                                                ' gets a fixed Size of 50.
                                                Dim mystring As String = dtsDataRow.Item(fieldName)
                                                param.Size = mystring.Length
                                            Case DbType.Binary
                                                ' Size is left unset, so the whole value is sent.
                                            Case Else
                                                param.Size = 50
                                        End Select

                                        ' Add the Parameter 

                                        _command.Parameters.Add(param)
                                        param = Nothing

                                    End If
                                Next

                                ' StringBuilder.Remove trims the trailing comma in place, so the
                                ' later Length is the trimmed length. For example, "A,B," becomes
                                ' "A,B", then "(A,B", and inserting at 3 + 1 gives "(A,B)". If
                                ' every mapped value is null, the builder is empty, and Remove(-1,
                                ' 1) throws into the row's Catch.
                                Dim myFieldList As String = fieldList.Remove(fieldList.Length - 1, 1).ToString.Insert(0, "(").Insert(fieldList.Length + 1, ")")
                                Dim myValueList As String = valueList.Remove(valueList.Length - 1, 1).ToString.Insert(0, "(").Insert(valueList.Length + 1, ")")

                                sqlStringCommand.Append(myFieldList & " Values" & myValueList)

                                _command.CommandText = sqlStringCommand.ToString

                                ' The statement runs under the shared transaction only when
                                ' _command.Transaction was set above.
                                _command.ExecuteNonQuery()

                            Else

                                ' Exit Function still runs the Finally block. The earlier rows are
                                ' rolled back and flagged here, so that block does not commit them.
                                If DBTransferCommand.UpdateKeys Is Nothing OrElse DBTransferCommand.UpdateKeys.Count = 0 Then
                                    Dim exception As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "The primary key for updating the data must be provided", "OracleService Class", DBTransferCommand, "OracleService:ExecuteDTSCommand")
                                    exceptions.Add(exception)
                                    exception = Nothing
                                    If Not _transactionFailed Then _transaction.Rollback()
                                    _transactionFailed = True
                                    ExecuteDTSPackage = False
                                    Exit Function
                                End If
                                ' keySql and keyFields start as Nothing. Appending to Nothing with
                                ' &= yields just the appended text.
                                Dim keySql As String = Nothing
                                Dim keyFields As String = Nothing
                                Dim sqlCommand As String = Nothing
                                Dim keyParam As OracleParameter = Nothing

                                ' A separate command runs the existence probe, so its key
                                ' parameters stay apart from the parameters of _command.
                                Dim tempCmd As OracleCommand = New OracleCommand
                                tempCmd.CommandType = CommandType.Text
                                tempCmd.Connection = _command.Connection
                                ' Generate the select SQL string before passing it through the Insert.

                                For Each keyMapping As DBUpdateKey In DBTransferCommand.UpdateKeys
                                    ' With the keys ID and CODE, keySql becomes "ID = :pID and
                                    ' CODE = :pCODE and " and keyFields becomes "ID, CODE, ".
                                    keySql &= keyMapping.UpdateDestinationKey & " = :p" & keyMapping.UpdateDestinationKey & " and "
                                    keyFields &= keyMapping.UpdateDestinationKey & ", "

                                    If keyMapping.UpdateKeyDataType = DbType.DateTime Then
                                        keyParam = New OracleParameter(":p" & keyMapping.UpdateDestinationKey, OracleType.DateTime)
                                    Else
                                        keyParam = New OracleParameter(":p" & keyMapping.UpdateDestinationKey, keyMapping.UpdateKeyDataType)
                                    End If
                                    keyParam.Direction = ParameterDirection.Input

                                    ' The key value is read from the source column
                                    ' UpdateSourceKey, while the column and parameter names come
                                    ' from UpdateDestinationKey.
                                    keyParam.Value = dtsDataRow.Item(keyMapping.UpdateSourceKey)

                                    Select Case keyMapping.UpdateKeyDataType
                                        Case DbType.String, DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.StringFixedLength
                                            Dim Key As String = dtsDataRow.Item(keyMapping.UpdateSourceKey)
                                            keyParam.Size = Key.Length
                                        Case Else
                                            keyParam.Size = 50
                                    End Select

                                    tempCmd.Parameters.Add(keyParam)

                                Next

                                ' Removes the trailing " and " (5 characters) and ", " (2
                                ' characters). For example, "ID = :pID and " becomes "ID = :pID".
                                Dim mykeySql As String = keySql.Remove(keySql.Length - 5, 5)
                                Dim mykeyFields As String = keyFields.Remove(keyFields.Length - 2, 2)

                                ' For example: Select ID, CODE From T Where ID = :pID and CODE =
                                ' :pCODE.
                                sqlCommand = "Select " & mykeyFields & " From " & DBTransferCommand.TableName & " Where " & mykeySql
                                tempCmd.CommandText = sqlCommand

                                ' The probe joins a transaction only when one exists and this
                                ' command uses it.
                                If _transaction IsNot Nothing AndAlso DBTransferCommand.UseTransaction = True Then
                                    tempCmd.Transaction = Me.Transaction
                                End If

                                ' Only the presence of a match matters, so one row is enough. The
                                ' reader is closed before _command runs on the same connection.
                                Dim reader As OracleDataReader = tempCmd.ExecuteReader(CommandBehavior.SingleRow)
                                Dim hasRows As Boolean = reader.HasRows
                                reader.Close()
                                tempCmd.Dispose()

                                ' When no row matches the keys, the row is inserted exactly as on
                                ' the plain insert path.
                                If hasRows = False Then

                                    ' Generate the insert command
                                    sqlStringCommand.Append("Insert Into " & DBTransferCommand.TableName)


                                    ' Generate the parameters and build the param lists
                                    For Each mapping As DBFieldMapping In DBTransferCommand.FieldMappings
                                        fieldName = mapping.SourceFieldName
                                        destinationFieldName = mapping.DestinationFieldName


                                        If Not dtsDataRow.IsNull(fieldName) Then

                                            ' Field list
                                            fieldList.Append(destinationFieldName & ",")

                                            ' Value List
                                            valueList.Append(":p" & destinationFieldName & ",")

                                            If mapping.FieldDataType = DbType.DateTime Then
                                                param = New OracleParameter(":p" & destinationFieldName, OracleType.DateTime)
                                            Else
                                                param = New OracleParameter(":p" & destinationFieldName, mapping.FieldDataType)

                                            End If

                                            param.Value = dtsDataRow.Item(fieldName)
                                            param.Direction = ParameterDirection.Input

                                            Select Case mapping.FieldDataType
                                                Case DbType.String, DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.StringFixedLength
                                                    Dim mystring As String = dtsDataRow.Item(fieldName)
                                                    param.Size = mystring.Length
                                                Case DbType.Binary
                                                    ' Size is left unset, so the whole value is sent.
                                                Case Else
                                                    param.Size = 50
                                            End Select

                                            ' Add the Parameter 

                                            _command.Parameters.Add(param)
                                            param = Nothing
                                        End If
                                    Next

                                    ' Same in-place trimming and bracketing as on the plain insert
                                    ' path.
                                    Dim myFieldList As String = fieldList.Remove(fieldList.Length - 1, 1).ToString.Insert(0, "(").Insert(fieldList.Length + 1, ")")
                                    Dim myValueList As String = valueList.Remove(valueList.Length - 1, 1).ToString.Insert(0, "(").Insert(valueList.Length + 1, ")")

                                    sqlStringCommand.Append(myFieldList & " Values" & myValueList)

                                    _command.CommandText = sqlStringCommand.ToString

                                    _command.ExecuteNonQuery()
                                Else
                                    ' A matching row exists, so it is updated in the form "Update
                                    ' T SET A=:pA,B=:pB Where ID = :pID".
                                    sqlStringCommand.Append("Update " & DBTransferCommand.TableName & " SET ")
                                    ' Generate the parameters and build the param lists
                                    For Each mapping As DBFieldMapping In DBTransferCommand.FieldMappings
                                        fieldName = mapping.SourceFieldName
                                        destinationFieldName = mapping.DestinationFieldName
                                        ' Key columns are matched ignoring case and are left out
                                        ' of SET, so the keys themselves are never changed by the
                                        ' update.
                                        Dim updateKey As Boolean = False
                                        For Each keyMapping As DBUpdateKey In DBTransferCommand.UpdateKeys
                                            If keyMapping.UpdateDestinationKey.ToUpper = destinationFieldName.ToUpper Then
                                                updateKey = True
                                                Exit For
                                            End If
                                        Next
                                        If updateKey = False Then

                                            ' A null source value is left out of SET, so it leaves
                                            ' the stored column unchanged rather than clearing it.
                                            If dtsDataRow.IsNull(fieldName) = False Then

                                                ' Field list
                                                fieldList.Append(destinationFieldName & "=" & ":p" & destinationFieldName & ",")

                                                If mapping.FieldDataType = DbType.DateTime Then
                                                    param = New OracleParameter(":p" & destinationFieldName, OracleType.DateTime)
                                                Else
                                                    param = New OracleParameter(":p" & destinationFieldName, mapping.FieldDataType)

                                                End If

                                                param.Value = dtsDataRow.Item(fieldName)
                                                param.Direction = ParameterDirection.Input

                                                Select Case mapping.FieldDataType
                                                    Case DbType.String, DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.StringFixedLength
                                                        Dim mystring As String = dtsDataRow.Item(fieldName)
                                                        param.Size = mystring.Length
                                                    Case DbType.Binary
                                                        ' Size is left unset, so the whole value is sent.
                                                    Case Else
                                                        param.Size = 50
                                                End Select

                                                ' Add the Parameter 

                                                _command.Parameters.Add(param)
                                                param = Nothing

                                            End If
                                        End If
                                    Next

                                    ' Here the trailing comma is trimmed from a copy made by
                                    ' ToString, so fieldList itself is not changed. If every
                                    ' non-key value is null, fieldList is empty and Remove(-1, 1)
                                    ' throws into the row's Catch.
                                    Dim myFieldList As String = fieldList.ToString.Remove(fieldList.Length - 1, 1)

                                    sqlStringCommand.Append(myFieldList)

                                    ' keySql is reused and now starts with " Where ", replacing
                                    ' the text built for the probe.
                                    keySql = " Where "
                                    For Each keyMapping As DBUpdateKey In DBTransferCommand.UpdateKeys
                                        ' The key parameters are added to _command after the SET
                                        ' parameters, each named ":p" plus its destination key.
                                        keySql &= keyMapping.UpdateDestinationKey & " = " & ":p" & keyMapping.UpdateDestinationKey & " and "


                                        If keyMapping.UpdateKeyDataType = DbType.DateTime Then
                                            keyParam = New OracleParameter(":p" & keyMapping.UpdateDestinationKey, OracleType.DateTime)
                                        Else
                                            keyParam = New OracleParameter(":p" & keyMapping.UpdateDestinationKey, keyMapping.UpdateKeyDataType)
                                        End If
                                        keyParam.Direction = ParameterDirection.Input

                                        keyParam.Value = dtsDataRow.Item(keyMapping.UpdateSourceKey)

                                        Select Case keyMapping.UpdateKeyDataType
                                            Case DbType.String, DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.StringFixedLength
                                                Dim key As String = dtsDataRow.Item(keyMapping.UpdateSourceKey)
                                                keyParam.Size = key.Length
                                            Case Else
                                                keyParam.Size = 50
                                        End Select

                                        ' Add the Parameter 

                                        _command.Parameters.Add(keyParam)

                                    Next


                                    ' Removes the final " and ", so " Where ID = :pID and "
                                    ' becomes " Where ID = :pID".
                                    mykeySql = keySql.Remove(keySql.Length - 5, 5)


                                    sqlStringCommand.Append(mykeySql)
                                    _command.CommandText = sqlStringCommand.ToString
                                    _command.ExecuteNonQuery()
                                End If


                            End If


                        Catch ex As OracleException
                            ' Rollback undoes every row written so far under the shared
                            ' transaction, across all transactional commands, not just this
                            ' command. _transactionFailed then keeps the Finally block from
                            ' committing, and the package ends once this row is recorded.
                            ' Outside a transaction the next row is tried.
                            If _inTransaction Then
                                _transactionFailed = True
                                _transaction.Rollback()
                            End If

                            Dim exception As DBExceptionService = BuildOracleException(ex, DBTransferCommand, "OracleService:ExecuteDTSPackage")
                            exceptions.Add(exception)
                            ' Rows that fail in the database are also copied into FailedRecords,
                            ' with the provider's message as the row error.
                            Dim errorDataRow As DataRow = FailedRecords.Rows.Add(dtsDataRow.ItemArray)
                            errorDataRow.RowError = ex.Message
                            exception = Nothing
                            ' Outside a transaction the error is only recorded, and the loop
                            ' continues with the next source row.
                            If _inTransaction Then GoTo exitPoint

                        Catch ex As System.Exception
                            If _inTransaction Then
                                _transactionFailed = True
                                _transaction.Rollback()
                            End If

                            Dim exception As DBExceptionService = BuildException(ex, DBTransferCommand, "ExecuteDTSPackage")
                            exceptions.Add(exception)
                            Dim errorDataRow As DataRow = FailedRecords.Rows.Add(dtsDataRow.ItemArray)
                            errorDataRow.RowError = ex.Message
                            exception = Nothing
                            If _inTransaction Then GoTo exitPoint

                        End Try

                    Next


                    ' A transactional command leaves the shared connection open for later commands
                    ' and for the commit in Finally.
                    If useTransaction = False AndAlso _command.Connection.State = ConnectionState.Open Then
                        _command.Connection.Close()
                    End If

                Next


' Reached either after all commands have run or by a jump from a failure. The result reflects only
' _transactionFailed.
exitPoint:
                If _transactionFailed = False Then
                    ExecuteDTSPackage = True
                Else
                    ExecuteDTSPackage = False
                End If

            Catch ex As System.Exception
                ' An error that escapes the loop, such as a later command's connection failing to
                ' open, fails the package, so the Finally block does not commit what earlier
                ' commands wrote.
                _transactionFailed = True
                Throw
            Finally
                ' Commits only when nothing marked the package as failed and the shared connection
                ' is still open, then closes that connection on every path.
                If oracleConn IsNot Nothing Then
                    If _transactionFailed = False AndAlso oracleConn.State = ConnectionState.Open Then
                        _transaction.Commit()
                    End If

                    If oracleConn.State = ConnectionState.Open Then
                        oracleConn.Close()
                    End If
                End If

            End Try

        End Function

        ''' <summary>
        ''' GeterateDataTable Method
        ''' </summary>
        Public Function GeterateDataTable(ByVal DBcommand As DBSelectCommand, ByVal dataSet As DataSet, ByVal exceptions As ExceptionCollection) As Boolean
            ' Fills or appends to the DataSet table named by the built command and copies output
            ' parameter values back to the caller's DBParameter objects. Returns False and records
            ' an entry in exceptions on any error; the connection is closed on every path.
            Try
                Dim recordCount As Integer
                Dim tableName As String = Nothing
                Dim returnVariable As Integer

                ' Get the command based on what provider you 
                _command = BuildSelectCommand(DBcommand, tableName, recordCount, exceptions)

                ' No connection has been opened yet, so there is nothing to close when the command
                ' cannot be built.
                If _command Is Nothing Then
                    Dim exception As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the SQL command", "OracleService Class", DBcommand, "OracleService:GeterateDataTable")
                    exceptions.Add(exception)
                    exception = Nothing
                    Return False
                End If

                ' Open the connection
                _command.Connection.Open()

                ' Get the Data Adapter
                Dim da As OracleDataAdapter = New OracleDataAdapter
                ' The connection is already open, so Fill and FillSchema use it as it is and leave
                ' it open until it is closed below.
                da.SelectCommand = _command

                ' The table is created when missing, so BeginLoadData can be called on it before
                ' the fill.
                If dataSet.Tables.Contains(tableName) = False Then
                    dataSet.Tables.Add(New DataTable(tableName))
                End If

                ' BeginLoadData switches off notifications, index upkeep and constraints while
                ' rows load. EndLoadData switches them back on, and it throws if the loaded rows
                ' break a constraint.
                dataSet.Tables.Item(tableName).BeginLoadData()

                ' Generate the dataSet And check to see if a record starting point is supplied.
                If recordCount > 0 Then
                    ' startRecord is zero-based, so 0 starts at the first source row. With
                    ' recordCount 10, source rows 1 through 10 are loaded.
                    returnVariable = da.Fill(dataSet, 0, recordCount, tableName)
                Else
                    ' Without a row limit, every row the query returns is added to the table.
                    returnVariable = da.Fill(dataSet, tableName)
                End If

                dataSet.Tables.Item(tableName).EndLoadData()

                ' The schema is applied after the data, adding the source's key and column details
                ' to the already filled table.
                If DBcommand.FillSchema Then
                    da.FillSchema(dataSet, SchemaType.Source, tableName)
                End If

                ' check for parameter values in case some are out
                Try
                    ' Output and InputOutput values are copied back by parameter name. Any error
                    ' here, such as a missing name, is discarded by the empty Catch and does not
                    ' fail the method.
                    For Each parameter As DBParameter In DBcommand.Parameters
                        If parameter.ParameterDirection = ParameterDirection.Output OrElse _
                            parameter.ParameterDirection = ParameterDirection.InputOutput Then
                            parameter.ParameterValue = _command.Parameters(parameter.ParameterName).Value
                        End If
                    Next
                Catch
                End Try

                ' close the connection
                _command.Connection.Close()

                ' Success only means that no exception was raised; a query that returns no rows
                ' still returns True.
                Return True

            Catch oracleException As OracleException
                Dim exception As DBExceptionService = BuildOracleException(oracleException, DBcommand, "OracleService:GeterateDataTable")
                exceptions.Add(exception)
                exception = Nothing
                Return False

            Catch generalException As System.Exception
                Dim exception As DBExceptionService = BuildException(generalException, DBcommand, "OracleService:GeterateDataTable")
                exceptions.Add(exception)
                exception = Nothing
                Return False
            Finally
                ' Closes the connection if an error left it open, and clears _command so the
                ' shared field holds no stale command.
                If _command IsNot Nothing Then
                    If _command.Connection.State = ConnectionState.Open Then
                        _command.Connection.Close()
                    End If
                    _command = Nothing
                End If
            End Try


        End Function

        ''' <summary>
        ''' Like GeterateDataTable, but the connection stays open in GlobalConnection across calls
        ''' and can carry a transaction. The first call opens the connection and stores it, and
        ''' later calls reuse that stored connection. The Finally block clears _command but leaves
        ''' the connection and any transaction open, so closing and committing are left to other
        ''' members.
        ''' </summary>
        Public Function GeterateLocalDataTable(ByVal DBcommand As DBSelectCommand, ByVal dataSet As DataSet, ByVal exceptions As ExceptionCollection) As Boolean
            Try
                Dim recordCount As Integer
                Dim tableName As String = Nothing
                Dim returnVariable As Integer
                Dim useTransaction As Boolean

                ' Get the command based on what provider you 
                _command = BuildSelectCommand(DBcommand, tableName, recordCount, exceptions)

                If _command Is Nothing Then
                    Dim exception As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the SQL command", "OracleService Class", DBcommand, "OracleService:GeterateDataTable")
                    exceptions.Add(exception)
                    exception = Nothing
                    Return False
                End If

                ' When UseTransaction is set, the fill runs inside _transaction, and that
                ' transaction is begun only if none exists yet.
                useTransaction = DBcommand.UseTransaction

                ' On the first call there is no stored connection, so the command's own connection
                ' is opened and kept in GlobalConnection.
                If GlobalConnection Is Nothing Then

                    ' Open the connection
                    _command.Connection.Open()
                    If useTransaction Then

                        ' Open the Transaction
                        _transaction = _command.Connection.BeginTransaction(Me.IsolationLevel)

                    End If

                    _command.Transaction = _transaction
                    _inTransaction = True

                    GlobalConnection = New OracleConnection
                    ' After this assignment, GlobalConnection and _command share the same
                    ' connection object, which the next call reuses.
                    GlobalConnection = _command.Connection

                Else
                    ' Later calls rebind the command to the stored connection, which was opened by
                    ' the first call.
                    _command.Connection = GlobalConnection
                    If useTransaction Then
                        ' An existing transaction is reused, so several fills can run inside one
                        ' transaction.
                        If _transaction Is Nothing Then

                            ' Open the Transaction
                            _transaction = _command.Connection.BeginTransaction(Me.IsolationLevel)
                        End If
                        _command.Transaction = _transaction
                        _inTransaction = True
                    End If
                End If

                ' Get the Data Adapter
                Dim da As OracleDataAdapter = New OracleDataAdapter
                ' The connection is already open, so the adapter leaves it open after Fill, as
                ' this method requires.
                da.SelectCommand = _command

                If dataSet.Tables.Contains(tableName) = False Then
                    dataSet.Tables.Add(New DataTable(tableName))
                End If

                dataSet.Tables.Item(tableName).BeginLoadData()

                ' Generate the dataSet And check to see if a record starting point is supplied.
                If recordCount > 0 Then
                    ' startRecord is zero-based, so with recordCount 10 the source rows 1 through
                    ' 10 are loaded.
                    returnVariable = da.Fill(dataSet, 0, recordCount, tableName)
                Else
                    returnVariable = da.Fill(dataSet, tableName)
                End If

                dataSet.Tables.Item(tableName).EndLoadData()

                If DBcommand.FillSchema Then
                    da.FillSchema(dataSet, SchemaType.Source, tableName)
                End If

                ' check for parameter values in case some are out
                Try
                    ' Output values are copied back by name, and any failure is discarded exactly
                    ' as in GeterateDataTable.
                    For Each parameter As DBParameter In DBcommand.Parameters
                        If parameter.ParameterDirection = ParameterDirection.Output OrElse _
                            parameter.ParameterDirection = ParameterDirection.InputOutput Then
                            parameter.ParameterValue = _command.Parameters(parameter.ParameterName).Value
                        End If
                    Next
                Catch
                End Try

                ' True is returned while the connection, and any transaction, is still open.
                Return True

            Catch oracleException As OracleException
                Dim exception As DBExceptionService = BuildOracleException(oracleException, DBcommand, "OracleService:GeterateDataTable")
                exceptions.Add(exception)
                exception = Nothing
                Return False

            Catch generalException As System.Exception
                Dim exception As DBExceptionService = BuildException(generalException, DBcommand, "OracleService:GeterateDataTable")
                exceptions.Add(exception)
                exception = Nothing
                Return False
            Finally
                ' Only the command reference is cleared; GlobalConnection and _transaction stay
                ' set for the next call.
                If _command IsNot Nothing Then
                    _command = Nothing
                End If
            End Try


        End Function

    End Class

End Namespace

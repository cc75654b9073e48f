' Copies rows from source queries into SQL Server tables, and reads SELECT results into DataSet
' tables. ExecuteDTSPackage opens one connection from the package's first command and starts one
' transaction on it. For each transfer command it pulls source rows through DataService, applies
' the default-value and validation rules, and then inserts or upserts each valid row with
' parameterised SQL. Rejected rows are collected per command. The members _command, _transaction,
' _transactionFailed and _inTransaction are shared across each call and decide whether the Finally
' block commits. GeterateDataTable fills a table and closes its connection, while
' GeterateLocalDataTable keeps one connection and transaction open in GlobalConnection and
' _transaction for later calls to reuse.
Imports System.Data.SqlClient
Imports System.Text
Imports RalvoRix.Common
Imports RalvoRix.Enum.EnumerationService
Imports RalvoRix.Exception

Namespace Data
    Partial Friend Class SqlServerService

#Region "Fields"

#End Region

        ''' <summary>
        ''' Returns True only if no step set _transactionFailed. Each error is added to exceptions
        ''' rather than thrown, except errors raised outside the per-row handlers, which are
        ''' rethrown after the package is marked failed. Package.Commands must hold at least one
        ''' command, because index 0 is read before anything else.
        ''' </summary>
        Public Function ExecuteDTSPackage(ByVal package As DBTransferPackage, ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As Boolean
            Dim connection As SqlConnection = Nothing
            Dim useTransaction As Boolean = False
            Dim destinationField As String = Nothing
            Dim sourceField As String = Nothing
            ' These builders are recreated for every row before use, so the values given here are
            ' only placeholders.
            Dim fieldList As New System.Text.StringBuilder
            Dim valueList As New System.Text.StringBuilder
            Dim sqlStringCommand As New System.Text.StringBuilder
            Dim sqlParameter As SqlParameter = Nothing
            Dim dataService As DataService
            Dim fieldMapping As DBFieldMapping
            Try
                ' Get the first rule and make sure we have one.
                Dim dtsCommand As DBTransferCommand = package.Commands(0)

                ' The first command is built only to get a configured connection. The package
                ' opens that connection and begins its single transaction on it, and every command
                ' flagged UseTransaction later runs on it.
                _command = BuildDTSCommand(dtsCommand, exceptions)
                If _command Is Nothing Then
                    Dim dbException As DBExceptionService
                    dbException = BuildRuleException(RuleException.EMPTY_RULE, "Failed to generate the first command object", "SqlServerService Class", dtsCommand, "SqlServerService:ExecuteActionPackage")
                    exceptions.Add(dbException)
                    dbException = Nothing
                    Return False
                End If

                ' Open the connection
                connection = _command.Connection
                ' If the open fails, _transactionFailed is set before returning so the Finally
                ' block does not try to commit.
                Try
                    connection.Open()
                Catch e As SqlException
                    _transactionFailed = True
                    Dim dbException As DBExceptionService
                    dbException = BuildSqlException(e, dtsCommand, "SqlServerService:ExecuteDTSPackage")
                    exceptions.Add(dbException)
                    dbException = Nothing
                    Return False
                Catch e As System.Exception
                    _transactionFailed = True
                    Dim dbException As DBExceptionService
                    dbException = BuildException(e, dtsCommand, "SqlServerService:ExecuteDTSPackage")
                    exceptions.Add(dbException)
                    dbException = Nothing
                    Return False
                End Try

                ' Begin the overall transaction.
                ' If this fails, all the connection will close
                ' and unlock the data that it has modified!
                _transaction = connection.BeginTransaction(Me.IsolationLevel)

                ' Now that we have a mulit-transaction-capable connection
                ' object, set the local dtsComand object to null
                ' so that each respective dtsCommand object has a chance
                ' to set up for itself.

                _command = Nothing
                ' This is a class member rather than a local, and it was set to True if an earlier
                ' open failed, so it is reset here before any command runs.
                _transactionFailed = False
                dataService = New DataService
                ' Cycle through the transfer commands and execute them in order per
                ' the XML definitions.
                Dim dbCommand As DBTransferCommand
                ' Commands run in collection order. A command can depend on rows written by an
                ' earlier command only when both share the transaction, because they then read and
                ' write through the same connection.
                For Each dbCommand In package.Commands
                    useTransaction = dbCommand.UseTransaction
                    dataService = Nothing
                    Dim dataSet As DataSet = Nothing
                    dataService = New DataService
                    ' Source rows come from a separate DataService call, outside this package's
                    ' connection and transaction.
                    dataSet = dataService.ExecuteSelectCommand(dbCommand.SourceCommand, exceptions)
                    ' A missing data set ends all remaining commands only when exceptions is
                    ' non-empty. The work already done is then rolled back and flagged, so the
                    ' package returns False and nothing is committed.
                    If dataSet Is Nothing AndAlso exceptions.Count > 0 Then
                        Dim dbException As DBExceptionService
                        dbException = BuildRuleException(RuleException.EMPTY_RULE, "Failed to generate the data for the source command", "SqlServerService Class", dbCommand, "SqlServerService:ExecuteDTSCommand")
                        exceptions.Add(dbException)
                        dbException = Nothing
                        ' A SqlTransaction that has already been rolled back cannot be rolled back
                        ' again, so the rollback is skipped when an earlier step already failed
                        ' the package.
                        If Not _transactionFailed Then _transaction.Rollback()
                        _transactionFailed = True
                        Exit For
                    End If

                    ' Each command gets its own SqlCommand. Rows of this command all reuse it,
                    ' which is why its Parameters are cleared for every row.
                    _command = BuildDTSCommand(dbCommand, exceptions)
                    If _command Is Nothing Then
                        Dim dbException As DBExceptionService
                        dbException = BuildRuleException(RuleException.EMPTY_RULE, "Failed to generate the DTS command", "SqlServerService Class", dbCommand, "SqlServerService:ExecuteDTSCommand")
                        exceptions.Add(dbException)
                        dbException = Nothing
                        If Not _transactionFailed Then _transaction.Rollback()
                        _transactionFailed = True
                        Exit For
                    End If

                    ' Transactional commands are moved onto the package's open connection.
                    ' Non-transactional ones open the connection that BuildDTSCommand attached,
                    ' and it is closed after their last row.
                    If dbCommand.UseTransaction Then
                        _command.Connection = connection
                    Else
                        _command.Connection.Open()
                    End If

                    ' _inTransaction decides later whether a row error rolls back and ends the
                    ' whole package, or just records the row and moves on.
                    If useTransaction Then
                        _command.Transaction = _transaction
                        _inTransaction = True
                    Else
                        _inTransaction = False
                    End If

                    FailedRecords = Nothing

                    ''''''''''Retrieve the appropriate data to be written down.''''''''
                    If dbCommand.SourceCommand.ProviderType = ProviderEnum.XML Then
                        ' For an XML source the table can be chosen by name. For any other
                        ' provider, or when no name is given, the first table of the result is
                        ' used.
                        If dbCommand.SourceTable IsNot Nothing AndAlso dbCommand.SourceTable <> String.Empty Then
                            sourceTable = dataSet.Tables(dbCommand.SourceTable)
                        Else
                            sourceTable = dataSet.Tables(0)
                        End If
                    Else
                        sourceTable = dataSet.Tables(0)
                    End If
                    ''''''Initialize the the failed records table''''''''
                    FailedRecords = sourceTable.Clone
                    FailedRecords.TableName = dbCommand.Name
                    dbCommand.FailedRecords = FailedRecords
                    For Each dataRow As DataRow In sourceTable.Rows
                        ' Errors inside this Try belong to one row: the row is copied to
                        ' FailedRecords with the error text. Outside a transaction the loop then
                        ' goes on with the next row.
                        Try
                            ''''Each DBFieldMapping''
                            Dim isValid As Boolean = True
                            ' Rules are checked mapping by mapping, in order, and checking stops
                            ' at the first failed rule for the row.
                            For Each fieldMapping In dbCommand.FieldMappings
                                If Not isValid Then
                                    Exit For
                                End If
                                ''''Each DBRule assigned to the DBFieldMapping.''''
                                If fieldMapping.DBRules IsNot Nothing AndAlso fieldMapping.DBRules.Count > 0 Then
                                    Dim rule As DBRule
                                    For Each rule In fieldMapping.DBRules
                                        If Not isValid Then
                                            Exit For
                                        End If
                                        sourceField = fieldMapping.SourceFieldName
                                        destinationField = fieldMapping.DestinationFieldName
                                        ' A DefaultValue rule writes into the source row itself
                                        ' when the field is null. Later rules and the insert or
                                        ' update therefore see the default. For example, a null
                                        ' Qty with rule value 1 is sent as 1.
                                        If rule.RuleType = DBRuleEnum.DefaultValue Then
                                            If dataRow.IsNull(sourceField) Then
                                                dataRow.Item(sourceField) = rule.Value
                                            End If
                                        Else
                                            ' Every other rule type is delegated to
                                            ' ValidationService, which receives the destination
                                            ' name and the source value and may add its own
                                            ' exceptions to the shared collection.
                                            isValid = ValidationService.ValidateRule(rule, destinationField, dataRow.Item(sourceField), exceptions)
                                            If Not isValid Then
                                                ' ItemArray copies the row's current values,
                                                ' including any defaults already applied, into
                                                ' FailedRecords.
                                                Dim br As DataRow = FailedRecords.Rows.Add(dataRow.ItemArray)
                                                Dim rowErrorMsg As String = Nothing
                                                Dim ex As ExceptionService
                                                ' Each pass assigns rather than appends, so RowError
                                                ' gets the message of the last exception in the
                                                ' collection followed by ". ". That collection holds
                                                ' every exception added so far in this package.
                                                For Each ex In exceptions
                                                    rowErrorMsg = ex.Message & ". "
                                                Next
                                                br.RowError = rowErrorMsg
                                                ' Inside a transaction the rejected row marks the
                                                ' package failed. The remaining rows are still
                                                ' validated and written, but the Finally block will
                                                ' not commit any of them.
                                                If Not _inTransaction Then
                                                    Exit For
                                                Else
                                                    _transactionFailed = True
                                                End If
                                                Exit For
                                            End If
                                        End If
                                    Next
                                End If
                            Next
                            ' A rejected row is not written; the loop moves on to the next source
                            ' row.
                            If Not isValid Then
                                isValid = True
                                Continue For
                            End If
                            _command.Parameters.Clear()
                            sqlStringCommand = Nothing
                            fieldList = Nothing
                            valueList = Nothing
                            sqlStringCommand = New StringBuilder
                            fieldList = New StringBuilder
                            valueList = New StringBuilder
                            ' Without UpdateData every row is inserted. With UpdateData each row
                            ' is first looked up by its update keys and then either inserted or
                            ' updated.
                            If Not dbCommand.UpdateData Then
                                sqlStringCommand.Append("Insert Into " & dbCommand.TableName)
                                For Each fieldMapping In dbCommand.FieldMappings
                                    sourceField = fieldMapping.SourceFieldName
                                    destinationField = fieldMapping.DestinationFieldName
                                    ' A null source value leaves its column out of the Insert
                                    ' entirely, so the database applies the column's default or
                                    ' NULL. If every mapped field is null, the lists are empty and
                                    ' the Remove call below throws, which fails this row.
                                    If Not dataRow.IsNull(sourceField) Then
                                        fieldList.Append(destinationField + ",")
                                        valueList.Append("@" + destinationField + ",")
                                        sqlParameter = New SqlParameter("@" + destinationField, fieldMapping.FieldDataType)
                                        sqlParameter.Value = dataRow.Item(sourceField)
                                        sqlParameter.Direction = ParameterDirection.Input
                                        Select Case fieldMapping.FieldDataType
                                            ' String and binary parameters are sized to the actual
                                            ' value length. Every other type is given size 50.
                                            Case DbType.String, DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.StringFixedLength
                                                ' The cell is converted to String here only to
                                                ' measure its length for the parameter Size.
                                                Dim temp As String = dataRow.Item(sourceField)
                                                sqlParameter.Size = temp.Length
                                            Case DbType.Binary
                                                ' Size is left unset, so the whole value is sent.
                                            Case Else
                                                sqlParameter.Size = 50
                                        End Select
                                        _command.Parameters.Add(sqlParameter)
                                        sqlParameter = Nothing
                                    End If
                                Next
                                ' Worked example: fieldList "A,B," loses its last comma and
                                ' becomes "A,B" with Length 3. Insert(0, "(") gives "(A,B", and
                                ' Insert(3 + 1, ")") appends, giving "(A,B)". The value list is
                                ' shaped the same way into "(@A,@B)".
                                Dim strFieldList As String = fieldList.Remove(fieldList.Length - 1, 1).ToString.Insert(0, "(").Insert(fieldList.Length + 1, ")")
                                Dim strValueList As String = valueList.Remove(valueList.Length - 1, 1).ToString.Insert(0, "(").Insert(valueList.Length + 1, ")")
                                sqlStringCommand.Append(strFieldList & " Values" & strValueList)

                                _command.CommandText = sqlStringCommand.ToString
                                ' The row is written on the command's connection, and also in the
                                ' package transaction when one was assigned above.
                                _command.ExecuteNonQuery()
                            Else
                                ' This returns from the whole package, not just this command. The
                                ' work already done is rolled back and flagged, so the Finally
                                ' block does not commit it.
                                If dbCommand.UpdateKeys Is Nothing OrElse dbCommand.UpdateKeys.Count = 0 Then
                                    Dim ex As DBExceptionService
                                    ex = BuildRuleException(RuleException.EMPTY_RULE, "The primary key for updating the data must be provided", "SqlServerService Class", dbCommand, "SqlServerService:ExecuteDTSCommand")
                                    exceptions.Add(ex)
                                    ex = Nothing
                                    If Not _transactionFailed Then _transaction.Rollback()
                                    _transactionFailed = True
                                    Return False
                                End If
                                Dim pk As DBUpdateKey

                                Dim rowCheckWhereClause As String = Nothing
                                Dim rowCheckFieldList As String = Nothing
                                Dim rowCheckSqlCommand As String = Nothing
                                Dim rowCheckParameter As SqlParameter = Nothing
                                ' The existence check runs on the same connection as _command.
                                ' That is the shared package connection for transactional
                                ' commands, or the command's own connection otherwise.
                                Dim rowCheckCommand As New SqlCommand
                                rowCheckCommand.CommandType = CommandType.Text
                                rowCheckCommand.Connection = _command.Connection

                                ''''' Create the Select statement to validate the existence of the rowset.
                                For Each pk In dbCommand.UpdateKeys
                                    ' Example: keys Id and Code build "Id = @Id and Code = @Code
                                    ' and " and "Id, Code, ". Each key value is taken from the
                                    ' source row's UpdateSourceKey column.
                                    rowCheckWhereClause &= pk.UpdateDestinationKey & " = @" & pk.UpdateDestinationKey & " and "
                                    rowCheckFieldList &= pk.UpdateDestinationKey & ", "
                                    rowCheckParameter = New SqlParameter("@" & pk.UpdateDestinationKey, pk.UpdateKeyDataType)
                                    rowCheckParameter.Direction = ParameterDirection.Input
                                    rowCheckParameter.Value = dataRow.Item(pk.UpdateSourceKey)
                                    Select Case pk.UpdateKeyDataType
                                        Case DbType.String, DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.StringFixedLength
                                            Dim temp As String = dataRow.Item(pk.UpdateSourceKey)
                                            rowCheckParameter.Size = temp.Length
                                        Case Else
                                            rowCheckParameter.Size = 50
                                    End Select
                                    rowCheckCommand.Parameters.Add(rowCheckParameter)
                                Next

                                ' Removing 5 characters drops the trailing " and ", and removing 2
                                ' drops the trailing ", ". This assumes at least one key, which
                                ' the check above guarantees.
                                Dim rowCheck As String = rowCheckWhereClause.Remove(rowCheckWhereClause.Length - 5, 5)
                                rowCheckFieldList = rowCheckFieldList.Remove(rowCheckFieldList.Length - 2, 2)
                                rowCheckSqlCommand = "Select " & rowCheckFieldList & " From " & dbCommand.TableName & " Where " & rowCheck
                                rowCheckCommand.CommandText = rowCheckSqlCommand

                                ' SqlClient refuses to run a command on a connection with a
                                ' pending local transaction unless the command is enlisted in it,
                                ' so the lookup joins the transaction when the command uses one.
                                If _transaction IsNot Nothing AndAlso dbCommand.UseTransaction Then rowCheckCommand.Transaction = Transaction
                                ' Only whether a row exists matters. The reader is closed at once
                                ' because the connection cannot run _command while this reader is
                                ' still open.
                                Dim dataReader As SqlDataReader = rowCheckCommand.ExecuteReader(CommandBehavior.SingleRow)
                                Dim hasRows As Boolean = dataReader.HasRows
                                dataReader.Close()

                                ''''' Determine if we should insert or update.
                                If Not hasRows Then
                                    ' The insert path here builds its SQL and parameters exactly
                                    ' like the plain insert above.
                                    sqlStringCommand.Append("Insert Into " & dbCommand.TableName)
                                    For Each fieldMapping In dbCommand.FieldMappings
                                        sourceField = fieldMapping.SourceFieldName
                                        destinationField = fieldMapping.DestinationFieldName
                                        If Not dataRow.IsNull(sourceField) Then
                                            fieldList.Append(destinationField + ",")
                                            valueList.Append("@" + destinationField + ",")
                                            sqlParameter = New SqlParameter("@" + destinationField, fieldMapping.FieldDataType)
                                            sqlParameter.Value = dataRow.Item(sourceField)
                                            sqlParameter.Direction = ParameterDirection.Input
                                            Select Case fieldMapping.FieldDataType
                                                Case DbType.String, DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.StringFixedLength
                                                    Dim temp As String = dataRow.Item(sourceField)
                                                    sqlParameter.Size = temp.Length
                                                Case DbType.Binary
                                                    ' Size is left unset, so the whole value is sent.
                                                Case Else
                                                    sqlParameter.Size = 50
                                            End Select
                                            _command.Parameters.Add(sqlParameter)
                                            sqlParameter = Nothing
                                        End If
                                    Next
                                    ' The same trimming example as the plain insert applies:
                                    ' "A,B," becomes "(A,B)".
                                    Dim strFieldList As String = fieldList.Remove(fieldList.Length - 1, 1).ToString.Insert(0, "(").Insert(fieldList.Length + 1, ")")
                                    Dim strValueList As String = valueList.Remove(valueList.Length - 1, 1).ToString.Insert(0, "(").Insert(valueList.Length + 1, ")")
                                    sqlStringCommand.Append(strFieldList & " Values" & strValueList)
                                    _command.CommandText = sqlStringCommand.ToString
                                    _command.ExecuteNonQuery()
                                Else
                                    Dim field As String
                                    ' Update path: every mapped non-key field with a non-null
                                    ' value goes into SET, and the key columns go only into WHERE.
                                    sqlStringCommand.Append("Update " & dbCommand.TableName & " SET ")
                                    For Each fieldMapping In dbCommand.FieldMappings
                                        sourceField = fieldMapping.SourceFieldName
                                        destinationField = fieldMapping.DestinationFieldName
                                        Dim updateKey As Boolean = False
                                        ' Key columns are matched case-insensitively and left out
                                        ' of SET. This also stops a parameter such as @Id being
                                        ' added twice, once for SET and once for WHERE.
                                        For Each pk In dbCommand.UpdateKeys
                                            If pk.UpdateDestinationKey.ToUpper = destinationField.ToUpper Then
                                                updateKey = True
                                                Exit For
                                            End If
                                        Next
                                        If Not updateKey AndAlso Not dataRow.IsNull(sourceField) Then
                                            fieldList.Append(destinationField & "=@" & destinationField & ",")
                                            sqlParameter = New SqlParameter("@" & destinationField, fieldMapping.FieldDataType)
                                            sqlParameter.Value = dataRow.Item(sourceField)
                                            sqlParameter.Direction = ParameterDirection.Input
                                            Select Case fieldMapping.FieldDataType
                                                Case DbType.String, DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.StringFixedLength
                                                    Dim temp As String = dataRow.Item(sourceField)
                                                    sqlParameter.Size = temp.Length
                                                Case DbType.Binary
                                                    ' Size is left unset, so the whole value is sent.
                                                Case Else
                                                    sqlParameter.Size = 50
                                            End Select
                                            _command.Parameters.Add(sqlParameter)
                                            sqlParameter = Nothing
                                        End If
                                    Next
                                    ' Only the trailing comma is removed. Example:
                                    ' "Name=@Name,Qty=@Qty," becomes "Name=@Name,Qty=@Qty". If
                                    ' every non-key field was null or a key, the list is empty and
                                    ' Remove throws, which fails the row.
                                    field = fieldList.ToString.Remove(fieldList.Length - 1, 1)
                                    sqlStringCommand.Append(field)
                                    ' The lookup's WHERE variable is reused and rebuilt with a
                                    ' leading " Where ". Fresh parameters are created because the
                                    ' lookup's parameters belong to rowCheckCommand.
                                    rowCheckWhereClause = " Where "
                                    For Each pk In dbCommand.UpdateKeys
                                        rowCheckWhereClause &= pk.UpdateDestinationKey & " = @" & pk.UpdateDestinationKey & " and "
                                        sqlParameter = New SqlParameter("@" & pk.UpdateDestinationKey, pk.UpdateKeyDataType)
                                        sqlParameter.Direction = ParameterDirection.Input
                                        sqlParameter.Value = dataRow.Item(pk.UpdateSourceKey)
                                        Select Case pk.UpdateKeyDataType
                                            Case DbType.String, DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.StringFixedLength
                                                Dim temp As String = dataRow.Item(pk.UpdateSourceKey)
                                                sqlParameter.Size = temp.Length
                                            Case Else
                                                sqlParameter.Size = 50
                                        End Select
                                        _command.Parameters.Add(sqlParameter)
                                    Next
                                    ' Example: keys {Id} with mappings Id and Name give "Update T
                                    ' SET Name=@Name Where Id = @Id" once the trailing " and " is
                                    ' cut.
                                    rowCheck = rowCheckWhereClause.Remove(rowCheckWhereClause.Length - 5, 5)

                                    sqlStringCommand.Append(rowCheck)
                                    _command.CommandText = sqlStringCommand.ToString
                                    _command.ExecuteNonQuery()
                                End If
                            End If

                        Catch sql As SqlException
                            ' Rollback undoes every write made so far on the shared transaction,
                            ' including rows from earlier commands. The transaction is then
                            ' finished, so the package ends once this row is recorded.
                            ' _transactionFailed keeps the Finally block from committing.
                            ' Outside a transaction the next row is tried.
                            If _inTransaction Then
                                _transactionFailed = True
                                _transaction.Rollback()
                            End If
                            Dim dbException As DBExceptionService
                            dbException = BuildSqlException(sql, dbCommand, "SqlServerService:ExecuteBatchCommand")
                            exceptions.Add(dbException)
                            Dim br As DataRow = FailedRecords.Rows.Add(dataRow.ItemArray)
                            br.RowError = sql.Message
                            dbException = Nothing
                            If _inTransaction Then Return False
                        Catch e As System.Exception
                            ' Any non-SQL error gets the same treatment as a SqlException: inside
                            ' a transaction the whole package is rolled back and ended, otherwise
                            ' the row is recorded and the next one is tried.
                            If _inTransaction Then
                                _transactionFailed = True
                                _transaction.Rollback()
                            End If
                            Dim dbException As DBExceptionService
                            dbException = BuildException(e, dbCommand, "ExecuteBatchCommand")
                            exceptions.Add(dbException)
                            Dim br As DataRow = FailedRecords.Rows.Add(dataRow.ItemArray)
                            br.RowError = e.Message
                            dbException = Nothing
                            If _inTransaction Then Return False
                        End Try
                    Next
                    ' A command outside the transaction owns the connection it opened, so that
                    ' connection is closed once its rows are done. The shared package connection
                    ' stays open for the commands that follow.
                    If Not useTransaction Then
                        If _command.Connection.State = ConnectionState.Open Then
                            _command.Connection.Close()
                        End If
                    End If
                Next
                ' Reaching here with _transactionFailed still False means every command ran, and
                ' the Finally block will commit.
                If Not _transactionFailed Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As System.Exception
                ' An error that escapes the loop, such as a later command's connection failing to
                ' open, fails the package, so the Finally block does not commit what earlier
                ' commands wrote.
                _transactionFailed = True
                ' Throw with no operand rethrows the original exception with its stack trace
                ' intact.
                Throw
            Finally
                ' Finally runs on every Return above as well. The commit happens only when nothing
                ' failed and the package connection is still open, and the connection is then
                ' closed in every case where it is open.
                If Not _transactionFailed AndAlso connection.State = ConnectionState.Open Then _transaction.Commit()
                If connection.State = ConnectionState.Open Then connection.Close()
            End Try

        End Function
        ''' <summary>
        ''' Runs one select command into a named table of dataSet and always closes the connection
        ''' afterwards. Failures are added to exceptions and reported as False.
        ''' </summary>
        Public Function GeterateDataTable(ByVal DBcommand As DBSelectCommand, ByVal dataSet As DataSet, ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As Boolean
            Try
                Dim totalRecords As Integer
                Dim tableName As String
                ' tableName and totalRecords are passed in and then read after the call, so the
                ' target table and the record cap come from the select command definition.
                _command = BuildSelectCommand(DBcommand, tableName, totalRecords, exceptions)
                If _command Is Nothing Then
                    Dim dbException As DBExceptionService
                    dbException = BuildRuleException(RuleException.EMPTY_RULE, "Failed to generate the SQL command", "SqlServerService Class", DBcommand, "SqlServerService:GeterateDataTable")
                    exceptions.Add(dbException)
                    dbException = Nothing
                    Return False
                End If
                ' Because the connection is already open, Fill leaves it open, so the output
                ' parameters can still be read afterwards before the explicit close.
                _command.Connection.Open()
                Dim dataAdapter As New SqlDataAdapter
                dataAdapter.SelectCommand = _command

                'Check if the table has already been created in the dataset
                If Not dataSet.Tables.Contains(tableName) Then
                    dataSet.Tables.Add(New DataTable(tableName))
                End If
                ' BeginLoadData turns off notifications, index upkeep and constraint checks while
                ' rows load, and EndLoadData turns them back on and checks the constraints.
                dataSet.Tables(tableName).BeginLoadData()
                ' When FillSchema is requested, the table takes the source's columns and key
                ' before the rows are loaded.
                If DBcommand.FillSchema Then dataAdapter.FillSchema(dataSet, SchemaType.Source, tableName)
                Dim actualRecords As Integer
                ' Fill's startRecord is zero-based. Example: totalRecords = 10 loads records
                ' at indexes 0 through 9. Zero or less loads every record.
                If totalRecords > 0 Then
                    actualRecords = dataAdapter.Fill(dataSet, 0, totalRecords, tableName)
                Else
                    actualRecords = dataAdapter.Fill(dataSet, tableName)
                End If
                dataSet.Tables(tableName).EndLoadData()
                ' Output and InputOutput values are copied back to the caller's DBParameter
                ' objects by name. Any error while copying is ignored, and the method still
                ' returns True.
                Try
                    For Each param As DBParameter In DBcommand.Parameters
                        If param.ParameterDirection = ParameterDirection.Output OrElse param.ParameterDirection = ParameterDirection.InputOutput Then
                            param.ParameterValue = _command.Parameters(param.ParameterName).Value
                        End If
                    Next
                Catch
                End Try
                _command.Connection.Close()
                Return True
            Catch sql As SqlException
                Dim dbException As DBExceptionService
                dbException = BuildSqlException(sql, DBcommand, "SqlServerService:GenerateDataTable")
                exceptions.Add(dbException)
                dbException = Nothing
                Return False
            Catch ex As System.Exception
                Dim dbException As DBExceptionService
                dbException = BuildException(ex, DBcommand, "SqlServerService:GenerateDataTable")
                exceptions.Add(dbException)
                dbException = Nothing
                Return False
            Finally
                ' Closes the connection on every path and clears _command, so the shared member
                ' does not keep this command for the next call.
                If _command IsNot Nothing Then
                    If _command.Connection.State = ConnectionState.Open Then
                        _command.Connection.Close()
                    End If
                    _command = Nothing
                End If
            End Try
        End Function
        ''' <summary>
        ''' Works like GeterateDataTable, except that the first call's connection is kept open in
        ''' GlobalConnection and reused by later calls. When requested, one transaction in
        ''' _transaction is shared across those calls. This method neither commits that transaction
        ''' nor closes the connection.
        ''' </summary>
        Public Function GeterateLocalDataTable(ByVal DBcommand As DBSelectCommand, ByVal dataSet As DataSet, ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As Boolean
            Try
                Dim totalRecords As Integer
                Dim tableName As String
                _command = BuildSelectCommand(DBcommand, tableName, totalRecords, exceptions)
                If _command Is Nothing Then
                    Dim dbException As DBExceptionService
                    dbException = BuildRuleException(RuleException.EMPTY_RULE, "Failed to generate the SQL command", "SqlServerService Class", DBcommand, "SqlServerService:GeterateDataTable")
                    exceptions.Add(dbException)
                    dbException = Nothing
                    Return False
                End If
                Dim lUseTransaction As Boolean = DBcommand.UseTransaction
                ' First call: the connection BuildSelectCommand created is opened, and a
                ' transaction is begun on it if the command asks for one. That connection then
                ' becomes GlobalConnection.
                If GlobalConnection Is Nothing Then
                    _command.Connection.Open()
                    If lUseTransaction Then
                        _transaction = _command.Connection.BeginTransaction(Me.IsolationLevel)
                    End If
                    ' When no transaction was started and none exists in _transaction, this
                    ' assigns Nothing, and the command runs outside any transaction.
                    _command.Transaction = _transaction
                    _inTransaction = True
                    GlobalConnection = New SqlConnection
                    GlobalConnection = _command.Connection
                Else

                    ' Later calls replace the freshly built connection with the one already open,
                    ' so every call reads through a single session.
                    _command.Connection = GlobalConnection
                    If lUseTransaction Then
                        ' Only one transaction is begun per shared connection. Each later
                        ' transactional call joins the one already stored in _transaction.
                        If _transaction Is Nothing Then
                            _transaction = _command.Connection.BeginTransaction(Me.IsolationLevel)
                        End If
                        _command.Transaction = _transaction
                        _inTransaction = True
                    End If

                End If
                ' Fill finds the connection already open and leaves it open, so the connection
                ' stays available for the next call.
                Dim dataAdapter As New SqlDataAdapter
                dataAdapter.SelectCommand = _command

                'Check if the table has already been created in the dataset
                If Not dataSet.Tables.Contains(tableName) Then
                    dataSet.Tables.Add(New DataTable(tableName))
                End If
                dataSet.Tables(tableName).BeginLoadData()
                If DBcommand.FillSchema Then dataAdapter.FillSchema(dataSet, SchemaType.Source, tableName)
                Dim actualRecords As Integer
                ' Zero or less loads every record, and a positive totalRecords caps the load at
                ' that many records from index 0.
                If totalRecords > 0 Then
                    actualRecords = dataAdapter.Fill(dataSet, 0, totalRecords, tableName)
                Else
                    actualRecords = dataAdapter.Fill(dataSet, tableName)
                End If
                dataSet.Tables(tableName).EndLoadData()
                Try
                    ' Output values are copied back by name the same way as in GeterateDataTable,
                    ' and errors while copying are likewise ignored.
                    For Each param As DBParameter In DBcommand.Parameters
                        If param.ParameterDirection = ParameterDirection.Output OrElse param.ParameterDirection = ParameterDirection.InputOutput Then
                            param.ParameterValue = _command.Parameters(param.ParameterName).Value
                        End If
                    Next
                Catch
                End Try
                ' The method returns without closing the connection, so GlobalConnection stays
                ' open for the next call.
                Return True
            Catch sql As SqlException
                Dim dbException As DBExceptionService
                dbException = BuildSqlException(sql, DBcommand, "SqlServerService:GenerateDataTable")
                exceptions.Add(dbException)
                dbException = Nothing
                Return False
            Catch ex As System.Exception
                Dim dbException As DBExceptionService
                dbException = BuildException(ex, DBcommand, "SqlServerService:GenerateDataTable")
                exceptions.Add(dbException)
                dbException = Nothing
                Return False
            Finally
                ' Only the _command reference is cleared here. The connection and transaction it
                ' used remain held in GlobalConnection and _transaction.
                If Not _command Is Nothing Then
                    _command = Nothing

                End If
            End Try
        End Function
    End Class
End Namespace

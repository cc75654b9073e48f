' Copies rows from source queries into destination tables over ODBC, and loads query results into
' DataSet tables. ExecuteDTSPackage opens one connection and transaction from the package's first
' command. It then reads each command's source rows through DataService, validates them against
' field rules, and inserts or updates them in the destination table, collecting rejected rows in
' each command's FailedRecords. It commits in Finally only while _transactionFailed stays False.
' ExecuteReader returns an open reader whose closing also closes the connection; GeterateDataTable
' closes its connection, while GeterateLocalDataTable keeps the connection and any transaction in
' GlobalConnection and _transaction for later calls. Every method replaces the class-level
' _command, so a command built by one call holds only until the next call starts.
Imports System.Text
Imports System.Data.Odbc
Imports Microsoft.Win32

Imports RalvoRix.Common
Imports RalvoRix.Exception
Imports RalvoRix.Parameter
Imports RalvoRix.Enum.EnumerationService

Namespace Data
    Partial Friend Class OdbcService

#Region "Class Public Members"

#End Region

#Region "DTS Functions"
        ''' <summary>
        ''' Returns True when no transactional failure was recorded and False otherwise. Rows
        ''' rejected outside a transaction leave the result unchanged and appear only in each
        ''' command's FailedRecords, so callers must check those tables as well as the exceptions
        ''' collection. Validation and per-row SQL errors are added to exceptions instead of thrown;
        ''' failures that escape the per-row handlers are rethrown after the package is marked
        ''' failed.
        ''' </summary>
        Public Function ExecuteDTSPackage(ByVal package As DBTransferPackage, ByVal exceptions As ExceptionCollection) As Boolean
            Dim connection As OdbcConnection = Nothing
            ' Holds the current command's UseTransaction; after the row loop it decides whether
            ' that command's own connection gets closed.
            Dim transactionFlag As Boolean = False

            ' Shared by the validation, insert and update loops; each loop reassigns both names
            ' from the current mapping before use.
            Dim SourceFieldName, DestinationFieldName As String
            SourceFieldName = Nothing
            DestinationFieldName = Nothing
            ' The three builders are replaced with fresh instances for every row before any SQL
            ' text is assembled.
            Dim sqlBuilder As New StringBuilder
            Dim builder As New StringBuilder
            Dim paramBuilder As New StringBuilder
            Dim param As OdbcParameter = Nothing

            Try
                'Building the first command of the DTS package, for the first command the source and the destination table are in the same connection string
                ' with this conditional OR the DTS package might contain multiple commands with different connection strings but the same destination table 
                ' then a new connection must be opened and closed for each command 

                Dim dtsCommand As DBTransferCommand = package.Commands(0)
                ' Only the first command's connection is kept: it becomes the shared connection
                ' and transaction used by every later command whose UseTransaction is True.
                _command = BuildDTSCommand(dtsCommand, exceptions)
                If (_command Is Nothing) Then
                    Dim ex As DBExceptionService = Me.BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the first command object", "OdbcService Class", dtsCommand, "OdbcService:ExecuteActionPackage")
                    exceptions.Add(ex)
                    ex = Nothing
                    Return False
                Else
                    connection = _command.Connection
                    ' If the open fails, the method returns False with _transactionFailed set, so
                    ' Finally neither commits nor, since the connection is not open, closes
                    ' anything.
                    Try : connection.Open()
                    Catch ex As OdbcException
                        Me._transactionFailed = True
                        Dim dbException As DBExceptionService = Me.BuildOdbcException(ex, dtsCommand, "OdbcService:ExecuteDTSPackage")
                        exceptions.Add(dbException)
                        dbException = Nothing
                        Return False
                    Catch ex As System.Exception
                        Me._transactionFailed = True
                        Dim dbException As DBExceptionService = Me.BuildException(ex, dtsCommand, "OdbcService:ExecuteDTSPackage")
                        exceptions.Add(dbException)
                        dbException = Nothing
                        Return False
                    End Try
                    ' BEGIN a new transaction
                    _transaction = connection.BeginTransaction(IsolationLevel)
                    ' The built command object is discarded; package.Commands(0) is rebuilt inside
                    ' the loop like every other command, so the first command's rows are processed
                    ' there too.
                    _command = Nothing
                    Me._transactionFailed = False

                    ' Replaced on each pass of the loop, so every command reads its source through
                    ' a new DataService instance.
                    Dim sourceService As New DataService

                    ' Commands run in package order, the first one included; anything that ends
                    ' the package stops this loop, and later commands are skipped.
                    For Each command As DBTransferCommand In package.Commands
                        transactionFlag = command.UseTransaction
                        sourceService = Nothing
                        Dim sourceData As DataSet = Nothing
                        sourceService = New DataService
                        ' Source rows are fetched with the command's own SourceCommand through
                        ' DataService; this class's connection and transaction are not passed to
                        ' it.
                        sourceData = sourceService.ExecuteSelectCommand(command.SourceCommand, exceptions)
                        ' A missing DataSet counts as a failure only when exceptions is non-empty.
                        ' The loop then stops and skips the remaining commands, and the result
                        ' depends on whether _transactionFailed was already set.
                        If ((sourceData Is Nothing) AndAlso (exceptions.Count > 0)) Then
                            Dim ex As DBExceptionService = Me.BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the data for the source command", "OdbcService Class", command, "OdbcService:ExecuteDTSCommand")
                            exceptions.Add(ex)
                            ex = Nothing
                            Exit For
                        End If
                        _command = BuildDTSCommand(command, exceptions)
                        ' On a build failure the shared transaction is rolled back once, because
                        ' the flag check avoids a second Rollback on a finished transaction, and
                        ' the package is marked failed.
                        If (_command Is Nothing) Then
                            Dim ex As DBExceptionService = Me.BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the DTS command", "OdbcService Class", command, "OdbcService:ExecuteDTSCommand")
                            exceptions.Add(ex)
                            ex = Nothing
                            If Not Me._transactionFailed Then Me._transaction.Rollback()
                            Me._transactionFailed = True
                            Exit For
                        Else
                            ' Transactional commands are pointed at the shared connection opened
                            ' from the first command; others open the connection BuildDTSCommand
                            ' gave them and close it after their rows.
                            If (command.UseTransaction) Then
                                _command.Connection = connection
                            Else
                                _command.Connection().Open()
                            End If

                            ' _inTransaction tells the row handlers below whether a failure must
                            ' roll back and end the whole package, or only reject the current row.
                            If transactionFlag Then
                                _command.Transaction = _transaction
                                _inTransaction = True
                            Else
                                _inTransaction = False
                            End If
                            FailedRecords = Nothing
                            ' Only XML sources may name one of several tables; a missing or empty
                            ' SourceTable falls back to the first table, as every other provider
                            ' does.
                            If (command.SourceCommand.ProviderType = [Enum].EnumerationService.ProviderEnum.XML) Then
                                If ((Not command.SourceTable Is Nothing) AndAlso (command.SourceTable <> String.Empty)) Then
                                    sourceTable = sourceData.Tables(command.SourceTable)
                                Else
                                    sourceTable = sourceData.Tables(0)
                                End If
                            Else
                                ' currently only XML provides several tables
                                sourceTable = sourceData.Tables(0)
                            End If
                            ' Clone copies the source table's columns and constraints but no rows,
                            ' so rejected rows can be copied in with their values. Naming the
                            ' clone after the command and attaching it lets the caller find each
                            ' command's rejects.
                            FailedRecords = sourceTable.Clone()
                            FailedRecords.TableName = command.Name
                            command.FailedRecords = FailedRecords
                            ' Each row is validated first and then inserted or updated; any
                            ' exception thrown for the row is handled by the Catch blocks at the
                            ' end of this Try.
                            For Each row As DataRow In sourceTable.Rows
                                Try
                                    Dim validationFlag As Boolean = True
                                    ' Rules are applied mapping by mapping until one fails. A
                                    ' DefaultValue rule writes rule.Value into a null source
                                    ' field, so the source row itself changes and later rules and
                                    ' the SQL see the default. Every other rule type goes to
                                    ' ValidationService.ValidateRule with the destination name and
                                    ' the current source value.
                                    For Each mapping As DBFieldMapping In command.FieldMappings
                                        If validationFlag Then
                                            If (Not mapping.DBRules Is Nothing) AndAlso (mapping.DBRules.Count > 0) Then
                                                For Each rule As DBRule In mapping.DBRules
                                                    If validationFlag Then
                                                        SourceFieldName = mapping.SourceFieldName
                                                        DestinationFieldName = mapping.DestinationFieldName
                                                        If rule.RuleType = [Enum].EnumerationService.DBRuleEnum.DefaultValue Then
                                                            If row.IsNull(SourceFieldName) Then
                                                                row(SourceFieldName) = rule.Value
                                                            End If
                                                        Else
                                                            ' The Boolean returned here decides the row's fate;
                                                            ' False stops all further rules for this row.
                                                            validationFlag = ValidationService.ValidateRule(rule, DestinationFieldName, row.Item(SourceFieldName), exceptions)
                                                            If (Not validationFlag) Then
                                                                ' The rejected row is copied through ItemArray into
                                                                ' FailedRecords, including any defaults already
                                                                ' filled in.
                                                                Dim failedRow As DataRow = FailedRecords.Rows.Add(row.ItemArray)
                                                                Dim errorString As String = Nothing
                                                                ' errorString is reassigned on each pass, so
                                                                ' RowError ends up as the message of the last entry
                                                                ' in exceptions followed by ". ".
                                                                For Each exc As ExceptionService In exceptions
                                                                    errorString = exc.Message + ". "
                                                                Next
                                                                failedRow.RowError = errorString
                                                                ' Inside a transaction a rejected row marks the
                                                                ' package failed, which later blocks the commit in
                                                                ' Finally. No rollback happens here, and the
                                                                ' remaining rows are still written into the
                                                                ' uncommitted transaction. Outside a transaction
                                                                ' only this row is skipped. Either way, Exit For
                                                                ' leaves the rule loop.
                                                                If (Not Me._inTransaction) Then
                                                                    Exit For
                                                                Else
                                                                    Me._transactionFailed = True
                                                                    Exit For
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                Next
                                            End If
                                        Else
                                            ' Reached on the next mapping after a failure; it ends
                                            ' the mapping loop so no further rules run for this
                                            ' row.
                                            Exit For
                                        End If
                                    Next
                                    ' The mapping loop has already ended, so Continue For moves on
                                    ' to the next source row, and the rejected row gets no insert
                                    ' or update.
                                    If Not validationFlag Then
                                        validationFlag = True
                                        Continue For
                                    End If

                                    ' The same OdbcCommand is reused for every row, so the
                                    ' previous row's parameters are cleared before the new set is
                                    ' added.
                                    _command.Parameters.Clear()
                                    sqlBuilder = Nothing
                                    builder = Nothing
                                    paramBuilder = Nothing
                                    sqlBuilder = New StringBuilder
                                    builder = New StringBuilder
                                    paramBuilder = New StringBuilder

                                    ' When UpdateData is False every row is inserted; when True,
                                    ' the keys are checked first and the row is either inserted or
                                    ' updated.
                                    If Not command.UpdateData Then

                                        ' normal Insert
                                        sqlBuilder.Append("Insert Into " & command.TableName)
                                        ' Null source values are left out entirely, so the column
                                        ' list and the "?" markers hold only non-null fields, in
                                        ' mapping order. ODBC fills "?" markers by position, so
                                        ' the order parameters are added, not their "@" names,
                                        ' decides which value lands in which column.
                                        For Each mapping As DBFieldMapping In command.FieldMappings
                                            SourceFieldName = mapping.SourceFieldName
                                            DestinationFieldName = mapping.DestinationFieldName
                                            If (Not row.IsNull(SourceFieldName)) Then
                                                builder.Append(DestinationFieldName & ",")
                                                paramBuilder.Append("?,")
                                                param = New OdbcParameter("@" & DestinationFieldName, mapping.FieldDataType)
                                                param.Value = row(SourceFieldName)
                                                param.Direction = ParameterDirection.Input
                                                Select Case mapping.FieldDataType
                                                    Case DbType.String, DbType.StringFixedLength, DbType.AnsiString, DbType.AnsiStringFixedLength
                                                        ' Converting the cell to String would throw for
                                                        ' DBNull, but null fields never reach this point
                                                        ' because of the IsNull check above.
                                                        Dim _param As String = row(SourceFieldName)
                                                        ' For strings, Size is the value's length; for
                                                        ' example "Smith" gives 5. Binary values are sized
                                                        ' the same way; other types get 50.
                                                        param.Size = _param.Length
                                                    Case DbType.Binary
                                                        ' Size is left unset, so the whole value is sent.
                                                    Case Else
                                                        param.Size = 50
                                                End Select
                                                _command.Parameters.Add(param)
                                                param = Nothing
                                            End If
                                        Next
                                        ' Trims the trailing comma and wraps the list in
                                        ' parentheses. For builder "X,Y," the Remove leaves "X,Y"
                                        ' (Length 3), Insert(0, "(") gives "(X,Y", and Insert at
                                        ' Length + 1 = 4, the end of that string, gives "(X,Y)";
                                        ' the markers become "(?,?)" the same way. When every
                                        ' field is null the builder is empty and Remove(-1, 1)
                                        ' throws, so the row is caught below and recorded as
                                        ' failed.
                                        Dim fields As String = builder.Remove(builder.Length - 1, 1).ToString.Insert(0, "(").Insert(builder.Length + 1, ")")
                                        Dim values As String = paramBuilder.Remove(paramBuilder.Length - 1, 1).ToString.Insert(0, "(").Insert(paramBuilder.Length + 1, ")")

                                        ' Produces text such as "Insert Into T(X,Y) Values(?,?)".
                                        sqlBuilder.Append(fields & " Values" & values)
                                        _command.CommandText = sqlBuilder.ToString
                                        _command.ExecuteNonQuery()

                                    Else
                                        ' Update mode needs at least one key; without one, the
                                        ' method returns at the first row that passes validation,
                                        ' with the key error added to exceptions.
                                        If (command.UpdateKeys Is Nothing) OrElse (command.UpdateKeys.Count = 0) Then
                                            Dim ex As DBExceptionService = Me.BuildRuleException(ExceptionNumberType.GeneralException, "The primary key for updating the data must be provided", "OdbcService Class", command, "OdbcService:ExecuteDTSCommand")
                                            exceptions.Add(ex)
                                            ex = Nothing
                                            ' Returns False, but the Finally block still runs
                                            ' and commits what earlier rows wrote if no
                                            ' transactional row had failed.
                                            Return False
                                        Else

                                            ' A separate command on the same connection checks
                                            ' whether a destination row with this source row's key
                                            ' values already exists.
                                            Dim keySql, keys, sql As String
                                            keySql = Nothing
                                            keys = Nothing
                                            sql = Nothing
                                            Dim keyParam As OdbcParameter = Nothing
                                            Dim keyCommand As New OdbcCommand
                                            keyCommand.CommandType = CommandType.Text
                                            ' keyCommand shares _command's connection, so it reads
                                            ' through the shared connection for transactional
                                            ' commands and through the command's own connection
                                            ' otherwise.
                                            keyCommand.Connection = _command.Connection
                                            For Each key As DBUpdateKey In command.UpdateKeys
                                                ' Each key adds "K = ? and " to the condition and
                                                ' "K, " to the select list; its parameter is added
                                                ' in the same order so it lines up with its marker.
                                                keySql = keySql & key.UpdateDestinationKey & " = ? and "

                                                keys = keys & key.UpdateDestinationKey & ", "

                                                keyParam = New OdbcParameter("@" & key.UpdateDestinationKey, key.UpdateKeyDataType)
                                                keyParam.Direction = ParameterDirection.Input
                                                ' Key values are read from the source row by
                                                ' UpdateSourceKey and compared against the
                                                ' destination column named by UpdateDestinationKey.
                                                keyParam.Value = row(key.UpdateSourceKey)
                                                Select Case key.UpdateKeyDataType
                                                    Case DbType.String, DbType.StringFixedLength, DbType.AnsiString, DbType.AnsiStringFixedLength
                                                        Dim _param As String = row(key.UpdateSourceKey)
                                                        keyParam.Size = _param.Length
                                                    Case Else
                                                        keyParam.Size = 50
                                                End Select
                                                keyCommand.Parameters.Add(keyParam)
                                            Next
                                            ' With keys K1 and K2, keySql is "K1 = ? and K2 = ?
                                            ' and ". Removing its last 5 characters (" and ")
                                            ' leaves "K1 = ? and K2 = ?", and removing 2
                                            ' characters from "K1, K2, " leaves "K1, K2".
                                            Dim whereStatement As String = keySql.Remove(keySql.Length - 5, 5)
                                            Dim selectFields As String = keys.Remove(keys.Length - 2, 2)
                                            sql = "Select " & selectFields & " From " & command.TableName & " Where " & whereStatement
                                            keyCommand.CommandText = sql
                                            ' For a transactional command, the lookup is given the
                                            ' Transaction property whenever a shared transaction
                                            ' exists, so it runs alongside this package's earlier
                                            ' writes on that connection.
                                            If Not (_transaction Is Nothing) AndAlso (command.UseTransaction) Then
                                                keyCommand.Transaction = Me.Transaction
                                            End If
                                            ' SingleRow is enough because only existence matters.
                                            ' HasRows is read, then the reader is closed and
                                            ' keyCommand disposed before _command runs on the same
                                            ' connection.
                                            Dim reader As OdbcDataReader = keyCommand.ExecuteReader(CommandBehavior.SingleRow)
                                            Dim UpdateFlag As Boolean = reader.HasRows
                                            reader.Close()
                                            keyCommand.Dispose()

                                            ' When no row matches the keys, the update falls back
                                            ' to an insert built exactly like the plain insert
                                            ' branch.
                                            If Not UpdateFlag Then
                                                sqlBuilder.Append("Insert Into " & command.TableName)

                                                For Each mapping As DBFieldMapping In command.FieldMappings
                                                    SourceFieldName = mapping.SourceFieldName
                                                    DestinationFieldName = mapping.DestinationFieldName
                                                    If (Not row.IsNull(SourceFieldName)) Then
                                                        builder.Append(DestinationFieldName & ",")
                                                        paramBuilder.Append("?,")
                                                        param = New OdbcParameter("@" & DestinationFieldName, mapping.FieldDataType)
                                                        param.Value = row(SourceFieldName)
                                                        param.Direction = ParameterDirection.Input
                                                        Select Case mapping.FieldDataType
                                                            Case DbType.String, DbType.StringFixedLength, DbType.AnsiString, DbType.AnsiStringFixedLength
                                                                Dim _param As String = row(SourceFieldName)
                                                                param.Size = _param.Length
                                                            Case DbType.Binary
                                                                ' Size is left unset, so the whole value is sent.
                                                            Case Else
                                                                param.Size = 50
                                                        End Select
                                                        _command.Parameters.Add(param)
                                                        param = Nothing
                                                    End If
                                                Next
                                                ' Same trim-and-wrap as the plain insert: "X,Y,"
                                                ' becomes "(X,Y)" and "?,?," becomes "(?,?)"; an
                                                ' empty list throws and the row is recorded as
                                                ' failed.
                                                Dim insertFields As String = builder.Remove(builder.Length - 1, 1).ToString.Insert(0, "(").Insert(builder.Length + 1, ")")
                                                Dim values As String = paramBuilder.Remove(paramBuilder.Length - 1, 1).ToString.Insert(0, "(").Insert(paramBuilder.Length + 1, ")")

                                                sqlBuilder.Append(insertFields & " Values" & values)
                                                _command.CommandText = sqlBuilder.ToString
                                                _command.ExecuteNonQuery()
                                            Else

                                                ' update
                                                ' As in the SQLService class the UPdate flow contains only update
                                                ' SQL commands it has to be sure that the there is al leats one row
                                                ' to update in the DB. If all the fields have been filtered out based on 
                                                ' their value, the DB command would not have any assignment from columns to values
                                                ' giving no difference to a regular select command
                                                sqlBuilder.Append("Update " & command.TableName & " SET ")
                                                ' The SET list takes only non-null fields as "X=?".
                                                ' Their parameters come first and the key parameters
                                                ' after them, matching the marker order in "Update T
                                                ' SET X=?,Y=? Where K1 = ? and K2 = ?".
                                                For Each mapping As DBFieldMapping In command.FieldMappings
                                                    SourceFieldName = mapping.SourceFieldName
                                                    DestinationFieldName = mapping.DestinationFieldName
                                                    If (Not row.IsNull(SourceFieldName)) Then
                                                        builder.Append(DestinationFieldName & "=?,")
                                                        param = New OdbcParameter("@" & DestinationFieldName, mapping.FieldDataType)
                                                        param.Value = row(SourceFieldName)
                                                        param.Direction = ParameterDirection.Input
                                                        Select Case mapping.FieldDataType
                                                            Case DbType.String, DbType.StringFixedLength, DbType.AnsiString, DbType.AnsiStringFixedLength
                                                                Dim _param As String = row(SourceFieldName)
                                                                param.Size = _param.Length
                                                            Case DbType.Binary
                                                                ' Size is left unset, so the whole value is sent.
                                                            Case Else
                                                                param.Size = 50
                                                        End Select
                                                        _command.Parameters.Add(param)
                                                        param = Nothing
                                                    End If
                                                Next
                                                ' Drops the trailing comma. If every field was null
                                                ' the builder is empty and Remove throws, so the row
                                                ' is recorded as failed by the general Catch.
                                                Dim commandFields As String = builder.ToString.Remove(builder.Length - 1, 1)
                                                sqlBuilder.Append(commandFields)

                                                ' keySql restarts with " Where ", so trimming the
                                                ' final " and " below yields the whole condition
                                                ' clause; whereStatement is reused from the key
                                                ' lookup above.
                                                keySql = " Where "
                                                For Each key As DBUpdateKey In command.UpdateKeys
                                                    keySql = keySql & key.UpdateDestinationKey & " = ? and "
                                                    ' Key parameters are added after the SET parameters,
                                                    ' matching the Where markers that follow the SET
                                                    ' list in the text.
                                                    param = New OdbcParameter("@" & key.UpdateDestinationKey, key.UpdateKeyDataType)
                                                    param.Direction = ParameterDirection.Input
                                                    param.Value = row(key.UpdateSourceKey)
                                                    Select Case key.UpdateKeyDataType
                                                        Case DbType.String, DbType.StringFixedLength, DbType.AnsiString, DbType.AnsiStringFixedLength
                                                            Dim _param As String = row(key.UpdateSourceKey)
                                                            param.Size = _param.Length
                                                        Case Else
                                                            param.Size = 50
                                                    End Select
                                                    _command.Parameters.Add(param)
                                                Next
                                                whereStatement = keySql.Remove(keySql.Length - 5, 5)

                                                sqlBuilder.Append(whereStatement)
                                                _command.CommandText = sqlBuilder.ToString
                                                _command.ExecuteNonQuery()

                                            End If

                                        End If

                                    End If
                                Catch ex As OdbcException
                                    ' Rollback undoes every row this package wrote in the shared
                                    ' transaction, including rows from earlier commands.
                                    ' _transactionFailed then blocks the commit in Finally, and
                                    ' the package ends once this row is recorded. Outside a
                                    ' transaction, rows already written stay in place and the
                                    ' next row is tried.
                                    If Me._inTransaction Then
                                        Me._transactionFailed = True
                                        Me._transaction.Rollback()
                                    End If
                                    ' The failed row is copied into FailedRecords with the
                                    ' driver's message as its RowError.
                                    Dim dbException As DBExceptionService = Me.BuildOdbcException(ex, command, "OdbcService:ExecuteBatchCommand")
                                    exceptions.Add(dbException)
                                    Dim failedRow As DataRow = FailedRecords.Rows.Add(row.ItemArray)
                                    failedRow.RowError = ex.Message
                                    dbException = Nothing
                                    If Me._inTransaction Then Return False
                                Catch ex As System.Exception
                                    ' Errors that are not OdbcException, such as a failed string
                                    ' conversion or the empty-list Remove above, follow the same
                                    ' transaction rules as ODBC errors.
                                    If Me._inTransaction Then
                                        Me._transactionFailed = True
                                        Me._transaction.Rollback()
                                    End If
                                    Dim dbException As DBExceptionService = Me.BuildException(ex, command, "ExecuteBatchCommand")
                                    exceptions.Add(dbException)
                                    Dim failedRow As DataRow = FailedRecords.Rows.Add(row.ItemArray)
                                    failedRow.RowError = ex.Message
                                    dbException = Nothing
                                    If Me._inTransaction Then Return False
                                End Try
                            Next
                            ' Only a non-transactional command's own connection is closed here;
                            ' the shared connection stays open for the next command and for the
                            ' commit in Finally.
                            If (Not transactionFlag) AndAlso (_command.Connection.State = ConnectionState.Open) Then _command.Connection.Close()
                        End If
                    Next
                    ' Row failures outside a transaction never set _transactionFailed, so a
                    ' package can return True while rows are listed in FailedRecords.
                    If (Not Me._transactionFailed) Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Catch ex As System.Exception
                ' An error that escapes the loop, such as a later command's connection failing to
                ' open, fails the package, so the Finally block does not commit what earlier
                ' commands wrote.
                _transactionFailed = True
                Throw
            Finally
                ' The commit needs a shared connection, no recorded failure, and a connection that
                ' is still open; the connection is then closed whenever it is still open, whatever
                ' the outcome.
                If (Not connection Is Nothing) AndAlso (Not Me._transactionFailed) AndAlso (connection.State = ConnectionState.Open) Then
                    _transaction.Commit()
                End If
                If (Not connection Is Nothing) AndAlso (connection.State = ConnectionState.Open) Then
                    connection.Close()
                End If
            End Try
        End Function
#End Region

#Region "OleDB Functions"
        ''' <summary>
        ''' Builds and runs a reader command and returns the open reader, or Nothing with the error
        ''' added to exceptions. CommandBehavior.CloseConnection makes the reader's Close also close
        ''' the connection, so the caller owns both.
        ''' </summary>
        Public Function ExecuteReader(ByVal DBcommand As DBSelectCommand, ByVal exceptions As ExceptionCollection) As OdbcDataReader

            Try
                _command = BuildReaderCommand(DBcommand, exceptions)
                If _command Is Nothing Then
                    Dim ex As DBExceptionService = Me.BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the SQL command", "SqlServerService Class", DBcommand, "OdbcService:ExecuteReader")
                    exceptions.Add(ex)
                    ex = Nothing
                    Return Nothing
                Else
                    ' The connection is opened before ExecuteReader runs; if anything after this
                    ' throws, the Catch blocks below close it.
                    _command.Connection.Open()
                    Dim reader As OdbcDataReader = _command.ExecuteReader(CommandBehavior.CloseConnection)
                    Try
                        ' Output and InputOutput values are copied back to the caller's
                        ' DBParameter objects by name; any error in this copy is ignored and the
                        ' reader is still returned.
                        For Each param As DBParameter In DBcommand.Parameters
                            If (param.ParameterDirection = ParameterDirection.Output) OrElse (param.ParameterDirection = ParameterDirection.InputOutput) Then
                                param.ParameterValue = _command.Parameters(param.ParameterName).Value
                            End If
                        Next
                    Catch
                    End Try
                    ' The reader is returned open; the caller must close it to release the
                    ' connection.
                    Return reader
                End If
            Catch oe As OdbcException
                Dim ex As DBExceptionService = Me.BuildOdbcException(oe, DBcommand, "OdbcService:ExecuteReader")
                exceptions.Add(ex)
                ex = Nothing
                ' No reader exists to close the connection on this path, so it is closed here if
                ' it was already opened.
                If Not _command Is Nothing AndAlso _command.Connection.State = ConnectionState.Open Then _command.Connection.Close()
                Return Nothing
            Catch e As System.Exception
                Dim ex As DBExceptionService = Me.BuildException(e, DBcommand, "OdbcService:ExecuteReader")
                exceptions.Add(ex)
                ex = Nothing
                If Not _command Is Nothing AndAlso _command.Connection.State = ConnectionState.Open Then _command.Connection.Close()
                Return Nothing
            Finally
            End Try

        End Function

        ''' <summary>
        ''' Receives a DBSelectCommand object and generates a datatable and store it in the dataset parameter. 
        ''' </summary>
        ''' <param name="DBcommand">
        '''  Building block of the class that represents a DBCommand a query and any parameters that are to be used when 
        '''  querying
        ''' </param>
        ''' <param name="dataSet">
        ''' Data set where it will be the table created
        ''' </param>
        ''' <returns>
        '''  Method contains a Return code. True for successful operation
        ''' </returns>
        ''' <remarks>
        ''' </remarks>
        Public Function GeterateDataTable(ByVal DBcommand As DBSelectCommand, ByVal dataSet As DataSet, ByVal exceptions As ExceptionCollection) As Boolean
            ' data adapter which provides a link between a dataset and the data source.
            Dim adapter As OdbcDataAdapter
            ' number of rows successfully retreived from the data source adapter
            ' number to start retreiving records from (when look for more records than MAx set)
            ' Sql string command which will be run on the datasource
            Dim returnValue, startRecord As Integer
            Dim sqlString As String
            Try
                returnValue = 0
                startRecord = 0
                sqlString = Nothing
                ' BuildSelectCommand supplies the command together with sqlString and startRecord.
                ' sqlString starts as Nothing and is read afterwards as the table name, and
                ' startRecord controls the Fill below.
                _command = BuildSelectCommand(DBcommand, sqlString, startRecord, exceptions)
                If _command Is Nothing Then
                    Dim ex As DBExceptionService = Me.BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the SQL command", "SqlServerService Class", DBcommand, "OdbcService:GeterateDataTable")
                    exceptions.Add(ex)
                    ex = Nothing
                    Return False
                Else
                    'opens Db connection
                    _command.Connection.Open()
                    ' The adapter gets an already-open command; Fill leaves an open connection
                    ' open, which is why the explicit Close below is needed.
                    adapter = New OdbcDataAdapter
                    adapter.SelectCommand = _command
                    ' Sets the Name of the Table to add to the collection of tables
                    ' This name is also added in Command
                    If Not dataSet.Tables.Contains(sqlString) Then
                        ' adds DataTable according name provided and command build previously
                        dataSet.Tables.Add(New DataTable(sqlString))
                    End If
                    'begins Load Data process
                    dataSet.Tables.Item(sqlString).BeginLoadData()

                    ' Checks if startRecord contains valid value and use in Fill as
                    ' begin point to gather records from data source
                    If startRecord > 0 Then
                        ' In this Fill overload the second argument is the start index and the
                        ' third the maximum count, so startRecord caps the rows read from the
                        ' beginning: startRecord = 100 loads at most the first 100 rows into the
                        ' named table.
                        returnValue = adapter.Fill(dataSet, 0, startRecord, sqlString)
                    Else
                        ' fills value from the begining 
                        returnValue = adapter.Fill(dataSet, sqlString)
                    End If

                    'Ends Load Data process
                    dataSet.Tables.Item(sqlString).EndLoadData()


                    ' Fills Schema if the param FillSchema is TRUE
                    ' Retreives original columns names from the data source, gathering in the DataSet
                    If DBcommand.FillSchema Then
                        ' FillSchema runs after the data has loaded and adds the source's schema
                        ' information, such as key columns, to the table Fill already populated.
                        adapter.FillSchema(dataSet, SchemaType.Source, sqlString)
                    End If

                    ' Get the return values from the PASP stored procedure
                    Try
                        ' Output values are read back only when parameters exist; errors in this
                        ' copy are ignored and do not change the True result.
                        If DBcommand.Parameters.Count > 0 Then
                            For Each param As DBParameter In DBcommand.Parameters
                                If (param.ParameterDirection = ParameterDirection.Output) OrElse (param.ParameterDirection = ParameterDirection.InputOutput) Then
                                    param.ParameterValue = _command.Parameters(param.ParameterName).Value
                                End If
                            Next
                        End If
                    Catch
                    End Try

                    ' Closes the connection on success; Finally repeats the check so the
                    ' connection is also closed after an exception.
                    _command.Connection.Close()
                    Return True
                End If
            Catch exp As OdbcException
                Dim ex As DBExceptionService = Me.BuildOdbcException(exp, DBcommand, "OdbcService:GenerateDataTable")
                exceptions.Add(ex)
                ex = Nothing
                Return False
            Catch e As System.Exception
                Dim ex As DBExceptionService = Me.BuildException(e, DBcommand, "OdbcService:GenerateDataTable")
                exceptions.Add(ex)
                ex = Nothing
                Return False
            Finally
                ' Finally also clears _command, so after this method the shared field no longer
                ' holds the select command.
                If Not _command Is Nothing Then
                    If _command.Connection.State = ConnectionState.Open Then _command.Connection.Close()
                    _command = Nothing
                    adapter = Nothing
                End If
            End Try
        End Function

        ''' <summary>
        ''' Fills a table the same way as GeterateDataTable, but leaves the connection open and
        ''' stores it in GlobalConnection, so later calls on this instance share it along with any
        ''' transaction begun here.
        ''' </summary>
        Public Function GeterateLocalDataTable(ByVal DBcommand As DBSelectCommand, ByVal dataSet As DataSet, ByVal exceptions As ExceptionCollection) As Boolean
            ' data adapter which provides a link between a dataset and the data source.
            Dim adapter As OdbcDataAdapter
            ' number of rows successfully retreived from the data source adapter
            ' number to start retreiving records from (when look for more records than MAx set)
            ' Sql string command which will be run on the datasource
            Dim returnValue, startRecord As Integer
            Dim sqlString As String
            Try
                returnValue = 0
                startRecord = 0
                sqlString = Nothing
                _command = BuildSelectCommand(DBcommand, sqlString, startRecord, exceptions)
                If _command Is Nothing Then
                    Dim ex As DBExceptionService = Me.BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the SQL command", "SqlServerService Class", DBcommand, "OdbcService:GeterateDataTable")
                    exceptions.Add(ex)
                    ex = Nothing
                    Return False
                Else
                    ' transactionFlag decides whether a transaction is begun, or joined, on the
                    ' shared connection.
                    Dim transactionFlag As Boolean
                    transactionFlag = DBcommand.UseTransaction
                    'opens Db connection
                    If GlobalConnection Is Nothing Then
                        ' The first call opens the built command's connection and makes it
                        ' GlobalConnection; later calls move their command onto GlobalConnection
                        ' instead of opening another connection.
                        _command.Connection.Open()
                        If (transactionFlag) Then
                            ' A transaction is begun only when the command asks for one;
                            ' _command.Transaction is assigned in both cases, taking whatever
                            ' _transaction currently holds.
                            _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                        End If

                        _command.Transaction = _transaction
                        _inTransaction = True
                        ' The new OdbcConnection is replaced on the next line, so GlobalConnection
                        ' ends up referencing the command's opened connection.
                        GlobalConnection = New OdbcConnection
                        GlobalConnection = _command.Connection
                    Else
                        _command.Connection = GlobalConnection
                        If (transactionFlag) Then
                            ' An existing transaction is reused, so every later transactional call
                            ' on the shared connection joins the first transaction begun.
                            If _transaction Is Nothing Then
                                _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                            End If

                            _command.Transaction = _transaction
                            _inTransaction = True
                        End If
                    End If


                    adapter = New OdbcDataAdapter
                    adapter.SelectCommand = _command
                    ' Sets the Name of the Table to add to the collection of tables
                    ' This name is also added in Command
                    If Not dataSet.Tables.Contains(sqlString) Then
                        ' adds DataTable according name provided and command build previously
                        dataSet.Tables.Add(New DataTable(sqlString))
                    End If
                    'begins Load Data process
                    dataSet.Tables.Item(sqlString).BeginLoadData()

                    ' Checks if startRecord contains valid value and use in Fill as
                    ' begin point to gather records from data source
                    If startRecord > 0 Then
                        ' Same Fill overload as in GeterateDataTable: startRecord is the maximum
                        ' row count, not a start position.
                        returnValue = adapter.Fill(dataSet, 0, startRecord, sqlString)
                    Else
                        ' fills value from the begining 
                        returnValue = adapter.Fill(dataSet, sqlString)
                    End If

                    'Ends Load Data process
                    dataSet.Tables.Item(sqlString).EndLoadData()


                    ' Fills Schema if the param FillSchema is TRUE
                    ' Retreives original columns names from the data source, gathering in the DataSet
                    If DBcommand.FillSchema Then
                        adapter.FillSchema(dataSet, SchemaType.Source, sqlString)
                    End If

                    ' Get the return values from the PASP stored procedure
                    Try
                        If DBcommand.Parameters.Count > 0 Then
                            For Each param As DBParameter In DBcommand.Parameters
                                If (param.ParameterDirection = ParameterDirection.Output) OrElse (param.ParameterDirection = ParameterDirection.InputOutput) Then
                                    param.ParameterValue = _command.Parameters(param.ParameterName).Value
                                End If
                            Next
                        End If
                    Catch
                    End Try

                    ' Returns without closing anything: the connection and any transaction stay
                    ' open for the next call on this instance.
                    Return True
                End If
            Catch exp As OdbcException
                Dim ex As DBExceptionService = Me.BuildOdbcException(exp, DBcommand, "OdbcService:GenerateDataTable")
                exceptions.Add(ex)
                ex = Nothing
                Return False
            Catch e As System.Exception
                Dim ex As DBExceptionService = Me.BuildException(e, DBcommand, "OdbcService:GenerateDataTable")
                exceptions.Add(ex)
                ex = Nothing
                Return False
            Finally
                ' Only _command and the adapter are cleared; the connection remains referenced by
                ' GlobalConnection.
                If Not _command Is Nothing Then
                    _command = Nothing
                    adapter = Nothing
                End If
            End Try
        End Function

#End Region

    End Class
End Namespace

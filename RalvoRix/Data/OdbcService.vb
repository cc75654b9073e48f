' Copies rows from a source query into a destination table over ODBC, after checking each row
' against per-field rules, and inserts or updates each row. ExecuteLocalDTSCommand loads the
' source data through DataService and gets a prepared command from BuildDTSCommand. It then builds
' and runs one parameterised statement per source row on that command. Connection, transaction and
' the reused command live in instance fields, so a connection one call leaves open in a
' transaction is picked up through GlobalConnection by the next call on the same instance. Rows
' that fail a rule or a database call are copied, with their error text, into FailedRecords, which
' is also handed back on the transfer command. Nothing in this method commits or rolls back; the
' transaction state is left for the caller through InTransaction, Transaction and
' TrasactionFailed.
Imports RalvoRix.[Enum].EnumerationService
Imports RalvoRix.Exception
Imports RalvoRix.Common
Imports RalvoRix.Definition
Imports RalvoRix.Utilities
Imports System.Data.Odbc
Imports System.Text

Namespace Data
    Partial Friend Class OdbcService

        ''' <summary>
        ''' Transaction begun on the shared connection; once set, later calls reuse it instead of
        ''' starting a new one, as long as GlobalConnection is set.
        ''' </summary>
        Private _transaction As OdbcTransaction
        ''' <summary>
        ''' When True the connection is kept open after a call, and any failing row ends the call at
        ''' once instead of being skipped.
        ''' </summary>
        Private _inTransaction As Boolean
        ''' <summary>
        ''' Set True when a call ends early inside a transaction or hits an error outside the row
        ''' loop; set back to False when a call finishes its row loop while in a transaction.
        ''' </summary>
        Private _transactionFailed As Boolean
        ''' <summary>
        ''' Command reused for every row; its parameters and text are replaced per row, and the
        ''' Finally block clears it only when no transaction is active.
        ''' </summary>
        Private _command As OdbcCommand = Nothing

        ''' <summary>
        ''' Connection shared across calls; when it is set, a call attaches its command to it
        ''' without opening it, so it must still be open from the earlier call.
        ''' </summary>
        Public GlobalConnection As OdbcConnection
        ''' <summary>
        ''' Table picked from the source dataset; its rows drive the transfer loop.
        ''' </summary>
        Private sourceTable As DataTable = Nothing
        ''' <summary>
        ''' Holds copies of rejected rows with RowError set; rebuilt as an empty clone of the source
        ''' table on each call.
        ''' </summary>
        Public FailedRecords As DataTable = Nothing
        ''' <summary>
        ''' Isolation level passed to BeginTransaction whenever this class starts a transaction.
        ''' </summary>
        Public IsolationLevel As System.Data.IsolationLevel

        Public Property Command() As OdbcCommand
            Get
                Return _command
            End Get
            Set(ByVal Value As OdbcCommand)
                _command = Value
            End Set
        End Property

        Public Property Transaction() As OdbcTransaction
            Get
                Return _transaction
            End Get
            Set(ByVal Value As OdbcTransaction)
                _transaction = Value
            End Set
        End Property

        ''' <summary>
        ''' Callers can read this after a call to tell whether the connection and transaction were
        ''' left open for them.
        ''' </summary>
        Public Property InTransaction() As Boolean
            Get
                Return _inTransaction
            End Get
            Set(ByVal Value As Boolean)
                _inTransaction = Value
            End Set
        End Property

        ''' <summary>
        ''' Exposes _transactionFailed, which is True after a call that ended early inside a
        ''' transaction or failed outside the row loop.
        ''' </summary>
        Public Property TrasactionFailed() As Boolean
            Get
                Return _transactionFailed
            End Get
            Set(ByVal Value As Boolean)
                _transactionFailed = Value
            End Set
        End Property

#Region "Execute Local DTS"

        ''' <summary>
        ''' Returns True when the row loop completes, even if some rows were rejected outside a
        ''' transaction. Returns False when setup fails, update keys are missing, an error escapes
        ''' the row loop, or a row fails while in a transaction. Errors are appended to exceptions,
        ''' which is read and added to throughout, so it must be an existing collection.
        ''' </summary>
        Public Function ExecuteLocalDTSCommand(ByVal DBcommand As DBTransferCommand, ByVal exceptions As ExceptionCollection) As Boolean

            ' Read once here; it decides whether a transaction is started or reused below, and the
            ' update path checks the command's flag again before enlisting its lookup.
            Dim useTransaction As Boolean = DBcommand.UseTransaction

            ' Used to build the source labels passed to the exception builders.
            Const Source As String = "OdbcService"

            Dim currentColumn As String = Nothing
            Dim currentField As String = Nothing
            ' Builders for the statement text, the column list and the placeholder list; they are
            ' recreated for each row so text from one row never carries into the next.
            Dim insertsql As StringBuilder = New StringBuilder
            Dim selectsql As StringBuilder = New StringBuilder
            Dim strsql As StringBuilder = New StringBuilder
            Dim odbcParam As OdbcParameter = Nothing

            Try


                'Get the source data
                Dim source_dataset As DataSet = Nothing
                ' Source rows come from a separate DataService query, not from the ODBC connection
                ' used for writing.
                Dim ds As DataService = New DataService()
                source_dataset = ds.ExecuteSelectCommand(DBcommand.SourceCommand, exceptions)

                ' Stops only when no dataset came back and the select recorded errors; the added
                ' rule exception puts those errors in the context of this transfer.
                If source_dataset Is Nothing AndAlso exceptions.Count > 0 Then

                    'Handle exceptions
                    Dim ex As Exception.DBExceptionService
                    ex = BuildRuleException( _
                            ExceptionNumberType.GeneralException, _
                            "Failed to generate the data for the source command", _
                            Source & " Class", _
                            DBcommand, _
                            Source & ":" & "ExecuteDTSCommand")

                    exceptions.Add(ex)
                    ex = Nothing

                    Return False

                End If

                'Build command
                _command = BuildDTSCommand(DBcommand, exceptions)

                ' BuildDTSCommand has to return a command that already has a connection, since
                ' that connection is opened or replaced below; Nothing ends the call.
                If _command Is Nothing Then

                    'Handle exceptions
                    Dim ex As Exception.DBExceptionService
                    ex = BuildRuleException( _
                            ExceptionNumberType.GeneralException, _
                            "Failed to generate the DTS command", _
                            Source & " Class", _
                            DBcommand, _
                            Source & ":" & "ExecuteDTSCommand")

                    exceptions.Add(ex)
                    ex = Nothing

                    Return False

                End If

                ' First call on this instance: the command's own connection is opened. Later calls
                ' reuse GlobalConnection, which an earlier call left open.
                If GlobalConnection Is Nothing Then
                    'Open the connections
                    _command.Connection.Open()
                    ' A transaction is started only when requested; otherwise _transaction stays
                    ' as it was and may be Nothing.
                    If useTransaction Then
                        _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                    End If
                    _command.Transaction = _transaction
                    ' In this branch the flag is set even without a transaction, so the connection
                    ' stays open for later calls and a failing row ends this call.
                    _inTransaction = True

                    GlobalConnection = New OdbcConnection
                    ' The command's connection becomes the shared one, so the next call takes the
                    ' Else branch.
                    GlobalConnection = _command.Connection
                Else
                    ' The connection is not opened here; the earlier call kept it open because
                    ' _inTransaction was True.
                    _command.Connection = GlobalConnection
                    If useTransaction Then
                        ' An existing transaction is reused, so several calls can write inside one
                        ' transaction.
                        If _transaction Is Nothing Then
                            _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                        End If
                        _command.Transaction = _transaction
                        _inTransaction = True
                    End If
                End If

                ' Reset first, so if choosing the table fails, FailedRecords is Nothing instead of
                ' still holding the previous call's rows.
                FailedRecords = Nothing

                ' For XML sources a non-empty SourceTable name selects a table by name; any other
                ' provider, or an XML source with no name, uses the first table.
                If DBcommand.SourceCommand.ProviderType = ProviderEnum.XML Then
                    If DBcommand.SourceTable IsNot Nothing AndAlso DBcommand.SourceTable <> String.Empty Then
                        sourceTable = source_dataset.Tables(DBcommand.SourceTable)
                    Else
                        sourceTable = source_dataset.Tables(0)
                    End If
                Else
                    sourceTable = source_dataset.Tables(0)
                End If

                'Copy the structure of the source table to the FailedRecords
                'If a row fails a validation then this row 
                'will contain the error message.
                FailedRecords = sourceTable.Clone
                ' The clone has the same columns but no rows. It is named after the transfer
                ' command and the same object is set on DBcommand, so rows added later also show
                ' up there.
                FailedRecords.TableName = DBcommand.Name
                'Add to the Failed records collection
                DBcommand.FailedRecords = FailedRecords

                ' Each source row is validated, then written by its own statement; failures are
                ' caught inside the loop, so outside a transaction the next row still runs.
                For Each row As DataRow In sourceTable.Rows

                    Try

                        'Validate all rules
                        Dim result As Boolean = True
                        ' result carries the outcome across both loops; once a rule fails, the
                        ' remaining rules and fields of this row are skipped.
                        For Each field As DBFieldMapping In DBcommand.FieldMappings

                            If Not result Then
                                Exit For
                            End If

                            If field.DBRules IsNot Nothing AndAlso field.DBRules.Count > 0 Then
                                For Each rule As DBRule In field.DBRules

                                    If Not result Then
                                        Exit For
                                    End If

                                    currentField = field.SourceFieldName
                                    currentColumn = field.DestinationFieldName

                                    ' A DefaultValue rule is not a check. It writes rule.Value
                                    ' into the source row when the field is null, so later rules
                                    ' and the written statement see the filled value. Rules run in
                                    ' mapping order, so a default only affects rules that come
                                    ' after it.
                                    If rule.RuleType = DBRuleEnum.DefaultValue Then
                                        If row.IsNull(currentField) Then
                                            row.Item(currentField) = rule.Value
                                        End If
                                    Else
                                        ' ValidateRule receives the destination column name and
                                        ' the source value; it may add entries to exceptions,
                                        ' which are read next for the row's error text.
                                        result = ValidationService.ValidateRule(rule, currentColumn, row(currentField), exceptions)
                                        If Not result Then

                                            'Copy the failed row to the FailedRecords table
                                            Dim failedRow As DataRow = FailedRecords.Rows.Add( _
                                                        row.ItemArray)
                                            ' The loop overwrites errormessage on each entry, so
                                            ' RowError ends up with the message of the last
                                            ' exception in the collection followed by ". ".
                                            Dim errormessage As String = Nothing
                                            For Each item As ExceptionService In exceptions
                                                errormessage = item.Message & ". "
                                            Next
                                            failedRow.RowError = errormessage
                                            ' Outside a transaction only the rule loop is left;
                                            ' the field loop then stops on result and the row is
                                            ' skipped. Inside a transaction the whole call ends,
                                            ' leaving the connection and transaction open.
                                            If Not _inTransaction Then
                                                Exit For
                                            Else
                                                'If the action is to exit on first failure 
                                                _transactionFailed = True
                                                Return False
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        Next

                        ' A rejected row is not written; the loop moves on to the next source row.
                        If Not result Then
                            result = True
                            Continue For
                        End If

                        'Clear parameters in case we are using the same command over and over
                        _command.Parameters.Clear()

                        'Cleanup everything
                        insertsql = Nothing
                        selectsql = Nothing
                        strsql = Nothing
                        insertsql = New StringBuilder
                        selectsql = New StringBuilder
                        strsql = New StringBuilder

                        'Check if we are doing an Insert or Update
                        If Not DBcommand.UpdateData Then
                            'We are performing an Insert

                            insertsql.Append("Insert Into " & DBcommand.TableName)

                            ' Columns whose source value is null are left out, so each row can
                            ' produce a different column list and the destination decides those
                            ' columns' values.
                            For Each field As DBFieldMapping In DBcommand.FieldMappings
                                currentField = field.SourceFieldName
                                currentColumn = field.DestinationFieldName

                                'Go through the fields and create our SQL statement,
                                'skipping the null values

                                If row.IsNull(currentField) Then
                                    Continue For
                                End If

                                selectsql.Append(currentColumn & ",")
                                ' ODBC placeholders are positional, so the order of the ? marks
                                ' must match the order in which parameters are added below; the @
                                ' name does not bind them.
                                strsql.Append("?,")

                                odbcParam = New OdbcParameter("@" & currentColumn, field.FieldDataType)
                                odbcParam.Value = row(currentField)
                                odbcParam.Direction = ParameterDirection.Input

                                'Assign the size for string fields
                                Select Case field.FieldDataType
                                    Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
                                        ' Null values were skipped above, so this String
                                        ' conversion always sees a real value.
                                        Dim value As String = row(currentField)
                                        ' Size follows the actual string length, so an empty
                                        ' string gets size 0. Binary values are sized the same
                                        ' way; other types get a fixed 50.
                                        odbcParam.Size = value.Length
                                    Case DbType.Binary
                                        ' Size is left unset, so the whole value is sent.
                                    Case Else
                                        odbcParam.Size = 50
                                End Select

                                _command.Parameters.Add(odbcParam)
                                odbcParam = Nothing

                            Next

                            ' Remove drops the trailing comma from the builder itself, so the
                            ' later selectsql.Length is the trimmed length L. After the leading
                            ' "(" the string is L+1 long, and ")" lands at the end. Example:
                            ' "A,B," (4) trims to "A,B" (3), becomes "(A,B", then "(A,B)". If
                            ' every mapped value was null the builder is empty, Remove throws, and
                            ' the catch below records the row as failed.
                            Dim insertsqltemp As String = selectsql.Remove(selectsql.Length - 1, 1).ToString.Insert(0, "(").Insert(selectsql.Length + 1, ")")
                            Dim valuessqltemp As String = strsql.Remove(strsql.Length - 1, 1).ToString.Insert(0, "(").Insert(strsql.Length + 1, ")")

                            ' Gives text such as "Insert Into T(A,B) Values(?,?)", with no space
                            ' before the parentheses.
                            insertsql.Append(insertsqltemp & " Values" & valuessqltemp)
                            _command.CommandText = insertsql.ToString

                            ' Runs on the shared connection and, when one was assigned, inside the
                            ' transaction set on the command earlier.
                            _command.ExecuteNonQuery()
                            Continue For

                        Else
                            'We are performing an Update
                            If DBcommand.UpdateKeys Is Nothing OrElse DBcommand.UpdateKeys.Count = 0 Then

                                'Handle exceptions
                                Dim ex As Exception.DBExceptionService
                                ' Missing update keys end the whole call rather than just this
                                ' row, and any earlier rows have already been written.
                                ex = BuildRuleException( _
                                        ExceptionNumberType.GeneralException, _
                                        "The primary key for updating the data must be provided", _
                                        Source & " Class", _
                                        DBcommand, _
                                        Source & ":" & "ExecuteDTSCommand")

                                exceptions.Add(ex)
                                ex = Nothing

                                Return False
                            End If

                            Dim whereParam As String
                            Dim selectParam As String
                            Dim whereSqlTemp As String = Nothing
                            Dim selectSqlTemp As String = Nothing
                            Dim select_sql As String = Nothing
                            Dim odbcwhParam As OdbcParameter = Nothing

                            ' A separate lookup command on the same connection checks whether the
                            ' destination row exists, so the choice between Insert and Update is
                            ' made per row.
                            Dim odbcselectCommand As OdbcCommand = New OdbcCommand()
                            odbcselectCommand.CommandType = CommandType.Text
                            odbcselectCommand.Connection = _command.Connection

                            'Verify the record exists in the destination table
                            'Create a select statement and build the where
                            For Each key As DBUpdateKey In DBcommand.UpdateKeys
                                ' Each key adds "Key = ? and " to the filter and "Key, " to the
                                ' column list; key values come from the source row's
                                ' UpdateSourceKey column.
                                whereSqlTemp = whereSqlTemp & key.UpdateDestinationKey & " = ? and "
                                selectSqlTemp = selectSqlTemp & key.UpdateDestinationKey & ", "

                                'Build parameters
                                odbcwhParam = New OdbcParameter("@" & key.UpdateDestinationKey, key.UpdateKeyDataType)
                                odbcwhParam.Direction = ParameterDirection.Input
                                odbcwhParam.Value = row(key.UpdateSourceKey)

                                'Assign the size for string fields
                                Select Case key.UpdateKeyDataType
                                    Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
                                        Dim value As String = row(key.UpdateSourceKey)
                                        ' The key loops have no Binary case, so a binary key gets
                                        ' Size 50.
                                        odbcwhParam.Size = value.Length
                                    Case Else
                                        odbcwhParam.Size = 50
                                End Select

                                odbcselectCommand.Parameters.Add(odbcwhParam)

                            Next

                            ' Trims the trailing " and " (5 characters) and ", " (2). Example:
                            ' keys ID and Code give "ID = ? and Code = ? and " and "ID, Code, ",
                            ' trimmed to "ID = ? and Code = ?" and "ID, Code".
                            whereParam = whereSqlTemp.Remove(whereSqlTemp.Length - 5, 5)
                            selectParam = selectSqlTemp.Remove(selectSqlTemp.Length - 2, 2)

                            select_sql = "Select " & selectParam & " From " & DBcommand.TableName & " Where " & whereParam
                            odbcselectCommand.CommandText = select_sql

                            ' The lookup is enlisted only when a transaction exists and this
                            ' transfer asked for one. ODBC refuses to run a command on a
                            ' connection with a pending local transaction unless that transaction
                            ' is assigned to the command.
                            If Not _transaction Is Nothing AndAlso _
                                    DBcommand.UseTransaction Then

                                odbcselectCommand.Transaction = Me.Transaction

                            End If

                            Dim odbcResult As Boolean
                            ' SingleRow is enough since only existence matters; the reader is
                            ' closed before the main command runs on the same connection.
                            Dim odbcReader As OdbcDataReader = odbcselectCommand.ExecuteReader(CommandBehavior.SingleRow)
                            odbcResult = odbcReader.HasRows
                            odbcReader.Close()
                            odbcselectCommand.Dispose()


                            'If the record does not exist, let's insert one.
                            If Not odbcResult Then

                                ' No matching row, so the row is inserted exactly as in the plain
                                ' insert path, with the same null skipping and parameter sizing.
                                insertsql.Append("Insert Into " & DBcommand.TableName)

                                For Each field As DBFieldMapping In DBcommand.FieldMappings
                                    currentField = field.SourceFieldName
                                    currentColumn = field.DestinationFieldName

                                    'Go thru the fields and create our SQL statement,
                                    'skipping the null values

                                    If row.IsNull(currentField) Then
                                        Continue For
                                    End If

                                    selectsql.Append(currentColumn & ",")
                                    strsql.Append("?,")

                                    odbcParam = New OdbcParameter("@" & currentColumn, field.FieldDataType)
                                    odbcParam.Value = row(currentField)
                                    odbcParam.Direction = ParameterDirection.Input

                                    'Assign the size for string fields
                                    Select Case field.FieldDataType
                                        Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
                                            Dim value As String = row(currentField)
                                            odbcParam.Size = value.Length
                                        Case DbType.Binary
                                            ' Size is left unset, so the whole value is sent.
                                        Case Else
                                            odbcParam.Size = 50
                                    End Select

                                    _command.Parameters.Add(odbcParam)
                                    odbcParam = Nothing

                                Next

                                Dim insertsqltemp As String = selectsql.Remove(selectsql.Length - 1, 1).ToString.Insert(0, "(").Insert(selectsql.Length + 1, ")")
                                Dim valuessqltemp As String = strsql.Remove(strsql.Length - 1, 1).ToString.Insert(0, "(").Insert(strsql.Length + 1, ")")

                                insertsql.Append(insertsqltemp & " Values" & valuessqltemp)
                                _command.CommandText = insertsql.ToString

                                _command.ExecuteNonQuery()

                            Else 'We are performing an update

                                ' A matching row exists, so it is updated. Null source values are
                                ' skipped, so they leave the destination column unchanged rather
                                ' than clearing it.
                                insertsql.Append("Update " & DBcommand.TableName & " SET ")

                                For Each field As DBFieldMapping In DBcommand.FieldMappings
                                    currentField = field.SourceFieldName
                                    currentColumn = field.DestinationFieldName

                                    'Go thru the fields and create our SQL statement,
                                    'skipping the null values

                                    If row.IsNull(currentField) Then
                                        Continue For
                                    End If

                                    ' Each column adds "Col=?,". The SET parameters are added
                                    ' first and the key parameters after them, which matches the
                                    ' positional order of the ? marks in "SET ... Where ...".
                                    selectsql.Append(currentColumn & "=?,")

                                    odbcParam = New OdbcParameter("@" & currentColumn, field.FieldDataType)
                                    odbcParam.Value = row(currentField)
                                    odbcParam.Direction = ParameterDirection.Input

                                    'Assign the size for string fields
                                    Select Case field.FieldDataType
                                        Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
                                            Dim value As String = row(currentField)
                                            odbcParam.Size = value.Length
                                        Case DbType.Binary
                                            ' Size is left unset, so the whole value is sent.
                                        Case Else
                                            odbcParam.Size = 50
                                    End Select

                                    _command.Parameters.Add(odbcParam)
                                    odbcParam = Nothing

                                Next

                                ' Drops the final comma. If every mapped value was null, this
                                ' Remove throws and the catch below sends the row to
                                ' FailedRecords.
                                Dim updateSqlTemp As String = selectsql.ToString.Remove(selectsql.Length - 1, 1)

                                insertsql.Append(updateSqlTemp)


                                ' The key filter and its parameters are built again because the
                                ' lookup command was disposed and _command needs its own key
                                ' parameters. The filter starts with " Where " so it can follow
                                ' the SET list directly.
                                whereSqlTemp = " Where "
                                For Each key As DBUpdateKey In DBcommand.UpdateKeys
                                    whereSqlTemp = whereSqlTemp & key.UpdateDestinationKey & " = ? and "
                                    'Build parameters
                                    odbcParam = New OdbcParameter("@" & key.UpdateDestinationKey, key.UpdateKeyDataType)
                                    odbcParam.Direction = ParameterDirection.Input
                                    odbcParam.Value = row(key.UpdateSourceKey)


                                    'Assign the size for string fields
                                    Select Case key.UpdateKeyDataType
                                        Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
                                            Dim value As String = row(key.UpdateSourceKey)
                                            odbcParam.Size = value.Length
                                        Case Else
                                            odbcParam.Size = 50
                                    End Select

                                    _command.Parameters.Add(odbcParam)
                                Next

                                ' Trims the trailing " and ", e.g. " Where ID = ? and " becomes "
                                ' Where ID = ?".
                                whereParam = whereSqlTemp.Remove(whereSqlTemp.Length - 5, 5)

                                insertsql.Append(whereParam)

                                _command.CommandText = insertsql.ToString

                                _command.ExecuteNonQuery()

                            End If

                        End If


                    Catch oEx As Odbc.OdbcException

                        'Handle exceptions
                        Dim ex As Exception.DBExceptionService
                        ' A database error on one row is recorded, and the row is copied to
                        ' FailedRecords with the driver's message; outside a transaction the loop
                        ' goes on with the next row.
                        ex = BuildOdbcException(oEx, DBcommand, "OdbcService:ExecuteBatchCommand")
                        exceptions.Add(ex)
                        ex = Nothing

                        'Copy the failed row to the FailedRecords table
                        Dim failedRow As DataRow = FailedRecords.Rows.Add(row.ItemArray)
                        failedRow.RowError = oEx.Message
                        ' Inside a transaction one failed row ends the call; the caller sees
                        ' TrasactionFailed as True and the transaction is still open.
                        If _inTransaction Then
                            'If the action is to exit on first failure 
                            _transactionFailed = True
                            Return False
                        End If

                    Catch otherEx As System.Exception

                        'Handle exceptions
                        Dim ex As Exception.DBExceptionService
                        ' Any other error in a row, such as the Remove on an empty column list, is
                        ' handled the same way as a database error.
                        ex = BuildException(otherEx, DBcommand, "ExecuteBatchCommand")
                        exceptions.Add(ex)
                        ex = Nothing

                        'Copy the failed row to the FailedRecords table
                        Dim failedRow As DataRow = FailedRecords.Rows.Add(row.ItemArray)
                        failedRow.RowError = otherEx.Message
                        If _inTransaction Then
                            'If the action is to exit on first failure 
                            _transactionFailed = True
                            Return False
                        End If

                    End Try

                Next

                ' Outside a transaction the connection is closed now. Inside one, the connection
                ' stays open with GlobalConnection and the transaction for later calls, and the
                ' failure flag is reset because every row passed.
                If Not _inTransaction Then
                    _command.Connection.Close()
                Else
                    _transactionFailed = False
                End If

                Return True

            Catch oEx As Odbc.OdbcException

                ' Errors outside the row loop, such as opening the connection or starting the
                ' transaction, end the call here with the failure flag set.
                _transactionFailed = True

                'Handle exceptions
                Dim ex As Exception.DBExceptionService
                ex = BuildOdbcException(oEx, DBcommand, "OdbcService:ExecuteDTSCommand")
                exceptions.Add(ex)
                ex = Nothing

                Return False

            Catch otherEx As System.Exception

                ' Also catches setup errors, for example a source table that is not found, and
                ' reports them under this method's label.
                _transactionFailed = True

                'Handle exceptions
                Dim ex As Exception.DBExceptionService
                ex = BuildException(otherEx, DBcommand, "OdbcService:ExecuteDTSCommand")
                exceptions.Add(ex)
                ex = Nothing

                Return False

            Finally

                ' Runs on every exit, including the early Returns. Without a transaction, the
                ' command's connection is closed if it is still open and the command is dropped.
                ' With a transaction, both are kept for later calls.
                If Not _inTransaction Then
                    If _command IsNot Nothing Then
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

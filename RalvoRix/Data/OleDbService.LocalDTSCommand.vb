' Copies rows from a source query into a destination table over OLE DB, one row at a time.
' ExecuteLocalDTSCommand gets the source DataSet through DataService and its write command from
' BuildDTSCommand. It then opens or reuses the shared GlobalConnection and, when asked, a
' transaction. Each row first goes through its field mappings' rules, then is written as an INSERT
' or, in update mode, as an INSERT or UPDATE chosen by a key lookup. Rows that fail are copied
' into FailedRecords with their error text. The _command, _transaction, _inTransaction and
' _transactionFailed fields carry state across calls, so a caller inside a transaction keeps the
' connection open between them.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Text
Imports RalvoRix.Common
Imports RalvoRix.Enum
Imports RalvoRix.Exception
Imports RalvoRix.Enum.EnumerationService

Namespace Data
Friend Partial Class OleDbService

#Region "Class Memeber Declarations"
#End Region

#Region "Public Methods"


    '<Summary>
    'Builds and Executes DTS commands
    '</Summary>

    Public Function ExecuteLocalDTSCommand(ByVal DBcommand As DBTransferCommand, ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As Boolean
        ' Returns True when every row was either written or, outside a transaction, set aside in
        ' FailedRecords. Returns False on setup failures, on a missing update key, or on the first
        ' failing row inside a transaction. Each failure also adds an entry to exceptions.
        Dim useTransaction As Boolean = DBcommand.UseTransaction

        Dim firstRunSucceeded As Boolean
        Dim dbError As RalvoRix.Exception.DBExceptionService
        Dim exec As RalvoRix.Exception.ExceptionService
        Dim sourceFieldName As String = Nothing
        Dim destinationFieldName As String = Nothing
        Dim sqlBuilder As System.Text.StringBuilder = New System.Text.StringBuilder()
        Dim fieldNamesBuilder As System.Text.StringBuilder = New System.Text.StringBuilder()
        Dim fieldValuesBuilder As System.Text.StringBuilder = New System.Text.StringBuilder()
        Dim parameter As System.Data.OleDb.OleDbParameter = Nothing

        firstRunSucceeded = True

        Try

            Dim sourceService As DataService
            Dim records As DataSet = Nothing
            sourceService = New DataService()
            ' The source is read through a separate DataService, not through this command's
            ' connection.
            records = sourceService.ExecuteSelectCommand(DBcommand.SourceCommand, exceptions)

            ' A Nothing result stops the run only when the select has reported errors into
            ' exceptions.
            If records Is Nothing Then
                If exceptions.Count > 0 Then
                    dbError = BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the data for the source command", "OledbService Class", DBcommand, "OledbService:ExecuteDTSCommand")
                    exceptions.Add(dbError)
                    dbError = Nothing
                    Return False
                End If
            End If

            ' BuildDTSCommand supplies the command whose own connection is opened below when no
            ' shared connection exists yet.
            _command = BuildDTSCommand(DBcommand, exceptions)

            If _command Is Nothing Then
                dbError = BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the DTS command", "OledbService Class", DBcommand, "OledbService:ExecuteDTSCommand")
                exceptions.Add(dbError)
                dbError = Nothing
                Return False
            End If

            ' The first call opens the command's connection and publishes it as GlobalConnection,
            ' so later calls on this instance run on the same connection and transaction.
            If Me.GlobalConnection Is Nothing Then
                _command.Connection.Open()
                If (useTransaction) Then
                    _transaction = _command.Connection.BeginTransaction(Me.IsolationLevel)
                End If
                _command.Transaction = _transaction
                ' _inTransaction becomes True on this path even when useTransaction is False, so
                ' the Finally block leaves the connection open and the first failing row ends the
                ' run.
                _inTransaction = True
                Dim con As OleDbConnection = New OleDbConnection
                con = _command.Connection
                Me.GlobalConnection = con

            Else
                ' A shared connection is used as it is, without being opened here.
                _command.Connection = Me.GlobalConnection

                If (useTransaction) Then
                    ' A transaction already pending on this instance is joined, so a second one is
                    ' not started on the same connection.
                    If (_transaction Is Nothing) Then
                        _transaction = _command.Connection.BeginTransaction(Me.IsolationLevel)
                    End If

                    _command.Transaction = _transaction
                    _inTransaction = True

                End If
            End If

            Me.FailedRecords = Nothing
            ' Only XML sources may name a table within the DataSet; every other provider reads the
            ' first table. sourceTable is a class field, not a local.
            If (DBcommand.SourceCommand.ProviderType = EnumerationService.ProviderEnum.XML) Then
                If (Not DBcommand.SourceTable Is Nothing _
                AndAlso DBcommand.SourceTable <> String.Empty) Then
                    sourceTable = records.Tables(DBcommand.SourceTable)
                Else
                    sourceTable = records.Tables(0)
                End If
            Else
                sourceTable = records.Tables(0)
            End If

            ' Clone copies the columns but no rows, so failed rows can be added from row.ItemArray
            ' and keep the source layout. The same table is handed back on DBcommand so the caller
            ' can read the failures.
            Me.FailedRecords = sourceTable.Clone()
            Me.FailedRecords.TableName = DBcommand.Name
            DBcommand.FailedRecords = Me.FailedRecords

            For Each row As DataRow In sourceTable.Rows

                Try

                    ' Reset per row so that one bad row does not block the next.
                    firstRunSucceeded = True

                    For Each fm As DBFieldMapping In DBcommand.FieldMappings

                        ' Ends the mapping loop once a rule in an earlier mapping has failed.
                        If (Not firstRunSucceeded) Then Exit For

                        If Not fm.DBRules Is Nothing AndAlso fm.DBRules.Count > 0 Then
                            For Each rule As DBRule In fm.DBRules

                                If (Not firstRunSucceeded) Then Exit For

                                sourceFieldName = fm.SourceFieldName
                                destinationFieldName = fm.DestinationFieldName

                                ' DefaultValue rules write into the source row itself, so the
                                ' filled value is what later rules, the INSERT/UPDATE and any
                                ' FailedRecords copy see.
                                If (rule.RuleType = EnumerationService.DBRuleEnum.DefaultValue) Then

                                    If (row.IsNull(sourceFieldName)) Then
                                        row(sourceFieldName) = rule.Value
                                    End If

                                Else

                                    ' Other rule types are checked against the row's source value
                                    ' together with the destination field name.
                                    firstRunSucceeded = ValidationService.ValidateRule(rule, destinationFieldName, row(sourceFieldName), exceptions)

                                    If Not firstRunSucceeded Then
                                        ' The failed row is copied with its values as they stand
                                        ' after any default-value rules.
                                        Dim dr As DataRow = Me.FailedRecords.Rows.Add(row.ItemArray)
                                        Dim errorString As String = Nothing
                                        ' Each pass replaces errorString, so RowError holds the
                                        ' last message in the collection, the one ValidateRule has
                                        ' just added for this row.
                                        For Each exec In exceptions
                                            errorString = exec.Message & ". "
                                        Next
                                        dr.RowError = errorString
                                        ' Inside a transaction one invalid row fails the whole
                                        ' call; outside it, the row is recorded and the loop moves
                                        ' on.
                                        If (_inTransaction) Then

                                            _transactionFailed = True
                                            Return False

                                        End If

                                        ' Leaves the rule loop; the check at the top of the
                                        ' mapping loop then ends that loop too, and the row is
                                        ' skipped below.
                                        Exit For
                                    End If

                                End If
                            Next
                        End If

                    Next

                    If (firstRunSucceeded) Then

                        ' Parameters and builders are rebuilt for each row. OLE DB binds ? markers
                        ' by position, not by the @ names, so parameters must be added in the same
                        ' order as their markers appear in the text.
                        _command.Parameters.Clear()
                        sqlBuilder = Nothing
                        fieldNamesBuilder = Nothing
                        fieldValuesBuilder = Nothing

                        sqlBuilder = New System.Text.StringBuilder()
                        fieldNamesBuilder = New System.Text.StringBuilder()
                        fieldValuesBuilder = New System.Text.StringBuilder()

                        If DBcommand.UpdateData = False Then
                            sqlBuilder.Append("Insert Into " & DBcommand.TableName)
                            For Each fm As DBFieldMapping In DBcommand.FieldMappings
                                sourceFieldName = fm.SourceFieldName
                                destinationFieldName = fm.DestinationFieldName
                                ' Null source values are left out of the column list, so the
                                ' statement does not set that column.
                                If (Not row.IsNull(sourceFieldName)) Then
                                    fieldNamesBuilder.Append(destinationFieldName & ",")
                                    fieldValuesBuilder.Append("?,")
                                    parameter = New OleDbParameter("@" & destinationFieldName, fm.FieldDataType)
                                    parameter.Value = row(sourceFieldName)
                                    parameter.Direction = ParameterDirection.Input

                                    Select Case fm.FieldDataType

                                        Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength

                                            Dim sizeTemp As String
                                            ' String sizes come from the current value, so "abc"
                                            ' gives Size 3. Other non-binary types get a fixed
                                            ' Size of 50.
                                            sizeTemp = row(sourceFieldName)
                                            parameter.Size = sizeTemp.Length

                                        Case DbType.Binary

                                            ' Size is left unset, so the whole value is sent.

                                        Case Else

                                            parameter.Size = 50

                                    End Select

                                    _command.Parameters.Add(parameter)
                                    parameter = Nothing
                                End If
                            Next

                            Dim fieldNames As String
                            Dim fieldValues As String

                            ' Drops the trailing comma, then wraps the list in parentheses. "A,B,"
                            ' becomes "A,B" (Length 3), then "(A,B", then ")" inserted at index 4
                            ' gives "(A,B)". If every mapped value in the row was null, the
                            ' builder is empty, Remove throws, and the per-row Catch records the
                            ' row as failed.
                            fieldNames = fieldNamesBuilder.Remove(fieldNamesBuilder.Length - 1, 1).ToString().Insert(0, "(").Insert(fieldNamesBuilder.Length + 1, ")")
                            fieldValues = fieldValuesBuilder.Remove(fieldValuesBuilder.Length - 1, 1).ToString().Insert(0, "(").Insert(fieldValuesBuilder.Length + 1, ")")

                            sqlBuilder.Append(fieldNames & " Values" & fieldValues)

                            _command.CommandText = sqlBuilder.ToString()
                            ' Runs on _command, which carries the transaction assigned during
                            ' setup when there is one.
                            _command.ExecuteNonQuery()

                        Else

                            ' This check runs at the first row that passes its rules and ends the
                            ' whole call, so later rows are never read.
                            If DBcommand.UpdateKeys Is Nothing OrElse DBcommand.UpdateKeys.Count = 0 Then
                                dbError = BuildRuleException(ExceptionNumberType.GeneralException, "The primary key for updating the data must be provided", "OledbService Class", DBcommand, "OledbService:ExecuteDTSCommand")
                                exceptions.Add(dbError)
                                dbError = Nothing
                                Return False
                            End If


                            Dim whereString As String = Nothing
                            Dim selectString As String = Nothing
                            Dim selectQuery As String = Nothing
                            Dim selectCommand As OleDbCommand = Nothing
                            Dim oparams As OleDbParameter = Nothing
                            Dim RecordExist As Boolean
                            Dim dataReader As OleDb.OleDbDataReader
                            ' A separate select on the same connection tests whether a row with
                            ' these key values already exists.
                            selectCommand = New OleDbCommand()
                            selectCommand.CommandType = CommandType.Text
                            selectCommand.Connection = _command.Connection

                            For Each item As DBUpdateKey In DBcommand.UpdateKeys

                                ' Keys are joined with AND: for keys Id and Code the text becomes
                                ' "Id = ? and Code = ? and ", and the select list becomes "Id,
                                ' Code, ".
                                whereString = whereString & item.UpdateDestinationKey & " = ? and "
                                selectString = selectString & item.UpdateDestinationKey & ", "

                                oparams = New OleDbParameter("@" & item.UpdateDestinationKey, item.UpdateKeyDataType)
                                oparams.Direction = ParameterDirection.Input
                                oparams.Value = row(item.UpdateSourceKey)

                                Select Case item.UpdateKeyDataType

                                    Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength

                                        Dim sizeTemp As String
                                        sizeTemp = row(item.UpdateSourceKey)
                                        oparams.Size = sizeTemp.Length

                                    Case Else

                                        oparams.Size = 50

                                End Select


                                selectCommand.Parameters.Add(oparams)

                            Next

                            ' Trims the five-character " and " and the two-character ", ". With no
                            ' keys these calls would throw, which the UpdateKeys check above
                            ' prevents.
                            whereString = whereString.Remove(whereString.Length - 5, 5)
                            selectString = selectString.Remove(selectString.Length - 2, 2)

                            selectQuery = "Select " & selectString & " From " & DBcommand.TableName & " Where " & whereString

                            selectCommand.CommandText = selectQuery
                            ' OLE DB rejects a command on a connection with a pending local
                            ' transaction unless the command is enlisted in it, so the existence
                            ' check joins it too.
                            If (_transaction IsNot Nothing AndAlso DBcommand.UseTransaction = True) Then
                                selectCommand.Transaction = Transaction
                            End If
                            ' SingleRow with HasRows only answers whether a match exists. The
                            ' reader is closed at once because the connection is needed for the
                            ' write that follows.
                            dataReader = selectCommand.ExecuteReader(CommandBehavior.SingleRow)
                            RecordExist = dataReader.HasRows
                            dataReader.Close()
                            selectCommand.Dispose()

                            ' No match, so the row is inserted just as in insert-only mode.
                            If RecordExist = False Then

                                sqlBuilder.Append("Insert Into " & DBcommand.TableName)
                                For Each fm As DBFieldMapping In DBcommand.FieldMappings
                                    sourceFieldName = fm.SourceFieldName
                                    destinationFieldName = fm.DestinationFieldName
                                    If (Not row.IsNull(sourceFieldName)) Then
                                        fieldNamesBuilder.Append(destinationFieldName & ",")
                                        fieldValuesBuilder.Append("?,")
                                        parameter = New OleDbParameter("@" & destinationFieldName, fm.FieldDataType)
                                        parameter.Value = row(sourceFieldName)
                                        parameter.Direction = ParameterDirection.Input

                                        Select Case fm.FieldDataType

                                            Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength

                                                Dim sizeTemp As String
                                                sizeTemp = row(sourceFieldName)
                                                parameter.Size = sizeTemp.Length

                                            Case DbType.Binary

                                                ' Size is left unset, so the whole value is sent.

                                            Case Else

                                                parameter.Size = 50

                                        End Select

                                        _command.Parameters.Add(parameter)
                                        parameter = Nothing
                                    End If
                                Next

                                Dim fieldNames As String
                                Dim fieldValues As String

                                fieldNames = fieldNamesBuilder.Remove(fieldNamesBuilder.Length - 1, 1).ToString().Insert(0, "(").Insert(fieldNamesBuilder.Length + 1, ")")
                                fieldValues = fieldValuesBuilder.Remove(fieldValuesBuilder.Length - 1, 1).ToString().Insert(0, "(").Insert(fieldValuesBuilder.Length + 1, ")")

                                sqlBuilder.Append(fieldNames & " Values" & fieldValues)
                                _command.CommandText = sqlBuilder.ToString()
                                _command.ExecuteNonQuery()

                            Else

                                ' Match found, so the mapped columns are updated, again skipping
                                ' null source values.
                                sqlBuilder.Append("Update " & DBcommand.TableName & " SET ")
                                For Each fm As DBFieldMapping In DBcommand.FieldMappings
                                    sourceFieldName = fm.SourceFieldName
                                    destinationFieldName = fm.DestinationFieldName
                                    If (Not row.IsNull(sourceFieldName)) Then

                                        fieldNamesBuilder.Append(destinationFieldName & "=?,")

                                        parameter = New OleDbParameter("@" & destinationFieldName, fm.FieldDataType)
                                        parameter.Value = row(sourceFieldName)
                                        parameter.Direction = ParameterDirection.Input

                                        Select Case fm.FieldDataType
                                            Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength

                                                Dim sizeTemp As String
                                                sizeTemp = row(sourceFieldName)
                                                parameter.Size = sizeTemp.Length

                                            Case DbType.Binary

                                                ' Size is left unset, so the whole value is sent.

                                            Case Else

                                                parameter.Size = 50

                                        End Select

                                        _command.Parameters.Add(parameter)
                                        parameter = Nothing

                                    End If

                                Next

                                Dim fieldNames As String

                                ' Only the trailing comma is removed; the SET list takes no
                                ' parentheses.
                                fieldNames = fieldNamesBuilder.ToString.Remove(fieldNamesBuilder.Length - 1, 1)

                                sqlBuilder.Append(fieldNames)
                                whereString = " Where "
                                ' Key parameters are added after the SET parameters because their
                                ' ? markers come last in the statement.
                                For Each item As DBUpdateKey In DBcommand.UpdateKeys

                                    whereString = whereString & item.UpdateDestinationKey & " = ? and "

                                    parameter = New OleDbParameter("@" & item.UpdateDestinationKey, item.UpdateKeyDataType)
                                    parameter.Direction = ParameterDirection.Input
                                    parameter.Value = row(item.UpdateSourceKey)

                                    Select Case item.UpdateKeyDataType

                                        Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength

                                            Dim sizeTemp As String
                                            sizeTemp = row(item.UpdateSourceKey)
                                            parameter.Size = sizeTemp.Length

                                        Case Else

                                            parameter.Size = 50

                                    End Select

                                    _command.Parameters.Add(parameter)

                                Next

                                whereString = whereString.Remove(whereString.Length - 5, 5)

                                sqlBuilder.Append(whereString)

                                _command.CommandText = sqlBuilder.ToString()
                                _command.ExecuteNonQuery()

                            End If

                        End If

                    Else
                        ' Rows that failed a rule outside a transaction are skipped, and the flag
                        ' is reset for the next row.
                        firstRunSucceeded = True

                        Continue For

                    End If

                Catch oleDbex As OleDbException

                    ' A database error on one row is logged and the row copied to FailedRecords;
                    ' outside a transaction the loop carries on.
                    dbError = BuildOleDbException(oleDbex, DBcommand, "OleDbService:ExecuteBatchCommand")
                    exceptions.Add(dbError)
                    dbError = Nothing

                    Dim dr As DataRow = Me.FailedRecords.Rows.Add(row.ItemArray)
                    dr.RowError = oleDbex.Message

                    If (_inTransaction) Then

                        _transactionFailed = True
                        Return False

                    End If

                Catch generalEx As System.Exception

                    ' Any other per-row error, such as a column name missing from the source row,
                    ' takes the same path.
                    dbError = BuildException(generalEx, DBcommand, "ExecuteBatchCommand")
                    exceptions.Add(dbError)
                    dbError = Nothing

                    Dim dr As DataRow = Me.FailedRecords.Rows.Add(row.ItemArray)
                    dr.RowError = generalEx.Message

                    If (_inTransaction) Then

                        _transactionFailed = True
                        Return False

                    End If

                End Try

            Next

            ' Outside a transaction the connection is closed here. Inside one it stays open and
            ' _transactionFailed is cleared to show that the batch completed.
            If (_inTransaction = False) Then

                _command.Connection.Close()

            Else
                _transactionFailed = False
            End If

            Return True

        Catch oleDbex As OleDbException

            ' Errors outside the row loop mark the transaction as failed and end the call.
            _transactionFailed = True
            dbError = BuildOleDbException(oleDbex, DBcommand, "OleDbService:ExecuteDTSCommand")
            exceptions.Add(dbError)
            dbError = Nothing
            Return False

        Catch generalEx As System.Exception

            _transactionFailed = True
            dbError = BuildException(generalEx, DBcommand, "OleDbService:ExecuteDTSCommand")
            exceptions.Add(dbError)
            dbError = Nothing
            Return False

        Finally

            ' Runs on every exit, including the early returns. Outside a transaction it closes the
            ' connection and drops _command; inside one both are kept for the next call.
            If _inTransaction = False AndAlso _command IsNot Nothing Then
                If _command.Connection.State = ConnectionState.Open Then
                    _command.Connection.Close()
                End If
                _command = Nothing
            End If

        End Try

    End Function

#End Region

#Region "Properties"

#End Region


End Class
End Namespace

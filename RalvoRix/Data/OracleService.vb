' Copies the rows produced by a source select command into an Oracle table, inserting or updating
' one row at a time. ExecuteLocalDTSCommand fetches the source DataSet through DataService and
' builds the target command with BuildDTSCommand. It then checks each row against the field
' mappings' rules and issues a parameterised INSERT or UPDATE for that row. Connection and
' transaction state live in class fields: a first call opens the connection and stores it in
' GlobalConnection, and later calls on the same instance reuse that connection and any open
' transaction. Rows that fail validation or execution are copied into FailedRecords with a row
' error, and errors are added to the caller's exception collection, with the method returning
' False.
Imports RalvoRix.Data
Imports System.Text
Imports RalvoRix.Enum.EnumerationService

#Region "Exported class functions"
Namespace Data
Partial Class OracleService

#Region "Class Members"

    ''' <summary>
    ''' Shared across calls: once started, later calls that ask for a transaction attach their
    ''' commands to this same transaction instead of beginning a new one.
    ''' </summary>
    Private _transaction As System.Data.OracleClient.OracleTransaction
    ''' <summary>
    ''' Set True as soon as the first call opens the connection, even when that command did not ask
    ''' for a transaction. While True, the connection is left open after the call, and the first
    ''' failing row aborts the whole call.
    ''' </summary>
    Private _inTransaction As Boolean
    ''' <summary>
    ''' Set True when a row fails while a transaction is open, or when the call fails outside the
    ''' row loop. It is reset to False only after every row of a transactional call has been
    ''' processed.
    ''' </summary>
    Private _transactionFailed As Boolean
    Private _command As System.Data.OracleClient.OracleCommand = Nothing

    Public Property Command() As System.Data.OracleClient.OracleCommand
        Get
            Return _command
        End Get
        Set(ByVal Value As System.Data.OracleClient.OracleCommand)
            _command = Value
        End Set
    End Property

    Public Property Transaction() As System.Data.OracleClient.OracleTransaction
        Get
            Return _transaction
        End Get
        Set(ByVal Value As System.Data.OracleClient.OracleTransaction)
            _transaction = Value
        End Set
    End Property

    Public Property InTransaction() As Boolean
        Get
            Return _inTransaction
        End Get
        Set(ByVal Value As Boolean)
            _inTransaction = Value
        End Set
    End Property

    Public Property TrasactionFailed() As Boolean
        Get
            Return _transactionFailed
        End Get
        Set(ByVal Value As Boolean)
            _transactionFailed = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds the connection opened by the first call, so later calls reuse it rather than the
    ''' connection that BuildDTSCommand put on their command.
    ''' </summary>
    Public GlobalConnection As System.Data.OracleClient.OracleConnection

    ''' <summary>
    ''' The source table chosen for the current call; it is kept in a field, so it is overwritten by
    ''' each call.
    ''' </summary>
    Private sourceTable As DataTable = Nothing

    ''' <summary>
    ''' Same schema as the source table with no rows; it receives a copy of each rejected row with
    ''' its RowError text. It is also handed to the DBTransferCommand.
    ''' </summary>
    Public FailedRecords As DataTable = Nothing
    ''' <summary>
    ''' Isolation level passed to BeginTransaction whenever this class starts a transaction.
    ''' </summary>
    Public IsolationLevel As IsolationLevel


#End Region

#Region "Exported Class Functions."

#Region "ExecuteLocalDTSCommand: Function"
    '''<summary>
    '''Execute a local DTS command.
    '''</summary>
    '''<remarks>
    '''This function will execute a local DTS command.
    '''This function will call other class functions to perform the execute process of DTs command.
    '''Developer should call this function to perform the DTS process to execute the Local DTS command.
    '''</remarks>
    Public Function ExecuteLocalDTSCommand(ByVal DBcommand As DBTransferCommand, ByVal exceptions As Exception.ExceptionCollection) As Boolean

        ' Returns True once every source row has been visited, even when some rows were rejected
        ' outside a transaction; those rows are only visible in FailedRecords. Returns False on
        ' the first failure inside a transaction, and on setup failures.
        Dim UseTransaction As Boolean = DBcommand.UseTransaction
        Dim DestinationField As String = Nothing
        Dim SourceField As String = Nothing
        Dim insertion As New StringBuilder
        Dim fields As New StringBuilder
        Dim values As New StringBuilder
        Dim parameter As System.Data.OracleClient.OracleParameter = Nothing

        Try
            Dim UpdateValues As DataSet = Nothing
            Dim DataSvc As New DataService
            ' Source data is read through the separate DataService, not through this class's
            ' Oracle connection, so the source can be another provider, such as XML.
            UpdateValues = DataSvc.ExecuteSelectCommand(DBcommand.SourceCommand, exceptions)
            ' A missing result counts as a failure here only when the select also reported
            ' exceptions.
            If UpdateValues Is Nothing Then
                If exceptions.Count > 0 Then
                    Dim ex As Exception.DBExceptionService = Me.BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the data for the source command", "OracleService Class", DBcommand, "OracleService:ExecuteDTSCommand")
                    exceptions.Add(ex) : ex = Nothing
                    Return False
                End If
            End If

            ' The returned command must already carry a connection, because the branch below opens
            ' that connection directly when no GlobalConnection exists.
            _command = Me.BuildDTSCommand(DBcommand, exceptions)
            If _command Is Nothing Then
                Dim ex As Exception.DBExceptionService = Me.BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the DTS command", "OracleService Class", DBcommand, "OracleService:ExecuteDTSCommand")
                exceptions.Add(ex) : ex = Nothing
                Return False
            End If

            ' On the first call the command's own connection is opened and becomes
            ' GlobalConnection. From then on every later call swaps in the stored connection, so
            ' all commands on this instance run over one session.
            If GlobalConnection Is Nothing Then
                _command.Connection.Open()
                If UseTransaction Then
                    _transaction = _command.Connection.BeginTransaction(Me.IsolationLevel)
                End If
                ' Assigned whether or not a transaction was started here; when UseTransaction is
                ' False, _transaction is whatever an earlier call left, possibly Nothing.
                _command.Transaction = _transaction
                _inTransaction = True
                GlobalConnection = New System.Data.OracleClient.OracleConnection
                GlobalConnection = _command.Connection

            Else
                _command.Connection = GlobalConnection
                If UseTransaction Then
                    ' Reuses a transaction started by an earlier call, so several DTS commands can
                    ' be committed or rolled back together by the caller.
                    If _transaction Is Nothing Then
                        _transaction = _command.Connection.BeginTransaction(Me.IsolationLevel)
                    End If
                    _command.Transaction = _transaction
                    _inTransaction = True
                End If
            End If

            Me.FailedRecords = Nothing
            ' Only an XML source may name which table of the DataSet to read; every other provider
            ' always uses the first table.
            If DBcommand.SourceCommand.ProviderType = [Enum].EnumerationService.ProviderEnum.XML Then
                If DBcommand.SourceTable IsNot Nothing AndAlso DBcommand.SourceTable <> String.Empty Then
                    Me.sourceTable = UpdateValues.Tables(DBcommand.SourceTable)
                Else
                    Me.sourceTable = UpdateValues.Tables(0)
                End If
            Else
                Me.sourceTable = UpdateValues.Tables(0)
            End If

            ' Clone copies the columns but not the rows, so rejected rows can be added with the
            ' same shape as the source.
            FailedRecords = sourceTable.Clone
            FailedRecords.TableName = DBcommand.Name
            DBcommand.FailedRecords = FailedRecords

            ' Each row is handled in its own Try block. Outside a transaction a failing row is
            ' recorded and the loop moves on; inside a transaction the first failure sets
            ' _transactionFailed and returns False.
            For Each row As DataRow In sourceTable.Rows
                Dim validBusinessRules As Boolean
                Try
                    validBusinessRules = True
                    ' Each mapping's rules run in order, and the first failed rule stops all
                    ' further checks for this row.
                    For Each field As DBFieldMapping In DBcommand.FieldMappings
                        If Not validBusinessRules Then
                            Exit For
                        End If
                        If field.DBRules IsNot Nothing AndAlso field.DBRules.Count > 0 Then
                            For Each DBRule As DBRule In field.DBRules
                                If Not validBusinessRules Then Exit For
                                SourceField = field.SourceFieldName
                                DestinationField = field.DestinationFieldName
                                ' A DefaultValue rule never fails. It writes its value into the
                                ' source row when the source field is null, so the insert or
                                ' update below sends the default.
                                If DBRule.RuleType = [Enum].EnumerationService.DBRuleEnum.DefaultValue Then
                                    If row.IsNull(SourceField) Then
                                        row(SourceField) = DBRule.Value
                                    End If
                                Else
                                    ' Every other rule type is checked by ValidationService
                                    ' against the destination field name and the row's current
                                    ' source value. A DefaultValue rule earlier in the list
                                    ' therefore affects what is validated.
                                    validBusinessRules = Common.ValidationService.ValidateRule(DBRule, DestinationField, row(SourceField), exceptions)
                                    If Not validBusinessRules Then
                                        ' ItemArray copies the values, so the FailedRecords row is
                                        ' independent of the source row.
                                        Dim r As DataRow = FailedRecords.Rows.Add(row.ItemArray)
                                        Dim message As String = Nothing
                                        For Each s As Exception.ExceptionService In exceptions
                                            message = s.Message & ". "
                                        Next
                                        r.RowError = message
                                        ' Outside a transaction the rule loop is left; the field
                                        ' loop then stops at its next pass, and the row is skipped
                                        ' below.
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

                    ' Skips the insert or update for a row that failed a rule; the flag is set
                    ' True again for the next row anyway.
                    If Not validBusinessRules Then
                        validBusinessRules = True
                        Continue For
                    End If

                    ' The command object is reused for every row, so the previous row's parameters
                    ' and SQL text must be cleared first.
                    _command.Parameters.Clear()
                    insertion = Nothing
                    fields = Nothing
                    values = Nothing
                    insertion = New StringBuilder
                    fields = New StringBuilder
                    values = New StringBuilder

                    ' Plain insert mode: every row becomes an INSERT, with no check for an
                    ' existing record.
                    If Not DBcommand.UpdateData Then

                        insertion.Append("Insert Into " + DBcommand.TableName)

                        For Each field As DBFieldMapping In DBcommand.FieldMappings
                            SourceField = field.SourceFieldName
                            DestinationField = field.DestinationFieldName
                            ' Null source values are left out of both the column list and the
                            ' value list, so the column receives the table's default or NULL.
                            If row.IsNull(SourceField) Then
                                Continue For
                            Else
                                fields.Append(DestinationField + ",")
                                ' Parameter names are the destination column names prefixed with
                                ' :p, so a column CODE is bound as :pCODE.
                                values.Append(":p" + DestinationField + ",")

                                ' DateTime fields get the Oracle-specific DateTime type; other
                                ' fields pass the generic DbType straight to the parameter
                                ' constructor.
                                If field.FieldDataType = DbType.DateTime Then
                                    parameter = New System.Data.OracleClient.OracleParameter(":p" + DestinationField, System.Data.OracleClient.OracleType.DateTime)
                                Else
                                    parameter = New System.Data.OracleClient.OracleParameter(":p" + DestinationField, field.FieldDataType)
                                End If

                                parameter.Value = row(SourceField)
                                parameter.Direction = ParameterDirection.Input
                                Select Case field.FieldDataType
                                    Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
                                        ' Relies on late-bound conversion of the field value to
                                        ' String to measure its length.
                                        Dim value As String = row(SourceField)
                                        ' String and binary parameters are sized to the exact
                                        ' length of the value. Every other type gets a size of 50.
                                        parameter.Size = value.Length
                                    Case DbType.Binary
                                        ' Size is left unset, so the whole value is sent.
                                    Case Else
                                        ' Numeric, date and other non-string, non-binary types are
                                        ' given a fixed size of 50.
                                        parameter.Size = 50
                                End Select
                                _command.Parameters.Add(parameter) : parameter = Nothing

                            End If
                        Next

                        ' Removes the trailing comma and wraps the list in parentheses. For
                        ' example, "A,B," becomes "A,B" (length 3), then "(A,B", then ")" is
                        ' inserted at index 4, giving "(A,B)". If every mapped field was null, the
                        ' builder is empty, Remove throws, and the row is handled by the inner
                        ' catch as a failed row.
                        Dim FieldString As String = fields.Remove(fields.Length - 1, 1).ToString.Insert(0, "(").Insert(fields.Length + 1, ")")
                        Dim ValueString As String = values.Remove(values.Length - 1, 1).ToString.Insert(0, "(").Insert(values.Length + 1, ")")
                        ' Produces SQL such as "Insert Into T(A,B) Values(:pA,:pB)".
                        insertion.Append(FieldString + " Values" + ValueString)

                        _command.CommandText = insertion.ToString
                        _command.ExecuteNonQuery()
                    Else
                        ' Update mode needs at least one key to find the existing record; without
                        ' keys the whole call stops and returns False.
                        If DBcommand.UpdateKeys Is Nothing OrElse DBcommand.UpdateKeys.Count = 0 Then
                            Dim ex As Exception.DBExceptionService = Me.BuildRuleException(ExceptionNumberType.GeneralException, "The primary key for updating the data must be provided", "OracleService Class", DBcommand, "OracleService:ExecuteDTSCommand")
                            exceptions.Add(ex) : ex = Nothing
                            Return False
                        End If
                        Dim UpdateKeyString As String = Nothing
                        Dim UpdateKeyNameString As String = Nothing
                        Dim SearchString As String = Nothing
                        Dim keyParameter As System.Data.OracleClient.OracleParameter = Nothing
                        ' A separate command checks whether the target row already exists, so
                        ' _command's parameter list is not disturbed. It runs on the same
                        ' connection.
                        Dim validationCommand As System.Data.OracleClient.OracleCommand = New System.Data.OracleClient.OracleCommand
                        validationCommand.CommandType = CommandType.Text
                        validationCommand.Connection = _command.Connection

                        For Each keyField As DBUpdateKey In DBcommand.UpdateKeys
                            ' Builds "KEY = :pKEY and " for each key; the trailing " and " is
                            ' trimmed below.
                            UpdateKeyString += keyField.UpdateDestinationKey + " = :p" + keyField.UpdateDestinationKey + " and "
                            UpdateKeyNameString += keyField.UpdateDestinationKey + ", "
                            If keyField.UpdateKeyDataType = DbType.DateTime Then
                                keyParameter = New System.Data.OracleClient.OracleParameter(":p" + keyField.UpdateDestinationKey, System.Data.OracleClient.OracleType.DateTime)
                            Else
                                keyParameter = New System.Data.OracleClient.OracleParameter(":p" + keyField.UpdateDestinationKey, keyField.UpdateKeyDataType)
                            End If
                            keyParameter.Direction = ParameterDirection.Input
                            ' Key values are read from the source row column named by
                            ' UpdateSourceKey, but they are matched against the destination
                            ' column.
                            keyParameter.Value = row(keyField.UpdateSourceKey)
                            Select Case keyField.UpdateKeyDataType
                                Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
                                    Dim value As String = row(keyField.UpdateSourceKey)
                                    keyParameter.Size = value.Length
                                Case Else
                                    keyParameter.Size = 50
                            End Select
                            validationCommand.Parameters.Add(keyParameter)
                        Next
                        ' Trims the trailing " and " (5 characters). Keys ID and CODE give "ID =
                        ' :pID and CODE = :pCODE".
                        Dim KeyString As String = UpdateKeyString.Remove(UpdateKeyString.Length - 5, 5)
                        ' Trims the trailing ", " (2 characters), leaving "ID, CODE" for the
                        ' select list.
                        Dim KeyNameString As String = UpdateKeyNameString.Remove(UpdateKeyNameString.Length - 2, 2)
                        SearchString = "Select " + KeyNameString + " From " + DBcommand.TableName + " Where " + KeyString
                        validationCommand.CommandText = SearchString
                        ' The check must join the open transaction to run on a connection that has
                        ' one, and to see rows inserted earlier in the same transaction.
                        If Not _transaction Is Nothing Then
                            If DBcommand.UseTransaction Then
                                validationCommand.Transaction = Me.Transaction
                            End If
                        End If
                        ' Only existence matters, so at most one row is requested; the reader is
                        ' closed right away, before _command runs on the same connection.
                        Dim reader As System.Data.OracleClient.OracleDataReader = validationCommand.ExecuteReader(CommandBehavior.SingleRow)
                        Dim recordExist As Boolean = reader.HasRows
                        reader.Close()
                        validationCommand.Dispose()

                        ' Update mode falls back to an INSERT, built the same way as in insert
                        ' mode, when no record matches the keys.
                        If Not recordExist Then
                            insertion.Append("Insert Into " + DBcommand.TableName)

                            For Each field As DBFieldMapping In DBcommand.FieldMappings
                                SourceField = field.SourceFieldName
                                DestinationField = field.DestinationFieldName
                                If row.IsNull(SourceField) Then
                                    Continue For
                                Else
                                    fields.Append(DestinationField + ",")
                                    values.Append(":p" + DestinationField + ",")

                                    If field.FieldDataType = DbType.DateTime Then
                                        parameter = New System.Data.OracleClient.OracleParameter(":p" + DestinationField, System.Data.OracleClient.OracleType.DateTime)
                                    Else
                                        parameter = New System.Data.OracleClient.OracleParameter(":p" + DestinationField, field.FieldDataType)
                                    End If
                                    parameter.Value = row(SourceField)
                                    parameter.Direction = ParameterDirection.Input
                                    Select Case field.FieldDataType
                                        Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
                                            Dim value As String = row(SourceField)
                                            parameter.Size = value.Length
                                        Case DbType.Binary
                                            ' Size is left unset, so the whole value is sent.
                                        Case Else
                                            parameter.Size = 50
                                    End Select
                                    _command.Parameters.Add(parameter)
                                    parameter = Nothing
                                End If
                            Next
                            Dim FieldString As String = fields.Remove(fields.Length - 1, 1).ToString.Insert(0, "(").Insert(fields.Length + 1, ")")
                            Dim ValueString As String = values.Remove(values.Length - 1, 1).ToString.Insert(0, "(").Insert(values.Length + 1, ")")
                            insertion.Append(FieldString + " Values" + ValueString)
                            _command.CommandText = insertion.ToString
                            _command.ExecuteNonQuery()
                            ' Moves to the next row so that the UPDATE path below does not also
                            ' run for the inserted record.
                            Continue For
                        End If

                        insertion.Append("Update " + DBcommand.TableName + " SET ")

                        For Each field As DBFieldMapping In DBcommand.FieldMappings
                            SourceField = field.SourceFieldName
                            DestinationField = field.DestinationFieldName
                            Dim KeyField As Boolean = False
                            ' Key columns are matched case-insensitively and left out of the SET
                            ' list, because they are bound in the WHERE clause instead.
                            For Each s As DBUpdateKey In DBcommand.UpdateKeys
                                If s.UpdateDestinationKey.ToUpper = DestinationField.ToUpper Then
                                    KeyField = True
                                    Exit For
                                End If
                            Next
                            If Not KeyField Then
                                ' A null source value leaves that column unchanged, rather than
                                ' setting it to NULL.
                                If row.IsNull(SourceField) Then
                                    Continue For
                                Else
                                    fields.Append(DestinationField + "=:p" + DestinationField + ",")
                                    If field.FieldDataType = DbType.DateTime Then
                                        parameter = New System.Data.OracleClient.OracleParameter(":p" + DestinationField, System.Data.OracleClient.OracleType.DateTime)
                                    Else
                                        parameter = New System.Data.OracleClient.OracleParameter(":p" + DestinationField, field.FieldDataType)
                                    End If

                                    parameter.Value = row(SourceField)
                                    parameter.Direction = ParameterDirection.Input
                                    Select Case field.FieldDataType
                                        Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
                                            Dim value As String = row(SourceField)
                                            parameter.Size = value.Length
                                        Case DbType.Binary
                                            ' Size is left unset, so the whole value is sent.
                                        Case Else
                                            parameter.Size = 50
                                    End Select

                                    _command.Parameters.Add(parameter) : parameter = Nothing
                                End If
                            End If

                        Next
                        ' Drops the trailing comma, for example "A=:pA,B=:pB," becomes
                        ' "A=:pA,B=:pB". If no non-key field had a value, the empty builder makes
                        ' Remove throw, and the row is recorded as failed.
                        Dim SetString As String = fields.ToString.Remove(fields.Length - 1, 1)
                        insertion.Append(SetString)

                        ' The WHERE parameters are added to _command after the SET parameters, so
                        ' the key parameter names must not clash with a non-key column's name; the
                        ' key check above guarantees this.
                        UpdateKeyString = " Where "
                        For Each keyField As DBUpdateKey In DBcommand.UpdateKeys
                            UpdateKeyString = UpdateKeyString + keyField.UpdateDestinationKey + " = :p" + keyField.UpdateDestinationKey + " and "
                            If keyField.UpdateKeyDataType = DbType.DateTime Then
                                parameter = New System.Data.OracleClient.OracleParameter(":p" + keyField.UpdateDestinationKey, System.Data.OracleClient.OracleType.DateTime)
                            Else
                                parameter = New System.Data.OracleClient.OracleParameter(":p" + keyField.UpdateDestinationKey, keyField.UpdateKeyDataType)
                            End If

                            parameter.Direction = ParameterDirection.Input

                            parameter.Value = row(keyField.UpdateSourceKey)
                            Select Case keyField.UpdateKeyDataType
                                Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
                                    Dim value As String = row(keyField.UpdateSourceKey)
                                    parameter.Size = value.Length
                                Case Else
                                    parameter.Size = 50
                            End Select
                            _command.Parameters.Add(parameter)
                        Next
                        ' Reuses KeyString with the same 5-character trim, giving SQL such as
                        ' "Update T SET A=:pA Where ID = :pID".
                        KeyString = UpdateKeyString.Remove(UpdateKeyString.Length - 5, 5)
                        insertion.Append(KeyString)
                        _command.CommandText = insertion.ToString
                        _command.ExecuteNonQuery()
                    End If

                Catch ex As System.Data.OracleClient.OracleException
                    ' An Oracle error on one row is recorded against that row. Outside a
                    ' transaction the loop continues with the next row.
                    Dim s As RalvoRix.Exception.DBExceptionService = Me.BuildOracleException(ex, DBcommand, "OracleService:ExecuteBatchCommand")
                    exceptions.Add(s) : s = Nothing
                    ' FailedRecords gets the row values as they stood when the error occurred,
                    ' including any defaults applied above.
                    Dim r As DataRow = FailedRecords.Rows.Add(row.ItemArray)
                    r.RowError = ex.Message
                    If Me._inTransaction Then
                        Me._transactionFailed = True
                        Return False
                    End If
                Catch exception As System.Exception
                    ' Any other error, such as a missing source column or an empty column list, is
                    ' handled like an Oracle error for this row.
                    Dim s As RalvoRix.Exception.DBExceptionService = Me.BuildException(exception, DBcommand, "ExecuteBatchCommand")
                    exceptions.Add(s) : s = Nothing
                    Dim r As DataRow = FailedRecords.Rows.Add(row.ItemArray)
                    r.RowError = exception.Message
                    If Me._inTransaction Then
                        Me._transactionFailed = True
                        Return False
                    End If
                End Try

            Next
            ' Without a transaction the connection is closed now. With a transaction it stays open
            ' for the caller, who must commit or roll back through Transaction and close
            ' GlobalConnection.
            If Not _inTransaction Then
                _command.Connection.Close()
            Else
                _transactionFailed = False
            End If
            Return True

        Catch ex As System.Data.OracleClient.OracleException
            ' Failures outside the row loop, such as opening the connection or reading the source
            ' data, mark the transaction as failed even when none was started.
            _transactionFailed = True
            Dim s As RalvoRix.Exception.DBExceptionService = Me.BuildOracleException(ex, DBcommand, "OracleService:ExecuteDTSCommand")
            exceptions.Add(s) : s = Nothing
            Return False

        Catch exception As System.Exception
            _transactionFailed = True
            Dim s As RalvoRix.Exception.DBExceptionService = Me.BuildException(exception, DBcommand, "OracleService:ExecuteDTSCommand")
            exceptions.Add(s) : s = Nothing
            Return False
        Finally
            ' While in a transaction, _command and its open connection are kept for the next call.
            ' Otherwise the connection is closed if still open and the command is released.
            If Not _inTransaction AndAlso Not _command Is Nothing Then
                If _command.Connection.State = ConnectionState.Open Then
                    _command.Connection.Close()
                End If
                _command = Nothing
            End If
        End Try
    End Function
#End Region


#End Region
End Class
End Namespace
#End Region

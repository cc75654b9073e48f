Imports System
Imports System.Xml
Imports System.Data
Imports System.Text
Imports RalvoRix.Configuration
Imports System.Data.SqlClient
Imports RalvoRix.Common
Imports RalvoRix.Reflection
Imports RalvoRix.Enum.EnumerationService
Imports RalvoRix.Exception

Namespace Data
''' <summary>
''' The methods on this class are used to process all instance of MsSql databases
''' </summary>
Partial Friend Class SqlServerService

#Region "Private And Public Variants"

    Private _transaction As SqlTransaction  'to keep track of sql transactions 
    Private _inTransaction As Boolean 'to keep track of which routine is in transaction
    Private _transactionFailed As Boolean 'to keep track of transaction failure so we don't close the connection
    Private _command As SqlCommand = Nothing
    Private failedQuery As String = Nothing
    ''' <summary>
    ''' Isolation level for every transaction begun by this instance.
    ''' </summary>
    Public IsolationLevel As IsolationLevel
    ''' <summary>
    ''' Taken from the first command's connection and reused by every later call on this instance.
    ''' If the caller sets it, it must already be open.
    ''' </summary>
    Public GlobalConnection As SqlConnection
    Private sourceTable As DataTable = Nothing
    Public FailedRecords As DataTable = Nothing

#Region "Properties"
    Public Property Command() As SqlCommand
        Get
            Return _command
        End Get
        Set(ByVal Value As SqlCommand)
            _command = Value
        End Set
    End Property
    Public Property Transaction() As SqlTransaction
        Get
            Return _transaction
        End Get
        Set(ByVal Value As SqlTransaction)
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

#End Region

#End Region

#Region "Public Functions Of The Service"


    '=====================================================
    'Service provided by Transaction class to execute the 
    'Local DB to DB transfer command
    '
    '=====================================================
    Public Function ExecuteLocalDTSCommand(ByVal DBcommand As DBTransferCommand, ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As Boolean
        Dim useTransaction As Boolean = DBcommand.UseTransaction
        Dim destinationField As String = Nothing
        Dim sourceField As String = Nothing
        Dim strCommand As New StringBuilder
        Dim strParams As New StringBuilder
        Dim insertStmt As New StringBuilder
        Dim dbParam As SqlParameter = Nothing
        Try
            Dim bAdd As Boolean
            Dim sourceService As DataService
            Dim rules As DBRule
            Dim str As String
            Dim validationException As RalvoRix.Exception.DBExceptionService
            Dim myException As RalvoRix.Exception.DBExceptionService
            Dim rowError As DataRow
            Dim boolExists As Boolean
            Dim updateCmd2 As String
            Dim updateKey As DBUpdateKey
            Dim updateKeyNames As String
            Dim selectFields As String
            Dim selectCommand As String
            Dim boolUpdateKeyField As Boolean
            Dim updateTempCommand As SqlCommand
            Dim sourceRow As System.Data.DataRow
            Dim fieldMapping As DBFieldMapping
            Dim dataReader As SqlDataReader

            Dim insertString, insertString1 As String
            Dim commandSqlException As RalvoRix.Exception.DBExceptionService
            Dim commandException As RalvoRix.Exception.DBExceptionService

            'execute the source command to retrieve the data from the source

            Try
                Dim DSTransfer As DataSet = Nothing
                sourceService = New DataService
                DSTransfer = sourceService.ExecuteSelectCommand(DBcommand.SourceCommand, exceptions)
                If DSTransfer Is Nothing Then
                    If exceptions.Count > 0 Then
                        'means problem connecting to the source DB to get DB data
                        'so raise exception
                        validationException = BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the data for the source command", "SqlServerService Class", DBcommand, "SqlServerService:ExecuteDTSCommand")
                        exceptions.Add(validationException)
                        validationException = Nothing
                        Return False
                    End If
                End If

                '================================================================================
                '=====build the command based on the update statement=========
                '================================================================================
                _command = BuildDTSCommand(DBcommand, exceptions)

                'if the command is not generated do not process
                If _command Is Nothing Then
                    myException = BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the DTS command", "SqlServerService Class", DBcommand, "SqlServerService:ExecuteDTSCommand")
                    exceptions.Add(myException)
                    myException = Nothing
                    Return False
                End If

                'to process only when Global connection is nothing that is for 1st time
                If GlobalConnection Is Nothing Then

                    _command.Connection.Open()

                    If useTransaction Then
                        _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                    End If
                    _command.Transaction = _transaction
                    _inTransaction = True


                    'created Global connection for the first time
                    GlobalConnection = New SqlConnection
                    GlobalConnection = _command.Connection
                Else

                    ' Later calls drop the connection BuildDTSCommand supplied and run on the
                    ' shared one, which is not opened here and must already be open.
                    _command.Connection = GlobalConnection
                    If useTransaction Then

                        If _transaction Is Nothing Then
                            ' The transaction is begun only once per instance, so every later
                            ' command run with UseTransaction joins the same one.
                            _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                        End If
                        _command.Transaction = _transaction
                        _inTransaction = True
                    End If

                End If

                'get the source table for processing
                '================================================================================
                '============use the sql return record set to update here
                '
                FailedRecords = Nothing
                If DBcommand.SourceCommand.ProviderType = [Enum].EnumerationService.ProviderEnum.XML Then

                    If Not DBcommand.SourceTable Is Nothing AndAlso DBcommand.SourceTable <> System.String.Empty Then
                        ' An XML source can yield several tables, so the named one is used,
                        ' otherwise the first.
                        sourceTable = DSTransfer.Tables(DBcommand.SourceTable)
                    Else
                        sourceTable = DSTransfer.Tables(0)
                    End If
                Else  'if the source command type is other than xml process accordingly
                    'if the dataset has only one table or no source table is specified
                    sourceTable = DSTransfer.Tables(0)
                End If

                'CREATE FAILED COMMANDS DATA TABLE HERE
                'to store failed records
                FailedRecords = sourceTable.Clone
                ' The clone has the source table's columns, so a failed row's ItemArray can be
                ' added as it is.
                FailedRecords.TableName = DBcommand.Name
                'write the reference here. This is usefull when more calls are made to the same object
                DBcommand.FailedRecords = FailedRecords

                For Each sourceRow In sourceTable.Rows
                    Try
                        bAdd = True
                        For Each fieldMapping In DBcommand.FieldMappings
                            'the routine below checks for null values when not-null constraint
                            'is specified.
                            If Not bAdd Then Exit For 'one error is enough

                            If Not fieldMapping.DBRules Is Nothing AndAlso _
                            fieldMapping.DBRules.Count > 0 Then
                                For Each rules In fieldMapping.DBRules
                                    If Not bAdd Then Exit For 'if validation failed for one field, then get the next row to be added                                       

                                    'delta: set the default value in case there is no value
                                    sourceField = fieldMapping.SourceFieldName
                                    destinationField = fieldMapping.DestinationFieldName

                                    ' Default values are written into the source row itself. They
                                    ' therefore reach the INSERT or UPDATE parameters, later rules
                                    ' on the same field and any copy into FailedRecords. Only a
                                    ' null value is replaced, and a default rule listed after a
                                    ' validation rule is applied after that rule has run.
                                    If rules.RuleType = [Enum].EnumerationService.DBRuleEnum.DefaultValue Then

                                        If sourceRow.IsNull(sourceField) Then
                                            sourceRow.Item(sourceField) = rules.Value
                                        End If

                                    Else 'validate other rules here
                                        bAdd = ValidationService.ValidateRule(rules, destinationField, sourceRow.Item(sourceField), exceptions)

                                        'if the validation did not pass, add the row to the record to be reconciled
                                        If Not bAdd Then
                                            'to capture the error record so that it can be replicated to failed commands datatable
                                            rowError = FailedRecords.Rows.Add(sourceRow.ItemArray)
                                            'to set the rowerror message
                                            str = Nothing
                                            For Each exceptionItem As RalvoRix.Exception.ExceptionService In exceptions
                                                str = exceptionItem.Message & ". "
                                            Next
                                            rowError.RowError = str

                                            ' Inside a transaction one invalid row ends the whole
                                            ' command with False. The remaining rows are not
                                            ' processed and nothing is rolled back here.
                                            If Me._inTransaction Then
                                                Me._transactionFailed = True
                                                Return False
                                            Else
                                                ' This leaves only the rule loop; the bAdd check at
                                                ' the top of the mapping loop then stops the other
                                                ' fields.
                                                Exit For 'Exit for if one validation fails
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        Next

                        If Not bAdd Then
                            ' The row is skipped; outside a transaction its failure has already
                            ' been added to FailedRecords.
                            bAdd = True
                            Continue For
                        End If

                        ' _command is reused for every row, so the previous row's parameters must
                        ' be cleared first.
                        _command.Parameters.Clear()

                        'To remove all collection elements and values for the string buider before appending to it
                        strCommand = Nothing
                        strParams = Nothing
                        insertStmt = Nothing
                        strCommand = New StringBuilder
                        strParams = New StringBuilder
                        insertStmt = New StringBuilder

                        '====================================================================================================
                        'in attempt to make the initial update mulitple records at a time, the update now is replaced with
                        'I/o as an update basically is a delete immediately followed by insert, so to save 50% (or more)
                        'time for each update operation I/o replace updates with inserts, therefore if the database provider
                        'make sure to manually set UpdateData as true
                        If DBcommand.UpdateData = False Then

                            'Test inserts using I/O
                            'if the key is not updated and if the UpdateData = False option bypass the query
                            strCommand.Append("Insert Into " & DBcommand.TableName)

                            '=========================================================
                            'build the insert statement and get the parameters here
                            For Each fieldMapping In DBcommand.FieldMappings
                                sourceField = fieldMapping.SourceFieldName
                                destinationField = fieldMapping.DestinationFieldName
                                'insert columns here.
                                If Not sourceRow.IsNull(sourceField) Then

                                    strParams.Append(destinationField & ",")
                                    insertStmt.Append("@" & destinationField & ",")
                                    'get the parameter here and append it to the command
                                    dbParam = New SqlParameter("@" & destinationField, fieldMapping.FieldDataType)
                                    dbParam.Value = sourceRow.Item(sourceField)
                                    dbParam.Direction = ParameterDirection.Input
                                    Select Case fieldMapping.FieldDataType
                                        ' String parameters are sized to the value's own length;
                                        ' null values never get here because of the IsNull check
                                        ' above.
                                        Case DbType.String, DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.StringFixedLength
                                            Dim data1 As String = sourceRow.Item(sourceField)
                                            dbParam.Size = data1.Length
                                        Case DbType.Binary
                                            ' Size is left unset, so the whole value is sent.
                                        Case Else
                                            dbParam.Size = 50
                                    End Select
                                    _command.Parameters.Add(dbParam)
                                    dbParam = Nothing
                                End If
                            Next
                            ' The builder is trimmed in place before Length is read again. So
                            ' "A,B," loses its comma and Length becomes 3. Then "(" goes in at 0
                            ' and ")" at 3 + 1, giving "(A,B)".
                            insertString1 = strParams.Remove(strParams.Length - 1, 1).ToString.Insert(0, "(").Insert((strParams.Length + 1), ")")
                            ' The parameter list is trimmed the same way: "@A,@B," becomes
                            ' "(@A,@B)". If every mapped field is null, both builders are empty
                            ' and Remove(-1, 1) throws, so the row lands in FailedRecords through
                            ' the general Catch.
                            insertString = insertStmt.Remove(insertStmt.Length - 1, 1).ToString.Insert(0, "(").Insert(insertStmt.Length + 1, ")")
                            ' Table and column names are pasted into the text, while values travel
                            ' as parameters named "@" plus the destination column. Destination
                            ' names must therefore be usable as parameter names, e.g. "Insert Into
                            ' T(A,B) Values(@A,@B)".
                            strCommand.Append(insertString1 & " Values" & insertString)

                            _command.CommandText = strCommand.ToString
                            _command.ExecuteNonQuery()

                            'get the next row when updatedata is false
                            Continue For
                        Else
                            ' Returning here ends the whole command, even after earlier rows have
                            ' already been written.
                            If DBcommand.UpdateKeys Is Nothing OrElse DBcommand.UpdateKeys.Count = 0 Then
                                'if the update keys is null when update = true. ' error to be thrown
                                myException = BuildRuleException(ExceptionNumberType.GeneralException, "The primary key for updating the data must be provided", "SqlServerService Class", DBcommand, "SqlServerService:ExecuteDTSCommand")
                                exceptions.Add(myException)
                                myException = Nothing
                                Return False
                            End If

                            '==================================================================
                            ' Test inserts using existing record selects here
                            ' then build the INSERT or UPDATE statement accordingly
                            '==================================================================

                            updateKeyNames = Nothing 'updateKeyNames removes the last 5 characters
                            selectFields = Nothing 'selectfields removes last 2 characters
                            selectCommand = Nothing
                            dbParam = Nothing

                            'instantiate a temp command here which holds the exists command
                            'dont let this affect the object _command.

                            updateTempCommand = New SqlCommand
                            updateTempCommand.CommandType = CommandType.Text
                            updateTempCommand.Connection = _command.Connection

                            For Each updateKey In DBcommand.UpdateKeys
                                updateKeyNames = updateKeyNames & updateKey.UpdateDestinationKey & " = @" & updateKey.UpdateDestinationKey & " and "
                                selectFields = selectFields & updateKey.UpdateDestinationKey & ", "

                                dbParam = New SqlParameter("@" & updateKey.UpdateDestinationKey, updateKey.UpdateKeyDataType)
                                dbParam.Direction = ParameterDirection.Input
                                dbParam.Value = sourceRow.Item(updateKey.UpdateSourceKey)

                                Select Case updateKey.UpdateKeyDataType
                                    Case DbType.String, DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.StringFixedLength
                                        ' A null key value of a string type fails this conversion,
                                        ' and the row is recorded as failed.
                                        Dim data2 As String = sourceRow.Item(updateKey.UpdateSourceKey)
                                        dbParam.Size = data2.Length
                                    Case Else
                                        dbParam.Size = 50
                                End Select
                                updateTempCommand.Parameters.Add(dbParam)
                            Next
                            ' " and " is five characters, so keys Id and Code give "Id = @Id and
                            ' Code = @Code".
                            updateKeyNames = updateKeyNames.Remove(updateKeyNames.Length - 5, 5) 'delete " and "
                            ' ", " is two characters, so "Id, Code, " becomes "Id, Code".
                            selectFields = selectFields.Remove(selectFields.Length - 2, 2) 'delete ","
                            selectCommand = "Select " & selectFields & " From " & DBcommand.TableName & " Where " & updateKeyNames
                            updateTempCommand.CommandText = selectCommand

                            ' Under SqlClient, every command on a connection with a pending local
                            ' transaction must carry that transaction, so the existence check is
                            ' enlisted whenever one is open.
                            If Not Me._transaction Is Nothing AndAlso DBcommand.UseTransaction Then
                                updateTempCommand.Transaction = Me.Transaction
                            End If

                            ' SingleRow is enough because only existence is tested. The reader is
                            ' closed right away because the connection can hold only one open
                            ' reader while _command runs on it below.
                            dataReader = updateTempCommand.ExecuteReader(CommandBehavior.SingleRow)
                            boolExists = dataReader.HasRows
                            dataReader.Close()

                            '================================================================================
                            If Not boolExists Then
                                'insert command
                                strCommand.Append("Insert Into " & DBcommand.TableName)

                                '=========================================================
                                'build the insert statement and get the parameters here
                                For Each fieldMapping In DBcommand.FieldMappings
                                    sourceField = fieldMapping.SourceFieldName
                                    destinationField = fieldMapping.DestinationFieldName
                                    'insert columns here.
                                    If Not sourceRow.IsNull(sourceField) Then

                                        strParams.Append(destinationField & ",")
                                        insertStmt.Append("@" & destinationField & ",")
                                        'get the parameter here and append it to the command
                                        dbParam = New SqlParameter("@" & destinationField, fieldMapping.FieldDataType)
                                        dbParam.Value = sourceRow.Item(sourceField)
                                        dbParam.Direction = ParameterDirection.Input
                                        Select Case fieldMapping.FieldDataType
                                            Case DbType.String, DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.StringFixedLength
                                                Dim data3 As String = sourceRow.Item(sourceField)
                                                dbParam.Size = data3.Length
                                            Case DbType.Binary
                                                ' Size is left unset, so the whole value is sent.
                                            Case Else
                                                dbParam.Size = 50
                                        End Select
                                        _command.Parameters.Add(dbParam)
                                        dbParam = Nothing
                                    End If
                                Next
                                insertString1 = strParams.Remove(strParams.Length - 1, 1).ToString.Insert(0, "(").Insert((strParams.Length + 1), ")")
                                insertString = insertStmt.Remove(insertStmt.Length - 1, 1).ToString.Insert(0, "(").Insert(insertStmt.Length + 1, ")")
                                strCommand.Append(insertString1 & " Values" & insertString)

                                _command.CommandText = strCommand.ToString
                                _command.ExecuteNonQuery()
                            Else
                                '================================================================================
                                'build the update statement here
                                strCommand.Append("Update " & DBcommand.TableName & " SET ")
                                For Each fieldMapping In DBcommand.FieldMappings
                                    sourceField = fieldMapping.SourceFieldName
                                    destinationField = fieldMapping.DestinationFieldName
                                    boolUpdateKeyField = False
                                    For Each updateKey In DBcommand.UpdateKeys
                                        ' Key columns are matched case-insensitively and left out
                                        ' of SET, so each key parameter name is added to _command
                                        ' only once, in the WHERE clause.
                                        If updateKey.UpdateDestinationKey.ToUpper = destinationField.ToUpper Then
                                            boolUpdateKeyField = True
                                            Exit For
                                        End If
                                    Next
                                    If boolUpdateKeyField = False Then 'add this field to the update statement to be applied
                                        'to the fields in the destination table which are not part of the update keys 
                                        'only add the fields as args that are updated in the db

                                        If Not sourceRow.IsNull(sourceField) Then
                                            'put the field and the parameter into the update command here
                                            strParams.Append(destinationField & "=@" & destinationField & ",")

                                            'get the parameter here and append it to the command
                                            dbParam = New SqlParameter("@" & destinationField, fieldMapping.FieldDataType)
                                            dbParam.Value = sourceRow.Item(sourceField)
                                            dbParam.Direction = ParameterDirection.Input
                                            Select Case fieldMapping.FieldDataType
                                                Case DbType.String, DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.StringFixedLength
                                                    Dim data4 As String = CType(sourceRow.Item(sourceField), String)
                                                    dbParam.Size = data4.Length
                                                Case DbType.Binary
                                                    ' Size is left unset, so the whole value is sent.
                                                Case Else
                                                    dbParam.Size = 50
                                            End Select
                                            _command.Parameters.Add(dbParam)
                                            dbParam = Nothing
                                        End If
                                    End If
                                Next


                                ' If every non-key field is null, strParams is empty and
                                ' Remove(-1, 1) throws, so the row goes to FailedRecords.
                                updateCmd2 = strParams.ToString.Remove(strParams.Length - 1, 1)
                                strCommand.Append(updateCmd2)

                                'build the "where" clause here
                                updateKeyNames = " Where " 'add the " Where " statement

                                ' The WHERE uses the same "@" plus destination key names as the
                                ' existence check, with values read from the source key columns.
                                For Each updateKey In DBcommand.UpdateKeys
                                    'allow more than one changable key during update apart from the primary keys
                                    updateKeyNames = updateKeyNames & updateKey.UpdateDestinationKey & " = @" & updateKey.UpdateDestinationKey & " and "
                                    '===============================================================
                                    dbParam = New SqlParameter("@" & updateKey.UpdateDestinationKey, updateKey.UpdateKeyDataType)
                                    dbParam.Direction = ParameterDirection.Input

                                    dbParam.Value = sourceRow.Item(updateKey.UpdateSourceKey)

                                    Select Case updateKey.UpdateKeyDataType
                                        Case DbType.String, DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.StringFixedLength
                                            Dim keyData As String = sourceRow.Item(updateKey.UpdateSourceKey)
                                            dbParam.Size = keyData.Length
                                        Case Else
                                            dbParam.Size = 50
                                    End Select
                                    _command.Parameters.Add(dbParam)
                                Next

                                updateKeyNames = updateKeyNames.Remove(updateKeyNames.Length - 5, 5) 'delete " and "

                                strCommand.Append(updateKeyNames)
                                _command.CommandText = strCommand.ToString
                                _command.ExecuteNonQuery()
                            End If
                        End If

                    Catch sqlExcp As SqlClient.SqlException

                        'croll thru all types of exceptions and build the appropriate exception framework               
                        commandSqlException = BuildSqlException(sqlExcp, DBcommand, "SqlServerService:ExecuteBatchCommand")
                        exceptions.Add(commandSqlException)
                        commandSqlException = Nothing
                        ' A failed row keeps its values and the database message. Outside a
                        ' transaction the loop goes on with the next row.
                        rowError = FailedRecords.Rows.Add(sourceRow.ItemArray)
                        rowError.RowError = sqlExcp.Message
                        If Me._inTransaction Then
                            Me._transactionFailed = True
                            Return False
                        End If
                    Catch commandDBExcp As System.Exception
                        'all other exceptions
                        commandException = BuildException(commandDBExcp, DBcommand, "ExecuteBatchCommand")
                        exceptions.Add(commandException)
                        commandException = Nothing
                        rowError = FailedRecords.Rows.Add(sourceRow.ItemArray)
                        rowError.RowError = commandDBExcp.Message
                        If Me._inTransaction Then
                            Me._transactionFailed = True
                            Return False
                        End If
                    End Try
                Next

                'close the connection only if the command is not part of the
                'transaction.
                If Me._inTransaction = False Then
                    ' Outside a transaction the connection is closed here. Inside one it stays
                    ' open for the following commands and the failure flag is cleared.
                    _command.Connection.Close()
                Else
                    'set the transactionState to success
                    Me._transactionFailed = False
                End If
                Return True

            Catch sExc As SqlException
                ' Setup failures, such as opening the connection or beginning the transaction,
                ' land here and set the failure flag even when no transaction is in use.
                Me._transactionFailed = True
                commandSqlException = BuildSqlException(sExc, DBcommand, "SqlServerService:ExecuteDTSCommand")
                exceptions.Add(commandSqlException)
                commandSqlException = Nothing
                Return False
            Catch objException As System.Exception
                Me._transactionFailed = True
                commandException = BuildException(objException, DBcommand, "SqlServerService:ExecuteDTSCommand")
                exceptions.Add(commandException)
                commandException = Nothing
                Return False
            End Try
        Finally
            ' The Finally also runs on every early Return. Inside a transaction the connection and
            ' _command are kept for the next call.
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

Imports System.Text
Imports RalvoRix.Enum.EnumerationService
Imports RalvoRix.Exception
Imports RalvoRix.Common
Imports System.Data.OleDb

Namespace Data
    Partial Friend Class OleDbService


#Region "Property"

#Region "Private variables"
        Private _transaction As OleDbTransaction
        ''' <summary>
        ''' True while this service keeps its connection open across calls. While it is set, the
        ''' connection is not closed at the end of a call, and a row failure ends the call.
        ''' </summary>
        Private _inTransaction As Boolean
        ''' <summary>
        ''' Set when a step or row fails; cleared only by a call that finishes inside a transaction.
        ''' </summary>
        Private _transactionFailed As Boolean
        Private _command As OleDbCommand = Nothing

#End Region

#Region "Public Property"


        ''' <summary>
        ''' Provides ability to run DTS functionality using OleDbService class.
        ''' </summary>
        Public Property Command() As OleDbCommand
            Get
                Return _command
            End Get
            Set(ByVal Value As OleDbCommand)
                _command = Value
            End Set
        End Property

        ''' <summary>
        ''' Get or set the OledbTransaction object
        ''' </summary>
        ''' <value>OledbTransaction object</value>
        ''' <returns>If the property is being read, return the OledbTransaction object.
        ''' If the property is being set, set the OleDbTransaction</returns>
        Public Property Transaction() As OleDbTransaction
            Get
                Return _transaction
            End Get
            Set(ByVal Value As OleDbTransaction)
                _transaction = Value

            End Set
        End Property
        ''' <summary>
        ''' Identifies whether the Database operation needs to run in a transaction
        ''' </summary>
        ''' <value>Boolean: 
        ''' True: run in a transaction
        ''' False: do not run in a transaction
        ''' </value>
        ''' <returns>If the property is being read, returns true or false depends
        ''' if the data service run in a transaction</returns>
        Public Property InTransaction() As Boolean
            Get
                Return _inTransaction
            End Get
            Set(ByVal Value As Boolean)
                _inTransaction = Value
            End Set
        End Property
        ''' <summary>
        ''' Exposes the failure flag that ExecuteLocalDTSCommand sets and clears.
        ''' </summary>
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

#Region "Local Variables"

        Dim sourceTable As DataTable = Nothing
        ''' <summary>
        ''' Rows rejected by validation or by the database, each with its RowError. This table is
        ''' replaced on every call.
        ''' </summary>
        Public FailedRecords As DataTable = Nothing
        ''' <summary>
        ''' Used whenever this class begins a transaction.
        ''' </summary>
        Public IsolationLevel As IsolationLevel
        ''' <summary>
        ''' Assigned by the first call that opens a connection and reused by later calls.
        ''' </summary>
        Public GlobalConnection As OleDbConnection

#End Region

#Region "Local methods"

        '''<summary>
        ''' Generate a DTS styled command and prepare for the execution
        ''' </summary>
        ''' <param name="DBcommand">A DBTransfer command which is complied with the XMLDBGateway library</param>
        ''' <param name="dataTable">A datatable which has all the change from the source tables</param>
        ''' <returns>Boolean</returns>
        Public Function ExecuteLocalDTSCommand(ByVal DBcommand As DBTransferCommand, ByVal dataTable As DataTable, ByVal exceptions As ExceptionCollection) As Boolean
            Dim sqlCmd As New StringBuilder
            Dim strSourceList As StringBuilder
            Dim strDestinationList As StringBuilder
            Dim strParamList As StringBuilder
            Dim oledbParam As OleDbParameter
            ' UseTransaction is read once, before any connection work starts.
            Dim useTrans As Boolean = DBcommand.UseTransaction
            Dim strSourceName As String = Nothing
            Dim strDestinationName As String = Nothing
            strSourceList = New StringBuilder
            strDestinationList = New StringBuilder
            strParamList = New StringBuilder
            oledbParam = Nothing

            Dim bSuccess As Boolean = True
            ' Returns False after recording an exception for a null table, a command that cannot
            ' be built, missing update keys or any failure inside a transaction. Otherwise returns
            ' True.
            Try
                'validate the datatable
                If dataTable Is Nothing Then
                    Dim dataToTransferException As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "The data table supplied is null", "OledbService Class", DBcommand, "OledbService:ExecuteDTSCommand")
                    exceptions.Add(dataToTransferException)
                    dataToTransferException = Nothing
                    ' No connection has been opened at this point.
                    Return False
                End If

                'Generate the oleDB command
                _command = BuildDTSCommand(DBcommand, exceptions)
                If _command Is Nothing Then
                    Dim dtsCommandException As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the DTS command", "OledbService Class", DBcommand, "OledbService:ExecuteDTSCommand")
                    exceptions.Add(dtsCommandException)
                    dtsCommandException = Nothing
                    ' Without a command there is no connection to open, so the call ends here.
                    Return False
                End If

                ' The first call opens the connection of the built command and keeps it in
                ' GlobalConnection. Later calls reuse that connection and its transaction.
                If GlobalConnection Is Nothing Then
                    _command.Connection.Open()
                    'Begin the transaction
                    If useTrans Then
                        _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                    End If
                    _command.Transaction = _transaction
                    ' _inTransaction is set here whether or not useTrans is set. Because of that,
                    ' this connection is left open after return, and any later row failure stops
                    ' the whole call.
                    _inTransaction = True

                    GlobalConnection = New OleDbConnection
                    GlobalConnection = _command.Connection
                Else
                    _command.Connection = GlobalConnection
                    'Begin the transaction
                    If useTrans Then
                        ' A transaction begun by an earlier call is reused, so several commands
                        ' can share one transaction.
                        If _transaction Is Nothing Then
                            _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                        End If
                        _command.Transaction = _transaction
                        _inTransaction = True
                    End If
                End If

                FailedRecords = Nothing
                ' Clone copies only the schema, so failed rows keep the source columns. The table
                ' is recreated on every call and is also handed to DBcommand.
                FailedRecords = dataTable.Clone
                FailedRecords.TableName = DBcommand.Name
                DBcommand.FailedRecords = FailedRecords

                'execute the command

                For Each drDataRow As DataRow In dataTable.Rows

                    Try
                        bSuccess = True
                        'Apply the database mapping and validation rule first
                        For Each fieldMapping As DBFieldMapping In DBcommand.FieldMappings
                            If Not bSuccess Then Exit For
                            If Not fieldMapping.DBRules Is Nothing AndAlso fieldMapping.DBRules.Count > 0 Then
                                For Each rule As DBRule In fieldMapping.DBRules
                                    If Not bSuccess Then Exit For
                                    strSourceName = fieldMapping.SourceFieldName
                                    strDestinationName = fieldMapping.DestinationFieldName
                                    ' Rules run in list order. A default fills a null value before
                                    ' any later rule sees it, but it does not affect rules that
                                    ' ran earlier.
                                    If rule.RuleType = DBRuleEnum.DefaultValue Then
                                        If drDataRow.IsNull(strSourceName) Then
                                            ' Defaults are written into the caller's source row,
                                            ' so the change remains in dataTable after the call.
                                            drDataRow.Item(strSourceName) = rule.Value
                                        End If
                                    Else
                                        bSuccess = ValidationService.ValidateRule(rule, strDestinationName, drDataRow.Item(strSourceName), exceptions)
                                        If Not bSuccess Then
                                            ' The rejected row is copied with any defaults already
                                            ' applied, and RowError carries the message text.
                                            Dim drXML As DataRow = FailedRecords.Rows.Add(drDataRow.ItemArray())
                                            Dim strError As String = Nothing
                                            For Each ex As ExceptionService In exceptions
                                                ' Only the message text of the exception is used for
                                                ' the row error.
                                                strError = ex.Message & ". "
                                            Next
                                            drXML.RowError = strError
                                            ' Outside a transaction, only the rule loop is left.
                                            ' The field loop then stops at its bSuccess check, and
                                            ' the row is skipped below. Inside a transaction, the
                                            ' whole call ends at once.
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
                        Next

                        If Not bSuccess Then
                            bSuccess = True
                            Continue For
                        End If
                        'Clear all parameters from the command
                        _command.Parameters.Clear()
                        ' _command is reused for every row, so its parameters and the statement
                        ' builders are reset before each row is built.
                        sqlCmd = Nothing
                        strDestinationList = Nothing
                        strParamList = Nothing
                        sqlCmd = New StringBuilder
                        strDestinationList = New StringBuilder
                        strParamList = New StringBuilder
                        'generate the command text and append the values for the 
                        'command parameters
                        If Not DBcommand.UpdateData Then

                            ' Without UpdateData every row is inserted, and no existence check is
                            ' made.
                            sqlCmd.Append("Insert Into " & DBcommand.TableName)

                            'Loop through all field mapping and build the command text
                            ' and append the parameters to the command object
                            For Each fieldMapping As DBFieldMapping In DBcommand.FieldMappings
                                strSourceName = fieldMapping.SourceFieldName
                                strDestinationName = fieldMapping.DestinationFieldName
                                ' Null source values are left out of the column list entirely, so
                                ' the statement only names the columns that have values.
                                If drDataRow.IsNull(strSourceName) Then Continue For
                                ' Add the field name for the building of the Sql statement
                                strDestinationList.Append(strDestinationName & ",")
                                strParamList.Append("?,")
                                'generate the parameter so that the values can be assigned to the 
                                'command object
                                oledbParam = New OleDbParameter("@" & strDestinationName, _
                                                                        fieldMapping.FieldDataType)

                                'Assign the value to the parameter
                                oledbParam.Value = drDataRow.Item(strSourceName)

                                'Assign the value direction to the parameter
                                oledbParam.Direction = ParameterDirection.Input

                                'Assign the parameter size if the paramter is a string type
                                Select Case fieldMapping.FieldDataType
                                    ' String and binary parameters are sized to the exact length
                                    ' of the current value. All other types get a fixed size of 50.
                                    Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
                                        Dim strValue As String = CStr(drDataRow.Item(strSourceName))
                                        oledbParam.Size = strValue.Length
                                    Case DbType.Binary
                                        ' Size is left unset, so the whole value is sent.
                                    Case Else
                                        oledbParam.Size = 50
                                End Select
                                'Add the parameter to the command object
                                _command.Parameters.Add(oledbParam)
                                'blank the private parameter object
                                oledbParam = Nothing
                            Next

                            ' Remove changes the builder in place, so Length is already one
                            ' shorter when the ")" is inserted. That puts it at the end: "A,B,"
                            ' becomes "A,B", then "(A,B", then "(A,B)". If every mapped field is
                            ' null, Remove(-1, 1) throws, and the row is recorded as failed by the
                            ' general catch.
                            Dim strDestination As String = strDestinationList.Remove(strDestinationList.Length - 1, 1).ToString.Insert(0, "(").Insert(strDestinationList.Length + 1, ")")
                            Dim strParam As String = strParamList.Remove(strParamList.Length - 1, 1).ToString.Insert(0, "(").Insert(strParamList.Length + 1, ")")
                            sqlCmd.Append(strDestination & " Values" & strParam)
                            'assign the command text to the command object
                            _command.CommandText = sqlCmd.ToString

                            'Now execute the command
                            _command.ExecuteNonQuery()

                        Else ' Updating the data
                            ' validate that there is an update key 
                            If DBcommand.UpdateKeys Is Nothing OrElse DBcommand.UpdateKeys.Count = 0 Then
                                'DTS command failure
                                Dim dtsCommandException As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "The primary key for updating the data must be provided", "OledbService Class", DBcommand, "OledbService:ExecuteDTSCommand")
                                exceptions.Add(dtsCommandException)
                                dtsCommandException = Nothing
                                Return False
                            End If

                            Dim whereStr As String = Nothing
                            Dim fieldList As String = Nothing
                            Dim selectStr As String = Nothing
                            Dim fieldParam As OleDbParameter
                            Dim cmd As OleDbCommand
                            cmd = Nothing
                            fieldParam = Nothing
                            ' The existence check uses its own command so that its key parameters
                            ' do not mix with those queued on _command for the write.
                            cmd = New OleDbCommand
                            cmd.CommandType = CommandType.Text
                            cmd.Connection = _command.Connection
                            For Each updateKey As DBUpdateKey In DBcommand.UpdateKeys
                                whereStr = whereStr & updateKey.UpdateDestinationKey & " = ? and "
                                fieldList = fieldList & updateKey.UpdateDestinationKey & ", "

                                'compose the parameter
                                fieldParam = New OleDbParameter("@" & updateKey.UpdateDestinationKey, updateKey.UpdateKeyDataType)
                                fieldParam.Direction = ParameterDirection.Input
                                Dim strValue As String
                                ' The key value comes from the source column named by
                                ' UpdateSourceKey, while the WHERE clause uses
                                ' UpdateDestinationKey.
                                fieldParam.Value = drDataRow.Item(updateKey.UpdateSourceKey)

                                Select Case updateKey.UpdateKeyDataType
                                    Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
                                        strValue = CStr(drDataRow.Item(updateKey.UpdateSourceKey))
                                        fieldParam.Size = strValue.Length
                                    Case Else
                                        fieldParam.Size = 50
                                End Select


                                ' Add the parameter to the select command
                                cmd.Parameters.Add(fieldParam)
                            Next
                            ' Strips the trailing " and " (5 chars) and ", " (2 chars). For keys
                            ' Id and Code this gives "Id = ? and Code = ?" and "Id, Code".
                            Dim strWhere As String = whereStr.Remove(whereStr.Length - 5, 5)
                            Dim strField As String = fieldList.Remove(fieldList.Length - 2, 2)
                            selectStr = "Select " & strField & " From " & DBcommand.TableName & " Where " & strWhere
                            cmd.CommandText = selectStr
                            ' A connection with a pending local transaction rejects any command
                            ' whose Transaction is not set, so the existence check must enlist in
                            ' the same transaction as the writes.
                            If Not _transaction Is Nothing AndAlso DBcommand.UseTransaction Then cmd.Transaction = Transaction
                            Dim dr As OleDbDataReader
                            ' The reader is closed before any further command runs, because an OLE
                            ' DB connection cannot execute another command while a reader on it is
                            ' still open.
                            dr = cmd.ExecuteReader(CommandBehavior.SingleRow)
                            ' Only the presence of a row is used, not its values.
                            Dim hasRows As Boolean = dr.HasRows
                            dr.Close()
                            cmd.Dispose()
                            'now check if the record exsit, if not, insert the data, else, update the data
                            If Not hasRows Then
                                ' Builds the same "Insert Into T(A,B) Values(?,?)" shape as the
                                ' plain insert branch.
                                sqlCmd.Append("Insert Into " & DBcommand.TableName)
                                For Each fieldMapping As DBFieldMapping In DBcommand.FieldMappings
                                    strSourceName = fieldMapping.SourceFieldName
                                    strDestinationName = fieldMapping.DestinationFieldName
                                    If drDataRow.IsNull(strSourceName) Then Continue For
                                    ' Add the field name for the building of the Sql statement
                                    strDestinationList.Append(strDestinationName & ",")
                                    strParamList.Append("?,")
                                    'generate the parameter so that the values can be assigned to the 
                                    'command object
                                    oledbParam = New OleDbParameter("@" & strDestinationName, _
                                                                            fieldMapping.FieldDataType)

                                    'Assign the value to the parameter
                                    oledbParam.Value = drDataRow.Item(strSourceName)

                                    'Assign the value direction to the parameter
                                    oledbParam.Direction = ParameterDirection.Input

                                    'Assign the parameter size if the paramter is a string type
                                    Select Case fieldMapping.FieldDataType
                                        Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
                                            Dim strValue As String = CStr(drDataRow.Item(strSourceName))
                                            oledbParam.Size = strValue.Length
                                        Case DbType.Binary
                                            ' Size is left unset, so the whole value is sent.
                                        Case Else
                                            oledbParam.Size = 50
                                    End Select
                                    'Add the parameter to the command object
                                    _command.Parameters.Add(oledbParam)
                                    'blank the private parameter object
                                    oledbParam = Nothing
                                Next

                                Dim strDestination As String = strDestinationList.Remove(strDestinationList.Length - 1, 1).ToString.Insert(0, "(").Insert(strDestinationList.Length + 1, ")")
                                Dim strParam As String = strParamList.Remove(strParamList.Length - 1, 1).ToString.Insert(0, "(").Insert(strParamList.Length + 1, ")")
                                sqlCmd.Append(strDestination & " Values" & strParam)
                                'assign the command text to the command object
                                _command.CommandText = sqlCmd.ToString
                                'Now execute the command
                                _command.ExecuteNonQuery()

                            Else
                                ' Builds "Update T SET A=?,B=?", then appends the key conditions.
                                sqlCmd.Append("Update " & DBcommand.TableName & " SET ")
                                For Each fieldMapping As DBFieldMapping In DBcommand.FieldMappings
                                    strSourceName = fieldMapping.SourceFieldName
                                    strDestinationName = fieldMapping.DestinationFieldName
                                    ' A null source value leaves that column unchanged rather than
                                    ' setting it to NULL.
                                    If drDataRow.IsNull(strSourceName) Then Continue For
                                    ' Add the field name for the building of the Sql statement
                                    strDestinationList.Append(strDestinationName & "=?,")
                                    'generate the parameter so that the values can be assigned to the 
                                    'command object
                                    oledbParam = New OleDbParameter("@" & strDestinationName, _
                                                                            fieldMapping.FieldDataType)

                                    'Assign the value to the parameter
                                    oledbParam.Value = drDataRow.Item(strSourceName)

                                    'Assign the value direction to the parameter
                                    oledbParam.Direction = ParameterDirection.Input

                                    'Assign the parameter size if the paramter is a string type
                                    Select Case fieldMapping.FieldDataType
                                        Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
                                            Dim strValue As String = CStr(drDataRow.Item(strSourceName))
                                            oledbParam.Size = strValue.Length
                                        Case DbType.Binary
                                            ' Size is left unset, so the whole value is sent.
                                        Case Else
                                            oledbParam.Size = 50
                                    End Select
                                    'Add the parameter to the command object
                                    _command.Parameters.Add(oledbParam)
                                    'blank the private parameter object
                                    oledbParam = Nothing
                                Next

                                ' Drops the trailing comma, so "A=?,B=?," becomes "A=?,B=?". With
                                ' every mapped field null this throws, and the row is recorded as
                                ' failed.
                                Dim strSetList As String = strDestinationList.ToString.Remove(strDestinationList.Length - 1, 1)
                                sqlCmd.Append(strSetList)
                                ' The key parameters come last, matching the markers after SET.
                                whereStr = " Where "
                                ' OLE DB binds "?" markers by position and ignores parameter
                                ' names, so the key parameters must be added after all SET
                                ' parameters. That is the order in which their markers appear in
                                ' the text.
                                For Each updateKey As DBUpdateKey In DBcommand.UpdateKeys
                                    whereStr = whereStr & updateKey.UpdateDestinationKey & " = ? and "
                                    'compose the parameter
                                    oledbParam = New OleDbParameter("@" & updateKey.UpdateDestinationKey, updateKey.UpdateKeyDataType)
                                    oledbParam.Direction = ParameterDirection.Input

                                    Dim strValue As String
                                    oledbParam.Value = drDataRow.Item(updateKey.UpdateSourceKey)
                                    Select Case updateKey.UpdateKeyDataType
                                        Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
                                            strValue = CStr(drDataRow.Item(updateKey.UpdateSourceKey))
                                            oledbParam.Size = strValue.Length
                                        Case Else
                                            oledbParam.Size = 50
                                    End Select

                                    ' Add the parameter to the command object
                                    _command.Parameters.Add(oledbParam)
                                Next

                                ' Produces e.g. "Update T SET A=?,B=? Where Id = ?" once appended.
                                strWhere = whereStr.Remove(whereStr.Length - 5, 5)
                                sqlCmd.Append(strWhere)

                                'assign the command text to the command object
                                _command.CommandText = sqlCmd.ToString
                                'Now execute the command
                                _command.ExecuteNonQuery()


                            End If

                        End If


                    Catch oledbEx As OleDbException
                        ' A failure in one row is recorded with that row. Inside a transaction the
                        ' call stops and reports failure; otherwise processing moves on to the
                        ' next row.
                        Dim eException As DBExceptionService = BuildOleDbException(oledbEx, DBcommand, "OleDbService:ExecuteBatchCommand")
                        exceptions.Add(eException)
                        eException = Nothing
                        Dim drXML As DataRow = FailedRecords.Rows.Add(drDataRow.ItemArray())
                        drXML.RowError = oledbEx.Message
                        If _inTransaction Then
                            _transactionFailed = True
                            Return False
                        Else
                            Continue For
                        End If
                    Catch ex As System.Exception
                        ' Any other error in a row, including the empty-list cases above, is
                        ' treated the same way as a database error.
                        Dim eException As DBExceptionService = BuildException(ex, DBcommand, "ExecuteBatchCommand")
                        exceptions.Add(eException)
                        eException = Nothing
                        Dim drXML As DataRow = FailedRecords.Rows.Add(drDataRow.ItemArray())
                        drXML.RowError = ex.Message
                        If _inTransaction Then
                            _transactionFailed = True
                            Return False
                        Else
                            Continue For
                        End If

                    End Try


                Next
                ' Inside a transaction the connection stays open and nothing is committed or
                ' rolled back here. Only the failure flag is cleared, and only on this path.
                If Not _inTransaction Then
                    _command.Connection.Close()
                Else
                    ' Lets the next call in the same transaction start from a clean flag.
                    _transactionFailed = False
                End If
                Return True

            Catch oledbEx As OleDbException
                ' The failure flag is set here even when no transaction is active.
                _transactionFailed = True
                Dim eException As DBExceptionService = BuildOleDbException(oledbEx, DBcommand, "OleDbService:ExecuteDTSCommand")
                exceptions.Add(eException)
                eException = Nothing
                Return False
            Catch ex As System.Exception
                ' Failures outside the row loop, such as opening the connection or beginning the
                ' transaction, end up here.
                _transactionFailed = True
                Dim eException As DBExceptionService = BuildException(ex, DBcommand, "OleDbService:ExecuteDTSCommand")
                exceptions.Add(eException)
                eException = Nothing
                Return False
            Finally
                ' This runs after every Return, including the early ones. The connection is closed
                ' and _command released only when no transaction is active.
                If Not _inTransaction Then
                    If Not _command Is Nothing AndAlso _command.Connection.State = ConnectionState.Open Then
                        _command.Connection.Close()
                    End If
                    _command = Nothing
                End If
            End Try

        End Function
#End Region

    End Class
End Namespace

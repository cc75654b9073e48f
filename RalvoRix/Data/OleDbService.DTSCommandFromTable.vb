Imports Microsoft.VisualBasic
Imports System
Imports System.Text
Imports System.Data.OleDb

Imports RalvoRix.Exception
Imports RalvoRix.Exception.ExceptionService
Imports RalvoRix.Enum.EnumerationService
Imports RalvoRix.Common.ValidationService
Imports System.Data

Namespace Data
Partial Friend Class OleDbService

    ' The failed records datatable

    ''' <summary>
    ''' Copies every row of dataTable into DBcommand.TableName and returns True only when the loop
    ''' finishes. With UseTransaction, the first failing row returns False at once. No Commit or
    ''' Rollback happens here, and the connection stays open for the caller to end the transaction.
    ''' </summary>
    Public Function ExecuteDTSCommand(ByVal DBcommand As DBTransferCommand, ByVal dataTable As System.Data.DataTable, ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As Boolean

        ' get the settings
        Dim useTransact As Boolean = DBcommand.UseTransaction
        Dim strSourceFieldName As String = Nothing
        Dim strDestFieldName As String = Nothing
        Dim sbInsertFields As New StringBuilder()
        Dim sbInsertValues As New StringBuilder()
        Dim sbInsertStatement As New StringBuilder()

        Dim insertParam As OleDbParameter = Nothing

        Dim validate As Boolean = True

        Try

            ' check if the source required is null or empty   
            If dataTable Is Nothing Then
                ' A null table is reported as a rule exception and returns before any connection
                ' is opened.
                Dim ex1 As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "The data table supplied is null", "OleDbService Class", DBcommand, "OleDbService:ExecuteDTSCommand")
                exceptions.Add(ex1)
                ex1 = Nothing
                Return False
            End If

            ' now call the build routine to create the command object
            _command = BuildDTSCommand(DBcommand, exceptions)

            ' Next check if we need to use the command if so grab the reference
            If (_command Is Nothing) Then
                ' Without a command there is no connection, so nothing can be written.
                Dim ex3 As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the DTS command", "OleDbService Class", DBcommand, "OleDbService:ExecuteDTSCommand")
                exceptions.Add(ex3)
                ex3 = Nothing
                Return False
            End If

            ' open the connection
            _command.Connection.Open()

            ' do we need a transaction
            If useTransact = True Then
                ' The command is enlisted before any row is written, so every insert and update
                ' belongs to this one transaction.
                _transaction = _command.Connection.BeginTransaction
                _command.Transaction = _transaction
                _inTransaction = True
            Else
                _inTransaction = False
            End If

            ' now create the empty failed records table to fill if required
            FailedRecords = Nothing
            ' Clone copies the schema without rows, so failed rows can be added straight from
            ' ItemArray. The same table object is handed to DBcommand, so the caller sees rows
            ' added later.
            FailedRecords = dataTable.Clone()
            FailedRecords.TableName = DBcommand.Name
            DBcommand.FailedRecords = FailedRecords

            ' cycle through the table records
            For Each row As DataRow In dataTable.Rows

                Try

                    ' Reset for every row so a failure on the previous row does not skip this one.
                    validate = True

                    ' now get the fields we require
                    For Each map As DBFieldMapping In DBcommand.FieldMappings
                        ' Stops checking further mappings once any rule on this row has failed.
                        If validate = False Then Exit For
                        ' check if there are rules for the mappings
                        If Not map.DBRules Is Nothing Then
                            ' also check there are rules
                            If map.DBRules.Count > 0 Then
                                ' now loop through the dbrules and find the one we require
                                For Each rule As DBRule In map.DBRules
                                    If validate = False Then Exit For
                                    ' grab the source and dest field names
                                    strSourceFieldName = map.SourceFieldName
                                    strDestFieldName = map.DestinationFieldName
                                    ' check whether or not we should just set or validate
                                    If rule.RuleType = DBRuleEnum.DefaultValue Then
                                        ' just set the default value if null
                                        If row.IsNull(strSourceFieldName) = True Then
                                            ' The default is written into the source row itself.
                                            ' Later rules on the same mapping validate the
                                            ' defaulted value, so rule order matters, and
                                            ' failed-record copies include the default.
                                            row.Item(strSourceFieldName) = rule.Value
                                        End If
                                    Else
                                        ' validate this field
                                        validate = ValidateRule(rule, strDestFieldName, row.Item(strSourceFieldName), exceptions)
                                        If validate = False Then
                                            ' add the row to the failed records table
                                            Dim targetRow As DataRow = FailedRecords.Rows.Add(row.ItemArray)
                                            Dim errorMsg As String = Nothing

                                            ' Each pass overwrites errorMsg. The row error
                                            ' therefore holds the last message in the collection,
                                            ' the one ValidateRule has just added for this row.
                                            For Each ex As ExceptionService In exceptions
                                                errorMsg = ex.Message + ". "
                                            Next

                                            ' set the row error to the exception message
                                            targetRow.RowError = errorMsg

                                            ' if we have a transaction 
                                            If _inTransaction Then
                                                ' Returning here leaves the connection open, because
                                                ' the Finally block keeps it while _inTransaction is
                                                ' True.
                                                _transactionFailed = True
                                                Return False
                                            Else
                                                ' This only leaves the rule loop. The mapping loop
                                                ' then stops because of the check on validate.
                                                Exit For
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next

                    ' check if any of the rules failed if it has then skip to next record
                    If validate = False Then
                        ' The failed row is already recorded, so no database write is attempted
                        ' for it.
                        validate = True
                        Continue For
                    End If

                    ' clear the parameters
                    _command.Parameters.Clear()

                    ' create new string building objects
                    sbInsertFields = Nothing
                    sbInsertValues = Nothing
                    sbInsertStatement = Nothing
                    ' Fresh builders per row, so text from the previous row's statement cannot
                    ' carry over.
                    sbInsertFields = New StringBuilder()
                    sbInsertValues = New StringBuilder()
                    sbInsertStatement = New StringBuilder()

                    ' Check if we update data after checking values exists
                    If DBcommand.UpdateData = False Then
                        ' create an insert statement for this command, this assumes all keys have to be false for insert
                        sbInsertStatement.Append("Insert Into " + DBcommand.TableName)

                        ' now get the fields we require
                        For Each part As DBFieldMapping In DBcommand.FieldMappings
                            strSourceFieldName = part.SourceFieldName
                            strDestFieldName = part.DestinationFieldName

                            ' check there is information for the mapping
                            If row.IsNull(strSourceFieldName) = False Then
                                sbInsertFields.Append(strDestFieldName + ",")
                                sbInsertValues.Append("?,")

                                ' The "@" name only identifies the parameter. Binding follows the
                                ' order in which parameters are added.
                                insertParam = New OleDbParameter("@" + strDestFieldName, part.FieldDataType)
                                insertParam.Value = row.Item(strSourceFieldName)
                                insertParam.Direction = ParameterDirection.Input

                                ' get param size
                                Select Case part.FieldDataType
                                    Case DbType.String, DbType.StringFixedLength, DbType.AnsiString, DbType.AnsiStringFixedLength
                                        Dim strVal As String = CType(row.Item(strSourceFieldName), String)
                                        ' String parameters are sized to the value's actual
                                        ' length, so "abcd" gives 4 and an empty string gives 0.
                                        insertParam.Size = strVal.Length()
                                    Case DbType.Binary
                                        ' Size is left unset, so the whole value is sent.
                                    Case Else
                                        ' Every other type gets a fixed size of 50.
                                        insertParam.Size = 50
                                End Select

                                _command.Parameters.Add(insertParam)
                                insertParam = Nothing
                            End If
                        Next

                        ' now we've created the insert strings for the command add them to the values to insert
                        Dim insertFields As String = sbInsertFields.Remove(sbInsertFields.Length() - 1, 1).ToString().Insert(0, "(").Insert(sbInsertFields.Length() + 1, ")")
                        Dim insertValues As String = sbInsertValues.Remove(sbInsertValues.Length() - 1, 1).ToString().Insert(0, "(").Insert(sbInsertValues.Length() + 1, ")")
                        ' now create the insert statement
                        sbInsertStatement.Append(insertFields + " Values" + insertValues)

                        ' we need to set the command text and execute the command
                        ' Set the insert statement
                        _command.CommandText = sbInsertStatement.ToString()
                        ' now execute the statement
                        _command.ExecuteNonQuery()


                    Else

                        ' update the values so check we have a primary key value to check for
                        If DBcommand.UpdateKeys Is Nothing = True OrElse DBcommand.UpdateKeys.Count = 0 Then
                            Dim ex1 As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "The primary key for updating the data must be provided", "OledbService Class", DBcommand, "OledbService:ExecuteDTSCommand")
                            exceptions.Add(ex1)
                            ex1 = Nothing
                            Return False
                        End If

                        ' first we need to check if there is a record that matches the PKey values if not then create insert
                        Dim whereClause As String = Nothing
                        Dim selectFields As String = Nothing
                        Dim selectStatement As String = Nothing
                        Dim selectParam As OleDbParameter = Nothing
                        ' The lookup uses its own command on the same connection, so _command's
                        ' parameter list is not disturbed before the insert or update is built.
                        Dim selectCommand As New OleDbCommand
                        Dim objRdr As OleDbDataReader
                        Dim blnExists As Boolean

                        selectCommand.CommandType = CommandType.Text
                        selectCommand.Connection = _command.Connection

                        ' now setup the fields
                        For Each key As DBUpdateKey In DBcommand.UpdateKeys
                            ' target whereClause based on key(s)
                            whereClause = whereClause + key.UpdateDestinationKey + " = ? and "
                            ' target select fields on key(s)
                            selectFields = selectFields + key.UpdateDestinationKey + ", "

                            selectParam = New OleDbParameter("@" + key.UpdateDestinationKey, key.UpdateKeyDataType)
                            selectParam.Direction = ParameterDirection.Input
                            selectParam.Value = row.Item(key.UpdateSourceKey)

                            ' set param size
                            Select Case key.UpdateKeyDataType()
                                ' Same sizing rule as for the field parameters. A string key is
                                ' sized to its current length.
                                Case DbType.String, DbType.StringFixedLength, DbType.AnsiString, DbType.AnsiStringFixedLength
                                    Dim strVal As String = CType(row.Item(key.UpdateSourceKey), String)
                                    selectParam.Size = strVal.Length()
                                Case Else
                                    selectParam.Size = 50
                            End Select

                            selectCommand.Parameters.Add(selectParam)
                        Next

                        ' Strips the trailing " and " (5 characters), so "K1 = ? and K2 = ? and "
                        ' becomes "K1 = ? and K2 = ?".
                        whereClause = whereClause.Remove(whereClause.Length - 5, 5)
                        ' Strips the trailing ", " so the select list ends with the last key
                        ' column.
                        selectFields = selectFields.Remove(selectFields.Length - 2, 2)

                        selectStatement = "Select " + selectFields + " From " + DBcommand.TableName + " Where " + whereClause

                        selectCommand.CommandText = selectStatement

                        ' While a transaction is pending on the connection, OleDb requires every
                        ' command on that connection to carry it. Otherwise this lookup would
                        ' fail.
                        If Not _transaction Is Nothing AndAlso DBcommand.UseTransaction Then selectCommand.Transaction = Me.Transaction

                        ' The reader is closed before any ExecuteNonQuery because the connection
                        ' cannot run another command while a reader is open on it.
                        objRdr = selectCommand.ExecuteReader(CommandBehavior.SingleRow)
                        blnExists = objRdr.HasRows()
                        objRdr.Close()
                        selectCommand.Dispose()

                        ' No row matched the keys, so this path builds the same insert as the
                        ' plain insert mode.
                        If blnExists = False Then
                            ' Perform an insert
                            ' create an insert statement for this command, this assumes all keys have to be false for insert
                            sbInsertStatement.Append("Insert Into " + DBcommand.TableName)

                            ' now get the fields we require
                            For Each part As DBFieldMapping In DBcommand.FieldMappings
                                strSourceFieldName = part.SourceFieldName
                                strDestFieldName = part.DestinationFieldName

                                ' check there is information for the mapping
                                If row.IsNull(strSourceFieldName) = False Then
                                    sbInsertFields.Append(strDestFieldName + ",")
                                    sbInsertValues.Append("?,")

                                    insertParam = New OleDbParameter("@" + strDestFieldName, part.FieldDataType)
                                    insertParam.Value = row.Item(strSourceFieldName)
                                    insertParam.Direction = ParameterDirection.Input

                                    ' get param size from values
                                    Select Case part.FieldDataType
                                        Case DbType.String, DbType.StringFixedLength, DbType.AnsiString, DbType.AnsiStringFixedLength
                                            Dim strVal As String = CType(row.Item(strSourceFieldName), String)
                                            insertParam.Size = strVal.Length()
                                        Case DbType.Binary
                                            ' Size is left unset, so the whole value is sent.
                                        Case Else
                                            insertParam.Size = 50
                                    End Select

                                    _command.Parameters.Add(insertParam)
                                    insertParam = Nothing
                                End If
                            Next

                            ' now we've created the insert strings for the command add them to the values to insert
                            Dim insertFields As String = sbInsertFields.Remove(sbInsertFields.Length() - 1, 1).ToString().Insert(0, "(").Insert(sbInsertFields.Length() + 1, ")")
                            Dim insertValues As String = sbInsertValues.Remove(sbInsertValues.Length() - 1, 1).ToString().Insert(0, "(").Insert(sbInsertValues.Length() + 1, ")")
                            ' now create the insert statement
                            sbInsertStatement.Append(insertFields + " Values" + insertValues)

                            ' we need to set the command text and execute the command
                            ' Set the insert statement
                            _command.CommandText = sbInsertStatement.ToString()
                            ' now execute the statement
                            _command.ExecuteNonQuery()

                        Else
                            ' perform an update
                            ' get an update string
                            sbInsertStatement.Append("Update " + DBcommand.TableName + " SET ")
                            ' now get the fields we require
                            For Each part As DBFieldMapping In DBcommand.FieldMappings
                                strSourceFieldName = part.SourceFieldName
                                strDestFieldName = part.DestinationFieldName
                                ' check there is information for the mapping
                                If row.IsNull(strSourceFieldName) = False Then
                                    ' Each non-null field becomes "Column=?", and its parameter is
                                    ' appended in the same order.
                                    sbInsertFields.Append(strDestFieldName + "=?,")

                                    insertParam = New OleDbParameter("@" + strDestFieldName, part.FieldDataType)
                                    insertParam.Value = row.Item(strSourceFieldName)
                                    insertParam.Direction = ParameterDirection.Input

                                    ' set param size
                                    Select Case part.FieldDataType()
                                        Case DbType.String, DbType.StringFixedLength, DbType.AnsiString, DbType.AnsiStringFixedLength
                                            Dim strVal As String = CType(row.Item(strSourceFieldName), String)
                                            insertParam.Size = strVal.Length()
                                        Case DbType.Binary
                                            ' Size is left unset, so the whole value is sent.
                                        Case Else
                                            insertParam.Size = 50
                                    End Select

                                    _command.Parameters.Add(insertParam)
                                    insertParam = Nothing
                                End If
                            Next

                            ' now we've created the update string for the command
                            Dim insertFields As String = sbInsertFields.ToString().Remove(sbInsertFields.Length - 1, 1)

                            ' now create the update statement
                            sbInsertStatement.Append(insertFields)

                            ' add the where clause
                            whereClause = " Where "
                            ' The key parameters are added after the SET parameters because the
                            ' WHERE markers come after the SET markers in the text. Adding them
                            ' earlier would bind key values to columns.
                            For Each key As DBUpdateKey In DBcommand.UpdateKeys
                                ' target whereClause based on key(s)
                                whereClause = whereClause + key.UpdateDestinationKey + " = ? and "

                                ' add the key parameter
                                insertParam = New OleDbParameter("@" + key.UpdateDestinationKey, key.UpdateKeyDataType)
                                insertParam.Direction = ParameterDirection.Input
                                insertParam.Value = row.Item(key.UpdateSourceKey)

                                ' set param size
                                Select Case key.UpdateKeyDataType()
                                    Case DbType.String, DbType.StringFixedLength, DbType.AnsiString, DbType.AnsiStringFixedLength
                                        Dim strVal As String = CType(row.Item(key.UpdateSourceKey), String)
                                        insertParam.Size = strVal.Length()
                                    Case Else
                                        insertParam.Size = 50
                                End Select

                                _command.Parameters.Add(insertParam)
                            Next

                            ' Same 5-character trim of the trailing " and " as in the lookup
                            ' query.
                            whereClause = whereClause.Remove(whereClause.Length - 5, 5)

                            sbInsertStatement.Append(whereClause)

                            ' we need to set the command text and execute the command
                            ' Set the update statement
                            _command.CommandText = sbInsertStatement.ToString()
                            ' now execute the statement
                            _command.ExecuteNonQuery()

                        End If

                    End If

                Catch rowOleEx As OleDbException

                    ' log the exception and add the row to the failed records
                    Dim DBrowOleEx As DBExceptionService = BuildOleDbException(rowOleEx, DBcommand, "OleDbService:ExecuteBatchCommand")
                    ' In non-transaction mode, the failure is logged and the loop continues with
                    ' the next row.
                    exceptions.Add(DBrowOleEx)
                    DBrowOleEx = Nothing

                    ' The failed copy keeps the row's values, including any defaults applied
                    ' above.
                    Dim failedOleRow As DataRow = FailedRecords.Rows.Add(row.ItemArray)
                    failedOleRow.RowError = rowOleEx.Message

                    ' if we have a transaction stop here
                    If _inTransaction Then
                        ' In a transaction, one failed row ends the whole call. Rows already
                        ' written stay pending in the open transaction.
                        _transactionFailed = True
                        Return False
                    End If

                Catch rowEx As System.Exception

                    ' log the exception and add the row to the failed records
                    Dim DBrowEx As DBExceptionService = BuildException(rowEx, DBcommand, "ExecuteBatchCommand")
                    exceptions.Add(DBrowEx)
                    DBrowEx = Nothing

                    Dim failedRow As DataRow = FailedRecords.Rows.Add(row.ItemArray)
                    failedRow.RowError = rowEx.Message

                    ' if we have a transaction stop here
                    If _inTransaction Then
                        ' Same rule as for database errors. Any row failure inside a transaction
                        ' ends the call.
                        _transactionFailed = True
                        Return False
                    End If

                End Try

            Next

            ' close the connection if not in a transaction
            If Not _inTransaction Then
                ' Without a transaction every write is already final, so the connection can be
                ' closed.
                _command.Connection.Close()
            Else
                ' Reaching this point means no row failed inside the transaction. The connection
                ' stays open for the caller to commit.
                _transactionFailed = False
            End If

            ' return true (only gets here if successful)
            Return True

        Catch exolEx As OleDbException

            ' exception handling routine to log to exceptions object and append to DB Exceptions collection
            ' set the transaction failed
            _transactionFailed = True

            ' now call the parser routine to return a DBException object
            Dim DBexolEx As DBExceptionService = BuildOleDbException(exolEx, DBcommand, "OleDbService:ExecuteActionCommand")

            ' add the exception to the collection
            exceptions.Add(DBexolEx)
            DBexolEx = Nothing
            Return False

        Catch genEx As System.Exception

            ' exception handling routine to log to exceptions object and append to DB Exceptions collection
            ' set the transaction failed
            _transactionFailed = True

            ' now call the parser routine to return a DBException object
            Dim DBex As DBExceptionService = BuildException(genEx, DBcommand, "OleDbService:ExecuteActionCommand")

            ' add the exception to the collection
            exceptions.Add(DBex)
            DBex = Nothing
            Return False

        Finally
            ' In transaction mode, the connection and _command are kept alive so the caller can
            ' commit or roll back. Only the non-transaction path closes and releases them.
            If Not _inTransaction Then
                If Not _command Is Nothing AndAlso _command.Connection.State = ConnectionState.Open Then
                    _command.Connection.Close()
                End If
                _command = Nothing
            End If
        End Try

    End Function

End Class

End Namespace

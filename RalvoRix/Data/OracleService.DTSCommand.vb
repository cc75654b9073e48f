' Copies rows from a source query into an Oracle table, running per-column rules on each row and
' then inserting it or, when update mode is on, updating or inserting it depending on whether its
' key already exists. The source rows come from DataService; the shared fields _command,
' _transaction, _inTransaction and _transactionFailed carry the connection and transaction state
' across the row loop and out to the caller. Rows that fail a rule or a database call are copied
' into FailedRecords, which is also handed back on the command object. Without a transaction, a
' failing row is recorded and skipped and the connection is closed at the end. With a transaction,
' the first failure marks it failed and returns False with the connection left open.
Imports System.Data
Imports Microsoft.VisualBasic
Imports System.Data.OracleClient
Imports System.Text
Imports RalvoRix.Common
Imports RalvoRix.[Enum]
Imports RalvoRix.Exception
Imports RalvoRix.Enum.EnumerationService

Namespace Data
   Partial Friend Class OracleService

#Region "Class Variables"

#End Region

      ''' <summary>
      ''' Returns True when the loop over all source rows finishes, and False when setup fails, keys
      ''' are missing in update mode, or any row fails while a transaction is in use. Every error is
      ''' appended to exceptions rather than thrown.
      ''' </summary>
      Public Function ExecuteDTSCommand(ByVal DBcommand As DBTransferCommand, ByVal exceptions As ExceptionCollection) As Boolean

         ' Read once up front so the Finally block and the row loop see a fixed choice, while
         ' _inTransaction records what was actually started.
         Dim useTransaction As Boolean = DBcommand.UseTransaction
         Dim sourceColumn As String = Nothing
         Dim destinationColumn As String = Nothing

         Dim strSQL As New StringBuilder
         Dim fieldList As New StringBuilder
         Dim parmList As New StringBuilder
         Dim p As OracleParameter = Nothing
         Try
            Dim dataService As New DataService
            Dim sourceData As DataSet = Nothing
            ' The whole source result set is loaded into memory before any destination write, so
            ' the source and destination connections are never used at the same time.
            sourceData = dataService.ExecuteSelectCommand(DBcommand.SourceCommand, exceptions)
            If sourceData Is Nothing Then
               ' A missing result set is reported only when the select call left exceptions
               ' behind; a general rule exception is then added to them.
               If exceptions.Count > 0 Then
                  Dim ex As DBExceptionService

                  ex = BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the data for the source command", "OracleService Class", DBcommand, "OracleService:ExecuteDTSCommand")
                  exceptions.Add(ex)
                  ex = Nothing
                  Return False
               End If
            End If

            ' _command is a shared field reused for every row's insert or update; only its text
            ' and parameters change per row.
            _command = BuildDTSCommand(DBcommand, exceptions)
            If _command Is Nothing Then
               Dim ex As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the DTS command", "OracleService Class", DBcommand, "OracleService:ExecuteDTSCommand")
               exceptions.Add(ex)
               ex = Nothing
               Return False
            End If
            _command.Connection.Open()
            ' Beginning the transaction on the opened connection and attaching it to _command
            ' keeps all row writes in one unit of work.
            If useTransaction Then
               _transaction = _command.Connection.BeginTransaction
               _command.Transaction = _transaction
               _inTransaction = True
            Else
               _inTransaction = False
            End If
            FailedRecords = Nothing
            ' For XML sources a named table can be picked from the DataSet; every other provider
            ' always uses the first table.
            If DBcommand.SourceCommand.ProviderType = EnumerationService.ProviderEnum.XML Then
               If DBcommand.SourceTable IsNot Nothing AndAlso DBcommand.SourceTable <> String.Empty Then
                  sourceTable = sourceData.Tables(DBcommand.SourceTable)
               Else
                  sourceTable = sourceData.Tables(0)
               End If
            Else
               sourceTable = sourceData.Tables(0)
            End If
            ' Clone copies the source table's columns with no rows, so failed rows can be added
            ' with their ItemArray unchanged.
            FailedRecords = sourceTable.Clone
            FailedRecords.TableName = DBcommand.Name
            ' Handing the table to the command object lets the caller inspect rejected rows and
            ' their RowError text after the call.
            DBcommand.FailedRecords = FailedRecords

            ' Each row has its own Try, so a database error on one row does not end the loop
            ' unless a transaction is active.
            For Each row As DataRow In sourceTable.Rows
               Try
                  Dim isOK As Boolean = True
                  For Each mapping As DBFieldMapping In DBcommand.FieldMappings
                     ' Once one rule fails, the remaining mappings and rules for this row are
                     ' skipped.
                     If Not isOK Then
                        Exit For
                     Else
                        If mapping.DBRules IsNot Nothing AndAlso mapping.DBRules.Count > 0 Then
                           For Each rule As DBRule In mapping.DBRules
                              If Not isOK Then
                                 Exit For
                              Else
                                 sourceColumn = mapping.SourceFieldName
                                 destinationColumn = mapping.DestinationFieldName
                                 ' A DefaultValue rule writes into the source row itself, so later
                                 ' rules and the insert both see the filled-in value, and the
                                 ' source DataTable is changed as well.
                                 If rule.RuleType = EnumerationService.DBRuleEnum.DefaultValue Then
                                    If row.IsNull(sourceColumn) Then
                                       row.Item(sourceColumn) = rule.Value
                                    End If
                                 Else
                                    ' Every other rule type is decided by ValidationService, which
                                    ' receives the destination column name for its messages and
                                    ' the raw source value.
                                    isOK = ValidationService.ValidateRule(rule, destinationColumn, row.Item(sourceColumn), exceptions)
                                    If Not isOK Then
                                       Dim row1 As DataRow
                                       ' The rejected row is copied, not moved, so the source
                                       ' table is left intact.
                                       row1 = FailedRecords.Rows.Add(row.ItemArray)
                                       Dim errMessage As String = Nothing
                                       For Each ex As ExceptionService In exceptions
                                          errMessage = ex.Message & ". "
                                       Next
                                       row1.RowError = errMessage
                                       ' Exit For only leaves the rule loop; the mapping loop then
                                       ' sees isOK as False and stops too. Inside a transaction
                                       ' the whole run ends at once.
                                       If Not _inTransaction Then
                                          Exit For
                                       Else
                                          _transactionFailed = True
                                          Return False
                                       End If
                                    End If
                                 End If
                              End If
                           Next
                        End If
                     End If
                  Next
                  ' A rejected row is not written; the loop moves on to the next source row.
                  If Not isOK Then
                     isOK = True
                     Continue For
                  End If
                  ' Parameters from the previous row must be cleared because the same command
                  ' object is reused and the parameter names repeat.
                  _command.Parameters.Clear()
                  ' The builders are recreated for each row because Remove changes them in place
                  ' when the column lists are closed off.
                  strSQL = Nothing
                  fieldList = Nothing
                  parmList = Nothing
                  strSQL = New StringBuilder
                  fieldList = New StringBuilder
                  parmList = New StringBuilder
                  If Not DBcommand.UpdateData Then
                     'insert data
                     strSQL.Append("Insert Into " & DBcommand.TableName)
                     For Each mapping As DBFieldMapping In DBcommand.FieldMappings
                        sourceColumn = mapping.SourceFieldName
                        destinationColumn = mapping.DestinationFieldName
                        ' Null source values are left out of the column list entirely, so the
                        ' database applies its own default or NULL for those columns.
                        If Not row.IsNull(sourceColumn) Then
                           fieldList.Append(destinationColumn & ",")
                           parmList.Append(":p" & destinationColumn & ",")
                           ' DateTime columns are bound as OracleType.DateTime explicitly; other
                           ' types pass the mapping's DbType through.
                           If mapping.FieldDataType = DbType.DateTime Then
                              p = New OracleParameter(":p" & destinationColumn, OracleType.DateTime)
                           Else
                              p = New OracleParameter(":p" & destinationColumn, mapping.FieldDataType)
                           End If
                           p.Value = row.Item(sourceColumn)
                           p.Direction = ParameterDirection.Input
                           ' String parameters are sized to the value's length; for example
                           ' "Smith" gives a size of 5.
                           Select Case mapping.FieldDataType
                              Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
                                 Dim v As String
                                 v = row.Item(sourceColumn)
                                 ' String and binary sizes are set from the actual value length.
                                 ' Every other type gets a fixed size of 50.
                                 p.Size = v.Length
                              Case DbType.Binary
                                 ' Size is left unset, so the whole value is sent.
                              Case Else
                                 p.Size = 50
                           End Select
                           _command.Parameters.Add(p)
                           p = Nothing
                        End If
                     Next 'mapping
                     Dim fieldNames As String
                     ' With fieldList "A,B," the trailing comma is removed to give "A,B", then "("
                     ' is put in front and ")" at index 4 to give "(A,B)"; the second Insert uses
                     ' the new length after Remove.
                     fieldNames = fieldList.Remove(fieldList.Length - 1, 1).ToString.Insert(0, "(").Insert(fieldList.Length + 1, ")")
                     Dim parmNames As String
                     ' The parameter list is closed off the same way, giving for example
                     ' "(:pA,:pB)", so names line up one to one with the columns.
                     parmNames = parmList.Remove(parmList.Length - 1, 1).ToString.Insert(0, "(").Insert(parmList.Length + 1, ")")
                     strSQL.Append(fieldNames & " Values" & parmNames)
                     _command.CommandText = strSQL.ToString
                     _command.ExecuteNonQuery()
                     ' In plain insert mode nothing else is done for the row; the update branch
                     ' below is skipped.
                     Continue For 'insert is done move to the next

                  Else 'if Update keys
                     ' Update mode needs at least one key to build the existence check and WHERE
                     ' clause; without one the whole run stops with False.
                     If DBcommand.UpdateKeys Is Nothing OrElse DBcommand.UpdateKeys.Count = 0 Then
                        Dim ex As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "The primary key for updating the data must be provided", "OracleService Class", DBcommand, "OracleService:ExecuteDTSCommand")
                        exceptions.Add(ex)
                        ex = Nothing
                        Return False
                     Else
                        ' UPDATE OR INSERT
                        'check if the key exist first
                        Dim whereClause As String = Nothing
                        Dim returnedKeys As String = Nothing
                        Dim selectStatement As String = Nothing
                        Dim returnedResult As OracleDataReader = Nothing
                        Dim idParm As OracleParameter = Nothing
                        ' A separate command is used for the existence check so _command's
                        ' parameters for the write are not disturbed; it shares the same open
                        ' connection.
                        Dim checkCmd As New OracleCommand
                        checkCmd.CommandType = CommandType.Text
                        checkCmd.Connection = _command.Connection

                        For Each key As DBUpdateKey In DBcommand.UpdateKeys
                           ' Each key adds "KEY = :pKEY and "; the last " and " is cut off after
                           ' the loop.
                           whereClause &= key.UpdateDestinationKey & " = :p" & key.UpdateDestinationKey & " and "
                           returnedKeys &= key.UpdateDestinationKey & ", "
                           If key.UpdateKeyDataType = DbType.DateTime Then
                              idParm = New OracleParameter(":p" & key.UpdateDestinationKey, OracleType.DateTime)
                           Else
                              idParm = New OracleParameter(":p" & key.UpdateDestinationKey, key.UpdateKeyDataType)
                           End If
                           idParm.Direction = ParameterDirection.Input
                           ' Key values are read from the source column named by UpdateSourceKey
                           ' but compared against the destination column named by
                           ' UpdateDestinationKey.
                           idParm.Value = row.Item(key.UpdateSourceKey)
                           Select Case key.UpdateKeyDataType
                              Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
                                 Dim idValue As String
                                 idValue = row.Item(key.UpdateSourceKey)
                                 idParm.Size = idValue.Length
                              Case Else
                                 idParm.Size = 50
                           End Select
                           checkCmd.Parameters.Add(idParm)
                        Next

                        ' Removing 5 characters drops the trailing " and ", so "ID = :pID and "
                        ' becomes "ID = :pID".
                        whereClause = whereClause.Remove(whereClause.Length - 5, 5)
                        ' Removing 2 characters drops the trailing ", " from the list of key
                        ' columns to select.
                        returnedKeys = returnedKeys.Remove(returnedKeys.Length - 2, 2)
                        selectStatement = "Select " & returnedKeys & " From " & DBcommand.TableName & " Where " & whereClause
                        checkCmd.CommandText = selectStatement
                        ' The check joins the service's Transaction only when one exists and this
                        ' command asked for one, so it can see rows this run has already written.
                        If _transaction IsNot Nothing Then
                           If DBcommand.UseTransaction Then
                              checkCmd.Transaction = Me.Transaction
                           End If
                        End If

                        ' Only whether any matching row exists matters, so SingleRow is enough and
                        ' the reader is closed at once, before _command runs on the same
                        ' connection.
                        returnedResult = checkCmd.ExecuteReader(CommandBehavior.SingleRow)
                        Dim hasRow As Boolean
                        hasRow = returnedResult.HasRows
                        returnedResult.Close()
                        checkCmd.Dispose()
                        ' No existing row with these keys means the row is inserted, following the
                        ' same steps as plain insert mode.
                        If Not hasRow Then

                           'perform insert
                           strSQL.Append("Insert Into " & DBcommand.TableName)
                           For Each mapping As DBFieldMapping In DBcommand.FieldMappings
                              sourceColumn = mapping.SourceFieldName
                              destinationColumn = mapping.DestinationFieldName
                              If Not row.IsNull(sourceColumn) Then
                                 fieldList.Append(destinationColumn & ",")
                                 parmList.Append(":p" & destinationColumn & ",")
                                 If mapping.FieldDataType = DbType.DateTime Then
                                    p = New OracleParameter(":p" & destinationColumn, OracleType.DateTime)
                                 Else
                                    p = New OracleParameter(":p" & destinationColumn, mapping.FieldDataType)
                                 End If
                                 p.Value = row.Item(sourceColumn)
                                 p.Direction = ParameterDirection.Input
                                 Select Case mapping.FieldDataType
                                    Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
                                       Dim v As String
                                       v = row.Item(sourceColumn)
                                       p.Size = v.Length
                                    Case DbType.Binary
                                       ' Size is left unset, so the whole value is sent.
                                    Case Else
                                       p.Size = 50
                                 End Select

                                 _command.Parameters.Add(p)
                                 p = Nothing
                              End If
                           Next 'mapping
                           Dim fieldNames As String
                           ' Same closing of the lists as in plain insert mode, giving "(A,B)" and
                           ' "(:pA,:pB)".
                           fieldNames = fieldList.Remove(fieldList.Length - 1, 1).ToString.Insert(0, "(").Insert(fieldList.Length + 1, ")")
                           Dim parmNames As String
                           parmNames = parmList.Remove(parmList.Length - 1, 1).ToString.Insert(0, "(").Insert(parmList.Length + 1, ")")
                           strSQL.Append(fieldNames & " Values" & parmNames)
                           _command.CommandText = strSQL.ToString
                           _command.ExecuteNonQuery()
                        Else
                           'perform update
                           strSQL.Append("Update " & DBcommand.TableName & " SET ")
                           For Each mapping As DBFieldMapping In DBcommand.FieldMappings
                              sourceColumn = mapping.SourceFieldName
                              destinationColumn = mapping.DestinationFieldName
                              Dim keyExist As Boolean = False
                              For Each k As DBUpdateKey In DBcommand.UpdateKeys
                                 ' Key columns are matched without regard to case and left out of
                                 ' the SET list, so each key parameter is added once, by the WHERE
                                 ' loop below.
                                 If k.UpdateDestinationKey.ToUpper = destinationColumn.ToUpper Then
                                    keyExist = True
                                    Exit For
                                 End If
                              Next
                              If Not keyExist Then
                                 If Not row.IsNull(sourceColumn) Then
                                    ' Each column adds "COL=:pCOL,"; the trailing comma is removed
                                    ' after the loop.
                                    fieldList.Append(destinationColumn & "=:p" & destinationColumn & ",")
                                    If mapping.FieldDataType = DbType.DateTime Then
                                       p = New OracleParameter(":p" & destinationColumn, OracleType.DateTime)
                                    Else
                                       p = New OracleParameter(":p" & destinationColumn, mapping.FieldDataType)

                                    End If
                                    p.Value = row.Item(sourceColumn)
                                    p.Direction = ParameterDirection.Input
                                    Select Case mapping.FieldDataType
                                       Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
                                          Dim v As String
                                          v = row.Item(sourceColumn)
                                          p.Size = v.Length
                                       Case DbType.Binary
                                          ' Size is left unset, so the whole value is sent.
                                       Case Else
                                          p.Size = 50
                                    End Select

                                    _command.Parameters.Add(p)
                                    p = Nothing
                                 End If
                              End If
                           Next 'mapping
                           Dim fieldNames As String
                           fieldNames = fieldList.ToString
                           ' Remove with one argument drops everything from the last character on,
                           ' which is the trailing comma, giving for example
                           ' "NAME=:pNAME,AGE=:pAGE".
                           fieldNames = fieldNames.Remove(fieldList.Length - 1)
                           strSQL.Append(fieldNames)
                           ' The WHERE text is rebuilt here because the check query's clause had
                           ' no leading " Where ".
                           whereClause = " Where "
                           For Each k As DBUpdateKey In DBcommand.UpdateKeys
                              whereClause &= k.UpdateDestinationKey & " = :p" & k.UpdateDestinationKey & " and "
                              If k.UpdateKeyDataType = DbType.DateTime Then
                                 idParm = New OracleParameter(":p" & k.UpdateDestinationKey, OracleType.DateTime)
                              Else
                                 idParm = New OracleParameter(":p" & k.UpdateDestinationKey, k.UpdateKeyDataType)
                              End If
                              idParm.Direction = ParameterDirection.Input
                              ' Key parameters go onto _command after the SET parameters, using
                              ' the same ":p" names as in the WHERE text.
                              idParm.Value = row.Item(k.UpdateSourceKey)
                              Select Case k.UpdateKeyDataType
                                 Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
                                    Dim v As String
                                    v = row.Item(k.UpdateSourceKey)
                                    idParm.Size = v.Length
                                 Case Else
                                    idParm.Size = 50
                              End Select

                              _command.Parameters.Add(idParm)

                           Next 'update key
                           ' Drops the trailing " and " exactly as in the existence check.
                           whereClause = whereClause.Remove(whereClause.Length - 5, 5)
                           strSQL.Append(whereClause)
                           _command.CommandText = strSQL.ToString
                           _command.ExecuteNonQuery()

                        End If
                     End If
                  End If
               Catch ex As OracleException
                  ' A database error on one row is logged, and the row is copied into
                  ' FailedRecords with the provider's message as its RowError.
                  Dim exception As DBExceptionService = BuildOracleException(ex, DBcommand, "OracleService:ExecuteBatchCommand")
                  exceptions.Add(exception)
                  exception = Nothing
                  Dim row1 As DataRow
                  row1 = FailedRecords.Rows.Add(row.ItemArray)
                  row1.RowError = ex.Message
                  ' Outside a transaction the empty branch lets the loop go on to the next row;
                  ' inside one, the run stops and marks the transaction failed.
                  If Not _inTransaction Then
                  Else
                     _transactionFailed = True
                     Return False
                  End If
               Catch ex As System.Exception
                  ' Any other error on a row is handled the same way as a database error.
                  Dim exception As DBExceptionService = BuildException(ex, DBcommand, "ExecuteBatchCommand")
                  exceptions.Add(exception)
                  exception = Nothing
                  Dim row1 As DataRow
                  row1 = FailedRecords.Rows.Add(row.ItemArray)
                  row1.RowError = ex.Message
                  If Not _inTransaction Then
                  Else
                     _transactionFailed = True
                     Return False
                  End If
               End Try
            Next
            ' Outside a transaction the connection is closed here. Inside one it stays open and
            ' _transactionFailed is cleared, so the caller sees a transaction with no failed rows.
            If Not _inTransaction Then
               _command.Connection.Close()
            Else
               _transactionFailed = False
            End If
            Return True
         Catch ex As OracleException
            ' Errors outside the row loop, such as opening the connection or reading the source
            ' table, always mark the transaction failed and return False.
            _transactionFailed = True
            Dim exception As DBExceptionService = BuildOracleException(ex, DBcommand, "OracleService:ExecuteActionCommand")
            exceptions.Add(exception)
            exception = Nothing
            Return False
         Catch ex As System.Exception
            _transactionFailed = True
            Dim exception As DBExceptionService = BuildException(ex, DBcommand, "OracleService:ExecuteActionCommand")
            exceptions.Add(exception)
            exception = Nothing
            Return False
         Finally
            ' Connection and command are released only when no transaction is pending, because an
            ' open transaction needs both to stay alive. The state check avoids closing a
            ' connection that is already closed.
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

   End Class

End Namespace

' Loads the rows of a DataTable into an Oracle table described by a DBTransferCommand, issuing one
' parameterised statement per row. Each row first passes through the rules of each field mapping:
' default-value rules fill null source columns and other rules validate them. A row that fails is
' copied, with an error text, into a failed-records table and skipped, or it ends the whole call
' when a transaction is in use. Valid rows are inserted, or, when UpdateData is set, a key lookup
' chooses between insert and update. The method shares _command, _transaction, _inTransaction and
' _transactionFailed with the rest of the partial class, and in transaction mode it leaves the
' connection open and the transaction neither committed nor rolled back.
Imports System.Text
Imports System.Data.OracleClient

Imports System.Array
Imports RalvoRix.DataSet
Imports Microsoft.VisualBasic
Imports RalvoRix.Enum.EnumerationService

Namespace Data
Partial Friend Class OracleService

#Region "Private Variables"
#End Region

#Region "Public Variables"
#End Region

#Region "Public Functions"

	''' <summary>
	''' Returns True once every row has been handled, even when some rows landed in FailedRecords
	''' outside a transaction. Returns False for a null table, a command that could not be built,
	''' missing update keys, any row failure inside a transaction, or an error outside the row loop;
	''' each error is appended to exceptions.
	''' </summary>
	Public Function ExecuteDTSCommand(ByVal DBcommand As DBTransferCommand, ByVal dataTable As DataTable, ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As Boolean

		Dim useTransaction As Boolean
		useTransaction = DBcommand.UseTransaction
		Dim dbFieldMapping As DBFieldMapping

		Dim destinationField As String = Nothing
		Dim sourceField As String = Nothing
		Dim commandTextInsert As New StringBuilder
		Dim commandTextFieldNames As New StringBuilder
		Dim commandTextValueNames As New StringBuilder
		Dim dbp As OracleParameter = Nothing

		Try
			If dataTable Is Nothing Then
				Dim dbException As RalvoRix.Exception.DBExceptionService
				dbException = BuildRuleException(ExceptionNumberType.GeneralException, "The data table supplied is null", "OracleService Class", DBcommand, "OracleService:ExecuteDTSCommand")
				exceptions.Add(dbException)
				dbException = Nothing
				Return False
			End If

			' The built command is stored in the shared _command, and the same connection and
			' command object are reused for every row.
			_command = BuildDTSCommand(DBcommand, exceptions)
			If _command Is Nothing Then
				Dim dbException As RalvoRix.Exception.DBExceptionService
				dbException = BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the DTS command", "OracleService Class", DBcommand, "OracleService:ExecuteDTSCommand")
				exceptions.Add(dbException)
				dbException = Nothing
				Return False
			End If

			_command.Connection.Open()

			' In transaction mode every row's statement shares one transaction, and the first
			' failing row stops the whole load.
			If useTransaction Then
				_transaction = _command.Connection.BeginTransaction()
				_command.Transaction = _transaction
				_inTransaction = True
			Else
				_inTransaction = False
			End If

			FailedRecords = Nothing
			' Clone copies only the schema, so whole rows can later be added through ItemArray.
			' The same table is handed to DBcommand so the caller can read the rejected rows.
			FailedRecords = dataTable.Clone
			FailedRecords.TableName = DBcommand.Name
			DBcommand.FailedRecords = FailedRecords
			'Validate the row against the rules for exceptions
			For Each row As DataRow In dataTable.Rows
				Try
					Dim goodRec As Boolean = True
					' Mappings and their rules are checked in order; once goodRec is False the
					' remaining rules and mappings for this row are skipped.
					For Each dbFieldMapping In DBcommand.FieldMappings
						If Not goodRec Then Exit For
						If Not dbFieldMapping.DBRules Is Nothing AndAlso dbFieldMapping.DBRules.Count > 0 Then
							Dim dbRuleTest As DBRule
							For Each dbRuleTest In dbFieldMapping.DBRules
								If Not goodRec Then Exit For
								sourceField = dbFieldMapping.SourceFieldName
								destinationField = dbFieldMapping.DestinationFieldName

								If dbRuleTest.RuleType = RalvoRix.Enum.EnumerationService.DBRuleEnum.DefaultValue Then
									If row.IsNull(sourceField) Then
										' The default is written into the caller's row itself, so
										' the later insert or update picks it up and the source
										' DataTable is changed.
										row(sourceField) = dbRuleTest.Value
									End If
								Else
									goodRec = RalvoRix.Common.ValidationService.ValidateRule(dbRuleTest, destinationField, row(sourceField), exceptions)
									If Not goodRec Then
										Dim dRow As DataRow = FailedRecords.Rows.Add(row.ItemArray)
										Dim errMsg As String = Nothing
										' Each pass replaces errMsg, so RowError gets only the
										' message of the last exception in the whole collection,
										' followed by ". ".
										For Each ex As RalvoRix.Exception.ExceptionService In exceptions
											errMsg = ex.Message & ". "
										Next
										dRow.RowError = errMsg
										' Outside a transaction the rule loop ends here and the
										' check at the top of the mapping loop ends that loop too;
										' inside one, the call stops at once.
										If Not _inTransaction Then
											Exit For
										Else : _transactionFailed = True
											Return False
										End If
									End If
								End If
							Next
						End If
					Next

					If Not goodRec Then
						goodRec = True
					Else
						' _command is reused for each row, so the previous row's parameters must
						' be removed first.
						_command.Parameters.Clear()

						commandTextInsert = Nothing
						commandTextFieldNames = Nothing
						commandTextValueNames = Nothing

						commandTextInsert = New StringBuilder
						commandTextFieldNames = New StringBuilder
						commandTextValueNames = New StringBuilder

						If Not DBcommand.UpdateData Then
							commandTextInsert.Append("Insert Into " & DBcommand.TableName)

							For Each dbFieldMapping In DBcommand.FieldMappings
								sourceField = dbFieldMapping.SourceFieldName
								destinationField = dbFieldMapping.DestinationFieldName
								' Null source columns are left out of both the column list and the
								' values list, so the table's own default or null applies to them.
								If Not row.IsNull(sourceField) Then
									commandTextFieldNames.Append(destinationField & ",")
									commandTextValueNames.Append(":p" & destinationField & ",")

									' DateTime is bound with OracleType.DateTime; every other type
									' is passed on as its DbType.
									If dbFieldMapping.FieldDataType = DbType.DateTime Then
										dbp = New OracleParameter(":p" & destinationField, OracleType.DateTime)
									Else
										dbp = New OracleParameter(":p" & destinationField, dbFieldMapping.FieldDataType)
									End If
									dbp.Value = row(sourceField)
									dbp.Direction = ParameterDirection.Input

									' Strings and binary values are sized to the value's current
									' length. Every other type gets a fixed size of 50.
									Select Case dbFieldMapping.FieldDataType
										Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
											' A string of length 0 gives a parameter size of 0.
											Dim temp As String = row(sourceField)
											dbp.Size = temp.Length
										Case DbType.Binary
											' Size is left unset, so the whole value is sent.
										Case Else
											dbp.Size = 50
									End Select
									_command.Parameters.Add(dbp)
									dbp = Nothing
								End If
							Next

							' For "A,B," the trailing comma is removed to give "A,B", "(" is put
							' in front, and ")" is inserted at the new length plus one, giving
							' "(A,B)". If every mapped column is null the builder is empty, Remove
							' gets -1 and throws, and the per-row catch records the row.
							Dim fieldNames As String = commandTextFieldNames.Remove(commandTextFieldNames.Length - 1, 1).ToString.Insert(0, "(").Insert(commandTextFieldNames.Length + 1, ")")
							Dim valueNames As String = commandTextValueNames.Remove(commandTextValueNames.Length - 1, 1).ToString.Insert(0, "(").Insert(commandTextValueNames.Length + 1, ")")

							commandTextInsert.Append(fieldNames & " Values" & valueNames)

							' A typical result is "Insert Into T(A,B) Values(:pA,:pB)".
							_command.CommandText = commandTextInsert.ToString
							_command.ExecuteNonQuery()
						Else
							' This check runs per row and returns directly, bypassing the per-row
							' catch; outside a transaction the Finally block still closes the
							' connection.
							If DBcommand.UpdateKeys Is Nothing OrElse DBcommand.UpdateKeys.Count = 0 Then
								Dim dbException As RalvoRix.Exception.DBExceptionService
								dbException = BuildRuleException(ExceptionNumberType.GeneralException, "The primary key for updating the data must be provided", "OracleService Class", DBcommand, "OracleService:ExecuteDTSCommand")
								exceptions.Add(dbException)
								dbException = Nothing
								Return False
							End If

							'Get the where criteria for the command
							Dim whereCriteriaUpdate As String = Nothing
							Dim fieldList As String = Nothing
							Dim whereCriteriaSelect As String = Nothing
							Dim dbpSelect As OracleParameter = Nothing

							' A separate select on the same connection tests whether a row with
							' these key values already exists.
							Dim cmSelect As New OracleCommand
							cmSelect.CommandType = CommandType.Text
							cmSelect.Connection = _command.Connection

							For Each dbUpdateKey As DBUpdateKey In DBcommand.UpdateKeys
								' Builds "K1 = :pK1 and K2 = :pK2 and " and "K1, K2, "; the
								' trailing " and " (5 characters) and ", " (2 characters) are cut
								' off below.
								whereCriteriaUpdate = whereCriteriaUpdate & dbUpdateKey.UpdateDestinationKey & " = :p" & dbUpdateKey.UpdateDestinationKey & " and "
								fieldList = fieldList & dbUpdateKey.UpdateDestinationKey & ", "
								If dbUpdateKey.UpdateKeyDataType = DbType.DateTime Then
									dbpSelect = New OracleParameter(":p" & dbUpdateKey.UpdateDestinationKey, OracleType.DateTime)
								Else
									dbpSelect = New OracleParameter(":p" & dbUpdateKey.UpdateDestinationKey, dbUpdateKey.UpdateKeyDataType)
								End If
								dbpSelect.Direction = ParameterDirection.Input
								dbpSelect.Value = row(dbUpdateKey.UpdateSourceKey)

								Select Case dbUpdateKey.UpdateKeyDataType
									Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
										Dim temp As String = row(dbUpdateKey.UpdateSourceKey)
										dbpSelect.Size = temp.Length
									Case Else
										dbpSelect.Size = 50
								End Select
								cmSelect.Parameters.Add(dbpSelect)
							Next

							whereCriteriaSelect = whereCriteriaUpdate.Remove(whereCriteriaUpdate.Length - 5, 5)
							fieldList = fieldList.Remove(fieldList.Length - 2, 2)

							whereCriteriaSelect = "Select " & fieldList & " From " & DBcommand.TableName & " Where " & whereCriteriaSelect
							cmSelect.CommandText = whereCriteriaSelect
							If Not _transaction Is Nothing AndAlso DBcommand.UseTransaction Then
								cmSelect.Transaction = Transaction
							End If
							' Only HasRows is used: no matching row leads to an insert, a match
							' leads to an update.
							Dim dReader As OracleDataReader = cmSelect.ExecuteReader(CommandBehavior.SingleRow)
							Dim goodRecord As Boolean = dReader.HasRows
							dReader.Close()
							cmSelect.Dispose()

							If Not goodRecord Then
								'We want to insert the rows now
								commandTextInsert.Append("Insert Into " & DBcommand.TableName)
								For Each dbFieldMapping In DBcommand.FieldMappings
									sourceField = dbFieldMapping.SourceFieldName
									destinationField = dbFieldMapping.DestinationFieldName
									If Not row.IsNull(sourceField) Then
										commandTextFieldNames.Append(destinationField & ",")
										commandTextValueNames.Append(":p" & destinationField & ",")

										If dbFieldMapping.FieldDataType = DbType.DateTime Then
											dbp = New OracleParameter(":p" & destinationField, OracleType.DateTime)
										Else
											dbp = New OracleParameter(":p" & destinationField, dbFieldMapping.FieldDataType)
										End If
										dbp.Value = row(sourceField)
										dbp.Direction = ParameterDirection.Input

										Select Case dbFieldMapping.FieldDataType
											Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
												Dim temp As String = row(sourceField)
												dbp.Size = temp.Length
											Case DbType.Binary
												' Size is left unset, so the whole value is sent.
											Case Else
												dbp.Size = 50
										End Select
										_command.Parameters.Add(dbp)
										dbp = Nothing
									End If
								Next

								Dim fieldNames As String = commandTextFieldNames.Remove(commandTextFieldNames.Length - 1, 1).ToString.Insert(0, "(").Insert(commandTextFieldNames.Length + 1, ")")
								Dim valueNames As String = commandTextValueNames.Remove(commandTextValueNames.Length - 1, 1).ToString.Insert(0, "(").Insert(commandTextValueNames.Length + 1, ")")

								commandTextInsert.Append(fieldNames & " Values" & valueNames)

								_command.CommandText = commandTextInsert.ToString
								_command.ExecuteNonQuery()
							Else
								commandTextInsert.Append("Update " & DBcommand.TableName & " SET ")
								Dim ht As Boolean
								For Each dbFieldMapping In DBcommand.FieldMappings
									sourceField = dbFieldMapping.SourceFieldName
									destinationField = dbFieldMapping.DestinationFieldName
									ht = False
									For Each dbUpdateKey As DBUpdateKey In DBcommand.UpdateKeys
										' Key columns are matched without regard to case and left
										' out of the SET list, so key values are not rewritten and
										' each key parameter name is added only once, in the where
										' clause.
										If dbUpdateKey.UpdateDestinationKey.ToUpper = destinationField.ToUpper Then
											ht = True
											Exit For
										End If
									Next
									If Not ht AndAlso Not row.IsNull(sourceField) Then
										commandTextFieldNames.Append(destinationField & "=:p" & destinationField & ",")

										If dbFieldMapping.FieldDataType = DbType.DateTime Then
											dbp = New OracleParameter(":p" & destinationField, OracleType.DateTime)
										Else
											dbp = New OracleParameter(":p" & destinationField, dbFieldMapping.FieldDataType)
										End If

										dbp.Value = row(sourceField)
										dbp.Direction = ParameterDirection.Input

										Select Case dbFieldMapping.FieldDataType
											Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
												Dim temp As String = row(sourceField)
												dbp.Size = temp.Length
											Case DbType.Binary
												' Size is left unset, so the whole value is sent.
											Case Else
												dbp.Size = 50
										End Select
										_command.Parameters.Add(dbp)
										dbp = Nothing
									End If
								Next

								' Only the trailing comma is removed; a SET list takes no
								' parentheses.
								Dim fieldNames As String = commandTextFieldNames.ToString.Remove(commandTextFieldNames.Length - 1, 1)

								commandTextInsert.Append(fieldNames)
								whereCriteriaUpdate = " Where "
								' Key parameters are added to _command after the SET parameters,
								' in the same order as the key columns appear in the where clause.
								For Each dbUpdateKey As DBUpdateKey In DBcommand.UpdateKeys
									whereCriteriaUpdate = whereCriteriaUpdate & dbUpdateKey.UpdateDestinationKey & " = :p" & dbUpdateKey.UpdateDestinationKey & " and "
									If dbUpdateKey.UpdateKeyDataType = DbType.DateTime Then
										dbpSelect = New OracleParameter(":p" & dbUpdateKey.UpdateDestinationKey, OracleType.DateTime)
									Else
										dbpSelect = New OracleParameter(":p" & dbUpdateKey.UpdateDestinationKey, dbUpdateKey.UpdateKeyDataType)
									End If

									dbpSelect.Direction = ParameterDirection.Input
									dbpSelect.Value = row(dbUpdateKey.UpdateSourceKey)

									Select Case dbUpdateKey.UpdateKeyDataType
										Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
											Dim temp As String = row(dbUpdateKey.UpdateSourceKey)
											dbpSelect.Size = temp.Length
										Case Else
											dbpSelect.Size = 50
									End Select
									_command.Parameters.Add(dbpSelect)
								Next

								whereCriteriaSelect = whereCriteriaUpdate.Remove(whereCriteriaUpdate.Length - 5, 5)

								commandTextInsert.Append(whereCriteriaSelect)

								' A typical result is "Update T SET B=:pB Where K = :pK".
								_command.CommandText = commandTextInsert.ToString
								_command.ExecuteNonQuery()
							End If
						End If
					End If
				Catch oraEx As OracleException
					' An Oracle error on one row is logged and the row is copied to FailedRecords
					' with the error message; the load goes on with the next row unless a
					' transaction is in use.
					Dim dbException As RalvoRix.Exception.DBExceptionService
					' Return the exception in the collection
					dbException = BuildOracleException(oraEx, DBcommand, "OracleService:ExecuteBatchCommand")
					exceptions.Add(dbException)
					dbException = Nothing
					Dim dRow As DataRow = FailedRecords.Rows.Add(row.ItemArray)
					dRow.RowError = oraEx.Message
					If _inTransaction Then
						_transactionFailed = True
						Return False
					End If
				Catch ex As System.Exception
					' Any other error on a row is handled the same way as an Oracle error.
					Dim dbException As RalvoRix.Exception.DBExceptionService
					' Return the exception in the collection
					dbException = BuildException(ex, DBcommand, "ExecuteBatchCommand")
					exceptions.Add(dbException)
					dbException = Nothing
					Dim dRow As DataRow = FailedRecords.Rows.Add(row.ItemArray)
					dRow.RowError = ex.Message
					If _inTransaction Then
						_transactionFailed = True
						Return False
					End If
				End Try
			Next
			' Outside a transaction the connection is closed here; inside one it stays open and
			' _transactionFailed is cleared to show that every row succeeded.
			If Not _inTransaction Then
				_command.Connection.Close()
			Else
				_transactionFailed = False
			End If
			Return True
		Catch oraEx As OracleException
			' Errors raised outside the row loop, such as opening the connection or starting the
			' transaction, mark the transaction as failed whatever the mode.
			_transactionFailed = True
			Dim dbException As RalvoRix.Exception.DBExceptionService
			dbException = BuildOracleException(oraEx, DBcommand, "OracleService:ExecuteActionCommand")
			exceptions.Add(dbException)
			dbException = Nothing
			Return False
		Catch ex As System.Exception
			_transactionFailed = True
			Dim dbException As RalvoRix.Exception.DBExceptionService
			dbException = BuildException(ex, DBcommand, "OracleService:ExecuteActionCommand")
			exceptions.Add(dbException)
			dbException = Nothing
			Return False
		Finally
			' Outside a transaction the connection is closed if still open and _command is
			' released; in transaction mode both are kept.
			If Not _inTransaction AndAlso Not _command Is Nothing Then
				If (_command.Connection.State = ConnectionState.Open) Then
					_command.Connection.Close()
				End If
				_command = Nothing
			End If
		End Try
	End Function

#End Region

End Class
End Namespace

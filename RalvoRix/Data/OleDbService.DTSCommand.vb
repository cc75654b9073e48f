' Copies rows from a source query into a destination table through OleDb, one parameterised
' statement per row. ExecuteDTSCommand loads the source rows through DataService, takes the shared
' _command from BuildDTSCommand, opens its connection and optionally begins a transaction. For
' each row it applies default-value rules, checks the other rules with ValidationService, then
' runs an insert, or, when UpdateData is set, a key lookup followed by an insert or an update.
' Rows that fail validation or execution are copied with a RowError into FailedRecords, which is
' also handed to the command. Outside a transaction a failing row is skipped and the loop goes on;
' inside one the method returns False at once, sets _transactionFailed and keeps the connection
' open and _command set, because these are class fields whose values outlast the call.
Imports RalvoRix.Data
Imports RalvoRix.Common
Imports RalvoRix.Enum
Imports RalvoRix.Enum.EnumerationService
Imports RalvoRix.Exception
Imports RalvoRix.Transformation


Imports System.Data.OleDb
Imports System.Text
Imports System.Data
Imports System
Imports System.Security.Cryptography

Imports System.Xml

Namespace Data

    ''' <summary>
    ''' Provide the data layer functionality to connect to database and retrieve/update data 
    ''' </summary>
    ''' <remarks></remarks>
    Partial Friend Class OleDbService
        'Implements objects to be used for data processing
#Region "Execute Database Transfer Command"

        ''' <summary>
        ''' Execute Database Transfer command
        ''' </summary>
        ''' <param name="DBcommand"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ExecuteDTSCommand(ByVal DBcommand As DBTransferCommand, ByVal exceptions As ExceptionCollection) As Boolean

            'Define the commit flag
            Dim bCommit As Boolean = DBcommand.UseTransaction

            ' Tracks whether the current row has passed every rule so far; it is reset to True at
            ' the start of each row and after a failed row is recorded.
            Dim successfulRow As Boolean
            ' key holds the source column name and destinationKey the destination column name of
            ' the mapping being processed; both are reused by the validation loop and by the
            ' statement builders.
            Dim key As String = Nothing
            Dim destinationKey As String = Nothing
            ''Create the command variable to store SQL statment
            Dim command As New StringBuilder
            ' colsStr collects the column list (or the SET assignments for an update) and paramStr
            ' the matching "?" placeholders; both are rebuilt for every row.
            Dim colsStr As New StringBuilder
            Dim paramStr As New StringBuilder
            Dim parameter As OleDb.OleDbParameter = Nothing
            successfulRow = True
            Dim sourceDS As DataSet = Nothing

            'Populate a temp dataset for the source data
            Try
                ' The source query runs before any destination connection is opened, so a failing
                ' source leaves nothing open.
                Dim dataService As DataService = New DataService
                sourceDS = dataService.ExecuteSelectCommand(DBcommand.SourceCommand, exceptions)
                ' The source is treated as failed only when no dataset came back and at least one
                ' exception was recorded.
                If sourceDS Is Nothing AndAlso exceptions.Count > 0 Then
                    Dim exception01 As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the data for the source command", "OleDbService Class", DBcommand, "OleDbService:ExecuteDTSCommand")
                    exceptions.Add(exception01)
                    exception01 = Nothing
                    Return False
                End If

                ' _command is a class field shared with the transaction handling; the statement
                ' text and parameters are replaced on it for every row, while its connection and
                ' transaction stay the same.
                _command = BuildDTSCommand(DBcommand, exceptions)
                If _command Is Nothing Then
                    Dim exception02 As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the DTS command", "OleDbService Class", DBcommand, "OleDbService:ExecuteDTSCommand")
                    exceptions.Add(exception02)
                    exception02 = Nothing
                    Return False
                End If

                'Make connection to the database
                _command.Connection.Open()

                'Create a global transaction variable if transaction should be applied
                If bCommit Then
                    ' The transaction is attached to _command so every per-row statement runs
                    ' inside it; _inTransaction then decides, here and in Finally, whether the
                    ' connection is closed or left open.
                    _transaction = _command.Connection.BeginTransaction()
                    _command.Transaction = _transaction
                    _inTransaction = True
                Else
                    _inTransaction = False
                End If

                'Create the failed records dataset
                'Record the failed update records for current command
                FailedRecords = Nothing
                ' An XML source may produce a dataset with several tables, so SourceTable picks
                ' one by name when given; every other provider uses the first table.
                If DBcommand.SourceCommand.ProviderType = ProviderEnum.XML Then

                    If DBcommand.SourceTable IsNot Nothing AndAlso DBcommand.SourceTable <> String.Empty Then
                        sourceTable = sourceDS.Tables(DBcommand.SourceTable)
                    Else
                        sourceTable = sourceDS.Tables(0)
                    End If
                Else
                    sourceTable = sourceDS.Tables(0)
                End If

                ' Clone copies the schema without rows, so a failing source row can be added later
                ' by its ItemArray with matching columns.
                FailedRecords = sourceTable.Clone
                FailedRecords.TableName = DBcommand.Name

                'Make the copy available to caller
                DBcommand.FailedRecords = FailedRecords

                'Loop though all the records from source record set
                For Each sourceRow As DataRow In sourceTable.Rows
                    ' Each row has its own Try, so an exception on one row is recorded against
                    ' that row and, outside a transaction, the loop carries on with the next row.
                    Try
                        successfulRow = True

                        'Generate an insert or update statement
                        'First validate field according to defined business rules
                        For Each item As DBFieldMapping In DBcommand.FieldMappings
                            ' Once any rule on this row has failed, the remaining mappings are not
                            ' checked.
                            If successfulRow = False Then
                                Exit For
                            End If
                            If item.DBRules IsNot Nothing AndAlso item.DBRules.Count > 0 Then
                                For Each fieldRule As DBRule In item.DBRules
                                    If successfulRow = False Then
                                        Exit For
                                    End If
                                    ' Rules are evaluated against the source column, while the
                                    ' destination name is what is passed to the validator.
                                    key = item.SourceFieldName
                                    destinationKey = item.DestinationFieldName


                                    ' A default-value rule writes into the source row itself, so
                                    ' the filled value is what the insert or update sends and also
                                    ' what is copied into FailedRecords if the row later fails.
                                    If fieldRule.RuleType = DBRuleEnum.DefaultValue Then

                                        'If this is a default value rule, asign the default value to current field.

                                        If sourceRow.IsNull(key) Then
                                            sourceRow(key) = fieldRule.Value
                                        End If

                                    Else

                                        ' Every rule other than a default value goes to
                                        ' ValidationService, which adds its own exceptions to the
                                        ' collection when the value fails.
                                        successfulRow = ValidationService.ValidateRule(fieldRule, destinationKey, sourceRow(key), exceptions)
                                        If Not successfulRow Then
                                            'If the current row fails to pass validation rule, mark the row as error row 
                                            'and add it to the failed record dataset before going into next record 

                                            Dim failedRow As DataRow = FailedRecords.Rows.Add(sourceRow.ItemArray)
                                            Dim errorMessage As String = Nothing
                                            For Each x As ExceptionService In exceptions
                                                errorMessage = x.Message & ". "
                                            Next
                                            ' The failed copy carries an error text built from the
                                            ' exception collection so callers can see why the row
                                            ' was rejected.
                                            failedRow.RowError = errorMessage

                                            ' Without a transaction this only leaves the rule
                                            ' loop; the mapping loop then stops at its
                                            ' successfulRow check and the row is skipped. In a
                                            ' transaction the method returns False with the
                                            ' connection still open.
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

                        'Execute the insert or update statement
                        If Not successfulRow Then 'this row failed validation, continue with the next record
                            ' Reset so the next source row starts out valid.
                            successfulRow = True
                        Else
                            'Clear the command parameter collection
                            _command.Parameters.Clear()

                            ' Fresh builders per row are needed because command is appended to;
                            ' reusing the old ones would run the previous row's text joined with
                            ' this one.
                            command = Nothing
                            colsStr = Nothing
                            paramStr = Nothing
                            command = New StringBuilder
                            colsStr = New StringBuilder
                            paramStr = New StringBuilder
                            ' UpdateData False always inserts; True looks up the row by UpdateKeys
                            ' first and then updates it or inserts it.
                            If DBcommand.UpdateData = False Then
                                'This is an insert command
                                command.Append("Insert Into " & DBcommand.TableName)
                                For Each field As DBFieldMapping In DBcommand.FieldMappings
                                    key = field.SourceFieldName
                                    destinationKey = field.DestinationFieldName
                                    ' Null source values are left out of the statement entirely,
                                    ' so those destination columns get whatever the database
                                    ' supplies for an omitted column.
                                    If Not sourceRow.IsNull(key) Then
                                        colsStr.Append(destinationKey & ",")
                                        paramStr.Append("?,")
                                        ' OleDb binds "?" placeholders by position, not by name,
                                        ' so parameters must be added in the same order as the
                                        ' placeholders; the "@" name is only a label.
                                        parameter = New OleDb.OleDbParameter("@" & destinationKey, field.FieldDataType)
                                        parameter.Value = sourceRow(key)
                                        parameter.Direction = ParameterDirection.Input
                                        Select Case field.FieldDataType
                                            ' String and binary parameters get the exact length
                                            ' of the current value, and every other type gets
                                            ' size 50.
                                            ' Nulls were excluded above, so this conversion always
                                            ' sees a value.
                                            Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
                                                ' Converting the value to String gives the parameter
                                                ' a Size equal to its current length, for example
                                                ' "Smith" gives 5.
                                                Dim keyval As String = sourceRow(key)
                                                parameter.Size = keyval.Length
                                            Case DbType.Binary
                                                ' Size is left unset, so the whole value is sent.
                                            Case Else
                                                ' Every non-string, non-binary type gets Size 50,
                                                ' whatever the value.
                                                parameter.Size = 50
                                        End Select

                                        _command.Parameters.Add(parameter)
                                        parameter = Nothing
                                    End If
                                Next
                                ' Drops the trailing comma in place, then wraps the result in
                                ' brackets: columns A and B give "A,B," then "A,B" (length 3),
                                ' then "(A,B", and inserting at 3 + 1 = 4 appends ")" to give
                                ' "(A,B)". If every mapped value was null the builder is empty,
                                ' Remove(-1, 1) throws, and the row goes to FailedRecords through
                                ' the general catch.
                                Dim fieldStr As String = colsStr.Remove(colsStr.Length - 1, 1).ToString.Insert(0, "(").Insert(colsStr.Length + 1, ")")
                                ' The same trimming on the placeholders: two columns give "?,?,"
                                ' then "(?,?)".
                                Dim insertStr As String = paramStr.Remove(paramStr.Length - 1, 1).ToString.Insert(0, "(").Insert(paramStr.Length + 1, ")")

                                ' For table T this yields "Insert Into T(A,B) Values(?,?)", with
                                ' the table name joined straight to the column list.
                                command.Append(fieldStr & " Values" & insertStr)

                                Dim str As String = command.ToString

                                _command.CommandText = str
                                ' A database error here is caught by the per-row OleDbException
                                ' handler, not by the outer one.
                                _command.ExecuteNonQuery()
                            Else
                                'It is an update operation, first figure out whether the record exists or not
                                'check if key is in the table
                                If (DBcommand.UpdateKeys Is Nothing OrElse DBcommand.UpdateKeys.Count = 0) Then
                                    Dim exception03 As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "The primary key for updating the data must be provided", "OledbService Class", DBcommand, "OledbService:ExecuteDTSCommand")
                                    exceptions.Add(exception03)
                                    exception03 = Nothing
                                    Return False
                                End If

                                Dim key_clause As String = Nothing
                                Dim key_collist As String = Nothing
                                Dim key_sqlstring As String = Nothing
                                Dim key_param As OleDb.OleDbParameter = Nothing

                                'retrieve update data relevant field data
                                Dim key_cmd As New OleDb.OleDbCommand
                                key_cmd.CommandType = CommandType.Text
                                ' The lookup shares the connection of _command so it can see rows
                                ' written earlier in the same run, including uncommitted ones when
                                ' it joins the transaction below.
                                key_cmd.Connection = _command.Connection

                                For Each updateKey As DBUpdateKey In DBcommand.UpdateKeys
                                    ' key_clause starts as Nothing, which VB string concatenation
                                    ' treats as empty, so the first key gives "Id = ? and ".
                                    key_clause += updateKey.UpdateDestinationKey + " = ?" & " and "
                                    key_collist += updateKey.UpdateDestinationKey + ", "


                                    key_param = New OleDb.OleDbParameter("@" & updateKey.UpdateDestinationKey, updateKey.UpdateKeyDataType)
                                    key_param.Direction = ParameterDirection.Input
                                    ' The key value comes from the source row under
                                    ' UpdateSourceKey, while the clause uses UpdateDestinationKey.
                                    key_param.Value = sourceRow(updateKey.UpdateSourceKey)
                                    Select Case updateKey.UpdateKeyDataType
                                        Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
                                            ' A null key value cannot be converted to String, so
                                            ' this throws for a string-typed key and the row is
                                            ' recorded as failed by the general catch.
                                            Dim keyval As String = sourceRow(updateKey.UpdateSourceKey)
                                            key_param.Size = keyval.Length
                                        Case Else
                                            key_param.Size = 50
                                    End Select
                                    key_cmd.Parameters.Add(key_param)
                                Next
                                ' Removes the five characters of the final " and ": keys Id and
                                ' Code give "Id = ? and Code = ? and " then "Id = ? and Code = ?".
                                Dim key_clausetidy As String = key_clause.Remove(key_clause.Length - 5, 5)
                                ' Removes the final ", " so the select list reads "Id, Code".
                                Dim key_listtidy As String = key_collist.Remove(key_collist.Length - 2, 2)

                                ' For table T this builds "Select Id, Code From T Where Id = ? and
                                ' Code = ?".
                                key_sqlstring = "Select " & key_listtidy & " From " & DBcommand.TableName & " Where " & key_clausetidy
                                key_cmd.CommandText = key_sqlstring

                                ' OleDb refuses to run a command on a connection with a pending
                                ' transaction unless the command is enlisted in it, so the lookup
                                ' is given the transaction whenever one is in use.
                                If Not _transaction Is Nothing AndAlso DBcommand.UseTransaction Then
                                    key_cmd.Transaction = Transaction
                                End If

                                'Execute the query task
                                Dim dbreaderobj As OleDbDataReader = key_cmd.ExecuteReader(CommandBehavior.SingleRow)
                                ' Only the existence of a matching row matters; its column values
                                ' are never read.
                                Dim rowexist As Boolean = dbreaderobj.HasRows
                                'Important, release resources
                                dbreaderobj.Close()
                                ' The reader must be closed before _command runs on the same
                                ' connection, because a connection with an open reader cannot
                                ' execute another command.
                                key_cmd.Dispose()
                                'If the record exits, do a update
                                'If not exits, do a insert

                                If Not rowexist Then
                                    ' No row matches the keys, so an insert is built exactly as in
                                    ' the insert-only path above.
                                    command.Append("Insert Into " & DBcommand.TableName)
                                    For Each field As DBFieldMapping In DBcommand.FieldMappings
                                        key = field.SourceFieldName
                                        destinationKey = field.DestinationFieldName
                                        If Not sourceRow.IsNull(key) Then
                                            colsStr.Append(destinationKey & ",")
                                            paramStr.Append("?,")
                                            parameter = New OleDb.OleDbParameter("@" & destinationKey, field.FieldDataType)
                                            parameter.Value = sourceRow(key)
                                            parameter.Direction = ParameterDirection.Input
                                            Select Case field.FieldDataType
                                                Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
                                                    Dim keyval As String = sourceRow(key)
                                                    parameter.Size = keyval.Length
                                                Case DbType.Binary
                                                    ' Size is left unset, so the whole value is sent.
                                                Case Else
                                                    parameter.Size = 50
                                            End Select

                                            _command.Parameters.Add(parameter)
                                            parameter = Nothing
                                        End If
                                    Next
                                    ' Same trimming as in the insert-only path: "A,B," becomes
                                    ' "(A,B)".
                                    Dim fieldStr As String = colsStr.Remove(colsStr.Length - 1, 1).ToString.Insert(0, "(").Insert(colsStr.Length + 1, ")")
                                    Dim insertStr As String = paramStr.Remove(paramStr.Length - 1, 1).ToString.Insert(0, "(").Insert(paramStr.Length + 1, ")")

                                    command.Append(fieldStr & " Values" & insertStr)

                                    Dim str As String = command.ToString

                                    _command.CommandText = str
                                    ' Runs the insert built for a row that the key lookup did not
                                    ' find.
                                    _command.ExecuteNonQuery()
                                Else
                                    ' A row matches the keys, so an update is built; only non-null
                                    ' source values are assigned.
                                    command.Append("Update " & DBcommand.TableName & " SET ")
                                    For Each field As DBFieldMapping In DBcommand.FieldMappings
                                        key = field.SourceFieldName
                                        destinationKey = field.DestinationFieldName
                                        If Not sourceRow.IsNull(key) Then
                                            ' Each assignment ends with a comma, for example
                                            ' "A=?,B=?,".
                                            colsStr.Append(destinationKey & "=?,")
                                            parameter = New OleDb.OleDbParameter("@" & destinationKey, field.FieldDataType)
                                            parameter.Value = sourceRow(key)
                                            parameter.Direction = ParameterDirection.Input

                                            Select Case field.FieldDataType
                                                Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
                                                    Dim keyval As String = sourceRow(key)
                                                    parameter.Size = keyval.Length
                                                Case DbType.Binary
                                                    ' Size is left unset, so the whole value is sent.
                                                Case Else
                                                    parameter.Size = 50
                                            End Select
                                            _command.Parameters.Add(parameter)
                                            parameter = Nothing
                                        End If
                                    Next
                                    ' Unlike the insert path this trims a copy, so "A=?,B=?,"
                                    ' gives "A=?,B=?" and the builder is left unchanged.
                                    Dim str As String = colsStr.ToString.Remove(colsStr.Length - 1, 1)
                                    command.Append(str)

                                    'Now create where clause
                                    key_clause = " Where "
                                    ' Key parameters are added after the SET parameters, matching
                                    ' the order of the placeholders in "SET ... Where ...", which
                                    ' positional binding depends on.
                                    For Each updateKey As DBUpdateKey In DBcommand.UpdateKeys
                                        key_clause += updateKey.UpdateDestinationKey + " = ?" & " and "
                                        parameter = New OleDb.OleDbParameter("@" & updateKey.UpdateDestinationKey, updateKey.UpdateKeyDataType)
                                        parameter.Direction = ParameterDirection.Input
                                        parameter.Value = sourceRow(updateKey.UpdateSourceKey)
                                        Select Case updateKey.UpdateKeyDataType
                                            Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
                                                Dim keyval As String = sourceRow(updateKey.UpdateSourceKey)
                                                parameter.Size = keyval.Length
                                            Case Else
                                                parameter.Size = 50
                                        End Select

                                        _command.Parameters.Add(parameter)
                                    Next

                                    ' Strips the final " and ", so the statement becomes for
                                    ' example "Update T SET A=?,B=? Where Id = ?".
                                    Dim clausetidy As String = key_clause.Remove(key_clause.Length - 5, 5)

                                    command.Append(clausetidy)

                                    _command.CommandText = command.ToString
                                    ' An update that matches no row does not raise an error; only
                                    ' database errors reach the handlers below.
                                    _command.ExecuteNonQuery()
                                End If
                            End If
                        End If
                    Catch ex As OleDbException
                        'Catch OleDb Exception
                        'Build the error message and add to the exception collection
                        Dim exception04 As DBExceptionService = BuildOleDbException(ex, DBcommand, "OleDbService:ExecuteBatchCommand")
                        ' The database error is kept in the caller's collection as well as on the
                        ' failed row.
                        exceptions.Add(exception04)
                        exception04 = Nothing

                        'If it belongs to a transaction, then stop the entire loop and return
                        Dim failedRow As DataRow = FailedRecords.Rows.Add(sourceRow.ItemArray)
                        ' The failed copy carries the provider's message so the row can be
                        ' inspected or retried.
                        failedRow.RowError = ex.Message

                        ' Outside a transaction the next source row is processed; inside one the
                        ' first failure ends the run with the connection left open.
                        If Not _inTransaction Then
                            Continue For
                        Else
                            _transactionFailed = True
                            Return False
                        End If

                    Catch ex As System.Exception
                        'All other types of exception
                        Dim exception05 As DBExceptionService = BuildException(ex, DBcommand, "ExecuteBatchCommand")
                        ' Non-OleDb errors on a row, such as a failed conversion or the empty
                        ' column list, are handled the same way.
                        exceptions.Add(exception05)
                        exception05 = Nothing

                        'If it belongs to a transaction, then stop the entire loop and return
                        Dim failedRow As DataRow = FailedRecords.Rows.Add(sourceRow.ItemArray)
                        ' The failed copy records the exception text for this row.
                        failedRow.RowError = ex.Message

                        ' Same rule as for database errors: continue without a transaction, stop
                        ' and flag it with one.
                        If Not _inTransaction Then
                            Continue For
                        Else
                            _transactionFailed = True
                            Return False
                        End If
                    End Try
                Next

                'On success, close the connection unless a transaction is pending
                If Not _inTransaction Then
                    ' Without a transaction the work is already applied, so the connection is
                    ' closed here; with one it stays open.
                    _command.Connection.Close()
                Else
                    ' Reaching this point inside a transaction means no row ended the run, so the
                    ' flag is cleared.
                    _transactionFailed = False
                End If
                ' True is returned even when some rows went to FailedRecords outside a
                ' transaction; callers must check FailedRecords or the exception collection.
                Return True

            Catch ex As OleDbException
                'Catching all the data exceptions, abort transaction if any and close the connection
                _transactionFailed = True
                Dim newex As DBExceptionService = BuildOleDbException(ex, DBcommand, "OleDbService:ExecuteActionCommand")
                exceptions.Add(newex)
                newex = Nothing
                Return False
            Catch ex As System.Exception
                'All other exceptions
                _transactionFailed = True
                ' Any other error at this level is recorded the same way and the method reports
                ' failure.
                Dim newex As DBExceptionService = BuildException(ex, DBcommand, "OleDbService:ExecuteActionCommand")
                exceptions.Add(newex)
                newex = Nothing
                Return False
            Finally
                ' Finally also runs on every early Return; outside a transaction it closes the
                ' connection and drops _command, while inside one both are kept.
                If Not _inTransaction Then
                    If _command IsNot Nothing AndAlso _command.Connection.State = ConnectionState.Open Then
                        _command.Connection.Close()
                    End If
                    ' Clearing the field means the next call starts from a command newly built by
                    ' BuildDTSCommand.
                    Me._command = Nothing
                End If
            End Try
        End Function

#End Region

    End Class
End Namespace

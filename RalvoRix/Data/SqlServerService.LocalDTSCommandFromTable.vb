Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Text
Imports System.Web.Mail
Imports System.Data.SqlClient
Imports RalvoRix.Enum
Imports RalvoRix.Enum.EnumerationService
Imports RalvoRix.Common.ValidationService
Imports RalvoRix.Exception

Namespace Data
Partial Friend Class SqlServerService

#Region " Private Variables "

#End Region

#Region " Public Variables "
#End Region

#Region " Functions for the DTS Data Structures "

    'This function executes a DTS import.
    Public Function ExecuteLocalDTSCommand(ByVal DBcommand As DBTransferCommand, ByVal dataTable As DataTable, ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As Boolean

        Dim UseTransaction As Boolean = DBcommand.UseTransaction
        Dim SourceField As String = Nothing
        Dim DestinationField As String = Nothing

        'StringBuilders to create the SqlStatement
        Dim SqlStatement As New StringBuilder
        Dim InsertFields As New StringBuilder
        Dim InsertValues As New StringBuilder

        'Parameter Object
        Dim Parameter As SqlParameter = Nothing

        Try

            'Check if a table is available.
            If dataTable Is Nothing Then
                ' Returns before any connection or transaction is touched.
                Dim Exception As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "The data table supplied is null", "SqlServerService Class", DBcommand, "SqlServerService:ExecuteDTSCommand")
                exceptions.Add(Exception)
                Exception = Nothing
                Return False
            End If

            'Add the current DBCommand to the commands array.
            _command = BuildDTSCommand(DBcommand, exceptions)

            'Check if the DTS Command was generated correctly.
            If _command Is Nothing Then
                Dim Exception As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "Failed to generate the DTS command", "SqlServerService Class", DBcommand, "SqlServerService:ExecuteDTSCommand")
                exceptions.Add(Exception)
                Exception = Nothing
                Return False
            End If

            'Check for currently open connections.
            If (GlobalConnection Is Nothing) = True Then
                'Open the connection
                _command.Connection.Open()

                'Begin a transaction.
                If UseTransaction = True Then
                    ' Without UseTransaction no transaction begins, but _inTransaction is still
                    ' set below, so the connection is kept open.
                    _transaction = _command.Connection.BeginTransaction(Me.IsolationLevel)
                End If

                'Assign the transaction to the command.
                _command.Transaction = _transaction

                'Transaction started flag.
                _inTransaction = True

                'if this was the first connection then use it as the Global connection
                GlobalConnection = New SqlConnection
                ' The opened connection becomes the shared one, so the next call on this instance
                ' reuses it and its transaction.
                GlobalConnection = _command.Connection
            Else

                'There is a global connection in use
                _command.Connection = GlobalConnection

                'Check if a transaction is currently open.
                If UseTransaction = True Then
                    ' A transaction begun by an earlier call is reused, so several imports on the
                    ' shared connection end up in one transaction.
                    If _transaction Is Nothing Then
                        _transaction = _command.Connection.BeginTransaction(Me.IsolationLevel)
                    End If

                    'Add this command.
                    _command.Transaction = _transaction

                    'Transaction started flag.
                    _inTransaction = True
                End If
            End If

            'Reset the Failed records table
            FailedRecords = Nothing

            'Rebuild the DataTable that stores the records that failed.
            FailedRecords = dataTable.Clone()
            ' Clone copies the columns but no rows, so failed rows can be added from their
            ' ItemArray as they are. The same table is handed to the command so the caller sees
            ' the failures.
            FailedRecords.TableName = DBcommand.Name
            DBcommand.FailedRecords = FailedRecords

            ' Each row has its own Try, so outside a transaction a failing row is recorded and the
            ' loop moves on to the next one.
            For Each Row As DataRow In dataTable.Rows
                Try
                    'Set the validation flag.
                    Dim PassedValidation As Boolean = True

                    'Perform each mapped field rule check.
                    For Each FieldMapping As DBFieldMapping In DBcommand.FieldMappings

                        'Check if the current row has passed all validation rules.
                        If PassedValidation = False Then Exit For

                        'Perform a rule check if a rule is specified.
                        If FieldMapping.DBRules Is Nothing = False AndAlso FieldMapping.DBRules.Count > 0 Then

                            'Perform the rule check for the current row based on the mapping.
                            For Each Rule As DBRule In FieldMapping.DBRules

                                'Check if the current row has passed all validation rules.
                                If PassedValidation = False Then Exit For

                                'Set the source and destination field variables to save coding space.
                                SourceField = FieldMapping.SourceFieldName
                                DestinationField = FieldMapping.DestinationFieldName

                                'Check the different field rules.
                                If Rule.RuleType = DBRuleEnum.DefaultValue Then
                                    ' A default fills only a null field and writes into the
                                    ' caller's table. Rules listed after it in the same mapping
                                    ' check the default, and the failed-row copy and the insert
                                    ' carry it.
                                    If Row.IsNull(SourceField) = True Then
                                        Row(SourceField) = Rule.Value()
                                    End If
                                Else
                                    ' Every other rule type is a check. The destination name is
                                    ' passed for the message, while the value comes from the
                                    ' source column.
                                    PassedValidation = ValidateRule(Rule, DestinationField, Row(SourceField), exceptions)

                                    'If the current record failed the validation stop processing the row.
                                    If PassedValidation = False Then

                                        'Copy the Row to the failed Table
                                        Dim failedRow As DataRow = FailedRecords.Rows.Add(Row.ItemArray)

                                        'Store all the violated rules in the RowError variable
                                        Dim msg As String = Nothing
                                        For Each exception As RalvoRix.Exception.ExceptionService In exceptions
                                            msg = exception.Message & ". "
                                        Next
                                        failedRow.RowError = msg

                                        'If the batch process is done within a transaction mode
                                        ' Set the TransactionFailed This will roll back the transaction
                                        If _inTransaction = True Then
                                            ' In transaction mode the first invalid row ends the
                                            ' call with False. No rollback happens in this method;
                                            ' _transactionFailed keeps the state.
                                            _transactionFailed = True
                                            Return False
                                        Else
                                            ' Outside a transaction only this row is skipped and
                                            ' the loop goes on.
                                            Exit For
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    Next

                    'Stop processing if the validation failed.
                    If PassedValidation = False Then
                        PassedValidation = True
                        Continue For
                    End If

                    'Clear the current Command Parameters and StringBuilder objects.
                    _command.Parameters.Clear()
                    ' Fresh builders for each row keep the previous row's columns out of this
                    ' statement.
                    SqlStatement = Nothing
                    InsertFields = Nothing
                    InsertValues = Nothing
                    SqlStatement = New StringBuilder
                    InsertFields = New StringBuilder
                    InsertValues = New StringBuilder

                    'Generate an Insert or Update statement depending on the UpdateData flag.
                    If DBcommand.UpdateData = False Then


                        'Build the current Insert statement
                        SqlStatement.Append("Insert Into " & DBcommand.TableName)

                        'Construct the Insert Statement
                        For Each FieldMapping As DBFieldMapping In DBcommand.FieldMappings

                            'Set the source and destination field variables to save coding space.
                            SourceField = FieldMapping.SourceFieldName
                            DestinationField = FieldMapping.DestinationFieldName

                            ' Null fields are left out of the column list, so those columns get
                            ' whatever the table gives an unlisted column.
                            If Row.IsNull(SourceField) = False Then
                                InsertFields.Append(DestinationField & ",")
                                InsertValues.Append("@" & DestinationField & ",")

                                'Build a parameter object to add to the command.
                                Parameter = New SqlParameter("@" & DestinationField, FieldMapping.FieldDataType)
                                Parameter.Value = Row(SourceField)
                                Parameter.Direction = ParameterDirection.Input

                                'Set the size of the parameter.
                                Select Case FieldMapping.FieldDataType
                                    ' String sizes follow the value, e.g. "abc" gives Size 3.
                                    ' Binary sizes follow the value. Every other type gets a size of 50.
                                    Case DbType.String, DbType.StringFixedLength, DbType.AnsiString, DbType.AnsiStringFixedLength
                                        Dim Data As String = Row(SourceField)
                                        Parameter.Size = Data.Length
                                    Case DbType.Binary
                                        ' Size is left unset, so the whole value is sent.
                                    Case Else
                                        Parameter.Size = 50
                                End Select

                                _command.Parameters.Add(Parameter)
                                Parameter = Nothing
                            End If
                        Next

                        'Generate the Insert command string
                        Dim InsertFieldsString As String = InsertFields.Remove(InsertFields.Length - 1, 1).ToString.Insert(0, "(").Insert(InsertFields.Length + 1, ")")
                        ' The values list is shaped the same way, e.g. "@A,@B," gives "(@A,@B)".
                        ' Each parameter name matches its column name.
                        Dim InsertValuesString As String = InsertValues.Remove(InsertValues.Length - 1, 1).ToString.Insert(0, "(").Insert(InsertValues.Length + 1, ")")

                        'Add the fields and values to the sql statement
                        SqlStatement.Append(InsertFieldsString & " Values" & InsertValuesString)
                        _command.CommandText = SqlStatement.ToString()

                        'Execute the command.
                        _command.ExecuteNonQuery()

                    Else
                        'Build an Update Statement.

                        'Check if the update key is available and stop processing if it is not.
                        'This prevents the updating of the entire table.
                        If DBcommand.UpdateKeys Is Nothing = True OrElse DBcommand.UpdateKeys.Count = 0 Then
                            ' This check runs for each row, but it ends the whole call on the
                            ' first one without adding that row to FailedRecords.
                            Dim Exception As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "The primary key for updating the data must be provided", "SqlServerService Class", DBcommand, "SqlServerService:ExecuteDTSCommand")
                            exceptions.Add(Exception)
                            Exception = Nothing
                            Return False
                        End If

                        'Declare variables that will hold the necessary SQL commands.
                        Dim SqlUpdateKeys As String = Nothing
                        Dim SqlSearchFields As String = Nothing
                        Dim SqlSearchKeys As String = Nothing
                        Dim UpdateKeyParameter As SqlParameter = Nothing

                        'Generate a command which checks if the record exists.
                        Dim UpdateKeysCommand As New SqlCommand
                        UpdateKeysCommand.CommandType = CommandType.Text
                        UpdateKeysCommand.Connection = _command.Connection

                        'Prepare the Where Clause and add the parameters to prevent sql injection.
                        For Each UpdateKey As DBUpdateKey In DBcommand.UpdateKeys
                            ' Example with keys K1 and K2: "K1 = @K1 and K2 = @K2 and ". The
                            ' trailing " and " is cut below.
                            SqlUpdateKeys = SqlUpdateKeys & UpdateKey.UpdateDestinationKey & " = @" & UpdateKey.UpdateDestinationKey & " and "
                            SqlSearchFields = SqlSearchFields & UpdateKey.UpdateDestinationKey & ", "

                            'Declare a parameter object to store the update keys.
                            UpdateKeyParameter = New SqlParameter("@" & UpdateKey.UpdateDestinationKey, UpdateKey.UpdateKeyDataType)
                            UpdateKeyParameter.Direction = ParameterDirection.Input
                            ' The parameter is named after the destination column, but its value
                            ' is read from the source column.
                            UpdateKeyParameter.Value = Row(UpdateKey.UpdateSourceKey)

                            'Add the size parameter
                            Select Case UpdateKey.UpdateKeyDataType
                                Case DbType.String, DbType.StringFixedLength, DbType.AnsiString, DbType.AnsiStringFixedLength
                                    Dim Data As String = Row(UpdateKey.UpdateSourceKey)
                                    UpdateKeyParameter.Size = Data.Length
                                Case Else
                                    UpdateKeyParameter.Size = 50
                            End Select

                            'Add the parameter to the command.
                            UpdateKeysCommand.Parameters.Add(UpdateKeyParameter)
                        Next

                        'Construct the Update command based on the UpdateKeys or UpdateSourceKey.
                        SqlUpdateKeys = SqlUpdateKeys.Remove(SqlUpdateKeys.Length - 5, 5)
                        SqlSearchFields = SqlSearchFields.Remove(SqlSearchFields.Length - 2, 2)

                        'Prepare the SQL statement for execution.
                        SqlSearchKeys = "Select " & SqlSearchFields & " From " & DBcommand.TableName & " Where " & SqlUpdateKeys
                        UpdateKeysCommand.CommandText = SqlSearchKeys

                        'Pass the current command object.
                        If (_transaction Is Nothing) = False AndAlso DBcommand.UseTransaction = True Then UpdateKeysCommand.Transaction = Transaction

                        'Execute the command and check if the requested record exists.
                        Dim Reader As SqlDataReader = UpdateKeysCommand.ExecuteReader(CommandBehavior.SingleRow)
                        Dim IsUpdate As Boolean = Reader.HasRows
                        ' The reader must be closed before _command runs on the same connection,
                        ' because a SqlConnection without MARS allows only one open reader at a
                        ' time.
                        Reader.Close()

                        ' When no row has these keys, the same insert as the plain insert branch
                        ' is built.
                        If IsUpdate = False Then


                            'Build the current Insert statement
                            SqlStatement.Append("Insert Into " & DBcommand.TableName)

                            'Construct the Insert Statement
                            For Each FieldMapping As DBFieldMapping In DBcommand.FieldMappings

                                'Set the source and destination field variables to save coding space.
                                SourceField = FieldMapping.SourceFieldName
                                DestinationField = FieldMapping.DestinationFieldName

                                If Row.IsNull(SourceField) = False Then
                                    InsertFields.Append(DestinationField & ",")
                                    InsertValues.Append("@" & DestinationField & ",")

                                    'Build a parameter object to add to the command.
                                    Parameter = New SqlParameter("@" & DestinationField, FieldMapping.FieldDataType)
                                    Parameter.Value = Row(SourceField)
                                    Parameter.Direction = ParameterDirection.Input

                                    'Set the size of the parameter.
                                    Select Case FieldMapping.FieldDataType
                                        Case DbType.String, DbType.StringFixedLength, DbType.AnsiString, DbType.AnsiStringFixedLength
                                            Dim Data As String = Row(SourceField)
                                            Parameter.Size = Data.Length
                                        Case DbType.Binary
                                            ' Size is left unset, so the whole value is sent.
                                        Case Else
                                            Parameter.Size = 50
                                    End Select


                                    _command.Parameters.Add(Parameter)
                                    Parameter = Nothing
                                End If
                            Next

                            'Generate the Insert command string
                            Dim InsertFieldsString As String = InsertFields.Remove(InsertFields.Length - 1, 1).ToString.Insert(0, "(").Insert(InsertFields.Length + 1, ")")
                            Dim InsertValuesString As String = InsertValues.Remove(InsertValues.Length - 1, 1).ToString.Insert(0, "(").Insert(InsertValues.Length + 1, ")")

                            'Add the fields and values to the sql statement
                            SqlStatement.Append(InsertFieldsString & " Values" & InsertValuesString)
                            _command.CommandText = SqlStatement.ToString()

                            'Execute the command.
                            _command.ExecuteNonQuery()

                        Else

                            'Build the current Update statement
                            SqlStatement.Append("Update " & DBcommand.TableName & " SET ")

                            'Get all the fields that are due for updating.
                            For Each FieldMapping As DBFieldMapping In DBcommand.FieldMappings

                                'Set the source and destination field variables to save coding space.
                                SourceField = FieldMapping.SourceFieldName
                                DestinationField = FieldMapping.DestinationFieldName

                                'Do not include the primary key fields in the updates.
                                Dim UpdateKeyFound As Boolean = False
                                ' Key columns are matched case-insensitively and kept out of SET.
                                ' They appear only in the Where clause, so no parameter name is
                                ' added twice.
                                For Each UpdateKey As DBUpdateKey In DBcommand.UpdateKeys
                                    If UpdateKey.UpdateDestinationKey.ToUpper = DestinationField.ToUpper Then
                                        UpdateKeyFound = True
                                        Exit For
                                    End If
                                Next

                                ' Null fields are left unchanged rather than set to NULL.
                                If UpdateKeyFound = False AndAlso Row.IsNull(SourceField) = False Then
                                    'Add a comma to prevent sql errors
                                    InsertFields.Append(DestinationField & "=@" & DestinationField & ",")

                                    'Create a parameter object
                                    Parameter = New SqlParameter("@" & DestinationField, FieldMapping.FieldDataType)
                                    Parameter.Value = Row(SourceField)
                                    Parameter.Direction = ParameterDirection.Input

                                    'Set the size of the parameter.
                                    Select Case FieldMapping.FieldDataType
                                        Case DbType.String, DbType.StringFixedLength, DbType.AnsiString, DbType.AnsiStringFixedLength
                                            Dim Data As String = Row(SourceField)
                                            Parameter.Size = Data.Length
                                        Case DbType.Binary
                                            ' Size is left unset, so the whole value is sent.
                                        Case Else
                                            Parameter.Size = 50
                                    End Select


                                    _command.Parameters.Add(Parameter)
                                    Parameter = Nothing
                                End If
                            Next

                            'Generate the InsertFields string
                            Dim InsertFieldsString As String = InsertFields.ToString.Remove(InsertFields.Length - 1, 1)

                            'Add the data to the command.
                            SqlStatement.Append(InsertFieldsString)

                            'Build a primary field lookup.
                            SqlUpdateKeys = " Where "

                            'Get the primary fields that are due for updating.
                            For Each UpdateKey As DBUpdateKey In DBcommand.UpdateKeys
                                ' The key parameters are built again because the lookup's
                                ' parameters belong to UpdateKeysCommand, not to _command.
                                SqlUpdateKeys = SqlUpdateKeys & UpdateKey.UpdateDestinationKey & " = @" & UpdateKey.UpdateDestinationKey & " and "

                                'Create the parameter object
                                Parameter = New SqlParameter("@" & UpdateKey.UpdateDestinationKey, UpdateKey.UpdateKeyDataType)
                                Parameter.Direction = ParameterDirection.Input
                                Parameter.Value = Row(UpdateKey.UpdateSourceKey)

                                'Set the size of the parameter.
                                Select Case UpdateKey.UpdateKeyDataType
                                    Case DbType.String, DbType.StringFixedLength, DbType.AnsiString, DbType.AnsiStringFixedLength
                                        Dim Data As String = Row(UpdateKey.UpdateSourceKey)
                                        Parameter.Size = Data.Length
                                    Case Else
                                        Parameter.Size = 50
                                End Select

                                _command.Parameters.Add(Parameter)
                            Next

                            'Format the primary fields string
                            SqlUpdateKeys = SqlUpdateKeys.Remove(SqlUpdateKeys.Length - 5, 5)

                            'Add the primary fields to the update statement
                            SqlStatement.Append(SqlUpdateKeys)

                            'Update the command.
                            _command.CommandText = SqlStatement.ToString()

                            'Execute the command.
                            _command.ExecuteNonQuery()
                        End If

                    End If
                Catch sqlEx As SqlException
                    'Build the SQL exception
                    Dim Exception As DBExceptionService = BuildSqlException(sqlEx, DBcommand, "SqlServerService:ExecuteBatchCommand")
                    'Add the Exception error code
                    exceptions.Add(Exception)
                    Exception = Nothing

                    'Copy the Row to the failed Table
                    Dim failedRow As DataRow = FailedRecords.Rows.Add(Row.ItemArray)

                    'Set the the SQL error in the RowError variable
                    failedRow.RowError = sqlEx.Message

                    'If a transaction is currently open roll back the transactions.
                    If _inTransaction = True Then
                        ' Inside a transaction a SQL error on a row ends the call. Otherwise the
                        ' row is recorded and the loop continues.
                        _transactionFailed = True
                        Return False
                    End If

                    'Continue with the rest of the records.
                    Continue For

                Catch execptionEx As System.Exception
                    'Build the exception
                    Dim Exception As DBExceptionService = BuildException(execptionEx, DBcommand, "ExecuteBatchCommand")
                    'Add the Exception error code
                    exceptions.Add(Exception)
                    Exception = Nothing

                    'Copy the Row to the failed Table
                    Dim failedRow As DataRow = FailedRecords.Rows.Add(Row.ItemArray)

                    'Set the error in the RowError variable
                    failedRow.RowError = execptionEx.Message

                    'If a transaction is currently open roll back the transactions.
                    If _inTransaction = True Then
                        _transactionFailed = True
                        Return False
                    End If

                    'Continue with the rest of the records.
                    Continue For

                End Try
            Next

            'Close the connection if no transaction is taking place.
            If _inTransaction = False Then
                ' With _inTransaction set, the connection stays open for later calls that share
                ' GlobalConnection and its transaction.
                _command.Connection.Close()
            Else
                'Reset the transaction failed flag.
                _transactionFailed = False
            End If

            'Return the success status of the DTS import.
            Return True

        Catch sqlex As SqlException

            'Set the transaction failed flag.
            _transactionFailed = True

            'Build the SQL exception
            Dim Exception As DBExceptionService = BuildSqlException(sqlex, DBcommand, "SqlServerService:ExecuteDTSCommand")
            exceptions.Add(Exception)
            Exception = Nothing
            Return False

        Catch ex As System.Exception

            'Set the transaction failed flag.
            _transactionFailed = True

            'Build the exception
            Dim Exception As DBExceptionService = BuildException(ex, DBcommand, "SqlServerService:ExecuteDTSCommand")
            exceptions.Add(Exception)
            Exception = Nothing
            Return False

        Finally

            'Close the connection if no transaction is taking place.
            If _inTransaction = False Then
                If Not _command Is Nothing Then

                    'Close the connection
                    If _command.Connection.State = ConnectionState.Open Then
                        _command.Connection.Close()
                    End If

                    ' Cleared only when no transaction is held. Otherwise the command stays for
                    ' the next call.
                    _command = Nothing

                End If
            End If

        End Try
    End Function

#End Region

End Class
End Namespace

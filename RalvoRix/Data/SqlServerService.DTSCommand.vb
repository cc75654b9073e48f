' Copies the rows of a source query into a SQL Server table one row at a time, checking each
' mapped field against its rules before it is written. The source data comes from a separate
' DataService select, and the destination command comes from BuildDTSCommand. That command's
' connection is opened and, when requested, joined to a transaction kept in the class fields
' _transaction and _inTransaction. Each row is either inserted, or upserted by looking it up on
' its update keys first. Rows that fail a rule or a statement are copied into a FailedRecords
' table that the DBTransferCommand also exposes. In transactional mode the first failure stops the
' run and leaves the connection and transaction open on the instance.
Imports System.Data.SqlClient
Imports RalvoRix.Exception
Imports RalvoRix.Common
Imports RalvoRix.Enum
Imports RalvoRix.Enum.EnumerationService
Imports System
Imports System.Data
Imports System.Text
Imports System.Xml
Imports Microsoft.VisualBasic
Imports RalvoRix.Common.ValidationService


Namespace Data
    Partial Friend Class SqlServerService


#Region "Field Member"
#End Region




#Region "Execute DTS Command"
        ''' <summary>
        ''' Returns True when every source row has been visited, even if some rows were diverted to
        ''' FailedRecords in non-transactional mode. Returns False if the source select or command
        ''' build fails, if an upsert has no keys, if any setup step throws, or if any row fails
        ''' while a transaction is active.
        ''' </summary>
        Public Function ExecuteDTSCommand(ByVal DBcommand As DBTransferCommand, _
                                          ByVal exceptions As ExceptionCollection) As Boolean
            ' The flag is read once here, and _inTransaction mirrors it after the connection
            ' opens, so later branches test the field and not the command.
            Dim useTransaction As Boolean = DBcommand.UseTransaction
            Dim sourcefieldname As String = Nothing
            Dim destinationFieldName As String = Nothing
            Dim fieldNames As New StringBuilder
            Dim fieldValues As New StringBuilder
            Dim Query As New StringBuilder
            Dim parameter As SqlParameter = Nothing
            Try
                Dim sourceDataSet As DataSet = Nothing
                ' A fresh DataService runs only the source select; all writes go through
                ' Me._command.
                With New DataService
                    sourceDataSet = .ExecuteSelectCommand(DBcommand.SourceCommand, exceptions)
                    ' If the select returns Nothing without recording an exception, execution goes
                    ' on, and the later Tables lookup throws into the outer Catch.
                    If sourceDataSet Is Nothing AndAlso exceptions.Count > 0 Then
                        Dim ex As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, _
                                                               "Failed to generate the data for the source command", "SqlServerService Class", DBcommand, "SqlServerService:ExecuteDTSCommand")
                        exceptions.Add(ex)
                        ex = Nothing
                        Return False
                    End If
                    ' _command is a class field, so the Finally block and the transaction logic
                    ' below act on whatever this assignment leaves there.
                    Me._command = Me.BuildDTSCommand(DBcommand, exceptions)
                    If _command Is Nothing Then
                        Dim ex As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, _
                                                                "Failed to generate the DTS command", "SqlServerService Class", DBcommand, "SqlServerService:ExecuteDTSCommand")
                        exceptions.Add(ex)
                        ex = Nothing
                        Return False
                    End If
                    With Me._command
                        ' The connection must be opened before BeginTransaction, which SqlClient
                        ' only allows on an open connection.
                        .Connection.Open()
                        If useTransaction Then
                            Me._transaction = .Connection.BeginTransaction
                            ' Assigning the transaction to the command is needed because SqlClient
                            ' rejects commands on a connection with a pending local transaction
                            ' unless they carry it.
                            .Transaction = Me._transaction
                            Me._inTransaction = True
                        Else
                            Me._inTransaction = False
                        End If
                    End With
                    Me.FailedRecords = Nothing
                    ' An XML source can yield several tables, so one is picked by name; every
                    ' other provider, or an XML source with no table name, uses the first table.
                    If DBcommand.SourceCommand.ProviderType = ProviderEnum.XML AndAlso _
                       DBcommand.SourceTable IsNot Nothing AndAlso _
                       DBcommand.SourceTable <> String.Empty Then
                        Me.sourceTable = sourceDataSet.Tables(DBcommand.SourceTable)
                    Else
                        Me.sourceTable = sourceDataSet.Tables(0)
                    End If
                    ' Clone copies only the schema, so FailedRecords starts empty but can take any
                    ' source row's values.
                    Me.FailedRecords = Me.sourceTable.Clone
                    Me.FailedRecords.TableName = DBcommand.Name
                    ' The same table reference is handed to the caller before the loop, so failed
                    ' rows added during the loop are visible through DBcommand.FailedRecords.
                    DBcommand.FailedRecords = FailedRecords
                    For Each row As DataRow In Me.sourceTable.Rows
                        Dim transfer As Boolean = True
                        Try
                            For Each fieldMapping As DBFieldMapping In DBcommand.FieldMappings
                                If Not transfer Then Exit For
                                If fieldMapping.DBRules IsNot Nothing AndAlso fieldMapping.DBRules.Count > 0 Then

                                    For Each rule As DBRule In fieldMapping.DBRules
                                        If Not transfer Then Exit For
                                        sourcefieldname = fieldMapping.SourceFieldName
                                        destinationFieldName = fieldMapping.DestinationFieldName
                                        If rule.RuleType = DBRuleEnum.DefaultValue Then
                                            If row.IsNull(sourcefieldname) Then
                                                ' A default value is written into the source row
                                                ' itself, so later rules, the insert or update
                                                ' parameters, and any FailedRecords copy all see the
                                                ' filled-in value.
                                                row(sourcefieldname) = rule.Value
                                            End If
                                        Else
                                            ' Every rule type other than DefaultValue is delegated
                                            ' to ValidateRule, whose Boolean result decides
                                            ' whether the row is still transferred.
                                            transfer = ValidateRule(rule, destinationFieldName, row(sourcefieldname), exceptions)
                                            If transfer = False Then
                                                ' Rows.Add with ItemArray copies the values into a
                                                ' new row of FailedRecords, leaving the source row
                                                ' in place.
                                                Dim ErrorRow As DataRow = Me.FailedRecords.Rows.Add(row.ItemArray)
                                                Dim message As String = Nothing
                                                For Each ex As Exception.ExceptionService In exceptions
                                                    message = ex.Message + ". "
                                                Next
                                                ErrorRow.RowError = message
                                                ' Without a transaction, only this row is abandoned
                                                ' and the loop moves on. With one, the method
                                                ' returns at once, and the Finally block keeps the
                                                ' connection open because _inTransaction is still
                                                ' True.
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

                            ' Continue For here targets the row loop, since both field loops have
                            ' already ended, so nothing is written for a rejected row.
                            If Not transfer Then
                                transfer = True
                                Continue For
                            End If

                            ' _command is reused for every row, so the parameters and text
                            ' builders from the previous row must be discarded first; otherwise
                            ' parameter names would repeat.
                            Me._command.Parameters.Clear()
                            Query = Nothing
                            fieldNames = Nothing
                            fieldValues = Nothing
                            Query = New StringBuilder
                            fieldNames = New StringBuilder
                            fieldValues = New StringBuilder

                            ' When UpdateData is False, every row is a plain insert; otherwise
                            ' each row is looked up by its update keys and then updated or
                            ' inserted.
                            If DBcommand.UpdateData = False Then


                                Query.Append("Insert Into " + DBcommand.TableName)

                                For Each fieldMapping As DBFieldMapping In DBcommand.FieldMappings
                                    sourcefieldname = fieldMapping.SourceFieldName
                                    destinationFieldName = fieldMapping.DestinationFieldName
                                    ' Null source values are left out of both the column list and
                                    ' the value list, so the destination column takes its own
                                    ' default or null.
                                    If Not row.IsNull(sourcefieldname) Then
                                        fieldNames.Append(destinationFieldName + ",")
                                        fieldValues.Append("@" + destinationFieldName + ",")
                                        parameter = New SqlParameter("@" + destinationFieldName, fieldMapping.FieldDataType)
                                        parameter.Value = row(sourcefieldname)
                                        parameter.Direction = ParameterDirection.Input
                                        With fieldMapping
                                            Select Case .FieldDataType
                                                ' String parameters are sized to the current value's
                                                ' length; binary, object and xml values keep the size
                                                ' of the value; every other type gets a fixed size of 50.
                                                Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
                                                    ' The size is taken from this row's value; for
                                                    ' example, "Smith" gives a parameter size of 5.
                                                    Dim x As String = row(sourcefieldname)
                                                    parameter.Size = x.Length
                                                Case DbType.Binary, DbType.Object, DbType.Xml
                                                    ' Size is left unset so it follows the value.
                                                Case Else
                                                    parameter.Size = 50
                                            End Select
                                        End With


                                        Me._command.Parameters.Add(parameter)
                                        parameter = Nothing
                                    End If
                                Next

                                ' Remove trims the trailing comma in place, so the later
                                ' fieldNames.Length already reflects the shorter text. For "A,B,"
                                ' it becomes "A,B", then "(A,B", and the ")" is inserted at 3+1=4
                                ' to give "(A,B)". If every mapped value is null, the builder is
                                ' empty and Remove throws, which the row-level Catch records as a
                                ' failed row.
                                Dim fieldnameslist As String = fieldNames.Remove(fieldNames.Length - 1, 1).ToString.Insert(0, "(").Insert(fieldNames.Length + 1, ")")
                                Dim fieldValueslist As String = fieldValues.Remove(fieldValues.Length - 1, 1).ToString.Insert(0, "(").Insert(fieldValues.Length + 1, ")")
                                ' For example, mappings A and B give "Insert Into T(A,B)
                                ' Values(@A,@B)".
                                Query.Append(fieldnameslist + " Values" + fieldValueslist)

                                With Me._command
                                    .CommandText = Query.ToString
                                    .ExecuteNonQuery()
                                End With
                            Else
                                ' This check runs inside the row loop, so rows already written
                                ' before it returns stay written, or stay pending in the
                                ' transaction.
                                If DBcommand.UpdateKeys Is Nothing OrElse DBcommand.UpdateKeys.Count = 0 Then
                                    Dim ex As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, _
                                                            "The primary key for updating the data must be provided", "SqlServerService Class", DBcommand, "SqlServerService:ExecuteDTSCommand")
                                    exceptions.Add(ex)
                                    ex = Nothing
                                    Return False
                                End If
                                Dim Where As String = Nothing
                                Dim ChoiceFilds As String = Nothing
                                Dim Query1 As String = Nothing
                                Dim parameter1 As SqlParameter = Nothing
                                ' A separate command is used for the existence check, so the key
                                ' parameters it needs do not mix with the parameters on _command.
                                ' It shares _command's connection.
                                Dim Command As New SqlCommand
                                Command.CommandType = CommandType.Text
                                Command.Connection = _command.Connection
                                For Each updateKey As DBUpdateKey In DBcommand.UpdateKeys
                                    Where = Where + updateKey.UpdateDestinationKey + " = @" + updateKey.UpdateDestinationKey + " and "
                                    ChoiceFilds = ChoiceFilds + updateKey.UpdateDestinationKey + ", "
                                    parameter1 = New SqlParameter("@" + updateKey.UpdateDestinationKey, updateKey.UpdateKeyDataType)
                                    parameter1.Direction = ParameterDirection.Input
                                    ' The key value is read from the source column
                                    ' UpdateSourceKey, but it is matched against the destination
                                    ' column UpdateDestinationKey.
                                    parameter1.Value = row(updateKey.UpdateSourceKey)
                                    Select Case updateKey.UpdateKeyDataType
                                        Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
                                            Dim textvalue1 As String = row(updateKey.UpdateSourceKey)
                                            parameter1.Size = textvalue1.Length
                                        Case Else
                                            parameter1.Size = 50
                                    End Select
                                    Command.Parameters.Add(parameter1)
                                Next
                                ' " and " is five characters and ", " is two, so these calls strip
                                ' the trailing separators. Keys ID and Code give "ID = @ID and
                                ' Code = @Code" and "ID, Code".
                                Dim whereClause As String = Where.Remove(Where.Length - 5, 5)
                                Dim fieldsClause As String = ChoiceFilds.Remove(ChoiceFilds.Length - 2, 2)
                                Query1 = "Select " + fieldsClause + " From " + DBcommand.TableName + " Where " + whereClause
                                Command.CommandText = Query1
                                If Not _transaction Is Nothing AndAlso DBcommand.UseTransaction Then Command.Transaction = Me.Transaction
                                ' SingleRow is enough here, because only the presence of a
                                ' matching row is used.
                                Dim response As SqlDataReader = Command.ExecuteReader(CommandBehavior.SingleRow)
                                Dim FoundRow As Boolean = response.HasRows

                                ' The reader is closed before _command runs on the same
                                ' connection, since SqlClient allows only one open reader per
                                ' connection unless multiple active result sets are enabled.
                                response.Close()

                                ' When no row with these key values exists, the row is inserted,
                                ' using the same null-skipping rules as the plain insert branch.
                                If FoundRow = False Then

                                    Query.Append("Insert Into " + DBcommand.TableName)

                                    For Each fieldMapping As DBFieldMapping In DBcommand.FieldMappings
                                        sourcefieldname = fieldMapping.SourceFieldName
                                        destinationFieldName = fieldMapping.DestinationFieldName
                                        If Not row.IsNull(sourcefieldname) Then
                                            fieldNames.Append(destinationFieldName + ",")
                                            fieldValues.Append("@" + destinationFieldName + ",")
                                            parameter = New SqlParameter("@" + destinationFieldName, fieldMapping.FieldDataType)
                                            parameter.Value = row(sourcefieldname)
                                            parameter.Direction = ParameterDirection.Input
                                            With fieldMapping
                                                Select Case .FieldDataType
                                                    Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
                                                        Dim textvalue As String = row(sourcefieldname)
                                                        parameter.Size = textvalue.Length
                                                    Case DbType.Binary, DbType.Object, DbType.Xml
                                                    Case Else
                                                        parameter.Size = 50
                                                End Select
                                            End With


                                            Me._command.Parameters.Add(parameter)
                                            parameter = Nothing
                                        End If
                                    Next

                                    ' This has the same in-place trimming and bracketing as the
                                    ' plain insert, so it also throws when every mapped value in
                                    ' the row is null.
                                    Dim fieldnameslist As String = fieldNames.Remove(fieldNames.Length - 1, 1).ToString.Insert(0, "(").Insert(fieldNames.Length + 1, ")")
                                    Dim fieldValueslist As String = fieldValues.Remove(fieldValues.Length - 1, 1).ToString.Insert(0, "(").Insert(fieldValues.Length + 1, ")")
                                    Query.Append(fieldnameslist + " Values" + fieldValueslist)

                                    With Me._command
                                        .CommandText = Query.ToString
                                        .ExecuteNonQuery()
                                    End With

                                Else

                                    Query.Append("Update " + DBcommand.TableName + " SET ")

                                    For Each fieldMapping As DBFieldMapping In DBcommand.FieldMappings
                                        sourcefieldname = fieldMapping.SourceFieldName
                                        destinationFieldName = fieldMapping.DestinationFieldName
                                        Dim IsKey As Boolean = False
                                        For Each updateKey As DBUpdateKey In DBcommand.UpdateKeys
                                            ' The match is case-insensitive, so a key column is
                                            ' never placed in the SET list; it appears only in the
                                            ' WHERE clause, and its @ parameter is added only
                                            ' once.
                                            If updateKey.UpdateDestinationKey.ToUpper = destinationFieldName.ToUpper Then
                                                IsKey = True
                                                Exit For
                                            End If
                                        Next
                                        If Not IsKey Then
                                            If Not row.IsNull(sourcefieldname) Then
                                                fieldNames.Append(destinationFieldName + "=@" + destinationFieldName + ",")
                                                parameter = New SqlParameter("@" + destinationFieldName, fieldMapping.FieldDataType)
                                                parameter.Value = row(sourcefieldname)
                                                parameter.Direction = ParameterDirection.Input
                                                With fieldMapping
                                                    Select Case .FieldDataType
                                                        Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
                                                            Dim textvalue As String = row(sourcefieldname)
                                                            parameter.Size = textvalue.Length
                                                        Case DbType.Binary, DbType.Object, DbType.Xml
                                                        Case Else
                                                            parameter.Size = 50
                                                    End Select
                                                End With
                                                Me._command.Parameters.Add(parameter)
                                                parameter = Nothing
                                            End If
                                        End If
                                    Next
                                    ' This drops the trailing comma; if every non-key field is
                                    ' null, the builder is empty and Remove throws into the
                                    ' row-level Catch.
                                    Dim fields As String = fieldNames.ToString.Remove(fieldNames.Length - 1, 1)
                                    Query.Append(fields)
                                    Where = " Where "
                                    ' The key parameters are added to _command next to the SET
                                    ' parameters, so one statement such as "Update T SET
                                    ' Name=@Name Where ID = @ID" carries both.
                                    For Each Uksource As DBUpdateKey In DBcommand.UpdateKeys
                                        Where = Where + Uksource.UpdateDestinationKey + " = @" + Uksource.UpdateDestinationKey + " and "
                                        parameter = New SqlParameter("@" + Uksource.UpdateDestinationKey, _
                                                                     Uksource.UpdateKeyDataType)
                                        parameter.Direction = ParameterDirection.Input
                                        parameter.Value = row(Uksource.UpdateSourceKey)
                                        With Uksource
                                            Select Case .UpdateKeyDataType
                                                Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength
                                                    Dim textvalue As String = row(Uksource.UpdateSourceKey)
                                                    parameter.Size = textvalue.Length
                                                Case Else
                                                    parameter.Size = 50
                                            End Select
                                        End With
                                        Me._command.Parameters.Add(parameter)
                                    Next
                                    ' This removes the final " and ", leaving " Where ID = @ID"
                                    ' for a single key.
                                    Where = Where.Remove(Where.Length - 5, 5)
                                    Query.Append(Where)
                                    Me._command.CommandText = Query.ToString
                                    Me._command.ExecuteNonQuery()
                                End If
                            End If

                        Catch exp As SqlException
                            ' A SQL error on one row is logged and the row is copied to
                            ' FailedRecords. Without a transaction the loop goes on to the next
                            ' row; with one the method stops.
                            Dim ex As DBExceptionService = BuildSqlException(exp, DBcommand, "SqlServerService:ExecuteBatchCommand")
                            exceptions.Add(ex)
                            ex = Nothing
                            Dim ErrorRow As DataRow = Me.FailedRecords.Rows.Add(row.ItemArray)
                            ErrorRow.RowError = exp.Message
                            If Me._inTransaction Then
                                Me._transactionFailed = True
                                Return False
                            End If
                        Catch e As System.Exception
                            ' Conversion and lookup errors, such as a missing source column or a
                            ' failed cast to String, take this path and are handled the same way
                            ' as SQL errors.
                            Dim ex As DBExceptionService = BuildException(e, DBcommand, "ExecuteBatchCommand")
                            exceptions.Add(ex)
                            ex = Nothing
                            Dim ErrorRow As DataRow = Me.FailedRecords.Rows.Add(row.ItemArray)
                            ErrorRow.RowError = e.Message
                            If Me._inTransaction Then
                                Me._transactionFailed = True
                                Return False
                            End If
                        End Try
                    Next
                    ' Without a transaction, the connection is closed once all rows are done. With
                    ' one, the connection and _transaction stay open, and nothing in this method
                    ' commits or rolls back.
                    If _inTransaction = False Then
                        Me._command.Connection.Close()
                    Else
                        ' Reaching this point means no row failed inside the transaction, so the
                        ' failure flag is cleared.
                        _transactionFailed = False
                    End If
                    Return True
                End With
            Catch exp As SqlException
                ' Failures outside the row loop also set _transactionFailed. These include the
                ' source select, the command build, opening the connection, BeginTransaction and
                ' the source table lookup.
                Me._transactionFailed = True
                Dim ex As DBExceptionService = BuildSqlException(exp, DBcommand, "SqlServerService:ExecuteActionCommand")
                exceptions.Add(ex)
                ex = Nothing
                Return False
            Catch e As System.Exception
                Me._transactionFailed = True
                Dim ex As DBExceptionService = BuildException(e, DBcommand, "SqlServerService:ExecuteActionCommand")
                exceptions.Add(ex)
                ex = Nothing
                Return False
            Finally
                ' Finally also runs after every Return. It releases the connection and clears
                ' _command only when no transaction is active, so a pending transaction keeps its
                ' command and connection.
                If Not _inTransaction AndAlso Me._command IsNot Nothing Then
                    If Me._command.Connection.State = ConnectionState.Open Then Me._command.Connection.Close()
                    Me._command = Nothing
                End If
            End Try
        End Function
#End Region


    End Class
End Namespace

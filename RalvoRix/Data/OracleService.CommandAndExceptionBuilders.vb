' Converts the program's own command descriptions into OracleCommand objects ready for execution,
' and reports failures as DBExceptionService records rather than letting exceptions escape. Each
' builder reads the connection string, type, parameters and, where present, the transaction flag
' from the command object, and checks that required values are present. It then creates an
' unopened OracleConnection and an OracleCommand bound to it. A check failure becomes a rule
' exception and any thrown error becomes an ordinary one; both are appended to the caller's
' ExceptionCollection and the builder returns Nothing, so callers must test the result for Nothing
' and then read the collection. The exception helpers are overloaded for DBCommand and
' DBTransferCommand, and the event handler copies row update errors onto the failing DataRow.
Imports System.Runtime.InteropServices
Imports RalvoRix.Enum
Imports RalvoRix.Enum.EnumerationService


Namespace Data
    Partial Friend Class OracleService


        '**********************************************************************************
        '**********************************************************************************
        '
        'PRIVATE SUBS/FUNCTIONS
        'AVAILABLE TO INTERNAL OBJECTS
        '
        '**********************************************************************************
        '**********************************************************************************


        '**********************************************************************************
        'Function:	BuildActionCommand()
        'Purpose:	Builds a OracleCommand Object
        '**********************************************************************************
        Private Function BuildActionCommand(ByVal DBcommand As DBActionCommand, <Out()> ByRef useTransation As Boolean, ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As OracleClient.OracleCommand

            ' Held outside the Try so the Finally block can clear it; the function result keeps
            ' its own reference, so clearing this local does not affect what the caller receives.
            Dim OracleCommand As OracleClient.OracleCommand = Nothing
            Dim CommandText As String
            Dim CommandTimeOut As Integer
            Dim CommandType As [Enum].EnumerationService.CommandEnum
            Dim OracleConnection As OracleClient.OracleConnection
            Dim ConnectionString As String
            Dim OraclePrm As OracleClient.OracleParameter
            Dim params As DBParameterCollection = Nothing

            Try

                ' Every value is copied from the input command before any check, so the checks and
                ' the catch blocks all work from this single snapshot.
                ConnectionString = DBcommand.ConnectionString
                CommandText = DBcommand.CommandText
                CommandTimeOut = DBcommand.CommandTimeOut
                CommandType = DBcommand.CommandType
                params = DBcommand.Parameters
                ' The out flag is assigned before validation, so it carries the command's
                ' UseTransaction value even when the function exits early with Nothing.
                useTransation = DBcommand.UseTransaction

                ' The connection string is checked before the command text, so when both are
                ' missing only the connection string error is recorded. A check failure adds one
                ' entry to the collection and returns Nothing without throwing.
                If (ConnectionString Is Nothing) Then

                    ' GeneralException is passed as the error number, and the source text is
                    ' fixed, so every rule failure from this builder looks alike apart from its
                    ' message.
                    Dim dbEx_1 As Exception.DBExceptionService = BuildRuleException( _
                           ExceptionNumberType.GeneralException, _
                           "Connection string required", _
                           "OracleService Class", _
                           DBcommand, _
                           "OracleService:BuildActionCommand")
                    exceptions.Add(dbEx_1)
                    dbEx_1 = Nothing

                    BuildActionCommand = Nothing
                    Exit Function

                ElseIf (CommandText Is Nothing) Then

                    Dim dbEx_2 As Exception.DBExceptionService = BuildRuleException( _
                           ExceptionNumberType.GeneralException, _
                           "SQL command required", _
                           "OracleService Class", _
                           DBcommand, _
                           "OracleService:BuildActionCommand")
                    exceptions.Add(dbEx_2)
                    dbEx_2 = Nothing

                    BuildActionCommand = Nothing
                    Exit Function

                End If

                'CREATE OBJECT AND ASSIGN VALUES
                OracleConnection = New OracleClient.OracleConnection()
                ' The connection is only configured, not opened; it must be opened before the
                ' returned command can run.
                OracleConnection.ConnectionString = ConnectionString

                OracleCommand = New OracleClient.OracleCommand()
                ' Binding the connection here means the caller receives a command that already
                ' knows where to run, with no separate connection to pass along.
                OracleCommand.Connection = OracleConnection

                ' Only Sql and StoredProcedure are mapped; any other enum value leaves the command
                ' type at the OracleCommand default, which in ADO.NET is Text.
                Select Case CommandType
                    Case [Enum].EnumerationService.CommandEnum.Sql
                        OracleCommand.CommandType = System.Data.CommandType.Text
                    Case [Enum].EnumerationService.CommandEnum.StoredProcedure
                        OracleCommand.CommandType = System.Data.CommandType.StoredProcedure
                End Select

                'BUILD PARAMETER LIST
                If (Not params Is Nothing) Then
                    If (params.Count > 0) Then
                        Dim param As DBParameter
                        ' Parameters are added in the collection's enumeration order. With a
                        ' StoredProcedure command, OracleClient binds by name, so the names must
                        ' match the procedure's argument names.
                        For Each param In params

                            OraclePrm = New OracleClient.OracleParameter()

                            ' A DateTime parameter is created with OracleType.DateTime explicitly;
                            ' every other type is passed through exactly as the DBParameter holds
                            ' it.
                            If (param.ParameterType = DbType.DateTime) Then
                                OraclePrm = New OracleClient.OracleParameter( _
                                param.ParameterName, _
                                OracleClient.OracleType.DateTime)
                            Else
                                OraclePrm = New OracleClient.OracleParameter(param.ParameterName, param.ParameterType)
                            End If

                            ' Value, direction and size come straight from the DBParameter, so an
                            ' Output or InputOutput parameter needs a Size large enough for the
                            ' returned value or the provider may truncate or reject it.
                            OraclePrm.Value = param.ParameterValue
                            OraclePrm.Direction = param.ParameterDirection
                            OraclePrm.Size = param.ParameterSize
                            OracleCommand.Parameters.Add(OraclePrm)
                            OraclePrm = Nothing
                        Next
                    End If
                End If

                ' The text is set last, after the parameters; the order has no effect on the
                ' provider, because nothing executes until the caller runs the command.
                OracleCommand.CommandText = CommandText

                ' Assigning the function result here is what keeps the command alive past the
                ' Finally block that clears the local variable.
                BuildActionCommand = OracleCommand

            Catch exSql As OracleClient.OracleException

                ' Provider errors are caught before the general handler so they go through
                ' BuildOracleException; both paths record RuleViolation False and return Nothing.
                Dim dbEx_3 As Exception.DBExceptionService = BuildOracleException( _
                    exSql, _
                    DBcommand, _
                    "OracleService:BuildActionCommand")
                exceptions.Add(dbEx_3)
                dbEx_3 = Nothing
                ' Reassigns the out flag in case the failure came before it was set in the Try
                ' block, so the caller always gets the command's own flag.
                useTransation = DBcommand.UseTransaction

                BuildActionCommand = Nothing

            Catch ex As System.Exception

                Dim dbEx_4 As Exception.DBExceptionService = BuildException( _
                    ex, _
                    DBcommand, _
                    "OracleService:BuildActionCommand")
                exceptions.Add(dbEx_4)
                dbEx_4 = Nothing
                useTransation = DBcommand.UseTransaction

                BuildActionCommand = Nothing

            Finally

                ' Clears only the local references; the connection stays reachable through the
                ' returned command's Connection property.
                OracleCommand = Nothing
                OracleConnection = Nothing

                OraclePrm = Nothing

            End Try

        End Function

        '**********************************************************************************
        'Function:	BuildAdapterCommand()
        'Purpose:	Builds a OracleCommand Object
        '**********************************************************************************
        Private Function BuildAdapterCommand(ByVal DBcommand As DBActionCommand, <Out()> ByRef useTransation As Boolean, ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As OracleClient.OracleCommand

            ' Builds a command meant for a data adapter: parameters are bound to DataRow columns
            ' instead of carrying fixed values. Checks, connection setup and error handling match
            ' BuildActionCommand.
            Dim OracleCommand As OracleClient.OracleCommand = Nothing
            Dim CommandText As String
            Dim CommandTimeOut As Integer
            Dim CommandType As [Enum].EnumerationService.CommandEnum
            Dim OracleConnection As OracleClient.OracleConnection
            Dim ConnectionString As String
            Dim OraclePrm As OracleClient.OracleParameter
            Dim params As DBParameterCollection = Nothing

            Try

                ConnectionString = DBcommand.ConnectionString
                CommandText = DBcommand.CommandText
                CommandTimeOut = DBcommand.CommandTimeOut
                CommandType = DBcommand.CommandType
                params = DBcommand.Parameters
                ' Set before the checks so an early exit still reports the command's transaction
                ' setting.
                useTransation = DBcommand.UseTransaction

                ' As in BuildActionCommand, a missing connection string takes priority over
                ' missing command text and yields Nothing with one rule exception.
                If (ConnectionString Is Nothing) Then

                    Dim dbEx_1 As Exception.DBExceptionService = BuildRuleException( _
                           ExceptionNumberType.GeneralException, _
                           "Connection string required", _
                           "OracleService Class", _
                           DBcommand, _
                           "OracleService:BuildAdapterCommand")
                    exceptions.Add(dbEx_1)
                    dbEx_1 = Nothing

                    BuildAdapterCommand = Nothing
                    Exit Function

                ElseIf (CommandText Is Nothing) Then

                    Dim dbEx_2 As Exception.DBExceptionService = BuildRuleException( _
                           ExceptionNumberType.GeneralException, _
                           "SQL command required", _
                           "OracleService Class", _
                           DBcommand, _
                           "OracleService:BuildAdapterCommand")
                    exceptions.Add(dbEx_2)
                    dbEx_2 = Nothing

                    BuildAdapterCommand = Nothing
                    Exit Function

                End If

                'CREATE OBJECT AND ASSIGN VALUES
                OracleConnection = New OracleClient.OracleConnection()
                OracleConnection.ConnectionString = ConnectionString

                OracleCommand = New OracleClient.OracleCommand()
                OracleCommand.Connection = OracleConnection

                Select Case CommandType
                    Case [Enum].EnumerationService.CommandEnum.Sql
                        OracleCommand.CommandType = System.Data.CommandType.Text
                    Case [Enum].EnumerationService.CommandEnum.StoredProcedure
                        OracleCommand.CommandType = System.Data.CommandType.StoredProcedure
                End Select

                'BUILD PARAMETER LIST
                If (Not params Is Nothing) Then
                    If (params.Count > 0) Then
                        Dim param As DBParameter
                        For Each param In params

                            ' No Value is assigned and there is no DateTime special case; each
                            ' parameter takes its type as given, and its value comes from the row
                            ' when the adapter runs the command.
                            OraclePrm = New OracleClient.OracleParameter( _
                            param.ParameterName, _
                            param.ParameterType)

                            ' Current makes the adapter read the row's current values, such as the
                            ' edited values during an update, rather than the values originally
                            ' loaded.
                            OraclePrm.SourceVersion = DataRowVersion.Current
                            ' A SourceColumn is set only when one is given; with an empty name the
                            ' parameter keeps the provider's default mapping. Null is treated like
                            ' an empty string by VB string comparison here.
                            If Not param.SourceColumn = "" Then
                                OraclePrm.SourceColumn = param.SourceColumn
                            End If
                            ' Size and direction are copied the same way as in the action builder;
                            ' an output parameter mapped to a column lets the adapter write the
                            ' returned value back into the row.
                            OraclePrm.Size = param.ParameterSize
                            OraclePrm.Direction = param.ParameterDirection
                            OracleCommand.Parameters.Add(OraclePrm)
                            OraclePrm = Nothing

                        Next
                    End If
                End If

                ' The text is set after the parameter list, as in the other builders.
                OracleCommand.CommandText = CommandText

                BuildAdapterCommand = OracleCommand

            Catch exSql As OracleClient.OracleException

                Dim dbEx_3 As Exception.DBExceptionService = BuildOracleException( _
                    exSql, _
                    DBcommand, _
                    "OracleService:BuildAdapterCommand")
                exceptions.Add(dbEx_3)
                dbEx_3 = Nothing
                useTransation = DBcommand.UseTransaction

                BuildAdapterCommand = Nothing

            Catch ex As System.Exception

                Dim dbEx_4 As Exception.DBExceptionService = BuildException( _
                    ex, _
                    DBcommand, _
                    "OracleService:BuildAdapterCommand")
                exceptions.Add(dbEx_4)
                dbEx_4 = Nothing
                useTransation = DBcommand.UseTransaction

                BuildAdapterCommand = Nothing

            Finally

                ' Only locals are cleared; the returned command still holds its connection and
                ' parameters.
                OracleCommand = Nothing
                OracleConnection = Nothing

                OraclePrm = Nothing

            End Try

        End Function

        '**********************************************************************************
        'Function:	BuildScalarCommand()
        'Purpose:	Builds a OracleCommand Object
        '**********************************************************************************
        Private Function BuildScalarCommand(ByVal DBcommand As DBScalarCommand, ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As OracleClient.OracleCommand

            ' Builds a command for a single-value query. It has no transaction flag, but otherwise
            ' follows the same checks, parameter rules and error handling as BuildActionCommand.
            Dim OracleCommand As OracleClient.OracleCommand = Nothing
            Dim CommandText As String
            Dim CommandTimeOut As Integer
            Dim CommandType As [Enum].EnumerationService.CommandEnum
            Dim OracleConnection As OracleClient.OracleConnection
            Dim ConnectionString As String
            Dim OraclePrm As OracleClient.OracleParameter
            Dim params As DBParameterCollection = Nothing

            Try

                ' The values are read once from the scalar command; this overload's input type
                ' offers no UseTransaction to report.
                ConnectionString = DBcommand.ConnectionString
                CommandText = DBcommand.CommandText
                CommandTimeOut = DBcommand.CommandTimeOut
                CommandType = DBcommand.CommandType
                params = DBcommand.Parameters

                ' Same order as the other builders: connection string first, then command text;
                ' each failure records one rule exception and returns Nothing.
                If (ConnectionString Is Nothing) Then

                    Dim dbEx_1 As Exception.DBExceptionService = BuildRuleException( _
                           ExceptionNumberType.GeneralException, _
                           "Connection string required", _
                           "OracleService Class", _
                           DBcommand, _
                           "OracleService:BuildScalarCommand")
                    exceptions.Add(dbEx_1)
                    dbEx_1 = Nothing

                    BuildScalarCommand = Nothing
                    Exit Function

                ElseIf (CommandText Is Nothing) Then

                    Dim dbEx_2 As Exception.DBExceptionService = BuildRuleException( _
                           ExceptionNumberType.GeneralException, _
                           "SQL command required", _
                           "OracleService Class", _
                           DBcommand, _
                           "OracleService:BuildScalarCommand")
                    exceptions.Add(dbEx_2)
                    dbEx_2 = Nothing

                    BuildScalarCommand = Nothing
                    Exit Function

                End If

                'CREATE OBJECT AND ASSIGN VALUES
                OracleConnection = New OracleClient.OracleConnection()
                OracleConnection.ConnectionString = ConnectionString

                OracleCommand = New OracleClient.OracleCommand()
                OracleCommand.Connection = OracleConnection

                Select Case CommandType
                    Case [Enum].EnumerationService.CommandEnum.Sql
                        OracleCommand.CommandType = System.Data.CommandType.Text
                    Case [Enum].EnumerationService.CommandEnum.StoredProcedure
                        OracleCommand.CommandType = System.Data.CommandType.StoredProcedure
                End Select

                'BUILD PARAMETER LIST
                If (Not params Is Nothing) Then
                    If (params.Count > 0) Then
                        Dim param As DBParameter
                        For Each param In params

                            OraclePrm = New OracleClient.OracleParameter()

                            ' As in the action builder, DateTime gets OracleType.DateTime and all
                            ' other types pass through unchanged.
                            If (param.ParameterType = DbType.DateTime) Then
                                OraclePrm = New OracleClient.OracleParameter( _
                                param.ParameterName, _
                                OracleClient.OracleType.DateTime)
                            Else
                                OraclePrm = New OracleClient.OracleParameter(param.ParameterName, param.ParameterType)
                            End If

                            ' Direction and size are copied, so a scalar command can still carry
                            ' output parameters if the DBParameter asks for them.
                            OraclePrm.Value = param.ParameterValue
                            OraclePrm.Direction = param.ParameterDirection
                            OraclePrm.Size = param.ParameterSize
                            OracleCommand.Parameters.Add(OraclePrm)
                            OraclePrm = Nothing

                        Next
                    End If
                End If

                ' Like the other builders, the text is assigned last and nothing is executed here.
                OracleCommand.CommandText = CommandText

                BuildScalarCommand = OracleCommand

            Catch exSql As OracleClient.OracleException

                ' The catch blocks here do not touch any out flag, because this builder has none.
                Dim dbEx_3 As Exception.DBExceptionService = BuildOracleException( _
                    exSql, _
                    DBcommand, _
                    "OracleService:BuildScalarCommand")
                exceptions.Add(dbEx_3)
                dbEx_3 = Nothing

                BuildScalarCommand = Nothing

            Catch ex As System.Exception

                Dim dbEx_4 As Exception.DBExceptionService = BuildException( _
                    ex, _
                    DBcommand, _
                    "OracleService:BuildScalarCommand")
                exceptions.Add(dbEx_4)
                dbEx_4 = Nothing

                BuildScalarCommand = Nothing

            Finally

                OracleCommand = Nothing
                OracleConnection = Nothing

                OraclePrm = Nothing

            End Try

        End Function

        '**********************************************************************************
        'Function:	BuildBatchCommand()
        'Purpose:	Builds a OracleCommand Object
        '**********************************************************************************
        Private Function BuildBatchCommand(ByVal DBcommand As DBBatchCommand, <Out()> ByRef useTransation As Boolean, ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As OracleClient.OracleCommand

            ' Builds only a connected, empty command: no text, type or parameters are set, so the
            ' caller must fill those in before each statement of the batch runs.
            Dim OracleCommand As OracleClient.OracleCommand = Nothing
            Dim CommandTimeOut As Integer
            Dim CommandType As [Enum].EnumerationService.CommandEnum
            Dim OracleConnection As OracleClient.OracleConnection
            Dim ConnectionString As String

            Try

                ' Command text is never read, so only the connection string is checked.
                ConnectionString = DBcommand.ConnectionString
                CommandTimeOut = DBcommand.CommandTimeOut
                CommandType = DBcommand.CommandType
                useTransation = DBcommand.UseTransaction

                ' A missing connection string records one rule exception and returns Nothing; the
                ' out flag was already set just above.
                If (ConnectionString Is Nothing) Then

                    Dim dbEx_1 As Exception.DBExceptionService = BuildRuleException( _
                           ExceptionNumberType.GeneralException, _
                           "Connection string required", _
                           "OracleService Class", _
                           DBcommand, _
                           "OracleService:BuildBatchCommand")
                    exceptions.Add(dbEx_1)
                    dbEx_1 = Nothing

                    BuildBatchCommand = Nothing
                    Exit Function

                End If

                'CREATE OBJECT AND ASSIGN VALUES
                OracleConnection = New OracleClient.OracleConnection()
                ' As in the other builders, the connection is configured but not opened.
                OracleConnection.ConnectionString = ConnectionString

                OracleCommand = New OracleClient.OracleCommand()
                OracleCommand.Connection = OracleConnection

                ' The returned command has the provider's default CommandType, since no mapping
                ' from the batch command's type is applied here.
                BuildBatchCommand = OracleCommand


            Catch exSql As OracleClient.OracleException

                Dim dbEx_3 As Exception.DBExceptionService = BuildOracleException( _
                    exSql, _
                    DBcommand, _
                    "OracleService:BuildBatchCommand")
                exceptions.Add(dbEx_3)
                dbEx_3 = Nothing
                ' Sets the out flag again so it is set even when the failure happened before the
                ' assignment in the Try block.
                useTransation = DBcommand.UseTransaction

                BuildBatchCommand = Nothing

            Catch ex As System.Exception

                Dim dbEx_4 As Exception.DBExceptionService = BuildException( _
                    ex, _
                    DBcommand, _
                    "OracleService:BuildBatchCommand")
                exceptions.Add(dbEx_4)
                dbEx_4 = Nothing
                useTransation = DBcommand.UseTransaction

                BuildBatchCommand = Nothing

            Finally

                OracleCommand = Nothing
                OracleConnection = Nothing

            End Try

        End Function

        '**********************************************************************************
        'Function:	BuildOracleException()
        'Purpose:	Builds an ExceptionService object
        '**********************************************************************************
        Private Function BuildOracleException( _
        ByVal exSql As OracleClient.OracleException, _
        ByVal DBcommand As DBCommand, _
        ByVal methodName As String) _
        As Exception.DBExceptionService

            ' Builds a non-rule exception record from a provider error; the stack and source come
            ' from the OracleException itself.
            Dim exService As Exception.DBExceptionService = New Exception.DBExceptionService()

            ' CommandText is copied unless the method name contains "BuildBatchCommand". For
            ' "OracleService:BuildBatchCommand" IndexOf returns 14, so the text is skipped; for
            ' "OracleService:BuildActionCommand" it returns -1 and the text is recorded. The test
            ' is case sensitive, so callers must pass the name with that exact casing.
            If (methodName.IndexOf("BuildBatchCommand") = -1) Then
                exService.CommandText = DBcommand.CommandText
            End If
            exService.CommandName = DBcommand.Name
            exService.Message = exSql.Message
            exService.ErrorSource = exSql.Source
            exService.ErrorStack = exSql.StackTrace
            exService.MethodName = methodName
            ' False marks this as an error thrown at run time, in contrast to the check failures
            ' produced by BuildRuleException.
            exService.RuleViolation = False

            BuildOracleException = exService

        End Function
        ''' <summary>
        ''' Overload chosen when the argument's declared type is DBTransferCommand; it never records
        ''' command text, whatever the method name.
        ''' </summary>
        Private Function BuildOracleException( _
        ByVal exSql As OracleClient.OracleException, _
        ByVal DBcommand As DBTransferCommand, _
        ByVal methodName As String) _
        As Exception.DBExceptionService

            ' Fields match the DBCommand overload except that CommandText stays unset.
            Dim exService As Exception.DBExceptionService = New Exception.DBExceptionService()

            exService.CommandName = DBcommand.Name
            exService.Message = exSql.Message
            exService.ErrorSource = exSql.Source
            exService.ErrorStack = exSql.StackTrace
            exService.MethodName = methodName
            exService.RuleViolation = False

            BuildOracleException = exService

        End Function

        '**********************************************************************************
        'Function:	BuildException()
        'Purpose:	Builds an ExceptionService object
        '**********************************************************************************
        Private Function BuildException(ByVal ex As System.Exception, ByVal DBcommand As DBCommand, ByVal methodName As String) As Exception.DBExceptionService
            ' Same shape as BuildOracleException but takes any exception; used by the builders'
            ' general catch blocks after provider errors are handled separately.
            Dim exService As Exception.DBExceptionService = New Exception.DBExceptionService()
            ' Uses the same method name test as BuildOracleException, so batch failures are
            ' recorded without command text.
            If (methodName.IndexOf("BuildBatchCommand") = -1) Then
                exService.CommandText = DBcommand.CommandText
            End If
            exService.CommandName = DBcommand.Name
            exService.Message = ex.Message
            exService.ErrorSource = ex.Source
            exService.ErrorStack = ex.StackTrace
            exService.MethodName = methodName
            exService.RuleViolation = False

            BuildException = exService
        End Function
        ''' <summary>
        ''' DBTransferCommand overload: records name, message, source, stack and method but no
        ''' command text.
        ''' </summary>
        Private Function BuildException(ByVal ex As System.Exception, ByVal DBcommand As DBTransferCommand, ByVal methodName As String) As Exception.DBExceptionService
            Dim exService As Exception.DBExceptionService = New Exception.DBExceptionService()
            exService.CommandName = DBcommand.Name
            exService.Message = ex.Message
            exService.ErrorSource = ex.Source
            exService.ErrorStack = ex.StackTrace
            exService.MethodName = methodName
            exService.RuleViolation = False

            BuildException = exService
        End Function

        '**********************************************************************************
        'Function:	BuildRuleException()
        'Purpose:	Builds an ExceptionService object
        '**********************************************************************************
        Private Function BuildRuleException( _
        ByVal number As Integer, _
        ByVal message As String, _
        ByVal source As String, _
        ByVal DBcommand As DBCommand, _
        ByVal methodName As String) _
        As Exception.DBExceptionService

            ' Builds a record for a failed check rather than a thrown error, so there is no stack
            ' trace, and the source is the text the caller supplies.
            Dim exService As Exception.DBExceptionService = New Exception.DBExceptionService()

            ' The same "BuildBatchCommand" test as the other helpers decides whether CommandText
            ' is copied, so a batch rule failure is recorded without command text.
            If (methodName.IndexOf("BuildBatchCommand") = -1) Then
                exService.CommandText = DBcommand.CommandText
            End If
            exService.CommandName = DBcommand.Name
            exService.Message = message
            exService.ErrorSource = source
            ' Only rule exceptions set ErrorNumber; the other helpers leave it at whatever
            ' DBExceptionService starts with.
            exService.ErrorNumber = number
            exService.MethodName = methodName
            ' True lets callers tell a failed check, such as a missing connection string, apart
            ' from an exception raised by the provider or the runtime.
            exService.RuleViolation = True

            BuildRuleException = exService

        End Function
        ''' <summary>
        ''' DBTransferCommand overload of the rule builder; identical except that CommandText is
        ''' never recorded.
        ''' </summary>
        Private Function BuildRuleException( _
        ByVal number As Integer, _
        ByVal message As String, _
        ByVal source As String, _
        ByVal DBcommand As DBTransferCommand, _
        ByVal methodName As String) _
        As Exception.DBExceptionService

            ' The caller's number, message and source are stored unchanged, with RuleViolation set
            ' to True.
            Dim exService As Exception.DBExceptionService = New Exception.DBExceptionService()

            exService.CommandName = DBcommand.Name
            exService.Message = message
            exService.ErrorSource = source
            exService.ErrorNumber = number
            exService.MethodName = methodName
            exService.RuleViolation = True

            BuildRuleException = exService

        End Function
        '**********************************************************************************
        '**********************************************************************************
        '
        'EVENTS
        '
        '**********************************************************************************
        '**********************************************************************************
        '**********************************************************************************
        'Event:	OnRowUpdated()
        'Purpose:	Used to trap row update errors when update called
        'Notes:		http://msdn.microsoft.com/library/default.asp?url=/library/en-us/cpguide/html/cpconhandlingrowupdatederrors.asp
        '**********************************************************************************
        Protected Overloads Shared Sub OnRowUpdated _
        ( _
        ByVal sender As Object, _
        ByVal e As OracleClient.OracleRowUpdatedEventArgs _
        )
            ' Shared, so one handler can be attached to any adapter's RowUpdated event without
            ' needing an instance. When the update of a row fails, Errors holds the exception.
            If Not e.Errors Is Nothing Then
                ' Copying the message into RowError makes the DataRow report HasErrors, so callers
                ' can find the failing rows after the update. The event's Status is left
                ' unchanged, so whether the adapter stops or goes on still depends on its own
                ' settings.
                e.Row.RowError = e.Errors.Message
            End If
        End Sub

    End Class
End Namespace

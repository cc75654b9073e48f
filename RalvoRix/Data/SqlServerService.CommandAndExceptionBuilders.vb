' Turns the library's DB command descriptions into SqlCommand objects, and turns failures into
' DBExceptionService records. Each of the four builders puts the connection string and timeout
' onto a new SqlConnection and SqlCommand, and none of them opens the connection. All but the
' batch builder also require command text, map CommandEnum to a CommandType and copy the
' parameters. Instead of rethrowing, a builder adds a record to the caller's ExceptionCollection
' and returns Nothing, so callers must test the result before using it. Where the ByRef
' useTransation flag exists, it hands the command's UseTransaction setting back to the caller.
' OnRowUpdated copies adapter errors onto the failing DataRow.
Imports System
Imports RalvoRix.Exception
Imports RalvoRix.Log
Imports System.Web
Imports System.Web.Mail
Imports RalvoRix.Compiler.Rule
Imports System.Data
Imports System.Security.Cryptography
Imports System.Xml.Schema
Imports System.Data.OleDb
Imports System.Runtime.Serialization.Formatters
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Data.SqlClient
Imports RalvoRix.[Enum].EnumerationService

Namespace Data
Partial Friend Class SqlServerService

#Region "Build Commands"


    ''' <summary>
    ''' Build a command for processing a sql statement
    ''' </summary>
    ''' <param name="DBcommand"></param>
    ''' <param name="useTransation"></param>
    ''' <param name="exceptions"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function BuildAdapterCommand(ByVal DBcommand As DBActionCommand, ByRef useTransation As Boolean, ByVal exceptions As ExceptionCollection) As SqlCommand

        Dim command As SqlCommand = Nothing
        Dim connDB As SqlConnection
        Dim prm As System.Data.SqlClient.SqlParameter
        Try
            'Extract properties from action
            Dim connectionString As String = DBcommand.ConnectionString
            Dim commandText As String = DBcommand.CommandText
            Dim commandTimeOut As Integer = DBcommand.CommandTimeOut
            Dim cmdType As RalvoRix.[Enum].EnumerationService.CommandEnum = DBcommand.CommandType
            Dim paramCollection As DBParameterCollection = DBcommand.Parameters
            ' This is set before validation, so the ByRef flag still reaches the caller when the
            ' checks below return Nothing.
            useTransation = DBcommand.UseTransaction

            'Check that a connection and command has been supplied
            If connectionString Is Nothing Then
                ' A missing connection string is not thrown. It becomes a rule-violation record
                ' with error number 1001 (GeneralException). Only Nothing is tested here, so an
                ' empty string passes this check.
                Dim RalvoRixException As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "Connection string required", "SqlServerService Class", DBcommand, "BuildActionCommand")
                exceptions.Add(RalvoRixException)
                RalvoRixException = Nothing
                Return Nothing
            ElseIf commandText Is Nothing Then
                ' The connection-string check runs first, so when both values are Nothing only one
                ' record is added.
                Dim RalvoRixException As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "SQL command required", "SqlServerService Class", DBcommand, "BuildActionCommand")
                exceptions.Add(RalvoRixException)
                RalvoRixException = Nothing
                Return Nothing
            End If

            'Create connection object
            connDB = New SqlConnection
            ' The connection is created but never opened here; opening and closing it is left to
            ' whoever uses the returned command.
            connDB.ConnectionString = connectionString

            'Create command object
            command = New SqlCommand
            ' SqlCommand rejects a negative timeout with ArgumentException, and the general Catch
            ' below records it. A value of 0 means wait without limit.
            command.CommandTimeout = commandTimeOut
            command.Connection = connDB

            'Set command type to either StoredProcedure or SQL
            Select Case cmdType
                ' CommandEnum has only Sql and StoredProcedure. Any other value leaves
                ' SqlCommand's default of Text.
                Case RalvoRix.[Enum].EnumerationService.CommandEnum.Sql
                    command.CommandType = CommandType.Text
                Case RalvoRix.[Enum].EnumerationService.CommandEnum.StoredProcedure
                    command.CommandType = CommandType.StoredProcedure
            End Select

            'Build command parameters
            If Not (paramCollection Is Nothing) AndAlso paramCollection.Count > 0 Then
                ' A Nothing or empty parameter collection gives a command with no parameters.
                For Each parameter As DBParameter In paramCollection
                    prm = New System.Data.SqlClient.SqlParameter(parameter.ParameterName, parameter.ParameterType)
                    ' No Value is set in this builder. With Current as the source version and a
                    ' SourceColumn, a data adapter fills each parameter from the current version
                    ' of the row it is updating.
                    prm.SourceVersion = DataRowVersion.Current
                    ' VB string comparison treats Nothing as equal to "". So a SourceColumn that
                    ' is Nothing or empty leaves the parameter unbound to any column.
                    If parameter.SourceColumn <> "" Then prm.SourceColumn = parameter.SourceColumn
                    ' Size and Direction are copied as given. An Output or InputOutput direction
                    ' lets the caller read the parameter back after execution.
                    prm.Size = parameter.ParameterSize
                    prm.Direction = parameter.ParameterDirection
                    command.Parameters.Add(prm)
                Next
            End If
            command.CommandText = commandText
            Return command
            'return method object
        Catch sqlExc As SqlException
            Dim RalvoRixException As DBExceptionService = BuildSqlException(sqlExc, DBcommand, "BuildActionCommand")
            exceptions.Add(RalvoRixException)
            RalvoRixException = Nothing
            ' UseTransaction is read again so the ByRef flag is set even if the failure came
            ' before its first assignment in the Try.
            useTransation = DBcommand.UseTransaction
            Return Nothing
        Catch ex As System.Exception
            ' Failures that are not SQL errors, such as the timeout ArgumentException, become
            ' records without an SQL error number, line or server.
            Dim RalvoRixException As DBExceptionService = BuildException(ex, DBcommand, "BuildActionCommand")
            exceptions.Add(RalvoRixException)
            RalvoRixException = Nothing
            useTransation = DBcommand.UseTransaction
            Return Nothing
        Finally
            ' Clearing these locals does not affect the caller, because Return has already taken
            ' the command reference before Finally runs.
            command = Nothing
            connDB = Nothing
            prm = Nothing
        End Try

    End Function


    ''' <summary>
    ''' Build a command for processing a sql statement
    ''' </summary>
    ''' <param name="DBcommand"></param>
    ''' <param name="useTransation"></param>
    ''' <param name="exceptions"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function BuildActionCommand(ByVal DBcommand As DBActionCommand, ByRef useTransation As Boolean, ByVal exceptions As ExceptionCollection) As SqlCommand

        Dim command As SqlCommand = Nothing
        Dim connDB As SqlConnection
        Dim prm As System.Data.SqlClient.SqlParameter
        Try
            'Extract properties from action
            Dim connectionString As String = DBcommand.ConnectionString
            Dim commandText As String = DBcommand.CommandText
            Dim commandTimeOut As Integer = DBcommand.CommandTimeOut
            Dim cmdType As RalvoRix.[Enum].EnumerationService.CommandEnum = DBcommand.CommandType
            Dim paramCollection As DBParameterCollection = DBcommand.Parameters
            useTransation = DBcommand.UseTransaction

            'Check that a connection and command has been supplied
            If connectionString Is Nothing Then
                ' Method names here carry a "SqlServerService:" prefix. The exception builders
                ' test for BuildBatchCommand with IndexOf, so the prefix does not change their
                ' choice.
                Dim RalvoRixException As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "Connection string required", "SqlServerService Class", DBcommand, "SqlServerService:BuildActionCommand")
                exceptions.Add(RalvoRixException)
                RalvoRixException = Nothing
                Return Nothing
            ElseIf commandText Is Nothing Then
                Dim RalvoRixException As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "SQL command required", "SqlServerService Class", DBcommand, "SqlServerService:BuildActionCommand")
                exceptions.Add(RalvoRixException)
                RalvoRixException = Nothing
                Return Nothing
            End If

            'Create connection object
            connDB = New SqlConnection
            connDB.ConnectionString = connectionString

            'Create command object
            command = New SqlCommand
            command.CommandTimeout = commandTimeOut
            command.Connection = connDB

            'Set command type to either StoredProcedure or SQL
            Select Case cmdType
                Case RalvoRix.[Enum].EnumerationService.CommandEnum.Sql
                    command.CommandType = CommandType.Text
                Case RalvoRix.[Enum].EnumerationService.CommandEnum.StoredProcedure
                    command.CommandType = CommandType.StoredProcedure
            End Select

            'Build command parameters
            If Not (paramCollection Is Nothing) AndAlso paramCollection.Count > 0 Then
                For Each parameter As DBParameter In paramCollection
                    prm = New System.Data.SqlClient.SqlParameter(parameter.ParameterName, parameter.ParameterType)
                    ' Unlike BuildAdapterCommand, the value is copied now and no SourceColumn or
                    ' SourceVersion binding is made. The command can therefore run as soon as its
                    ' connection is opened.
                    prm.Value = parameter.ParameterValue
                    prm.Size = parameter.ParameterSize
                    prm.Direction = parameter.ParameterDirection
                    command.Parameters.Add(prm)
                Next
            End If
            command.CommandText = commandText
            Return command
            'return method object
        Catch sqlExc As SqlException
            Dim RalvoRixException As DBExceptionService = BuildSqlException(sqlExc, DBcommand, "SqlServerService:BuildActionCommand")
            exceptions.Add(RalvoRixException)
            RalvoRixException = Nothing
            useTransation = DBcommand.UseTransaction
            Return Nothing
        Catch ex As System.Exception
            Dim RalvoRixException As DBExceptionService = BuildException(ex, DBcommand, "SqlServerService:BuildActionCommand")
            exceptions.Add(RalvoRixException)
            RalvoRixException = Nothing
            useTransation = DBcommand.UseTransaction
            Return Nothing
        Finally
            command = Nothing
            connDB = Nothing
            prm = Nothing
        End Try

    End Function


    ''' <summary>
    ''' Build a command for processing a select sql statement
    ''' </summary>
    ''' <param name="DBcommand"></param>
    ''' <param name="exceptions"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function BuildScalarCommand(ByVal DBcommand As DBScalarCommand, ByVal exceptions As ExceptionCollection) As SqlCommand

        Dim command As SqlCommand = Nothing
        Dim connDB As SqlConnection
        Dim prm As System.Data.SqlClient.SqlParameter
        Try
            'Extract properties from action
            Dim connectionString As String = DBcommand.ConnectionString
            Dim commandText As String = DBcommand.CommandText
            Dim commandTimeOut As Integer = DBcommand.CommandTimeOut
            Dim cmdType As RalvoRix.[Enum].EnumerationService.CommandEnum = DBcommand.CommandType
            Dim paramCollection As DBParameterCollection = DBcommand.Parameters

            'Check that a connection and command has been supplied
            If connectionString Is Nothing Then
                Dim RalvoRixException As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "Connection string required", "SqlServerService Class", DBcommand, "SqlServerService:BuildScalarCommand")
                exceptions.Add(RalvoRixException)
                RalvoRixException = Nothing
                Return Nothing
            ElseIf commandText Is Nothing Then
                Dim RalvoRixException As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "SQL command required", "SqlServerService Class", DBcommand, "SqlServerService:BuildScalarCommand")
                exceptions.Add(RalvoRixException)
                RalvoRixException = Nothing
                Return Nothing
            End If

            'Create connection object
            connDB = New SqlConnection
            connDB.ConnectionString = connectionString

            'Create command object
            command = New SqlCommand
            command.CommandTimeout = commandTimeOut
            command.Connection = connDB

            'Set command type to either StoredProcedure or SQL
            Select Case cmdType
                Case RalvoRix.[Enum].EnumerationService.CommandEnum.Sql
                    command.CommandType = CommandType.Text
                Case RalvoRix.[Enum].EnumerationService.CommandEnum.StoredProcedure
                    command.CommandType = CommandType.StoredProcedure
            End Select

            'Build command parameters
            If Not (paramCollection Is Nothing) AndAlso paramCollection.Count > 0 Then
                For Each parameter As DBParameter In paramCollection
                    prm = New System.Data.SqlClient.SqlParameter(parameter.ParameterName, parameter.ParameterType)
                    prm.Value = parameter.ParameterValue
                    prm.Size = parameter.ParameterSize
                    prm.Direction = parameter.ParameterDirection
                    command.Parameters.Add(prm)
                Next
            End If
            command.CommandText = commandText
            Return command
            'return method object
        Catch sqlExc As SqlException
            ' This builder has no ByRef transaction flag, so its handlers only record the failure
            ' and return Nothing.
            Dim RalvoRixException As DBExceptionService = BuildSqlException(sqlExc, DBcommand, "SqlServerService:BuildScalarCommand")
            exceptions.Add(RalvoRixException)
            RalvoRixException = Nothing
            Return Nothing
        Catch ex As System.Exception
            Dim RalvoRixException As DBExceptionService = BuildException(ex, DBcommand, "SqlServerService:BuildScalarCommand")
            exceptions.Add(RalvoRixException)
            RalvoRixException = Nothing
            Return Nothing
        Finally
            command = Nothing
            connDB = Nothing
            prm = Nothing
        End Try
    End Function


    ''' <summary>
    ''' Build a batch command
    ''' </summary>
    ''' <param name="DBcommand"></param>
    ''' <param name="useTransation"></param>
    ''' <param name="exceptions"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function BuildBatchCommand(ByVal DBcommand As DBBatchCommand, ByRef useTransation As Boolean, ByVal exceptions As ExceptionCollection) As SqlCommand


        Dim command As SqlCommand = Nothing
        Dim connDB As SqlConnection
        Try
            'Extract properties from batch
            Dim connectionString As String = DBcommand.ConnectionString
            Dim commandTimeOut As Integer = DBcommand.CommandTimeOut
            Dim cmdType As RalvoRix.[Enum].EnumerationService.CommandEnum = DBcommand.CommandType
            useTransation = DBcommand.UseTransaction

            'Check that a connection and command has been supplied
            If connectionString Is Nothing Then
                ' Only the connection string is required here. The returned command has no command
                ' text or parameters.
                Dim RalvoRixException As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "Connection string required", "SqlServerService Class", DBcommand, "SqlServerService:BuildBatchCommand")
                exceptions.Add(RalvoRixException)
                RalvoRixException = Nothing
                Return Nothing
            End If

            'Create connection object
            connDB = New SqlConnection
            connDB.ConnectionString = connectionString

            'Create command object
            command = New SqlCommand
            command.CommandTimeout = commandTimeOut
            command.Connection = connDB
            ' The command comes back bound to its unopened connection, with only the timeout set
            ' and the default CommandType.
            Return command
            'return method object
        Catch sqlExc As SqlException
            ' The method name contains BuildBatchCommand, so BuildSqlException takes the recorded
            ' text from the class's failedQuery field instead of from the command.
            Dim RalvoRixException As DBExceptionService = BuildSqlException(sqlExc, DBcommand, "SqlServerService:BuildBatchCommand")
            exceptions.Add(RalvoRixException)
            RalvoRixException = Nothing
            useTransation = DBcommand.UseTransaction
            Return Nothing
        Catch ex As System.Exception
            ' For failures in a batch that are not SQL errors, no command text is recorded at all.
            Dim RalvoRixException As DBExceptionService = BuildException(ex, DBcommand, "SqlServerService:BuildBatchCommand")
            exceptions.Add(RalvoRixException)
            RalvoRixException = Nothing
            useTransation = DBcommand.UseTransaction
            Return Nothing
        Finally
            command = Nothing
            connDB = Nothing
        End Try
    End Function
#End Region

#Region "Exception Handlers"

    'Build SqlException
    Private Function BuildSqlException(ByVal exSql As SqlException, ByVal DBcommand As DBCommand, ByVal methodName As String) As DBExceptionService
        ' This overload serves the DBCommand-based builders. The DBTransferCommand overload below
        ' is picked when the argument is typed as a transfer command.
        Dim RalvoRixException As DBExceptionService = New DBExceptionService
        ' For example, "SqlServerService:BuildScalarCommand" gives IndexOf -1, so the text comes
        ' from DBcommand. "SqlServerService:BuildBatchCommand" gives 17, so failedQuery is used.
        If methodName.IndexOf("BuildBatchCommand") = -1 Then
            RalvoRixException.CommandText = DBcommand.CommandText
        Else
            RalvoRixException.CommandText = failedQuery
        End If
        RalvoRixException.CommandName = DBcommand.Name
        RalvoRixException.ErrorSource = exSql.Source
        RalvoRixException.ErrorStack = exSql.StackTrace
        ' Number, LineNumber and Server exist only on SqlException, so only the two
        ' BuildSqlException overloads fill them. BuildException records leave them at their
        ' defaults.
        RalvoRixException.ErrorNumber = exSql.Number
        RalvoRixException.MethodName = methodName
        RalvoRixException.LineNumber = exSql.LineNumber
        RalvoRixException.Server = exSql.Server
        RalvoRixException.Message = exSql.Message
        ' False marks a database or runtime failure. BuildRuleException sets True for the checks
        ' made before a command is built.
        RalvoRixException.RuleViolation = False
        Return RalvoRixException
    End Function

    'Build SqlException
    Private Function BuildSqlException(ByVal exSql As SqlException, ByVal DBcommand As DBTransferCommand, ByVal methodName As String) As DBExceptionService
        ' None of the three transfer overloads records CommandText; only the command name
        ' identifies the command.
        Dim RalvoRixException As DBExceptionService = New DBExceptionService
        RalvoRixException.CommandName = DBcommand.Name
        RalvoRixException.ErrorSource = exSql.Source
        RalvoRixException.ErrorStack = exSql.StackTrace
        RalvoRixException.ErrorNumber = exSql.Number
        RalvoRixException.MethodName = methodName
        RalvoRixException.LineNumber = exSql.LineNumber
        RalvoRixException.Server = exSql.Server
        RalvoRixException.Message = exSql.Message
        RalvoRixException.RuleViolation = False
        Return RalvoRixException
    End Function

    'Build Exception
    Private Function BuildException(ByVal ex As System.Exception, ByVal DBcommand As DBCommand, ByVal methodName As String) As DBExceptionService
        Dim RalvoRixException As DBExceptionService = New DBExceptionService
        ' Unlike BuildSqlException, there is no failedQuery fallback here.
        If methodName.IndexOf("BuildBatchCommand") = -1 Then
            RalvoRixException.CommandText = DBcommand.CommandText
        End If
        RalvoRixException.CommandName = DBcommand.Name
        RalvoRixException.ErrorSource = ex.Source
        RalvoRixException.ErrorStack = ex.StackTrace
        RalvoRixException.MethodName = methodName
        RalvoRixException.Message = ex.Message
        RalvoRixException.RuleViolation = False
        Return RalvoRixException
    End Function

    'Build Exception
    Private Function BuildException(ByVal ex As System.Exception, ByVal DBcommand As DBTransferCommand, ByVal methodName As String) As DBExceptionService
        Dim RalvoRixException As DBExceptionService = New DBExceptionService
        RalvoRixException.CommandName = DBcommand.Name
        RalvoRixException.ErrorSource = ex.Source
        RalvoRixException.ErrorStack = ex.StackTrace
        RalvoRixException.MethodName = methodName
        RalvoRixException.Message = ex.Message
        RalvoRixException.RuleViolation = False
        Return RalvoRixException
    End Function

    'Build Rule Exception
    Private Function BuildRuleException(ByVal number As Integer, ByVal message As String, ByVal source As String, ByVal DBcommand As DBCommand, ByVal methodName As String) As DBExceptionService
        Dim RalvoRixException As DBExceptionService = New DBExceptionService
        ' IndexOf is used, not equality, so a prefixed batch method name matches and the command
        ' text is left unset for batch commands, as in the other builders.
        If methodName.IndexOf("BuildBatchCommand") = -1 Then
            RalvoRixException.CommandText = DBcommand.CommandText
        End If
        RalvoRixException.CommandName = DBcommand.Name
        RalvoRixException.Message = message
        ' source is a label passed by the caller ("SqlServerService Class" in every call in this
        ' file), not an exception's Source.
        RalvoRixException.ErrorSource = source
        ' Every call in this file passes ExceptionNumberType.GeneralException, so the number is
        ' 1001.
        RalvoRixException.ErrorNumber = number
        RalvoRixException.MethodName = methodName
        ' True, with no ErrorStack, because a rule failure has no exception object behind it.
        RalvoRixException.RuleViolation = True
        Return RalvoRixException
    End Function

    'Build Rule Exception
    Private Function BuildRuleException(ByVal number As Integer, ByVal message As String, ByVal source As String, ByVal DBcommand As DBTransferCommand, ByVal methodName As String) As DBExceptionService
        Dim RalvoRixException As DBExceptionService = New DBExceptionService
        RalvoRixException.CommandName = DBcommand.Name
        RalvoRixException.Message = message
        RalvoRixException.ErrorSource = source
        RalvoRixException.ErrorNumber = number
        RalvoRixException.MethodName = methodName
        RalvoRixException.RuleViolation = True
        Return RalvoRixException
    End Function

#End Region

#Region "Events"

    'Handler for Adapter Events (Invoked when processing a DBTransfer action)
    Protected Shared Sub OnRowUpdated(ByVal sender As Object, ByVal e As SqlRowUpdatedEventArgs)
        ' The handler is Shared, so it can be attached to any adapter's RowUpdated event without a
        ' service instance. Errors is Nothing for rows that updated without error.
        If Not e.Errors Is Nothing Then
            ' A non-empty RowError makes DataRow.HasErrors True, so failed rows can be found
            ' afterwards. e.Status is left unchanged, so the adapter's own settings decide whether
            ' the update continues.
            e.Row.RowError = e.Errors.Message
        End If
    End Sub

#End Region


End Class
End Namespace

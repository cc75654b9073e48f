' These helpers build an OleDbCommand for a batch and turn failures into DBExceptionService
' records, which are added to a caller-supplied ExceptionCollection instead of being thrown.
' BuildBatchCommand reads the connection string, timeout and transaction flag from a
' DBBatchCommand. It reports a missing connection string as a rule violation and passes any caught
' exception to BuildOleDbException or BuildException. Each builder has one overload for DBCommand
' and one for DBTransferCommand. OnRowUpdated copies an adapter's update error message onto the
' failing DataRow.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Data.OracleClient
Imports System.Runtime.Serialization.Formatters.Soap
Imports RalvoRix.[Enum]
Imports RalvoRix.Exception
Imports RalvoRix.Enum.EnumerationService


Namespace Data
    Partial Friend Class OleDbService

#Region "Private Helper Methods"

        ''' <summary>
        ''' Build an OleDbCommand for batching
        ''' </summary>
        Private Function BuildBatchCommand(ByVal dbCmd As DBBatchCommand, ByRef useTransation As Boolean, ByVal exceptions As ExceptionCollection) As OleDbCommand
            ' Returns a command whose connection has its connection string assigned but is not
            ' opened, and whose CommandText is not set here. On any failure it returns Nothing and
            ' adds one DBExceptionService to exceptions, so callers must check for Nothing rather
            ' than catch.
            Dim command As OleDbCommand = Nothing
            Dim connection As OleDbConnection
            Dim dbException As DBExceptionService
            Dim connectionString As String
            Dim commandType As EnumerationService.CommandEnum
            Dim commandTimeOut As Integer

            Try

                connectionString = dbCmd.ConnectionString
                commandTimeOut = dbCmd.CommandTimeOut
                commandType = dbCmd.CommandType
                ' The ByRef flag is written before validation, so the caller learns whether a
                ' transaction was requested even when Nothing is returned.
                useTransation = dbCmd.UseTransaction

                ' Only a Nothing reference is rejected here; any other string value goes straight
                ' to OleDbConnection.
                If connectionString Is Nothing Then
                    ' The method name contains "BuildBatchCommand", so the rule exception carries
                    ' the command name but no CommandText.
                    dbException = BuildRuleException(ExceptionNumberType.GeneralException, "Connection string required", "SqlServerService Class", dbCmd, "OleDbService:BuildBatchCommand")
                    exceptions.Add(dbException)
                    dbException = Nothing
                    Return Nothing

                Else
                    connection = New OleDbConnection()
                    connection.ConnectionString = connectionString
                    command = New OleDbCommand()
                    command.CommandTimeout = commandTimeOut
                    command.Connection = connection

                    Return command
                End If

            Catch exDb As OleDbException
                ' This handler must stay before the System.Exception handler, or OleDbException
                ' would never reach it.
                dbException = BuildOleDbException(exDb, dbCmd, "OleDbService:BuildBatchCommand")
                exceptions.Add(dbException)
                dbException = Nothing
                ' The flag is assigned again here in case the exception was raised before the
                ' earlier assignment ran.
                useTransation = dbCmd.UseTransaction
                Return Nothing


            Catch ex As System.Exception
                dbException = BuildException(ex, dbCmd, "OleDbService:BuildBatchCommand")
                exceptions.Add(dbException)
                dbException = Nothing
                useTransation = dbCmd.UseTransaction
                Return Nothing

            Finally

                ' Clearing the locals does not change the result, because Return has already
                ' evaluated the command reference before Finally runs.
                command = Nothing
                connection = Nothing

            End Try
        End Function


        ''' <summary>
        ''' BuildOleDbException
        ''' </summary>
        ''' <returns>DBExceptionService</returns>
        Private Function BuildOleDbException(ByVal exSql As OleDbException, ByVal dbCmd As DBCommand, ByVal methodName As String) As DBExceptionService
            Dim dbException As New DBExceptionService()
            ' For "OleDbService:BuildBatchCommand", IndexOf returns 13 rather than -1, so
            ' CommandText stays unset for batch failures. Every other method name copies it.
            If methodName.IndexOf("BuildBatchCommand") = -1 Then
                dbException.CommandText = dbCmd.CommandText
            End If
            dbException.CommandName = dbCmd.Name
            dbException.Message = exSql.Message
            dbException.ErrorSource = exSql.Source
            dbException.ErrorStack = exSql.StackTrace
            dbException.MethodName = methodName
            ' RuleViolation False marks a runtime failure with a stack trace, unlike the records
            ' from BuildRuleException, which are marked True.
            dbException.RuleViolation = False
            Return dbException
        End Function

        ''' <summary>
        ''' BuildOleDbException
        ''' </summary>
        ''' <returns>DBExceptionService</returns>
        Private Function BuildOleDbException(ByVal exSql As OleDbException, ByVal dbCmd As DBTransferCommand, ByVal methodName As String) As DBExceptionService
            ' The transfer overload never sets CommandText, whatever the method name, but
            ' otherwise fills the same fields as the DBCommand overload.
            Dim dbException As New DBExceptionService()
            dbException.CommandName = dbCmd.Name
            dbException.Message = exSql.Message
            dbException.ErrorSource = exSql.Source
            dbException.ErrorStack = exSql.StackTrace
            dbException.MethodName = methodName
            dbException.RuleViolation = False
            Return dbException
        End Function

        ''' <summary>
        ''' BuildException
        ''' </summary>
        ''' <returns>DBExceptionService</returns>
        Private Function BuildException(ByVal ex As System.Exception, ByVal dbCmd As DBCommand, ByVal methodName As String) As DBExceptionService
            ' The general exception path copies message, source and stack trace but sets no
            ' ErrorNumber. Only rule exceptions receive a number.
            Dim dbException As New DBExceptionService()
            If methodName.IndexOf("BuildBatchCommand") = -1 Then
                dbException.CommandText = dbCmd.CommandText
            End If
            dbException.CommandName = dbCmd.Name
            dbException.Message = ex.Message
            dbException.ErrorSource = ex.Source
            dbException.ErrorStack = ex.StackTrace
            dbException.MethodName = methodName
            dbException.RuleViolation = False
            Return dbException
        End Function

        ''' <summary>
        ''' BuildException
        ''' </summary>
        ''' <returns>DBExceptionService</returns>
        Private Function BuildException(ByVal ex As System.Exception, ByVal dbCmd As DBTransferCommand, ByVal methodName As String) As DBExceptionService
            Dim dbException As New DBExceptionService()
            dbException.CommandName = dbCmd.Name
            dbException.Message = ex.Message
            dbException.ErrorSource = ex.Source
            dbException.ErrorStack = ex.StackTrace
            dbException.MethodName = methodName
            dbException.RuleViolation = False
            Return dbException
        End Function

        ''' <summary>
        ''' BuildRuleException
        ''' </summary>
        ''' <returns>DBExceptionService</returns>
        Private Function BuildRuleException(ByVal number As Integer, ByVal message As String, ByVal source As String, ByVal dbCmd As DBCommand, ByVal methodName As String) As DBExceptionService
            ' Rule exceptions take their number, message and source from the caller rather than
            ' from a caught exception, so ErrorStack is left unset.
            Dim dbException As New DBExceptionService()
            ' Any method name containing "BuildBatchCommand", such as
            ' "OleDbService:BuildBatchCommand", leaves CommandText unset here.
            If methodName.IndexOf("BuildBatchCommand") = -1 Then
                dbException.CommandText = dbCmd.CommandText
            End If
            dbException.CommandName = dbCmd.Name
            dbException.Message = message
            dbException.ErrorSource = source
            dbException.ErrorNumber = number
            dbException.MethodName = methodName
            dbException.RuleViolation = True
            Return dbException
        End Function

        ''' <summary>
        ''' BuildRuleException
        ''' </summary>
        ''' <returns>DBExceptionService</returns>
        Private Function BuildRuleException(ByVal number As Integer, ByVal message As String, ByVal source As String, ByVal dbCmd As DBTransferCommand, ByVal methodName As String) As DBExceptionService
            ' Like the DBCommand overload, but CommandText is never copied, so the record
            ' identifies the transfer only by its name.
            Dim dbException As New DBExceptionService()
            dbException.CommandName = dbCmd.Name
            dbException.Message = message
            dbException.ErrorSource = source
            dbException.ErrorNumber = number
            dbException.MethodName = methodName
            dbException.RuleViolation = True
            Return dbException
        End Function

        ''' <summary>
        ''' Used to catch any concurrency exceptions
        ''' </summary>
        Protected Shared Sub OnRowUpdated(ByVal sender As Object, _
                                ByVal e As OleDbRowUpdatedEventArgs)

            ' Shared handler for the adapter's RowUpdated event. When the update raised errors,
            ' their message is stored in the row's RowError, which makes DataRow.HasErrors true.
            ' The update status is not altered.
            If Not (e.Errors Is Nothing) Then
                e.Row.RowError = e.Errors.Message
            End If
        End Sub

#End Region

    End Class
End Namespace

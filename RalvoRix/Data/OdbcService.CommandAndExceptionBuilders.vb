Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.Odbc
Imports RalvoRix.[Enum].EnumerationService
Imports RalvoRix.Exception

Namespace Data
Partial Friend Class OdbcService
	
	#Region "   Methods "

		#Region "       Private  "

		''' <summary>
		''' Builds a Odbc command based upon the information found in the command.
		''' </summary>
		Private Function BuildScalarCommand(ByVal sourceCommand As DBScalarCommand, ByVal exceptions As ExceptionCollection) As OdbcCommand

			Dim command As OdbcCommand = Nothing

			Dim connectionString As String
			Dim commandText As String
			Dim commandTimeOut As Integer
			Dim cmdType As CommandEnum
			Dim connection As OdbcConnection
			Dim parameters As DBParameterCollection = Nothing

			Dim parameter As OdbcParameter
			Dim parm As DBParameter

			Try
				'/ Check the existence of the required pieces of the command.
				With sourceCommand
					connectionString = sourceCommand.ConnectionString
					commandText = sourceCommand.CommandText
					commandTimeOut = .CommandTimeOut
					cmdType = .CommandType
					parameters = sourceCommand.Parameters
				End With

				'/ Throw rule exceptions if required command properties missing and stop execution.
				If connectionString Is Nothing Then
					Dim ex As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "Connection string required", "SqlServerService Class", sourceCommand, "OdbcService:BuildScalarCommand")
					exceptions.Add(ex)
					ex = Nothing
					' On failure the method returns Nothing and records the reason in exceptions
					' instead of throwing, so callers must test for Nothing.
					Return Nothing
				End If

				If commandText Is Nothing Then
					' Uses the same number 1001 as the missing connection string rule, so the
					' message is what tells the two apart.
					Dim ex As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "SQL command required", "SqlServerService Class", sourceCommand, "OdbcService:BuildScalarCommand")
					exceptions.Add(ex)
					ex = Nothing
					Return Nothing
				End If

				'/ Instantiate ODBC command details.
				connection = New OdbcConnection
				connection.ConnectionString = connectionString
				command = New OdbcCommand
				' Zero means no time limit. A negative value makes ADO.NET throw, and the general
				' handler below records it.
				command.CommandTimeout = commandTimeOut
				command.Connection = connection

				' Any other CommandEnum value leaves the ODBC default of CommandType.Text.
				Select Case cmdType
					Case CommandEnum.Sql
						command.CommandType = CommandType.Text
					Case CommandEnum.StoredProcedure
						command.CommandType = CommandType.StoredProcedure
				End Select

				'/ Add parameters to the command for stored procedures.
				If Not parameters Is Nothing Then
					If parameters.Count > 0 Then
						' ODBC binds parameters by position rather than by name, so the order of
						' this collection must match the placeholders or call signature.
						For Each parm In parameters
							parameter = New OdbcParameter(parm.ParameterName, parm.ParameterType)
							parameter.Value = parm.ParameterValue
							parameter.Size = parm.ParameterSize
							parameter.Direction = parm.ParameterDirection
							command.Parameters.Add(parameter)
							parameter = Nothing
						Next
					End If
				End If

				command.CommandText = commandText
				Return command

			Catch odbcEx As OdbcException
				Dim ex As DBExceptionService = BuildOdbcException(odbcEx, sourceCommand, "OdbcService:BuildScalarCommand")
				exceptions.Add(ex)
				ex = Nothing
				Return Nothing

			Catch exNet As System.Exception
				Dim ex As DBExceptionService = BuildException(exNet, sourceCommand, "OdbcService:BuildScalarCommand")
				exceptions.Add(ex)
				ex = Nothing
				Return Nothing

			Finally
				' Return has already taken the command, so clearing these locals does not change
				' what the caller receives. Nothing is disposed here, and the connection is never
				' opened; the caller owns both.
				command = Nothing
				connection = Nothing
				parameter = Nothing
			End Try

		End Function

		''' <summary>
		''' Builds a Odbc command based upon the information found in the batch command.
		''' </summary>
		Private Function BuildBatchCommand(ByVal sourceCommand As DBBatchCommand, ByRef useTransation As Boolean, ByVal exceptions As ExceptionCollection) As OdbcCommand

			Dim command As OdbcCommand = Nothing

			Dim connectionString As String
			Dim commandTimeOut As Integer
			Dim cmdType As CommandEnum
			Dim connection As OdbcConnection

			Try
				'/ Check the existence of the required pieces of the command.
				With sourceCommand
					connectionString = sourceCommand.ConnectionString
					commandTimeOut = .CommandTimeOut
					cmdType = .CommandType
					' The caller reads useTransation even when Nothing is returned, so it is set
					' before any check that can fail.
					useTransation = sourceCommand.UseTransaction
				End With

				'/ Throw rule exceptions if required command properties missing and stop execution.
				If connectionString Is Nothing Then
					Dim ex As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, "Connection string required", "SqlServerService Class", sourceCommand, "OdbcService:BuildBatchCommand")
					exceptions.Add(ex)
					ex = Nothing
					Return Nothing
				End If

				'/ Instantiate ODBC command details.
				connection = New OdbcConnection
				connection.ConnectionString = connectionString
				command = New OdbcCommand
				command.CommandTimeout = commandTimeOut
				command.Connection = connection

				' Batch commands get only the connection and timeout. CommandText and parameters
				' are left empty for the caller to fill for each statement.
				Return command


			Catch odbcEx As OdbcException
				Dim ex As DBExceptionService = BuildOdbcException(odbcEx, sourceCommand, "OdbcService:BuildBatchCommand")
				exceptions.Add(ex)
				ex = Nothing
				' Set again here because the exception may have been raised before the assignment
				' above ran.
				useTransation = sourceCommand.UseTransaction
				Return Nothing

			Catch exNet As System.Exception
				Dim ex As DBExceptionService = BuildException(exNet, sourceCommand, "OdbcService:BuildBatchCommand")
				exceptions.Add(ex)
				ex = Nothing
				useTransation = sourceCommand.UseTransaction
				Return Nothing

			Finally
				' Return has already taken the command, so clearing the locals leaves the returned
				' value intact. The connection is still unopened and owned by the caller.
				command = Nothing
				connection = Nothing
			End Try

		End Function

		''' <summary>
		'''     Builds a representative DBExceptionService instance with Odbc specific information
		'''     for the current exception so as much information as possible is available to the
		'''     consuming code.
		''' </summary>
		''' <param name="exSql">The exception that was thrown.</param>
		''' <param name="sourceCommand">The command that caused the exception.</param>
		''' <param name="methodName">The method in which the exception was raised.</param>
		''' <returns>DBExceptionService</returns>
		''' <remarks>
		'''     The exception is generated by an Odbc managed provider so some of the inner working of
		'''     exception in this method are specific to Odbc. Otherwise a general application exception
		'''     is encapsulated in a DBExceptionService and rethrown to the consumer.
		''' </remarks>
		Private Function BuildOdbcException(ByVal exSql As OdbcException, ByVal sourceCommand As DBCommand, ByVal methodName As String) As DBExceptionService
			Dim exceptionService As New DBExceptionService

			' Batch commands carry no single SQL text, so CommandText is filled only when the
			' method name lacks "BuildBatchCommand".
			If methodName.IndexOf("BuildBatchCommand") = -1 Then
				exceptionService.CommandText = sourceCommand.CommandText
			End If
			exceptionService.CommandName = sourceCommand.Name
			exceptionService.Message = exSql.Message
			exceptionService.ErrorSource = exSql.Source
			exceptionService.ErrorStack = exSql.StackTrace
			exceptionService.MethodName = methodName
			' False marks a provider or runtime failure, as opposed to a violated application
			' rule.
			exceptionService.RuleViolation = False

			Return exceptionService
		End Function

		''' <summary>
		'''     Builds a representative DBExceptionService instance with Odbc specific information
		'''     for the current exception so as much information as possible is available to the
		'''     consuming code.
		''' </summary>
		''' <param name="exSql">The exception that was thrown.</param>
		''' <param name="sourceCommand">The command that caused the exception.</param>
		''' <param name="methodName">The method in which the exception was raised.</param>
		''' <returns>DBExceptionService</returns>
		''' <remarks>
		'''     The exception is generated by an Odbc managed provider so some of the inner working of
		'''     exception in this method are specific to Odbc. Otherwise a general application exception
		'''     is encapsulated in a DBExceptionService and rethrown to the consumer.
		''' </remarks>
		Private Function BuildOdbcException(ByVal exSql As OdbcException, ByVal sourceCommand As DBTransferCommand, ByVal methodName As String) As DBExceptionService
			Dim exceptionService As New DBExceptionService

			exceptionService.CommandName = sourceCommand.Name
			exceptionService.Message = exSql.Message
			exceptionService.ErrorSource = exSql.Source
			exceptionService.ErrorStack = exSql.StackTrace
			exceptionService.MethodName = methodName
			exceptionService.RuleViolation = False

			Return exceptionService
		End Function


		''' <summary>
		'''     Builds a representative DBExceptionService instance with Odbc specific information
		'''     for the current exception so as much information as possible is available to the
		'''     consuming code.
		''' </summary>
		''' <param name="ex">The exception that was thrown.</param>
		''' <param name="sourceCommand">The command that caused the exception.</param>
		''' <param name="methodName">The method in which the exception was raised.</param>
		''' <returns>DBExceptionService</returns>
		''' <remarks>
		'''     The exception is generated by an Odbc managed provider so some of the inner working of
		'''     exception in this method are specific to Odbc. Otherwise a general application exception
		'''     is encapsulated in a DBExceptionService and rethrown to the consumer.
		''' </remarks>
		Private Function BuildException(ByVal ex As System.Exception, ByVal sourceCommand As DBCommand, ByVal methodName As String) As DBExceptionService
			Dim exceptionService As New DBExceptionService

			' Any method name containing "Batch" leaves CommandText unset, because batch commands
			' carry no single SQL text.
			If methodName.IndexOf("Batch") = -1 Then
				exceptionService.CommandText = sourceCommand.CommandText
			End If
			exceptionService.CommandName = sourceCommand.Name
			exceptionService.Message = ex.Message
			exceptionService.ErrorSource = ex.Source
			exceptionService.ErrorStack = ex.StackTrace
			exceptionService.MethodName = methodName
			exceptionService.RuleViolation = False

			Return exceptionService
		End Function

		''' <summary>
		'''     Builds a representative DBExceptionService instance with Odbc specific information
		'''     for the current exception so as much information as possible is available to the
		'''     consuming code.
		''' </summary>
		''' <param name="ex">The exception that was thrown.</param>
		''' <param name="sourceCommand">The command that caused the exception.</param>
		''' <param name="methodName">The method in which the exception was raised.</param>
		''' <returns>DBExceptionService</returns>
		''' <remarks>
		'''     The exception is generated by an Odbc managed provider so some of the inner working of
		'''     exception in this method are specific to Odbc. Otherwise a general application exception
		'''     is encapsulated in a DBExceptionService and rethrown to the consumer.
		''' </remarks>
		Private Function BuildException(ByVal ex As System.Exception, ByVal sourceCommand As DBTransferCommand, ByVal methodName As String) As DBExceptionService
			Dim exceptionService As New DBExceptionService

			exceptionService.CommandName = sourceCommand.Name
			exceptionService.Message = ex.Message
			exceptionService.ErrorSource = ex.Source
			exceptionService.ErrorStack = ex.StackTrace
			exceptionService.MethodName = methodName
			exceptionService.RuleViolation = False

			Return exceptionService
		End Function


		''' <summary>
		'''     Builds a representative DBExceptionService instance with Odbc specific information
		'''     for the current exception so as much information as possible is available to the
		'''     consuming code.
		''' </summary>
		''' <param name="number">The number designating the rule.</param>
		''' <param name="message">The message associate with the rule.</param>
		''' <param name="source">The point of application code from which the rule executed.</param>
		''' <param name="sourceCommand">The command that caused the exception.</param>
		''' <param name="methodName">The method in which the exception was raised.</param>
		''' <returns>DBExceptionService</returns>
		''' <remarks>
		'''     The exception is generated by an application component so the exception has the RuleException
		'''     flag property set to True.
		''' </remarks>
		Private Function BuildRuleException(ByVal number As Integer, ByVal message As String, ByVal source As String, _
			ByVal sourceCommand As DBCommand, ByVal methodName As String) As DBExceptionService
			Dim exceptionService As New DBExceptionService

			If methodName.IndexOf("BuildBatchCommand") = -1 Then
				exceptionService.CommandText = sourceCommand.CommandText
			End If
			exceptionService.CommandName = sourceCommand.Name
			exceptionService.Message = message
			exceptionService.ErrorSource = source
			exceptionService.ErrorNumber = number
			exceptionService.MethodName = methodName
			' True tells consumers that the command was rejected before reaching the provider, so
			' no provider stack or source is attached.
			exceptionService.RuleViolation = True

			Return exceptionService
		End Function

		''' <summary>
		'''     Builds a representative DBExceptionService instance with Odbc specific information
		'''     for the current exception so as much information as possible is available to the
		'''     consuming code.
		''' </summary>
		''' <param name="number">The number designating the rule.</param>
		''' <param name="message">The message associate with the rule.</param>
		''' <param name="source">The point of application code from which the rule executed.</param>
		''' <param name="sourceCommand">The command that caused the exception.</param>
		''' <param name="methodName">The method in which the exception was raised.</param>
		''' <returns>DBExceptionService</returns>
		''' <remarks>
		'''     The exception is generated by an application component so the exception has the RuleException
		'''     flag property set to True.
		''' </remarks>
		Private Function BuildRuleException(ByVal number As Integer, ByVal message As String, _
			ByVal source As String, ByVal sourceCommand As DBTransferCommand, ByVal methodName As String) As DBExceptionService

			Dim exceptionService As New DBExceptionService
			exceptionService.CommandName = sourceCommand.Name
			exceptionService.Message = message
			exceptionService.ErrorSource = source
			exceptionService.ErrorNumber = number
			exceptionService.MethodName = methodName
			exceptionService.RuleViolation = True

			Return exceptionService
		End Function

		#End Region

		#Region "       Protected  "

		''' <summary>
		''' RowUpdated event for updating of records is trapped and errors applied to RowError property.
		''' </summary>
		Protected Shared Sub OnRowUpdated(ByVal sender As Object, ByVal e As OdbcRowUpdatedEventArgs)
			' Errors is set only for a row whose update failed. Status is left as it is, so the
			' adapter's ContinueUpdateOnError setting decides whether the update goes on to later
			' rows.
			If Not e.Errors Is Nothing Then
				'/ Add row error to dataset for reference to error
				e.Row.RowError = e.Errors.Message
			End If
		End Sub

		#End Region

	#End Region

End Class
End Namespace

' Turns one exception into a parameterized INSERT and runs it against a configured database table.
' Publish calls CreateCommand. CreateCommand picks one of three column sets by the exception's
' runtime type and fills a DBActionCommand with the connection string, the provider and one input
' parameter per column. Publish then hands that command to DataService.ExecuteActionCommand.
' Neither method throws to its caller: failures are wrapped by CommonService.BuildException and
' added to the ExceptionCollection the caller passes in, so that collection must not be Nothing.
' The connection string, table name and provider must be set, through the constructor or the
' properties, before Publish is called.
Imports System.Text
Imports RalvoRix.Data
Imports RalvoRix.Common
Imports RalvoRix.Enum
Imports System.Data
Imports RalvoRix.Enum.EnumerationService

Namespace Exception
	''' <summary>
	''' Holds the destination settings between construction and Publish; nothing here is shared, so
	''' each instance writes to its own table with its own connection.
	''' </summary>
	Friend Class DatabasePublisher
		''' <summary>
		''' Copied onto every command built by CreateCommand as its connection string.
		''' </summary>
		Private _connectionString As String
		''' <summary>
		''' Concatenated verbatim into the INSERT text, so a Nothing or empty value produces a
		''' statement with no table name.
		''' </summary>
		Private _tableName As String
		''' <summary>
		''' Passed to each command as its ProviderType, which decides the database client used for
		''' the INSERT.
		''' </summary>
		Private _provider As ProviderEnum

		''' <summary>
		''' Leaves all three settings unset, so the properties must be assigned before Publish.
		''' </summary>
		Public Sub New()
		End Sub

		''' <summary>
		''' Sets the connection string, table and provider in one step, so Publish can be called
		''' right away.
		''' </summary>
		Public Sub New(ByVal connectionString As String, ByVal tableName As String, ByVal dbProvider As ProviderEnum)
			_connectionString = connectionString
			_tableName = tableName
			_provider = dbProvider
		End Sub

		Public Property ConnectionString() As String
			Get
				Return _connectionString
			End Get
			Set(ByVal Value As String)
				_connectionString = Value
			End Set
		End Property

		Public Property TableName() As String
			Get
				Return _tableName
			End Get
			Set(ByVal Value As String)
				_tableName = Value
			End Set
		End Property

		Public Property DBProvider() As ProviderEnum
			Get
				Return _provider
			End Get
			Set(ByVal Value As ProviderEnum)
				_provider = Value
			End Set
		End Property

		''' <summary>
		''' Builds the INSERT for one exception but does not run it. The three branches differ only
		''' in which columns they fill. The '?' placeholders carry no names, so within a branch each
		''' value is matched to its column only by the order of the cmd.Parameters.Add calls. If
		''' anything throws, the error is recorded in exceptions and Nothing is returned.
		''' </summary>
		Private Function CreateCommand(ByVal currentException As System.Exception, ByVal additionalInfo As String, ByVal exceptions As ExceptionCollection) As DBActionCommand

			Dim cmd As New DBActionCommand()
			Dim param As DBParameter = Nothing
			' The opening '(' starts the column list; each branch below appends its own columns
			' and the matching VALUES clause.
			Dim sqlString As New System.Text.StringBuilder("Insert Into " & TableName & "(")

			Try
				' These values describe the logging command itself, not the operation that failed.
				cmd.Author = "ExceptionCommand"
				cmd.CommandTimeOut = 0
				' The command is plain SQL text, and CommandText is assigned only after a branch
				' has finished building the statement.
				cmd.CommandType = CommandEnum.Sql
				cmd.ConnectionString = _connectionString
				' Today keeps only the date part, unlike the DateCreated value written into the
				' row.
				cmd.DateCreated = System.DateTime.Today
				cmd.Description = ""
				cmd.Name = "ExceptionCommand"
				cmd.UseTransaction = True
				cmd.ProviderType = _provider
				cmd.UseTransaction = True

				' DBExceptionService must be tested first because it inherits ExceptionService. If
				' the branches were swapped, a database error would take the 14-column branch and
				' lose its server and command values.
				If TypeOf currentException Is DBExceptionService Then
					Dim dbException As DBExceptionService = CType(currentException, DBExceptionService)

					' This branch writes 17 columns with 17 placeholders, and the 17 Add calls
					' below follow this order exactly. The column names must match the target
					' table as spelled here.
					sqlString.Append("DateCreated, Message, Source, MethodName, StackTrace, ")
					sqlString.Append("ErrorNumber, LineNumber, RuleViolation, ServerName, CommanText, ")
					sqlString.Append("CommanName, MachineName, AppDomainName, AssemblyName, ")
					sqlString.Append("ThreadIndentity, WindowsIndentity, AdditionalInfo) ")
					sqlString.Append("VALUES (?, ?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)")

					param = New DBParameter()
					param.ParameterDirection = ParameterDirection.Input
					param.ParameterName = "@DateCreated"
					param.ParameterSize = 50
					param.ParameterType = System.Data.DbType.DateTime
					' Uses the time recorded on the exception, not the time of logging.
					param.ParameterValue = dbException.CreatedDateTime
					cmd.Parameters.Add(param)
					param = Nothing

					param = New DBParameter()
					param.ParameterDirection = ParameterDirection.Input
					param.ParameterName = "@Message"

					' Each string parameter's size is the length of its value, so a 15-character
					' message gives size 15. A Nothing value is stored as an empty string with
					' size 50.
					If (dbException.Message IsNot Nothing) Then
						param.ParameterSize = dbException.Message.Length
						param.ParameterValue = dbException.Message
					Else
						param.ParameterSize = 50
						param.ParameterValue = String.Empty
					End If
					param.ParameterType = System.Data.DbType.String
					cmd.Parameters.Add(param)
					param = Nothing

					param = New DBParameter()
					param.ParameterDirection = ParameterDirection.Input
					param.ParameterName = "@Source"
					If (dbException.ErrorSource IsNot Nothing) Then
						param.ParameterSize = dbException.ErrorSource.Length
						param.ParameterValue = dbException.ErrorSource
					Else
						param.ParameterSize = 50
						param.ParameterValue = String.Empty
					End If

					param.ParameterType = System.Data.DbType.String
					cmd.Parameters.Add(param)
					param = Nothing


					param = New DBParameter()
					param.ParameterDirection = ParameterDirection.Input
					param.ParameterName = "@MethodName"
					param.ParameterType = System.Data.DbType.String

					If (dbException.MethodName IsNot Nothing) Then
						param.ParameterValue = dbException.MethodName
						param.ParameterSize = dbException.MethodName.Length
					Else
						param.ParameterValue = String.Empty
						param.ParameterSize = 50
					End If
					cmd.Parameters.Add(param)
					param = Nothing


					param = New DBParameter()
					param.ParameterDirection = ParameterDirection.Input
					param.ParameterName = "@StackTrace"
					' ToString on the trace string returns the same text, so the size is just its
					' length.
					If (dbException.StackTrace IsNot Nothing) Then
						param.ParameterValue = dbException.StackTrace
						param.ParameterSize = dbException.StackTrace.ToString.Length
					Else
						param.ParameterSize = 50
						param.ParameterValue = String.Empty
					End If
					param.ParameterType = System.Data.DbType.String
					cmd.Parameters.Add(param)
					param = Nothing


					param = New DBParameter()
					param.ParameterDirection = ParameterDirection.Input
					param.ParameterName = "@ErrorNumber"
					param.ParameterSize = 10
					param.ParameterType = System.Data.DbType.Decimal
					' ErrorNumber and LineNumber are sent as Decimal with a fixed size of 10,
					' whatever their values.
					param.ParameterValue = dbException.ErrorNumber
					cmd.Parameters.Add(param)
					param = Nothing


					param = New DBParameter()
					param.ParameterDirection = ParameterDirection.Input
					param.ParameterName = "@LineNumber"
					param.ParameterSize = 10
					param.ParameterType = System.Data.DbType.Decimal
					param.ParameterValue = dbException.LineNumber
					cmd.Parameters.Add(param)
					param = Nothing


					param = New DBParameter()
					param.ParameterDirection = ParameterDirection.Input
					param.ParameterName = "@RuleViolation"
					param.ParameterSize = 2
					param.ParameterType = System.Data.DbType.Boolean
					param.ParameterValue = dbException.RuleViolation
					cmd.Parameters.Add(param)
					param = Nothing


					param = New DBParameter()
					param.ParameterDirection = ParameterDirection.Input
					param.ParameterName = "@ServerName"
					' Both arms of the If below overwrite this 50, with the value's length or with
					' 50 again.
					param.ParameterSize = 50
					param.ParameterType = System.Data.DbType.String

					If (dbException.Server IsNot Nothing) Then
						param.ParameterSize = dbException.Server.Length
						param.ParameterValue = dbException.Server
					Else
						param.ParameterSize = 50
						param.ParameterValue = String.Empty
					End If
					cmd.Parameters.Add(param)
					param = Nothing


					param = New DBParameter()
					param.ParameterDirection = ParameterDirection.Input
					param.ParameterName = "@CommandText"

					param.ParameterType = System.Data.DbType.String

					If (dbException.CommandText IsNot Nothing) Then
						param.ParameterSize = dbException.CommandText.Length
						param.ParameterValue = dbException.CommandText
					Else
						param.ParameterSize = 50
						param.ParameterValue = String.Empty
					End If

					cmd.Parameters.Add(param)
					param = Nothing


					param = New DBParameter()
					param.ParameterDirection = ParameterDirection.Input
					param.ParameterName = "@CommandName"
					param.ParameterSize = 50
					param.ParameterType = System.Data.DbType.String
					' Unlike its neighbours, CommandName always gets size 50 whatever its length.
					' If(...) maps Nothing to an empty string.
					param.ParameterValue = If(dbException.CommandName, String.Empty)
					cmd.Parameters.Add(param)
					param = Nothing


					param = New DBParameter()
					param.ParameterDirection = ParameterDirection.Input
					param.ParameterName = "@MachineName"
					' The 100 is replaced below by the value's length, or by 50 when the value is
					' Nothing.
					param.ParameterSize = 100
					param.ParameterType = System.Data.DbType.String

					If (dbException.MachineName IsNot Nothing) Then
						param.ParameterSize = dbException.MachineName.Length
						param.ParameterValue = dbException.MachineName
					Else
						param.ParameterSize = 50
						param.ParameterValue = String.Empty
					End If
					cmd.Parameters.Add(param)
					param = Nothing


					param = New DBParameter()
					param.ParameterDirection = ParameterDirection.Input
					param.ParameterName = "@AppDomianName"
					param.ParameterSize = 100
					param.ParameterType = System.Data.DbType.String
					If (dbException.AppDomainName IsNot Nothing) Then
						param.ParameterSize = dbException.AppDomainName.Length
						param.ParameterValue = dbException.AppDomainName
					Else
						param.ParameterSize = 50
						param.ParameterValue = String.Empty
					End If
					cmd.Parameters.Add(param)
					param = Nothing


					param = New DBParameter()
					param.ParameterDirection = ParameterDirection.Input
					param.ParameterName = "@AssemblyName"
					param.ParameterSize = 100

					param.ParameterType = System.Data.DbType.String

					If (dbException.AssemblyName IsNot Nothing) Then
						param.ParameterSize = dbException.AssemblyName.Length
						param.ParameterValue = dbException.AssemblyName
					Else
						param.ParameterSize = 50
						param.ParameterValue = String.Empty
					End If

					cmd.Parameters.Add(param)
					param = Nothing


					param = New DBParameter()
					param.ParameterDirection = ParameterDirection.Input
					param.ParameterName = "@ThreadIdentity"
					param.ParameterSize = 100

					param.ParameterType = System.Data.DbType.String

					If (dbException.ThreadIdentityName IsNot Nothing) Then
						param.ParameterSize = dbException.ThreadIdentityName.Length
						param.ParameterValue = dbException.ThreadIdentityName
					Else
						param.ParameterSize = 50
						param.ParameterValue = String.Empty
					End If

					cmd.Parameters.Add(param)
					param = Nothing


					param = New DBParameter()
					param.ParameterDirection = ParameterDirection.Input
					param.ParameterName = "@WindowsIdentity"
					param.ParameterSize = 100
					param.ParameterType = System.Data.DbType.String
					If (dbException.WindowsIdentityName IsNot Nothing) Then
						param.ParameterSize = dbException.WindowsIdentityName.Length
						param.ParameterValue = dbException.WindowsIdentityName
					Else
						param.ParameterSize = 50
						param.ParameterValue = String.Empty
					End If
					cmd.Parameters.Add(param)
					param = Nothing

					param = New DBParameter()
					param.ParameterDirection = ParameterDirection.Input
					param.ParameterName = "@Info"
					' A missing additionalInfo is stored as an empty string. This branch gives it
					' size 250, while the other two branches use 50.
					If (additionalInfo IsNot Nothing) Then
						param.ParameterValue = additionalInfo
						param.ParameterSize = additionalInfo.Length
					Else
						param.ParameterSize = 250
						param.ParameterValue = String.Empty
					End If
					param.ParameterType = System.Data.DbType.String
					cmd.Parameters.Add(param)
					param = Nothing
				ElseIf TypeOf currentException Is ExceptionService Then
					Dim defaultException As ExceptionService = CType(currentException, ExceptionService)

					' 14 columns and 14 placeholders; the 14 Add calls below keep this order.
					sqlString.Append("DateCreated, Message, Source, MethodName, StackTrace, ")
					sqlString.Append("ErrorNumber, LineNumber, RuleViolation, ")
					sqlString.Append("MachineName, AppDomainName, AssemblyName, ")
					sqlString.Append("ThreadIndentity, WindowsIndentity, AdditionalInfo) ")
					sqlString.Append("VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?)")

					param = New DBParameter()
					param.ParameterDirection = ParameterDirection.Input
					param.ParameterName = "@DateCreated"
					param.ParameterSize = 50
					param.ParameterType = System.Data.DbType.DateTime
					param.ParameterValue = defaultException.CreatedDateTime
					cmd.Parameters.Add(param)
					param = Nothing

					param = New DBParameter()
					param.ParameterDirection = ParameterDirection.Input
					param.ParameterName = "@Message"
					If (defaultException.Message IsNot Nothing) Then
						param.ParameterValue = defaultException.Message
						param.ParameterSize = defaultException.Message.ToString.Length
					Else
						param.ParameterSize = 50
						param.ParameterValue = String.Empty
					End If

					param.ParameterType = System.Data.DbType.String
					cmd.Parameters.Add(param)
					param = Nothing

					param = New DBParameter()
					param.ParameterDirection = ParameterDirection.Input
					param.ParameterName = "@Source"
					If (defaultException.ErrorSource IsNot Nothing) Then
						param.ParameterValue = defaultException.ErrorSource
						param.ParameterSize = defaultException.ErrorSource.Length
					Else
						param.ParameterSize = 50
						param.ParameterValue = String.Empty
					End If

					param.ParameterType = System.Data.DbType.String
					cmd.Parameters.Add(param)
					param = Nothing

					param = New DBParameter()
					param.ParameterDirection = ParameterDirection.Input
					param.ParameterName = "@MethodName"
					If (defaultException.MethodName IsNot Nothing) Then
						param.ParameterValue = defaultException.MethodName
						param.ParameterSize = defaultException.MethodName.Length
					Else
						param.ParameterValue = String.Empty
						param.ParameterSize = 50
					End If
					param.ParameterType = System.Data.DbType.String
					cmd.Parameters.Add(param)
					param = Nothing

					param = New DBParameter()
					param.ParameterDirection = ParameterDirection.Input
					param.ParameterName = "@StackTrace"
					If (defaultException.StackTrace IsNot Nothing) Then
						param.ParameterValue = defaultException.StackTrace
						param.ParameterSize = defaultException.StackTrace.ToString.Length
					Else
						param.ParameterSize = 50
						param.ParameterValue = String.Empty
					End If

					param.ParameterType = System.Data.DbType.String
					cmd.Parameters.Add(param)
					param = Nothing

					param = New DBParameter()
					param.ParameterDirection = ParameterDirection.Input
					param.ParameterName = "@ErrorNumber"
					param.ParameterSize = 10
					param.ParameterType = System.Data.DbType.Decimal
					param.ParameterValue = defaultException.ErrorNumber
					cmd.Parameters.Add(param)
					param = Nothing

					param = New DBParameter()
					param.ParameterDirection = ParameterDirection.Input
					param.ParameterName = "@LineNumber"
					param.ParameterSize = 10
					param.ParameterType = System.Data.DbType.Decimal
					param.ParameterValue = defaultException.LineNumber
					cmd.Parameters.Add(param)
					param = Nothing

					param = New DBParameter()
					param.ParameterDirection = ParameterDirection.Input
					param.ParameterName = "@RuleViolation"
					param.ParameterSize = 2
					param.ParameterType = System.Data.DbType.Boolean
					param.ParameterValue = defaultException.RuleViolation
					cmd.Parameters.Add(param)
					param = Nothing

					param = New DBParameter()
					param.ParameterDirection = ParameterDirection.Input
					param.ParameterName = "@MachineName"
					param.ParameterSize = 100
					param.ParameterType = System.Data.DbType.String
					' From here through WindowsIdentity, each value is passed as it is, including
					' Nothing, with a fixed size of 100. None of them gets the empty-string
					' substitution used in the database branch.
					param.ParameterValue = defaultException.MachineName
					cmd.Parameters.Add(param)
					param = Nothing

					param = New DBParameter()
					param.ParameterDirection = ParameterDirection.Input
					param.ParameterName = "@AppDomainName"
					param.ParameterSize = 100
					param.ParameterType = System.Data.DbType.String
					param.ParameterValue = defaultException.AppDomainName
					cmd.Parameters.Add(param)
					param = Nothing

					param = New DBParameter()
					param.ParameterDirection = ParameterDirection.Input
					param.ParameterName = "@AssemblyName"
					param.ParameterSize = 100
					param.ParameterType = System.Data.DbType.String
					param.ParameterValue = defaultException.AssemblyName
					cmd.Parameters.Add(param)
					param = Nothing

					param = New DBParameter()
					param.ParameterDirection = ParameterDirection.Input
					param.ParameterName = "@ThreadIdentity"
					param.ParameterSize = 100
					param.ParameterType = System.Data.DbType.String
					param.ParameterValue = defaultException.ThreadIdentityName
					cmd.Parameters.Add(param)
					param = Nothing

					param = New DBParameter()
					param.ParameterDirection = ParameterDirection.Input
					param.ParameterName = "@WindowsIdentity"
					param.ParameterSize = 100
					param.ParameterType = System.Data.DbType.String
					param.ParameterValue = defaultException.WindowsIdentityName
					cmd.Parameters.Add(param)
					param = Nothing

					param = New DBParameter()
					param.ParameterDirection = ParameterDirection.Input
					param.ParameterName = "@Info"
					If (additionalInfo IsNot Nothing) Then
						param.ParameterValue = additionalInfo
						param.ParameterSize = additionalInfo.Length
					Else
						param.ParameterSize = 50
						param.ParameterValue = String.Empty
					End If
					param.ParameterType = System.Data.DbType.String
					cmd.Parameters.Add(param)
					param = Nothing
				Else
					sqlString.Append("DateCreated, Message, Source, MethodName, StackTrace, AdditionalInfo) ")
					sqlString.Append("VALUES (?,?,?,?,?,?)")

					param = New DBParameter()
					param.ParameterDirection = ParameterDirection.Input
					param.ParameterName = "@DateCreated"
					param.ParameterSize = 50
					param.ParameterType = System.Data.DbType.DateTime
					' A plain exception carries no creation time, so the time of logging is stored
					' instead.
					param.ParameterValue = System.DateTime.Now
					cmd.Parameters.Add(param)
					param = Nothing

					param = New DBParameter()
					param.ParameterDirection = ParameterDirection.Input
					param.ParameterName = "@Message"
					If (currentException.Message IsNot Nothing) Then
						param.ParameterValue = currentException.Message
						param.ParameterSize = currentException.Message.ToString.Length
					Else
						param.ParameterSize = 50
						param.ParameterValue = String.Empty
					End If

					param.ParameterType = System.Data.DbType.String
					cmd.Parameters.Add(param)
					param = Nothing

					param = New DBParameter()
					param.ParameterDirection = ParameterDirection.Input
					param.ParameterName = "@Source"
					If (currentException.Source IsNot Nothing) Then
						param.ParameterValue = currentException.Source
						param.ParameterSize = currentException.Source.ToString.Length
					Else
						param.ParameterSize = 50
						param.ParameterValue = String.Empty
					End If

					param.ParameterType = System.Data.DbType.String
					cmd.Parameters.Add(param)
					param = Nothing

					param = New DBParameter()
					param.ParameterDirection = ParameterDirection.Input
					param.ParameterName = "@MethodName"
					param.ParameterType = System.Data.DbType.String
					' A plain exception gives no method name, so the column gets an empty string
					' and no size is set.
					param.ParameterValue = String.Empty
					cmd.Parameters.Add(param)
					param = Nothing

					param = New DBParameter()
					param.ParameterDirection = ParameterDirection.Input
					param.ParameterName = "@StackTrace"
					If (currentException.StackTrace IsNot Nothing) Then
						param.ParameterValue = currentException.StackTrace
						param.ParameterSize = currentException.StackTrace.ToString.Length
					Else
						param.ParameterSize = 50
						param.ParameterValue = String.Empty
					End If
					param.ParameterType = System.Data.DbType.String
					cmd.Parameters.Add(param)
					param = Nothing

					param = New DBParameter()
					param.ParameterDirection = ParameterDirection.Input
					param.ParameterName = "@Info"
					If (additionalInfo IsNot Nothing) Then
						param.ParameterValue = additionalInfo
						param.ParameterSize = additionalInfo.Length
					Else
						param.ParameterSize = 50
						param.ParameterValue = String.Empty
					End If
					param.ParameterType = System.Data.DbType.String
					cmd.Parameters.Add(param)
					param = Nothing
				End If

				' Assigned only after the branch has appended the complete column list and VALUES
				' clause.
				cmd.CommandText = sqlString.ToString

				Return cmd
			Catch ex As System.Exception
				Dim commonEx As ExceptionService = RalvoRix.Common.CommonService.BuildException(ex, "DatabasePublisher:CreateCommand")
				exceptions.Add(commonEx)

				'if the CreateCommand throw the exception which the aapplication 
				'can not recover from, make sure it returned null
				Return Nothing
			Finally
				' The Return value is already evaluated when Finally runs, so clearing the local
				' here does not affect the command handed back to Publish.
				cmd = Nothing
			End Try
		End Function

		''' <summary>
		''' Publish the error information to the database.
		''' </summary>
		''' <param name="exception">The error information.</param>
		''' <param name="additionalInfo">Description additional information regarding the error in text format.</param>
		Public Sub Publish(ByVal exception As System.Exception, ByVal additionalInfo As String, ByVal exceptions As ExceptionCollection)
			Dim dbAction As DBActionCommand = Nothing
			Dim dbservice As DataService = Nothing

			Try
				' CreateCommand records its own errors and returns Nothing on failure, so the
				' Nothing check below is how a failed build skips execution.
				dbAction = CreateCommand(exception, additionalInfo, exceptions)

				If dbAction IsNot Nothing Then
					' A new DataService is created per call and receives the same exceptions
					' collection as Publish.
					dbservice = New DataService()
					dbservice.ExecuteActionCommand(dbAction, exceptions)
				End If
			Catch ex As System.Exception
				' Errors escaping command creation or execution are recorded the same way, tagged
				' with this method's name.
				Dim commonEx As ExceptionService = RalvoRix.Common.CommonService.BuildException(ex, "DatabasePublisher:Publish")
				exceptions.Add(commonEx)
			Finally
				dbAction = Nothing
				dbservice = Nothing
			End Try
		End Sub

	End Class
End Namespace

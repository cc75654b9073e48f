Imports System.Reflection
Imports RalvoRix.Common

Namespace Exception
    ''' <summary>
    ''' Represents the EmailPublisher. This objects create and publish the error
    ''' information by email.
    ''' </summary>
	Friend NotInheritable Class EmailPublisher
        'Initialize variables from the configuration file. 
        'These variables will be used to publish the error info.
        Private _from As String
        Private _to As String
        Private _host As String
        Private _subject As String

        ''' <summary>
        ''' Marks the start of each section in the mail body.
        ''' </summary>
        Private Const TEXT_SEPARATOR As String = "*********************************************"

        ''' <summary>
        ''' Default constructor.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Overload constructor.
        ''' </summary>
        ''' <param name="from">The From mail address represents the source.</param>
        ''' <param name="to">The To mail address represents the destinations.</param>
        ''' <param name="host">The Sender applicaiton represtens the sender's domain/server name.</param>
        ''' <param name="subject">The email subject.</param>
        Public Sub New(ByVal from As String, ByVal [to] As String, ByVal host As String, ByVal subject As String)
            Me._from = from
            Me._to = [to]
            Me._host = host
            Me._subject = subject
        End Sub

        ''' <summary>
        ''' Publish the application's exception and all additional string values
        ''' by email.
        ''' </summary>
        ''' <param name="exception">The error information.</param>
        ''' <param name="additionalInfo">Addition information inthe name value collection.</param>
        Public Sub Publish(ByVal exception As System.Exception, ByVal additionalInfo As Collections.Specialized.NameValueCollection, ByVal exceptions As ExceptionCollection)
            Try
                Me.SendMail(BuildBody(exception, additionalInfo), exceptions)
            Catch publishError As System.Exception
                ' Any failure while building the body is recorded, and the mail is not sent.
                Dim commonEx As ExceptionService = RalvoRix.Common.CommonService.BuildException(publishError, "LogPublisher:Publish")
                exceptions.Add(commonEx)
            Finally
            End Try
        End Sub

        ''' <summary>
        ''' The text of a published exception: the additional info, then one numbered block per
        ''' exception in the inner chain. LogPublisher writes the same text to the event log.
        ''' </summary>
        Friend Shared Function BuildBody(ByVal exception As System.Exception, ByVal additionalInfo As Collections.Specialized.NameValueCollection) As String
            ' ex walks the InnerException chain, while exception keeps the outermost error for the
            ' Nothing check.
            Dim ex As System.Exception = exception
            Dim nestingLevel As Integer
            Dim info As PropertyInfo

                Dim body As New System.Text.StringBuilder()

                ' When additionalInfo is Nothing, the general section is left out entirely.
                ' NameValueCollection.Get joins multiple values for one key with commas.
                If (additionalInfo IsNot Nothing) Then
                    body.AppendFormat("{0}General Information {0}{1}{0}Additional Info:", Environment.NewLine, TEXT_SEPARATOR)

                    ' Loop through the collection, appending values until done.
                    For Each strKey As String In additionalInfo
                        body.AppendFormat("{0}{1}: {2}", Environment.NewLine, strKey, _
                          additionalInfo.Get(strKey))
                    Next
                End If

                If (exception Is Nothing) Then
                    body.AppendFormat("{0}{0}No Exception object has been provided.{0}", Environment.NewLine)
                Else
                    ' Display information about the exception.
                    nestingLevel = 1

                    ' Each error in the chain gets its own numbered block. An error with one inner
                    ' error gives "1) Exception Information" and then "2) Exception Information".
                    Do While Not (ex Is Nothing)
                        body.AppendFormat("{0}{0}{1}) Exception Information{0}{2}", Environment.NewLine, nestingLevel.ToString, TEXT_SEPARATOR)
                        body.AppendFormat("{0}Exception Type: {1}", Environment.NewLine, ex.GetType().FullName)

                        ' Loop through the public properties of the exception
                        ' object and display their values.
                        For Each info In ex.GetType().GetProperties
                            ' We exclude the StackTrace member because it's
                            ' too long and disrupts the rest.

                            If (Not info.Name = "InnerException") AndAlso Not (info.Name = "StackTrace") Then
                                ' If a property getter throws, the caller's Catch records the
                                ' error and nothing is sent.
                                If info.GetValue(ex, Nothing) Is Nothing Then
                                    body.AppendFormat("{0}{1}: NULL", Environment.NewLine, info.Name)
                                Else
                                    body.AppendFormat("{0}{1}: {2}", Environment.NewLine, info.Name, info.GetValue(ex, Nothing))
                                End If
                            End If
                        Next info

                        ' Display the StackTrace last.
                        If Not (ex.StackTrace Is Nothing) Then
                            body.AppendFormat("{0}{0}StackTrace Information{0}{1}", Environment.NewLine, TEXT_SEPARATOR)
                            body.AppendFormat("{0}{1}", Environment.NewLine, ex.StackTrace)
                        End If

                        ' Get any inner exceptions.
                        ex = ex.InnerException
                        nestingLevel += 1
                    Loop
                End If

                Return body.ToString()
        End Function

        ''' <summary>
        ''' Send the email
        ''' </summary>
        ''' <param name="body">The email's content</param>
		Private Sub SendMail(ByVal body As String, ByVal Exceptions As ExceptionCollection)
			Try
                Dim email As New RalvoRix.Web.EmailService()
				' In Visual Basic a Nothing string equals String.Empty, so an unset host also uses
				' the overload without a host.
				If Me._host = String.Empty Then
                    email.Send(_from, _to, _subject, body, Exceptions)
				Else
                    email.Send(_from, _to, _subject, body, _host, Exceptions)
				End If
			Catch ex As System.Exception
				' A send failure is recorded in the same collection the caller passed to Publish.
				Dim commonEx As ExceptionService = RalvoRix.Common.CommonService.BuildException(ex, "LogPublisher:WriteToLog")
				Exceptions.Add(commonEx)
			End Try
		End Sub
	End Class
End Namespace

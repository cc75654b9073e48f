' Sends plain email through the shared System.Web.Mail SMTP client, either from loose strings or
' from a MailCommand that carries recipient lists, attachments, headers, encoding and priority.
' Every public method first checks the CommonService evaluation expiry, then builds a MailMessage
' and sends it while holding one process-wide lock. The lock also covers the point where the
' static SmtpMail.SmtpServer is changed, so a host chosen by one call is still in place when that
' call sends. Failures are not thrown: they are added to the caller's ExceptionCollection and the
' method returns False.
Option Explicit On
Option Strict On

Imports RalvoRix.Enum.EnumerationService
Imports RalvoRix.Common
Imports RalvoRix.Exception
Imports System.Text.RegularExpressions


Namespace Web

    Public Class EmailService
        Inherits MarshalByRefObject

#Region "Ctor"

        ''' <summary>
        ''' Shared by all instances because SmtpMail.SmtpServer is static; one lock lets a caller
        ''' set the server and send before another thread can change it.
        ''' </summary>
        Private Shared ReadOnly smtpLock As New Object

        ''' <summary>
        ''' Each construction calls CommonService.IsEvaluation; the public methods later read
        ''' CommonService.Evaluation and HasExpired before any other work.
        ''' </summary>
        Public Sub New()
            CommonService.IsEvaluation()
        End Sub

#End Region

#Region "Public Methods"

        ''' <summary>
        ''' Sends one message to the SMTP server currently set on SmtpMail.SmtpServer, which may be
        ''' a host left there by an earlier call to another overload. Returns True on success, or
        ''' False after adding an entry to exceptions.
        ''' </summary>
        Public Function Send(ByVal from As String, ByVal [to] As String, ByVal subject As String, ByVal body As String, ByVal exceptions As ExceptionCollection) As Boolean

            ' This check sits outside the Try, so an expired evaluation reaches the caller as an
            ' ApplicationException instead of being added to exceptions.
            If (CommonService.Evaluation AndAlso CommonService.HasExpired()) Then
                Throw New ApplicationException("The evaluation copy has expired.")
            End If

            Try
                Dim message As New System.Web.Mail.MailMessage
                ' A missing or empty recipient is recorded, but execution still goes on to build
                ' and send the message; any failure from that send then adds a second entry and
                ' returns False.
                If (([to] Is Nothing) OrElse ([to] = String.Empty)) Then

                    Dim exception As New ExceptionService
                    exception.Message = "Recipient not supplied"
                    exception.MethodName = "EmailService:Send"
                    exception.Source = "EmailService"
                    exceptions.Add(exception)

                End If
                message.To = [to]
                message.From = from
                message.Subject = subject
                message.Body = body

                ' Sending under smtpLock keeps this send from overlapping a call that is changing
                ' SmtpServer.
                SyncLock smtpLock
                    System.Web.Mail.SmtpMail.Send(message)
                End SyncLock

                Return True

            Catch ex As System.Exception
                ' Any failure in building or sending becomes one ExceptionService from
                ' BuildException. exceptions must not be Nothing, or this Add throws out of the
                ' Catch.
                Dim exception As ExceptionService = CommonService.BuildException(ex, "XmlService:Serialize")
                exceptions.Add(exception)
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Same as the overload above, except that a non-empty host replaces the static SmtpServer
        ''' before sending. That host stays set for later calls that pass none.
        ''' </summary>
        Public Function Send(ByVal from As String, ByVal [to] As String, ByVal subject As String, ByVal body As String, ByVal host As String, ByVal exceptions As ExceptionCollection) As Boolean

            If (CommonService.Evaluation AndAlso CommonService.HasExpired()) Then
                Throw New ApplicationException("The evaluation copy has expired.")
            End If

            Try
                Dim message As New System.Web.Mail.MailMessage
                If (([to] Is Nothing) OrElse ([to] = String.Empty)) Then

                    Dim exception As New ExceptionService
                    exception.Message = "Recipient not supplied"
                    exception.MethodName = "EmailService:Send"
                    exception.Source = "EmailService"
                    exceptions.Add(exception)

                End If
                message.To = [to]
                message.From = from
                message.Subject = subject
                message.Body = body
                SyncLock smtpLock
                    ' A Nothing or empty host leaves the server as it is. Setting it inside the
                    ' lock ensures this call's send uses it.
                    If (Not host Is Nothing) Then
                        If (Not host = String.Empty) Then
                            System.Web.Mail.SmtpMail.SmtpServer = host
                        End If
                    End If

                    System.Web.Mail.SmtpMail.Send(message)
                End SyncLock

                Return True

            Catch ex As System.Exception
                Dim exception As ExceptionService = CommonService.BuildException(ex, "XmlService:Serialize")
                exceptions.Add(exception)
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Builds a full message from a MailCommand and sends it. Returns True on success;
        ''' otherwise the failure is added to exceptions and the method returns False.
        ''' </summary>
        Public Function ExecuteMailCommand(ByVal command As MailCommand, ByVal exceptions As ExceptionCollection) As Boolean

            If (CommonService.Evaluation AndAlso CommonService.HasExpired()) Then
                Throw New ApplicationException("The evaluation copy has expired.")
            End If

            Dim cc As String = String.Empty
            Dim [to] As String = String.Empty
            Dim bcc As String = String.Empty
            Dim body As String = String.Empty
            Try
                Dim message As New System.Web.Mail.MailMessage
                ' A Nothing or empty To list is recorded. With Nothing, the For Each below then
                ' raises, and the Catch turns that into a False result.
                If ((command.To Is Nothing) OrElse (command.To.Count = 0)) Then
                    Dim exception As New ExceptionService
                    exception.Message = "Recipient not supplied"
                    exception.MethodName = "EmailService:Send"
                    exception.Source = "EmailService"
                    exceptions.Add(exception)
                End If
                ' Recipients are joined with semicolons in list order, so a list of "a" and "b"
                ' gives "a;b".
                For Each recipient As String In command.To
                    If [to] = String.Empty Then
                        [to] = recipient
                    Else
                        [to] += ";" & recipient
                    End If
                Next
                message.To = [to]
                ' Cc is assigned only when the list has entries, so a Nothing or empty list leaves
                ' the message's Cc untouched. Bcc below follows the same rule.
                If Not ((command.Cc Is Nothing) OrElse (command.Cc.Count = 0)) Then
                    For Each recipient As String In command.Cc
                        If cc = String.Empty Then
                            cc = recipient
                        Else
                            cc += ";" & recipient
                        End If
                    Next
                    message.Cc = cc
                End If
                If Not ((command.Bcc Is Nothing) OrElse (command.Bcc.Count = 0)) Then
                    For Each recipient As String In command.Bcc
                        If bcc = String.Empty Then
                            bcc = recipient
                        Else
                            bcc += ";" & recipient
                        End If
                    Next
                    message.Bcc = bcc
                End If
                ' Each string is a file path given to MailAttachment. A path it cannot use fails
                ' the whole call through the Catch, so nothing is sent.
                If Not ((command.Attachements Is Nothing) OrElse (command.Attachements.Count = 0)) Then
                    Dim file As String
                    For Each file In command.Attachements
                        Dim attachement As New System.Web.Mail.MailAttachment(file)
                        message.Attachments.Add(attachement)
                    Next
                End If

                ' Header pairs are copied in the Hashtable's own enumeration order, which is not
                ' the order they were added.
                If Not ((command.Headers Is Nothing) OrElse (command.Headers.Count = 0)) Then
                    Dim enumerator As System.Collections.IDictionaryEnumerator = command.Headers.GetEnumerator
                    While enumerator.MoveNext
                        message.Headers.Add(enumerator.Key, enumerator.Value)
                    End While
                End If

                ' UNICODE, UTF7 and UTF8 map to the matching System.Text encoding; ASCII and any
                ' other value fall to ASCII.
                Select Case command.BodyEncoding
                    Case EmaiEncoding.UNICODE
                        message.BodyEncoding = System.Text.Encoding.Unicode
                    Case EmaiEncoding.UTF7
                        message.BodyEncoding = System.Text.Encoding.UTF7
                    Case EmaiEncoding.UTF8
                        message.BodyEncoding = System.Text.Encoding.UTF8
                    Case Else
                        message.BodyEncoding = System.Text.Encoding.ASCII
                End Select

                ' Any value outside High, Low and Normal is sent as Normal.
                Select Case command.Priority
                    Case EmailPriority.High
                        message.Priority = System.Web.Mail.MailPriority.High
                    Case EmailPriority.Low
                        message.Priority = System.Web.Mail.MailPriority.Low
                    Case EmailPriority.Normal
                        message.Priority = System.Web.Mail.MailPriority.Normal
                    Case Else
                        message.Priority = System.Web.Mail.MailPriority.Normal
                End Select

                ' Changing the host and sending are done under the same lock. From, Subject and
                ' Body are copied from the command unchanged; Nothing values pass straight through
                ' to MailMessage.
                SyncLock smtpLock
                    If Not (command.Host Is Nothing) Then
                        If Not command.Host = String.Empty Then
                            System.Web.Mail.SmtpMail.SmtpServer = command.Host
                        End If
                    End If

                    message.From = command.From
                    message.Subject = command.Subject
                    message.Body = command.Body

                    System.Web.Mail.SmtpMail.Send(message)
                End SyncLock

                Return True

            Catch ex As System.Exception
                Dim exception As ExceptionService = CommonService.BuildException(ex, "XmlService:Serialize")
                exceptions.Add(exception)
                Return False
            End Try

        End Function

#End Region

#Region "Private Methods"

        ''' <summary>
        ''' Checks address syntax only. A regex failure is added to exceptions and gives False, as
        ''' in the public methods.
        ''' </summary>
        Private Function Validate(ByVal emailAddress As String, ByVal exceptions As ExceptionCollection) As Boolean

            Try
                ' The pattern needs a local part of word characters, hyphens or dots, then '@'.
                ' The domain is either a bracketed three-octet prefix or one or more "label."
                ' groups, and it ends with 2 to 4 letters or 1 to 3 digits, plus an optional
                ' closing bracket. A bare "name@host" with no dot after '@' fails.
                Return Regex.IsMatch(emailAddress, "^([\w-\.]+)@((\[[0-9]{1,3}\.[0-9]{1,3}\.[0-9]{1,3}\.)|(([\w-]+\.)+))([a-zA-Z]{2,4}|[0-9]{1,3})(\]?)$")

            Catch ex As System.Exception
                Dim exception As ExceptionService = CommonService.BuildException(ex, "XmlService:Serialize")
                exceptions.Add(exception)
                Return False
            End Try
        End Function

#End Region


    End Class

End Namespace

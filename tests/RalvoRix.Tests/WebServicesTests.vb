Imports System.IO
Imports System.Collections.Specialized
Imports RalvoRix.Web
Imports RalvoRix.Enum.EnumerationService
Imports Xunit

''' <summary>
''' HttpService against a loopback HTTP listener and EmailService against a loopback SMTP one.
''' </summary>
Public Class WebServicesTests
    Inherits TestBase

    <Fact>
    Public Sub HttpServiceGetsPostsAndUploads()
        Using server As New HttpSink
            Dim http As New HttpService
            ' The expected replies read method, space, X-Test header value, space, body, so a
            ' plain GET with neither header nor body leaves two spaces after GET.
            Assert.Equal("GET  ", http.Get(server.Url, Errors))
            ' The user name and password change nothing in the reply, so the same two-space GET
            ' text is expected.
            Assert.Equal("GET  ", http.Get(server.Url, "jo", "pw", Nothing, Errors))
            Assert.Equal("POST  a=1", http.Post(server.Url, "a=1", Errors))
            Assert.Equal("POST  b=2", http.Post(server.Url, "b=2", "jo", "pw", "office", Errors))

            Dim command As New HttpCommand
            command.Url = server.Url
            command.Method = HttpMethod.Post
            command.Content = "c=3"
            command.ContentType = "application/x-www-form-urlencoded"
            command.Headers = New NameValueCollection
            command.Headers.Add("X-Test", "yes")
            ' The X-Test header set on the command fills the middle slot, so the reply is the
            ' method, then yes, then the posted body.
            Assert.Equal("POST yes c=3", http.ExecuteHttpCommand(command, Errors))

            Dim upload As String = Path.Combine(Folder, "report.txt")
            File.WriteAllText(upload, "report body")
            ' Contains rather than Equal, so the reply may carry more than the file text.
            Assert.Contains("report body", http.UploadFile(upload, server.Url, Errors))
            ' Errors must still be empty here, so the single error counted after the refused call
            ' belongs to that call alone; Messages() supplies the failure text.
            Assert.True(Errors.Count = 0, Messages())

            ' A refused connection is reported, not thrown.
            Assert.Equal("", http.Get("http://127.0.0.1:1/", Errors))
            ' The refused call to port 1 returns an empty string and adds exactly one entry to
            ' Errors.
            Assert.Equal(1, Errors.Count)
        End Using
    End Sub

    <Fact>
    Public Sub EmailServiceSendsMailAndMailCommands()
        Using sink As New SmtpSink
            Dim mail As New EmailService
            Assert.True(mail.Send("app@example.com", "jo@example.com", "Hello", "First body", "127.0.0.1", Errors), Messages())
            ' This overload takes no host, yet its mail must still reach the loopback sink, since
            ' three mails are counted below.
            Assert.True(mail.Send("app@example.com", "jo@example.com", "Again", "Second body", Errors), Messages())

            Dim attachment As String = Path.Combine(Folder, "note.txt")
            File.WriteAllText(attachment, "attached text")
            Dim command As New MailCommand
            command.From = "app@example.com"
            command.To.Add("jo@example.com")
            command.To.Add("ann@example.com")
            command.Cc.Add("boss@example.com")
            command.Subject = "Report"
            command.Body = "Third body"
            command.Host = "127.0.0.1"
            command.Priority = EmailPriority.High
            command.Headers.Add("X-Ref", "42")
            command.Attachements.Add(attachment)
            Assert.True(mail.ExecuteMailCommand(command, Errors), Messages())

            ' The sink keeps mails in arrival order, so indexes 0, 1 and 2 match the three sends
            ' above.
            Assert.Equal(3, sink.Mails.Count)
            Assert.Contains("First body", sink.Mails(0))
            Assert.Contains("Subject: Again", sink.Mails(1))
            Dim third As String = sink.Mails(2)
            Assert.Contains("ann@example.com", third)
            Assert.Contains("boss@example.com", third)
            Assert.Contains("X-Ref: 42", third)
            ' The attachment is looked for base64-encoded in the raw message; its 13 ASCII bytes
            ' make 20 characters, short enough to stay on one line where Contains can find them.
            Assert.Contains(Convert.ToBase64String(Text.Encoding.ASCII.GetBytes("attached text")), third)
        End Using
    End Sub
End Class

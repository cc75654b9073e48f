Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Data.Odbc
Imports RalvoRix.Exception

' The services share process-wide state (SmtpMail.SmtpServer, port 25, the registry store), so
' the tests run one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test gets its own temp folder (deleted afterwards), an error collection and the SQLite
''' ODBC connection strings for files in that folder.
''' </summary>
Public MustInherit Class TestBase
    Implements IDisposable

    Protected ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "RalvoRix.Tests." & Guid.NewGuid().ToString("N"))
    Protected ReadOnly Errors As New ExceptionCollection

    Protected Sub New()
        Directory.CreateDirectory(Folder)
    End Sub

    Protected Function Db(ByVal name As String) As String
        Return "Driver=SQLite3;Database=" & Path.Combine(Folder, name & ".db")
    End Function

    ''' <summary>Runs SQL straight through ODBC (setup and checks), with values bound to its "?" markers, and returns the first value.</summary>
    Protected Shared Function Sql(ByVal connectionString As String, ByVal text As String, ByVal ParamArray values() As Object) As Object
        Using connection As New OdbcConnection(connectionString)
            connection.Open()
            Using command As New OdbcCommand(text, connection)
                For Each value As Object In values
                    command.Parameters.Add(New OdbcParameter With {.Value = value})
                Next
                Return command.ExecuteScalar()
            End Using
        End Using
    End Function

    Protected Function Messages() As String
        Dim text As String = ""
        For Each e As System.Exception In Errors
            text &= If(TypeOf e Is ExceptionService, CType(e, ExceptionService).Message, e.Message) & " | "
        Next
        Return text
    End Function

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        Try
            Directory.Delete(Folder, True)
        Catch
        End Try
    End Sub
End Class

''' <summary>
''' A small SMTP listener on 127.0.0.1:25 (System.Web.Mail always uses port 25) that accepts
''' every command and keeps the DATA part of each message.
''' </summary>
Public NotInheritable Class SmtpSink
    Implements IDisposable

    Private ReadOnly listener As New TcpListener(IPAddress.Loopback, 25)
    Public ReadOnly Mails As New List(Of String)

    Public Sub New()
        ' Another test run on this machine may hold the port for a moment.
        For attempt As Integer = 1 To 60
            Try
                listener.Start()
                Exit For
            Catch ex As SocketException When attempt < 60
                Thread.Sleep(500)
            End Try
        Next
        Dim worker As New Thread(AddressOf Serve)
        worker.IsBackground = True
        worker.Start()
    End Sub

    Private Sub Serve()
        Try
            Do
                Using client As TcpClient = listener.AcceptTcpClient()
                    Dim reader As New StreamReader(client.GetStream(), Text.Encoding.ASCII)
                    Dim writer As New StreamWriter(client.GetStream(), Text.Encoding.ASCII)
                    writer.NewLine = vbCrLf
                    writer.AutoFlush = True
                    writer.WriteLine("220 localhost")
                    Dim line As String = reader.ReadLine()
                    Do While line IsNot Nothing
                        If line.ToUpperInvariant().StartsWith("DATA") Then
                            writer.WriteLine("354 end with .")
                            Dim mail As New Text.StringBuilder
                            line = reader.ReadLine()
                            Do While line IsNot Nothing AndAlso line <> "."
                                mail.AppendLine(line)
                                line = reader.ReadLine()
                            Loop
                            SyncLock Mails
                                Mails.Add(mail.ToString())
                            End SyncLock
                        ElseIf line.ToUpperInvariant().StartsWith("QUIT") Then
                            writer.WriteLine("221 bye")
                            Exit Do
                        End If
                        writer.WriteLine("250 ok")
                        line = reader.ReadLine()
                    Loop
                End Using
            Loop
        Catch
            ' The listener was stopped.
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Stop()
    End Sub
End Class

''' <summary>
''' A small HTTP listener on a free loopback port that answers each request with its method, its
''' X-Test header and its body.
''' </summary>
Public NotInheritable Class HttpSink
    Implements IDisposable

    Private ReadOnly listener As New HttpListener
    Public ReadOnly Url As String

    Public Sub New()
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Url = "http://127.0.0.1:" & CType(probe.LocalEndpoint, IPEndPoint).Port & "/"
        probe.Stop()
        listener.Prefixes.Add(Url)
        listener.Start()
        Dim worker As New Thread(AddressOf Serve)
        worker.IsBackground = True
        worker.Start()
    End Sub

    Private Sub Serve()
        Try
            Do
                Dim context As HttpListenerContext = listener.GetContext()
                Dim body As String = New StreamReader(context.Request.InputStream).ReadToEnd()
                Dim reply() As Byte = Text.Encoding.ASCII.GetBytes(context.Request.HttpMethod & " " & context.Request.Headers("X-Test") & " " & body)
                ' A known length keeps the connection open for the next request, as most servers do.
                context.Response.ContentLength64 = reply.Length
                context.Response.OutputStream.Write(reply, 0, reply.Length)
                context.Response.Close()
            Loop
        Catch
            ' The listener was closed.
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Close()
    End Sub
End Class

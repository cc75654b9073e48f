Imports System.Net
Imports System.Net.Sockets

Public Class HttpTests

    <Fact>
    Public Sub HttpManagerGetsPostsAndUploads()
        ' Listening on port 0 lets the system pick a free loopback port; the probe is stopped at
        ' once so that HttpListener can take the same port.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim url As String = "http://127.0.0.1:" & CType(probe.LocalEndpoint, IPEndPoint).Port & "/"
        probe.Stop()
        Dim server As New HttpListener
        server.Prefixes.Add(url)
        server.Start()
        ' Answers each request with its method, body and X-Tag header.
        Dim serving As Task = Task.Run(Sub()
                                           ' Exactly five requests are served, one for each
                                           ' HttpManager call below; a different number of calls
                                           ' would leave serving.Wait or a call waiting.
                                           For i As Integer = 1 To 5
                                               Dim context As HttpListenerContext = server.GetContext()
                                               Dim body As String = New StreamReader(context.Request.InputStream).ReadToEnd()
                                               ' The reply is the method, a colon, the body, then
                                               ' the X-Tag value or nothing when that header is
                                               ' absent; for example, a bodiless GET with no tag
                                               ' gives "GET:".
                                               Dim reply As Byte() = Text.Encoding.ASCII.GetBytes(context.Request.HttpMethod & ":" & body & context.Request.Headers("X-Tag"))
                                               ' A known length keeps the connection open for the next request, as most servers do.
                                               context.Response.ContentLength64 = reply.Length
                                               context.Response.OutputStream.Write(reply, 0, reply.Length)
                                               context.Response.Close()
                                           Next
                                       End Sub)
        Dim http As New HttpManager
        ' The relative path puts the file in the working directory.
        File.WriteAllText("upload.txt", "file body")

        Assert.Equal("GET:", http.Get(url))
        Assert.Equal("POST:a=1", http.Post(url, "a=1"))
        Assert.Equal("POST:b=2", http.ExecuteHttpCommand(New HttpCommand With {.Url = url, .Method = EnumerationManager.HttpMethod.Post, .Content = "b=2"}))
        ' Only containment is checked, because the reply echoes the whole upload body as it was
        ' sent.
        Assert.Contains("file body", http.UploadFile("upload.txt", url))
        ' Headers given as name/value pairs are sent with their values.
        Assert.Equal("GET:seven", New HttpManager(Nothing, New Specialized.NameValueCollection From {{"X-Tag", "seven"}}).Get(url))
        ' The listener stops only after the loop has answered all five requests.
        serving.Wait()
        server.Stop()
    End Sub

End Class

Option Explicit On
Option Strict On

Imports RalvoRix.Enum.EnumerationService

Imports RalvoRix.Common
Imports RalvoRix.Exception
Imports System.Runtime.InteropServices
Imports System.Web.Services.Protocols

Namespace Web

    ''' <summary>
    ''' Settings come from private fields that only the constructors fill. Each request method
    ''' builds a fresh HttpWebRequest, returns the response text, and collects failures into the
    ''' caller's ExceptionCollection.
    ''' </summary>
    Public Class HttpService
        Inherits MarshalByRefObject

#Region "Private Attributes"
        ''' <summary>
        ''' Sent as the Content-Type header only when it holds at least one character. Nothing or ""
        ''' leaves the request without one.
        ''' </summary>
        Private _contentType As String
        ''' <summary>
        ''' When Nothing, requests keep the HttpWebRequest default proxy. When set, its Address
        ''' string is parsed into a new Uri on every request.
        ''' </summary>
        Private _proxy As Proxy
        ''' <summary>
        ''' Post and Get send each key as a whole header line, so a key of "X-Token: abc" produces
        ''' that header and its value is ignored.
        ''' </summary>
        Private _headers As System.Collections.Specialized.NameValueCollection
        ''' <summary>
        ''' Milliseconds, as HttpWebRequest.Timeout expects: 5000 gives a five-second limit, while 0
        ''' means Timeout is never written.
        ''' </summary>
        Private _timeOut As Integer
        ''' <summary>
        ''' Only a False value changes a request, since True already matches the HttpWebRequest
        ''' default.
        ''' </summary>
        Private _allowAutoRedirect As Boolean

#End Region

#Region "Native Methods"
        ''' <summary>
        ''' The flags argument is declared ByVal, so nothing the native call writes back is visible
        ''' to managed code.
        ''' </summary>
        Private Declare Function InternetGetConnectedState Lib "wininet.dll" (ByVal lpdwFlags As Integer, ByVal res As Integer) As Boolean

#End Region


#Region "Ctors"
        ''' <summary>
        ''' Only this constructor calls IsEvaluation. Content type and headers stay Nothing here, so
        ''' requests from this instance send neither.
        ''' </summary>
        Public Sub New()
            CommonService.IsEvaluation()
            ' The timeout of 0 and the proxy of Nothing are the values the request methods treat
            ' as "leave the HttpWebRequest default". AllowAutoRedirect True also matches that
            ' default, so no request method overrides it.
            _timeOut = 0
            _allowAutoRedirect = True
            _proxy = Nothing
        End Sub

        ''' <summary>
        ''' This constructor sets only content type and headers. _allowAutoRedirect stays False, so
        ''' requests from this instance do not follow redirects. _timeOut stays 0.
        ''' </summary>
        Public Sub New(ByVal ContentType As String, ByVal Headers As System.Collections.Specialized.NameValueCollection)
            ' Only the reference is stored, so later changes the caller makes to the same
            ' NameValueCollection show up in every following request.
            _contentType = ContentType
            _headers = Headers
        End Sub
#End Region

#Region "Proterties"
        ''' <summary>
        ''' The request methods read the backing fields directly, except for the proxy address and
        ''' credentials, which they reach through the Proxy property.
        ''' </summary>
        Private Property ContentType() As String
            Get
                Return _contentType
            End Get
            Set(ByVal Value As String)
                _contentType = Value
            End Set
        End Property

        Private Property TimeOut() As Integer
            Get
                Return _timeOut
            End Get
            Set(ByVal Value As Integer)
                _timeOut = Value
            End Set
        End Property
        Private Property AllowAutoRedirect() As Boolean
            Get
                Return _allowAutoRedirect
            End Get
            Set(ByVal Value As Boolean)
                _allowAutoRedirect = Value
            End Set
        End Property
        Private Property Headers() As System.Collections.Specialized.NameValueCollection
            Get
                Return _headers
            End Get
            Set(ByVal Value As System.Collections.Specialized.NameValueCollection)
                _headers = Value
            End Set
        End Property

        Private Property Proxy() As Proxy
            Get
                Return _proxy
            End Get
            Set(ByVal Value As Proxy)
                _proxy = Value
            End Set
        End Property

#End Region
#Region "public methods"
        ''' <summary>
        ''' The POST is built from the instance settings. The method returns the response body, or
        ''' an empty string on any failure.
        ''' </summary>
        Public Function Post(ByVal url As String, ByVal content As String, ByVal exceptions As ExceptionCollection) As String

            If (CommonService.Evaluation AndAlso CommonService.HasExpired()) Then
                Throw New ApplicationException("The evaluation copy has expired.")
            End If
            Try

                Dim request As System.Net.HttpWebRequest = CType(System.Net.WebRequest.Create(url), System.Net.HttpWebRequest)
                request.Method = "POST"
                ' This parses as (_proxy Is Nothing) = False, so the block runs only when a proxy
                ' object is present.
                If (_proxy Is Nothing = False) Then
                    Dim webProxy As New System.Net.WebProxy
                    ' A relative or malformed Address makes New Uri throw UriFormatException
                    ' before any network work, which ends in the Catch.
                    webProxy.Address = New Uri(Me.Proxy.Address)
                    ' Proxy credentials are added only for a non-empty username. The password is
                    ' passed as it is, Nothing included.
                    If (Me.Proxy.Username Is Nothing = False) AndAlso (Not Me.Proxy.Username = String.Empty) Then
                        webProxy.Credentials = New System.Net.NetworkCredential(Me.Proxy.Username, Me.Proxy.Password)
                    End If
                    request.Proxy = webProxy
                End If
                ' 0 keeps the HttpWebRequest default timeout.
                If (Not _timeOut = 0) Then
                    ' HttpWebRequest applies this limit to both GetRequestStream and GetResponse,
                    ' so a slow upload can time out as well as a slow reply.
                    request.Timeout = _timeOut
                End If
                ' Only False is written. Otherwise the request default applies.
                If (Not _allowAutoRedirect) Then
                    request.AllowAutoRedirect = _allowAutoRedirect
                End If
                ' Not applies to the whole comparison, so the test means Length > 0: "text/xml" is
                ' set and "" is skipped.
                If (Not _contentType Is Nothing) AndAlso (Not _contentType.Length <= 0) Then
                    request.ContentType = _contentType
                End If

                If (Not _headers Is Nothing) Then
                    ' Iterating a NameValueCollection yields its keys only, and
                    ' Headers.Add(String) expects "Name: value". Each key must therefore hold a
                    ' complete header line, and the collection values are not sent.
                    For Each header As String In _headers
                        request.Headers.Add(header)
                    Next
                End If

                ' Both locals start unassigned. requestStream is opened only in the body branch
                ' below.
                Dim requestStream As System.IO.Stream
                Dim responseStream As System.IO.Stream

                ' The body is written only for non-empty content. Otherwise no ContentLength is
                ' set and no request stream is opened.
                If (Not content Is Nothing) AndAlso (content.Length > 0) Then
                    ' ContentLength must be set before GetRequestStream. HttpWebRequest rejects
                    ' changes once the stream is open.
                    request.ContentLength = content.Length
                    requestStream = request.GetRequestStream()
                    ' The default StreamWriter encodes as UTF-8 without a byte-order mark, so
                    ' ASCII content such as "a=1&b=2" writes 7 bytes, matching the 7 put in
                    ' ContentLength.
                    Dim writer As New System.IO.StreamWriter(requestStream)
                    writer.Write(content)
                    ' Closing the writer flushes it and closes the request stream, which completes
                    ' the body before GetResponse.
                    writer.Close()
                End If

                Dim response As System.Net.HttpWebResponse
                ' GetResponse throws WebException for error status codes, so those responses end
                ' in the Catch with an empty result.
                response = CType(request.GetResponse(), System.Net.HttpWebResponse)
                responseStream = response.GetResponseStream()
                If (Not responseStream Is Nothing) Then
                    ' The response is decoded as ASCII whatever charset the server declares. Bytes
                    ' above 127 come back as "?".
                    Dim reader As New System.IO.StreamReader(responseStream, System.Text.Encoding.ASCII)
                    ' ReadToEnd loads the whole response body into one string in memory before
                    ' anything is returned.
                    Dim text As String = reader.ReadToEnd()
                    ' Closing the response after reading releases its connection. This happens
                    ' only on the branch where a stream was obtained.
                    response.Close()
                    Return text
                Else
                    Return String.Empty
                End If

            Catch ex As SoapException
                ' This handler does exactly what the general handler below does: it records the
                ' exception and returns an empty string.
                Dim exception As ExceptionService = CommonService.BuildException(ex, "XmlService:Serialize")
                exceptions.Add(exception)
                Return String.Empty
            Catch ex As System.Exception
                Dim exception As ExceptionService = CommonService.BuildException(ex, "XmlService:Serialize")
                exceptions.Add(exception)
                Return String.Empty
            End Try
        End Function

        ''' <summary>
        ''' This overload has no evaluation-expiry test before its Try, unlike the first Post.
        ''' </summary>
        Public Function Post(ByVal url As String, ByVal content As String, ByVal username As String, ByVal password As String, ByVal domainname As String, ByVal exceptions As ExceptionCollection) As String

            Try

                Dim request As System.Net.HttpWebRequest = CType(System.Net.WebRequest.Create(url), System.Net.HttpWebRequest)
                request.Method = "POST"
                ' As in every request method, a new WebProxy is built for each call rather than
                ' shared between requests.
                If (_proxy Is Nothing = False) Then
                    Dim webProxy As New System.Net.WebProxy
                    webProxy.Address = New Uri(Me.Proxy.Address)
                    If (Me.Proxy.Username Is Nothing = False) AndAlso (Not Me.Proxy.Username = String.Empty) Then
                        webProxy.Credentials = New System.Net.NetworkCredential(Me.Proxy.Username, Me.Proxy.Password)
                    End If
                    request.Proxy = webProxy
                End If
                If (Not _timeOut = 0) Then
                    request.Timeout = _timeOut
                End If
                If (Not _allowAutoRedirect) Then
                    request.AllowAutoRedirect = _allowAutoRedirect
                End If
                ' A Content-Type line cannot come through this loop, because WebHeaderCollection
                ' rejects restricted names on an HttpWebRequest with ArgumentException. It can
                ' only be set through ContentType below.
                If (Not _headers Is Nothing) Then
                    For Each header As String In _headers
                        request.Headers.Add(header)
                    Next
                End If
                If (Not _contentType Is Nothing) AndAlso (Not _contentType.Length <= 0) Then
                    request.ContentType = _contentType
                End If

                ' Credentials are attached only for a non-empty username. The domain is added only
                ' when it is non-empty too.
                If (Not username Is Nothing) AndAlso (Not username = String.Empty) Then
                    If (Not domainname Is Nothing) AndAlso (Not domainname = String.Empty) Then
                        ' For username "svc" and domainname "CORP" this three-argument form is
                        ' used. With domainname Nothing or "", the Else branch drops the domain.
                        Dim credential As New System.Net.NetworkCredential(username, password, domainname)
                        request.Credentials = credential
                    Else
                        Dim credential As New System.Net.NetworkCredential(username, password)
                        request.Credentials = credential
                    End If
                End If
                Dim requestStream As System.IO.Stream
                Dim responseStream As System.IO.Stream

                ' The same body rules as the first Post apply: nothing is written for Nothing or
                ' "" content.
                If (Not content Is Nothing) AndAlso (content.Length > 0) Then
                    request.ContentLength = content.Length
                    requestStream = request.GetRequestStream()
                    Dim writer As New System.IO.StreamWriter(requestStream)
                    writer.Write(content)
                    writer.Close()
                End If

                Dim response As System.Net.HttpWebResponse
                response = CType(request.GetResponse(), System.Net.HttpWebResponse)
                responseStream = response.GetResponseStream()
                If (Not responseStream Is Nothing) Then
                    Dim reader As New System.IO.StreamReader(responseStream, System.Text.Encoding.ASCII)
                    Dim text As String = reader.ReadToEnd()
                    response.Close()
                    Return text
                Else
                    Return String.Empty
                End If


            Catch ex As System.Exception
                Dim exception As ExceptionService = CommonService.BuildException(ex, "XmlService:Serialize")
                exceptions.Add(exception)
                Return String.Empty
            End Try
        End Function

        ''' <summary>
        ''' Content type and headers are applied even though a GET sends no body.
        ''' </summary>
        Public Function [Get](ByVal url As String, ByVal exceptions As ExceptionCollection) As String

            If (CommonService.Evaluation AndAlso CommonService.HasExpired()) Then
                Throw New ApplicationException("The evaluation copy has expired.")
            End If

            Try
                Dim responseStream As System.IO.Stream

                Dim request As System.Net.HttpWebRequest = CType(System.Net.WebRequest.Create(url), System.Net.HttpWebRequest)
                If (_proxy Is Nothing = False) Then
                    Dim webProxy As New System.Net.WebProxy
                    webProxy.Address = New Uri(Me.Proxy.Address)
                    If (Me.Proxy.Username Is Nothing = False) AndAlso (Not Me.Proxy.Username = String.Empty) Then
                        webProxy.Credentials = New System.Net.NetworkCredential(Me.Proxy.Username, Me.Proxy.Password)
                    End If
                    request.Proxy = webProxy
                End If
                If (Not _timeOut = 0) Then
                    request.Timeout = _timeOut
                End If
                If (Not _allowAutoRedirect) Then
                    request.AllowAutoRedirect = _allowAutoRedirect
                End If
                'set the method to "GET"
                request.Method = "GET"

                ' On a GET this only adds a Content-Type header. No body is ever written on this
                ' path.
                If (Not _contentType Is Nothing) AndAlso (Not _contentType.Length <= 0) Then
                    request.ContentType = _contentType
                End If

                If (Not _headers Is Nothing) Then
                    For Each header As String In _headers
                        request.Headers.Add(header)
                    Next
                End If

                Dim response As System.Net.HttpWebResponse
                ' No request stream is opened here, so GetResponse sends the GET directly.
                response = CType(request.GetResponse(), System.Net.HttpWebResponse)
                responseStream = response.GetResponseStream()
                If (Not responseStream Is Nothing) Then
                    Dim reader As New System.IO.StreamReader(responseStream, System.Text.Encoding.ASCII)
                    Dim text As String = reader.ReadToEnd()
                    response.Close()
                    Return text
                Else
                    Return String.Empty
                End If

            Catch ex As System.Exception
                Dim exception As ExceptionService = CommonService.BuildException(ex, "XmlService:Serialize")
                exceptions.Add(exception)
                Return String.Empty
            End Try

        End Function

        ''' <summary>
        ''' This is the GET counterpart of the credential Post, using the same credential rules.
        ''' </summary>
        Public Function [Get](ByVal url As String, ByVal username As String, ByVal password As String, ByVal domainname As String, ByVal exceptions As ExceptionCollection) As String

            If (CommonService.Evaluation AndAlso CommonService.HasExpired()) Then
                Throw New ApplicationException("The evaluation copy has expired.")
            End If
            Try
                Dim request As System.Net.HttpWebRequest = CType(System.Net.WebRequest.Create(url), System.Net.HttpWebRequest)
                request.Method = "GET"
                If (_proxy Is Nothing = False) Then
                    Dim webProxy As New System.Net.WebProxy
                    webProxy.Address = New Uri(Me.Proxy.Address)
                    If (Me.Proxy.Username Is Nothing = False) AndAlso (Not Me.Proxy.Username = String.Empty) Then
                        webProxy.Credentials = New System.Net.NetworkCredential(Me.Proxy.Username, Me.Proxy.Password)
                    End If
                    request.Proxy = webProxy
                End If
                If (Not _timeOut = 0) Then
                    request.Timeout = _timeOut
                End If
                If (Not _allowAutoRedirect) Then
                    request.AllowAutoRedirect = _allowAutoRedirect
                End If
                If (Not _headers Is Nothing) Then
                    For Each header As String In _headers
                        request.Headers.Add(header)
                    Next
                End If
                If (Not _contentType Is Nothing) AndAlso (Not _contentType.Length <= 0) Then
                    request.ContentType = _contentType
                End If

                ' The credentials are offered when the server issues an authentication challenge.
                ' A username of "" sends the request with no credentials at all.
                If (Not username Is Nothing) AndAlso (Not username = String.Empty) Then
                    If (Not domainname Is Nothing) AndAlso (Not domainname = String.Empty) Then
                        Dim credential As New System.Net.NetworkCredential(username, password, domainname)
                        request.Credentials = credential
                    Else
                        Dim credential As New System.Net.NetworkCredential(username, password)
                        request.Credentials = credential
                    End If
                End If
                ' These locals are declared inline here rather than up front. The handling that
                ' follows is identical to the other methods.
                Dim response As System.Net.HttpWebResponse = CType(request.GetResponse(), System.Net.HttpWebResponse)
                Dim responseStream As System.IO.Stream = response.GetResponseStream()
                If (Not responseStream Is Nothing) Then
                    Dim reader As New System.IO.StreamReader(responseStream, System.Text.Encoding.ASCII)
                    Dim text As String = reader.ReadToEnd()
                    response.Close()
                    Return text
                Else
                    Return String.Empty
                End If

            Catch ex As System.Exception
                Dim exception As ExceptionService = CommonService.BuildException(ex, "XmlService:Serialize")
                exceptions.Add(exception)
                Return String.Empty
            End Try
        End Function

        ''' <summary>
        ''' Every setting is taken from the command. The instance fields of HttpService play no part
        ''' here.
        ''' </summary>
        Public Function ExecuteHttpCommand(ByVal command As HttpCommand, ByVal exceptions As ExceptionCollection) As String

            ' No evaluation-expiry test precedes this Try, so every path through this method runs
            ' inside it.
            Try
                Dim request As System.Net.HttpWebRequest = CType(System.Net.WebRequest.Create(command.Url), System.Net.HttpWebRequest)
                ' Any Method value other than HttpMethod.Post produces a GET.
                If (command.Method = HttpMethod.Post) Then
                    request.Method = "POST"
                Else
                    request.Method = "GET"
                End If
                If (Not command.Proxy Is Nothing) Then
                    Dim webProxy As New System.Net.WebProxy
                    ' A command Proxy whose Address is Nothing makes New Uri throw here, and the
                    ' whole request ends in the Catch.
                    webProxy.Address = New Uri(command.Proxy.Address)
                    If (Not command.Proxy.Username Is Nothing) AndAlso (Not command.Proxy.Username = String.Empty) Then
                        webProxy.Credentials = New System.Net.NetworkCredential(command.Proxy.Username, command.Proxy.Password)
                    End If
                    request.Proxy = webProxy
                End If
                ' command.TimeOut is in milliseconds. A value of 0 leaves the HttpWebRequest
                ' default in place.
                If (Not command.TimeOut = 0) Then
                    request.Timeout = command.TimeOut
                End If
                If (Not command.AllowAutoRedirect) Then
                    request.AllowAutoRedirect = command.AllowAutoRedirect
                End If

                ' Unlike Post and Get, this merges the whole NameValueCollection, so both names
                ' and values are sent.
                If (Not command.Headers Is Nothing) AndAlso (command.Headers.Count <> 0) Then
                    request.Headers.Add(command.Headers)
                End If


                If (Not command.ContentType Is Nothing) AndAlso (Not command.ContentType.Length <= 0) Then
                    request.ContentType = command.ContentType
                End If

                ' For Username "svc" with Domainname Nothing, the two-argument credential below is
                ' used. An empty Username leaves Credentials unset.
                If (Not command.Username Is Nothing) AndAlso (Not command.Username = String.Empty) Then
                    If (Not command.Domainname Is Nothing) AndAlso (Not command.Domainname = String.Empty) Then
                        Dim credential As New System.Net.NetworkCredential(command.Username, command.Password, command.Domainname)
                        request.Credentials = credential
                    Else
                        Dim credential As New System.Net.NetworkCredential(command.Username, command.Password)
                        request.Credentials = credential
                    End If
                End If
                Dim requestStream As System.IO.Stream
                Dim responseStream As System.IO.Stream
                ' This applies to GET as well: any non-empty Content is written as a request body.
                If (Not command.Content Is Nothing) AndAlso (command.Content.Length > 0) Then
                    ' ContentLength takes the string's character count before the stream opens.
                    ' For "id=42" that count is 5.
                    request.ContentLength = command.Content.Length
                    requestStream = request.GetRequestStream()
                    Dim writer As New System.IO.StreamWriter(requestStream)
                    writer.Write(command.Content)
                    writer.Close()
                End If
                Dim response As System.Net.HttpWebResponse
                response = CType(request.GetResponse(), System.Net.HttpWebResponse)
                responseStream = response.GetResponseStream()
                If (Not responseStream Is Nothing) Then
                    Dim reader As New System.IO.StreamReader(responseStream, System.Text.Encoding.ASCII)
                    Dim text As String = reader.ReadToEnd()
                    response.Close()
                    Return text
                Else
                    Return String.Empty
                End If

            Catch ex As System.Exception
                Dim exception As ExceptionService = CommonService.BuildException(ex, "XmlService:Serialize")
                exceptions.Add(exception)
                Return String.Empty
            End Try

        End Function

        ''' <summary>
        ''' WebClient.UploadFile posts the file as multipart/form-data. The reply bytes are decoded
        ''' as ASCII.
        ''' </summary>
        Public Function UploadFile(ByVal filename As String, ByVal url As String, ByVal exceptions As ExceptionCollection) As String

            If (CommonService.Evaluation AndAlso CommonService.HasExpired()) Then
                Throw New ApplicationException("The evaluation copy has expired.")
            End If

            Try

                ' A new WebClient is created for each call, and none of this instance's fields are
                ' applied to it: no proxy, timeout, headers or content type.
                Dim webClient As New System.Net.WebClient
                ' A missing file or a failed request throws here, and the Catch records it.
                Dim responseByte As Byte() = webClient.UploadFile(url, "POST", filename)
                Dim ascii As New System.Text.ASCIIEncoding
                ' Each reply byte above 127 decodes to "?". A reply of bytes 72 and 105 gives
                ' "Hi".
                Return ascii.GetString(responseByte)

            Catch ex As System.Exception
                Dim exception As ExceptionService = CommonService.BuildException(ex, "XmlService:Serialize")
                exceptions.Add(exception)
                ' On failure this returns Nothing, not the empty string the other request methods
                ' return.
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' No evaluation-expiry test precedes this Try either.
        ''' </summary>
        Public Function CheckConnection(ByVal exceptions As ExceptionCollection) As Boolean

            Try

                ' This is passed by value to the native call, so it stays 0 afterwards.
                Dim state As Integer = 0
                ' Returns the WinINet answer directly. True means the system reports a connection.
                ' The state variable is never read back.
                Return InternetGetConnectedState(state, 0)

            Catch ex As System.Exception
                ' A failure to load wininet.dll or find its entry point lands here and returns
                ' False, the same answer as having no connection. Only the collected exception
                ' tells the two cases apart.
                Dim exception As ExceptionService = CommonService.BuildException(ex, "XmlService:Serialize")
                exceptions.Add(exception)
                Return False
            End Try

        End Function

#End Region

    End Class

End Namespace

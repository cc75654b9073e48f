' Sends HTTP GET and POST requests through HttpWebRequest and returns the response body as text.
' Each Post and Get builds a fresh request and applies the proxy, timeout, redirect, content-type
' and header settings held in the instance fields. It then adds credentials and a body where given
' and reads the whole reply. ExecuteHttpCommand follows the same sequence but takes every setting
' from an HttpCommand, so one manager can serve requests with different settings. UploadFile and
' CheckConnection use WebClient and a Windows API instead.
Imports System.Net
Imports System.IO
Imports System.Text
Imports System.Data
Imports System.Xml.Serialization
Imports System.Web.Mail
Imports Microsoft.VisualBasic
Imports System.Web.Services.Protocols
Imports System.Collections.Specialized



Public Class HttpManager
	Inherits MarshalByRefObject


#Region "Declaration"
	''' <summary>
	''' These per-instance settings are applied to every Post and Get. The properties below are
	''' Private, so from outside the class only the constructors can set them.
	''' </summary>
	Private _contentType As String
	Private _proxy As Proxy
	Private _headers As NameValueCollection
	Private _timeOut As Integer
	Private _allowAutoRedirect As Boolean

#End Region

#Region "Constructor"
	Public Sub New()
		' Assigning Nothing gives 0, which the request methods treat as "no timeout given" and
		' skip.
		_timeOut = Nothing
		_allowAutoRedirect = True
		_proxy = Nothing
	End Sub

	''' <summary>
	''' This overload sets neither the timeout nor the redirect flag, so _allowAutoRedirect keeps
	''' its default False and every request from such an instance has AllowAutoRedirect turned off.
	''' </summary>
	Public Sub New(ByVal ContentType As String, ByVal Headers As NameValueCollection)
		_contentType = ContentType
		_headers = Headers
	End Sub

#End Region


#Region "Property"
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

	Private Property Headers() As NameValueCollection
		Get
			Return _headers
		End Get
		Set(ByVal Value As NameValueCollection)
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

#Region "Methods"
	''' <summary>
	''' Every failure is rethrown to the caller, including an HTTP error status, which GetResponse
	''' raises as a WebException.
	''' </summary>
	Public Function Post(ByVal url As String, ByVal content As String) As String
		Try
			Dim request As HttpWebRequest
			Dim response As HttpWebResponse
			Dim requestStream As Stream
			Dim responseStream As Stream

			request = HttpWebRequest.Create(url)
			request.Method = "POST"


			' A new WebProxy is built per request, and New Uri throws if Address is empty or not
			' an absolute URI. Proxy credentials are attached only for a non-empty user name.
			If Not _proxy Is Nothing Then
				Dim proxy As New WebProxy
				proxy.Address = New Uri(Me.Proxy.Address)
				If Not Me.Proxy.Username Is Nothing AndAlso Me.Proxy.Username <> String.Empty Then
					proxy.Credentials = New NetworkCredential(Me.Proxy.Username, Me.Proxy.Password)
				End If
				request.Proxy = proxy
			End If

			If Not _timeOut = Nothing Then
				request.Timeout = _timeOut
			End If
			' Only False is copied, because HttpWebRequest follows redirects by default.
			If _allowAutoRedirect = False Then
				request.AllowAutoRedirect = _allowAutoRedirect
			End If


			If Not _contentType Is Nothing Then
				If _contentType.Length > 0 Then
					request.ContentType = _contentType
				End If
			End If

			' WebHeaderCollection.Add throws for restricted headers such as Content-Type or
			' Content-Length, so those must come through the request properties instead.
			If Not _headers Is Nothing Then
				Dim head As String
				' Enumerating a NameValueCollection yields its keys; each is sent with its value.
				For Each head In _headers
					request.Headers.Add(head, _headers(head))
				Next
			End If

			If Not content Is Nothing Then
				If content.Length > 0 Then
					' ContentLength must be set before GetRequestStream and must equal the bytes
					' written. StreamWriter over a stream writes UTF-8 without a byte order mark,
					' so the UTF-8 byte count matches; for example, "é" counts as 2 bytes, not 1.
					request.ContentLength = Encoding.UTF8.GetByteCount(content)
					requestStream = request.GetRequestStream
					Dim sw As New StreamWriter(requestStream)
					sw.Write(content)
					' Closing the writer closes the request stream, which must happen before
					' GetResponse sends the request.
					sw.Close()
				End If
			End If

			response = request.GetResponse
			responseStream = response.GetResponseStream

			If Not responseStream Is Nothing Then
				' The reply is decoded as ASCII whatever its declared charset, so bytes above 127
				' come back as '?'.
				Dim sr As New StreamReader(responseStream, System.Text.Encoding.ASCII)
				Dim text As String = sr.ReadToEnd
				response.Close()
				Return text
			Else
				Return String.Empty
			End If

		Catch ex As Exception
			Throw ex
		End Try

	End Function

	''' <summary>
	''' Behaves like the two-argument Post and also sends server credentials.
	''' </summary>
	Public Function Post(ByVal url As String, ByVal content As String, ByVal username As String, ByVal password As String, ByVal domainname As String) As String
		Try
			Dim request As HttpWebRequest
			Dim response As HttpWebResponse
			Dim requestStream As Stream
			Dim responseStream As Stream

			request = HttpWebRequest.Create(url)
			request.Method = "POST"

			If Not _proxy Is Nothing Then
				Dim proxy As New WebProxy
				proxy.Address = New Uri(Me.Proxy.Address)
				If Not Me.Proxy.Username Is Nothing AndAlso Me.Proxy.Username <> String.Empty Then
					proxy.Credentials = New NetworkCredential(Me.Proxy.Username, Me.Proxy.Password)
				End If
				request.Proxy = proxy
			End If

			If Not _timeOut = Nothing Then
				request.Timeout = _timeOut
			End If

			If _allowAutoRedirect = False Then
				request.AllowAutoRedirect = _allowAutoRedirect
			End If
			If Not _headers Is Nothing Then
				Dim head As String
				For Each head In _headers
					request.Headers.Add(head, _headers(head))
				Next
			End If
			If Not _contentType Is Nothing Then
				If _contentType.Length > 0 Then
					request.ContentType = _contentType
				End If
			End If

			' Credentials are set only for a non-empty user name, and the domain is included only
			' when it is non-empty. For example, user "u" with domain "" becomes
			' NetworkCredential("u", password).
			If Not username Is Nothing AndAlso username <> String.Empty Then
				If Not domainname Is Nothing AndAlso domainname <> String.Empty Then
					Dim cred As New NetworkCredential(username, password, domainname)
					request.Credentials = cred
				Else
					Dim cred As New NetworkCredential(username, password)
					request.Credentials = cred
				End If
			End If

			If Not content Is Nothing Then
				If content.Length > 0 Then
					request.ContentLength = Encoding.UTF8.GetByteCount(content)
					requestStream = request.GetRequestStream
					Dim sw As New StreamWriter(requestStream)
					sw.Write(content)
					sw.Close()
				End If
			End If

			response = request.GetResponse
			responseStream = response.GetResponseStream

			If Not responseStream Is Nothing Then
				Dim sr As New StreamReader(responseStream, System.Text.Encoding.ASCII)
				Dim text As String = sr.ReadToEnd
				response.Close()
				Return text
			Else
				Return String.Empty
			End If
		Catch ex As Exception
			Throw ex
		End Try

	End Function

	''' <summary>
	''' No body is written, but a ContentType, if set, is still copied onto the GET request.
	''' </summary>
	Public Function [Get](ByVal url As String) As String
		Try
			Dim request As HttpWebRequest
			Dim response As HttpWebResponse
			Dim responseStream As Stream

			request = HttpWebRequest.Create(url)

			If Not _proxy Is Nothing Then
				Dim proxy As New WebProxy
				proxy.Address = New Uri(Me.Proxy.Address)
				If Not Me.Proxy.Username Is Nothing AndAlso Me.Proxy.Username <> String.Empty Then
					proxy.Credentials = New NetworkCredential(Me.Proxy.Username, Me.Proxy.Password)
				End If
				request.Proxy = proxy
			End If

			If Not _timeOut = Nothing Then
				request.Timeout = _timeOut
			End If
			If _allowAutoRedirect = False Then
				request.AllowAutoRedirect = _allowAutoRedirect
			End If
			request.Method = "GET"
			If Not _contentType Is Nothing Then
				If _contentType.Length > 0 Then
					request.ContentType = _contentType
				End If
			End If
			If Not _headers Is Nothing Then
				Dim head As String
				For Each head In _headers
					request.Headers.Add(head, _headers(head))
				Next
			End If

			response = request.GetResponse
			responseStream = response.GetResponseStream

			If Not responseStream Is Nothing Then
				Dim sr As New StreamReader(responseStream, System.Text.Encoding.ASCII)
				Dim text As String = sr.ReadToEnd
				response.Close()
				Return text
			Else
				Return String.Empty
			End If
		Catch ex As Exception
			Throw ex
		End Try

	End Function

	''' <summary>
	''' Mirrors the credentialed Post but sends GET with no body.
	''' </summary>
	Public Function [Get](ByVal url As String, ByVal username As String, ByVal password As String, ByVal domainname As String) As String
		Try
			Dim request As HttpWebRequest
			Dim response As HttpWebResponse
			Dim responseStream As Stream

			request = HttpWebRequest.Create(url)
			request.Method = "GET"

			If Not _proxy Is Nothing Then
				Dim proxy As New WebProxy
				proxy.Address = New Uri(Me.Proxy.Address)
				If Not Me.Proxy.Username Is Nothing AndAlso Me.Proxy.Username <> String.Empty Then
					proxy.Credentials = New NetworkCredential(Me.Proxy.Username, Me.Proxy.Password)
				End If
				request.Proxy = proxy
			End If

			If Not _timeOut = Nothing Then
				request.Timeout = _timeOut
			End If

			If _allowAutoRedirect = False Then
				request.AllowAutoRedirect = _allowAutoRedirect
			End If

			If Not _headers Is Nothing Then
				Dim head As String
				For Each head In _headers
					request.Headers.Add(head, _headers(head))
				Next
			End If
			If Not _contentType Is Nothing Then
				If _contentType.Length > 0 Then
					request.ContentType = _contentType
				End If
			End If

			If Not username Is Nothing AndAlso username <> String.Empty Then
				If Not domainname Is Nothing AndAlso domainname <> String.Empty Then
					Dim cred As New NetworkCredential(username, password, domainname)
					request.Credentials = cred
				Else
					Dim cred As New NetworkCredential(username, password)
					request.Credentials = cred
				End If
			End If


			response = request.GetResponse
			responseStream = response.GetResponseStream

			If Not responseStream Is Nothing Then
				Dim sr As New StreamReader(responseStream, System.Text.Encoding.ASCII)
				Dim text As String = sr.ReadToEnd
				response.Close()
				Return text
			Else
				Return String.Empty
			End If
		Catch ex As Exception
			Throw ex
		End Try

	End Function
	''' <summary>
	''' Unlike Post and Get, this reads every setting from the command and none from this instance's
	''' fields.
	''' </summary>
	Public Function ExecuteHttpCommand(ByVal command As HttpCommand) As String

		Try
			Dim request As HttpWebRequest
			Dim response As HttpWebResponse
			Dim requestStream As Stream
			Dim responseStream As Stream

			request = HttpWebRequest.Create(command.Url)
			' Any Method value other than Post, including the enum's default, sends GET.
			If command.Method = EnumerationManager.HttpMethod.Post Then
				request.Method = "POST"
			Else
				request.Method = "GET"
			End If

			If Not command.Proxy Is Nothing Then
				Dim proxy As New WebProxy
				proxy.Address = New Uri(command.Proxy.Address)
				If Not command.Proxy.Username Is Nothing AndAlso command.Proxy.Username <> String.Empty Then
					proxy.Credentials = New NetworkCredential(command.Proxy.Username, command.Proxy.Password)
				End If
				request.Proxy = proxy
			End If

			If Not command.TimeOut = Nothing Then
				request.Timeout = command.TimeOut
			End If
			If command.AllowAutoRedirect = False Then
				request.AllowAutoRedirect = command.AllowAutoRedirect
			End If

			If Not command.Headers Is Nothing AndAlso command.Headers.Count > 0 Then
				' Copies every name/value pair of the command's collection, as Post and Get do.
				request.Headers.Add(command.Headers)
			End If
			If Not command.ContentType Is Nothing Then
				If command.ContentType.Length > 0 Then
					request.ContentType = command.ContentType
				End If
			End If

			If Not command.Username Is Nothing AndAlso command.Username <> String.Empty Then
				If Not command.Domainname Is Nothing AndAlso command.Domainname <> String.Empty Then
					Dim cred As New NetworkCredential(command.Username, command.Password, command.Domainname)
					request.Credentials = cred
				Else
					Dim cred As New NetworkCredential(command.Username, command.Password)
					request.Credentials = cred
				End If
			End If


			If Not command.Content Is Nothing Then
				If command.Content.Length > 0 Then
					' The body is encoded as ASCII here, unlike the UTF-8 used by Post, so each
					' character outside ASCII is sent as '?'. Because the bytes are written
					' directly, ContentLength equals data.Length exactly.
					Dim data() As Byte = Encoding.ASCII.GetBytes(command.Content)
					request.ContentLength = data.Length
					requestStream = request.GetRequestStream()
					requestStream.Write(data, 0, data.Length)
					requestStream.Close()
				End If
			End If

			response = request.GetResponse
			responseStream = response.GetResponseStream

			If Not responseStream Is Nothing Then
				Dim sr As New StreamReader(responseStream, System.Text.Encoding.ASCII)
				Dim text As String = sr.ReadToEnd
				response.Close()
				Return text
			Else
				Return String.Empty
			End If

		Catch ex As SoapException
			Throw ex

		Catch ex As Exception
			Throw ex
		End Try
	End Function
	''' <summary>
	''' WebClient.UploadFile sends the file as a multipart/form-data POST, and the reply bytes are
	''' decoded as ASCII. This instance's proxy, header and timeout settings are not used.
	''' </summary>
	Public Function UploadFile(ByVal filename As String, ByVal url As String) As String
		Try
			Dim webClient As WebClient = New WebClient()
			Dim responseBytes() As Byte = webClient.UploadFile(url, "POST", filename)
			Return Encoding.ASCII.GetString(responseBytes)
		Catch ex As Exception
			Throw ex
		End Try
	End Function

	''' <summary>
	''' Returns the Boolean reported by the Windows InternetGetConnectedState call, and no HTTP
	''' request is sent.
	''' </summary>
	Public Function CheckConnection() As Boolean
		Try
			Dim iConnDesc As Integer
			Return InternetGetConnectedState(iConnDesc, 0)
		Catch ex As Exception
			Throw ex
		End Try

	End Function

	''' <summary>
	''' Windows-only: where wininet.dll cannot be loaded the call throws DllNotFoundException, which
	''' CheckConnection rethrows.
	''' </summary>
	Private Declare Function InternetGetConnectedState Lib "wininet.dll" (ByVal lpdwFlags As Integer, ByVal res As Integer) As Boolean

#End Region
End Class

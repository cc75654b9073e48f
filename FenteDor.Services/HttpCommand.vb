' Carries every setting for one HTTP request so HttpManager.ExecuteHttpCommand can build it
' without using the manager's own fields. It has no behaviour beyond storing properties. Its
' defaults mean "keep the HttpWebRequest default": a TimeOut of 0 is skipped, AllowAutoRedirect
' True is not copied, and Nothing or empty strings are ignored.
Imports Microsoft.VisualBasic
Imports System.Collections.Specialized

<Serializable()> _
Public Class HttpCommand
	Inherits MarshalByRefObject


	''' <summary>
	''' Url must be set before execution, because HttpWebRequest.Create throws on Nothing.
	''' </summary>
	Private _url As String = Nothing
	Private _content As String
	Private _username As String
	Private _password As String
	Private _domainename As String
	Private _contentType As String
	''' <summary>
	''' Holds the enum's zero value unless set, and ExecuteHttpCommand sends GET for any value other
	''' than Post.
	''' </summary>
	Private _method As EnumerationManager.HttpMethod
	''' <summary>
	''' Nothing means a direct connection. When set, its Address must parse as an absolute URI.
	''' </summary>
	Private _proxy As Proxy = Nothing
	Private _headers As NameValueCollection
	Private _timeOut As Integer = Nothing
	Private _allowAutoRedirect As Boolean = True

	Public Sub New()
		_content = Nothing
		_contentType = Nothing
		_username = Nothing
		_password = Nothing
		' Starts as an empty collection so callers can Add headers directly. ExecuteHttpCommand
		' skips it when it is empty or Nothing.
		_headers = New NameValueCollection
		_timeOut = Nothing
	End Sub

	Public Property Url() As String
		Get
			Return _url
		End Get
		Set(ByVal Value As String)
			_url = Value
		End Set
	End Property
	Public Property ContentType() As String
		Get
			Return _contentType
		End Get
		Set(ByVal Value As String)
			_contentType = Value
		End Set
	End Property
	Public Property Content() As String
		Get
			Return _content
		End Get
		Set(ByVal Value As String)
			_content = Value
		End Set
	End Property
	Public Property Username() As String
		Get
			Return _username
		End Get
		Set(ByVal Value As String)
			_username = Value
		End Set
	End Property

	Public Property Password() As String
		Get
			Return _password
		End Get
		Set(ByVal Value As String)
			_password = Value
		End Set
	End Property

	Public Property Domainname() As String
		Get
			Return _domainename
		End Get
		Set(ByVal Value As String)
			_domainename = Value
		End Set
	End Property

	Public Property Method() As EnumerationManager.HttpMethod
		Get
			Return _method
		End Get
		Set(ByVal Value As EnumerationManager.HttpMethod)
			_method = Value
		End Set
	End Property
	Public Property TimeOut() As Integer
		Get
			Return _timeOut
		End Get
		Set(ByVal Value As Integer)
			_timeOut = Value
		End Set
	End Property

	Public Property AllowAutoRedirect() As Boolean
		Get
			Return _allowAutoRedirect
		End Get
		Set(ByVal Value As Boolean)
			_allowAutoRedirect = Value
		End Set
	End Property

	Public Property Headers() As NameValueCollection
		Get
			Return _headers
		End Get
		Set(ByVal Value As NameValueCollection)
			_headers = Value
		End Set
	End Property
	Public Property Proxy() As Proxy
		Get
			Return _proxy
		End Get
		Set(ByVal Value As Proxy)
			_proxy = Value
		End Set
	End Property
End Class

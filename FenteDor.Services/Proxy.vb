' Stores a proxy address with optional credentials for HttpManager and HttpCommand requests.
Imports Microsoft.VisualBasic

<Serializable()> _
Public Class Proxy
	Inherits MarshalByRefObject

	Private _address As String
	Private _username As String
	Private _password As String

	''' <summary>
	''' Defaults to empty strings. HttpManager skips proxy credentials for an empty user name, but
	''' New Uri throws on an empty address.
	''' </summary>
	Sub New()
		_username = String.Empty
		_password = String.Empty
		_address = String.Empty
	End Sub

	Sub New(ByVal address As String, ByVal username As String, ByVal password As String)
		_username = username
		_password = password
		_address = address
	End Sub

	Public Property Address() As String
		Get
			Return _address
		End Get
		Set(ByVal Value As String)
			_address = Value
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

End Class

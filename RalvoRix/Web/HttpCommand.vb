' Holds the settings for one HTTP request: target URL, method, body and content type, credentials
' with a domain, timeout, redirect behaviour, extra headers and an optional proxy. The class has
' no logic of its own; its properties read and write private fields directly. It inherits
' MarshalByRefObject and is marked Serializable, so instances can cross remoting boundaries.
Option Explicit On
Option Strict On

Imports RalvoRix.Enum.EnumerationService

Namespace Web
    <Serializable()> Public Class HttpCommand
        Inherits MarshalByRefObject

#Region "public property"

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

        ''' <summary>
        ''' Reads and writes _domainename, which starts as Nothing like the username and password.
        ''' </summary>
        Public Property Domainname() As String
            Get
                Return _domainename
            End Get
            Set(ByVal Value As String)
                _domainename = Value
            End Set
        End Property
        Public Property Method() As HttpMethod
            Get
                Return _method
            End Get
            Set(ByVal Value As HttpMethod)
                _method = Value
            End Set
        End Property

        ''' <summary>
        ''' Starts at 0; nothing in this class interprets the value or limits its range.
        ''' </summary>
        Public Property TimeOut() As Integer
            Get
                Return _timeOut
            End Get
            Set(ByVal Value As Integer)
                _timeOut = Value
            End Set
        End Property
        ''' <summary>
        ''' Starts as True, so redirects are followed unless a caller turns them off.
        ''' </summary>
        Public Property AllowAutoRedirect() As Boolean
            Get
                Return _allowAutoRedirect
            End Get
            Set(ByVal Value As Boolean)
                _allowAutoRedirect = Value
            End Set
        End Property

        ''' <summary>
        ''' Starts as an empty collection, so callers can add headers without creating one first.
        ''' The setter accepts Nothing.
        ''' </summary>
        Public Property Headers() As System.Collections.Specialized.NameValueCollection
            Get
                Return _headers
            End Get
            Set(ByVal Value As System.Collections.Specialized.NameValueCollection)
                _headers = Value
            End Set
        End Property

        ''' <summary>
        ''' Nothing by default, meaning no proxy has been chosen.
        ''' </summary>
        Public Property Proxy() As Proxy
            Get
                Return _proxy
            End Get
            Set(ByVal Value As Proxy)
                _proxy = Value
            End Set
        End Property

#End Region

#Region "private attribute"
        Private _url As String = Nothing
        Private _content As String
        Private _contentType As String
        Private _username, _password, _domainename As String
        ''' <summary>
        ''' Has no initializer, so it starts at the HttpMethod enum's zero value.
        ''' </summary>
        Private _method As HttpMethod
        Private _timeOut As Integer = 0
        Private _allowAutoRedirect As Boolean = True
        Private _proxy As Proxy = Nothing
        Private _headers As New System.Collections.Specialized.NameValueCollection()
#End Region

    End Class

End Namespace

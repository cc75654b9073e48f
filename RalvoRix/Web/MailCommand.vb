' Carries everything EmailService.ExecuteMailCommand needs for one message: recipient, Cc and Bcc
' lists, attachment paths, extra headers, sender, subject, body, encoding, priority and an
' optional SMTP host. The constructor and field initializers give it defaults, so a caller only
' needs to fill in recipients and content. The class holds data only; all the sending logic lives
' in EmailService.
Option Explicit On
Option Strict On

Imports RalvoRix.Enum.EnumerationService

Namespace Web
    <Serializable()> Public Class MailCommand
        Inherits MarshalByRefObject

#Region "Attributes"

        ''' <summary>
        ''' The lists are created up front, so callers can Add to them at once. A setter may replace
        ''' one with Nothing: ExecuteMailCommand then skips Cc, Bcc, Attachements and Headers, but a
        ''' Nothing To ends in a False result.
        ''' </summary>
        Private _to As New System.Collections.Specialized.StringCollection
        Private _cc As New System.Collections.Specialized.StringCollection
        Private _bcc As New System.Collections.Specialized.StringCollection
        Private _attachements As New System.Collections.Specialized.StringCollection
        ''' <summary>
        ''' Keys and values are passed to MailMessage.Headers as they are, in Hashtable enumeration
        ''' order.
        ''' </summary>
        Private _headers As New System.Collections.Hashtable
        Private _from As String
        Private _body As String
        Private _subject, _host As String
        Private _format As EmailFormat = EmailFormat.Text
        ''' <summary>
        ''' ASCII is the default here, and it is also what ExecuteMailCommand uses for any
        ''' unrecognised encoding.
        ''' </summary>
        Private _encoding As EmaiEncoding = EmaiEncoding.ASCII
        Private _priority As EmailPriority
#End Region

#Region "Properties"

#Region "Read/Write Properties"
        ''' <summary>
        ''' Set to Normal in the constructor, because the field has no initializer.
        ''' </summary>
        Public Property Priority() As EmailPriority
            Get
                Return _priority
            End Get
            Set(ByVal Value As EmailPriority)
                _priority = Value
            End Set
        End Property
        Public Property [BodyFormat]() As EmailFormat
            Get
                Return _format
            End Get
            Set(ByVal Value As EmailFormat)
                _format = Value
            End Set
        End Property
        Public Property [BodyEncoding]() As EmaiEncoding
            Get
                Return _encoding
            End Get
            Set(ByVal Value As EmaiEncoding)
                _encoding = Value
            End Set
        End Property
        Public Property Headers() As System.Collections.Hashtable
            Get
                Return _headers
            End Get
            Set(ByVal Value As System.Collections.Hashtable)
                _headers = Value
            End Set
        End Property

        Public Property [To]() As System.Collections.Specialized.StringCollection
            Get
                Return _to
            End Get
            Set(ByVal Value As System.Collections.Specialized.StringCollection)
                _to = Value
            End Set
        End Property

        Public Property [Cc]() As System.Collections.Specialized.StringCollection
            Get
                Return _cc
            End Get
            Set(ByVal Value As System.Collections.Specialized.StringCollection)
                _cc = Value
            End Set
        End Property

        Public Property [Bcc]() As System.Collections.Specialized.StringCollection
            Get
                Return _bcc
            End Get
            Set(ByVal Value As System.Collections.Specialized.StringCollection)
                _bcc = Value
            End Set
        End Property

        Public Property [Attachements]() As System.Collections.Specialized.StringCollection
            Get
                Return _attachements
            End Get
            Set(ByVal Value As System.Collections.Specialized.StringCollection)
                _attachements = Value
            End Set
        End Property

        Public Property [Body]() As String
            Get
                Return _body
            End Get
            Set(ByVal Value As String)
                _body = Value
            End Set
        End Property

        Public Property [Subject]() As String
            Get
                Return _subject
            End Get
            Set(ByVal Value As String)
                _subject = Value
            End Set
        End Property

#End Region

#Region "Sender Properties"

        Public Property [From]() As String
            Get
                Return _from
            End Get
            Set(ByVal Value As String)
                _from = Value
            End Set
        End Property

        ''' <summary>
        ''' When Nothing or empty, the send uses whatever static SmtpServer an earlier call left in
        ''' place.
        ''' </summary>
        Public Property [Host]() As String
            Get
                Return _host
            End Get
            Set(ByVal Value As String)
                _host = Value
            End Set
        End Property

#End Region

#End Region

#Region "Ctor"
        ''' <summary>
        ''' Sender, subject and body start as Nothing and priority as Normal. Format and encoding
        ''' take their field initializer values.
        ''' </summary>
        Public Sub New()
            _from = Nothing
            _subject = Nothing
            _body = Nothing
            _priority = EmailPriority.Normal
        End Sub
#End Region

    End Class

End Namespace

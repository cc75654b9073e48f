' Holds the recipients, attachments, headers, content and delivery options of one e-mail message
' as plain properties, with no sending logic of its own. Every collection is created when the
' object is constructed, so callers can add entries without creating it first.
Imports System.Web.Mail
Imports Microsoft.VisualBasic
Imports System.Collections.Specialized

<Serializable()> _
Public Class MailCommand
	Inherits MarshalByRefObject


	''' <summary>
	''' Each list starts empty. If a setter replaces one with Nothing, a later Add on the getter's
	''' result throws NullReferenceException.
	''' </summary>
	Private _to As New StringCollection
	Private _cc As New StringCollection
	Private _bcc As New StringCollection
	Private _attachements As New StringCollection
	''' <summary>
	''' Hashtable keys are unique, so calling Add twice with one header name throws, while assigning
	''' through the indexer replaces the value.
	''' </summary>
	Private _headers As New Hashtable
	Private _from As String
	Private _body As String
	Private _subject As String
	Private _host As String
	''' <summary>
	''' Text format and ASCII encoding stay the defaults until a caller changes them.
	''' </summary>
	Private _format As EnumerationManager.EmailFormat = EnumerationManager.EmailFormat.Text
	Private _encoding As EnumerationManager.EmaiEncoding = EnumerationManager.EmaiEncoding.ASCII
	Private _priority As EnumerationManager.EmailPriority


	Public Property Priority() As EnumerationManager.EmailPriority
		Get
			Return _priority
		End Get
		Set(ByVal Value As EnumerationManager.EmailPriority)
			_priority = Value
		End Set
	End Property


	Public Property BodyFormat() As EnumerationManager.EmailFormat
		Get
			Return _format
		End Get
		Set(ByVal Value As EnumerationManager.EmailFormat)
			_format = Value
		End Set
	End Property
	Public Property BodyEncoding() As EnumerationManager.EmaiEncoding
		Get
			Return _encoding
		End Get
		Set(ByVal Value As EnumerationManager.EmaiEncoding)
			_encoding = Value
		End Set
	End Property
	Public Property Headers() As Hashtable
		Get
			Return _headers
		End Get
		Set(ByVal Value As Hashtable)
			_headers = Value
		End Set
	End Property

	Public Property [To]() As StringCollection
		Get
			Return _to
		End Get
		Set(ByVal Value As StringCollection)
			_to = Value
		End Set
	End Property

	Public Property Cc() As StringCollection
		Get
			Return _cc
		End Get
		Set(ByVal Value As StringCollection)
			_cc = Value
		End Set
	End Property

	Public Property Bcc() As StringCollection
		Get
			Return _bcc
		End Get
		Set(ByVal Value As StringCollection)
			_bcc = Value
		End Set
	End Property

	Public Property Attachements() As StringCollection
		Get
			Return _attachements
		End Get
		Set(ByVal Value As StringCollection)
			_attachements = Value
		End Set
	End Property
	Public Property Body() As String
		Get
			Return _body
		End Get
		Set(ByVal Value As String)
			_body = Value
		End Set
	End Property
	Public Property Subject() As String
		Get
			Return _subject
		End Get
		Set(ByVal Value As String)
			_subject = Value
		End Set
	End Property

	Public Property From() As String
		Get
			Return _from
		End Get
		Set(ByVal Value As String)
			_from = Value
		End Set
	End Property
	Public Property Host() As String
		Get
			Return _host
		End Get
		Set(ByVal Value As String)
			_host = Value
		End Set
	End Property

	Public Sub New()
		_from = Nothing
		_subject = Nothing
		_body = Nothing
		' Priority has no field initializer, so the constructor sets Normal; without this line it
		' would hold the enum's zero value.
		_priority = EnumerationManager.EmailPriority.Normal
	End Sub
End Class

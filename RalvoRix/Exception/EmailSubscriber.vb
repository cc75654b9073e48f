Imports System.Collections.Specialized

Namespace Exception
    ''' <summary>
    ''' An Email subscriber defines what components are going to receive
    ''' notice about the error information. It also represents the
    ''' data of from, to, host and sender of the email object.
    ''' </summary>
    <Serializable()> Public Class EmailSubscriber
		Inherits ExceptionSubscriber

		''' <summary>
		''' Settings copied into EmailPublisher. An empty or Nothing Host makes the publisher use
		''' the send overload that takes no host.
		''' </summary>
		Private _from As String
		Private _to As String
		Private _host As String
		Private _subject As String

        Public Sub New()
            ' Created here so a new subscriber never starts with a Nothing AdditionalInfo.
            AdditionalInfo = New NameValueCollection()
        End Sub

        ''' <summary>
        ''' The email subject
        ''' </summary>
		Public Property Subject() As String
			Get
				Return _subject
			End Get
            Set(ByVal value As String)
                _subject = value
            End Set
        End Property

		Public Property [To]() As String
			Get
				Return _to
			End Get
            Set(ByVal value As String)
                _to = value
            End Set
        End Property

		Public Property [From]() As String
			Get
				Return _from
			End Get
            Set(ByVal value As String)
                _from = value
            End Set
        End Property

		Public Property Host() As String
			Get
				Return _host
			End Get
            Set(ByVal value As String)
                _host = value
            End Set
        End Property
	End Class
End Namespace

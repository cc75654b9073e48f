
''' <summary>
''' Serializable ExceptionSubscriber carrying four mail settings (sender, recipient, host and
''' subject) as plain read-write properties over private fields, the same four values
''' EmailPublisher's constructor accepts. None of them is validated or defaulted. The constructor
''' sets the inherited AdditionalInfo to a new empty collection, so each instance starts with its
''' own.
''' </summary>
<Serializable()> _
Public Class EmailSubscriber
    Inherits ExceptionSubscriber


#Region " Fields "

    Private _from As String
    Private _to As String
    Private _host As String
    Private _subject As String


#End Region

#Region " Constructor "

    Public Sub New()
        MyBase.New()

        AdditionalInfo = New System.Collections.Specialized.NameValueCollection
    End Sub

#End Region

#Region " Properties "

    Public Property Subject() As String
        Get
            Return _subject
        End Get

        Set(ByVal Value As String)
            _subject = Value
        End Set
    End Property

    Public Property [To]() As String
        Get
            Return _to
        End Get

        Set(ByVal Value As String)
            _to = Value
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

#End Region

End Class

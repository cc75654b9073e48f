''' <summary>
''' Serializable ExceptionSubscriber holding one read-write setting, the application name. Its
''' constructor sets the inherited AdditionalInfo to a new empty collection for each instance.
''' </summary>
<Serializable()> _
Public Class EventLogSubscriber
    Inherits ExceptionSubscriber


#Region " Fields "

    Private _applicationName As String


#End Region

#Region " Constructor "

    Public Sub New()
        MyBase.New()

        AdditionalInfo = New System.Collections.Specialized.NameValueCollection
    End Sub

#End Region

#Region " Properties "

    Public Property ApplicationName() As String
        Get
            Return _applicationName
        End Get

        Set(ByVal Value As String)
            _applicationName = Value
        End Set
    End Property

#End Region

End Class

Namespace Exception

    ''' <summary>
    ''' The WindowsLogSubscriber defines how a exception will be logged
    ''' to a Windows Event Log.
    ''' </summary>
    <Serializable()> _
    Public Class WindowsLogSubscriber
        Inherits ExceptionSubscriber

        Private _applicationName As String

        ''' <summary>
        ''' Starts with an empty AdditionalInfo, as XmlSubscriber does. ExceptionPublisher passes
        ''' ApplicationName as both LogPublisher arguments.
        ''' </summary>
        Public Sub New()
            Me.AdditionalInfo = New Collections.Specialized.NameValueCollection
        End Sub

        Public Property ApplicationName() As String
            Get
                Return _applicationName
            End Get
            Set(ByVal Value As String)
                _applicationName = Value
            End Set
        End Property

    End Class

End Namespace

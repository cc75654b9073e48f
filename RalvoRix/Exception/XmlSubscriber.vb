Namespace Exception

    ''' <summary>
    ''' The XmlSubscriber defines how a exception will be logged
    ''' to an Xml file
    ''' </summary>
    <Serializable()> _
    Public Class XmlSubscriber
        Inherits ExceptionSubscriber

        Dim _xmlFile As String

        ''' <summary>
        ''' Starts with an empty AdditionalInfo, so publishers can read its Count without a Nothing
        ''' check until a caller replaces it.
        ''' </summary>
        Public Sub New()
            Me.AdditionalInfo = New Collections.Specialized.NameValueCollection
        End Sub

        Public Property XmlFile() As String
            Get
                Return _xmlFile
            End Get
            Set(ByVal Value As String)
                _xmlFile = Value
            End Set
        End Property

    End Class

End Namespace

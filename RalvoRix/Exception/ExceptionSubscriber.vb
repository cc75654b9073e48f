' Base for subscriber settings, holding a name-value collection of extra information that
' ExceptionPublisher passes to each publisher with the exception.
Imports System.Collections.Specialized

Namespace Exception

    <Serializable()> _
    Public MustInherit Class ExceptionSubscriber

        Dim _additionalInfo As NameValueCollection

        Public Property AdditionalInfo() As NameValueCollection
            Get
                Return _additionalInfo
            End Get
            Set(ByVal Value As NameValueCollection)
                _additionalInfo = value
            End Set
        End Property

    End Class

End Namespace

''' <summary>
''' Holds the log database settings (FenteDor/ExceptionLog DatabaseLog) for one subscriber.
''' </summary>
<Serializable()> _
Public Class DatabaseSubscriber
    Inherits ExceptionSubscriber

    Public Property ConnectionString As String
    Public Property LogTable As String
    Public Property Provider As EnumerationManager.ProviderType

End Class

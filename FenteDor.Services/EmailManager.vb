''' <summary>
''' Sends a plain mail through RalvoRix.Web.EmailService; a failed send is thrown to the caller.
''' </summary>
Public Class EmailManager

    Public Sub Send(ByVal from As String, ByVal [to] As String, ByVal subject As String, ByVal body As String)
        Dim exceptions As New RalvoRix.Exception.ExceptionCollection
        If Not New RalvoRix.Web.EmailService().Send(from, [to], subject, body, exceptions) Then UtilityManager.ThrowLast(exceptions)
    End Sub

    Public Sub Send(ByVal from As String, ByVal [to] As String, ByVal subject As String, ByVal body As String, ByVal host As String)
        Dim exceptions As New RalvoRix.Exception.ExceptionCollection
        If Not New RalvoRix.Web.EmailService().Send(from, [to], subject, body, host, exceptions) Then UtilityManager.ThrowLast(exceptions)
    End Sub

End Class

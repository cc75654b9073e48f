Imports RalvoRix.Common
Namespace WinClient
Public Class Startup
    <STAThread()> _
    Public Shared Sub Main()
        ' In evaluation builds Main shows the Evaluation window modally and returns once it
        ' closes; otherwise it returns at once.
        If CommonService.Evaluation = True Then
            Dim evaluation As RalvoRix.Common.Evaluation = New Common.Evaluation
            evaluation.ShowDialog()
        End If
    End Sub
End Class
End Namespace

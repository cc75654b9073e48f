' Shows an evaluation notice and closes as soon as the user interacts with it. On Load it builds
' the notice text by concatenation and puts it into lblEvaluation. Clicking the form,
' lblEvaluation, label1 or label2 closes it, and so does releasing Escape while the form has
' focus. The constructor calls InitializeComponent before any handler can run.
Namespace Common

Friend Class Evaluation

    Public Sub New()
        '
        ' Required for Windows Form Designer support.
        '
        InitializeComponent()

    End Sub 'New

    Private Sub label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Evaluation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim message As String = "Thank you for choosing to evaluate RalvoRix .NET 2005."
        message += " This version of the software is for Evaluation Purposes only "
        message += " and may be used for up 15 days to determine if it meets your "
        message += " requirements. "
        ' Two NewLines leave one blank line between paragraphs, because the label shows the text
        ' exactly as built.
        message += System.Environment.NewLine & System.Environment.NewLine
        message += "Warning: Some of the features are not fully functional in the "
        message += " evaluation copy. As an example the number of records returned by a select  "
        message += " comamnd is limited to 10 records. Similarly the number of records transferred using a transfer command is limited to 10 records. "
        message += "To license the software or to obtain information "
        message += "during the evaluation process please visit our web site at www.vendor-site.example or email us at sales@vendor-site.example "
        ' Four NewLines set the closing line further apart than the paragraph breaks do.
        message += System.Environment.NewLine & System.Environment.NewLine & System.Environment.NewLine & System.Environment.NewLine & "Copyright © 1996-2005 Example Software Co. All Rights Reserved"
        Me.lblEvaluation.Text = message
    End Sub


    ''' <summary>
    ''' All four click handlers just close the form, so a click almost anywhere on it dismisses the
    ''' notice.
    ''' </summary>
    Private Sub lblEvaluation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblEvaluation.Click
        Me.Close()
    End Sub

    Private Sub label1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles label1.Click
        Me.Close()
    End Sub

    Private Sub label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles label2.Click
        Me.Close()
    End Sub

    Private Sub Evaluation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Click
        Me.Close()
    End Sub

    Private Sub Evaluation_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        Try
            ' The empty Catch swallows any exception from Close, so a key release never raises an
            ' error out of this handler.
            If e.KeyCode = System.Windows.Forms.Keys.Escape Then Me.Close()
        Catch
        End Try
    End Sub
End Class
End Namespace

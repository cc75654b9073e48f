' Dialog that asks for a web folder name and a web service URL, and closes with Cancel, or with OK
' once both boxes hold text.
Option Strict On
Option Explicit On

Public Class WebReferenceDialog

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub bntOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bntOK.Click
        ' Only an exactly empty box is rejected, so spaces alone pass; each failed check refocuses
        ' its box and leaves the dialog open.
        If txtFolderName.Text = String.Empty Then
            MessageBox.Show("Web folder name required")
            txtFolderName.Focus()
            Exit Sub
        End If
        If txtWebURL.Text = String.Empty Then
            MessageBox.Show("Web service URL required")
            txtWebURL.Focus()
            Exit Sub
        End If
        ' The result is set before closing so the caller can read OK.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class

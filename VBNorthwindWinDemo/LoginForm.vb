Imports FenteDor.Services

''' <summary>
''' Login dialog that MainForm shows before the main window is used. It closes with OK only once
''' ApplicationPrincipal.Login has accepted the user ID and password, which also sets the user's
''' roles; Cancel closes it with Cancel and MainForm then ends the application.
''' </summary>
Public Class LoginForm
    Private Const CLASS_NAME As String = "LoginForm"

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Const METHOD_NAME As String = "btnOK_Click"
        Try
            If ApplicationPrincipal.Login(txtUserID.Text, txtPassword.Text) Then
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Else
                ' The dialog stays open for another try.
                MessageBox.Show("Invalid user ID or password.", "Login")
                txtPassword.Clear()
                txtPassword.Focus()
            End If
        Catch ex As Exception
            PublishException(ex, METHOD_NAME)
        End Try
    End Sub

    Private Sub PublishException(ByVal ex As Exception, ByVal MethodName As String)
        Try
            Dim addInfo As New System.Collections.Specialized.NameValueCollection()
            addInfo.Add("ClassName", CLASS_NAME)
            addInfo.Add("MethodName", MethodName)
            ExceptionPublisher.Display(Me, "Exception Display", ex, addInfo)
            ExceptionPublisher.Publish(ex, addInfo)
        Catch
        End Try
    End Sub
End Class

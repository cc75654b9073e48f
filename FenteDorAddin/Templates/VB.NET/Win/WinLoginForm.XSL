<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the code of the Windows login form from Projects\Miscelleneous\WinLoginForm.xml (Visual Basic). -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:param name="CurrentDate"/>
  <xsl:variable name="cls" select="/*/@ClassName"/>

  <xsl:template match="/*">Imports FenteDor.Services

#Region "Class Header Comments"
' FenteDor Information
' &lt;datasource&gt;<xsl:value-of select="Name"/>&lt;/datasource&gt;
' &lt;project&gt;&lt;/project&gt;
' &lt;class&gt;WinLoginForm&lt;/class&gt;
' &lt;name&gt;<xsl:value-of select="$cls"/>&lt;/name&gt;
' &lt;created&gt;<xsl:value-of select="$CurrentDate"/>&lt;/created&gt;
' &lt;overwrite_me&gt;N&lt;/overwrite_me&gt;
' &lt;overwrite_ui&gt;N&lt;/overwrite_ui&gt;
' &lt;overwrite_private_variables&gt;Y&lt;/overwrite_private_variables&gt;
#End Region
Public Class <xsl:value-of select="$cls"/>

    #Region "Private Variables"
    Private Const CLASS_NAME As String = "<xsl:value-of select="$cls"/>"
    #End Region

    #Region "Event Handlers"

    ''' &lt;summary&gt;Logs the user in&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            If ApplicationPrincipal.Login(txtUserID.Text, txtPassword.Text) Then
                Me.DialogResult = DialogResult.OK
                Me.Close()
            Else
                MessageBox.Show("The user name or the password is not valid", Me.Text)
            End If
        Catch ex As Exception
            PublishException(ex, "btnOK_Click")
        End Try
    End Sub
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;Gives up the login&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
    '&lt;end_overwrite&gt;

    #End Region

    #Region "Methods"

    ''' &lt;summary&gt;Shows and logs an error&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Private Sub PublishException(ByVal ex As Exception, ByVal MethodName As String)
        Try
            Dim info As New System.Collections.Specialized.NameValueCollection()
            info.Add("ClassName", CLASS_NAME)
            info.Add("MethodName", MethodName)
            ExceptionPublisher.Display(Me, "Exception Display", ex, info)
            ExceptionPublisher.Publish(ex, info)
        Catch
        End Try
    End Sub
    '&lt;end_overwrite&gt;

    #End Region

End Class
</xsl:template>
</xsl:stylesheet>

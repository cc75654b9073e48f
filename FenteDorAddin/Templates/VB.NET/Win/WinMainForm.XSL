<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the code of the Windows main form from Projects\Miscelleneous\WinMainForm.xml (Visual Basic).
     Custom "True" asks for a login when the form opens. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:param name="CurrentDate"/>
  <xsl:param name="Custom">False</xsl:param>
  <xsl:variable name="cls" select="/*/@ClassName"/>

  <xsl:template match="/*">Imports FenteDor.Services

#Region "Class Header Comments"
' FenteDor Information
' &lt;datasource&gt;<xsl:value-of select="Name"/>&lt;/datasource&gt;
' &lt;project&gt;&lt;/project&gt;
' &lt;class&gt;WinMainForm&lt;/class&gt;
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
<xsl:if test="$Custom='True'">
    ''' &lt;summary&gt;Asks for a login and ends the application without one&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Private Sub <xsl:value-of select="$cls"/>_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Using login As New LoginForm()
                If login.ShowDialog() &lt;&gt; DialogResult.OK Then Application.Exit()
            End Using
        Catch ex As Exception
            PublishException(ex, "<xsl:value-of select="$cls"/>_Load")
        End Try
    End Sub
    '&lt;end_overwrite&gt;
</xsl:if><xsl:for-each select="Menus/Menu/MenuItems/MenuItem">
    ''' &lt;summary&gt;Menu item <xsl:value-of select="Name"/>&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Private Sub <xsl:value-of select="Name"/>_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles <xsl:value-of select="Name"/>.Click
<xsl:value-of select="VBCode"/>
    End Sub
    '&lt;end_overwrite&gt;
</xsl:for-each>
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

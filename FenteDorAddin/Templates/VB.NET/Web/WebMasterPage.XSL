<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the code file of the master page from Projects\Miscelleneous\WebMasterPage.xml (Visual Basic).
     Custom "True" logs the user out of his principal too. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:param name="CurrentDate"/>
  <xsl:variable name="cls" select="/*/@ClassName"/>

  <xsl:param name="Custom">False</xsl:param>

  <xsl:template match="/*">Imports FenteDor.Services

#Region "Class Header Comments"
' FenteDor Information
' &lt;datasource&gt;<xsl:value-of select="Name"/>&lt;/datasource&gt;
' &lt;project&gt;&lt;/project&gt;
' &lt;class&gt;WebMasterPage&lt;/class&gt;
' &lt;name&gt;<xsl:value-of select="$cls"/>&lt;/name&gt;
' &lt;created&gt;<xsl:value-of select="$CurrentDate"/>&lt;/created&gt;
' &lt;overwrite_me&gt;N&lt;/overwrite_me&gt;
' &lt;overwrite_ui&gt;N&lt;/overwrite_ui&gt;
#End Region
Partial Class <xsl:value-of select="$cls"/>
    Inherits System.Web.UI.MasterPage

    #Region "Event Handlers"

    ''' &lt;summary&gt;Logs the user out&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Protected Sub lnkLogout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkLogout.Click<xsl:if test="$Custom='True'">
        ApplicationPrincipal.Logout()</xsl:if>
        Session.Abandon()
        System.Web.Security.FormsAuthentication.SignOut()
        Response.Redirect("~/Default.aspx")
    End Sub
    '&lt;end_overwrite&gt;

    #End Region

End Class
</xsl:template>
</xsl:stylesheet>

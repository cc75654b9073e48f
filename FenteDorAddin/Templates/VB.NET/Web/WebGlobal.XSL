<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the .asax file from Projects\Miscelleneous\WebGlobal.xml (Visual Basic).
     Each request takes the principal the login page kept in the session. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:param name="CurrentDate"/>

  <xsl:template match="/*">&lt;%@ Application Language="VB" %&gt;
&lt;script runat="server"&gt;
' FenteDor Information
' &lt;datasource&gt;<xsl:value-of select="Name"/>&lt;/datasource&gt;
' &lt;project&gt;&lt;/project&gt;
' &lt;class&gt;WebGlobal&lt;/class&gt;
' &lt;name&gt;<xsl:value-of select="@ClassName"/>&lt;/name&gt;
' &lt;created&gt;<xsl:value-of select="$CurrentDate"/>&lt;/created&gt;

    Sub Application_AcquireRequestState(ByVal sender As Object, ByVal e As EventArgs)
        If Not HttpContext.Current.Session Is Nothing Then
            Dim principal As System.Security.Principal.IPrincipal = TryCast(HttpContext.Current.Session("CslaPrincipal"), System.Security.Principal.IPrincipal)
            If Not principal Is Nothing Then Csla.ApplicationContext.User = principal
        End If
    End Sub

    Sub Application_Error(ByVal sender As Object, ByVal e As EventArgs)
        FenteDor.Services.ExceptionPublisher.Publish(Server.GetLastError())
    End Sub
&lt;/script&gt;
</xsl:template>
</xsl:stylesheet>

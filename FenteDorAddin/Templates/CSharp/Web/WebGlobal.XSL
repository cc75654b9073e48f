<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the .asax file from Projects\Miscelleneous\WebGlobal.xml (C#).
     Each request takes the principal the login page kept in the session. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:param name="CurrentDate"/>

  <xsl:template match="/*">&lt;%@ Application Language="C#" %&gt;
&lt;script runat="server"&gt;
// FenteDor Information
// &lt;datasource&gt;<xsl:value-of select="Name"/>&lt;/datasource&gt;
// &lt;project&gt;&lt;/project&gt;
// &lt;class&gt;WebGlobal&lt;/class&gt;
// &lt;name&gt;<xsl:value-of select="@ClassName"/>&lt;/name&gt;
// &lt;created&gt;<xsl:value-of select="$CurrentDate"/>&lt;/created&gt;

    void Application_AcquireRequestState(object sender, EventArgs e)
    {
        if (HttpContext.Current.Session != null)
        {
            System.Security.Principal.IPrincipal principal = HttpContext.Current.Session["CslaPrincipal"] as System.Security.Principal.IPrincipal;
            if (principal != null)
                Csla.ApplicationContext.User = principal;
        }
    }

    void Application_Error(object sender, EventArgs e)
    {
        FenteDor.Services.ExceptionPublisher.Publish(Server.GetLastError());
    }
&lt;/script&gt;
</xsl:template>
</xsl:stylesheet>

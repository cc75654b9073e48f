<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the code file of the master page from Projects\Miscelleneous\WebMasterPage.xml (C#).
     Custom "True" logs the user out of his principal too. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:param name="CurrentDate"/>
  <xsl:variable name="cls" select="/*/@ClassName"/>

  <xsl:param name="Custom">False</xsl:param>

  <xsl:template match="/*">using System;
using FenteDor.Services;

#region "Class Header Comments"
// FenteDor Information
// &lt;datasource&gt;<xsl:value-of select="Name"/>&lt;/datasource&gt;
// &lt;project&gt;&lt;/project&gt;
// &lt;class&gt;WebMasterPage&lt;/class&gt;
// &lt;name&gt;<xsl:value-of select="$cls"/>&lt;/name&gt;
// &lt;created&gt;<xsl:value-of select="$CurrentDate"/>&lt;/created&gt;
// &lt;overwrite_me&gt;N&lt;/overwrite_me&gt;
// &lt;overwrite_ui&gt;N&lt;/overwrite_ui&gt;
#endregion
public partial class <xsl:value-of select="$cls"/> : System.Web.UI.MasterPage
{
    #region "Event Handlers"

    /// &lt;summary&gt;Wires the events of the page&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    protected override void OnInit(EventArgs e)
    {
        base.OnInit(e);
        lnkLogout.Click += new EventHandler(lnkLogout_Click);
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Logs the user out&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    protected void lnkLogout_Click(object sender, EventArgs e)
    {<xsl:if test="$Custom='True'">
        ApplicationPrincipal.Logout();</xsl:if>
        Session.Abandon();
        System.Web.Security.FormsAuthentication.SignOut();
        Response.Redirect("~/Default.aspx");
    }
    //&lt;end_overwrite&gt;

    #endregion
}
</xsl:template>
</xsl:stylesheet>

<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the code file of the web login page from Projects\Miscelleneous\WebLoginForm.xml (C#). -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:param name="CurrentDate"/>
  <xsl:variable name="cls" select="/*/@ClassName"/>

  <xsl:template match="/*">using System;
using FenteDor.Services;

#region "Class Header Comments"
// FenteDor Information
// &lt;datasource&gt;<xsl:value-of select="Name"/>&lt;/datasource&gt;
// &lt;project&gt;&lt;/project&gt;
// &lt;class&gt;WebLoginForm&lt;/class&gt;
// &lt;name&gt;<xsl:value-of select="$cls"/>&lt;/name&gt;
// &lt;created&gt;<xsl:value-of select="$CurrentDate"/>&lt;/created&gt;
// &lt;overwrite_me&gt;N&lt;/overwrite_me&gt;
// &lt;overwrite_ui&gt;N&lt;/overwrite_ui&gt;
#endregion
public partial class <xsl:value-of select="$cls"/> : System.Web.UI.Page
{
    #region "Event Handlers"

    /// &lt;summary&gt;Wires the events of the page&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    protected override void OnInit(EventArgs e)
    {
        base.OnInit(e);
        btnLogin.Click += new EventHandler(btnLogin_Click);
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Logs the user in and keeps him for the session&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    protected void btnLogin_Click(object sender, EventArgs e)
    {
        if (ApplicationPrincipal.Login(txtUserID.Text, txtPassword.Text))
        {
            Session["CslaPrincipal"] = Csla.ApplicationContext.User;
            System.Web.Security.FormsAuthentication.RedirectFromLoginPage(txtUserID.Text, false);
        }
        else
            lblMessage.Text = "The user name or the password is not valid";
    }
    //&lt;end_overwrite&gt;

    #endregion
}
</xsl:template>
</xsl:stylesheet>

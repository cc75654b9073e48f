<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the principal of the users of a login definition (C#). -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:param name="CurrentDate"/>
  <xsl:variable name="ns" select="string(/*/DLClass/@LoginNamespace)"/>

  <xsl:template match="/*">using System;
using System.Security.Principal;

#region "Class Header Comments"
// FenteDor Information
// &lt;datasource&gt;<xsl:value-of select="Name"/>&lt;/datasource&gt;
// &lt;project&gt;<xsl:value-of select="ProjectName"/>&lt;/project&gt;
// &lt;class&gt;BLPrincipalClass&lt;/class&gt;
// &lt;name&gt;ApplicationPrincipal&lt;/name&gt;
// &lt;created&gt;<xsl:value-of select="$CurrentDate"/>&lt;/created&gt;
// &lt;overwrite_me&gt;N&lt;/overwrite_me&gt;
#endregion
<xsl:if test="$ns!=''">namespace <xsl:value-of select="$ns"/>
{
</xsl:if><xsl:text>[Serializable()]
public class ApplicationPrincipal : Csla.Security.BusinessPrincipalBase
{
    #region "Security"

    /// &lt;summary&gt;A principal holds one identity&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    private ApplicationPrincipal(IIdentity identity) : base(identity)
    {
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Logs the user in and makes him the current user&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    public static bool Login(string UserID, string Password)
    {
        ApplicationIdentity identity = ApplicationIdentity.GetIdentity(UserID, Password);
        Csla.ApplicationContext.User = new ApplicationPrincipal(identity);
        return identity.IsAuthenticated;
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Makes the current user anonymous&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    public static void Logout()
    {
        Csla.ApplicationContext.User = new ApplicationPrincipal(ApplicationIdentity.UnauthenticatedIdentity());
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Whether the user holds the role&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    public override bool IsInRole(string role)
    {
        return ((ApplicationIdentity)this.Identity).IsInRole(role);
    }
    //&lt;end_overwrite&gt;

    #endregion
}
</xsl:text><xsl:if test="$ns!=''">}
</xsl:if></xsl:template>
</xsl:stylesheet>

<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the identity of the users of a login definition (C#). -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:param name="CurrentDate"/>
  <xsl:variable name="dl" select="/*/DLClass/@ClassName"/>
  <xsl:variable name="pw" select="/*/DLClass/Password/@ColumnName"/>
  <xsl:variable name="ns" select="string(/*/DLClass/@LoginNamespace)"/>

  <xsl:template match="/*">using System;
using System.Security.Principal;
using System.Collections.Generic;
using Csla.Data;

#region "Class Header Comments"
// FenteDor Information
// &lt;datasource&gt;<xsl:value-of select="Name"/>&lt;/datasource&gt;
// &lt;project&gt;<xsl:value-of select="ProjectName"/>&lt;/project&gt;
// &lt;class&gt;BLIdentityClass&lt;/class&gt;
// &lt;name&gt;ApplicationIdentity&lt;/name&gt;
// &lt;created&gt;<xsl:value-of select="$CurrentDate"/>&lt;/created&gt;
// &lt;overwrite_me&gt;N&lt;/overwrite_me&gt;
// &lt;overwrite_private_variables&gt;Y&lt;/overwrite_private_variables&gt;
// &lt;overwrite_criteria&gt;Y&lt;/overwrite_criteria&gt;
#endregion
<xsl:if test="$ns!=''">namespace <xsl:value-of select="$ns"/>
{
</xsl:if>[Serializable()]
public class ApplicationIdentity : Csla.ReadOnlyBase&lt;ApplicationIdentity&gt;, IIdentity
{
    #region "Private Variables"
    private List&lt;string&gt; mRoles = new List&lt;string&gt;();
    private bool mIsAuthenticated;
    private string mName = string.Empty;
    #endregion

    #region "Identity"

    /// &lt;summary&gt;The kind of authentication&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    public string AuthenticationType
    {
        get { return "Csla"; }
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Whether the user logged in&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    public bool IsAuthenticated
    {
        get { return mIsAuthenticated; }
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;The login name of the user&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    public string Name
    {
        get { return mName; }
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;The identity of the record&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    protected override object GetIdValue()
    {
        return mName;
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Whether the user holds the role&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    internal bool IsInRole(string role)
    {
        return mRoles.Contains(role);
    }
    //&lt;end_overwrite&gt;

    #endregion

    #region "Factory Methods"

    /// &lt;summary&gt;The identity of an anonymous user&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    internal static ApplicationIdentity UnauthenticatedIdentity()
    {
        return new ApplicationIdentity();
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Checks the user and reads his roles&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    internal static ApplicationIdentity GetIdentity(string UserID, string Password)
    {
        return Csla.DataPortal.Fetch&lt;ApplicationIdentity&gt;(new Criteria(UserID, Password));
    }
    //&lt;end_overwrite&gt;

    /// &lt;summary&gt;Identities come from the factory methods&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    private ApplicationIdentity()
    {
    }
    //&lt;end_overwrite&gt;

    #endregion

    #region "Data Access"

    /// &lt;summary&gt;Reads the user and his roles&lt;/summary&gt;
    /// &lt;overwrite&gt;Y&lt;/overwrite&gt;
    private void DataPortal_Fetch(Criteria criteria)
    {
        using (SafeDataReader dr = new SafeDataReader(<xsl:value-of select="$dl"/>.GetLoginReader(<xsl:for-each select="DLClass/LoginCommand/Parameters/Parameter"><xsl:call-template name="arg"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>)))
        {
            if (dr.Read())
            {
                mName = criteria.UserID;
                mIsAuthenticated = true;
                using (SafeDataReader roleDr = new SafeDataReader(<xsl:value-of select="$dl"/>.GetRoleReader(<xsl:for-each select="DLClass/RoleCommand/Parameters/Parameter"><xsl:call-template name="arg"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>)))
                {
                    while (roleDr.Read())
                        mRoles.Add(roleDr.GetString("<xsl:value-of select="DLClass/RoleName/@ColumnName"/>"));
                }
            }
            else
            {
                mName = string.Empty;
                mIsAuthenticated = false;
                mRoles.Clear();
            }
        }
    }
    //&lt;end_overwrite&gt;

    #endregion

    [Serializable()]
    private class Criteria
    {
        public string UserID;
        public string Password;
        public Criteria(string UserID, string Password)
        {
            this.UserID = UserID;
            this.Password = Password;
        }
    }
    //&lt;end_overwrite&gt;
}
<xsl:if test="$ns!=''">}
</xsl:if></xsl:template>

  <!-- The password parameter takes the password, any other the user id. -->
  <xsl:template name="arg">
    <xsl:choose>
      <xsl:when test="@SourceColumn=$pw or translate(@Name, '@:', '')=$pw">criteria.Password</xsl:when>
      <xsl:otherwise>criteria.UserID</xsl:otherwise>
    </xsl:choose>
  </xsl:template>
</xsl:stylesheet>

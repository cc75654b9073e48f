<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the principal of the users of a login definition (Visual Basic). -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:param name="CurrentDate"/>

  <xsl:template match="/*">Imports System.Security.Principal

#Region "Class Header Comments"
' FenteDor Information
' &lt;datasource&gt;<xsl:value-of select="Name"/>&lt;/datasource&gt;
' &lt;project&gt;<xsl:value-of select="ProjectName"/>&lt;/project&gt;
' &lt;class&gt;BLPrincipalClass&lt;/class&gt;
' &lt;name&gt;ApplicationPrincipal&lt;/name&gt;
' &lt;created&gt;<xsl:value-of select="$CurrentDate"/>&lt;/created&gt;
' &lt;overwrite_me&gt;N&lt;/overwrite_me&gt;
#End Region
<xsl:text>&lt;Serializable()&gt; _
Public Class ApplicationPrincipal
    Inherits Csla.Security.BusinessPrincipalBase

    #Region "Security"

    ''' &lt;summary&gt;A principal holds one identity&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Private Sub New(ByVal identity As IIdentity)
        MyBase.New(identity)
    End Sub
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;Logs the user in and makes him the current user&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Public Shared Function Login(ByVal UserID As String, ByVal Password As String) As Boolean
        Dim identity As ApplicationIdentity = ApplicationIdentity.GetIdentity(UserID, Password)
        Csla.ApplicationContext.User = New ApplicationPrincipal(identity)
        Return identity.IsAuthenticated
    End Function
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;Makes the current user anonymous&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Public Shared Sub Logout()
        Csla.ApplicationContext.User = New ApplicationPrincipal(ApplicationIdentity.UnauthenticatedIdentity())
    End Sub
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;Whether the user holds the role&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Public Overrides Function IsInRole(ByVal role As String) As Boolean
        Return CType(Me.Identity, ApplicationIdentity).IsInRole(role)
    End Function
    '&lt;end_overwrite&gt;

    #End Region

End Class
</xsl:text></xsl:template>
</xsl:stylesheet>

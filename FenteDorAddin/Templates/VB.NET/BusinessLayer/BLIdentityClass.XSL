<?xml version="1.0" encoding="utf-8"?>
<!-- FenteDor template: the identity of the users of a login definition (Visual Basic). -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:param name="CurrentDate"/>
  <xsl:variable name="dl" select="/*/DLClass/@ClassName"/>
  <xsl:variable name="pw" select="/*/DLClass/Password/@ColumnName"/>

  <xsl:template match="/*">Imports System.Security.Principal
Imports System.Collections.Generic
Imports Csla.Data

#Region "Class Header Comments"
' FenteDor Information
' &lt;datasource&gt;<xsl:value-of select="Name"/>&lt;/datasource&gt;
' &lt;project&gt;<xsl:value-of select="ProjectName"/>&lt;/project&gt;
' &lt;class&gt;BLIdentityClass&lt;/class&gt;
' &lt;name&gt;ApplicationIdentity&lt;/name&gt;
' &lt;created&gt;<xsl:value-of select="$CurrentDate"/>&lt;/created&gt;
' &lt;overwrite_me&gt;N&lt;/overwrite_me&gt;
' &lt;overwrite_private_variables&gt;Y&lt;/overwrite_private_variables&gt;
' &lt;overwrite_criteria&gt;Y&lt;/overwrite_criteria&gt;
#End Region
&lt;Serializable()&gt; _
Public Class ApplicationIdentity
    Inherits Csla.ReadOnlyBase(Of ApplicationIdentity)
    Implements IIdentity

    #Region "Private Variables"
    Private mRoles As New List(Of String)
    Private mIsAuthenticated As Boolean
    Private mName As String = String.Empty
    #End Region

    #Region "Identity"

    ''' &lt;summary&gt;The kind of authentication&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Public ReadOnly Property AuthenticationType() As String Implements IIdentity.AuthenticationType
        Get
            Return "Csla"
        End Get
    End Property
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;Whether the user logged in&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Public ReadOnly Property IsAuthenticated() As Boolean Implements IIdentity.IsAuthenticated
        Get
            Return mIsAuthenticated
        End Get
    End Property
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;The login name of the user&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Public ReadOnly Property Name() As String Implements IIdentity.Name
        Get
            Return mName
        End Get
    End Property
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;The identity of the record&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Protected Overrides Function GetIdValue() As Object
        Return mName
    End Function
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;Whether the user holds the role&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Friend Function IsInRole(ByVal role As String) As Boolean
        Return mRoles.Contains(role)
    End Function
    '&lt;end_overwrite&gt;

    #End Region

    #Region "Factory Methods"

    ''' &lt;summary&gt;The identity of an anonymous user&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Friend Shared Function UnauthenticatedIdentity() As ApplicationIdentity
        Return New ApplicationIdentity()
    End Function
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;Checks the user and reads his roles&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Friend Shared Function GetIdentity(ByVal UserID As String, ByVal Password As String) As ApplicationIdentity
        Return Csla.DataPortal.Fetch(Of ApplicationIdentity)(New Criteria(UserID, Password))
    End Function
    '&lt;end_overwrite&gt;

    ''' &lt;summary&gt;Identities come from the factory methods&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Private Sub New()
    End Sub
    '&lt;end_overwrite&gt;

    #End Region

    #Region "Data Access"

    ''' &lt;summary&gt;Reads the user and his roles&lt;/summary&gt;
    ''' &lt;overwrite&gt;Y&lt;/overwrite&gt;
    Private Sub DataPortal_Fetch(ByVal criteria As Criteria)
        Using dr As New SafeDataReader(<xsl:value-of select="$dl"/>.GetLoginReader(<xsl:for-each select="DLClass/LoginCommand/Parameters/Parameter"><xsl:call-template name="arg"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>))
            If dr.Read() Then
                mName = criteria.UserID
                mIsAuthenticated = True
                Using roleDr As New SafeDataReader(<xsl:value-of select="$dl"/>.GetRoleReader(<xsl:for-each select="DLClass/RoleCommand/Parameters/Parameter"><xsl:call-template name="arg"/><xsl:if test="position()!=last()">, </xsl:if></xsl:for-each>))
                    While roleDr.Read()
                        mRoles.Add(roleDr.GetString("<xsl:value-of select="DLClass/RoleName/@ColumnName"/>"))
                    End While
                End Using
            Else
                mName = String.Empty
                mIsAuthenticated = False
                mRoles.Clear()
            End If
        End Using
    End Sub
    '&lt;end_overwrite&gt;

    #End Region

    &lt;Serializable()&gt; _
    Private Class Criteria
        Public UserID As String
        Public Password As String
        Public Sub New(ByVal UserID As String, ByVal Password As String)
            Me.UserID = UserID
            Me.Password = Password
        End Sub
    End Class
    '&lt;end_overwrite&gt;

End Class
</xsl:template>

  <!-- The password parameter takes the password, any other the user id. -->
  <xsl:template name="arg">
    <xsl:choose>
      <xsl:when test="@SourceColumn=$pw or translate(@Name, '@:', '')=$pw">criteria.Password</xsl:when>
      <xsl:otherwise>criteria.UserID</xsl:otherwise>
    </xsl:choose>
  </xsl:template>
</xsl:stylesheet>

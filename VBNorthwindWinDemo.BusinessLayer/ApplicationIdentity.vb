' Builds a serializable, read-only CSLA identity: one factory returns an empty unauthenticated
' instance, and the other fetches one through the data portal using a user ID and password. The
' fetch runs a login query. If that query returns a row, the user ID becomes the name and id
' value, the identity is marked authenticated, and a second query fills the role list.
' ApplicationPrincipal answers its own IsInRole by calling IsInRole here, so roles exist only
' after a successful fetch.
Imports System.Security.Principal
Imports System.Collections.Generic

''' <summary>
''' Implement an identity object (user object) that 
''' meets CSLA .NET's requirements.
''' </summary>
<Serializable()> _
Public Class ApplicationIdentity
  Inherits Csla.ReadOnlyBase(Of ApplicationIdentity)
  Implements System.Security.Principal.IIdentity

#Region " Identity "

  ''' <summary>
  ''' Filled only by DataPortal_Fetch after a login match; duplicate role names are kept as read.
  ''' </summary>
  Private mRoles As New List(Of String)
  Private mIsAuthenticated As Boolean
  Private mName As String = String.Empty


  ''' <summary>
  ''' Return the authentication type 
  ''' (Csla in our case)
  ''' </summary>
  Public ReadOnly Property AuthenticationType() As String Implements System.Security.Principal.IIdentity.AuthenticationType
    Get
      Return "Csla"
    End Get
  End Property

  ''' <summary>
  ''' Return true if the user is authenticated.
  ''' </summary>
  Public ReadOnly Property IsAuthenticated() As Boolean Implements System.Security.Principal.IIdentity.IsAuthenticated
    Get
      Return mIsAuthenticated
    End Get
  End Property

  ''' <summary>
  ''' Return the user's login name.
  ''' </summary>
  Public ReadOnly Property Name() As String Implements System.Security.Principal.IIdentity.Name
    Get
      Return mName
    End Get
  End Property

  ''' <summary>
  ''' Return the user's login name as the
  ''' business object's <see cref="Csla.Core.BusinessBase.Id" />
  ''' value.
  ''' </summary>
  Protected Overrides Function GetIdValue() As Object
    Return mName
  End Function

  ''' <summary>
  ''' Uses the list's default string equality, so it is exact and case-sensitive: "Admin" does not
  ''' match "admin".
  ''' </summary>
  Friend Function IsInRole(ByVal role As String) As Boolean
    Return mRoles.Contains(role)
  End Function

#End Region

#Region " Factory Methods "

  ''' <summary>
  ''' The constructor sets nothing, so this instance has IsAuthenticated False, an empty name and no
  ''' roles; Logout relies on that.
  ''' </summary>
  Friend Shared Function UnauthenticatedIdentity() As ApplicationIdentity
    Return New ApplicationIdentity
  End Function

  Friend Shared Function GetIdentity(ByVal UserID As String, ByVal Password As String) As ApplicationIdentity
    ' The data portal creates the object and runs DataPortal_Fetch with this criteria; callers
    ' check IsAuthenticated to learn whether login succeeded.
    Return Csla.DataPortal.Fetch(Of ApplicationIdentity)(New Criteria(UserID, Password))
  End Function

#End Region

#Region " Constructor "

  Private Sub New()
    ' prevent direct creation
  End Sub

#End Region

#Region " Data Access "

  ''' <summary>
  ''' Marked serializable because the data portal may send the criteria to where the fetch runs.
  ''' </summary>
  <Serializable()> _
  Private Class Criteria
    Private mUserID As String
    Private mPassword As String

    Public ReadOnly Property UserID() As String
      Get
        Return mUserID
      End Get
    End Property

    Public ReadOnly Property Password() As String
      Get
        Return mPassword
      End Get
    End Property

    Public Sub New(ByVal UserID As String, ByVal Password As String)
      Me.mUserID = UserID
      Me.mPassword = Password
    End Sub
  End Class

  Private Sub DataPortal_Fetch(ByVal criteria As Criteria)

    Using dr As New Csla.Data.SafeDataReader( _
      DLLogin.GetLoginReader(criteria.UserID, criteria.Password))

      ' Any returned row counts as a match; its columns are never read.
      If dr.Read Then
        mName = criteria.UserID
        mIsAuthenticated = True
        ' The role query runs only after a match, taking the role name from column 0 of each row.
        Using roleDr As New Csla.Data.SafeDataReader( _
          DLLogin.GetRoleReader(criteria.UserID))
          Do While roleDr.Read
            mRoles.Add(roleDr.GetString(0))
          Loop
        End Using
      Else
        mName = ""
        mIsAuthenticated = False
        mRoles.Clear()
      End If

    End Using

  End Sub

#End Region

End Class

Imports System.Security.Principal

''' <summary>
''' Implement a custom principal object (an extended
''' IPrincipal object). Only the IsInRole method
''' must be implemented (but additional methods can
''' be added, too). 
''' </summary>
<Serializable()> _
Public Class ApplicationPrincipal
  Inherits Csla.Security.BusinessPrincipalBase

  Private Sub New(ByVal identity As System.Security.Principal.IIdentity)
    MyBase.New(identity)
  End Sub

  Public Shared Function Login(ByVal UserID As String, ByVal Password As String) As Boolean
    Dim identity As ApplicationIdentity = ApplicationIdentity.GetIdentity( _
      UserID, Password)
    Dim principal As New ApplicationPrincipal(identity)
    ' The current user is replaced even when login fails, so a failed attempt drops any earlier
    ' user instead of keeping it.
    Csla.ApplicationContext.User = principal
    Return identity.IsAuthenticated
  End Function

  Public Shared Sub Logout()
    Dim identity As ApplicationIdentity = ApplicationIdentity.UnauthenticatedIdentity
    Dim principal As New ApplicationPrincipal(identity)
    ' With the empty identity installed, every role check returns False.
    Csla.ApplicationContext.User = principal
  End Sub

#Region " IsInRole "

  ''' <summary>
  ''' Override <see cref="Csla.Security.BusinessPrincipalBase.IsInRole">BusinessPrincipalBase.IsInRole</see>
  ''' to compare the user's role membership to the
  ''' <see cref="ApplicationIdentity" /> object's
  ''' list of roles.
  ''' </summary>
  Public Overrides Function IsInRole(ByVal role As String) As Boolean
    ' Every principal is built in Login or Logout with an ApplicationIdentity, so this cast
    ' holds.
    Dim id As ApplicationIdentity = CType(Me.Identity, ApplicationIdentity)
    Return id.IsInRole(role)
  End Function

#End Region

End Class

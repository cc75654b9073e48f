' Stand-in for CSLA .NET's ApplicationContext: holds the current user (written from its callers in
' VBNorthwindWinDemo, which set it at login and ask it for roles).
Imports System.Security.Principal

Public NotInheritable Class ApplicationContext

  Private Shared mUser As IPrincipal

  ''' <summary>
  ''' The principal of the whole application. Before anyone logs in it is an unauthenticated user
  ''' in no role.
  ''' </summary>
  Public Shared Property User() As IPrincipal
    Get
      If mUser Is Nothing Then mUser = New GenericPrincipal(New GenericIdentity(""), New String() {})
      Return mUser
    End Get
    Set(ByVal value As IPrincipal)
      mUser = value
    End Set
  End Property

  Private Sub New()
  End Sub

End Class

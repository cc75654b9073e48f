' Stand-in for CSLA .NET's Csla.Security: the principal base class the application's principal
' derives from, and the per-property roles a business object checks (written from their callers
' in VBNorthwindWinDemo).
Imports System.Security.Principal

Namespace Security

  <Serializable()> _
  Public Class BusinessPrincipalBase
    Implements IPrincipal

    Private mIdentity As IIdentity

    Protected Sub New(ByVal identity As IIdentity)
      mIdentity = identity
    End Sub

    Public ReadOnly Property Identity() As IIdentity Implements IPrincipal.Identity
      Get
        Return mIdentity
      End Get
    End Property

    ''' <summary>
    ''' No roles of its own: a derived principal says which roles its user has.
    ''' </summary>
    Public Overridable Function IsInRole(ByVal role As String) As Boolean Implements IPrincipal.IsInRole
      Return False
    End Function
  End Class

  ''' <summary>
  ''' The roles allowed to read and to write each property. A property with no roles is open to
  ''' everyone; otherwise the current user (ApplicationContext.User) must be in one of them.
  ''' </summary>
  Public Class AuthorizationRules
    Private mReadRoles As New Dictionary(Of String, List(Of String))
    Private mWriteRoles As New Dictionary(Of String, List(Of String))

    Public Sub AllowRead(ByVal propertyName As String, ByVal ParamArray roles() As String)
      Allow(mReadRoles, propertyName, roles)
    End Sub

    Public Sub AllowWrite(ByVal propertyName As String, ByVal ParamArray roles() As String)
      Allow(mWriteRoles, propertyName, roles)
    End Sub

    Friend ReadOnly Property HasRules() As Boolean
      Get
        Return mReadRoles.Count > 0 OrElse mWriteRoles.Count > 0
      End Get
    End Property

    Friend Function CanRead(ByVal propertyName As String) As Boolean
      Return IsAllowed(mReadRoles, propertyName)
    End Function

    Friend Function CanWrite(ByVal propertyName As String) As Boolean
      Return IsAllowed(mWriteRoles, propertyName)
    End Function

    Private Shared Sub Allow(ByVal table As Dictionary(Of String, List(Of String)), ByVal propertyName As String, ByVal roles() As String)
      If Not table.ContainsKey(propertyName) Then table(propertyName) = New List(Of String)
      table(propertyName).AddRange(roles)
    End Sub

    Private Shared Function IsAllowed(ByVal table As Dictionary(Of String, List(Of String)), ByVal propertyName As String) As Boolean
      If Not table.ContainsKey(propertyName) Then Return True
      For Each role As String In table(propertyName)
        If ApplicationContext.User.IsInRole(role) Then Return True
      Next
      Return False
    End Function
  End Class

End Namespace

' Stand-in for CSLA .NET's ReadOnlyBase(Of T): a business object that is only read (written from
' its caller in VBNorthwindWinDemo, ApplicationIdentity).
<Serializable()> _
Public MustInherit Class ReadOnlyBase(Of T As ReadOnlyBase(Of T))

  Protected Sub New()
  End Sub

  Protected MustOverride Function GetIdValue() As Object

  Public Overrides Function ToString() As String
    Dim id As Object = GetIdValue()
    If id Is Nothing Then Return MyBase.ToString()
    Return id.ToString()
  End Function

End Class

' Stand-in for CSLA .NET's validation rules (Csla.Validation): rules per property, the broken ones
' with their messages, and the exception that refuses an invalid save (written from the rules in
' VBNorthwindWinDemo's BLCustomers, BLOrders and BLProducts).
Namespace Validation

  ''' <summary>
  ''' A rule: returns False when broken, after setting e.Description to the message.
  ''' </summary>
  Public Delegate Function RuleHandler(Of T, R As RuleArgs)(ByVal target As T, ByVal e As R) As Boolean

  Public Class RuleArgs
    Private mPropertyName As String
    Private mDescription As String

    Public Sub New(ByVal propertyName As String)
      mPropertyName = propertyName
    End Sub

    Public ReadOnly Property PropertyName() As String
      Get
        Return mPropertyName
      End Get
    End Property

    Public Property Description() As String
      Get
        Return mDescription
      End Get
      Set(ByVal value As String)
        mDescription = value
      End Set
    End Property
  End Class

  <Serializable()> _
  Public Class BrokenRule
    Public ReadOnly RuleName As String
    Public ReadOnly PropertyName As String
    Public ReadOnly Description As String

    Friend Sub New(ByVal ruleName As String, ByVal propertyName As String, ByVal description As String)
      Me.RuleName = ruleName
      Me.PropertyName = propertyName
      Me.Description = description
    End Sub
  End Class

  ''' <summary>
  ''' The rules of one business object. The rules themselves are not serialized: the object adds
  ''' them again after a copy (Clone), while the broken rules travel with it.
  ''' </summary>
  <Serializable()> _
  Public Class ValidationRules(Of T)

    Private mTarget As T
    <NonSerialized()> Private mRules As List(Of KeyValuePair(Of String, RuleHandler(Of T, RuleArgs)))
    <NonSerialized()> Friend RulesAdded As Boolean
    Private mBroken As New List(Of BrokenRule)

    Friend Sub New(ByVal target As T)
      mTarget = target
    End Sub

    Private ReadOnly Property Rules() As List(Of KeyValuePair(Of String, RuleHandler(Of T, RuleArgs)))
      Get
        If mRules Is Nothing Then mRules = New List(Of KeyValuePair(Of String, RuleHandler(Of T, RuleArgs)))
        Return mRules
      End Get
    End Property

    Public Sub AddRule(ByVal handler As RuleHandler(Of T, RuleArgs), ByVal propertyName As String)
      Rules.Add(New KeyValuePair(Of String, RuleHandler(Of T, RuleArgs))(propertyName, handler))
    End Sub

    ''' <summary>
    ''' A rule written for the owner's type or one of its bases.
    ''' </summary>
    Public Sub AddRule(Of U)(ByVal handler As RuleHandler(Of U, RuleArgs), ByVal propertyName As String)
      AddRule(Function(target As T, e As RuleArgs) handler(CType(CObj(target), U), e), propertyName)
    End Sub

    ''' <summary>
    ''' Runs every rule.
    ''' </summary>
    Public Sub CheckRules()
      CheckRules(Nothing)
    End Sub

    ''' <summary>
    ''' Runs the rules of one property (all of them when propertyName is Nothing).
    ''' </summary>
    Public Sub CheckRules(ByVal propertyName As String)
      For index As Integer = 0 To Rules.Count - 1
        Dim rule As KeyValuePair(Of String, RuleHandler(Of T, RuleArgs)) = Rules(index)
        If propertyName IsNot Nothing AndAlso rule.Key <> propertyName Then Continue For
        Dim ruleName As String = rule.Key & "#" & index
        Dim e As New RuleArgs(rule.Key)
        mBroken.RemoveAll(Function(b As BrokenRule) b.RuleName = ruleName)
        If Not rule.Value(mTarget, e) Then mBroken.Add(New BrokenRule(ruleName, rule.Key, e.Description))
      Next
    End Sub

    Friend Property BrokenRules() As List(Of BrokenRule)
      Get
        Return mBroken
      End Get
      Set(ByVal value As List(Of BrokenRule))
        mBroken = value
      End Set
    End Property

    ''' <summary>
    ''' The messages of the broken rules, of one property or (with Nothing) of all, one a line.
    ''' </summary>
    Friend Function Describe(ByVal propertyName As String) As String
      Dim lines As New List(Of String)
      For Each b As BrokenRule In mBroken
        If propertyName Is Nothing OrElse b.PropertyName = propertyName Then lines.Add(b.Description)
      Next
      Return String.Join(Environment.NewLine, lines.ToArray())
    End Function

  End Class

  ''' <summary>
  ''' Thrown by Save for an object with broken rules.
  ''' </summary>
  <Serializable()> _
  Public Class ValidationException
    Inherits Exception

    Public Sub New(ByVal message As String)
      MyBase.New(message)
    End Sub
  End Class

End Namespace

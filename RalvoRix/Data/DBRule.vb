' Pairs a rule kind from DBRuleEnum with an optional value of any type, and provides a typed list
' of such rules, which DBFieldMapping holds. Unlike DBParameter or DBRelation, DBRule does not
' derive from MarshalByRefObject and is only marked Serializable. The collection forwards typed
' calls to CollectionBase and rejects any object whose runtime type is not exactly DBRule.
Imports RalvoRix.Enum.EnumerationService

Namespace Data

    <Serializable()> _
    Public Class DBRule

        Private _ruleType As DBRuleEnum
        Private _value As Object

        ''' <summary>
        ''' RuleType keeps its enum's zero value and Value stays Nothing.
        ''' </summary>
        Sub New()

        End Sub

        ''' <summary>
        ''' For rules that carry no value; Value stays Nothing.
        ''' </summary>
        Sub New(ByVal RuleType As DBRuleEnum)

            _ruleType = RuleType

        End Sub

        ''' <summary>
        ''' The value is stored as given, with no check that it suits the rule type.
        ''' </summary>
        Sub New(ByVal RuleType As DBRuleEnum, ByVal Value As Object)

            _value = Value
            _ruleType = RuleType

        End Sub

        Public Property RuleType() As DBRuleEnum
            Get
                Return _ruleType
            End Get
            Set(ByVal Value As DBRuleEnum)
                _ruleType = Value
            End Set
        End Property

        ''' <summary>
        ''' Object-typed, so value types such as Integer are boxed when stored and must be cast back
        ''' by the reader.
        ''' </summary>
        Public Property Value() As Object
            Get
                Return _value
            End Get
            Set(ByVal Value As Object)
                _value = Value
            End Set
        End Property

    End Class

    '=============================================================================
    '=============================================================================

    <Serializable()> _
    Public Class DBRuleCollection
        Inherits CollectionBase

        Public Default Property Item(ByVal index As Integer) As DBRule
            Get
                Return CType(List(index), DBRule)
            End Get
            Set(ByVal Value As DBRule)
                List(index) = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns the index of the new rule. Rules stay in the order added, and the same DBRule
        ''' can appear twice.
        ''' </summary>
        Public Function Add(ByVal value As DBRule) As Integer
            Return (List.Add(value))
        End Function

        Public Function IndexOf(ByVal value As DBRule) As Integer
            Return (List.IndexOf(value))
        End Function

        Public Sub Insert(ByVal index As Integer, ByVal value As DBRule)
            List.Insert(index, value)
        End Sub

        Public Sub Remove(ByVal value As DBRule)
            List.Remove(value)
        End Sub

        ''' <summary>
        ''' Same-instance match, since DBRule does not override Equals; two rules with equal
        ''' RuleType and Value are still separate entries.
        ''' </summary>
        Public Function Contains(ByVal value As DBRule) As Boolean
            Return (List.Contains(value))
        End Function

        Protected Overrides Sub OnInsert(ByVal index As Integer, ByVal value As Object)
            If value.GetType IsNot Type.GetType("RalvoRix.Data.DBRule") Then
                Throw New ArgumentException("value must be of type DBRule.", "value")
            End If
        End Sub

        Protected Overrides Sub OnRemove(ByVal index As Integer, ByVal value As Object)
            If value.GetType IsNot Type.GetType("RalvoRix.Data.DBRule") Then
                Throw New ArgumentException("value must be of type DBRule.", "value")
            End If
        End Sub

        Protected Overrides Sub OnSet(ByVal index As Integer, ByVal oldValue As Object, ByVal newValue As Object)
            If newValue.GetType IsNot Type.GetType("RalvoRix.Data.DBRule") Then
                Throw New ArgumentException("newValue must be of type DBRule.", "newValue")
            End If
        End Sub

        ''' <summary>
        ''' Runs before every insert, set and remove; without the base null check, a Nothing value
        ''' throws NullReferenceException at GetType.
        ''' </summary>
        Protected Overrides Sub OnValidate(ByVal value As Object)
            If value.GetType IsNot Type.GetType("RalvoRix.Data.DBRule") Then
                Throw New ArgumentException("value must be of type DBRule.")
            End If
        End Sub

    End Class


End Namespace

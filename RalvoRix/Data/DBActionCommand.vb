' Defines a concrete command with its own parameter list, and a strongly typed list that holds
' only such commands. The command adds nothing to its base except an empty DBParameterCollection
' created at construction. The collection wraps CollectionBase: the typed members forward to the
' inner List, and each hook compares the runtime type with DBActionCommand by identity. A subclass
' or any other object is therefore refused with an ArgumentException.
Imports RalvoRix.Enum.EnumerationService

Namespace Data

    <Serializable()> _
    Public Class DBActionCommand
        Inherits DBCommand

        ''' <summary>
        ''' Without this, Parameters would stay Nothing, because the base class declares the field
        ''' but never fills it.
        ''' </summary>
        Sub New()
            Parameters = New DBParameterCollection
        End Sub

    End Class

    '=============================================================================
    '=============================================================================

    <Serializable()> _
    Public Class DBActionCommandCollection
        Inherits CollectionBase

        ''' <summary>
        ''' An index outside 0 to Count-1 throws ArgumentOutOfRangeException from the inner list.
        ''' Assigning runs OnValidate and then OnSet before the slot changes.
        ''' </summary>
        Public Default Property Item(ByVal index As Integer) As DBActionCommand
            Get
                Return CType(List(index), DBActionCommand)
            End Get
            Set(ByVal Value As DBActionCommand)
                List(index) = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns the zero-based position of the new item, which equals the Count before the call;
        ''' duplicates are not detected.
        ''' </summary>
        Public Function Add(ByVal value As DBActionCommand) As Integer
            Return (List.Add(value))
        End Function

        ''' <summary>
        ''' Matches with Object.Equals, which for this class means the same instance; returns -1
        ''' when the instance is absent.
        ''' </summary>
        Public Function IndexOf(ByVal value As DBActionCommand) As Integer
            Return (List.IndexOf(value))
        End Function

        Public Sub Insert(ByVal index As Integer, ByVal value As DBActionCommand)
            List.Insert(index, value)
        End Sub

        ''' <summary>
        ''' Removing an instance that is not in the list throws ArgumentException from
        ''' CollectionBase after OnValidate has run.
        ''' </summary>
        Public Sub Remove(ByVal value As DBActionCommand)
            List.Remove(value)
        End Sub

        Public Function Contains(ByVal value As DBActionCommand) As Boolean
            Return (List.Contains(value))
        End Function

        Protected Overrides Sub OnInsert(ByVal index As Integer, ByVal value As Object)
            ' Runs after OnValidate has already applied the same identity test, so a subclass of
            ' DBActionCommand fails here as well.
            If value.GetType IsNot Type.GetType("RalvoRix.Data.DBActionCommand") Then
                Throw New ArgumentException("value must be of type DBActionCommand.", "value")
            End If
        End Sub

        Protected Overrides Sub OnRemove(ByVal index As Integer, ByVal value As Object)
            If value.GetType IsNot Type.GetType("RalvoRix.Data.DBActionCommand") Then
                Throw New ArgumentException("value must be of type DBActionCommand.", "value")
            End If
        End Sub

        Protected Overrides Sub OnSet(ByVal index As Integer, ByVal oldValue As Object, ByVal newValue As Object)
            If newValue.GetType IsNot Type.GetType("RalvoRix.Data.DBActionCommand") Then
                Throw New ArgumentException("newValue must be of type DBActionCommand.", "newValue")
            End If
        End Sub

        Protected Overrides Sub OnValidate(ByVal value As Object)
            ' Runs first for every insert, set and remove. It replaces the base check without
            ' calling it, so a Nothing value reaches GetType and throws NullReferenceException
            ' rather than ArgumentNullException.
            If value.GetType IsNot Type.GetType("RalvoRix.Data.DBActionCommand") Then
                Throw New ArgumentException("value must be of type DBActionCommand.")
            End If
        End Sub
    End Class

    '=============================================================================
    '=============================================================================

End Namespace

' Concrete command that differs from its base only by starting with an empty
' DBParameterCollection, plus a typed list of such commands, which DBScalarPackage uses. The list
' wraps CollectionBase: the typed members pass through to List. The validate, insert, set and
' remove hooks each compare the runtime type with DBScalarCommand by identity and throw
' ArgumentException for anything else, including subclasses.
Namespace Data

    <Serializable()> _
    Public Class DBScalarCommand
        Inherits DBCommand

        Sub New()

            ' Keeps Parameters non-Nothing, so callers can add to it right after construction.
            Parameters = New DBParameterCollection

        End Sub
    End Class

    '=============================================================================
    '=============================================================================

    <Serializable()> _
    Public Class DBScalarCommandCollection
        Inherits CollectionBase

        ''' <summary>
        ''' An index outside 0 to Count-1 throws ArgumentOutOfRangeException; assignment is checked
        ''' by OnValidate and OnSet first.
        ''' </summary>
        Public Default Property Item(ByVal index As Integer) As DBScalarCommand
            Get
                Return CType(List(index), DBScalarCommand)
            End Get
            Set(ByVal Value As DBScalarCommand)
                List(index) = Value
            End Set
        End Property

        Public Function Add(ByVal value As DBScalarCommand) As Integer
            Return (List.Add(value))
        End Function

        ''' <summary>
        ''' Returns -1 when the instance is absent; a different command with identical settings does
        ''' not match.
        ''' </summary>
        Public Function IndexOf(ByVal value As DBScalarCommand) As Integer
            Return (List.IndexOf(value))
        End Function

        Public Sub Insert(ByVal index As Integer, ByVal value As DBScalarCommand)
            List.Insert(index, value)
        End Sub

        Public Sub Remove(ByVal value As DBScalarCommand)
            List.Remove(value)
        End Sub

        Public Function Contains(ByVal value As DBScalarCommand) As Boolean
            Return (List.Contains(value))
        End Function

        ''' <summary>
        ''' A DBActionCommand is also a DBCommand but fails this identity test, so command kinds
        ''' cannot be mixed in one list.
        ''' </summary>
        Protected Overrides Sub OnInsert(ByVal index As Integer, ByVal value As Object)
            If value.GetType IsNot Type.GetType("RalvoRix.Data.DBScalarCommand") Then
                Throw New ArgumentException("value must be of type DBScalarCommand.", "value")
            End If
        End Sub

        Protected Overrides Sub OnRemove(ByVal index As Integer, ByVal value As Object)
            If value.GetType IsNot Type.GetType("RalvoRix.Data.DBScalarCommand") Then
                Throw New ArgumentException("value must be of type DBScalarCommand.", "value")
            End If
        End Sub

        Protected Overrides Sub OnSet(ByVal index As Integer, ByVal oldValue As Object, ByVal newValue As Object)
            If newValue.GetType IsNot Type.GetType("RalvoRix.Data.DBScalarCommand") Then
                Throw New ArgumentException("newValue must be of type DBScalarCommand.", "newValue")
            End If
        End Sub

        ''' <summary>
        ''' Replaces the base check without calling it, so a Nothing value throws
        ''' NullReferenceException at GetType.
        ''' </summary>
        Protected Overrides Sub OnValidate(ByVal value As Object)
            If value.GetType IsNot Type.GetType("RalvoRix.Data.DBScalarCommand") Then
                Throw New ArgumentException("value must be of type DBScalarCommand.")
            End If
        End Sub

    End Class


End Namespace

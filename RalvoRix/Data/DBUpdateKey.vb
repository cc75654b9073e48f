' Names a key column on the source side and its counterpart on the destination side, with the one
' DbType they share, and provides a typed list of such key pairs. DBUpdateKey does not derive from
' MarshalByRefObject and holds plain values only. DBUpdateKeyCollection forwards typed calls to
' CollectionBase, whose hooks reject anything whose runtime type is not exactly DBUpdateKey. A
' Nothing value throws NullReferenceException at GetType in OnValidate.
Imports System.Data

Namespace Data

    <Serializable()> _
    Public Class DBUpdateKey

        Private _updateSourceKey As String
        Private _updateDestinationKey As String
        ''' <summary>
        ''' Exposed as UpdateKeyDataType; left unset, it is DbType's zero member, AnsiString.
        ''' </summary>
        Private _updateKeyType As DbType

        ''' <summary>
        ''' Both key names stay Nothing until they are set.
        ''' </summary>
        Sub New()

        End Sub


        ''' <summary>
        ''' Arguments go straight into the fields without checks, so Nothing, or identical source
        ''' and destination names, are accepted.
        ''' </summary>
        Sub New(ByVal SourceKeyName As String, ByVal DestinationKeyName As String, ByVal KeyType As DbType)

            _updateSourceKey = SourceKeyName
            _updateDestinationKey = DestinationKeyName
            _updateKeyType = KeyType

        End Sub

        Public Property UpdateSourceKey() As String
            Get
                Return _updateSourceKey
            End Get
            Set(ByVal Value As String)
                _updateSourceKey = Value
            End Set
        End Property

        Public Property UpdateDestinationKey() As String
            Get
                Return _updateDestinationKey
            End Get
            Set(ByVal Value As String)
                _updateDestinationKey = Value
            End Set
        End Property

        Public Property UpdateKeyDataType() As DbType
            Get
                Return _updateKeyType
            End Get
            Set(ByVal Value As DbType)
                _updateKeyType = Value
            End Set
        End Property

    End Class

    '=============================================================================
    '=============================================================================

    <Serializable()> _
    Public Class DBUpdateKeyCollection
        Inherits CollectionBase

        ''' <summary>
        ''' An out-of-range index throws from the inner list; assigning runs OnValidate and OnSet
        ''' before the slot changes.
        ''' </summary>
        Public Default Property Item(ByVal index As Integer) As DBUpdateKey
            Get
                Return CType(List(index), DBUpdateKey)
            End Get
            Set(ByVal Value As DBUpdateKey)
                List(index) = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns the index of the new key; duplicates, whether the same instance or the same
        ''' names, are not detected.
        ''' </summary>
        Public Function Add(ByVal value As DBUpdateKey) As Integer
            Return (List.Add(value))
        End Function

        Public Function IndexOf(ByVal value As DBUpdateKey) As Integer
            Return (List.IndexOf(value))
        End Function

        Public Sub Insert(ByVal index As Integer, ByVal value As DBUpdateKey)
            List.Insert(index, value)
        End Sub

        ''' <summary>
        ''' Removing a key that is not in the list makes CollectionBase throw ArgumentException.
        ''' </summary>
        Public Sub Remove(ByVal value As DBUpdateKey)
            List.Remove(value)
        End Sub

        ''' <summary>
        ''' True only for the very same instance; a new DBUpdateKey built with the same names
        ''' returns False.
        ''' </summary>
        Public Function Contains(ByVal value As DBUpdateKey) As Boolean
            Return (List.Contains(value))
        End Function

        Protected Overrides Sub OnInsert(ByVal index As Integer, ByVal value As Object)
            If value.GetType IsNot Type.GetType("RalvoRix.Data.DBUpdateKey") Then
                Throw New ArgumentException("value must be of type DBUpdateKey.", "value")
            End If
        End Sub

        Protected Overrides Sub OnRemove(ByVal index As Integer, ByVal value As Object)
            If value.GetType IsNot Type.GetType("RalvoRix.Data.DBUpdateKey") Then
                Throw New ArgumentException("value must be of type DBUpdateKey.", "value")
            End If
        End Sub

        ''' <summary>
        ''' Called after OnValidate has already tested the new value; oldValue is never inspected.
        ''' </summary>
        Protected Overrides Sub OnSet(ByVal index As Integer, ByVal oldValue As Object, ByVal newValue As Object)
            If newValue.GetType IsNot Type.GetType("RalvoRix.Data.DBUpdateKey") Then
                Throw New ArgumentException("newValue must be of type DBUpdateKey.", "newValue")
            End If
        End Sub

        Protected Overrides Sub OnValidate(ByVal value As Object)
            If value.GetType IsNot Type.GetType("RalvoRix.Data.DBUpdateKey") Then
                Throw New ArgumentException("value must be of type DBUpdateKey.")
            End If
        End Sub

    End Class


End Namespace

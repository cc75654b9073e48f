' Describes a named parent–child link between two tables, with the commands behind each side, key
' column name arrays and a Nested flag, together with a typed list of such links. DBRelation
' stores what it is given and derives nothing from it. DBRelationCollection is the Relations list
' that DBSelectPackage creates. Like the other lists it refuses anything whose runtime type is not
' exactly DBRelation, and it refuses Nothing by failing at GetType.
Namespace Data

    <Serializable()> _
    Public Class DBRelation
        Inherits MarshalByRefObject


        Private _name As String
        Private _parentTable As String
        ''' <summary>
        ''' The ChildTable property reads and writes this field.
        ''' </summary>
        Private _chilTable As String
        Private _parentCommand As String
        Private _childCommand As String
        ''' <summary>
        ''' Arrays are reference types, so the caller's array is held, not copied; changing one of
        ''' its elements afterwards changes this relation's key.
        ''' </summary>
        Private _primaryKey As String()
        Private _foreignKey As String()
        Private _nested As Boolean


        ''' <summary>
        ''' Leaves every field at its default: Nothing for the strings and arrays, and False for
        ''' Nested.
        ''' </summary>
        Sub New()

        End Sub

        ''' <summary>
        ''' Fills the name, both tables and both keys; ParentCommand, ChildCommand and Nested keep
        ''' their defaults. The key arrays are stored as passed, their lengths are not compared, and
        ''' Nothing is accepted for either.
        ''' </summary>
        Sub New(ByVal name As String, ByVal parentTable As String, ByVal childTable As String, ByVal primaryKey As String(), ByVal foreignKey As String())

            _name = name
            _parentTable = parentTable
            _chilTable = childTable
            _primaryKey = primaryKey
            _foreignKey = foreignKey


        End Sub

        Public Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal Value As String)
                _name = Value
            End Set
        End Property

        Public Property ParentTable() As String
            Get
                Return _parentTable
            End Get
            Set(ByVal Value As String)
                _parentTable = Value
            End Set
        End Property


        Public Property ChildTable() As String
            Get
                Return _chilTable
            End Get
            Set(ByVal Value As String)
                _chilTable = Value
            End Set
        End Property

        ''' <summary>
        ''' ParentCommand and ChildCommand are plain strings that no constructor assigns; they
        ''' change only through these setters.
        ''' </summary>
        Public Property ParentCommand() As String
            Get
                Return _parentCommand
            End Get
            Set(ByVal Value As String)
                _parentCommand = Value
            End Set
        End Property

        Public Property ChildCommand() As String
            Get
                Return _childCommand
            End Get
            Set(ByVal Value As String)
                _childCommand = Value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns the stored array itself, so callers can edit its elements in place
        ''' without going through the setter.
        ''' </summary>
        Public Property PrimaryKey() As String()
            Get
                Return _primaryKey
            End Get
            Set(ByVal Value As String())
                _primaryKey = Value
            End Set
        End Property

        Public Property ForeignKey() As String()
            Get
                Return _foreignKey
            End Get
            Set(ByVal Value As String())
                _foreignKey = Value
            End Set
        End Property

        ''' <summary>
        ''' False unless set here, including after the five-argument constructor.
        ''' </summary>
        Public Property Nested() As Boolean
            Get
                Return _nested
            End Get
            Set(ByVal Value As Boolean)
                _nested = Value
            End Set
        End Property

    End Class

    '=============================================================================
    '=============================================================================

    <Serializable()> _
    Public Class DBRelationCollection
        Inherits CollectionBase

        ''' <summary>
        ''' An out-of-range index throws from the inner list; assigning a non-DBRelation fails in
        ''' OnValidate before the slot changes.
        ''' </summary>
        Public Default Property Item(ByVal index As Integer) As DBRelation
            Get
                Return CType(List(index), DBRelation)
            End Get
            Set(ByVal Value As DBRelation)
                List(index) = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns the new index. Relations with the same Name are not detected as duplicates.
        ''' </summary>
        Public Function Add(ByVal value As DBRelation) As Integer
            Return (List.Add(value))
        End Function

        Public Function IndexOf(ByVal value As DBRelation) As Integer
            Return (List.IndexOf(value))
        End Function

        Public Sub Insert(ByVal index As Integer, ByVal value As DBRelation)
            List.Insert(index, value)
        End Sub

        Public Sub Remove(ByVal value As DBRelation)
            List.Remove(value)
        End Sub

        ''' <summary>
        ''' Uses the same instance only, since DBRelation does not override Equals.
        ''' </summary>
        Public Function Contains(ByVal value As DBRelation) As Boolean
            Return (List.Contains(value))
        End Function

        Protected Overrides Sub OnInsert(ByVal index As Integer, ByVal value As [Object])
            If value.GetType IsNot Type.GetType("RalvoRix.Data.DBRelation") Then
                Throw New ArgumentException("value must be of type DBRelation.", "value")
            End If
        End Sub

        Protected Overrides Sub OnRemove(ByVal index As Integer, ByVal value As [Object])
            If value.GetType IsNot Type.GetType("RalvoRix.Data.DBRelation") Then
                Throw New ArgumentException("value must be of type DBRelation.", "value")
            End If
        End Sub

        Protected Overrides Sub OnSet(ByVal index As Integer, ByVal oldValue As [Object], ByVal newValue As [Object])
            If newValue.GetType IsNot Type.GetType("RalvoRix.Data.DBRelation") Then
                Throw New ArgumentException("newValue must be of type DBRelation.", "newValue")
            End If
        End Sub

        ''' <summary>
        ''' Does not call the base check, so Nothing reaches GetType and throws
        ''' NullReferenceException before any insert, set or remove.
        ''' </summary>
        Protected Overrides Sub OnValidate(ByVal value As [Object])
            If value.GetType IsNot Type.GetType("RalvoRix.Data.DBRelation") Then
                Throw New ArgumentException("value must be of type DBRelation.")
            End If
        End Sub

    End Class


End Namespace

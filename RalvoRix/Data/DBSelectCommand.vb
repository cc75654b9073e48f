Namespace Data

    ''' <summary>
    ''' Select command description that also carries optional insert, update and delete action
    ''' commands alongside the query.
    ''' </summary>
    <Serializable()> _
    Public Class DBSelectCommand
        Inherits DBCommand

        Sub New()

            ' Parameters is given a new, empty DBParameterCollection here, so callers can add
            ' parameters straight after construction without checking for Nothing.
            Parameters = New DBParameterCollection

        End Sub


        ''' <summary>
        ''' 0 until set.
        ''' </summary>
        Private _maxRecords As Integer
        Private _tableName As String
        Private _fillSchema As Boolean
        Private _readOnly As Boolean
        ''' <summary>
        ''' These three stay Nothing unless assigned. The constructor creates only Parameters.
        ''' </summary>
        Private _insertCommand As DBActionCommand
        Private _updateCommand As DBActionCommand
        Private _deleteCommand As DBActionCommand

        ''' <summary>
        ''' Brackets are needed because ReadOnly is a VB keyword.
        ''' </summary>
        Property [ReadOnly]() As Boolean
            Get
                Return _readOnly
            End Get
            Set(ByVal Value As Boolean)
                _readOnly = Value
            End Set
        End Property

        ''' <summary>
        ''' False until set.
        ''' </summary>
        Property FillSchema() As Boolean
            Get
                Return _fillSchema
            End Get
            Set(ByVal Value As Boolean)
                _fillSchema = Value
            End Set
        End Property

        ''' <summary>
        ''' MaxRecords takes any Integer, including 0 and negative values, and nothing here gives
        ''' those values a meaning or checks the range.
        ''' </summary>
        Property MaxRecords() As Integer
            Get
                Return _maxRecords
            End Get
            Set(ByVal Value As Integer)
                _maxRecords = Value
            End Set
        End Property

        ''' <summary>
        ''' Nothing until set.
        ''' </summary>
        Property TableName() As String
            Get
                Return Me._tableName
            End Get
            Set(ByVal value As String)
                Me._tableName = value
            End Set
        End Property

        ''' <summary>
        ''' Stored by reference. One DBActionCommand can serve several selects, and edits to it show
        ''' in each.
        ''' </summary>
        Property InsertCommand() As DBActionCommand
            Get
                Return _insertCommand
            End Get
            Set(ByVal Value As DBActionCommand)
                _insertCommand = Value
            End Set
        End Property

        ''' <summary>
        ''' While UpdateCommand or DeleteCommand is Nothing, the select carries no action for that
        ''' kind of change, and assigning Nothing again clears a command that was set.
        ''' </summary>
        Property UpdateCommand() As DBActionCommand
            Get
                Return _updateCommand
            End Get
            Set(ByVal Value As DBActionCommand)
                _updateCommand = Value
            End Set
        End Property

        Property DeleteCommand() As DBActionCommand
            Get
                Return _deleteCommand
            End Get
            Set(ByVal Value As DBActionCommand)
                _deleteCommand = Value
            End Set
        End Property

    End Class

    '=============================================================================
    '=============================================================================

    <Serializable()> _
    Public Class DBSelectCommandCollection
        Inherits CollectionBase

        ''' <summary>
        ''' Reads cast with CType, and OnValidate admits only exact DBSelectCommand instances, so
        ''' the cast cannot fail for an entry in range; an index outside 0 to Count - 1 throws
        ''' ArgumentOutOfRangeException from the list.
        ''' </summary>
        Public Default Property Item(ByVal index As Integer) As DBSelectCommand
            Get
                Return CType(List(index), DBSelectCommand)
            End Get
            Set(ByVal Value As DBSelectCommand)
                List(index) = Value
            End Set
        End Property

        ''' <summary>
        ''' Add returns the zero-based position of the new entry, for example 2 after two earlier
        ''' Adds, and the same instance can be added more than once.
        ''' </summary>
        Public Function Add(ByVal value As DBSelectCommand) As Integer
            Return (List.Add(value))
        End Function

        ''' <summary>
        ''' IndexOf returns -1 when the instance is absent, and matching goes through Equals, which
        ''' this class does not override.
        ''' </summary>
        Public Function IndexOf(ByVal value As DBSelectCommand) As Integer
            Return (List.IndexOf(value))
        End Function

        Public Sub Insert(ByVal index As Integer, ByVal value As DBSelectCommand)
            List.Insert(index, value)
        End Sub

        ''' <summary>
        ''' CollectionBase throws ArgumentException when the value is not in the list; otherwise
        ''' only the first matching entry is removed.
        ''' </summary>
        Public Sub Remove(ByVal value As DBSelectCommand)
            List.Remove(value)
        End Sub

        Public Function Contains(ByVal value As DBSelectCommand) As Boolean
            Return (List.Contains(value))
        End Function

        ''' <summary>
        ''' Exact-type check: a subclass of DBSelectCommand is refused, and Nothing fails on
        ''' GetType.
        ''' </summary>
        Protected Overrides Sub OnInsert(ByVal index As Integer, ByVal value As [Object])
            If value.GetType IsNot Type.GetType("RalvoRix.Data.DBSelectCommand") Then
                Throw New ArgumentException("value must be of type DBSelectCommand.", "value")
            End If
        End Sub

        ''' <summary>
        ''' CollectionBase calls OnValidate before OnRemove with the same test, so by the time this
        ''' runs the value has already passed it and this check cannot change the outcome.
        ''' </summary>
        Protected Overrides Sub OnRemove(ByVal index As Integer, ByVal value As [Object])
            If value.GetType IsNot Type.GetType("RalvoRix.Data.DBSelectCommand") Then
                Throw New ArgumentException("value must be of type DBSelectCommand.", "value")
            End If
        End Sub

        ''' <summary>
        ''' Only the new value is checked; the entry being replaced is not examined, and Item's
        ''' setter reaches here after OnValidate.
        ''' </summary>
        Protected Overrides Sub OnSet(ByVal index As Integer, ByVal oldValue As [Object], ByVal newValue As [Object])
            If newValue.GetType IsNot Type.GetType("RalvoRix.Data.DBSelectCommand") Then
                Throw New ArgumentException("newValue must be of type DBSelectCommand.", "newValue")
            End If
        End Sub

        ''' <summary>
        ''' The comparison depends on Type.GetType finding this exact name in the calling assembly
        ''' or mscorlib, so renaming the class or namespace without changing the string makes every
        ''' value fail this check.
        ''' </summary>
        Protected Overrides Sub OnValidate(ByVal value As [Object])
            If value.GetType IsNot Type.GetType("RalvoRix.Data.DBSelectCommand") Then
                Throw New ArgumentException("value must be of type DBSelectCommand.")
            End If
        End Sub
    End Class

    '=============================================================================
    '=============================================================================

End Namespace

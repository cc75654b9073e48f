' Describes how one source field maps to one destination field, with a DbType and a list of DBRule
' entries, plus a typed list of such mappings. The rule list comes from a field initializer, so it
' starts empty rather than Nothing. Only the four-argument constructor or the DBRules setter can
' put another list, or Nothing, there. The collection forwards typed calls to CollectionBase, and
' its hooks reject any object whose runtime type is not exactly DBFieldMapping.
Imports System.Data

Namespace Data

    <Serializable()> _
    Public Class DBFieldMapping
        Inherits MarshalByRefObject


        Private _sourceFieldName As String
        Private _destinationFieldName As String
        ''' <summary>
        ''' Left unset, it holds DbType's zero member, AnsiString.
        ''' </summary>
        Private _fieldDataType As DbType
        ''' <summary>
        ''' The initializer runs before any constructor body, so each instance starts with its own
        ''' empty rule list.
        ''' </summary>
        Private _dbRules As New DBRuleCollection

        ''' <summary>
        ''' Leaves both field names Nothing until they are set through the properties.
        ''' </summary>
        Sub New()

        End Sub

        Sub New(ByVal SourceField As String, _
                        ByVal DestinationField As String, _
                        ByVal FieldType As DbType)

            _sourceFieldName = SourceField
            _destinationFieldName = DestinationField
            _fieldDataType = FieldType

        End Sub

        ''' <summary>
        ''' The argument order differs from the three-argument form: the rule list comes before the
        ''' type. The collection passed in is kept by reference and replaces the one the initializer
        ''' made, so later edits by the caller show through DBRules, and passing Nothing leaves no
        ''' rule list.
        ''' </summary>
        Sub New(ByVal SourceField As String, _
                       ByVal DestinationField As String, _
                       ByVal DBRules As DBRuleCollection, _
                       ByVal FieldType As DbType)

            _sourceFieldName = SourceField
            _destinationFieldName = DestinationField
            _fieldDataType = FieldType
            _dbRules = DBRules

        End Sub

        Public Property DestinationFieldName() As String
            Get
                Return _destinationFieldName
            End Get
            Set(ByVal Value As String)
                _destinationFieldName = Value
            End Set
        End Property

        Public Property SourceFieldName() As String
            Get
                Return _sourceFieldName
            End Get
            Set(ByVal Value As String)
                _sourceFieldName = Value
            End Set
        End Property

        Public Property FieldDataType() As DbType
            Get
                Return _fieldDataType
            End Get
            Set(ByVal Value As DbType)
                _fieldDataType = Value
            End Set
        End Property

        Public Property DBRules() As DBRuleCollection
            Get
                Return _dbRules
            End Get
            Set(ByVal Value As DBRuleCollection)
                _dbRules = Value
            End Set
        End Property

    End Class

    '=============================================================================
    '=============================================================================

    <Serializable()> _
    Public Class DBFieldMappingCollection
        Inherits CollectionBase


        ''' <summary>
        ''' An out-of-range index throws from the inner list; an assignment is checked by OnValidate
        ''' and then OnSet before it takes effect.
        ''' </summary>
        Public Default Property Item(ByVal index As Integer) As DBFieldMapping
            Get
                Return CType(List(index), DBFieldMapping)
            End Get
            Set(ByVal Value As DBFieldMapping)
                List(index) = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns the index of the new item. The same mapping object can be added more than once,
        ''' because nothing checks for duplicates.
        ''' </summary>
        Public Function Add(ByVal value As DBFieldMapping) As Integer
            Return (List.Add(value))
        End Function

        Public Function IndexOf(ByVal value As DBFieldMapping) As Integer
            Return (List.IndexOf(value))
        End Function

        Public Sub Insert(ByVal index As Integer, ByVal value As DBFieldMapping)
            List.Insert(index, value)
        End Sub

        Public Sub Remove(ByVal value As DBFieldMapping)
            List.Remove(value)
        End Sub

        ''' <summary>
        ''' Matches only the same instance, since DBFieldMapping does not override Equals; a
        ''' separate mapping with identical names returns False.
        ''' </summary>
        Public Function Contains(ByVal value As DBFieldMapping) As Boolean
            Return (List.Contains(value))
        End Function

        Protected Overrides Sub OnInsert(ByVal index As Integer, _
ByVal value As [Object])
            If value.GetType IsNot Type.GetType("RalvoRix.Data.DBFieldMapping") Then
                Throw New ArgumentException _
                    ("value must be of type DBFieldMapping.", "value")
            End If
        End Sub

        Protected Overrides Sub OnRemove(ByVal index As Integer, _
ByVal value As [Object])
            If value.GetType IsNot Type.GetType("RalvoRix.Data.DBFieldMapping") Then
                Throw New ArgumentException _
                    ("value must be of type DBFieldMapping.", "value")
            End If
        End Sub

        Protected Overrides Sub OnSet(ByVal index As Integer, _
ByVal oldValue As [Object], ByVal newValue As [Object])
            If newValue.GetType IsNot Type.GetType("RalvoRix.Data.DBFieldMapping") Then
                Throw New ArgumentException _
                    ("newValue must be of type DBFieldMapping.", "newValue")
            End If
        End Sub

        ''' <summary>
        ''' Runs ahead of the insert, set and remove hooks. Unlike the base version it does not
        ''' screen out Nothing, so a Nothing value throws NullReferenceException at GetType.
        ''' </summary>
        Protected Overrides Sub OnValidate(ByVal value As [Object])
            If value.GetType IsNot Type.GetType("RalvoRix.Data.DBFieldMapping") Then
                Throw New ArgumentException _
                    ("value must be of type DBFieldMapping.")
            End If
        End Sub

    End Class


End Namespace

Imports System.Data
Imports RalvoRix.Enum.EnumerationService

Namespace Data

    ''' <summary>
    ''' Describes moving rows from a source command or table into TableName through field mappings.
    ''' It does not derive from DBCommand, so connection, provider, timeout and transaction settings
    ''' are declared again here.
    ''' </summary>
    <Serializable()> _
    Public Class DBTransferCommand
        Inherits MarshalByRefObject

        ''' <summary>
        ''' TableName is the destination, while SourceTable and SourceCommand are two separate
        ''' sources; no code here prefers one or checks that only one is set.
        ''' </summary>
        Private _tableName As String
        ''' <summary>
        ''' Nothing until assigned. Nothing here creates the table.
        ''' </summary>
        Private _failedRecords As DataTable
        ''' <summary>
        ''' Nothing until set.
        ''' </summary>
        Private _sourceCommand As DBSelectCommand
        Private _sourceTable As String
        ''' <summary>
        ''' ConnectionString and ProviderType belong to this transfer alone, since a SourceCommand
        ''' carries its own settings and nothing here copies values between the two.
        ''' </summary>
        Private _connectionString As String
        ''' <summary>
        ''' Field initialisers run before the constructor body, so FieldMappings and UpdateKeys
        ''' start as empty collections rather than Nothing.
        ''' </summary>
        Private _fieldMappings As New DBFieldMappingCollection
        Private _provider As ProviderEnum
        Private _useTransaction As Boolean
        Private _dateCreated As Date
        Private _author As String
        Private _description As String
        Private _name As String
        Private _updateData As Boolean
        ''' <summary>
        ''' Both collections are created per instance, so two transfers share a mapping or key list
        ''' only if one is assigned to the other through the property setters.
        ''' </summary>
        Private _updateKeys As New DBUpdateKeyCollection
        ''' <summary>
        ''' 0 until set.
        ''' </summary>
        Private _commandTimeout As Integer

        Sub New()

            ' Restates the Boolean default, so UpdateData is False after construction either way.
            _updateData = False

        End Sub

        ''' <summary>
        ''' Spelled CommandTimeout here but CommandTimeOut on DBCommand. VB ignores the case;
        ''' reflection-based code does not.
        ''' </summary>
        Public Property CommandTimeout() As Integer
            Get
                Return _commandTimeout
            End Get
            Set(ByVal Value As Integer)
                _commandTimeout = Value
            End Set
        End Property

        Public Property Description() As String
            Get
                Return _description
            End Get
            Set(ByVal Value As String)
                _description = Value
            End Set
        End Property

        ''' <summary>
        ''' SourceCommand is stored by reference, so later edits to that DBSelectCommand, including
        ''' its Parameters, show here, and one select can feed several transfers.
        ''' </summary>
        Public Property SourceCommand() As DBSelectCommand
            Get
                Return _sourceCommand
            End Get
            Set(ByVal Value As DBSelectCommand)
                _sourceCommand = Value
            End Set
        End Property

        Public Property TableName() As String
            Get
                Return _tableName
            End Get
            Set(ByVal Value As String)
                _tableName = Value
            End Set
        End Property

        Public Property SourceTable() As String
            Get
                Return _sourceTable
            End Get
            Set(ByVal Value As String)
                _sourceTable = Value
            End Set
        End Property

        ''' <summary>
        ''' FailedRecords returns the stored DataTable itself, so rows added through the getter land
        ''' in the table the caller assigned, and assigning Nothing clears it.
        ''' </summary>
        Public Property FailedRecords() As DataTable
            Get
                Return _failedRecords
            End Get
            Set(ByVal Value As DataTable)
                _failedRecords = Value
            End Set
        End Property

        Public Property DateCreated() As Date
            Get
                Return _dateCreated
            End Get
            Set(ByVal Value As Date)
                _dateCreated = Value
            End Set
        End Property

        Public Property Author() As String
            Get
                Return _author
            End Get
            Set(ByVal Value As String)
                _author = Value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal Value As String)
                _name = Value
            End Set
        End Property

        Public Property UseTransaction() As Boolean
            Get
                Return _useTransaction
            End Get
            Set(ByVal Value As Boolean)
                _useTransaction = Value
            End Set
        End Property

        Public Property ConnectionString() As String
            Get
                Return _connectionString
            End Get
            Set(ByVal Value As String)
                _connectionString = Value
            End Set
        End Property

        ''' <summary>
        ''' Replacing the collection drops the initial empty one. Assigning Nothing is accepted.
        ''' </summary>
        Public Property FieldMappings() As DBFieldMappingCollection
            Get
                ' The getter hands out the live collection, so callers add mappings through it
                ' directly. After FieldMappings is set to Nothing the getter returns Nothing and
                ' such calls throw NullReferenceException.
                Return _fieldMappings
            End Get
            Set(ByVal Value As DBFieldMappingCollection)
                _fieldMappings = Value
            End Set
        End Property

        ''' <summary>
        ''' Backed by _provider. The property name matches DBCommand.ProviderType.
        ''' </summary>
        Public Property ProviderType() As ProviderEnum
            Get
                Return _provider
            End Get
            Set(ByVal Value As ProviderEnum)
                _provider = Value
            End Set
        End Property

        ''' <summary>
        ''' UpdateData and UpdateKeys are independent: setting UpdateData True adds no keys, and an
        ''' empty UpdateKeys stays empty.
        ''' </summary>
        Public Property UpdateData() As Boolean
            Get
                Return _updateData
            End Get
            Set(ByVal Value As Boolean)
                _updateData = Value
            End Set
        End Property

        ''' <summary>
        ''' Replacing the collection drops the initial empty one. Assigning Nothing is accepted.
        ''' </summary>
        Public Property UpdateKeys() As DBUpdateKeyCollection
            Get
                Return _updateKeys
            End Get
            Set(ByVal Value As DBUpdateKeyCollection)
                _updateKeys = Value
            End Set
        End Property

    End Class

    '=============================================================================
    '=============================================================================

    <Serializable()> _
    Public Class DBTransferCommandCollection
        Inherits CollectionBase

        ''' <summary>
        ''' Reads cast each entry with CType, and OnValidate keeps only exact DBTransferCommand
        ''' instances, so the cast holds for any index from 0 to Count - 1.
        ''' </summary>
        Public Default Property Item(ByVal index As Integer) As DBTransferCommand
            Get
                Return CType(List(index), DBTransferCommand)
            End Get
            Set(ByVal Value As DBTransferCommand)
                List(index) = Value
            End Set
        End Property

        ''' <summary>
        ''' Add returns the new entry's index, 0 for the first transfer and 1 for the second, and
        ''' the same instance can be added twice.
        ''' </summary>
        Public Function Add(ByVal value As DBTransferCommand) As Integer
            Return (List.Add(value))
        End Function

        Public Function IndexOf(ByVal value As DBTransferCommand) As Integer
            Return (List.IndexOf(value))
        End Function

        ''' <summary>
        ''' Insert accepts an index from 0 to Count, and inserting at Count appends; any other index
        ''' throws ArgumentOutOfRangeException before the type check runs.
        ''' </summary>
        Public Sub Insert(ByVal index As Integer, ByVal value As DBTransferCommand)
            List.Insert(index, value)
        End Sub

        ''' <summary>
        ''' CollectionBase throws ArgumentException when the instance is not in the list; otherwise
        ''' only its first occurrence is removed.
        ''' </summary>
        Public Sub Remove(ByVal value As DBTransferCommand)
            List.Remove(value)
        End Sub

        ''' <summary>
        ''' Contains and IndexOf compare with Equals, which DBTransferCommand does not override, so
        ''' only the same instance matches and a matching name or table is not enough.
        ''' </summary>
        Public Function Contains(ByVal value As DBTransferCommand) As Boolean
            Return (List.Contains(value))
        End Function

        ''' <summary>
        ''' Exact-type check: subclasses and Nothing are refused.
        ''' </summary>
        Protected Overrides Sub OnInsert(ByVal index As Integer, ByVal value As [Object])
            If value.GetType IsNot Type.GetType("RalvoRix.Data.DBTransferCommand") Then
                Throw New ArgumentException("value must be of type DBTransferCommand.", "value")
            End If
        End Sub

        ''' <summary>
        ''' OnRemove also runs for RemoveAt, after OnValidate has already applied the same test to
        ''' the entry, so this check never throws on its own.
        ''' </summary>
        Protected Overrides Sub OnRemove(ByVal index As Integer, ByVal value As [Object])
            If value.GetType IsNot Type.GetType("RalvoRix.Data.DBTransferCommand") Then
                Throw New ArgumentException("value must be of type DBTransferCommand.", "value")
            End If
        End Sub

        Protected Overrides Sub OnSet(ByVal index As Integer, ByVal oldValue As [Object], ByVal newValue As [Object])
            If newValue.GetType IsNot Type.GetType("RalvoRix.Data.DBTransferCommand") Then
                Throw New ArgumentException("newValue must be of type DBTransferCommand.", "newValue")
            End If
        End Sub

        ''' <summary>
        ''' OnValidate runs before every insert, set and remove on List, and passing Nothing makes
        ''' value.GetType throw NullReferenceException rather than the ArgumentException below.
        ''' </summary>
        Protected Overrides Sub OnValidate(ByVal value As [Object])
            ' The string must stay equal to this class's full name, since renaming the class or
            ' namespace without updating it makes Type.GetType return Nothing and every value fail
            ' this test.
            If value.GetType IsNot Type.GetType("RalvoRix.Data.DBTransferCommand") Then
                Throw New ArgumentException("value must be of type DBTransferCommand.")
            End If
        End Sub
    End Class


End Namespace

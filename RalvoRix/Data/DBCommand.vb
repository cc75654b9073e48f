' Abstract base holding the settings shared by the command kinds: identity and descriptive
' metadata, where and how to run the text, its parameters, and transaction flags. Each property is
' a plain get/set over a private field, with no validation, conversion or side effect. Any rule
' about which values are valid is therefore left to the code that reads these commands.
Imports RalvoRix.Enum.EnumerationService

Namespace Data

    ''' <summary>
    ''' Serializable lets a formatter persist the object. MarshalByRefObject makes remoting pass it
    ''' by proxy across application-domain boundaries. MustInherit means only subclasses can be
    ''' created.
    ''' </summary>
    <Serializable()> _
    Public MustInherit Class DBCommand
        Inherits MarshalByRefObject

        Private _name As String
        Private _connectionString As String
        Private _commandText As String
        Private _commandType As CommandEnum
        ''' <summary>
        ''' Starts at 0 and accepts any Integer, including negatives, because the setter does not
        ''' check it.
        ''' </summary>
        Private _commandTimeOut As Integer
        Private _providerType As ProviderEnum
        ''' <summary>
        ''' Not created here. DBActionCommand, DBBatchCommand and DBScalarCommand each create an
        ''' empty list in their constructors; a subclass that does not would expose Nothing.
        ''' </summary>
        Private _parameters As DBParameterCollection
        Private _useTransaction As Boolean
        Private _transactionStatus As TransactionStatus
        ''' <summary>
        ''' Holds Date.MinValue until a caller sets it; nothing stamps it at construction.
        ''' </summary>
        Private _dateCreated As Date
        Private _author As String
        Private _description As String

        Public Property Description() As String
            Get
                Return _description
            End Get
            Set(ByVal Value As String)
                _description = Value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return Me._name
            End Get
            Set(ByVal Value As String)
                Me._name = Value
            End Set
        End Property

        Public Property ConnectionString() As String
            Get
                Return (_connectionString)
            End Get
            Set(ByVal Value As String)
                _connectionString = Value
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

        Public Property CommandType() As CommandEnum
            Get
                Return _commandType
            End Get
            Set(ByVal Value As CommandEnum)
                _commandType = Value
            End Set
        End Property

        ''' <summary>
        ''' Used as a single string by most command kinds; DBBatchCommand hides it with a
        ''' string-list property of the same name.
        ''' </summary>
        Public Property CommandText() As String
            Get
                Return _commandText
            End Get
            Set(ByVal Value As String)
                _commandText = Value
            End Set
        End Property

        Public Property CommandTimeOut() As Integer
            Get
                Return _commandTimeOut
            End Get
            Set(ByVal Value As Integer)
                _commandTimeOut = Value
            End Set
        End Property

        Public Property ProviderType() As ProviderEnum
            Get
                Return _providerType
            End Get
            Set(ByVal Value As ProviderEnum)
                _providerType = Value
            End Set
        End Property

        Public Property Parameters() As DBParameterCollection
            Get
                Return _parameters
            End Get
            Set(ByVal Value As DBParameterCollection)
                _parameters = Value
            End Set
        End Property

        ''' <summary>
        ''' UseTransaction and TransactionStatus are stored independently; setting one never changes
        ''' the other.
        ''' </summary>
        Public Property UseTransaction() As Boolean
            Get
                Return _useTransaction
            End Get
            Set(ByVal Value As Boolean)
                _useTransaction = Value
            End Set
        End Property

        Public Property TransactionStatus() As TransactionStatus
            Get
                Return _transactionStatus
            End Get
            Set(ByVal Value As TransactionStatus)
                _transactionStatus = Value
            End Set
        End Property

    End Class

End Namespace

Imports RalvoRix.Data

Namespace Data

    ''' <summary>
    ''' Shared header for every package kind.
    ''' </summary>
    <Serializable()> _
    Public MustInherit Class DBPackage
        Inherits MarshalByRefObject


        ''' <summary>
        ''' Name, Author and Description stay Nothing until set, and no setter here trims, checks or
        ''' rejects a value, so an empty string and Nothing are both kept as given.
        ''' </summary>
        Private _name As String
        Private _dateCreated As Date
        Private _author As String
        Private _description As String
        ''' <summary>
        ''' Only the SingleProvider property reads or writes this flag, and nothing in this class
        ''' acts on its value.
        ''' </summary>
        Private _singleProvider As Boolean


        ''' <summary>
        ''' Each property here is a plain pass-through to its field, so the last assignment wins and
        ''' reading never changes state.
        ''' </summary>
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
                Return _name
            End Get
            Set(ByVal Value As String)
                _name = Value
            End Set
        End Property


        ''' <summary>
        ''' Date.MinValue until set.
        ''' </summary>
        Public Property DateCreated() As Date
            Get
                ' Date is a value type, so the caller gets a copy and cannot change the stored
                ' date through the returned value.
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


        ''' <summary>
        ''' False unless set. Every package subclass shown here sets it True in its constructor.
        ''' </summary>
        Public Property SingleProvider() As Boolean
            Get
                Return _singleProvider
            End Get
            Set(ByVal Value As Boolean)
                _singleProvider = Value
            End Set
        End Property

    End Class

End Namespace

' Maps the FenteDor/ExceptionLog configuration section onto typed properties: two section-level
' attributes and four child elements that share one element type. Every property reads and writes
' through the base indexer, keyed by the name in its ConfigurationProperty attribute, so that key
' and the attribute name must stay identical. Because all four elements use
' ExceptionLogSectionHandler, each accepts the full set of database, XML, event-log and mail
' attributes. Which of them matter depends on the reader; the log-table classes read only
' DatabaseLog's ConnectionString and LogTable.
Imports System.Configuration

''' <summary>
''' Maps the FenteDor/ExceptionLog configuration section. All flags, including Enable and the
''' subscribe settings, are kept as text, so callers compare strings rather than booleans.
''' </summary>
Public Class ExceptionLogHandler
    Inherits ConfigurationSection

#Region "Properties"

    ''' <summary>
    ''' Optional and returned as raw attribute text with no parsing here, so "True" and "true"
    ''' remain different values.
    ''' </summary>
    <ConfigurationProperty("Enable", IsRequired:=False)> _
    Public Property Enable() As String
        Get
            Return CType(Me("Enable"), String)
        End Get
        Set(ByVal value As String)
            Me("Enable") = value
        End Set
    End Property

    ''' <summary>
    ''' Optional section-level text. The log-table classes do not read it; their Environment column
    ''' is filled from a caller-supplied argument.
    ''' </summary>
    <ConfigurationProperty("Environment", IsRequired:=False)> _
    Public Property Environment() As String
        Get
            Return CType(Me("Environment"), String)
        End Get
        Set(ByVal value As String)
            Me("Environment") = value
        End Set
    End Property

    ''' <summary>
    ''' This is the element DLOleDbLogTable and DLSqlLogTable read for their connection string and
    ''' table name on every command.
    ''' </summary>
    <ConfigurationProperty("DatabaseLog")> _
    Public Property DatabaseLog() As ExceptionLogSectionHandler
        Get
            Return CType(Me("DatabaseLog"), ExceptionLogSectionHandler)
        End Get
        Set(ByVal value As ExceptionLogSectionHandler)
            Me("DatabaseLog") = value
        End Set
    End Property

    ''' <summary>
    ''' Same element type as DatabaseLog, so any of the shared attributes may be set on it.
    ''' </summary>
    <ConfigurationProperty("XmlLog")> _
    Public Property XmlLog() As ExceptionLogSectionHandler
        Get
            Return CType(Me("XmlLog"), ExceptionLogSectionHandler)
        End Get
        Set(ByVal value As ExceptionLogSectionHandler)
            Me("XmlLog") = value
        End Set
    End Property

    ''' <summary>
    ''' Same shared element type as the other three child elements.
    ''' </summary>
    <ConfigurationProperty("EventLog")> _
    Public Property EventLog() As ExceptionLogSectionHandler
        Get
            Return CType(Me("EventLog"), ExceptionLogSectionHandler)
        End Get
        Set(ByVal value As ExceptionLogSectionHandler)
            Me("EventLog") = value
        End Set
    End Property

    ''' <summary>
    ''' Same shared element type as the other three child elements.
    ''' </summary>
    <ConfigurationProperty("EmailLog")> _
    Public Property EmailLog() As ExceptionLogSectionHandler
        Get
            Return CType(Me("EmailLog"), ExceptionLogSectionHandler)
        End Get
        Set(ByVal value As ExceptionLogSectionHandler)
            Me("EmailLog") = value
        End Set
    End Property

#End Region

#Region "ExceptionLogSectionHandler Inner Class"

    ''' <summary>
    ''' This one element type serves all four child elements. Every attribute is optional and held
    ''' as a string, so an element may carry attributes that no reader uses.
    ''' </summary>
    Public Class ExceptionLogSectionHandler
        Inherits ConfigurationElement

#Region "Properties"

        ''' <summary>
        ''' Kept as text like the other subscribe flags; any comparison happens wherever it is read.
        ''' </summary>
        <ConfigurationProperty("DBSubscribe", IsRequired:=False)> _
        Public Property DBSubscribe() As String
            Get
                Return CType(Me("DBSubscribe"), String)
            End Get
            Set(ByVal value As String)
                Me("DBSubscribe") = value
            End Set
        End Property

        <ConfigurationProperty("Provider", IsRequired:=False)> _
        Public Property Provider() As String
            Get
                Return CType(Me("Provider"), String)
            End Get
            Set(ByVal value As String)
                Me("Provider") = value
            End Set
        End Property

        ''' <summary>
        ''' Passed unchanged to a new OleDbConnection or SqlConnection for each log-table command,
        ''' so its format must suit whichever class is used.
        ''' </summary>
        <ConfigurationProperty("ConnectionString", IsRequired:=False)> _
        Public Property ConnectionString() As String
            Get
                Return CType(Me("ConnectionString"), String)
            End Get
            Set(ByVal value As String)
                Me("ConnectionString") = value
            End Set
        End Property

        ''' <summary>
        ''' Concatenated directly into the SQL text of every log-table command as the table name.
        ''' </summary>
        <ConfigurationProperty("LogTable", IsRequired:=False)> _
        Public Property LogTable() As String
            Get
                Return CType(Me("LogTable"), String)
            End Get
            Set(ByVal value As String)
                Me("LogTable") = value
            End Set
        End Property

        <ConfigurationProperty("XmlSubscribe", IsRequired:=False)> _
        Public Property XmlSubscribe() As String
            Get
                Return CType(Me("XmlSubscribe"), String)
            End Get
            Set(ByVal value As String)
                Me("XmlSubscribe") = value
            End Set
        End Property

        <ConfigurationProperty("XmlFilePath", IsRequired:=False)> _
        Public Property XmlFilePath() As String
            Get
                Return CType(Me("XmlFilePath"), String)
            End Get
            Set(ByVal value As String)
                Me("XmlFilePath") = value
            End Set
        End Property

        <ConfigurationProperty("EventLogSubscribe", IsRequired:=False)> _
        Public Property EventLogSubscribe() As String
            Get
                Return CType(Me("EventLogSubscribe"), String)
            End Get
            Set(ByVal value As String)
                Me("EventLogSubscribe") = value
            End Set
        End Property

        <ConfigurationProperty("EventLogApplication", IsRequired:=False)> _
        Public Property EventLogApplication() As String
            Get
                Return CType(Me("EventLogApplication"), String)
            End Get
            Set(ByVal value As String)
                Me("EventLogApplication") = value
            End Set
        End Property

        <ConfigurationProperty("EmailSubscribe", IsRequired:=False)> _
        Public Property EmailSubscribe() As String
            Get
                Return CType(Me("EmailSubscribe"), String)
            End Get
            Set(ByVal value As String)
                Me("EmailSubscribe") = value
            End Set
        End Property

        ''' <summary>
        ''' The brackets are needed because To is a Visual Basic keyword; the configuration key
        ''' itself is plain "To".
        ''' </summary>
        <ConfigurationProperty("To", IsRequired:=False)> _
        Public Property [To]() As String
            Get
                Return CType(Me("To"), String)
            End Get
            Set(ByVal value As String)
                Me("To") = value
            End Set
        End Property

        <ConfigurationProperty("From", IsRequired:=False)> _
        Public Property From() As String
            Get
                Return CType(Me("From"), String)
            End Get
            Set(ByVal value As String)
                Me("From") = value
            End Set
        End Property

        <ConfigurationProperty("Subject", IsRequired:=False)> _
        Public Property Subject() As String
            Get
                Return CType(Me("Subject"), String)
            End Get
            Set(ByVal value As String)
                Me("Subject") = value
            End Set
        End Property

        <ConfigurationProperty("Host", IsRequired:=False)> _
        Public Property Host() As String
            Get
                Return CType(Me("Host"), String)
            End Get
            Set(ByVal value As String)
                Me("Host") = value
            End Set
        End Property

#End Region

    End Class

#End Region

End Class

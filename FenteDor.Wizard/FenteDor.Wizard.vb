Option Explicit On
Option Strict On

Imports System
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Xml.XPath
Imports System.Xml.Xsl
Imports System.Collections.Generic
Imports Csla

#Region " DataSource Manager "
#Region " DataSource "

''' <summary>
''' The datasource manager is the object used to define each desired object.
''' A datasource manager is defined for each any business object a designer needs that the framework does not support
''' </summary>
''' <remarks></remarks>
<Serializable(), XmlRoot("DataSource")> _
Public Class DataSourceManager

  '   'Name of the datasource being defined
  Public Name As String
  'Name of the project being modified. 
  Public ProjectName As String
  '  'Date the datasource was created
  Public DateCreated As Date
  'Author: person creating datasource
  Public Author As String
  'Description of the datasource: the business use
  Public Description As String
  '  'Boolean: Represents the read only attribute of an object.
  Public IsReadOnly As Boolean = False
  '  'Business layer object
  Public BLClass As BLClassManager
  '  'DL layer object
  Public DLClass As DLClassManager
  '  'SL layer object - Search pages
  Public SearchScreenClass As SearchClassManager
  '  'PL layer object - The Data entry page
  Public DataEntryFormClass As FormClassManager
  '   'Collection of child datasources. Child datasources are used if the DataSource represents a parent object.
  <XmlArray("ChildDataSources"), XmlArrayItem("ChildDataSource")> _
  Public ChildDataSources As List(Of ChildDataSourceManager)
  '  'Solution business object that persists generic datasource information and application properties.
  Public Solution As SolutionClassManager

End Class

<Serializable(), XmlRoot("ChildDataSource")> _
Public Class ChildDataSourceManager

  <XmlAttribute()> _
  Public CollectionClassName As String

  <XmlAttribute()> _
  Public ChildClassName As String

  <XmlAttribute()> _
  Public ChildDLClassName As String

  Public Name As String

  ''' <summary>
  ''' Not created here, so it is Nothing until assigned or read from XML, unlike ParameterList.
  ''' </summary>
  <XmlArray("Relationships"), XmlArrayItem("Relation")> _
  Public RelationshipList As List(Of RelationManager)

  Public ChildTable As String

  Public CommandText As String

  Public Provider As EnumerationManager.ProviderType

  <XmlArray("Parameters"), XmlArrayItem("Parameter")> _
  Public ParameterList As New List(Of ParameterManager)

  <XmlArray("GridMappings"), XmlArrayItem("Mapping")> _
  Public PLMappingList As List(Of PLMappingManager)

End Class

<Serializable(), XmlRoot("LoginDataSource")> _
Public Class LoginDataSourceManager

  Public Name As String

  Public ProjectName As String

  Public DateCreated As Date

  Public Author As String

  Public Description As String

  Public IsReadOnly As Boolean = False

  Public DLClass As DLLoginClassManager

  Public Solution As SolutionClassManager

End Class

<Serializable(), XmlRoot("Column")> _
Public Class ColumnClass
  'Name of the column
  Public ColumnName As String
  '   'The data type of the column
  Public DataType As String
  '   'Can the column contain null values? True or False
  Public Nullable As Boolean
  '   'The length of the column that can be stored
  Public Size As Integer
  '   'Represents a primary key relationship in the database
  Public IsPrimaryKey As Boolean
  '   'Represents if a value will be automatically assigned when a record is created
  Public IsAutoNumber As Boolean
  '   'The increment used in cast the column is incremented or auto - numbered
  Public Increment As Integer

End Class

#End Region
#End Region

#Region " BLClass Manager "
#Region " BLClass "
''' <summary>
''' UseCSLA is not written to XML, so it reloads as False.
''' </summary>
<XmlRoot("BLClass")> _
Public Class BLClassManager
  'Determines if the business object will use CSLA as its base class when creating the object
  <XmlIgnore()> _
  Public UseCSLA As Boolean
  'The class name being generated
  <XmlAttribute()> _
  Public ClassName As String
  'The namespace that the class will be contained within.
  <XmlAttribute()> _
  Public BLNamespace As String
  'A list of properties and the column fields that they represent 
  <XmlArray("Mappings"), XmlArrayItem("Mapping")> _
  Public BLMappingList As List(Of BLMappingManager)
  'Collection of role objects. Each represents a role that has access to the base object
  <XmlArray("Roles"), XmlArrayItem("Role")> _
  Public RoleList As List(Of RoleManager)
End Class
''' <summary>
''' A lisitng of all the properties, the database column field that they represent, the datatype, and if they can be updated.
''' </summary>
''' <remarks></remarks>
<Serializable(), XmlRoot("Mapping")> _
Public Class BLMappingManager
  'Column name the property represents
  <XmlAttribute()> _
  Public ColumnName As String
  '   'property object name
  <XmlAttribute()> _
  Public PropertyName As String
  '   'private data name used for the property
  <XmlAttribute()> _
  Public PrivateField As String
  '   'Data type if the property
  <XmlAttribute()> _
  Public DataType As String
  '   'is the property read only
  <XmlAttribute()> _
  Public IsReadOnly As Boolean
  '  'is the property unique to the object
  <XmlAttribute()> _
  Public IsUnique As Boolean
  'is the property a foreign key
  <XmlAttribute()> _
  Public IsForeignKey As Boolean
  'Any rules associated with this mapping
  Public BusinessRules As BusinessRuleManager
End Class
#End Region
#Region " Rules "
''' <summary>
''' A representation of business rules used to validate and / or translate data.
''' </summary>
''' <remarks></remarks>
<Serializable(), XmlRoot("BusinessRule")> _
Public Class BusinessRuleManager
  'Name of the column
  <XmlIgnore()> _
  Public ColumnName As String
  '   'property object name
  <XmlIgnore()> _
  Public PropertyName As String
  '  'private data name used for the property
  <XmlIgnore()> _
  Public PrivateField As String
  ''' <summary>
  ''' True or false: Used if the data store can accept null values. Otherwise the property value can not exceed the maximum
  ''' length instance variable of the data store.
  ''' </summary>
  ''' <remarks></remarks>
  <XmlAttribute()> _
  Public AllowNull As Boolean
  ''' <summary>
  ''' The maximum length the data entry form can accept for the given string. If the property is of type string and its length
  ''' exceeds the supplied length the property is invalid. Used with regarts to string objects bi setting it with a value of 
  ''' 0 or greater. A value of -1 indicates that the lenght can be at the limit of the properties representation.
  ''' </summary>
  ''' <remarks></remarks>
  <XmlAttribute()> _
  Public MaxLength As Integer = -1

  ''' <summary>
  ''' Defaults to -1, the same unset marker that MaxLength uses.
  ''' </summary>
  <XmlAttribute()> _
  Public MinLength As Integer = -1

  <XmlAttribute()> _
  Public MaxValue As String

  <XmlAttribute()> _
  Public MinValue As String

  'define rules 
  <XmlAttribute()> _
  Public IsDate As Boolean

  <XmlAttribute()> _
  Public IsNumeric As Boolean

  <XmlAttribute()> _
  Public IsEmail As Boolean

  <XmlAttribute()> _
  Public RegExp As String

  <XmlAttribute()> _
  Public Expression As String
End Class
#End Region
#End Region

#Region " DLClass Manager "
#Region " DLClass "
<Serializable(), XmlRoot("DLClass")> _
Public Class DLClassManager
  'Name of the class
  <XmlAttribute()> _
  Public ClassName As String
  '  'Namespace of the class
  <XmlAttribute()> _
  Public DLNamespace As String
  '  'Connection information
  Public Connection As ConnectionManager
  '  'Select command object
  Public SelectCommand As CommandManager
  '  'Insert command object
  Public InsertCommand As CommandManager
  '  'Update command object
  Public UpdateCommand As CommandManager
  '  'Delete command object
  Public DeleteCommand As CommandManager
  '  'Search command object
  Public SearchCommand As CommandManager
End Class

''' <summary>
''' Uses the same XML root name as DLClassManager. The root name matters only when this object is
''' serialized at the top level.
''' </summary>
<Serializable(), XmlRoot("DLClass")> _
Public Class DLLoginClassManager
  'Name of the class
  <XmlAttribute()> _
  Public ClassName As String
  'Namespace of the class
  <XmlAttribute()> _
  Public LoginNamespace As String
  'Connection information
  Public Connection As ConnectionManager

  Public LoginCommand As CommandManager

  Public RoleCommand As CommandManager

  Public LoginUserID As ColumnManager

  Public RoleUserID As ColumnManager

  Public RoleName As ColumnManager

  Public Password As ColumnManager
End Class
#End Region
#End Region

#Region " Data Commands "
#Region " Connection "

''' <summary>
''' Holds the settings for one connection and builds provider-specific strings from them. Password
''' is excluded from XML, so after a load it is Nothing and must be set again before a
''' Custom-security test. Security defaults to Custom, so UserID and Password are used unless
''' Integrated is chosen. The pooling defaults equal SqlClient's own defaults.
''' </summary>
<Serializable(), XmlRoot("Connection")> _
Public Class ConnectionManager
  'Name of data provider used  - ENUMERATED PROVIDER
  Public Provider As EnumerationManager.ProviderType
  '   'Name of the data source used when creating connections to the data stores
  Public DataSource As String
  '   'Name of the database to be used when interaction occurs
  Public Database As String
  '   'User name used when interacting with the data store
  Public UserID As String
  '   'Password used when interacting with the data store
  <XmlIgnore()> _
  Public Password As String
  '  'How long the connection will attempt to open before timing out
  Public ConnectionTimeout As Short
  '  'Represents the connection string used to interact with the data store
  Public ConnectionString As String
  '  'In the case you used an OLEDBConnectionString in this variable
  Public OledbConnectionString As String
  '' In case you use an Odbc Connection, the ODBC Connection string will get put in this variable
  Public OdbcConnectionString As String
  '  'SECURITY SETTING - Win INTEGRATED or CUSTUM
  Public Security As EnumerationManager.SecurityType = EnumerationManager.SecurityType.Custom
  '  'SECURITY SETTING - MS Access; Is the database a local object?
  Public Attached As Boolean = False
  '  'SECURITY SETTING - MS SQLServer; Persist the security information (username/password)?
  Public PersistSecurityInfo As Boolean = False
  '  'CONNECTION POOLING - TimeOut as long / 0 never timeout
  Public ConnectionLifeTime As Short = 0
  '  'CONNECTION POOLING - is the connection enlisted <borrowed from the pool
  Public Enlist As Boolean = True
  '  'CONNECTION POOLING - Maximum amount of connections in the pool
  Public MaxPoolSize As Integer = 100
  '  'CONNECTION POOLING - Minimum amount of connections
  Public MinPoolSize As Integer = 0
  '  'CONNECTION POLLING - Determines if pooling will occur
  Public Pooling As Boolean = True

  ''' <summary>
  '''  Tests the connection by opening a connection object and passing the 
  '''  connection string
  ''' </summary>
  ''' <param name="conString">The connectionstring to be tested</param>
  ''' <returns> Boolean True if the new connection test is successful, false otherwise</returns>
  ''' <remarks>Opens and closes the lient by default</remarks>
  Public Function TestConnection(ByVal conString As String) As Boolean
    ' Open throws when the connection fails, so this overload never returns False. Callers must
    ' handle the exception. Using still disposes the connection on that path.
    Using cn As New OleDb.OleDbConnection()
      cn.ConnectionString = conString
      cn.Open()
      cn.Close()
      Return True
    End Using
  End Function

  ''' <summary>
  ''' Tests the connection by opening a connection object and passing the 
  ''' connection string
  ''' </summary>
  ''' <returns> Boolean True if the new connection test is successful, false otherwise</returns>
  ''' <remarks>Opens and closes the lient by default</remarks>
  Public Function TestConnection() As Boolean
    ' Failures in a build step or in Open surface as exceptions. False is returned only by Case
    ' Else.
    Select Case Me.Provider
      Case EnumerationManager.ProviderType.SQLServer
        'build the connection string
        Using cn As New SqlClient.SqlConnection()
          ' The build call must come before ConnectionString is read, because it rewrites
          ' ConnectionString and OledbConnectionString from the current fields.
          Me.BuildSQLServerConnectionString()
          ' SqlConnection gets the string without a Provider keyword; the Provider= prefix
          ' exists only in OledbConnectionString.
          cn.ConnectionString = Me.ConnectionString
          cn.Open()
          cn.Close()
          Return True
        End Using
      Case EnumerationManager.ProviderType.Oracle
        'build the connection string 
        Using cn As New OracleClient.OracleConnection()
          Me.BuildOracleConnectionString()
          cn.ConnectionString = Me.ConnectionString
          cn.Open()
          cn.Close()
          Return True
        End Using
      Case EnumerationManager.ProviderType.OLEDB
        Using cn As New OleDb.OleDbConnection()
          ' Shows the modal OLE DB Data Links dialog. If the dialog yields no connection, the
          ' earlier OledbConnectionString is kept, and that is the string that gets opened.
          Me.BuildOleDBConnectionString()
          cn.ConnectionString = Me.OledbConnectionString
          cn.Open()
          cn.Close()
          Return True
        End Using
      Case EnumerationManager.ProviderType.ODBC
        Using cn As New Odbc.OdbcConnection()
          Me.BuildODBCConnectionString()
          cn.ConnectionString = Me.ConnectionString
          cn.Open()
          cn.Close()
          Return True
        End Using
      Case EnumerationManager.ProviderType.Access
        Using cn As New OleDb.OleDbConnection()
          Me.BuildAccessConnectionString()
          cn.ConnectionString = Me.OledbConnectionString
          cn.Open()
          cn.Close()
          Return True
        End Using
      Case EnumerationManager.ProviderType.Excel
        Using cn As New OleDb.OleDbConnection()
          Me.BuildExcelConnectionString()
          cn.ConnectionString = Me.OledbConnectionString
          cn.Open()
          cn.Close()
          Return True
        End Using
      Case EnumerationManager.ProviderType.Text
        Using cn As New OleDb.OleDbConnection()
          Me.BuildTextConnectionString()
          cn.ConnectionString = Me.OledbConnectionString
          cn.Open()
          cn.Close()
          Return True
        End Using
      Case EnumerationManager.ProviderType.XML
        ' For XML, Database holds a file path. In VB a Nothing string compares equal to
        ' String.Empty, so Nothing and "" both throw here. The test only checks that the file
        ' exists and opens nothing.
        If Me.Database <> String.Empty Then
          ' ConnectionString is replaced by the bare path, for example "C:\data\items.xml".
          Me.ConnectionString = Database
          If File.Exists(Me.ConnectionString) Then
            Return True
          Else
            Throw New ApplicationException("File does not exist")
          End If
        Else
          Throw New ApplicationException("File does not exist")
        End If
      ' Reached only when Provider holds a value outside the eight named members, since every
      ' member has its own case.
      Case Else
        Return False
    End Select
  End Function
#Region " Private Methods "

  ''' <summary>
  ''' Uses the NET datalinks object to build the connection string.
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub BuildOleDBConnectionString()
    Dim adoConnection As ADODB.Connection
    Dim dlNew As MSDASC.DataLinks = New MSDASC.DataLinksClass
    adoConnection = Nothing

    ' DirectCast throws if the returned object is not an ADODB.Connection. When it is Nothing,
    ' both strings keep their earlier values.
    adoConnection = DirectCast(dlNew.PromptNew(), ADODB.Connection)

    If Not adoConnection Is Nothing Then
      OledbConnectionString = adoConnection.ConnectionString
      ConnectionString = adoConnection.ConnectionString
    End If

  End Sub

  Private Sub BuildSQLServerConnectionString()
    Dim SQLString As New SqlClient.SqlConnectionStringBuilder
    SQLString.DataSource = DataSource

    ' Only one of the two keys is set: the Database value is either attached as a file or named
    ' as the initial catalog.
    If Me.Attached = True Then
      SQLString.AttachDBFilename = Database
    Else
      SQLString.InitialCatalog = Database
    End If

    If Security = EnumerationManager.SecurityType.Integrated Then
      SQLString.IntegratedSecurity = True
    Else
      SQLString.UserID = UserID
      SQLString.Password = Password
    End If

    OledbConnectionString = "Provider=SQLOLEDB.1;" & SQLString.ConnectionString
    ' SqlConnectionStringBuilder writes an integrated login as "Integrated Security=True", while
    ' SQLOLEDB expects the value SSPI for that key.
    OledbConnectionString = OledbConnectionString.Replace("Integrated Security=True", "Integrated Security=SSPI")
    ' The builder's keyword AttachDbFilename is renamed to Initial File Name, the SQLOLEDB
    ' keyword for an attached database file.
    OledbConnectionString = OledbConnectionString.Replace("AttachDbFilename", "Initial File Name")

    ' The timeout is set only after the OLE DB string has been copied, so only ConnectionString
    ' carries Connect Timeout. With the default ConnectionTimeout of 0, SqlClient waits without
    ' a limit.
    SQLString.ConnectTimeout = Me.ConnectionTimeout
    ConnectionString = SQLString.ConnectionString

  End Sub

  Private Sub BuildOracleConnectionString()

    ' Values are concatenated as entered, so DataSource, UserID and Password must not contain
    ' ';'.
    Dim OracleString As StringBuilder = New StringBuilder("Data Source=" & DataSource & ";")

    If Security = EnumerationManager.SecurityType.Integrated Then
      OracleString.Append("Integrated Security=yes;")
    Else
      OracleString.Append("User ID=" & UserID & ";")
      OracleString.Append("Password=" & Password & ";")
    End If

    ConnectionString = OracleString.ToString
    ' ConnectionString stays free of a Provider keyword for OracleConnection; the MSDAORA prefix
    ' appears only in the OLE DB form.
    OledbConnectionString = "Provider=MSDAORA.1;" & ConnectionString

  End Sub

  Private Sub BuildAccessConnectionString()
    '"Provider=Microsoft.Jet.OLEDB.4.0;Data Source=""C:\My Documents\MyDb.mdb""" 
    Dim accessString As StringBuilder = New StringBuilder("data source=" & Database & ";")

    ' A Nothing or empty UserID or Password leaves its key out, because VB treats Nothing as
    ' equal to String.Empty here.
    If UserID <> String.Empty Then
      accessString.Append("user id=" & UserID & ";")
    End If

    If Password <> String.Empty Then
      accessString.Append("password=" & Password & ";")
    End If

    ConnectionString = accessString.ToString
    OledbConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;" & ConnectionString
    ' ConnectionString is overwritten with the full OLE DB form, so for Access, Excel and Text
    ' both fields end up identical. Example: Database "C:\db.mdb" and UserID "admin" give
    ' "Provider=Microsoft.Jet.OLEDB.4.0;data source=C:\db.mdb;user id=admin;".
    ConnectionString = OledbConnectionString
  End Sub

  Private Sub BuildExcelConnectionString()
    '            "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=""C:\My Documents\MyWorksheet.xls;
    '(this is the same as the data source for access)          Extended Properties=""Excel 8.0"""
    Dim excelString As StringBuilder = New StringBuilder("data source=" & Database & ";")

    excelString.Append("Extended Properties=")
    ' The value is appended unquoted and without a trailing semicolon. Anything appended later
    ' needs a separator first.
    excelString.Append("Excel 8.0")

    ConnectionString = excelString.ToString
    OledbConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;" & ConnectionString
    ConnectionString = OledbConnectionString
  End Sub

  Private Sub BuildTextConnectionString()
    Dim accessString As StringBuilder
    '   the path to the text file is set as in the database property
    Dim FileName As String = System.IO.Path.GetDirectoryName(Database)
    accessString = New StringBuilder("data source=" & FileName & ";")
    accessString.Append("Extended Properties=")
    accessString.Append("Text")

    ConnectionString = accessString.ToString
    OledbConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;" & ConnectionString
    ConnectionString = OledbConnectionString
  End Sub

  Private Sub BuildODBCConnectionString()
    ' Here DataSource is used as the DSN name. Example: DataSource "Sales" and UserID "u" give
    ' "DSN=Sales;UID=u;".
    Dim OdbcString As StringBuilder = New StringBuilder("DSN=" & Me.DataSource & ";")

    If UserID <> String.Empty Then
      OdbcString.Append("UID=" & Me.UserID & ";")
    End If
    If Password <> String.Empty Then
      OdbcString.Append("PWD=" & Me.Password & ";")
    End If

    ConnectionString = OdbcString.ToString
    OledbConnectionString = "Provider=MSDASQL.1;" & ConnectionString
    ' OdbcConnectionString and ConnectionString hold the same value, and OdbcConnection is
    ' opened with ConnectionString.
    OdbcConnectionString = ConnectionString
  End Sub
#End Region ' build connection string for specific connection object
End Class
#End Region
#Region " Command "
''' <summary>
''' CommandType defaults to Table. The column and parameter lists are created with the object, so
''' they are never Nothing after construction.
''' </summary>
<Serializable(), XmlRoot("Command")> _
Public Class CommandManager
  'CommandText - Could be SQL Statement or a stored procedure text
  Public CommandText As String
  'Type of command SQL, Stored Procedure, or Table Name
  Public CommandType As EnumerationManager.CommandType = EnumerationManager.CommandType.Table
  'Name of Stored procedure; used for code genration only when Command.Type equals EnumerationCommandType.StoredProcedure
  Public ObjectName As String
  'Name of Table that Store Procecdure should operate against; used for code genration only when Command.Type equals EnumerationCommandType.StoredProcedure
  Public TableBaseName As String

  <XmlArray("Columns"), XmlArrayItem("Column")> _
  Public ColumList As New List(Of ColumnManager)

  <XmlArray("Parameters"), XmlArrayItem("Parameter")> _
  Public ParameterList As New List(Of ParameterManager)

End Class
#End Region
#End Region

#Region " Parameter Manager "

#Region " Parameter "
''' <summary>
''' Represents a parameter for a stored procedure or SQL command.
''' </summary>
''' <remarks></remarks>
<Serializable(), XmlRoot("Parameter")> _
Public Class ParameterManager
  '   'Name of the parameter
  <XmlAttribute()> _
  Public Name As String
  '   'data type of the parmater
  <XmlAttribute()> _
  Public SqlDataType As SqlDbType = SqlDbType.VarChar
  '   'data type of the parmater
  <XmlAttribute()> _
  Public OleDbDataType As OleDb.OleDbType = OleDb.OleDbType.VarChar
  '   'data type of the parmater
  <XmlAttribute()> _
  Public OracleDataType As OracleClient.OracleType = OracleClient.OracleType.VarChar
  '   'data type of the parmater
  <XmlAttribute()> _
  Public OdbcDataType As Odbc.OdbcType = Odbc.OdbcType.VarChar
  '      'Datatype of the parameter in NET syntax (ex:  System.Int32)
  <XmlAttribute()> _
  Public NetDataType As String
  '   'Maximum length of the parameter
  <XmlAttribute()> _
  Public Size As Integer
  '   'value to be assigned to the parameter
  <XmlIgnore()> _
  Public Value As Object
  '   'Name of the column that has values that are assigned to the parameter
  <XmlAttribute()> _
  Public SourceColumn As String
  '   'Name of the property within the business object
  <XmlAttribute()> _
  Public PropertyMapping As String
  '   'Name of the field within the business object
  <XmlAttribute()> _
  Public FieldMapping As String
  '   'Input or output parameter
  <XmlAttribute()> _
  Public Direction As ParameterDirection
  '  'Operator for use in search screens
  <XmlAttribute()> _
  Public Op As String

  <XmlAttribute()> _
  Public AndOr As String

End Class
#End Region
#End Region
#Region " Enumeration Manager "
#Region " Enumeration "
<Serializable(), XmlRoot("Enumeration")> _
Public Class EnumerationManager

  ''' <summary>
  '''  Represent the various data providers that are supported
  ''' </summary>
  ''' <remarks></remarks>
  <Serializable()> _
  Public Enum ProviderType
    ''' <summary>
    ''' XmlSerializer writes enum members by name. Renaming a member makes saved files unreadable,
    ''' while reordering members does not change the XML.
    ''' </summary>
    SQLServer
    Oracle
    OLEDB
    ODBC
    Access
    Excel
    Text
    XML
  End Enum

  ''' <summary>
  ''' Represents if the provider will be accessed as a Integrated Login or Custom (per user) Login
  ''' </summary>
  ''' <remarks></remarks>
  <Serializable()> _
  Public Enum SecurityType
    Integrated
    Custom
  End Enum

  ''' <summary>
  ''' Represent which command text will be used for a Command object
  ''' </summary>
  ''' <remarks></remarks>
  <Serializable()> _
  Public Enum CommandType
    Table
    StoredProcedure
    SQL
  End Enum

  ''' <summary>
  ''' Represent which type of datasource will be created
  ''' </summary>
  ''' <remarks></remarks>
  <Serializable()> _
  Public Enum DataSourceType
    DataEntry
    Lookup
    Login
    Roles
  End Enum

End Class
#End Region
#End Region


#Region "ColumnManager"
''' <summary>
''' Each provider-specific type field defaults to VarChar. ColumnSize is kept as a string, not a
''' number.
''' </summary>
<Serializable(), XmlRoot("Column")> _
Public Class ColumnManager

  '   'Name of the column
  <XmlAttribute()> _
  Public ColumnName As String
  'SQL data type
  <XmlAttribute()> _
  Public SqlDataType As SqlDbType = SqlDbType.VarChar
  'OleDb data type
  <XmlAttribute()> _
  Public OleDbDataType As OleDb.OleDbType = OleDb.OleDbType.VarChar
  'Oracle data type
  <XmlAttribute()> _
  Public OracleDataType As OracleClient.OracleType = OracleClient.OracleType.VarChar
  'Odbc data type
  <XmlAttribute()> _
  Public OdbcDataType As Odbc.OdbcType = Odbc.OdbcType.VarChar
  '   'Length of a string column
  <XmlAttribute()> _
  Public ColumnSize As String
  '   'NET data type
  <XmlAttribute()> _
  Public DataType As String
  '   'The column is a primary key
  <XmlAttribute()> _
  Public IsPrimaryKey As Boolean
  '   'The column is a foreign key
  <XmlAttribute()> _
  Public IsForeignKey As Boolean
  '   'The column is selected to be mapped to the Business Object 
  <XmlAttribute()> _
  Public IsSelected As Boolean
  '   'The column is flaged to be auto incremented (use for identity columns
  <XmlAttribute()> _
  Public IsAutoIncrement As Boolean

  ''' <summary>
  ''' A copy with the same values, which can be renamed without renaming this column.
  ''' </summary>
  Public Function Clone() As ColumnManager
    Return CType(MemberwiseClone(), ColumnManager)
  End Function

End Class
#End Region

#Region "Form Manager"
#Region "Form"
<XmlRoot("SearchScreen")> _
Public Class FormClassManager
  'Name of the class
  <XmlAttribute()> _
  Public ClassName As String
  'Namespace of the class
  <XmlAttribute()> _
  Public PLNamespace As String
  'List of mappings of columns to properties
  <XmlArray("Mappings"), XmlArrayItem("Mapping")> _
  Public PLMappingList As List(Of PLMappingManager)
End Class

''' <summary>
''' Information about the control and property it represents
''' </summary>
''' <remarks></remarks>
<Serializable(), XmlRoot("Mapping")> _
Public Class PLMappingManager
  'Property name
  <XmlAttribute()> _
  Public PropertyName As String
  '  'Data type of the property
  <XmlAttribute()> _
  Public DataType As String
  '  'Control type used to represent the control
  <XmlAttribute()> _
  Public ControlType As String
  'Identifies the name of the control (ex: txtName, cbCountry(
  <XmlAttribute()> _
  Public ControlName As String
  'The text value of a label associated with the control
  <XmlAttribute()> _
  Public ControlLabelText As String
  'The name of the label associated with the control
  <XmlAttribute()> _
  Public ControlLabelName As String
  'The name of the datasource used to 
  <XmlAttribute()> _
  Public LookupCommand As String
  'The name of the datasource class to be associated with the control
  <XmlAttribute()> _
  Public LookupClass As String
  'MaxLength for use with UI Validation and Constraints
  <XmlAttribute()> _
  Public MaxLength As Integer

End Class

#End Region
#End Region

#Region " SearchClass Manager "
#End Region

#Region " Lookup Manager "
<Serializable(), XmlRoot("Lookup")> _
Public Class LPClassManager

  Public Name As String

  Public ProjectName As String

  Public DateCreated As Date

  Public Author As String

  Public Description As String

  ''' <summary>
  ''' LPClass and Solution are created eagerly, so they are never Nothing on a new instance. Their
  ''' Connection, SelectCommand and column members still start as Nothing.
  ''' </summary>
  Public LPClass As New LPDataClassManager

  Public Solution As New SolutionClassManager

End Class

<Serializable(), XmlRoot("LPClass")> _
Public Class LPDataClassManager
  'Name of the class
  <XmlAttribute()> _
  Public ClassName As String
  'Namespace of the class
  <XmlAttribute()> _
  Public LPNamespace As String
  'Connection information
  Public Connection As ConnectionManager
  'Select command object
  Public SelectCommand As CommandManager

  Public DisplayColumn As ColumnManager

  Public ValueColumn As ColumnManager
End Class
#End Region

#Region "ConstraintClass"
Public Class ConstraintClass

End Class
#End Region

#Region "Criteria Manager"
#Region "Criteria"
<Serializable()> _
Public Class CriteriaCollection
  Inherits BusinessListBase(Of CriteriaCollection, CriteriaManager)


  ''' <summary>
  ''' Returns the first item whose ColumnName matches, or Nothing when none does.
  ''' </summary>
  Public Function GetItem(ByVal ColumnName As String) As CriteriaManager
    Dim Temp As CriteriaManager
    For Each Temp In Me
      If Temp.ColumnName = ColumnName Then
        Return Temp
      End If
    Next
    Return Nothing
  End Function

  Public Overloads Sub Remove(ByVal ColumnName As String)
    Dim Temp As CriteriaManager
    For Each Temp In Me
      If Temp.ColumnName = ColumnName Then
        ' Changing the list invalidates the enumerator, so the loop exits right after the
        ' removal. Only the first matching item is removed.
        MyBase.Remove(Temp)
        Exit For
      End If
    Next
  End Sub

  Public Overloads Function Contains(ByVal ColumnName As String) As Boolean
    Dim Temp As CriteriaManager
    For Each Temp In Me
      If Temp.ColumnName = ColumnName Then
        Return True
      End If
    Next
    Return False
  End Function

  Friend Shared Function NewCriteriaCollection() As CriteriaCollection
    Return New CriteriaCollection
  End Function

  ''' <summary>
  ''' Private so new sets are created only through NewCriteriaCollection.
  ''' </summary>
  Private Sub New()
    'must be accessed as a set
  End Sub
End Class

<Serializable(), XmlRoot("Criteria")> _
Public Class CriteriaManager
  Inherits BusinessBase(Of CriteriaManager)

  'Name of the column
  Private mColumnName As String
  Private mOperator As String
  Private mAndOr As String

  <XmlAttribute()> _
  Public Property ColumnName() As String
    Get
      ' With True, a read the current user is not allowed to make throws instead of returning
      ' False.
      CanReadProperty(True)
      Return mColumnName
    End Get
    Set(ByVal Value As String)
      CanWriteProperty(True)
      ' PropertyHasChanged runs only on a real change, so assigning the same value leaves
      ' IsDirty untouched.
      If mColumnName <> Value Then
        mColumnName = Value
        PropertyHasChanged()
      End If
    End Set
  End Property

  <XmlAttribute()> _
  Public Property Op() As String
    Get
      CanReadProperty(True)
      Return mOperator
    End Get
    Set(ByVal Value As String)
      CanWriteProperty(True)
      If mOperator <> Value Then
        mOperator = Value
        PropertyHasChanged()
      End If
    End Set
  End Property

  <XmlAttribute()> _
  Public Property AndOr() As String
    Get
      CanReadProperty(True)
      Return mAndOr
    End Get
    Set(ByVal Value As String)
      CanWriteProperty(True)
      If mAndOr <> Value Then
        mAndOr = Value
        PropertyHasChanged()
      End If
    End Set
  End Property

  ''' <summary>
  ''' Gets the ID Value
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Protected Overrides Function GetIdValue() As Object

    Return Nothing

  End Function

  Public Sub New()
    ' Marked as a child so it is saved through its parent collection and not on its own.
    MarkAsChild()
  End Sub

End Class

<Serializable()> _
Public Class ColumnList
  Inherits Csla.NameValueListBase(Of Integer, String)

  ''' <summary>
  ''' Shared cache: it is filled on the first GetList and reused until InvalidateCache. A change
  ''' to TableColumns appears only after the cache is invalidated.
  ''' </summary>
  Private Shared mList As ColumnList
  ''' <summary>
  ''' Must be set before the first GetList. If it is Nothing, the fetch's For Each throws.
  ''' </summary>
  Public Shared TableColumns As List(Of String)

  ''' <summary>
  ''' Returns the first key, which is 1 for any non-empty list. Throws NullReferenceException when
  ''' the list is empty.
  ''' </summary>
  Public Shared Function DefaultRole() As Integer
    Dim rl As ColumnList = GetList()

    If rl.Count > 0 Then
      Return rl.Item(0).Key
    Else
      Throw New NullReferenceException("No roles available; default role can not be returned")
    End If
  End Function

  Public Shared Function GetList() As ColumnList

    If mList Is Nothing Then
      mList = Csla.DataPortal.Fetch(Of ColumnList) _
              (New Csla.NameValueListBase(Of Integer, String).Criteria(GetType(ColumnList)))
    End If
    Return mList

  End Function

  Public Shared Sub InvalidateCache()

    mList = Nothing

  End Sub

  ''' <summary>
  ''' Private so instances come only through DataPortal.Fetch.
  ''' </summary>
  Private Sub New()
    'force usage as factory
  End Sub


  ''' <summary>
  ''' The data portal calls this through reflection, so the Private access level does not block
  ''' it.
  ''' </summary>
  Private Overloads Sub DataPortal_Fetch(ByVal criteria As Csla.NameValueListBase(Of Integer, String).Criteria)

    'create list
    IsReadOnly = False
    ' NameValueListBase rejects Add while read-only, so IsReadOnly is cleared first. Change
    ' events stay off during the load and are turned back on afterwards.
    RaiseListChangedEvents = False

    Dim val As Integer
    ' Keys are 1-based positions in TableColumns. {"Id","Name"} gives 1 → "Id" and 2 → "Name".
    For Each Column As String In TableColumns
      val += 1
      Me.Add(New NameValuePair(val, Column))
    Next
    RaiseListChangedEvents = True
  End Sub

End Class

#End Region
#End Region

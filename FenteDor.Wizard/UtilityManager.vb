Imports FenteDor.Services
Imports System.Text
Imports System.Xml
Imports System.Xml.Xsl
Imports System.IO
Imports System.Data.SqlClient
Imports System.Collections.Specialized

''' <summary>
''' All members are Shared, and the builders work on the one ConnectionBuilderInstance.DataSource.
''' Building a table therefore overwrites whatever the previous table left there, so only one build
''' can run at a time.
''' </summary>
Public Class UtilityManager
    ''' <summary>
    ''' Holds the names of tables already handled by the relations overload of
    ''' CreateDataEntryDataSourceFromTables. It is replaced by a new empty collection at the start
    ''' of each such call, so the duplicate check covers a single run only.
    ''' </summary>
    Private Shared GeneratedDataSources As StringCollection
    Private Shared ChildDataSourcesCollection As New List(Of DataSourceManager)
    Private Shared ParentDataSourcesCollection As New List(Of DataSourceManager)
    ''' <summary>
    ''' This is the relative template folder under the Templates directory. GenerateStoredProcedures
    ''' spells the same folder out in its own string literal, so the two must be changed together.
    ''' </summary>
    Public Const VB_DL_PATH As String = "\VB.NET\DataLayer\"

    ''' <summary>
    ''' Copies direction, name, provider-specific type, value and source column from a
    ''' ParameterManager into a new provider parameter. The provider comes from
    ''' ConnectionBuilderInstance.Connection, not from the datasource's own DLClass connection, so
    ''' the parameter class follows the connection chosen in the builder. OLEDB and Access share
    ''' OleDbParameter.
    ''' </summary>
    Public Shared Function GetDBParameter(ByVal parameter As ParameterManager) As IDataParameter
        Select Case ConnectionBuilderInstance.Connection.Provider
            Case EnumerationManager.ProviderType.SQLServer
                ' Only the typed property differs between the branches: SqlDbType here, and
                ' OracleType, OleDbType or OdbcType below. Each branch reads the matching
                ' ParameterManager field, so that field must have been filled for the active
                ' provider or the parameter keeps the field's default type.
                Dim result As New SqlClient.SqlParameter

                result.Direction = parameter.Direction
                result.ParameterName = parameter.Name
                result.SqlDbType = parameter.SqlDataType
                result.Value = parameter.Value
                result.SourceColumn = parameter.SourceColumn
                Return result
            Case EnumerationManager.ProviderType.Oracle
                Dim result As New OracleClient.OracleParameter

                result.Direction = parameter.Direction
                result.ParameterName = parameter.Name
                result.OracleType = parameter.OracleDataType
                result.Value = parameter.Value
                result.SourceColumn = parameter.SourceColumn
                Return result
            Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access
                Dim result As New OleDb.OleDbParameter

                result.Direction = parameter.Direction
                result.ParameterName = parameter.Name
                result.OleDbType = parameter.OleDbDataType
                result.Value = parameter.Value
                result.SourceColumn = parameter.SourceColumn
                Return result
            Case EnumerationManager.ProviderType.ODBC
                Dim result As New Odbc.OdbcParameter

                result.Direction = parameter.Direction
                result.ParameterName = parameter.Name
                result.OdbcType = parameter.OdbcDataType
                result.Value = parameter.Value
                result.SourceColumn = parameter.SourceColumn
                Return result

        End Select
        ' Reached for any provider without a branch above, such as Excel or Text, which do appear
        ' in the provider enum elsewhere in this class.
        Return Nothing
    End Function
    ''' <summary>
    ''' Maps a SQL Server type name, compared in lower case, to a .NET type name string.
    ''' GetColumnTables and BuildBLMappings pass SqlDbType.ToString, so the enum name "NVarChar"
    ''' becomes "nvarchar" and yields "System.String". Names not listed, for example "Xml" or
    ''' "Variant", fall through to "System.String". Callers test the result with Contains("Byte[]")
    ''' to drop binary columns, so binary, varbinary, image and timestamp must keep mapping to
    ''' "System.Byte[]".
    ''' </summary>
    Public Shared Function GetNETTypeFromSQLType(ByVal SQLTypeName As String) As String
        Select Case SQLTypeName.ToLower
            Case "int"
                Return "System.Int32"
            Case "smallint"
                Return "System.Int16"
            Case "bigint"
                Return "System.Int64"
            Case "decimal"
                Return "System.Decimal"
            ' The names "base64binary", "boolean" and "unsignedbyte" are XSD names rather than
            ' SqlDbType names, so an XSD type name passed here still resolves for these three.
            Case "base64binary"
                Return "System.Byte[]"
            Case "boolean"
                Return "System.Boolean"
            Case "float"
                Return "System.Double"
            Case "real"
                Return "System.Single"
            Case "unsignedbyte"
                Return "System.Byte"
            Case "nchar", "varchar", "nvarchar", "ntext", "text"
                Return "System.String"
            Case "smalldatetime", "datetime"
                Return "System.DateTime"
            Case "smallmoney", "numeric", "money"
                Return "System.Decimal"
            Case "bit"
                Return "System.Boolean"
            Case "tinyint"
                Return "System.Byte"
            Case "timestamp"
                Return "System.Byte[]"
            Case "uniqueidentifier"
                Return "System.Guid"
            Case "binary", "varbinary", "image"
                Return "System.Byte[]"
        End Select
        Return "System.String"
    End Function
    ''' <summary>
    ''' Maps OleDbType names, compared in lower case, to .NET type names. Enum names not listed
    ''' here, such as "VarWChar", "VarChar", "VarBinary" and "LongVarBinary", return
    ''' "System.String". This is why GetColumnTables has to test LongVarBinary separately instead of
    ''' relying on the Byte[] check.
    ''' </summary>
    Public Shared Function GetNETTypeFromOleDbType(ByVal OleDbTypeName As String) As String
        Select Case OleDbTypeName.ToLower
            Case "bigint"
                Return "System.Int64"
            Case "binary" ' byte[]
                Return "System.Byte[]"
            Case "boolean"
                Return "System.Boolean"
            Case "bstr", "char", "wchar"
                Return "System.String"
            Case "currency", "decimal", "numeric"
                Return "System.Decimal"
            Case "date", "dbdate", "dbtime", "dbtimestamp", "filetime"
                Return "System.DateTime"
            Case "double"
                Return "System.Double"
            Case "guid"
                Return "System.Guid"
            Case "integer"
                Return "System.Int32"
            Case "single"
                Return "System.Single"
            Case "bit"
                Return "System.Boolean"
            Case "tinyint", "unsignedtinyint"
                Return "System.Byte"
            Case "smallint"
                Return "System.Int16"
            Case "unsignedbigint"
                Return "System.UInt64"
            Case "unsignedint"
                Return "System.UInt32"
            Case "unsignedsmallint"
                Return "System.UInt16"
        End Select
        Return "System.String"
    End Function
    ''' <summary>
    ''' Compares the upper-cased name. GetColumnTables passes OracleType.ToString, so "Blob" becomes
    ''' "BLOB" and maps to Byte[], and "Clob" becomes "CLOB" and maps to String. The multi-word
    ''' entries match only names that contain those spaces. FLOAT, INTEGER, NUMBER and UNSIGNED
    ''' INTEGER all give System.Decimal, while enum names such as "Int32" or "Double" are not listed
    ''' and return System.String.
    ''' </summary>
    Public Shared Function GetNETTypeFromOracleType(ByVal OracleTypeName As String) As String
        Select Case OracleTypeName.ToUpper
            Case "BFILE", "BLOB", "LONG RAW", "RAW"
                Return "System.Byte[]"
            Case "CLOB", "NCHAR", "NCLOB", "CHAR", "LONG", "VARCHAR2", "ROWID", "NVARCHAR2"
                Return "System.String"
            Case "FLOAT", "INTEGER", "NUMBER", "UNSIGNED INTEGER"
                Return "System.Decimal"
            Case "DATE", "DATETIME", "TIMESTAMP", "TIMESTAMP WITH LOCAL TIME ZONE", "TIMESTAMP WITH TIME ZONE"
                Return "System.DateTime"
            Case "INTERVAL YEAR TO MONTH"
                Return "System.Int32"
            Case "INTERVAL DAY TO SECOND"
                Return "System.TimeSpan"
        End Select
        Return "System.String"
    End Function
    ''' <summary>
    ''' Maps upper-cased OdbcType names. "IMAGE" and "TIMESTAMP" are not listed and return
    ''' System.String, so GetColumnTables excludes those two enum values by an explicit test.
    ''' "BINARY" and "VARBINARY" map to Byte[] and are already caught by the Byte[] test.
    ''' </summary>
    Public Shared Function GetNETTypeFromOdbcType(ByVal OdbcTypeName As String) As String
        Select Case OdbcTypeName.ToUpper
            Case "BINARY", "VARBINARY", "LONGVARBINARY"
                Return "System.Byte[]"
            Case "TINYINT"
                Return "System.Byte"
            Case "LONG_VARCHAR", "NCHAR", "WCHAR", "WLONGVARCHAR", "WVARCHAR", "NVARCHAR", "NVARCHAR2"
                Return "System.String"
            Case "BIT"
                Return "System.Boolean"
            Case "DECIMAL", "NUMERIC"
                Return "System.Decimal"
            Case "DOUBLE"
                Return "System.Double"
            Case "GUID"
                Return "System.Guid"
            Case "BIGINT"
                Return "System.Int64"
            Case "INT", "INTEGER"
                Return "System.Int32"
            Case "SMALLINT"
                Return "System.Int16"
            Case "REAL"
                Return "System.Single"
            Case "TYPE_TIMES", "DATE", "DATETIME", "TYPE_TIMESTAMP"
                Return "System.DateTime"
        End Select
        Return "System.String"
    End Function

    ''' <summary>
    ''' Maps an XML Schema built-in type name, compared in lower case, to a .NET type name. The list
    ''' types entities, idrefs and nmtokens give string arrays, every unbounded integer kind gives
    ''' System.Decimal, and the calendar types starting with "g" all collapse to System.DateTime.
    ''' Unknown names give System.String.
    ''' </summary>
    Public Shared Function GeNETTypeFromXSDType(ByVal XSDTypeName As String) As String

        Select Case XSDTypeName.ToLower
            Case "anyuri"
                Return "System.Uri"
            Case "byte"
                Return "System.SByte"
            Case "int"
                Return "System.Int32"
            Case "short"
                Return "System.Int16"
            Case "long"
                Return "System.Int64"
            Case "decimal", "integer", "negativeinteger", "positiveinteger", "nonpositiveinteger", "nonnegativeinteger"
                Return "System.Decimal"
            Case "base64binary", "hexbinary"
                Return "System.Byte[]"
            Case "boolean"
                Return "System.Boolean"
            Case "double"
                Return "System.Double"
            Case "duration"
                Return "System.TimeSpan"
            Case "entities", "idrefs", "nmtokens"
                Return "System.String[]"
            Case "entity", "id", "idref", "language", "name", "ncname", "nmtoken", "normalizedstring", "notation", "string", "token"
                Return "System.String"
            Case "float"
                Return "System.Single"
            Case "unsignedbyte"
                Return "System.Byte"
            Case "date", "datetime", "gday", "gmonthday", "gyear", "gyearmonth", "month", "time", "timeperiod"
                Return "System.DateTime"
            Case "unsignedint"
                Return "System.UInt32"
            Case "unsignedlong"
                Return "System.UInt64"
            Case "unsignedshort"
                Return "System.UInt16"
        End Select
        Return "System.String"
    End Function
    ''' <summary>
    ''' Chooses a SQL Server column type for an XSD type name. "string" appears in two Case lists;
    ''' the first match wins and both give nvarchar. Unsigned XSD types map to a signed type
    ''' (unsignedint to int, unsignedshort to smallint), and "byte" becomes smallint. The date
    ''' result is spelled "dateTime", and any unknown name becomes "nvarchar".
    ''' </summary>
    Public Shared Function GetSQLServerTypeFromXSDType(ByVal XSDTypeName As String) As String

        Select Case XSDTypeName.ToLower
            Case "byte"
                Return "smallint"
            Case "int"
                Return "int"
            Case "short"
                Return "smallint"
            Case "long"
                Return "bigint"
            Case "decimal", "integer", "negativeinteger", "positiveinteger", "nonpositiveinteger", "nonnegativeinteger"
                Return "decimal"
            Case "base64binary", "hexbinary"
                Return "image"
            Case "boolean"
                Return "bit"
            Case "double"
                Return "float"
            Case "string"
                Return "nvarchar"
            Case "entities", "idrefs", "nmtokens"
                Return "nvarchar"
            Case "entity", "id", "idref", "language", "name", "ncname", "nmtoken", "normalizedstring", "notation", "string", "token"
                Return "nvarchar"
            Case "float"
                Return "real"
            Case "unsignedbyte"
                Return "tinyint"
            Case "date", "datetime", "gday", "gmonthday", "gyear", "gyearmonth", "month", "time", "timeperiod"
                Return "dateTime"
            Case "unsignedint"
                Return "int"
            Case "unsignedlong"
                Return "bigint"
            Case "unsignedshort"
                Return "smallint"
        End Select
        Return "nvarchar"
    End Function
    ''' <summary>
    ''' Returns OleDbType-style names for XSD types. The "string" entry returns "VarWChar" in mixed
    ''' case while the other string kinds return "varwchar", so a caller comparing results must
    ''' ignore case to treat them alike. "float" and "double" both become "double", "unsignedlong"
    ''' becomes "long", and unknown names give "varwchar".
    ''' </summary>
    Public Shared Function GetOleDbTypeFromXSDType(ByVal XSDTypeName As String) As String
        Select Case XSDTypeName.ToLower
            Case "byte"
                Return "smallint"
            Case "int"
                Return "integer"
            Case "short"
                Return "smallint"
            Case "long"
                Return "bigint"
            Case "decimal", "integer", "negativeinteger", "positiveinteger", "nonpositiveinteger", "nonnegativeinteger"
                Return "decimal"
            Case "base64binary", "hexbinary"
                Return "varbinary"
            Case "boolean"
                Return "boolean"
            Case "double"
                Return "double"
            Case "string"
                Return "VarWChar"
            Case "entities", "idrefs", "nmtokens"
                Return "varwchar"
            Case "entity", "id", "idref", "language", "name", "ncname", "nmtoken", "normalizedstring", "notation", "string", "token"
                Return "varwchar"
            Case "float"
                Return "double"
            Case "unsignedbyte"
                Return "tinyint"
            Case "date", "datetime", "gday", "gmonthday", "gyear", "gyearmonth", "month", "time", "timeperiod"
                Return "dbdate"
            Case "unsignedint"
                Return "integer"
            Case "unsignedlong"
                Return "long"
            Case "unsignedshort"
                Return "smallint"
        End Select
        Return "varwchar"
    End Function
    ''' <summary>
    ''' Returns Access column type words. Every integer width, signed or not, collapses to
    ''' "integer"; float and double become "decimal", binary kinds become "replicationid" and
    ''' boolean becomes "yesno". "integer" is absent from the decimal list here, so it falls to the
    ''' "text" default, unlike in the other XSD maps.
    ''' </summary>
    Public Shared Function GetAccessTypeFromXSDType(ByVal XSDTypeName As String) As String
        Select Case XSDTypeName.ToLower
            Case "byte"
                Return "integer"
            Case "int"
                Return "integer"
            Case "short"
                Return "integer"
            Case "long"
                Return "integer"
            Case "decimal", "negativeinteger", "positiveinteger", "nonpositiveinteger", "nonnegativeinteger"
                Return "decimal"
            Case "base64binary", "hexbinary"
                Return "replicationid"
            Case "boolean"
                Return "yesno"
            Case "double"
                Return "decimal"
            Case "string"
                Return "text"
            Case "entities", "idrefs", "nmtokens"
                Return "text"
            Case "entity", "id", "idref", "language", "name", "ncname", "nmtoken", "normalizedstring", "notation", "string", "token"
                Return "text"
            Case "float"
                Return "decimal"
            Case "unsignedbyte"
                Return "integer"
            Case "date", "datetime", "gday", "gmonthday", "gyear", "gyearmonth", "month", "time", "timeperiod"
                Return "datetime"
            Case "unsignedint"
                Return "integer"
            Case "unsignedlong"
                Return "integer"
            Case "unsignedshort"
                Return "integer"
        End Select
        Return "text"
    End Function
    ''' <summary>
    ''' Gives a default size for an XSD type name, compared in lower case. The sizes are 4 for byte,
    ''' short, int, unsignedint and unsignedshort; 8 for long, the decimal kinds, double, float, the
    ''' date kinds and unsignedlong; 16 for binary; 1 for boolean; 2 for unsignedbyte; and 100 for
    ''' every string kind and for any unknown name.
    ''' </summary>
    Public Shared Function GetSize(ByVal XSDTypeName As String) As Integer

        Select Case XSDTypeName.ToLower
            Case "byte"
                Return 4
            Case "int"
                Return 4
            Case "short"
                Return 4
            Case "long"
                Return 8
            Case "decimal", "integer", "negativeinteger", "positiveinteger", "nonpositiveinteger", "nonnegativeinteger"
                Return 8
            Case "base64binary", "hexbinary"
                Return 16
            Case "boolean"
                Return 1
            Case "double"
                Return 8
            Case "string"
                Return 100
            Case "entities", "idrefs", "nmtokens"
                Return 100
            Case "entity", "id", "idref", "language", "name", "ncname", "nmtoken", "normalizedstring", "notation", "string", "token"
                Return 100
            Case "float"
                Return 8
            Case "unsignedbyte"
                Return 2
            Case "date", "datetime", "gday", "gmonthday", "gyear", "gyearmonth", "month", "time", "timeperiod"
                Return 8
            Case "unsignedint"
                Return 4
            Case "unsignedlong"
                Return 8
            Case "unsignedshort"
                Return 4
        End Select
        Return 100
    End Function
    ' Builds an array of the values of the given enum type (reflection)
    Public Shared Function GetEnumValues(ByVal enumType As Type) As [System].Enum()

        ' Enum types derive directly from System.Enum, so this test accepts enums only. Each enum
        ' member is a public static field, while the hidden instance field that stores the value
        ' is not static, so the array gets one entry per member. For example, ParameterDirection
        ' gives four entries: Input, Output, InputOutput and ReturnValue.
        If enumType.BaseType Is GetType([System].Enum) Then
            Dim p As System.Reflection.FieldInfo() = enumType.GetFields(System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Static)
            Dim parList(p.Length - 1) As [System].Enum
            For i As Integer = 0 To p.Length - 1
                ' GetValue(Nothing) reads a static field and returns the enum value boxed, which
                ' DirectCast then views as System.Enum.
                parList(i) = DirectCast(p(i).GetValue(Nothing), [System].Enum)
            Next
            Return parList
        Else
            Throw New ArgumentException("enumType parameter is not a System.Enum")
        End If

    End Function
    ' Returns the enum value as System.Enum, so that ToString("G") gives its member name.
    Public Shared Function GetEnumFromValue(ByVal value As [System].Enum) As [System].Enum
        Return value
    End Function
    ''' <summary>
    ''' Creates a provider command for the datasource's select command; the command's connection is
    ''' created but not opened. A Table-type command gets the generated "Select columns From object"
    ''' text and no parameters. Any other command type uses its CommandText as given, gets one
    ''' provider parameter per ParameterManager through GetDBParameter, and is switched to
    ''' StoredProcedure only for that command type. The connection string comes from
    ''' DLClass.Connection, while the provider switch reads ConnectionBuilderInstance.Connection.
    ''' </summary>
    Public Shared Function BuildDBCommand() As IDbCommand
        Select Case ConnectionBuilderInstance.Connection.Provider
            Case EnumerationManager.ProviderType.SQLServer
                Dim cnn As New SqlClient.SqlConnection(ConnectionBuilderInstance.DataSource.DLClass.Connection.ConnectionString)
                Dim cmd As SqlClient.SqlCommand
                If ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.CommandType = EnumerationManager.CommandType.Table Then
                    cmd = New SqlClient.SqlCommand(BuildCommandTextWithoutParameters, cnn)
                Else
                    cmd = New SqlClient.SqlCommand(ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.CommandText, cnn)
                    For Each parameter As ParameterManager In ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ParameterList
                        cmd.Parameters.Add(GetDBParameter(parameter))
                    Next
                    If ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.CommandType = EnumerationManager.CommandType.StoredProcedure Then
                        cmd.CommandType = CommandType.StoredProcedure
                    End If

                End If
                Return cmd
            Case EnumerationManager.ProviderType.Oracle
                Dim cnn As New OracleClient.OracleConnection(ConnectionBuilderInstance.DataSource.DLClass.Connection.ConnectionString)
                Dim cmd As OracleClient.OracleCommand
                If ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.CommandType = EnumerationManager.CommandType.Table Then
                    cmd = New OracleClient.OracleCommand(BuildCommandTextWithoutParameters, cnn)
                Else
                    cmd = New OracleClient.OracleCommand(ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.CommandText, cnn)
                    For Each parameter As ParameterManager In ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ParameterList
                        cmd.Parameters.Add(GetDBParameter(parameter))
                    Next
                    If ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.CommandType = EnumerationManager.CommandType.StoredProcedure Then
                        cmd.CommandType = CommandType.StoredProcedure
                    End If

                End If
                Return cmd
            Case EnumerationManager.ProviderType.ODBC
                Dim cnn As New Odbc.OdbcConnection(ConnectionBuilderInstance.DataSource.DLClass.Connection.ConnectionString)
                Dim cmd As Odbc.OdbcCommand
                If ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.CommandType = EnumerationManager.CommandType.Table Then
                    cmd = New Odbc.OdbcCommand(BuildCommandTextWithoutParameters, cnn)
                Else
                    cmd = New Odbc.OdbcCommand(ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.CommandText, cnn)
                    ' ODBC binds parameters by position, so the order of ParameterList must match
                    ' the order of the "?" markers in CommandText; the parameter names play no
                    ' part in binding.
                    For Each parameter As ParameterManager In ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ParameterList
                        cmd.Parameters.Add(GetDBParameter(parameter))
                    Next
                    If ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.CommandType = EnumerationManager.CommandType.StoredProcedure Then
                        cmd.CommandType = CommandType.StoredProcedure
                    End If

                End If
                Return cmd
            Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access
                Dim cnn As New OleDb.OleDbConnection(ConnectionBuilderInstance.DataSource.DLClass.Connection.ConnectionString)
                Dim cmd As OleDb.OleDbCommand
                If ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.CommandType = EnumerationManager.CommandType.Table Then
                    cmd = New OleDb.OleDbCommand(BuildCommandTextWithoutParameters, cnn)
                Else
                    cmd = New OleDb.OleDbCommand(ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.CommandText, cnn)
                    For Each parameter As ParameterManager In ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ParameterList
                        cmd.Parameters.Add(GetDBParameter(parameter))
                    Next
                    If ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.CommandType = EnumerationManager.CommandType.StoredProcedure Then
                        cmd.CommandType = CommandType.StoredProcedure
                    End If

                End If
                Return cmd

        End Select

        Return Nothing

    End Function
    ''' <summary>
    ''' Builds text such as "Select Id,Name From Customers" from the selected columns and
    ''' ObjectName. With no column selected, the removed character is the space after "Select". A
    ''' name with a space is bracketed unless the command screen has already bracketed it.
    ''' </summary>
    Public Shared Function BuildCommandTextWithoutParameters() As String

        Dim SQL As New StringBuilder("Select ")
        Dim SQLWhere As New StringBuilder(" Where ")
        Dim i As Integer
        i = 0
        ' Lists only columns with IsSelected set, in ColumList order, each followed by a comma.
        For Each col As ColumnManager In ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ColumList
            If col.IsSelected Then
                SQL.Append(col.ColumnName + ",")
            End If
        Next

        ' Drops the last character; for example, "Select Id,Name," becomes "Select Id,Name".
        SQL.Remove(SQL.Length - 1, 1)
        Dim objectName As String = ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ObjectName
        If objectName.Contains(" ") AndAlso Not objectName.StartsWith("[") Then
            objectName = "[" + objectName + "]"
        End If
        SQL.Append(" From " + objectName)

        Return SQL.ToString
    End Function

    ''' <summary>
    ''' Writes the whole ConnectionBuilderInstance.DataSource to CommandPath in the XML
    ''' serialisation format. SaveDataEntry calls it only for paths where no file exists yet.
    ''' </summary>
    Public Shared Sub SaveDataEntryDataSource(ByVal CommandPath As String)
        XmlManager.Serialize(CommandPath, ConnectionBuilderInstance.DataSource, Services.EnumerationManager.SerialisationFormatType.XML)

    End Sub
    ''' <summary>
    ''' Runs the StoredProcedures.XSL template over the saved datasource XML twice. The first pass
    ''' uses the Separator parameter "G", and its output is what ExecuteBatchQuery splits and runs;
    ''' the second pass uses "GO", and its output is kept as the script file. A missing CommandPath
    ''' ends the method with nothing done.
    ''' </summary>
    Public Shared Sub GenerateStoredProcedures(ByVal CommandPath As String)
        Dim XmlDoc As New XmlDocument
        Dim arg As XsltArgumentList
        Dim SPFile As String
        Dim tableName As String
        Dim ProjectFolder As String
        Dim SqlText As String
        Dim SqlDoc As String
        Dim StylesheetDirectory As String
        ProjectFolder = GetProjectsDirectory()
        arg = New XsltArgumentList
        arg.AddParam("Separator", "", "G")
        SPFile = String.Empty

        If Not File.Exists(CommandPath) Then
            Exit Sub
        End If
        ' With no resolver, external references in the document are not fetched while it loads.
        XmlDoc.XmlResolver = Nothing
        XmlDoc.Load(CommandPath)
        SPFile = "\VB.NET\DataLayer\StoredProcedures.XSL"
        StylesheetDirectory = GetStylesheetsDirectory()
        tableName = "StoredProcedures.sql"
        ' Both passes write to the same temp.txt in the Projects folder, so each output must be
        ' read back before the next transform overwrites the file.
        XmlManager.Transform(CommandPath, StylesheetDirectory + SPFile, ProjectFolder + "\temp.txt", arg)
        SqlText = FileManager.ReadFile(ProjectFolder + "\temp.txt")
        arg = New XsltArgumentList
        arg.AddParam("Separator", "", "GO")
        XmlManager.Transform(CommandPath, StylesheetDirectory + SPFile, ProjectFolder + "\temp.txt", arg)
        SqlDoc = FileManager.ReadFile(ProjectFolder + "\temp.txt")
        ' The loaded XmlDoc is passed on so that ExecuteBatchQuery can rewrite its commands and
        ' save it back to CommandPath once the script has run.
        ExecuteBatchQuery(XmlDoc, SqlText, SqlDoc, CommandPath)
    End Sub

    ''' <summary>
    ''' Writes SqlDoc as TableName + ".sql" in the SQL subfolder of the project named by
    ''' Program.ProjectName, creating the folder on first use. For example, TableName "Customers"
    ''' gives Projects\&lt;project&gt;\SQL\Customers.sql, and any older file of that name is deleted
    ''' first.
    ''' </summary>
    Public Shared Sub SaveSQL(ByVal SqlDoc As String, ByVal TableName As String)
        Dim ProjectSQLFolder As String
        Dim ProjectSQLPath As String

        ' Saving SQL code to the filesystem
        ProjectSQLFolder = GetProjectDirectory(Program.ProjectName) + "\SQL"
        If Not Directory.Exists(ProjectSQLFolder) Then
            Directory.CreateDirectory(ProjectSQLFolder)
        End If

        ProjectSQLPath = ProjectSQLFolder + "\" + TableName + ".sql"
        If File.Exists(ProjectSQLPath) Then
            File.Delete(ProjectSQLPath)
        End If
        FileManager.WriteFile(ProjectSQLPath, SqlDoc)
    End Sub
    ''' <summary>
    ''' Runs the generated procedure script on SQL Server inside one transaction. On success it
    ''' rewrites every command of type Table in the XML file to call its new procedure, then
    ''' saves the file and a copy of the script. Sql is the text built with separator "G" and is
    ''' split at the separator lines before running. SqlDoc is the "GO" version that is written to
    ''' disk.
    ''' </summary>
    Private Shared Sub ExecuteBatchQuery(ByVal XmlDoc As XmlDocument, ByVal Sql As String, ByVal SqlDoc As String, ByVal CommandPath As String)

        Dim connectionString As String
        Dim Provider As String
        Dim TableName As String
        ' These XPath queries take the first match anywhere in the document. A missing Provider or
        ' ConnectionString node makes InnerText throw here, outside any Try, and the exception
        ' reaches the caller.
        Provider = XmlDoc.DocumentElement.SelectSingleNode("//Provider").InnerText
        connectionString = XmlDoc.DocumentElement.SelectSingleNode("//ConnectionString").InnerText
        TableName = String.Empty
        ' String.Compare returns 0 for an exact "SQLServer", so that value goes on. The method
        ' stops here only when Compare returns -1, which happens when Provider sorts before
        ' "SQLServer".
        If String.Compare(Provider, "SQLServer") = -1 Then
            Exit Sub
        End If
        Try
            ' The first command whose CommandType is "Table", checked in Select, Search, Insert,
            ' Update, Delete order, supplies TableName. If a checked command node is missing,
            ' InnerText throws and the empty Catch leaves TableName empty, so the later commands
            ' are not tried. With no Table-type command at all, the method ends below without
            ' touching the database.
            If XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SelectCommand/CommandType").InnerText = "Table" Then
                TableName = XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SelectCommand/ObjectName").InnerText
            ElseIf XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SearchCommand/CommandType").InnerText = "Table" Then
                TableName = XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SearchCommand/ObjectName").InnerText
            ElseIf XmlDoc.DocumentElement.SelectSingleNode("//DLClass/InsertCommand/CommandType").InnerText = "Table" Then
                TableName = XmlDoc.DocumentElement.SelectSingleNode("//DLClass/InsertCommand/ObjectName").InnerText
            ElseIf XmlDoc.DocumentElement.SelectSingleNode("//DLClass/UpdateCommand/CommandType").InnerText = "Table" Then
                TableName = XmlDoc.DocumentElement.SelectSingleNode("//DLClass/UpdateCommand/ObjectName").InnerText
            ElseIf XmlDoc.DocumentElement.SelectSingleNode("//DLClass/DeleteCommand/CommandType").InnerText = "Table" Then
                TableName = XmlDoc.DocumentElement.SelectSingleNode("//DLClass/DeleteCommand/ObjectName").InnerText
            End If
        Catch ex As Exception
        End Try

        If TableName = String.Empty Then
            Exit Sub
        End If


        ' All batches share one transaction, so a batch that fails rolls back every procedure
        ' created by the batches before it.
        Using cnn As New SqlClient.SqlConnection(connectionString)
            cnn.Open()
            Dim cmd As SqlClient.SqlCommand = cnn.CreateCommand
            Dim tran As SqlClient.SqlTransaction = cnn.BeginTransaction()
            cmd.Connection = cnn
            cmd.Transaction = tran

            Try
                ' The batches end at the lines that hold only the separator.
                Dim sqllist As String() = System.Text.RegularExpressions.Regex.Split(Sql, "^\s*G\s*$", System.Text.RegularExpressions.RegexOptions.Multiline)
                Dim query As String
                For Each query In sqllist
                    ' Splitting leaves empty or whitespace-only pieces, for example after a final
                    ' "G" line, and these are skipped; every other piece is trimmed before it
                    ' runs. A line holding "GO" would not match the split pattern, so only the "G"
                    ' output can be split here.
                    If query.Trim() <> String.Empty Then
                        cmd.CommandText = query.Trim()
                        cmd.ExecuteNonQuery()
                    End If
                Next
                ' Each Table-type command is repointed to a procedure named "sp" + verb + object
                ' name. For example, ObjectName "Customers" gives CommandText "spSelectCustomers",
                ' ObjectName "spSelectCustomers" and CommandType "StoredProcedure". CommandText
                ' must be set before ObjectName because both statements read the unprefixed
                ' ObjectName; in the other order the result would be "spSelectspSelectCustomers".
                If Not XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SelectCommand") Is Nothing Then
                    If XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SelectCommand/CommandType").InnerText = "Table" Then
                        ' TableName is reassigned by each rewritten command, so the script is
                        ' saved under the object name of the last command rewritten. For
                        ' datasources made by BuildDataCommands, all five commands carry the same
                        ' table name.
                        TableName = XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SelectCommand/ObjectName").InnerText
                        XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SelectCommand/CommandText").InnerText = "spSelect" + XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SelectCommand/ObjectName").InnerText
                        XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SelectCommand/ObjectName").InnerText = "spSelect" + XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SelectCommand/ObjectName").InnerText
                        XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SelectCommand/CommandType").InnerText = "StoredProcedure"
                    End If
                End If
                ' Command nodes that are absent from the file are skipped by the Nothing test, so
                ' a datasource saved without an update command still goes through.
                If Not XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SearchCommand") Is Nothing Then
                    If XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SearchCommand/CommandType").InnerText = "Table" Then
                        TableName = XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SearchCommand/ObjectName").InnerText
                        XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SearchCommand/CommandText").InnerText = "spSearch" + XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SearchCommand/ObjectName").InnerText
                        XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SearchCommand/ObjectName").InnerText = "spSearch" + XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SearchCommand/ObjectName").InnerText
                        XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SearchCommand/CommandType").InnerText = "StoredProcedure"
                    End If
                End If
                If Not XmlDoc.DocumentElement.SelectSingleNode("//DLClass/InsertCommand") Is Nothing Then
                    If XmlDoc.DocumentElement.SelectSingleNode("//DLClass/InsertCommand/CommandType").InnerText = "Table" Then
                        TableName = XmlDoc.DocumentElement.SelectSingleNode("//DLClass/InsertCommand/ObjectName").InnerText
                        XmlDoc.DocumentElement.SelectSingleNode("//DLClass/InsertCommand/CommandText").InnerText = "spInsert" + XmlDoc.DocumentElement.SelectSingleNode("//DLClass/InsertCommand/ObjectName").InnerText
                        XmlDoc.DocumentElement.SelectSingleNode("//DLClass/InsertCommand/ObjectName").InnerText = "spInsert" + XmlDoc.DocumentElement.SelectSingleNode("//DLClass/InsertCommand/ObjectName").InnerText
                        XmlDoc.DocumentElement.SelectSingleNode("//DLClass/InsertCommand/CommandType").InnerText = "StoredProcedure"
                    End If
                End If
                If Not XmlDoc.DocumentElement.SelectSingleNode("//DLClass/UpdateCommand") Is Nothing Then
                    If XmlDoc.DocumentElement.SelectSingleNode("//DLClass/UpdateCommand/CommandType").InnerText = "Table" Then
                        TableName = XmlDoc.DocumentElement.SelectSingleNode("//DLClass/UpdateCommand/ObjectName").InnerText
                        XmlDoc.DocumentElement.SelectSingleNode("//DLClass/UpdateCommand/CommandText").InnerText = "spUpdate" + XmlDoc.DocumentElement.SelectSingleNode("//DLClass/UpdateCommand/ObjectName").InnerText
                        XmlDoc.DocumentElement.SelectSingleNode("//DLClass/UpdateCommand/ObjectName").InnerText = "spUpdate" + XmlDoc.DocumentElement.SelectSingleNode("//DLClass/UpdateCommand/ObjectName").InnerText
                        XmlDoc.DocumentElement.SelectSingleNode("//DLClass/UpdateCommand/CommandType").InnerText = "StoredProcedure"
                    End If
                End If
                If Not XmlDoc.DocumentElement.SelectSingleNode("//DLClass/DeleteCommand") Is Nothing Then
                    If XmlDoc.DocumentElement.SelectSingleNode("//DLClass/DeleteCommand/CommandType").InnerText = "Table" Then
                        TableName = XmlDoc.DocumentElement.SelectSingleNode("//DLClass/DeleteCommand/ObjectName").InnerText
                        XmlDoc.DocumentElement.SelectSingleNode("//DLClass/DeleteCommand/CommandText").InnerText = "spDelete" + XmlDoc.DocumentElement.SelectSingleNode("//DLClass/DeleteCommand/ObjectName").InnerText
                        XmlDoc.DocumentElement.SelectSingleNode("//DLClass/DeleteCommand/ObjectName").InnerText = "spDelete" + XmlDoc.DocumentElement.SelectSingleNode("//DLClass/DeleteCommand/ObjectName").InnerText
                        XmlDoc.DocumentElement.SelectSingleNode("//DLClass/DeleteCommand/CommandType").InnerText = "StoredProcedure"
                    End If
                End If
                ' The XML file is saved only after Commit, so a run that rolls back leaves the
                ' file pointing at its original table commands. A failure in SaveSQL is ignored,
                ' because by then the database and the XML already hold the new state.
                tran.Commit()
                XmlDoc.Save(CommandPath)
                Try
                    SaveSQL(SqlDoc, TableName)
                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' A committed transaction has no connection left and is not rolled back.
                If tran.Connection IsNot Nothing Then tran.Rollback()
                ' cmd.CommandText still holds the batch that was running when the error occurred,
                ' or the last batch run if the error came afterwards during the XML rewrite or
                ' save.
                MessageBox.Show(ex.Message + System.Environment.NewLine + cmd.CommandText)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Serialises ConnectionBuilderInstance.Lookup. The overload below writes a lookup passed in by
    ''' the caller, which is how SaveLookups saves each entry.
    ''' </summary>
    Public Shared Sub SaveLookupDatasource(ByVal CommandPath As String)
        XmlManager.Serialize(CommandPath, ConnectionBuilderInstance.Lookup, Services.EnumerationManager.SerialisationFormatType.XML)

    End Sub
    Public Shared Sub SaveLookupDatasource(ByVal CommandPath As String, ByVal lp As LPClassManager)

        XmlManager.Serialize(CommandPath, lp, Services.EnumerationManager.SerialisationFormatType.XML)
    End Sub
    Public Shared Sub SaveLoginDataSource(ByVal CommandPath As String)
        XmlManager.Serialize(CommandPath, ConnectionBuilderInstance.Login, Services.EnumerationManager.SerialisationFormatType.XML)
    End Sub

    ''' <summary>
    ''' CType throws InvalidCastException if DeSerialize returns an object of another type.
    ''' CreateDataEntryDataSourceFromTables still tests the result for Nothing after calling this.
    ''' </summary>
    Public Shared Function LoadDataEntryDataSource(ByVal CommandPath As String, ByVal DataSource As DataSourceManager) As DataSourceManager
        Return CType(XmlManager.DeSerialize(CommandPath, DataSource, Services.EnumerationManager.SerialisationFormatType.XML), DataSourceManager)
    End Function
    Public Shared Function LoadLookupDatasource(ByVal CommandPath As String, ByVal Lookup As LPClassManager) As LPClassManager
        Return CType(XmlManager.DeSerialize(CommandPath, Lookup, Services.EnumerationManager.SerialisationFormatType.XML), LPClassManager)
    End Function
    Public Shared Function LoadLoginDataSource(ByVal CommandPath As String, ByVal Login As LoginDataSourceManager) As LoginDataSourceManager
        Return CType(XmlManager.DeSerialize(CommandPath, Login, Services.EnumerationManager.SerialisationFormatType.XML), LoginDataSourceManager)
    End Function

    ''' <summary>
    ''' Applies the stylesheet to the datasource XML, writes temp.vb in Program.CommandStoragePath,
    ''' and returns that file's whole text. Every call reuses the same temp file, so two calls must
    ''' not overlap.
    ''' </summary>
    Public Shared Function GenerateVBCode(ByVal CommandPath As String, ByVal StylesheetPath As String) As String
        XmlManager.Transform(CommandPath, StylesheetPath, Program.CommandStoragePath + "\temp.vb")
        Dim sr As System.IO.StreamReader = System.IO.File.OpenText(Program.CommandStoragePath + "\temp.vb")
        Return sr.ReadToEnd

    End Function
    Public Shared Sub DisplayException(ByVal ex As Exception, ByVal frm As Form)
        MessageBox.Show(frm, ex.Message)
    End Sub
    ''' <summary>
    ''' Returns the Misc directory.
    ''' </summary>
    Public Shared Function GetMiscDirectory() As String
        Dim info As DirectoryInfo = Directory.GetParent(GetAssemblyDirectory)


        ' Ends with a backslash, so LoadRoles appends "Roles.xml" directly. The folder is spelled
        ' "Miscelleneous" here and in LoadMiscDataSources, and both places must keep the same
        ' spelling.
        Return GetAssemblyDirectory() + "\Projects\Miscelleneous\"
    End Function
    ''' <summary>
    ''' Returns the data entry directory of a project.
    ''' </summary>
    Public Shared Function GetDataEntryDirectory(ByVal ProjectName As String) As String
        Dim info As DirectoryInfo = Directory.GetParent(GetAssemblyDirectory)


        ' Ends with a backslash, so callers append a file name directly; for example, the
        ' directory for project "Shop" plus "Orders.xml" gives Projects\Shop\DataEntry\Orders.xml.
        Return GetAssemblyDirectory() + "\Projects\" + ProjectName + "\DataEntry\"
    End Function
    ''' <summary>
    ''' Returns the lookup directory of a project.
    ''' </summary>
    Public Shared Function GetLookupDirectory(ByVal ProjectName As String) As String
        Dim info As DirectoryInfo = Directory.GetParent(GetAssemblyDirectory)


        ' Ends with a backslash. BuildDataEntryFormnMappings searches this folder for "*.xml"
        ' lookup files.
        Return GetAssemblyDirectory() + "\Projects\" + ProjectName + "\Lookup\"
    End Function
    ''' <summary>
    ''' Returns the login directory of a project.
    ''' </summary>
    Public Shared Function GetLoginDirectory(ByVal ProjectName As String) As String
        Dim info As DirectoryInfo = Directory.GetParent(GetAssemblyDirectory)


        Return GetAssemblyDirectory() + "\Projects\" + ProjectName + "\Login\"
    End Function

    ''' <summary>
    ''' Returns the projects directory.
    ''' </summary>
    Public Shared Function GetProjectsDirectory() As String
        Dim info As DirectoryInfo = Directory.GetParent(GetAssemblyDirectory)

        ' Has no trailing separator, unlike the DataEntry, Lookup and Login helpers, so callers
        ' such as GenerateStoredProcedures add "\" themselves.
        Return GetAssemblyDirectory() + "\Projects"
    End Function
    ''' <summary>
    ''' Returns the folder of the executing assembly.
    ''' </summary>
    Public Shared Function GetAssemblyDirectory() As String
        Dim mainAssembly As System.Reflection.Assembly
        mainAssembly = System.Reflection.Assembly.GetExecutingAssembly
        ' Location is the full path of this assembly's file, so its parent is the folder that
        ' holds it. Every Projects, Templates and Resources path in this class is built from this
        ' value.
        Dim info As DirectoryInfo = Directory.GetParent(mainAssembly.Location)
        Return info.FullName
    End Function
    ''' <summary>
    ''' Returns the name of the addin folder.
    ''' </summary>
    Public Shared Function GetAddinDirectory() As String
        ' Returns the folder one level above the assembly folder; this is the only helper here
        ' whose result lies outside that folder.
        Dim info As DirectoryInfo = Directory.GetParent(GetAssemblyDirectory)

        Return info.FullName
    End Function
    ''' <summary>
    ''' Returns the resources directory.
    ''' </summary>
    Public Shared Function GetResourceDirectory() As String
        Dim info As DirectoryInfo = Directory.GetParent(GetAssemblyDirectory)

        Return GetAssemblyDirectory() + "\Resources"
    End Function
    ''' <summary>
    ''' Returns the commands directory.
    ''' </summary>

    Public Shared Function GetCommandsDirectory() As String
        Dim info As DirectoryInfo = Directory.GetParent(GetAssemblyDirectory)


        ' Gives the same folder as GetProjectsDirectory, because command files are stored under
        ' the Projects tree.
        Return GetAssemblyDirectory() + "\Projects"
    End Function
    ''' <summary>
    ''' Returns the selected project directory.
    ''' </summary>

    Public Shared Function GetProjectDirectory(ByVal ProjectName As String) As String
        Dim info As DirectoryInfo = Directory.GetParent(GetAssemblyDirectory)


        Return GetAssemblyDirectory() + "\Projects\" + ProjectName
    End Function
    ''' <summary>
    ''' Returns the templates directory.
    ''' </summary>

    Public Shared Function GetStylesheetsDirectory() As String
        Dim info As DirectoryInfo = Directory.GetParent(GetAssemblyDirectory)


        Return GetAssemblyDirectory() + "\Templates"
    End Function

    Public Shared Function GetAccessDatabase() As String
        Dim info As DirectoryInfo = Directory.GetParent(GetAssemblyDirectory)

        ' Gives the path of an .mdb file beside the assembly; whether the file exists is not
        ' checked.
        Return GetAssemblyDirectory() + "\Northwind.mdb"
    End Function
    ''' <summary>
    ''' Inserts a space before each capital letter that follows a non-capital, so a run of capitals
    ''' stays together: "CustomerID" becomes "Customer ID" and "OrderDate" becomes "Order Date".
    ''' Digits count as non-capitals, so "Line2Total" becomes "Line2 Total". Because word(0) is read
    ''' first, an empty string throws IndexOutOfRangeException.
    ''' </summary>
    Public Shared Function SplitCamelCaseWord(ByVal word As String) As String
        Dim sb As New StringBuilder(CStr(word(0)))
        For i As Integer = 1 To word.Length - 1
            If Char.IsUpper(word, i) Then
                If Not Char.IsUpper(word, i - 1) Then
                    sb.Append(" ")
                    sb.Append(word.Chars(i))
                Else
                    sb.Append(word.Chars(i))
                End If

            Else
                sb.Append(word.Chars(i))
            End If
        Next i
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Loads the data entry datasource to the treeview.
    ''' </summary>
    Public Shared Sub LoadDataEntryDataSources(ByVal trw As TreeView, ByVal ProjectName As String)
        Dim rootNode As TreeNode = Nothing
        Dim filelist As String()
        filelist = Nothing
        ' GetFiles throws if the DataEntry folder is missing; CreateNewProject is what creates it.
        ' Nodes are appended, not replaced, so a caller refreshing the tree must clear it first.
        ' Each node shows the file name without its extension and keeps the full path in Tag.
        filelist = Directory.GetFiles(GetProjectDirectory(ProjectName) + "\DataEntry", "*.xml")
        If Not filelist Is Nothing And filelist.Length <> 0 Then
            trw.BeginUpdate()

            For Each f As String In filelist
                rootNode = New TreeNode

                rootNode.Text = Path.GetFileNameWithoutExtension(f)
                rootNode.Tag = f
                trw.Nodes.Add(rootNode)
            Next

            trw.EndUpdate()
        End If
    End Sub
    ''' <summary>
    ''' Loads the lookup datasource to the treeview.
    ''' </summary>
    Public Shared Sub LoadLookupDataSources(ByVal trw As TreeView, ByVal ProjectName As String)
        Dim rootNode As TreeNode = Nothing
        Dim filelist As String()
        filelist = Nothing
        ' Works like the data entry loader but reads the Lookup folder; it has the same
        ' append-only behaviour and the same error when the folder is absent.
        filelist = Directory.GetFiles(GetProjectDirectory(ProjectName) + "\Lookup", "*.xml")
        If Not filelist Is Nothing And filelist.Length <> 0 Then
            trw.BeginUpdate()

            For Each f As String In filelist
                rootNode = New TreeNode

                rootNode.Text = Path.GetFileNameWithoutExtension(f)
                rootNode.Tag = f
                trw.Nodes.Add(rootNode)
            Next

            trw.EndUpdate()
        End If
    End Sub
    Public Shared Sub LoadLoginDataSources(ByVal trw As TreeView, ByVal ProjectName As String)
        Dim rootNode As TreeNode = Nothing
        Dim filelist As String()
        filelist = Nothing
        ' Reads the Login folder, which CreateNewProject creates, and appends nodes in the same
        ' way as the other loaders.
        filelist = Directory.GetFiles(GetProjectDirectory(ProjectName) + "\Login", "*.xml")
        If Not filelist Is Nothing And filelist.Length <> 0 Then
            trw.BeginUpdate()

            For Each f As String In filelist
                rootNode = New TreeNode

                rootNode.Text = Path.GetFileNameWithoutExtension(f)
                rootNode.Tag = f
                trw.Nodes.Add(rootNode)
            Next

            trw.EndUpdate()
        End If
    End Sub

    Public Shared Sub LoadMiscDataSources(ByVal trw As TreeView)
        Dim currentDir As String
        Dim FilePath As String
        Dim rootNode As TreeNode = Nothing
        Dim filelist As String()
        filelist = Nothing
        currentDir = GetAssemblyDirectory()
        FilePath = currentDir + "\Projects\Miscelleneous"
        ' Reads the shared Miscelleneous folder, which does not belong to any one project.
        ' CreateNewProject does not create it, so GetFiles throws DirectoryNotFoundException if
        ' the folder is absent.
        filelist = Directory.GetFiles(FilePath, "*.xml")
        If Not filelist Is Nothing And filelist.Length <> 0 Then
            trw.BeginUpdate()

            For Each f As String In filelist

                rootNode = New TreeNode
                rootNode.Text = Path.GetFileNameWithoutExtension(f)
                rootNode.Tag = f
                trw.Nodes.Add(rootNode)

            Next

            trw.EndUpdate()
        End If
    End Sub
    Public Shared Sub LoadLookupDataSources(ByVal combo As DataGridViewComboBoxColumn, ByVal ProjectName As String)
        Dim currentDir As String
        Dim FilePath As String
        Dim filelist As String()
        filelist = Nothing
        currentDir = GetAssemblyDirectory()
        FilePath = currentDir + "\Projects\" + ProjectName + "\Lookup"
        filelist = Directory.GetFiles(FilePath, "*.xml")
        ' Refills the grid combo column from scratch. "[None]" always comes first and is the same
        ' text BuildDataEntryFormnMappings stores when a column has no lookup.
        combo.Items.Clear()
        combo.Items.Add("[None]")
        If Not filelist Is Nothing And filelist.Length <> 0 Then
            Dim xml As XmlDocument
            For Each f As String In filelist
                xml = New XmlDocument
                xml.XmlResolver = Nothing
                Try
                    xml.Load(f)
                    ' Only files whose root element is named "Lookup" are listed. A file that
                    ' fails to load is dropped by the empty Catch, so a malformed file simply does
                    ' not appear.
                    If xml.DocumentElement.Name = "Lookup" Then
                        combo.Items.Add(Path.GetFileNameWithoutExtension(f))
                    End If
                Catch ex As Exception

                End Try
                xml = Nothing
            Next
        End If
    End Sub
    Public Shared Sub LoadDataEntryDataSources(ByVal combo As ComboBox, ByVal ProjectName As String)
        Dim currentDir As String
        Dim FilePath As String
        Dim filelist As String()
        filelist = Nothing
        currentDir = GetAssemblyDirectory()
        FilePath = currentDir + "\Projects\" + ProjectName + "\DataEntry"
        filelist = Directory.GetFiles(FilePath, "*.xml")
        combo.Items.Clear()
        combo.Items.Add("[None]")
        If Not filelist Is Nothing And filelist.Length <> 0 Then
            Dim xml As XmlDocument
            For Each f As String In filelist
                xml = New XmlDocument
                xml.XmlResolver = Nothing
                Try
                    xml.Load(f)
                    ' Lists only files whose root element is "DataSource", which is the root
                    ' written for data entry datasources; files that cannot be loaded are skipped
                    ' without a message.
                    If xml.DocumentElement.Name = "DataSource" Then
                        combo.Items.Add(Path.GetFileNameWithoutExtension(f))
                    End If
                Catch ex As Exception

                End Try
                xml = Nothing
            Next
        End If
    End Sub
    ''' <summary>
    ''' Creates a data entry datasource from several database tables.
    ''' </summary>
    Public Shared Sub CreateDataEntryDataSourceFromTables(ByVal TableList As StringCollection, ByVal TableRelationsDataSet As TableRelations, ByVal ProjectName As String)
        Dim DestinationKeyColumn As ColumnManager = Nothing
        Dim FKColumn As ColumnManager = Nothing
        ' Reset for this run. A table name is added once its file has been handled, so the later
        ' passes skip it.
        GeneratedDataSources = New StringCollection
        ' First pass: the child table of every included relation is built and saved once. A table
        ' without a primary key is not recorded, so the third pass tries it again and skips it
        ' again.
        For Each row As TableRelations.TableRelationsRow In TableRelationsDataSet.TableRelations.Rows
            If row.Include Then
                If Not GeneratedDataSources.Contains(row.ChildTable) Then
                    InitialiseDatasource()
                    If HasPrimaryKey(row.ChildTable) Then
                        ' This overload writes the datasource name, which is the table name
                        ' without spaces, into row.ChildDSName before saving; for example, "Order
                        ' Details" gives "OrderDetails".
                        CreateDataEntryDataSourceFromTable(row.ChildTable, row, ProjectName)
                        ' Copies that name to every other included row with the same child table,
                        ' so the second pass can find the child's file from any relation that uses
                        ' it. The filter compares Include to the text "True" that CStr(True)
                        ' produces.
                        Dim newRows() As TableRelations.TableRelationsRow = CType(TableRelationsDataSet.TableRelations.Select("ChildTable = '" + row.ChildTable + "' AND Include =" + CStr(True)), TableRelations.TableRelationsRow())
                        For Each newRow As TableRelations.TableRelationsRow In newRows
                            newRow.ChildDSName = (row.ChildDSName)
                        Next
                        GeneratedDataSources.Add(row.ChildTable)
                    End If
                End If

            End If
        Next
        ' Second pass: each included parent table not yet handled is built without saving, gains
        ' one ChildDataSourceManager per included relation whose child file exists, and is then
        ' saved. A table that was saved as a child in the first pass is skipped here, so it gets
        ' no child datasources.
        For Each row As TableRelations.TableRelationsRow In TableRelationsDataSet.TableRelations.Rows
            If row.Include Then
                ' Runs for every included row, before the handled test, so the shared datasource
                ' is reset even when this parent is then skipped.
                InitialiseDatasource()
                If Not GeneratedDataSources.Contains(row.ParentTable) Then
                    If HasPrimaryKey(row.ParentTable) Then
                        CreateDataEntryDataSourceFromTableNoSave(row.ParentTable, ProjectName)
                        Dim newRows() As TableRelations.TableRelationsRow = CType(TableRelationsDataSet.TableRelations.Select("ParentTable = '" + row.ParentTable + "' AND Include =" + CStr(True)), TableRelations.TableRelationsRow())
                        Dim DataSource As DataSourceManager
                        Dim NewDataSource As DataSourceManager
                        Dim fl As String
                        For Each newRow As TableRelations.TableRelationsRow In newRows
                            ' The child file path comes from the ChildDSName set in the first
                            ' pass, for example DataEntry\OrderDetails.xml. A child that was never
                            ' saved has no file here, so its relation adds nothing.
                            fl = GetDataEntryDirectory(ProjectName) + newRow.ChildDSName + ".xml"
                            If IO.File.Exists(fl) Then
                                NewDataSource = New DataSourceManager
                                DataSource = LoadDataEntryDataSource(fl, NewDataSource)
                                If Not DataSource Is Nothing Then

                                    DestinationKeyColumn = Nothing
                                    FKColumn = Nothing
                                    ' The parent column is found by the relation's PrimaryKey name
                                    ' among the parent's select columns, and the child column by
                                    ' ForeignKey among the loaded child's select columns. Both are
                                    ' exact, case-sensitive matches, and the first hit wins.
                                    For Each col As ColumnManager In ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ColumList
                                        If col.ColumnName = newRow.PrimaryKey Then
                                            DestinationKeyColumn = col
                                            Exit For
                                        End If
                                    Next
                                    For Each col As ColumnManager In DataSource.DLClass.SelectCommand.ColumList
                                        If col.ColumnName = newRow.ForeignKey Then
                                            FKColumn = col
                                            Exit For
                                        End If
                                    Next
                                    ' Created on demand because InitialiseDatasource set the list
                                    ' to Nothing.
                                    If ConnectionBuilderInstance.DataSource.ChildDataSources Is Nothing Then
                                        ConnectionBuilderInstance.DataSource.ChildDataSources = New List(Of ChildDataSourceManager)
                                    End If
                                    ' A relation whose key column or foreign key column was not
                                    ' found adds no child datasource.
                                    If Not DestinationKeyColumn Is Nothing AndAlso Not FKColumn Is Nothing Then
                                        Dim ChildDSM As ChildDataSourceManager
                                        ChildDSM = BuildChildDataSource(DataSource, DestinationKeyColumn, FKColumn, row.ParentTable)
                                        ConnectionBuilderInstance.DataSource.ChildDataSources.Add(ChildDSM)
                                    End If
                                End If


                            End If
                        Next
                        ' SaveDataEntry keeps any file that already exists, so a parent file
                        ' written by an earlier run keeps its old child list.
                        GeneratedDataSources.Add(row.ParentTable)
                        SaveDataEntry(row.ParentTable, ProjectName)
                    End If
                End If
            End If
        Next
        ' Third pass: tables picked in the list that took part in no handled relation go through
        ' the single-table path.
        For Each item As String In TableList
            If Not GeneratedDataSources.Contains(item) Then
                CreateDataEntryDataSourceFromTable(item, ProjectName)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Creates a data entry datasource from several database tables.
    ''' </summary>
    Public Shared Sub CreateDataEntryDataSourceFromTables(ByVal TableList As StringCollection, ByVal ProjectName As String)
        For Each item As String In TableList
            CreateDataEntryDataSourceFromTable(item, ProjectName)
        Next
    End Sub
    ''' <summary>
    ''' Creates a data entry datasource from all the database tables.
    ''' </summary>
    Public Shared Sub CreateDataEntryDataSourceFromTables(ByVal ProjectName As String)
        'Get list of all tables to process
        'Build List of commands parameters for all tables.
        Select Case ConnectionBuilderInstance.Connection.Provider

            Case EnumerationManager.ProviderType.SQLServer
                Dim cnn As New SqlClient.SqlConnection
                Dim schemaTable As DataTable
                Try
                    cnn.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    cnn.Open()
                    ' The "Tables" schema collection also lists views; only rows whose TABLE_TYPE
                    ' is "BASE TABLE" are built. The schema connection stays open during the loop
                    ' while each table opens its own connections. An error in any table stops the
                    ' loop and propagates after Finally closes the connection.
                    schemaTable = cnn.GetSchema("Tables")
                    For Each schemaRow As DataRow In schemaTable.Rows
                        If schemaRow("TABLE_TYPE").ToString.ToUpper = "BASE TABLE" Then
                            CreateDataEntryDataSourceFromTable(schemaRow("TABLE_NAME").ToString, ProjectName)
                        End If
                    Next

                Finally
                    If cnn.State = ConnectionState.Open Then
                        cnn.Close()
                    End If
                End Try
            Case EnumerationManager.ProviderType.Oracle
                Dim cnn As New OracleClient.OracleConnection
                Dim schemaTable As DataTable
                Try
                    cnn.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    cnn.Open()
                    schemaTable = cnn.GetSchema("Tables")

                    For Each schemaRow As DataRow In schemaTable.Rows

                        ' Oracle's collection has a TYPE column instead of TABLE_TYPE, and tables
                        ' of type "SYSTEM" are skipped.
                        If schemaRow("TYPE").ToString.ToUpper <> "SYSTEM" Then
                            CreateDataEntryDataSourceFromTable(schemaRow("TABLE_NAME").ToString, ProjectName)
                        End If
                    Next

                Finally
                    If cnn.State = ConnectionState.Open Then
                        cnn.Close()
                    End If
                End Try
            Case EnumerationManager.ProviderType.ODBC
                Dim cnn As New Odbc.OdbcConnection
                Dim schemaTable As DataTable
                Try
                    cnn.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    cnn.Open()

                    schemaTable = cnn.GetSchema("Tables")

                    For Each schemaRow As DataRow In schemaTable.Rows
                        ' Every ODBC row except those typed "SYSTEM TABLE" is built, so views are
                        ' included as well.
                        If schemaRow("TABLE_TYPE").ToString.ToUpper <> "SYSTEM TABLE" Then
                            CreateDataEntryDataSourceFromTable(schemaRow("TABLE_NAME").ToString, ProjectName)

                        End If
                    Next

                Finally
                    If cnn.State = ConnectionState.Open Then

                        cnn.Close()
                    End If
                End Try
            ' Excel and Text sources are read through OLE DB too.
            Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access, EnumerationManager.ProviderType.Excel, EnumerationManager.ProviderType.Text

                Dim cnn As New OleDb.OleDbConnection
                Dim schemaTable As DataTable
                Try
                    cnn.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    cnn.Open()

                    schemaTable = cnn.GetSchema("Tables")

                    For Each schemaRow As DataRow In schemaTable.Rows

                        ' This comparison is case-sensitive, since there is no ToUpper, and it
                        ' excludes "SYSTEM TABLE", "ACCESS TABLE" and "SYSTEM VIEW"; ordinary
                        ' tables and views both pass.
                        If schemaRow("TABLE_TYPE").ToString <> "SYSTEM TABLE" AndAlso schemaRow("TABLE_TYPE").ToString <> "ACCESS TABLE" AndAlso schemaRow("TABLE_TYPE").ToString <> "SYSTEM VIEW" Then
                            CreateDataEntryDataSourceFromTable(schemaRow("TABLE_NAME").ToString, ProjectName)
                        End If
                    Next

                Finally
                    If cnn.State = ConnectionState.Open Then
                        cnn.Close()

                    End If
                End Try

        End Select
    End Sub
    ''' <summary>
    ''' Creates a data entry datasource from a database table.
    ''' </summary>

    Public Shared Sub CreateDataEntryDataSourceFromTable(ByVal TableName As String, ByVal ProjectName As String)
        ' Resets the shared datasource first. HasPrimaryKey then empties the select column list,
        ' and a table with no key column produces nothing.
        InitialiseDatasource()
        If HasPrimaryKey(TableName) = True Then
            ' The order matters. The column lists feed the command text, the parameters must exist
            ' before BuildBLMappings links them to properties, and the BL mappings must exist
            ' before the validation rules attach to them. The form mappings read each mapping's
            ' MaxLength rule, BuildFinalProperties names the classes created by the earlier steps,
            ' and SaveDataEntry builds the file name from the Name that BuildFinalProperties sets.
            GetColumnTables(TableName)
            BuildDataCommands(TableName)
            BuildCommandsParameters()
            BuildBLMappings()
            BuildValidationRules()
            BuildSearchFormnMappings()
            BuildDataEntryFormnMappings(ProjectName)
            BuildFinalProperties(TableName)
            ' Needs the BLClass that BuildBLMappings created. It does nothing if the roles file is
            ' absent.
            LoadRoles()
            SaveDataEntry(TableName, ProjectName)
        End If
    End Sub
    ''' <summary>
    ''' Relation variant: the caller has already run InitialiseDatasource and HasPrimaryKey, so this
    ''' runs the build steps directly and records the datasource name in the relation row before
    ''' saving.
    ''' </summary>
    Public Shared Sub CreateDataEntryDataSourceFromTable(ByVal TableName As String, ByVal row As TableRelations.TableRelationsRow, ByVal ProjectName As String)
        GetColumnTables(TableName)
        BuildDataCommands(TableName)
        BuildCommandsParameters()
        BuildBLMappings()
        LoadRoles()
        BuildValidationRules()
        BuildSearchFormnMappings()
        BuildDataEntryFormnMappings(ProjectName)
        BuildFinalProperties(TableName)
        ' Name was set by BuildFinalProperties just above, and the first pass of
        ' CreateDataEntryDataSourceFromTables relies on this value to find the child file later.
        row.ChildDSName = ConnectionBuilderInstance.DataSource.Name
        SaveDataEntry(TableName, ProjectName)
    End Sub
    ''' <summary>
    ''' Builds the same datasource as the relation variant but leaves it in
    ''' ConnectionBuilderInstance.DataSource, so the caller can add child datasources before calling
    ''' SaveDataEntry.
    ''' </summary>
    Public Shared Sub CreateDataEntryDataSourceFromTableNoSave(ByVal TableName As String, ByVal ProjectName As String)

        GetColumnTables(TableName)
        BuildDataCommands(TableName)
        BuildCommandsParameters()
        BuildBLMappings()
        LoadRoles()
        BuildValidationRules()
        BuildSearchFormnMappings()
        BuildDataEntryFormnMappings(ProjectName)
        BuildFinalProperties(TableName)

    End Sub

    Private Shared Function BuildChildDataSource(ByVal ChildDataSource As DataSourceManager, ByVal PKColumn As ColumnManager, ByVal FKColumn As ColumnManager, ByVal ParentTable As String) As ChildDataSourceManager
        Dim whereClause As String = " Where "
        Dim SQL As String = "Select "
        For Each col As ColumnManager In ChildDataSource.DLClass.SelectCommand.ColumList
            If col.IsPrimaryKey Then
                SQL = SQL + col.ColumnName + ", "
            End If
        Next
        Dim result As New ChildDataSourceManager
        ' These new lists for parameters and form mappings are replaced below by the child's own
        ' lists; only RelationshipList keeps the list created here.
        result.ParameterList = New List(Of ParameterManager)
        result.PLMappingList = New List(Of PLMappingManager)
        result.RelationshipList = New List(Of RelationManager)
        result.Name = ChildDataSource.Name
        result.ChildTable = ChildDataSource.DLClass.SelectCommand.TableBaseName
        result.ChildClassName = ChildDataSource.BLClass.ClassName
        result.ChildDLClassName = ChildDataSource.DLClass.ClassName
        result.CollectionClassName = ParentTable + ChildDataSource.DLClass.SelectCommand.TableBaseName + "Collection"
        result.Provider = ChildDataSource.DLClass.Connection.Provider
        result.ParameterList = ChildDataSource.DLClass.SelectCommand.ParameterList
        result.PLMappingList = ChildDataSource.DataEntryFormClass.PLMappingList
        Dim relationship As New RelationManager

        relationship.ParentColumn = PKColumn
        relationship.ChildColumn = FKColumn
        result.RelationshipList.Add(relationship)

        ' Parameter markers follow the provider: a ":p" prefix for Oracle, a positional "?"
        ' for ODBC, and "@" otherwise. The child's foreign key column is matched against a
        ' parameter named after the parent's key column.
        Select Case result.Provider

            Case EnumerationManager.ProviderType.Oracle
                whereClause = whereClause + FKColumn.ColumnName + " = :p" + PKColumn.ColumnName + " AND "
            Case EnumerationManager.ProviderType.ODBC
                whereClause = whereClause + FKColumn.ColumnName + " = ? AND "
            Case Else
                whereClause = whereClause + FKColumn.ColumnName + " = @" + PKColumn.ColumnName + " AND "

        End Select
        ' Remove(Length - 2, 2) drops the last ", " from the column list, and the next Remove
        ' drops the trailing " AND ", which is five characters.
        SQL = SQL.Remove(SQL.Length - 2, 2) + " From " + ChildDataSource.DLClass.SelectCommand.TableBaseName
        whereClause = whereClause.Remove(whereClause.Length - 5, 5)
        result.CommandText = SQL + whereClause
        Return result
    End Function
    ''' <summary>
    ''' Clears the per-table parts of the shared datasource and gives the DL class five fresh, empty
    ''' commands. DLClass itself and its Connection are kept, so the connection chosen once serves
    ''' every table in a batch.
    ''' </summary>
    Public Shared Sub InitialiseDatasource()
        'datasource object initialising
        If Not ConnectionBuilderInstance.DataSource.DataEntryFormClass Is Nothing Then
            ConnectionBuilderInstance.DataSource.DataEntryFormClass = Nothing
        End If
        If Not ConnectionBuilderInstance.DataSource.BLClass Is Nothing Then
            ConnectionBuilderInstance.DataSource.BLClass = Nothing
        End If
        If Not ConnectionBuilderInstance.DataSource.SearchScreenClass Is Nothing Then
            ConnectionBuilderInstance.DataSource.SearchScreenClass = Nothing
        End If
        If Not ConnectionBuilderInstance.DataSource.ChildDataSources Is Nothing Then
            ConnectionBuilderInstance.DataSource.ChildDataSources = Nothing
        End If
        ConnectionBuilderInstance.DataSource.DLClass.SelectCommand = New CommandManager
        ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand = New CommandManager
        ConnectionBuilderInstance.DataSource.DLClass.SearchCommand = New CommandManager
        ConnectionBuilderInstance.DataSource.DLClass.InsertCommand = New CommandManager
        ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand = New CommandManager
    End Sub
    ''' <summary>
    ''' Builds the commands.
    ''' </summary>
    Public Shared Sub BuildDataCommands(ByVal TableName As String)

        ' Initialise data access command properties.
        ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.CommandType = EnumerationManager.CommandType.Table
        ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ObjectName = TableName
        ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.TableBaseName = TableName
        ' The text builders read the column lists and the ObjectName set just above, so
        ' GetColumnTables must already have filled the lists, and each ObjectName must be assigned
        ' before its CommandText.
        ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.CommandText = GetSelectCommandText()
        ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.CommandType = EnumerationManager.CommandType.Table
        ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.ObjectName = TableName
        ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.TableBaseName = TableName
        ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.CommandText = GetSearchCommandText()
        ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.CommandType = EnumerationManager.CommandType.Table
        ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.ObjectName = TableName
        ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.TableBaseName = TableName
        Dim UpdateCommandText As String = GetUpdateCommandText()
        ' An empty text means every column is a key, so there is nothing to SET. UpdateCommand
        ' then becomes Nothing, and GetUpdateParameters and BuildBLMappingCollection test for
        ' that.
        If UpdateCommandText <> String.Empty Then
            ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.CommandText = GetUpdateCommandText()
        Else
            ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand = Nothing
        End If

        ConnectionBuilderInstance.DataSource.DLClass.InsertCommand.CommandType = EnumerationManager.CommandType.Table
        ConnectionBuilderInstance.DataSource.DLClass.InsertCommand.ObjectName = TableName
        ConnectionBuilderInstance.DataSource.DLClass.InsertCommand.TableBaseName = TableName


        ConnectionBuilderInstance.DataSource.DLClass.InsertCommand.CommandText = GetInsertCommandText()
        ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand.CommandType = EnumerationManager.CommandType.Table
        ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand.ObjectName = TableName
        ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand.TableBaseName = TableName
        ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand.CommandText = GetDeleteCommandText()

    End Sub
    ''' <summary>
    ''' Given the tables and relations dataset it builds the parameter dataset object.
    ''' </summary>
    Public Shared Sub BuildCommandsParameters()
        Dim SelectParameterDataset As New SPParameters
        Dim UpdateParameterDataset As New SPParameters
        Dim InsertParameterDataset As New SPParameters
        Dim DeleteParameterDataset As New SPParameters
        Dim SearchParameterDataset As New SPParameters
        Dim UpdateCommand As CommandManager

        ' Each Get step fills a typed parameter table from one command's columns, and the matching
        ' Load step turns those rows into ParameterManager objects. The update table stays empty
        ' when UpdateCommand is Nothing, and its Load step then leaves the command alone.
        GetSelectParameters(SelectParameterDataset)

        GetSearchParameters(SearchParameterDataset)
        UpdateCommand = ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand
        GetUpdateParameters(UpdateParameterDataset)
        GetInsertParameters(InsertParameterDataset)
        GetDeleteParameters(DeleteParameterDataset)

        LoadSelectParamtersCollection(SelectParameterDataset)
        LoadSearchParamtersCollection(SearchParameterDataset)
        LoadUpdateParamtersCollection(UpdateParameterDataset)
        LoadInsertParamtersCollection(InsertParameterDataset)
        LoadDeleteParamtersCollection(DeleteParameterDataset)
    End Sub
    ''' <summary>
    ''' Loads the columns contained in a given table.
    ''' </summary>
    Private Shared Sub GetColumnTables(ByVal TableName As String)
        Dim primaryKey As Boolean = False
        Dim foreignKey As Boolean = False
        ' Only the select list needs clearing here; the other four lists are fresh from
        ' InitialiseDatasource. The same ColumnManager object is added to several lists, so a flag
        ' set through one list is visible in all of them.
        ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ColumList.Clear()
        ' A name containing a space is bracketed for the query, and the Oracle branch turns the
        ' brackets into double quotes. SchemaManager always receives the bracketed form.
        If TableName.IndexOf(" ") <> -1 Then
            TableName = "[" + TableName + "]"
        End If
        Select Case ConnectionBuilderInstance.Connection.Provider

            Case EnumerationManager.ProviderType.SQLServer
                Dim connection As New SqlConnection
                Dim cmd As SqlCommand
                Dim reader As SqlDataReader
                Dim table As DataTable
                Dim col As ColumnManager
                Try
                    connection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    connection.Open()
                    ' The query runs only to obtain its schema table. The reader is closed before
                    ' the schema rows are examined, and no data row of the table is ever read.
                    cmd = New SqlCommand("Select * from " + TableName, connection)
                    reader = cmd.ExecuteReader()
                    table = reader.GetSchemaTable

                    reader.Close()
                    connection.Close()

                    For Each row As DataRow In table.Rows
                        col = New ColumnManager
                        col.ColumnName = row("ColumnName").ToString
                        ' In this branch ColumnSize and IsAutoIncrement are read without the
                        ' per-field Try that the other providers use, so a schema row that fails
                        ' here fails the whole table.
                        col.ColumnSize = row("ColumnSize").ToString
                        col.SqlDataType = DirectCast(row("ProviderType"), SqlDbType)
                        col.DataType = GetNETTypeFromSQLType(col.SqlDataType.ToString)

                        If row("IsAutoIncrement").ToString = "True" Then
                            col.IsAutoIncrement = True
                        End If

                        ' Key columns also go into the delete list, whatever their type, and the
                        ' foreign key flag is set only on columns that are not keys. Here a
                        ' key-lookup error propagates, whereas the other branches treat it as "not
                        ' a key". SchemaManager is given the OLE DB connection string in every
                        ' branch.
                        If SchemaManager.IsPrimaryKey(ConnectionBuilderInstance.Connection.OledbConnectionString, row("ColumnName").ToString, TableName) Then
                            col.IsPrimaryKey = True
                            ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand.ColumList.Add(col)
                        ElseIf SchemaManager.IsForeignKey(ConnectionBuilderInstance.Connection.OledbConnectionString, row("ColumnName").ToString, TableName) Then
                            col.IsForeignKey = True
                        End If
                        col.IsSelected = True
                        ' Binary, image and timestamp columns stay out of the select, search,
                        ' update and insert lists, so no command text, parameter or form field is
                        ' made for them. All three already map to Byte[] through
                        ' GetNETTypeFromSQLType, so the enum tests repeat that check.
                        If Not col.DataType.Contains("Byte[]") Then
                            If col.SqlDataType <> SqlDbType.Binary Then
                                If col.SqlDataType <> SqlDbType.Image Then
                                    If col.SqlDataType <> SqlDbType.Timestamp Then
                                        ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ColumList.Add(col)
                                        ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.ColumList.Add(col)
                                        ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.ColumList.Add(col)
                                        ConnectionBuilderInstance.DataSource.DLClass.InsertCommand.ColumList.Add(col)
                                    End If
                                End If
                            End If
                        End If
                    Next
                Catch ex As Exception

                    Throw ex
                Finally

                    If connection.State = ConnectionState.Open Then
                        connection.Close()
                    End If
                End Try
            Case EnumerationManager.ProviderType.Oracle
                Dim connection As New OracleClient.OracleConnection
                Dim cmd As OracleClient.OracleCommand
                Dim reader As OracleClient.OracleDataReader
                Dim table As DataTable
                Dim col As ColumnManager
                Try
                    connection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    connection.Open()
                    ' Brackets become double quotes, which is Oracle's quoting for names with
                    ' spaces; for example, "[Order Details]" becomes "\"Order Details\"".
                    cmd = New OracleClient.OracleCommand("Select * from " + TableName.Replace("[", """").Replace("]", """"), connection)
                    reader = cmd.ExecuteReader()
                    table = reader.GetSchemaTable

                    reader.Close()

                    For Each row As DataRow In table.Rows
                        col = New ColumnManager
                        col.ColumnName = row("ColumnName").ToString
                        ' Each optional field is read in its own Try, so a missing schema column
                        ' or a DBNull conversion only leaves the ColumnManager default in place.
                        Try
                            col.ColumnSize = row("ColumnSize").ToString
                        Catch ex As Exception

                        End Try
                        Try
                            If row("IsAutoIncrement").ToString = "True" Then
                                col.IsAutoIncrement = True
                            End If
                        Catch ex As Exception

                        End Try
                        col.OracleDataType = DirectCast(row("ProviderType"), OracleClient.OracleType)
                        col.DataType = GetNETTypeFromOracleType(col.OracleDataType.ToString)
                        primaryKey = False
                        foreignKey = False
                        ' A failed key lookup leaves both flags False instead of failing the
                        ' table.
                        Try
                            primaryKey = SchemaManager.IsPrimaryKey(ConnectionBuilderInstance.Connection.OledbConnectionString, row("ColumnName").ToString, TableName)

                            foreignKey = SchemaManager.IsForeignKey(ConnectionBuilderInstance.Connection.OledbConnectionString, row("ColumnName").ToString, TableName)

                        Catch ex As Exception

                        End Try
                        If primaryKey Then
                            col.IsPrimaryKey = True
                            ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand.ColumList.Add(col)
                        ElseIf foreignKey Then
                            col.IsForeignKey = True
                        End If
                        col.IsSelected = True
                        If Not col.DataType.Contains("Byte[]") Then
                            ' Blob already maps to Byte[]. Clob maps to String, Timestamp to
                            ' DateTime, and the two timestamp-with-zone kinds to String, so these
                            ' must be excluded by enum value.
                            If col.OracleDataType <> OracleClient.OracleType.Blob Then
                                If col.OracleDataType <> OracleClient.OracleType.Clob Then
                                    If col.OracleDataType <> OracleClient.OracleType.Timestamp Then
                                        If col.OracleDataType <> OracleClient.OracleType.TimestampLocal Then
                                            If col.OracleDataType <> OracleClient.OracleType.TimestampWithTZ Then
                                                ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ColumList.Add(col)
                                                ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.ColumList.Add(col)
                                                ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.ColumList.Add(col)
                                                ConnectionBuilderInstance.DataSource.DLClass.InsertCommand.ColumList.Add(col)
                                            End If
                                        End If
                                    End If
                                End If
                            End If

                        End If
                    Next
                Catch ex As Exception

                    Throw ex
                Finally

                    If connection.State = ConnectionState.Open Then
                        connection.Close()
                    End If
                End Try
            Case EnumerationManager.ProviderType.ODBC
                Dim connection As New Odbc.OdbcConnection
                Dim cmd As Odbc.OdbcCommand
                Dim reader As Odbc.OdbcDataReader
                Dim table As DataTable
                Dim col As ColumnManager
                Try
                    connection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    connection.Open()
                    cmd = New Odbc.OdbcCommand("Select * from " + TableName, connection)
                    reader = cmd.ExecuteReader()
                    table = reader.GetSchemaTable

                    reader.Close()

                    For Each row As DataRow In table.Rows
                        col = New ColumnManager
                        col.ColumnName = row("ColumnName").ToString
                        Try
                            col.ColumnSize = row("ColumnSize").ToString
                        Catch ex As Exception

                        End Try
                        Try
                            If row("IsAutoIncrement").ToString = "True" Then
                                col.IsAutoIncrement = True
                            End If
                        Catch ex As Exception

                        End Try
                        ' The cast works because the schema's ProviderType holds an OdbcType
                        ' value; the .NET type is then derived from its enum name.
                        col.OdbcDataType = DirectCast(row("ProviderType"), Odbc.OdbcType)
                        col.DataType = GetNETTypeFromOdbcType(col.OdbcDataType.ToString)
                        primaryKey = False
                        foreignKey = False
                        Try
                            primaryKey = SchemaManager.IsPrimaryKey(ConnectionBuilderInstance.Connection.OledbConnectionString, row("ColumnName").ToString, TableName)

                            foreignKey = SchemaManager.IsForeignKey(ConnectionBuilderInstance.Connection.OledbConnectionString, row("ColumnName").ToString, TableName)
                        Catch ex As Exception

                        End Try

                        If primaryKey Then
                            col.IsPrimaryKey = True
                            ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand.ColumList.Add(col)
                        ElseIf foreignKey Then
                            col.IsForeignKey = True
                        End If
                        ' Unlike the SQL Server and Oracle branches, IsSelected is set only on
                        ' columns that pass these tests. Image and Timestamp map to String through
                        ' GetNETTypeFromOdbcType, so they need the explicit enum checks.
                        If Not col.DataType.Contains("Byte[]") Then
                            If col.OdbcDataType <> Odbc.OdbcType.Binary Then
                                If col.OdbcDataType <> Odbc.OdbcType.Image Then
                                    If col.OdbcDataType <> Odbc.OdbcType.Timestamp Then
                                        If col.OdbcDataType <> Odbc.OdbcType.VarBinary Then
                                            col.IsSelected = True
                                            ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ColumList.Add(col)
                                            ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.ColumList.Add(col)
                                            ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.ColumList.Add(col)
                                            ConnectionBuilderInstance.DataSource.DLClass.InsertCommand.ColumList.Add(col)
                                        End If
                                    End If
                                End If

                            End If
                        End If

                    Next
                Catch ex As Exception

                    Throw ex
                Finally

                    If connection.State = ConnectionState.Open Then
                        connection.Close()
                    End If
                End Try

            Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access, EnumerationManager.ProviderType.Excel, EnumerationManager.ProviderType.Text
                Dim connection As New OleDb.OleDbConnection
                Dim cmd As OleDb.OleDbCommand
                Dim reader As OleDb.OleDbDataReader
                Dim table As DataTable
                Dim col As ColumnManager
                Try
                    connection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    connection.Open()
                    cmd = New OleDb.OleDbCommand("Select * from " + TableName, connection)
                    reader = cmd.ExecuteReader()
                    table = reader.GetSchemaTable

                    reader.Close()

                    For Each row As DataRow In table.Rows
                        col = New ColumnManager
                        col.ColumnName = row("ColumnName").ToString
                        Try
                            col.ColumnSize = row("ColumnSize").ToString
                        Catch ex As Exception

                        End Try
                        Try
                            If row("IsAutoIncrement").ToString = "True" Then
                                col.IsAutoIncrement = True
                            End If
                        Catch ex As Exception

                        End Try
                        ' ProviderType is cast straight to OleDbType, and the enum name then
                        ' chooses the .NET type.
                        col.OleDbDataType = DirectCast(row("ProviderType"), OleDb.OleDbType)
                        col.DataType = GetNETTypeFromOleDbType(col.OleDbDataType.ToString)
                        primaryKey = False
                        foreignKey = False
                        Try
                            primaryKey = SchemaManager.IsPrimaryKey(ConnectionBuilderInstance.Connection.OledbConnectionString, row("ColumnName").ToString, TableName)

                            foreignKey = SchemaManager.IsForeignKey(ConnectionBuilderInstance.Connection.OledbConnectionString, row("ColumnName").ToString, TableName)
                        Catch ex As Exception

                        End Try

                        If primaryKey Then
                            col.IsPrimaryKey = True
                            ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand.ColumList.Add(col)
                        ElseIf foreignKey Then
                            col.IsForeignKey = True
                        End If
                        If Not col.DataType.Contains("Byte[]") Then
                            ' LongVarBinary maps to System.String in GetNETTypeFromOleDbType, so
                            ' the Byte[] test alone would keep it; IsSelected is set only on the
                            ' columns kept.
                            If col.OleDbDataType <> OleDb.OleDbType.LongVarBinary Then
                                col.IsSelected = True
                                ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ColumList.Add(col)
                                ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.ColumList.Add(col)
                                ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.ColumList.Add(col)
                                ConnectionBuilderInstance.DataSource.DLClass.InsertCommand.ColumList.Add(col)
                            End If
                        End If

                    Next
                Catch ex As Exception

                    Throw ex
                Finally

                    If connection.State = ConnectionState.Open Then
                        connection.Close()
                    End If
                End Try

        End Select

    End Sub

    ''' <summary>
    ''' Opens the table's schema the same way as GetColumnTables and returns True at the first
    ''' column that SchemaManager reports as a key. It also empties SelectCommand.ColumList, so
    ''' calling it after GetColumnTables wipes the loaded columns; the build paths call it
    ''' beforehand. Errors are rethrown, and providers without a branch give False.
    ''' </summary>
    Public Shared Function HasPrimaryKey(ByVal TableName As String) As Boolean

        Dim primaryKey As Boolean = False
        Dim foreignKey As Boolean = False
        ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ColumList.Clear()
        If TableName.IndexOf(" ") <> -1 Then
            TableName = "[" + TableName + "]"
        End If
        Select Case ConnectionBuilderInstance.Connection.Provider

            Case EnumerationManager.ProviderType.SQLServer
                Dim connection As New SqlConnection
                Dim cmd As SqlCommand
                Dim reader As SqlDataReader
                Dim table As DataTable
                Try
                    connection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    connection.Open()
                    cmd = New SqlCommand("Select * from " + TableName, connection)
                    reader = cmd.ExecuteReader()
                    table = reader.GetSchemaTable

                    reader.Close()
                    connection.Close()

                    For Each row As DataRow In table.Rows

                        If SchemaManager.IsPrimaryKey(ConnectionBuilderInstance.Connection.OledbConnectionString, row("ColumnName").ToString, TableName) Then
                            Return True
                        End If
                    Next
                    Return False
                Catch ex As Exception

                    Throw ex
                Finally

                    If connection.State = ConnectionState.Open Then
                        connection.Close()
                    End If
                End Try
            Case EnumerationManager.ProviderType.Oracle
                Dim connection As New OracleClient.OracleConnection
                Dim cmd As OracleClient.OracleCommand
                Dim reader As OracleClient.OracleDataReader
                Dim table As DataTable
                Try
                    connection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    connection.Open()
                    cmd = New OracleClient.OracleCommand("Select * from " + TableName.Replace("[", """").Replace("]", """"), connection)
                    reader = cmd.ExecuteReader()
                    table = reader.GetSchemaTable

                    reader.Close()

                    For Each row As DataRow In table.Rows

                        If SchemaManager.IsPrimaryKey(ConnectionBuilderInstance.Connection.OledbConnectionString, row("ColumnName").ToString, TableName) = True Then
                            Return True
                        End If


                    Next
                    Return False
                Catch ex As Exception

                    Throw ex
                Finally

                    If connection.State = ConnectionState.Open Then
                        connection.Close()
                    End If
                End Try
            Case EnumerationManager.ProviderType.ODBC
                Dim connection As New Odbc.OdbcConnection
                Dim cmd As Odbc.OdbcCommand
                Dim reader As Odbc.OdbcDataReader
                Dim table As DataTable
                Try
                    connection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    connection.Open()
                    cmd = New Odbc.OdbcCommand("Select * from " + TableName, connection)
                    reader = cmd.ExecuteReader()
                    table = reader.GetSchemaTable

                    reader.Close()

                    For Each row As DataRow In table.Rows

                        If SchemaManager.IsPrimaryKey(ConnectionBuilderInstance.Connection.OledbConnectionString, row("ColumnName").ToString, TableName) Then
                            Return True
                        End If
                    Next
                    Return False
                Catch ex As Exception

                    Throw ex
                Finally

                    If connection.State = ConnectionState.Open Then
                        connection.Close()
                    End If
                End Try
            Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access, EnumerationManager.ProviderType.Excel, EnumerationManager.ProviderType.Text

                Dim connection As New OleDb.OleDbConnection
                Dim cmd As OleDb.OleDbCommand
                Dim reader As OleDb.OleDbDataReader
                Dim table As DataTable
                Try
                    connection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    connection.Open()
                    cmd = New OleDb.OleDbCommand("Select * from " + TableName, connection)
                    reader = cmd.ExecuteReader()
                    table = reader.GetSchemaTable

                    reader.Close()

                    For Each row As DataRow In table.Rows

                        If SchemaManager.IsPrimaryKey(ConnectionBuilderInstance.Connection.OledbConnectionString, row("ColumnName").ToString, TableName) Then
                            Return True
                        End If
                    Next
                    Return False
                Catch ex As Exception

                    Throw ex
                Finally

                    If connection.State = ConnectionState.Open Then
                        connection.Close()
                    End If
                End Try
        End Select
        Return False
    End Function
    Private Shared Function GetSelectCommandText() As String
        Dim CommandObjectName As String = ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ObjectName
        Dim i As Integer = 0
        Dim sqlsb As New StringBuilder("Select * From ")
        Dim whereSb As New StringBuilder(" Where ")
        If CommandObjectName.IndexOf(" ") <> -1 Then
            CommandObjectName = "[" + CommandObjectName + "]"
        End If
        For Each col As ColumnManager In ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ColumList
            i += 1
            If col.IsPrimaryKey = True Then
                Select Case ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider
                    Case EnumerationManager.ProviderType.Oracle
                        whereSb.Append(col.ColumnName + " = :p" + col.ColumnName)
                    Case EnumerationManager.ProviderType.ODBC
                        whereSb.Append(col.ColumnName + " = ?")
                    Case Else
                        whereSb.Append(col.ColumnName + " = @" + col.ColumnName)
                End Select
                whereSb.Append(" AND ")
            End If
        Next
        whereSb.Remove(whereSb.Length - 5, 4)
        sqlsb.Append(CommandObjectName)
        sqlsb.Append(whereSb.ToString)

        Return sqlsb.ToString
    End Function
    ''' <summary>
    ''' Lists every search column, comma-separated, with no WHERE part; for example, "Select
    ''' CustomerID,CompanyName From Customers". LoadSearchParamtersCollection may later replace the
    ''' whole text with a filtered one.
    ''' </summary>
    Private Shared Function GetSearchCommandText() As String
        Dim CommandObjectName As String = ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.ObjectName
        Dim i As Integer = 0
        Dim sqlsb As New StringBuilder("Select ")
        Dim whereSb As New StringBuilder(" Where ")
        If CommandObjectName.IndexOf(" ") <> -1 Then
            CommandObjectName = "[" + CommandObjectName + "]"
        End If
        For Each col As ColumnManager In ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.ColumList

            sqlsb.Append(col.ColumnName + ",")

        Next

        sqlsb.Remove(sqlsb.Length - 1, 1)
        sqlsb.Append(" From " + CommandObjectName)

        Return sqlsb.ToString
    End Function
    Private Shared Function GetInsertCommandText() As String

        Dim sqlInsertPartsb As New System.Text.StringBuilder("INSERT INTO ")
        Dim ValuesSB As New System.Text.StringBuilder("(")
        Dim CommandObjectName As String = ConnectionBuilderInstance.DataSource.DLClass.InsertCommand.ObjectName
        If CommandObjectName.IndexOf(" ") <> -1 Then
            CommandObjectName = "[" + CommandObjectName + "]"
        End If
        sqlInsertPartsb.Append(CommandObjectName + " (")
        For Each col As ColumnManager In ConnectionBuilderInstance.DataSource.DLClass.InsertCommand.ColumList
            If Not col.DataType.Contains("Byte[]") Then
                If Not col.IsAutoIncrement Then
                    sqlInsertPartsb.Append(col.ColumnName)
                    sqlInsertPartsb.Append(", ")
                    Select Case ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider
                        Case EnumerationManager.ProviderType.Oracle
                            ValuesSB.Append(":p" + col.ColumnName + ", ")
                        Case EnumerationManager.ProviderType.ODBC
                            ValuesSB.Append("?, ")
                        Case Else
                            ValuesSB.Append("@" + col.ColumnName + ", ")

                    End Select
                End If
            End If
        Next
        sqlInsertPartsb.Remove(sqlInsertPartsb.Length - 2, 1).ToString()
        ValuesSB.Remove(ValuesSB.Length - 2, 2).ToString()
        sqlInsertPartsb.Append(") Values" & ValuesSB.ToString() + ")")

        Return sqlInsertPartsb.ToString
    End Function
    Private Shared Function GetUpdateCommandText() As String
        Dim CommandObjectName As String = ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.ObjectName

        Dim sqlUpdatesb As New System.Text.StringBuilder("UPDATE ")
        Dim sqlWhereSb As New System.Text.StringBuilder(" Where ")
        Dim atLeastOneFieldToUpdate As Boolean = False
        If CommandObjectName.IndexOf(" ") <> -1 Then
            CommandObjectName = "[" + CommandObjectName + "]"
        End If
        For Each col As ColumnManager In ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.ColumList
            ' If no column lies outside the key, an empty string is returned and BuildDataCommands
            ' drops the update command. Otherwise at least one SET entry follows, because columns
            ' from GetColumnTables never carry a Byte[] type.
            If Not col.IsPrimaryKey Then
                atLeastOneFieldToUpdate = True
                Exit For
            End If
        Next
        If atLeastOneFieldToUpdate = False Then
            Return String.Empty
        End If
        sqlUpdatesb.Append(CommandObjectName + " SET ")

        For Each col As ColumnManager In ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.ColumList
            If Not col.DataType.Contains("Byte[]") Then
                If Not col.IsPrimaryKey Then
                    sqlUpdatesb.Append(col.ColumnName)
                    Select Case ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider
                        Case EnumerationManager.ProviderType.Oracle
                            sqlUpdatesb.Append("=:p" + col.ColumnName + ", ")

                        Case EnumerationManager.ProviderType.ODBC
                            sqlUpdatesb.Append("=?, ")
                        Case Else
                            sqlUpdatesb.Append("=@" + col.ColumnName + ", ")
                    End Select

                End If

                ' Marks each non-binary column as selected. The object is shared with the other
                ' command lists, so the flag shows there as well.
                col.IsSelected = True

                If col.IsPrimaryKey Then

                    sqlWhereSb.Append(col.ColumnName)

                    Select Case ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider
                        Case EnumerationManager.ProviderType.Oracle
                            sqlWhereSb.Append("=:p" + col.ColumnName + " AND ")

                        Case EnumerationManager.ProviderType.ODBC
                            sqlWhereSb.Append("=? AND ")
                        Case Else
                            sqlWhereSb.Append("=@" + col.ColumnName + " AND ")
                    End Select

                End If

            End If
        Next
        ' For example, with key Id and columns Name and City on SQL Server: "UPDATE Customers SET
        ' Name=@Name, City=@City, " loses its last comma. Then " Where Id=@Id AND " is appended
        ' and its final "AND " removed, giving "UPDATE Customers SET Name=@Name, City=@City  Where
        ' Id=@Id ".
        sqlUpdatesb.Remove(sqlUpdatesb.Length - 2, 1).ToString()
        sqlUpdatesb.Append(sqlWhereSb.ToString)
        sqlUpdatesb.Remove(sqlUpdatesb.Length - 4, 4).ToString()
        Return sqlUpdatesb.ToString
    End Function
    Private Shared Function GetDeleteCommandText() As String
        Dim CommandObjectName As String = ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand.ObjectName

        Dim sqlDeletesb As New System.Text.StringBuilder("DELETE FROM ")
        If CommandObjectName.IndexOf(" ") <> -1 Then
            CommandObjectName = "[" + CommandObjectName + "]"
        End If
        sqlDeletesb.Append(CommandObjectName + " ")
        sqlDeletesb.Append("Where  ")

        For Each col As ColumnManager In ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand.ColumList
            If col.IsPrimaryKey Then
                sqlDeletesb.Append(col.ColumnName)
                Select Case ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider
                    Case EnumerationManager.ProviderType.Oracle
                        sqlDeletesb.Append("=:p" + col.ColumnName + " AND ")

                    Case EnumerationManager.ProviderType.ODBC
                        sqlDeletesb.Append("=? AND ")
                    Case Else
                        sqlDeletesb.Append("=@" + col.ColumnName + " AND ")
                End Select
            End If
        Next

        sqlDeletesb.Remove(sqlDeletesb.Length - 4, 4).ToString()

        Return sqlDeletesb.ToString
    End Function
    Private Shared Sub GetSelectParameters(ByVal ParameterDataset As SPParameters)

        For Each colmn As ColumnManager In ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ColumList
            If Not colmn.DataType.Contains("Byte[]") Then
                If colmn.IsPrimaryKey Then

                    Dim row As SPParameters.ParameterTableRow = ParameterDataset.ParameterTable.NewParameterTableRow

                    row.NetDataType = colmn.DataType

                    row.Size = colmn.ColumnSize
                    Select Case ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider

                        Case EnumerationManager.ProviderType.SQLServer
                            row.Name = "@" & colmn.ColumnName

                            row.DataType = colmn.SqlDataType.ToString
                        Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access
                            row.Name = "@" & colmn.ColumnName
                            row.DataType = colmn.OleDbDataType.ToString
                        Case EnumerationManager.ProviderType.Oracle
                            row.Name = ":p" & colmn.ColumnName

                            row.DataType = colmn.OracleDataType.ToString
                        Case EnumerationManager.ProviderType.ODBC
                            row.Name = "@" & colmn.ColumnName

                            row.DataType = colmn.OdbcDataType.ToString
                    End Select

                    ' The direction is stored as the enum name "Input", and the Load step parses
                    ' it back with Enum.Parse.
                    row.Direction = ParameterDirection.Input.ToString("G")
                    ParameterDataset.ParameterTable.AddParameterTableRow(row)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Makes a row for each selected search column without setting an operator. For Table-type
    ''' commands, LoadSearchParamtersCollection skips rows with no operator, so on that path the
    ''' generated list ends up empty.
    ''' </summary>
    Private Shared Sub GetSearchParameters(ByVal ParameterDataset As SPParameters)


        For Each colmn As ColumnManager In ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.ColumList
            If colmn.IsSelected Then
                Dim row As SPParameters.ParameterTableRow = ParameterDataset.ParameterTable.NewParameterTableRow
                row.NetDataType = colmn.DataType
                row.Size = colmn.ColumnSize
                Select Case ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider

                    Case EnumerationManager.ProviderType.SQLServer
                        row.Name = "@" & colmn.ColumnName
                        row.DataType = colmn.SqlDataType.ToString
                    Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access
                        row.Name = "@" & colmn.ColumnName
                        row.DataType = colmn.OleDbDataType.ToString
                    Case EnumerationManager.ProviderType.Oracle
                        row.Name = ":p" & colmn.ColumnName
                        row.DataType = colmn.OracleDataType.ToString
                    Case EnumerationManager.ProviderType.ODBC
                        row.Name = "@" & colmn.ColumnName
                        row.DataType = colmn.OdbcDataType.ToString
                End Select

                row.Direction = ParameterDirection.Input.ToString("G")
                ParameterDataset.ParameterTable.AddParameterTableRow(row)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds the non-key columns first and the key columns second, the same order as the SET list
    ''' and the WHERE part of GetUpdateCommandText. With ODBC's positional "?" markers, any other
    ''' order would bind values to the wrong columns.
    ''' </summary>
    Private Shared Sub GetUpdateParameters(ByVal ParameterDataset As SPParameters)
        ' UpdateCommand is Nothing when the table has only key columns, and the dataset then stays
        ' empty.
        If ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand Is Nothing Then
            Exit Sub
        End If

        For Each colmn As ColumnManager In ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.ColumList
            If Not colmn.DataType.Contains("Byte[]") Then
                If Not colmn.IsPrimaryKey Then
                    Dim row As SPParameters.ParameterTableRow = ParameterDataset.ParameterTable.NewParameterTableRow
                    row.NetDataType = colmn.DataType
                    row.Size = colmn.ColumnSize
                    Select Case ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider

                        Case EnumerationManager.ProviderType.SQLServer
                            row.Name = "@" & colmn.ColumnName
                            row.DataType = colmn.SqlDataType.ToString
                        Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access
                            row.Name = "@" & colmn.ColumnName
                            row.DataType = colmn.OleDbDataType.ToString
                        Case EnumerationManager.ProviderType.Oracle
                            row.Name = ":p" & colmn.ColumnName
                            row.DataType = colmn.OracleDataType.ToString
                        Case EnumerationManager.ProviderType.ODBC
                            row.Name = "@" & colmn.ColumnName
                            row.DataType = colmn.OdbcDataType.ToString
                    End Select

                    row.Direction = ParameterDirection.Input.ToString("G")
                    ParameterDataset.ParameterTable.AddParameterTableRow(row)
                End If
            End If
        Next

        For Each colmn As ColumnManager In ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.ColumList
            If colmn.IsPrimaryKey Then

                Dim row As SPParameters.ParameterTableRow = ParameterDataset.ParameterTable.NewParameterTableRow
                row.NetDataType = colmn.DataType
                row.Size = colmn.ColumnSize
                Select Case ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider

                    Case EnumerationManager.ProviderType.SQLServer
                        row.Name = "@" & colmn.ColumnName
                        row.DataType = colmn.SqlDataType.ToString
                    Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access
                        row.Name = "@" & colmn.ColumnName
                        row.DataType = colmn.OleDbDataType.ToString
                    Case EnumerationManager.ProviderType.Oracle
                        row.Name = ":p" & colmn.ColumnName
                        row.DataType = colmn.OracleDataType.ToString
                    Case EnumerationManager.ProviderType.ODBC
                        row.Name = "@" & colmn.ColumnName
                        row.DataType = colmn.OdbcDataType.ToString
                End Select

                row.Direction = ParameterDirection.Input.ToString("G")
                ParameterDataset.ParameterTable.AddParameterTableRow(row)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Uses the same filters as GetInsertCommandText (no Byte[] types and no auto-increment
    ''' columns) plus IsSelected, so the rows follow the order of the INSERT column list. Name is
    ''' first set to the bare column name and then replaced in the provider branch.
    ''' </summary>
    Private Shared Sub GetInsertParameters(ByVal ParameterDataset As SPParameters)

        For Each colmn As ColumnManager In ConnectionBuilderInstance.DataSource.DLClass.InsertCommand.ColumList
            If Not colmn.DataType.Contains("Byte[]") Then
                If colmn.IsSelected Then
                    If Not colmn.IsAutoIncrement Then
                        Dim row As SPParameters.ParameterTableRow = ParameterDataset.ParameterTable.NewParameterTableRow
                        row.Name = colmn.ColumnName
                        row.NetDataType = colmn.DataType
                        row.Size = colmn.ColumnSize
                        Select Case ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider

                            Case EnumerationManager.ProviderType.SQLServer
                                row.Name = "@" & colmn.ColumnName
                                row.DataType = colmn.SqlDataType.ToString
                            Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access
                                row.Name = "@" & colmn.ColumnName
                                row.DataType = colmn.OleDbDataType.ToString
                            Case EnumerationManager.ProviderType.Oracle
                                row.Name = ":p" & colmn.ColumnName
                                row.DataType = colmn.OracleDataType.ToString
                            Case EnumerationManager.ProviderType.ODBC
                                row.Name = "@" & colmn.ColumnName
                                row.DataType = colmn.OdbcDataType.ToString
                        End Select

                        row.Direction = ParameterDirection.Input.ToString("G")
                        ParameterDataset.ParameterTable.AddParameterTableRow(row)
                    End If

                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Adds one row per key column, in the order of the WHERE part of GetDeleteCommandText.
    ''' </summary>
    Private Shared Sub GetDeleteParameters(ByVal ParameterDataset As SPParameters)

        For Each colmn As ColumnManager In ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand.ColumList
            If colmn.IsPrimaryKey Then

                Dim row As SPParameters.ParameterTableRow = ParameterDataset.ParameterTable.NewParameterTableRow
                row.Name = colmn.ColumnName
                row.NetDataType = colmn.DataType
                row.Size = colmn.ColumnSize
                Select Case ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider

                    Case EnumerationManager.ProviderType.SQLServer
                        row.Name = "@" & colmn.ColumnName
                        row.DataType = colmn.SqlDataType.ToString
                    Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access
                        row.Name = "@" & colmn.ColumnName
                        row.DataType = colmn.OleDbDataType.ToString
                    Case EnumerationManager.ProviderType.Oracle
                        row.Name = ":p" & colmn.ColumnName
                        row.DataType = colmn.OracleDataType.ToString
                    Case EnumerationManager.ProviderType.ODBC
                        row.Name = "@" & colmn.ColumnName
                        row.DataType = colmn.OdbcDataType.ToString
                End Select

                row.Direction = ParameterDirection.Input.ToString("G")
                ParameterDataset.ParameterTable.AddParameterTableRow(row)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Turns the parameter rows into the select command's ParameterList and replaces the list only
    ''' when there is at least one row. Direction and the provider type are parsed from their stored
    ''' enum names, ignoring case.
    ''' </summary>
    Private Shared Sub LoadSelectParamtersCollection(ByVal SelectParameterDataset As SPParameters)
        Dim PM As ParameterManager

        If Not SelectParameterDataset Is Nothing Then

            If SelectParameterDataset.ParameterTable.Rows.Count > 0 Then
                ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ParameterList.Clear()
                For Each row As SPParameters.ParameterTableRow In SelectParameterDataset.ParameterTable.Rows

                    PM = New ParameterManager
                    PM.Direction = CType([Enum].Parse(GetType(ParameterDirection), row.Direction, True), ParameterDirection)
                    PM.Name = row.Name

                    ' An input parameter with no stored value gets a default chosen by its .NET
                    ' type: a single space for strings, today's date for DateTime, a new Guid for
                    ' Guid, and the text "0" for anything else. Output and ReturnValue parameters
                    ' get no value.
                    If row.Direction <> "ReturnValue" Then
                        If row.Direction <> "Output" Then
                            If row.Direction <> "ReturnValue" Then
                                If row.Direction <> "Output" Then
                                    If Not row.IsValueNull() Then
                                        PM.Value = row.Value
                                    Else
                                        If row.NetDataType.Contains("String") Then
                                            PM.Value = " "
                                        ElseIf row.NetDataType.Contains("DateTime") Then
                                            PM.Value = DateTime.Today
                                        ElseIf row.NetDataType.Contains("Guid") Then
                                            PM.Value = Guid.NewGuid
                                        Else
                                            PM.Value = "0"
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                    Select Case ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider
                        Case EnumerationManager.ProviderType.SQLServer

                            PM.SqlDataType = CType([Enum].Parse(GetType(SqlDbType), row.DataType, True), SqlDbType)
                        Case EnumerationManager.ProviderType.Oracle

                            PM.OracleDataType = CType([Enum].Parse(GetType(OracleClient.OracleType), row.DataType, True), OracleClient.OracleType)
                        Case EnumerationManager.ProviderType.ODBC

                            PM.OdbcDataType = CType([Enum].Parse(GetType(Odbc.OdbcType), row.DataType, True), Odbc.OdbcType)
                        Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access

                            PM.OleDbDataType = CType([Enum].Parse(GetType(OleDb.OleDbType), row.DataType, True), OleDb.OleDbType)

                    End Select

                    If Not row.IsNetDataTypeNull Then
                        PM.NetDataType = row.NetDataType
                    End If
                    If Not row.IsSizeNull Then
                        PM.Size = row.Size
                    End If

                    ' SourceColumn is the name without its marker: ":pCity" loses two characters,
                    ' and "@City" or "@Zip" loses one, either through the "p" test when the name
                    ' contains a lower-case p or through the "@" test otherwise. A name containing
                    ' none of ":p", "p" or "@" is kept whole.
                    If row.Name.IndexOf(":p", 0) > -1 Then

                        PM.SourceColumn = row.Name.Remove(0, 2)
                    ElseIf row.Name.IndexOf("p", 0) > -1 Then
                        PM.SourceColumn = row.Name.Remove(0, 1)
                    ElseIf row.Name.IndexOf("@", 0) <> -1 Then
                        PM.SourceColumn = row.Name.Remove(0, 1)
                    Else
                        PM.SourceColumn = row.Name
                    End If

                    ' BuildBLMappingCollection later matches SourceColumn to column names to fill
                    ' PropertyMapping and FieldMapping.
                    ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ParameterList.Add(PM)
                    PM = Nothing
                Next
            End If

        End If
    End Sub
    ''' <summary>
    ''' Converts rows the same way as the select version, but every Value starts as Nothing, except
    ''' SQL Server uniqueidentifier parameters, which receive a new Guid.
    ''' </summary>
    Private Shared Sub LoadUpdateParamtersCollection(ByVal UpdateParameterDataset As SPParameters)
        Dim PM As ParameterManager

        If Not UpdateParameterDataset Is Nothing Then

            If UpdateParameterDataset.ParameterTable.Rows.Count > 0 Then
                ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.ParameterList.Clear()
                For Each row As SPParameters.ParameterTableRow In UpdateParameterDataset.ParameterTable.Rows

                    PM = New ParameterManager
                    PM.Direction = CType([Enum].Parse(GetType(ParameterDirection), row.Direction, True), ParameterDirection)
                    PM.Name = row.Name
                    PM.Value = Nothing

                    Select Case ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider
                        Case EnumerationManager.ProviderType.SQLServer

                            PM.SqlDataType = CType([Enum].Parse(GetType(SqlDbType), row.DataType, True), SqlDbType)
                            If PM.SqlDataType = SqlDbType.UniqueIdentifier Then
                                PM.Value = System.Guid.NewGuid
                            End If

                        Case EnumerationManager.ProviderType.Oracle

                            PM.OracleDataType = CType([Enum].Parse(GetType(OracleClient.OracleType), row.DataType, True), OracleClient.OracleType)
                        Case EnumerationManager.ProviderType.ODBC

                            PM.OdbcDataType = CType([Enum].Parse(GetType(Odbc.OdbcType), row.DataType, True), Odbc.OdbcType)

                        Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access

                            PM.OleDbDataType = CType([Enum].Parse(GetType(OleDb.OleDbType), row.DataType, True), OleDb.OleDbType)

                    End Select
                    If Not row.IsNetDataTypeNull Then
                        PM.NetDataType = row.NetDataType
                    End If
                    If Not row.IsSizeNull Then
                        PM.Size = row.Size
                    End If
                    If row.Name.IndexOf(":p", 0) > -1 Then

                        PM.SourceColumn = row.Name.Remove(0, 2)
                    ElseIf row.Name.IndexOf("p", 0) > -1 Then
                        PM.SourceColumn = row.Name.Remove(0, 1)
                    ElseIf row.Name.IndexOf("@", 0) <> -1 Then
                        PM.SourceColumn = row.Name.Remove(0, 1)
                    Else
                        PM.SourceColumn = row.Name
                    End If

                    ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.ParameterList.Add(PM)
                    PM = Nothing
                Next
            End If

        End If
    End Sub
    ''' <summary>
    ''' Follows the same rules as the update conversion, and the list keeps the INSERT column order
    ''' produced by GetInsertParameters.
    ''' </summary>
    Private Shared Sub LoadInsertParamtersCollection(ByVal InsertParameterDataset As SPParameters)
        Dim PM As ParameterManager

        If Not InsertParameterDataset Is Nothing Then

            If InsertParameterDataset.ParameterTable.Rows.Count > 0 Then
                ConnectionBuilderInstance.DataSource.DLClass.InsertCommand.ParameterList.Clear()
                For Each row As SPParameters.ParameterTableRow In InsertParameterDataset.ParameterTable.Rows

                    PM = New ParameterManager
                    PM.Direction = CType([Enum].Parse(GetType(ParameterDirection), row.Direction, True), ParameterDirection)
                    PM.Name = row.Name
                    PM.Value = Nothing
                    Select Case ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider

                        Case EnumerationManager.ProviderType.SQLServer

                            PM.SqlDataType = CType([Enum].Parse(GetType(SqlDbType), row.DataType, True), SqlDbType)
                            If PM.SqlDataType = SqlDbType.UniqueIdentifier Then
                                PM.Value = System.Guid.NewGuid
                            End If
                        Case EnumerationManager.ProviderType.Oracle

                            PM.OracleDataType = CType([Enum].Parse(GetType(OracleClient.OracleType), row.DataType, True), OracleClient.OracleType)
                        Case EnumerationManager.ProviderType.ODBC

                            PM.OdbcDataType = CType([Enum].Parse(GetType(Odbc.OdbcType), row.DataType, True), Odbc.OdbcType)

                        Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access

                            PM.OleDbDataType = CType([Enum].Parse(GetType(OleDb.OleDbType), row.DataType, True), OleDb.OleDbType)

                    End Select


                    If Not row.IsNetDataTypeNull Then
                        PM.NetDataType = row.NetDataType
                    End If
                    If Not row.IsSizeNull Then
                        PM.Size = row.Size
                    End If
                    If row.Name.IndexOf(":p", 0) > -1 Then

                        PM.SourceColumn = row.Name.Remove(0, 2)
                    ElseIf row.Name.IndexOf("p", 0) > -1 Then
                        PM.SourceColumn = row.Name.Remove(0, 1)
                    ElseIf row.Name.IndexOf("@", 0) <> -1 Then
                        PM.SourceColumn = row.Name.Remove(0, 1)
                    Else
                        PM.SourceColumn = row.Name
                    End If

                    ConnectionBuilderInstance.DataSource.DLClass.InsertCommand.ParameterList.Add(PM)
                    PM = Nothing
                Next
            End If

        End If
    End Sub
    ''' <summary>
    ''' Follows the same rules again for the key-only delete parameters, keeping the order of the
    ''' WHERE part.
    ''' </summary>
    Private Shared Sub LoadDeleteParamtersCollection(ByVal DeleteParameterDataset As SPParameters)
        Dim PM As ParameterManager

        If Not DeleteParameterDataset Is Nothing Then

            If DeleteParameterDataset.ParameterTable.Rows.Count > 0 Then
                ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand.ParameterList.Clear()
                For Each row As SPParameters.ParameterTableRow In DeleteParameterDataset.ParameterTable.Rows

                    PM = New ParameterManager
                    PM.Direction = CType([Enum].Parse(GetType(ParameterDirection), row.Direction, True), ParameterDirection)
                    PM.Name = row.Name
                    PM.Value = Nothing
                    Select Case ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider

                        Case EnumerationManager.ProviderType.SQLServer

                            PM.SqlDataType = CType([Enum].Parse(GetType(SqlDbType), row.DataType, True), SqlDbType)
                            If PM.SqlDataType = SqlDbType.UniqueIdentifier Then
                                PM.Value = System.Guid.NewGuid
                            End If
                        Case EnumerationManager.ProviderType.Oracle

                            PM.OracleDataType = CType([Enum].Parse(GetType(OracleClient.OracleType), row.DataType, True), OracleClient.OracleType)
                        Case EnumerationManager.ProviderType.ODBC

                            PM.OdbcDataType = CType([Enum].Parse(GetType(Odbc.OdbcType), row.DataType, True), Odbc.OdbcType)

                        Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access

                            PM.OleDbDataType = CType([Enum].Parse(GetType(OleDb.OleDbType), row.DataType, True), OleDb.OleDbType)

                    End Select
                    If Not row.IsNetDataTypeNull Then
                        PM.NetDataType = row.NetDataType
                    End If
                    If Not row.IsSizeNull Then
                        PM.Size = row.Size
                    End If
                    If row.Name.IndexOf(":p", 0) > -1 Then

                        PM.SourceColumn = row.Name.Remove(0, 2)
                    ElseIf row.Name.IndexOf("p", 0) > -1 Then
                        PM.SourceColumn = row.Name.Remove(0, 1)
                    ElseIf row.Name.IndexOf("@", 0) <> -1 Then
                        PM.SourceColumn = row.Name.Remove(0, 1)
                    Else
                        PM.SourceColumn = row.Name
                    End If

                    ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand.ParameterList.Add(PM)
                    PM = Nothing
                Next
            End If

        End If
    End Sub
    ''' <summary>
    ''' Builds the search parameters and, for a Table-type search command, its WHERE clause. For
    ''' Table commands a row needs an operator, and AndOr defaults to "AND"; other command types
    ''' take every row and set neither operator nor AndOr.
    ''' </summary>
    Private Shared Sub LoadSearchParamtersCollection(ByVal SearchParameterDataset As SPParameters)
        Dim PM As ParameterManager = Nothing

        If Not SearchParameterDataset Is Nothing Then

            If SearchParameterDataset.ParameterTable.Rows.Count > 0 Then
                ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.ParameterList.Clear()
                For Each row As SPParameters.ParameterTableRow In SearchParameterDataset.ParameterTable.Rows
                    If ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.CommandType = EnumerationManager.CommandType.Table Then
                        If Not row.Is_OperatorNull Then
                            PM = New ParameterManager
                            PM.Direction = CType([Enum].Parse(GetType(ParameterDirection), row.Direction, True), ParameterDirection)
                            PM.Name = row.Name
                            PM.Op = row._Operator
                            If Not row.IsAndOrNull Then
                                PM.AndOr = row.AndOr
                            Else
                                PM.AndOr = "AND"
                            End If
                            If row.Direction <> "ReturnValue" Then
                                If row.Direction <> "Output" Then
                                    If row.Direction <> "ReturnValue" Then
                                        If row.Direction <> "Output" Then
                                            If Not row.IsValueNull() Then
                                                PM.Value = row.Value
                                            Else
                                                If row.NetDataType.Contains("String") Then
                                                    PM.Value = " "
                                                ElseIf row.NetDataType.Contains("DateTime") Then
                                                    PM.Value = DateTime.Today
                                                ElseIf row.NetDataType.Contains("Guid") Then
                                                    PM.Value = Guid.NewGuid
                                                Else
                                                    PM.Value = "0"
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            Select Case ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider
                                Case EnumerationManager.ProviderType.SQLServer

                                    PM.SqlDataType = CType([Enum].Parse(GetType(SqlDbType), row.DataType, True), SqlDbType)
                                Case EnumerationManager.ProviderType.Oracle

                                    PM.OracleDataType = CType([Enum].Parse(GetType(OracleClient.OracleType), row.DataType, True), OracleClient.OracleType)
                                Case EnumerationManager.ProviderType.ODBC

                                    PM.OdbcDataType = CType([Enum].Parse(GetType(Odbc.OdbcType), row.DataType, True), Odbc.OdbcType)

                                Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access

                                    PM.OleDbDataType = CType([Enum].Parse(GetType(OleDb.OleDbType), row.DataType, True), OleDb.OleDbType)

                            End Select
                            If Not row.IsNetDataTypeNull Then
                                PM.NetDataType = row.NetDataType
                            End If
                            If Not row.IsSizeNull Then
                                PM.Size = row.Size
                            End If
                            If row.Name.IndexOf(":p", 0) > -1 Then

                                PM.SourceColumn = row.Name.Remove(0, 2)
                            ElseIf row.Name.IndexOf("p", 0) > -1 Then
                                PM.SourceColumn = row.Name.Remove(0, 1)
                            ElseIf row.Name.IndexOf("@", 0) <> -1 Then
                                PM.SourceColumn = row.Name.Remove(0, 1)
                            Else
                                PM.SourceColumn = row.Name
                            End If


                            ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.ParameterList.Add(PM)
                            PM = Nothing
                        End If
                    Else
                        PM = New ParameterManager
                        PM.Direction = CType([Enum].Parse(GetType(ParameterDirection), row.Direction, True), ParameterDirection)
                        PM.Name = row.Name

                        If row.Direction <> "ReturnValue" Then
                            If row.Direction <> "Output" Then
                                If row.Direction <> "ReturnValue" Then
                                    If row.Direction <> "Output" Then
                                        If Not row.IsValueNull() Then
                                            PM.Value = row.Value
                                        Else
                                            If row.NetDataType.Contains("String") Then
                                                PM.Value = " "
                                            ElseIf row.NetDataType.Contains("DateTime") Then
                                                PM.Value = DateTime.Today
                                            ElseIf row.NetDataType.Contains("Guid") Then
                                                PM.Value = Guid.NewGuid
                                            Else
                                                PM.Value = "0"
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        Select Case ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider
                            Case EnumerationManager.ProviderType.SQLServer

                                PM.SqlDataType = CType([Enum].Parse(GetType(SqlDbType), row.DataType, True), SqlDbType)
                            Case EnumerationManager.ProviderType.Oracle

                                PM.OracleDataType = CType([Enum].Parse(GetType(OracleClient.OracleType), row.DataType, True), OracleClient.OracleType)
                            Case EnumerationManager.ProviderType.ODBC

                                PM.OdbcDataType = CType([Enum].Parse(GetType(Odbc.OdbcType), row.DataType, True), Odbc.OdbcType)

                            Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access

                                PM.OleDbDataType = CType([Enum].Parse(GetType(OleDb.OleDbType), row.DataType, True), OleDb.OleDbType)

                        End Select
                        If Not row.IsNetDataTypeNull Then
                            PM.NetDataType = row.NetDataType
                        End If
                        If Not row.IsSizeNull Then
                            PM.Size = row.Size
                        End If
                        If row.Name.IndexOf(":p", 0) > -1 Then

                            PM.SourceColumn = row.Name.Remove(0, 2)
                        ElseIf row.Name.IndexOf("p", 0) > -1 Then
                            PM.SourceColumn = row.Name.Remove(0, 1)
                        ElseIf row.Name.IndexOf("@", 0) <> -1 Then
                            PM.SourceColumn = row.Name.Remove(0, 1)
                        Else
                            PM.SourceColumn = row.Name
                        End If


                        ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.ParameterList.Add(PM)
                        PM = Nothing
                    End If

                Next
            End If

        End If
        ' Each parameter adds "column operator marker", and its AndOr joins it to the next
        ' parameter, so the last parameter's AndOr is never used. For example, CompanyName with
        ' LIKE and City with = on SQL Server give " Where CompanyName LIKE @CompanyName AND City =
        ' @City". ODBC writes "?" for each marker, and no WHERE is added when the list is empty.
        If ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.CommandType = EnumerationManager.CommandType.Table Then
            If ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.ParameterList.Count > 0 Then
                Dim whereSB As New StringBuilder(" Where ")
                Dim i As Integer
                For Each r As ParameterManager In ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.ParameterList
                    i += 1
                    Select Case ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider
                        Case EnumerationManager.ProviderType.SQLServer
                            whereSB.Append(r.SourceColumn + " " + r.Op + " " + r.Name)

                        Case EnumerationManager.ProviderType.Oracle
                            whereSB.Append(r.SourceColumn + " " + r.Op + " " + r.Name)
                        Case EnumerationManager.ProviderType.ODBC
                            whereSB.Append(r.SourceColumn + " " + r.Op + " ?")
                        Case Else
                            whereSB.Append(r.SourceColumn + " " + r.Op + " " + r.Name)
                    End Select

                    If i < ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.ParameterList.Count Then
                        whereSB.Append(" " + r.AndOr + " ")
                    End If
                Next
                ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.CommandText = (CommandBuilderInstance.GetSearchCommandText() + whereSB.ToString)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds the business logic mapping.
    ''' </summary>

    Public Shared Sub BuildBLMappings()
        Dim BLMapping As New BLMappings
        Dim ColumnRow As BLMappings.MappingTableRow

        ' Creates one mapping per selected select column: the property is named after the column,
        ' the private field is "m" plus the column name (City gives mCity), key columns are marked
        ' unique, and every mapping is writable. DataType is mapped again from the stored provider
        ' type of the DLClass provider.
        For Each col As ColumnManager In ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ColumList
            If col.IsSelected Then
                ColumnRow = BLMapping.MappingTable.NewMappingTableRow
                ColumnRow.ColumnName = col.ColumnName
                ColumnRow.PublicPropertyName = col.ColumnName
                ColumnRow.PrivateFieldName = "m" + col.ColumnName
                ColumnRow.IsReadOnly = False
                ColumnRow.IsUnique = col.IsPrimaryKey
                ColumnRow.IsForeignkey = col.IsForeignKey
                Select Case ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider

                    Case EnumerationManager.ProviderType.SQLServer
                        ColumnRow.DataType = GetNETTypeFromSQLType(col.SqlDataType.ToString)
                    Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access
                        ColumnRow.DataType = GetNETTypeFromOleDbType(col.OleDbDataType.ToString)
                    Case EnumerationManager.ProviderType.Oracle
                        ColumnRow.DataType = GetNETTypeFromOracleType(col.OracleDataType.ToString)
                    Case EnumerationManager.ProviderType.ODBC
                        ColumnRow.DataType = GetNETTypeFromOdbcType(col.OdbcDataType.ToString)
                End Select

                BLMapping.MappingTable.AddMappingTableRow(ColumnRow)
            End If

        Next
        ' Turns the rows into the BL class and ties each parameter to its property.
        BuildBLMappingCollection(BLMapping)
    End Sub
    ''' <summary>
    ''' Builds the business logic class mapping collection.
    ''' </summary>
    Public Shared Sub BuildBLMappingCollection(ByVal MappingsDataset As BLMappings)
        Dim BLM As BLMappingManager
        If Not ConnectionBuilderInstance.DataSource.BLClass Is Nothing Then
            ConnectionBuilderInstance.DataSource.BLClass = Nothing
        End If
        ' A new BLClassManager is created every time, so roles and other BL settings from an
        ' earlier table are dropped; LoadRoles refills the roles afterwards.
        ConnectionBuilderInstance.DataSource.BLClass = New BLClassManager
        If Not ConnectionBuilderInstance.DataSource.BLClass.BLMappingList Is Nothing Then
            ConnectionBuilderInstance.DataSource.BLClass.BLMappingList.Clear()
        Else
            ConnectionBuilderInstance.DataSource.BLClass.BLMappingList = New List(Of BLMappingManager)
        End If

        For Each row As BLMappings.MappingTableRow In MappingsDataset.MappingTable.Rows
            BLM = New BLMappingManager
            BLM.ColumnName = row.ColumnName
            BLM.DataType = row.DataType
            BLM.PrivateField = row.PrivateFieldName()
            BLM.PropertyName = row.PublicPropertyName
            BLM.IsReadOnly = row.IsReadOnly
            BLM.IsUnique = row.IsUnique
            BLM.IsForeignKey = row.IsForeignkey
            ConnectionBuilderInstance.DataSource.BLClass.BLMappingList.Add(BLM)
            ' For each command, the first parameter whose SourceColumn equals the column name,
            ' ignoring case, receives the property and field names; for example, "@City"
            ' (SourceColumn "City") gets City and mCity. The update, insert and delete commands
            ' are skipped when they are Nothing.
            For Each p As ParameterManager In ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ParameterList
                If p.SourceColumn.ToLower = BLM.ColumnName.ToLower Then
                    p.PropertyMapping = (BLM.PropertyName)
                    p.FieldMapping = BLM.PrivateField
                    Exit For
                End If
            Next
            If Not ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand Is Nothing Then
                For Each p As ParameterManager In ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.ParameterList
                    If p.SourceColumn.ToLower = BLM.ColumnName.ToLower Then
                        p.PropertyMapping = (BLM.PropertyName)
                        p.FieldMapping = BLM.PrivateField
                        Exit For
                    End If
                Next
            End If
            If Not ConnectionBuilderInstance.DataSource.DLClass.InsertCommand Is Nothing Then
                For Each p As ParameterManager In ConnectionBuilderInstance.DataSource.DLClass.InsertCommand.ParameterList
                    If p.SourceColumn.ToLower = BLM.ColumnName.ToLower Then
                        p.PropertyMapping = (BLM.PropertyName)
                        p.FieldMapping = BLM.PrivateField
                        Exit For
                    End If
                Next
            End If
            If Not ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand Is Nothing Then
                For Each p As ParameterManager In ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand.ParameterList
                    If p.SourceColumn.ToLower = BLM.ColumnName.ToLower Then
                        p.PropertyMapping = (BLM.PropertyName)
                        p.FieldMapping = BLM.PrivateField
                        Exit For
                    End If
                Next
            End If
            BLM = Nothing
        Next

    End Sub
    ''' <summary>
    ''' Builds the business rules from the schema of the data source.
    ''' </summary>
    Public Shared Sub BuildValidationRules()
        ' Declared As Object, so its members are bound late at run time, although the rows are
        ' still typed Validation rows.
        Dim dsValidation As Object = New Validation
        Dim objRuleRow As Validation.ValidationTableRow
        ' The select command is Table-typed at this point, so BuildDBCommand gives "Select
        ' <selected columns> From <table>" with no parameters, and one rule row is made per
        ' returned DataColumn.
        Dim cmd As IDbCommand = BuildDBCommand()
        Dim dsvalidate As DataSet = DataManager.GetDatset(cmd, True, 1)
        If dsvalidate.Tables.Count > 1 Then


            For Each schemaRow As DataColumn In dsvalidate.Tables(1).Columns
                objRuleRow = dsValidation.ValidationTable.NewValidationTableRow()

                objRuleRow.ColumnName = schemaRow.ColumnName
                objRuleRow.AllowNull = schemaRow.AllowDBNull


                ' A MaxLength of -1 is the DataColumn value for no length limit, and in that case
                ' MaxLength is left unset.
                If schemaRow.MaxLength <> -1 Then
                    objRuleRow.MaxLength = schemaRow.MaxLength
                End If

                ' IsEmail is always False here, whatever the column.
                objRuleRow.IsEmail = False
                ' AutoIncrement is copied only in this branch; the single-table branch below
                ' leaves it unset.
                objRuleRow.AutoIncrement = schemaRow.AutoIncrement
                If schemaRow.DataType Is System.Type.GetType("System.DateTime") Then
                    objRuleRow.IsDate = True
                Else
                    objRuleRow.IsDate = False
                End If
                ' Only the integer types and Single/Double count as numeric; Decimal, Byte and
                ' SByte give False.
                If schemaRow.DataType Is System.Type.GetType("System.Int16") Then
                    objRuleRow.IsNumeric = True
                ElseIf schemaRow.DataType Is System.Type.GetType("System.Int32") Then
                    objRuleRow.IsNumeric = True
                ElseIf schemaRow.DataType Is System.Type.GetType("System.Int64") Then
                    objRuleRow.IsNumeric = True
                ElseIf schemaRow.DataType Is System.Type.GetType("System.Single") Then
                    objRuleRow.IsNumeric = True
                ElseIf schemaRow.DataType Is System.Type.GetType("System.Double") Then
                    objRuleRow.IsNumeric = True
                ElseIf schemaRow.DataType Is System.Type.GetType("System.UInt16") Then
                    objRuleRow.IsNumeric = True
                ElseIf schemaRow.DataType Is System.Type.GetType("System.UInt32") Then
                    objRuleRow.IsNumeric = True
                ElseIf schemaRow.DataType Is System.Type.GetType("System.UInt64") Then
                    objRuleRow.IsNumeric = True
                Else
                    objRuleRow.IsNumeric = False
                End If

                dsValidation.ValidationTable.AddValidationTableRow(objRuleRow) 'adding to the datatable
            Next
        Else
            For Each schemaRow As DataColumn In dsvalidate.Tables(0).Columns
                objRuleRow = dsValidation.ValidationTable.NewValidationTableRow()

                objRuleRow.ColumnName = schemaRow.ColumnName
                objRuleRow.AllowNull = schemaRow.AllowDBNull


                If schemaRow.MaxLength <> -1 Then
                    objRuleRow.MaxLength = schemaRow.MaxLength
                End If

                objRuleRow.IsEmail = False
                If schemaRow.DataType Is System.Type.GetType("System.DateTime") Then
                    objRuleRow.IsDate = True
                Else
                    objRuleRow.IsDate = False
                End If
                If schemaRow.DataType Is System.Type.GetType("System.Int16") Then
                    objRuleRow.IsNumeric = True
                ElseIf schemaRow.DataType Is System.Type.GetType("System.Int32") Then
                    objRuleRow.IsNumeric = True
                ElseIf schemaRow.DataType Is System.Type.GetType("System.Int64") Then
                    objRuleRow.IsNumeric = True
                ElseIf schemaRow.DataType Is System.Type.GetType("System.Single") Then
                    objRuleRow.IsNumeric = True
                ElseIf schemaRow.DataType Is System.Type.GetType("System.Double") Then
                    objRuleRow.IsNumeric = True
                ElseIf schemaRow.DataType Is System.Type.GetType("System.UInt16") Then
                    objRuleRow.IsNumeric = True
                ElseIf schemaRow.DataType Is System.Type.GetType("System.UInt32") Then
                    objRuleRow.IsNumeric = True
                ElseIf schemaRow.DataType Is System.Type.GetType("System.UInt64") Then
                    objRuleRow.IsNumeric = True
                Else
                    objRuleRow.IsNumeric = False
                End If

                dsValidation.ValidationTable.AddValidationTableRow(objRuleRow) 'adding to the datatable
            Next
        End If

        BuildRulesCollection(dsValidation)
    End Sub

    ''' <summary>
    ''' Matches column names exactly and case-sensitively against the BL mappings, and returns
    ''' Nothing when no mapping has that column, for example a column the select command did not
    ''' include.
    ''' </summary>
    Private Shared Function GetBLMapping(ByVal ColumnName As String) As BLMappingManager
        For Each BLM As BLMappingManager In ConnectionBuilderInstance.DataSource.BLClass.BLMappingList
            If BLM.ColumnName = ColumnName Then
                Return BLM
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds the rules collection.
    ''' </summary>
    Private Shared Sub BuildRulesCollection(ByVal dsValidation As Validation)
        Dim BLM As BLMappingManager = Nothing
        Dim BR As BusinessRuleManager = Nothing
        For Each objRuleRow As Validation.ValidationTableRow In dsValidation.ValidationTable.Rows
            BR = New BusinessRuleManager
            BR.ColumnName = objRuleRow.ColumnName
            ' Only fields that are not DBNull in the row are copied, so the BusinessRuleManager
            ' defaults remain for the rest.
            If Not objRuleRow.IsAllowNullNull Then
                BR.AllowNull = objRuleRow.AllowNull
            End If
            If Not objRuleRow.IsIsDateNull Then
                BR.IsDate = objRuleRow.IsDate
            End If
            If Not objRuleRow.IsIsEmailNull Then
                BR.IsEmail = objRuleRow.IsEmail
            End If
            If Not objRuleRow.IsIsNumericNull Then
                BR.IsNumeric = objRuleRow.IsNumeric
            End If
            If Not objRuleRow.IsMaxLengthNull Then
                BR.MaxLength = objRuleRow.MaxLength
            End If
            If Not objRuleRow.IsMaxValueNull Then
                BR.MaxValue = objRuleRow.MaxValue
            End If
            If Not objRuleRow.IsMinValueNull Then
                BR.MinValue = objRuleRow.MinValue
            End If
            If Not objRuleRow.IsMinLengthNull Then
                BR.MinLength = objRuleRow.MinLength
            End If
            If Not objRuleRow.IsRegExpNull Then
                BR.RegExp = objRuleRow.RegExp
            End If
            If Not objRuleRow.IsExpresssionNull Then
                BR.Expression = objRuleRow.Expresssion
            End If

            BLM = GetBLMapping(objRuleRow.ColumnName)

            ' A rule is stored only on the BL mapping of its column, and rules for columns without
            ' a mapping are dropped. BuildDataEntryFormnMappings later reads
            ' BusinessRules.MaxLength from every mapping.
            If Not BLM Is Nothing Then
                BR.PrivateField = BLM.PrivateField
                BR.PropertyName = BLM.PropertyName
                BLM.BusinessRules = BR
                BR = Nothing
            End If
        Next
    End Sub
    ''' <summary>
    ''' Builds the data entry form mapping. Copies the business classes mappings to the data entry form mappings
    ''' </summary>
    Public Shared Sub BuildDataEntryFormnMappings(ByVal ProjectName As String)
        If Not ConnectionBuilderInstance.DataSource.DataEntryFormClass Is Nothing Then
            ConnectionBuilderInstance.DataSource.DataEntryFormClass = Nothing
        End If
        ConnectionBuilderInstance.DataSource.DataEntryFormClass = New FormClassManager
        If Not ConnectionBuilderInstance.DataSource.DataEntryFormClass.PLMappingList Is Nothing Then
            ConnectionBuilderInstance.DataSource.DataEntryFormClass.PLMappingList.Clear()
        Else
            ConnectionBuilderInstance.DataSource.DataEntryFormClass.PLMappingList = New List(Of PLMappingManager)
        End If
        Dim ControlText As String
        Dim lookupFound As Boolean
        Dim lookupFiles() As String
        Dim lookupPath As String
        For Each BLM As BLMappingManager In ConnectionBuilderInstance.DataSource.BLClass.BLMappingList
            ' The label text splits the property name at case changes; for example, CustomerID
            ' gives "Customer ID" and the label name "CustomerIDLabel".
            ControlText = UtilityManager.SplitCamelCaseWord(BLM.PropertyName)
            Dim PLM As New PLMappingManager
            PLM.PropertyName = BLM.PropertyName
            PLM.ControlLabelText = ControlText
            PLM.ControlLabelName = (BLM.PropertyName + "Label")
            PLM.DataType = BLM.DataType
            PLM.MaxLength = BLM.BusinessRules.MaxLength
            ' DateTime types get a date picker, Boolean types a check box, and everything else a
            ' text box, each named property plus control type, for example "CityTextBox".
            If BLM.DataType.Contains("DateTime") Then
                PLM.ControlName = (BLM.PropertyName + "DateTimePicker")
                PLM.ControlType = ("DateTimePicker")
            ElseIf BLM.DataType.Contains("Boolean") Then
                PLM.ControlName = (BLM.PropertyName + "CheckBox")
                PLM.ControlType = ("CheckBox")
            Else
                PLM.ControlName = (BLM.PropertyName + "TextBox")
                PLM.ControlType = ("TextBox")
            End If
            lookupFound = False
            ' A foreign key becomes a combo box only when the project's Lookup folder holds
            ' "<Property>Lookup.xml" (the name is compared ignoring case) and its root element has
            ' an LPClass child with a ClassName attribute. For example, CustomerID with
            ' CustomerIDLookup.xml gives LookupCommand "CustomerIDLookup" and control
            ' "CustomerIDComboBox". The folder is listed again for each foreign key.
            If BLM.IsForeignKey Then
                lookupPath = UtilityManager.GetLookupDirectory(ProjectName)
                lookupFiles = IO.Directory.GetFiles(lookupPath, "*.xml")
                Dim lookupFolder As String
                Dim xml As XmlDocument
                Dim xn As XmlNode
                For Each lookupFolder In lookupFiles
                    If String.Compare(IO.Path.GetFileName(lookupFolder), BLM.PropertyName + "Lookup.xml", True) = 0 Then
                        xml = New XmlDocument
                        xml.XmlResolver = Nothing
                        ' Unlike in the combo loaders, a lookup file that fails to load is not
                        ' caught here and stops the build.
                        xml.Load(lookupFolder)
                        xn = xml.DocumentElement.SelectSingleNode("LPClass/@ClassName")
                        If Not xn Is Nothing Then
                            PLM.LookupCommand = BLM.PropertyName + "Lookup"
                            PLM.LookupClass = (xn.Value)
                            PLM.ControlName = (BLM.PropertyName + "ComboBox")
                            PLM.ControlType = ("ComboBox")
                            lookupFound = True
                            Exit For
                        End If
                    End If
                Next
            End If

            ' "[None]" matches the first entry of the lookup combo column and stands for no
            ' lookup.
            If Not lookupFound Then
                PLM.LookupCommand = "[None]"
                PLM.LookupClass = ""
            End If
            ConnectionBuilderInstance.DataSource.DataEntryFormClass.PLMappingList.Add(PLM)
        Next
    End Sub
    ''' <summary>
    ''' Builds the search formn mapping.
    ''' </summary>
    Public Shared Sub BuildSearchFormnMappings()
        If Not ConnectionBuilderInstance.DataSource.SearchScreenClass Is Nothing Then
            ConnectionBuilderInstance.DataSource.SearchScreenClass = Nothing
        End If
        ' Starts with an empty mapping list, and nothing is added to it here.
        ConnectionBuilderInstance.DataSource.SearchScreenClass = New SearchClassManager
        If Not ConnectionBuilderInstance.DataSource.SearchScreenClass.PLMappingList Is Nothing Then
            ConnectionBuilderInstance.DataSource.SearchScreenClass.PLMappingList.Clear()
        Else
            ConnectionBuilderInstance.DataSource.SearchScreenClass.PLMappingList = New List(Of PLMappingManager)
        End If
    End Sub
    ''' <summary>
    ''' Sets the final defaut properties.
    ''' </summary>
    Public Shared Sub BuildFinalProperties(ByVal TableName As String)
        ' Spaces are removed for naming. For example, "Order Details" gives BLOrderDetails,
        ' DLOrderDetails, OrderDetailsSearchForm, OrderDetailsDataEntryForm and the datasource
        ' Name OrderDetails, which also names the saved file. BLClass, SearchScreenClass and
        ' DataEntryFormClass must already exist.
        TableName = TableName.Replace(" ", "")
        ConnectionBuilderInstance.DataSource.BLClass.UseCSLA = False
        ConnectionBuilderInstance.DataSource.BLClass.ClassName = ("BL" + TableName)
        ConnectionBuilderInstance.DataSource.DLClass.ClassName = ("DL" + TableName)
        ConnectionBuilderInstance.DataSource.SearchScreenClass.ClassName = (TableName + "SearchForm")
        ConnectionBuilderInstance.DataSource.DataEntryFormClass.ClassName = (TableName + "DataEntryForm")

        ConnectionBuilderInstance.DataSource.Name = TableName
        ConnectionBuilderInstance.DataSource.Author = String.Empty
        ConnectionBuilderInstance.DataSource.DateCreated = DateTime.Today
        ConnectionBuilderInstance.DataSource.Description = String.Empty

    End Sub
    ''' <summary>
    ''' Saves the datasource as Name + ".xml" in the project's DataEntry folder and, for SQL Server,
    ''' may then generate stored procedures. If the file already exists, the method returns before
    ''' the connection strings are touched, so an existing file is never replaced.
    ''' </summary>
    Private Shared Sub SaveDataEntry(ByVal TableName As String, ByVal ProjectName As String)
        ConnectionBuilderInstance.DataSource.ProjectName = ProjectName
        If ConnectionBuilderInstance.DataSource.Solution Is Nothing Then
            ConnectionBuilderInstance.DataSource.Solution = New SolutionClassManager
        End If
        Dim path As String
        Dim DataEntryDirectory As String = GetAssemblyDirectory() + "\Projects\" + ProjectName + "\DataEntry\"
        path = DataEntryDirectory + ConnectionBuilderInstance.DataSource.Name + ".xml"
        If File.Exists(path) Then
            Exit Sub
        End If
        Dim newConnString As String
        Dim newOledbConnString As String
        Dim searchChar As Char = ControlChars.Quote
        ' Every double-quote character is stripped from both connection strings, and the stripped
        ' strings are written back into the shared DLClass.Connection, so later tables in the same
        ' batch are saved with them too.
        newConnString = ConnectionBuilderInstance.DataSource.DLClass.Connection.ConnectionString.Replace(searchChar, "")
        newOledbConnString = ConnectionBuilderInstance.DataSource.DLClass.Connection.OledbConnectionString.Replace(searchChar, "")
        ConnectionBuilderInstance.DataSource.DLClass.Connection.OledbConnectionString = newOledbConnString
        ConnectionBuilderInstance.DataSource.DLClass.Connection.ConnectionString = newConnString
        SaveDataEntryDataSource(path)
        Try
            ' Procedures are made only for SQL Server, and only when the chkSP box of the table
            ' list (several tables) or of the command screen (one table) is checked. Any error is
            ' ignored, so the saved file stays.
            If ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider = EnumerationManager.ProviderType.SQLServer Then
                If If(TableListInstance IsNot Nothing, TableListInstance.chkSP, CommandBuilderInstance.chkSP).Checked Then
                    GenerateStoredProcedures(path)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Saves the lookups from the designer.
    ''' </summary>
    Public Shared Sub SaveLookups(ByVal Lookups As List(Of LPClassManager), ByVal ProjectName As String)
        For Each lp As LPClassManager In Lookups
            lp.ProjectName = ProjectName
            If lp.Solution Is Nothing Then
                lp.Solution = New SolutionClassManager
            End If
            Dim path As String
            Dim LookupDirectory As String = GetAssemblyDirectory() + "\Projects\" + ProjectName + "\Lookup\"
            path = LookupDirectory + lp.Name + ".xml"
            ' An existing lookup file is kept and that lookup is skipped, with its connection
            ' strings left as they were.
            If File.Exists(path) Then
                Continue For
            End If
            Dim newConnString As String
            Dim newOledbConnString As String
            Dim searchChar As Char = ControlChars.Quote
            ' Quotes are stripped the same way as in SaveDataEntry, which changes the lookup
            ' objects the caller passed in.
            newConnString = lp.LPClass.Connection.ConnectionString.Replace(searchChar, "")
            newOledbConnString = lp.LPClass.Connection.OledbConnectionString.Replace(searchChar, "")
            lp.LPClass.Connection.OledbConnectionString = newOledbConnString
            lp.LPClass.Connection.ConnectionString = newConnString
            SaveLookupDatasource(path, lp)

        Next
    End Sub
    ''' <summary>
    ''' Imports the roles dataset to the datasource.
    ''' </summary>
    Private Shared Sub GetRoles(ByVal RolesDataset As Roles)
        Dim rolerow As Roles.RolesTableRow

        Dim role As RoleManager
        ' Needs BLClass to exist. An empty roles table leaves any current RoleList untouched;
        ' otherwise the list is rebuilt, rows without a role name are skipped, and null permission
        ' fields keep the RoleManager defaults.
        If Not RolesDataset Is Nothing And RolesDataset.RolesTable.Rows.Count > 0 Then

            If Not ConnectionBuilderInstance.DataSource.BLClass.RoleList Is Nothing Then
                ConnectionBuilderInstance.DataSource.BLClass.RoleList.Clear()
            Else
                ConnectionBuilderInstance.DataSource.BLClass.RoleList = New List(Of RoleManager)
            End If
            For Each rolerow In RolesDataset.RolesTable.Rows
                If Not rolerow.IsRoleNameNull Then
                    role = New RoleManager
                    role.RoleName = rolerow.RoleName
                    If Not rolerow.IsAllowAddNull Then
                        role.AllowAdd = rolerow.AllowAdd
                    End If
                    If Not rolerow.IsAllowUpdateNull Then
                        role.AllowUpdate = rolerow.AllowUpdate
                    End If
                    If Not rolerow.IsAllowDeleteNull Then
                        role.AllowDelete = rolerow.AllowDelete
                    End If
                    If Not rolerow.IsAllowReadNull Then
                        role.AllowRead = rolerow.AllowRead
                    End If
                    ConnectionBuilderInstance.DataSource.BLClass.RoleList.Add(role)
                End If
            Next
        End If


    End Sub
    Private Shared Sub LoadRoles()
        Dim roleData As New Roles
        ' Reads Roles.xml from the Misc folder, builds a Roles dataset and hands it to GetRoles;
        ' if the file is missing, nothing is loaded.
        Dim rolePath As String = GetMiscDirectory() + "Roles.xml"
        If Not IO.File.Exists(rolePath) Then
            Exit Sub
        End If
        Try

            Dim xmlDoc As XmlDocument
            xmlDoc = New XmlDocument
            xmlDoc.XmlResolver = Nothing
            xmlDoc.Load(rolePath)
            Dim roleNodeList As XmlNodeList = xmlDoc.SelectNodes("//Role")
            Dim roleNode As XmlNode
            If Not roleNodeList Is Nothing Then

                For Each roleNode In roleNodeList
                    Dim rolerow As Roles.RolesTableRow = roleData.RolesTable.NewRolesTableRow
                    ' Each Role element must have Name, CanRead, CanDelete, CanAdd and CanUpdate
                    ' children. If one is missing, the read throws, the empty Catch ends the
                    ' method and GetRoles is never called, so no role at all is loaded.
                    Dim roleName As String = roleNode.SelectSingleNode("Name").InnerText
                    Dim canRead As String = roleNode.SelectSingleNode("CanRead").InnerText
                    Dim canDelete As String = roleNode.SelectSingleNode("CanDelete").InnerText
                    Dim canAdd As String = roleNode.SelectSingleNode("CanAdd").InnerText
                    Dim canUpdate As String = roleNode.SelectSingleNode("CanUpdate").InnerText
                    rolerow.RoleName = roleName
                    ' Only the text "true", in any letter case, grants a permission; anything
                    ' else, including "1" or "yes", denies it.
                    If canRead.ToUpper = "TRUE" Then
                        rolerow.AllowRead = True
                    Else
                        rolerow.AllowRead = False
                    End If
                    If canDelete.ToUpper = "TRUE" Then
                        rolerow.AllowDelete = True
                    Else
                        rolerow.AllowDelete = False
                    End If
                    If canUpdate.ToUpper = "TRUE" Then
                        rolerow.AllowUpdate = True
                    Else
                        rolerow.AllowUpdate = False
                    End If
                    If canAdd.ToUpper() = "TRUE" Then
                        rolerow.AllowAdd = True
                    Else
                        rolerow.AllowAdd = False
                    End If
                    roleData.RolesTable.AddRolesTableRow(rolerow)
                Next
                GetRoles(roleData)
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Creates the project folder with its DataEntry, Login and Lookup subfolders under Projects
    ''' and returns True. An existing project folder, checked before anything is created, gives a
    ''' message and False, and any IO error is shown and also gives False. The SQL folder is created
    ''' later by SaveSQL.
    ''' </summary>
    Public Shared Function CreateNewProject(ByVal ProjectName As String) As Boolean
        Try
            Dim projectDir As String = GetProjectsDirectory()
            Dim individualProjectDir As String = projectDir + "\" + (ProjectName)
            Dim DataDirectoryDataEntry As String = projectDir + "\" + (ProjectName) + "\DataEntry"
            Dim DataDirectoryLogin As String = projectDir + "\" + (ProjectName) + "\Login"
            Dim DataDirectoryLookup As String = projectDir + "\" + (ProjectName) + "\Lookup"

            If Directory.Exists(individualProjectDir) Then
                MessageBox.Show("The project exists already.")
                Return False
            Else

                Directory.CreateDirectory(individualProjectDir)
                Directory.CreateDirectory(DataDirectoryDataEntry)
                Directory.CreateDirectory(DataDirectoryLogin)
                Directory.CreateDirectory(DataDirectoryLookup)
                Return True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        Return False
    End Function

End Class

' Reads database schema for the wizard through OLE DB, ADO and DAO. Each OleDb helper opens its
' own connection from a connection string, fetches one schema rowset and closes the connection in
' Finally, so callers hold no connection between calls. The two parameter methods walk a
' procedure's parameters and map each provider type to an OleDbType through GetDataType or
' GetDaoDataType. They return an indented XML string shaped as Procedure/Parameters/Parameter,
' each with Name, ParameterDBType and ParameterDirection elements. Exceptions are rethrown to the
' caller after cleanup.
Imports System.Data.OleDb

Imports ADODB
Imports System.Xml
Imports System.IO
Imports DAO

''' <summary>
''' The methods keep no state between calls; GetTableForeignKeys is the one instance method, so
''' calling it needs an object of this class.
''' </summary>
Friend Class SchemaManager
    ''' <summary>
    ''' Returns the full Tables schema rowset with no restrictions, so every row the provider lists
    ''' under Tables comes back, and its TABLE_TYPE column tells the kinds apart.
    ''' </summary>
    Public Shared Function GetViews(ByVal ConnectionString As String) As DataTable
        Dim views As DataTable
        Dim oleDBCon As New OleDbConnection(ConnectionString)

        Try


            oleDBCon.Open()

            views = oleDBCon.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, Nothing)
            Return views

        Catch ex As System.Exception

            Throw

        Finally
            ' Close runs only when Open succeeded; a failed Open leaves the state Closed, and the
            ' original exception propagates.
            If oleDBCon.State = ConnectionState.Open Then
                oleDBCon.Close()
            End If

            oleDBCon = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns every procedure the provider reports, with no restrictions applied.
    ''' </summary>
    Public Shared Function GetProcedures(ByVal ConnectionString As String) As DataTable
        Dim Procs As DataTable
        Dim oleDBCon As New OleDbConnection(ConnectionString)

        Try


            oleDBCon.Open()

            Procs = oleDBCon.GetOleDbSchemaTable(OleDbSchemaGuid.Procedures, Nothing)
            Return Procs

        Catch ex As System.Exception

            Throw

        Finally
            If oleDBCon.State = ConnectionState.Open Then
                oleDBCon.Close()
            End If


            oleDBCon = Nothing
        End Try
    End Function

    Public Shared Function GetTableColumns(ByVal ConnectionString As String, ByVal TableName As String) As DataTable
        Dim cols As DataTable
        Dim oleDBCon As New OleDbConnection(ConnectionString)

        Try
            oleDBCon.Open()

            ' The restriction array follows the Columns rowset order of catalog, schema, table and
            ' column, and only the table slot is set. So {Nothing, Nothing, "Orders", Nothing}
            ' returns one row per column of Orders in any catalog or schema.
            cols = oleDBCon.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, TableName, Nothing})
            Return cols


        Catch ex As System.Exception

            Throw

        Finally
            If oleDBCon.State = ConnectionState.Open Then
                oleDBCon.Close()
            End If

            oleDBCon = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Follows the same pattern as GetTableColumns, restricting the Procedure_Parameters rowset by
    ''' the procedure name in its third slot; here the connection string is assigned after
    ''' construction.
    ''' </summary>
    Public Shared Function GetProcedureParameters(ByVal ConnectionString As String, ByVal ProcedureName As String) As DataTable
        Dim params As DataTable
        Dim oleDBCon As New OleDbConnection
        Try

            oleDBCon.ConnectionString = ConnectionString
            oleDBCon.Open()
            params = oleDBCon.GetOleDbSchemaTable(OleDbSchemaGuid.Procedure_Parameters, New Object() {Nothing, Nothing, ProcedureName, Nothing})
            Return params
        Catch ex As System.Exception
            Throw ex
        Finally
            If oleDBCon.State = ConnectionState.Open Then
                oleDBCon.Close()
            End If

            oleDBCon = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns the Foreign_Keys rowset, where each row pairs a referencing table and column (FK_*)
    ''' with a referenced one (PK_*).
    ''' </summary>
    Public Function GetTableForeignKeys(ByVal ConnectionString As String, ByVal TableName As String) As DataTable
        Dim ForeignKeys As DataTable
        Dim oleDBCon As New OleDbConnection(ConnectionString)

        Try
            oleDBCon.Open()

            ForeignKeys = oleDBCon.GetOleDbSchemaTable(OleDbSchemaGuid.Foreign_Keys, Nothing)
            Return ForeignKeys

        Catch ex As System.Exception
            Throw
        Finally
            If oleDBCon.State = ConnectionState.Open Then
                oleDBCon.Close()
            End If

            oleDBCon = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Scans the foreign-key rowset for a row whose referencing table and column equal the
    ''' arguments and returns on the first match. Rows with a null FK_TABLE_NAME are skipped before
    ''' the casts. Each call opens a new connection and reads the full rowset, so checking many
    ''' columns costs one round trip per column.
    ''' </summary>
    Public Shared Function IsForeignKey(ByVal ConnectionString As String, ByVal ColumnName As String, ByVal TableName As String) As Boolean
        Dim oleDBCon As New OleDbConnection(ConnectionString)

        Try
            oleDBCon.Open()

            Dim schema As DataTable = oleDBCon.GetOleDbSchemaTable(OleDbSchemaGuid.Foreign_Keys, Nothing)
            Dim row As DataRow
            For Each row In schema.Rows
                If Not row("FK_TABLE_NAME") Is System.DBNull.Value Then
                    If TableName = CType(row("FK_TABLE_NAME"), String) AndAlso ColumnName = CType(row("FK_COLUMN_NAME"), String) Then
                        Return True
                    End If
                End If
            Next
            Return False
        Catch ex As System.Exception
            Throw
        Finally
            If oleDBCon.State = ConnectionState.Open Then
                oleDBCon.Close()
            End If

            oleDBCon = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns the Primary_Keys rowset, one row per key column, carrying the TABLE_NAME and
    ''' COLUMN_NAME values that IsPrimaryKey matches against.
    ''' </summary>
    Public Shared Function GetTablePrimaryKeys(ByVal ConnectionString As String, ByVal TableName As String) As DataTable
        Dim keys As DataTable
        Dim oleDBCon As New OleDbConnection(ConnectionString)

        Try
            oleDBCon.Open()

            keys = oleDBCon.GetOleDbSchemaTable(OleDbSchemaGuid.Primary_Keys, Nothing)
            Return keys

        Catch ex As System.Exception
            Throw
        Finally
            If oleDBCon.State = ConnectionState.Open Then
                oleDBCon.Close()
            End If

            oleDBCon = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Scans Primary_Keys for a row matching both the table and the column. A composite key matches
    ''' on each of its columns, so a table keyed on OrderID and ProductID returns True for either
    ''' name.
    ''' </summary>
    Public Shared Function IsPrimaryKey(ByVal ConnectionString As String, ByVal ColumnName As String, ByVal TableName As String) As Boolean
        Dim oleDBCon As New OleDbConnection
        Try

            oleDBCon.ConnectionString = ConnectionString
            oleDBCon.Open()
            Dim schema As DataTable = oleDBCon.GetOleDbSchemaTable(OleDbSchemaGuid.Primary_Keys, Nothing)
            Dim row As DataRow
            For Each row In schema.Rows
                If Not row("TABLE_NAME") Is System.DBNull.Value Then
                    If TableName = CType(row("TABLE_NAME"), String) AndAlso ColumnName = CType(row("COLUMN_NAME"), String) Then
                        Return True
                    End If
                End If
            Next
            Return False
        Catch ex As System.Exception
            Throw
        Finally
            If oleDBCon.State = ConnectionState.Open Then
                oleDBCon.Close()
            End If

            oleDBCon = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Matches the column name alone against the key rows of every table. So "CustomerID" returns
    ''' True if it is a key column of any table, even when the caller means a table where that
    ''' column is not a key.
    ''' </summary>
    Public Shared Function IsPrimaryKey(ByVal ConnectionString As String, ByVal ColumnName As String) As Boolean
        Dim oleDBCon As New OleDbConnection
        Try

            oleDBCon.ConnectionString = ConnectionString
            oleDBCon.Open()
            Dim schema As DataTable = oleDBCon.GetOleDbSchemaTable(OleDbSchemaGuid.Primary_Keys, Nothing)
            Dim row As DataRow
            For Each row In schema.Rows

                If ColumnName = CType(row("COLUMN_NAME"), String) Then
                    Return True
                End If

            Next
            Return False
        Catch ex As System.Exception
            Throw
        Finally
            If oleDBCon.State = ConnectionState.Open Then
                oleDBCon.Close()
            End If

            oleDBCon = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Converts the .Net DataType7 and OleDbDatatypes to .Net Types
    ''' </summary>
    ''' <param name="ParamType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetDataType(ByVal ParamType As Long) As System.Data.OleDb.OleDbType
        ' The case values are OleDbType members compared against a Long, so the incoming code must
        ' already be an OLE DB type number, as a schema rowset's DATA_TYPE column supplies. Most
        ' types map to themselves. Char becomes VarChar, Date and BSTR become DBDate, and
        ' VarNumeric becomes VarChar. Any unlisted type, such as Boolean, BigInt or Guid, falls
        ' through to VarChar.
        Select Case ParamType
            '/********************************************************/
            'CHAR
            '/********************************************************/
            Case System.Data.OleDb.OleDbType.Char
                Return System.Data.OleDb.OleDbType.VarChar
                '/********************************************************/
                'CURRENCY
                '/********************************************************/
            Case System.Data.OleDb.OleDbType.Currency
                Return System.Data.OleDb.OleDbType.Currency

            Case System.Data.OleDb.OleDbType.Date, System.Data.OleDb.OleDbType.BSTR
                Return System.Data.OleDb.OleDbType.DBDate
                '/********************************************************/
                'DBDATE
                '/********************************************************/
            Case System.Data.OleDb.OleDbType.DBDate
                Return System.Data.OleDb.OleDbType.DBDate
                '/********************************************************/
                'DBTIME
                '/********************************************************/
            Case System.Data.OleDb.OleDbType.DBTime
                Return System.Data.OleDb.OleDbType.DBTime
                '/********************************************************/
                'DBTIMESTAMP
                '/********************************************************/
            Case System.Data.OleDb.OleDbType.DBTimeStamp
                Return System.Data.OleDb.OleDbType.DBTimeStamp
                '/********************************************************/
                'DOUBLE
                '/********************************************************/
            Case System.Data.OleDb.OleDbType.Double
                Return System.Data.OleDb.OleDbType.Double
                '/********************************************************/
                'INTEGER
                '/********************************************************/
            Case System.Data.OleDb.OleDbType.Integer
                Return System.Data.OleDb.OleDbType.Integer
                '/********************************************************/
                'LONGVARCHAR
                '/********************************************************/
            Case System.Data.OleDb.OleDbType.LongVarChar
                Return System.Data.OleDb.OleDbType.LongVarChar
                '/********************************************************/
                'NUMERIC
                '/********************************************************/
            Case System.Data.OleDb.OleDbType.Numeric
                Return System.Data.OleDb.OleDbType.Numeric
                '/********************************************************/
                'SINGLE
                '/********************************************************/
            Case System.Data.OleDb.OleDbType.Single
                Return System.Data.OleDb.OleDbType.Single
                '/********************************************************/
                'SMALLINT
                '/********************************************************/
            Case System.Data.OleDb.OleDbType.SmallInt
                Return System.Data.OleDb.OleDbType.SmallInt
                '/********************************************************/
                'TINYINT
                '/********************************************************/
            Case System.Data.OleDb.OleDbType.TinyInt
                Return System.Data.OleDb.OleDbType.TinyInt
                '/********************************************************/
                'UNSIGNEDBIGINT
                '/********************************************************/
            Case System.Data.OleDb.OleDbType.UnsignedBigInt
                Return System.Data.OleDb.OleDbType.UnsignedBigInt
                '/********************************************************/
                'DECIMAL
                '/********************************************************/
            Case System.Data.OleDb.OleDbType.Decimal
                Return System.Data.OleDb.OleDbType.Decimal
                '/********************************************************/
                'UNSIGNEDINT
                '/********************************************************/
            Case System.Data.OleDb.OleDbType.UnsignedInt
                Return System.Data.OleDb.OleDbType.UnsignedInt
                '/********************************************************/
                'UNSIGNEDSMALLINT
                '/********************************************************/
            Case System.Data.OleDb.OleDbType.UnsignedSmallInt
                Return System.Data.OleDb.OleDbType.UnsignedSmallInt
                '/********************************************************/
                'UNSIGNEDTINYINT
                '/********************************************************/
            Case System.Data.OleDb.OleDbType.UnsignedTinyInt
                Return System.Data.OleDb.OleDbType.UnsignedTinyInt
                '/********************************************************/
                'VARCHAR
                '/********************************************************/
            Case System.Data.OleDb.OleDbType.VarChar
                Return System.Data.OleDb.OleDbType.VarChar
                '/********************************************************/
                'VARNUMERIC
                '/********************************************************/
            Case System.Data.OleDb.OleDbType.VarNumeric
                Return System.Data.OleDb.OleDbType.VarChar
                '/********************************************************/
                'VARWCHAR
                '/********************************************************/
            Case System.Data.OleDb.OleDbType.VarWChar
                Return System.Data.OleDb.OleDbType.VarWChar
                '/********************************************************/
                'WCHAR
                '/********************************************************/
            Case System.Data.OleDb.OleDbType.WChar
                Return System.Data.OleDb.OleDbType.WChar
            Case Else
                Return System.Data.OleDb.OleDbType.VarChar
        End Select

    End Function

    ''' <summary>
    ''' Opens an ADO connection and asks for the Procedure Parameters schema restricted to the given
    ''' procedure name. It writes one Parameter element per row, holding the parameter name, the
    ''' OleDbType name from GetDataType and a direction. The XML is returned as a string without its
    ''' byte-order mark.
    ''' </summary>
    Public Shared Function GetODBCProcedureParameters(ByVal connectionString As String, ByVal procedureName As Object) As String
        Dim procedureParameters As String
        Dim strm As New MemoryStream(1024)
        ' With UTF8 encoding the writer puts a three-byte byte-order mark at the start of the
        ' stream, and the decode step at the end skips it.
        Dim writer As New Xml.XmlTextWriter(strm, System.Text.Encoding.UTF8)

        writer.Formatting = Xml.Formatting.Indented

        Dim decoder As System.Text.Decoder
        Dim Buffer() As Byte
        Dim len As Integer
        Dim chars() As Char
        Dim procXML As String

        Dim oleCon As New ADODB.Connection
        Dim procSpec As New ADODB.Recordset

        Try

            writer.WriteStartDocument()
            writer.WriteStartElement("Procedure")
            writer.WriteAttributeString("Name", procedureName.ToString)
            writer.WriteStartElement("Parameters")

            oleCon.Open(connectionString)
            ' The restriction slots are catalog, schema, procedure name and parameter name; only
            ' the procedure name is set, so every parameter of that procedure comes back.
            procSpec = oleCon.OpenSchema(ADODB.SchemaEnum.adSchemaProcedureParameters, New Object() {Nothing, Nothing, procedureName, Nothing})

            ' An empty rowset leaves an empty Parameters element, which still gives a complete
            ' document.
            Do While procSpec.EOF = False
                writer.WriteStartElement("Parameter")

                Dim paramName As String = CStr(procSpec.Fields.Item("PARAMETER_NAME").Value)
                writer.WriteElementString("Name", paramName)

                Dim paramType As System.Data.OleDb.OleDbType = GetDataType(CType(procSpec.Fields.Item("DATA_TYPE").Value, Integer))
                ' The "G" format writes the enum member name, so a type mapped to VarWChar is
                ' stored as the text "VarWChar" rather than as a number.
                Dim paramDbType As String = paramType.ToString("G")
                writer.WriteElementString("ParameterDBType", paramDbType)

                ' A PARAMETER_TYPE that matches none of the four cases writes no
                ' ParameterDirection element for that parameter.
                Select Case CType(procSpec.Fields.Item("PARAMETER_TYPE").Value, Integer)

                    Case ADODB.ParameterDirectionEnum.adParamReturnValue
                        ' ADO returns the return type as an input parameter, just as ODBC
                        writer.WriteElementString("ParameterDirection", "Return")

                    ' The schema rowset gives OLE DB's codes, where 2 is input-output and 3 output,
                    ' the other way round from ADO's adParamOutput and adParamInputOutput.
                    Case 2
                        writer.WriteElementString("ParameterDirection", "InputOutput")

                    Case 3
                        writer.WriteElementString("ParameterDirection", "Output")

                    Case ADODB.ParameterDirectionEnum.adParamInput
                        writer.WriteElementString("ParameterDirection", "Input")

                End Select

                writer.WriteEndElement()

                procSpec.MoveNext()
            Loop

            writer.WriteEndElement()
            writer.WriteEndElement()
            writer.WriteEndDocument()

            writer.Flush()
            ' GetBuffer returns the stream's whole underlying array, which can be longer than the
            ' data written, so the decode uses strm.Length rather than Buffer.Length. For 500
            ' bytes written into the 1024-byte buffer, GetChars reads 497 bytes starting at index
            ' 3, skipping the mark.
            Buffer = strm.GetBuffer()
            decoder = System.Text.Encoding.UTF8.GetDecoder
            ' ReDim with an upper bound of Buffer.Length allocates one element more than the
            ' buffer has bytes. UTF-8 never decodes to more characters than bytes, so the array is
            ' always large enough.
            ReDim chars(Buffer.Length)
            len = decoder.GetChars(Buffer, 3, CInt(strm.Length) - 3, chars, 0)
            procXML = New String(chars, 0, len)

            writer.Close()
            strm.Close()

            procedureParameters = procXML
            Return procedureParameters

        Catch ex As Exception
            Throw
        Finally
            If Not writer Is Nothing Then
                writer = Nothing
            End If

            If Not procSpec Is Nothing Then
                procSpec = Nothing
            End If

            If Not oleCon Is Nothing Then
                ' Close is guarded by State because ADO raises an error when Close is called on a
                ' connection that is already closed.
                If oleCon.State <> ADODB.ObjectStateEnum.adStateClosed Then oleCon.Close()
                oleCon = Nothing
            End If

            If Not decoder Is Nothing Then
                decoder = Nothing
            End If

            If Not strm Is Nothing Then
                strm = Nothing
            End If

            If Not chars Is Nothing Then
                chars = Nothing
            End If

            If Not Buffer Is Nothing Then
                Buffer = Nothing
            End If

            If Not procXML Is Nothing Then
                procXML = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' Produces the same XML shape as GetODBCProcedureParameters but reads the parameters of a
    ''' saved Access query through DAO. The OleDbConnection is never opened; it only parses the Data
    ''' Source out of the connection string. GetFullPath then turns that value into an absolute path
    ''' against the current directory.
    ''' </summary>
    Public Shared Function GetAccessProcedureParameters(ByVal connectionString As String, ByVal procedureName As String) As String
        Dim procedureParameters As String
        Dim strm As New MemoryStream(1024)
        Dim writer As New Xml.XmlTextWriter(strm, System.Text.Encoding.UTF8)

        writer.Formatting = Xml.Formatting.Indented

        Dim engine As DAO.DBEngineClass
        Dim accessDb As DAO.Database = Nothing
        Dim accessOleDb As OleDbConnection
        Dim queryDef As DAO.QueryDef

        Dim dbPath As String
        Dim decoder As System.Text.Decoder
        Dim Buffer() As Byte
        Dim len As Integer
        Dim chars() As Char
        Dim procXML As String

        ' connects to the Access database
        engine = New DAO.DBEngineClass
        accessOleDb = New OleDbConnection(connectionString)

        Try

            dbPath = IO.Path.GetFullPath(accessOleDb.DataSource)
            accessDb = engine.Workspaces(0).OpenDatabase(dbPath, Nothing, Nothing, Nothing)

            ' queries for the query for the selected query name
            ' then queries for parameters for the selected query
            queryDef = accessDb.QueryDefs(procedureName)

            writer.WriteStartDocument()
            writer.WriteStartElement("Procedure")
            writer.WriteAttributeString("Name", procedureName.ToString)
            writer.WriteStartElement("Parameters")

            ' Loops over the query's declared parameters; a query with none leaves an empty
            ' Parameters element.
            For Each queryParameter As DAO.Parameter In queryDef.Parameters
                writer.WriteStartElement("Parameter")

                Dim paramName As String = queryParameter.Name
                writer.WriteElementString("Name", paramName)

                ' GetDaoDataType converts the DAO type code, and "G" formatting stores the
                ' OleDbType name, so dbText is written as "VarWChar".
                Dim paramType As System.Data.OleDb.OleDbType = GetDaoDataType(queryParameter.Type)
                Dim paramDbType As String = paramType.ToString("G")
                writer.WriteElementString("ParameterDBType", paramDbType)

                ' Codes 1 to 4 are written as the ParameterDirection enum names Input, Output,
                ' InputOutput and ReturnValue; any other code writes no direction element. The
                ' ODBC path writes "Return" for a return value, so the two outputs differ in that
                ' one case.
                Select Case queryParameter.Direction

                    Case 4
                        writer.WriteElementString("ParameterDirection", System.Data.ParameterDirection.ReturnValue.ToString("G"))

                    Case 3
                        writer.WriteElementString("ParameterDirection", System.Data.ParameterDirection.InputOutput.ToString("G"))

                    Case 2
                        writer.WriteElementString("ParameterDirection", System.Data.ParameterDirection.Output.ToString("G"))

                    Case 1
                        writer.WriteElementString("ParameterDirection", System.Data.ParameterDirection.Input.ToString("G"))

                End Select

                writer.WriteEndElement()
            Next

            writer.WriteEndElement()
            writer.WriteEndElement()
            writer.WriteEndDocument()

            writer.Flush()
            ' Uses the same decode as the ODBC path: it skips the three-byte mark and reads only
            ' strm.Length bytes of the buffer.
            Buffer = strm.GetBuffer()
            decoder = System.Text.Encoding.UTF8.GetDecoder
            ReDim chars(Buffer.Length)
            len = decoder.GetChars(Buffer, 3, CInt(strm.Length) - 3, chars, 0)
            procXML = New String(chars, 0, len)

            writer.Close()
            strm.Close()

            procedureParameters = procXML
            Return procedureParameters
        Catch ex As Exception
            Throw
        Finally
            If Not writer Is Nothing Then
                writer = Nothing
            End If

            If Not queryDef Is Nothing Then
                queryDef = Nothing
            End If

            If Not accessOleDb Is Nothing Then
                accessOleDb = Nothing
            End If

            ' The database is closed here on success and on error; accessDb starts as Nothing, so
            ' a failure before OpenDatabase skips this step.
            If Not accessDb Is Nothing Then
                accessDb.Close()
                accessDb = Nothing
            End If

            If Not dbPath Is Nothing Then
                dbPath = Nothing
            End If

            If Not procXML Is Nothing Then
                procXML = Nothing
            End If

            If Not strm Is Nothing Then
                strm = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Maps DAO field type codes to OleDbType. Double and Float both become Double. Text types map
    ''' to the wide-character OleDb types: Text to VarWChar, Char to WChar and Memo to LongVarWChar.
    ''' Unlisted codes fall back to VarChar.
    ''' </summary>
    Private Shared Function GetDaoDataType(ByVal daoType As Integer) As System.Data.OleDb.OleDbType
        Select Case daoType
            Case DAO.DataTypeEnum.dbBoolean
                Return System.Data.OleDb.OleDbType.Boolean
            Case DAO.DataTypeEnum.dbByte
                Return System.Data.OleDb.OleDbType.UnsignedTinyInt
            Case DAO.DataTypeEnum.dbInteger
                Return System.Data.OleDb.OleDbType.SmallInt
            Case DAO.DataTypeEnum.dbLong
                Return System.Data.OleDb.OleDbType.Integer
            Case DAO.DataTypeEnum.dbBigInt
                Return System.Data.OleDb.OleDbType.BigInt
            Case DAO.DataTypeEnum.dbCurrency
                Return System.Data.OleDb.OleDbType.Currency
            Case DAO.DataTypeEnum.dbSingle
                Return System.Data.OleDb.OleDbType.Single
            Case DAO.DataTypeEnum.dbDouble, DAO.DataTypeEnum.dbFloat
                Return System.Data.OleDb.OleDbType.Double
            Case DAO.DataTypeEnum.dbDecimal
                Return System.Data.OleDb.OleDbType.Decimal
            Case DAO.DataTypeEnum.dbNumeric
                Return System.Data.OleDb.OleDbType.Numeric
            Case DAO.DataTypeEnum.dbDate
                Return System.Data.OleDb.OleDbType.DBDate
            Case DAO.DataTypeEnum.dbTime
                Return System.Data.OleDb.OleDbType.DBTime
            Case DAO.DataTypeEnum.dbTimeStamp
                Return System.Data.OleDb.OleDbType.DBTimeStamp
            Case DAO.DataTypeEnum.dbText
                Return System.Data.OleDb.OleDbType.VarWChar
            Case DAO.DataTypeEnum.dbChar
                Return System.Data.OleDb.OleDbType.WChar
            Case DAO.DataTypeEnum.dbMemo
                Return System.Data.OleDb.OleDbType.LongVarWChar
            Case DAO.DataTypeEnum.dbBinary
                Return System.Data.OleDb.OleDbType.Binary
            Case DAO.DataTypeEnum.dbVarBinary
                Return System.Data.OleDb.OleDbType.VarBinary
            Case DAO.DataTypeEnum.dbLongBinary
                Return System.Data.OleDb.OleDbType.LongVarBinary
            Case DAO.DataTypeEnum.dbGUID
                Return System.Data.OleDb.OleDbType.Guid
            Case Else
                Return System.Data.OleDb.OleDbType.VarChar
        End Select
    End Function
End Class

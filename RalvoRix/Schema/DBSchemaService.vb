' Reads database catalog metadata through OLE DB and returns it as indented XML text: tables,
' views and procedures for a whole database, and columns, keys, indexes and constraints for one
' table, or columns and parameters for one procedure. Each public method opens its own connection
' from the string it is given, pulls one schema rowset, filters the rows in code, writes elements
' under a Database root named after the data source, and then decodes the UTF-8 bytes back into a
' string. Errors are not thrown to the caller; each one is wrapped by the common helpers, appended
' to the caller's exception collection, and the method returns Nothing. GetTablePrimaryKeys calls
' GetColumnType once per key column, and each of those calls opens a further connection. The
' private helpers that take a connection object run SQL against catalog views through a data
' adapter instead of schema rowsets, and they close the connection they were given.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Xml
Imports System.Text
Imports System.IO
Imports xo = RalvoRix.Exception
Imports ce = RalvoRix.Common.CommonService
Imports RalvoRix.Common

Namespace Schema

    ''' <summary>
    ''' Derives from MarshalByRefObject, so a remote caller in another application domain works with
    ''' a proxy to one instance rather than with a copy. The class has no fields: every method
    ''' builds its own stream, writer and connection, so calls share no state and can be made in any
    ''' order.
    ''' </summary>
    Public Class DBSchemaService
        Inherits MarshalByRefObject

        ''' <summary>
        ''' Nothing to initialize, because all working state is created and released inside each
        ''' method.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Lists every object whose TABLE_TYPE is exactly "TABLE" as a Table element carrying Name
        ''' and, when present, Owner, all wrapped in Database/Tables. Returns the XML string, or
        ''' Nothing after adding the wrapped exception to exceptions. The exceptions collection must
        ''' not be Nothing, because it is used inside both Catch blocks.
        ''' </summary>
        Public Function GetTables(ByVal connectionString As String, ByVal exceptions As xo.ExceptionCollection) As String

            Dim data() As Byte
            ' 1024 is only the starting capacity, and the stream grows as the writer adds bytes.
            ' Because of that, the array returned later by GetBuffer can be longer than the bytes
            ' actually written, which is why the decode step counts by Length.
            Dim myByteStream As New MemoryStream(1024)
            ' Writing through Encoding.UTF8 puts the three-byte UTF-8 preamble at the front of the
            ' stream. The decode step below skips exactly those three bytes so the returned string
            ' does not start with a byte order mark.
            Dim xmlwriter As New XmlTextWriter(myByteStream, Encoding.UTF8)
            xmlwriter.Formatting = Formatting.Indented
            Dim tables As DataTable = Nothing
            Dim newdata As String
            ' The connection is built before the Try block, so an exception raised while it is
            ' constructed from the connection string reaches the caller directly instead of being
            ' added to exceptions. GetTablePrimaryKeys is the one method that sets the string
            ' inside its Try block.
            Dim connection As New OleDbConnection(connectionString)

            Try
                '************ Get table names and write out to xml stream ************
                connection.Open()

                ' The provider name decides which connection property labels the Database root.
                ' The order of the checks matters: a provider whose name contains both words is
                ' handled by the first branch.
                Dim name As String = connection.Provider

                Dim result As String
                ' The match ignores case because the name is upper-cased first. For a file-based
                ' data source such as "C:\data\shop.mdb", Path.GetFileName leaves "shop.mdb", so
                ' the folder part never appears in the output.
                If name.ToUpper.IndexOf("JET") > -1 Then
                    result = Path.GetFileName(connection.DataSource)
                ElseIf name.ToUpper.IndexOf("SQLOLEDB") > -1 Then
                    ' With a provider containing "SQLOLEDB", DataSource is the server, so the
                    ' database name is taken from Database instead.
                    result = connection.Database
                Else
                    result = connection.DataSource
                End If

                ' The resulting shape is Database(Name)/Tables/Table with child Name and Owner
                ' elements. The elements are opened here and closed in reverse order after the
                ' loop.
                xmlwriter.WriteStartDocument()
                xmlwriter.WriteStartElement("Database")
                xmlwriter.WriteAttributeString("Name", result)
                xmlwriter.WriteStartElement("Tables")

                ' Passing Nothing as the restriction array asks the provider for every row of the
                ' Tables rowset, which also includes views and other object kinds. The loop below
                ' keeps only real tables.
                tables = connection.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, Nothing)

                Dim row As DataRow

                For Each row In tables.Rows

                    ' The comparison is an exact string match, so "VIEW", "SYSTEM TABLE" or any
                    ' other type value is skipped entirely. If TABLE_TYPE held DBNull, the cast
                    ' would throw and the general Catch would turn the whole call into Nothing.
                    If CType(row("TABLE_TYPE"), String) = "TABLE" Then
                        xmlwriter.WriteStartElement("Table")
                        ' The Table element is already open at this point, so a row with a null
                        ' name still produces an empty Table element that has no Name child.
                        If Not row("TABLE_NAME") Is DBNull.Value Then
                            Dim tableName As String = CType(row("TABLE_NAME"), String)
                            xmlwriter.WriteElementString("Name", tableName)
                        End If

                        'Add Table Owner
                        If Not row(1) Is DBNull.Value Then
                            ' The owner is read by ordinal position 1 rather than by column name,
                            ' so its meaning depends on the column order of the provider's rowset.
                            ' A null value just omits the Owner element.
                            Dim tableOwner As String = CType(row(1), String)
                            xmlwriter.WriteElementString("Owner", tableOwner)
                        End If

                        xmlwriter.WriteEndElement()
                    End If

                Next row

                ' This closes Tables; WriteEndDocument then closes any elements still open, here
                ' Database, so the document ends up well formed.
                xmlwriter.WriteEndElement()
                xmlwriter.WriteEndDocument()
                ' Flush must come before GetBuffer, or bytes still held inside the writer would be
                ' missing from the array read below.
                xmlwriter.Flush()

                ' GetBuffer returns the stream's whole internal array, unused tail included. Only
                ' the first myByteStream.Length bytes are real output.
                data = myByteStream.GetBuffer()
                Dim decoder As System.Text.Decoder = System.Text.Encoding.UTF8.GetDecoder()
                ' Sizing the char array to the full buffer length is always enough, because UTF-8
                ' never decodes to more characters than it has bytes.
                Dim chars(data.Length - 1) As Char
                ' Starts at offset 3 to skip the preamble and decodes Length minus 3 bytes. For
                ' example, with a buffer of 1024 bytes and a Length of 500, bytes 3 to 499 are
                ' decoded, which is 497 bytes, and charCount says how many characters they
                ' produced.
                Dim charCount As Integer = decoder.GetChars(data, 3, CInt(myByteStream.Length) - 3, chars, 0)
                newdata = New String(chars, 0, charCount)

                ' The writer and stream are closed only after the text has been copied out,
                ' because closing the stream first would leave nothing to read.
                xmlwriter.Close()
                myByteStream.Close()

                ' The returned value is evaluated before the Finally block runs, so setting
                ' newdata to Nothing there does not change what the caller receives.
                Return newdata

            Catch ex As OleDbException
                ' OleDbException derives from System.Exception, so this Catch has to come before
                ' the general one or it could never be reached. The string passed in names the
                ' source method inside the wrapped exception.
                Dim exc As xo.DBExceptionService = ce.BuildOledbException(ex, "DBSchemaService:GetTables")
                exceptions.Add(exc)
                exc = Nothing

                ' Nothing, rather than an empty document, is what tells the caller to look in
                ' exceptions.
                Return Nothing
            Catch ex As System.Exception
                ' This Catch handles everything else, such as an invalid cast on an unexpected
                ' column value or a failure while writing the XML.
                Dim exc As xo.ExceptionService = ce.BuildException(ex, "DBSchemaService:GetTables")
                exceptions.Add(exc)
                exc = Nothing

                Return Nothing
            Finally
                xmlwriter = Nothing
                tables = Nothing
                newdata = Nothing
                myByteStream = Nothing
                ' The connection is closed only if it actually reached the Open state, so a failed
                ' Open does not cause a second error here.
                If connection.State = ConnectionState.Open Then
                    connection.Close()
                End If
                connection = Nothing
            End Try

        End Function 'GetTables

        ''' <summary>
        ''' Works like GetTables but keeps only rows whose TABLE_TYPE is exactly "VIEW", and writes
        ''' them as View elements under Database/Views. Returns Nothing on failure, with the wrapped
        ''' exception added to exceptions.
        ''' </summary>
        Public Function GetViews(ByVal connectionString As String, ByVal exceptions As xo.ExceptionCollection) As String
            Dim data() As Byte
            Dim myByteStream As New MemoryStream(1024)
            Dim xmlwriter As New XmlTextWriter(myByteStream, Encoding.UTF8)
            xmlwriter.Formatting = Formatting.Indented
            Dim views As DataTable = Nothing
            Dim newdata As String
            ' As in GetTables, the connection is created outside the Try, so errors while building
            ' it from the string are not collected.
            Dim connection As New OleDbConnection(connectionString)

            Try
                '************ Get view names and write out to xml stream ************
                connection.Open()

                Dim name As String = connection.Provider

                Dim result As String
                If name.ToUpper.IndexOf("JET") > -1 Then
                    result = Path.GetFileName(connection.DataSource)
                ElseIf name.ToUpper.IndexOf("SQLOLEDB") > -1 Then
                    result = connection.Database
                Else
                    result = connection.DataSource
                End If

                xmlwriter.WriteStartDocument()
                xmlwriter.WriteStartElement("Database")
                xmlwriter.WriteAttributeString("Name", result)
                xmlwriter.WriteStartElement("Views")

                ' Views come from the same Tables rowset as tables, with no restrictions; they are
                ' told apart only by the TABLE_TYPE check in the loop.
                views = connection.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, Nothing)

                Dim row As DataRow

                For Each row In views.Rows

                    ' An exact, case-sensitive match on "VIEW": rows of any other type are dropped
                    ' without producing an element.
                    If CType(row("TABLE_TYPE"), String) = "VIEW" Then
                        xmlwriter.WriteStartElement("View")
                        If Not row("TABLE_NAME") Is DBNull.Value Then
                            Dim viewName As String = CType(row("TABLE_NAME"), String)
                            xmlwriter.WriteElementString("Name", viewName)
                        End If

                        'Add View Owner
                        If Not row(1) Is DBNull.Value Then
                            ' Owner comes from ordinal 1 of the rowset, the same position
                            ' GetTables reads.
                            Dim tableOwner As String = CType(row(1), String)
                            xmlwriter.WriteElementString("Owner", tableOwner)
                        End If

                        xmlwriter.WriteEndElement()
                    End If

                Next row

                ' These two calls close Views and then Database explicitly; WriteEndDocument would
                ' close them anyway, so the output is the same as in GetTables.
                xmlwriter.WriteEndElement()
                xmlwriter.WriteEndElement()
                xmlwriter.WriteEndDocument()
                xmlwriter.Flush()

                data = myByteStream.GetBuffer()
                Dim decoder As System.Text.Decoder = System.Text.Encoding.UTF8.GetDecoder()
                Dim chars(data.Length - 1) As Char
                ' Same decode as in GetTables: skip the three preamble bytes and decode only the
                ' Length minus 3 bytes actually written.
                Dim charCount As Integer = decoder.GetChars(data, 3, CInt(myByteStream.Length) - 3, chars, 0)
                newdata = New String(chars, 0, charCount)

                xmlwriter.Close()
                myByteStream.Close()

                Return newdata

            Catch ex As OleDbException
                ' Failures are reported under this method's own label so that callers can tell
                ' which lookup failed.
                Dim exc As xo.DBExceptionService = ce.BuildOledbException(ex, "DBSchemaService:GetViews")
                exceptions.Add(exc)
                exc = Nothing

                Return Nothing
            Catch ex As System.Exception
                Dim exc As xo.ExceptionService = ce.BuildException(ex, "DBSchemaService:GetViews")
                exceptions.Add(exc)
                exc = Nothing

                Return Nothing
            Finally
                xmlwriter = Nothing
                views = Nothing
                newdata = Nothing
                myByteStream = Nothing
                If connection.State = ConnectionState.Open Then
                    connection.Close()
                End If
                connection = Nothing
            End Try

        End Function 'GetViews

        ''' <summary>
        ''' Lists procedures and functions from the Procedures rowset as Procedure elements under
        ''' Database/Procedures, leaving out names that contain either excluded marker. Returns the
        ''' XML, or Nothing with the wrapped exception added to exceptions.
        ''' </summary>
        Public Function GetProcedures(ByVal connectionString As String, ByVal exceptions As xo.ExceptionCollection) As String

            Dim data() As Byte
            Dim myByteStream As New MemoryStream(1024)
            Dim xmlwriter As New XmlTextWriter(myByteStream, Encoding.UTF8)
            xmlwriter.Formatting = Formatting.Indented
            Dim procedures As DataTable = Nothing
            Dim newdata As String
            Dim connection As New OleDbConnection(connectionString)

            Try
                '************ Get procedure names and write out to xml stream ************
                connection.Open()

                Dim name As String = connection.Provider
                Dim result As String
                If name.ToUpper.IndexOf("JET") > -1 Then
                    result = Path.GetFileName(connection.DataSource)
                ElseIf name.ToUpper.IndexOf("SQLOLEDB") > -1 Then
                    result = connection.Database
                Else
                    result = connection.DataSource
                End If

                xmlwriter.WriteStartDocument()
                xmlwriter.WriteStartElement("Database")
                xmlwriter.WriteAttributeString("Name", result)
                xmlwriter.WriteStartElement("Procedures")

                ' No restrictions are passed, so every procedure the provider reports is returned
                ' and all filtering happens in the loop.
                procedures = connection.GetOleDbSchemaTable(OleDbSchemaGuid.Procedures, Nothing)

                Dim row As DataRow

                For Each row In procedures.Rows

                    'Function (3) or Procedure (2)
                    If Int16.Parse(row("PROCEDURE_TYPE").ToString()) = 3 OrElse Int16.Parse(row("PROCEDURE_TYPE").ToString()) = 2 Then
                        ' Unlike in GetTables, the element is opened only after the name checks
                        ' pass, so a row with a null name produces nothing at all rather than an
                        ' empty element.
                        If Not row("PROCEDURE_NAME") Is DBNull.Value Then
                            Dim procedureName As String = CType(row("PROCEDURE_NAME"), String)
                            ' IndexOf matches anywhere in the name, not only at the start. So
                            ' "usp_dt_load" is excluded as well as "dt_verify", and a name with
                            ' "~sq" in any position is dropped too.
                            If procedureName.IndexOf("dt_") = -1 AndAlso procedureName.IndexOf("~sq") = -1 Then
                                xmlwriter.WriteStartElement("Procedure")
                                xmlwriter.WriteElementString("Name", procedureName)

                                'Add Procedure Owner
                                If Not row(1) Is DBNull.Value Then
                                    ' The owner comes from ordinal position 1 of the Procedures
                                    ' rowset and is omitted when null.
                                    Dim procedureOwner As String = CType(row(1), String)
                                    xmlwriter.WriteElementString("Owner", procedureOwner)
                                End If

                                xmlwriter.WriteEndElement()
                            End If
                        End If
                    End If
                Next row

                ' Closes Procedures and then Database; WriteEndDocument finishes the document.
                xmlwriter.WriteEndElement()
                xmlwriter.WriteEndElement()
                xmlwriter.WriteEndDocument()
                xmlwriter.Flush()

                data = myByteStream.GetBuffer()
                Dim decoder As System.Text.Decoder = System.Text.Encoding.UTF8.GetDecoder()
                Dim chars(data.Length - 1) As Char
                ' The same decode step as the other methods: offset 3 past the preamble, and a
                ' count taken from the stream Length rather than from the buffer size.
                Dim charCount As Integer = decoder.GetChars(data, 3, CInt(myByteStream.Length) - 3, chars, 0)
                newdata = New String(chars, 0, charCount)

                xmlwriter.Close()
                myByteStream.Close()

                Return newdata

            Catch ex As OleDbException
                Dim exc As xo.DBExceptionService = ce.BuildOledbException(ex, "DBSchemaService:GetProcedures")
                exceptions.Add(exc)
                exc = Nothing

                Return Nothing
            Catch ex As System.Exception
                Dim exc As xo.ExceptionService = ce.BuildException(ex, "DBSchemaService:GetProcedures")
                exceptions.Add(exc)
                exc = Nothing

                Return Nothing
            Finally
                xmlwriter = Nothing
                procedures = Nothing
                newdata = Nothing
                myByteStream = Nothing
                If connection.State = ConnectionState.Open Then
                    connection.Close()
                End If
                connection = Nothing
            End Try

        End Function 'GetProcedures

        ''' <summary>
        ''' Returns one Column element for each row of the Columns rowset restricted to tableName,
        ''' giving the column name and a DbType name. The output is nested as
        ''' Database/Table(Name)/Columns. Returns Nothing on failure.
        ''' </summary>
        Public Function GetTableColumns(ByVal connectionString As String, ByVal tableName As String, ByVal exceptions As xo.ExceptionCollection) As String

            Dim data() As Byte
            Dim myByteStream As New MemoryStream(1024)
            Dim xmlwriter As New XmlTextWriter(myByteStream, Encoding.UTF8)
            xmlwriter.Formatting = Formatting.Indented
            Dim columns As DataTable = Nothing
            Dim newdata As String
            Dim connection As New OleDbConnection(connectionString)

            Try
                '************ Get parent element of specified tableName ************
                connection.Open()

                Dim name As String = connection.Provider
                Dim result As String
                If name.ToUpper.IndexOf("JET") > -1 Then
                    result = Path.GetFileName(connection.DataSource)
                ElseIf name.ToUpper.IndexOf("SQLOLEDB") > -1 Then
                    result = connection.Database
                Else
                    result = connection.DataSource
                End If

                xmlwriter.WriteStartDocument()
                xmlwriter.WriteStartElement("Database")
                xmlwriter.WriteAttributeString("Name", result)
                ' The table name is written as an attribute exactly as the caller passed it,
                ' before any lookup, so it appears even when no columns match.
                xmlwriter.WriteStartElement("Table")
                xmlwriter.WriteAttributeString("Name", tableName)
                xmlwriter.WriteStartElement("Columns")

                ' The four-slot array gives one restriction per position, and Nothing leaves a
                ' position unrestricted. Here only the third slot, the table name, narrows the
                ' rows, so tables with that name in any catalog or schema can all contribute
                ' columns.
                columns = connection.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New [Object]() {Nothing, Nothing, tableName, Nothing})

                Dim row As DataRow

                ' Every returned row becomes a Column element, without any further filtering in
                ' code.
                For Each row In columns.Rows
                    xmlwriter.WriteStartElement("Column")

                    If Not row("COLUMN_NAME") Is DBNull.Value Then
                        Dim columnName As String = CType(row("COLUMN_NAME"), String)
                        xmlwriter.WriteElementString("Name", columnName)
                    End If

                    If Not row("DATA_TYPE") Is DBNull.Value Then
                        ' DATA_TYPE is turned into text and then parsed, so any numeric type the
                        ' provider boxes is accepted. The conversion goes through the common
                        ' helper's GetDataType, not through the Shared GetDataType defined at the
                        ' end of this class.
                        Dim columnDbType As DbType = ce.GetDataType(Int32.Parse(row("DATA_TYPE").ToString()))
                        ' The "G" format writes the enum member's name, so DbType.Int32 is written
                        ' as "Int32" rather than as its numeric value.
                        Dim dataType As String = columnDbType.ToString("G")
                        xmlwriter.WriteElementString("Type", dataType)
                    End If

                    xmlwriter.WriteEndElement()

                Next row

                ' Three closes are needed here, for Columns, Table and Database, because the
                ' nesting is one level deeper than in the database-wide lists.
                xmlwriter.WriteEndElement()
                xmlwriter.WriteEndElement()
                xmlwriter.WriteEndElement()
                xmlwriter.WriteEndDocument()
                xmlwriter.Flush()

                data = myByteStream.GetBuffer()
                Dim decoder As System.Text.Decoder = System.Text.Encoding.UTF8.GetDecoder()
                Dim chars(data.Length - 1) As Char
                ' Same decode step: the preamble is skipped and only the bytes actually written
                ' are decoded.
                Dim charCount As Integer = decoder.GetChars(data, 3, CInt(myByteStream.Length) - 3, chars, 0)
                newdata = New String(chars, 0, charCount)

                xmlwriter.Close()
                myByteStream.Close()

                Return newdata

            Catch ex As OleDbException
                Dim exc As xo.DBExceptionService = ce.BuildOledbException(ex, "DBSchemaService:GetTableColumns")
                exceptions.Add(exc)
                exc = Nothing

                Return Nothing
            Catch ex As System.Exception
                Dim exc As xo.ExceptionService = ce.BuildException(ex, "DBSchemaService:GetTableColumns")
                exceptions.Add(exc)
                exc = Nothing

                Return Nothing
            Finally
                xmlwriter = Nothing
                columns = Nothing
                newdata = Nothing
                myByteStream = Nothing
                If connection.State = ConnectionState.Open Then
                    connection.Close()
                End If
                connection = Nothing
            End Try

        End Function 'GetTableColumns

        ''' <summary>
        ''' Lists the foreign-key columns whose FK_TABLE_NAME equals tableName, each with its
        ''' referenced table, under Database/Table(Name)/ForeignKeys. Returns Nothing on failure,
        ''' with the wrapped exception added to exceptions.
        ''' </summary>
        Public Function GetTableForeignKeys(ByVal connectionString As String, ByVal tableName As String, ByVal exceptions As xo.ExceptionCollection) As String

            Dim data() As Byte
            Dim myByteStream As New MemoryStream(1024)
            Dim xmlwriter As New XmlTextWriter(myByteStream, Encoding.UTF8)
            xmlwriter.Formatting = Formatting.Indented
            Dim keys As DataTable = Nothing
            Dim newdata As String
            Dim connection As New OleDbConnection(connectionString)

            Try
                '************ Get parent element of specified tableName ************
                connection.Open()

                Dim name As String = connection.Provider
                Dim result As String
                If name.ToUpper.IndexOf("JET") > -1 Then
                    result = Path.GetFileName(connection.DataSource)
                ElseIf name.ToUpper.IndexOf("SQLOLEDB") > -1 Then
                    result = connection.Database
                Else
                    result = connection.DataSource
                End If

                xmlwriter.WriteStartDocument()
                xmlwriter.WriteStartElement("Database")
                xmlwriter.WriteAttributeString("Name", result)
                xmlwriter.WriteStartElement("Table")
                xmlwriter.WriteAttributeString("Name", tableName)
                xmlwriter.WriteStartElement("ForeignKeys")

                ' No restrictions are passed, so the provider returns every foreign key in the
                ' database and the loop keeps only those belonging to tableName. The cost
                ' therefore grows with the size of the whole schema, not with the size of this
                ' table.
                keys = connection.GetOleDbSchemaTable(OleDbSchemaGuid.Foreign_Keys, Nothing)

                Dim row As DataRow

                For Each row In keys.Rows

                    If Not row("FK_TABLE_NAME") Is DBNull.Value Then
                        ' The match uses VB string equality against the name exactly as given, so
                        ' a name written differently from how the provider reports it finds
                        ' nothing and yields an empty ForeignKeys element.
                        If tableName = CType(row("FK_TABLE_NAME"), String) Then
                            ' The provider returns one row per key column, so a key spanning two
                            ' columns produces two Column elements.
                            xmlwriter.WriteStartElement("Column")

                            Dim columnName As String = CType(row("FK_COLUMN_NAME"), String)
                            xmlwriter.WriteElementString("Name", columnName)

                            'Add Primary Table
                            If Not row(2) Is DBNull.Value Then
                                ' The referenced table is read from ordinal position 2 and written
                                ' as PrimaryTable; it is left out when null.
                                Dim primaryTable As String = CType(row(2), String)
                                xmlwriter.WriteElementString("PrimaryTable", primaryTable)
                            End If

                            xmlwriter.WriteEndElement()
                        End If
                    End If

                Next row

                ' Closes ForeignKeys, Table and Database in that order.
                xmlwriter.WriteEndElement()
                xmlwriter.WriteEndElement()
                xmlwriter.WriteEndElement()
                xmlwriter.WriteEndDocument()
                xmlwriter.Flush()

                data = myByteStream.GetBuffer()
                Dim decoder As System.Text.Decoder = System.Text.Encoding.UTF8.GetDecoder()
                Dim chars(data.Length - 1) As Char
                Dim charCount As Integer = decoder.GetChars(data, 3, CInt(myByteStream.Length) - 3, chars, 0)
                newdata = New String(chars, 0, charCount)

                xmlwriter.Close()
                myByteStream.Close()

                Return newdata

            Catch ex As OleDbException
                Dim exc As xo.DBExceptionService = ce.BuildOledbException(ex, "DBSchemaService:GetTableForeignKeys")
                exceptions.Add(exc)
                exc = Nothing

                Return Nothing
            Catch ex As System.Exception
                Dim exc As xo.ExceptionService = ce.BuildException(ex, "DBSchemaService:GetTableForeignKeys")
                exceptions.Add(exc)
                exc = Nothing

                Return Nothing
            Finally
                xmlwriter = Nothing
                keys = Nothing
                newdata = Nothing
                myByteStream = Nothing
                If connection.State = ConnectionState.Open Then
                    connection.Close()
                End If
                connection = Nothing
            End Try

        End Function 'GetTableForeignKeys

        ''' <summary>
        ''' Lists the primary-key columns of tableName together with their DbType names, looked up
        ''' through GetColumnType, under Database/Table(Name)/PrimaryKeys. When the connection
        ''' string mentions MSDASQL it returns String.Empty without touching the database; on
        ''' failure it returns Nothing.
        ''' </summary>
        Public Function GetTablePrimaryKeys(ByVal connectionString As String, ByVal tableName As String, ByVal exceptions As xo.ExceptionCollection) As String

            Dim data() As Byte
            Dim myByteStream As New MemoryStream(1024)
            Dim xmlwriter As New XmlTextWriter(myByteStream, Encoding.UTF8)
            xmlwriter.Formatting = Formatting.Indented
            Dim keys As DataTable = Nothing
            Dim newdata As String
            ' The connection is created without a string and only given one inside the Try block.
            ' As a result, errors caused by the connection string are collected in exceptions,
            ' which is not the case in the other methods.
            Dim connection As New OleDbConnection()

            Try
                '************ Get parent element of specified tableName ***********
                If connectionString.ToUpper.IndexOf("MSDASQL") > -1 Then

                    ' The Finally block still runs, but because the connection was never opened it
                    ' is only dereferenced.
                    Return String.Empty

                Else

                    connection.ConnectionString = connectionString
                    connection.Open()

                    Dim name As String = connection.Provider

                    Dim result As String
                    If name.ToUpper.IndexOf("JET") > -1 Then
                        result = Path.GetFileName(connection.DataSource)
                    ElseIf name.ToUpper.IndexOf("SQLOLEDB") > -1 Then
                        result = connection.Database
                    Else
                        result = connection.DataSource
                    End If

                    xmlwriter.WriteStartDocument()
                    xmlwriter.WriteStartElement("Database")
                    xmlwriter.WriteAttributeString("Name", result)
                    xmlwriter.WriteStartElement("Table")
                    xmlwriter.WriteAttributeString("Name", tableName)
                    xmlwriter.WriteStartElement("PrimaryKeys")

                    ' As with foreign keys, the Primary_Keys rowset is read unrestricted and
                    ' filtered by table name in the loop.
                    keys = connection.GetOleDbSchemaTable(OleDbSchemaGuid.Primary_Keys, Nothing)

                    Dim row As DataRow

                    For Each row In keys.Rows

                        If Not row("TABLE_NAME") Is DBNull.Value Then
                            If tableName = CType(row("TABLE_NAME"), String) Then
                                xmlwriter.WriteStartElement("Column")

                                ' The provider returns one row per key column, so a composite key
                                ' yields one Column element per column.
                                Dim columnName As String = CType(row("COLUMN_NAME"), String)
                                xmlwriter.WriteElementString("Name", columnName)

                                ' Every key column starts a GetColumnType call, which opens and
                                ' closes a separate connection while this one stays open; a
                                ' three-column key costs three extra connections. Errors from
                                ' those calls are added to the same exceptions collection but do
                                ' not stop this method, so the result can be valid XML even though
                                ' exceptions is not empty.
                                Dim columnType As String = Me.GetColumnType(connectionString, tableName, columnName, exceptions)
                                ' Nothing comes back when the column was not found, its type was
                                ' null, or the lookup failed; in each of these cases the Type
                                ' element is simply left out.
                                If Not columnType Is Nothing Then
                                    xmlwriter.WriteElementString("Type", columnType)
                                End If

                                xmlwriter.WriteEndElement()
                            End If
                        End If

                    Next row

                    ' Closes PrimaryKeys, Table and Database.
                    xmlwriter.WriteEndElement()
                    xmlwriter.WriteEndElement()
                    xmlwriter.WriteEndElement()
                    xmlwriter.WriteEndDocument()
                    xmlwriter.Flush()

                    data = myByteStream.GetBuffer()
                    Dim decoder As System.Text.Decoder = System.Text.Encoding.UTF8.GetDecoder()
                    Dim chars(data.Length - 1) As Char
                    Dim charCount As Integer = decoder.GetChars(data, 3, CInt(myByteStream.Length) - 3, chars, 0)
                    newdata = New String(chars, 0, charCount)

                    xmlwriter.Close()
                    myByteStream.Close()

                    Return newdata

                End If

            Catch ex As OleDbException
                Dim exc As xo.DBExceptionService = ce.BuildOledbException(ex, "DBSchemaService:GetTablePrimaryKeys")
                exceptions.Add(exc)
                exc = Nothing

                Return Nothing
            Catch ex As System.Exception
                Dim exc As xo.ExceptionService = ce.BuildException(ex, "DBSchemaService:GetTablePrimaryKeys")
                exceptions.Add(exc)
                exc = Nothing

                Return Nothing
            Finally
                xmlwriter = Nothing
                keys = Nothing
                newdata = Nothing
                myByteStream = Nothing

                ' The connection is closed only if it was opened, which covers both the early
                ' MSDASQL return and a failed Open.
                If connection.State = ConnectionState.Open Then
                    connection.Close()
                End If
                connection = Nothing
            End Try

        End Function 'GetTablePrimaryKeys

        ''' <summary>
        ''' Writes one element for each index row returned for the restriction that carries
        ''' tableName. Each element gives the index name, the column and the unique flag, under
        ''' Database/Table(Name)/Indexes. Returns Nothing on failure.
        ''' </summary>
        Public Function GetTableIndexes(ByVal connectionString As String, ByVal tableName As String, ByVal exceptions As xo.ExceptionCollection) As String

            Dim data() As Byte
            Dim myByteStream As New MemoryStream(1024)
            Dim xmlwriter As New XmlTextWriter(myByteStream, Encoding.UTF8)
            xmlwriter.Formatting = Formatting.Indented
            Dim indexes As DataTable = Nothing
            Dim newdata As String
            Dim connection As New OleDbConnection(connectionString)

            Try
                '************ Get parent element of specified tableName ***********
                connection.Open()

                Dim name As String = connection.Provider

                Dim result As String
                If name.ToUpper.IndexOf("JET") > -1 Then
                    result = Path.GetFileName(connection.DataSource)
                ElseIf name.ToUpper.IndexOf("SQLOLEDB") > -1 Then
                    result = connection.Database
                Else
                    result = connection.DataSource
                End If

                xmlwriter.WriteStartDocument()
                xmlwriter.WriteStartElement("Database")
                xmlwriter.WriteAttributeString("Name", result)
                xmlwriter.WriteStartElement("Table")
                xmlwriter.WriteAttributeString("Name", tableName)
                xmlwriter.WriteStartElement("Indexes")

                ' The table name is placed in the third restriction slot, the same position used
                ' for the Columns rowset.
                indexes = connection.GetOleDbSchemaTable(OleDbSchemaGuid.Indexes, New [Object]() {Nothing, Nothing, tableName, Nothing})

                Dim row As DataRow

                ' Each row describes one column of one index, so an index over two columns
                ' produces two elements that share the same Name. Despite the element name
                ' "Column", each element stands for an index entry.
                For Each row In indexes.Rows
                    xmlwriter.WriteStartElement("Column")

                    If Not row("INDEX_NAME") Is DBNull.Value Then
                        Dim indexName As String = CType(row("INDEX_NAME"), String)
                        xmlwriter.WriteElementString("Name", indexName)
                    End If

                    If Not row("COLUMN_NAME") Is DBNull.Value Then
                        Dim columnName As String = CType(row("COLUMN_NAME"), String)
                        ' The indexed column is written as a child element that is also named
                        ' Column, nested inside the outer Column element.
                        xmlwriter.WriteElementString("Column", columnName)
                    End If

                    If Not row("UNIQUE") Is DBNull.Value Then
                        ' CType turns the provider's flag into its text form, so a Boolean value
                        ' is written as "True" or "False".
                        Dim indexUnique As String = CType(row("UNIQUE"), String)
                        xmlwriter.WriteElementString("Unique", indexUnique)
                    End If

                    xmlwriter.WriteEndElement()

                Next row

                ' Closes Indexes, Table and Database.
                xmlwriter.WriteEndElement()
                xmlwriter.WriteEndElement()
                xmlwriter.WriteEndElement()
                xmlwriter.WriteEndDocument()
                xmlwriter.Flush()

                data = myByteStream.GetBuffer()
                Dim decoder As System.Text.Decoder = System.Text.Encoding.UTF8.GetDecoder()
                Dim chars(data.Length - 1) As Char
                Dim charCount As Integer = decoder.GetChars(data, 3, CInt(myByteStream.Length) - 3, chars, 0)
                newdata = New String(chars, 0, charCount)

                xmlwriter.Close()
                myByteStream.Close()

                Return newdata

            Catch ex As OleDbException
                Dim exc As xo.DBExceptionService = ce.BuildOledbException(ex, "DBSchemaService:GetTableIndexes")
                exceptions.Add(exc)
                exc = Nothing

                Return Nothing
            Catch ex As System.Exception
                Dim exc As xo.ExceptionService = ce.BuildException(ex, "DBSchemaService:GetTableIndexes")
                exceptions.Add(exc)
                exc = Nothing

                Return Nothing
            Finally
                xmlwriter = Nothing
                indexes = Nothing
                newdata = Nothing
                myByteStream = Nothing
                If connection.State = ConnectionState.Open Then
                    connection.Close()
                End If
                connection = Nothing
            End Try

        End Function 'GetTableIndexes

        ''' <summary>
        ''' Lists the constraints whose table column, read by ordinal position, equals tableName,
        ''' with each constraint's name and type, under Database/Table(Name) in the element named on
        ''' the line below. Returns Nothing on failure.
        ''' </summary>
        Public Function GetTableConstraints(ByVal connectionString As String, ByVal tableName As String, ByVal exceptions As xo.ExceptionCollection) As String

            Dim data() As Byte
            Dim myByteStream As New MemoryStream(1024)
            Dim xmlwriter As New XmlTextWriter(myByteStream, Encoding.UTF8)
            xmlwriter.Formatting = Formatting.Indented
            Dim constraints As DataTable = Nothing
            Dim newdata As String
            Dim connection As New OleDbConnection(connectionString)

            Try
                '************ Get parent element of specified tableName ************
                connection.Open()

                Dim name As String = connection.Provider

                Dim result As String
                If name.ToUpper.IndexOf("JET") > -1 Then
                    result = Path.GetFileName(connection.DataSource)
                ElseIf name.ToUpper.IndexOf("SQLOLEDB") > -1 Then
                    result = connection.Database
                Else
                    result = connection.DataSource
                End If

                xmlwriter.WriteStartDocument()
                xmlwriter.WriteStartElement("Database")
                xmlwriter.WriteAttributeString("Name", result)
                xmlwriter.WriteStartElement("Table")
                xmlwriter.WriteAttributeString("Name", tableName)
                xmlwriter.WriteStartElement("Cnnstraints")

                ' The Table_Constraints rowset is read with no restrictions, so every constraint
                ' in the database is returned and filtered in the loop.
                constraints = connection.GetOleDbSchemaTable(OleDbSchemaGuid.Table_Constraints, Nothing)

                Dim row As DataRow

                For Each row In constraints.Rows

                    ' The table name is taken from ordinal position 5 of the rowset, not by column
                    ' name, so this filter depends on the provider's column order.
                    If tableName = CType(row(5), String) Then
                        xmlwriter.WriteStartElement("Column")

                        If Not row("CONSTRAINT_NAME") Is DBNull.Value Then
                            Dim constraintName As String = CType(row("CONSTRAINT_NAME"), String)
                            xmlwriter.WriteElementString("Name", constraintName)
                        End If

                        If Not row(6) Is DBNull.Value Then
                            ' The constraint type is read from ordinal position 6 and written as
                            ' text.
                            Dim constraintType As String = CType(row(6), String)
                            xmlwriter.WriteElementString("Type", constraintType)
                        End If

                        xmlwriter.WriteEndElement()
                    End If

                Next row

                ' Closes the constraints element, Table and Database.
                xmlwriter.WriteEndElement()
                xmlwriter.WriteEndElement()
                xmlwriter.WriteEndElement()
                xmlwriter.WriteEndDocument()
                xmlwriter.Flush()

                data = myByteStream.GetBuffer()
                Dim decoder As System.Text.Decoder = System.Text.Encoding.UTF8.GetDecoder()
                Dim chars(data.Length - 1) As Char
                Dim charCount As Integer = decoder.GetChars(data, 3, CInt(myByteStream.Length) - 3, chars, 0)
                newdata = New String(chars, 0, charCount)

                xmlwriter.Close()
                myByteStream.Close()

                Return newdata

            Catch ex As OleDbException
                Dim exc As xo.DBExceptionService = ce.BuildOledbException(ex, "DBSchemaService:GetTablesConstraints")
                exceptions.Add(exc)
                exc = Nothing

                Return Nothing
            Catch ex As System.Exception
                Dim exc As xo.ExceptionService = ce.BuildException(ex, "DBSchemaService:GetTablesConstraints")
                exceptions.Add(exc)
                exc = Nothing

                Return Nothing
            Finally
                xmlwriter = Nothing
                constraints = Nothing
                newdata = Nothing
                myByteStream = Nothing
                If connection.State = ConnectionState.Open Then
                    connection.Close()
                End If
                connection = Nothing
            End Try

        End Function 'GetTableConstraints

        ''' <summary>
        ''' Returns the columns the Procedure_Columns rowset reports for procedureName, each with a
        ''' name and a DbType name, under Database/Procedure(Name)/Columns. Returns Nothing on
        ''' failure.
        ''' </summary>
        Public Function GetProcedureColumns(ByVal connectionString As String, ByVal procedureName As String, ByVal exceptions As xo.ExceptionCollection) As String

            Dim data() As Byte
            Dim myByteStream As New MemoryStream(1024)
            Dim xmlwriter As New XmlTextWriter(myByteStream, Encoding.UTF8)
            xmlwriter.Formatting = Formatting.Indented
            Dim Columns As DataTable = Nothing
            Dim newdata As String
            Dim connection As New OleDbConnection(connectionString)

            Try
                '************ Get parent element of specified procedureName ************
                connection.Open()

                Dim name As String = connection.Provider

                Dim result As String
                If name.ToUpper.IndexOf("JET") > -1 Then
                    result = Path.GetFileName(connection.DataSource)
                ElseIf name.ToUpper.IndexOf("SQLOLEDB") > -1 Then
                    result = connection.Database
                Else
                    result = connection.DataSource
                End If

                xmlwriter.WriteStartDocument()
                xmlwriter.WriteStartElement("Database")
                xmlwriter.WriteAttributeString("Name", result)
                xmlwriter.WriteStartElement("Procedure")
                xmlwriter.WriteAttributeString("Name", procedureName)
                xmlwriter.WriteStartElement("Columns")

                ' The procedure name goes in the third restriction slot, and the other slots are
                ' left as Nothing, so every catalog and schema is searched.
                Columns = connection.GetOleDbSchemaTable(OleDbSchemaGuid.Procedure_Columns, New [Object]() {Nothing, Nothing, procedureName, Nothing})

                Dim row As DataRow

                For Each row In Columns.Rows
                    xmlwriter.WriteStartElement("Column")

                    If Not row("COLUMN_NAME") Is DBNull.Value Then
                        Dim columnName As String = CType(row("COLUMN_NAME"), String)
                        xmlwriter.WriteElementString("Name", columnName)
                    End If

                    If Not row("DATA_TYPE") Is DBNull.Value Then
                        ' Unlike the other type lookups, DATA_TYPE is converted directly with
                        ' CType instead of being parsed from text. A value that cannot convert to
                        ' Int32 throws, and the general Catch turns the whole call into Nothing.
                        Dim columnDbType As DbType = ce.GetDataType(CType(row("DATA_TYPE"), Int32))
                        Dim dataType As String = columnDbType.ToString("G")
                        xmlwriter.WriteElementString("Type", dataType)
                    End If

                    xmlwriter.WriteEndElement()

                Next row

                ' Closes Columns, Procedure and Database.
                xmlwriter.WriteEndElement()
                xmlwriter.WriteEndElement()
                xmlwriter.WriteEndElement()
                xmlwriter.WriteEndDocument()
                xmlwriter.Flush()

                data = myByteStream.GetBuffer()
                Dim decoder As System.Text.Decoder = System.Text.Encoding.UTF8.GetDecoder()
                Dim chars(data.Length - 1) As Char
                Dim charCount As Integer = decoder.GetChars(data, 3, CInt(myByteStream.Length) - 3, chars, 0)
                newdata = New String(chars, 0, charCount)

                xmlwriter.Close()
                myByteStream.Close()

                Return newdata

            Catch ex As OleDbException
                Dim exc As xo.DBExceptionService = ce.BuildOledbException(ex, "DBSchemaService:GetProcedureColumns")
                exceptions.Add(exc)
                exc = Nothing

                Return Nothing
            Catch ex As System.Exception
                Dim exc As xo.ExceptionService = ce.BuildException(ex, "DBSchemaService:GetProcedureColumns")
                exceptions.Add(exc)
                exc = Nothing

                Return Nothing
            Finally
                xmlwriter = Nothing
                Columns = Nothing
                newdata = Nothing
                myByteStream = Nothing
                If connection.State = ConnectionState.Open Then
                    connection.Close()
                End If
                connection = Nothing
            End Try

        End Function 'GetProcedureColumns

        ''' <summary>
        ''' Returns the parameters of procedureName with their name, their DbType name and their
        ''' direction, under Database/Procedure(Name)/Parameters. Returns Nothing on failure.
        ''' </summary>
        Public Function GetProcedureParameters(ByVal connectionString As String, ByVal procedureName As String, ByVal exceptions As xo.ExceptionCollection) As String

            Dim data() As Byte
            Dim myByteStream As New MemoryStream(1024)
            Dim xmlwriter As New XmlTextWriter(myByteStream, Encoding.UTF8)
            xmlwriter.Formatting = Formatting.Indented
            Dim parameters As DataTable = Nothing
            Dim newdata As String
            Dim connection As New OleDbConnection(connectionString)

            Try
                '************ Get parent element of specified procedureName ************
                connection.Open()

                Dim name As String = connection.Provider

                Dim result As String
                If name.ToUpper.IndexOf("JET") > -1 Then
                    result = Path.GetFileName(connection.DataSource)
                ElseIf name.ToUpper.IndexOf("SQLOLEDB") > -1 Then
                    result = connection.Database
                Else
                    result = connection.DataSource
                End If

                xmlwriter.WriteStartDocument()
                xmlwriter.WriteStartElement("Database")
                xmlwriter.WriteAttributeString("Name", result)
                xmlwriter.WriteStartElement("Procedure")
                xmlwriter.WriteAttributeString("Name", procedureName)
                xmlwriter.WriteStartElement("Parameters")

                ' The procedure name goes in the third restriction slot, so only that procedure's
                ' parameters are returned.
                parameters = connection.GetOleDbSchemaTable(OleDbSchemaGuid.Procedure_Parameters, New [Object]() {Nothing, Nothing, procedureName, Nothing})

                Dim row As DataRow
                ' Declared outside the loop, but it is written and read inside the same null check
                ' on every row, so no row ever sees the previous row's value.
                Dim paramdirection As Integer

                For Each row In parameters.Rows
                    xmlwriter.WriteStartElement("Parameter")

                    If Not row("PARAMETER_NAME") Is DBNull.Value Then
                        Dim parameterName As String = CType(row("PARAMETER_NAME"), String)
                        xmlwriter.WriteElementString("Name", parameterName)
                    End If

                    If Not row("DATA_TYPE") Is DBNull.Value Then
                        Dim parameterDbType As DbType = ce.GetDataType(Int32.Parse(row("DATA_TYPE").ToString()))
                        Dim dataType As String = parameterDbType.ToString("G")
                        ' The type is written under the element name ParameterDBType, not Type as
                        ' in the column methods.
                        xmlwriter.WriteElementString("ParameterDBType", dataType)

                    End If

                    If Not row("PARAMETER_TYPE") Is DBNull.Value Then
                        paramdirection = CType(row("PARAMETER_TYPE"), Integer)
                        ' Provider codes 1 to 4 are turned into the matching ParameterDirection
                        ' names: 4 gives "ReturnValue", 3 gives "Output", 2 gives "InputOutput"
                        ' and 1 gives "Input". Any other value writes no ParameterDirection
                        ' element.
                        If paramdirection = 4 Then
                            xmlwriter.WriteElementString("ParameterDirection", ParameterDirection.ReturnValue.ToString("G"))
                        ElseIf paramdirection = 3 Then
                            xmlwriter.WriteElementString("ParameterDirection", ParameterDirection.Output.ToString("G"))
                        ElseIf paramdirection = 2 Then
                            xmlwriter.WriteElementString("ParameterDirection", ParameterDirection.InputOutput.ToString("G"))
                        ElseIf paramdirection = 1 Then
                            xmlwriter.WriteElementString("ParameterDirection", ParameterDirection.Input.ToString("G"))
                        End If

                    End If

                    xmlwriter.WriteEndElement()

                Next row

                ' Closes Parameters, Procedure and Database.
                xmlwriter.WriteEndElement()
                xmlwriter.WriteEndElement()
                xmlwriter.WriteEndElement()
                xmlwriter.WriteEndDocument()
                xmlwriter.Flush()

                data = myByteStream.GetBuffer()
                Dim decoder As System.Text.Decoder = System.Text.Encoding.UTF8.GetDecoder()
                Dim chars(data.Length - 1) As Char
                Dim charCount As Integer = decoder.GetChars(data, 3, CInt(myByteStream.Length) - 3, chars, 0)
                newdata = New String(chars, 0, charCount)

                xmlwriter.Close()
                myByteStream.Close()

                Return newdata

            Catch ex As OleDbException
                Dim exc As xo.DBExceptionService = ce.BuildOledbException(ex, "DBSchemaService:GetProcdureParameters")
                exceptions.Add(exc)
                exc = Nothing

                Return Nothing
            Catch ex As System.Exception
                Dim exc As xo.ExceptionService = ce.BuildException(ex, "DBSchemaService:GetProcdureParameters")
                exceptions.Add(exc)
                exc = Nothing

                Return Nothing
            Finally
                xmlwriter = Nothing
                parameters = Nothing
                newdata = Nothing
                myByteStream = Nothing
                If connection.State = ConnectionState.Open Then
                    connection.Close()
                End If
                connection = Nothing
            End Try

        End Function 'GetProcedureParameters

        ''' <summary>
        ''' Looks up one column of tableName and returns the name of its DbType, such as "Int32". It
        ''' returns Nothing when the column is missing, when its type is null, or on failure, and in
        ''' the failure case it adds the wrapped exception to exceptions. It opens its own
        ''' connection on every call.
        ''' </summary>
        Public Function GetColumnType(ByVal connectionString As String, ByVal tableName As String, ByVal column As String, ByVal exceptions As xo.ExceptionCollection) As String
            Dim columns As DataTable = Nothing
            Dim coltype As String = Nothing
            Dim connection As New OleDbConnection(connectionString)

            Try
                connection.Open()
                Dim provider As String = connection.Provider

                Dim result As String
                ' The database name worked out here is never written anywhere, because this method
                ' produces no XML.
                If provider.ToUpper.IndexOf("JET") > -1 Then
                    result = Path.GetFileName(connection.DataSource)
                ElseIf provider.ToUpper.IndexOf("SQLOLEDB") > -1 Then
                    result = connection.Database
                Else
                    result = connection.DataSource
                End If

                ' Uses the same table-name restriction as GetTableColumns, so it sees the same
                ' rows that method would list.
                columns = connection.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New [Object]() {Nothing, Nothing, tableName, Nothing})

                Dim row As DataRow

                For Each row In columns.Rows

                    If Not row("COLUMN_NAME") Is DBNull.Value Then

                        Dim columnName As String = CType(row("COLUMN_NAME"), String)
                        ' The match is plain VB string equality with the requested name. The first
                        ' matching row that has a type ends the search, so if tables in different
                        ' schemas share the name, the first such row returned decides the result.
                        If column = columnName Then

                            ' A matching row with a null DATA_TYPE does not end the loop, so a
                            ' later row with the same name can still supply the type.
                            If Not row("DATA_TYPE") Is DBNull.Value Then
                                Dim columnDbType As DbType = ce.GetDataType(Int32.Parse(row("DATA_TYPE").ToString()))
                                Dim dataType As String = columnDbType.ToString("G")
                                coltype = dataType
                                Exit For
                            End If
                        End If
                    End If
                Next row

                ' When nothing matched, coltype is still Nothing, which is how GetTablePrimaryKeys
                ' knows to leave out its Type element.
                Return coltype

            Catch ex As OleDbException
                Dim exc As xo.DBExceptionService = ce.BuildOledbException(ex, "DBSchemaService:GetColumnType")
                exceptions.Add(exc)
                exc = Nothing

                Return Nothing
            Catch ex As System.Exception
                Dim exc As xo.ExceptionService = ce.BuildException(ex, "DBSchemaService:GetColumnType")
                exceptions.Add(exc)
                exc = Nothing

                Return Nothing
            Finally
                columns = Nothing
                ' Clearing coltype here does not affect the value already returned by either
                ' Return statement.
                coltype = Nothing
                If (connection.State = ConnectionState.Open) Then
                    connection.Close()
                End If
                connection = Nothing
            End Try

        End Function 'GetColumnType


        '************* Oracle Specific Functions *****************

        Private Function GetOracleTables(ByVal connection As OleDbConnection, ByVal exceptions As xo.ExceptionCollection) As String

            ' Writes the names returned by a SQL query against a catalog view as Table elements
            ' under Database/Tables, using a connection the caller supplies. The connection is
            ' closed in Finally if it is open, so the caller cannot go on using it as an open
            ' connection after this returns.
            Dim data() As Byte
            Dim myByteStream As New MemoryStream(1024)
            Dim xmlwriter As New XmlTextWriter(myByteStream, Encoding.UTF8)
            xmlwriter.Formatting = Formatting.Indented
            Dim tables As DataTable = Nothing

            Dim newdata As String
            ' The query keeps only catalog rows whose TABLE_TYPE is 'TABLE', so the filtering
            ' happens on the server instead of in the loop.
            Dim selectCommand As String = "Select TABLE_NAME " & _
                                        "From USER_CATALOG " & _
                                        "Where TABLE_TYPE = 'TABLE'"
            Dim dataset As New DataSet

            Try
                '************ Get table names and write out to xml stream ************
                Dim name As String = connection.Provider

                ' The Database name comes straight from DataSource, with none of the provider
                ' checks the public methods make.
                Dim result As String = connection.DataSource

                xmlwriter.WriteStartDocument()
                xmlwriter.WriteStartElement("Database")
                xmlwriter.WriteAttributeString("Name", result)
                xmlwriter.WriteStartElement("Tables")

                '**************** Query command for tables user_catalog table *********************
                Dim command As New OleDbCommand(selectCommand, connection)
                command.CommandType = CommandType.Text
                Dim oracleAdapter As New OleDbDataAdapter(command)

                ' Fill opens the connection if it is closed and returns it to its previous state
                ' afterward, so this works whether or not the caller opened it.
                oracleAdapter.Fill(dataset, "TablesDataset")
                ' Fill created the only table in the new DataSet, so it is at index 0.
                tables = dataset.Tables(0)

                Dim row As DataRow

                For Each row In tables.Rows

                    xmlwriter.WriteStartElement("Table")
                    If Not row("TABLE_NAME") Is DBNull.Value Then
                        Dim tableName As String = CType(row("TABLE_NAME"), String)
                        xmlwriter.WriteElementString("Name", tableName)
                    End If

                    xmlwriter.WriteEndElement()


                Next row

                xmlwriter.WriteEndElement()
                xmlwriter.WriteEndDocument()
                xmlwriter.Flush()

                data = myByteStream.GetBuffer()
                Dim decoder As System.Text.Decoder = System.Text.Encoding.UTF8.GetDecoder()
                Dim chars(data.Length - 1) As Char
                Dim charCount As Integer = decoder.GetChars(data, 3, CInt(myByteStream.Length) - 3, chars, 0)
                newdata = New String(chars, 0, charCount)

                xmlwriter.Close()
                myByteStream.Close()

                Return newdata

            Catch ex As OleDbException
                Dim exc As xo.DBExceptionService = ce.BuildOledbException(ex, "DBSchemaService:GetTables")
                exceptions.Add(exc)
                exc = Nothing

                Return Nothing
            Catch ex As System.Exception
                Dim exc As xo.ExceptionService = ce.BuildException(ex, "DBSchemaService:GetTables")
                exceptions.Add(exc)
                exc = Nothing

                Return Nothing
            Finally
                ' Closing here applies to a connection the caller owns; if the caller passed it in
                ' open, it is closed when this returns.
                If connection.State = ConnectionState.Open Then
                    connection.Close()
                End If
                xmlwriter = Nothing
                tables = Nothing
                newdata = Nothing
                myByteStream = Nothing

            End Try
        End Function

        ''' <summary>
        ''' Has the same shape as the table helper but the query keeps rows of type 'VIEW'. The
        ''' output uses the same Tables and Table element names, so the two results can only be told
        ''' apart by which method produced them.
        ''' </summary>
        Private Function GetOracleViews(ByVal connection As OleDbConnection, ByVal exceptions As xo.ExceptionCollection) As String

            Dim data() As Byte
            Dim myByteStream As New MemoryStream(1024)
            Dim xmlwriter As New XmlTextWriter(myByteStream, Encoding.UTF8)
            xmlwriter.Formatting = Formatting.Indented
            Dim tables As DataTable = Nothing

            Dim newdata As String
            ' Only the WHERE value differs from the table helper's query.
            Dim selectCommand As String = "Select TABLE_NAME " & _
                                        "From USER_CATALOG " & _
                                        "Where TABLE_TYPE = 'VIEW'"
            Dim dataset As New DataSet

            Try
                '************ Get view names and write out to xml stream ************
                Dim name As String = connection.Provider

                Dim result As String = connection.DataSource

                xmlwriter.WriteStartDocument()
                xmlwriter.WriteStartElement("Database")
                xmlwriter.WriteAttributeString("Name", result)
                xmlwriter.WriteStartElement("Tables")

                '**************** Query command for views user_catalog table *********************
                Dim command As New OleDbCommand(selectCommand, connection)
                command.CommandType = CommandType.Text
                Dim oracleAdapter As New OleDbDataAdapter(command)

                ' The DataSet table is named as in the table helper, which makes no difference
                ' because it is read back by index.
                oracleAdapter.Fill(dataset, "TablesDataset")
                tables = dataset.Tables(0)

                Dim row As DataRow

                For Each row In tables.Rows

                    xmlwriter.WriteStartElement("Table")
                    If Not row("TABLE_NAME") Is DBNull.Value Then
                        Dim tableName As String = CType(row("TABLE_NAME"), String)
                        xmlwriter.WriteElementString("Name", tableName)
                    End If

                    xmlwriter.WriteEndElement()


                Next row

                xmlwriter.WriteEndElement()
                xmlwriter.WriteEndDocument()
                xmlwriter.Flush()

                data = myByteStream.GetBuffer()
                Dim decoder As System.Text.Decoder = System.Text.Encoding.UTF8.GetDecoder()
                Dim chars(data.Length - 1) As Char
                Dim charCount As Integer = decoder.GetChars(data, 3, CInt(myByteStream.Length) - 3, chars, 0)
                newdata = New String(chars, 0, charCount)

                xmlwriter.Close()
                myByteStream.Close()

                Return newdata

            Catch ex As OleDbException
                Dim exc As xo.DBExceptionService = ce.BuildOledbException(ex, "DBSchemaService:GetTables")
                exceptions.Add(exc)
                exc = Nothing

                Return Nothing
            Catch ex As System.Exception
                Dim exc As xo.ExceptionService = ce.BuildException(ex, "DBSchemaService:GetTables")
                exceptions.Add(exc)
                exc = Nothing

                Return Nothing
            Finally
                ' The caller's connection is closed here in the same way as in the table helper.
                If connection.State = ConnectionState.Open Then
                    connection.Close()
                End If
                xmlwriter = Nothing
                tables = Nothing
                newdata = Nothing
                myByteStream = Nothing

            End Try
        End Function

        ''' <summary>
        ''' Writes the NAME values from a query over procedure and function source rows as Procedure
        ''' elements under Database/Procedures. No name filtering is done in code, unlike the
        ''' rowset-based GetProcedures, so every returned row produces an element. The caller's
        ''' connection is closed at the end.
        ''' </summary>
        Private Function GetOracleProcedures(ByVal connection As OleDbConnection, ByVal exceptions As xo.ExceptionCollection) As String
            Dim data() As Byte
            Dim myByteStream As New MemoryStream(1024)
            Dim xmlwriter As New XmlTextWriter(myByteStream, Encoding.UTF8)
            xmlwriter.Formatting = Formatting.Indented
            Dim procedures As DataTable = Nothing

            Dim newdata As String
            ' The OR keeps rows of both TYPE values, procedures and functions alike.
            Dim selectCommand As String = "Select NAME " & _
                                        "From USER_SOURCE " & _
                                        "Where TYPE = 'PROCEDURE' or TYPE = 'FUNCTION'"
            Dim dataset As New DataSet

            Try
                '************ Get procedure names and write out to xml stream ************
                Dim name As String = connection.Provider

                Dim result As String = connection.DataSource

                xmlwriter.WriteStartDocument()
                xmlwriter.WriteStartElement("Database")
                xmlwriter.WriteAttributeString("Name", result)
                xmlwriter.WriteStartElement("Procedures")

                '**************** Query command for procedures user_source table *********************
                Dim command As New OleDbCommand(selectCommand, connection)
                command.CommandType = CommandType.Text
                Dim oracleAdapter As New OleDbDataAdapter(command)

                oracleAdapter.Fill(dataset, "TablesDataset")
                procedures = dataset.Tables(0)

                Dim row As DataRow

                For Each row In procedures.Rows

                    ' An element is opened for every row, so a row with a null NAME gives an empty
                    ' Procedure element.
                    xmlwriter.WriteStartElement("Procedure")
                    If Not row("NAME") Is DBNull.Value Then
                        Dim procedureName As String = CType(row("NAME"), String)
                        xmlwriter.WriteElementString("Name", procedureName)
                    End If

                    xmlwriter.WriteEndElement()


                Next row

                xmlwriter.WriteEndElement()
                xmlwriter.WriteEndDocument()
                xmlwriter.Flush()

                data = myByteStream.GetBuffer()
                Dim decoder As System.Text.Decoder = System.Text.Encoding.UTF8.GetDecoder()
                Dim chars(data.Length - 1) As Char
                Dim charCount As Integer = decoder.GetChars(data, 3, CInt(myByteStream.Length) - 3, chars, 0)
                newdata = New String(chars, 0, charCount)

                xmlwriter.Close()
                myByteStream.Close()

                Return newdata

            Catch ex As OleDbException
                Dim exc As xo.DBExceptionService = ce.BuildOledbException(ex, "DBSchemaService:GetTables")
                exceptions.Add(exc)
                exc = Nothing

                Return Nothing
            Catch ex As System.Exception
                Dim exc As xo.ExceptionService = ce.BuildException(ex, "DBSchemaService:GetTables")
                exceptions.Add(exc)
                exc = Nothing

                Return Nothing
            Finally
                ' As in the other two helpers, the supplied connection is closed if it is open.
                If connection.State = ConnectionState.Open Then
                    connection.Close()
                End If
                xmlwriter = Nothing
                procedures = Nothing
                newdata = Nothing
                myByteStream = Nothing

            End Try
        End Function

        ''' <summary>
        ''' Maps a numeric provider type code to a DbType by exact match. Any code that is not
        ''' listed falls through to DbType.String, so, for example, 3 returns Int32 and 11 returns
        ''' String. The parameter is a Long, so Integer arguments widen without a cast. The column
        ''' methods above call the common helper's GetDataType, not this one.
        ''' </summary>
        Public Shared Function GetDataType(ByVal paramType As Long) As DbType
            Select Case paramType

                'adChar
                Case 129
                    Return DbType.String

                'adCurrency
                Case 6
                    Return DbType.Currency

                'adDate
                Case 7
                    Return DbType.Date

                'adDBDate
                Case 133
                    ' Codes 133, 134 and 135 all return DateTime, so the DbType alone cannot tell
                    ' which of the three the provider reported.
                    Return DbType.DateTime

                'adDBTime
                Case 134
                    Return DbType.DateTime

                'adDBTimeStamp
                Case 135
                    Return DbType.DateTime

                'adDouble
                Case 5
                    Return DbType.Double

                'adInteger
                Case 3
                    Return DbType.Int32

                'adLongVarChar
                Case 201
                    Return DbType.String

                'adNumeric
                Case 131
                    Return DbType.Decimal

                'adSingle
                Case 4
                    Return DbType.Single

                'adSmallInt
                Case 2
                    Return DbType.Int16

                'adTinyInt
                Case 16
                    ' Code 16 returns the signed SByte while 17 returns the unsigned Byte, so the
                    ' two single-byte codes stay distinct.
                    Return DbType.SByte

                'adUnsignedBigInt
                Case 21
                    Return DbType.UInt64

                'adDecimal
                Case 14
                    Return DbType.Decimal

                'adUnsignedInt
                Case 19
                    Return DbType.UInt32

                'adUnsignedSmallInt
                Case 18
                    Return DbType.UInt16

                'adUnsignedTinyInt
                Case 17
                    Return DbType.Byte

                'adVarChar
                Case 200
                    Return DbType.String

                'adVarNumeric
                Case 139
                    ' Unlike 131 and 14, which return Decimal, this code returns String, so values
                    ' of this kind are reported as text.
                    Return DbType.String

                'adVarWChar
                Case 202
                    Return DbType.String

                'adWChar
                Case 130
                    Return DbType.String

            End Select
            ' Reached only when no Case matched, which means unknown codes are treated as text
            ' rather than raising an error.
            Return DbType.String
        End Function


    End Class 'DBSchemaService
End Namespace

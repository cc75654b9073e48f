' Translates database and XML Schema type names into .NET type names, SQL Server column types and
' default sizes, and tracks an evaluation period. The mapping functions are independent Select
' Case lookups that compare their input without regard to case. For any name they do not list,
' they fall back to a string type. The evaluation part shares three Shared fields: IsEvaluation
' counts calls and sometimes calls HasExpired. HasExpired reads start and last dates through
' RalvoRix.Common.RegistryService and sets Expired.
Imports Microsoft.Win32

Public Class UtilityClass
    ''' <summary>
    ''' When False, IsEvaluation returns False straight away, without counting the call or checking
    ''' expiry.
    ''' </summary>
    Friend Shared Evaluation As Boolean = True
    ''' <summary>
    ''' Set to True by HasExpired and IsEvaluation; nothing in this class sets it back to False, so
    ''' one expired result holds for as long as the type stays loaded.
    ''' </summary>
    Public Shared Expired As Boolean = False
    ''' <summary>
    ''' Call counter kept by IsEvaluation to decide when HasExpired runs; it is an ordinary Shared
    ''' field, so it starts again at 0 each time the type is loaded.
    ''' </summary>
    Friend Shared NumberOfTimesUsed As Integer = 0

    ''' <summary>
    ''' The input is lowered first, so "NVarChar" matches "nvarchar". A null argument throws from
    ''' ToLower, and any unlisted name, such as "xml" or "sql_variant", falls through to
    ''' System.String.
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
            ' In SQL Server, timestamp is a binary row version rather than a date, so it maps to a
            ' byte array.
            Case "timestamp"
                Return "System.Byte[]"
            Case "uniqueidentifier"
                Return "System.Guid"
            Case "binary", "varbinary", "image"
                Return "System.Byte[]"
            Case Else
                Return "System.String"
        End Select
    End Function

    ''' <summary>
    ''' Unsigned OLE DB integer names keep unsigned .NET types here, which the SQL mapping above
    ''' never returns; "dbdate", "dbtime" and "filetime" all come back as DateTime.
    ''' </summary>
    Public Shared Function GetNETTypeFromOleDbType(ByVal OleDbTypeName As String) As String
        Select Case OleDbTypeName.ToLower
            Case "bigint"
                Return "System.Int64"
            Case "binary"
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
            Case Else
                Return "System.String"
        End Select
    End Function

    ''' <summary>
    ''' This lookup uppercases instead of lowercasing, so the Case labels must stay upper case.
    ''' Multi-word names must match exactly with single spaces: "timestamp with time zone" matches,
    ''' but "TIMESTAMP(6)" falls to System.String.
    ''' </summary>
    Public Shared Function GetNETTypeFromOracleType(ByVal OracleTypeName As String) As String
        Select Case OracleTypeName.ToUpper
            Case "BFILE", "BLOB", "LONG RAW", "RAW"
                Return "System.Byte[]"
            Case "CLOB", "NCHAR", "NCLOB", "CHAR", "LONG", "VARCHAR2", "ROWID", "NVARCHAR2"
                Return "System.String"
            ' Every Oracle numeric name, FLOAT included, maps to Decimal rather than Double.
            Case "FLOAT", "INTEGER", "NUMBER", "UNSIGNED INTEGER"
                Return "System.Decimal"
            Case "DATE", "DATETIME", "TIMESTAMP", "TIMESTAMP WITH LOCAL TIME ZONE", "TIMESTAMP WITH TIME ZONE"
                Return "System.DateTime"
            Case "INTERVAL YEAR TO MONTH"
                Return "System.Int32"
            Case "INTERVAL DAY TO SECOND"
                Return "System.TimeSpan"
            Case Else
                Return "System.String"
        End Select
    End Function

    ''' <summary>
    ''' Uppercased like the Oracle lookup. Plain "VARCHAR" and "CHAR" are not listed, but they still
    ''' reach System.String through Case Else.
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
            Case Else
                Return "System.String"
        End Select
    End Function

    ''' <summary>
    ''' Returns each member of an enum boxed as [Enum], in the order reflection reports the fields.
    ''' </summary>
    Public Shared Function GetEnumValues(ByVal enumType As Type) As [Enum]()

        ' Every enum type has System.Enum as its direct base type. Any other type, including
        ' System.Enum itself (whose base is ValueType), raises the exception, and a null argument
        ' throws on BaseType.
        If enumType.BaseType Is GetType([Enum]) Then
            ' An enum's members are its public static fields; BindingFlags.Static leaves out the
            ' instance field that holds the underlying value.
            Dim fields() As System.Reflection.FieldInfo = enumType.GetFields(System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public)
            ' An upper bound of Length - 1 gives a zero-length array when the enum has no members.
            Dim values(fields.Length - 1) As [Enum]
            For c As Integer = 0 To fields.Length - 1
                ' GetValue(Nothing) reads the static field, and the boxed value already has the
                ' enum's type, so the cast to [Enum] succeeds.
                values(c) = CType(fields(c).GetValue(Nothing), [Enum])
            Next
            Return values
        Else
            Throw New ArgumentException("enumType parameter is not a System.Enum")
        End If

    End Function

    ''' <summary>
    ''' In XSD, "byte" is signed, so it maps to SByte, while "unsignedbyte" gives Byte; list types
    ''' such as "idrefs" come back as String[].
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
            Case Else
                Return "System.String"
        End Select
    End Function

    ''' <summary>
    ''' Uses the same case list as GeNETTypeFromXSDType, but returns SQL Server column type names,
    ''' with "nvarchar" for anything unknown.
    ''' </summary>
    Public Shared Function GeSQLServerTypeFromXSDType(ByVal XSDTypeName As String) As String
        Select Case XSDTypeName.ToLower
            ' Signed "byte" goes to smallint, because SQL Server tinyint holds only 0 to 255;
            ' tinyint is kept for "unsignedbyte".
            Case "byte"
                Return "smallint"
            Case "int"
                Return "int"
            Case "short"
                Return "smallint"
            Case "long"
                Return "bigint"
            Case "decimal", "integer", "negativeinteger", "positiveinteger", "nonpositiveinteger", "nonnegativeinteger"
                Return "numeric"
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
                ' This is the only result with a capital letter; SQL Server treats type names
                ' without regard to case, so it still names datetime.
                Return "dateTime"
            Case "unsignedint"
                Return "int"
            Case "unsignedlong"
                Return "bigint"
            Case "unsignedshort"
                Return "smallint"
            Case Else
                Return "nvarchar"
        End Select
    End Function

    ''' <summary>
    ''' Follows the case list of GeSQLServerTypeFromXSDType, so a name gives a matching type and
    ''' size pair: "long" gives bigint and 8, "boolean" gives bit and 1.
    ''' </summary>
    Public Shared Function GeSize(ByVal XSDTypeName As String) As Integer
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
                ' Text types default to 100, the same as Case Else, so an unknown name pairs
                ' nvarchar with 100.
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
            Case Else
                Return 100
        End Select
    End Function

    ''' <summary>
    ''' Return true if CG is in evaluation mode; the expiry is checked on the second use
    ''' and on every 25th use after that.
    ''' </summary>
    Public Shared Function IsEvaluation() As Boolean
        ' Trace: the first call enters with count 0, skips both checks and leaves count at 1.
        If Evaluation = True Then
            ' On the second call the count moves from 1 to 2 here and to 3 at the end. From then
            ' on, the count on entry equals the call number.
            If NumberOfTimesUsed = 1 Then
                NumberOfTimesUsed += 1
                If HasExpired() Then
                    Expired = True
                End If
            ElseIf NumberOfTimesUsed Mod 25 = 0 AndAlso NumberOfTimesUsed <> 0 Then
                If HasExpired() Then
                    Expired = True
                End If
            End If
            ' Reached in evaluation mode whether or not the period is over; callers learn about
            ' expiry from Expired, not from the return value.
            NumberOfTimesUsed += 1
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Combining the logic to check the registry with the DateTime logic to check the 
    ''' Date is no more than 15 days. If not, CG is time expired and this returns true.
    ''' </summary>
    Public Shared Function HasExpired() As Boolean
        ' An exception from the registry or date helpers is caught below and reported as not
        ' expired.
        Try
            Dim exp As New RalvoRix.Exception.ExceptionCollection
            ' SPINET is looked up first; ITE is consulted only when SPINET is absent.
            Dim key1 As RegistryKey = RalvoRix.Common.RegistryService.OpenLocalMachineSubKey("SOFTWARE", "SPINET", exp)
            If key1 Is Nothing Then
                Dim key2 As RegistryKey = RalvoRix.Common.RegistryService.OpenLocalMachineSubKey("SOFTWARE", "ITE", exp)
                If key2 Is Nothing Then
                    ' Neither key exists, so the keys are created and this call reports not
                    ' expired.
                    RalvoRix.Common.RegistryService.CreateRalvoRixKeys(exp)
                    Return False
                Else
                    Dim FirstDate As Date = RalvoRix.Common.RegistryService.GetRalvoRixStartDate("ITE", exp)
                    Dim LastDate As Date = RalvoRix.Common.RegistryService.GetRalvoRixLastDate("ITE", exp)
                    ' A stored last date later than today ends the period at once, whatever the
                    ' day count.
                    If LastDate > Date.Today Then
                        Expired = True
                        Return True
                    End If
                    ' Example: if DiffDays returns 16, the period is over, while 15 still passes,
                    ' because the test is strictly greater than 15.
                    Dim NumberofDays As Double = RalvoRix.Common.DateTimeService.DiffDays(FirstDate, Date.Today, exp)
                    If NumberofDays > 15 Then
                        Expired = True
                        Return True
                    End If
                    Return False
                End If
            Else
                ' This branch passes "SPI" to the date helpers; otherwise it repeats the ITE
                ' checks step for step.
                Dim FirstDate As Date = RalvoRix.Common.RegistryService.GetRalvoRixStartDate("SPI", exp)
                Dim LastDate As Date = RalvoRix.Common.RegistryService.GetRalvoRixLastDate("SPI", exp)
                If LastDate > Date.Today Then
                    Expired = True
                    Return True
                End If
                Dim NumberofDays As Double = RalvoRix.Common.DateTimeService.DiffDays(FirstDate, Date.Today, exp)
                If NumberofDays > 15 Then
                    Expired = True
                    Return True
                End If
                Return False
            End If
        Catch ex As Exception
            ' Returning False here leaves Expired as it was, so a True from an earlier check still
            ' stands.
            Return False
        End Try
    End Function
End Class

Imports System.IO
Imports RalvoRix.Common
Imports RalvoRix.Data
Imports System.Security
Imports RalvoRix.Security
Imports RalvoRix.Xml
Imports RalvoRix.Enum.EnumerationService
Imports Xunit

''' <summary>
''' Validation, conversion, string, date/time, logging, crypto and XML services.
''' </summary>
Public Class CommonServicesTests
    Inherits TestBase

    ''' <summary>
    ''' Plain checks return False for bad input without writing to Errors, while ValidateRule
    ''' records each rule it fails, so the two groups are asserted against separate counts.
    ''' </summary>
    <Fact>
    Public Sub ValidationChecksValuesAndRules()
        Assert.True(ValidationService.IsEmail("jo@example.com", Errors))
        Assert.False(ValidationService.IsEmail("jo@", Errors))
        ' With 10 and 1 as the bounds, 10 itself passes and 11 fails, so the upper bound is
        ' inclusive.
        Assert.True(ValidationService.IsInRange(10, 10, 1, Errors))
        Assert.False(ValidationService.IsInRange(11, 10, 1, Errors))
        ' A length equal to the limit passes: "abc" has 3 characters against a maximum of 3.
        Assert.True(ValidationService.IsMaxLength("abc", 3, Errors))
        Assert.False(ValidationService.IsMinLength("ab", 3, Errors))
        Assert.True(ValidationService.IsNumeric("123", Errors))
        ' Only digits count as numeric, so the decimal point in "1.5" makes it fail.
        Assert.False(ValidationService.IsNumeric("1.5", Errors))
        Assert.True(ValidationService.IsLeapYear(2024, Errors))
        Assert.True(ValidationService.IsMatch("A-12", "^[A-Z]-\d+$", Errors))
        ' Nine digits come back split 5 and 4 around a hyphen, so this check returns the formatted
        ' code, not a Boolean.
        Assert.Equal("12345-6789", ValidationService.IsUSZip("123456789", Errors))
        ' None of the False results above added an entry.
        Assert.Equal(0, Errors.Count)

        Assert.True(ValidationService.ValidateRule(New DBRule(DBRuleEnum.MaxLength, 5), "short", Errors))
        ' 17 is below the minimum of 18, so the rule fails and one error is recorded.
        Assert.False(ValidationService.ValidateRule(New DBRule(DBRuleEnum.MinValue, 18), 17, Errors))
        ' The failure is stored as an ExceptionService carrying error number 1000.
        Assert.Equal(1000, CType(Errors(0), RalvoRix.Exception.ExceptionService).ErrorNumber)
        ' A rule that cannot be checked (no value for IsDate) is reported, not thrown.
        Assert.False(ValidationService.ValidateRule(New DBRule(DBRuleEnum.IsDate), Nothing, Errors))
        ' Two entries: the MinValue failure and the IsDate rule given Nothing.
        Assert.Equal(2, Errors.Count)
    End Sub

    <Fact>
    Public Sub ConversionConvertsAndReportsBadInput()
        ' The Date travels through Base64 as an object, so CDate is needed to compare what comes
        ' back.
        Dim encoded As String = ConversionService.ConvertToBase64String(New Date(2020, 5, 1), Errors)
        Assert.Equal(New Date(2020, 5, 1), CDate(ConversionService.ConvertFromBase64String(encoded, Errors)))
        Assert.Equal(42, ConversionService.ConvertStringToInteger("42", Errors))
        ' Dates are written as year-month-dayThour:minute:second, with no zone suffix.
        Assert.Equal("2020-05-01T00:00:00", ConversionService.ConvertDateToString(New Date(2020, 5, 1), Errors))
        ' Each double quote becomes a single quote.
        Assert.Equal("say 'hi'", ConversionService.CleanQuotes("say ""hi""", Errors))
        ' The round trip keeps both elements in order, with the line feed and the non-ASCII é
        ' intact.
        Assert.Equal({"a" & vbLf, "b" & ChrW(233)}, ConversionService.ConvertByteArrayToStringArray(ConversionService.ConvertStringArrayToByteArray({"a" & vbLf, "b" & ChrW(233)}, Errors), Errors))
        Assert.Equal(0, Errors.Count)

        ' Bad input both throws ArgumentException and leaves exactly one entry in Errors.
        Assert.Throws(Of ArgumentException)(Function() ConversionService.ConvertStringToInteger("x", Errors))
        Assert.Equal(1, Errors.Count)
    End Sub

    <Fact>
    Public Sub StringServiceCountsEncodesAndInserts()
        ' "a" occurs at positions 0 and 3 of "abcab".
        Assert.Equal(2, StringService.CountOccurrences("abcab", "a", Errors))
        ' The leading comma opens an empty first field, so ",a,b" counts as three delimited words.
        Assert.Equal(3, StringService.CountDelimitedWords(",a,b", ",", Errors))
        ' Leading, trailing and doubled spaces make no extra words.
        Assert.Equal(2, StringService.CountWords("  ab  cd ", Errors))
        ' The index is zero-based: "X" goes before the third character.
        Assert.Equal("abXcd", StringService.InsertString("abcd", "X", 2, Errors))
        ' EncodeAsBase64 returns bytes; these become Base64 text and then ASCII bytes, which is
        ' the form DecodeFromBase64 reads back to "hello".
        Dim bytes() As Byte = Text.Encoding.ASCII.GetBytes(Convert.ToBase64String(StringService.EncodeAsBase64("hello", Errors)))
        Assert.Equal("hello", StringService.DecodeFromBase64(bytes, Errors))
        ' 32 hex digits plus four hyphens.
        Assert.Equal(36, StringService.CreateGUIDAsString(Errors).Length)
        Assert.Equal(0, Errors.Count)
    End Sub

    <Fact>
    Public Sub DateTimeServiceMeasuresDifferences()
        Dim start As New Date(2024, 2, 1, 6, 0, 0)
        ' 36 hours is one and a half days, so fractions of a day are kept.
        Assert.Equal(1.5, DateTimeService.DiffDays(start, start.AddHours(36), Errors))
        ' Compared to six decimal places to absorb floating-point rounding.
        Assert.Equal(90.0, DateTimeService.DiffMinutes(start, start.AddMinutes(90), Errors), 6)
        ' Twenty days is about 2.86 weeks, yet 2.0 is expected, so only whole weeks count.
        Assert.Equal(2.0, DateTimeService.DiffWeeks(start, start.AddDays(20)))
        ' Spans crossing a minute (61) and an hour (3600) must still come back as exact seconds.
        For Each seconds As Double In {10, 61, 3600}
            Assert.Equal(seconds, DateTimeService.DiffSeconds(start, start.AddSeconds(seconds), Errors))
        Next
        ' The year given is a leap year, so February has 29 days.
        Assert.Equal(29, DateTimeService.DaysInMonth(2024, 2))
        ' The span falls one month short of three years, so only two full years count.
        Assert.Equal(2, DateTimeService.YearsBetweenDates(start, New Date(2027, 1, 1)))
    End Sub

    <Fact>
    Public Sub LoggingServiceWritesClearsAndDeletesALog()
        Dim logDir As String = Path.Combine(Folder, "eventlog")
        ' The "local:" form makes Mono's EventLog keep each log as a folder of files under logDir,
        ' so entries can be read straight from disk.
        Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", "local:" & logDir)
        Try
            LoggingService.LogEvent("RalvoRixLog", "Stock low", "Store", "Check", Diagnostics.EventLogEntryType.Warning, Errors)
            ' The first entry file must hold the class name and message passed to LogEvent.
            Dim entry As String = File.ReadAllText(Directory.GetFiles(Path.Combine(logDir, "RalvoRixLog"))(0))
            Assert.Contains("<ClassName>Store</ClassName>", entry)
            Assert.Contains("<Message>Stock low</Message>", entry)
            LoggingService.ClearLogEntries("RalvoRixLog", Errors)
            ' Clearing removes the .log entry files but leaves the folder, which DeleteLog then
            ' removes.
            Assert.Empty(Directory.GetFiles(Path.Combine(logDir, "RalvoRixLog"), "*.log"))
            LoggingService.DeleteLog("RalvoRixLog", Errors)
            Assert.False(Directory.Exists(Path.Combine(logDir, "RalvoRixLog")))
            Assert.True(Errors.Count = 0, Messages())
        Finally
            ' Reset in Finally so later tests get Mono's default event log even if an assertion
            ' fails.
            Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub CryptoEncryptsDecryptsAndHashes()
        ' The passphrase keys every call on this instance; the same instance encrypts and decrypts
        ' below.
        Dim crypto As New CryptoService("secret", Errors)
        Dim cipher As String = crypto.Encrypt("Top secret", True, Errors)
        Assert.NotEqual("Top secret", cipher)
        Assert.Equal("Top secret", crypto.Decrypt(cipher, True, Errors))
        ' A different passphrase cannot decrypt: Decrypt returns Nothing and records the failure
        ' rather than throwing.
        Assert.Null(New CryptoService("other", Errors).Decrypt(cipher, True, Errors))
        Assert.NotEmpty(Errors)
        Errors.Clear()

        Dim plain As New MemoryStream(Text.Encoding.ASCII.GetBytes("stream data"))
        ' The cipher bytes are copied into a fresh MemoryStream, so Decrypt reads from position
        ' zero.
        Dim decrypted As MemoryStream = crypto.Decrypt(New MemoryStream(crypto.Encrypt(plain, Errors).ToArray()), Errors)
        Assert.Equal("stream data", Text.Encoding.ASCII.GetString(decrypted.ToArray()))
        ' The encrypted stream is returned open, so it can be read as it is.
        Assert.Equal("stream data", Text.Encoding.ASCII.GetString(crypto.Decrypt(crypto.Encrypt(plain, Errors), Errors).ToArray()))

        Dim source As String = Path.Combine(Folder, "plain.txt")
        File.WriteAllText(source, "file data")
        Assert.True(crypto.Encrypt(source, Path.Combine(Folder, "cipher.bin"), Errors))
        Assert.True(crypto.Decrypt(Path.Combine(Folder, "cipher.bin"), Path.Combine(Folder, "back.txt"), Errors))
        ' The decrypted file can end in NUL padding, so trailing null characters are trimmed
        ' before comparing.
        Assert.Equal("file data", File.ReadAllText(Path.Combine(Folder, "back.txt")).TrimEnd(ControlChars.NullChar))
        ' Files longer than the new output keep none of their old bytes.
        File.WriteAllText(source, "new")
        File.WriteAllText(Path.Combine(Folder, "cipher.bin"), New String("x"c, 40))
        Assert.True(crypto.Encrypt(source, Path.Combine(Folder, "cipher.bin"), Errors))
        Assert.True(crypto.Decrypt(Path.Combine(Folder, "cipher.bin"), Path.Combine(Folder, "back.txt"), Errors))
        Assert.Equal("new", File.ReadAllText(Path.Combine(Folder, "back.txt")).TrimEnd(ControlChars.NullChar))

        ' The result has exactly the requested length.
        Assert.Equal(8, crypto.GeneratePassword(8, Errors).Length)
        ' The first vowel and the first consonant are drawn too.
        Dim password As String = crypto.GeneratePassword(1000, Errors)
        Assert.True(password.Contains("A") AndAlso password.Contains("B"), password)
        ' Expected value: SHA-1 over the UTF-16 (Encoding.Unicode) bytes of "abc", as hex without
        ' hyphens, compared without regard to case.
        Dim sha1 As Byte() = Cryptography.SHA1.Create().ComputeHash(Text.Encoding.Unicode.GetBytes("abc"))
        Assert.Equal(BitConverter.ToString(sha1).Replace("-", ""), crypto.GenerateHashString("abc", Errors), ignoreCase:=True)
        Assert.True(Errors.Count = 0, Messages())
    End Sub

    <Fact>
    Public Sub XmlServiceSerializesValidatesAndTransforms()
        Dim note As New Note With {.Title = "Hi", .Pages = 3}
        ' The string overloads work on XML text and take an instance whose type is the target of
        ' deserialisation.
        Dim xml As String = XmlService.Serialize(note, Errors)
        Assert.Equal("Hi", CType(XmlService.DeSerialize(xml, New Note, Errors), Note).Title)
        For Each format As SerialisationFormat In {SerialisationFormat.Xml, SerialisationFormat.Soap, SerialisationFormat.Binary}
            ' Each format writes its own file, named after the enum value, so the runs do not
            ' overwrite each other.
            Dim file As String = Path.Combine(Folder, "note." & format.ToString())
            XmlService.Serialize(file, note, format, Errors)
            Assert.Equal(3, CType(XmlService.DeSerialize(file, New Note, format, Errors), Note).Pages)
        Next
        ' Binary takes types that XmlSerializer refuses, such as a Hashtable.
        Dim table As New Hashtable From {{"a", 1}}
        XmlService.Serialize(Path.Combine(Folder, "table.bin"), table, SerialisationFormat.Binary, Errors)
        ' The table passed in only supplies the type; the value 1 must come back under key "a".
        Assert.Equal(1, CInt(CType(XmlService.DeSerialize(Path.Combine(Folder, "table.bin"), table, SerialisationFormat.Binary, Errors), Hashtable)("a")))
        ' A transfer command is stored with its update keys and the rules of its field mappings.
        Dim transfer As New DBTransferCommand
        transfer.UpdateKeys.Add(New DBUpdateKey("Id", "Id", DbType.Int32))
        Dim rules As New DBRuleCollection
        rules.Add(New DBRule(DBRuleEnum.MaxLength, 5))
        transfer.FieldMappings.Add(New DBFieldMapping("Name", "Name", rules, DbType.String))
        XmlService.Serialize(Path.Combine(Folder, "transfer.bin"), transfer, SerialisationFormat.Binary, Errors)
        transfer = CType(XmlService.DeSerialize(Path.Combine(Folder, "transfer.bin"), transfer, SerialisationFormat.Binary, Errors), DBTransferCommand)
        Assert.Equal("Id", transfer.UpdateKeys(0).UpdateSourceKey)
        Assert.Equal(5, transfer.FieldMappings(0).DBRules(0).Value)
        Assert.True(Errors.Count = 0, Messages())

        Dim xsd As String = Path.Combine(Folder, "note.xsd")
        ' The schema types Pages as xs:int, so only the file with "many" fails.
        File.WriteAllText(xsd, "<xs:schema xmlns:xs='http://www.w3.org/2001/XMLSchema'><xs:element name='Note'><xs:complexType><xs:sequence><xs:element name='Title' type='xs:string'/><xs:element name='Pages' type='xs:int'/></xs:sequence></xs:complexType></xs:element></xs:schema>")
        File.WriteAllText(Path.Combine(Folder, "good.xml"), "<Note><Title>Hi</Title><Pages>3</Pages></Note>")
        File.WriteAllText(Path.Combine(Folder, "bad.xml"), "<Note><Title>Hi</Title><Pages>many</Pages></Note>")
        Assert.True(XmlService.Validate(Path.Combine(Folder, "good.xml"), xsd, Errors))
        Assert.False(XmlService.Validate(Path.Combine(Folder, "bad.xml"), xsd, Errors))
        ' The schema failure is recorded once in Errors instead of being thrown.
        Assert.Equal(1, Errors.Count)

        Dim xsl As String = Path.Combine(Folder, "title.xsl")
        File.WriteAllText(xsl, "<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'><xsl:template match='/'><Heading><xsl:value-of select='Note/Title'/></Heading></xsl:template></xsl:stylesheet>")
        ' The stylesheet copies Note/Title into a Heading element; this overload returns the
        ' result as text.
        Assert.Contains("<Heading>Hi</Heading>", XmlService.Transform(Path.Combine(Folder, "good.xml"), xsl, Errors))
        ' With an output path, the same result is written to that file.
        XmlService.Transform(Path.Combine(Folder, "good.xml"), xsl, Path.Combine(Folder, "out.xml"), Errors)
        Assert.Contains("<Heading>Hi</Heading>", File.ReadAllText(Path.Combine(Folder, "out.xml")))
    End Sub
End Class

''' <summary>
''' The Binary and Soap formatters used above need this attribute; the public fields also make the
''' class readable by XmlSerializer.
''' </summary>
<Serializable()>
Public Class Note
    Public Title As String
    Public Pages As Integer
End Class

Imports System.Reflection

Public Class FileTests

    <Fact>
    Public Sub FileManagerWritesCopiesMovesAndDeletes()
        Dim root As String = Path.GetFullPath("files")
        ' Starts from an empty tree so existing files cannot change the results.
        If Directory.Exists(root) Then Directory.Delete(root, True)
        Dim source As String = FileManager.CreateDir(Path.Combine(root, "source")).FullName
        Dim target As String = FileManager.CreateDir(Path.Combine(root, "target")).FullName
        Dim first As String = Path.Combine(source, "a.txt")

        FileManager.WriteFile(first, "one")
        ' WriteFile throws IOException instead of overwriting a file that exists.
        Assert.Throws(Of IOException)(Sub() FileManager.WriteFile(first, "again"))
        Assert.True(FileManager.AppendToFile(first, "two"))
        ' Each write ends with a line break, so one write and one append give "one", newline,
        ' "two", newline.
        Assert.Equal("one" & Environment.NewLine & "two" & Environment.NewLine, FileManager.ReadFile(first))
        Assert.True(FileManager.OpenFileForWrite(Path.Combine(source, "b.txt"), "three"))
        ' CreateFile returns an open stream, which is closed before the copy.
        FileManager.CreateFile(Path.Combine(source, "c.txt")).Close()
        FileManager.CopyFiles(source, target)
        Assert.True(FileManager.CompareFiles(first, Path.Combine(target, "a.txt")))
        Assert.False(FileManager.CompareFiles(first, Path.Combine(target, "b.txt")))
        ' Comparing with a missing file throws FileNotFoundException instead of returning False.
        Assert.Throws(Of FileNotFoundException)(Function() FileManager.CompareFiles(first, Path.Combine(target, "none.txt")))
        Assert.True(FileManager.AppendToFile(first, "three"))
        Assert.True(FileManager.MoveFile(Path.Combine(target, "c.txt"), Path.Combine(target, "d.txt")))
        Assert.True(FileManager.FileExists(Path.Combine(target, "d.txt")))
        Assert.True(FileManager.DeleteFile(Path.Combine(target, "d.txt")))
        ' Without recursion, deleting a directory that still holds a.txt and b.txt returns False.
        Assert.False(FileManager.DeleteDir(target, False))
        Assert.True(FileManager.DeleteDir(target, True))
        FileManager.EraseDirectory(root)
        Assert.False(FileManager.DirExists(root))
        Assert.Equal(Directory.GetCurrentDirectory(), FileManager.GetCurrentAppDir())
    End Sub

    <Fact>
    Public Sub SplitCamelCaseWordKeepsCapitalRunsTogether()
        ' A run of capitals stays joined to the word that follows it: "XmlHTTPGatewayName" splits
        ' only before HTTP and before Name.
        Assert.Equal("Xml HTTPGateway Name", UtilityManager.SplitCamelCaseWord("XmlHTTPGatewayName"))
    End Sub

    <Fact>
    Public Sub XmlManagerTransformsAndSerialises()
        File.WriteAllText("names.xml", "<names><name>Ana</name></names>")
        ' The stylesheet's Greeting parameter defaults to 'Hi'.
        File.WriteAllText("names.xsl", "<xsl:stylesheet version=""1.0"" xmlns:xsl=""http://www.w3.org/1999/XSL/Transform""><xsl:output method=""text""/>" &
                          "<xsl:param name=""Greeting"" select=""'Hi'""/><xsl:template match=""/""><xsl:value-of select=""concat($Greeting, ' ', names/name)""/></xsl:template></xsl:stylesheet>")
        XmlManager.Transform("names.xml", "names.xsl", "plain.txt")
        Assert.Equal("Hi Ana", File.ReadAllText("plain.txt"))
        Dim arguments As New Xml.Xsl.XsltArgumentList
        arguments.AddParam("Greeting", "", "Hello")
        ' The argument list overrides the default, turning "Hi Ana" into "Hello Ana".
        XmlManager.Transform("names.xml", "names.xsl", "greeting.txt", arguments)
        Assert.Equal("Hello Ana", File.ReadAllText("greeting.txt"))

        XmlManager.Serialize("proxy.xml", New Proxy With {.Address = "http://proxy/"}, EnumerationManager.SerialisationFormatType.XML)
        Assert.Equal("http://proxy/", CType(XmlManager.DeSerialize("proxy.xml", New Proxy, EnumerationManager.SerialisationFormatType.XML), Proxy).Address)
        ' Deserialising a missing file returns Nothing rather than throwing.
        Assert.Null(XmlManager.DeSerialize("missing.xml", New Proxy, EnumerationManager.SerialisationFormatType.XML))
    End Sub

    <Fact>
    Public Sub EvaluationCheckIsOffAndCreatesTheTrialKeysOnFirstRun()
        Dim registry As String = Path.GetFullPath("registry")
        If Directory.Exists(registry) Then Directory.Delete(registry, True)
        ' MONO_REGISTRY_PATH sends Mono's registry to this folder, which was just emptied, so the
        ' checks start with no keys.
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", registry)
        Dim utility As Type = GetType(UtilityManager)
        ' Both checks are private shared methods and are reached through reflection.
        Assert.False(CBool(utility.GetMethod("IsEvaluation", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, Nothing)))
        Assert.False(CBool(utility.GetMethod("HasExpired", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, Nothing)))
        ' After the checks, SOFTWARE\ITE must exist, showing that the first run creates the trial
        ' keys.
        Assert.NotNull(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\ITE"))
    End Sub

End Class

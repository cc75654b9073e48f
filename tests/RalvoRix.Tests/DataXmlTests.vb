Imports System.Data
Imports System.IO
Imports RalvoRix.Data
Imports RalvoRix.Enum.EnumerationService
Imports Xunit

''' <summary>
''' DataService's XML export and import, and the XML-file provider (ProviderEnum.XML).
''' </summary>
Public Class DataXmlTests
    Inherits TestBase

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so this service and the inherited
    ''' Errors start fresh every time.
    ''' </summary>
    Private ReadOnly Data As New DataService

    ''' <summary>
    ''' Gathers the four settings each test varies; a test builds one command here and reuses it for
    ''' every call that follows.
    ''' </summary>
    Private Function Command(ByVal provider As ProviderEnum, ByVal connection As String, ByVal text As String, ByVal table As String) As DBSelectCommand
        Dim c As New DBSelectCommand
        c.ProviderType = provider
        c.ConnectionString = connection
        c.CommandText = text
        c.TableName = table
        Return c
    End Function

    <Fact>
    Public Sub ExportsAndImportsXmlAndSchema()
        Dim shop As String = Db("shop")
        Sql(shop, "CREATE TABLE Item(Id INTEGER, Name TEXT)")
        ' One insert binds both rows to the "?" markers in order, so row 0 is Pen, as the check
        ' after loading expects.
        Sql(shop, "INSERT INTO Item VALUES (?,?),(?,?)", 1, "Pen", 2, "Ink")
        Dim cmd As DBSelectCommand = Command(ProviderEnum.ODBC, shop, "SELECT * FROM Item", "Item")

        ' Ink is the second row, so this checks that every row is written as elements, not just
        ' the first.
        Assert.Contains("<Name>Ink</Name>", Data.GetXml(cmd, Errors))
        Assert.Contains("name=""Item""", Data.GetSchema(cmd, Errors))
        Dim xmlFile As String = Path.Combine(Folder, "items.xml")
        Dim xsdFile As String = Path.Combine(Folder, "items.xsd")
        ' IgnoreSchema leaves the schema out of the data file, so the schema is loaded into the
        ' empty DataSet first; reading with IgnoreSchema into a DataSet without the Item table
        ' would drop the rows.
        Assert.True(Data.SaveXml(cmd, xmlFile, XmlWriteMode.IgnoreSchema, Errors))
        Assert.True(Data.SaveSchema(cmd, xsdFile, Errors))

        Dim ds As New DataSet
        Assert.True(Data.LoadSchema(ds, xsdFile, Errors))
        Assert.True(Data.LoadXml(ds, XmlReadMode.IgnoreSchema, xmlFile, Errors))
        Assert.Equal("Pen", ds.Tables("Item").Rows(0)("Name"))
        Assert.Equal(0, Errors.Count)
    End Sub

    <Fact>
    Public Sub XmlProviderWritesAndReadsFilesInItsFolder()
        Dim source As New DataSet("Stock")
        Dim t As DataTable = source.Tables.Add("Item")
        t.Columns.Add("Id", GetType(Integer))
        t.Columns.Add("Name", GetType(String))
        t.Rows.Add(1, "Pen")
        ' The schema goes beside the data file the provider will write; the select below is
        ' expected to bring Id back as Integer, not as text.
        Data.SaveSchema(source, Path.Combine(Folder, "stock.xsd"), Errors)

        ' For the XML provider the connection string is the folder and the command text is the
        ' file's base name, so the update writes stock.xml there.
        Dim cmd As DBSelectCommand = Command(ProviderEnum.XML, Folder, "stock", "Item")
        Assert.True(Data.ExecuteUpdateCommand(cmd, source, Errors))
        Assert.True(File.Exists(Path.Combine(Folder, "stock.xml")))

        Dim read As DataSet = Data.ExecuteSelectCommand(cmd, Errors)
        Assert.Equal("Pen", read.Tables("Item").Rows(0)("Name"))
        Assert.Equal(GetType(Integer), read.Tables("Item").Columns("Id").DataType)

        Dim package As New DBSelectPackage
        package.Commands.Add(cmd)
        ' The package holds only this command, so the one written row is all it should return.
        Dim packed As DataSet = Data.ExecuteSelectPackage(package, Errors)
        Assert.Equal(1, packed.Tables("Item").Rows.Count)
        Assert.True(Errors.Count = 0, Messages())
    End Sub
End Class

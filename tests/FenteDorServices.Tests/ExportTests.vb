Imports System.Collections.Specialized

Public Class ExportTests

    ''' <summary>Customers with their Orders, related as the demo's search screens export them.</summary>
    Private Shared Function Northwind() As DataSet
        Dim data As New DataSet("Northwind")
        With data.Tables.Add("Customers")
            .Columns.Add("CustomerID")
            .Columns.Add("CompanyName")
            .Rows.Add("ALFKI", "Alfreds")
            .Rows.Add("ANATR", "Ana Trujillo")
        End With
        With data.Tables.Add("Orders")
            .Columns.Add("OrderID", GetType(Integer))
            .Columns.Add("CustomerID")
            .Rows.Add(10643, "ALFKI")
            .Rows.Add(10692, "ALFKI")
            .Rows.Add(10308, "ANATR")
        End With
        ' The relation makes Customers the parent and Orders the child on CustomerID, which every
        ' export below flattens.
        data.Relations.Add("CustomersOrders", data.Tables("Customers").Columns("CustomerID"), data.Tables("Orders").Columns("CustomerID"))
        Return data
    End Function

    <Fact>
    Public Sub TextXmlAndPrintableExportsFlattenTheRelation()
        Dim data As DataSet = Northwind()
        ' One line is written per child row, with parent columns first. The child's repeated
        ' CustomerID is renamed with the table name, giving CustomerIDOrders. ALFKI's 2 orders
        ' plus ANATR's 1 make 3 lines after the header, 4 in all.
        ExportManager.CreateTextFile(data, ExportManager.TextExportFormat.CommaDelimited, "export.csv", False)
        Dim lines As String() = File.ReadAllLines("export.csv")
        Assert.Equal({"CustomerID,CompanyName,OrderID,CustomerIDOrders", "ALFKI,Alfreds,10643,ALFKI"}, lines.Take(2))
        Assert.Equal(4, lines.Length)
        ExportManager.CreateTextFile(data, ExportManager.TextExportFormat.TabDelimited, "export.txt", False)
        ' Index 3 is the third data line, ANATR's only order.
        Assert.Equal("ANATR" & vbTab & "Ana Trujillo" & vbTab & "10308" & vbTab & "ANATR", File.ReadAllLines("export.txt")(3))
        ' The download returns the same text the file holds, with every line ending in NewLine.
        Assert.Equal(String.Join(Environment.NewLine, lines) & Environment.NewLine, ExportManager.DownloadAsText(data, ExportManager.TextExportFormat.CSV))
        data.Tables("Customers").Rows(0)("CompanyName") = "Alfreds, Futterkiste"
        ExportManager.CreateTextFile(data, ExportManager.TextExportFormat.CommaDelimited, "export.csv", False)
        ' A value containing a comma is wrapped in double quotes.
        Assert.Equal("ALFKI,""Alfreds, Futterkiste"",10643,ALFKI", File.ReadAllLines("export.csv")(1))

        ExportManager.CreateXml(data, "export.xml", False)
        Assert.Contains("<OrderID>10308</OrderID>", File.ReadAllText("export.xml"))
        Assert.Equal(data.GetXml(), ExportManager.DownloadAsXml(data))
        Dim printable As String = ExportManager.CreatePrintableVersion(data)
        ' Column captions are split at capitals, so CompanyName prints as "Company Name".
        Assert.Contains("<td>Company Name</td>", printable)
        Assert.Contains("<td>10692</td>", printable)
        Assert.DoesNotContain("</table'>", printable)
        ' Orders is added before Customers, so the printable export must not rely on the parent
        ' being the first table.
        Dim ordersFirst As New DataSet
        ordersFirst.Tables.Add(data.Tables("Orders").Copy())
        ordersFirst.Tables.Add(data.Tables("Customers").Copy())
        ordersFirst.Relations.Add("CustomersOrders", ordersFirst.Tables("Customers").Columns("CustomerID"), ordersFirst.Tables("Orders").Columns("CustomerID"))
        Assert.Contains("Value=""ANATR""", ExportManager.CreatePrintableVersion(ordersFirst))
    End Sub

    <Fact>
    Public Sub OfficeExportsWriteTablesAndPivotTables()
        Dim data As DataSet = Northwind()
        Dim pageFields As New StringCollection From {"CompanyName"}
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' Switches to a German culture to run the Office exports under a non-English culture; the
        ' assert further down checks they leave the thread's culture as set.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")

        ExportManager.CreateXLTable(data, Path.GetFullPath("export.xls"), True)
        Dim workbook As String = File.ReadAllText("export.xls")
        ' The spreadsheet is an HTML table captioned with the relation name, with the same
        ' flattened columns as the text export.
        Assert.Contains("<caption>CustomersOrders</caption><tr><td>CustomerID</td><td>CompanyName</td><td>OrderID</td><td>CustomerIDOrders</td></tr>", workbook)
        Assert.Contains("<td>ANATR</td><td>Ana Trujillo</td><td>10308</td>", workbook)

        ExportManager.CreateXLPivotTable(data, pageFields, Path.GetFullPath("pivot.xls"), True)
        Dim pivot As String = File.ReadAllText("pivot.xls")
        Assert.Contains("<caption>CustomersOrdersData</caption>", pivot)
        ' Each pivot row gives field, role and position: CompanyName, named in pageFields, is page
        ' field 1, and OrderID is row field 2.
        Assert.Contains("<td>CompanyName</td><td>xlPageField</td><td>1</td>", pivot)
        Assert.Contains("<td>OrderID</td><td>xlRowField</td><td>2</td>", pivot)

        ExportManager.CreateWordTable(data, Path.GetFullPath("export.doc"), True)
        Assert.Contains("<td>ALFKI</td><td>Alfreds</td><td>10692</td>", File.ReadAllText("export.doc"))

        Assert.Contains("<td>Alfreds</td>", ExportManager.DownloadAsExcelTable(data))
        Assert.Contains("xlRowField", ExportManager.DownloadAsXLPivotTable(data, pageFields))
        ' The Word download is a MIME document, so it begins with the MIME-Version header.
        Assert.StartsWith("MIME-Version: 1.0", ExportManager.DownloadAsWordTable(data))
        Assert.Equal("de-DE", Threading.Thread.CurrentThread.CurrentCulture.Name)
        Threading.Thread.CurrentThread.CurrentCulture = culture
    End Sub

End Class

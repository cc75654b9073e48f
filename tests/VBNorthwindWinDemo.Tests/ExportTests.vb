''' <summary>
''' The "Export As" buttons of the search screens, on a search result the test makes. (The entry
''' screens export through GetExportDataset, which reads through OleDb/Jet.)
''' </summary>
Public Class ExportTests

    <Fact>
    Public Sub SearchResultExportsToEveryFormat()
        Using screen As New Screen("DATENT")
            For Each search As Form In New Form() {New CustomersSearchForm, New Global.ProductsSearchForm}
                ' Replaces the private SearchDataset with two rows; the column types come from the
                ' first row: String, Integer, String.
                Screen.SetField(search, "SearchDataset", Screen.Result("CustomerID,ProductID,CompanyName", {"ALFKI", 1, "Alfreds Futterkiste"}, {"ANATR", 2, "Ana Trujillo"}))
                ' Each entry holds the button to click, the file the Save As dialog gets, and the
                ' text the written file must contain.
                For Each export As String() In {
                        ({"btnExportCSV", "export.txt", "ALFKI,1,Alfreds Futterkiste"}),
                        ({"btnExportTab", "export.txt", "ANATR" & vbTab & "2" & vbTab & "Ana Trujillo"}),
                        ({"btnExportXLtable", "export.xls", "<td>Alfreds Futterkiste</td>"}),
                        ({"btnExportPivotTable", "export.xls", "ANATR"}),
                        ({"btnExportToWord", "export.doc", "<td>Ana Trujillo</td>"}),
                        ({"btnXML", "export.xml", "<CustomerID>ANATR</CustomerID>"})}
                    ' The timer types this full path into the Save As dialog.
                    screen.SaveAs = Path.GetFullPath(export(1))
                    ' Deleting first keeps a file left by an earlier format or screen from passing
                    ' the check, since the file names repeat.
                    File.Delete(screen.SaveAs)
                    Screen.Run(search, export(0) & "_Click")
                    Assert.Contains(export(2), File.ReadAllText(screen.SaveAs))
                Next
                search.Dispose()
            Next
        End Using
    End Sub

End Class

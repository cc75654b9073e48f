''' <summary>Re-Generate on the code window: the active generated document is made again.</summary>
Public Class RegenerateTests

    ''' <summary>
    ''' Each case gives the project, the class named in the marker header, the template, the
    ''' definition, the file the first run writes and the menu item that writes it.
    ''' </summary>
    <Theory, InlineData("Shop.vbproj", "BLClass", "\VB.NET\BusinessLayer\BLClass.XSL", "Orders", "BusinessLayer/Orders.vb", "mnuGenerateBLParentClass"),
             InlineData("Shop.csproj", "WinMainForm", "\CSharp\Win\WinMainForm.XSL", "WinMainForm", "WinMainFormClass.cs", "mnuGenerateMDI")>
    Public Sub RegenerateRewritesTheActiveDocumentThroughTheGeneratorItNames(ByVal Project As String, ByVal Target As String, ByVal Template As String, ByVal Definition As String, ByVal Item As String, ByVal MenuItem As String)
        Using Host As New AddinHost
            Host.Solution(Project)
            ' The first output carries the datasource, project and class markers, and {Name}
            ' becomes the definition's name. The written file therefore ends with "first Orders"
            ' or "first WinMainForm".
            Host.Template(Template, "' <datasource>" & Definition & "</datasource>" & vbLf & "' <project>AddinTests</project>" & vbLf & "' <class>" & Target & "</class>" & vbLf &
                                    "' <overwrite_me>Y</overwrite_me> <overwrite_ui>Y</overwrite_ui>" & vbLf & "first {Name}")
            Host.Templates(Template.Replace(".XSL", "Designer.XSL"))
            If Definition = "Orders" Then Host.SelectNode("Projects", "AddinTests", "Data Entry", "Orders") Else Host.SelectNode("Projects", "Miscellenous", Definition)
            Host.Menu(MenuItem)
            ' The second template has no markers, so regeneration can only learn its generator
            ' from the markers already in the written file.
            Host.Template(Template, "second {Name}")
            ' Opening the file makes it the active document that the code window command acts on.
            Host.Dte.ItemOperations.OpenFile(Path.Combine(Host.Work, "Shop", Item))
            Host.Reply(DialogResult.Yes)
            Host.Dte.ExecuteCommand("FenteDorAddin.Connect.FenteDorWindowMenu")
            AddinHost.Pump()
            Assert.Equal("second " & Definition, Host.Text("Shop/" & Item))
            ' overwrite_me Y makes the add-in ask before replacing the file. That question is the
            ' only message, and the queued Yes answers it.
            Assert.Contains("Do you want to overwrite", Host.Said.Single())
        End Using
    End Sub

    <Fact>
    Public Sub RegeneratingAClassMergesItsMarkedRegionsAndKeepsTheOthers()
        Using Host As New AddinHost
            Host.Solution("Shop.vbproj")
            ' overwrite_me N keeps the whole file from being replaced. The Private Variables
            ' region may be replaced through overwrite_private_variables Y, Load through overwrite
            ' Y, and Kept is marked overwrite N.
            Host.Template("\VB.NET\BusinessLayer\BLClass.XSL", String.Join(vbLf, New String() {
                "' <overwrite_me>N</overwrite_me> <overwrite_private_variables>Y</overwrite_private_variables>", "Public Class Orders",
                "    #Region ""Private Variables""", "    Private m{Name} As Integer", "    #End Region",
                "    ''' <summary>", "    ''' </summary>", "    ''' <overwrite>Y</overwrite>", "    Public Function Load() As Integer", "        Return {Name}.Count", "    End Function", "    ''' <end_overwrite>",
                "    ''' <summary>", "    ''' </summary>", "    ''' <overwrite>N</overwrite>", "    Public Function Kept() As Integer", "        Return {Name}.Size", "    End Function", "    ''' <end_overwrite>",
                "End Class"}))
            Host.SelectNode("Projects", "AddinTests", "Data Entry", "Orders")
            Host.Menu("mnuGenerateBLParentClass")
            ' Renaming Orders to Sales in the definition tells the parts apart: replaced parts now
            ' read Sales, and kept parts still read Orders.
            Host.Definition("AddinTests/DataEntry/Orders.xml", File.ReadAllText(Path.Combine(AddinHost.DemoDir, "DataEntry/Orders.xml")).Replace("<Name>Orders</Name>", "<Name>Sales</Name>"))
            Host.Menu("mnuGenerateBLParentClass")
            Dim Merged As String = Host.Text("Shop/BusinessLayer/Orders.vb")
            ' Traced through: the region becomes mSales and Load returns Sales.Count, while Kept
            ' still returns Orders.Size. No message appears because the file is merged rather than
            ' overwritten.
            Assert.Contains("Private mSales As Integer", Merged)
            Assert.DoesNotContain("mOrders", Merged)
            Assert.Contains("Return Sales.Count", Merged)
            Assert.Contains("Return Orders.Size", Merged)
            Assert.Empty(Host.Said)
        End Using
    End Sub

    <Fact>
    Public Sub RegeneratingACSharpClassAddsItsNewRegion()
        Using Host As New AddinHost
            Host.Solution("Shop.csproj")
            ' Head ends with an end_overwrite marker and an empty line, so a later region can
            ' follow before the closing brace.
            Dim Head As String = String.Join(vbLf, New String() {"// <overwrite_me>N</overwrite_me>", "#region ""Class Header Comments""", "#endregion", "public class Orders", "{",
                                                                 "    private class Criteria", "    {", "    }", "    //<end_overwrite>", ""})
            Host.Template("\CSharp\BusinessLayer\BLClass.XSL", Head & "}")
            Host.SelectNode("Projects", "AddinTests", "Data Entry", "Orders")
            Host.Menu("mnuGenerateBLParentClass")
            ' The new Totals region is absent from the written file. The merge has to add it,
            ' rendered as "int OrdersCount;".
            Host.Template("\CSharp\BusinessLayer\BLClass.XSL", Head & "    #region ""Totals""" & vbLf & "    int {Name}Count;" & vbLf & "    #endregion" & vbLf & "}")
            Host.Menu("mnuGenerateBLParentClass")
            Assert.Contains("int OrdersCount;", Host.Text("Shop/BusinessLayer/Orders.cs"))
        End Using
    End Sub
End Class

''' <summary>
''' Each layer's menu items in the explorer: the definition goes through the item's template and
''' the output lands in its item of the open solution (VB into a .vbproj, C# into a .csproj).
''' </summary>
Public Class GenerateTests

    ''' <summary>
    ''' Each case runs once per language. The project file's extension picks the language of the
    ''' opened solution, and Ext is the extension the generated files must carry.
    ''' </summary>
    <Theory, InlineData("VB.NET", "Shop.vbproj", ".vb"), InlineData("CSharp", "Shop.csproj", ".cs")>
    Public Sub DataLayerItemsWriteTheirClassesIntoTheDataLayerFolder(ByVal Lang As String, ByVal Project As String, ByVal Ext As String)
        Using Host As New AddinHost
            Host.Solution(Project)
            ' Template paths start at the language folder, such as "\VB.NET\DataLayer\". The
            ' assertions expect each written file to hold the path of the template that made it, a
            ' space, then the definition's name.
            Dim T As String = "\" & Lang & "\DataLayer\"
            Host.Templates(T & "DLClass.XSL", T & "DLLookupClass.XSL", T & "DLLoginClass.XSL")
            ' The menu command that follows acts on whichever node is selected at that moment, so
            ' each SelectNode has to come before its Menu.
            Host.SelectNode("Projects", "AddinTests", "Data Entry", "Orders")
            Host.Menu("mnuGenerateDLCode")
            Host.SelectNode("Projects", "AddinTests", "Lookup", "Categories")
            Host.Menu("mnuGenerateLookup")
            Host.SelectNode("Projects", "AddinTests", "Login", "Users")
            Host.Menu("mnuGenerateLoginClass")
            ' Output names differ from definition names: Orders gives DLOrders, the Categories
            ' lookup gives CategoriesList, and the Users login goes to DLLogin rather than
            ' DLUsers.
            Assert.Equal(T & "DLClass.XSL Orders", Host.Text("Shop/DataLayer/DLOrders" & Ext))
            Assert.Equal(T & "DLLookupClass.XSL Categories", Host.Text("Shop/DataLayer/CategoriesList" & Ext))
            Assert.Equal(T & "DLLoginClass.XSL Users", Host.Text("Shop/DataLayer/DLLogin" & Ext))
        End Using
    End Sub

    <Theory, InlineData("VB.NET", "Shop.vbproj", ".vb"), InlineData("CSharp", "Shop.csproj", ".cs")>
    Public Sub BusinessLayerItemsWriteTheParentChildCollectionAndSecurityClasses(ByVal Lang As String, ByVal Project As String, ByVal Ext As String)
        Using Host As New AddinHost
            Host.Solution(Project)
            Dim T As String = "\" & Lang & "\BusinessLayer\"
            Host.Templates(T & "BLClass.XSL", T & "BLChildCollectionClass.XSL", T & "BLIdentityClass.XSL", T & "BLPrincipalClass.XSL")
            Host.SelectNode("Projects", "AddinTests", "Data Entry", "Orders")
            For Each Item As String In New String() {"mnuGenerateBLParentClass", "mnuGenerateBLChildClasses", "mnuGenerateBLCollectionClasses"}
                Host.Menu(Item)
            Next
            Host.SelectNode("Projects", "AddinTests", "Login", "Users")
            Host.Menu("mnuGenerateBLIdentityClass")
            Host.Menu("mnuGenerateBLPrincipalClass")
            Assert.Equal(T & "BLClass.XSL Orders", Host.Text("Shop/BusinessLayer/Orders" & Ext))
            ' The parent template also serves the child. The child item renders BLClass.XSL with
            ' the name OrderLine, while the collection file OrderLines comes from
            ' BLChildCollectionClass.XSL with the parent's name Orders.
            Assert.Equal(T & "BLClass.XSL OrderLine", Host.Text("Shop/BusinessLayer/OrderLine" & Ext))
            Assert.Equal(T & "BLChildCollectionClass.XSL Orders", Host.Text("Shop/BusinessLayer/OrderLines" & Ext))
            ' The identity and principal classes land at the project root rather than in
            ' BusinessLayer. They take fixed file names, not the definition's name.
            Assert.Equal(T & "BLIdentityClass.XSL Users", Host.Text("Shop/ApplicationIdentity" & Ext))
            Assert.Equal(T & "BLPrincipalClass.XSL Users", Host.Text("Shop/ApplicationPrincipal" & Ext))
        End Using
    End Sub

    ''' <summary>
    ''' Designer is the spelling of the data entry form's designer template, and here both languages
    ''' use lower case.
    ''' </summary>
    <Theory, InlineData("VB.NET", "Shop.vbproj", ".vb", "designer"), InlineData("CSharp", "Shop.csproj", ".cs", "designer")>
    Public Sub WindowsItemsWriteEachFormWithItsDesignerAndTheConfig(ByVal Lang As String, ByVal Project As String, ByVal Ext As String, ByVal Designer As String)
        Using Host As New AddinHost
            Host.Solution(Project)
            Dim T As String = "\" & Lang & "\Win\"
            Host.Templates(T & "WinSearchForm.XSL", T & "WinSearchFormDesigner.XSL", T & "WinDataEntryForm.XSL", T & "WinDataEntryForm" & Designer & ".XSL",
                           T & "WinMainForm.XSL", T & "WinMainFormDesigner.XSL", T & "WinLoginForm.XSL", T & "WinLoginFormDesigner.XSL")
            Host.SelectNode("Projects", "AddinTests", "Data Entry", "Orders")
            Host.Menu("mnuGenerateSearchForm")
            Host.Menu("mnuGenerateDataEntryForm")
            ' Each pair is a node under Miscellenous and the command that generates from it. These
            ' nodes sit one level higher than the data entry ones, so SelectNode gets three names
            ' instead of four.
            For Each Item As String() In New String()() {New String() {"WinMainForm", "mnuGenerateMDI"}, New String() {"WinLoginForm", "mnuGenerateWinLoginForm"}, New String() {"WinConfig", "mnuGenerateWinConfig"}}
                Host.SelectNode("Projects", "Miscellenous", Item(0))
                Host.Menu(Item(1))
            Next
            ' Search and data entry forms take the definition's name with a Search or Entry
            ' suffix. Each code file gets a .Designer partner made from the matching Designer
            ' template.
            Assert.Equal(T & "WinSearchForm.XSL Orders", Host.Text("Shop/OrdersSearch" & Ext))
            Assert.Equal(T & "WinSearchFormDesigner.XSL Orders", Host.Text("Shop/OrdersSearch.Designer" & Ext))
            Assert.Equal(T & "WinDataEntryForm.XSL Orders", Host.Text("Shop/OrdersEntry" & Ext))
            Assert.Equal(T & "WinDataEntryForm" & Designer & ".XSL Orders", Host.Text("Shop/OrdersEntry.Designer" & Ext))
            ' Miscellaneous forms are named after the node plus Class, so WinMainForm gives
            ' WinMainFormClass.Designer. The main form is checked by its designer file and the
            ' login form by its code file.
            Assert.Equal(T & "WinMainFormDesigner.XSL WinMainForm", Host.Text("Shop/WinMainFormClass.Designer" & Ext))
            Assert.Equal(T & "WinLoginForm.XSL WinLoginForm", Host.Text("Shop/WinLoginFormClass" & Ext))
            ' No template is registered for the config item. The check only needs the definition's
            ' Name element to appear in App.config.
            Assert.Contains("<Name>WinConfig</Name>", Host.Text("Shop/App.config"))
        End Using
    End Sub

    ''' <summary>
    ''' Both languages' pages are read under Site/. Designer differs here because the C# data entry
    ''' designer template is spelled with a capital D.
    ''' </summary>
    <Theory, InlineData("VB.NET", "Site/", ".vb", "designer"), InlineData("CSharp", "Site.cs/", ".cs", "Designer")>
    Public Sub WebItemsWriteEachPageWithItsCodeAndTheSiteFiles(ByVal Lang As String, ByVal Site As String, ByVal Ext As String, ByVal Designer As String)
        Using Host As New AddinHost
            Host.Solution(Site)
            Dim T As String = "\" & Lang & "\Web\"
            For Each Page As String In New String() {"WebSearchForm", "WebPrintForm", "WebLoginForm", "WebMasterPage"}
                Host.Templates(T & Page & ".XSL", T & Page & "Designer.XSL")
            Next
            Host.Templates(T & "WebDataEntryForm.XSL", T & "WebDataEntryForm" & Designer & ".XSL", T & "WebGlobal.XSL")
            Host.SelectNode("Projects", "AddinTests", "Data Entry", "Orders")
            Host.Menu("mnuGenerateWebSearchForm")
            Host.Menu("mnuGenerateWebDataEntryForm")
            For Each Item As String() In New String()() {New String() {"WebPrintForm", "mnuGenerateWebPrintPage"}, New String() {"WebLoginForm", "mnuGenerateWebLoginForm"},
                                                           New String() {"WebMasterPage", "mnuGenerateWebMasterPage"}, New String() {"WebConfig", "mnuGenerateWebConfig"},
                                                           New String() {"WebGlobal", "mnuGenerateWebGlobal"}, New String() {"WebSiteMap", "mnuGenerateWebSiteMap"}}
                Host.SelectNode("Projects", "Miscellenous", Item(0))
                Host.Menu(Item(1))
            Next
            ' On the web the Designer template writes the markup page itself. So OrdersSearch.aspx
            ' holds the designer output, and OrdersSearch.aspx.vb or .aspx.cs holds the code
            ' template's output.
            Assert.Equal(T & "WebSearchForm.XSL Orders", Host.Text("Site/OrdersSearch.aspx" & Ext))
            Assert.Equal(T & "WebSearchFormDesigner.XSL Orders", Host.Text("Site/OrdersSearch.aspx"))
            Assert.Equal(T & "WebDataEntryForm" & Designer & ".XSL Orders", Host.Text("Site/OrdersEntry.aspx"))
            ' Miscellaneous pages use the same node-plus-Class naming. The master page ends in
            ' .master, and the global file ends in .asax and comes from its single WebGlobal
            ' template.
            Assert.Equal(T & "WebPrintForm.XSL WebPrintForm", Host.Text("Site/WebPrintFormClass.aspx" & Ext))
            Assert.Equal(T & "WebLoginFormDesigner.XSL WebLoginForm", Host.Text("Site/WebLoginFormClass.aspx"))
            Assert.Equal(T & "WebMasterPageDesigner.XSL WebMasterPage", Host.Text("Site/WebMasterPageClass.master"))
            Assert.Equal(T & "WebGlobal.XSL WebGlobal", Host.Text("Site/WebGlobalClass.asax"))
            ' Like App.config, Web.config and Web.sitemap are only checked for the definition's
            ' Name element.
            Assert.Contains("<Name>WebConfig</Name>", Host.Text("Site/Web.config"))
            Assert.Contains("<Name>WebSiteMap</Name>", Host.Text("Site/Web.sitemap"))
        End Using
    End Sub

    <Fact>
    Public Sub AMasterPageWithItsCodeNestedUnderItIsWrittenAgain()
        Using Host As New AddinHost
            ' EnvDTE collections are indexed from 1, so Item(1) is the solution's only project,
            ' the Site web site.
            Dim Site As EnvDTE.Project = Host.Solution("Site/").Projects.Item(1)
            ' The code file is added to the master page's own ProjectItems, so it is nested below
            ' the page rather than beside it.
            Site.ProjectItems.AddFromTemplate("MasterPage.zip", "WebMasterPageClass.master").ProjectItems.AddFromTemplate("Class.zip", "WebMasterPageClass.master.vb")
            ' The existing code file carries overwrite_me set to Y, which lets the generator
            ' replace it once the overwrite question is answered.
            File.WriteAllText(Path.Combine(Host.Work, "Site/WebMasterPageClass.master.vb"), "' <overwrite_me>Y</overwrite_me>")
            Host.Dte.ExecuteCommand("Window.CloseAllDocuments")
            Dim T As String = "\VB.NET\Web\"
            Host.Templates(T & "WebMasterPage.XSL", T & "WebMasterPageDesigner.XSL")
            Host.SelectNode("Projects", "Miscellenous", "WebMasterPage")
            ' Reply queues the answer for the next message box, here the overwrite question that
            ' the existing file raises. It must be queued before the command that shows it.
            Host.Reply(DialogResult.Yes)
            Host.Menu("mnuGenerateWebMasterPage")
            ' The nested code file must now hold the fresh WebMasterPage.XSL output instead of the
            ' marker line.
            Assert.Equal(T & "WebMasterPage.XSL WebMasterPage", Host.Text("Site/WebMasterPageClass.master.vb"))
        End Using
    End Sub

    <Theory, InlineData("VB.NET", ".vbproj", ".vb", "/"), InlineData("CSharp", ".csproj", ".cs", ".cs/")>
    Public Sub GenerateAllLayersAsksWhichProjectIsWhichThenWritesEachLayerIntoItsProject(ByVal Lang As String, ByVal Kind As String, ByVal Ext As String, ByVal Site As String)
        Using Host As New AddinHost
            ' With Win, Site, BL and DL all open, the add-in asks through the Project Selection
            ' dialog which project takes each layer.
            Host.Solution("Win" & Kind, "Site" & Site, "BL" & Kind, "DL" & Kind)
            GenerateAllTemplates(Host, Lang)
            ' The dialog handler is registered before the menu command, because the dialog opens
            ' during that command.
            AnswerProjectSelection(Host)
            Host.SelectNode("Projects", "AddinTests", "Data Entry", "Orders")
            Host.Menu("mnuGenerateCode")
            ' Said records what the add-in showed. A single entry, the project dialog, means no
            ' other message box appeared.
            Assert.StartsWith("Project Selection", Host.Said.Single())
            ' The choice is written back into the definition file, as the DL project of the data
            ' layer.
            Assert.Contains("<DLProject Name=""DL"" Type=""DLProject"" />", File.ReadAllText(Path.Combine(AddinHost.DemoDir, "DataEntry/Orders.xml")))
            ' Only the tail of each file is pinned. Each layer is looked up in its own project
            ' folder.
            Assert.EndsWith("DLClass.XSL Orders", Host.Text("DL/DLOrders" & Ext))
            Assert.EndsWith("DLClass.XSL OrderLine", Host.Text("DL/DLOrderLine" & Ext))
            Assert.EndsWith("BLClass.XSL OrderLine", Host.Text("BL/OrderLine" & Ext))
            Assert.EndsWith("BLChildCollectionClass.XSL Orders", Host.Text("BL/OrderLines" & Ext))
            Assert.EndsWith("WinDataEntryForm.XSL Orders", Host.Text("Win/OrdersEntry" & Ext))
            Assert.EndsWith("WebSearchForm.XSL Orders", Host.Text("Site/OrdersSearch.aspx" & Ext))
        End Using
    End Sub

    ''' <summary>The templates that Generate All reads for a data entry definition in that language.</summary>
    Private Shared Sub GenerateAllTemplates(ByVal Host As AddinHost, ByVal Lang As String)
        ' Both "WebDataEntryFormdesigner" and "WebDataEntryFormDesigner" are listed so that one
        ' list serves both languages, whose web designer templates differ only in that capital.
        For Each Name As String In New String() {"DataLayer\DLClass", "BusinessLayer\BLClass", "BusinessLayer\BLChildCollectionClass", "Win\WinSearchForm", "Win\WinSearchFormDesigner", "Win\WinDataEntryForm",
                                                 "Win\WinDataEntryFormdesigner", "Web\WebSearchForm", "Web\WebSearchFormDesigner", "Web\WebDataEntryForm", "Web\WebDataEntryFormdesigner", "Web\WebDataEntryFormDesigner"}
            Host.Templates("\" & Lang & "\" & Name & ".XSL")
        Next
    End Sub

    ''' <summary>The Project Selection dialog gets the projects BL, DL, Win and Site for their layers.</summary>
    Private Shared Sub AnswerProjectSelection(ByVal Host As AddinHost)
        ' Answer gets the dialog handed to it once it opens. Each pair is a combo box name and the
        ' project name to select in it.
        Host.Answer(Sub(Dialog)
                        For Each Role As String() In New String()() {New String() {"cboBLProject", "BL"}, New String() {"cbDLProject", "DL"}, New String() {"cboWinProject", "Win"}, New String() {"cboWebProject", "Site"}}
                            AddinHost.Find(Of ComboBox)(Dialog, Role(0)).SelectedItem = Role(1)
                        Next
                        ' Clicking OK closes the dialog with these selections so that the
                        ' generation goes on.
                        AddinHost.Find(Of Button)(Dialog, "OK_Button").PerformClick()
                    End Sub)
    End Sub

    <Fact>
    Public Sub GenerateAllInTheNextSolutionWritesNoLayerIntoThePreviousOne()
        Using Host As New AddinHost
            GenerateAllTemplates(Host, "VB.NET")
            ' A one-project solution gets no answer registered, yet Generate All writes into
            ' Shop/DataLayer.
            Host.Solution("Shop.vbproj")
            Host.SelectNode("Projects", "AddinTests", "Data Entry", "Orders")
            Host.Menu("mnuGenerateCode")
            Assert.EndsWith("DLClass.XSL Orders", Host.Text("Shop/DataLayer/DLOrders.vb"))

            ' After the switch, every layer has to go to the new projects. The assertions look in
            ' DL, BL and Win, none of which the first solution had.
            Host.Solution("Win.vbproj", "Site/", "BL.vbproj", "DL.vbproj")
            AnswerProjectSelection(Host)
            Host.SelectNode("Projects", "AddinTests", "Data Entry", "Orders")
            Host.Menu("mnuGenerateCode")
            Assert.EndsWith("DLClass.XSL Orders", Host.Text("DL/DLOrders.vb"))
            Assert.EndsWith("BLClass.XSL OrderLine", Host.Text("BL/OrderLine.vb"))
            Assert.EndsWith("WinDataEntryForm.XSL Orders", Host.Text("Win/OrdersEntry.vb"))
        End Using
    End Sub

    <Fact>
    Public Sub AWebPageGoesIntoTheChosenSiteThoughAnotherSiteHasAPageOfThatName()
        Using Host As New AddinHost
            ' Old and Site are two web sites in one solution, and Projects.Item also accepts a
            ' project name, as in Item("Old") below.
            Dim Sln As EnvDTE80.Solution2 = Host.Solution("Win.vbproj", "Old/", "Site/", "BL.vbproj", "DL.vbproj")
            Host.Templates("\VB.NET\Web\WebLoginForm.XSL", "\VB.NET\Web\WebLoginFormDesigner.XSL")
            ' Old gets a page with exactly the name the login form generator writes, with its own
            ' content.
            Sln.Projects.Item("Old").ProjectItems.AddFromTemplate("WebForm.zip", "WebLoginFormClass.aspx")
            File.WriteAllText(Path.Combine(Host.Work, "Old/WebLoginFormClass.aspx"), "old page")
            AnswerProjectSelection(Host)
            Host.SelectNode("Projects", "Miscellenous", "WebLoginForm")
            Host.Menu("mnuGenerateWebLoginForm")
            ' The first run lands in Site, the site chosen in the dialog, with the designer output
            ' in the .aspx.
            Assert.Equal("\VB.NET\Web\WebLoginFormDesigner.XSL WebLoginForm", Host.Text("Site/WebLoginFormClass.aspx"))
            ' Made again, the site's own page is found: with no overwrite marker it is kept.
            Host.Dte.ExecuteCommand("Window.CloseAllDocuments")
            File.WriteAllText(Path.Combine(Host.Work, "Site/WebLoginFormClass.aspx"), "edited page")
            Host.Menu("mnuGenerateWebLoginForm")
            Assert.Equal("edited page", Host.Text("Site/WebLoginFormClass.aspx"))
            Assert.Equal("old page", Host.Text("Old/WebLoginFormClass.aspx"))
        End Using
    End Sub

    <Fact>
    Public Sub OverwritingTheSiteMapRewritesTheSiteMapAndNotTheActiveDocument()
        Using Host As New AddinHost
            Host.Solution("Site/")
            Host.SelectNode("Projects", "Miscellenous", "WebSiteMap")
            Host.Menu("mnuGenerateWebSiteMap")
            ' The replaced definition is expected back verbatim in Web.sitemap, so the sitemap is
            ' the definition's own text.
            Host.Definition("Miscelleneous/WebSiteMap.xml", "<siteMap><siteMapNode title=""Orders"" /></siteMap>")
            ' Opening Default.aspx makes it the active document while the command runs.
            Host.Dte.ItemOperations.OpenFile(Path.Combine(Host.Work, "Site/Default.aspx"))
            ' Yes answers the overwrite question that the existing Web.sitemap raises.
            Host.Reply(DialogResult.Yes)
            Host.Menu("mnuGenerateWebSiteMap")
            Assert.Equal("<siteMap><siteMapNode title=""Orders"" /></siteMap>", Host.Text("Site/Web.sitemap"))
            ' Once Default.aspx is active again, selecting all of it must give empty text. That
            ' would fail had the sitemap been written into the active document.
            Host.Dte.ItemOperations.OpenFile(Path.Combine(Host.Work, "Site/Default.aspx")).Activate()
            Host.Dte.ActiveDocument.Selection.SelectAll()
            Assert.Equal(String.Empty, Host.Dte.ActiveDocument.Selection.Text)
        End Using
    End Sub

    <Fact>
    Public Sub StoredProceduresAreRunOnTheDefinitionsSqlServer()
        Using Host As New AddinHost
            Host.Solution("Shop.vbproj")
            Host.Templates("\VB.NET\DataLayer\StoredProcedures.XSL")
            Host.SelectNode("Projects", "AddinTests", "Data Entry", "Orders")
            ' OK answers the one message box the command shows, and Assert.Single checks that no
            ' other one appeared.
            Host.Reply(DialogResult.OK)
            Host.Menu("mnuGenerateStoredProcedures")
            ' The script goes to temp.txt in the projects folder and holds the template path and
            ' the definition name.
            Assert.Equal("\VB.NET\DataLayer\StoredProcedures.XSL Orders", File.ReadAllText(Path.Combine(AddinHost.ProjectsDir, "temp.txt")))
            Assert.Single(Host.Said)
        End Using
    End Sub
End Class

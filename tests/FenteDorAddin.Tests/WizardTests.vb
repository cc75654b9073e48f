Imports FenteDor.Wizard

''' <summary>The explorer's toolbar: the solution wizard, opening a solution and the wizard (FenteDor.Wizard).</summary>
Public Class WizardTests

    <Fact>
    Public Sub NewSolutionWizardCreatesTheSolutionWithItsProjectAndCode()
        ' Everything the test drives goes through one AddinHost, which lives only for this Using
        ' block.
        Using Host As New AddinHost
            ' Registers each of the nine VB.NET templates the Windows wizard reads. The asserts
            ' below expect every generated file to hold its template path followed by a name, for
            ' example "\VB.NET\DataLayer\DLClass.XSL Orders".
            For Each Name As String In New String() {"DataLayer\DLClass", "BusinessLayer\BLClass", "BusinessLayer\BLChildCollectionClass", "Win\WinSearchForm", "Win\WinSearchFormDesigner",
                                                     "Win\WinDataEntryForm", "Win\WinDataEntryFormdesigner", "Win\WinMainForm", "Win\WinMainFormDesigner"}
                Host.Templates("\VB.NET\" & Name & ".XSL")
            Next
            ' Toolbar clicks the explorer button with this name, so names such as bntNewSolution
            ' must match the toolbar exactly.
            Host.Toolbar("bntNewSolution")
            ' The wizard pages appear in a fixed order: ApplicationTypeForm, then
            ' WinApplicationForm, then DataSourcesForm. Each page is looked up only after the
            ' previous page's Next click.
            Dim Kind As Form = AddinHost.Page("ApplicationTypeForm")
            ' Choosing optWin is what makes the next page WinApplicationForm.
            AddinHost.Find(Of RadioButton)(Kind, "optWin").Checked = True
            AddinHost.Find(Of Button)(Kind, "btnNext").PerformClick()
            Dim Names As Form = AddinHost.Page("WinApplicationForm")
            ' The solution goes under Host.Work, so the full-path assert at the end can be built
            ' from the same folder.
            AddinHost.Find(Of TextBox)(Names, "txtSolutionPath").Text = Host.Work
            AddinHost.Find(Of TextBox)(Names, "txtSolutionName").Text = "Shop"
            AddinHost.Find(Of TextBox)(Names, "txtWinName").Text = "ShopWin"
            AddinHost.Find(Of Button)(Names, "btnNext").PerformClick()
            Dim Sources As Form = AddinHost.Page("DataSourcesForm")
            ' Checks the "Data Entry" folder under the first project node of trvFrom. The Orders
            ' and OrderLine code asserted below comes from that folder.
            AddinHost.Find(Of TreeView)(Sources, "trvFrom").Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Data Entry").Checked = True
            AddinHost.Find(Of Button)(Sources, "bntFinish").PerformClick()
            ' Pump runs before the asserts so that work queued by the Finish click has finished.
            AddinHost.Pump()
            Assert.Equal(Path.Combine(Host.Work, "Shop.sln"), Host.Dte.Solution.FullName)
            ' The solution file must name the project and give its path relative to the solution
            ' folder.
            Assert.Contains("""ShopWin"", ""ShopWin\ShopWin.vbproj""", Host.Text("Shop.sln"))
            Assert.Contains("<StartupObject>ShopWin.MainForm</StartupObject>", Host.Text("ShopWin/ShopWin.vbproj"))
            ' The entry form's file name is the table name plus "Entry", so Orders becomes
            ' OrdersEntry.vb.
            Assert.Equal("\VB.NET\Win\WinDataEntryForm.XSL Orders", Host.Text("ShopWin/OrdersEntry.vb"))
            ' The data-layer class takes a DL prefix and goes in the DataLayer folder, while
            ' business classes keep the plain table name.
            Assert.Equal("\VB.NET\DataLayer\DLClass.XSL Orders", Host.Text("ShopWin/DataLayer/DLOrders.vb"))
            Assert.Equal("\VB.NET\BusinessLayer\BLClass.XSL OrderLine", Host.Text("ShopWin/BusinessLayer/OrderLine.vb"))
            Assert.Equal("\VB.NET\Win\WinMainForm.XSL WinMainForm", Host.Text("ShopWin/WinMainFormClass.vb"))
            ' Finishing also writes the new Windows project back into the definition file in the
            ' demo directory.
            Assert.Contains("<WinProject Name=""ShopWin""", File.ReadAllText(Path.Combine(AddinHost.DemoDir, "DataEntry/Orders.xml")))
            ' Said records messages shown to the user, so an empty list means the run raised no
            ' message.
            Assert.Empty(Host.Said)
            ' None of the wizard pages may stay visible once Finish is done.
            Assert.DoesNotContain(Application.OpenForms.Cast(Of Form), Function(f) f.Visible AndAlso (TypeOf f Is FenteDorAddin.ApplicationTypeForm OrElse TypeOf f Is FenteDorAddin.DataSourcesForm))
            ' The picker's tree of every project types each definition by its folder.
            Dim All As New TreeView
            ' LoadDataSources is reached by reflection on GlobalModule and invoked with no target
            ' object. It fills the given TreeView with every project.
            GetType(FenteDorAddin.Connect).Assembly.GetType("FenteDorAddin.GlobalModule").GetMethod("LoadDataSources", New Type() {GetType(TreeView)}).Invoke(Nothing, New Object() {All})
            ' Goes from project node AddinTests to its folder nodes and then to their
            ' DataSourceNode children, keyed by text. ToDictionary throws if two folders hold a
            ' definition with the same text.
            Dim Kinds As Dictionary(Of String, FenteDorAddin.DataSourceNode.NodeEnum) = All.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "AddinTests").Nodes.Cast(Of TreeNode).SelectMany(Function(f) f.Nodes.Cast(Of FenteDorAddin.DataSourceNode)).ToDictionary(Function(n) n.Text, Function(n) n.NodeType)
            ' Categories sits in the Lookup folder and Users is expected to be a Login node, so
            ' each definition's type follows its folder.
            Assert.Equal(FenteDorAddin.DataSourceNode.NodeEnum.Lookup, Kinds("Categories"))
            Assert.Equal(FenteDorAddin.DataSourceNode.NodeEnum.Login, Kinds("Users"))
        End Using
    End Sub

    <Fact>
    Public Sub OpenSolutionOpensTheChosenSolutionWithItsProjects()
        Using Host As New AddinHost
            ' Builds a solution holding the project Shop and a folder entry "Site/", which the
            ' asserts below treat as a web site project.
            Host.Solution("Shop.vbproj", "Site/")
            Dim Chosen As String = Path.Combine(Host.Work, "Shop.sln")
            ' Another solution is open first, which shows that btnOpen replaces it with the chosen
            ' one.
            Host.Dte.Solution.Create(Path.Combine(Host.Work, "Other"), "Other")
            ' Answer handles the next dialog. It picks the first control whose type is exactly
            ' ComboBox, excluding derived types, and whose text is empty, then types the path and
            ' clicks Open.
            Host.Answer(Sub(Dialog)
                            Dialog.Controls.OfType(Of ComboBox).First(Function(c) c.GetType Is GetType(ComboBox) AndAlso c.Text = String.Empty).Text = Chosen
                            Dialog.Controls.OfType(Of Button).First(Function(b) b.Text = "Open").PerformClick()
                        End Sub)
            Host.Toolbar("btnOpen")
            Assert.Equal(Chosen, Host.Dte.Solution.FullName)
            ' Projects are listed in solution order: Shop, then Site.
            Assert.Equal(New String() {"Shop", "Site"}, Host.Dte.Solution.Projects.Cast(Of EnvDTE.Project).Select(Function(p) p.Name).ToArray())
            ' The designer file must stay nested under its form.
            Assert.NotNull(Host.Dte.Solution.Projects.Item("Shop").ProjectItems.Item("Form1.vb").ProjectItems.Item("Form1.Designer.vb"))
            Assert.Equal("Visual Basic", Host.Dte.Solution.Projects.Item("Site").Properties.Item("CurrentWebsiteLanguage").Value)
        End Using
    End Sub

    <Fact>
    Public Sub ProjectDataSourceAndTableItemsStartTheWizardOfTheirKind()
        Using Host As New AddinHost
            Dim Started As New List(Of String)
            ' Start clicks, waits for the first page (ConnectionBuilderForm), records the shared
            ' Program.WizardType and Program.ProjectName, and closes the page so the next click
            ' can open a new wizard.
            Dim Start As Action(Of Action) = Sub(Click)
                                                 Click()
                                                 Dim First As Form = AddinHost.Page("ConnectionBuilderForm")
                                                 Started.Add(Program.WizardType.ToString & " " & Program.ProjectName)
                                                 First.Close()
                                             End Sub
            ' With only the Projects root selected, ProjectName is empty, which is why the first
            ' two entries end in a space.
            Host.SelectNode("Projects")
            Start(Sub() Host.Toolbar("bntNewProject"))
            Start(Sub() Host.Toolbar("btnTableWizard"))
            ' Selecting a definition inside AddinTests sets the project name for the actions that
            ' follow.
            Host.SelectNode("Projects", "AddinTests", "Data Entry", "Orders")
            Start(Sub() Host.Menu("mnuAddDataSOurce"))
            Start(Sub() Host.Toolbar("btnTableWizard"))
            Start(Sub() Host.Toolbar("btnNewCommand"))
            Host.SelectNode("Projects")
            Start(Sub() Host.Menu("mnuNew"))
            Host.SelectNode("Projects", "AddinTests", "Lookup", "Categories")
            ' Properties on a Lookup definition starts the Datasource wizard.
            Start(Sub() Host.Menu("mnuProperties"))
            ' The expected list includes mnuNew on the root recording "Project AddinTests", so the
            ' project name chosen earlier is still set for that start.
            Assert.Equal(New String() {"Project ", "Table ", "Datasource AddinTests", "Table AddinTests", "Datasource AddinTests", "Project AddinTests", "Datasource AddinTests"}, Started.ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub ExpiredTrialStopsTheToolbarBeforeItsAction()
        Using Host As New AddinHost
            ' The trial key without its dates (ITE): the trial counts as expired.
            Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE").DeleteSubKeyTree("ITE", False)
            ' An empty TORVITOR key under SOFTWARE is created for the evaluation check to find.
            Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\TORVITOR").Close()
            Try
                ' Replies OK to the expiry message box so it cannot block the toolbar click.
                Host.Reply(DialogResult.OK)
                Host.Toolbar("bntNewProject")
                Assert.Equal("FenteDor: The evaluation copy of FenteDor has expired. Please contact the vendor.", Host.Said.Single())
                ' The New Project wizard's first page must not open once the trial is found
                ' expired.
                Assert.DoesNotContain(Application.OpenForms.Cast(Of Form), Function(f) f.GetType.Name = "ConnectionBuilderForm")
            Finally
                ' Removes the key even when an assert fails, so later tests are not treated as
                ' expired.
                Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE").DeleteSubKeyTree("TORVITOR", False)
            End Try
        End Using
    End Sub
End Class

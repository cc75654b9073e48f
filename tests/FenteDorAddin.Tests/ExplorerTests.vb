''' <summary>The FenteDor Explorer's tree of definitions and what its menu does to the files.</summary>
Public Class ExplorerTests

    <Fact>
    Public Sub TreeListsTheDefinitionsAndReloadsWhenAFileIsAdded()
        Using Host As New AddinHost
            Dim Project As TreeNode = Host.SelectNode("Projects", "AddinTests")
            ' Sorted before comparing, so only the set of category nodes is checked, not their
            ' order; the DataEntry folder shows as "Data Entry".
            Assert.Equal(New String() {"Data Entry", "Login", "Lookup", "SQL"}, Project.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).OrderBy(Function(t) t).ToArray())
            ' A SQL node's text drops the extension, while its Tag still holds the path of the
            ' .sql file.
            Assert.Equal("Orders.sql", Path.GetFileName(Host.SelectNode("Projects", "AddinTests", "SQL", "Orders").Tag.ToString))
            Assert.Equal("WinMainForm", Host.SelectNode("Projects", "Miscellenous", "WinMainForm").Text)
            Host.SelectNode("Templates", "CSharp")
            ' The new file is written directly to disk, outside the add-in, so only the explorer's
            ' file watcher can bring it into the tree.
            File.WriteAllText(Path.Combine(AddinHost.DemoDir, "DataEntry/Customers.xml"), "<DataSource><Name>Customers</Name></DataSource>")
            Dim Waited As Integer = 0
            ' The path is looked up again on every pass because a reload may rebuild the nodes;
            ' 100 passes of Pump, each sleeping 5 × 10 ms, give about five seconds. Running out of
            ' passes does not fail here; SelectNode below throws if Customers never appeared.
            While Waited < 100 AndAlso Not Host.Tree.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "AddinTests").Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Data Entry").Nodes.Cast(Of TreeNode).Any(Function(n) n.Text = "Customers")
                AddinHost.Pump()
                Waited += 1
            End While
            Host.SelectNode("Projects", "AddinTests", "Data Entry", "Customers")
        End Using
    End Sub

    <Fact>
    Public Sub AMalformedDefinitionLeavesTheTreeShowing()
        ' Written before the host starts so the tree's first load meets the bad file; Definition
        ' is not used, so Dispose would not remove it, hence the Finally.
        Dim Broken As String = Path.Combine(AddinHost.ProjectsDir, "Miscelleneous/Broken.xml")
        File.WriteAllText(Broken, "<Broken>")
        Try
            Using Host As New AddinHost
                Assert.True(Host.Tree.Nodes(0).IsVisible)
            End Using
        Finally
            File.Delete(Broken)
        End Try
    End Sub

    <Fact>
    Public Sub OpenShowsTheDefinitionInTheEditor()
        Using Host As New AddinHost
            Host.SelectNode("Projects", "AddinTests", "Lookup", "Categories")
            ' Menu also fails if the item is disabled or a dialog went unanswered.
            Host.Menu("mnuOpen")
            Host.Dte.ActiveDocument.Selection.SelectAll()
            Assert.Contains("<LPClass ClassName=""CategoriesList"">", Host.Dte.ActiveDocument.Selection.Text)
        End Using
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheDefinitionOrTheWholeFolder()
        Using Host As New AddinHost
            Host.SelectNode("Projects", "AddinTests", "Login", "Users")
            ' Queued before the click because the confirmation is modal: the responder timer
            ' answers it while the click is still running.
            Host.Reply(DialogResult.Yes)
            Host.Menu("mnuDeleteCommand")
            Assert.False(File.Exists(Path.Combine(AddinHost.DemoDir, "Login/Users.xml")))
            ' Selecting a category node instead of a definition makes the same command delete the
            ' whole folder.
            Host.SelectNode("Projects", "AddinTests", "SQL")
            Host.Reply(DialogResult.Yes)
            Host.Menu("mnuDeleteCommand")
            Assert.False(Directory.Exists(Path.Combine(AddinHost.DemoDir, "SQL")))
        End Using
    End Sub

    <Fact>
    Public Sub RenameSavesTheDefinitionUnderItsNewName()
        Using Host As New AddinHost
            Host.SelectNode("Projects", "AddinTests", "Lookup", "Categories")
            Host.Answer(Sub(Box)
                                 ' Searches the dialog's controls and their direct children for
                                 ' the first TextBox, which takes the new name.
                                 Box.Controls.Cast(Of Control).SelectMany(Function(c) c.Controls.Cast(Of Control).Concat({c})).OfType(Of TextBox).First().Text = "Groups"
                                 Box.DialogResult = DialogResult.OK
                             End Sub)
            Host.Menu("mnuRenameCommand")
            Assert.False(File.Exists(Path.Combine(AddinHost.DemoDir, "Lookup/Categories.xml")))
            ' The new file must also carry the new name inside, not just under a new file name.
            Assert.Contains("<Name>Groups</Name>", File.ReadAllText(Path.Combine(AddinHost.DemoDir, "Lookup/Groups.xml")))
        End Using
    End Sub
End Class

Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Loads the add-in into the Visual Studio stand-in, as examples/AddinHost does, with a project
''' "AddinTests" of definitions in the Projects folder beside the add-in. Dialogs are answered by the
''' test through Answer. Dispose closes the host and removes what the test made.
''' </summary>
Friend NotInheritable Class AddinHost
    Implements IDisposable

    Public Shared ReadOnly AddinDir As String = Path.GetDirectoryName(GetType(FenteDorAddin.Connect).Assembly.Location)
    Public Shared ReadOnly ProjectsDir As String = Path.Combine(AddinDir, "Projects")
    Public Shared ReadOnly DemoDir As String = Path.Combine(ProjectsDir, "AddinTests")
    Public ReadOnly Dte As New EnvDTE80.DTE2
    Public ReadOnly Addin As New FenteDorAddin.Connect
    Public ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "addin-" & Guid.NewGuid.ToString("N"))
    Public ReadOnly Said As New List(Of String)
    Public ReadOnly Unanswered As New List(Of String)
    Private ReadOnly Answers As New Queue(Of Action(Of Form))
    Private ReadOnly Responder As New Timer With {.Interval = 50}
    Private ReadOnly Saved As New Dictionary(Of String, String)

    Shared Sub New()
        ' The trial dates go to a registry of the test's own, which starts empty as on a new machine.
        If Directory.Exists(Path.Combine(AddinDir, "registry")) Then Directory.Delete(Path.Combine(AddinDir, "registry"), True)
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(AddinDir, "registry"))
        Environment.SetEnvironmentVariable("MONO_MANAGED_WATCHER", "1")
    End Sub

    Public Sub New()
        ' Each test is a new session: the add-in's module state starts empty, as in a new process.
        FenteDor.Wizard.Program.ProjectName = String.Empty
        For Each f As FieldInfo In GetType(FenteDorAddin.Connect).Assembly.GetType("FenteDorAddin.GlobalModule").GetFields(BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
            If Not f.IsLiteral AndAlso Not f.FieldType.IsValueType AndAlso f.FieldType IsNot GetType(String) Then f.SetValue(Nothing, Nothing)
        Next
        Directory.CreateDirectory(Work)
        For Each Folder As String In New String() {"Miscelleneous", "AddinTests\DataEntry", "AddinTests\Lookup", "AddinTests\Login", "AddinTests\SQL"}
            Directory.CreateDirectory(Path.Combine(ProjectsDir, Folder.Replace("\", "/")))
        Next
        Directory.CreateDirectory(Path.Combine(AddinDir, "Templates/VB.NET"))
        Directory.CreateDirectory(Path.Combine(AddinDir, "Templates/CSharp"))
        Definition("AddinTests/DataEntry/Orders.xml", "<DataSource><Name>Orders</Name><Provider>SQLServer</Provider>" &
                   "<ConnectionString>Server=127.0.0.1,9;Connect Timeout=2;Database=Northwind</ConnectionString><DLClass ClassName=""DLOrders"">" &
                   "<SelectCommand><CommandType>Table</CommandType><ObjectName>Orders</ObjectName><CommandText>Orders</CommandText><Parameters><Parameter Name=""@OrderID"" /></Parameters></SelectCommand>" &
                   "</DLClass><BLClass ClassName=""Orders"" /><SearchScreenClass ClassName=""OrdersSearch"" /><DataEntryFormClass ClassName=""OrdersEntry"" />" &
                   "<ChildDataSources><ChildDataSource CollectionClassName=""OrderLines"" ChildClassName=""OrderLine""><Name>OrderLine</Name></ChildDataSource></ChildDataSources></DataSource>")
        Definition("AddinTests/DataEntry/OrderLine.xml", "<DataSource><Name>OrderLine</Name><DLClass ClassName=""DLOrderLine"" /><BLClass ClassName=""OrderLine"" /></DataSource>")
        Definition("AddinTests/Lookup/Categories.xml", "<Lookup><Name>Categories</Name><LPClass ClassName=""CategoriesList""><Connection><Provider>SQLServer</Provider>" &
                   "<DataSource>dbserver</DataSource><Database>Northwind</Database><UserID>sa</UserID></Connection></LPClass></Lookup>")
        Definition("AddinTests/Login/Users.xml", "<LoginDataSource><Name>Users</Name><DLClass ClassName=""DLLogin"" /></LoginDataSource>")
        Definition("AddinTests/SQL/Orders.sql", "select 1")
        For Each Misc As String In New String() {"WinMainForm", "WinLoginForm", "WinConfig", "WebLoginForm", "WebMasterPage", "WebPrintForm", "WebConfig", "WebGlobal", "WebSiteMap"}
            Definition("Miscelleneous/" & Misc & ".xml", "<" & Misc & " ClassName=""" & Misc & "Class""><Name>" & Misc & "</Name></" & Misc & ">")
        Next
        AddHandler Responder.Tick, AddressOf Respond
        Responder.Start()
        Addin.OnConnection(Dte, Extensibility.ext_ConnectMode.ext_cm_Startup, New EnvDTE.AddIn("FenteDorAddin.Connect", Addin), Nothing)
        Pump()
    End Sub

    ''' <summary>Writes a file under Projects, keeping what was there to restore it at the end.</summary>
    Public Sub Definition(ByVal RelativePath As String, ByVal Content As String)
        Keep(Path.Combine(ProjectsDir, RelativePath))
        File.WriteAllText(Path.Combine(ProjectsDir, RelativePath), Content)
    End Sub

    ''' <summary>
    ''' Puts a stylesheet at each template path (as the add-in names it, e.g. "\VB.NET\Win\X.XSL")
    ''' that writes its own path and the definition's Name, so a test sees which template made
    ''' what landed where.
    ''' </summary>
    Public Sub Templates(ByVal ParamArray Names() As String)
        For Each Name As String In Names
            Template(Name, Name & " {Name}")
        Next
    End Sub

    ''' <summary>A stylesheet that writes Text, with {Name} standing for the definition's Name.</summary>
    Public Sub Template(ByVal Name As String, ByVal Text As String)
        Dim Target As String = Path.Combine(AddinDir, "Templates" & Name.Replace("\", "/"))
        Keep(Target)
        Directory.CreateDirectory(Path.GetDirectoryName(Target))
        File.WriteAllText(Target, "<xsl:stylesheet version=""1.0"" xmlns:xsl=""http://www.w3.org/1999/XSL/Transform""><xsl:output method=""text"" /><xsl:template match=""/""><xsl:text>" &
                          Security.SecurityElement.Escape(Text).Replace("{Name}", "</xsl:text><xsl:value-of select=""/*/Name"" /><xsl:text>") & "</xsl:text></xsl:template></xsl:stylesheet>")
    End Sub

    Private Sub Keep(ByVal FilePath As String)
        If Not Saved.ContainsKey(FilePath) Then Saved.Add(FilePath, If(File.Exists(FilePath), File.ReadAllText(FilePath), Nothing))
    End Sub

    ''' <summary>The FenteDor Explorer tool window's control.</summary>
    Public ReadOnly Property Explorer() As UserControl
        Get
            Return CType(Application.OpenForms.Cast(Of Form).First(Function(f) f.Text = "FenteDor Explorer").Controls(0), UserControl)
        End Get
    End Property

    Public ReadOnly Property Tree() As TreeView
        Get
            Return CType(Explorer.Controls.Find("trrwDataSources", True)(0), TreeView)
        End Get
    End Property

    ''' <summary>Selects the tree node at a path of node texts, e.g. "Projects", "AddinTests", "Data Entry", "Orders".</summary>
    Public Function SelectNode(ByVal ParamArray Texts() As String) As TreeNode
        Dim Nodes As TreeNodeCollection = Tree.Nodes
        Dim Node As TreeNode = Nothing
        For Each Text As String In Texts
            Node = Nodes.Cast(Of TreeNode).First(Function(n) n.Text = Text)
            Nodes = Node.Nodes
        Next
        Tree.SelectedNode = Node
        Return Node
    End Function

    ''' <summary>Opens the tree's context menu, as a right click does, and clicks an item of it.</summary>
    Public Sub Menu(ByVal ItemName As String)
        Dim Context As ContextMenuStrip = Explorer.ContextMenuStrip
        Context.Show(Explorer, 10, 10)
        Dim Item As ToolStripItem = Context.Items.Cast(Of ToolStripItem).Concat(Context.Items.OfType(Of ToolStripMenuItem).SelectMany(Function(m) m.DropDownItems.Cast(Of ToolStripItem))).First(Function(i) i.Name = ItemName)
        Dim Enabled As Boolean = Item.Enabled
        Context.Close()
        Assert.True(Enabled, ItemName & " is disabled")
        Item.PerformClick()
        Pump()
        Assert.Empty(Unanswered)
    End Sub

    Public Sub Toolbar(ByVal ButtonName As String)
        ' A click on a button raises the bar's ItemClicked (PerformClick does not, on Mono).
        Dim Bar As ToolStrip = CType(Explorer.Controls.Find("ToolStrip1", True)(0), ToolStrip)
        GetType(ToolStrip).GetMethod("OnItemClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Bar, New Object() {New ToolStripItemClickedEventArgs(Bar.Items(ButtonName))})
        Pump()
        Assert.Empty(Unanswered)
    End Sub

    ''' <summary>The next dialog gets this action, which closes it.</summary>
    Public Sub Answer(ByVal Action As Action(Of Form))
        Answers.Enqueue(Action)
    End Sub

    Public Sub Reply(ByVal Result As DialogResult)
        Answer(Sub(Box) Box.DialogResult = Result)
    End Sub

    ''' <summary>Notes the text of each dialog; one that the test did not answer is cancelled.</summary>
    Private Sub Respond(ByVal sender As Object, ByVal e As EventArgs)
        Dim Dialog As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Modal)
        If Dialog Is Nothing Then Exit Sub
        Dim Message As FieldInfo = Dialog.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Said.Add(Dialog.Text & ": " & If(Message Is Nothing, String.Empty, CStr(Message.GetValue(Dialog))))
        If Answers.Count > 0 Then
            Answers.Dequeue()(Dialog)
        Else
            Unanswered.Add(Said(Said.Count - 1))
            Dialog.DialogResult = DialogResult.Cancel
        End If
    End Sub

    ''' <summary>The shown form (a wizard page) of that class.</summary>
    Public Shared Function Page(ByVal TypeName As String) As Form
        Return Application.OpenForms.Cast(Of Form).First(Function(f) f.GetType.Name = TypeName AndAlso f.Visible)
    End Function

    Public Shared Function Find(Of T As Control)(ByVal Parent As Control, ByVal Name As String) As T
        Return CType(Parent.Controls.Find(Name, True)(0), T)
    End Function

    Public Shared Sub Pump()
        For i As Integer = 1 To 5
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Next
    End Sub

    ''' <summary>A solution in the test's folder with projects made from the host's templates.</summary>
    Public Function Solution(ByVal ParamArray Projects() As String) As EnvDTE80.Solution2
        Dim Sln As EnvDTE80.Solution2 = Dte.Solution
        Sln.Create(Work, "Shop")
        For Each Spec As String In Projects
            ' "Name.vbproj" or "Name.csproj" (BL and DL are class libraries, the others Windows
            ' applications with layer folders), "Name/" or "Name.cs/" for a web site.
            Dim Lang As String = If(Spec.EndsWith(".csproj") OrElse Spec.EndsWith("cs/"), "CSharp", "VisualBasic")
            Dim Name As String = Spec.Split("."c, "/"c)(0)
            If Spec.EndsWith("/") Then
                Sln.AddFromTemplate(Sln.GetProjectTemplate("WebApplication.zip", "Web\" & Lang), Path.Combine(Work, Name), Name)
            ElseIf Name = "BL" OrElse Name = "DL" Then
                Sln.AddFromTemplate(Sln.GetProjectTemplate("ClassLibrary.zip", Lang), Path.Combine(Work, Name), Name)
            Else
                Dim p As EnvDTE.Project = Sln.AddFromTemplate(Sln.GetProjectTemplate("WindowsApplication.zip", Lang), Path.Combine(Work, Name), Name)
                p.ProjectItems.AddFolder("BusinessLayer")
                p.ProjectItems.AddFolder("DataLayer")
            End If
        Next
        Sln.SaveAs(Path.Combine(Work, "Shop.sln"))
        Return Sln
    End Function

    Public Function Text(ByVal RelativePath As String) As String
        Return File.ReadAllText(Path.Combine(Work, RelativePath))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Responder.Dispose()
        ' The explorer's file watcher is not among its components, so it outlives the window; the
        ' host process would end here, so it is stopped with it.
        CType(Explorer.GetType.GetField("_DataSourceWatcher", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Explorer), FileSystemWatcher).Dispose()
        Addin.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, Nothing)
        Dte.Quit()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            f.Close()
        Next
        Pump()
        For Each Kept As KeyValuePair(Of String, String) In Saved
            If Kept.Value Is Nothing Then File.Delete(Kept.Key) Else File.WriteAllText(Kept.Key, Kept.Value)
        Next
        If Directory.Exists(DemoDir) Then Directory.Delete(DemoDir, True)
        Directory.Delete(Work, True)
    End Sub
End Class

''' <summary>
''' The add-in's own templates (FenteDorAddin/Templates) over definitions in the wizard's format,
''' through the add-in in the Visual Studio stand-in.
''' </summary>
Public Class TemplateTests

    ''' <summary>
    ''' Every definition below shares this SQL Server connection, and Connect Timeout=2 limits a
    ''' connection attempt to two seconds.
    ''' </summary>
    Private Const Connection As String = "<Connection><Provider>SQLServer</Provider><ConnectionString>Server=127.0.0.1,9;Connect Timeout=2;Database=Northwind</ConnectionString></Connection>"

    ''' <summary>The shipped files of Projects\Miscelleneous, which the host replaces while it runs.</summary>
    Private Shared ReadOnly Misc As Dictionary(Of String, String) = Directory.GetFiles(Path.Combine(AddinHost.ProjectsDir, "Miscelleneous")).ToDictionary(Function(f) Path.GetFileName(f), Function(f) File.ReadAllText(f))

    Private Shared Function Param(ByVal Column As String, ByVal Type As String, ByVal SqlType As String) As String
        Return "<Parameter Name=""@" & Column & """ SqlDataType=""" & SqlType & """ NetDataType=""System." & Type & """ Size=""10"" SourceColumn=""" & Column & """ FieldMapping=""m" & Column & """ Direction=""Input"" />"
    End Function

    ''' <summary>
    ''' Builds a SelectCommand, InsertCommand and so on, always over the Orders table. With no
    ''' parameters, as for Search, the Parameters element stays empty.
    ''' </summary>
    Private Shared Function Command(ByVal Kind As String, ByVal Text As String, ByVal ParamArray Params() As String) As String
        Return "<" & Kind & "Command><CommandText>" & Text & "</CommandText><CommandType>Table</CommandType><ObjectName>Orders</ObjectName><TableBaseName>Orders</TableBaseName>" &
               "<Parameters>" & String.Join("", Params) & "</Parameters></" & Kind & "Command>"
    End Function

    ''' <summary>
    ''' A data entry, a lookup and a login definition over the host's own (so the explorer has their nodes
    ''' already), and the shipped files of Projects\Miscelleneous.
    ''' </summary>
    Private Shared Sub Definitions(ByVal Host As AddinHost, Optional ByVal ShipNameLength As Integer = 40)
        ' Each row holds a column's name, its .NET type, its SQL type and the control it gets on
        ' the data entry form.
        Dim Columns()() As String = {New String() {"OrderID", "Int32", "Int", "TextBox"}, New String() {"EmployeeID", "Int32", "Int", "ComboBox"},
                                     New String() {"OrderDate", "DateTime", "DateTime", "DateTimePicker"}, New String() {"Shipped", "Boolean", "Bit", "CheckBox"},
                                     New String() {"ShipName", "String", "NVarChar", "TextBox"}}
        Dim Mappings, Controls As String
        ' Only the String column, ShipName, gets ShipNameLength as its MaxLength, and every other
        ' column gets -1.
        Mappings = String.Concat(Columns.Select(Function(c) "<Mapping ColumnName=""" & c(0) & """ PropertyName=""" & c(0) & """ PrivateField=""m" & c(0) & """ DataType=""System." & c(1) & """>" &
                                                    "<BusinessRules AllowNull=""false"" MaxLength=""" & If(c(1) = "String", ShipNameLength, -1) & """ /></Mapping>"))
        ' Control names join column and control type, as in EmployeeIDComboBox. Only the ComboBox
        ' row names EmployeesList, the class the lookup definition declares, as its lookup class.
        Controls = String.Concat(Columns.Select(Function(c) "<Mapping PropertyName=""" & c(0) & """ DataType=""System." & c(1) & """ ControlType=""" & c(3) & """ ControlName=""" & c(0) & c(3) &
                                                    """ ControlLabelText=""" & c(0) & """ ControlLabelName=""" & c(0) & "Label"" LookupClass=""" & If(c(3) = "ComboBox", "EmployeesList", "") & """ />"))
        ' Fields skips OrderID, leaving four insert parameters. The update appends OrderID after
        ' them to match its where clause.
        Dim Fields() As String = Columns.Skip(1).Select(Function(c) Param(c(0), c(1), c(2))).ToArray()
        ' The class names set here, such as BLOrders, DLOrders and OrdersDataEntryForm, become the
        ' generated file names that the tests check.
        Host.Definition("AddinTests/DataEntry/Orders.xml", "<DataSource><Name>Orders</Name><ProjectName>AddinTests</ProjectName>" &
            "<BLClass ClassName=""BLOrders"" BLNamespace=""Shop.BusinessLayer""><Mappings>" & Mappings & "</Mappings><Roles><Role RoleName=""DATENT"" AllowRead=""true"" AllowAdd=""true"" AllowUpdate=""true"" AllowDelete=""true"" /></Roles></BLClass>" &
            "<DLClass ClassName=""DLOrders"" DLNamespace=""Shop.DataLayer"">" & Connection &
            Command("Select", "Select * From Orders Where OrderID = @OrderID", Param("OrderID", "Int32", "Int")) &
            Command("Insert", "INSERT INTO Orders (EmployeeID, OrderDate, Shipped, ShipName) Values(@EmployeeID, @OrderDate, @Shipped, @ShipName)", Fields) &
            Command("Update", "UPDATE Orders SET EmployeeID=@EmployeeID, OrderDate=@OrderDate, Shipped=@Shipped, ShipName=@ShipName Where OrderID=@OrderID", Fields.Concat(New String() {Param("OrderID", "Int32", "Int")}).ToArray()) &
            Command("Delete", "DELETE FROM Orders Where OrderID=@OrderID", Param("OrderID", "Int32", "Int")) &
            Command("Search", "Select OrderID, EmployeeID, OrderDate, Shipped, ShipName From Orders") & "</DLClass>" &
            "<SearchScreenClass ClassName=""OrdersSearchForm""><Mappings><Mapping PropertyName=""ShipName"" ControlName=""ShipNameCriterion"" ControlLabelText=""Ship name"" ControlLabelName=""ShipNameCriterionLabel"" /></Mappings></SearchScreenClass>" &
            "<DataEntryFormClass ClassName=""OrdersDataEntryForm""><Mappings>" & Controls & "</Mappings></DataEntryFormClass></DataSource>")
        Host.Definition("AddinTests/Lookup/Categories.xml", "<Lookup><Name>Categories</Name><ProjectName>AddinTests</ProjectName><LPClass ClassName=""EmployeesList"" LPNamespace=""Shop.DataLayer"">" & Connection &
            "<SelectCommand><CommandText>Select EmployeeID, LastName From Employees</CommandText><CommandType>Table</CommandType></SelectCommand>" &
            "<DisplayColumn ColumnName=""LastName"" DataType=""System.String"" /><ValueColumn ColumnName=""EmployeeID"" DataType=""System.Int32"" /></LPClass></Lookup>")
        Host.Definition("AddinTests/Login/Users.xml", "<LoginDataSource><Name>Users</Name><ProjectName>AddinTests</ProjectName><DLClass ClassName=""DLLogin"">" & Connection &
            "<LoginCommand><CommandText>Select UserID From Users Where UserID = @UserID AND Password = @Password</CommandText><CommandType>SQL</CommandType><Parameters>" &
            Param("UserID", "String", "NVarChar") & Param("Password", "String", "NVarChar") & "</Parameters></LoginCommand>" &
            "<RoleCommand><CommandText>Select RoleName From Roles Where UserID = @UserID</CommandText><CommandType>SQL</CommandType><Parameters>" & Param("UserID", "String", "NVarChar") & "</Parameters></RoleCommand>" &
            "<RoleName ColumnName=""RoleName"" /><Password ColumnName=""Password"" /></DLClass></LoginDataSource>")
        ' Misc was read once when the class loaded, before any host replaced those files, so each
        ' call writes the shipped originals back.
        For Each Shipped As KeyValuePair(Of String, String) In Misc
            Host.Definition("Miscelleneous/" & Shipped.Key, Shipped.Value)
        Next
        AddinHost.Pump()
    End Sub

    <Theory, InlineData("Shop.vbproj", "vb"), InlineData("Shop.csproj", "cs")>
    Public Sub GeneratingAllLayersOfTheThreeDefinitionsGivesAWindowsProjectThatBuilds(ByVal Project As String, ByVal Ext As String)
        Using Host As New AddinHost
            Host.Solution(Project)
            Definitions(Host)
            ' All the layers of each: the data entry's through "Generate all layers", the lookup's and the login's through their items.
            For Each Node As String() In New String()() {New String() {"Data Entry", "Orders", "mnuGenerateCode"}, New String() {"Lookup", "Categories", "mnuGenerateLookup"}, New String() {"Login", "Users", "mnuGenerateLoginClass"}}
                Host.SelectNode("Projects", "AddinTests", Node(0), Node(1))
                Host.Menu(Node(2))
            Next
            ' Users is still selected after the loop, so identity and principal come from the
            ' login definition.
            Host.Menu("mnuGenerateBLIdentityClass")
            Host.Menu("mnuGenerateBLPrincipalClass")
            Host.SelectNode("Projects", "Miscellenous", "WinMainForm")
            Host.Menu("mnuGenerateMDI")
            Host.SelectNode("Projects", "Miscellenous", "WinLoginForm")
            Host.Menu("mnuGenerateWinLoginForm")
            ' Every generated code file has to carry the templates' header text. The names come
            ' from the definitions' class names, not from the definition names.
            For Each Item As String In New String() {"DataLayer/DLOrders", "BusinessLayer/BLOrders", "OrdersSearchForm", "OrdersDataEntryForm", "DataLayer/EmployeesList",
                                                     "DataLayer/DLLogin", "ApplicationPrincipal", "ApplicationIdentity", "MainForm", "LoginForm"}
                Assert.Contains("FenteDor Information", Host.Text("Shop/" & Item & "." & Ext))
            Next
            Assert.Contains("InitializeComponent", Host.Text("Shop/OrdersDataEntryForm.Designer." & Ext))
            Assert.Contains("GetSelectOneCommand", Host.Text("Shop/DataLayer/DLOrders." & Ext))
            ' The data entry form fills its combo box through the class named in LookupClass.
            Assert.Contains("EmployeesList.GetList()", Host.Text("Shop/OrdersDataEntryForm." & Ext))

            ' The generated project, with the services library and CSLA, as a library of that language.
            Dim Build As String = Path.Combine(Host.Work, "Build")
            Directory.CreateDirectory(Build)
            ' The project targets .NET Framework 4.8 and turns off default compile items, so the
            ' Compile glob over the generated Shop folder is its only source. References come from
            ' the add-in's folder by HintPath.
            File.WriteAllText(Path.Combine(Build, "Shop." & Ext & "proj"), "<Project Sdk=""Microsoft.NET.Sdk""><PropertyGroup><TargetFramework>net48</TargetFramework><OptionStrict>Off</OptionStrict>" &
                "<MyType>WindowsForms</MyType><RootNamespace>Shop</RootNamespace><EnableDefaultCompileItems>false</EnableDefaultCompileItems></PropertyGroup><ItemGroup>" &
                "<PackageReference Include=""Microsoft.NETFramework.ReferenceAssemblies.net48"" Version=""1.0.3"" PrivateAssets=""all"" /><Compile Include=""../Shop/**/*." & Ext & """ />" &
                String.Concat(New String() {"System.Windows.Forms", "System.Drawing", "Microsoft.VisualBasic", "Csla", "FenteDor.Services"}.Select(Function(r) "<Reference Include=""" & r & """><HintPath>" & Path.Combine(AddinHost.AddinDir, r & ".dll") & "</HintPath></Reference>")) &
                "</ItemGroup><ItemGroup><Import Include=""System"" /><Import Include=""System.Data"" /><Import Include=""System.Windows.Forms"" /><Import Include=""Microsoft.VisualBasic"" /></ItemGroup></Project>")
            Dim Compiler As New ProcessStartInfo("dotnet", "build -nologo -v q") With {.WorkingDirectory = Build, .UseShellExecute = False, .RedirectStandardOutput = True}
            ' Variables starting with MSBuild that are inherited from the test process would steer
            ' the child build to that process's settings. The keys are copied with ToArray first
            ' because removing entries during enumeration would throw.
            For Each Name As String In Compiler.EnvironmentVariables.Keys.Cast(Of String).Where(Function(n) n.StartsWith("MSBuild", StringComparison.OrdinalIgnoreCase)).ToArray()
                Compiler.EnvironmentVariables.Remove(Name)
            Next
            Using Run As Process = Process.Start(Compiler)
                ' Reading all output before WaitForExit keeps the build from blocking on a full
                ' output pipe.
                Dim Output As String = Run.StandardOutput.ReadToEnd()
                Run.WaitForExit()
                ' A nonzero exit code fails the test with the build output as its message.
                Assert.True(Run.ExitCode = 0, Output)
            End Using
        End Using
    End Sub

    <Theory, InlineData("Shop.vbproj", "vb", "Public Owner As String"), InlineData("Shop.csproj", "cs", "public string Owner;")>
    Public Sub GeneratingAClassAgainMergesTheChangedDefinitionByRegionAndKeepsTheUsersCode(ByVal Project As String, ByVal Ext As String, ByVal UserCode As String)
        Using Host As New AddinHost
            Host.Solution(Project)
            Definitions(Host)
            Host.SelectNode("Projects", "AddinTests", "Data Entry", "Orders")
            Host.Menu("mnuGenerateBLParentClass")
            Dim Item As String = Path.Combine(Host.Work, "Shop/BusinessLayer/BLOrders." & Ext)
            ' After the first run, the BusinessLayer folder holds BLOrders and no other file.
            Assert.Equal(New String() {"BLOrders." & Ext}, Directory.GetFiles(Path.GetDirectoryName(Item)).Select(Function(f) Path.GetFileName(f)).ToArray())
            ' The user adds a field in the editor, outside the generated members.
            Host.Dte.ItemOperations.OpenFile(Item)
            Dim Editor As EnvDTE.TextSelection = Host.Dte.ActiveDocument.Selection
            Editor.StartOfDocument()
            ' The user's line goes right after the Data Access region's opening line, whose
            ' directive case differs by language.
            Editor.FindPattern(If(Ext = "vb", "#Region", "#region") & " ""Data Access""")
            Editor.EndOfLine()
            ' The edit is made only in the open editor, so finding UserCode in the file on disk
            ' later shows the editor's change reached it.
            Editor.Insert(vbLf & UserCode)
            ' Writing the definitions again with 60 changes only ShipName's MaxLength, from 40 to
            ' 60.
            Definitions(Host, 60)
            Host.SelectNode("Projects", "AddinTests", "Data Entry", "Orders")
            Host.Menu("mnuGenerateBLParentClass")
            Dim Merged As String = File.ReadAllText(Item)
            Assert.Contains("ShipName can hold at most 60 characters", Merged)
            Assert.DoesNotContain("at most 40", Merged)
            ' A split gives one more piece than there are occurrences. A count of 1 means the
            ' merge left a single ValidateShipName rather than a second copy.
            Assert.Equal(1, Merged.Split(New String() {"ValidateShipName" & If(Ext = "vb", "(Of", "<T>")}, StringSplitOptions.None).Length - 1)
            Assert.Contains(UserCode, Merged)
            ' No message box is expected, because the merge replaces regions without asking.
            Assert.Empty(Host.Said)
        End Using
    End Sub

    <Theory, InlineData("Shop.vbproj", "vb"), InlineData("Shop.csproj", "cs")>
    Public Sub ReGenerateRebuildsTheDataLayerClassFromTheMarkersItWasWrittenWith(ByVal Project As String, ByVal Ext As String)
        Using Host As New AddinHost
            Host.Solution(Project)
            Definitions(Host)
            Host.SelectNode("Projects", "AddinTests", "Data Entry", "Orders")
            Host.Menu("mnuGenerateDLCode")
            Dim Item As String = Path.Combine(Host.Work, "Shop/DataLayer/DLOrders." & Ext)
            ' The select text now has a NOLOCK hint, so the new text can only come from a
            ' regeneration that reads the definition again.
            Host.Definition("AddinTests/DataEntry/Orders.xml", File.ReadAllText(Path.Combine(AddinHost.DemoDir, "DataEntry/Orders.xml")).Replace("From Orders Where OrderID = @OrderID", "From Orders WITH (NOLOCK) Where OrderID = @OrderID"))
            Host.Dte.ItemOperations.OpenFile(Item)
            ' With the generated file active, the code window command rebuilds it through the
            ' markers written into it.
            Host.Dte.ExecuteCommand("FenteDorAddin.Connect.FenteDorWindowMenu")
            AddinHost.Pump()
            Dim Made As String = File.ReadAllText(Item)
            Assert.Contains("From Orders WITH (NOLOCK) Where OrderID = @OrderID", Made)
            ' Exactly one occurrence shows the select text was replaced, not added beside the old
            ' one.
            Assert.Equal(1, Made.Split(New String() {"WITH (NOLOCK)"}, StringSplitOptions.None).Length - 1)
            Assert.DoesNotContain("From Orders Where", Made)
            Assert.Empty(Host.Said)
        End Using
    End Sub

    <Theory, InlineData("Site/", "vb", "designer"), InlineData("Site.cs/", "cs", "Designer")>
    Public Sub TheWebPagesOfADefinitionAndOfTheMiscellaneousFilesAreWellFormed(ByVal Site As String, ByVal Ext As String, ByVal Designer As String)
        Using Host As New AddinHost
            Host.Solution(Site)
            Definitions(Host)
            Host.SelectNode("Projects", "AddinTests", "Data Entry", "Orders")
            Host.Menu("mnuGenerateWebSearchForm")
            Host.Menu("mnuGenerateWebDataEntryForm")
            For Each Item As String() In New String()() {New String() {"WebPrintForm", "mnuGenerateWebPrintPage"}, New String() {"WebLoginForm", "mnuGenerateWebLoginForm"},
                                                       New String() {"WebMasterPage", "mnuGenerateWebMasterPage"}, New String() {"WebGlobal", "mnuGenerateWebGlobal"}}
                Host.SelectNode("Projects", "Miscellenous", Item(0))
                Host.Menu(Item(1))
            Next
            For Each Page As String In New String() {"OrdersSearchForm.aspx", "OrdersDataEntryForm.aspx", "PrintForm.aspx", "LoginForm.aspx", "MasterPage.master", "Global.asax"}
                ' Page directives like <%@ ... %> are not XML, so they are removed first. The
                ' pattern stops at the first percent sign.
                Dim Markup As String = Text.RegularExpressions.Regex.Replace(Host.Text("Site/" & Page), "<%@[^%]*%>", "")
                ' With Namespaces off, prefixed tags such as asp controls need no namespace
                ' declarations. Reading every node throws XmlException on markup that is not well
                ' formed, which fails the test.
                Using Reader As New Xml.XmlTextReader(New StringReader(Markup)) With {.Namespaces = False}
                    While Reader.Read()
                    End While
                End Using
            Next
            ' The markup names the generated class as the one the page inherits.
            Assert.Contains("Inherits=""OrdersDataEntryForm""", Host.Text("Site/OrdersDataEntryForm.aspx"))
            Assert.Contains("BLOrders.GetRecord(", Host.Text("Site/OrdersDataEntryForm.aspx." & Ext))
        End Using
    End Sub

    <Fact>
    Public Sub TheStoredProcedureScriptCreatesAProcedureForEachTableCommandAndRunsOnSqlServer()
        Using Host As New AddinHost
            Host.Solution("Shop.vbproj")
            Definitions(Host)
            Host.SelectNode("Projects", "AddinTests", "Data Entry", "Orders")
            Host.Reply(DialogResult.OK)
            Host.Menu("mnuGenerateStoredProcedures")
            Dim Script As String = File.ReadAllText(Path.Combine(AddinHost.ProjectsDir, "temp.txt"))
            ' There is one procedure per command kind, named sp, then the kind, then the table, as
            ' in spUpdateOrders.
            For Each Kind As String In New String() {"Select", "Insert", "Update", "Delete", "Search"}
                Assert.Contains("create procedure [sp" & Kind & "Orders]", Script)
            Next
            ' The key parameter sits on the line right before "as", as in the select and delete
            ' procedures, which have the single parameter OrderID.
            Assert.Contains("    @OrderID int" & vbLf & "as", Script)
            ' The update brackets table and column names, keeps the parameter order of the update
            ' command and ends with the OrderID where clause followed by GO.
            Assert.Contains("update [Orders] set [EmployeeID] = @EmployeeID, [OrderDate] = @OrderDate, [Shipped] = @Shipped, [ShipName] = @ShipName where [OrderID] = @OrderID" & vbLf & "GO", Script)
            ' Only one message box appears, the one the OK reply answers.
            Assert.Single(Host.Said)
        End Using
    End Sub
End Class

' Runs the last page of a code-generation wizard inside Visual Studio. The user checks XML data
' source definitions in a tree, and Finish builds a solution through EnvDTE, adds projects and
' references, then generates code from the checked definitions. bntFinish_Click flattens the
' checked tree into DataSourceCollection and hands off to CreateSolution. CreateSolution creates
' the projects, which are kept in WinProj, WebProj, BLProj and DLProj. ProcessCommands then writes
' those project names into each checked definition file, and the Generate methods reload those
' files to emit code. The project fields, the Checked flags on the collected nodes and the shared
' language and extension values are the state these steps pass along, so projects must exist
' before ProcessCommands, and ProcessCommands must run before any generator.
Imports System.Xml
Imports EnvDTE
Imports EnvDTE80
Imports System.Collections.Specialized
Imports VsWebSite

Public Class DataSourcesForm

    ''' <summary>
    ''' Each of these flags holds the Boolean returned by a Solution creation helper. The matching
    ''' project field below is assigned only when its flag comes back True.
    ''' </summary>
    Private IsWin As Boolean = False
    Private IsWeb As Boolean = False
    Private IsBL As Boolean = False
    Private IsDL As Boolean = False
    ''' <summary>
    ''' Each of these holds a project created during Finish and stays Nothing unless its creation
    ''' succeeded. Whether each is set decides which references AddReferences adds and which project
    ''' elements CreateSolutionNode writes. In Tier mode it also decides which generators
    ''' CreateSolution runs.
    ''' </summary>
    Private WinProj As EnvDTE.Project
    Private WebProj As EnvDTE.Project
    Private BLProj As EnvDTE.Project
    Private DLProj As EnvDTE.Project
    ''' <summary>
    ''' This is a copy of the wizard's application type, taken in bntFinish_Click before
    ''' CreateSolution runs. The Generate methods branch on this field to choose between their Web,
    ''' Win and Tier paths.
    ''' </summary>
    Private AppType As Enumeration.ApplicationEnum
    Private ProjectName As String
    ''' <summary>
    ''' Holds the leaf tree nodes gathered on Finish. For each top-level node they are added in the
    ''' order login entries, lookups, then data entries. Each node's Tag holds the path of its XML
    ''' definition. ProcessCommands and every Generate method walk this list and act only on the
    ''' nodes still checked.
    ''' </summary>
    Private DataSourceCollection As New List(Of TreeNode)


#Region "Form Events"
    ''' <summary>
    ''' Fills the project combo, selects the first project and shows that project's data sources.
    ''' Any error is reported in a message box and the form stays open.
    ''' </summary>
    Private Sub DataSourcesForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            'clear
            trvFrom.Nodes.Clear()

            'Load projects
            LoadProjects(cboProjects)

            ' With no projects, the combo stays empty and the tree stays cleared. Setting
            ' SelectedIndex in code does not raise SelectionChangeCommitted, so the first
            ' project's data sources have to be loaded here directly.
            If cboProjects.Items.Count > 0 Then
                cboProjects.SelectedIndex = 0
                'get a list of available datasource
                LoadDataSources(trvFrom, cboProjects.SelectedItem.ToString())
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Hides this page and reopens the page that came before it, chosen by the application type
    ''' picked earlier. Web and Win go back to their settings pages, and Tier goes back to the
    ''' solution page. Errors are swallowed, so an unknown type simply leaves every page hidden.
    ''' </summary>
    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        Try

            Me.Hide()
            If GlobalModule.ApplicationTypeFormInstance.AppType = Enumeration.ApplicationEnum.Web Then
                GlobalModule.WebApplicationFormInstance.Show()
            ElseIf GlobalModule.ApplicationTypeFormInstance.AppType = Enumeration.ApplicationEnum.Win Then
                GlobalModule.WinApplicationFormInstance.Show()
            ElseIf GlobalModule.ApplicationTypeFormInstance.AppType = Enumeration.ApplicationEnum.Tier Then
                GlobalModule.SolutionFormInstance.Show()
            End If

        Catch ex As Exception

        End Try

    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            If (MessageBox.Show("Are you sure you want to cancel?", "Cancel", MessageBoxButtons.YesNo, _
                       MessageBoxIcon.Question) = DialogResult.Yes) Then
                ' Closing the application-type form, not this one, is how the wizard ends. The
                ' same call runs in the Finally block of bntFinish_Click.
                GlobalModule.ApplicationTypeFormInstance.Close()
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Collects the leaf nodes into DataSourceCollection and requires at least one data-entry
    ''' entry. It then shrinks the form into a progress strip, creates and generates the solution
    ''' through CreateSolution, and rebuilds it. Every path ends with the wizard closed by the
    ''' Finally block.
    ''' </summary>
    Private Sub bntFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bntFinish.Click
        Try

            'flag to indicate if at least one data entry data source exists
            Dim DataEntrySourceFound As Boolean = False
            ' The list is rebuilt from scratch on every click, so repeated clicks do not duplicate
            ' entries. The loops below assign each top-level and second-level node to a
            ' DataSourceNode variable. A node of any other type throws, lands in the outer Catch,
            ' and the wizard closes.
            DataSourceCollection.Clear()
            Dim oSolution As Solution2

            'loop thru the tree and retrieve the xml documents associated to each node
            For Each node As TreeNode In trvFrom.Nodes
                'get the node type
                Dim DSNode As DataSourceNode = node
                'for LoginForm and Project Folder node only one child can be checked
                If DSNode.NodeType = DataSourceNode.NodeEnum.ProjectFolder Then

                    ' Login entries are collected only under ProjectFolder nodes and are added
                    ' first. As a result, the generators' loops reach a login definition, and
                    ' record its path, before they reach the data entries.
                    For Each n As TreeNode In node.Nodes
                        Dim DSChildNode As DataSourceNode = n
                        'check for login form
                        If DSChildNode.NodeType = DataSourceNode.NodeEnum.LoginFolder Then

                            For Each subnode As TreeNode In n.Nodes
                                'add the node
                                DataSourceCollection.Add(subnode)
                            Next
                        End If
                    Next
                End If

                'process data sources
                For Each n As TreeNode In node.Nodes
                    ' Lookup entries are gathered for every top-level node, not only project
                    ' folders. They are added after the login entries of that same node.
                    Dim DSChildNode As DataSourceNode = n
                    'check for lookups
                    If DSChildNode.NodeType = DataSourceNode.NodeEnum.LookupFolder Then
                        For Each subnode As TreeNode In n.Nodes
                            'add the node
                            DataSourceCollection.Add(subnode)

                        Next
                    End If
                Next

                'process data entry
                For Each n As TreeNode In node.Nodes
                    Dim DSChildNode As DataSourceNode = n
                    'check  data entry data sources
                    If DSChildNode.NodeType = DataSourceNode.NodeEnum.DataEntryFolder Then
                        ' The flag below is set for every child under a data-entry folder, checked
                        ' or not. The validation after the loop therefore counts data entries that
                        ' are present in the tree, not ones the user selected.
                        For Each subnode As TreeNode In n.Nodes
                            'add the node
                            DataSourceCollection.Add(subnode)
                            DataEntrySourceFound = True
                        Next
                    End If
                Next


            Next
            'validate at least one data entry data source
            If Not DataEntrySourceFound Then
                MessageBox.Show("You must select at least one data entry data source")
                ' This Return sits inside the Try, so the Finally block still runs and the wizard
                ' closes after the message.
                Return
            End If
            ' The combo's text is stored in the shared module. If the user picked the [All] entry,
            ' that literal text is what gets stored.
            GlobalModule.ProjectName = cboProjects.SelectedItem.ToString
            'create solution
            oSolution = CType(GlobalModule.ApplicationObject.Solution, Solution2)
            ' AppType must be copied before CreateSolution, because the Generate methods branch on
            ' this field rather than on the wizard form.
            AppType = GlobalModule.ApplicationTypeFormInstance.AppType

            'Process commands associated to each node

            stMessage.Visible = True
            Me.Refresh()

            ' Shrinks the form to a 527 by 47 strip at the top-left of the desktop. This leaves
            ' mainly the title and the status message visible while the long work runs.
            Me.Size = New System.Drawing.Size(527, 47)
            Me.DesktopLocation = New System.Drawing.Point(0, 0)
            Me.Text = "Creating the Visual Studio .NET solution. This will take few minutes..."

            ' All creation and generation runs synchronously on the UI thread. Only the explicit
            ' refreshes in DisplayMessage keep the status text current during that time.
            CreateSolution()

            DisplayMessage("Building the solution...")


            'Build the solution
            Try
                ' Open documents are closed first, then the solution is rebuilt. A failing command
                ' is ignored, so the status strip is still hidden and the wizard still closes.
                oSolution.DTE.ExecuteCommand("Window.CloseAllDocuments", "")
                oSolution.DTE.ExecuteCommand("Build.RebuildSolution", "")
            Catch ex As Exception
            End Try



            stMessage.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            ' This runs on success, on the validation Return and on any exception, so Finish
            ' always ends the wizard.
            GlobalModule.ApplicationTypeFormInstance.Close()
        End Try

    End Sub

    'Dispatcher
    Public Sub CreateSolution()
        'Nullify folder items
        BLFolderItem = Nothing
        ' The folder items shared with the generation code are cleared before any project is
        ' created. Folders added during this run therefore start from Nothing.
        DLFolderItem = Nothing
        SecurityFolderItem = Nothing

        'create solution based on type of app
        Select Case GlobalModule.ApplicationTypeFormInstance.AppType
            ' Every branch follows the same order: create the projects, run ProcessCommands to
            ' write the Solution element into each checked definition, then generate code that
            ' reads those definitions. If ProcessCommands ran first, the project fields would
            ' still be Nothing and the XML would name no projects.
            Case Enumeration.ApplicationEnum.Web
                CreateWebSolution()
                ProcessCommands()
                GenerateWebApplicationCode()
            Case Enumeration.ApplicationEnum.Win
                CreateWinSolution()
                ProcessCommands()
                GenerateWinApplicationCode()
            ' In Tier mode, each generator runs only if its project was created. Web and Win pages
            ' are generated before DL and BL code, and each pass walks the same checked nodes
            ' independently.
            Case Enumeration.ApplicationEnum.Tier
                CreateTierSolution()
                ProcessCommands()
                If Not WebProj Is Nothing Then
                    GenerateWebApplicationCode()
                End If
                If Not WinProj Is Nothing Then
                    GenerateWinApplicationCode()
                End If
                If Not DLProj Is Nothing Then
                    GenerateDLApplicationCode()
                End If
                If Not BLProj Is Nothing Then
                    GenerateBLApplicationCode()
                End If
        End Select

    End Sub
    ''' <summary>
    ''' Creates a solution with up to four projects: Windows, web, business layer and data layer.
    ''' Each is created only if its name was filled in on the solution page. References between them
    ''' are then added, and the solution is saved after every step.
    ''' </summary>
    Public Sub CreateTierSolution()
        Dim oSolution As EnvDTE80.Solution2

        oSolution = CType(GlobalModule.ApplicationObject.Solution, EnvDTE80.Solution2)
        Try
            ' Maps the wizard's language choice onto the shared language setting. Every later
            ' Generate branch tests that setting to pick VB or CSharp, so it must be set before
            ' anything is created. A language other than these two leaves it unchanged.
            Select Case ApplicationTypeFormInstance.Language
                Case Enumeration.LanguageEnum.VisualBasic
                    Solution.ProjectLanguage = Solution.LanguageEnum.VisualBasic
                Case Enumeration.LanguageEnum.CSharp
                    Solution.ProjectLanguage = Solution.LanguageEnum.CSharp

            End Select


            ' The solution goes into the path and name typed on the solution page. The same path
            ' and name are reused for every save below.
            DisplayMessage("Creating the solution...")

            'Create the solution
            Solution.CreateSolution(oSolution, GlobalModule.SolutionFormInstance.txtSolutionPath.Text, _
              GlobalModule.SolutionFormInstance.txtSolutionName.Text)

            'Create windows project
            If GlobalModule.SolutionFormInstance.txtWinName.Text <> String.Empty Then

                ' Each project is created only when its name box is filled. A successful creation
                ' is taken to be the last entry of the 1-based Projects collection. For example,
                ' with Win then BL created, Count is 1 after the first, giving Item(1), and 2
                ' after the second, giving Item(2). Saving after each project keeps the file on
                ' disk in step with the projects added so far.
                DisplayMessage("Creating the windows application...")

                IsWin = Solution.CreateWindowsApplication(oSolution, GlobalModule.SolutionFormInstance.txtSolutionPath.Text, _
                                                     GlobalModule.SolutionFormInstance.txtWinName.Text)
                If IsWin Then
                    'get the win project
                    WinProj = oSolution.Projects.Item(oSolution.Projects.Count)
                End If

                'save solution
                Solution.SaveSolution(oSolution, GlobalModule.SolutionFormInstance.txtSolutionPath.Text & "\" & _
                 GlobalModule.SolutionFormInstance.txtSolutionName.Text)

            End If


            'Create WebProject
            If (GlobalModule.SolutionFormInstance.txtWebName.Text <> String.Empty) And _
                (GlobalModule.SolutionFormInstance.txtWebLocation.Text <> String.Empty) Then

                DisplayMessage("Creating the web  application...")

                ' The web application needs both a name and a location, and it is created at the
                ' given location rather than under the solution path. Its field is set only if
                ' creation reports success.
                IsWeb = Solution.CreateWebApplication(oSolution, GlobalModule.SolutionFormInstance.txtWebLocation.Text, _
                                                     GlobalModule.SolutionFormInstance.txtWebName.Text)
                If IsWeb Then
                    'get the web project
                    WebProj = oSolution.Projects.Item(oSolution.Projects.Count)
                End If

                'save solution
                Solution.SaveSolution(oSolution, GlobalModule.SolutionFormInstance.txtSolutionPath.Text & "\" & _
                GlobalModule.SolutionFormInstance.txtSolutionName.Text)
            End If

            If GlobalModule.SolutionFormInstance.txtBLName.Text <> String.Empty Then

                DisplayMessage("Creating the buisiness layer...")

                ' The business layer and data layer are both plain class libraries under the
                ' solution path. Only the flag and field that receive the result differ.
                IsBL = Solution.CreateClassLibrary(oSolution, GlobalModule.SolutionFormInstance.txtSolutionPath.Text, _
                                                     GlobalModule.SolutionFormInstance.txtBLName.Text)
                If IsBL Then
                    'get the business layer project
                    BLProj = oSolution.Projects.Item(oSolution.Projects.Count)
                End If

                'save solution
                Solution.SaveSolution(oSolution, GlobalModule.SolutionFormInstance.txtSolutionPath.Text & "\" & _
                GlobalModule.SolutionFormInstance.txtSolutionName.Text)
            End If

            If GlobalModule.SolutionFormInstance.txtDLName.Text <> String.Empty Then

                DisplayMessage("Creating the data layer...")

                IsDL = Solution.CreateClassLibrary(oSolution, GlobalModule.SolutionFormInstance.txtSolutionPath.Text, _
                                                     GlobalModule.SolutionFormInstance.txtDLName.Text)
                If IsDL Then
                    'get the data layer project
                    DLProj = oSolution.Projects.Item(oSolution.Projects.Count)
                End If

                'save solution
                Solution.SaveSolution(oSolution, GlobalModule.SolutionFormInstance.txtSolutionPath.Text & "\" & _
                GlobalModule.SolutionFormInstance.txtSolutionName.Text)
            End If

            'add the reference
            AddReferences(oSolution)

            'save solution
            Solution.SaveSolution(oSolution, GlobalModule.SolutionFormInstance.txtSolutionPath.Text & "\" & _
           GlobalModule.SolutionFormInstance.txtSolutionName.Text)

        Catch ex As Exception
            ' Any failure here, including one inside AddReferences, is shown with the full
            ' exception text. CreateSolution then carries on to ProcessCommands with whatever
            ' project fields were set.
            MessageBox.Show(Me, ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Creates a solution holding a single web project, taking the path, name and location from the
    ''' web settings page. It then adds that project's file and XML-listed references.
    ''' </summary>
    Public Sub CreateWebSolution()
        Dim oSolution As EnvDTE80.Solution2

        oSolution = CType(GlobalModule.ApplicationObject.Solution, EnvDTE80.Solution2)
        Try

            Select Case ApplicationTypeFormInstance.Language
                Case Enumeration.LanguageEnum.VisualBasic
                    Solution.ProjectLanguage = Solution.LanguageEnum.VisualBasic
                Case Enumeration.LanguageEnum.CSharp
                    Solution.ProjectLanguage = Solution.LanguageEnum.CSharp

            End Select

            DisplayMessage("Creating the solution...")

            'Create the solution
            Solution.CreateSolution(oSolution, GlobalModule.WebApplicationFormInstance.txtSolutionPath.Text, _
              GlobalModule.WebApplicationFormInstance.txtSolutionName.Text)


            'Create WebProject
            If (GlobalModule.WebApplicationFormInstance.txtWebName.Text <> String.Empty) AndAlso _
                (GlobalModule.WebApplicationFormInstance.txtWebLocation.Text <> String.Empty) Then

                DisplayMessage("Creating the web  application...")


                ' Only the web project exists in this mode, so AddReferences finds no other
                ' project to link and adds only assembly and XML-listed references. The solution
                ' is not saved again after those references are added.
                IsWeb = Solution.CreateWebApplication(oSolution, GlobalModule.WebApplicationFormInstance.txtWebLocation.Text, _
                                                     GlobalModule.WebApplicationFormInstance.txtWebName.Text)
                If IsWeb Then
                    'get the web project
                    WebProj = oSolution.Projects.Item(oSolution.Projects.Count)
                End If

                'save solution
                Solution.SaveSolution(oSolution, GlobalModule.WebApplicationFormInstance.txtSolutionPath.Text & "\" & _
                GlobalModule.WebApplicationFormInstance.txtSolutionName.Text)
            End If

            'add the reference
            AddReferences(oSolution)

        Catch ex As Exception
            MessageBox.Show(Me, ex.ToString)
        End Try

    End Sub


    ''' <summary>
    ''' Follows the same steps as CreateWebSolution, but for a single Windows project placed under
    ''' the solution path. Here only the name box must be filled.
    ''' </summary>
    Public Sub CreateWinSolution()
        Dim oSolution As EnvDTE80.Solution2

        oSolution = CType(GlobalModule.ApplicationObject.Solution, EnvDTE80.Solution2)
        Try

            Select Case ApplicationTypeFormInstance.Language
                Case Enumeration.LanguageEnum.VisualBasic
                    Solution.ProjectLanguage = Solution.LanguageEnum.VisualBasic
                Case Enumeration.LanguageEnum.CSharp
                    Solution.ProjectLanguage = Solution.LanguageEnum.CSharp

            End Select

            DisplayMessage("Creating the solution...")

            'Create the solution
            Solution.CreateSolution(oSolution, GlobalModule.WinApplicationFormInstance.txtSolutionPath.Text, _
              GlobalModule.WinApplicationFormInstance.txtSolutionName.Text)

            'Create WinProject
            If (GlobalModule.WinApplicationFormInstance.txtWinName.Text <> String.Empty) Then
                DisplayMessage("Creating the win  application...")

                IsWin = Solution.CreateWindowsApplication(oSolution, GlobalModule.WinApplicationFormInstance.txtSolutionPath.Text, _
                                                     GlobalModule.WinApplicationFormInstance.txtWinName.Text)
                If IsWin Then
                    'get the win project
                    WinProj = oSolution.Projects.Item(oSolution.Projects.Count)
                End If

                'save solution
                Solution.SaveSolution(oSolution, GlobalModule.WinApplicationFormInstance.txtSolutionPath.Text & "\" & _
                GlobalModule.WinApplicationFormInstance.txtSolutionName.Text)
            End If

            'add the reference
            AddReferences(oSolution)

        Catch ex As Exception
            MessageBox.Show(Me, ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Wires the created projects together and adds assembly references. Win and Web each reference
    ''' the DL and BL projects, BL references DL, and DL references no project. For example, with
    ''' all four projects present, that makes five project references. Each present project then
    ''' gets the two add-in assemblies if the files exist, followed by the references listed for its
    ''' type in References.xml.
    ''' </summary>
    Public Sub AddReferences(ByVal SolutionObject As Solution2)
        Try
            ' Both assembly paths sit beside the add-in's own assembly. Each one is referenced
            ' only if the file exists, so a missing file is skipped without notice.
            Dim SkyConfigFolder As String = GlobalModule.GetAssemblyDirectory & "\FenteDor.Services.dll"

            Dim CSLAfileName As String = GlobalModule.GetAssemblyDirectory & "\csla.dll"

            DisplayMessage("Adding references...")

            'Win App
            If Not WinProj Is Nothing Then
                'Dependencies if exist
                '   Win App -> BL
                '   Win App -> DL
                '   BL ->DL


                'reference dataLayer to win 
                If Not DLProj Is Nothing Then
                    ' The last argument is False for every non-web project and True for every
                    ' web-project call, both here and in LoadReferences.
                    Solution.AddReference(WinProj, DLProj, False)
                End If

                'reference business layer 
                If Not BLProj Is Nothing Then
                    If Not WinProj Is Nothing Then
                        ' The inner test repeats the outer one, so this reference is added
                        ' whenever BLProj exists.
                        Solution.AddReference(WinProj, BLProj, False)
                    End If
                End If

                'add references required by framework and fentedor framework if exists
                If IO.File.Exists(SkyConfigFolder) Then
                    ' Assembly references follow the project references. The XML-listed references
                    ' for this project type come last.
                    Solution.AddReference(WinProj, SkyConfigFolder, False)
                End If

                'this one is not needed anymore
                If IO.File.Exists(CSLAfileName) Then
                    Solution.AddReference(WinProj, CSLAfileName, False)
                End If

                'add references specified in xml file
                LoadReferences("Win")
            End If

            'Web App
            If Not WebProj Is Nothing Then
                'Dependencies if exist
                '   Web App -> BL
                '   Web App -> DL
                '   BL ->DL


                'reference dataLayer to web 
                If Not DLProj Is Nothing Then
                    ' The web project gets the same project links as the Windows project, but
                    ' every call passes True as the last argument.
                    Solution.AddReference(WebProj, DLProj, True)
                End If

                'reference BusinessLayer to web 

                If Not BLProj Is Nothing Then
                    If Not WebProj Is Nothing Then
                        Solution.AddReference(WebProj, BLProj, True)
                    End If
                End If

                'add references required by framework and fentedor framework if exists
                If IO.File.Exists(SkyConfigFolder) Then
                    Solution.AddReference(WebProj, SkyConfigFolder, True)
                End If

                'this one is not needed anymore
                If IO.File.Exists(CSLAfileName) Then
                    Solution.AddReference(WebProj, CSLAfileName, True)
                End If

                'add references specified in xml file
                LoadReferences("Web")
            End If

            'BL
            If Not BLProj Is Nothing Then
                'Dependencies if exist
                '  BL ->DL

                'Add reference to DL
                If Not DLProj Is Nothing Then
                    ' The business layer's only project link is to the data layer, added when both
                    ' exist.
                    Solution.AddReference(BLProj, DLProj, False)
                End If

                'add references required by framework and fentedor framework if exists
                If IO.File.Exists(SkyConfigFolder) Then
                    Solution.AddReference(BLProj, SkyConfigFolder, False)
                End If

                'this one is not needed anymore
                If IO.File.Exists(CSLAfileName) Then
                    Solution.AddReference(BLProj, CSLAfileName, False)
                End If

                'add references specified in xml file
                LoadReferences("BL")
            End If

            'DL
            If Not DLProj Is Nothing Then

                'add references required by framework and fentedor framework if exists
                If IO.File.Exists(SkyConfigFolder) Then
                    ' The data layer gets only the add-in assemblies and its XML-listed
                    ' references, with no project links.
                    Solution.AddReference(DLProj, SkyConfigFolder, False)
                End If

                'this one is not needed anymore
                If IO.File.Exists(CSLAfileName) Then
                    Solution.AddReference(DLProj, CSLAfileName, False)
                End If

                'add references specified in xml file
                LoadReferences("DL")
            End If

        Catch ex As Exception
            ' A failure part way through leaves earlier references in place and skips the rest.
            MessageBox.Show(Me, ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the extra references listed in References.xml for one project type. The type must be
    ''' exactly Web, Win, BL or DL; any other value matches no Case and adds nothing.
    ''' </summary>
    Private Sub LoadReferences(ByVal ProjectType As String)

        Dim FilePath As String = GetMiscDirectory() & "\References.xml"

        ' A missing References.xml means there are no extra references. Load and parse errors are
        ' swallowed by the empty Catch below.
        If IO.File.Exists(FilePath) = False Then Return

        Try

            Dim oDoc As New XmlDocument
            oDoc.Load(FilePath)
            ' Each project type has its own section under the root: WebApplication,
            ' WinApplication, BLApplication or DLApplication. If the section is missing, the
            ' method returns at once.
            Select Case ProjectType
                Case "Web"
                    Dim WebAppNode As XmlNode = oDoc.DocumentElement.SelectSingleNode("WebApplication")
                    If WebAppNode Is Nothing Then Return
                    Dim ReferenceNodes As XmlNodeList = WebAppNode.SelectNodes("Reference")
                    Dim ReferencePaths() As String
                    For Each node As XmlNode In ReferenceNodes
                        ' A Reference element with no Path attribute makes the attribute lookup
                        ' return Nothing, and the property access throws. The empty Catch then
                        ' ends processing, so later references in that section are skipped. A Path
                        ' that is empty is simply skipped.
                        If node.Attributes("Path").Value <> String.Empty Then
                            If node.Attributes("Path").Value.Contains("http") Then
                                ' A Path that contains http is split on commas and passed as a web
                                ' reference with the pieces swapped. For example, a value
                                ' first,second becomes AddWebReference(project, second, first,
                                ' flag). A value with no comma has no index 1, so it throws and
                                ' stops the rest of the section.
                                ReferencePaths = node.Attributes("Path").Value.Split(",")
                                Solution.AddWebReference(WebProj, ReferencePaths(1), ReferencePaths(0), True)
                            Else
                                ' Any other non-empty Path is added directly as an assembly
                                ' reference, with True because this is the web project.
                                Solution.AddReference(WebProj, node.Attributes("Path").Value, True)
                            End If
                        End If
                    Next

                Case "Win"
                    Dim WinAppNode As XmlNode = oDoc.DocumentElement.SelectSingleNode("WinApplication")
                    If WinAppNode Is Nothing Then Return
                    Dim ReferenceNodes As XmlNodeList = WinAppNode.SelectNodes("Reference")
                    Dim ReferencePaths() As String
                    For Each node As XmlNode In ReferenceNodes
                        If node.Attributes("Path").Value <> String.Empty Then
                            If node.Attributes("Path").Value.Contains("http") Then
                                ReferencePaths = node.Attributes("Path").Value.Split(",")
                                ' This section follows the same rules as the Web section, with
                                ' False as the last argument, as for every non-web project.
                                Solution.AddWebReference(WinProj, ReferencePaths(1), ReferencePaths(0), False)
                            Else
                                Solution.AddReference(WinProj, node.Attributes("Path").Value, False)
                            End If
                        End If
                    Next

                Case "BL"
                    Dim BLAppNode As XmlNode = oDoc.DocumentElement.SelectSingleNode("BLApplication")
                    If BLAppNode Is Nothing Then Return
                    Dim ReferenceNodes As XmlNodeList = BLAppNode.SelectNodes("Reference")
                    Dim ReferencePaths() As String
                    For Each node As XmlNode In ReferenceNodes
                        If node.Attributes("Path").Value <> String.Empty Then
                            If node.Attributes("Path").Value.Contains("http") Then
                                ReferencePaths = node.Attributes("Path").Value.Split(",")
                                ' The business layer section follows the same rules, targeting
                                ' BLProj.
                                Solution.AddWebReference(BLProj, ReferencePaths(1), ReferencePaths(0), False)
                            Else
                                Solution.AddReference(BLProj, node.Attributes("Path").Value, False)
                            End If
                        End If
                    Next

                Case "DL"
                    Dim DLAppNode As XmlNode = oDoc.DocumentElement.SelectSingleNode("DLApplication")
                    If DLAppNode Is Nothing Then Return
                    Dim ReferenceNodes As XmlNodeList = DLAppNode.SelectNodes("Reference")
                    Dim ReferencePaths() As String
                    For Each node As XmlNode In ReferenceNodes
                        If node.Attributes("Path").Value <> String.Empty Then
                            If node.Attributes("Path").Value.Contains("http") Then
                                ReferencePaths = node.Attributes("Path").Value.Split(",")
                                ' The data layer section follows the same rules, targeting DLProj.
                                Solution.AddWebReference(DLProj, ReferencePaths(1), ReferencePaths(0), False)
                            Else
                                Solution.AddReference(DLProj, node.Attributes("Path").Value, False)
                            End If
                        End If
                    Next

            End Select
        Catch ex As Exception

        End Try


    End Sub
#End Region

#Region "Project Code"

    ''' <summary>
    ''' Writes the text into the first item of the status strip, then repaints both the strip and
    ''' the form. The long work holds the UI thread, so without these refreshes the old text would
    ''' stay on screen until it ended.
    ''' </summary>
    Private Sub DisplayMessage(ByVal msg As String)
        stMessage.Items(0).Text = msg
        stMessage.Refresh()
        Me.Refresh()

    End Sub
    ''' <summary>
    ''' Writes a Solution element, naming the created solution and projects, into every checked
    ''' definition file. It does the same for each child data source those definitions list.
    ''' Afterwards it unchecks the collected nodes that match those children, so the later Generate
    ''' passes skip them.
    ''' </summary>
    Private Sub ProcessCommands()

        Dim oSolution As EnvDTE80.Solution2
        oSolution = CType(GlobalModule.ApplicationObject.Solution, EnvDTE80.Solution2)

        ' Holds the child data source names met while processing, kept distinct so the unchecking
        ' pass visits each name once.
        Dim ChildDataSourceNames As New StringCollection

        Dim DSNode As DataSourceNode
        Dim Filename As String
        'process commands
        'loop thru the tree and retrieve the xml documents associated to each node
        For Each node As TreeNode In DataSourceCollection


            If node.Checked Then
                'get the node type
                DSNode = node
                ' Tag holds the definition file path. CreateSolutionNode rewrites that file on
                ' disk, and each Generate pass reloads it from the same path, so they see the new
                ' Solution element.
                Filename = CType(node.Tag, String)
                Dim oNodeDoc As New XmlDocument
                oNodeDoc.Load(Filename)
                'create the solution node
                CreateSolutionNode(oNodeDoc, Filename, GlobalModule.ApplicationTypeFormInstance.AppType)

                'create the rest of the nodes

                'process command for the child data sources of lookups.
                'The command will determine the datasource is a lookup or a non-lookup datasource
                If Not oNodeDoc.DocumentElement.SelectSingleNode("ChildDataSources") Is Nothing Then
                    ' Each ChildDataSource names a file Name.xml in the data-entry directory of
                    ' the parent node's project. For example, a child named Address under project
                    ' P resolves to P's data-entry directory plus \Address.xml. The same
                    ' XmlDocument is reloaded with that file and stamped the same way.
                    Dim ChildDataSources As XmlNodeList = oNodeDoc.DocumentElement.SelectNodes("ChildDataSources/ChildDataSource")
                    Dim ChildPath As String
                    Dim ChildName As String
                    If Not ChildDataSources Is Nothing Then
                        For Each ChildNode As XmlNode In ChildDataSources
                            'get name
                            ChildName = ChildNode.SelectSingleNode("Name").InnerText
                            'get path

                            ChildPath = GlobalModule.GetDataEntryDirectory(DSNode.ProjectName) & "\" & ChildName & ".xml"
                            'get the xml file
                            oNodeDoc.Load(ChildPath)
                            'call CreateSolutionNode. This will create the datalayer only
                            CreateSolutionNode(oNodeDoc, ChildPath, GlobalModule.ApplicationTypeFormInstance.AppType)
                            'remember the child data source so it can be unchecked
                            If Not ChildDataSourceNames.Contains(ChildName) Then
                                ' A child shared by several checked definitions is stamped once
                                ' for each of them, but its name is recorded only once.
                                ChildDataSourceNames.Add(ChildName)
                            End If

                        Next

                    End If

                End If
                ' Releasing the document is enough here, because each stamped file has already
                ' been saved by CreateSolutionNode.
                oNodeDoc = Nothing
            End If

        Next

        'Uncheck child data sources
        Dim dSource As TreeNode
        ' After all stamping is done, every collected node whose Text equals a child name is
        ' unchecked. Each change of Checked raises trvFrom_AfterCheck for that node.
        For Each child As String In ChildDataSourceNames
            For index As Integer = 0 To DataSourceCollection.Count - 1

                dSource = DataSourceCollection.Item(index)
                If dSource.Text = child Then
                    dSource.Checked = False
                End If

            Next

        Next

    End Sub
    ''' <summary>
    ''' Generates the web project's code from the checked definitions. Each DataSource gets a search
    ''' form, a data entry form and a site map entry. In Web mode, lookups, the login class and the
    ''' data and business layers are also generated here. The method then saves the site map
    ''' template and produces the site map, master page, print page, default page and Web.config.
    ''' Global.asax and the login form follow when WebCustom is set, along with the principal and
    ''' identity classes in Web mode.
    ''' </summary>
    Private Sub GenerateWebApplicationCode()
        Dim oSolution As EnvDTE80.Solution2

        oSolution = CType(GlobalModule.ApplicationObject.Solution, EnvDTE80.Solution2)

        Dim oDoc As New XmlDocument
        Dim NavDoc As New XmlDocument
        Dim LoginFormPath As String = String.Empty
        Dim LoginDataSource As String = String.Empty

        'file path
        Dim NavFilePath As String = GlobalModule.GetMiscDirectory & "\WebSiteMap.xml"

        ' All web templates come from the misc directory. Several are stamped with
        ' CreateSolutionNode before their generator reads them from the same path.
        Dim ConfigFilePath As String = GlobalModule.GetMiscDirectory & "\WebConfig.xml"

        Dim PrintFormTempFilePath As String = GlobalModule.GetMiscDirectory & "\WebPrintForm.xml"
        Dim GlobalFormTempFilePath As String = GlobalModule.GetMiscDirectory & "\WebGlobal.xml"
        Dim LoginFormTempFilePath As String = GlobalModule.GetMiscDirectory & "\WebLoginForm.xml"
        Dim MasterPageTempFilePath As String = GlobalModule.GetMiscDirectory & "\WebMasterPage.xml"

        Dim ElementName As String = String.Empty
        Dim DefinitionPath As String = String.Empty
        Dim DefinitionDoc As XmlDocument = Nothing
        Dim PageName As String = String.Empty

        DisplayMessage("Generating code...")

        'Load Web Nav site file
        Try
            ' Loads the site map template and empties its first siteMapNode. RemoveAll drops that
            ' node's attributes as well as its children, and one child per DataSource is appended
            ' in the loop. If loading fails, NavDoc stays empty and each later append fails inside
            ' its own Catch.
            NavDoc.Load(NavFilePath)

            'remove all the nodes
            NavDoc.DocumentElement.SelectSingleNode("//siteMapNode").RemoveAll()
        Catch ex As Exception
        End Try



        ' The App_Code folder is added only for a pure Web application. The images and styles
        ' folders are added in both Web and Tier modes, each with its errors ignored.
        If AppType = Enumeration.ApplicationEnum.Web Then
            Try
                GlobalModule.AddAppCodeFolder(WebProj)
            Catch ex As Exception
            End Try
        End If

        'add images folder
        Try
            GlobalModule.AddImagesFolder(WebProj)
        Catch ex As Exception
        End Try

        'add styles images folder
        Try
            GlobalModule.AddStylesFolder(WebProj)
        Catch ex As Exception
        End Try


        'process commands
        'loop thru the tree and retrieve the xml documents associated to each node
        For Each node As TreeNode In DataSourceCollection

            If node.Checked Then
                DefinitionPath = CType(node.Tag, String)
                DefinitionDoc = New XmlDocument
                Try
                    DefinitionDoc.Load(DefinitionPath)
                    ' The root element's name selects the kind of definition: DataSource, Lookup,
                    ' LoginDataSource, or anything else. PageName is the text of the first Name
                    ' element anywhere in the document, and it labels the status messages and the
                    ' navigation entry.
                    ElementName = DefinitionDoc.DocumentElement.Name
                    PageName = DefinitionDoc.DocumentElement.SelectSingleNode("//Name").InnerText
                Catch ex As Exception
                End Try
                If Not DefinitionDoc Is Nothing Then
                    'both web and win generated code
                    If ElementName = "DataSource" Then

                        ' For a DataSource, the web project always gets a search form and a data
                        ' entry form, in Web and Tier modes alike. Each generator has its own
                        ' Catch, so one failure does not stop the other.
                        Try
                            'generate search form
                            'Search Form code
                            DisplayMessage("Generating " & PageName & " web search form code...")
                            If Solution.ProjectLanguage = Solution.LanguageEnum.VisualBasic Then
                                GenerateWebSearchForm(DefinitionPath, WebProj.Name, "VB")
                            Else
                                ' The C# branches set the shared ProjExt and FileExt values before
                                ' calling a generator. The VB branches leave those values as they
                                ' are.
                                ProjExt = "CSharp"
                                FileExt = ".cs"
                                GenerateWebSearchForm(DefinitionPath, WebProj.Name, "CSharp")
                            End If


                        Catch ex As Exception
                            DisplayMessage("Error occured : " & ex.Message)
                        End Try


                        Try

                            'generate data entry

                            'Data Entry code
                            DisplayMessage("Generating " & PageName & " web data entry form code...")
                            If Solution.ProjectLanguage = Solution.LanguageEnum.VisualBasic Then
                                GenerateWebDataEntryForm(DefinitionPath, WebProj.Name, "VB")
                            Else
                                ProjExt = "CSharp"
                                FileExt = ".cs"
                                GenerateWebDataEntryForm(DefinitionPath, WebProj.Name, "CSharp")
                            End If

                        Catch ex As Exception
                            DisplayMessage("Error occured : " & ex.Message)
                        End Try

                        'add navigation node
                        Try

                            Dim NewNavNode As XmlNode
                            Dim TitleAttribute As XmlAttribute
                            Dim UrlAttribute As XmlAttribute

                            NewNavNode = NavDoc.CreateElement("siteMapNode")
                            TitleAttribute = NavDoc.CreateAttribute("title")
                            UrlAttribute = NavDoc.CreateAttribute("url")

                            ' The URL comes from the ClassName attribute of SearchScreenClass. For
                            ' example, a class named CustomerSearch gives ~/CustomerSearch.aspx.
                            ' If SearchScreenClass is missing, .Value throws and only this entry
                            ' is skipped.
                            UrlAttribute.Value = "~/" & DefinitionDoc.DocumentElement.SelectSingleNode("SearchScreenClass/@ClassName").Value & ".aspx"

                            TitleAttribute.Value = PageName

                            'append attributes
                            NewNavNode.Attributes.Append(TitleAttribute)
                            NewNavNode.Attributes.Append(UrlAttribute)

                            'insert node
                            NavDoc.DocumentElement.SelectSingleNode("//siteMapNode").AppendChild(NewNavNode)

                        Catch ex As Exception
                            DisplayMessage("Error occured : " & ex.Message)
                        End Try

                        'dispose doc
                        DefinitionDoc = Nothing
                    End If

                    ' Lookup, login and data layer code goes into the web project only in Web
                    ' mode; in Tier mode the DL and BL passes produce it. A DataSource definition
                    ' also reaches the Else branch below, because its root name is neither Lookup
                    ' nor LoginDataSource. In Web mode it therefore gets data and business layer
                    ' classes in addition to its forms.
                    If AppType = Enumeration.ApplicationEnum.Web Then
                        If ElementName = "Lookup" Then
                            Try
                                DisplayMessage("Generating " & PageName & " lookup code...")
                                If Solution.ProjectLanguage = Solution.LanguageEnum.VisualBasic Then
                                    GenerateLookupClass(DefinitionPath, WebProj.Name, "VB")
                                Else
                                    ProjExt = "CSharp"
                                    FileExt = ".cs"
                                    GenerateLookupClass(DefinitionPath, WebProj.Name, "CSharp")
                                End If
                            Catch ex As Exception
                                DisplayMessage("Error occured : " & ex.Message)
                            End Try

                        ElseIf ElementName = "LoginDataSource" Then
                            Try

                                DisplayMessage("Generating " & PageName & " login code...")
                                If Solution.ProjectLanguage = Solution.LanguageEnum.VisualBasic Then
                                    GenerateDLLoginClass(DefinitionPath, WebProj.Name, "VB")
                                Else
                                    ProjExt = "CSharp"
                                    FileExt = ".cs"
                                    GenerateDLLoginClass(DefinitionPath, WebProj.Name, "CSharp")
                                End If


                                ' If several login definitions are checked, the last one processed
                                ' is the one used for the principal and identity classes after the
                                ' loop.
                                LoginDataSource = DefinitionPath

                            Catch ex As Exception
                                DisplayMessage("Error occured : " & ex.Message)
                            End Try
                        Else
                            'generate data layer according to user's selection
                            Try
                                'Data Layer code
                                DisplayMessage("Generating " & PageName & " data layer code...")
                                ' Stored procedures are attempted only when chkSP is checked.
                                ' Their failure is ignored, so the data layer class is still
                                ' generated.
                                If chkSP.Checked Then
                                    Try
                                        'generate stored procedures if user wants
                                        GenerateStoredProcedures(DefinitionPath, DLProj)
                                    Catch ex As Exception

                                    End Try
                                End If
                                If Solution.ProjectLanguage = Solution.LanguageEnum.VisualBasic Then
                                    GenerateDLClass(DefinitionPath, WebProj.Name, "VB")
                                Else
                                    ProjExt = "CSharp"
                                    FileExt = ".cs"
                                    GenerateDLClass(DefinitionPath, WebProj.Name, "CSharp")
                                End If
                            Catch ex As Exception
                                DisplayMessage("Error occured : " & ex.Message)
                            End Try

                            'Business Layer code
                            Try
                                'Business Layer code
                                'also generate child and collection classes if any
                                DisplayMessage("Generating " & PageName & " business layer code...")

                                ' The business class comes first, then its child and collection
                                ' classes, and both go into the web project.
                                If Solution.ProjectLanguage = Solution.LanguageEnum.VisualBasic Then
                                    GenerateBLClass(DefinitionPath, WebProj.Name, Nothing, "VB", False)
                                    GenerateBLChildAndCollectionClasses(DefinitionPath, WebProj.Name, WebProj.Name, "VB")
                                Else
                                    ProjExt = "CSharp"
                                    FileExt = ".cs"
                                    GenerateBLClass(DefinitionPath, WebProj.Name, Nothing, "CSharp", False)
                                    GenerateBLChildAndCollectionClasses(DefinitionPath, WebProj.Name, WebProj.Name, "CSharp")
                                End If
                            Catch ex As Exception
                                DisplayMessage("Error occured : " & ex.Message)
                            End Try

                        End If
                    End If
                End If
            End If
        Next

        Try
            'Save Navigation file
            NavDoc.Save(NavFilePath)
            NavDoc = Nothing

        Catch ex As Exception

        End Try

        Try
            DisplayMessage("Generating  web site map...")

            'Generate web site map
            GenerateWebSiteMap(NavFilePath, WebProj.Name)
        Catch ex As Exception
            DisplayMessage("Error occured : " & ex.Message)
        End Try

        Try
            DisplayMessage("Generating  web master page...")

            Try
                ' Templates are stamped with Tier, so BL and DL project elements are written
                ' whenever those projects exist, whatever mode the wizard is in. A failure in
                ' stamping is ignored and the generator reads the file as it stands.
                Dim CustDoc As New System.Xml.XmlDocument
                CustDoc.Load(MasterPageTempFilePath)
                'Create the solution node in the xml doc
                CreateSolutionNode(CustDoc, MasterPageTempFilePath, Enumeration.ApplicationEnum.Tier)
                CustDoc = Nothing
            Catch ex As Exception

            End Try

            If Solution.ProjectLanguage = Solution.LanguageEnum.VisualBasic Then
                GenerateWebMasterPage(MasterPageTempFilePath, WebProj.Name, GlobalModule.ApplicationTypeFormInstance.WebCustom, "VB")
            Else
                ProjExt = "CSharp"
                FileExt = ".cs"
                GenerateWebMasterPage(MasterPageTempFilePath, WebProj.Name, GlobalModule.ApplicationTypeFormInstance.WebCustom, "CSharp")

            End If
        Catch ex As Exception
            DisplayMessage("Error occured : " & ex.Message)
        End Try


        Try
            DisplayMessage("Generating  print page...")
            If Solution.ProjectLanguage = Solution.LanguageEnum.VisualBasic Then
                ' The print page template is passed to its generator without being stamped.
                GenerateWebPrintForm(PrintFormTempFilePath, WebProj.Name, "VB")
            Else
                ProjExt = "CSharp"
                FileExt = ".cs"
                GenerateWebPrintForm(PrintFormTempFilePath, WebProj.Name, "CSharp")
            End If
        Catch ex As Exception
            DisplayMessage("Error occured : " & ex.Message)
        End Try
        Try
            DisplayMessage("Generatingdefault.aspx web page...")
            If Solution.ProjectLanguage = Solution.LanguageEnum.VisualBasic Then
                GenerateWebDefaultPage(WebProj.Name, "VB")
            Else
                ProjExt = "CSharp"
                FileExt = ".cs"
                GenerateWebDefaultPage(WebProj.Name, "CSharp")
            End If
        Catch ex As Exception
            DisplayMessage("Error occured : " & ex.Message)
        End Try

        Try
            DisplayMessage("Generating  Web.Config...")

            'Generate web config
            GenerateWebConfig(ConfigFilePath, WebProj.Name)
        Catch ex As Exception
            DisplayMessage("Error occured : " & ex.Message)
        End Try

        'security file
        If AppType = Enumeration.ApplicationEnum.Web Then
            ' Only a Web-mode application with WebCustom set gets the security classes here. They
            ' are the principal and identity classes built from the checked login definition.
            If GlobalModule.ApplicationTypeFormInstance.WebCustom Then
                'principal and identity classes
                Try
                    ' This is empty when no LoginDataSource node was checked. In that case the
                    ' principal and identity classes are skipped, but Global.asax and the login
                    ' form are still generated.
                    If LoginDataSource <> String.Empty Then
                        DisplayMessage("Generating security principal...")
                        If Solution.ProjectLanguage = Solution.LanguageEnum.VisualBasic Then
                            GenerateBLPrincipalClass(LoginDataSource, WebProj.Name, "VB")
                        Else
                            ProjExt = "CSharp"
                            FileExt = ".cs"
                            GenerateBLPrincipalClass(LoginDataSource, WebProj.Name, "CSharp")
                        End If
                        DisplayMessage("Generating security identity...")
                        If Solution.ProjectLanguage = Solution.LanguageEnum.VisualBasic Then
                            GenerateBLIdentityClass(LoginDataSource, WebProj.Name, "VB")
                        Else
                            ProjExt = "CSharp"
                            FileExt = ".cs"
                            GenerateBLIdentityClass(LoginDataSource, WebProj.Name, "CSharp")
                        End If
                    End If
                Catch ex As Exception
                    DisplayMessage("Error occured : " & ex.Message)
                End Try
            End If

            If GlobalModule.ApplicationTypeFormInstance.WebCustom Then

                Try
                    Dim CustDoc As New System.Xml.XmlDocument
                    ' The Global.asax template is stamped before its generator reads it from the
                    ' same path.
                    CustDoc.Load(GlobalFormTempFilePath)
                    'Create the solution node in the xml doc
                    CreateSolutionNode(CustDoc, GlobalFormTempFilePath, Enumeration.ApplicationEnum.Tier)
                    CustDoc = Nothing
                Catch ex As Exception

                End Try

                Try
                    DisplayMessage("Generating  Global.asax code...")
                    If Solution.ProjectLanguage = Solution.LanguageEnum.VisualBasic Then
                        GlobalModule.GenerateWebGlobal(GlobalFormTempFilePath, WebProj.Name, "VB")
                    Else
                        ProjExt = "CSharp"
                        FileExt = ".cs"
                        GlobalModule.GenerateWebGlobal(GlobalFormTempFilePath, WebProj.Name, "CSharp")
                    End If
                Catch ex As Exception
                    DisplayMessage("Error occured : " & ex.Message)
                End Try

                Try
                    Dim CustDoc As New System.Xml.XmlDocument
                    ' The login form template is stamped the same way, then generated into the web
                    ' project.
                    CustDoc.Load(LoginFormTempFilePath)
                    'Create the solution node in the xml doc
                    CreateSolutionNode(CustDoc, LoginFormTempFilePath, Enumeration.ApplicationEnum.Tier)
                    CustDoc = Nothing
                Catch ex As Exception

                End Try


                Try
                    DisplayMessage("Generating  web logon form code...")
                    If Solution.ProjectLanguage = Solution.LanguageEnum.VisualBasic Then
                        GlobalModule.GenerateWebLoginForm(LoginFormTempFilePath, WebProj.Name, "VB")
                    Else
                        ProjExt = "CSharp"
                        FileExt = ".cs"
                        GlobalModule.GenerateWebLoginForm(LoginFormTempFilePath, WebProj.Name, "CSharp")
                    End If
                Catch ex As Exception
                    DisplayMessage("Error occured : " & ex.Message)
                End Try

            End If
            'logon form
        ElseIf AppType = Enumeration.ApplicationEnum.Tier Then
            'for web and tier generate global.asax and just one logonForm

            If GlobalModule.ApplicationTypeFormInstance.WebCustom Then

                ' In Tier mode with WebCustom set, the web project gets only Global.asax and the
                ' login form. No principal or identity class is generated here;
                ' GenerateBLApplicationCode handles those for the business layer.
                Try
                    Dim CustDoc As New System.Xml.XmlDocument
                    CustDoc.Load(GlobalFormTempFilePath)
                    'Create the solution node in the xml doc
                    CreateSolutionNode(CustDoc, GlobalFormTempFilePath, Enumeration.ApplicationEnum.Tier)
                    CustDoc = Nothing
                Catch ex As Exception

                End Try

                Try
                    DisplayMessage("Generating  Global.asax code...")
                    If Solution.ProjectLanguage = Solution.LanguageEnum.VisualBasic Then
                        GlobalModule.GenerateWebGlobal(GlobalFormTempFilePath, WebProj.Name, "VB")
                    Else
                        ProjExt = "CSharp"
                        FileExt = ".cs"
                        GlobalModule.GenerateWebGlobal(GlobalFormTempFilePath, WebProj.Name, "CSharp")
                    End If
                Catch ex As Exception
                    DisplayMessage("Error occured : " & ex.Message)
                End Try


                Try
                    Dim CustDoc As New System.Xml.XmlDocument
                    CustDoc.Load(LoginFormTempFilePath)
                    'Create the solution node in the xml doc
                    CreateSolutionNode(CustDoc, LoginFormTempFilePath, Enumeration.ApplicationEnum.Tier)
                    CustDoc = Nothing
                Catch ex As Exception

                End Try


                Try
                    DisplayMessage("Generating  web logon form code...")
                    If Solution.ProjectLanguage = Solution.LanguageEnum.VisualBasic Then
                        GlobalModule.GenerateWebLoginForm(LoginFormTempFilePath, WebProj.Name, "VB")
                    Else
                        ProjExt = "CSharp"
                        FileExt = ".cs"
                        GlobalModule.GenerateWebLoginForm(LoginFormTempFilePath, WebProj.Name, "CSharp")
                    End If
                Catch ex As Exception
                    DisplayMessage("Error occured : " & ex.Message)
                End Try
            End If

        End If
    End Sub

    ''' <summary>
    ''' Generates the Windows project's code from the checked definitions. Each DataSource gets a
    ''' search form, a data entry form and an entry in the main form's search menu. In Win mode,
    ''' lookups, the login class and the data and business layers are also generated here. The
    ''' method then saves the menu template and produces the main form, the startup object and the
    ''' config. Security classes and a login form follow when WinCustom is set.
    ''' </summary>
    Private Sub GenerateWinApplicationCode()
        Dim oSolution As EnvDTE80.Solution2

        oSolution = CType(GlobalModule.ApplicationObject.Solution, EnvDTE80.Solution2)

        Dim oDoc As New XmlDocument
        Dim MenuDoc As New XmlDocument
        Dim LoginFormPath As String = String.Empty
        Dim LoginDataSource As String = String.Empty
        'xml menu file
        Dim MenuFilePath As String = GetAssemblyDirectory() & "\Projects\Miscelleneous\WinMainForm.xml"
        Dim MenuXmlNode As XmlNode = Nothing
        Dim UrlXmlElement As XmlCDataSection

        ' The Windows templates are found under Projects\Miscelleneous beside the add-in assembly,
        ' not through GetMiscDirectory.
        Dim ConfigFilePath As String = GetAssemblyDirectory() & "\Projects\Miscelleneous\WinConfig.xml"

        Dim LoginFormTempFilePath As String = GetAssemblyDirectory() & "\Projects\Miscelleneous\WinLoginForm.xml"

        Dim ElementName As String = String.Empty
        Dim DefinitionPath As String = String.Empty
        Dim DefinitionDoc As XmlDocument = Nothing
        Dim PageName As String = String.Empty

        DisplayMessage("Generating code...")

        'Load menu file
        Try
            MenuDoc.Load(MenuFilePath)
            ' The menu template must hold a Menu whose Name child is mnuSearch and which has a
            ' MenuItems child. That list is emptied here and refilled with one item per
            ' DataSource. If any step fails, MenuXmlNode is left Nothing and each later append
            ' lands in its own Catch.
            MenuXmlNode = MenuDoc.DocumentElement.SelectSingleNode("//Menu[Name='mnuSearch']")
            MenuXmlNode = MenuXmlNode.SelectSingleNode("MenuItems")
            MenuXmlNode.RemoveAll()
        Catch ex As Exception
        End Try


        ' The Windows folder is added only for a pure Win application; errors are ignored.
        If AppType = Enumeration.ApplicationEnum.Win Then
            Try
                GlobalModule.AddWinFolder(WinProj)
            Catch ex As Exception
            End Try

        End If


        'process commands
        'loop thru the tree and retrieve the xml documents associated to each node
        For Each node As TreeNode In DataSourceCollection

            If node.Checked Then
                DefinitionPath = CType(node.Tag, String)
                DefinitionDoc = New XmlDocument
                Try
                    DefinitionDoc.Load(DefinitionPath)
                    ElementName = DefinitionDoc.DocumentElement.Name
                    PageName = DefinitionDoc.DocumentElement.SelectSingleNode("//Name").InnerText
                Catch ex As Exception
                End Try
                If Not DefinitionDoc Is Nothing Then
                    'both web and win generated code
                    If ElementName = "DataSource" Then

                        ' For a DataSource, the Windows project gets a search form and a data
                        ' entry form in both Win and Tier modes. Each generator is wrapped in its
                        ' own Catch.
                        Try
                            'generate search form
                            'Search Form code
                            DisplayMessage("Generating " & PageName & " win search form code...")
                            If Solution.ProjectLanguage = Solution.LanguageEnum.VisualBasic Then
                                GenerateWinSearchForm(DefinitionPath, WinProj.Name, "VB")
                            Else
                                ProjExt = "CSharp"
                                FileExt = ".cs"
                                GenerateWinSearchForm(DefinitionPath, WinProj.Name, "CSharp")
                            End If


                        Catch ex As Exception
                            DisplayMessage("Error occured : " & ex.Message)
                        End Try


                        Try

                            'generate data entry

                            'Data Entry code
                            DisplayMessage("Generating " & PageName & " win data entry form code...")
                            If Solution.ProjectLanguage = Solution.LanguageEnum.VisualBasic Then
                                GenerateWinDataEntryForm(DefinitionPath, WinProj.Name, "VB")
                            Else
                                ProjExt = "CSharp"
                                FileExt = ".cs"
                                GenerateWinDataEntryForm(DefinitionPath, WinProj.Name, "CSharp")
                            End If


                        Catch ex As Exception
                            DisplayMessage("Error occured : " & ex.Message)
                        End Try

                        'add menu node
                        Try
                            Dim NewMenuNode As XmlNode
                            Dim MenuNameNode As XmlElement
                            Dim MenuTextNode As XmlElement
                            Dim MenuVBNode As XmlElement

                            ' Each menu item holds a Name of mnu plus PageName and a Text of
                            ' PageName. It also holds a code element named VBCode or CSharpCode,
                            ' chosen by the project language.
                            NewMenuNode = MenuDoc.CreateElement("MenuItem")
                            MenuNameNode = MenuDoc.CreateElement("Name")
                            MenuTextNode = MenuDoc.CreateElement("Text")
                            If Solution.ProjectLanguage = Solution.LanguageEnum.VisualBasic Then
                                MenuVBNode = MenuDoc.CreateElement("VBCode")
                            Else
                                MenuVBNode = MenuDoc.CreateElement("CSharpCode")
                            End If

                            MenuTextNode.InnerText = PageName
                            MenuNameNode.InnerText = "mnu" & PageName
                            Dim VBContent As String = String.Empty
                            If Solution.ProjectLanguage = Solution.LanguageEnum.CSharp Then
                                ' The C# click body creates a new form in a local variable named
                                ' after the class. For example, class OrderSearch and page Orders
                                ' give: string MethodName = "mnuOrders_Click"; OrderSearch
                                ' OrderSearch = new OrderSearch(); then MdiParent = this and
                                ' Show(). All of this sits in a try block whose catch calls
                                ' PublishException.
                                VBContent = VBContent & "string MethodName = " & """" & "mnu" & PageName & "_Click" & """" & ";" & System.Environment.NewLine
                                VBContent = VBContent & "try" & System.Environment.NewLine
                                VBContent = VBContent & "{" & System.Environment.NewLine
                                VBContent = VBContent & DefinitionDoc.DocumentElement.SelectSingleNode("SearchScreenClass/@ClassName").Value & " " & DefinitionDoc.DocumentElement.SelectSingleNode("SearchScreenClass/@ClassName").Value & " = " & "new" & " " & DefinitionDoc.DocumentElement.SelectSingleNode("SearchScreenClass/@ClassName").Value & "();" & System.Environment.NewLine
                                VBContent = VBContent & DefinitionDoc.DocumentElement.SelectSingleNode("SearchScreenClass/@ClassName").Value & ".MdiParent = this;" & System.Environment.NewLine
                                VBContent = VBContent & DefinitionDoc.DocumentElement.SelectSingleNode("SearchScreenClass/@ClassName").Value & ".Show();" & System.Environment.NewLine
                                VBContent = VBContent & "}" & System.Environment.NewLine
                                VBContent = VBContent & "catch(Exception ex)" & System.Environment.NewLine
                                VBContent = VBContent & "{" & System.Environment.NewLine
                                VBContent = VBContent & "PublishException(ex, MethodName);" & System.Environment.NewLine
                                VBContent = VBContent & "}" & System.Environment.NewLine

                            Else
                                ' The VB click body creates no instance. It refers to the form by
                                ' its class name, so with class OrderSearch it emits
                                ' OrderSearch.MdiParent = Me and OrderSearch.Show() inside a Try
                                ' block whose Catch calls PublishException.
                                VBContent = VBContent & "Dim MethodName As String = " & """" & "mnu" & PageName & "_Click" & """" & System.Environment.NewLine
                                VBContent = VBContent & "Try" & System.Environment.NewLine
                                VBContent = VBContent & DefinitionDoc.DocumentElement.SelectSingleNode("SearchScreenClass/@ClassName").Value & ".MdiParent = Me" & System.Environment.NewLine
                                VBContent = VBContent & DefinitionDoc.DocumentElement.SelectSingleNode("SearchScreenClass/@ClassName").Value & ".Show()" & System.Environment.NewLine
                                VBContent = VBContent & "Catch ex As Exception" & System.Environment.NewLine
                                VBContent = VBContent & "PublishException(ex, MethodName)" & System.Environment.NewLine
                                VBContent = VBContent & "End Try"

                            End If
                            ' Putting the code in a CDATA section keeps quotes, braces and line
                            ' breaks in the saved XML as they are.
                            UrlXmlElement = MenuDoc.CreateCDataSection(VBContent)

                            'append code
                            MenuVBNode.AppendChild(UrlXmlElement)

                            NewMenuNode.AppendChild(MenuNameNode)
                            NewMenuNode.AppendChild(MenuTextNode)
                            NewMenuNode.AppendChild(MenuVBNode)

                            'insert node
                            MenuXmlNode.AppendChild(NewMenuNode)


                        Catch ex As Exception
                            DisplayMessage("Error occured : " & ex.Message)
                        End Try

                        'dispose doc
                        DefinitionDoc = Nothing
                    End If
                    ' As on the web side, a DataSource falls through to the Else branch in Win
                    ' mode. There it gets data and business layer classes in the Windows project.
                    If AppType = Enumeration.ApplicationEnum.Win Then
                        If ElementName = "Lookup" Then
                            Try
                                DisplayMessage("Generating " & PageName & " lookup code...")
                                If Solution.ProjectLanguage = Solution.LanguageEnum.VisualBasic Then
                                    GenerateLookupClass(DefinitionPath, WinProj.Name, "VB")
                                Else
                                    ProjExt = "CSharp"
                                    FileExt = ".cs"
                                    GenerateLookupClass(DefinitionPath, WinProj.Name, "CSharp")
                                End If

                            Catch ex As Exception
                                DisplayMessage("Error occured : " & ex.Message)
                            End Try

                        ElseIf ElementName = "LoginDataSource" Then
                            Try

                                DisplayMessage("Generating " & PageName & " login code...")
                                If Solution.ProjectLanguage = Solution.LanguageEnum.VisualBasic Then
                                    GenerateDLLoginClass(DefinitionPath, WinProj.Name, "VB")
                                Else
                                    ProjExt = "CSharp"
                                    FileExt = ".cs"
                                    GenerateDLLoginClass(DefinitionPath, WinProj.Name, "CSharp")
                                End If

                                ' If several login definitions are checked, the last one processed
                                ' is the one used for the Win security classes below.
                                LoginDataSource = DefinitionPath

                            Catch ex As Exception
                                DisplayMessage("Error occured : " & ex.Message)
                            End Try

                        Else

                            'generate data layer according to user's selection
                            Try
                                'Data Layer code
                                DisplayMessage("Generating " & PageName & " data layer code...")
                                ' Stored procedures are attempted only when chkSP is checked, and
                                ' their failure is ignored.
                                If chkSP.Checked Then
                                    Try
                                        'generate stored procedures if user wants
                                        GenerateStoredProcedures(DefinitionPath, DLProj)
                                    Catch ex As Exception

                                    End Try
                                End If
                                If Solution.ProjectLanguage = Solution.LanguageEnum.VisualBasic Then
                                    GenerateDLClass(DefinitionPath, WinProj.Name, "VB")
                                Else
                                    ProjExt = "CSharp"
                                    FileExt = ".cs"
                                    GenerateDLClass(DefinitionPath, WinProj.Name, "CSharp")
                                End If
                            Catch ex As Exception
                                DisplayMessage("Error occured : " & ex.Message)
                            End Try

                            'Business Layer code
                            Try
                                'Business Layer code
                                'also generate child and collection classes if any
                                DisplayMessage("Generating " & PageName & " business layer code...")
                                If Solution.ProjectLanguage = Solution.LanguageEnum.VisualBasic Then

                                    'criteria, Projectname, DatalayerName, Language   
                                    GenerateBLClass(DefinitionPath, WinProj.Name, Nothing, "VB", False)
                                    GenerateBLChildAndCollectionClasses(DefinitionPath, WinProj.Name, WinProj.Name, "VB")
                                Else

                                    'criteria, Projectname, DatalayerName, Language
                                    ProjExt = "CSharp"
                                    FileExt = ".cs"
                                    GenerateBLClass(DefinitionPath, WinProj.Name, WinProj.Name, "CSharp", False)
                                    GenerateBLChildAndCollectionClasses(DefinitionPath, WinProj.Name, WinProj.Name, "CSharp")
                                End If
                            Catch ex As Exception
                                DisplayMessage("Error occured : " & ex.Message)
                            End Try

                        End If
                    End If
                End If
            End If
        Next

        Try
            'Save Menu file
            MenuDoc.Save(MenuFilePath)
            MenuDoc = Nothing

        Catch ex As Exception

        End Try

        Try
            DisplayMessage("Generating  Main Form...")

            'Generate menu file
            If Solution.ProjectLanguage = Solution.LanguageEnum.VisualBasic Then
                ' The main form is generated from the saved menu file. Its errors share a Catch
                ' with the startup object setting, so a failure here also skips that setting.
                GenerateWinMainForm(MenuFilePath, WinProj.Name, GlobalModule.ApplicationTypeFormInstance.WinCustom, "VB")
            Else
                GenerateWinMainForm(MenuFilePath, WinProj.Name, GlobalModule.ApplicationTypeFormInstance.WinCustom, "CSharp")
            End If

            If Solution.ProjectLanguage = Solution.LanguageEnum.VisualBasic Then
                ' The startup object depends on the language: VB starts from Name.MainForm and C#
                ' from Name.Program, where Name is the Windows project's name.
                WinProj.Properties.Item("StartupObject").Value = WinProj.Name & ".MainForm"
            Else
                WinProj.Properties.Item("StartupObject").Value = WinProj.Name & ".Program"
            End If
        Catch ex As Exception
        End Try

        Try
            ' The config is generated from its template with the Windows project's name.
            DisplayMessage("Generating  Win.Config...")

            'Generate win config
            GenerateWinConfig(ConfigFilePath, WinProj.Name)
        Catch ex As Exception
            DisplayMessage("Error occured : " & ex.Message)
        End Try
        'security file
        If AppType = Enumeration.ApplicationEnum.Win Then
            ' Only a Win-mode application with WinCustom set gets principal and identity classes
            ' in the Windows project. They are built only if a login definition was checked.
            If GlobalModule.ApplicationTypeFormInstance.WinCustom Then
                'principal and identity classes
                Try
                    If LoginDataSource <> String.Empty Then
                        DisplayMessage("Generating security principal...")
                        If Solution.ProjectLanguage = Solution.LanguageEnum.VisualBasic Then
                            GenerateBLPrincipalClass(LoginDataSource, WinProj.Name, "VB")
                        Else
                            ProjExt = "CSharp"
                            FileExt = ".cs"
                            GenerateBLPrincipalClass(LoginDataSource, WinProj.Name, "CSharp")
                        End If
                        DisplayMessage("Generating security identity...")
                        If Solution.ProjectLanguage = Solution.LanguageEnum.VisualBasic Then
                            GenerateBLIdentityClass(LoginDataSource, WinProj.Name, "VB")
                        Else
                            ProjExt = "CSharp"
                            FileExt = ".cs"
                            GenerateBLIdentityClass(LoginDataSource, WinProj.Name, "CSharp")
                        End If
                    End If
                Catch ex As Exception
                    DisplayMessage("Error occured : " & ex.Message)
                End Try
            End If

        End If

        Try

            'logon form
            If AppType = Enumeration.ApplicationEnum.Win Then
                'generate just one logonForm
                If GlobalModule.ApplicationTypeFormInstance.WinCustom Then
                    ' In Win and Tier modes alike, WinCustom produces one login form. Its template
                    ' is stamped before generation, and a stamping failure is ignored.
                    DisplayMessage("Generating  win logon form code...")
                    Try
                        Dim CustDoc As New System.Xml.XmlDocument
                        CustDoc.Load(LoginFormTempFilePath)
                        'Create the solution node in the xml doc
                        CreateSolutionNode(CustDoc, LoginFormTempFilePath, Enumeration.ApplicationEnum.Tier)
                        CustDoc = Nothing
                    Catch ex As Exception

                    End Try

                    If Solution.ProjectLanguage = Solution.LanguageEnum.VisualBasic Then
                        GenerateWinLoginForm(LoginFormTempFilePath, WinProj.Name, "VB")
                    Else
                        ProjExt = "CSharp"
                        FileExt = ".cs"
                        GenerateWinLoginForm(LoginFormTempFilePath, WinProj.Name, "CSharp")
                    End If


                End If
            ElseIf AppType = Enumeration.ApplicationEnum.Tier Then
                'generate just one logonForm
                If GlobalModule.ApplicationTypeFormInstance.WinCustom Then
                    DisplayMessage("Generating  win logon form code...")
                    Try
                        Dim CustDoc As New System.Xml.XmlDocument
                        CustDoc.Load(LoginFormTempFilePath)
                        'Create the solution node in the xml doc
                        CreateSolutionNode(CustDoc, LoginFormTempFilePath, Enumeration.ApplicationEnum.Tier)
                        CustDoc = Nothing
                    Catch ex As Exception

                    End Try

                    If Solution.ProjectLanguage = Solution.LanguageEnum.VisualBasic Then
                        GenerateWinLoginForm(LoginFormTempFilePath, WinProj.Name, "VB")
                    Else
                        ProjExt = "CSharp"
                        FileExt = ".cs"
                        GenerateWinLoginForm(LoginFormTempFilePath, WinProj.Name, "CSharp")
                    End If

                End If
            End If
        Catch ex As Exception
            DisplayMessage("Error occured : " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Generates into the DL project, and only in Tier mode. It produces lookup classes, the login
    ''' data class, and, for every other definition including DataSource, optional stored procedures
    ''' plus a data layer class. No UI or business code is produced here.
    ''' </summary>
    Private Sub GenerateDLApplicationCode()
        Dim oSolution As EnvDTE80.Solution2

        oSolution = CType(GlobalModule.ApplicationObject.Solution, EnvDTE80.Solution2)

        Dim oDoc As New XmlDocument
        Dim LoginDataSource As New XmlDocument
        Dim LoginFormPath As String = String.Empty

        Dim LoginDataSourcePath As String = String.Empty

        Dim ElementName As String = String.Empty
        Dim DefinitionPath As String = String.Empty
        Dim DefinitionDoc As XmlDocument = Nothing
        Dim PageName As String = String.Empty


        DisplayMessage("Generating DL code...")


        'process commands
        'loop thru the tree and retrieve the xml documents associated to each node
        For Each node As TreeNode In DataSourceCollection

            If node.Checked Then
                DefinitionPath = CType(node.Tag, String)
                DefinitionDoc = New XmlDocument
                Try
                    DefinitionDoc.Load(DefinitionPath)
                    ElementName = DefinitionDoc.DocumentElement.Name
                    PageName = DefinitionDoc.DocumentElement.SelectSingleNode("//Name").InnerText
                Catch ex As Exception
                End Try


                If Not DefinitionDoc Is Nothing Then
                    'Generate Tier Assembly
                    If AppType = Enumeration.ApplicationEnum.Tier Then
                        ' The branches mirror the Web and Win data layer branches, but each one
                        ' targets DLProj.
                        If ElementName = "Lookup" Then
                            Try
                                DisplayMessage("Generating " & PageName & " lookup code...")
                                If Solution.ProjectLanguage = Solution.LanguageEnum.VisualBasic Then
                                    GenerateLookupClass(DefinitionPath, DLProj.Name, "VB")
                                Else
                                    ProjExt = "CSharp"
                                    FileExt = ".cs"
                                    GenerateLookupClass(DefinitionPath, DLProj.Name, "CSharp")
                                End If

                            Catch ex As Exception
                                DisplayMessage("Error occured : " & ex.Message)
                            End Try

                            'generate login DL
                        ElseIf ElementName = "LoginDataSource" Then
                            Try
                                DisplayMessage("Generating " & PageName & " login code...")
                                If Solution.ProjectLanguage = Solution.LanguageEnum.VisualBasic Then
                                    GenerateDLLoginClass(DefinitionPath, DLProj.Name, "VB")
                                Else
                                    ProjExt = "CSharp"
                                    FileExt = ".cs"
                                    GenerateDLLoginClass(DefinitionPath, DLProj.Name, "CSharp")
                                End If

                                LoginDataSourcePath = DefinitionPath

                            Catch ex As Exception
                                DisplayMessage("Error occured : " & ex.Message)
                            End Try

                        Else

                            'generate data layer according to user's selection
                            Try
                                'Data Layer code
                                DisplayMessage("Generating " & PageName & " data layer code...")
                                ' Stored procedures are tried only when chkSP is checked, and a
                                ' failure still lets the data layer class be generated.
                                If chkSP.Checked Then
                                    Try
                                        'generate stored procedures if user wants
                                        GenerateStoredProcedures(DefinitionPath, DLProj)
                                    Catch ex As Exception

                                    End Try
                                End If
                                If Solution.ProjectLanguage = Solution.LanguageEnum.VisualBasic Then
                                    GenerateDLClass(DefinitionPath, DLProj.Name, "VB")
                                Else
                                    ProjExt = "CSharp"
                                    FileExt = ".cs"
                                    GenerateDLClass(DefinitionPath, DLProj.Name, "CSharp")
                                End If
                            Catch ex As Exception
                                DisplayMessage("Error occured : " & ex.Message)
                            End Try


                        End If
                    End If
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Generates into the BL project, and only in Tier mode. Each DataSource gets a business class
    ''' plus its child and collection classes. A checked login definition is remembered and later
    ''' yields principal and identity classes when WinCustom is set. Lookups produce nothing here.
    ''' </summary>
    Private Sub GenerateBLApplicationCode()
        Dim oSolution As EnvDTE80.Solution2

        oSolution = CType(GlobalModule.ApplicationObject.Solution, EnvDTE80.Solution2)

        Dim ElementName As String = String.Empty
        Dim DefinitionPath As String = String.Empty
        Dim DefinitionDoc As XmlDocument = Nothing
        Dim PageName As String = String.Empty
        Dim LoginDataSourcePath As String = String.Empty

        DisplayMessage("Generating Business Layer Code...")

        'process commands
        'loop thru the tree and retrieve the xml documents associated to each node
        For Each node As TreeNode In DataSourceCollection

            If node.Checked Then
                DefinitionPath = CType(node.Tag, String)
                DefinitionDoc = New XmlDocument
                Try
                    DefinitionDoc.Load(DefinitionPath)
                    ElementName = DefinitionDoc.DocumentElement.Name
                    PageName = DefinitionDoc.DocumentElement.SelectSingleNode("//Name").InnerText
                Catch ex As Exception
                End Try


                If Not DefinitionDoc Is Nothing Then
                    'Generate Tier Assembly
                    If AppType = Enumeration.ApplicationEnum.Tier Then
                        ' The login definition produces no class in this loop. Its path is only
                        ' kept for the security classes generated after the loop.
                        If ElementName = "LoginDataSource" Then
                            Try
                                LoginDataSourcePath = DefinitionPath
                            Catch ex As Exception
                                DisplayMessage("Error occured : " & ex.Message)
                            End Try
                        ElseIf ElementName = "DataSource" Then
                            ' Only DataSource definitions reach the business layer; any other root
                            ' name is passed over.
                            Try
                                DisplayMessage("Generating " & PageName & " business layer code...")
                                If Solution.ProjectLanguage = Solution.LanguageEnum.VisualBasic Then
                                    GenerateBLClass(DefinitionPath, BLProj.Name, Nothing, "VB", False)
                                    GenerateBLChildAndCollectionClasses(DefinitionPath, BLProj.Name, Nothing, "VB")
                                Else
                                    ProjExt = "CSharp"
                                    FileExt = ".cs"
                                    GenerateBLClass(DefinitionPath, BLProj.Name, DLProj.Name, "CSharp", False)
                                    GenerateBLChildAndCollectionClasses(DefinitionPath, BLProj.Name, DLProj.Name, "CSharp")
                                End If
                            Catch ex As Exception
                                DisplayMessage("Error occured : " & ex.Message)
                            End Try
                        End If
                    End If
                End If
            End If
        Next

        'security file
        If GlobalModule.ApplicationTypeFormInstance.WinCustom Then
            'principal and identity classes
            Try
                ' This is empty when no LoginDataSource node was checked, and then the security
                ' classes are skipped.
                If LoginDataSourcePath <> String.Empty Then
                    DisplayMessage("Generating security principal...")
                    If Solution.ProjectLanguage = Solution.LanguageEnum.VisualBasic Then
                        GenerateBLPrincipalClass(LoginDataSourcePath, BLProj.Name, "VB")
                    Else
                        ProjExt = "CSharp"
                        FileExt = ".cs"
                        GenerateBLPrincipalClass(LoginDataSourcePath, BLProj.Name, "CSharp")
                    End If
                    DisplayMessage("Generating security identity...")
                    If Solution.ProjectLanguage = Solution.LanguageEnum.VisualBasic Then
                        GenerateBLIdentityClass(LoginDataSourcePath, BLProj.Name, "VB")
                    Else
                        ProjExt = "CSharp"
                        FileExt = ".cs"
                        GenerateBLIdentityClass(LoginDataSourcePath, BLProj.Name, "CSharp")
                    End If
                End If
            Catch ex As Exception
                DisplayMessage("Error occured : " & ex.Message)
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Stamps a definition or template document with a Solution element and saves it back to
    ''' CommandPath. The element carries the solution's full path, a language attribute and one
    ''' child per created project. The AppType parameter shadows the field of the same name, so
    ''' callers decide whether BL and DL children are written.
    ''' </summary>
    Private Sub CreateSolutionNode(ByVal XmlDoc As System.Xml.XmlDocument, ByVal CommandPath As String, ByVal AppType As Enumeration.ApplicationEnum)
        Dim oSolution As EnvDTE80.Solution2
        oSolution = CType(GlobalModule.ApplicationObject.Solution, EnvDTE80.Solution2)
        Dim SolutionNode As XmlNode
        Dim SolutionAttribute As XmlAttribute
        Dim LanguageAttribute As XmlAttribute

        'if already exists, delete it
        If Not XmlDoc.DocumentElement.SelectSingleNode("Solution") Is Nothing Then
            ' Removing an earlier Solution element lets the same file be stamped repeatedly, as
            ' ProcessCommands can do for a shared child, without piling up Solution elements.
            XmlDoc.DocumentElement.RemoveChild(XmlDoc.DocumentElement.SelectSingleNode("Solution"))
        End If
        'add solution node
        SolutionNode = XmlDoc.DocumentElement.AppendChild(XmlDoc.CreateElement("Solution"))

        SolutionAttribute = XmlDoc.CreateAttribute("Name")
        ' FullName gives the path of the solution file, so the generated code can locate the
        ' solution.
        SolutionAttribute.Value = oSolution.FullName

        SolutionNode.Attributes.Append(SolutionAttribute)


        'add language node
        LanguageAttribute = XmlDoc.CreateAttribute("Language")
        ' The attribute value is a fixed literal for each language choice. Any other choice leaves
        ' the attribute empty.
        Select Case ApplicationTypeFormInstance.Language
            Case Enumeration.LanguageEnum.VisualBasic
                LanguageAttribute.Value = "VB.BET"
            Case Enumeration.LanguageEnum.CSharp
                LanguageAttribute.Value = "CSharp"

        End Select
        SolutionNode.Attributes.Append(LanguageAttribute)

        ' SolutionNode is already the last child of the root, so appending it again only moves it
        ' to the same place and adds no copy.
        XmlDoc.DocumentElement.AppendChild(SolutionNode)

        'also add project nodes to use it as backup in case some projects were not included for generation
        Dim TypeSolutionAttribute As XmlAttribute
        Dim ListAttribute As XmlAttribute
        Dim ListChildSolutionNode As XmlNode
        Dim SubListAttribute As XmlAttribute
        Dim SubListChildSolutionNode As XmlNode


        ' BL and DL children are written only when the caller passes Tier. Win and Web children
        ' are written whenever those projects exist. For example, in Tier mode with Web and DL
        ' created, Solution gets a DLProject child followed by a WebProject child.
        Select Case AppType
            Case Enumeration.ApplicationEnum.Tier

                If Not BLProj Is Nothing Then
                    ListChildSolutionNode = XmlDoc.CreateElement("BLProject")
                    ListAttribute = XmlDoc.CreateAttribute("Name")
                    ListAttribute.Value = BLProj.Name
                    ListChildSolutionNode.Attributes.Append(ListAttribute)

                    TypeSolutionAttribute = XmlDoc.CreateAttribute("Type")
                    TypeSolutionAttribute.Value = "BLProject"
                    ListChildSolutionNode.Attributes.Append(TypeSolutionAttribute)

                    SolutionNode.AppendChild(ListChildSolutionNode)
                End If

                If Not DLProj Is Nothing Then
                    SubListChildSolutionNode = XmlDoc.CreateElement("DLProject")
                    SubListAttribute = XmlDoc.CreateAttribute("Name")
                    SubListAttribute.Value = DLProj.Name
                    SubListChildSolutionNode.Attributes.Append(SubListAttribute)

                    TypeSolutionAttribute = XmlDoc.CreateAttribute("Type")
                    TypeSolutionAttribute.Value = "DLProject"
                    SubListChildSolutionNode.Attributes.Append(TypeSolutionAttribute)

                    SolutionNode.AppendChild(SubListChildSolutionNode)
                End If

        End Select

        If Not WinProj Is Nothing Then
            ListChildSolutionNode = XmlDoc.CreateElement("WinProject")
            ListAttribute = XmlDoc.CreateAttribute("Name")
            ListAttribute.Value = WinProj.Name
            ListChildSolutionNode.Attributes.Append(ListAttribute)
            TypeSolutionAttribute = XmlDoc.CreateAttribute("Type")
            TypeSolutionAttribute.Value = "WinProject"
            ListChildSolutionNode.Attributes.Append(TypeSolutionAttribute)

            SolutionNode.AppendChild(ListChildSolutionNode)
        End If

        If Not WebProj Is Nothing Then
            SubListChildSolutionNode = XmlDoc.CreateElement("WebProject")
            SubListAttribute = XmlDoc.CreateAttribute("Name")
            SubListAttribute.Value = WebProj.Name
            SubListChildSolutionNode.Attributes.Append(SubListAttribute)

            TypeSolutionAttribute = XmlDoc.CreateAttribute("Type")
            TypeSolutionAttribute.Value = "WebProject"
            SubListChildSolutionNode.Attributes.Append(TypeSolutionAttribute)

            SolutionNode.AppendChild(SubListChildSolutionNode)
        End If


        ' The file at CommandPath is overwritten, so the on-disk definition now carries this
        ' Solution element for every later reader.
        XmlDoc.Save(CommandPath)
    End Sub

    ''' <summary>
    ''' This fires only on a user's choice. The [All] entry loads data sources from every project,
    ''' and any other entry loads those of the named project. Errors are swallowed.
    ''' </summary>
    Private Sub cboProjects_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboProjects.SelectionChangeCommitted
        Try
            If Not cboProjects.SelectedItem Is Nothing Then
                If cboProjects.SelectedItem.ToString = "[All]" Then
                    LoadDataSources(trvFrom)
                Else
                    LoadDataSources(trvFrom, cboProjects.SelectedItem.ToString)
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Recall that now all nodes inside the node have to be marked
    ''' </summary>
    Private Sub trvFrom_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvFrom.AfterCheck
        ' Propagates a folder's check state to its contents. Setting Checked in code raises this
        ' event again for each child, so a child folder's handler also runs and sets its own
        ' children. Leaf nodes fall into Case Else. A node that is not a DataSourceNode throws on
        ' the assignment, and the empty Catch ignores it.
        Try
            Dim dsNode As DataSourceNode = e.Node
            Select Case dsNode.NodeType
                Case DataSourceNode.NodeEnum.ProjectFolder
                    'mark all the child nodes
                    For Each n As TreeNode In e.Node.Nodes
                        ' A project folder pushes its state two levels down, to its folders and to
                        ' their entries.
                        n.Checked = e.Node.Checked
                        'mark subchild nodes
                        For Each c As TreeNode In n.Nodes
                            c.Checked = e.Node.Checked
                        Next
                    Next

                Case DataSourceNode.NodeEnum.LoginFolder, DataSourceNode.NodeEnum.LookupFolder, DataSourceNode.NodeEnum.DataEntryFolder
                    'mark all the child nodes
                    For Each n As TreeNode In e.Node.Nodes
                        ' A login, lookup or data-entry folder pushes its state to its direct
                        ' entries only.
                        n.Checked = e.Node.Checked
                    Next
                Case Else
                    Return
            End Select

        Catch ex As Exception

        End Try

    End Sub
#End Region

End Class

' Shows the data source tree inside the IDE and turns the user's choices into file operations,
' wizard launches and code generation through EnvDTE. Each node's Tag holds the file or folder
' path the node stands for, and its NodeType decides which menu items are enabled and which
' actions apply. Generation commands first fill the four target project fields and the WebOnly,
' WinOnly and Tier flags, either from the solution's project count and kinds or from a Solution
' element kept in the data source XML. They then pick VB or C# and call the generators. A file
' system watcher on the projects directory rebuilds the tree whenever a file is created, deleted
' or renamed.
Imports EnvDTE
Imports System.Xml
Imports System.IO
Imports FenteDor.Wizard
Imports System.ComponentModel

Public Class TreeViewUserControl
    ''' <summary>
    ''' Target projects for generated code. CheckAppType, the Check*ProjectNode methods and
    ''' CreateSolutionNode fill these fields, and DisableMenus clears them each time the context
    ''' menu opens. In the single-project layouts several fields point at the same project: BLProj,
    ''' DLProj and WinProj in the Windows case, and BLProj, DLProj and WebProj in the web case.
    ''' </summary>
    Private WinProj As Project
    Private WebProj As Project
    Private BLProj As Project
    Private DLProj As Project
    ''' <summary>
    ''' Layout flags set by CheckAppType. WebOnly and WinOnly mean that the first project of the
    ''' solution serves every layer. Tier means that the projects were read from the Solution
    ''' element of the selected data source file. Each generator does nothing when all three are
    ''' False.
    ''' </summary>
    Dim WebOnly As Boolean = False
    Dim WinOnly As Boolean = False
    Dim Tier As Boolean = False
    ''' <summary>
    ''' Name of the project folder that the current selection belongs to. The AfterSelect handler
    ''' sets it together with the copies held in GlobalModule and Program.
    ''' </summary>
    Dim ProjectName As String
    ''' <summary>
    ''' Rebuilds the tree through GlobalModule.LoadTree. The file watcher handlers call this after
    ''' any change in the projects directory. Unlike LoadTree below, it does not clear the nodes
    ''' itself, so any clearing is left to GlobalModule.
    ''' </summary>
    Public Sub RefreshTree()
        GlobalModule.LoadTree(Me.trrwDataSources, True, True)
    End Sub

    ''' <summary>
    ''' Clears every node before rebuilding, so the reload starts from an empty tree whatever
    ''' GlobalModule.LoadTree does with existing nodes.
    ''' </summary>
    Public Sub LoadTree(ByVal ContentType As Enumeration.ContentTypeEnum)
        Me.trrwDataSources.Nodes.Clear()
        GlobalModule.LoadTree(Me.trrwDataSources, True, True)
    End Sub

    ''' <summary>
    ''' Deletes the single data source file behind the selected node after a Yes answer, then
    ''' removes the node. The Delete key uses this on data source leaves, while folders go through
    ''' DeleteAll. The file is deleted before the node is removed, so an exception from File.Delete
    ''' leaves the node in the tree and shows only the message.
    ''' </summary>
    Private Sub DeleteDataSource()
        Try
            If Me.trrwDataSources.SelectedNode Is Nothing Then Return
            Dim FileName As String

            ' Tag carries the full path of the data source XML file. ToString throws if the node
            ' has no Tag, and that lands in the Catch before any prompt appears.
            FileName = Me.trrwDataSources.SelectedNode.Tag.ToString

            If MessageBox.Show("Do you want de delete the data source " & Me.trrwDataSources.SelectedNode.Text & "?", "Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                File.Delete(FileName)
                Me.trrwDataSources.Nodes.Remove(Me.trrwDataSources.SelectedNode)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub DeleteAll()
        Try
            If Me.trrwDataSources.SelectedNode Is Nothing Then Exit Sub
            ' The selected node is assumed to be a DataSourceNode. The implicit conversion throws
            ' for any other kind of TreeNode, and the Catch below shows that message.
            Dim DSNode As DataSourceNode = Me.trrwDataSources.SelectedNode


            'Si es un folder 
            Select Case DSNode.NodeType

                ' The three category folders (data entry, login, lookup) are emptied one child
                ' file at a time. The folder node itself stays in the tree, now empty, and no
                ' directory is deleted for it.
                Case FenteDorAddin.DataSourceNode.NodeEnum.DataEntryFolder
                    If MessageBox.Show("Do you want to delete all the data entry data sources?", "Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        ' Each pass takes the first child because removing it shifts the rest
                        ' down. The loop relies on Remove detaching the child from DSNode, so
                        ' Count drops by one per pass. Example: with three children, passes one,
                        ' two and three each take the child then at index 0, and Count goes 3, 2,
                        ' 1, 0.
                        While DSNode.Nodes.Count > 0
                            Dim childnode As TreeNode = DSNode.Nodes(0)
                            Dim filename As String = childnode.Tag.ToString
                            ' A failure here leaves the loop through the outer Catch. Children
                            ' already processed are gone from disk and tree, and the rest stay as
                            ' they were.
                            File.Delete(filename)
                            Me.trrwDataSources.Nodes.Remove(childnode)
                        End While
                    End If

                Case FenteDorAddin.DataSourceNode.NodeEnum.LoginFolder
                    If MessageBox.Show("Do you want to delete all the login data sources?", "Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        While DSNode.Nodes.Count > 0
                            Dim childnode As TreeNode = DSNode.Nodes(0)
                            Dim filename As String = childnode.Tag.ToString
                            File.Delete(filename)
                            Me.trrwDataSources.Nodes.Remove(childnode)
                        End While
                    End If

                Case FenteDorAddin.DataSourceNode.NodeEnum.LookupFolder
                    If MessageBox.Show("Do you want to delete all the lookup data sources?", "Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        While DSNode.Nodes.Count > 0
                            Dim childnode As TreeNode = DSNode.Nodes(0)
                            Dim filename As String = childnode.Tag.ToString
                            File.Delete(filename)
                            Me.trrwDataSources.Nodes.Remove(childnode)
                        End While
                    End If

                ' A project folder is removed as a whole directory. The prompt names the project
                ' because everything beneath it is lost.
                Case FenteDorAddin.DataSourceNode.NodeEnum.ProjectFolder
                    If MessageBox.Show("Do you want to delete the project " & Me.trrwDataSources.SelectedNode.Text & "?", "Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        Dim filename As String = Me.trrwDataSources.SelectedNode.Tag.ToString
                        ' The recursive flag deletes every file and subfolder under the project
                        ' directory. Example: a project node whose Tag is the folder Sales removes
                        ' Sales together with all of its data source files.
                        Directory.Delete(filename, True)
                        Me.trrwDataSources.Nodes.Remove(Me.trrwDataSources.SelectedNode)
                    End If

                ' The SQL folder is removed the same way, recursively through its Tag path.
                Case FenteDorAddin.DataSourceNode.NodeEnum.SQLFolder
                    If MessageBox.Show("Do you want to delete the SQL folder?", "Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        Dim filename As String = Me.trrwDataSources.SelectedNode.Tag.ToString

                        Directory.Delete(filename, True)
                        Me.trrwDataSources.Nodes.Remove(Me.trrwDataSources.SelectedNode)
                    End If


                ' Every other node type, including data source leaves and any folder type not
                ' listed above, has its Tag treated as a single file path.
                Case Else
                    ' Here the Tag is read before the prompt, unlike the folder branches, so a
                    ' node without a Tag fails without asking anything.
                    Dim filename As String = Me.trrwDataSources.SelectedNode.Tag.ToString

                    If MessageBox.Show("Do you want to delete the data source " & Me.trrwDataSources.SelectedNode.Text & "?", "Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        File.Delete(filename)
                        Me.trrwDataSources.Nodes.Remove(Me.trrwDataSources.SelectedNode)
                    End If
            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reopens the data source wizard on the selected data source file. Only DataEntry, Lookup and
    ''' Login nodes get past the Select below; every other type returns without doing anything, and
    ''' any exception is shown as a message.
    ''' </summary>
    Private Sub ViewProperties()
        Try
            If Not Me.trrwDataSources.SelectedNode Is Nothing Then
                Dim DSNode As DataSourceNode = Me.trrwDataSources.SelectedNode
                Dim CommandPath As String
                Select Case DSNode.NodeType
                    ' The three empty Case arms let these node types fall out of the Select and
                    ' carry on to the code below. Only Case Else returns.
                    Case FenteDorAddin.DataSourceNode.NodeEnum.DataEntry
                    Case FenteDorAddin.DataSourceNode.NodeEnum.Lookup
                    Case FenteDorAddin.DataSourceNode.NodeEnum.Login
                    Case Else
                        Exit Sub
                End Select

                ' The project name is taken from two levels up, because data source leaves sit
                ' under a category folder, which sits under the project folder. Example: the path
                ' Sales, then Lookup, then Cities gives ProjectName Sales.
                Program.ProjectName = DSNode.Parent.Parent.Text

                CommandPath = Me.trrwDataSources.SelectedNode.Tag.ToString
                ' WizardType is set before Main, the same order that every wizard launch in this
                ' class uses. Here Main receives the file path, whereas the add and new commands
                ' pass String.Empty.
                Program.WizardType = Program.WizardEnum.DataSource
                Program.Main(CommandPath)

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Renames a data source by rewriting its Name element, saving the document as the new name
    ''' plus .xml in the same folder, and then deleting the old file. The tree node is not edited
    ''' here. Every exception is swallowed, so a failed rename shows no message.
    ''' </summary>
    Private Sub RenameCommand()
        Try
            If Me.trrwDataSources.SelectedNode Is Nothing Then Return
            Dim FileName As String
            Dim XmlDoc As New XmlDocument
            Dim CommandPath As String
            Dim CurrCommandName As String
            Dim NewCommandName As String
            ' Tag is assigned straight to a String, relying on VB's implicit conversion of the
            ' Object value.
            FileName = Me.trrwDataSources.SelectedNode.Tag
            CommandPath = Path.GetDirectoryName(FileName)
            XmlDoc.Load(FileName)
            ' The first Name element anywhere in the document counts as the current name. A file
            ' without one throws here, and the rename silently does nothing.
            CurrCommandName = XmlDoc.SelectSingleNode("//Name").InnerText

            ' InputBox returns an empty string when the user cancels, so Cancel and an empty
            ' answer both end the rename.
            NewCommandName = InputBox("Enter a new name for the data source", "Data Source Name", CurrCommandName)
            If NewCommandName = String.Empty Then Exit Sub
            ' A name that differs only in letter case counts as unchanged. Example: renaming
            ' Cities to CITIES stops here, and the file keeps its old name and casing.
            If String.Compare(NewCommandName, CurrCommandName, True) = 0 Then Exit Sub

            XmlDoc.SelectSingleNode("//Name").InnerText = NewCommandName
            ' The new file is written before the old one is deleted, so a failed save leaves the
            ' original intact. If a file with the new name already exists, the save replaces it.
            XmlDoc.Save(CommandPath & "\" & NewCommandName & ".xml")
            XmlDoc = Nothing
            File.Delete(FileName)

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Disables every context menu and toolbar item that this control manages, and forgets the
    ''' resolved projects. The Opening handler calls this first and then enables only what fits the
    ''' selected node, so any item not re-enabled there stays off.
    ''' </summary>
    Private Sub DisableMenus()
        Me.mnuAddDataSOurce.Enabled = False
        Me.btnNewCommand.Enabled = False
        Me.mnuNew.Enabled = False
        Me.mnuBL.Enabled = False
        Me.mnuDL.Enabled = False
        Me.mnuWin.Enabled = False
        Me.mnuWeb.Enabled = False
        Me.mnuGenerateBLParentClass.Enabled = False
        Me.mnuGenerateCode.Enabled = False
        Me.mnuGenerateDataEntryForm.Enabled = False
        Me.mnuGenerateDLCode.Enabled = False
        Me.mnuGenerateSearchForm.Enabled = False
        Me.mnuGenerateWebDataEntryForm.Enabled = False
        Me.mnuGenerateWebSearchForm.Enabled = False
        Me.mnuGenerateLookup.Enabled = False
        Me.mnuGenerateLoginClass.Enabled = False
        Me.mnuDeleteCommand.Enabled = False
        Me.mnuRenameCommand.Enabled = False
        Me.mnuProperties.Enabled = False
        Me.mnuGenerateMDI.Enabled = False
        Me.mnuGenerateStoredProcedures.Enabled = False
        Me.mnuOpen.Enabled = False
        Me.mnuNew.Enabled = False
        Me.mnuGenerateBLChildClasses.Enabled = False
        Me.mnuGenerateBLCollectionClasses.Enabled = False
        Me.mnuGenerateWinLoginForm.Enabled = False
        Me.mnuGenerateWinConfig.Enabled = False
        Me.mnuGenerateWebConfig.Enabled = False
        Me.mnuGenerateWebMasterPage.Enabled = False
        Me.mnuGenerateWebLoginForm.Enabled = False
        Me.mnuGenerateWebGlobal.Enabled = False
        Me.mnuGenerateWebPrintPage.Enabled = False
        Me.mnuGenerateBLIdentityClass.Enabled = False
        Me.mnuGenerateBLPrincipalClass.Enabled = False
        Me.mnuGenerateWebSiteMap.Enabled = False

        ' Clearing the project fields means no command can reuse projects resolved for an earlier
        ' selection. Every generator resolves them again before reading them.
        WebProj = Nothing
        WinProj = Nothing
        DLProj = Nothing
        BLProj = Nothing
    End Sub
    ''' <summary>
    ''' Opens the selected node's file in the IDE editor using the primary view. Folder node types
    ''' are excluded and return at once. Any exception while opening is ignored, so a file that
    ''' cannot be opened gives no message.
    ''' </summary>
    Private Sub OpenFile()
        Try
            If Me.trrwDataSources.SelectedNode Is Nothing Then Exit Sub
            Dim DSNode As DataSourceNode = Me.trrwDataSources.SelectedNode

            'Si es un folder 
            Select Case DSNode.NodeType
                Case FenteDorAddin.DataSourceNode.NodeEnum.Folder, _
             FenteDorAddin.DataSourceNode.NodeEnum.LookupFolder, _
             FenteDorAddin.DataSourceNode.NodeEnum.DataEntryFolder, _
             FenteDorAddin.DataSourceNode.NodeEnum.LoginFolder, _
             FenteDorAddin.DataSourceNode.NodeEnum.MiscFolder, _
             FenteDorAddin.DataSourceNode.NodeEnum.VBFolder, _
             FenteDorAddin.DataSourceNode.NodeEnum.CSharpFolder, _
             FenteDorAddin.DataSourceNode.NodeEnum.ProjectsFolder, _
             FenteDorAddin.DataSourceNode.NodeEnum.XSLFOlder

                    Exit Sub
                Case Else
                    ' Tag is passed as an Object to ItemOperations.OpenFile, so it must hold a
                    ' path the IDE can open.
                    ApplicationObject.ItemOperations.OpenFile(Me.trrwDataSources.SelectedNode.Tag, EnvDTE.Constants.vsViewKindPrimary)
            End Select


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Works out which solution projects receive generated code. It sets exactly one of WebOnly,
    ''' WinOnly or Tier, or none of them when the solution fits no known layout. All four project
    ''' fields, both layer folders and all three flags are cleared first, so nothing from an
    ''' earlier command carries into this one. Every generator that calls this checks the three
    ''' flags afterwards and does nothing when all are False.
    ''' </summary>
    Public Sub CheckAppType(ByVal SolutionObject As EnvDTE80.Solution2)
        BLProj = Nothing
        DLProj = Nothing
        WinProj = Nothing
        WebProj = Nothing
        BLFolderItem = Nothing
        DLFolderItem = Nothing
        WebOnly = False
        WinOnly = False
        Tier = False

        ' A two-project solution counts as tiered only when both projects expose a Properties
        ' object. If either project's Properties is Nothing, bProjWeb is set and control falls
        ' through to the single-project checks on the first project.
        If SolutionObject.Projects.Count = 2 Then
            Dim currProj As EnvDTE.Project
            Dim bProjWeb As Boolean = False

            ' Every project is inspected, so the position of the project whose Properties is
            ' Nothing does not matter. One such project anywhere is enough to set the flag.
            For Each currProj In SolutionObject.Projects
                If currProj.Properties Is Nothing Then
                    bProjWeb = True
                End If
            Next
            If bProjWeb = False Then
                ' In tiered layouts the projects come from the Solution element stored in the
                ' selected data source file. That lookup reads the selected node's Tag and can
                ' show the project dialog when the element is missing or refers to another
                ' solution.
                CheckWinProjectNode(Me.trrwDataSources.SelectedNode.Tag.ToString)
                Tier = True
                Exit Sub
            End If
        ElseIf SolutionObject.Projects.Count > 2 Then
            CheckWinProjectNode(Me.trrwDataSources.SelectedNode.Tag.ToString)
            Tier = True
            Exit Sub
        End If

        ' From here on the first project serves every layer: BL and DL both point at it, and below
        ' it also becomes WinProj or WebProj. EnvDTE collections start at index 1, so Item(1) is
        ' the first project.
        BLProj = SolutionObject.Projects.Item(1)
        DLProj = SolutionObject.Projects.Item(1)

        ' A FullName whose extension contains proj marks the Windows-only layout. Example:
        ' App.vbproj and App.csproj both match. A FullName with no extension goes to the Else
        ' branch, where the web checks run.
        If Path.GetExtension(SolutionObject.Projects.Item(1).FullName) <> String.Empty AndAlso Path.GetExtension(SolutionObject.Projects.Item(1).FullName).Contains("proj") Then
            WinProj = SolutionObject.Projects.Item(1)
            ' The BusinessLayer and DataLayer folders are looked up by name among the project's
            ' top-level items. When a lookup yields Nothing, the matching folder item stays
            ' Nothing.
            If Not WinProj.ProjectItems.Item("BusinessLayer") Is Nothing Then
                BLFolderItem = WinProj.ProjectItems.Item("BusinessLayer")
            Else
                BLFolderItem = Nothing
            End If
            If Not WinProj.ProjectItems.Item("DataLayer") Is Nothing Then
                DLFolderItem = WinProj.ProjectItems.Item("DataLayer")
            Else
                DLFolderItem = Nothing
            End If
            WinOnly = True
        Else
            ' A first project whose Properties is Nothing matches neither branch, so all three
            ' flags stay False and the calling generator does nothing.
            If SolutionObject.Projects.Item(1).Properties IsNot Nothing Then
                'Si la propiedad tiene un valor entonces es un web project
                If SolutionObject.Projects.Item(1).Properties.Item("CurrentWebsiteLanguage") IsNot Nothing Then
                    WebProj = SolutionObject.Projects.Item(1)
                    Dim AppCodeFolder As EnvDTE.ProjectItem
                    ' In a web site the layer folders are looked up under App_Code. When App_Code
                    ' is not found, BLFolderItem and DLFolderItem stay Nothing.
                    If WebProj.ProjectItems.Item("App_Code") IsNot Nothing Then
                        AppCodeFolder = WebProj.ProjectItems.Item("App_Code")
                        If AppCodeFolder.ProjectItems.Item("BusinessLayer") IsNot Nothing Then
                            BLFolderItem = AppCodeFolder.ProjectItems.Item("BusinessLayer")
                        Else
                            BLFolderItem = Nothing
                        End If
                    End If
                    ' App_Code is looked up a second time for the DataLayer folder. The two
                    ' lookups are independent, so BusinessLayer can be found while DataLayer stays
                    ' Nothing, or the reverse.
                    If WebProj.ProjectItems.Item("App_Code") IsNot Nothing Then
                        AppCodeFolder = WebProj.ProjectItems.Item("App_Code")
                        If AppCodeFolder.ProjectItems.Item("DataLayer") IsNot Nothing Then
                            DLFolderItem = AppCodeFolder.ProjectItems.Item("DataLayer")
                        Else
                            DLFolderItem = Nothing
                        End If
                    End If

                    WebOnly = True
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Starts the project wizard with an empty path, after selecting the project wizard type.
    ''' </summary>
    Public Function CreateNewProject() As Boolean
        Program.WizardType = Program.WizardEnum.Project
        Program.Main(String.Empty)
    End Function
    ''' <summary>
    ''' Starts the table wizard the same way, with an empty path.
    ''' </summary>
    Public Function CreateTables() As Boolean
        Program.WizardType = Program.WizardEnum.Table
        Program.Main(String.Empty)
    End Function

    ''' <summary>
    ''' Sets Program.ProjectName from the selected node's place in the tree, then starts the data
    ''' source wizard with an empty path. A project folder gives its own text, a category folder its
    ''' parent's text, and a data source leaf its grandparent's text. Any other node type leaves
    ''' ProjectName as the last selection set it. With nothing selected, NodeType throws and the
    ''' menu handler shows the message.
    ''' </summary>
    Private Sub AddDataSource()
        Dim DSNode As DataSourceNode = Me.trrwDataSources.SelectedNode
        Select Case DSNode.NodeType
            Case FenteDorAddin.DataSourceNode.NodeEnum.ProjectFolder
                Program.ProjectName = DSNode.Text
            Case FenteDorAddin.DataSourceNode.NodeEnum.LookupFolder, _
                 FenteDorAddin.DataSourceNode.NodeEnum.DataEntryFolder, _
                 FenteDorAddin.DataSourceNode.NodeEnum.LoginFolder
                Program.ProjectName = DSNode.Parent.Text
            Case FenteDorAddin.DataSourceNode.NodeEnum.DataEntry, _
                 FenteDorAddin.DataSourceNode.NodeEnum.Lookup, _
                 FenteDorAddin.DataSourceNode.NodeEnum.Login
                Program.ProjectName = DSNode.Parent.Parent.Text

        End Select

        Program.WizardType = Program.WizardEnum.DataSource
        Program.Main(String.Empty)
    End Sub
    ''' <summary>
    ''' Opens the application type form only when the first root node has two or more children.
    ''' Otherwise the user is told to create a project first. The form is shown modeless with
    ''' TopMost set, and the instance is kept in ApplicationTypeFormInstance. An empty tree makes
    ''' Nodes(0) throw, which the toolbar handler reports.
    ''' </summary>
    Private Sub CreateNewSolution()
        'Verify that there is at least one project created
        If Me.trrwDataSources.Nodes(0).Nodes.Count > 1 Then
            ApplicationTypeFormInstance = New ApplicationTypeForm
            ApplicationTypeFormInstance.TopMost = True
            ApplicationTypeFormInstance.Show()
        Else
            MessageBox.Show("You must create at least one project before you can start the .NET solution wizard", "FenteDor")
        End If

    End Sub

    ''' <summary>
    ''' Generates everything a data source file can produce, in one pass. After CheckAppType fills
    ''' the projects and flags, the name of the XML root element picks the path. Lookup builds only
    ''' a lookup class, and LoginDataSource builds only a DL login class. Any other root builds, in
    ''' order, the DL class, the BL class with its child and collection classes, the Windows forms
    ''' and the web forms, each only when its project field is set.
    ''' </summary>
    Private Sub GenerateCode()

        Dim CommandPath As String
        Dim SolutionObject As EnvDTE80.Solution2 = ApplicationObject.Solution
        ' An empty solution ends here, before CheckAppType, which indexes project 1.
        If SolutionObject.Projects.Count = 0 Then Exit Sub

        If Me.trrwDataSources.SelectedNode Is Nothing Then
            Exit Sub
        End If

        ' CheckAppType resets and refills the four project fields and the three flags, and
        ' everything below reads only those.
        CheckAppType(SolutionObject)

        ' When all three flags are False the layout was not recognised, so nothing is generated
        ' and no message is shown.
        If WebOnly = True Or WinOnly = True Or Tier = True Then

            CommandPath = Me.trrwDataSources.SelectedNode.Tag.ToString

            Dim xmldoc As New XmlDocument
            xmldoc.Load(CommandPath)


            ' The document element's name decides what kind of data source this is; the file name
            ' and the node's tree position do not. Example: a file whose root element is named
            ' Lookup takes the first branch even if it sits under the data entry folder.
            Dim commandname As String = xmldoc.DocumentElement.Name

            If commandname = "Lookup" Then
                If Not DLProj Is Nothing Then 'DL
                    ' In a web-only layout DLProj is the same project as WebProj, so the web
                    ' site's CurrentWebsiteLanguage chooses the language. The comparison ignores
                    ' case, so a value of visual basic also selects VB. In the other layouts the
                    ' project file extension decides.
                    If WebOnly Then
                        If String.Compare(CStr(DLProj.Properties.Item("CurrentWebsiteLanguage").Value), "Visual Basic", True) = 0 Then
                            ' ProjExt and FileExt are set just before each generator call so they
                            ' agree with the language string passed to it: VisualBasic with .vb
                            ' for VB, and CSharp with .cs for CSharp.
                            ProjExt = "VisualBasic"
                            FileExt = ".vb"
                            Call GenerateLookupClass(CommandPath, DLProj.Name, "VB")
                        Else
                            ProjExt = "CSharp"
                            FileExt = ".cs"
                            Call GenerateLookupClass(CommandPath, DLProj.Name, "CSharp")
                        End If
                    Else
                        ' String.Compare without the ignore-case flag is case-sensitive here. Only
                        ' an exact .vbproj extension selects VB; .csproj, any other extension and
                        ' .VBPROJ all take the C# branch.
                        If String.Compare(Path.GetExtension(DLProj.FullName), ".vbproj") = 0 Then
                            ProjExt = "VisualBasic"
                            FileExt = ".vb"
                            Call GenerateLookupClass(CommandPath, DLProj.Name, "VB")
                        Else
                            ProjExt = "CSharp"
                            FileExt = ".cs"
                            Call GenerateLookupClass(CommandPath, DLProj.Name, "CSharp")
                        End If
                    End If

                End If
            ElseIf commandname = "LoginDataSource" Then
                If Not DLProj Is Nothing Then 'DL
                    If WebOnly Then
                        If String.Compare(CStr(DLProj.Properties.Item("CurrentWebsiteLanguage").Value), "Visual Basic", True) = 0 Then
                            ProjExt = "VisualBasic"
                            FileExt = ".vb"
                            Call GenerateDLLoginClass(CommandPath, DLProj.Name, "VB")
                        Else
                            ProjExt = "CSharp"
                            FileExt = ".cs"
                            Call GenerateDLLoginClass(CommandPath, DLProj.Name, "CSharp")
                        End If
                    Else
                        If String.Compare(Path.GetExtension(DLProj.FullName), ".vbproj") = 0 Then
                            ProjExt = "VisualBasic"
                            FileExt = ".vb"
                            Call GenerateDLLoginClass(CommandPath, DLProj.Name, "VB")
                        Else
                            ProjExt = "CSharp"
                            FileExt = ".cs"
                            Call GenerateDLLoginClass(CommandPath, DLProj.Name, "CSharp")
                        End If
                    End If

                End If
            Else

                ' The evaluation check runs only in this branch, so lookup and login data sources
                ' skip it. CheckParamters inspects the loaded document, and a False result stops
                ' before any generator in this branch runs.
                If Program.IsEvaluation Then
                    If GlobalModule.CheckParamters(xmldoc) = False Then
                        MessageBox.Show("The evaluation copy can only be used with Northwind database tables")
                        Exit Sub

                    End If
                End If

                ' The DL class comes first and goes to DLProj whenever one was resolved.
                If Not DLProj Is Nothing Then 'DL

                    If WebOnly Then
                        If String.Compare(CStr(DLProj.Properties.Item("CurrentWebsiteLanguage").Value), "Visual Basic", True) = 0 Then
                            ProjExt = "VisualBasic"
                            FileExt = ".vb"
                            Call GenerateDLClass(CommandPath, DLProj.Name, "VB")
                        Else
                            ProjExt = "CSharp"
                            FileExt = ".cs"
                            Call GenerateDLClass(CommandPath, DLProj.Name, "CSharp")
                        End If
                    Else
                        If String.Compare(Path.GetExtension(DLProj.FullName), ".vbproj") = 0 Then
                            ProjExt = "VisualBasic"
                            FileExt = ".vb"
                            Call GenerateDLClass(CommandPath, DLProj.Name, "VB")
                        Else
                            ProjExt = "CSharp"
                            FileExt = ".cs"
                            Call GenerateDLClass(CommandPath, DLProj.Name, "CSharp")
                        End If
                    End If


                End If

                ' BL classes need a BL project; the DL project name is passed along when one
                ' exists. In both single-project layouts BLProj and DLProj are the same project,
                ' so only a Tier layout can arrive here with BLProj set and DLProj Nothing.
                If Not BLProj Is Nothing Then 'BL
                    If Not DLProj Is Nothing Then 'DL
                        If WebOnly Then

                            If String.Compare(CStr(DLProj.Properties.Item("CurrentWebsiteLanguage").Value), "Visual Basic", True) = 0 Then
                                ProjExt = "VisualBasic"
                                FileExt = ".vb"

                                ' For each language, GenerateBLClass runs before
                                ' GenerateBLChildAndCollectionClasses on the same data source
                                ' path. Every call from this class passes False as the last
                                ' argument of GenerateBLClass.
                                Call GenerateBLClass(CommandPath, BLProj.Name, DLProj.Name, "VB", False)
                                Call GenerateBLChildAndCollectionClasses(CommandPath, BLProj.Name, DLProj.Name, "VB")

                            Else

                                ProjExt = "CSharp"
                                FileExt = ".cs"
                                Call GenerateBLClass(CommandPath, BLProj.Name, DLProj.Name, "CSharp", False)
                                Call GenerateBLChildAndCollectionClasses(CommandPath, BLProj.Name, DLProj.Name, "CSharp")
                            End If

                        Else
                            If String.Compare(Path.GetExtension(BLProj.FullName), ".vbproj") = 0 Then
                                ProjExt = "VisualBasic"
                                FileExt = ".vb"

                                Call GenerateBLClass(CommandPath, BLProj.Name, DLProj.Name, "VB", False)
                                Call GenerateBLChildAndCollectionClasses(CommandPath, BLProj.Name, DLProj.Name, "VB")

                            Else

                                ProjExt = "CSharp"
                                FileExt = ".cs"
                                Call GenerateBLClass(CommandPath, BLProj.Name, DLProj.Name, "CSharp", False)
                                Call GenerateBLChildAndCollectionClasses(CommandPath, BLProj.Name, DLProj.Name, "CSharp")
                            End If
                        End If
                    ElseIf WebOnly Then

                        If String.Compare(CStr(DLProj.Properties.Item("CurrentWebsiteLanguage").Value), "Visual Basic", True) = 0 Then
                            ProjExt = "VisualBasic"
                            FileExt = ".vb"

                            Call GenerateBLClass(CommandPath, BLProj.Name, Nothing, "VB", False)
                            Call GenerateBLChildAndCollectionClasses(CommandPath, BLProj.Name, Nothing, "VB")

                        Else

                            ProjExt = "CSharp"
                            FileExt = ".cs"
                            Call GenerateBLClass(CommandPath, BLProj.Name, Nothing, "CSharp", False)
                            Call GenerateBLChildAndCollectionClasses(CommandPath, BLProj.Name, Nothing, "CSharp")
                        End If

                    Else
                        If String.Compare(Path.GetExtension(BLProj.FullName), ".vbproj") = 0 Then

                            ProjExt = "VisualBasic"
                            FileExt = ".vb"
                            Call GenerateBLClass(CommandPath, BLProj.Name, Nothing, "VB", False)
                            Call GenerateBLChildAndCollectionClasses(CommandPath, BLProj.Name, Nothing, "VB")
                        Else

                            ProjExt = "CSharp"
                            FileExt = ".cs"
                            ' The C# branch passes String.Empty for the missing DL project name,
                            ' while the VB branch passes Nothing.
                            Call GenerateBLClass(CommandPath, BLProj.Name, String.Empty, "CSharp", False)
                            Call GenerateBLChildAndCollectionClasses(CommandPath, BLProj.Name, String.Empty, "CSharp")
                        End If
                    End If
                End If

                ' Windows forms go to WinProj, the search form before the data entry form.
                ' CheckAppType never sets WinProj together with WebOnly, so after it only the Else
                ' arm below applies.
                If Not WinProj Is Nothing Then 'WIN
                    If WebOnly Then
                        If String.Compare(CStr(DLProj.Properties.Item("CurrentWebsiteLanguage").Value), "Visual Basic", True) = 0 Then
                            ProjExt = "VisualBasic"
                            FileExt = ".vb"
                            Call GlobalModule.GenerateWinSearchForm(CommandPath, WinProj.Name, "VB")
                            Call GlobalModule.GenerateWinDataEntryForm(CommandPath, WinProj.Name, "VB")
                        Else

                            ProjExt = "CSharp"
                            FileExt = ".cs"
                            Call GlobalModule.GenerateWinSearchForm(CommandPath, WinProj.Name, "CSharp")
                            Call GlobalModule.GenerateWinDataEntryForm(CommandPath, WinProj.Name, "CSharp")
                        End If
                    Else


                        ' The project file extension decides the language. Example: Desk.vbproj
                        ' gives VB with .vb; Desk.csproj gives CSharp with .cs.
                        If String.Compare(Path.GetExtension(WinProj.FullName), ".vbproj") = 0 Then
                            ProjExt = "VisualBasic"
                            FileExt = ".vb"
                            Call GlobalModule.GenerateWinSearchForm(CommandPath, WinProj.Name, "VB")
                            Call GlobalModule.GenerateWinDataEntryForm(CommandPath, WinProj.Name, "VB")
                        Else

                            ProjExt = "CSharp"
                            FileExt = ".cs"
                            Call GlobalModule.GenerateWinSearchForm(CommandPath, WinProj.Name, "CSharp")
                            Call GlobalModule.GenerateWinDataEntryForm(CommandPath, WinProj.Name, "CSharp")
                        End If
                    End If

                End If
                ' Web forms go to WebProj, the search form before the data entry form. In the
                ' web-only case the language comes from DLProj, which is WebProj itself there. In
                ' Tier layouts the web project's own CurrentWebsiteLanguage is read.
                If Not WebProj Is Nothing Then 'WEB
                    If WebOnly Then

                        If String.Compare(CStr(DLProj.Properties.Item("CurrentWebsiteLanguage").Value), "Visual Basic", True) = 0 Then
                            ProjExt = "VisualBasic"
                            FileExt = ".vb"
                            Call GlobalModule.GenerateWebSearchForm(CommandPath, WebProj.Name, "VB")
                            Call GlobalModule.GenerateWebDataEntryForm(CommandPath, WebProj.Name, "VB")
                        Else
                            ProjExt = "CSharp"
                            FileExt = ".cs"
                            Call GlobalModule.GenerateWebSearchForm(CommandPath, WebProj.Name, "CSharp")
                            Call GlobalModule.GenerateWebDataEntryForm(CommandPath, WebProj.Name, "CSharp")

                        End If
                    Else
                        If String.Compare(CStr(WebProj.Properties.Item("CurrentWebsiteLanguage").Value), "Visual Basic", True) = 0 Then
                            ProjExt = "VisualBasic"
                            FileExt = ".vb"
                            Call GlobalModule.GenerateWebSearchForm(CommandPath, WebProj.Name, "VB")
                            Call GlobalModule.GenerateWebDataEntryForm(CommandPath, WebProj.Name, "VB")
                        Else
                            ProjExt = "CSharp"
                            FileExt = ".cs"
                            Call GlobalModule.GenerateWebSearchForm(CommandPath, WebProj.Name, "CSharp")
                            Call GlobalModule.GenerateWebDataEntryForm(CommandPath, WebProj.Name, "CSharp")

                        End If
                    End If


                End If


            End If

        End If

    End Sub

    ''' <summary>
    ''' Generates only the BL child classes for the selected data source, with the same layout and
    ''' language rules as GenerateCode. The DL project name is passed when one is known and Nothing
    ''' otherwise.
    ''' </summary>
    Private Sub GenerateBLChildrenCode()

        Dim SolutionObject As EnvDTE80.Solution2 = ApplicationObject.Solution
        If SolutionObject.Projects.Count = 0 Then Exit Sub
        If Me.trrwDataSources.SelectedNode Is Nothing Then
            Exit Sub
        End If
        CheckAppType(SolutionObject)

        If WebOnly = True Or WinOnly = True Or Tier = True Then

            If Not BLProj Is Nothing Then 'BL
                If WebOnly Then

                    ' The language is read from DLProj before DLProj is tested for Nothing below.
                    ' In web-only layouts DLProj is always the web site, so this read has a
                    ' project to work on.
                    If String.Compare(CStr(DLProj.Properties.Item("CurrentWebsiteLanguage").Value), "Visual Basic", True) = 0 Then
                        ProjExt = "VisualBasic"
                        FileExt = ".vb"
                        If Not DLProj Is Nothing Then 'DL
                            Call GenerateBLChildClasses(Me.trrwDataSources.SelectedNode.Tag.ToString, BLProj.Name, DLProj.Name, "VB")
                        Else
                            Call GenerateBLChildClasses(Me.trrwDataSources.SelectedNode.Tag.ToString, BLProj.Name, Nothing, "VB")
                        End If
                    Else

                        ProjExt = "CSharp"
                        FileExt = ".cs"
                        If Not DLProj Is Nothing Then 'DL
                            Call GenerateBLChildClasses(Me.trrwDataSources.SelectedNode.Tag.ToString, BLProj.Name, DLProj.Name, "CSharp")
                        Else
                            Call GenerateBLChildClasses(Me.trrwDataSources.SelectedNode.Tag.ToString, BLProj.Name, Nothing, "CSharp")
                        End If
                    End If

                Else
                    ' Outside web-only layouts the BL project's file extension decides: exactly
                    ' .vbproj gives VB, and anything else gives C#.
                    If String.Compare(Path.GetExtension(BLProj.FullName), ".vbproj") = 0 Then
                        ProjExt = "VisualBasic"
                        FileExt = ".vb"

                        If Not DLProj Is Nothing Then 'DL
                            Call GenerateBLChildClasses(Me.trrwDataSources.SelectedNode.Tag.ToString, BLProj.Name, DLProj.Name, "VB")
                        Else
                            Call GenerateBLChildClasses(Me.trrwDataSources.SelectedNode.Tag.ToString, BLProj.Name, Nothing, "VB")
                        End If
                    Else

                        ProjExt = "CSharp"
                        FileExt = ".cs"
                        If Not DLProj Is Nothing Then 'DL
                            Call GenerateBLChildClasses(Me.trrwDataSources.SelectedNode.Tag.ToString, BLProj.Name, DLProj.Name, "CSharp")
                        Else
                            Call GenerateBLChildClasses(Me.trrwDataSources.SelectedNode.Tag.ToString, BLProj.Name, Nothing, "CSharp")
                        End If
                    End If
                End If


            End If

        End If


    End Sub
    ''' <summary>
    ''' Same flow as GenerateBLChildrenCode, but produces the BL child collection classes instead.
    ''' </summary>
    Private Sub GenerateBLChildCollectionCode()

        Dim SolutionObject As EnvDTE80.Solution2 = ApplicationObject.Solution
        If SolutionObject.Projects.Count = 0 Then Exit Sub
        If Me.trrwDataSources.SelectedNode Is Nothing Then
            Exit Sub
        End If
        CheckAppType(SolutionObject)

        If WebOnly = True Or WinOnly = True Or Tier = True Then

            If Not BLProj Is Nothing Then 'BL
                If WebOnly Then

                    If String.Compare(CStr(DLProj.Properties.Item("CurrentWebsiteLanguage").Value), "Visual Basic", True) = 0 Then
                        ProjExt = "VisualBasic"
                        FileExt = ".vb"
                        If Not DLProj Is Nothing Then 'DL
                            Call GenerateBLChildCollectionClasses(Me.trrwDataSources.SelectedNode.Tag.ToString, BLProj.Name, DLProj.Name, "VB")
                        Else
                            Call GenerateBLChildCollectionClasses(Me.trrwDataSources.SelectedNode.Tag.ToString, BLProj.Name, Nothing, "VB")
                        End If
                    Else

                        ProjExt = "CSharp"
                        FileExt = ".cs"
                        If Not DLProj Is Nothing Then 'DL
                            Call GenerateBLChildCollectionClasses(Me.trrwDataSources.SelectedNode.Tag.ToString, BLProj.Name, DLProj.Name, "CSharp")
                        Else
                            Call GenerateBLChildCollectionClasses(Me.trrwDataSources.SelectedNode.Tag.ToString, BLProj.Name, Nothing, "CSharp")
                        End If
                    End If

                Else
                    If String.Compare(Path.GetExtension(BLProj.FullName), ".vbproj") = 0 Then
                        ProjExt = "VisualBasic"
                        FileExt = ".vb"

                        If Not DLProj Is Nothing Then 'DL
                            Call GenerateBLChildCollectionClasses(Me.trrwDataSources.SelectedNode.Tag.ToString, BLProj.Name, DLProj.Name, "VB")
                        Else
                            Call GenerateBLChildCollectionClasses(Me.trrwDataSources.SelectedNode.Tag.ToString, BLProj.Name, Nothing, "VB")
                        End If
                    Else

                        ProjExt = "CSharp"
                        FileExt = ".cs"
                        If Not DLProj Is Nothing Then 'DL
                            Call GenerateBLChildCollectionClasses(Me.trrwDataSources.SelectedNode.Tag.ToString, BLProj.Name, DLProj.Name, "CSharp")
                        Else
                            Call GenerateBLChildCollectionClasses(Me.trrwDataSources.SelectedNode.Tag.ToString, BLProj.Name, Nothing, "CSharp")
                        End If


                    End If
                End If


            End If

        End If


    End Sub
    ''' <summary>
    ''' Generates only the BL class for the selected data source, the one behind the BL parent class
    ''' menu item. The layout and language rules match GenerateCode, and the DL project name is
    ''' passed when known.
    ''' </summary>
    Private Sub GenerateBLCode()

        Dim SolutionObject As EnvDTE80.Solution2 = ApplicationObject.Solution
        If SolutionObject.Projects.Count = 0 Then Exit Sub
        If Me.trrwDataSources.SelectedNode Is Nothing Then
            Exit Sub
        End If
        CheckAppType(SolutionObject)

        If WebOnly = True Or WinOnly = True Or Tier = True Then

            If Not BLProj Is Nothing Then 'BL
                If WebOnly Then

                    If String.Compare(CStr(DLProj.Properties.Item("CurrentWebsiteLanguage").Value), "Visual Basic", True) = 0 Then
                        ProjExt = "VisualBasic"
                        FileExt = ".vb"
                        If Not DLProj Is Nothing Then 'DL
                            Call GenerateBLClass(Me.trrwDataSources.SelectedNode.Tag.ToString, BLProj.Name, DLProj.Name, "VB", False)
                        Else
                            Call GenerateBLClass(Me.trrwDataSources.SelectedNode.Tag.ToString, BLProj.Name, Nothing, "VB", False)
                        End If
                    Else

                        ProjExt = "CSharp"
                        FileExt = ".cs"
                        If Not DLProj Is Nothing Then 'DL
                            Call GenerateBLClass(Me.trrwDataSources.SelectedNode.Tag.ToString, BLProj.Name, DLProj.Name, "CSharp", False)
                        Else
                            Call GenerateBLClass(Me.trrwDataSources.SelectedNode.Tag.ToString, BLProj.Name, Nothing, "CSharp", False)
                        End If
                    End If

                Else
                    If String.Compare(Path.GetExtension(BLProj.FullName), ".vbproj") = 0 Then
                        ProjExt = "VisualBasic"
                        FileExt = ".vb"

                        If Not DLProj Is Nothing Then 'DL
                            Call GenerateBLClass(Me.trrwDataSources.SelectedNode.Tag.ToString, BLProj.Name, DLProj.Name, "VB", False)
                        Else
                            Call GenerateBLClass(Me.trrwDataSources.SelectedNode.Tag.ToString, BLProj.Name, Nothing, "VB", False)
                        End If
                    Else

                        ProjExt = "CSharp"
                        FileExt = ".cs"
                        If Not DLProj Is Nothing Then 'DL
                            Call GenerateBLClass(Me.trrwDataSources.SelectedNode.Tag.ToString, BLProj.Name, DLProj.Name, "CSharp", False)
                        Else
                            Call GenerateBLClass(Me.trrwDataSources.SelectedNode.Tag.ToString, BLProj.Name, Nothing, "CSharp", False)
                        End If

                    End If
                End If


            End If

        End If


    End Sub

    ''' <summary>
    ''' Generates the BL principal class into BLProj. Only the BL project name and the language
    ''' reach the generator; no DL project name is passed. In web-only layouts the language is read
    ''' from DLProj, which is the same project as BLProj there.
    ''' </summary>
    Private Sub GenerateBLPrincipalClass()

        Dim SolutionObject As EnvDTE80.Solution2 = ApplicationObject.Solution

        If SolutionObject.Projects.Count = 0 Then Exit Sub

        CheckAppType(SolutionObject)

        If WebOnly = True Or WinOnly = True Or Tier = True Then

            If Not BLProj Is Nothing Then 'BL
                If WebOnly Then

                    If String.Compare(CStr(DLProj.Properties.Item("CurrentWebsiteLanguage").Value), "Visual Basic", True) = 0 Then
                        ProjExt = "VisualBasic"
                        FileExt = ".vb"
                        GlobalModule.GenerateBLPrincipalClass(Me.trrwDataSources.SelectedNode.Tag.ToString, BLProj.Name, "VB")

                    Else

                        ProjExt = "CSharp"
                        FileExt = ".cs"

                        GlobalModule.GenerateBLPrincipalClass(Me.trrwDataSources.SelectedNode.Tag.ToString, BLProj.Name, "CSharp")
                    End If

                Else
                    If String.Compare(Path.GetExtension(BLProj.FullName), ".vbproj") = 0 Then
                        ProjExt = "VisualBasic"
                        FileExt = ".vb"

                        GlobalModule.GenerateBLPrincipalClass(Me.trrwDataSources.SelectedNode.Tag.ToString, BLProj.Name, "VB")


                    Else

                        ProjExt = "CSharp"
                        FileExt = ".cs"
                        GlobalModule.GenerateBLPrincipalClass(Me.trrwDataSources.SelectedNode.Tag.ToString, BLProj.Name, "CSharp")


                    End If
                End If


            End If

        End If


    End Sub

    ''' <summary>
    ''' Generates the BL identity class into BLProj. The branch depends on whether the BL project's
    ''' FullName has an extension, not on WebOnly. With no extension the language comes from
    ''' DLProj's CurrentWebsiteLanguage; otherwise the exact .vbproj test decides.
    ''' </summary>
    Private Sub GenerateBLIdentityClass()

        Dim SolutionObject As EnvDTE80.Solution2 = ApplicationObject.Solution

        If SolutionObject.Projects.Count = 0 Then Exit Sub

        CheckAppType(SolutionObject)

        If WebOnly = True Or WinOnly = True Or Tier = True Then

            If Not BLProj Is Nothing Then 'BL
                If Path.GetExtension(BLProj.FullName) = String.Empty Then

                    If String.Compare(CStr(DLProj.Properties.Item("CurrentWebsiteLanguage").Value), "Visual Basic", True) = 0 Then
                        ProjExt = "VisualBasic"
                        FileExt = ".vb"

                        GlobalModule.GenerateBLIdentityClass(Me.trrwDataSources.SelectedNode.Tag.ToString, BLProj.Name, "VB")

                    Else

                        ProjExt = "CSharp"
                        FileExt = ".cs"

                        GlobalModule.GenerateBLIdentityClass(Me.trrwDataSources.SelectedNode.Tag.ToString, BLProj.Name, "CSharp")
                    End If

                ElseIf Not BLProj Is Nothing Then
                    If String.Compare(Path.GetExtension(BLProj.FullName), ".vbproj") = 0 Then
                        ProjExt = "VisualBasic"
                        FileExt = ".vb"

                        GlobalModule.GenerateBLIdentityClass(Me.trrwDataSources.SelectedNode.Tag.ToString, BLProj.Name, "VB")


                    Else

                        ProjExt = "CSharp"
                        FileExt = ".cs"
                        GlobalModule.GenerateBLIdentityClass(Me.trrwDataSources.SelectedNode.Tag.ToString, BLProj.Name, "CSharp")


                    End If
                End If


            End If

        End If


    End Sub

    ''' <summary>
    ''' Generates the lookup class into DLProj. A DL project whose FullName has no extension takes
    ''' its language from CurrentWebsiteLanguage. Otherwise .vbproj gives VB and anything else gives
    ''' C#.
    ''' </summary>
    Private Sub GenerateLookupCode()

        Dim SolutionObject As EnvDTE80.Solution2 = ApplicationObject.Solution
        If SolutionObject.Projects.Count = 0 Then Exit Sub

        CheckAppType(SolutionObject)


        If WebOnly = True Or WinOnly = True Or Tier = True Then

            If Not DLProj Is Nothing Then 'Dl
                If Path.GetExtension(DLProj.FullName) = String.Empty Then
                    If String.Compare(CStr(DLProj.Properties.Item("CurrentWebsiteLanguage").Value), "Visual Basic", True) = 0 Then
                        ProjExt = "VisualBasic"
                        FileExt = ".vb"

                        GenerateLookupClass(Me.trrwDataSources.SelectedNode.Tag.ToString, DLProj.Name, "VB")

                    Else

                        ProjExt = "CSharp"
                        FileExt = ".cs"

                        GenerateLookupClass(Me.trrwDataSources.SelectedNode.Tag.ToString, DLProj.Name, "CSharp")
                    End If
                ElseIf String.Compare(Path.GetExtension(DLProj.FullName), ".vbproj") = 0 Then
                    ProjExt = "VisualBasic"
                    FileExt = ".vb"

                    GenerateLookupClass(Me.trrwDataSources.SelectedNode.Tag.ToString, DLProj.Name, "VB")

                Else
                    ProjExt = "CSharp"
                    FileExt = ".cs"
                    GenerateLookupClass(Me.trrwDataSources.SelectedNode.Tag.ToString, DLProj.Name, "CSharp")
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Generates the DL class into DLProj. In web-only layouts the web site's language decides. In
    ''' the other layouts a DL project without a file extension still uses CurrentWebsiteLanguage,
    ''' so a Tier layout whose DL project has no project file is covered, and otherwise the exact
    ''' .vbproj test decides.
    ''' </summary>
    Private Sub GenerateDLCode()

        Dim SolutionObject As EnvDTE80.Solution2 = ApplicationObject.Solution
        If SolutionObject.Projects.Count = 0 Then Exit Sub

        CheckAppType(SolutionObject)

        If WebOnly = True Or WinOnly = True Or Tier = True Then

            If Not DLProj Is Nothing Then 'DL

                If WebOnly Then
                    If String.Compare(CStr(DLProj.Properties.Item("CurrentWebsiteLanguage").Value), "Visual Basic", True) = 0 Then
                        ProjExt = "VisualBasic"
                        FileExt = ".vb"
                        Call GenerateDLClass(Me.trrwDataSources.SelectedNode.Tag.ToString, DLProj.Name, "VB")
                    Else
                        ProjExt = "CSharp"
                        FileExt = ".cs"
                        Call GenerateDLClass(Me.trrwDataSources.SelectedNode.Tag.ToString, DLProj.Name, "CSharp") 'no regresa nada. solo genera el código
                    End If

                Else
                    If Path.GetExtension(DLProj.FullName) = String.Empty Then

                            'DL CLass
                            If String.Compare(CStr(DLProj.Properties.Item("CurrentWebsiteLanguage").Value), "Visual Basic", True) = 0 Then
                                ProjExt = "VisualBasic"
                                FileExt = ".vb"
                                Call GenerateDLClass(Me.trrwDataSources.SelectedNode.Tag.ToString, DLProj.Name, "VB")
                            Else
                                ProjExt = "CSharp"
                                FileExt = ".cs"
                                Call GenerateDLClass(Me.trrwDataSources.SelectedNode.Tag.ToString, DLProj.Name, "CSharp") 'no regresa nada. solo genera el código
                            End If
                    ElseIf String.Compare(Path.GetExtension(DLProj.FullName), ".vbproj") = 0 Then
                        ProjExt = "VisualBasic"
                        FileExt = ".vb"
                        Call GenerateDLClass(Me.trrwDataSources.SelectedNode.Tag.ToString, DLProj.Name, "VB")
                    Else
                            ProjExt = "CSharp"
                            FileExt = ".cs"
                            Call GenerateDLClass(Me.trrwDataSources.SelectedNode.Tag.ToString, DLProj.Name, "CSharp") 'no regresa nada. solo genera el código
                    End If
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Generates the DL login class into DLProj. The language rule is the same as in
    ''' GenerateDLCode, without the extension-less check outside web-only layouts.
    ''' </summary>
    Private Sub GenerateDLLoginCode()

        Dim SolutionObject As EnvDTE80.Solution2 = ApplicationObject.Solution
        If SolutionObject.Projects.Count = 0 Then Exit Sub

        CheckAppType(SolutionObject)

        If WebOnly = True Or WinOnly = True Or Tier = True Then

            If Not DLProj Is Nothing Then 'DL

                If WebOnly Then
                    If String.Compare(CStr(DLProj.Properties.Item("CurrentWebsiteLanguage").Value), "Visual Basic", True) = 0 Then
                        ProjExt = "VisualBasic"
                        FileExt = ".vb"
                        GenerateDLLoginClass(Me.trrwDataSources.SelectedNode.Tag.ToString, DLProj.Name, "VB")
                    Else
                        ProjExt = "CSharp"
                        FileExt = ".cs"
                        GenerateDLLoginClass(Me.trrwDataSources.SelectedNode.Tag.ToString, DLProj.Name, "CSharp") 'no regresa nada. solo genera el código
                    End If

                Else
                    If String.Compare(Path.GetExtension(DLProj.FullName), ".vbproj") = 0 Then
                        ProjExt = "VisualBasic"
                        FileExt = ".vb"
                        GenerateDLLoginClass(Me.trrwDataSources.SelectedNode.Tag.ToString, DLProj.Name, "VB")
                    Else
                        ProjExt = "CSharp"
                        FileExt = ".cs"
                        GenerateDLLoginClass(Me.trrwDataSources.SelectedNode.Tag.ToString, DLProj.Name, "CSharp") 'no regresa nada. solo genera el código
                    End If
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Passes the selected data source path to GlobalModule.GenerateStoredProcedures. No project
    ''' resolution happens, so the command runs the same whatever the solution layout, as long as a
    ''' node is selected.
    ''' </summary>
    Private Sub GenerateStoredProcedures()

        Dim SolutionObject As EnvDTE80.Solution2 = ApplicationObject.Solution

        If Not Me.trrwDataSources.SelectedNode Is Nothing Then
            Call GlobalModule.GenerateStoredProcedures(Me.trrwDataSources.SelectedNode.Tag.ToString)

        End If

    End Sub

    ''' <summary>
    ''' Generates the Windows search form into WinProj. A WinProj whose FullName has no extension is
    ''' skipped, so this command writes only into a project that has a project file.
    ''' </summary>
    Private Sub GenerateWinSearchForm()

        Dim SolutionObject As EnvDTE80.Solution2 = ApplicationObject.Solution

        If SolutionObject.Projects.Count = 0 Then Exit Sub

        CheckAppType(SolutionObject)

        If WebOnly = True Or WinOnly = True Or Tier = True Then

            If Not WinProj Is Nothing Then
                If Not Path.GetExtension(WinProj.FullName) = String.Empty Then
                    If String.Compare(Path.GetExtension(WinProj.FullName), ".vbproj") = 0 Then
                        ProjExt = "VisualBasic"
                        FileExt = ".vb"
                        GlobalModule.GenerateWinSearchForm(Me.trrwDataSources.SelectedNode.Tag.ToString, WinProj.Name, "VB")
                    Else
                        ProjExt = "CSharp"
                        FileExt = ".cs"
                        GlobalModule.GenerateWinSearchForm(Me.trrwDataSources.SelectedNode.Tag.ToString, WinProj.Name, "CSharp")
                    End If
                End If
            End If

        End If


    End Sub

    ''' <summary>
    ''' Generates the Windows main form through GenerateWinMainForm, passing False, with the same
    ''' extension checks as the search form.
    ''' </summary>
    Private Sub GenerateWinMDIForm()

        Dim SolutionObject As EnvDTE80.Solution2 = ApplicationObject.Solution

        If SolutionObject.Projects.Count = 0 Then Exit Sub

        CheckAppType(SolutionObject)

        If WebOnly = True Or WinOnly = True Or Tier = True Then


            If Not WinProj Is Nothing Then
                If Not Path.GetExtension(WinProj.FullName) = String.Empty Then
                    If String.Compare(Path.GetExtension(WinProj.FullName), ".vbproj") = 0 Then
                        ProjExt = "VisualBasic"
                        FileExt = ".vb"
                        GenerateWinMainForm(Me.trrwDataSources.SelectedNode.Tag.ToString, WinProj.Name, False, "VB")
                    Else
                        ProjExt = "CSharp"
                        FileExt = ".cs"
                        GenerateWinMainForm(Me.trrwDataSources.SelectedNode.Tag.ToString, WinProj.Name, False, "CSharp")
                    End If
                End If
            End If

        End If


    End Sub

    ''' <summary>
    ''' Generates the Windows login form into WinProj, with the same extension checks as the search
    ''' form.
    ''' </summary>
    Private Sub GenerateWinLoginForm()

        Dim SolutionObject As EnvDTE80.Solution2 = ApplicationObject.Solution

        If SolutionObject.Projects.Count = 0 Then Exit Sub

        CheckAppType(SolutionObject)
        If WebOnly = True Or WinOnly = True Or Tier = True Then

            If Not WinProj Is Nothing Then
                If Not Path.GetExtension(WinProj.FullName) = String.Empty Then
                    If String.Compare(Path.GetExtension(WinProj.FullName), ".vbproj") = 0 Then
                        ProjExt = "VisualBasic"
                        FileExt = ".vb"
                        GlobalModule.GenerateWinLoginForm(Me.trrwDataSources.SelectedNode.Tag.ToString, WinProj.Name, "VB")
                    Else
                        ProjExt = "CSharp"
                        FileExt = ".cs"
                        GlobalModule.GenerateWinLoginForm(Me.trrwDataSources.SelectedNode.Tag.ToString, WinProj.Name, "CSharp")
                    End If
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Generates the Windows configuration into the first project of the solution without calling
    ''' CheckAppType, so the flags and the other project fields are not refreshed. Both branches
    ''' make the same GenerateWinConfig call; only ProjExt and FileExt differ.
    ''' </summary>
    Private Sub GenerateWinConfig()

        Dim SolutionObject As EnvDTE80.Solution2 = ApplicationObject.Solution

        If SolutionObject.Projects.Count = 0 Then Exit Sub

        If SolutionObject.Projects.Count >= 1 Then WinProj = SolutionObject.Projects.Item(1)

        If Not WinProj Is Nothing Then
            If Not Path.GetExtension(WinProj.FullName) = String.Empty Then
                If String.Compare(Path.GetExtension(WinProj.FullName), ".vbproj") = 0 Then
                    ProjExt = "VisualBasic"
                    FileExt = ".vb"
                    GlobalModule.GenerateWinConfig(Me.trrwDataSources.SelectedNode.Tag.ToString, WinProj.Name)
                Else
                    ProjExt = "CSharp"
                    FileExt = ".cs"
                    GlobalModule.GenerateWinConfig(Me.trrwDataSources.SelectedNode.Tag.ToString, WinProj.Name)
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Generates the Windows data entry form into WinProj. No extension check is made here, so a
    ''' WinProj whose FullName has no extension falls into the C# branch.
    ''' </summary>
    Private Sub GenerateWinDataEntryForm()

        Dim SolutionObject As EnvDTE80.Solution2 = ApplicationObject.Solution

        If SolutionObject.Projects.Count = 0 Then Exit Sub

        CheckAppType(SolutionObject)

        If WebOnly = True Or WinOnly = True Or Tier = True Then

            If Not WinProj Is Nothing Then
                If String.Compare(Path.GetExtension(WinProj.FullName), ".vbproj") = 0 Then
                    ProjExt = "VisualBasic"
                    FileExt = ".vb"
                    GlobalModule.GenerateWinDataEntryForm(Me.trrwDataSources.SelectedNode.Tag.ToString, WinProj.Name, "VB")
                Else
                    ProjExt = "CSharp"
                    FileExt = ".cs"
                    GlobalModule.GenerateWinDataEntryForm(Me.trrwDataSources.SelectedNode.Tag.ToString, WinProj.Name, "CSharp")
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Generates the web data entry form into WebProj. The language is tested with the = operator
    ''' on the property value rather than the ignore-case String.Compare used in GenerateCode. Under
    ''' the default Option Compare Binary, only the exact text Visual Basic selects VB.
    ''' </summary>
    Private Sub GenerateWebDataEntryForm()

        Dim SolutionObject As EnvDTE80.Solution2 = ApplicationObject.Solution

        If SolutionObject.Projects.Count = 0 Then Exit Sub

        CheckAppType(SolutionObject)

        If WebOnly = True Or WinOnly = True Or Tier = True Then

            If Not WebProj Is Nothing Then
                If WebProj.Properties.Item("CurrentWebsiteLanguage").Value = "Visual Basic" Then
                    ProjExt = "VisualBasic"
                    FileExt = ".vb"
                    GlobalModule.GenerateWebDataEntryForm(Me.trrwDataSources.SelectedNode.Tag.ToString, WebProj.Name, "VB")
                Else
                    ProjExt = "CSharp"
                    FileExt = ".cs"
                    GlobalModule.GenerateWebDataEntryForm(Me.trrwDataSources.SelectedNode.Tag.ToString, WebProj.Name, "CSharp")
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Generates the web search form into WebProj, with the same language test as the web data
    ''' entry form.
    ''' </summary>
    Private Sub GenerateWebSearchForm()

        Dim SolutionObject As EnvDTE80.Solution2 = ApplicationObject.Solution

        If SolutionObject.Projects.Count = 0 Then Exit Sub

        CheckAppType(SolutionObject)

        If WebOnly = True Or WinOnly = True Or Tier = True Then

            If Not WebProj Is Nothing Then
                If WebProj.Properties.Item("CurrentWebsiteLanguage").Value = "Visual Basic" Then
                    ProjExt = "VisualBasic"
                    FileExt = ".vb"
                    GlobalModule.GenerateWebSearchForm(Me.trrwDataSources.SelectedNode.Tag.ToString, WebProj.Name, "VB")
                Else
                    ProjExt = "CSharp"
                    FileExt = ".cs"
                    GlobalModule.GenerateWebSearchForm(Me.trrwDataSources.SelectedNode.Tag.ToString, WebProj.Name, "CSharp")
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Generates the web master page into WebProj, passing False, with the same language test as
    ''' the other web forms.
    ''' </summary>
    Private Sub GenerateWebMasterPage()

        Dim SolutionObject As EnvDTE80.Solution2 = ApplicationObject.Solution

        If SolutionObject.Projects.Count = 0 Then Exit Sub
        CheckAppType(SolutionObject)

        If WebOnly = True Or WinOnly = True Or Tier = True Then

            If Not WebProj Is Nothing Then
                If WebProj.Properties.Item("CurrentWebsiteLanguage").Value = "Visual Basic" Then
                    ProjExt = "VisualBasic"
                    FileExt = ".vb"
                    GlobalModule.GenerateWebMasterPage(Me.trrwDataSources.SelectedNode.Tag.ToString, WebProj.Name, False, "VB")
                Else
                    ProjExt = "CSharp"
                    FileExt = ".cs"
                    GlobalModule.GenerateWebMasterPage(Me.trrwDataSources.SelectedNode.Tag.ToString, WebProj.Name, False, "CSharp")
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Generates the web login form into WebProj, with the same language test.
    ''' </summary>
    Private Sub GenerateWebLoginForm()

        Dim SolutionObject As EnvDTE80.Solution2 = ApplicationObject.Solution

        If SolutionObject.Projects.Count = 0 Then Exit Sub
        CheckAppType(SolutionObject)

        If WebOnly = True Or WinOnly = True Or Tier = True Then

            If Not WebProj Is Nothing Then
                If WebProj.Properties.Item("CurrentWebsiteLanguage").Value = "Visual Basic" Then
                    ProjExt = "VisualBasic"
                    FileExt = ".vb"
                    GlobalModule.GenerateWebLoginForm(Me.trrwDataSources.SelectedNode.Tag.ToString, WebProj.Name, "VB")
                Else
                    ProjExt = "CSharp"
                    FileExt = ".cs"
                    GlobalModule.GenerateWebLoginForm(Me.trrwDataSources.SelectedNode.Tag.ToString, WebProj.Name, "CSharp")
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Finds the web project itself instead of calling CheckAppType. A single project is taken as
    ''' it is. With several projects, the first one whose Properties exposes CurrentWebsiteLanguage
    ''' is used. Example: with a class library listed first and a web site second, the library is
    ''' skipped and the web site is chosen.
    ''' </summary>
    Private Sub GenerateWebConfig()

        Dim SolutionObject As EnvDTE80.Solution2 = ApplicationObject.Solution

        If SolutionObject.Projects.Count = 0 Then Exit Sub

        If SolutionObject.Projects.Count = 1 Then
            WebProj = SolutionObject.Projects.Item(1)
        ElseIf SolutionObject.Projects.Count > 1 Then
            For Each prj As Project In SolutionObject.Projects
                ' Each project is probed inside its own Try, so a project that throws on
                ' Properties or on the property lookup is skipped and the scan moves on.
                Try
                    If Not prj.Properties Is Nothing Then
                        If Not prj.Properties.Item("CurrentWebsiteLanguage") Is Nothing Then
                            WebProj = prj
                            Exit For
                        End If
                    End If
                Catch ex As Exception

                End Try
            Next
        End If

        If Not WebProj Is Nothing Then
            ' Both branches make the same GenerateWebConfig call; only ProjExt and FileExt change
            ' with the language.
            If WebProj.Properties.Item("CurrentWebsiteLanguage").Value = "Visual Basic" Then
                ProjExt = "VisualBasic"
                FileExt = ".vb"
                GlobalModule.GenerateWebConfig(Me.trrwDataSources.SelectedNode.Tag.ToString, WebProj.Name)
            Else
                ProjExt = "CSharp"
                FileExt = ".cs"
                GlobalModule.GenerateWebConfig(Me.trrwDataSources.SelectedNode.Tag.ToString, WebProj.Name)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Generates the web site map, choosing the web project by the same scan as GenerateWebConfig.
    ''' </summary>
    Private Sub GenerateWebSiteMap()

        Dim SolutionObject As EnvDTE80.Solution2 = ApplicationObject.Solution

        If SolutionObject.Projects.Count = 0 Then Exit Sub

        If SolutionObject.Projects.Count = 1 Then
            WebProj = SolutionObject.Projects.Item(1)
        ElseIf SolutionObject.Projects.Count > 1 Then
            For Each prj As Project In SolutionObject.Projects
                Try
                    If Not prj.Properties Is Nothing Then
                        If Not prj.Properties.Item("CurrentWebsiteLanguage") Is Nothing Then
                            WebProj = prj
                            Exit For
                        End If
                    End If
                Catch ex As Exception

                End Try
            Next
        End If

        If Not WebProj Is Nothing Then
            If WebProj.Properties.Item("CurrentWebsiteLanguage").Value = "Visual Basic" Then
                ProjExt = "VisualBasic"
                FileExt = ".vb"
                GlobalModule.GenerateWebSiteMap(Me.trrwDataSources.SelectedNode.Tag.ToString, WebProj.Name)
            Else
                ProjExt = "CSharp"
                FileExt = ".cs"
                GlobalModule.GenerateWebSiteMap(Me.trrwDataSources.SelectedNode.Tag.ToString, WebProj.Name)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Generates the web global file into WebProj once CheckAppType has recognised the layout.
    ''' </summary>
    Private Sub GenerateWebGlobal()

        Dim SolutionObject As EnvDTE80.Solution2 = ApplicationObject.Solution

        If SolutionObject.Projects.Count = 0 Then Exit Sub
        CheckAppType(SolutionObject)

        If WebOnly = True Or WinOnly = True Or Tier = True Then

            If Not WebProj Is Nothing Then
                If WebProj.Properties.Item("CurrentWebsiteLanguage").Value = "Visual Basic" Then
                    ProjExt = "VisualBasic"
                    FileExt = ".vb"
                    GlobalModule.GenerateWebGlobal(Me.trrwDataSources.SelectedNode.Tag.ToString, WebProj.Name, "VB")
                Else
                    ProjExt = "CSharp"
                    FileExt = ".cs"
                    GlobalModule.GenerateWebGlobal(Me.trrwDataSources.SelectedNode.Tag.ToString, WebProj.Name, "CSharp")
                End If
            End If

        End If

    End Sub
    ''' <summary>
    ''' Generates the web print page into WebProj, with the same resolution and language test as the
    ''' other web forms.
    ''' </summary>
    Private Sub GenerateWebPrintForm()

        Dim SolutionObject As EnvDTE80.Solution2 = ApplicationObject.Solution

        If SolutionObject.Projects.Count = 0 Then Exit Sub
        CheckAppType(SolutionObject)

        If WebOnly = True Or WinOnly = True Or Tier = True Then

            If Not WebProj Is Nothing Then
                If WebProj.Properties.Item("CurrentWebsiteLanguage").Value = "Visual Basic" Then
                    ProjExt = "VisualBasic"
                    FileExt = ".vb"
                    GlobalModule.GenerateWebPrintForm(Me.trrwDataSources.SelectedNode.Tag.ToString, WebProj.Name, "VB")
                Else
                    ProjExt = "CSharp"
                    FileExt = ".cs"
                    GlobalModule.GenerateWebPrintForm(Me.trrwDataSources.SelectedNode.Tag.ToString, WebProj.Name, "CSharp")
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Resolves the BL and DL projects from the data source file through CheckBLProjectNode, which
    ''' can show the project dialog, and then generates XML into the DL project. If the dialog is
    ''' cancelled, DLProj stays Nothing and nothing is generated.
    ''' </summary>
    Private Sub GenerateXML()

        Dim SolutionObject As EnvDTE80.Solution2 = ApplicationObject.Solution

        If SolutionObject.Projects.Count = 0 Then Exit Sub

        If Not Me.trrwDataSources.SelectedNode Is Nothing Then
            If Not Me.trrwDataSources.SelectedNode Is Nothing Then
                CheckBLProjectNode(Me.trrwDataSources.SelectedNode.Tag.ToString)
                If Not DLProj Is Nothing Then
                    Call GlobalModule.GenerateXML(Me.trrwDataSources.SelectedNode.Tag.ToString, DLProj.Name)

                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same resolution as GenerateXML, but produces a schema in the DL project.
    ''' </summary>
    Private Sub GenerateSchema()

        Dim SolutionObject As EnvDTE80.Solution2 = ApplicationObject.Solution

        If SolutionObject.Projects.Count = 0 Then Exit Sub

        If Not Me.trrwDataSources.SelectedNode Is Nothing Then
            If Not Me.trrwDataSources.SelectedNode Is Nothing Then
                CheckBLProjectNode(Me.trrwDataSources.SelectedNode.Tag.ToString)
                If Not DLProj Is Nothing Then
                    Call GlobalModule.GenerateSchema(Me.trrwDataSources.SelectedNode.Tag.ToString, DLProj.Name)

                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Asks for a BL project in the project dialog and generates a typed dataset there. Unlike the
    ''' other commands it passes the node's Text, which is its display name, instead of the Tag
    ''' path. The dialog is disposed whichever button closed it.
    ''' </summary>
    Private Sub GenerateTypedDataset()
        Dim SolutionObject As EnvDTE80.Solution2 = ApplicationObject.Solution

        If SolutionObject.Projects.Count = 0 Then Exit Sub

        If Not Me.trrwDataSources.SelectedNode Is Nothing Then
            Dim OpenDialog As New ProjectDialog()
            OpenDialog.ShowDialog()

            If OpenDialog.DialogResult = Windows.Forms.DialogResult.OK Then
                If Not OpenDialog.cboBLProject.SelectedItem Is Nothing Then
                    'BL
                    Call GlobalModule.GenerateTypedDataset(Me.trrwDataSources.SelectedNode.Text, OpenDialog.cboBLProject.SelectedItem.ToString)
                End If
            End If

            OpenDialog.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Menu handlers like this one wrap their command in a Try and show the exception's message, so
    ''' a failure in a generator appears as a message box instead of leaving the event handler.
    ''' </summary>
    Private Sub mnuGenerateMDI_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuGenerateMDI.Click
        Try

            GenerateWinMDIForm()

        Catch ex As Exception
            MessageBox.Show(ex.Message)

        End Try
    End Sub
    ''' <summary>
    ''' Dispatches toolbar clicks by the Name of the clicked item, so renaming an item in the
    ''' designer disconnects it from this Select. An expired evaluation copy blocks every toolbar
    ''' action before the dispatch.
    ''' </summary>
    Private Sub ToolStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked
        Dim SolutionObject As EnvDTE80.Solution2 = ApplicationObject.Solution

        Try
            If Program.IsEvaluation Then
                If Program.HasExpired Then
                    MessageBox.Show("The evaluation copy of FenteDor has expired. Please contact the vendor.", "FenteDor")
                    Exit Sub
                End If
            End If
            Select Case e.ClickedItem.Name
                Case "btnOpen"
                    ' FileName is cleared so the dialog does not start on the previous choice. The
                    ' solution filter comes first, so it is the one shown by default.
                    Me.dlgOpen.FileName = String.Empty
                    Me.dlgOpen.Filter = "Solutions(*.sln)|*.sln|All files (*.*)|*.*"
                    Dim Result As DialogResult = Me.dlgOpen.ShowDialog(Me)
                    If Result = Windows.Forms.DialogResult.OK And Me.dlgOpen.FileName <> String.Empty Then

                        SolutionObject.Open(dlgOpen.FileName)

                    End If
                    dlgOpen.Dispose()
                Case "bntNewSolution"
                    CreateNewSolution()
                Case "bntNewProject"

                    CreateNewProject()
                Case "btnTableWizard"
                    CreateTables()
                Case "btnGenerateCode"

                    GenerateCode()
                ' Starts the data source wizard with an empty path, like AddDataSource, but
                ' without setting Program.ProjectName. That value is whatever the last tree
                ' selection set.
                Case "btnNewCommand"
                    Program.WizardType = Program.WizardEnum.DataSource
                    Program.Main(String.Empty)
                Case "btnHelp"
                    ' The help file is looked up in the add-in assembly's directory, and
                    ' Process.Start opens it with the handler the shell has registered for that
                    ' file type.
                    System.Diagnostics.Process.Start(GlobalModule.GetAssemblyDirectory() & "\FenteDor.chm")
            End Select



        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Shows the solution form modeless with TopMost set and keeps the instance in
    ''' SolutionFormInstance. Exceptions are ignored.
    ''' </summary>
    Private Sub mnuNewSolution_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            SolutionFormInstance = New SolutionForm
            SolutionFormInstance.TopMost = True
            SolutionFormInstance.Show()


        Catch ex As Exception
        End Try
    End Sub



    Private Sub mnuGenerateBLCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGenerateBLParentClass.Click
        Try
            GenerateBLCode()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub mnuGenerateTYpedDataset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            GenerateTypedDataset()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub mnuGenerateDLCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGenerateDLCode.Click
        Try
            GenerateDLCode()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub mnuGenerateSearchForm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGenerateSearchForm.Click
        Try
            GenerateWinSearchForm()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub mnuGenerateDataEntryForm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGenerateDataEntryForm.Click
        Try
            GenerateWinDataEntryForm()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub mnuGenerateLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGenerateLookup.Click
        Try
            GenerateLookupCode()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub mnuGenerateCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGenerateCode.Click
        Try


            GenerateCode()


        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The delete menu goes through DeleteAll for every node type. A single data source reaches its
    ''' Case Else, which deletes just that file. DeleteAll has its own Try, so no wrapper is needed
    ''' here.
    ''' </summary>
    Private Sub mnuDeleteCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDeleteCommand.Click
        Call DeleteAll()
    End Sub

    Private Sub mnuGeneratePrincipal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try

            GenerateBLPrincipalClass()


        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' ViewProperties catches and shows its own exceptions.
    ''' </summary>
    Private Sub mnuProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuProperties.Click
        Call ViewProperties()
    End Sub

    Private Sub mnuMasterPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            GenerateWebMasterPage()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub mnuGenerateIdentity_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            GenerateBLIdentityClass()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub mnuGenerateDLLoginClass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGenerateLoginClass.Click
        Try
            GenerateDLLoginCode()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub mnuGenerateWebSearchForm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGenerateWebSearchForm.Click
        Try
            GenerateWebSearchForm()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub mnuGenerateWebDataEntryForm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGenerateWebDataEntryForm.Click
        Try
            GenerateWebDataEntryForm()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub mnuGeberateStoredProcedures_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGenerateStoredProcedures.Click
        Try
            GenerateStoredProcedures()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Points the file system watcher at the projects directory and wires its Created, Deleted and
    ''' Renamed events to a tree refresh. No Changed handler is attached here, so editing an
    ''' existing file in place does not rebuild the tree. If any step throws, for example on an
    ''' invalid directory, the error is ignored and the remaining steps are skipped.
    ''' </summary>
    Private Sub TreeViewUserControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try

            Me.DataSourceWatcher.Path = GetProjectsDirectory()
            Me.DataSourceWatcher.EnableRaisingEvents = True
            AddHandler DataSourceWatcher.Created, AddressOf OnCreated
            AddHandler DataSourceWatcher.Deleted, AddressOf OnDeleted
            AddHandler DataSourceWatcher.Renamed, AddressOf OnRenamed

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Every watcher event rebuilds the whole tree, whichever file changed, through RefreshTree.
    ''' The Deleted and Renamed handlers below do the same.
    ''' </summary>
    Private Sub OnCreated(ByVal source As Object, ByVal e As FileSystemEventArgs)
        Me.RefreshTree()
    End Sub

    Private Sub OnDeleted(ByVal source As Object, ByVal e As FileSystemEventArgs)
        Me.RefreshTree()
    End Sub
    Private Sub OnRenamed(ByVal source As Object, ByVal e As RenamedEventArgs)
        Me.RefreshTree()

    End Sub

    ''' <summary>
    ''' RenameCommand swallows its own exceptions, so this handler needs no Try.
    ''' </summary>
    Private Sub mnuRenameCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRenameCommand.Click
        Call Me.RenameCommand()
    End Sub

    ''' <summary>
    ''' Runs each time the context menu opens. DisableMenus turns everything off first, and then the
    ''' selected node's type enables only the matching commands. Generation submenus need the open
    ''' solution to have at least one project. Open, rename, delete and properties do not depend on
    ''' the solution.
    ''' </summary>
    Private Sub AddinContextMenu_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles AddinContextMenu.Opening
        Try
            Dim DSNode As DataSourceNode
            Dim SolutionObject As EnvDTE80.Solution2 = ApplicationObject.Solution
            Dim XmlDoc As New XmlDocument
            Dim bFound As Boolean = False
            Dim XmlNodes As XmlNodeList
            ' Properties is made visible on every opening, but it stays disabled unless a data
            ' source node enables it below.
            mnuProperties.Visible = True
            DisableMenus()
            ' An expired evaluation copy returns after DisableMenus, so the menu opens with every
            ' managed item disabled.
            If Program.IsEvaluation Then
                If Program.HasExpired Then
                    MessageBox.Show("The evaluation copy of FenteDor has expired. Please contact the vendor.", "FenteDor")
                    Exit Sub
                End If
            End If

            If Me.trrwDataSources.SelectedNode Is Nothing Then Exit Sub

            DSNode = Me.trrwDataSources.SelectedNode
            ' The caption is reset to Delete on every opening.
            Me.mnuDeleteCommand.Text = "Delete"
            Select Case DSNode.NodeType
                ' Folder nodes allow adding a data source and deleting, then return, so none of
                ' the generation items are touched.
                Case FenteDorAddin.DataSourceNode.NodeEnum.LookupFolder, _
             FenteDorAddin.DataSourceNode.NodeEnum.DataEntryFolder, _
             FenteDorAddin.DataSourceNode.NodeEnum.LoginFolder, _
             FenteDorAddin.DataSourceNode.NodeEnum.ProjectFolder
                    Me.mnuAddDataSOurce.Enabled = True
                    Me.mnuDeleteCommand.Enabled = True
                    Me.btnNewCommand.Enabled = True
                    Exit Sub
                ' The SQL folder allows only deletion, which DeleteAll handles by removing the
                ' directory recursively.
                Case FenteDorAddin.DataSourceNode.NodeEnum.SQLFolder
                    Me.mnuDeleteCommand.Enabled = True
                    Exit Sub

                ' Each single-file node such as this one enables Open, and its one generation item
                ' plus the parent submenu only when the solution has projects. Example: selecting
                ' the WinMainForm node in a solution with no projects enables Open and nothing
                ' else.
                Case FenteDorAddin.DataSourceNode.NodeEnum.WinMainForm
                    Me.mnuOpen.Enabled = True


                    If Not SolutionObject Is Nothing Then


                        If SolutionObject.Projects.Count > 0 Then

                            Me.mnuWin.Enabled = True
                            Me.mnuGenerateMDI.Enabled = True
                        End If
                    End If
                Case FenteDorAddin.DataSourceNode.NodeEnum.WinLoginForm
                    Me.mnuOpen.Enabled = True


                    If Not SolutionObject Is Nothing Then


                        If SolutionObject.Projects.Count > 0 Then

                            Me.mnuWin.Enabled = True
                            Me.mnuGenerateWinLoginForm.Enabled = True
                        End If
                    End If
                Case FenteDorAddin.DataSourceNode.NodeEnum.WebLoginForm
                    Me.mnuOpen.Enabled = True

                    If Not SolutionObject Is Nothing Then


                        If SolutionObject.Projects.Count > 0 Then

                            Me.mnuWeb.Enabled = True

                            Me.mnuGenerateWebLoginForm.Enabled = True
                        End If
                    End If
                Case FenteDorAddin.DataSourceNode.NodeEnum.WebMasterPage
                    Me.mnuOpen.Enabled = True

                    If Not SolutionObject Is Nothing Then


                        If SolutionObject.Projects.Count > 0 Then

                            Me.mnuWeb.Enabled = True

                            Me.mnuGenerateWebMasterPage.Enabled = True
                        End If
                    End If
                Case FenteDorAddin.DataSourceNode.NodeEnum.WinConfig
                    Me.mnuOpen.Enabled = True

                    If Not SolutionObject Is Nothing Then


                        If SolutionObject.Projects.Count > 0 Then

                            Me.mnuWin.Enabled = True

                            Me.mnuGenerateWinConfig.Enabled = True
                        End If
                    End If
                Case FenteDorAddin.DataSourceNode.NodeEnum.WebConfig
                    Me.mnuOpen.Enabled = True

                    If Not SolutionObject Is Nothing Then


                        If SolutionObject.Projects.Count > 0 Then

                            Me.mnuWeb.Enabled = True

                            Me.mnuGenerateWebConfig.Enabled = True
                        End If
                    End If
                Case FenteDorAddin.DataSourceNode.NodeEnum.WebSiteMap
                    Me.mnuOpen.Enabled = True

                    If Not SolutionObject Is Nothing Then


                        If SolutionObject.Projects.Count > 0 Then

                            Me.mnuWeb.Enabled = True

                            Me.mnuGenerateWebSiteMap.Enabled = True
                        End If
                    End If
                ' Roles and References nodes can only be opened.
                Case FenteDorAddin.DataSourceNode.NodeEnum.Roles, FenteDorAddin.DataSourceNode.NodeEnum.References
                    Me.mnuOpen.Enabled = True
                Case FenteDorAddin.DataSourceNode.NodeEnum.WebGlobal
                    Me.mnuOpen.Enabled = True

                    If Not SolutionObject Is Nothing Then


                        If SolutionObject.Projects.Count > 0 Then

                            Me.mnuWeb.Enabled = True

                            Me.mnuGenerateWebGlobal.Enabled = True
                        End If
                    End If
                Case FenteDorAddin.DataSourceNode.NodeEnum.WebPrintPage
                    Me.mnuOpen.Enabled = True

                    If Not SolutionObject Is Nothing Then


                        If SolutionObject.Projects.Count > 0 Then

                            Me.mnuWeb.Enabled = True

                            Me.mnuGenerateWebPrintPage.Enabled = True
                        End If
                    End If

                ' Data entry nodes get the widest set of commands. The parent submenus mnuBL,
                ' mnuDL, mnuWin and mnuWeb, plus Generate Code and stored procedures, need at
                ' least one project. The BL parent class, form and DL items below are enabled
                ' whatever the solution holds.
                Case FenteDorAddin.DataSourceNode.NodeEnum.DataEntry

                    Me.mnuOpen.Enabled = True
                    If Not SolutionObject Is Nothing Then


                        If SolutionObject.Projects.Count > 0 Then
                            Me.mnuBL.Enabled = True
                            Me.mnuDL.Enabled = True
                            Me.mnuWin.Enabled = True
                            Me.mnuWeb.Enabled = True
                            mnuGenerateCode.Enabled = True

                            Me.mnuGenerateStoredProcedures.Enabled = True
                        End If

                    End If

                    Me.mnuGenerateBLParentClass.Enabled = True

                    ' The data source file is read to see whether it declares any ChildDataSource
                    ' element; the child and collection class items are enabled only then. A file
                    ' that fails to load simply counts as having no children.
                    Try

                        XmlDoc.Load(DSNode.Tag)
                        XmlNodes = XmlDoc.SelectNodes("//ChildDataSource")
                        If XmlNodes IsNot Nothing Then

                            If XmlNodes.Count > 0 Then
                                bFound = True
                            End If
                        End If
                    Catch ex As Exception

                    End Try

                    If bFound Then
                        Me.mnuGenerateBLChildClasses.Enabled = True
                        Me.mnuGenerateBLCollectionClasses.Enabled = True

                    End If

                    Me.mnuGenerateDataEntryForm.Enabled = True

                    Me.mnuGenerateDLCode.Enabled = True
                    Me.mnuGenerateSearchForm.Enabled = True
                    Me.mnuGenerateWebDataEntryForm.Enabled = True
                    Me.mnuGenerateWebSearchForm.Enabled = True
                    Me.mnuAddDataSOurce.Enabled = True
                    Me.mnuDeleteCommand.Enabled = True
                    Me.btnNewCommand.Enabled = True
                    Me.mnuRenameCommand.Enabled = True
                    Me.mnuProperties.Enabled = True


                ' Lookup nodes enable the lookup generator and the common edit items, and return
                ' before the end of the Select.
                Case FenteDorAddin.DataSourceNode.NodeEnum.Lookup

                    Me.mnuOpen.Enabled = True
                    If Not SolutionObject Is Nothing Then


                        If SolutionObject.Projects.Count > 0 Then
                            Me.mnuDL.Enabled = True


                        End If

                    End If
                    Me.mnuOpen.Enabled = True
                    Me.mnuGenerateLookup.Enabled = True

                    Me.mnuAddDataSOurce.Enabled = True
                    Me.mnuDeleteCommand.Enabled = True
                    Me.btnNewCommand.Enabled = True
                    Me.mnuRenameCommand.Enabled = True
                    Me.mnuProperties.Enabled = True
                    Exit Sub
                ' Login nodes enable the DL login class and the BL identity and principal items
                ' when projects exist. mnuGenerateLoginClass is then enabled again below without
                ' any condition, so it is on even in an empty solution while its parent mnuDL may
                ' stay off.
                Case FenteDorAddin.DataSourceNode.NodeEnum.Login

                    If Not SolutionObject Is Nothing Then


                        If SolutionObject.Projects.Count > 0 Then
                            Me.mnuDL.Enabled = True
                            Me.mnuBL.Enabled = True
                            Me.mnuGenerateLoginClass.Enabled = True
                            Me.mnuGenerateBLIdentityClass.Enabled = True
                            Me.mnuGenerateBLPrincipalClass.Enabled = True


                        End If

                    End If
                    Me.mnuOpen.Enabled = True
                    Me.mnuGenerateLoginClass.Enabled = True

                    Me.mnuAddDataSOurce.Enabled = True
                    Me.mnuDeleteCommand.Enabled = True
                    Me.btnNewCommand.Enabled = True
                    Me.mnuRenameCommand.Enabled = True
                    Me.mnuProperties.Enabled = True
                ' Template and SQL nodes can only be opened. The projects folder can only start a
                ' new project.
                Case FenteDorAddin.DataSourceNode.NodeEnum.Template, FenteDorAddin.DataSourceNode.NodeEnum.SQL
                    Me.mnuOpen.Enabled = True
                    'Mostrar open file
                Case FenteDorAddin.DataSourceNode.NodeEnum.ProjectsFolder
                    Me.mnuNew.Enabled = True
            End Select


        Catch ex As Exception

        End Try

    End Sub

    Private Sub mnuGenerateLoginClass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        GenerateDLLoginCode()
    End Sub

    ''' <summary>
    ''' Records the project of the newly selected node in GlobalModule, Program and this control.
    ''' The new data source button is enabled only for data source leaves, project folders and
    ''' category folders. Leaves read DSNode.ProjectName, while folders use their own or their
    ''' parent's text. Any other node leaves the earlier project name in place and the button
    ''' disabled.
    ''' </summary>
    Private Sub trrwDataSources_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trrwDataSources.AfterSelect
        Try
            Dim DSNode As DataSourceNode = e.Node
            Me.btnNewCommand.Enabled = False


            Select Case DSNode.NodeType
                Case FenteDorAddin.DataSourceNode.NodeEnum.DataEntry, _
                    FenteDorAddin.DataSourceNode.NodeEnum.Lookup, _
                    FenteDorAddin.DataSourceNode.NodeEnum.Login
                    GlobalModule.ProjectName = DSNode.ProjectName
                    Program.ProjectName = DSNode.ProjectName
                    Me.ProjectName = DSNode.ProjectName
                    Me.btnNewCommand.Enabled = True
                Case FenteDorAddin.DataSourceNode.NodeEnum.ProjectFolder
                    'Se consigue el nombre del proyecto primero
                    GlobalModule.ProjectName = DSNode.Text
                    Program.ProjectName = DSNode.Text
                    Me.ProjectName = DSNode.Text
                    Me.btnNewCommand.Enabled = True
                Case FenteDorAddin.DataSourceNode.NodeEnum.LookupFolder, _
                FenteDorAddin.DataSourceNode.NodeEnum.LoginFolder, _
                FenteDorAddin.DataSourceNode.NodeEnum.DataEntryFolder
                    'Se consigue el nombre del proyecto primero
                    GlobalModule.ProjectName = DSNode.Parent.Text
                    Program.ProjectName = DSNode.Parent.Text
                    Me.ProjectName = DSNode.Parent.Text
                    Me.btnNewCommand.Enabled = True
            End Select
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' The Delete key removes only DataEntry, Lookup and Login leaves, through DeleteDataSource. On
    ''' folders it does nothing, so bulk deletes need the context menu. With nothing selected,
    ''' NodeType throws and the empty Catch ignores the key press.
    ''' </summary>
    Private Sub trrwDataSources_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles trrwDataSources.KeyDown
        Try
            If e.KeyCode = Keys.Delete Then
                Dim DSNode As DataSourceNode = Me.trrwDataSources.SelectedNode

                Select Case DSNode.NodeType
                    Case FenteDorAddin.DataSourceNode.NodeEnum.DataEntry, _
                         FenteDorAddin.DataSourceNode.NodeEnum.Lookup, _
                         FenteDorAddin.DataSourceNode.NodeEnum.Login

                        DeleteDataSource()

                End Select

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A double-click opens the node's file, the same as the Open menu item.
    ''' </summary>
    Private Sub trrwDataSources_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles trrwDataSources.DoubleClick
        OpenFile()
    End Sub

    ''' <summary>
    ''' Collapsed folder nodes get image index 2, and the handler below gives expanded ones index 3.
    ''' ImageIndex and SelectedImageIndex are both set, so the icon stays the same when the folder
    ''' is selected.
    ''' </summary>
    Private Sub trrwDataSources_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trrwDataSources.AfterCollapse

        Try
            Dim DSNode As DataSourceNode = e.Node
            Select Case DSNode.NodeType
                Case FenteDorAddin.DataSourceNode.NodeEnum.Folder, _
                FenteDorAddin.DataSourceNode.NodeEnum.LookupFolder, _
                 FenteDorAddin.DataSourceNode.NodeEnum.DataEntryFolder, _
                 FenteDorAddin.DataSourceNode.NodeEnum.LoginFolder, _
                  FenteDorAddin.DataSourceNode.NodeEnum.MiscFolder, _
                   FenteDorAddin.DataSourceNode.NodeEnum.VBFolder, _
                FenteDorAddin.DataSourceNode.NodeEnum.CSharpFolder, _
                 FenteDorAddin.DataSourceNode.NodeEnum.ProjectsFolder, _
                  FenteDorAddin.DataSourceNode.NodeEnum.XSLFOlder
                    DSNode.SelectedImageIndex = 2
                    DSNode.ImageIndex = 2
            End Select
        Catch ex As Exception

        End Try
    End Sub

    Private Sub trrwDataSources_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trrwDataSources.AfterExpand
        Try
            Dim DSNode As DataSourceNode = e.Node
            Select Case DSNode.NodeType
                Case FenteDorAddin.DataSourceNode.NodeEnum.Folder, _
                FenteDorAddin.DataSourceNode.NodeEnum.LookupFolder, _
                 FenteDorAddin.DataSourceNode.NodeEnum.DataEntryFolder, _
                 FenteDorAddin.DataSourceNode.NodeEnum.LoginFolder, _
                  FenteDorAddin.DataSourceNode.NodeEnum.MiscFolder, _
                   FenteDorAddin.DataSourceNode.NodeEnum.VBFolder, _
                FenteDorAddin.DataSourceNode.NodeEnum.CSharpFolder, _
                 FenteDorAddin.DataSourceNode.NodeEnum.ProjectsFolder, _
                  FenteDorAddin.DataSourceNode.NodeEnum.XSLFOlder
                    DSNode.SelectedImageIndex = 3
                    DSNode.ImageIndex = 3
            End Select
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpen.Click
        OpenFile()
    End Sub

    Private Sub mnuNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNew.Click
        Try
            CreateNewProject()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try


    End Sub

    Private Sub mnuAddDataSOurce_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAddDataSOurce.Click
        Try
            AddDataSource()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub mnuGenerateChildBLClasses_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGenerateBLChildClasses.Click
        Try
            GenerateBLChildrenCode()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub mnuGenerateCollectionBLClasses_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGenerateBLCollectionClasses.Click
        Try
            GenerateBLChildCollectionCode()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub mnuGenerateWinLoginForm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGenerateWinLoginForm.Click
        Try
            GenerateWinLoginForm()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub mnuGenerateWinConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGenerateWinConfig.Click
        Try
            GenerateWinConfig()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub mnuGenerateWebLoginForm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGenerateWebLoginForm.Click
        Try
            GenerateWebLoginForm()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub mnuGenerateWebMasterPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGenerateWebMasterPage.Click
        Try
            GenerateWebMasterPage()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub mnuGenerateWebConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGenerateWebConfig.Click
        Try
            Call GenerateWebConfig()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub mnuGenerateWebPrintPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGenerateWebPrintPage.Click
        Try
            Call GenerateWebPrintForm()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub mnuGenerateWebGlobal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGenerateWebGlobal.Click
        Try
            Call GenerateWebGlobal()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub mnuGenerateBLIdentityClass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGenerateBLIdentityClass.Click
        Try
            Call GenerateBLIdentityClass()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub mnuGenerateBLPrincipalClass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGenerateBLPrincipalClass.Click
        Try
            Call GenerateBLPrincipalClass()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub mnuGenerateSiteMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGenerateWebSiteMap.Click
        Try
            Call GenerateWebSiteMap()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the data source file and resolves DLProj from the Solution element stored in it, after
    ''' clearing all four project fields. The element is accepted only when its Name attribute
    ''' equals the open solution's FullName, ignoring case, and its DLProject Name matches a project
    ''' in the solution. Otherwise CreateSolutionNode asks the user and rewrites the element. The
    ''' document returned is the one that CreateSolutionNode edited.
    ''' </summary>
    Private Function CheckDLProjectNode(ByVal CommandPath As String) As XmlDocument

        Dim SolutionObject As EnvDTE80.Solution2 = ApplicationObject.Solution
        Dim XmlDoc As New XmlDocument

        XmlDoc.Load(CommandPath)

        BLProj = Nothing
        DLProj = Nothing
        WinProj = Nothing
        WebProj = Nothing

        If XmlDoc.DocumentElement.SelectSingleNode("Solution") Is Nothing OrElse XmlDoc.DocumentElement.SelectSingleNode("Solution").Attributes("Name") Is Nothing Then
            'No Solution element
            'Crear el elemento
            CreateSolutionNode(XmlDoc, CommandPath)
        Else
            Dim SolutionNode As XmlNode = XmlDoc.DocumentElement.SelectSingleNode("Solution")

            ' Example: a file recorded against Sales.sln while Orders.sln is open fails this test,
            ' and the project dialog is shown to record the new solution.
            If String.Compare(SolutionNode.Attributes("Name").Value, SolutionObject.FullName, True) <> 0 Then
                'No es la misma solución
                'Borrar los datos del command
                CreateSolutionNode(XmlDoc, CommandPath)
            Else

                If SolutionNode.SelectSingleNode("DLProject") Is Nothing OrElse SolutionNode.SelectSingleNode("DLProject/@Name") Is Nothing Then
                    'Crear el elemento
                    CreateSolutionNode(XmlDoc, CommandPath)
                    Return XmlDoc
                Else
                    For Each project As Project In SolutionObject.Projects
                        ' Project names are matched ignoring case, and the first match wins.
                        ' Example: a stored name of data matches a project named Data.
                        If String.Compare(project.Name, SolutionNode.SelectSingleNode("DLProject/@Name").Value, True) = 0 Then
                            DLProj = project
                            Exit For
                        End If
                    Next
                    If DLProj Is Nothing Then
                        'Crear el elemento
                        CreateSolutionNode(XmlDoc, CommandPath)
                        Return XmlDoc
                    End If
                End If

            End If
        End If
        Return XmlDoc

    End Function
    ''' <summary>
    ''' Same rules as CheckDLProjectNode, extended to BLProject. DLProject is resolved first and
    ''' BLProject second, and a missing element or an unknown name at either step sends the user to
    ''' the dialog. When both resolve, DLProj and BLProj are set and WinProj and WebProj stay
    ''' Nothing.
    ''' </summary>
    Private Function CheckBLProjectNode(ByVal CommandPath As String) As XmlDocument

        Dim SolutionObject As EnvDTE80.Solution2 = ApplicationObject.Solution
        Dim XmlDoc As New XmlDocument

        XmlDoc.Load(CommandPath)

        BLProj = Nothing
        DLProj = Nothing
        WinProj = Nothing
        WebProj = Nothing

        If XmlDoc.DocumentElement.SelectSingleNode("Solution") Is Nothing OrElse XmlDoc.DocumentElement.SelectSingleNode("Solution").Attributes("Name") Is Nothing Then
            'No Solution element
            'Crear el elemento
            CreateSolutionNode(XmlDoc, CommandPath)
        Else
            Dim SolutionNode As XmlNode = XmlDoc.DocumentElement.SelectSingleNode("Solution")

            If String.Compare(SolutionNode.Attributes("Name").Value, SolutionObject.FullName, True) <> 0 Then
                'No es la misma solución
                'Borrar los datos del command
                CreateSolutionNode(XmlDoc, CommandPath)
            Else

                If SolutionNode.SelectSingleNode("DLProject") Is Nothing OrElse SolutionNode.SelectSingleNode("DLProject/@Name") Is Nothing Then
                    'Crear el elemento
                    CreateSolutionNode(XmlDoc, CommandPath)
                    Return XmlDoc
                Else
                    For Each project As Project In SolutionObject.Projects
                        If String.Compare(project.Name, SolutionNode.SelectSingleNode("DLProject/@Name").Value, True) = 0 Then
                            DLProj = project
                            Exit For
                        End If
                    Next
                    If DLProj Is Nothing Then
                        'Crear el elemento
                        CreateSolutionNode(XmlDoc, CommandPath)
                        Return XmlDoc
                    Else

                        If SolutionNode.SelectSingleNode("BLProject") Is Nothing OrElse SolutionNode.SelectSingleNode("BLProject/@Name") Is Nothing Then
                            'Crear el elemento
                            CreateSolutionNode(XmlDoc, CommandPath)
                            Return XmlDoc
                        Else
                            For Each project As Project In SolutionObject.Projects

                                If String.Compare(project.Name, SolutionNode.SelectSingleNode("BLProject/@Name").Value, True) = 0 Then
                                    BLProj = project
                                    Exit For
                                End If
                            Next
                            If BLProj Is Nothing Then
                                'Crear el elemento
                                CreateSolutionNode(XmlDoc, CommandPath)
                                Return XmlDoc
                            End If
                        End If
                    End If
                End If

            End If
        End If
        Return XmlDoc

    End Function
    ''' <summary>
    ''' Resolves the projects for a tiered layout from the data source file. WebProject is optional
    ''' and is checked only when present. WinProject, DLProject and BLProject are required, in that
    ''' order. The first one that is missing or names no project hands over to CreateSolutionNode
    ''' and ends the method. That clears every field and refills it from the dialog, or leaves them
    ''' all Nothing if the dialog is cancelled.
    ''' </summary>
    Private Sub CheckWinProjectNode(ByVal CommandPath As String)

        Dim SolutionObject As EnvDTE80.Solution2 = ApplicationObject.Solution

        Dim XmlDoc As New XmlDocument

        XmlDoc.Load(CommandPath)

        BLProj = Nothing
        DLProj = Nothing
        WinProj = Nothing
        WebProj = Nothing

        If XmlDoc.DocumentElement.SelectSingleNode("Solution") Is Nothing OrElse XmlDoc.DocumentElement.SelectSingleNode("Solution").Attributes("Name") Is Nothing Then
            'No Solution element
            'Crear el elemento
            CreateSolutionNode(XmlDoc, CommandPath)
        Else
            Dim SolutionNode As XmlNode = XmlDoc.DocumentElement.SelectSingleNode("Solution")

            If String.Compare(SolutionNode.Attributes("Name").Value, SolutionObject.FullName, True) <> 0 Then
                'No es la misma solución
                'Borrar los datos del command
                CreateSolutionNode(XmlDoc, CommandPath)
            Else

                ' A WebProject element without a Name attribute is passed over as if it were
                ' absent, so WebProj stays Nothing and the checks go on.
                If Not SolutionNode.SelectSingleNode("WebProject") Is Nothing And Not SolutionNode.SelectSingleNode("WebProject/@Name") Is Nothing Then
                    'Si hay un web project 
                    For Each project As Project In SolutionObject.Projects
                        If String.Compare(project.Name, SolutionNode.SelectSingleNode("WebProject/@Name").Value, True) = 0 Then
                            WebProj = project
                            Exit For
                        End If
                    Next
                    If WebProj Is Nothing Then
                        'Crear el elemento
                        CreateSolutionNode(XmlDoc, CommandPath)
                        Exit Sub
                    End If
                End If
                ' Example: a file with WinProject and DLProject but no BLProject resolves WinProj
                ' and DLProj here, then opens the dialog at the BLProject step, which discards
                ' both results.
                If SolutionNode.SelectSingleNode("WinProject") Is Nothing Then
                    'Crear el elemento
                    CreateSolutionNode(XmlDoc, CommandPath)
                    Exit Sub
                Else
                    For Each project As Project In SolutionObject.Projects
                        If String.Compare(project.Name, SolutionNode.SelectSingleNode("WinProject/@Name").Value, True) = 0 Then
                            WinProj = project
                            Exit For
                        End If
                    Next
                    If WinProj Is Nothing Then
                        'Crear el elemento
                        CreateSolutionNode(XmlDoc, CommandPath)
                        Exit Sub
                    End If
                End If


                If SolutionNode.SelectSingleNode("DLProject") Is Nothing Then
                    'Crear el elemento
                    CreateSolutionNode(XmlDoc, CommandPath)
                    Exit Sub
                Else

                    For Each project As Project In SolutionObject.Projects
                        If String.Compare(project.Name, SolutionNode.SelectSingleNode("DLProject/@Name").Value, True) = 0 Then
                            DLProj = project
                            Exit For
                        End If
                    Next
                    If DLProj Is Nothing Then
                        'Crear el elemento
                        CreateSolutionNode(XmlDoc, CommandPath)
                        Exit Sub
                    End If
                End If

                If SolutionNode.SelectSingleNode("BLProject") Is Nothing Then
                    'Crear el elemento
                    CreateSolutionNode(XmlDoc, CommandPath)
                    Exit Sub
                Else
                    For Each project As Project In SolutionObject.Projects
                        If String.Compare(project.Name, SolutionNode.SelectSingleNode("BLProject/@Name").Value, True) = 0 Then
                            BLProj = project
                            Exit For
                        End If
                    Next
                    If BLProj Is Nothing Then
                        'Crear el elemento
                        CreateSolutionNode(XmlDoc, CommandPath)
                        Exit Sub
                    End If
                End If

            End If
        End If


    End Sub
    ''' <summary>
    ''' Web counterpart of CheckWinProjectNode. WebProject, DLProject and BLProject are all
    ''' required, checked in that order, with the same hand-over to CreateSolutionNode at the first
    ''' failure.
    ''' </summary>
    Private Sub CheckWebProjectNode(ByVal CommandPath As String)

        Dim SolutionObject As EnvDTE80.Solution2 = ApplicationObject.Solution

        Dim XmlDoc As New XmlDocument

        XmlDoc.Load(CommandPath)

        BLProj = Nothing
        DLProj = Nothing
        WinProj = Nothing
        WebProj = Nothing

        If XmlDoc.DocumentElement.SelectSingleNode("Solution") Is Nothing OrElse XmlDoc.DocumentElement.SelectSingleNode("Solution").Attributes("Name") Is Nothing Then
            'No Solution element
            'Crear el elemento
            CreateSolutionNode(XmlDoc, CommandPath)
        Else
            Dim SolutionNode As XmlNode = XmlDoc.DocumentElement.SelectSingleNode("Solution")

            If String.Compare(SolutionNode.Attributes("Name").Value, SolutionObject.FullName, True) <> 0 Then
                'No es la misma solución
                'Borrar los datos del command
                CreateSolutionNode(XmlDoc, CommandPath)
            Else


                If SolutionNode.SelectSingleNode("WebProject") Is Nothing Then
                    'Crear el elemento
                    CreateSolutionNode(XmlDoc, CommandPath)
                    Exit Sub
                Else

                    For Each project As Project In SolutionObject.Projects
                        If String.Compare(project.Name, SolutionNode.SelectSingleNode("WebProject/@Name").Value, True) = 0 Then
                            WebProj = project
                            Exit For
                        End If
                    Next
                    If WebProj Is Nothing Then
                        'Crear el elemento
                        CreateSolutionNode(XmlDoc, CommandPath)
                        Exit Sub
                    End If
                End If


                If SolutionNode.SelectSingleNode("DLProject") Is Nothing Then
                    'Crear el elemento
                    CreateSolutionNode(XmlDoc, CommandPath)
                    Exit Sub
                Else

                    For Each project As Project In SolutionObject.Projects
                        If String.Compare(project.Name, SolutionNode.SelectSingleNode("DLProject/@Name").Value, True) = 0 Then
                            DLProj = project
                            Exit For
                        End If
                    Next
                    If DLProj Is Nothing Then
                        'Crear el elemento
                        CreateSolutionNode(XmlDoc, CommandPath)
                        Exit Sub
                    End If
                End If

                If SolutionNode.SelectSingleNode("BLProject") Is Nothing Then
                    'Crear el elemento
                    CreateSolutionNode(XmlDoc, CommandPath)
                    Exit Sub
                Else

                    For Each project As Project In SolutionObject.Projects
                        If String.Compare(project.Name, SolutionNode.SelectSingleNode("BLProject/@Name").Value, True) = 0 Then
                            BLProj = project
                            Exit For
                        End If
                    Next
                    If BLProj Is Nothing Then
                        'Crear el elemento
                        CreateSolutionNode(XmlDoc, CommandPath)
                        Exit Sub
                    End If

                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Resolves only DLProj, for lookup data sources. Unlike the other resolvers, it does not clear
    ''' the project fields before checking the stored names.
    ''' </summary>
    Private Sub CheckLookupProjectNode(ByVal CommandPath As String)

        Dim SolutionObject As EnvDTE80.Solution2 = ApplicationObject.Solution
        Dim XmlDoc As New XmlDocument

        XmlDoc.Load(CommandPath)

        If XmlDoc.DocumentElement.SelectSingleNode("Solution") Is Nothing OrElse XmlDoc.DocumentElement.SelectSingleNode("Solution").Attributes("Name") Is Nothing Then
            'No Solution element
            'Crear el elemento
            CreateSolutionNode(XmlDoc, CommandPath)

        Else
            Dim SolutionNode As XmlNode = XmlDoc.DocumentElement.SelectSingleNode("Solution")

            If String.Compare(SolutionNode.Attributes("Name").Value, SolutionObject.FullName, True) <> 0 Then
                'No es la misma solución
                'Borrar los datos del command
                CreateSolutionNode(XmlDoc, CommandPath)

            Else

                If SolutionNode.SelectSingleNode("DLProject") Is Nothing Then
                    'Crear el elemento
                    CreateSolutionNode(XmlDoc, CommandPath)
                    Exit Sub
                Else

                    For Each project As Project In SolutionObject.Projects
                        If String.Compare(project.Name, SolutionNode.SelectSingleNode("DLProject/@Name").Value, True) = 0 Then
                            DLProj = project
                            Exit For
                        End If
                    Next
                    If DLProj Is Nothing Then
                        'Crear el elemento
                        CreateSolutionNode(XmlDoc, CommandPath)
                        Exit Sub
                    End If
                End If


            End If
        End If

    End Sub
    ''' <summary>
    ''' Asks for the BL, web, DL and Windows projects through ProjectDialog and records them in the
    ''' data source file. All four fields are cleared first, so a cancelled dialog leaves them all
    ''' Nothing and the file unchanged. On OK the old Solution element is replaced with one carrying
    ''' the open solution's FullName and one child per chosen project, and the document is saved
    ''' back to CommandPath.
    ''' </summary>
    Private Sub CreateSolutionNode(ByVal XmlDoc As XmlDocument, ByVal CommandPath As String)

        Dim SolutionNode As XmlNode
        Dim SolutionObject As EnvDTE80.Solution2 = ApplicationObject.Solution
        Dim OpenDialog As New ProjectDialog()
        BLProj = Nothing
        DLProj = Nothing
        WinProj = Nothing
        WebProj = Nothing

        OpenDialog.ShowDialog()

        If OpenDialog.DialogResult = Windows.Forms.DialogResult.OK Then


            ' Each project is tested against all four combo boxes, so one project can fill several
            ' roles. If two projects share a name, the later one in the collection wins.
            For Each project As Project In SolutionObject.Projects
                If project.Name = OpenDialog.cboBLProject.SelectedItem.ToString Then
                    BLProj = project
                End If
                If project.Name = OpenDialog.cboWebProject.SelectedItem.ToString Then
                    WebProj = project
                End If
                If project.Name = OpenDialog.cbDLProject.SelectedItem.ToString Then
                    DLProj = project
                End If
                If project.Name = OpenDialog.cboWinProject.SelectedItem.ToString Then
                    WinProj = project
                End If
            Next

            OpenDialog.Dispose()

            ' Removing any existing Solution element keeps at most one in the file, which the
            ' resolvers read with SelectSingleNode.
            If Not XmlDoc.DocumentElement.SelectSingleNode("Solution") Is Nothing Then
                XmlDoc.DocumentElement.RemoveChild(XmlDoc.DocumentElement.SelectSingleNode("Solution"))
            End If

            ' AppendChild returns the node it added, so SolutionNode refers to the element that is
            ' now in the document.
            SolutionNode = XmlDoc.DocumentElement.AppendChild(XmlDoc.CreateElement("Solution"))

            Dim att As XmlAttribute = XmlDoc.CreateAttribute("Name")
            att.Value = SolutionObject.FullName
            SolutionNode.Attributes.Append(att)

            Dim att2 As XmlAttribute = XmlDoc.CreateAttribute("Language")
            att2.Value = "VB.BET"
            SolutionNode.Attributes.Append(att2)

            ' Appending a node that is already a child moves it to the end. SolutionNode is
            ' already the last child, so the document order does not change.
            XmlDoc.DocumentElement.AppendChild(SolutionNode)

            ' Child elements are written in the order BLProject, DLProject, WinProject,
            ' WebProject, each with Name and Type attributes, and only for roles that matched a
            ' project. Example: if the BL and DL boxes both name Core and the other two boxes name
            ' no project, only BLProject and DLProject children named Core are written.
            ' CheckBLProjectNode then resolves both without asking.
            If Not BLProj Is Nothing Then
                Dim ChildNode As XmlNode = XmlDoc.CreateElement("BLProject")
                Dim ChildAtt1 As XmlAttribute = XmlDoc.CreateAttribute("Name")
                ChildAtt1.Value = BLProj.Name
                ChildNode.Attributes.Append(ChildAtt1)

                Dim ChildAtt2 As XmlAttribute = XmlDoc.CreateAttribute("Type")
                ChildAtt2.Value = "BLProject"
                ChildNode.Attributes.Append(ChildAtt2)


                SolutionNode.AppendChild(ChildNode)

            End If

            If Not DLProj Is Nothing Then
                Dim ChildNode As XmlNode = XmlDoc.CreateElement("DLProject")
                Dim ChildAtt1 As XmlAttribute = XmlDoc.CreateAttribute("Name")
                ChildAtt1.Value = DLProj.Name
                ChildNode.Attributes.Append(ChildAtt1)

                Dim ChildAtt2 As XmlAttribute = XmlDoc.CreateAttribute("Type")
                ChildAtt2.Value = "DLProject"
                ChildNode.Attributes.Append(ChildAtt2)

                SolutionNode.AppendChild(ChildNode)

            End If

            If Not WinProj Is Nothing Then
                Dim ChildNode As XmlNode = XmlDoc.CreateElement("WinProject")
                Dim ChildAtt1 As XmlAttribute = XmlDoc.CreateAttribute("Name")
                ChildAtt1.Value = WinProj.Name
                ChildNode.Attributes.Append(ChildAtt1)

                Dim ChildAtt2 As XmlAttribute = XmlDoc.CreateAttribute("Type")
                ChildAtt2.Value = "WinProject"
                ChildNode.Attributes.Append(ChildAtt2)

                SolutionNode.AppendChild(ChildNode)

            End If

            If Not WebProj Is Nothing Then
                Dim ChildNode As XmlNode = XmlDoc.CreateElement("WebProject")
                Dim ChildAtt1 As XmlAttribute = XmlDoc.CreateAttribute("Name")
                ChildAtt1.Value = WebProj.Name
                ChildNode.Attributes.Append(ChildAtt1)

                Dim ChildAtt2 As XmlAttribute = XmlDoc.CreateAttribute("Type")
                ChildAtt2.Value = "WebProject"
                ChildNode.Attributes.Append(ChildAtt2)

                SolutionNode.AppendChild(ChildNode)

            End If


            ' Saving to CommandPath overwrites the data source file in place, so the chosen
            ' projects are remembered for later commands run against the same solution.
            XmlDoc.Save(CommandPath)

        End If

    End Sub
    ''' <summary>
    ''' Shows the open dialog filtered to XSD files, then disposes it. Any exception is ignored.
    ''' </summary>
    Private Sub GenerateTable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try

            Me.dlgOpen.FileName = String.Empty
            Me.dlgOpen.Filter = "XSD(*.xsd)|*.xsd|All files (*.*)|*.*"
            Dim Result As DialogResult = Me.dlgOpen.ShowDialog(Me)
            If Result = Windows.Forms.DialogResult.OK And Me.dlgOpen.FileName <> String.Empty Then
            End If
            Me.dlgOpen.Dispose()

        Catch ex As Exception

        End Try
    End Sub



End Class

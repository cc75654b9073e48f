' Keeps the add-in's shared state and the helpers that work out its folders, write temporary files
' and fill the data-source tree. The shared state covers the host environment objects, the open
' form instances, project folder items, the solution name and path, and language defaults. Most
' folder helpers start from GetAssemblyDirectory and add a fixed subfolder name without checking
' that the folder exists. LoadTree reads the Projects and Templates folders under that directory
' and turns them into typed DataSourceNode entries. Those nodes carry file paths in Tag and a
' project name, so other code can open the selected item.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports System.Xml
Imports System.IO
Imports System.Data.SqlClient

Imports VSLangProj
Imports VSLangProj2
Imports System.CodeDom.Compiler
Imports Microsoft.Win32
Imports CSLAGenerator

Partial Module GlobalModule

#Region "Properties"
    ''' <summary>
    ''' Region marker text in both language spellings. The VB and C# constants in each pair differ
    ''' only in keyword case (#Region against #region), and the end markers differ as #End Region
    ''' against #endregion, so a VB marker will not match C# source text as written.
    ''' </summary>
    Private Const VB_PROPERTIES_REGION As String = "#Region ""Public Properties"""
    Private Const CSharp_PROPERTIES_REGION As String = "#region ""Public Properties"""
    Private Const VB_PRIVATE_REGION As String = "#Region ""Private Variables"""
    Private Const CSharp_PRIVATE_REGION As String = "#region ""Private Variables"""
    Private Const VB_IMPORT_REGION As String = "#Region ""Imports"""
    Private Const CSharp_IMPORT_REGION As String = "#region ""Imports"""
    Private Const VB_CLASS_HEADER_REGION As String = "#Region ""Class Header Comments"""
    Private Const CSharp_CLASS_HEADER_REGION As String = "#region ""Class Header Comments"""
    Private Const VB_CLASS_OVERWRITE_HEADER_REGION As String = "#Region ""Class Overwrite Settings"""
    Private Const CSharp_CLASS_OVERWRITE_HEADER_REGION As String = "#region ""Class Overwrite Settings"""
    Private Const VB_PUBLIC_REGION As String = "#Region ""Public Variables"""
    Private Const CSharp_PUBLIC_REGION As String = "#region ""Public Variables"""
    Private Const VB_NEW_REGION As String = "#Region ""New Region"""
    Private Const CSharp_NEW_REGION As String = "#region ""New Region"""
    Private Const VB_VALIDATION_REGION As String = "#Region ""Business Validation"""
    Private Const CSharp_VALIDATION_REGION As String = "#region ""Business Validation"""
    Private Const VB_END_REGION As String = "#End Region"
    Private Const CSharp_END_REGION As String = "#endregion"

    ''' <summary>
    ''' Relative path pieces with a backslash at each end, meant to be joined to a base folder.
    ''' MISC_PATH uses the same "Miscelleneous" spelling as GetMiscDirectory and the folder name
    ''' that LoadTree skips. Changing one of these without the others would make the misc files show
    ''' up as a project.
    ''' </summary>
    Public Const VBStyleSheetPath As String = "\VB.NET\CSLA\"
    Public Const VB_BL_PATH As String = "\VB.NET\BusinessLayer\"
    Public Const CSharp_BL_PATH As String = "\CSharp\BusinessLayer\"
    Public Const VB_DL_PATH As String = "\VB.NET\DataLayer\"
    Public Const CSharp_DL_PATH As String = "\CSharp\DataLayer\"
    Public Const VB_WIN_PATH As String = "\VB.NET\Win\"
    Public Const VB_WEB_PATH As String = "\VB.NET\Web\"
    Public Const CSharp_WEB_PATH As String = "\CSharp\Web\"
    Public Const CSharp_WIN_PATH As String = "\CSharp\Win\"
    Public Const MISC_PATH As String = "\Projects\Miscelleneous\"
    Public Const CSharpStyleSheetPath As String = "\CSharp\CSLA\"

    ''' <summary>
    ''' Host environment and add-in handles, shared across the module. They stay Nothing until other
    ''' code assigns them.
    ''' </summary>
    Public ApplicationObject As EnvDTE80.DTE2
    Public AddInInstance As EnvDTE.AddIn

    ''' <summary>
    ''' One shared reference for each wizard form, so that every part of the add-in reaches the same
    ''' instance.
    ''' </summary>
    Public SolutionFormInstance As SolutionForm
    Public ApplicationTypeFormInstance As ApplicationTypeForm
    Public WebApplicationFormInstance As WebApplicationForm
    Public WinApplicationFormInstance As WinApplicationForm
    Public ReferencesFormInstance As ReferencesForm
    Public DataSourceFormInstance As DataSourcesForm

    ''' <summary>
    ''' Project items for the application, business-layer, data-layer and security folders. The
    ''' string fields further down hold the matching folder names.
    ''' </summary>
    Public AppFolderItem As EnvDTE.ProjectItem
    Public BLFolderItem As EnvDTE.ProjectItem
    Public DLFolderItem As EnvDTE.ProjectItem
    Public SecurityFolderItem As EnvDTE.ProjectItem


    ''' <summary>
    ''' Project references for the win, web, business-layer and data-layer projects. Code outside
    ''' this module cannot reach them.
    ''' </summary>
    Private WinProj As EnvDTE.Project
    Private WebProj As EnvDTE.Project
    Private BLProj As EnvDTE.Project
    Private DLProj As EnvDTE.Project

    Public SolutionPath As String = String.Empty
    Public SolutionName As String = String.Empty
    ''' <summary>
    ''' FileExt sets the extension of every file SaveFile writes. With the default ".vb", a temp
    ''' name ending in .tmp comes back ending in .vb.
    ''' </summary>
    Public FileExt As String = ".vb"
    Public ProjExt As String = "VisualBasic"
    Public All As Boolean = False
    Public Sol As Boolean = False
    Public AP_CODE_Folder As String = String.Empty
    Public BLFolder As String = String.Empty
    Public DLFolder As String = String.Empty
    Public SecurityFolder As String = String.Empty
    ''' <summary>
    ''' Unlike the string fields above, ProjectName has no initializer, so it is Nothing rather than
    ''' an empty string until it is set.
    ''' </summary>
    Public ProjectName As String
#End Region

    ''' <summary>
    ''' Writes Content to a new file in the user's temp folder and returns its path. GetTempFileName
    ''' creates an empty .tmp file, which is deleted at once; the same name is then reused with
    ''' FileExt as its extension. Nothing here deletes the returned file, so it stays on disk until
    ''' the caller removes it.
    ''' </summary>
    Public Function SaveFile(ByVal Content As String) As String
        Dim tmpFile As String
        tmpFile = Path.GetTempFileName
        File.Delete(tmpFile)
        tmpFile = Path.ChangeExtension(tmpFile, FileExt)
        ' StreamWriter creates the file or overwrites an existing file with the same name. The
        ' Using block disposes the writer even if Write throws.
        Using sw As StreamWriter = New StreamWriter(tmpFile)
            sw.Write(Content)
            sw.Close()
        End Using
        Return tmpFile
    End Function
    ''' <summary>
    ''' Returns the folder that holds the running add-in assembly, taken from its Location, with no
    ''' trailing backslash. That is why the helpers below add their subfolders with a leading "\".
    ''' </summary>
    Public Function GetAssemblyDirectory() As String
        Dim a As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim d As IO.DirectoryInfo = IO.Directory.GetParent(a.Location)
        Return d.FullName
    End Function
    ''' <summary>
    ''' Returns the folder one level above the assembly folder. For an assembly in ...\Addin\bin,
    ''' this gives ...\Addin.
    ''' </summary>
    Public Function GetAddinDirectory() As String

        Dim addinParent As IO.DirectoryInfo = IO.Directory.GetParent(GetAssemblyDirectory())
        Return addinParent.FullName

    End Function
    ''' <summary>
    ''' Resources folder directly under the assembly folder.
    ''' </summary>
    Public Function GetResourceDirectory() As String
        Return GetAssemblyDirectory() & "\Resources"
    End Function
    ''' <summary>
    ''' Root folder that LoadTree scans for project folders and that IsLogin and GetMiscDirectory
    ''' build under.
    ''' </summary>
    Public Function GetProjectsDirectory() As String
        Dim addinParent As IO.DirectoryInfo = IO.Directory.GetParent(GetAssemblyDirectory())
        Return GetAssemblyDirectory() & "\Projects"
    End Function
    ''' <summary>
    ''' Inside this function the ProjectName parameter hides the module field of the same name, so
    ''' the result depends only on the argument. For example, "Sales" gives &lt;assembly
    ''' folder&gt;\Projects\Sales.
    ''' </summary>
    Public Function GetProjectDirectory(ByVal ProjectName As String) As String
        Dim addinParent As IO.DirectoryInfo = IO.Directory.GetParent(GetAssemblyDirectory())
        Return GetAssemblyDirectory() & "\Projects\" & ProjectName
    End Function
    ''' <summary>
    ''' DataEntry folder inside the named project, the same folder that LoadTree lists under "Data
    ''' Entry".
    ''' </summary>
    Public Function GetDataEntryDirectory(ByVal ProjectName As String) As String
        Dim AddInParent As IO.DirectoryInfo = IO.Directory.GetParent(GetAssemblyDirectory())
        Return GetProjectDirectory(ProjectName) & "\DataEntry"

    End Function
    ''' <summary>
    ''' Misc folder under Projects. LoadTree leaves it out of the project list and shows its files
    ''' under a separate Miscellenous node.
    ''' </summary>
    Public Function GetMiscDirectory() As String
        Dim addinParent As IO.DirectoryInfo = IO.Directory.GetParent(GetAssemblyDirectory())
        Return GetAssemblyDirectory() & "\Projects\Miscelleneous"
    End Function
    ''' <summary>
    ''' Templates root. LoadTree expects VB.NET and CSharp subfolders here.
    ''' </summary>
    Public Function GetTemplatesDirectory() As String
        Dim addinParent As IO.DirectoryInfo = IO.Directory.GetParent(GetAssemblyDirectory())
        Return GetAssemblyDirectory() & "\Templates"
    End Function
    ''' <summary>
    ''' Images folder under the assembly folder.
    ''' </summary>
    Public Function GetImagesDirectory() As String
        Dim addinParent As IO.DirectoryInfo = IO.Directory.GetParent(GetAssemblyDirectory())
        Return GetAssemblyDirectory() & "\Images"
    End Function
    ''' <summary>
    ''' Styles folder under the assembly folder.
    ''' </summary>
    Public Function GetStylesDirectory() As String
        Dim addinParent As IO.DirectoryInfo = IO.Directory.GetParent(GetAssemblyDirectory())
        Return GetAssemblyDirectory() & "\Styles"
    End Function
    ''' <summary>
    ''' Returns True when Projects\Login holds at least one .xml file. This is a single Login folder
    ''' directly under Projects, not the per-project Login folders that LoadTree lists. If the
    ''' folder is missing, GetFiles throws, the empty Catch swallows it, and the function falls
    ''' through to its default result of False.
    ''' </summary>
    Public Function IsLogin() As Boolean
        Dim AddInDirectory As String = GetAssemblyDirectory()
        Try
            Dim sPath As String = AddInDirectory + "\Projects\Login"
            Dim FilesList() As String = Directory.GetFiles(sPath, "*.xml")
            ' Directory.GetFiles returns an empty array, not Nothing, when no file matches. In
            ' practice the Length test is what decides the result.
            If Not FilesList Is Nothing And FilesList.Length <> 0 Then
                Return True
            Else
                'NO Login defined
                Return False
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Rebuilds the tree from disk under two roots. Projects always contains the project folders,
    ''' and contains the misc files when Misc is True; Templates is added only when XSLT is True.
    ''' Tag holds a full path for projects, files, SQL folders and template folders, and a fixed
    ''' label for the other folder nodes. Image indexes are 2 for folders, 9 for data-entry, lookup
    ''' and login XML, 8 for SQL, 7 for misc files and 1 for templates. Any exception stops the
    ''' build and leaves the tree as built so far.
    ''' </summary>
    Public Sub LoadTree(ByVal trw As TreeView, Optional ByVal Misc As Boolean = True, Optional ByVal XSLT As Boolean = True)
        Dim oNodeName As String
        Dim FilesList() As String
        Dim oNode As DataSourceNode = Nothing
        Dim oTemplatesNode As DataSourceNode = Nothing
        Dim oTemplateFileNode As DataSourceNode = Nothing
        Dim oTemplatesVBNode As DataSourceNode = Nothing
        Dim oDataEntryFolderNode As DataSourceNode = Nothing
        Dim oSQLFolderNode As DataSourceNode = Nothing
        Dim oLoginFolderNode As DataSourceNode = Nothing
        Dim oLookupFolder As DataSourceNode = Nothing
        Dim oMiscFolderNode As DataSourceNode = Nothing
        Dim oProjectsFolder As DataSourceNode = Nothing
        Dim oProjFolder As DataSourceNode = Nothing
        Dim xmlDoc As XmlDocument = Nothing
        Try
            ' Clearing first means each call replaces the whole tree, and no nodes from an earlier
            ' load remain.
            trw.Nodes.Clear()
            Dim AddInDirectory As String = GetAssemblyDirectory()
            Dim strTemplatesfolder As String = GetProjectsDirectory()
            ' BeginUpdate stops the tree from redrawing while nodes are added. The matching
            ' EndUpdate is in Finally, so it runs even after an error.
            trw.BeginUpdate()
            oProjectsFolder = New DataSourceNode
            oProjectsFolder.Text = "Projects"
            oProjectsFolder.Tag = "Projects"
            oProjectsFolder.ImageIndex = 2
            oProjectsFolder.SelectedImageIndex = 2
            oProjectsFolder.NodeType = DataSourceNode.NodeEnum.ProjectsFolder
            trw.Nodes.Add(oProjectsFolder)
            ' Project folders appear in the order GetDirectories returns them; nothing here sorts
            ' them.
            Dim dir As New IO.DirectoryInfo(strTemplatesfolder)
            For Each projectDir As IO.DirectoryInfo In dir.GetDirectories
                ' The misc folder is compared in lower case and skipped here because it is added
                ' later as its own node.
                If projectDir.Name.ToLower <> "miscelleneous" Then
                    oProjFolder = New DataSourceNode
                    oProjFolder.Text = projectDir.Name
                    oProjFolder.Tag = projectDir.FullName
                    oProjFolder.ImageIndex = 2
                    oProjFolder.SelectedImageIndex = 2
                    oProjFolder.NodeType = DataSourceNode.NodeEnum.ProjectFolder
                    oProjectsFolder.Nodes.Add(oProjFolder)
                    Dim projdir As New IO.DirectoryInfo(projectDir.FullName)
                    ' Each subfolder of a project is compared in lower case with dataentry,
                    ' lookup, login and sql. Any other subfolder is ignored, and only the top
                    ' level of each matched folder is read.
                    For Each entrySectionsDir As IO.DirectoryInfo In projdir.GetDirectories
                        If entrySectionsDir.Name.ToLower = "dataentry" Then
                            oDataEntryFolderNode = New DataSourceNode
                            oDataEntryFolderNode.Text = "Data Entry"
                            oDataEntryFolderNode.Tag = "DataEntry"
                            oDataEntryFolderNode.ImageIndex = 2
                            oDataEntryFolderNode.SelectedImageIndex = 2
                            oDataEntryFolderNode.NodeType = DataSourceNode.NodeEnum.DataEntryFolder
                            oProjFolder.Nodes.Add(oDataEntryFolderNode)
                            ' The *.xml pattern follows .NET's three-letter extension matching, so
                            ' a file with a longer extension that starts with .xml also matches.
                            FilesList = Directory.GetFiles(entrySectionsDir.FullName, "*.xml")
                            If Not FilesList Is Nothing And FilesList.Length <> 0 Then
                                For Each f As String In FilesList
                                    oNodeName = Path.GetFileNameWithoutExtension(f)
                                    oNode = New DataSourceNode
                                    oNode.Text = oNodeName
                                    oNode.Tag = f
                                    ' The project folder name is stored on every data-entry,
                                    ' lookup, login and SQL file node, so the node can be linked
                                    ' back to its project without walking up to its parents.
                                    oNode.ProjectName = projectDir.Name
                                    xmlDoc = New XmlDocument
                                    ' With XmlResolver set to Nothing, Load does not fetch DTDs or
                                    ' external entities that the file refers to.
                                    xmlDoc.XmlResolver = Nothing
                                    ' The document is loaded only to make sure it parses; it is
                                    ' not stored on the node. A file that fails to parse throws
                                    ' here, before its node is added, and ends the whole scan.
                                    xmlDoc.Load(f)
                                    oNode.NodeType = DataSourceNode.NodeEnum.DataEntry
                                    oNode.SelectedImageIndex = 9
                                    oNode.ImageIndex = 9
                                    oDataEntryFolderNode.Nodes.Add(oNode)
                                Next
                            End If
                        End If
                        If entrySectionsDir.Name.ToLower = "lookup" Then
                            oLookupFolder = New DataSourceNode
                            oLookupFolder.Text = "Lookup"
                            ' The Tag is the fixed label "Lookup", not a path, the same pattern as
                            ' the DataEntry and Login folder nodes.
                            oLookupFolder.Tag = "Lookup"
                            oLookupFolder.ImageIndex = 2
                            oLookupFolder.SelectedImageIndex = 2
                            oLookupFolder.NodeType = DataSourceNode.NodeEnum.LookupFolder
                            oProjFolder.Nodes.Add(oLookupFolder)
                            FilesList = Directory.GetFiles(entrySectionsDir.FullName, "*.xml")
                            If Not FilesList Is Nothing And FilesList.Length <> 0 Then
                                For Each f As String In FilesList
                                    oNode = New DataSourceNode
                                    oNodeName = Path.GetFileNameWithoutExtension(f)
                                    oNode.Text = oNodeName
                                    oNode.Tag = f
                                    oNode.ProjectName = projectDir.Name
                                    xmlDoc = New XmlDocument
                                    xmlDoc.XmlResolver = Nothing
                                    xmlDoc.Load(f)
                                    oNode.NodeType = DataSourceNode.NodeEnum.Lookup
                                    oNode.SelectedImageIndex = 9
                                    oNode.ImageIndex = 9
                                    oLookupFolder.Nodes.Add(oNode)
                                Next
                            End If
                        End If
                        If entrySectionsDir.Name.ToLower = "login" Then
                            oLoginFolderNode = New DataSourceNode
                            oLoginFolderNode.Text = "Login"
                            oLoginFolderNode.Tag = "Login"
                            oLoginFolderNode.ImageIndex = 2
                            oLoginFolderNode.SelectedImageIndex = 2
                            oLoginFolderNode.NodeType = DataSourceNode.NodeEnum.LoginFolder
                            oProjFolder.Nodes.Add(oLoginFolderNode)
                            FilesList = Directory.GetFiles(entrySectionsDir.FullName, "*.xml")
                            If Not FilesList Is Nothing And FilesList.Length <> 0 Then
                                For Each f As String In FilesList
                                    oNode = New DataSourceNode
                                    oNodeName = Path.GetFileNameWithoutExtension(f)
                                    oNode.Text = oNodeName
                                    oNode.Tag = f
                                    oNode.ProjectName = projectDir.Name
                                    xmlDoc = New XmlDocument
                                    xmlDoc.XmlResolver = Nothing
                                    xmlDoc.Load(f)
                                    oNode.NodeType = DataSourceNode.NodeEnum.Login
                                    oNode.SelectedImageIndex = 9
                                    oNode.ImageIndex = 9
                                    oLoginFolderNode.Nodes.Add(oNode)
                                Next
                            End If
                        End If
                        If entrySectionsDir.Name.ToLower = "sql" Then
                            oSQLFolderNode = New DataSourceNode
                            oSQLFolderNode.Text = "SQL"
                            ' The SQL folder node keeps the folder's full path in Tag, unlike the
                            ' DataEntry, Lookup and Login folder nodes, which keep a label.
                            oSQLFolderNode.Tag = entrySectionsDir.FullName
                            oSQLFolderNode.ImageIndex = 2
                            oSQLFolderNode.SelectedImageIndex = 2
                            oSQLFolderNode.NodeType = DataSourceNode.NodeEnum.SQLFolder
                            oProjFolder.Nodes.Add(oSQLFolderNode)
                            ' .sql files are not parsed. The new XmlDocument below is created but
                            ' never loaded, so a SQL file cannot stop the scan.
                            FilesList = Directory.GetFiles(entrySectionsDir.FullName, "*.sql")
                            If Not FilesList Is Nothing And FilesList.Length <> 0 Then
                                For Each f As String In FilesList
                                    oNode = New DataSourceNode
                                    oNodeName = Path.GetFileNameWithoutExtension(f)
                                    oNode.Text = oNodeName
                                    oNode.Tag = f
                                    oNode.ProjectName = projectDir.Name
                                    xmlDoc = New XmlDocument
                                    oNode.NodeType = DataSourceNode.NodeEnum.SQL
                                    oNode.SelectedImageIndex = 8
                                    oNode.ImageIndex = 8
                                    oSQLFolderNode.Nodes.Add(oNode)
                                Next
                            End If

                        End If
                    Next
                End If
            Next

            ' Misc files come from GetMiscDirectory and get no ProjectName. Their NodeType is
            ' chosen from the lower-cased file name, and only the names listed in the Select Case
            ' get a type. Any other file keeps DataSourceNode's default NodeType.
            If Misc Then
                oMiscFolderNode = New DataSourceNode
                oMiscFolderNode.Text = "Miscellenous"
                oMiscFolderNode.Tag = "Misc"
                oMiscFolderNode.ImageIndex = 2
                oMiscFolderNode.SelectedImageIndex = 2
                oMiscFolderNode.NodeType = DataSourceNode.NodeEnum.MiscFolder
                oProjectsFolder.Nodes.Add(oMiscFolderNode)
                FilesList = Directory.GetFiles(GetMiscDirectory(), "*.xml")
                If Not FilesList Is Nothing And FilesList.Length <> 0 Then
                    For Each f As String In FilesList
                        oNode = New DataSourceNode
                        oNodeName = Path.GetFileNameWithoutExtension(f)
                        oNode.Text = oNodeName
                        oNode.Tag = f
                        xmlDoc = New XmlDocument
                        oNode.SelectedImageIndex = 7
                        oNode.ImageIndex = 7
                        ' Here the node is added before the XML is loaded. A misc file that fails
                        ' to parse therefore stays in the tree without a NodeType, and the rest of
                        ' the build is skipped.
                        oMiscFolderNode.Nodes.Add(oNode)
                        xmlDoc.XmlResolver = Nothing
                        xmlDoc.Load(f)
                        Select Case oNodeName.ToLower
                            Case "references"
                                oNode.NodeType = DataSourceNode.NodeEnum.References
                            Case "roles"
                                oNode.NodeType = DataSourceNode.NodeEnum.Roles
                            Case "winmainform"
                                oNode.NodeType = DataSourceNode.NodeEnum.WinMainForm
                            Case "webmasterpage"
                                oNode.NodeType = DataSourceNode.NodeEnum.WebMasterPage
                            Case "winconfig"
                                oNode.NodeType = DataSourceNode.NodeEnum.WinConfig
                            Case "webconfig"
                                oNode.NodeType = DataSourceNode.NodeEnum.WebConfig
                            Case "winloginform"
                                oNode.NodeType = DataSourceNode.NodeEnum.WinLoginForm
                            Case "webloginform"
                                oNode.NodeType = DataSourceNode.NodeEnum.WebLoginForm
                            Case "webprintform"
                                ' The file name "webprintform" maps to the WebPrintPage node type,
                                ' so the name and the enum member do not match.
                                oNode.NodeType = DataSourceNode.NodeEnum.WebPrintPage
                            Case "webglobal"
                                oNode.NodeType = DataSourceNode.NodeEnum.WebGlobal
                            Case "websitemap"
                                oNode.NodeType = DataSourceNode.NodeEnum.WebSiteMap
                        End Select
                    Next
                End If
            End If
            ' Only the Projects root is expanded; each project folder stays collapsed.
            oProjectsFolder.Expand()

            ' Template nodes go two levels deep: a language folder, each of its subfolders, and
            ' every file in each subfolder whatever its extension. Deeper folders are not shown. A
            ' missing VB.NET or CSharp folder makes GetDirectories throw, and no further template
            ' nodes are added.
            If XSLT Then
                oTemplatesNode = New DataSourceNode
                oTemplatesNode.Text = "Templates"
                oTemplatesNode.Tag = "Templates"
                oTemplatesNode.ImageIndex = 2
                oTemplatesNode.NodeType = DataSourceNode.NodeEnum.Folder
                oTemplatesNode.SelectedImageIndex = 2
                trw.Nodes.Add(oTemplatesNode)
                oTemplatesVBNode = New DataSourceNode
                oTemplatesVBNode.Text = "VB.NET"
                oTemplatesVBNode.Tag = "VB.NET"
                oTemplatesVBNode.ImageIndex = 2
                oTemplatesVBNode.SelectedImageIndex = 2
                oTemplatesVBNode.NodeType = DataSourceNode.NodeEnum.Folder
                oTemplatesNode.Nodes.Add(oTemplatesVBNode)
                ' oDataEntryFolderNode is reused here to hold each template subfolder node. Its
                ' data-entry node from the project scan was already added to its project, so
                ' reusing the variable does not affect that node.
                For Each strFolder As String In Directory.GetDirectories(GetTemplatesDirectory() & "\VB.NET")
                    oDataEntryFolderNode = New DataSourceNode
                    oDataEntryFolderNode.Text = Path.GetFileName(strFolder)
                    oDataEntryFolderNode.Tag = strFolder
                    oDataEntryFolderNode.ImageIndex = 2
                    oDataEntryFolderNode.SelectedImageIndex = 2
                    oDataEntryFolderNode.NodeType = DataSourceNode.NodeEnum.Folder
                    oTemplatesVBNode.Nodes.Add(oDataEntryFolderNode)
                    FilesList = Directory.GetFiles(strFolder)
                    If Not FilesList Is Nothing And FilesList.Length <> 0 Then
                        For Each f As String In FilesList
                            oTemplateFileNode = New DataSourceNode
                            oTemplateFileNode.Text = Path.GetFileNameWithoutExtension(f)
                            oTemplateFileNode.Tag = f
                            oTemplateFileNode.ImageIndex = 1
                            oTemplateFileNode.SelectedImageIndex = 1
                            oTemplateFileNode.NodeType = DataSourceNode.NodeEnum.Template
                            oDataEntryFolderNode.Nodes.Add(oTemplateFileNode)
                        Next
                    End If
                Next
                ' The same variable now holds the CSharp language node. The VB.NET node is already
                ' attached to Templates, so it stays in the tree.
                oTemplatesVBNode = New DataSourceNode
                oTemplatesVBNode.Text = "CSharp"
                oTemplatesVBNode.Tag = "CSharp"
                oTemplatesVBNode.ImageIndex = 2
                oTemplatesVBNode.SelectedImageIndex = 2
                oTemplatesVBNode.NodeType = DataSourceNode.NodeEnum.Folder
                oTemplatesNode.Nodes.Add(oTemplatesVBNode)
                For Each strFolder As String In Directory.GetDirectories(GetTemplatesDirectory() & "\CSharp")
                    oDataEntryFolderNode = New DataSourceNode
                    oDataEntryFolderNode.Text = Path.GetFileName(strFolder)
                    oDataEntryFolderNode.Tag = strFolder
                    oDataEntryFolderNode.ImageIndex = 2
                    oDataEntryFolderNode.SelectedImageIndex = 2
                    oDataEntryFolderNode.NodeType = DataSourceNode.NodeEnum.Folder
                    oTemplatesVBNode.Nodes.Add(oDataEntryFolderNode)
                    FilesList = Directory.GetFiles(strFolder)
                    If Not FilesList Is Nothing And FilesList.Length <> 0 Then
                        For Each f As String In FilesList
                            oTemplateFileNode = New DataSourceNode
                            oTemplateFileNode.Text = Path.GetFileNameWithoutExtension(f)
                            oTemplateFileNode.Tag = f
                            oTemplateFileNode.ImageIndex = 1
                            oTemplateFileNode.SelectedImageIndex = 1
                            oTemplateFileNode.NodeType = DataSourceNode.NodeEnum.Template
                            oDataEntryFolderNode.Nodes.Add(oTemplateFileNode)
                        Next
                    End If
                Next
                ' The Templates root is expanded so that both language folders are visible.
                oTemplatesNode.Expand()
            End If

        Catch ex As Exception
        Finally
            ' EndUpdate runs whether or not the steps above succeed.
            trw.EndUpdate()
            ' Only the last XmlDocument is still referenced at this point; setting it to Nothing
            ' releases that reference.
            xmlDoc = Nothing
        End Try
    End Sub
End Module

' Builds the add-in's views of project data sources from folders on disk and prepares command XML
' files for code generation. Both LoadDataSources overloads and LoadProjects read the subfolders
' of GetProjectsDirectory, skipping one named miscelleneous, and turn them into TreeView nodes or
' ComboBox entries. SearchDatasource looks for a package or command file by name under the
' assembly directory. CheckDLProjectNode makes sure a command file records the open solution and
' its data layer project, falling back to CreateSolutionNode, which asks the user through
' ProjectDialog and stores the choices both in the file and in the module-level BLProj, DLProj,
' WinProj and WebProj. ExecuteBatchQuery runs a GO-separated SQL script in one transaction, then
' repoints table-based commands in the file to stored procedure names.
Imports System.IO
Imports System.Data
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports EnvDTE
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports System.Reflection.Assembly
Imports System.Text

Partial Module GlobalModule


    ''' <summary>
    ''' Fills the tree with the one project folder whose name matches ProjectName regardless of
    ''' case. That node gets a child folder node for each dataentry, lookup or login subfolder, and
    ''' each of those gets one leaf per .xml file inside it. Any exception, including one from a
    ''' malformed XML file, is swallowed and ends the build, leaving whatever nodes were added
    ''' before it. If no folder matches, the tree is left empty.
    ''' </summary>
    Public Sub LoadDataSources( _
    ByVal trw As System.Windows.Forms.TreeView, _
    ByVal ProjectName As String)

        Dim NewNode As DataSourceNode
        Dim NewParentNode As DataSourceNode = Nothing
        Dim FirstFileLoad As Boolean
        Dim XmlDoc As XmlDocument
        Dim AssemblyDir As String
        Dim fileString As String
        Dim NodeName As String
        Dim fileArray() As String = Nothing

        Try
            ' Clearing first means repeated calls replace the tree instead of appending a second
            ' copy of it.
            trw.Nodes.Clear()

            AssemblyDir = GetAssemblyDirectory()

            Dim ProjectDirectory As String = GetProjectsDirectory()

            ' BeginUpdate holds off repainting while many nodes are added, and EndUpdate near the
            ' end lets the tree draw once.
            trw.BeginUpdate()

            Dim objProjectDir As New DirectoryInfo(ProjectDirectory)

            Dim projectDirs As DirectoryInfo() = objProjectDir.GetDirectories()
            'Loop through all projects
            Dim projectDir As DirectoryInfo
            ' Only direct subfolders of the projects directory are visited, and files lying at
            ' that level are ignored. The test below lower-cases both sides, so a folder Sales
            ' matches ProjectName sales. A folder named miscelleneous is skipped even when it is
            ' the one asked for.
            For Each projectDir In projectDirs

                'Put a project folder first because not going to show Miscelleneous
                If projectDir.Name.ToLower = ProjectName.ToLower AndAlso projectDir.Name.ToLower <> "miscelleneous" Then
                    '***************project folder***************
                    NewNode = New DataSourceNode
                    ' The project node keeps the folder's full path in Tag, the category folders
                    ' below keep a fixed word in Tag, and the file leaves keep the file's full
                    ' path. Code reading Tag must therefore check NodeType first.
                    NewNode.Text = projectDir.Name
                    NewNode.Tag = projectDir.FullName
                    NewNode.ImageIndex = 2
                    NewNode.SelectedImageIndex = 2
                    NewNode.NodeType = DataSourceNode.NodeEnum.ProjectFolder
                    trw.Nodes.Add(NewNode)

                    ' Each subfolder of the project is tested against three names independently.
                    ' Subfolders with any other name get no node.
                    Dim subprojectDir As New DirectoryInfo(projectDir.FullName)

                    Dim subDirs As DirectoryInfo() = subprojectDir.GetDirectories()
                    'loop though subfolders in project folder and create nodes
                    Dim dir As DirectoryInfo
                    ' Subfolder names are compared in lower case, so DataEntry, dataentry and
                    ' DATAENTRY all qualify. The category folders appear in the order
                    ' GetDirectories returns them, not in a fixed order.
                    For Each dir In subDirs

                        If dir.Name.ToLower = "dataentry" Then

                            '*************************************
                            '*************data entry**************
                            '*************************************
                            'First create the data entry folder
                            Dim DataEntryFolder As New DataSourceNode
                            ' The folder node is added before any files are read, so a dataentry
                            ' folder without .xml files still shows as an empty Data Entry node.
                            DataEntryFolder.Text = "Data Entry"
                            DataEntryFolder.Tag = "DataEntry"
                            DataEntryFolder.ImageIndex = 2
                            DataEntryFolder.SelectedImageIndex = 2
                            DataEntryFolder.NodeType = DataSourceNode.NodeEnum.DataEntryFolder
                            NewNode.Nodes.Add(DataEntryFolder)

                            ' Only .xml files lying directly inside the folder are listed; nested
                            ' folders under dataentry are not searched.
                            fileArray = Directory.GetFiles(dir.FullName, "*.xml")

                            If Not fileArray Is Nothing And Not fileArray.Length() = 0 Then
                                For Each fileString In fileArray
                                    'Store the node name
                                    NodeName = Path.GetFileNameWithoutExtension(fileString)
                                    'Create the data entry node
                                    NewParentNode = New DataSourceNode
                                    ' The leaf shows the file name without its extension, so
                                    ' Orders.xml appears as Orders. Tag keeps the full path so the
                                    ' file can be found again from the node.
                                    NewParentNode.Text = NodeName
                                    'Send the entire path to tag
                                    NewParentNode.Tag = fileString

                                    ' ProjectName lets a leaf be traced back to its project
                                    ' without walking up to the project node.
                                    NewParentNode.ProjectName = projectDir.Name

                                    'Load the xml document
                                    XmlDoc = New XmlDocument
                                    ' The loaded document is not stored on the node, so loading
                                    ' only acts as a check that the file parses. A file that is
                                    ' not well-formed XML throws, the Catch below swallows it, and
                                    ' no further files or projects are added.
                                    XmlDoc.Load(fileString)
                                    ' NodeType, not the icon or Text, tells the three leaf kinds
                                    ' apart, because all three use image index 4.
                                    NewParentNode.NodeType = DataSourceNode.NodeEnum.DataEntry
                                    'Give it the g icon
                                    NewParentNode.SelectedImageIndex = 4
                                    NewParentNode.ImageIndex = 4
                                    'Add this node to the data entry folder node
                                    DataEntryFolder.Nodes.Add(NewParentNode)
                                Next
                            End If

                        End If
                        ' Lookup subfolders are handled like dataentry, differing only in the
                        ' folder caption, the fixed Tag word and the NodeType values.
                        If dir.Name.ToLower = "lookup" Then

                            '*************************************
                            '***************lookup****************
                            '*************************************
                            'First create the lookup folder
                            Dim LookupFolder As New DataSourceNode
                            ' Tag holds the fixed word Lookup here rather than a path, unlike the
                            ' file leaves under it.
                            LookupFolder.Text = "Lookup"
                            LookupFolder.Tag = "Lookup"
                            LookupFolder.ImageIndex = 2
                            LookupFolder.SelectedImageIndex = 2
                            LookupFolder.NodeType = DataSourceNode.NodeEnum.LookupFolder
                            NewNode.Nodes.Add(LookupFolder)

                            ' fileArray is refilled for each category, so no file list carries
                            ' over from an earlier subfolder.
                            fileArray = Directory.GetFiles(dir.FullName, "*.xml")

                            If Not fileArray Is Nothing And Not fileArray.Length() = 0 Then
                                For Each fileString In fileArray
                                    'Create the lookup node
                                    NewParentNode = New DataSourceNode

                                    'Store the node name
                                    NodeName = Path.GetFileNameWithoutExtension(fileString)
                                    NewParentNode.Text = NodeName
                                    'Send the entire path to tag
                                    NewParentNode.Tag = fileString

                                    NewParentNode.ProjectName = projectDir.Name

                                    'Load the xml document
                                    XmlDoc = New XmlDocument
                                    ' As with data entry files, a parse failure here ends the
                                    ' whole load through the Catch.
                                    XmlDoc.Load(fileString)
                                    NewParentNode.NodeType = DataSourceNode.NodeEnum.Lookup
                                    'Give it the g icon
                                    NewParentNode.SelectedImageIndex = 4
                                    NewParentNode.ImageIndex = 4
                                    'Add this node to the lookup folder node
                                    LookupFolder.Nodes.Add(NewParentNode)
                                Next
                            End If

                        End If

                        ' Login files become leaves of type Login under a LoginFolder node; apart
                        ' from that this branch repeats the two above.
                        If dir.Name.ToLower = "login" Then

                            '*************************************
                            '****************login****************
                            '*************************************
                            'First create the login folder
                            Dim LoginFolder As New DataSourceNode
                            LoginFolder.Text = "Login"
                            LoginFolder.Tag = "Login"
                            LoginFolder.ImageIndex = 2
                            LoginFolder.SelectedImageIndex = 2
                            LoginFolder.NodeType = DataSourceNode.NodeEnum.LoginFolder
                            NewNode.Nodes.Add(LoginFolder)

                            fileArray = Directory.GetFiles(dir.FullName, "*.xml")

                            If Not fileArray Is Nothing And Not fileArray.Length() = 0 Then
                                For Each fileString In fileArray
                                    'Create the login node
                                    NewParentNode = New DataSourceNode

                                    'Store the node name
                                    NodeName = Path.GetFileNameWithoutExtension(fileString)
                                    NewParentNode.Text = NodeName
                                    'Send the entire path to tag
                                    NewParentNode.Tag = fileString

                                    NewParentNode.ProjectName = projectDir.Name

                                    'Load the xml document
                                    XmlDoc = New XmlDocument
                                    ' A malformed login file stops the build in the same way, so
                                    ' any category folders not yet visited get no nodes.
                                    XmlDoc.Load(fileString)
                                    NewParentNode.NodeType = DataSourceNode.NodeEnum.Login
                                    'Give it the g icon
                                    NewParentNode.SelectedImageIndex = 4
                                    NewParentNode.ImageIndex = 4
                                    'Add this node to the login folder node
                                    LoginFolder.Nodes.Add(NewParentNode)
                                Next
                            End If

                        End If
                    Next
                End If
            Next

            ' ExpandAll opens every level so all data source files are visible without clicking.
            ' It runs before EndUpdate, so the expansion is drawn in the same single repaint.
            trw.ExpandAll()
            trw.EndUpdate()
        Catch ex As Exception
        Finally
            ' Dropping the reference in Finally runs on success and failure alike. It does not
            ' affect the tree, since no node holds the document.
            XmlDoc = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Builds the same tree as the overload above, but every project folder except miscelleneous
    ''' gets a root node. With three project folders the tree therefore has three top-level nodes,
    ''' in the order GetDirectories returns them.
    ''' </summary>
    Public Sub LoadDataSources( _
    ByVal trw As System.Windows.Forms.TreeView)

        Dim NewNode As DataSourceNode
        Dim NewParentNode As DataSourceNode = Nothing
        Dim FirstFileLoad As Boolean
        Dim XmlDoc As XmlDocument
        Dim AssemblyDir As String
        Dim fileString As String
        Dim NodeName As String
        Dim fileArray() As String = Nothing

        Try
            trw.Nodes.Clear()

            AssemblyDir = GetAssemblyDirectory()

            Dim ProjectDirectory As String = GetProjectsDirectory()

            trw.BeginUpdate()

            Dim objProjectDir As New DirectoryInfo(ProjectDirectory)

            Dim projectDirs As DirectoryInfo() = objProjectDir.GetDirectories()
            'Loop through all projects
            Dim projectDir As DirectoryInfo
            ' This overload has no name filter; the lower-cased comparison only removes the
            ' miscelleneous folder.
            For Each projectDir In projectDirs

                'Not going to show Miscelleneous
                If projectDir.Name.ToLower <> "miscelleneous" Then
                    '***************project folder***************
                    NewNode = New DataSourceNode
                    NewNode.Text = projectDir.Name
                    NewNode.Tag = projectDir.FullName
                    NewNode.ImageIndex = 2
                    NewNode.SelectedImageIndex = 2
                    NewNode.NodeType = DataSourceNode.NodeEnum.ProjectFolder
                    trw.Nodes.Add(NewNode)

                    Dim subprojectDir As New DirectoryInfo(projectDir.FullName)

                    Dim subDirs As DirectoryInfo() = subprojectDir.GetDirectories()
                    'loop though subfolders in project folder and create nodes
                    Dim dir As DirectoryInfo
                    ' Each project's subfolders are matched against dataentry, lookup and login
                    ' exactly as in the single-project overload.
                    For Each dir In subDirs

                        If dir.Name.ToLower = "dataentry" Then

                            '*************************************
                            '*************data entry**************
                            '*************************************
                            'First create the data entry folder
                            Dim DataEntryFolder As New DataSourceNode
                            DataEntryFolder.Text = "Data Entry"
                            DataEntryFolder.Tag = "DataEntry"
                            DataEntryFolder.ImageIndex = 2
                            DataEntryFolder.SelectedImageIndex = 2
                            DataEntryFolder.NodeType = DataSourceNode.NodeEnum.DataEntryFolder
                            NewNode.Nodes.Add(DataEntryFolder)

                            fileArray = Directory.GetFiles(dir.FullName, "*.xml")

                            ' For every .xml file found, a leaf is built and added to the folder
                            ' node in the order GetFiles returns the files.
                            If Not fileArray Is Nothing And Not fileArray.Length() = 0 Then
                                For Each fileString In fileArray
                                    'Create the data entry node
                                    NewParentNode = New DataSourceNode

                                    'Store the node name
                                    NodeName = Path.GetFileNameWithoutExtension(fileString)
                                    NewParentNode.Text = NodeName
                                    'Send the entire path to tag
                                    NewParentNode.Tag = fileString

                                    NewParentNode.ProjectName = projectDir.Name

                                    'Load the xml document
                                    XmlDoc = New XmlDocument
                                    ' A malformed file here stops the whole build, so later
                                    ' projects get no nodes at all.
                                    XmlDoc.Load(fileString)
                                    NewParentNode.NodeType = DataSourceNode.NodeEnum.DataEntry
                                    'Give it the g icon
                                    NewParentNode.SelectedImageIndex = 4
                                    NewParentNode.ImageIndex = 4
                                    'Add this node to the data entry folder node
                                    DataEntryFolder.Nodes.Add(NewParentNode)
                                Next
                            End If

                        End If
                        If dir.Name.ToLower = "lookup" Then

                            '*************************************
                            '***************lookup****************
                            '*************************************
                            'First create the lookup folder
                            Dim LookupFolder As New DataSourceNode
                            LookupFolder.Text = "Lookup"
                            LookupFolder.Tag = "Lookup"
                            LookupFolder.ImageIndex = 2
                            LookupFolder.SelectedImageIndex = 2
                            LookupFolder.NodeType = DataSourceNode.NodeEnum.LookupFolder
                            NewNode.Nodes.Add(LookupFolder)

                            fileArray = Directory.GetFiles(dir.FullName, "*.xml")

                            If Not fileArray Is Nothing And Not fileArray.Length() = 0 Then
                                For Each fileString In fileArray
                                    'Create the lookup node
                                    NewParentNode = New DataSourceNode

                                    'Store the node name
                                    NodeName = Path.GetFileNameWithoutExtension(fileString)
                                    NewParentNode.Text = NodeName
                                    'Send the entire path to tag
                                    NewParentNode.Tag = fileString

                                    NewParentNode.ProjectName = projectDir.Name

                                    'Load the xml document
                                    XmlDoc = New XmlDocument
                                    XmlDoc.Load(fileString)
                                    NewParentNode.NodeType = DataSourceNode.NodeEnum.Lookup
                                    'Give it the g icon
                                    NewParentNode.SelectedImageIndex = 4
                                    NewParentNode.ImageIndex = 4
                                    'Add this node to the lookup folder node
                                    LookupFolder.Nodes.Add(NewParentNode)
                                Next
                            End If

                        End If

                        If dir.Name.ToLower = "login" Then

                            '*************************************
                            '****************login****************
                            '*************************************
                            'First create the login folder
                            Dim LoginFolder As New DataSourceNode
                            LoginFolder.Text = "Login"
                            LoginFolder.Tag = "Login"
                            LoginFolder.ImageIndex = 2
                            LoginFolder.SelectedImageIndex = 2
                            LoginFolder.NodeType = DataSourceNode.NodeEnum.LoginFolder
                            NewNode.Nodes.Add(LoginFolder)

                            fileArray = Directory.GetFiles(dir.FullName, "*.xml")

                            If Not fileArray Is Nothing And Not fileArray.Length() = 0 Then
                                For Each fileString In fileArray
                                    'Create the login node
                                    NewParentNode = New DataSourceNode

                                    'Store the node name
                                    NodeName = Path.GetFileNameWithoutExtension(fileString)
                                    NewParentNode.Text = NodeName
                                    'Send the entire path to tag
                                    NewParentNode.Tag = fileString

                                    NewParentNode.ProjectName = projectDir.Name

                                    'Load the xml document
                                    XmlDoc = New XmlDocument
                                    XmlDoc.Load(fileString)
                                    NewParentNode.NodeType = DataSourceNode.NodeEnum.Login
                                    'Give it the g icon
                                    NewParentNode.SelectedImageIndex = 4
                                    NewParentNode.ImageIndex = 4
                                    'Add this node to the login folder node
                                    LoginFolder.Nodes.Add(NewParentNode)
                                Next
                            End If

                        End If
                    Next
                End If
            Next

            ' All project roots and their folders are expanded before the single repaint.
            trw.ExpandAll()
            trw.EndUpdate()
        Catch ex As Exception
        Finally
            XmlDoc = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Lists as plain strings the same project folder names that the tree overload without a name
    ''' shows. These are the names the ProjectName filter of LoadDataSources compares against.
    ''' </summary>
    Public Sub LoadProjects(ByVal cbo As System.Windows.Forms.ComboBox)

        Dim fileArray() As String = Nothing

        Dim XmlDoc As XmlDocument

        Try

            ' Items are cleared first. If reading the directory fails, the swallowed exception
            ' leaves the box empty or partly filled.
            cbo.Items.Clear()

            Dim ProjectDirectory As String = GetProjectsDirectory()

            Dim objProjectDir As New DirectoryInfo(ProjectDirectory)

            Dim projectDirs As DirectoryInfo() = objProjectDir.GetDirectories()
            'Loop through all projects
            Dim projectDir As DirectoryInfo
            For Each projectDir In projectDirs

                'Not going to show Miscelleneous
                If projectDir.Name.ToLower <> "miscelleneous" Then
                    ' Only the folder name is added, not its path.
                    cbo.Items.Add(projectDir.Name)
                End If

            Next

        Catch ex As Exception
        Finally
            XmlDoc = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Reports whether a file named exactly Name exists for the given content type: a .pkcp file
    ''' under Packages for Stylesheet, or an .xml file under Projects for Command. Every other
    ''' content type returns False. Both directories are built from the assembly directory, and a
    ''' missing directory throws to the caller because nothing here catches it.
    ''' </summary>
    Public Function SearchDatasource(ByVal Name As String, ByVal ContentType As Enumeration.ContentTypeEnum) As Boolean

        Dim AssemblyDir As String
        Dim DirString As String
        Dim FileArray() As String = Nothing

        AssemblyDir = GetAssemblyDirectory()

        'Find package
        If ContentType = Enumeration.ContentTypeEnum.Stylesheet Then
            DirString = AssemblyDir & "\Packages"
            FileArray = Directory.GetFiles(DirString, "*.pkcp")
            If Not FileArray Is Nothing And Not FileArray.Length() = 0 Then
                For Each FileString As String In FileArray
                    ' String.Equals compares ordinally, so case matters: Name Invoice finds
                    ' Invoice.pkcp but not invoice.pkcp.
                    If Name.Equals(Path.GetFileNameWithoutExtension(FileString)) Then
                        Return True
                    End If
                Next
            End If
            Return False
        End If

        'Find Command
        If ContentType = Enumeration.ContentTypeEnum.Command Then
            DirString = AssemblyDir & "\Projects"
            ' Only files lying directly in Projects are searched; project subfolders such as those
            ' LoadDataSources reads are not looked into.
            FileArray = Directory.GetFiles(DirString, "*.xml")
            If Not FileArray Is Nothing And Not FileArray.Length() = 0 Then
                For Each FileString As String In FileArray
                    If Name.Equals(Path.GetFileNameWithoutExtension(FileString)) Then
                        Return True
                    End If
                Next
            End If
            Return False
        End If

        Return False

    End Function


    ''' <summary>
    ''' Builds a text block wrapped in an XML comment, so a parser reading the file treats the whole
    ''' header as a comment and it does not enter the document tree. For CommandName Orders and
    ''' Schema False it yields Info, CommandName and DocumentType lines carrying Orders and XMLFile.
    ''' Schema True writes XMLSchema instead.
    ''' </summary>
    Public Function GetXmlInfo( _
    ByVal CommandName As String, _
    ByVal Schema As Boolean) As String

        Dim XmlInfo As New StringBuilder

        ' This opening marker must stay paired with the closing marker appended last, or the
        ' header would no longer be a single comment.
        XmlInfo.Append("<!--FenteDor Information Do Not Change")
        XmlInfo.Append(Environment.NewLine)
        XmlInfo.Append("<Info>")
        ' Tabs indent the two inner elements. Line breaks come from Environment.NewLine, so they
        ' follow the platform's convention.
        XmlInfo.Append(Environment.NewLine & vbTab)
        XmlInfo.Append("<CommandName>")
        XmlInfo.Append(CommandName)
        XmlInfo.Append("</CommandName>")
        XmlInfo.Append(Environment.NewLine & vbTab)
        XmlInfo.Append("<DocumentType>")
        If Schema = False Then
            XmlInfo.Append("XMLFile")
        Else
            XmlInfo.Append("XMLSchema")
        End If
        XmlInfo.Append("</DocumentType>")
        XmlInfo.Append(Environment.NewLine)
        XmlInfo.Append("<Info>")
        XmlInfo.Append(Environment.NewLine)
        XmlInfo.Append("-->")

        Return XmlInfo.ToString

    End Function

    ''' <summary>
    ''' Returns the loaded command file after making sure its root has a Solution child that meets
    ''' three conditions. Its Name must equal the open solution's full path, ignoring case, and it
    ''' must name a data layer project present in that solution. When any of these is missing or
    ''' differs, CreateSolutionNode asks the user and rewrites the file, and the returned document
    ''' carries those changes. Load throws for a missing or malformed file, and nothing here catches
    ''' it.
    ''' </summary>
    Private Function CheckDLProjectNode(ByVal CommandPath As String) As XmlDocument

        Dim sln As EnvDTE80.Solution2 = ApplicationObject.Solution
        Dim XmlDoc As New XmlDocument

        XmlDoc.Load(CommandPath)

        ' A bare element name in SelectSingleNode looks only at direct children of the root, so a
        ' Solution element deeper in the file is not found. OrElse stops before Attributes is read
        ' when the element is absent.
        If XmlDoc.DocumentElement.SelectSingleNode("Solution") Is Nothing OrElse _
        XmlDoc.DocumentElement.SelectSingleNode("Solution").Attributes("Name") Is Nothing Then

            'create solution node
            CreateSolutionNode(XmlDoc, CommandPath)

        Else

            Dim SolutionNode As XmlNode = XmlDoc.DocumentElement.SelectSingleNode("Solution")
            ' A file written while another solution was open records that solution's path. Opening
            ' it from a different solution therefore brings up the project dialog again.
            If String.Compare(SolutionNode.Attributes("Name").Value, sln.FullName, True) <> 0 Then

                'create solution node
                CreateSolutionNode(XmlDoc, CommandPath)

            Else

                ' Only the DLProject entry is checked here; BLProject, WinProject and WebProject
                ' children play no part in this test.
                If SolutionNode.SelectSingleNode("DLProject") Is Nothing OrElse _
                SolutionNode.SelectSingleNode("DLProject/@Name") Is Nothing Then
                    CreateSolutionNode(XmlDoc, CommandPath)
                    Return XmlDoc

                Else
                    'find the data layer project named in the solution node
                    Dim p As EnvDTE.Project
                    ' Project names are compared without case, so a stored Data matches a project
                    ' named DATA. When the loop finds the named project, DLProj is set to it and
                    ' the search stops.
                    For Each p In sln.Projects
                        If String.Compare(p.Name, SolutionNode.SelectSingleNode("DLProject/@Name").Value, True) = 0 Then
                            DLProj = p
                            Exit For
                        End If
                    Next

                    If DLProj Is Nothing Then
                        CreateSolutionNode(XmlDoc, CommandPath)
                        Return XmlDoc
                    End If

                End If

            End If

        End If

        Return XmlDoc
    End Function

    ''' <summary>
    ''' Shows ProjectDialog and, when the user confirms, stores the chosen projects in BLProj,
    ''' DLProj, WinProj and WebProj. It also writes them into a fresh Solution element of the
    ''' command file, which is then saved to CommandPath. If the dialog ends with any other result,
    ''' the projects stay reset to Nothing and neither the document nor the file changes.
    ''' </summary>
    Private Sub CreateSolutionNode(ByVal XmlDoc As XmlDocument, ByVal CommandPath As String)
        Dim sln As EnvDTE80.Solution2 = ApplicationObject.Solution

        Dim p As EnvDTE.Project
        Dim proj As ProjectDialog
        Dim xmlAttrib As XmlAttribute, xmlNodeUserAttrib, xmlNodeLanguage As XmlNode
        Dim solutionNode As XmlNode
        Dim xmlAttr As XmlAttribute

        proj = New ProjectDialog

        'Reset the projects
        BLProj = Nothing
        ' Resetting all four before the dialog means a role not picked this time stays Nothing
        ' rather than keeping a choice from an earlier call.
        DLProj = Nothing
        WinProj = Nothing
        WebProj = Nothing

        ' ShowDialog blocks until the dialog closes; the choice is then read from the form's
        ' DialogResult.
        proj.ShowDialog()

        If proj.DialogResult = DialogResult.OK Then

            ' Names are matched exactly and case-sensitively against each combo box's selected
            ' text. A project can fill more than one role if it is picked in several boxes.
            For Each p In sln.Projects()

                If p.Name = proj.cboBLProject.SelectedItem.ToString Then
                    BLProj = p
                End If
                If p.Name = proj.cboWebProject.SelectedItem.ToString Then
                    WebProj = p
                End If
                If p.Name = proj.cbDLProject.SelectedItem.ToString Then
                    DLProj = p
                End If
                If p.Name = proj.cboWinProject.SelectedItem.ToString Then
                    WinProj = p
                End If
            Next

            ' Any existing Solution element is removed next, so the file ends up with one Solution
            ' element holding only the new choices.
            proj.Dispose()

            'look for the solution element
            If XmlDoc.DocumentElement.SelectSingleNode("Solution") IsNot Nothing Then
                'remove solution node
                XmlDoc.DocumentElement.RemoveChild(XmlDoc.DocumentElement.SelectSingleNode("Solution"))
            End If

            'create solution node
            solutionNode = XmlDoc.DocumentElement.AppendChild(XmlDoc.CreateElement("Solution"))

            'Name attribute
            xmlAttr = XmlDoc.CreateAttribute("Name")
            ' Name records the solution's full path, which is the value CheckDLProjectNode later
            ' compares against.
            xmlAttr.Value = sln.FullName
            solutionNode.Attributes.Append(xmlAttr)

            'language attribute
            xmlAttrib = XmlDoc.CreateAttribute("Language")
            xmlAttrib.Value = "VB.BET"


            ' The Language attribute is written with the fixed value set above on every save.
            solutionNode.Attributes.Append(xmlAttrib)

            'Add it to document element
            XmlDoc.DocumentElement.AppendChild(solutionNode)

            ' solutionNode was already appended when it was created. Appending it again moves it
            ' to the end of the root, where it already is, so it still appears once. Each chosen
            ' project becomes a child element with a Name attribute holding the project name and a
            ' Type attribute repeating the element name. Roles left Nothing produce no element.
            If BLProj IsNot Nothing Then
                'Create user node
                xmlNodeUserAttrib = XmlDoc.CreateElement("BLProject")

                'bl project
                Dim xmlAttribProject = XmlDoc.CreateAttribute("Name")
                xmlAttribProject.Value = BLProj.Name
                xmlNodeUserAttrib.Attributes.Append(xmlAttribProject)

                'user project type
                Dim xmlAttribType = XmlDoc.CreateAttribute("Type")
                xmlAttribType.Value = "BLProject"
                xmlNodeUserAttrib.Attributes.Append(xmlAttribType)

                solutionNode.AppendChild(xmlNodeUserAttrib)
            End If

            ' A data layer project called Data yields a DLProject element with Name Data and Type
            ' DLProject. This is the element CheckDLProjectNode reads back through
            ' DLProject/@Name.
            If DLProj IsNot Nothing Then
                'Create user node
                xmlNodeLanguage = XmlDoc.CreateElement("DLProject")

                'dl project
                Dim xmlAttribProject = XmlDoc.CreateAttribute("Name")
                xmlAttribProject.Value = DLProj.Name
                xmlNodeLanguage.Attributes.Append(xmlAttribProject)

                'user project type
                Dim xmlAttribType = XmlDoc.CreateAttribute("Type")
                xmlAttribType.Value = "DLProject"
                xmlNodeLanguage.Attributes.Append(xmlAttribType)

                solutionNode.AppendChild(xmlNodeLanguage)
            End If

            If WinProj IsNot Nothing Then
                'Create user node
                xmlNodeUserAttrib = XmlDoc.CreateElement("WinProject")

                'win project
                Dim xmlAttribProject = XmlDoc.CreateAttribute("Name")
                xmlAttribProject.Value = WinProj.Name
                xmlNodeUserAttrib.Attributes.Append(xmlAttribProject)

                'user project type
                Dim xmlAttribType = XmlDoc.CreateAttribute("Type")
                xmlAttribType.Value = "WinProject"
                xmlNodeUserAttrib.Attributes.Append(xmlAttribType)

                solutionNode.AppendChild(xmlNodeUserAttrib)
            End If

            If WebProj IsNot Nothing Then
                'Create user node
                xmlNodeUserAttrib = XmlDoc.CreateElement("WebProject")

                'web project
                Dim xmlAttribProject = XmlDoc.CreateAttribute("Name")
                xmlAttribProject.Value = WebProj.Name
                xmlNodeUserAttrib.Attributes.Append(xmlAttribProject)

                'user project type
                Dim xmlAttribType = XmlDoc.CreateAttribute("Type")
                xmlAttribType.Value = "WebProject"
                xmlNodeUserAttrib.Attributes.Append(xmlAttribType)

                solutionNode.AppendChild(xmlNodeUserAttrib)
            End If

            ' Saving overwrites the command file in place, so the choices are found by the next
            ' CheckDLProjectNode call.
            XmlDoc.Save(CommandPath)
        End If

    End Sub

    ''' <summary>
    ''' Runs the SQL script against the connection string stored in the command file. Once every
    ''' statement succeeds, it changes each command of type Table in the file to a stored procedure
    ''' named after its table, commits, saves the file and calls GenerateStoredProceduresDocument.
    ''' Nothing runs unless the provider check passes and at least one command is of type Table.
    ''' </summary>
    Private Sub ExecuteBatchQuery(ByVal XmlDoc As XmlDocument, ByVal Sql As String, ByVal CommandPath As String, _
    ByVal DLProject As EnvDTE.Project)

        Dim ConnectionString As String
        ' The // path finds the first Provider element anywhere in the document, not just under
        ' the root. A file without one throws here, before the Try.
        Dim Provider As String = XmlDoc.DocumentElement.SelectSingleNode("//Provider").InnerText
        Dim ObjectName As String

        ConnectionString = XmlDoc.DocumentElement.SelectSingleNode("//ConnectionString").InnerText
        ObjectName = String.Empty

        ' String.Compare here is culture-sensitive and case-sensitive. Only a result of -1, where
        ' Provider sorts before SQLServer, ends the method; SQLServer itself and values sorting
        ' after it go on.
        If String.Compare(Provider, "SQLServer") = -1 Then Exit Sub

        Try


            Dim sln As EnvDTE80.Solution2 = ApplicationObject.Solution

            ' The first command in the order Select, Search, Insert, Update, Delete whose
            ' CommandType is Table supplies ObjectName. A command element missing from the file
            ' raises an exception that is swallowed below, so commands after it are not looked at
            ' and ObjectName may stay empty.
            If XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SelectCommand/CommandType").InnerText = "Table" Then
                ObjectName = XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SelectCommand/ObjectName").InnerText
            ElseIf XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SearchCommand/CommandType").InnerText = "Table" Then
                ObjectName = XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SearchCommand/ObjectName").InnerText
            ElseIf XmlDoc.DocumentElement.SelectSingleNode("//DLClass/InsertCommand/CommandType").InnerText = "Table" Then
                ObjectName = XmlDoc.DocumentElement.SelectSingleNode("//DLClass/InsertCommand/ObjectName").InnerText
            ElseIf XmlDoc.DocumentElement.SelectSingleNode("//DLClass/UpdateCommand/CommandType").InnerText = "Table" Then
                ObjectName = XmlDoc.DocumentElement.SelectSingleNode("//DLClass/UpdateCommand/ObjectName").InnerText
            ElseIf XmlDoc.DocumentElement.SelectSingleNode("//DLClass/DeleteCommand/CommandType").InnerText = "Table" Then
                ObjectName = XmlDoc.DocumentElement.SelectSingleNode("//DLClass/DeleteCommand/ObjectName").InnerText
            End If

        Catch ex As Exception
            'If an exception, just go on because we don't want to exit out,
            'we may just not have an object name.
        End Try


        ' An empty ObjectName means no table-based command was found, so nothing is executed and
        ' no connection is opened.
        If ObjectName = String.Empty Then Exit Sub

        ' Using closes the connection on every exit path, including after the message box in the
        ' Catch.
        Using connection As New SqlConnection(ConnectionString)
            connection.Open()

            Dim cmd As SqlCommand = connection.CreateCommand
            ' All statements share one transaction, so a failure in any of them undoes the ones
            ' sent before it.
            Dim Trans As SqlTransaction = connection.BeginTransaction
            cmd.Connection = connection
            cmd.Transaction = Trans

            Try
                ' GO is a batch separator for client tools rather than a T-SQL statement, so the
                ' script is split on lines holding only GO, in any case. With Multiline, ^ and $
                ' match at each line. A script of CREATE PROCEDURE A, a GO line, CREATE PROCEDURE
                ' B and a final GO yields pieces A and B plus an empty tail.
                Dim sqlString() As String = System.Text.RegularExpressions.Regex.Split(Sql, "^\s*GO\s*$", System.Text.RegularExpressions.RegexOptions.Multiline Or System.Text.RegularExpressions.RegexOptions.IgnoreCase)

                For Each sql1 As String In sqlString
                    ' Empty or whitespace-only pieces, such as the tail after a final GO, are
                    ' skipped because executing an empty command text raises an error.
                    If sql1.Trim().Length = 0 Then Continue For
                    cmd.CommandText = sql1.Trim
                    cmd.ExecuteNonQuery()
                Next

                'Change command object names to stored procedures
                If XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SelectCommand/CommandType").InnerText = "Table" Then
                    ' Each Table command gets CommandText and ObjectName set to a prefix plus the
                    ' old table name, and its CommandType set to StoredProcedure. CommandText is
                    ' set first while ObjectName still holds the table name, so Customer becomes
                    ' spSelectCustomer in both. The ObjectName variable keeps the plain table
                    ' name.
                    ObjectName = XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SelectCommand/ObjectName").InnerText
                    XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SelectCommand/CommandText").InnerText = "spSelect" & XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SelectCommand/ObjectName").InnerText
                    XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SelectCommand/ObjectName").InnerText = "spSelect" & XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SelectCommand/ObjectName").InnerText
                    XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SelectCommand/CommandType").InnerText = "StoredProcedure"
                End If
                ' Every command is tested here, unlike in the search above. A file with Select and
                ' Delete both of type Table has both renamed, and the variable ends with the
                ' Delete command's table name.
                If XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SearchCommand/CommandType").InnerText = "Table" Then
                    ObjectName = XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SearchCommand/ObjectName").InnerText
                    XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SearchCommand/CommandText").InnerText = "spSearch" & XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SearchCommand/ObjectName").InnerText
                    XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SearchCommand/ObjectName").InnerText = "spSearch" & XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SearchCommand/ObjectName").InnerText
                    XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SearchCommand/CommandType").InnerText = "StoredProcedure"
                End If
                If XmlDoc.DocumentElement.SelectSingleNode("//DLClass/InsertCommand/CommandType").InnerText = "Table" Then
                    ObjectName = XmlDoc.DocumentElement.SelectSingleNode("//DLClass/InsertCommand/ObjectName").InnerText
                    XmlDoc.DocumentElement.SelectSingleNode("//DLClass/InsertCommand/CommandText").InnerText = "spInsert" & XmlDoc.DocumentElement.SelectSingleNode("//DLClass/InsertCommand/ObjectName").InnerText
                    XmlDoc.DocumentElement.SelectSingleNode("//DLClass/InsertCommand/ObjectName").InnerText = "spInsert" & XmlDoc.DocumentElement.SelectSingleNode("//DLClass/InsertCommand/ObjectName").InnerText
                    XmlDoc.DocumentElement.SelectSingleNode("//DLClass/InsertCommand/CommandType").InnerText = "StoredProcedure"
                End If
                If XmlDoc.DocumentElement.SelectSingleNode("//DLClass/UpdateCommand/CommandType").InnerText = "Table" Then
                    ObjectName = XmlDoc.DocumentElement.SelectSingleNode("//DLClass/UpdateCommand/ObjectName").InnerText
                    XmlDoc.DocumentElement.SelectSingleNode("//DLClass/UpdateCommand/CommandText").InnerText = "spUpdate" & XmlDoc.DocumentElement.SelectSingleNode("//DLClass/UpdateCommand/ObjectName").InnerText
                    XmlDoc.DocumentElement.SelectSingleNode("//DLClass/UpdateCommand/ObjectName").InnerText = "spUpdate" & XmlDoc.DocumentElement.SelectSingleNode("//DLClass/UpdateCommand/ObjectName").InnerText
                    XmlDoc.DocumentElement.SelectSingleNode("//DLClass/UpdateCommand/CommandType").InnerText = "StoredProcedure"
                End If
                If XmlDoc.DocumentElement.SelectSingleNode("//DLClass/DeleteCommand/CommandType").InnerText = "Table" Then
                    ObjectName = XmlDoc.DocumentElement.SelectSingleNode("//DLClass/DeleteCommand/ObjectName").InnerText
                    XmlDoc.DocumentElement.SelectSingleNode("//DLClass/DeleteCommand/CommandText").InnerText = "spDelete" & XmlDoc.DocumentElement.SelectSingleNode("//DLClass/DeleteCommand/ObjectName").InnerText
                    XmlDoc.DocumentElement.SelectSingleNode("//DLClass/DeleteCommand/ObjectName").InnerText = "spDelete" & XmlDoc.DocumentElement.SelectSingleNode("//DLClass/DeleteCommand/ObjectName").InnerText
                    XmlDoc.DocumentElement.SelectSingleNode("//DLClass/DeleteCommand/CommandType").InnerText = "StoredProcedure"
                End If

                ' The commit comes before the file is saved, so the database keeps the new objects
                ' even if saving the file fails afterwards.
                Trans.Commit()

                ' The renamed commands reach the file only after the commit. A failure in the
                ' script leaves the file on disk as it was.
                XmlDoc.Save(CommandPath)

                'Generate sql for stored procedures
                If Not DLProject Is Nothing Then
                    ' GenerateStoredProceduresDocument receives the saved file's path, the data
                    ' layer project's name and the table name of the last renamed command. Without
                    ' a DLProject this step is skipped.
                    GenerateStoredProceduresDocument(CommandPath, DLProject.Name, ObjectName)
                End If


            Catch ex As Exception
                ' XmlDoc belongs to the caller. Renames made in memory before a failure stay in
                ' it, even though the file on disk is left as it was. A committed transaction has
                ' no connection left and is not rolled back.
                If Trans.Connection IsNot Nothing Then Trans.Rollback()
                ' cmd.CommandText holds the last piece sent to the server. When the
                ' error came from the script, that is the failing statement.
                MessageBox.Show(ex.Message & Environment.NewLine & cmd.CommandText)
            End Try
        End Using
    End Sub


End Module

' Stand-in for Visual Studio's project model (EnvDTE.Project, ProjectItem and their collections):
' a project is a folder with its project file (a web site is the folder alone), its items are the
' files and folders in it. Only the members that the add-in calls.
Imports System.Xml

Namespace EnvDTE

    Public Class Project
        Friend ReadOnly Solution As EnvDTE80.Solution2
        Friend ReadOnly Directory As String
        Friend ReadOnly FileName As String
        Friend ReadOnly Guid As String
        Friend ReadOnly References As New List(Of String)
        Friend ReadOnly ProjectReferences As New List(Of Project)
        Private ReadOnly _Name As String
        Private ReadOnly _Items As ProjectItems
        Private ReadOnly _Properties As New Properties
        Private ReadOnly Automation As Object

        ''' <summary>FileName is the project file, or Nothing for a web site.</summary>
        Friend Sub New(ByVal Solution As EnvDTE80.Solution2, ByVal Directory As String, ByVal FileName As String, ByVal CSharp As Boolean, Optional ByVal Guid As String = Nothing)
            Me.Solution = Solution
            Me.Directory = Directory
            Me.FileName = FileName
            Me.Guid = If(Guid, "{" & System.Guid.NewGuid.ToString.ToUpper & "}")
            _Name = Path.GetFileName(Directory)
            _Items = New ProjectItems(Me)
            IO.Directory.CreateDirectory(Directory)
            If FileName Is Nothing Then
                _Properties.Add("CurrentWebsiteLanguage", If(CSharp, "Visual C#", "Visual Basic"))
                Automation = New VsWebSite.VSWebSite(Me)
            Else
                _Properties.Add("StartupObject", String.Empty)
                Automation = New VSLangProj80.VSProject2(Me)
            End If
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return _Name
            End Get
        End Property

        ''' <summary>The project file, or the folder of a web site (with a closing backslash).</summary>
        Public ReadOnly Property FullName() As String
            Get
                Return If(FileName, Directory & Path.DirectorySeparatorChar)
            End Get
        End Property

        Public ReadOnly Property [Object]() As Object
            Get
                Return Automation
            End Get
        End Property

        Public ReadOnly Property ProjectItems() As ProjectItems
            Get
                Return _Items
            End Get
        End Property

        Public ReadOnly Property Properties() As Properties
            Get
                Return _Properties
            End Get
        End Property

        ''' <summary>Saves the open documents of the project, then its project file.</summary>
        Public Sub Save(Optional ByVal FileName As String = "")
            For Each Doc As Document In Solution.Host.Documents
                If Doc.Item IsNot Nothing AndAlso Doc.Item.Project Is Me Then Doc.Save(String.Empty)
            Next
            If Me.FileName Is Nothing Then Exit Sub
            ' The project file is rebuilt from scratch with only the GUID, the names, the startup
            ' object, the references and the items. Any other settings in a loaded project file
            ' are lost, unlike in Visual Studio, which keeps them.
            Dim Ns As String = "http://schemas.microsoft.com/developer/msbuild/2003"
            Dim Xml As New XmlDocument
            Xml.AppendChild(Xml.CreateElement("Project", Ns))
            Dim Props As XmlElement = Xml.DocumentElement.AppendChild(Xml.CreateElement("PropertyGroup", Ns))
            Props.AppendChild(Xml.CreateElement("ProjectGuid", Ns)).InnerText = Guid
            Props.AppendChild(Xml.CreateElement("RootNamespace", Ns)).InnerText = Name
            Props.AppendChild(Xml.CreateElement("AssemblyName", Ns)).InnerText = Name
            Props.AppendChild(Xml.CreateElement("StartupObject", Ns)).InnerText = CStr(_Properties.Item("StartupObject").Value)
            Dim Items As XmlElement = Xml.DocumentElement.AppendChild(Xml.CreateElement("ItemGroup", Ns))
            For Each Reference As String In References
                CType(Items.AppendChild(Xml.CreateElement("Reference", Ns)), XmlElement).SetAttribute("Include", Reference)
            Next
            For Each Reference As Project In ProjectReferences
                Dim Element As XmlElement = Items.AppendChild(Xml.CreateElement("ProjectReference", Ns))
                Element.SetAttribute("Include", Relative(Directory, Reference.FileName))
                Element.AppendChild(Xml.CreateElement("Project", Ns)).InnerText = Reference.Guid
                Element.AppendChild(Xml.CreateElement("Name", Ns)).InnerText = Reference.Name
            Next
            _Items.Write(Items, Nothing)
            Xml.Save(Me.FileName)
        End Sub

        ''' <summary>A path as the project file writes it: from a folder, with backslashes.</summary>
        Friend Shared Function Relative(ByVal Directory As String, ByVal FullPath As String) As String
            Dim Base() As String = Directory.Split(Path.DirectorySeparatorChar)
            Dim Target() As String = FullPath.Split(Path.DirectorySeparatorChar)
            Dim Common As Integer = 0
            While Common < Math.Min(Base.Length, Target.Length) AndAlso String.Compare(Base(Common), Target(Common), True) = 0
                Common += 1
            End While
            Dim Parts As New List(Of String)
            For i As Integer = Common To Base.Length - 1
                Parts.Add("..")
            Next
            For i As Integer = Common To Target.Length - 1
                Parts.Add(Target(i))
            Next
            Return String.Join("\", Parts.ToArray())
        End Function

        ''' <summary>A local path in this machine's form, whatever separators it was given with.</summary>
        Friend Shared Function FullPath(ByVal AnyPath As String) As String
            Return Path.GetFullPath(AnyPath.Replace("\"c, Path.DirectorySeparatorChar))
        End Function

        ''' <summary>Reads a project file, or the files of a web site folder.</summary>
        Friend Shared Function Load(ByVal Solution As EnvDTE80.Solution2, ByVal FullName As String, ByVal Guid As String) As Project
            FullName = FullPath(FullName).TrimEnd(Path.DirectorySeparatorChar)
            If IO.Directory.Exists(FullName) Then
                Dim Site As New Project(Solution, FullName, Nothing, IO.Directory.GetFiles(FullName, "*.cs", SearchOption.AllDirectories).Length > 0, Guid)
                Site._Items.ReadFolder()
                Return Site
            End If
            Dim Xml As New XmlDocument
            Xml.Load(FullName)
            Dim Loaded As New Project(Solution, Path.GetDirectoryName(FullName), FullName, FullName.EndsWith(".csproj"), Guid)
            For Each Element As XmlElement In Xml.GetElementsByTagName("*")
                Select Case Element.LocalName
                    Case "StartupObject" : Loaded._Properties.Item("StartupObject").Value = Element.InnerText
                    Case "Reference" : Loaded.References.Add(Element.GetAttribute("Include"))
                    Case "ProjectReference", "Project", "Name", "PropertyGroup", "ItemGroup", "ProjectGuid", "RootNamespace", "AssemblyName"
                    Case Else
                        If Element.HasAttribute("Include") Then Loaded._Items.Include(Element.GetAttribute("Include"), Element("DependentUpon", Element.NamespaceURI))
                End Select
            Next
            Return Loaded
        End Function

        ''' <summary>Project references are joined once every project of the solution is read.</summary>
        Friend Sub LoadReferences()
            If FileName Is Nothing Then Exit Sub
            Dim Xml As New XmlDocument
            Xml.Load(FileName)
            For Each Element As XmlElement In Xml.GetElementsByTagName("ProjectReference")
                Dim Target As String = Project.FullPath(Path.Combine(Directory, Element.GetAttribute("Include")))
                For Each p As Project In Solution.Projects
                    If String.Compare(p.FileName, Target, True) = 0 Then ProjectReferences.Add(p)
                Next
            Next
        End Sub
    End Class

    Public Class Projects
        Implements IEnumerable
        Friend ReadOnly List As New List(Of Project)

        Public ReadOnly Property Count() As Integer
            Get
                Return List.Count
            End Get
        End Property

        ''' <summary>A project by its 1-based position or its name.</summary>
        Public Function Item(ByVal Index As Object) As Project
            ' A name that matches no project gives Nothing in this stub, where Visual Studio
            ' throws an ArgumentException. A number out of range throws in both.
            If TypeOf Index Is String Then Return List.Find(Function(p) String.Compare(p.Name, CStr(Index), True) = 0)
            Return List(CInt(Index) - 1)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    Public Class ProjectItem
        Friend ReadOnly Project As Project
        Friend ReadOnly Parent As ProjectItems
        Friend ReadOnly IsFolder As Boolean
        Private FileName As String
        Private ReadOnly Children As ProjectItems

        Friend Sub New(ByVal Parent As ProjectItems, ByVal FileName As String, ByVal IsFolder As Boolean)
            Me.Parent = Parent
            Me.Project = Parent.Project
            Me.FileName = FileName
            Me.IsFolder = IsFolder
            Children = New ProjectItems(Project, Me)
        End Sub

        Friend ReadOnly Property Path() As String
            Get
                Return IO.Path.Combine(Parent.Folder, FileName)
            End Get
        End Property

        ''' <summary>Setting the name renames the file or folder on disk.</summary>
        Public Property Name() As String
            Get
                Return FileName
            End Get
            Set(ByVal Value As String)
                Dim OldPath As String = Path
                Dim Doc As Document = Document
                FileName = Value
                If IsFolder Then IO.Directory.Move(OldPath, Path) Else IO.File.Move(OldPath, Path)
                If Doc IsNot Nothing Then Doc.Path = Path
            End Set
        End Property

        ''' <summary>Opens the item in the editor; it becomes the active document.</summary>
        Public Function Open(Optional ByVal ViewKind As String = Constants.vsViewKindPrimary) As Window
            ' ViewKind is ignored, and the opened document always becomes the active one. Visual
            ' Studio opens the item in the view it is asked for and leaves its window hidden until
            ' it is shown or activated.
            Dim Doc As Document = Project.Solution.Host.OpenDocument(Path, Me)
            Doc.Activate()
            Return Doc.Window
        End Function

        Public Sub Save(Optional ByVal FileName As String = "")
            If Document IsNot Nothing Then Document.Save(FileName)
        End Sub

        ''' <summary>Removes the item from its project and deletes it from disk.</summary>
        Public Sub Delete()
            Dim Host As EnvDTE80.DTE2 = Project.Solution.Host
            If Document IsNot Nothing Then
                Host.Documents.Remove(Document)
                If Host.ActiveDoc Is Document Then Host.ActiveDoc = Nothing
            End If
            Parent.List.Remove(Me)
            If IsFolder Then IO.Directory.Delete(Path, True) Else IO.File.Delete(Path)
        End Sub

        Public ReadOnly Property Document() As Document
            Get
                Return Project.Solution.Host.Documents.Find(Function(d) d.Path = Path)
            End Get
        End Property

        Public ReadOnly Property ProjectItems() As ProjectItems
            Get
                Return Children
            End Get
        End Property

        Public ReadOnly Property ContainingProject() As Project
            Get
                Return Project
            End Get
        End Property
    End Class

    Public Class ProjectItems
        Implements IEnumerable
        Friend ReadOnly Project As Project
        Friend ReadOnly List As New List(Of ProjectItem)
        Private ReadOnly Owner As ProjectItem

        ''' <summary>Owner is the folder or file that holds these items, Nothing at the project root.</summary>
        Friend Sub New(ByVal Project As Project, Optional ByVal Owner As ProjectItem = Nothing)
            Me.Project = Project
            Me.Owner = Owner
        End Sub

        ''' <summary>The folder the items are in: a file's own items sit beside it.</summary>
        Friend ReadOnly Property Folder() As String
            Get
                If Owner Is Nothing Then Return Project.Directory
                Return If(Owner.IsFolder, Owner.Path, Path.GetDirectoryName(Owner.Path))
            End Get
        End Property

        ''' <summary>An item by its 1-based position or its name; Nothing when there is none.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As ProjectItem
            Get
                ' A name that matches no item gives Nothing in this stub, where Visual Studio
                ' throws an ArgumentException. A number out of range throws in both.
                If TypeOf Index Is String Then Return List.Find(Function(i) String.Compare(i.Name, CStr(Index), True) = 0)
                Return List(CInt(Index) - 1)
            End Get
        End Property

        ''' <summary>
        ''' Adds a new, empty file from an item template and opens it. The form template also adds
        ''' the form's designer file under it (Name.Designer.vb for Name.vb).
        ''' </summary>
        Public Function AddFromTemplate(ByVal FileName As String, ByVal Name As String) As ProjectItem
            ' The template's contents are never read. The new file, and the designer file when the
            ' template path ends in Form.zip, are written empty, unlike in Visual Studio, which
            ' fills them from the template.
            Dim Added As ProjectItem = Add(Name, False)
            IO.File.WriteAllText(Added.Path, String.Empty)
            If Path.GetFileName(FileName.Replace("/", "\")) = "Form.zip" Then
                Dim Designer As ProjectItem = Added.ProjectItems.Add(Path.GetFileNameWithoutExtension(Name) & ".Designer" & Path.GetExtension(Name), False)
                IO.File.WriteAllText(Designer.Path, String.Empty)
            End If
            Added.Open()
            Return Added
        End Function

        Public Function AddFolder(ByVal Name As String, Optional ByVal Kind As String = Constants.vsProjectItemKindPhysicalFolder) As ProjectItem
            ' Kind is ignored, so every folder is made as a physical folder on disk, even where
            ' Visual Studio would make a virtual one.
            Dim Added As ProjectItem = Add(Name, True)
            IO.Directory.CreateDirectory(Added.Path)
            Return Added
        End Function

        Public Function AddFromFileCopy(ByVal FilePath As String) As ProjectItem
            FilePath = Project.FullPath(FilePath)
            Dim Added As ProjectItem = Add(Path.GetFileName(FilePath), False)
            IO.File.Copy(FilePath, Added.Path, True)
            Return Added
        End Function

        Friend Function Add(ByVal FileName As String, ByVal IsFolder As Boolean) As ProjectItem
            Dim Added As ProjectItem = Item(FileName)
            If Added Is Nothing Then
                Added = New ProjectItem(Me, FileName, IsFolder)
                List.Add(Added)
            End If
            Return Added
        End Function

        ''' <summary>Adds an item of a project file, under the file it depends on, if any.</summary>
        Friend Sub Include(ByVal RelativePath As String, ByVal DependentUpon As XmlElement)
            Dim Items As ProjectItems = Me
            Dim Parts() As String = RelativePath.TrimEnd("\"c).Split("\"c)
            For i As Integer = 0 To Parts.Length - 2
                Items = Items.Add(Parts(i), True).ProjectItems
            Next
            If DependentUpon IsNot Nothing Then Items = Items.Add(DependentUpon.InnerText, False).ProjectItems
            Items.Add(Parts(Parts.Length - 1), RelativePath.EndsWith("\"))
        End Sub

        ''' <summary>A web site holds every file and folder under it.</summary>
        Friend Sub ReadFolder()
            For Each Dir As String In Directory.GetDirectories(Folder)
                Add(Path.GetFileName(Dir), True).ProjectItems.ReadFolder()
            Next
            For Each FilePath As String In Directory.GetFiles(Folder)
                Add(Path.GetFileName(FilePath), False)
            Next
        End Sub

        Friend Sub Write(ByVal Group As XmlElement, ByVal DependentUpon As String)
            For Each i As ProjectItem In List
                Dim Kind As String = If(i.IsFolder, "Folder", If(Array.IndexOf(New String() {".vb", ".cs"}, Path.GetExtension(i.Path).ToLower) >= 0, "Compile", "Content"))
                Dim Element As XmlElement = Group.AppendChild(Group.OwnerDocument.CreateElement(Kind, Group.NamespaceURI))
                Element.SetAttribute("Include", Project.Relative(Project.Directory, i.Path) & If(i.IsFolder, "\", ""))
                If DependentUpon IsNot Nothing Then Element.AppendChild(Group.OwnerDocument.CreateElement("DependentUpon", Group.NamespaceURI)).InnerText = DependentUpon
                i.ProjectItems.Write(Group, If(i.IsFolder, Nothing, i.Name))
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    Public Class Properties
        Private ReadOnly List As New List(Of [Property])

        Friend Sub Add(ByVal Name As String, ByVal Value As Object)
            List.Add(New [Property](Name, Value))
        End Sub

        ''' <summary>A property by name; Nothing when the project has none of that name.</summary>
        Public Function Item(ByVal Index As Object) As [Property]
            ' A name the project does not have gives Nothing in this stub, where Visual Studio
            ' throws an ArgumentException.
            Return List.Find(Function(p) p.Name = CStr(Index))
        End Function
    End Class

    Public Class [Property]
        Friend ReadOnly Name As String
        Private _Value As Object

        Friend Sub New(ByVal Name As String, ByVal Value As Object)
            Me.Name = Name
            _Value = Value
        End Sub

        Public Property Value() As Object
            Get
                Return _Value
            End Get
            Set(ByVal NewValue As Object)
                _Value = NewValue
            End Set
        End Property
    End Class

End Namespace

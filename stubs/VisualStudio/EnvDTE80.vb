' Stand-in for Visual Studio's automation model, version 8 (EnvDTE80): the host object (DTE2),
' its solution, named commands and tool windows. A solution is a .sln file beside its project
' folders. Only the members that the add-in and its host call.
Imports System.Windows.Forms
Imports EnvDTE
Imports Microsoft.VisualStudio.CommandBars

Namespace EnvDTE80

    Public Enum vsCommandStyle
        vsCommandStylePictAndText = 3
    End Enum

    Public Enum vsCommandControlType
        vsCommandControlTypeButton = 2
    End Enum

    ''' <summary>The host. Create it, hand it to the add-in's OnConnection, and show MainWindow.</summary>
    Public Class DTE2
        Inherits _DTE
        ''' <summary>The folder that serves http:// locations, as a local web server's root would.</summary>
        Public WebRoot As String = Path.Combine(Path.GetTempPath(), "wwwroot")
        Private ReadOnly _Solution As Solution2
        Private ReadOnly _Commands As Commands2
        Private ReadOnly _Windows As Windows2
        Private ReadOnly _CommandBars As New CommandBars
        Private ReadOnly _ItemOperations As ItemOperations
        Private ReadOnly _MainWindow As Window

        Public Sub New()
            _Solution = New Solution2(Me)
            _Commands = New Commands2(Me)
            _Windows = New Windows2(Me)
            _ItemOperations = New ItemOperations(Me)
            Dim MenuBar As CommandBar = _CommandBars.Add("MenuBar")
            For Each Menu As String In New String() {"File", "Edit", "View", "Project", "Build", "Tools", "Window", "Help"}
                MenuBar.Controls.Insert(New CommandBarPopup(Menu), MenuBar.Controls.Count + 1)
            Next
            For Each Bar As String In New String() {"Standard", "Project", "Solution", "Code Window"}
                _CommandBars.Add(Bar)
            Next
            Dim Frame As New Form
            Frame.Size = New Drawing.Size(800, 600)
            AddHandler Frame.Load, Sub() ShowMenuBar(Frame)
            AddHandler Frame.FormClosed, Sub() If Application.MessageLoop Then Application.ExitThread()
            _MainWindow = New Window(Me, "Microsoft Visual Studio", Nothing, Frame)
        End Sub

        ''' <summary>The main window shows the menu bar; a menu item runs its command.</summary>
        Private Sub ShowMenuBar(ByVal Frame As Form)
            ' The strip is built once, when the main window first loads, and only from the popups
            ' on MenuBar, so controls added later and the other bars never appear, unlike Visual
            ' Studio, which shows toolbars and new controls as they are added.
            Dim Strip As New MenuStrip
            For Each Popup As CommandBarPopup In _CommandBars("MenuBar").Controls
                Dim Menu As New ToolStripMenuItem(Popup.Caption)
                For Each Control As CommandBarControl In Popup.CommandBar.Controls
                    Dim Name As String = Control.CommandName
                    Menu.DropDownItems.Add(Control.Caption, Nothing, Sub() ExecuteCommand(Name))
                Next
                Strip.Items.Add(Menu)
            Next
            Frame.Controls.Add(Strip)
            Frame.MainMenuStrip = Strip
        End Sub

        Public ReadOnly Property ActiveDocument() As Document
            Get
                Return ActiveDoc
            End Get
        End Property

        Public ReadOnly Property CommandBars() As Object
            Get
                Return _CommandBars
            End Get
        End Property

        Public ReadOnly Property Commands() As Commands2
            Get
                Return _Commands
            End Get
        End Property

        Public ReadOnly Property ItemOperations() As ItemOperations
            Get
                Return _ItemOperations
            End Get
        End Property

        Public ReadOnly Property Solution() As Solution2
            Get
                Return _Solution
            End Get
        End Property

        Public ReadOnly Property Windows() As Windows2
            Get
                Return _Windows
            End Get
        End Property

        Public ReadOnly Property MainWindow() As Window
            Get
                Return _MainWindow
            End Get
        End Property

        ''' <summary>The open document of a file, opened if it is not yet.</summary>
        Friend Function OpenDocument(ByVal FilePath As String, ByVal Item As ProjectItem) As Document
            Dim Doc As Document = Documents.Find(Function(d) String.Compare(d.Path, FilePath, True) = 0)
            If Doc Is Nothing Then
                Doc = New Document(Me, FilePath, Item)
                Documents.Add(Doc)
            End If
            Return Doc
        End Function
    End Class

    Public Class Commands2
        Private ReadOnly Host As DTE2

        Friend Sub New(ByVal Host As DTE2)
            Me.Host = Host
        End Sub

        ''' <summary>Registers "ProgID.Name"; a name that is already there throws, as in the host.</summary>
        Public Function AddNamedCommand2(ByVal AddInInstance As AddIn, ByVal Name As String, ByVal ButtonText As String, ByVal Tooltip As String, ByVal MSOButton As Boolean, Optional ByVal Bitmap As Object = Nothing, Optional ByRef ContextUIGUIDs As Object() = Nothing, Optional ByVal vsCommandStatusValue As Integer = 3, Optional ByVal CommandStyleFlags As Integer = 3, Optional ByVal ControlType As vsCommandControlType = vsCommandControlType.vsCommandControlTypeButton) As Command
            ' Only the add-in, name and button text are kept; tooltip, bitmap, context GUIDs,
            ' status and style flags are ignored, so the add-in's QueryStatus alone decides
            ' whether ExecuteCommand runs the command.
            Dim FullName As String = AddInInstance.ProgID & "." & Name
            If Host.NamedCommands.Exists(Function(c) c.Name = FullName) Then Throw New ArgumentException("Command " & FullName & " already exists.")
            Dim Added As New Command(FullName, AddInInstance, ButtonText)
            Host.NamedCommands.Add(Added)
            Return Added
        End Function
    End Class

    Public Class Windows2
        Implements IEnumerable
        Private ReadOnly Host As DTE2
        Private ReadOnly ToolWindows As New List(Of Window)

        Friend Sub New(ByVal Host As DTE2)
            Me.Host = Host
        End Sub

        ''' <summary>Makes a tool window: a form hosting a new instance of the add-in's control.</summary>
        Public Function CreateToolWindow2(ByVal Addin As AddIn, ByVal Assembly As String, ByVal [Class] As String, ByVal Caption As String, ByVal GuidPosition As String, ByRef ControlObject As Object) As Window
            ' GuidPosition is ignored and each call makes a new undocked form, while Visual Studio
            ' uses that GUID to identify the tool window and restore its place.
            Dim Code As Reflection.Assembly = Array.Find(AppDomain.CurrentDomain.GetAssemblies(), Function(a) Not TypeOf a Is Reflection.Emit.AssemblyBuilder AndAlso a.Location = Assembly)
            If Code Is Nothing Then Code = Reflection.Assembly.LoadFrom(Assembly)
            Dim Hosted As Control = CType(Code.CreateInstance([Class]), Control)
            Dim Frame As New Form
            Frame.FormBorderStyle = FormBorderStyle.SizableToolWindow
            Frame.StartPosition = FormStartPosition.Manual
            ' Closing a tool window hides it; the add-in's command shows it again.
            AddHandler Frame.FormClosing, Sub(sender, e)
                                              e.Cancel = True
                                              Frame.Hide()
                                          End Sub
            Hosted.Dock = DockStyle.Fill
            Frame.Controls.Add(Hosted)
            ControlObject = Hosted
            Dim Created As New Window(Host, Caption, Nothing, Frame)
            ToolWindows.Add(Created)
            Return Created
        End Function

        ''' <summary>The tool windows, then the windows of the open documents.</summary>
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim All As New List(Of Window)(ToolWindows)
            For Each Doc As Document In Host.Documents
                All.Add(Doc.Window)
            Next
            Return All.GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' The open solution: its .sln file lists the projects (a project file, or the folder of a web
    ''' site). Projects and items come from the host's templates: a template adds its files, empty.
    ''' </summary>
    Public Class Solution2
        Friend ReadOnly Host As DTE2
        Private ReadOnly _Projects As New Projects
        Private _FullName As String = String.Empty

        Friend Sub New(ByVal Host As DTE2)
            Me.Host = Host
        End Sub

        Public ReadOnly Property FullName() As String
            Get
                Return _FullName
            End Get
        End Property

        Public ReadOnly Property Projects() As Projects
            Get
                Return _Projects
            End Get
        End Property

        Public ReadOnly Property DTE() As _DTE
            Get
                Return Host
            End Get
        End Property

        ''' <summary>Closes the open solution and starts an empty one at Destination\Name.sln.</summary>
        Public Sub Create(ByVal Destination As String, ByVal Name As String)
            Directory.CreateDirectory(Project.FullPath(Destination))
            _Projects.List.Clear()
            Host.ExecuteCommand("Window.CloseAllDocuments")
            _FullName = Path.Combine(Project.FullPath(Destination), Name & ".sln")
        End Sub

        Public Sub SaveAs(ByVal FileName As String)
            FileName = Project.FullPath(FileName)
            If Path.GetExtension(FileName) <> ".sln" Then FileName &= ".sln"
            Dim Sln As New Text.StringBuilder
            Sln.AppendLine("Microsoft Visual Studio Solution File, Format Version 9.00")
            For Each p As Project In _Projects
                If p.FileName Is Nothing Then
                    Sln.AppendLine("Project(""{E24C65DC-7377-472B-9ABA-BC803B73C61A}"") = """ & p.Name & """, """ & p.Directory & """, """ & p.Guid & """")
                    Sln.AppendLine(vbTab & "ProjectSection(WebsiteProperties) = preProject")
                    Sln.AppendLine(vbTab & vbTab & "ProjectReferences = """ & String.Concat(p.ProjectReferences.ConvertAll(Function(r) r.Guid & "|" & r.Name & ".dll;").ToArray()) & """")
                    Sln.AppendLine(vbTab & "EndProjectSection")
                Else
                    Dim Kind As String = If(p.FileName.EndsWith(".csproj"), "{FAE04EC0-301F-11D3-BF4B-00C04F79EFBC}", "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}")
                    Sln.AppendLine("Project(""" & Kind & """) = """ & p.Name & """, """ & Project.Relative(Path.GetDirectoryName(FileName), p.FileName) & """, """ & p.Guid & """")
                End If
                Sln.AppendLine("EndProject")
            Next
            File.WriteAllText(FileName, Sln.ToString)
            _FullName = FileName
        End Sub

        ''' <summary>Opens a .sln file with its projects in place of the open solution.</summary>
        Public Sub Open(ByVal FileName As String)
            FileName = Project.FullPath(FileName)
            _Projects.List.Clear()
            Host.ExecuteCommand("Window.CloseAllDocuments")
            For Each Line As String In File.ReadAllLines(FileName)
                Dim Entry As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(Line, "^Project\(""[^""]*""\) = ""[^""]*"", ""([^""]*)"", ""([^""]*)""")
                If Entry.Success Then _Projects.List.Add(Project.Load(Me, Path.Combine(Path.GetDirectoryName(FileName), Entry.Groups(1).Value), Entry.Groups(2).Value))
            Next
            For Each p As Project In _Projects
                p.LoadReferences()
            Next
            _FullName = FileName
        End Sub

        ''' <summary>
        ''' Adds a project from a project template: a class library (Class1), a Windows application
        ''' (Form1) or, for a Web template, a web site (Default.aspx and its code file). An http://
        ''' destination is a folder under WebRoot.
        ''' </summary>
        Public Function AddFromTemplate(ByVal FileName As String, ByVal Destination As String, ByVal ProjectName As String, Optional ByVal Exclusive As Boolean = False) As Project
            Dim CSharp As Boolean = FileName.Contains("CSharp")
            Dim Ext As String = If(CSharp, ".cs", ".vb")
            Dim Web As Boolean = FileName.Replace("/", "\").Contains("\Web\")
            If Destination.Contains("://") Then Destination = Path.Combine(Host.WebRoot, New Uri(Destination).AbsolutePath.Trim("/"c))
            Destination = Project.FullPath(Destination)
            ' Exclusive is ignored: the project always joins the open solution, whereas Visual
            ' Studio closes the current solution first when it is True.
            Dim Added As New Project(Me, Destination, If(Web, Nothing, Path.Combine(Destination, ProjectName & If(CSharp, ".csproj", ".vbproj"))), CSharp)
            _Projects.List.Add(Added)
            ' The template file is never read; only its name picks the files, and any name other
            ' than the two below gives a web site's Default.aspx pair.
            Select Case Path.GetFileName(FileName.Replace("/", "\"))
                Case "ClassLibrary.zip"
                    Added.ProjectItems.AddFromTemplate("Class.zip", "Class1" & Ext)
                Case "WindowsApplication.zip"
                    Added.ProjectItems.AddFromTemplate("Form.zip", "Form1" & Ext)
                Case Else
                    Added.ProjectItems.AddFromTemplate("WebForm.zip", "Default.aspx")
                    Added.ProjectItems.AddFromTemplate("Class.zip", "Default.aspx" & Ext)
            End Select
            Added.Save()
            Return Added
        End Function

        Public Function GetProjectTemplate(ByVal TemplateName As String, ByVal Language As String) As String
            ' Only a relative path is built and no file is looked up, whereas Visual Studio
            ' returns the full path of the installed template file.
            Return "ProjectTemplates\" & Language & "\" & TemplateName
        End Function

        Public Function GetProjectItemTemplate(ByVal TemplateName As String, ByVal Language As String) As String
            ' Likewise only a relative path, where Visual Studio gives the full path of the item
            ' template file.
            Return "ItemTemplates\" & Language & "\" & TemplateName
        End Function

        ''' <summary>The first item of any project with that file name.</summary>
        Public Function FindProjectItem(ByVal FileName As String) As ProjectItem
            Return Find(Function(i) String.Compare(i.Name, FileName, True) = 0)
        End Function

        Friend Function FindItemByPath(ByVal FullPath As String) As ProjectItem
            Return Find(Function(i) String.Compare(i.Path, FullPath, True) = 0)
        End Function

        Private Function Find(ByVal Match As Predicate(Of ProjectItem)) As ProjectItem
            Dim Pending As New Queue(Of ProjectItems)
            For Each p As Project In _Projects
                Pending.Enqueue(p.ProjectItems)
            Next
            While Pending.Count > 0
                For Each i As ProjectItem In Pending.Dequeue()
                    If Match(i) Then Return i
                    Pending.Enqueue(i.ProjectItems)
                Next
            End While
            Return Nothing
        End Function
    End Class

End Namespace

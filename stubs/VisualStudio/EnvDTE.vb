' Stand-in for Visual Studio's automation model (EnvDTE): commands, windows, add-ins and the
' command target an add-in implements. Visual Studio itself is not rebuilt; this host keeps its
' state in memory and on disk. Only the members that the add-in and its host call.
Imports System.Windows.Forms

Namespace EnvDTE

    <Flags()> Public Enum vsCommandStatus
        vsCommandStatusUnsupported = 0
        vsCommandStatusSupported = 1
        vsCommandStatusEnabled = 2
    End Enum

    Public Enum vsCommandStatusTextWanted
        vsCommandStatusTextWantedNone = 0
    End Enum

    Public Enum vsCommandExecOption
        vsCommandExecOptionDoDefault = 0
    End Enum

    <Flags()> Public Enum vsFindOptions
        vsFindOptionsNone = 0
        vsFindOptionsFromStart = 256
        vsFindOptionsMatchInHiddenText = 512
        vsFindOptionsWildcards = 4096
    End Enum

    Public Enum vsWhitespaceOptions
        vsWhitespaceOptionsVertical = 1
    End Enum

    Public NotInheritable Class Constants
        Public Const vsViewKindPrimary As String = "{00000000-0000-0000-0000-000000000000}"
        Public Const vsProjectItemKindPhysicalFolder As String = "{6BB5F8EF-4483-11D3-8BCF-00C04F8EC28C}"
    End Class

    Public Interface IDTCommandTarget
        Sub QueryStatus(ByVal CmdName As String, ByVal NeededText As vsCommandStatusTextWanted, ByRef StatusOption As vsCommandStatus, ByRef CommandText As Object)
        Sub Exec(ByVal CmdName As String, ByVal ExecuteOption As vsCommandExecOption, ByRef VariantIn As Object, ByRef VariantOut As Object, ByRef Handled As Boolean)
    End Interface

    ''' <summary>The loaded add-in as the host knows it: its ProgID and its instance.</summary>
    Public Class AddIn
        Friend ReadOnly ProgID As String
        Friend ReadOnly Instance As Object

        Public Sub New(ByVal ProgID As String, ByVal Instance As Object)
            Me.ProgID = ProgID
            Me.Instance = Instance
        End Sub
    End Class

    ''' <summary>A named command; the host routes its execution to the add-in's IDTCommandTarget.</summary>
    Public Class Command
        Friend ReadOnly Name As String
        Friend ReadOnly Owner As AddIn
        Private ReadOnly ButtonText As String

        Friend Sub New(ByVal Name As String, ByVal Owner As AddIn, ByVal ButtonText As String)
            Me.Name = Name
            Me.Owner = Owner
            Me.ButtonText = ButtonText
        End Sub

        Public Function AddControl(ByVal Owner As Object, Optional ByVal Position As Integer = 1) As Object
            Dim Control As New Microsoft.VisualStudio.CommandBars.CommandBarControl(ButtonText, Microsoft.VisualStudio.CommandBars.MsoControlType.msoControlButton, Name)
            CType(Owner, Microsoft.VisualStudio.CommandBars.CommandBar).Controls.Insert(Control, Position)
            Return Control
        End Function
    End Class

    Public Class ItemOperations
        Private ReadOnly Host As EnvDTE80.DTE2

        Friend Sub New(ByVal Host As EnvDTE80.DTE2)
            Me.Host = Host
        End Sub

        ''' <summary>Opens a file in the editor and makes it the active document.</summary>
        Public Function OpenFile(ByVal FileName As String, Optional ByVal ViewKind As String = Constants.vsViewKindPrimary) As Window
            Dim Doc As Document = Host.OpenDocument(Path.GetFullPath(FileName), Host.Solution.FindItemByPath(Path.GetFullPath(FileName)))
            Doc.Activate()
            Return Doc.Window
        End Function
    End Class

    ''' <summary>A tool window is a form hosting its control; a document window shows one document.</summary>
    Public Class Window
        Private ReadOnly Host As EnvDTE80.DTE2
        Private ReadOnly _Caption As String
        Friend ReadOnly Form As Form
        Friend ReadOnly Doc As Document

        Friend Sub New(ByVal Host As EnvDTE80.DTE2, ByVal Caption As String, ByVal Doc As Document, Optional ByVal Form As Form = Nothing)
            Me.Host = Host
            _Caption = Caption
            Me.Doc = Doc
            Me.Form = Form
            If Form IsNot Nothing Then Form.Text = Caption
        End Sub

        Public ReadOnly Property Caption() As String
            Get
                Return _Caption
            End Get
        End Property

        Public Sub Activate()
            If Doc IsNot Nothing Then Doc.Activate()
            If Form IsNot Nothing AndAlso Form.Visible Then Form.Activate()
        End Sub

        Public Property Visible() As Boolean
            Get
                Return Form Is Nothing OrElse Form.Visible
            End Get
            Set(ByVal Value As Boolean)
                ' Documents are kept as text by the host; only tool windows and the main window show.
                If Form IsNot Nothing Then Form.Visible = Value
            End Set
        End Property

        Public Property Width() As Integer
            Get
                Return If(Form Is Nothing, 0, Form.Width)
            End Get
            Set(ByVal Value As Integer)
                If Form IsNot Nothing Then Form.Width = Value
            End Set
        End Property

        Public Property Height() As Integer
            Get
                Return If(Form Is Nothing, 0, Form.Height)
            End Get
            Set(ByVal Value As Integer)
                If Form IsNot Nothing Then Form.Height = Value
            End Set
        End Property

        Public Property Left() As Integer
            Get
                Return If(Form Is Nothing, 0, Form.Left)
            End Get
            Set(ByVal Value As Integer)
                If Form IsNot Nothing Then Form.Left = Value
            End Set
        End Property

        Public Property Top() As Integer
            Get
                Return If(Form Is Nothing, 0, Form.Top)
            End Get
            Set(ByVal Value As Integer)
                If Form IsNot Nothing Then Form.Top = Value
            End Set
        End Property
    End Class

    ''' <summary>The host's command dispatch and the projects selected in its solution explorer.</summary>
    Public Class _DTE
        Friend ActiveDoc As Document
        Friend ReadOnly Documents As New List(Of Document)
        Friend ReadOnly NamedCommands As New List(Of Command)

        ''' <summary>
        ''' Runs a built-in command or an add-in's named command. An add-in command runs only when
        ''' its QueryStatus reports it enabled; an unknown name throws, as in the host.
        ''' </summary>
        Public Sub ExecuteCommand(ByVal CommandName As String, Optional ByVal CommandArgs As String = "")
            CommandName = CommandName.Trim
            Select Case CommandName
                Case "View.ViewCode"
                    ' The code file of a page (Page.aspx.vb beside Page.aspx) takes over the editor.
                    SwitchView(ActiveDoc.Path & ".vb")
                    SwitchView(ActiveDoc.Path & ".cs")
                Case "View.ViewMarkup", "View.ViewDesigner"
                    SwitchView(Path.ChangeExtension(ActiveDoc.Path, Nothing))
                Case "Edit.CollapsetoDefinitions", "Edit.StopOutlining"
                    ' Outlining only changes the view; the text is the same.
                Case "Window.CloseAllDocuments"
                    Documents.Clear()
                    ActiveDoc = Nothing
                Case "Build.RebuildSolution"
                    ' The compilers are not part of the host: nothing is built.
                Case Else
                    Dim Target As Command = NamedCommands.Find(Function(c) c.Name = CommandName)
                    If Target Is Nothing Then Throw New ArgumentException("Command """ & CommandName & """ is not available.")
                    Dim AddIn As IDTCommandTarget = CType(Target.Owner.Instance, IDTCommandTarget)
                    Dim Status As vsCommandStatus = vsCommandStatus.vsCommandStatusUnsupported
                    AddIn.QueryStatus(CommandName, vsCommandStatusTextWanted.vsCommandStatusTextWantedNone, Status, Nothing)
                    If (Status And vsCommandStatus.vsCommandStatusEnabled) = 0 Then Throw New ArgumentException("Command """ & CommandName & """ is not available.")
                    AddIn.Exec(CommandName, vsCommandExecOption.vsCommandExecOptionDoDefault, CObj(CommandArgs), Nothing, False)
            End Select
        End Sub

        ''' <summary>Makes the other view of a page or form active when its file is there.</summary>
        Private Sub SwitchView(ByVal OtherFile As String)
            If ActiveDoc Is Nothing OrElse Not File.Exists(OtherFile) OrElse Path.GetExtension(OtherFile) = String.Empty Then Exit Sub
            Dim Solution As EnvDTE80.Solution2 = CType(Me, EnvDTE80.DTE2).Solution
            CType(Me, EnvDTE80.DTE2).OpenDocument(OtherFile, Solution.FindItemByPath(OtherFile)).Activate()
        End Sub

        ''' <summary>The project of the active document, else the first project.</summary>
        Public ReadOnly Property ActiveSolutionProjects() As Object
            Get
                Dim Selected As New List(Of Object)
                Dim Projects As Projects = CType(Me, EnvDTE80.DTE2).Solution.Projects
                If ActiveDoc IsNot Nothing AndAlso ActiveDoc.Item IsNot Nothing Then
                    Selected.Add(ActiveDoc.Item.ContainingProject)
                ElseIf Projects.Count > 0 Then
                    Selected.Add(Projects.Item(1))
                End If
                Return Selected.ToArray()
            End Get
        End Property

        ''' <summary>Ends the host: its windows go.</summary>
        Public Sub Quit()
            For Each w As Window In CType(Me, EnvDTE80.DTE2).Windows
                If w.Form IsNot Nothing Then w.Form.Dispose()
            Next
            CType(Me, EnvDTE80.DTE2).MainWindow.Form.Close()
        End Sub
    End Class

End Namespace

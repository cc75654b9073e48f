' Hooks a code generator into the Visual Studio automation model. On connection it stores the host
' and add-in objects, registers two named commands on menus and toolbars, and creates a dockable
' tree tool window. The host then calls QueryStatus to enable the commands and Exec to run them.
' One command shows the tool window by matching its caption. The other reads tag values such as
' <datasource>, <project> and <class> from the active document and calls the generator chosen by
' the <class> value, in Visual Basic or C# depending on the active file's extension.
Option Strict Off
Option Explicit On

Imports System
Imports EnvDTE
Imports EnvDTE80
Imports Extensibility
Imports Microsoft.VisualStudio.CommandBars
Imports System.IO

''' <summary>
''' Implements IDTExtensibility2 for the load and unload events, and IDTCommandTarget so the host
''' sends the two named commands back to QueryStatus and Exec.
''' </summary>
Public Class Connect
    Implements Extensibility.IDTExtensibility2
    Implements IDTCommandTarget

    ''' <summary>
    ''' Host and add-in objects kept by this instance. LoadMenu reads the menu bar through
    ''' _applicationObject, while the other members use ApplicationObject and
    ''' GlobalModule.AddInInstance.
    ''' </summary>
    Private _applicationObject As DTE2
    Private _addInInstance As AddIn

    Public Sub OnConnection(ByVal application As Object, _
                            ByVal connectMode As Extensibility.ext_ConnectMode, _
                            ByVal addInInst As Object, _
                            ByRef custom As Array) _
                            Implements IDTExtensibility2.OnConnection

        ' Both the instance fields and GlobalModule get the host and add-in objects before any
        ' menu or window work, because LoadMenu and LoadToolWindow read them.
        _applicationObject = CType(application, DTE2)
        _addInInstance = CType(addInInst, AddIn)
        GlobalModule.ApplicationObject = CType(application, DTE2)
        GlobalModule.AddInInstance = CType(addInInst, AddIn)

        ' LoadMenu runs first. An exception from it, or from LoadToolWindow, is caught here and
        ' dropped. If LoadMenu throws, the tool window is not created and the add-in still
        ' connects without an error.
        Try
            LoadMenu()
            LoadToolWindow()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Disconnect, add-in update, startup-complete and shutdown events need no work here. The
    ''' commands and the tool window are set up only in OnConnection.
    ''' </summary>
    Public Sub OnDisconnection(ByVal disconnectMode As Extensibility.ext_DisconnectMode, _
                               ByRef custom As Array) Implements IDTExtensibility2.OnDisconnection
    End Sub

    Public Sub OnAddInsUpdate(ByRef custom As Array) Implements IDTExtensibility2.OnAddInsUpdate
    End Sub

    Public Sub OnStartupComplete(ByRef custom As Array) Implements IDTExtensibility2.OnStartupComplete
    End Sub

    Public Sub OnBeginShutdown(ByRef custom As Array) Implements IDTExtensibility2.OnBeginShutdown
    End Sub

    ''' <summary>
    ''' Called by the host to decide whether each command is enabled. Only the request with no text
    ''' wanted is answered. For any other neededText value, status is left as it was passed in.
    ''' </summary>
    Public Sub QueryStatus(ByVal commandName As String, _
                           ByVal neededText As EnvDTE.vsCommandStatusTextWanted, _
                           ByRef status As EnvDTE.vsCommandStatus, _
                           ByRef commandText As Object) Implements EnvDTE.IDTCommandTarget.QueryStatus

        If neededText = EnvDTE.vsCommandStatusTextWanted.vsCommandStatusTextWantedNone Then
            ' The full command name is "FenteDorAddin.Connect." followed by the short name
            ' given to AddNamedCommand2 in LoadMenu. Renaming either side stops the command
            ' from being recognised.
            If commandName = "FenteDorAddin.Connect.FenteDorMainMenu" Then
                ' Supported and Enabled are separate flag bits, 1 and 2, so their sum 3 equals
                ' combining them with Or. The CType turns the Integer sum back into the enum.
                status = CType(vsCommandStatus.vsCommandStatusEnabled + vsCommandStatus.vsCommandStatusSupported, vsCommandStatus)
                Return
            ElseIf commandName = "FenteDorAddin.Connect.FenteDorWindowMenu" Then
                status = CType(vsCommandStatus.vsCommandStatusEnabled + vsCommandStatus.vsCommandStatusSupported, vsCommandStatus)
                Return
            Else
                ' Any command name other than the two registered ones is reported as unsupported.
                status = vsCommandStatus.vsCommandStatusUnsupported
                Return
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs a command when the host invokes it. handled starts False and is set True only for the
    ''' two known names under the default execute option, so other names and other options fall
    ''' through unhandled.
    ''' </summary>
    Public Sub Exec(ByVal commandName As String, _
                    ByVal executeOption As vsCommandExecOption, _
                    ByRef varIn As Object, _
                    ByRef varOut As Object, _
                    ByRef handled As Boolean) Implements EnvDTE.IDTCommandTarget.Exec
        Dim myWindow As EnvDTE.Window

        handled = False
        ' Only the default execute option runs a command. Other options, such as a help request,
        ' leave handled False.
        If executeOption = vsCommandExecOption.vsCommandExecOptionDoDefault Then
            If commandName = "FenteDorAddin.Connect.FenteDorMainMenu" Then
                ' Scans every host window for the caption given in LoadToolWindow. The loop does
                ' not stop at the first match, so each window with that caption is made visible
                ' and activated. If no such window exists, nothing is shown but the command is
                ' still reported as handled.
                For Each myWindow In GlobalModule.ApplicationObject.Windows
                    If myWindow.Caption = "FenteDor Explorer" Then
                        myWindow.Activate()
                        myWindow.Visible = True
                        myWindow.Activate()
                    End If
                Next

                handled = True
                Return
            End If
            If commandName = "FenteDorAddin.Connect.FenteDorWindowMenu" Then
                ' Re-Generate, from the code window context menu, rebuilds code from the tags in
                ' the active document.
                GenerateCode()
                handled = True
                Return
            End If
        End If
    End Sub

    ''' <summary>
    ''' Registers the two commands and places their controls. The Tools menu is found by its
    ''' internal name "Tools" and then looked up again under its localized caption, because the menu
    ''' bar's Controls collection is indexed by the caption shown to the user, which differs in
    ''' non-English installs.
    ''' </summary>
    Private Sub LoadMenu()
        ' We have to get a command and add a menu to it
        Dim commands As Commands2
        ' Commands2 is needed for AddNamedCommand2, which takes the style and control-type
        ' arguments used below.
        commands = CType(ApplicationObject.Commands, Commands2)

        Dim oCommandBars As CommandBars
        Dim oFenteDorMenuStandardControl As CommandBar
        Dim oToolsMenuLocal As String
        Dim oCBTools As CommandBarPopup
        Try
            ' If the menu bar or its controls cannot be read, the Catch below falls back to the
            ' English caption "Tools".
            Dim oMenuBar As CommandBar = _applicationObject.CommandBars.Item("MenuBar")
            Dim oFenteDorMenuMenuBarControl As CommandBarControl
            Dim oFenteDorMenuTools As CommandBarPopup
            Dim oMenuBarComponent As CommandBar

            'Find "Tools"
            For Each oFenteDorMenuMenuBarControl In oMenuBar.Controls
                ' Only popup controls carry a child CommandBar, so the cast is made only for them.
                ' The first popup whose bar is named "Tools" is used.
                If oFenteDorMenuMenuBarControl.Type = MsoControlType.msoControlPopup Then
                    oFenteDorMenuTools = CType(oFenteDorMenuMenuBarControl, CommandBarPopup)

                    If oFenteDorMenuTools.CommandBar.Name = "Tools" Then
                        oMenuBarComponent = oFenteDorMenuTools.CommandBar
                        Exit For
                    End If
                End If
            Next

            ' Get the localized name of Tools for use as a handle in finding its
            ' commandbar, more portable
            If Not oMenuBarComponent Is Nothing Then
                ' Reached only when a popup named "Tools" was found. Otherwise oMenuBarComponent
                ' stays Nothing and the English caption is used.
                oToolsMenuLocal = oMenuBarComponent.NameLocal
            Else
                'Just assume Tools if we can't get at the alias
                oToolsMenuLocal = "Tools"
            End If
        Catch ex As Exception
            oToolsMenuLocal = "Tools"
        End Try

        ' This lookup is outside both Try blocks. A failure here reaches the Try in OnConnection,
        ' so neither command is registered and LoadToolWindow is skipped.
        oCommandBars = CType(ApplicationObject.CommandBars, CommandBars)
        oCBTools = CType(oCommandBars.Item("MenuBar").Controls(oToolsMenuLocal), CommandBarPopup)
        Dim NewCommand As Command
        ' Any exception in this block ends registration silently. If the first command fails, the
        ' Code Window command is not added either, and any placements already made stay in place.
        Try
            ' The button text is "FenteDor" and the tooltip is "FenteDor Code Generator". With the
            ' MSOButton argument True, 630 is read as a built-in Office image ID rather than a
            ' resource ID. The status passed in matches what QueryStatus reports for this command.
            NewCommand = commands.AddNamedCommand2(GlobalModule.AddInInstance, "FenteDorMainMenu", "FenteDor", "FenteDor Code Generator", True, 630, Nothing, vsCommandStatus.vsCommandStatusSupported + vsCommandStatus.vsCommandStatusEnabled, EnvDTE80.vsCommandStyle.vsCommandStylePictAndText, EnvDTE80.vsCommandControlType.vsCommandControlTypeButton)
            'Add the command as a child of the menu
            NewCommand.AddControl(oCBTools.CommandBar, 1)

            ' Position 1 above puts the item at the top of the Tools menu. On the Standard,
            ' Project and Solution bars, Controls.Count + 1 appends after the last existing
            ' control: a bar with 12 controls gets it at position 13.
            oFenteDorMenuStandardControl = oCommandBars("Standard")
            NewCommand.AddControl(oFenteDorMenuStandardControl, oFenteDorMenuStandardControl.Controls.Count + 1)
            oFenteDorMenuStandardControl = oCommandBars("Project")
            NewCommand.AddControl(oFenteDorMenuStandardControl, oFenteDorMenuStandardControl.Controls.Count + 1)
            oFenteDorMenuStandardControl = oCommandBars("Solution")
            NewCommand.AddControl(oFenteDorMenuStandardControl, oFenteDorMenuStandardControl.Controls.Count + 1)

            ' The Code Window context bar is fetched first, then NewCommand is reused for the
            ' second command. After this point, NewCommand no longer refers to the main-menu
            ' command.
            oFenteDorMenuStandardControl = oCommandBars("Code Window")
            ' Registers the Re-Generate command that Exec maps to GenerateCode. It is placed only
            ' on the code editor's context menu.
            NewCommand = commands.AddNamedCommand2(GlobalModule.AddInInstance, "FenteDorWindowMenu", "Re-Generate", "FenteDor Code Generator", True, 630, Nothing, vsCommandStatus.vsCommandStatusSupported + vsCommandStatus.vsCommandStatusEnabled, EnvDTE80.vsCommandStyle.vsCommandStylePictAndText, EnvDTE80.vsCommandControlType.vsCommandControlTypeButton)
            NewCommand.AddControl(oFenteDorMenuStandardControl, oFenteDorMenuStandardControl.Controls.Count + 1)
        Catch e As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Creates the dockable tool window that hosts TreeViewUserControl from this same assembly,
    ''' fills its tree, then shows and sizes it. The caption "FenteDor Explorer" is the key Exec
    ''' uses to find this window again, so the two strings must change together.
    ''' </summary>
    Private Sub LoadToolWindow()
        Dim objInstance As Object = Nothing
        Dim oAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        ' ClassName must be the namespace-qualified name of the control inside the assembly at
        ' oAssembly.Location, which CreateToolWindow2 loads to create the control.
        Dim ClassName As String = "FenteDorAddin.TreeViewUserControl"
        Dim sGuid As String
        Dim sRefGuid As String

        sRefGuid = "{" & Guid.NewGuid.ToString & "}"
        ' Guid.ToString gives the hyphenated form without braces, so braces are added around it. A
        ' new GUID is made on each load, so the tool window gets a different identity in each
        ' session.
        sGuid = "{" & Guid.NewGuid.ToString & "}"
        Dim TreeViewUserControlToolBitmap As String = GetResourceDirectory()

        'create only one window instance throughout the VS session
        Dim win As EnvDTE.Window = CType(ApplicationObject.Windows, Windows2).CreateToolWindow2(GlobalModule.AddInInstance, _
                                                                               oAssembly.Location, _
                                                                               ClassName, _
                                                                               "FenteDor Explorer", _
                                                                               sGuid, _
                                                                               objInstance)
        'pass variables to user control
        If Not (objInstance Is Nothing) Then
            ' objInstance receives the control created by CreateToolWindow2. When it comes back
            ' Nothing, this block is skipped, but the window below is still shown and sized.
            Dim tvuc As TreeViewUserControl = CType(objInstance, TreeViewUserControl)
            'Note: Tag property holds value of templates folder 
            tvuc.trrwDataSources.Tag = "Projects"
            tvuc.LoadTree(Enumeration.ContentTypeEnum.Command)
        End If

        ' The window is made visible before its size and position are set: 200 wide, 400 high,
        ' with its top-left corner at 100, 100.
        win.Visible = True
        win.Width = 200
        win.Height = 400
        win.Left = 100
        win.Top = 100
    End Sub

    ''' <summary>
    ''' Returns True when the text "FenteDor Information" occurs in the active document. The search
    ''' starts at the top of the document regardless of the caret. On a match, FindPattern moves the
    ''' selection to it, so the caret changes as a side effect.
    ''' </summary>
    Private Function IsFenteDor() As Boolean
        Dim StartText As String = "FenteDor Information"
        Dim CodeForXml As TextSelection
        CodeForXml = ApplicationObject.ActiveDocument.Selection
        Return CodeForXml.FindPattern(StartText, vsFindOptions.vsFindOptionsFromStart)
    End Function

    ''' <summary>
    ''' Reads five tag values from the active document and calls one generator chosen by the
    ''' &lt;class&gt; value. Each value is taken from the first line containing its opening tag: the
    ''' characters after the first '&gt;' on that line, up to the next '&lt;'. A missing tag leaves
    ''' its variable as String.Empty. The searches move the document's selection and caret.
    ''' </summary>
    Private Sub GenerateCode()
        Dim objTextSel As TextSelection = ApplicationObject.ActiveDocument.Selection
        Dim strCode As String = String.Empty
        Dim strTarget As String = String.Empty
        Dim strIsChild As String = String.Empty
        Dim strName As String = String.Empty
        Dim strProject As String = String.Empty
        ' Anything that throws inside this Try, such as an active document with no project item or
        ' a failing generator, ends the method silently in the empty Catch at the end.
        Try
            'Find the first instance of datasource text
            objTextSel.StartOfDocument()
            If objTextSel.FindText("<datasource>", vsFindOptions.vsFindOptionsMatchInHiddenText) Then
                objTextSel.SelectLine()
                If Not (objTextSel.Text = String.Empty) Then
                    ' Example: the line "  <datasource>Customer</datasource>" gives index 13, the
                    ' '>' that closes the opening tag. Copying stops at the '<' of the closing
                    ' tag, so strCode becomes "Customer". An empty element,
                    ' "<datasource></datasource>", gives String.Empty. If another '>' comes
                    ' earlier on the same line, that earlier one is used instead.
                    Dim index As Integer = objTextSel.Text.IndexOf(">")
                    For i As Integer = index + 1 To objTextSel.Text.Length - 1
                        If objTextSel.Text.Chars(i) = "<" Then
                            Exit For
                        Else
                            strCode = strCode & objTextSel.Text.Chars(i)
                        End If
                    Next
                End If
            End If
            'Find the first instance of project text
            objTextSel.StartOfDocument()
            If objTextSel.FindText("<project>", vsFindOptions.vsFindOptionsMatchInHiddenText) Then
                objTextSel.SelectLine()
                If Not (objTextSel.Text = String.Empty) Then
                    ' strProject selects the project folder through GetProjectDirectory. The
                    ' targets that use GetProjectsDirectory further down ignore it.
                    Dim index As Integer = objTextSel.Text.IndexOf(">")

                    For i As Integer = index + 1 To objTextSel.Text.Length - 1
                        If objTextSel.Text.Chars(i) = "<" Then
                            Exit For
                        Else
                            strProject = strProject & objTextSel.Text.Chars(i)
                        End If
                    Next
                End If
            End If

            'Find the first instance of the class text 
            objTextSel.StartOfDocument()
            ' Unlike the two searches above, <class>, <ischild> and <name> are found without
            ' vsFindOptionsMatchInHiddenText, so these searches look only at text not hidden by
            ' outlining.
            If objTextSel.FindText("<class>", vsFindOptions.vsFindOptionsNone) Then
                objTextSel.SelectLine()
                If Not (objTextSel.Text = String.Empty) Then
                    Dim index As Integer = objTextSel.Text.IndexOf(">")

                    For i As Integer = index + 1 To objTextSel.Text.Length - 1
                        If objTextSel.Text.Chars(i) = "<" Then
                            Exit For
                        Else
                            strTarget = strTarget & objTextSel.Text.Chars(i)
                        End If
                    Next
                End If
            End If
            'Find the first instance of the <ischild> tag
            objTextSel.StartOfDocument()
            ' strIsChild matters only for BLClass, where exactly "True" selects the child form.
            ' Any other text, including "true", counts as not a child.
            If objTextSel.FindText("<ischild>", vsFindOptions.vsFindOptionsNone) Then
                'Get the first instance of the <ischild> tag value	
                objTextSel.SelectLine()
                If Not (objTextSel.Text = String.Empty) Then
                    Dim index As Integer = objTextSel.Text.IndexOf(">")

                    For i As Integer = index + 1 To objTextSel.Text.Length - 1
                        If objTextSel.Text.Chars(i) = "<" Then
                            Exit For
                        Else
                            strIsChild = strIsChild & objTextSel.Text.Chars(i)
                        End If
                    Next
                End If
            End If

            'Find the first instance of the <name> tag
            objTextSel.StartOfDocument()
            ' strName is passed on only by the BLChildCollectionClass branch.
            If objTextSel.FindText("<name>", vsFindOptions.vsFindOptionsNone) Then
                'Get the first instance of the <name> tag value	
                objTextSel.SelectLine()
                If Not (objTextSel.Text = String.Empty) Then
                    Dim index As Integer = objTextSel.Text.IndexOf(">")

                    For i As Integer = index + 1 To objTextSel.Text.Length - 1
                        If objTextSel.Text.Chars(i) = "<" Then
                            Exit For
                        Else
                            strName = strName & objTextSel.Text.Chars(i)
                        End If
                    Next
                End If
            End If

            ' Each branch below follows one pattern. It builds the XML definition path from a
            ' folder and strCode, sets ProjExt and FileExt from the active file's extension, calls
            ' the matching generator, then returns, so at most one generator runs. A <class> value
            ' that matches no branch does nothing.
            Dim strDataEntryPath As String
            Dim strLoginPath As String
            Dim strDataEntryChildPath As String
            Dim strLookupPath As String
            Dim strMiscellaneousPath As String

            If strTarget = "BLClass" Then
                ' Example: with strProject "Sales" and strCode "Customer", the path is
                ' GetProjectDirectory("Sales") followed by "\DataEntry\Customer.xml".
                strDataEntryPath = GetProjectDirectory(strProject) & "\DataEntry\" & strCode & ".xml"
                ' String.Compare here is case-sensitive, so only an item name ending exactly in
                ' ".vb" selects Visual Basic. "Form1.VB", a ".cs" file or any other extension all
                ' go to the C# branch.
                If String.Compare(System.IO.Path.GetExtension(ApplicationObject.ActiveDocument.ProjectItem.Name), ".vb") = 0 Then
                    ' ProjExt and FileExt are assigned before the generator call in every branch.
                    ' They are not passed as arguments.
                    ProjExt = "VisualBasic"
                    FileExt = ".vb"

                    ' The project name passed on comes from the project containing the active
                    ' file, not from strProject. The child flag is the last argument.
                    If Not (strIsChild = String.Empty) AndAlso strIsChild = "True" Then
                        GenerateBLClass(strDataEntryPath, ApplicationObject.ActiveDocument.ProjectItem.ContainingProject.Name, String.Empty, "VB", True)
                    Else
                        GenerateBLClass(strDataEntryPath, ApplicationObject.ActiveDocument.ProjectItem.ContainingProject.Name, Nothing, "VB", False)
                    End If

                Else
                    ProjExt = "CSharp"
                    FileExt = ".cs"

                    If Not (strIsChild = String.Empty) AndAlso strIsChild = "True" Then
                        GenerateBLClass(strDataEntryPath, ApplicationObject.ActiveDocument.ProjectItem.ContainingProject.Name, String.Empty, "CSharp", True)
                    Else
                        GenerateBLClass(strDataEntryPath, ApplicationObject.ActiveDocument.ProjectItem.ContainingProject.Name, String.Empty, "CSharp", False)
                    End If

                End If
                Return
            End If

            If strTarget = "BLIdentityClass" Then
                ' Identity, principal and login-class definitions are read from the project's
                ' Login folder instead of DataEntry.
                strLoginPath = GetProjectDirectory(strProject) & "\Login\" & strCode & ".xml"
                If String.Compare(System.IO.Path.GetExtension(ApplicationObject.ActiveDocument.ProjectItem.Name), ".vb") = 0 Then
                    ProjExt = "VisualBasic"
                    FileExt = ".vb"
                    GenerateBLIdentityClass(strLoginPath, ApplicationObject.ActiveDocument.ProjectItem.ContainingProject.Name, "VB")
                Else
                    ProjExt = "CSharp"
                    FileExt = ".cs"
                    GenerateBLIdentityClass(strLoginPath, ApplicationObject.ActiveDocument.ProjectItem.ContainingProject.Name, "CSharp")
                End If
                Return
            End If
            If strTarget = "BLPrincipalClass" Then
                strLoginPath = GetProjectDirectory(strProject) & "\Login\" & strCode & ".xml"
                If String.Compare(System.IO.Path.GetExtension(ApplicationObject.ActiveDocument.ProjectItem.Name), ".vb") = 0 Then
                    ProjExt = "VisualBasic"
                    FileExt = ".vb"
                    GenerateBLPrincipalClass(strLoginPath, ApplicationObject.ActiveDocument.ProjectItem.ContainingProject.Name, "VB")
                Else
                    ProjExt = "CSharp"
                    FileExt = ".cs"
                    GenerateBLPrincipalClass(strLoginPath, ApplicationObject.ActiveDocument.ProjectItem.ContainingProject.Name, "CSharp")
                End If
                Return
            End If
            If strTarget = "DLClass" Then
                strDataEntryPath = GetProjectDirectory(strProject) & "\DataEntry\" & strCode & ".xml"
                If String.Compare(System.IO.Path.GetExtension(ApplicationObject.ActiveDocument.ProjectItem.Name), ".vb") = 0 Then
                    ProjExt = "VisualBasic"
                    FileExt = ".vb"
                    GenerateDLClass(strDataEntryPath, ApplicationObject.ActiveDocument.ProjectItem.ContainingProject.Name, "VB")
                Else
                    ProjExt = "CSharp"
                    FileExt = ".cs"
                    GenerateDLClass(strDataEntryPath, ApplicationObject.ActiveDocument.ProjectItem.ContainingProject.Name, "CSharp")
                End If

                Return
            End If

            If strTarget = "BLChildCollectionClass" Then
                ' The child collection generator also receives strName from the <name> tag, ahead
                ' of the project name.
                strDataEntryChildPath = GetProjectDirectory(strProject) & "\DataEntry\" & strCode & ".xml"
                If String.Compare(System.IO.Path.GetExtension(ApplicationObject.ActiveDocument.ProjectItem.Name), ".vb") = 0 Then
                    ProjExt = "VisualBasic"
                    FileExt = ".vb"
                    GenerateBLChildCollectionClass(strDataEntryChildPath, strName, ApplicationObject.ActiveDocument.ProjectItem.ContainingProject.Name, "VB")
                Else
                    ProjExt = "CSharp"
                    FileExt = ".cs"
                    GenerateBLChildCollectionClass(strDataEntryChildPath, strName, ApplicationObject.ActiveDocument.ProjectItem.ContainingProject.Name, "CSharp")
                End If
                Return
            End If

            If strTarget = "DLLoginClass" Then
                strLoginPath = GetProjectDirectory(strProject) & "\Login\" & strCode & ".xml"
                If String.Compare(System.IO.Path.GetExtension(ApplicationObject.ActiveDocument.ProjectItem.Name), ".vb") = 0 Then
                    ProjExt = "VisualBasic"
                    FileExt = ".vb"
                    GenerateDLLoginClass(strLoginPath, ApplicationObject.ActiveDocument.ProjectItem.ContainingProject.Name, "VB")
                Else
                    ProjExt = "CSharp"
                    FileExt = ".cs"
                    GenerateDLLoginClass(strLoginPath, ApplicationObject.ActiveDocument.ProjectItem.ContainingProject.Name, "CSharp")
                End If

                Return
            End If


            If strTarget = "WinSearchForm" Then
                strDataEntryPath = GetProjectDirectory(strProject) & "\DataEntry\" & strCode & ".xml"
                If String.Compare(System.IO.Path.GetExtension(ApplicationObject.ActiveDocument.ProjectItem.Name), ".vb") = 0 Then
                    ProjExt = "VisualBasic"
                    FileExt = ".vb"
                    GenerateWinSearchForm(strDataEntryPath, ApplicationObject.ActiveDocument.ProjectItem.ContainingProject.Name, "VB")
                Else
                    ProjExt = "CSharp"
                    FileExt = ".cs"
                    GenerateWinSearchForm(strDataEntryPath, ApplicationObject.ActiveDocument.ProjectItem.ContainingProject.Name, "CSharp")
                End If

                Return
            End If

            If strTarget = "WinDataEntryForm" Then
                strDataEntryPath = GetProjectDirectory(strProject) & "\DataEntry\" & strCode & ".xml"
                If String.Compare(System.IO.Path.GetExtension(ApplicationObject.ActiveDocument.ProjectItem.Name), ".vb") = 0 Then
                    ProjExt = "VisualBasic"
                    FileExt = ".vb"
                    GenerateWinDataEntryForm(strDataEntryPath, ApplicationObject.ActiveDocument.ProjectItem.ContainingProject.Name, "VB")
                Else
                    ProjExt = "CSharp"
                    FileExt = ".cs"
                    GenerateWinDataEntryForm(strDataEntryPath, ApplicationObject.ActiveDocument.ProjectItem.ContainingProject.Name, "CSharp")
                End If

                Return
            End If

            If strTarget = "WebSearchForm" Then
                strDataEntryPath = GetProjectDirectory(strProject) & "\DataEntry\" & strCode & ".xml"
                If String.Compare(System.IO.Path.GetExtension(ApplicationObject.ActiveDocument.ProjectItem.Name), ".vb") = 0 Then
                    ProjExt = "VisualBasic"
                    FileExt = ".vb"
                    GenerateWebSearchForm(strDataEntryPath, ApplicationObject.ActiveDocument.ProjectItem.ContainingProject.Name, "VB")
                Else
                    ProjExt = "CSharp"
                    FileExt = ".cs"
                    GenerateWebSearchForm(strDataEntryPath, ApplicationObject.ActiveDocument.ProjectItem.ContainingProject.Name, "CSharp")
                End If

                Return
            End If

            If strTarget = "WebDataEntryForm" Then
                strDataEntryPath = GetProjectDirectory(strProject) & "\DataEntry\" & strCode & ".xml"
                If String.Compare(System.IO.Path.GetExtension(ApplicationObject.ActiveDocument.ProjectItem.Name), ".vb") = 0 Then
                    ProjExt = "VisualBasic"
                    FileExt = ".vb"
                    GenerateWebDataEntryForm(strDataEntryPath, ApplicationObject.ActiveDocument.ProjectItem.ContainingProject.Name, "VB")
                Else
                    ProjExt = "CSharp"
                    FileExt = ".cs"
                    GenerateWebDataEntryForm(strDataEntryPath, ApplicationObject.ActiveDocument.ProjectItem.ContainingProject.Name, "CSharp")
                End If

                Return
            End If

            If strTarget = "DLLookupClass" Then
                ' Lookup-class definitions come from the project's Lookup folder.
                strLookupPath = GetProjectDirectory(strProject) & "\Lookup\" & strCode & ".xml"
                If String.Compare(System.IO.Path.GetExtension(ApplicationObject.ActiveDocument.ProjectItem.Name), ".vb") = 0 Then
                    ProjExt = "VisualBasic"
                    FileExt = ".vb"
                    GenerateLookupClass(strLookupPath, ApplicationObject.ActiveDocument.ProjectItem.ContainingProject.Name, "VB")
                Else
                    ProjExt = "CSharp"
                    FileExt = ".cs"
                    GenerateLookupClass(strLookupPath, ApplicationObject.ActiveDocument.ProjectItem.ContainingProject.Name, "CSharp")
                End If

                Return
            End If

            If strTarget = "WinMainForm" Then
                ' The six targets WinMainForm, WinLoginForm, WebLoginForm, WebMasterPage,
                ' WebGlobal and WebPrintForm ignore strProject. They build the path from
                ' GetProjectsDirectory() with the folder spelled "Miscelleneous". Renaming that
                ' folder on disk without changing this string affects all six.
                strMiscellaneousPath = GetProjectsDirectory() & "\Miscelleneous\" & strCode & ".xml"
                If String.Compare(System.IO.Path.GetExtension(ApplicationObject.ActiveDocument.ProjectItem.Name), ".vb") = 0 Then
                    ProjExt = "VisualBasic"
                    FileExt = ".vb"
                    ' WinMainForm and WebMasterPage pass False as an extra third argument. The
                    ' other targets in this group pass only path, project name and language.
                    GenerateWinMainForm(strMiscellaneousPath, ApplicationObject.ActiveDocument.ProjectItem.ContainingProject.Name, False, "VB")
                Else
                    ProjExt = "CSharp"
                    FileExt = ".cs"
                    GenerateWinMainForm(strMiscellaneousPath, ApplicationObject.ActiveDocument.ProjectItem.ContainingProject.Name, False, "CSharp")
                End If

                Return
            End If

            If strTarget = "WinLoginForm" Then
                strMiscellaneousPath = GetProjectsDirectory() & "\Miscelleneous\" & strCode & ".xml"
                If String.Compare(System.IO.Path.GetExtension(ApplicationObject.ActiveDocument.ProjectItem.Name), ".vb") = 0 Then
                    ProjExt = "VisualBasic"
                    FileExt = ".vb"
                    GenerateWinLoginForm(strMiscellaneousPath, ApplicationObject.ActiveDocument.ProjectItem.ContainingProject.Name, "VB")
                Else
                    ProjExt = "CSharp"
                    FileExt = ".cs"
                    GenerateWinLoginForm(strMiscellaneousPath, ApplicationObject.ActiveDocument.ProjectItem.ContainingProject.Name, "CSharp")
                End If

                Return
            End If

            If strTarget = "WebLoginForm" Then
                strMiscellaneousPath = GetProjectsDirectory() & "\Miscelleneous\" & strCode & ".xml"
                If String.Compare(System.IO.Path.GetExtension(ApplicationObject.ActiveDocument.ProjectItem.Name), ".vb") = 0 Then
                    ProjExt = "VisualBasic"
                    FileExt = ".vb"
                    GenerateWebLoginForm(strMiscellaneousPath, ApplicationObject.ActiveDocument.ProjectItem.ContainingProject.Name, "VB")
                Else
                    ProjExt = "CSharp"
                    FileExt = ".cs"
                    GenerateWebLoginForm(strMiscellaneousPath, ApplicationObject.ActiveDocument.ProjectItem.ContainingProject.Name, "CSharp")
                End If

                Return
            End If

            If strTarget = "WebMasterPage" Then
                strMiscellaneousPath = GetProjectsDirectory() & "\Miscelleneous\" & strCode & ".xml"
                If String.Compare(System.IO.Path.GetExtension(ApplicationObject.ActiveDocument.ProjectItem.Name), ".vb") = 0 Then
                    ProjExt = "VisualBasic"
                    FileExt = ".vb"
                    GenerateWebMasterPage(strMiscellaneousPath, ApplicationObject.ActiveDocument.ProjectItem.ContainingProject.Name, False, "VB")
                Else
                    ProjExt = "CSharp"
                    FileExt = ".cs"
                    GenerateWebMasterPage(strMiscellaneousPath, ApplicationObject.ActiveDocument.ProjectItem.ContainingProject.Name, False, "CSharp")
                End If

                Return
            End If

            If strTarget = "WebGlobal" Then
                strMiscellaneousPath = GetProjectsDirectory() & "\Miscelleneous\" & strCode & ".xml"
                If String.Compare(System.IO.Path.GetExtension(ApplicationObject.ActiveDocument.ProjectItem.Name), ".vb") = 0 Then
                    ProjExt = "VisualBasic"
                    FileExt = ".vb"
                    GenerateWebGlobal(strMiscellaneousPath, ApplicationObject.ActiveDocument.ProjectItem.ContainingProject.Name, "VB")
                Else
                    ProjExt = "CSharp"
                    FileExt = ".cs"
                    GenerateWebGlobal(strMiscellaneousPath, ApplicationObject.ActiveDocument.ProjectItem.ContainingProject.Name, "CSharp")
                End If

                Return
            End If

            ' WebPrintForm is the last target checked. After it, the method ends without
            ' generating anything.
            If strTarget = "WebPrintForm" Then
                strMiscellaneousPath = GetProjectsDirectory() & "\Miscelleneous\" & strCode & ".xml"
                If String.Compare(System.IO.Path.GetExtension(ApplicationObject.ActiveDocument.ProjectItem.Name), ".vb") = 0 Then
                    ProjExt = "VisualBasic"
                    FileExt = ".vb"
                    GenerateWebPrintForm(strMiscellaneousPath, ApplicationObject.ActiveDocument.ProjectItem.ContainingProject.Name, "VB")
                Else
                    ProjExt = "CSharp"
                    FileExt = ".cs"
                    GenerateWebPrintForm(strMiscellaneousPath, ApplicationObject.ActiveDocument.ProjectItem.ContainingProject.Name, "CSharp")
                End If

                Return
            End If

        Catch ex As Exception
        End Try


    End Sub
End Class

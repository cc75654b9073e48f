' Generates ASP.NET web form pages (login, print, search, data entry and a default page) inside
' the open solution through the EnvDTE automation model. The four form methods each load an XML
' command file, read the class name from it and pick a pair of XSL templates by language. They
' then find the target project, locate or create the .aspx page and its code file, ask before
' overwriting, run the transforms into temp.txt under the projects directory and paste or merge
' the result into the editor before saving. They share ApplicationObject, FileExt, ProjExt and
' that one temp file, and they depend on each document being activated before its Selection is
' read. OwnProjectItem narrows the solution-wide page lookup to the target project, and
' GenerateWebDefaultPage, which takes no command file, stops once its two items exist.
Imports System.IO
Imports System.Xml
Imports System.Xml.Xsl
Imports System.Windows.Forms
Imports EnvDTE
Imports EnvDTE80
Imports FenteDor.Services


Partial Module GlobalModule

#Region " Web "


    ''' <summary>
    ''' Builds a login page from the command file at CommandPath. The root element must carry a
    ''' ClassName attribute, ProjectName must match a project's Name exactly, and only the exact
    ''' string "VB" selects the VB.NET templates. The code file is filled from the code template,
    ''' either by wholesale replacement or through ParseDocument, and the page markup is replaced
    ''' only when OverwriteDesigner ends up True.
    ''' </summary>
    Sub GenerateWebLoginForm(ByVal CommandPath As String, ByVal ProjectName As String, Optional ByVal Language As String = "VB")
        '1. find screen source file name
        'find transformation templates
        'transform user layout and parameters to code
        Dim CurrentProject As Project
        ' Typed as Solution2 because GetProjectItemTemplate, used below to create missing items,
        ' is a Solution2 member.
        Dim CurrentSolution As Solution2 = ApplicationObject.Solution
        Dim CodeFile, DesignerFile, TemplatesDir, SourceFile, Doc, ProjectsDirectory As String
        Dim CodeTemplate, DesignerTemplate As String
        Dim ProjectItem, CurrentProjectItem, DesignerProjectItem As ProjectItem
        Dim objSel As EnvDTE.TextSelection
        Dim xdoc As New XmlDocument
        Dim mb As DialogResult
        Dim Args As XsltArgumentList
        Dim OverwriteDesigner, OverwriteCode As Boolean
        ' Here this directory only holds temp.txt, the scratch file that every transform below
        ' writes and that is then read back into the editor.
        ProjectsDirectory = GetProjectsDirectory()
        ProjectItem = Nothing
        DesignerProjectItem = Nothing
        DesignerTemplate = Nothing
        CodeTemplate = Nothing
        OverwriteCode = False
        ' A missing command file stops the method before any document is opened or any project
        ' item is created.
        If Not File.Exists(CommandPath) Then
            Throw New ApplicationException("Data source not found")
        End If
        ' With no resolver, Load does not fetch DTDs or external entities that the command file
        ' refers to.
        xdoc.XmlResolver = Nothing
        xdoc.Load(CommandPath)
        ' The class name names both files. For example, ClassName="Login" gives the page
        ' Login.aspx and the code file Login.aspx plus FileExt. If the root element lacks the
        ' attribute, SelectSingleNode returns Nothing and reading .Value throws.
        SourceFile = xdoc.DocumentElement.SelectSingleNode("@ClassName").Value
        ' The comparison is exact and case-sensitive, so "vb", "CS" or any other value all pick
        ' the CSharp templates.
        If Language = "VB" Then
            DesignerTemplate = "\VB.NET\Web\WebLoginFormDesigner.XSL"
            CodeTemplate = "\VB.NET\Web\WebLoginForm.XSL"
        Else
            DesignerTemplate = "\CSharp\Web\WebLoginFormDesigner.XSL"
            CodeTemplate = "\CSharp\Web\WebLoginForm.XSL"
        End If

        Args = New XsltArgumentList
        ' The date comes from the current culture's long date format. It is passed only to the
        ' code-file transform; the designer transform below gets no arguments.
        Args.AddParam("CurrentDate", "", System.DateTime.Today.ToLongDateString)
        ' Exit For leaves CurrentProject on the project whose Name equals ProjectName when one
        ' exists. Every later step adds items to, and saves, that project.
        For Each CurrentProject In CurrentSolution.Projects
            If CurrentProject.Name = ProjectName Then Exit For
        Next
        'start and read cs designer apsx

        DesignerProjectItem = CurrentSolution.FindProjectItem(SourceFile & ".aspx")
        ' FindProjectItem searches the whole solution, so a page of this name in another project
        ' is passed over for CurrentProject's own page, if there is one. The code file below is
        ' looked for only in CurrentProject.
        DesignerProjectItem = OwnProjectItem(DesignerProjectItem, SourceFile & ".aspx", CurrentProject)
        ' An existing page means both files may already hold user work, so the user is asked
        ' before either is touched.
        If Not DesignerProjectItem Is Nothing Then
            'designer file exists
            DesignerProjectItem.Open(Constants.vsViewKindPrimary)
            DesignerProjectItem.Document.Activate()
            ' The page is switched to its code view before OverwriteClass and OverwriteUI are
            ' consulted.
            ApplicationObject.ExecuteCommand("View.ViewCode")
            '2. check file existence and prompt user to overwrite files
            OverwriteCode = OverwriteClass()
            OverwriteDesigner = OverwriteUI()
            Dim sMsg As String
            ' The three branches prompt for code and designer together, code only, or designer
            ' only. When both flags are False nothing is asked: the code file is later merged
            ' through ParseDocument and the markup is left as it is.
            If OverwriteCode AndAlso OverwriteDesigner Then
                sMsg = "Do you want to overwrite the content of " & DesignerProjectItem.Name + " and the designer?"
                mb = System.Windows.Forms.MessageBox.Show(sMsg, "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If mb = DialogResult.No Then
                    ' Returning here leaves the project unchanged, because no item has been
                    ' created or written yet.
                    Return
                End If
            ElseIf OverwriteCode Then
                sMsg = "Do you want to overwrite the content of " & DesignerProjectItem.Name + "?"
                mb = System.Windows.Forms.MessageBox.Show(sMsg, "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If mb = DialogResult.No Then
                    Return
                End If
            ElseIf OverwriteDesigner Then
                sMsg = "Do you want to overwrite the content of " & SourceFile & " designer?"
                mb = System.Windows.Forms.MessageBox.Show(sMsg, "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If mb = DialogResult.No Then
                    Return
                End If
            End If
        Else
            ' No page of this name exists in the target project, so both files are generated
            ' from scratch.
            OverwriteCode = True
            OverwriteDesigner = True
        End If
        '3. create new class and cs designer aspx files if necessary
        '   else open and clean those files
        For Each CurrentProjectItem In CurrentProject.ProjectItems
            ' The match is on the exact full name, e.g. "Login.aspx" & FileExt, and only among
            ' CurrentProject's items.
            If CurrentProjectItem.Name = SourceFile + ".aspx" & FileExt Then
                ProjectItem = CurrentProjectItem
                Exit For
            End If
        Next
        ' A newly created code file has nothing to merge into, so OverwriteCode is forced True
        ' whatever the prompts set.
        If ProjectItem Is Nothing Then
            'need to create new class file
            OverwriteCode = True
            Dim sFileTemplate As String
            ' The class template is looked up for the language named by ProjExt. The new file is
            ' named after the page rather than after the template.
            sFileTemplate = CurrentSolution.GetProjectItemTemplate("Class.zip", ProjExt)
            CurrentProjectItem = CurrentProject.ProjectItems.AddFromTemplate(sFileTemplate, SourceFile & ".aspx" & FileExt)
            ' The new item is taken by name from ProjectItems instead of from the value
            ' AddFromTemplate returned, so the name passed to both calls must match exactly.
            ProjectItem = CurrentProject.ProjectItems.Item(SourceFile & ".aspx" & FileExt)
        End If
        If DesignerProjectItem Is Nothing Then
            'need to create new cs designer file
            OverwriteDesigner = True
            Dim sFileTemplate As String
            ' The web form template sits under the "Web/" prefix of the same language. A page
            ' created here also forces OverwriteDesigner True, so its markup is always generated.
            sFileTemplate = CurrentSolution.GetProjectItemTemplate("WebForm.zip", "Web/" & ProjExt)
            CurrentProjectItem = CurrentProject.ProjectItems.AddFromTemplate(sFileTemplate, SourceFile & ".aspx")
            DesignerProjectItem = CurrentProject.ProjectItems.Item(SourceFile & ".aspx")
        End If


        ' The template paths start with a backslash, so this directory must come without a
        ' trailing separator. For example, "Templates" gives
        ' "Templates\VB.NET\Web\WebLoginForm.XSL".
        TemplatesDir = GetTemplatesDirectory()

        'Start and read code aspx
        ProjectItem.Open(Constants.vsViewKindPrimary)
        ' Activation must come before the Selection read below, since ActiveDocument.Selection
        ' belongs to whichever document is active.
        ProjectItem.Document.Activate()

        ' temp.txt is overwritten here and again by the designer transform, so the code text must
        ' be inserted or read before that second transform runs.
        XmlManager.Transform(CommandPath, TemplatesDir & CodeTemplate, ProjectsDirectory & "\temp.txt", Args)


        ' This selection belongs to the code file activated above, and both the replacement and
        ' the merge work through it.
        objSel = ApplicationObject.ActiveDocument.Selection

        ' Replacement clears the whole document and inserts temp.txt. Otherwise the generated text
        ' is read into a string and handed to ParseDocument together with the selection of the
        ' open code file.
        If OverwriteCode Then
            objSel.StartOfDocument(False)
            objSel.SelectAll()
            objSel.Delete()
            'replacing the content of the file with a new one
            objSel.InsertFromFile(ProjectsDirectory & "\temp.txt")
        Else
            Dim sNewDoc As String
            sNewDoc = FileManager.ReadFile(ProjectsDirectory & "\temp.txt")
            ParseDocument(objSel, sNewDoc)
        End If

        ' Any formatting or navigation error is swallowed, so a failure here never stops the
        ' designer step or the saves that follow.
        Try
            objSel.SelectAll()
            objSel.SmartFormat()
            objSel.GotoLine(1, False)
        Catch ex As Exception
        End Try
        ' The markup is generated only on an overwrite the user confirmed, or for a page that did
        ' not exist before.
        If OverwriteDesigner Then
            'start and read cs designer apsx
            DesignerProjectItem.Open(Constants.vsViewKindPrimary)
            DesignerProjectItem.Document.Activate()
            ' Switching to markup view makes the active document's selection the .aspx source
            ' rather than the code file.
            ApplicationObject.ExecuteCommand("View.ViewMarkup")

            ' Unlike the code transform, this one gets no XsltArgumentList, so CurrentDate is not
            ' available to the designer template.
            XmlManager.Transform(CommandPath, TemplatesDir & DesignerTemplate, ProjectsDirectory & "\temp.txt")

            objSel = ApplicationObject.ActiveDocument.Selection
            objSel.StartOfDocument(False)
            objSel.SelectAll()
            objSel.Delete()
            'replacing the content of the file with a new one
            objSel.InsertFromFile(ProjectsDirectory & "\temp.txt")
            ' Only the page is saved explicitly here; CurrentProject.Save then saves the project
            ' itself.
            DesignerProjectItem.Save()
        End If

        CurrentProject.Save()
    End Sub

    ''' <summary>
    ''' Item when it lies in Proj. Solution.FindProjectItem searches the whole solution and gives
    ''' the first item of that name, so one in another project is passed over for Proj's own item
    ''' named FileName, or Nothing when Proj has none.
    ''' </summary>
    Private Function OwnProjectItem(ByVal Item As ProjectItem, ByVal FileName As String, ByVal Proj As Project) As ProjectItem
        ' A missing item, or one whose containing project has the same Name as Proj, is returned
        ' unchanged. Projects are compared by Name, not by reference.
        If Item Is Nothing OrElse Item.ContainingProject.Name = Proj.Name Then Return Item
        ' The Item parameter is reused as the loop variable. Only Proj's own ProjectItems are
        ' searched, and the name must match exactly, e.g. "Login.aspx".
        For Each Item In Proj.ProjectItems
            If Item.Name = FileName Then Return Item
        Next
        ' Nothing here tells the caller to create the page in Proj rather than use the other
        ' project's copy.
        Return Nothing
    End Function

    ''' <summary>
    ''' Follows the same steps as GenerateWebLoginForm, but uses the print-form templates. ClassName
    ''' is again read from the root element, and the same language, prompt, creation and temp-file
    ''' rules apply.
    ''' </summary>
    Sub GenerateWebPrintForm(ByVal CommandPath As String, ByVal ProjectName As String, Optional ByVal Language As String = "VB")
        '1. find screen source file name
        'find transformation templates
        'transform user layout and parameters to code
        Dim CurrentProject As Project
        Dim CurrentSolution As Solution2 = ApplicationObject.Solution
        Dim CodeFile, DesignerFile, TemplatesDir, SourceFile, Doc, ProjectsDirectory As String
        Dim CodeTemplate, DesignerTemplate As String
        Dim ProjectItem, CurrentProjectItem, DesignerProjectItem As ProjectItem
        Dim objSel As EnvDTE.TextSelection
        Dim xdoc As New XmlDocument
        Dim mb As DialogResult
        Dim Args As XsltArgumentList
        Dim OverwriteDesigner, OverwriteCode As Boolean
        ProjectsDirectory = GetProjectsDirectory()
        ProjectItem = Nothing
        DesignerProjectItem = Nothing
        DesignerTemplate = Nothing
        CodeTemplate = Nothing
        OverwriteCode = False
        ' The command file must exist before anything is opened or created.
        If Not File.Exists(CommandPath) Then
            Throw New ApplicationException("Data source not found")
        End If
        xdoc.XmlResolver = Nothing
        xdoc.Load(CommandPath)
        ' A root element without ClassName makes .Value fail on Nothing before any project work
        ' starts.
        SourceFile = xdoc.DocumentElement.SelectSingleNode("@ClassName").Value
        If Language = "VB" Then
            DesignerTemplate = "\VB.NET\Web\WebPrintFormDesigner.XSL"
            CodeTemplate = "\VB.NET\Web\WebPrintForm.XSL"
        Else
            DesignerTemplate = "\CSharp\Web\WebPrintFormDesigner.XSL"
            CodeTemplate = "\CSharp\Web\WebPrintForm.XSL"
        End If

        Args = New XsltArgumentList
        Args.AddParam("CurrentDate", "", System.DateTime.Today.ToLongDateString)
        ' Exit For leaves CurrentProject on the project named ProjectName when one exists.
        For Each CurrentProject In CurrentSolution.Projects
            If CurrentProject.Name = ProjectName Then Exit For
        Next
        'start and read cs designer apsx

        DesignerProjectItem = CurrentSolution.FindProjectItem(SourceFile & ".aspx")
        ' A page of this name in another project is passed over for CurrentProject's own, as in
        ' GenerateWebLoginForm.
        DesignerProjectItem = OwnProjectItem(DesignerProjectItem, SourceFile & ".aspx", CurrentProject)
        If Not DesignerProjectItem Is Nothing Then
            'designer file exists
            DesignerProjectItem.Open(Constants.vsViewKindPrimary)
            DesignerProjectItem.Document.Activate()
            ' Code view is shown before the overwrite flags are read.
            ApplicationObject.ExecuteCommand("View.ViewCode")
            '2. check file existence and prompt user to overwrite files
            OverwriteCode = OverwriteClass()
            OverwriteDesigner = OverwriteUI()
            Dim sMsg As String
            ' When both flags are False nothing is asked, the code file is merged and the markup
            ' stays as it is.
            If OverwriteCode AndAlso OverwriteDesigner Then
                sMsg = "Do you want to overwrite the content of " & DesignerProjectItem.Name + " and the designer?"
                mb = System.Windows.Forms.MessageBox.Show(sMsg, "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If mb = DialogResult.No Then
                    Return
                End If
            ElseIf OverwriteCode Then
                sMsg = "Do you want to overwrite the content of " & DesignerProjectItem.Name + "?"
                mb = System.Windows.Forms.MessageBox.Show(sMsg, "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If mb = DialogResult.No Then
                    Return
                End If
            ElseIf OverwriteDesigner Then
                sMsg = "Do you want to overwrite the content of " & SourceFile & " designer?"
                mb = System.Windows.Forms.MessageBox.Show(sMsg, "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If mb = DialogResult.No Then
                    Return
                End If
            End If
        Else
            OverwriteCode = True
            OverwriteDesigner = True
        End If
        '3. create new class and cs designer aspx files if necessary
        '   else open and clean those files
        For Each CurrentProjectItem In CurrentProject.ProjectItems
            ' The name is matched exactly, for example "Invoice.aspx" & FileExt when ClassName is
            ' "Invoice".
            If CurrentProjectItem.Name = SourceFile + ".aspx" & FileExt Then
                ProjectItem = CurrentProjectItem
                Exit For
            End If
        Next
        ' A code file created here forces OverwriteCode True, so it is filled by replacement
        ' rather than by merging.
        If ProjectItem Is Nothing Then
            'need to create new class file
            OverwriteCode = True
            Dim sFileTemplate As String
            sFileTemplate = CurrentSolution.GetProjectItemTemplate("Class.zip", ProjExt)
            CurrentProjectItem = CurrentProject.ProjectItems.AddFromTemplate(sFileTemplate, SourceFile & ".aspx" & FileExt)
            ProjectItem = CurrentProject.ProjectItems.Item(SourceFile & ".aspx" & FileExt)
        End If
        ' A page created here forces OverwriteDesigner True, so its markup is always generated.
        If DesignerProjectItem Is Nothing Then
            'need to create new cs designer file
            OverwriteDesigner = True
            Dim sFileTemplate As String
            sFileTemplate = CurrentSolution.GetProjectItemTemplate("WebForm.zip", "Web/" & ProjExt)
            CurrentProjectItem = CurrentProject.ProjectItems.AddFromTemplate(sFileTemplate, SourceFile & ".aspx")
            DesignerProjectItem = CurrentProject.ProjectItems.Item(SourceFile & ".aspx")
        End If


        TemplatesDir = GetTemplatesDirectory()

        'Start and read code aspx
        ProjectItem.Open(Constants.vsViewKindPrimary)
        ProjectItem.Document.Activate()

        ' The code text must be read out of temp.txt before the designer transform reuses the
        ' file.
        XmlManager.Transform(CommandPath, TemplatesDir & CodeTemplate, ProjectsDirectory & "\temp.txt", Args)


        objSel = ApplicationObject.ActiveDocument.Selection

        If OverwriteCode Then
            objSel.StartOfDocument(False)
            objSel.SelectAll()
            objSel.Delete()
            'replacing the content of the file with a new one
            objSel.InsertFromFile(ProjectsDirectory & "\temp.txt")
        Else
            Dim sNewDoc As String
            sNewDoc = FileManager.ReadFile(ProjectsDirectory & "\temp.txt")
            ParseDocument(objSel, sNewDoc)
        End If

        ' Formatting errors are ignored so that the designer step still runs.
        Try
            objSel.SelectAll()
            objSel.SmartFormat()
            objSel.GotoLine(1, False)
        Catch ex As Exception
        End Try
        If OverwriteDesigner Then
            'start and read cs designer apsx
            DesignerProjectItem.Open(Constants.vsViewKindPrimary)
            DesignerProjectItem.Document.Activate()
            ApplicationObject.ExecuteCommand("View.ViewMarkup")

            ' The markup transform again runs without the CurrentDate argument.
            XmlManager.Transform(CommandPath, TemplatesDir & DesignerTemplate, ProjectsDirectory & "\temp.txt")

            objSel = ApplicationObject.ActiveDocument.Selection
            objSel.StartOfDocument(False)
            objSel.SelectAll()
            objSel.Delete()
            'replacing the content of the file with a new one
            objSel.InsertFromFile(ProjectsDirectory & "\temp.txt")
            DesignerProjectItem.Save()
        End If

        CurrentProject.Save()
    End Sub

    ''' <summary>
    ''' Follows the shared flow, but it can stop early in evaluation mode, and the class name comes
    ''' from a SearchScreenClass child element rather than from the root.
    ''' </summary>
    Sub GenerateWebSearchForm(ByVal CommandPath As String, ByVal ProjectName As String, Optional ByVal Language As String = "VB")
        '1. find screen source file name
        'find transformation templates
        'transform user layout and parameters to code
        Dim CurrentProject As Project
        Dim CurrentSolution As Solution2 = ApplicationObject.Solution
        Dim CodeFile, DesignerFile, TemplatesDir, SourceFile, Doc, ProjectsDirectory As String
        Dim CodeTemplate, DesignerTemplate As String
        Dim ProjectItem, CurrentProjectItem, DesignerProjectItem As ProjectItem
        Dim objSel As EnvDTE.TextSelection
        Dim xdoc As New XmlDocument
        Dim mb As DialogResult
        Dim Args As XsltArgumentList
        Dim OverwriteDesigner, OverwriteCode As Boolean
        ProjectsDirectory = GetProjectsDirectory()
        ProjectItem = Nothing
        DesignerProjectItem = Nothing
        DesignerTemplate = Nothing
        CodeTemplate = Nothing
        OverwriteCode = False
        If Not File.Exists(CommandPath) Then
            Throw New ApplicationException("Data source not found")
        End If
        xdoc.XmlResolver = Nothing
        xdoc.Load(CommandPath)
        ' The check runs only when IsEvaluation is True. If CheckParamters rejects the document,
        ' the user sees a message and the method returns before any project or file is touched.
        If FenteDor.Wizard.Program.IsEvaluation AndAlso Not CheckParamters(xdoc) Then
            System.Windows.Forms.MessageBox.Show("The evaluation copy can only be used with Northwind database tables")
            Return
        End If

        ' The path is relative to the root element. For example, a root holding <SearchScreenClass
        ' ClassName="FindOrders"/> yields FindOrders.aspx; without that element, .Value fails on
        ' Nothing.
        SourceFile = xdoc.DocumentElement.SelectSingleNode("SearchScreenClass/@ClassName").Value
        If Language = "VB" Then
            DesignerTemplate = "\VB.NET\Web\WebSearchFormDesigner.XSL"
            CodeTemplate = "\VB.NET\Web\WebSearchForm.XSL"
        Else
            DesignerTemplate = "\CSharp\Web\WebSearchFormDesigner.XSL"
            CodeTemplate = "\CSharp\Web\WebSearchForm.XSL"
        End If

        Args = New XsltArgumentList
        Args.AddParam("CurrentDate", "", System.DateTime.Today.ToLongDateString)
        ' CurrentProject stays on the matching project through Exit For.
        For Each CurrentProject In CurrentSolution.Projects
            If CurrentProject.Name = ProjectName Then Exit For
        Next
        'start and read cs designer apsx

        DesignerProjectItem = CurrentSolution.FindProjectItem(SourceFile & ".aspx")
        ' A page of this name in another project is passed over for CurrentProject's own, as in
        ' GenerateWebLoginForm.
        DesignerProjectItem = OwnProjectItem(DesignerProjectItem, SourceFile & ".aspx", CurrentProject)
        ' An existing page in the target project triggers the overwrite prompts. A missing page
        ' sets both flags True in the Else branch.
        If Not DesignerProjectItem Is Nothing Then
            'designer file exists
            DesignerProjectItem.Open(Constants.vsViewKindPrimary)
            DesignerProjectItem.Document.Activate()
            ApplicationObject.ExecuteCommand("View.ViewCode")
            '2. check file existence and prompt user to overwrite files
            OverwriteCode = OverwriteClass()
            OverwriteDesigner = OverwriteUI()
            Dim sMsg As String
            ' Declining any of the three prompts returns before items are created or text is
            ' replaced.
            If OverwriteCode AndAlso OverwriteDesigner Then
                sMsg = "Do you want to overwrite the content of " & DesignerProjectItem.Name + " and the designer?"
                mb = System.Windows.Forms.MessageBox.Show(sMsg, "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If mb = DialogResult.No Then
                    Return
                End If
            ElseIf OverwriteCode Then
                sMsg = "Do you want to overwrite the content of " & DesignerProjectItem.Name + "?"
                mb = System.Windows.Forms.MessageBox.Show(sMsg, "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If mb = DialogResult.No Then
                    Return
                End If
            ElseIf OverwriteDesigner Then
                sMsg = "Do you want to overwrite the content of " & SourceFile & " designer?"
                mb = System.Windows.Forms.MessageBox.Show(sMsg, "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If mb = DialogResult.No Then
                    Return
                End If
            End If
        Else
            OverwriteCode = True
            OverwriteDesigner = True
        End If
        '3. create new class and cs designer aspx files if necessary
        '   else open and clean those files
        For Each CurrentProjectItem In CurrentProject.ProjectItems
            ' The exact code-file name, ClassName plus ".aspx" plus FileExt, is searched for among
            ' CurrentProject's items.
            If CurrentProjectItem.Name = SourceFile + ".aspx" & FileExt Then
                ProjectItem = CurrentProjectItem
                Exit For
            End If
        Next
        If ProjectItem Is Nothing Then
            'need to create new class file
            OverwriteCode = True
            Dim sFileTemplate As String
            ' Creating the code file forces OverwriteCode True.
            sFileTemplate = CurrentSolution.GetProjectItemTemplate("Class.zip", ProjExt)
            CurrentProjectItem = CurrentProject.ProjectItems.AddFromTemplate(sFileTemplate, SourceFile & ".aspx" & FileExt)
            ProjectItem = CurrentProject.ProjectItems.Item(SourceFile & ".aspx" & FileExt)
        End If
        If DesignerProjectItem Is Nothing Then
            'need to create new cs designer file
            OverwriteDesigner = True
            Dim sFileTemplate As String
            ' Creating the page forces OverwriteDesigner True.
            sFileTemplate = CurrentSolution.GetProjectItemTemplate("WebForm.zip", "Web/" & ProjExt)
            CurrentProjectItem = CurrentProject.ProjectItems.AddFromTemplate(sFileTemplate, SourceFile & ".aspx")
            DesignerProjectItem = CurrentProject.ProjectItems.Item(SourceFile & ".aspx")
        End If


        TemplatesDir = GetTemplatesDirectory()

        'Start and read code aspx
        ProjectItem.Open(Constants.vsViewKindPrimary)
        ProjectItem.Document.Activate()

        ' temp.txt holds the code text until it is inserted or merged just below.
        XmlManager.Transform(CommandPath, TemplatesDir & CodeTemplate, ProjectsDirectory & "\temp.txt", Args)


        objSel = ApplicationObject.ActiveDocument.Selection

        If OverwriteCode Then
            objSel.StartOfDocument(False)
            objSel.SelectAll()
            objSel.Delete()
            'replacing the content of the file with a new one
            objSel.InsertFromFile(ProjectsDirectory & "\temp.txt")
        Else
            Dim sNewDoc As String
            sNewDoc = FileManager.ReadFile(ProjectsDirectory & "\temp.txt")
            ParseDocument(objSel, sNewDoc)
        End If

        ' SmartFormat failures are caught and dropped.
        Try
            objSel.SelectAll()
            objSel.SmartFormat()
            objSel.GotoLine(1, False)
        Catch ex As Exception
        End Try
        If OverwriteDesigner Then
            'start and read cs designer apsx
            DesignerProjectItem.Open(Constants.vsViewKindPrimary)
            DesignerProjectItem.Document.Activate()
            ApplicationObject.ExecuteCommand("View.ViewMarkup")

            ' This reuses temp.txt, which is safe from clobbering the code text only because that
            ' text has already been consumed.
            XmlManager.Transform(CommandPath, TemplatesDir & DesignerTemplate, ProjectsDirectory & "\temp.txt")

            objSel = ApplicationObject.ActiveDocument.Selection
            objSel.StartOfDocument(False)
            objSel.SelectAll()
            objSel.Delete()
            'replacing the content of the file with a new one
            objSel.InsertFromFile(ProjectsDirectory & "\temp.txt")
            DesignerProjectItem.Save()
        End If

        ' The project is saved even when only the code file changed.
        CurrentProject.Save()
    End Sub

    ''' <summary>
    ''' Same command-file and evaluation checks, but all project work happens inside the loop over
    ''' projects. The existing page is found by scanning the project's items rather than through
    ''' FindProjectItem, and the page is not opened in code view before the prompts.
    ''' </summary>
    Sub GenerateWebDataEntryForm(ByVal CommandPath As String, ByVal ProjectName As String, Optional ByVal Language As String = "VB")

        Dim CurrentProject As Project
        Dim CurrentSolution As Solution2 = ApplicationObject.Solution
        Dim CodeFile, DesignerFile, TemplatesDir, SourceFile, Doc, ProjectsDirectory As String
        Dim CodeTemplate, DesignerTemplate, FileTemplate As String
        Dim ProjectItem, CurrentProjectItem, DesignerProjectItem As ProjectItem
        Dim objSel As EnvDTE.TextSelection
        Dim xdoc As New XmlDocument
        Dim mb As DialogResult
        Dim Args As XsltArgumentList
        Dim OverwriteDesigner, OverwriteCode As Boolean
        ProjectsDirectory = GetProjectsDirectory()
        ProjectItem = Nothing
        DesignerProjectItem = Nothing
        ' The templates start as empty strings here; the language branch below always replaces
        ' both.
        DesignerTemplate = String.Empty
        CodeTemplate = String.Empty
        OverwriteCode = False

        If Not File.Exists(CommandPath) Then
            Throw New ApplicationException("Data source not found")
        End If

        xdoc.XmlResolver = Nothing
        xdoc.Load(CommandPath)
        ' As in the search form, an evaluation copy whose parameters fail CheckParamters gets a
        ' message and returns.
        If FenteDor.Wizard.Program.IsEvaluation AndAlso Not CheckParamters(xdoc) Then
            System.Windows.Forms.MessageBox.Show("The evaluation copy can only be used with Northwind database tables")
            Return
        End If

        ' The class name comes from the DataEntryFormClass child of the root element and must be
        ' present, or .Value fails on Nothing.
        SourceFile = xdoc.DocumentElement.SelectSingleNode("DataEntryFormClass/@ClassName").Value

        If Language = "VB" Then
            DesignerTemplate = "\VB.NET\Web\WebDataEntryFormdesigner.XSL"
            CodeTemplate = "\VB.NET\Web\WebDataEntryForm.XSL"
        Else
            DesignerTemplate = "\CSharp\Web\WebDataEntryFormDesigner.XSL"
            CodeTemplate = "\CSharp\Web\WebDataEntryForm.XSL"
        End If

        Args = New XsltArgumentList
        Args.AddParam("CurrentDate", "", System.DateTime.Today.ToLongDateString)

        ' This loop has no Exit For, so every project whose Name equals ProjectName
        ' (case-sensitive Equals) goes through the whole generation, and none matching means
        ' nothing happens at all.
        For Each CurrentProject In CurrentSolution.Projects
            If CurrentProject.Name.Equals(ProjectName) Then
                If Not (CurrentProject.ProjectItems Is Nothing) Then
                    For Each CurrentProjectItem In CurrentProject.ProjectItems
                        ' Only the top-level items of this project are compared against the exact
                        ' page name, e.g. "Orders.aspx".
                        If CurrentProjectItem.Name = SourceFile + ".aspx" Then
                            ' When Sol is True the prompts are skipped and both files are marked
                            ' for wholesale replacement.
                            If Not Sol Then
                                OverwriteCode = OverwriteClass()
                                OverwriteDesigner = OverwriteUI()
                                Dim sMsg As String
                                If OverwriteCode AndAlso OverwriteDesigner Then
                                    ' The message adds FileExt to the page's name, so for
                                    ' Orders.aspx it names "Orders.aspx" & FileExt. Answering No
                                    ' returns from the whole method, so later matching projects
                                    ' are skipped too.
                                    sMsg = "Do you want to overwrite the content of " & CurrentProjectItem.Name + FileExt + " and the designer?"
                                    mb = System.Windows.Forms.MessageBox.Show(sMsg, "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                                    If mb = DialogResult.No Then
                                        Return
                                    End If
                                ElseIf OverwriteCode Then
                                    sMsg = "Do you want to overwrite the content of " & CurrentProjectItem.Name + FileExt + "?"
                                    mb = System.Windows.Forms.MessageBox.Show(sMsg, "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                                    If mb = DialogResult.No Then
                                        Return
                                    End If
                                ElseIf OverwriteDesigner Then
                                    sMsg = "Do you want to overwrite the content of " & CurrentProjectItem.Name + "?"
                                    mb = System.Windows.Forms.MessageBox.Show(sMsg, "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                                    If mb = DialogResult.No Then
                                        Return
                                    End If
                                End If
                            Else
                                OverwriteCode = True
                                OverwriteDesigner = True
                            End If
                            ' Remembering the page here makes the creation step below skip it;
                            ' only an unmatched scan leaves DesignerProjectItem as Nothing.
                            DesignerProjectItem = CurrentProjectItem
                            Exit For
                        End If
                    Next
                End If

                ' The code file is looked up separately, by the page name plus FileExt.
                For Each CurrentProjectItem In CurrentProject.ProjectItems
                    If CurrentProjectItem.Name = SourceFile & ".aspx" & FileExt Then
                        ProjectItem = CurrentProjectItem
                        Exit For
                    End If
                Next

                ' A new code file is always filled by replacement, whatever the prompts set.
                If ProjectItem Is Nothing Then
                    OverwriteCode = True
                    FileTemplate = CurrentSolution.GetProjectItemTemplate("Class.zip", ProjExt)
                    CurrentProjectItem = CurrentProject.ProjectItems.AddFromTemplate(FileTemplate, SourceFile + ".aspx" & FileExt)
                    ProjectItem = CurrentProject.ProjectItems.Item(SourceFile + ".aspx" & FileExt)
                End If
                ' A page created here has its markup generated unconditionally.
                If DesignerProjectItem Is Nothing Then
                    'need to create new cs designer file
                    OverwriteDesigner = True
                    Dim sFileTemplate As String
                    sFileTemplate = CurrentSolution.GetProjectItemTemplate("WebForm.zip", "Web/" & ProjExt)
                    CurrentProjectItem = CurrentProject.ProjectItems.AddFromTemplate(sFileTemplate, SourceFile & ".aspx")
                    DesignerProjectItem = CurrentProject.ProjectItems.Item(SourceFile & ".aspx")
                End If

                TemplatesDir = GetTemplatesDirectory()

                'Start and read code aspx
                ProjectItem.Open(Constants.vsViewKindPrimary)
                ProjectItem.Document.Activate()
                ' Activation must precede this transform's consumer, the Selection read, which
                ' takes the active document.
                XmlManager.Transform(CommandPath, TemplatesDir & CodeTemplate, ProjectsDirectory & "\temp.txt", Args)
                objSel = ApplicationObject.ActiveDocument.Selection
                ' The replace or merge rule is the same as in the other form methods: replace
                ' clears everything, otherwise ParseDocument receives the generated text.
                If OverwriteCode Then
                    objSel.StartOfDocument(False)
                    objSel.SelectAll()
                    objSel.Delete()
                    'replacing the content of the file with a new one
                    objSel.InsertFromFile(ProjectsDirectory & "\temp.txt")
                Else
                    Dim sNewDoc As String
                    sNewDoc = FileManager.ReadFile(ProjectsDirectory & "\temp.txt")
                    ParseDocument(objSel, sNewDoc)
                End If

                ' Errors while formatting are swallowed so the page markup and saves still follow.
                Try
                    objSel.SelectAll()
                    objSel.SmartFormat()
                    objSel.GotoLine(1, False)
                Catch ex As Exception
                End Try
                ' The markup view must be active before Selection is read, and temp.txt is reused
                ' after the code text was consumed.
                If OverwriteDesigner Then
                    'start and read cs designer apsx
                    DesignerProjectItem.Open(Constants.vsViewKindPrimary)
                    DesignerProjectItem.Document.Activate()
                    ApplicationObject.ExecuteCommand("View.ViewMarkup")

                    XmlManager.Transform(CommandPath, TemplatesDir & DesignerTemplate, ProjectsDirectory & "\temp.txt")

                    objSel = ApplicationObject.ActiveDocument.Selection
                    objSel.StartOfDocument(False)
                    objSel.SelectAll()
                    objSel.Delete()
                    'replacing the content of the file with a new one
                    objSel.InsertFromFile(ProjectsDirectory & "\temp.txt")

                    DesignerProjectItem.Save()
                End If

                ' Each matching project is saved inside the loop, so with several matches each is
                ' saved after its own generation.
                CurrentProject.Save()
            End If
        Next


    End Sub

    ''' <summary>
    ''' Ensures that a page named Default and its code file exist in the project named ProjectName,
    ''' asking before touching an existing page. It reads no command file and writes no generated
    ''' text, so existing content is never replaced here.
    ''' </summary>
    Sub GenerateWebDefaultPage(ByVal ProjectName As String, Optional ByVal Language As String = "VB")
        '1. find screen source file name
        'find transformation templates
        'transform user layout and parameters to code
        Dim CurrentProject As Project
        Dim CurrentSolution As Solution2 = ApplicationObject.Solution
        Dim CodeFile, DesignerFile, TemplatesDir, SourceFile, Doc, ProjectsDirectory As String
        Dim CodeTemplate, DesignerTemplate As String
        Dim ProjectItem, CurrentProjectItem, DesignerProjectItem As ProjectItem
        Dim objSel As EnvDTE.TextSelection
        Dim xdoc As New XmlDocument
        Dim mb As DialogResult
        Dim Args As XsltArgumentList
        Dim OverwriteDesigner, OverwriteCode As Boolean
        ProjectsDirectory = GetProjectsDirectory()
        ProjectItem = Nothing
        DesignerProjectItem = Nothing
        DesignerTemplate = Nothing
        CodeTemplate = Nothing
        OverwriteCode = False
        ' The name is fixed, so the items are always Default.aspx and Default.aspx & FileExt.
        SourceFile = "Default"
        ' The language branch fills CodeTemplate and DesignerTemplate, but this method never
        ' reaches a transform.
        If Language = "VB" Then
            DesignerTemplate = "\VB.NET\Web\WebDefaultPageDesigner.XSL"
            CodeTemplate = "\VB.NET\Web\WebDefaultPage.XSL"
        Else
            DesignerTemplate = "\CSharp\CSLA\WebSearchFormDesigner.XSL"
            CodeTemplate = "\CSharp\CSLA\WebSearchForm.XSL"
        End If
        Args = New XsltArgumentList
        Args.AddParam("CurrentDate", "", System.DateTime.Today.ToLongDateString)
        ' Exit For leaves CurrentProject on the named project when one exists.
        For Each CurrentProject In CurrentSolution.Projects
            If CurrentProject.Name = ProjectName Then Exit For
        Next
        'start and read cs designer apsx

        DesignerProjectItem = CurrentSolution.FindProjectItem(SourceFile & ".aspx")
        ' A page of this name in another project is passed over for CurrentProject's own, as in
        ' GenerateWebLoginForm.
        DesignerProjectItem = OwnProjectItem(DesignerProjectItem, SourceFile & ".aspx", CurrentProject)
        ' An existing Default.aspx in the target project is opened in code view and the overwrite
        ' prompts are shown. Declining any of them returns at once.
        If Not DesignerProjectItem Is Nothing Then
            'designer file exists
            DesignerProjectItem.Open(Constants.vsViewKindPrimary)
            DesignerProjectItem.Document.Activate()
            ApplicationObject.ExecuteCommand("View.ViewCode")
            '2. check file existence and prompt user to overwrite files
            OverwriteCode = OverwriteClass()
            OverwriteDesigner = OverwriteUI()
            Dim sMsg As String
            If OverwriteCode AndAlso OverwriteDesigner Then
                sMsg = "Do you want to overwrite the content of " & DesignerProjectItem.Name + " and the designer?"
                mb = System.Windows.Forms.MessageBox.Show(sMsg, "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If mb = DialogResult.No Then
                    Return
                End If
            ElseIf OverwriteCode Then
                sMsg = "Do you want to overwrite the content of " & DesignerProjectItem.Name + "?"
                mb = System.Windows.Forms.MessageBox.Show(sMsg, "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If mb = DialogResult.No Then
                    Return
                End If
            ElseIf OverwriteDesigner Then
                sMsg = "Do you want to overwrite the content of " & SourceFile & " designer?"
                mb = System.Windows.Forms.MessageBox.Show(sMsg, "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If mb = DialogResult.No Then
                    Return
                End If
            End If
        Else
            OverwriteCode = True
            OverwriteDesigner = True
        End If
        '3. create new class and cs designer aspx files if necessary
        '   else open and clean those files
        For Each CurrentProjectItem In CurrentProject.ProjectItems
            ' The code file is matched by exact name among CurrentProject's items.
            If CurrentProjectItem.Name = SourceFile + ".aspx" & FileExt Then
                ProjectItem = CurrentProjectItem
                Exit For
            End If
        Next
        ' Only missing items are created; existing ones are left untouched.
        If ProjectItem Is Nothing Then
            'need to create new class file
            OverwriteCode = True
            Dim sFileTemplate As String
            sFileTemplate = CurrentSolution.GetProjectItemTemplate("Class.zip", ProjExt)
            CurrentProjectItem = CurrentProject.ProjectItems.AddFromTemplate(sFileTemplate, SourceFile & ".aspx" & FileExt)
            ProjectItem = CurrentProject.ProjectItems.Item(SourceFile & ".aspx" & FileExt)
        End If
        ' The page is created from WebForm.zip only when neither FindProjectItem nor
        ' OwnProjectItem found one in CurrentProject.
        If DesignerProjectItem Is Nothing Then
            'need to create new cs designer file
            OverwriteDesigner = True
            Dim sFileTemplate As String
            sFileTemplate = CurrentSolution.GetProjectItemTemplate("WebForm.zip", "Web/" & ProjExt)
            CurrentProjectItem = CurrentProject.ProjectItems.AddFromTemplate(sFileTemplate, SourceFile & ".aspx")
            DesignerProjectItem = CurrentProject.ProjectItems.Item(SourceFile & ".aspx")
        End If


        ' Saving the project records any items just created from the templates.
        CurrentProject.Save()
    End Sub
#End Region

End Module

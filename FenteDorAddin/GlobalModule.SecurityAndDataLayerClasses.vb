' Generates source files in the open Visual Studio solution by running XSLT stylesheets over an
' XML description. It can produce the ApplicationPrincipal and ApplicationIdentity classes for a
' business layer, data layer, lookup and login classes, and a Windows search form with its
' designer file. Each generator loads the XML from CommandPath, picks a VB or C# stylesheet under
' the templates directory, and finds the target project by name. It then reuses an existing item
' found by FindProjectItem or adds a new one from the Class.zip or Form.zip item template. The
' transform output goes to temp.txt under the projects directory and then either replaces the
' whole active document or is merged into it through ParseDocument, before formatting and Save.
' All of this depends on the module-level ApplicationObject, FileExt, ProjExt, SecurityFolderItem
' and DLFolderItem, and on the target file being the active document when its selection is read.
Imports FenteDor.Services
Imports System.IO
Imports System.Reflection
Imports EnvDTE, EnvDTE80
Imports System.Xml
Imports System.Xml.Xsl
Imports System.Windows.Forms

Partial Module GlobalModule

#Region " New Methods "

#Region "Generators for the BLCore project "

#Region "Generate the Business Layer Principal Class"
    ''' <summary>
    ''' Builds or refreshes the ApplicationPrincipal class in the project named BLProjectName. Any
    ''' Language other than "VB" selects the C# stylesheet. It throws ApplicationException when
    ''' CommandPath does not exist, and returns without writing anything when the user declines the
    ''' overwrite prompt.
    ''' </summary>
    Public Sub GenerateBLPrincipalClass(ByVal CommandPath As String, ByVal BLProjectName As String, Optional ByVal Language As String = "VB")

        Dim objXslt As String
        Dim objDom As New System.Xml.XmlDocument
        Dim objSolution As EnvDTE80.Solution2 = ApplicationObject.Solution
        Dim objItem, objENSItem As EnvDTE.ProjectItem
        Dim objArgs As XsltArgumentList
        Dim templateFile As String
        Dim itemName As String
        Dim projPath As String
        Dim objProject As EnvDTE.Project
        Dim objText As EnvDTE.TextSelection
        Dim CreateNewClass As Boolean = False
        Dim result As DialogResult

        ' projPath serves only as the folder for the temp.txt scratch file that carries transform
        ' output into the editor.
        projPath = GetProjectsDirectory()

        'set the project file path and get the template name
        objXslt = Nothing
        objItem = Nothing

        ' Checked before Load so that a missing source is reported as "Data source not found"
        ' instead of a file-system exception from XmlDocument.Load.
        If File.Exists(CommandPath) = False Then
            Throw New ApplicationException("Data source not found")
        End If

        objDom.Load(CommandPath)

        'set paths for the template and name for the generated code file
        itemName = "ApplicationPrincipal"

        'Check if language was chosen
        If Not objDom Is Nothing Then
            ' The comparison is exact and case-sensitive, so values such as "vb" or "VB.NET" fall
            ' through to the C# stylesheet.
            If Language = "VB" Then
                objXslt = "\VB.NET\BusinessLayer\BLPrincipalClass.XSL"
            Else
                objXslt = "\CSharp\BusinessLayer\BLPrincipalClass.XSL"
            End If
            objArgs = New XsltArgumentList()
            ' CurrentDate is passed with an empty namespace URI, so the stylesheet receives it
            ' through a top-level xsl:param of that name; the business and data layer generators
            ' use the long date format, while the search form uses the short one.
            objArgs.AddParam("CurrentDate", "", Date.Today.ToLongDateString)
        End If

        'find the business layer project
        For Each objProject In objSolution.Projects
            ' Exit For leaves objProject on the matching project; it is used later only when a new
            ' item has to be added and the project saved.
            If objProject.Name = BLProjectName Then
                Exit For
            End If
        Next

        'find the class file
        objItem = objSolution.FindProjectItem(itemName & FileExt)


        ' FindProjectItem searches the whole solution, not just objProject, so a file with this
        ' name in any project is the one that gets opened and regenerated.
        If Not objItem Is Nothing Then
            objItem.Open()
            objItem.Document.Activate()
            ' OverwriteClass chooses the mode: True replaces the whole file after confirmation,
            ' False merges the new output into the existing text through ParseDocument.
            CreateNewClass = OverwriteClass()

            If CreateNewClass = True Then
                ' The prompt appears only in replace mode; answering No returns before any
                ' transform runs or any file changes.
                result = MessageBox.Show("Do you want to overwrite the content of " & objItem.Name & "?", "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If result = DialogResult.No Then
                    Exit Sub
                End If
            End If

        Else
            ' A missing file always takes the replace path, because there is no existing text to
            ' merge with.
            CreateNewClass = True
        End If

        'if the class file is not present then create the class 
        If objItem Is Nothing Then

            CreateNewClass = True

            ' GetProjectItemTemplate resolves the path of the stock Class.zip item template for
            ' the language identified by ProjExt, which AddFromTemplate then uses.
            templateFile = objSolution.GetProjectItemTemplate("Class.zip", ProjExt)

            ' When SecurityFolderItem is set, the class is added inside that folder, otherwise at
            ' the project root; in both cases objItem is looked up again by name, and the
            ' AddFromTemplate result kept in objENSItem is not used afterwards.
            If SecurityFolderItem Is Nothing Then
                objENSItem = objProject.ProjectItems.AddFromTemplate(templateFile, itemName & FileExt)
                objItem = objProject.ProjectItems.Item(itemName & FileExt)
            Else
                objENSItem = SecurityFolderItem.ProjectItems.AddFromTemplate(templateFile, itemName & FileExt)
                objItem = SecurityFolderItem.ProjectItems.Item(itemName & FileExt)
            End If

            ' The project is saved so the new file entry is persisted before its content is
            ' generated.
            objProject.Save()
        End If

        ' The selection comes from ActiveDocument, so the target file must be active here: an
        ' existing item is activated explicitly above, and a new one is expected to be open after
        ' AddFromTemplate.
        objText = ApplicationObject.ActiveDocument.Selection
        Dim templatePath As String = GetTemplatesDirectory()
        ' temp.txt is a fixed name shared by every generator in this module and is overwritten on
        ' each call.
        XmlManager.Transform(CommandPath, templatePath & objXslt, projPath & "\temp.txt", objArgs)
        If CreateNewClass = True Then
            ' In replace mode the whole document is selected, deleted and refilled from temp.txt
            ' in one pass.
            objText.StartOfDocument()
            objText.SelectAll()
            objText.Delete()
            objText.InsertFromFile(projPath & "\temp.txt")
        Else
            ' In merge mode the generated text is read into a string and handed to ParseDocument
            ' together with the selection in the existing document.
            Dim content As String = FileManager.ReadFile(projPath & "\temp.txt")
            ParseDocument(objText, content)
        End If

        ' Cleanup runs on both paths before the full-document SmartFormat reindents the result.
        Cleanup(objText)
        objText.StartOfDocument()
        objText.SelectAll()
        objText.SmartFormat()
        ' Save comes after formatting so the saved file holds the formatted text.
        objItem.Save()
        objText.GotoLine(1)
        ApplicationObject.ExecuteCommand("Edit.CollapsetoDefinitions")
    End Sub
#End Region

#Region "Generate the Business Layer Identity Class"
    ''' <summary>
    ''' Same steps as GenerateBLPrincipalClass, but it produces ApplicationIdentity from
    ''' BLIdentityClass.XSL, again placed in SecurityFolderItem when that is set, otherwise at the
    ''' root of the project named BLProjectName.
    ''' </summary>
    Public Sub GenerateBLIdentityClass(ByVal CommandPath As String, ByVal BLProjectName As String, Optional ByVal Language As String = "VB")

        Dim objXslt As String
        Dim objDom As New System.Xml.XmlDocument
        Dim objSolution As EnvDTE80.Solution2 = ApplicationObject.Solution
        Dim objItem, objENSItem As EnvDTE.ProjectItem
        Dim objArgs As XsltArgumentList
        Dim templateFile As String
        Dim itemName As String
        Dim projPath As String
        Dim objProject As EnvDTE.Project
        Dim objText As EnvDTE.TextSelection
        Dim CreateNewClass As Boolean = False
        Dim result As DialogResult

        projPath = GetProjectsDirectory()

        'set the project file path and get the template name
        objXslt = Nothing
        objItem = Nothing

        ' A missing source file stops the method before the XML is loaded or any project item is
        ' touched.
        If File.Exists(CommandPath) = False Then
            Throw New ApplicationException("Data source not found")
        End If

        objDom.Load(CommandPath)

        'set paths for the template and name for the generated code file
        itemName = "ApplicationIdentity"

        'Check if language was chosen
        If Not objDom Is Nothing Then
            If Language = "VB" Then
                objXslt = "\VB.NET\BusinessLayer\BLIdentityClass.XSL"
            Else
                objXslt = "\CSharp\BusinessLayer\BLIdentityClass.XSL"
            End If
            objArgs = New XsltArgumentList()
            objArgs.AddParam("CurrentDate", "", Date.Today.ToLongDateString)
        End If

        'find the business layer project
        For Each objProject In objSolution.Projects
            If objProject.Name = BLProjectName Then
                Exit For
            End If
        Next

        'find the class file
        objItem = objSolution.FindProjectItem(itemName & FileExt)


        ' An existing ApplicationIdentity file anywhere in the solution is reused; OverwriteClass
        ' then picks replace or merge mode as for the principal class.
        If Not objItem Is Nothing Then
            objItem.Open()
            objItem.Document.Activate()
            CreateNewClass = OverwriteClass()

            If CreateNewClass = True Then
                result = MessageBox.Show("Do you want to overwrite the content of " & objItem.Name & "?", "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If result = DialogResult.No Then
                    Exit Sub
                End If
            End If

        Else
            CreateNewClass = True
        End If

        'if the class file is not present then create the class 
        If objItem Is Nothing Then

            CreateNewClass = True

            templateFile = objSolution.GetProjectItemTemplate("Class.zip", ProjExt)

            If SecurityFolderItem Is Nothing Then
                objENSItem = objProject.ProjectItems.AddFromTemplate(templateFile, itemName & FileExt)
                objItem = objProject.ProjectItems.Item(itemName & FileExt)
            Else
                objENSItem = SecurityFolderItem.ProjectItems.AddFromTemplate(templateFile, itemName & FileExt)
                objItem = SecurityFolderItem.ProjectItems.Item(itemName & FileExt)
            End If

            objProject.Save()
        End If

        objText = ApplicationObject.ActiveDocument.Selection
        Dim templatePath As String = GetTemplatesDirectory()
        ' The transform output in temp.txt is either inserted whole or merged, depending on
        ' CreateNewClass.
        XmlManager.Transform(CommandPath, templatePath & objXslt, projPath & "\temp.txt", objArgs)
        If CreateNewClass = True Then
            objText.StartOfDocument()
            objText.SelectAll()
            objText.Delete()
            objText.InsertFromFile(projPath & "\temp.txt")
        Else
            Dim content As String = FileManager.ReadFile(projPath & "\temp.txt")
            ParseDocument(objText, content)
        End If

        Cleanup(objText)
        objText.StartOfDocument()
        objText.SelectAll()
        objText.SmartFormat()
        objItem.Save()
        objText.GotoLine(1)
        ApplicationObject.ExecuteCommand("Edit.CollapsetoDefinitions")
    End Sub
#End Region

#End Region

#Region "Generators for the DLCore project "

#Region "Generate Data Layer Class"
    ''' <summary>
    ''' Generates a data layer class whose name comes from the ClassName attribute of the DLClass
    ''' child of the XML root. For example, a DLClass element with ClassName="Orders" targets the
    ''' item Orders plus FileExt.
    ''' </summary>
    Public Sub GenerateDLClass(ByVal CommandPath As String, ByVal ProjectName As String, Optional ByVal Language As String = "VB")

        Dim objXslt As String
        Dim objDom As New System.Xml.XmlDocument
        Dim objSolution As EnvDTE80.Solution2 = ApplicationObject.Solution
        Dim objItem, objENSItem As EnvDTE.ProjectItem
        Dim objArgs As XsltArgumentList
        Dim templateFile As String
        Dim itemName As String
        Dim projPath As String
        Dim objProject As EnvDTE.Project
        Dim objText As EnvDTE.TextSelection
        Dim CreateNewClass As Boolean = False
        Dim result As DialogResult


        projPath = GetProjectsDirectory()


        'set the project file path and get the template name
        objXslt = String.Empty
        objItem = Nothing

        If File.Exists(CommandPath) = False Then
            Throw New ApplicationException("Data source not found")
        End If

        objDom.Load(CommandPath)

        'Check to see if user has evaluation copy and table is qualified for evaluation 
        If FenteDor.Wizard.Program.IsEvaluation() Then
            If Not CheckParamters(objDom) Then
                MessageBox.Show("The evaluation copy can only be used with Northwind database tables")
                Exit Sub
            End If
        End If

        'set paths for the template and name for the generated code file
        itemName = objDom.DocumentElement.SelectSingleNode("DLClass/@ClassName").Value

        'Check if language was chosen
        If Not objDom Is Nothing Then
            If Language = "VB" Then
                objXslt = "\VB.NET\DataLayer\DLClass.XSL"
            Else
                objXslt = "\CSharp\DataLayer\DLClass.XSL"
            End If
            objArgs = New XsltArgumentList()
            objArgs.AddParam("CurrentDate", "", Date.Today.ToLongDateString)
        End If

        'find the data layer project
        For Each objProject In objSolution.Projects
            If objProject.Name = ProjectName Then
                Exit For
            End If
        Next

        'find the class file name XXX.vb
        objItem = objSolution.FindProjectItem(itemName & FileExt)

        ' As in the business layer generators, OverwriteClass decides between full replacement
        ' after confirmation and a merge through ParseDocument.
        If Not objItem Is Nothing Then
            objItem.Open()
            objItem.Document.Activate()
            CreateNewClass = OverwriteClass()
            If CreateNewClass = True Then
                result = MessageBox.Show("Do you want to overwrite the content of " & objItem.Name & "?", "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If result = DialogResult.No Then
                    Exit Sub
                End If
            End If
        Else
            CreateNewClass = True
        End If

        'if the class file is not present then create the file
        If objItem Is Nothing Then
            CreateNewClass = True
            templateFile = objSolution.GetProjectItemTemplate("Class.zip", ProjExt)

            'Check if there's any DLPromptFolder in the project
            If DLFolderItem Is Nothing Then
                objENSItem = objProject.ProjectItems.AddFromTemplate(templateFile, itemName & FileExt)
                objItem = objProject.ProjectItems.Item(itemName & FileExt)
            Else
                objENSItem = DLFolderItem.ProjectItems.AddFromTemplate(templateFile, itemName & FileExt)
                objItem = DLFolderItem.ProjectItems.Item(itemName & FileExt)
            End If

            objProject.Save()
        End If

        objText = ApplicationObject.ActiveDocument.Selection

        Dim templatePath As String = GetTemplatesDirectory()
        ' The same fixed temp.txt carries the DLClass.XSL output into the active document.
        XmlManager.Transform(CommandPath, templatePath & objXslt, projPath & "\temp.txt", objArgs)

        If CreateNewClass = True Then
            objText.StartOfDocument()
            objText.SelectAll()
            objText.Delete()
            objText.InsertFromFile(projPath & "\temp.txt")
        Else
            Dim content As String = FileManager.ReadFile(projPath & "\temp.txt")
            ParseDocument(objText, content)
        End If

        Cleanup(objText)
        objText.StartOfDocument()
        objText.SelectAll()
        objText.SmartFormat()
        ' Unlike the business layer generators, the caret is moved before Save and no collapse
        ' command is issued.
        objText.GotoLine(1)
        objItem.Save()

    End Sub
#End Region

#Region "Generate Data Layer Lookup Class"
    ''' <summary>
    ''' Generates a lookup class named by the ClassName attribute of the LPClass child of the root,
    ''' from DLLookupClass.XSL. There is no evaluation check here, and new files follow the same
    ''' DLFolderItem placement as GenerateDLClass.
    ''' </summary>
    Public Sub GenerateLookupClass(ByVal CommandPath As String, ByVal ProjectName As String, Optional ByVal Language As String = "VB")

        Dim objXslt As String
        Dim objDom As New System.Xml.XmlDocument
        Dim objItem, objENSItem As EnvDTE.ProjectItem
        Dim templatePath As String
        Dim objSolution As EnvDTE80.Solution2 = ApplicationObject.Solution
        Dim objArgs As XsltArgumentList
        Dim templateFile As String
        Dim itemName As String
        Dim projPath As String
        Dim objProject As EnvDTE.Project
        Dim objText As EnvDTE.TextSelection
        Dim CreateNewClass As Boolean = False
        Dim result As DialogResult
        projPath = GetProjectsDirectory()


        'set the project file path and get the template name
        objItem = Nothing
        objXslt = Nothing

        If File.Exists(CommandPath) = False Then
            Throw New ApplicationException("Data source not found")
        End If

        objDom.Load(CommandPath)

        'set paths for the template and name for the generated code file
        itemName = objDom.DocumentElement.SelectSingleNode("LPClass/@ClassName").Value

        'Check if language was chosen
        If Not objDom Is Nothing Then
            If Language = "VB" Then
                objXslt = "\VB.NET\DataLayer\DLLookupClass.XSL"
            Else
                objXslt = "\CSharp\DataLayer\DLLookupClass.XSL"
            End If
            objArgs = New XsltArgumentList()
            objArgs.AddParam("CurrentDate", "", Date.Today.ToLongDateString)
        End If

        'find the data layer project
        For Each objProject In objSolution.Projects
            If objProject.Name = ProjectName Then
                Exit For
            End If
        Next

        'find the class file name XXX.vb
        objItem = objSolution.FindProjectItem(itemName & FileExt)

        ' An existing lookup file found anywhere in the solution is opened and activated so that
        ' its selection is the one edited below.
        If Not objItem Is Nothing Then
            objItem.Open()
            objItem.Document.Activate()
            CreateNewClass = OverwriteClass()
            If CreateNewClass = True Then
                result = MessageBox.Show("Do you want to overwrite the content of " & objItem.Name & "?", "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If result = DialogResult.No Then
                    Exit Sub
                End If
            End If
        Else
            CreateNewClass = True
        End If

        'if the class file is not present then create the file
        If objItem Is Nothing Then
            CreateNewClass = True

            templateFile = objSolution.GetProjectItemTemplate("Class.zip", ProjExt)
            'Check if there's any DLPromptFolder in the project
            If DLFolderItem Is Nothing Then
                objENSItem = objProject.ProjectItems.AddFromTemplate(templateFile, itemName & FileExt)
                objItem = objProject.ProjectItems.Item(itemName & FileExt)
            Else
                objENSItem = DLFolderItem.ProjectItems.AddFromTemplate(templateFile, itemName & FileExt)
                objItem = DLFolderItem.ProjectItems.Item(itemName & FileExt)
            End If

            objProject.Save()
        End If

        objText = ApplicationObject.ActiveDocument.Selection
        templatePath = GetTemplatesDirectory()

        XmlManager.Transform(CommandPath, templatePath & objXslt, projPath & "\temp.txt", objArgs)
        ' The caret moves to the start before branching; the replace branch repeats this, and in
        ' the merge branch ParseDocument receives a selection positioned at the top.
        objText.StartOfDocument()
        If CreateNewClass = True Then
            objText.StartOfDocument()
            objText.SelectAll()
            objText.Delete()
            objText.InsertFromFile(projPath & "\temp.txt")
        Else
            Dim content As String = FileManager.ReadFile(projPath & "\temp.txt")
            ParseDocument(objText, content)
        End If
        ' After Cleanup the whole text is selected again for SmartFormat; SelectAll alone covers
        ' the document, so no second StartOfDocument is needed.
        Cleanup(objText)
        objText.SelectAll()
        objText.SmartFormat()
        objText.GotoLine(1)
        objItem.Save()

    End Sub
#End Region

#Region "Generate Data Layer Login Class"
    Public Sub GenerateDLLoginClass(ByVal CommandPath As String, ByVal ProjectName As String, Optional ByVal Language As String = "VB")

        Dim objXslt As String
        Dim objDom As New System.Xml.XmlDocument
        Dim objItem, objENSItem As EnvDTE.ProjectItem
        Dim templatePath As String
        Dim objSolution As EnvDTE80.Solution2 = ApplicationObject.Solution
        Dim objArgs As XsltArgumentList
        Dim templateFile As String
        Dim itemName As String
        Dim projPath As String
        Dim objProject As EnvDTE.Project
        Dim objText As EnvDTE.TextSelection
        Dim CreateNewClass As Boolean = False
        Dim result As DialogResult

        projPath = GetProjectsDirectory()

        'set the project file path and get the template name
        objItem = Nothing

        If File.Exists(CommandPath) = False Then
            Throw New ApplicationException("Data source not found")
        End If

        objDom.Load(CommandPath)

        'set paths for the template and name for the generated code file
        itemName = objDom.DocumentElement.SelectSingleNode("DLClass/@ClassName").Value

        'Check if language was chosen
        If Not objDom Is Nothing Then
            If Language = "VB" Then
                objXslt = "\VB.NET\DataLayer\DLLoginClass.XSL"
            Else
                objXslt = "\CSharp\DataLayer\DLLoginClass.XSL"
            End If
            objArgs = New XsltArgumentList()
            objArgs.AddParam("CurrentDate", "", Date.Today.ToLongDateString)
        End If

        'find the data layer project
        For Each objProject In objSolution.Projects
            If objProject.Name = ProjectName Then
                Exit For
            End If
        Next

        'find the class file name XXX.vb
        objItem = objSolution.FindProjectItem(itemName & FileExt)

        ' An existing file triggers the OverwriteClass choice and, in replace mode, the
        ' confirmation prompt.
        If Not objItem Is Nothing Then
            objItem.Open()
            objItem.Document.Activate()
            CreateNewClass = OverwriteClass()

            If CreateNewClass = True Then
                result = MessageBox.Show("Do you want to overwrite the content of " & objItem.Name & "?", "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If result = DialogResult.No Then
                    Exit Sub
                End If
            End If
        Else
            CreateNewClass = True
        End If

        'if the class file is not present then create the file
        If objItem Is Nothing Then
            CreateNewClass = True

            templateFile = objSolution.GetProjectItemTemplate("Class.zip", ProjExt)
            'Check if there's any DLPromptFolder in the project
            If DLFolderItem Is Nothing Then
                objENSItem = objProject.ProjectItems.AddFromTemplate(templateFile, itemName & FileExt)
                objItem = objProject.ProjectItems.Item(itemName & FileExt)
            Else
                objENSItem = DLFolderItem.ProjectItems.AddFromTemplate(templateFile, itemName & FileExt)
                objItem = DLFolderItem.ProjectItems.Item(itemName & FileExt)
            End If

            objProject.Save()
        End If

        objText = ApplicationObject.ActiveDocument.Selection
        templatePath = GetTemplatesDirectory()

        XmlManager.Transform(CommandPath, templatePath & objXslt, projPath & "\temp.txt", objArgs)
        objText.StartOfDocument()
        ' Replace mode swaps in the whole transform output; merge mode passes it to ParseDocument.
        If CreateNewClass = True Then
            objText.StartOfDocument()
            objText.SelectAll()
            objText.Delete()
            objText.InsertFromFile(projPath & "\temp.txt")
        Else
            Dim content As String = FileManager.ReadFile(projPath & "\temp.txt")
            ParseDocument(objText, content)
        End If

        ' This generator does not call Cleanup, so the output is only reformatted by SmartFormat
        ' before saving.
        objText.SelectAll()

        objText.SmartFormat()

        objText.GotoLine(1)
        objItem.Save()

    End Sub
#End Region

#End Region

#Region "Generators for UI "

#Region "Generate Windows Search Form"
    ''' <summary>
    ''' Produces two outputs for a Windows search form: the code file from WinSearchForm.XSL and the
    ''' designer file from WinSearchFormDesigner.XSL. Both are named by the ClassName attribute of
    ''' the SearchScreenClass child of the root, and a missing form is added from Form.zip at the
    ''' project root.
    ''' </summary>
    Public Sub GenerateWinSearchForm(ByVal CommandPath As String, ByVal ProjectName As String, Optional ByVal Language As String = "VB")

        Dim objXsltD As String
        Dim objXsltP As String
        Dim objDom As New System.Xml.XmlDocument
        Dim objSolution As EnvDTE80.Solution2 = ApplicationObject.Solution
        Dim objItem As EnvDTE.ProjectItem
        Dim objDInfo As EnvDTE.ProjectItem
        Dim templatePath As String
        Dim objArgs As XsltArgumentList
        Dim templateFile As String
        Dim objWinForm As String
        Dim projPath As String
        Dim objProject As EnvDTE.Project
        Dim objText As EnvDTE.TextSelection
        Dim OverwriteCode As Boolean
        Dim OverwriteDesigner As Boolean
        Dim result As DialogResult
        Dim resText As String

        projPath = GetProjectsDirectory()

        'set the project file path and get the template name
        objItem = Nothing
        objDInfo = Nothing

        objXsltD = Nothing
        objXsltP = Nothing

        ' Both flags default to True and stay True for a newly created form, so a new form gets
        ' both files fully written.
        OverwriteCode = True
        OverwriteDesigner = True

        ' Only the code transform receives these arguments; the designer transform is called
        ' without an argument list.
        objArgs = New XsltArgumentList()
        objArgs.AddParam("CurrentDate", "", Date.Today.ToShortDateString)

        If File.Exists(CommandPath) = False Then
            Throw New ApplicationException("Data source not found")
        End If

        objDom.Load(CommandPath)

        ' In an evaluation build a failed CheckParamters check shows a message and returns before
        ' any item is looked up.
        If FenteDor.Wizard.Program.IsEvaluation() = True Then
            If CheckParamters(objDom) = False Then
                MessageBox.Show("The evaluation copy can only be used with Northwind database tables")
                Exit Sub
            End If
        End If

        'Check if language was chosen
        If Language = "VB" Then
            objXsltD = "\VB.NET\Win\WinSearchFormDesigner.XSL"
            objXsltP = "\VB.NET\Win\WinSearchForm.XSL"

        Else
            objXsltD = "\CSharp\Win\WinSearchFormDesigner.XSL"
            objXsltP = "\CSharp\Win\WinSearchForm.XSL"
        End If

        'set paths for the template and name for the generated code file
        objWinForm = objDom.DocumentElement.SelectSingleNode("SearchScreenClass/@ClassName").Value
        'find the UI project
        For Each objProject In objSolution.Projects
            If objProject.Name = ProjectName Then
                Exit For
            End If
        Next

        'find the class file name
        objItem = objSolution.FindProjectItem(objWinForm & FileExt)

        If Not objItem Is Nothing Then
            objItem.Open()
            objItem.Document.Activate()
            ' View.ViewCode switches the editor to the form's code, so the active document shows
            ' code rather than the visual designer.
            ApplicationObject.ExecuteCommand("View.ViewCode")
            OverwriteCode = OverwriteClass()
            ' The two answers are independent, giving four cases: both True asks about code and
            ' designer, only code asks about code, only designer asks about the designer, and
            ' neither skips the prompt, merges the code and leaves the designer untouched.
            OverwriteDesigner = OverwriteUI()

            ' For a Boolean, `<> False` is the same test as `= True`.
            If OverwriteCode = True AndAlso OverwriteDesigner <> False Then

                resText = "Do you want to overwrite the content of " & objItem.Name & " and the designer?"

                result = MessageBox.Show(resText, "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If result = DialogResult.No Then
                    Exit Sub
                End If
            ElseIf OverwriteCode = True Then

                resText = "Do you want to overwrite the content of " & objItem.Name & "?"
                result = MessageBox.Show(resText, "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If result = DialogResult.No Then
                    Exit Sub
                End If
            ElseIf OverwriteDesigner = True Then

                resText = "Do you want to overwrite the content of " & objWinForm & " designer?"

                result = MessageBox.Show(resText, "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If result = DialogResult.No Then
                    Exit Sub
                End If
            End If

        Else

            OverwriteCode = True
            OverwriteDesigner = True

        End If

        'if the class file is not present then create the file
        If objItem Is Nothing Then

            OverwriteCode = True
            OverwriteDesigner = True

            ' Form.zip is added directly to objProject; this generator never places the form in a
            ' folder item.
            templateFile = objSolution.GetProjectItemTemplate("Form.zip", ProjExt)
            objDInfo = objProject.ProjectItems.AddFromTemplate(templateFile, objWinForm & FileExt)
            objProject.Save()
            ' The project is saved before the new item is looked up again by name.
            objItem = objProject.ProjectItems.Item(objWinForm & FileExt)
        End If


        templatePath = GetTemplatesDirectory()

        ' The form is reopened and switched to code view on both paths, so the selection taken
        ' next belongs to the code file.
        objItem.Open()
        objItem.Document.Activate()
        ApplicationObject.ExecuteCommand("View.ViewCode")

        XmlManager.Transform(CommandPath, templatePath & objXsltP, projPath & "\temp.txt", objArgs)
        objText = ApplicationObject.ActiveDocument.Selection

        If OverwriteCode = True Then

            objText.StartOfDocument()
            objText.SelectAll()
            objText.Delete()
            objText.InsertFromFile(projPath & "\temp.txt")
        Else
            Dim content As String = FileManager.ReadFile(projPath & "\temp.txt")
            ParseDocument(objText, content)

        End If

        ' Cleanup and formatting are wrapped so that any exception here is swallowed and the
        ' designer step still runs.
        Try
            Cleanup(objText)
            objText.StartOfDocument()
            objText.SelectAll()
            objText.SmartFormat()
            objText.GotoLine(1)
        Catch ex As Exception

        End Try


        'PROCESS DESIGNER ONLY
        If OverwriteDesigner = True Then

            ' The designer is a child item of the form whose name is the form name plus
            ' ".Designer" plus FileExt, for example CustomerSearch.Designer.vb when FileExt is
            ' ".vb".
            For Each item As EnvDTE.ProjectItem In objItem.ProjectItems

                'find the designer
                If item.Name = objWinForm & ".Designer" & FileExt Then
                    'load the item with the form designer info
                    item.Open()
                    ' Activating the designer item makes it the ActiveDocument, so the selection
                    ' read next belongs to the designer file.
                    item.Document.Activate()
                    objDInfo = item
                    Exit For
                End If
            Next

            objText = ApplicationObject.ActiveDocument.Selection
            ' The designer file is always replaced in full, never merged, and its stylesheet
            ' receives no CurrentDate value.
            XmlManager.Transform(CommandPath, templatePath & objXsltD, projPath & "\temp.txt")
            objText.StartOfDocument()
            objText.SelectAll()
            objText.Delete()
            objText.InsertFromFile(projPath & "\temp.txt")
            objText.SelectAll()
            objText.SmartFormat()
            objText.GotoLine(1)
            ' objDInfo holds the designer child found in the loop; for a new form it first held
            ' the AddFromTemplate result and is replaced when the designer child is found.
            objDInfo.Save()
        End If

        ' The form item is saved whether or not the designer was rewritten.
        objItem.Save()
        Try
            ' Switching to the visual designer comes last, and any failure there is ignored
            ' because both files have already been saved.
            ApplicationObject.ExecuteCommand("View.ViewDesigner")
        Catch ex As Exception

        End Try

    End Sub
#End Region

#End Region

#End Region

End Module

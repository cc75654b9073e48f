' Generates Windows Forms and web master page source inside the open Visual Studio solution by
' running XSL stylesheets over an XML description file, and writes App.config and Web.sitemap by
' copying a given file unchanged. Each generator loads the XML, reads the class name, picks VB.NET
' or CSharp stylesheets and finds the target project by name. It then either asks before
' overwriting an existing item or adds a new one from a Visual Studio item template. The code
' transform and the designer or markup transform share one temp.txt under the projects directory,
' so each output is consumed before the next transform writes that file again. All editing goes
' through ApplicationObject.ActiveDocument.Selection, so every step depends on the right document
' and view being activated just before it.
Imports Microsoft.VisualStudio.CommandBars
Imports System.Windows.Forms
Imports System.Xml.Xsl
Imports EnvDTE80
Imports EnvDTE
Imports FenteDor.Services
Imports FenteDor.Wizard
Partial Module GlobalModule

    ''' <summary>
    ''' Builds a data entry form from the XML at CommandPath in the project named ProjectName. The
    ''' class stylesheet fills FormName + FileExt and the designer stylesheet fills the nested
    ''' FormName.Designer file. Language "VB" selects the VB.NET stylesheets and any other value the
    ''' CSharp ones; a missing CommandPath throws ApplicationException before the solution is
    ''' touched.
    ''' </summary>
    Public Sub GenerateWinDataEntryForm(ByVal CommandPath As String, ByVal ProjectName As String, Optional ByVal Language As String = "VB")
        Dim vsSolution As Solution2 = ApplicationObject.Solution
        Dim project As Project
        Dim sTemplate As String
        Dim sDestinationPath As String
        Dim reader As System.Xml.XmlDocument = New System.Xml.XmlDocument
        Dim xslargumentlist As XsltArgumentList
        Dim FileName As String
        Dim FormName As String
        Dim strXsl As String
        Dim strDesignerXsl As String
        Dim message As String
        Dim projItem As ProjectItem
        Dim designerItem As ProjectItem
        Dim templatePath As String
        Dim OverwriteClass As Boolean
        Dim OverwriteUI As Boolean
        Dim selection As TextSelection

        ' Folder that receives temp.txt, the transform output that is pasted into the editor; both
        ' transforms in this method write the same file.
        sDestinationPath = GlobalModule.GetProjectsDirectory
        sTemplate = String.Empty
        projItem = Nothing
        designerItem = Nothing
        strDesignerXsl = Nothing
        strXsl = Nothing
        ' Both flags start True and only become False when an existing form is found and
        ' GlobalModule.OverwriteClass or OverwriteUI returns False.
        OverwriteClass = True
        OverwriteUI = True

        If Not System.IO.File.Exists(CommandPath) Then
            Throw New System.ApplicationException("Data source not found")
        End If
        reader.Load(CommandPath)
        ' In evaluation mode CheckParamters must accept the loaded document; otherwise the user
        ' gets a message and the method returns without changing anything.
        If Program.IsEvaluation Then
            If Not CheckParamters(reader) Then
                MessageBox.Show("The evaluation copy can only be used with Northwind database tables")
                Exit Sub
            End If
        End If

        ' The class name is the ClassName attribute of the root's DataEntryFormClass child; if
        ' that node is absent SelectSingleNode returns Nothing and reading Value throws.
        FormName = reader.DocumentElement.SelectSingleNode("DataEntryFormClass/@ClassName").Value

        ' Get template language
        If Not reader Is Nothing Then
            ' Stylesheet paths are relative to the templates folder, e.g. with Language "VB" the
            ' class stylesheet becomes <templates>\VB.NET\Win\WinDataEntryForm.XSL once
            ' GetTemplatesDirectory is prepended.
            If Language = "VB" Then
                strDesignerXsl = "\VB.NET\Win\WinDataEntryFormdesigner.XSL"
                strXsl = "\VB.NET\Win\WinDataEntryForm.XSL"
            Else
                strDesignerXsl = "\CSharp\Win\WinDataEntryFormdesigner.XSL"
                strXsl = "\CSharp\Win\WinDataEntryForm.XSL"
            End If
        End If
        xslargumentlist = New XsltArgumentList()
        ' CurrentDate is the only stylesheet parameter here; ToLongDateString formats today's date
        ' with the current culture.
        xslargumentlist.AddParam("CurrentDate", "", System.DateTime.Today.ToLongDateString)

        ' Exit For stops at the first project whose Name matches; project is only used further
        ' down when a new form item has to be added.
        For Each project In vsSolution.Projects
            ' Find the project from the passed paramter
            If project.Name = ProjectName Then
                Exit For
            End If
        Next

        ' Try to find file FormName.vb exists
        projItem = vsSolution.FindProjectItem(FormName & GlobalModule.FileExt)
        If Not projItem Is Nothing Then
            'Make sure that file is open because FindProjItem dosen't open file automatically
            projItem.Open()

            'Make sure that designer output window is active
            projItem.Document.Activate()

            ' Opening a form shows its designer; switching to the code view makes ActiveDocument
            ' the code text, which is what the prompts and later Selection calls refer to.
            ApplicationObject.ExecuteCommand("View.ViewCode", "")

            OverwriteClass = GlobalModule.OverwriteClass()
            OverwriteUI = GlobalModule.OverwriteUI()

            ' Three cases: both flags True asks about code and designer, one flag True asks about
            ' that part only, and both False skip the prompt and go on to merge the code without
            ' touching the designer. Answering No in any prompt returns before anything is
            ' written.
            If OverwriteClass AndAlso OverwriteUI Then
                ' FormName.vb and FormName.Designer.vb exist
                message = "Do you want to overwrite the content of " & projItem.Name & " and the designer?"
                Dim rst As DialogResult = MessageBox.Show(message, "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If rst = DialogResult.No Then
                    Exit Sub
                End If
            ElseIf OverwriteClass Then
                ' only FormName.vb exists
                message = "Do you want to overwrite the content of " & projItem.Name & "?"
                Dim rst As DialogResult = MessageBox.Show(message, "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If rst = DialogResult.No Then
                    Exit Sub
                End If
            ElseIf OverwriteUI Then
                ' only FormName.Designer.vb exists
                message = "Do you want to overwrite the content of " & FormName & " designer?"
                Dim rst As DialogResult = MessageBox.Show(message, "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If rst = DialogResult.No Then
                    Exit Sub
                End If
            End If
        Else
            OverwriteClass = True
            OverwriteUI = True
        End If

        ' Code file does not exist, create Visual Basic code file.
        If projItem Is Nothing Then
            ' Reached only when no form of this name exists; the Form item template is expected to
            ' create the code file with its nested designer file, which the designer search
            ' further down looks for.
            OverwriteClass = True
            OverwriteUI = True
            templatePath = vsSolution.GetProjectItemTemplate("Form.zip", ProjExt)
            projItem = project.ProjectItems.AddFromTemplate(templatePath, FormName & FileExt)
            project.Save()
            ' After saving, the item is fetched again from ProjectItems by name, and this lookup
            ' decides which item the rest of the method edits.
            projItem = project.ProjectItems.Item(FormName & FileExt)
        End If

        ' From here on templatePath holds the stylesheet folder instead of the item template path
        ' used above.
        templatePath = GetTemplatesDirectory()

        'Make sure that file is open because FindProjItem dosen't open file automatically
        projItem.Open()

        'Make sure that designer output window is active
        projItem.Document.Activate()

        ' Needed again because a newly added form has not been opened yet; for an existing form it
        ' brings the code view back after the prompt.
        ApplicationObject.ExecuteCommand("View.ViewCode", "")

        ' Writes the class source to temp.txt, which must be read below before the designer
        ' transform reuses the file.
        XmlManager.Transform(CommandPath, templatePath & strXsl, sDestinationPath & "\temp.txt", xslargumentlist)
        selection = ApplicationObject.ActiveDocument.Selection()

        ' Overwrite replaces the whole code document with temp.txt; otherwise ParseDocument
        ' receives the generated source as a string and works it into the existing text through
        ' the same selection.
        If OverwriteClass Then
            selection.StartOfDocument()
            selection.SelectAll()
            selection.Delete()
            selection.InsertFromFile(sDestinationPath & "\temp.txt")
        Else
            Dim source As String = FileManager.ReadFile(sDestinationPath & "\temp.txt")
            ParseDocument(selection, source)
        End If

        '-------------------------------------Clean up and Format----------------------------------
        Try
            ' Any exception from cleanup or formatting is swallowed, so a formatting failure never
            ' stops the designer step or the saves.
            Cleanup(selection)
            selection.StartOfDocument()
            selection.SelectAll()
            selection.SmartFormat()
            selection.GotoLine(1)
        Catch ex As Exception

        End Try

        ' The designer file is found among the form's nested items by full name, e.g. FormName
        ' "Customer" with FileExt ".vb" matches "Customer.Designer.vb"; if nothing matches,
        ' designerItem stays Nothing.
        If OverwriteUI Then
            For Each item As ProjectItem In projItem.ProjectItems
                If item.Name = FormName & ".Designer" & FileExt Then
                    item.Open()
                    'Make sure that file is open because FindProjItem dosen't open file automatically
                    item.Document.Activate()
                    designerItem = item

                    Exit For
                End If
            Next

            ' Selection is read again because the active document is now the designer file, not
            ' the code file edited above.
            selection = ApplicationObject.ActiveDocument.Selection()
            ' Overwrites temp.txt with the designer source; no XsltArgumentList is passed, so
            ' CurrentDate is not supplied to this stylesheet.
            XmlManager.Transform(CommandPath, templatePath & strDesignerXsl, sDestinationPath & "\temp.txt")

            selection.StartOfDocument()
            selection.SelectAll()
            selection.Delete()
            selection.InsertFromFile(sDestinationPath & "\temp.txt")

            selection.SelectAll()
            selection.SmartFormat()
            selection.GotoLine(1)

            ' The designer file is saved on its own; saving projItem below saves the code file.
            designerItem.Save()
        End If

        ' Save the project and end
        projItem.Save()

        Try
            ' Returning to the designer view happens after both saves, and an error here is
            ' ignored.
            ApplicationObject.ExecuteCommand("View.ViewDesigner", "")
        Catch ex As System.Exception

        End Try

    End Sub

    ''' <summary>
    ''' Follows the same steps as GenerateWinDataEntryForm with the WinMainForm stylesheets and no
    ''' evaluation check. Custom is handed to the class stylesheet as a parameter.
    ''' </summary>
    Public Sub GenerateWinMainForm(ByVal CommandPath As String, _
    ByVal ProjectName As String, Optional ByVal Custom As Boolean = False, Optional ByVal Language As String = "VB")
        Dim vsSolution As Solution2 = ApplicationObject.Solution
        Dim project As Project
        Dim sTemplate As String
        Dim sDestinationPath As String
        Dim reader As System.Xml.XmlDocument = New System.Xml.XmlDocument
        Dim xslargumentlist As XsltArgumentList
        Dim FileName As String
        Dim FormName As String
        Dim strXsl As String
        Dim strDesignerXsl As String
        Dim message As String
        Dim projItem As ProjectItem
        Dim designerItem As ProjectItem
        Dim templatePath As String
        Dim OverwriteClass As Boolean
        Dim OverwriteUI As Boolean
        Dim mProjectItems As ProjectItems
        Dim selection As TextSelection

        sDestinationPath = GlobalModule.GetProjectsDirectory
        sTemplate = String.Empty
        projItem = Nothing
        designerItem = Nothing
        strDesignerXsl = Nothing
        strXsl = Nothing
        OverwriteClass = True
        OverwriteUI = True


        Dim selProjects As Array
        selProjects = vsSolution.DTE().ActiveSolutionProjects

        If Not System.IO.File.Exists(CommandPath) Then
            Throw New System.ApplicationException("Data source not found")
        End If

        ' With no project selected in Solution Explorer the array is empty.
        Dim myProjectItem As Project = If(selProjects.Length > 0, selProjects(0), Nothing)

        reader.Load(CommandPath)
        ' Here the class name is the ClassName attribute on the root element itself; a missing
        ' attribute makes SelectSingleNode return Nothing and Value throw.
        FormName = reader.DocumentElement.SelectSingleNode("@ClassName").Value

        ' Get template language
        If Not reader Is Nothing Then
            If Language = "VB" Then
                strDesignerXsl = "\VB.NET\Win\WinMainFormDesigner.XSL"
                strXsl = "\VB.NET\Win\WinMainForm.XSL"
            Else
                strDesignerXsl = "\CSharp\Win\WinMainFormDesigner.XSL"
                strXsl = "\CSharp\Win\WinMainForm.XSL"
            End If
        End If
        xslargumentlist = New XsltArgumentList()
        xslargumentlist.AddParam("CurrentDate", "", System.DateTime.Today.ToLongDateString)
        ' Boolean.ToString yields "True" or "False", so the stylesheet receives one of those two
        ' strings in its Custom parameter.
        xslargumentlist.AddParam("Custom", "", Custom.ToString)
        For Each project In vsSolution.Projects
            ' Find the project from the passed paramter
            If project.Name = ProjectName Then
                Exit For
            End If
        Next

        ' Try to find file FormName.vb exists
        projItem = vsSolution.FindProjectItem(FormName & GlobalModule.FileExt)
        If Not projItem Is Nothing Then
            'Make sure that file is open because FindProjItem dosen't open file automatically
            projItem.Open()

            'Make sure that designer output window is active
            projItem.Document.Activate()

            ApplicationObject.ExecuteCommand("View.ViewCode", "")


            OverwriteClass = GlobalModule.OverwriteClass()
            OverwriteUI = GlobalModule.OverwriteUI()

            ' Both flags False leaves no prompt and leads to a merge of the code file only; No in
            ' any prompt exits with nothing written.
            If OverwriteClass AndAlso OverwriteUI Then
                ' FormName.vb and FormName.Designer.vb exist
                message = "Do you want to overwrite the content of " & projItem.Name & " and the designer?"
                Dim rst As DialogResult = MessageBox.Show(message, "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If rst = DialogResult.No Then
                    Exit Sub
                End If
            ElseIf OverwriteClass Then
                ' only FormName.vb exists
                message = "Do you want to overwrite the content of " & projItem.Name & "?"
                Dim rst As DialogResult = MessageBox.Show(message, "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If rst = DialogResult.No Then
                    Exit Sub
                End If
            ElseIf OverwriteUI Then
                ' only FormName.Designer.vb exists
                message = "Do you want to overwrite the content of " & FormName & " designer?"
                Dim rst As DialogResult = MessageBox.Show(message, "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If rst = DialogResult.No Then
                    Exit Sub
                End If
            End If
        Else
            OverwriteClass = True
            OverwriteUI = True
        End If

        ' Code file does not exist, create Visual Basic code file.
        If projItem Is Nothing Then
            OverwriteClass = True
            OverwriteUI = True
            ' Item template "Form.zip" for the language in ProjExt; the added item is looked up
            ' again by name after the project is saved.
            templatePath = vsSolution.GetProjectItemTemplate("Form.zip", ProjExt)
            Dim projectItemSource As ProjectItem = project.ProjectItems.AddFromTemplate(templatePath, FormName & FileExt)
            project.Save()
            projItem = project.ProjectItems.Item(FormName & FileExt)
        End If

        templatePath = GetTemplatesDirectory()

        'Make sure that file is open because FindProjItem dosen't open file automatically
        projItem.Open()

        'Make sure that designer output window is active
        projItem.Document.Activate()

        ApplicationObject.ExecuteCommand("View.ViewCode", "")

        ' The class output in temp.txt is consumed by the insert or by FileManager.ReadFile before
        ' the designer transform overwrites it.
        XmlManager.Transform(CommandPath, templatePath & strXsl, sDestinationPath & "\temp.txt", xslargumentlist)
        selection = ApplicationObject.ActiveDocument.Selection()

        If OverwriteClass Then
            selection.StartOfDocument()
            selection.SelectAll()
            selection.Delete()
            selection.InsertFromFile(sDestinationPath & "\temp.txt")
        Else
            Dim source As String = FileManager.ReadFile(sDestinationPath & "\temp.txt")
            ParseDocument(selection, source)
        End If

        '-------------------------------------Clean up and Format----------------------------------
        Try
            ' Failures while cleaning up or formatting the code are ignored so the designer file
            ' is still written.
            Cleanup(selection)
            selection.StartOfDocument()
            selection.SelectAll()
            selection.SmartFormat()
            selection.GotoLine(1)
        Catch ex As Exception

        End Try

        If OverwriteUI Then
            ' Only the nested item named FormName.Designer + FileExt is used as the designer file.
            For Each item As ProjectItem In projItem.ProjectItems
                If item.Name = FormName & ".Designer" & FileExt Then
                    item.Open()
                    'Make sure that file is open because FindProjItem dosen't open file automatically
                    item.Document.Activate()
                    designerItem = item

                    Exit For
                End If
            Next

            selection = ApplicationObject.ActiveDocument.Selection()
            ' The designer stylesheet gets no argument list, so neither CurrentDate nor Custom
            ' reaches it.
            XmlManager.Transform(CommandPath, templatePath & strDesignerXsl, sDestinationPath & "\temp.txt")

            selection.StartOfDocument()
            selection.SelectAll()
            selection.Delete()
            selection.InsertFromFile(sDestinationPath & "\temp.txt")

            selection.SelectAll()
            selection.SmartFormat()
            selection.GotoLine(1)
            designerItem.Save()
        End If

        ' Save the project and end
        projItem.Save()

        Try
            ' Opening the designer is best effort after all files are saved.
            ApplicationObject.ExecuteCommand("View.ViewDesigner", "")
        Catch ex As System.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same flow again with the WinLoginForm stylesheets; only CurrentDate is passed and there is
    ''' neither an evaluation check nor a Custom flag.
    ''' </summary>
    Public Sub GenerateWinLoginForm(ByVal CommandPath As String, ByVal ProjectName As String, _
    Optional ByVal Language As String = "VB")
        Dim vsSolution As Solution2 = ApplicationObject.Solution
        Dim project As Project
        Dim sTemplate As String
        Dim sDestinationPath As String
        Dim reader As System.Xml.XmlDocument = New System.Xml.XmlDocument
        Dim xslargumentlist As XsltArgumentList
        Dim FileName As String
        Dim FormName As String
        Dim strXsl As String
        Dim strDesignerXsl As String
        Dim message As String
        Dim projItem As ProjectItem
        Dim designerItem As ProjectItem
        Dim templatePath As String
        Dim OverwriteClass As Boolean
        Dim OverwriteUI As Boolean
        Dim mProjectItems As ProjectItems
        Dim selection As TextSelection

        sDestinationPath = GlobalModule.GetProjectsDirectory
        sTemplate = String.Empty
        projItem = Nothing
        designerItem = Nothing
        strDesignerXsl = Nothing
        strXsl = Nothing
        OverwriteClass = True
        OverwriteUI = True

        If Not System.IO.File.Exists(CommandPath) Then
            Throw New System.ApplicationException("Data source not found")
        End If

        reader.Load(CommandPath)
        ' Class name read from the root's ClassName attribute, as for the main form.
        FormName = reader.DocumentElement.SelectSingleNode("@ClassName").Value

        ' Get template language
        If Not reader Is Nothing Then
            If Language = "VB" Then
                strDesignerXsl = "\VB.NET\Win\WinLoginFormDesigner.XSL"
                strXsl = "\VB.NET\Win\WinLoginForm.XSL"
            Else
                strDesignerXsl = "\CSharp\Win\WinLoginFormDesigner.XSL"
                strXsl = "\CSharp\Win\WinLoginForm.XSL"
            End If
        End If
        xslargumentlist = New XsltArgumentList()
        xslargumentlist.AddParam("CurrentDate", "", System.DateTime.Today.ToLongDateString)

        ' The matched project is needed only if the form item has to be created.
        For Each project In vsSolution.Projects
            ' Find the project from the passed paramter
            If project.Name = ProjectName Then
                Exit For
            End If
        Next

        ' Try to find file FormName.vb exists
        projItem = vsSolution.FindProjectItem(FormName & GlobalModule.FileExt)
        If Not projItem Is Nothing Then
            'Make sure that file is open because FindProjItem dosen't open file automatically
            projItem.Open()

            'Make sure that designer output window is active
            projItem.Document.Activate()

            ApplicationObject.ExecuteCommand("View.ViewCode", "")


            OverwriteClass = GlobalModule.OverwriteClass()
            OverwriteUI = GlobalModule.OverwriteUI()

            ' Prompt text depends on which parts GlobalModule reports as overwritable; with
            ' neither, generation continues in merge mode.
            If OverwriteClass AndAlso OverwriteUI Then
                ' FormName.vb and FormName.Designer.vb exist
                message = "Do you want to overwrite the content of " & projItem.Name & " and the designer?"
                Dim rst As DialogResult = MessageBox.Show(message, "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If rst = DialogResult.No Then
                    Exit Sub
                End If
            ElseIf OverwriteClass Then
                ' only FormName.vb exists
                message = "Do you want to overwrite the content of " & projItem.Name & "?"
                Dim rst As DialogResult = MessageBox.Show(message, "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If rst = DialogResult.No Then
                    Exit Sub
                End If
            ElseIf OverwriteUI Then
                ' only FormName.Designer.vb exists
                message = "Do you want to overwrite the content of " & FormName & " designer?"
                Dim rst As DialogResult = MessageBox.Show(message, "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If rst = DialogResult.No Then
                    Exit Sub
                End If
            End If
        Else
            OverwriteClass = True
            OverwriteUI = True
        End If

        ' Code file does not exist, create Visual Basic code file.
        If projItem Is Nothing Then
            ' New form: both parts are written in full since there is nothing to merge with.
            OverwriteClass = True
            OverwriteUI = True
            templatePath = vsSolution.GetProjectItemTemplate("Form.zip", ProjExt)
            Dim projectItemSource As ProjectItem = project.ProjectItems.AddFromTemplate(templatePath, FormName & FileExt)
            project.Save()
            projItem = project.ProjectItems.Item(FormName & FileExt)
        End If

        templatePath = GetTemplatesDirectory()

        'Make sure that file is open because FindProjItem dosen't open file automatically
        projItem.Open()

        'Make sure that designer output window is active
        projItem.Document.Activate()

        ApplicationObject.ExecuteCommand("View.ViewCode", "")

        ' Class source first; the designer transform below writes temp.txt again.
        XmlManager.Transform(CommandPath, templatePath & strXsl, sDestinationPath & "\temp.txt", xslargumentlist)
        selection = ApplicationObject.ActiveDocument.Selection()

        ' Full replace versus ParseDocument merge is decided only by OverwriteClass.
        If OverwriteClass Then
            selection.StartOfDocument()
            selection.SelectAll()
            selection.Delete()
            selection.InsertFromFile(sDestinationPath & "\temp.txt")
        Else
            Dim source As String = FileManager.ReadFile(sDestinationPath & "\temp.txt")
            ParseDocument(selection, source)
        End If

        '-------------------------------------Clean up and Format----------------------------------
        Try
            ' Errors from cleanup or formatting are discarded.
            Cleanup(selection)
            selection.StartOfDocument()
            selection.SelectAll()
            selection.SmartFormat()
            selection.GotoLine(1)
        Catch ex As Exception

        End Try

        ' Designer rewrite runs only when OverwriteUI is True, which it always is for a newly
        ' created form.
        If OverwriteUI Then
            For Each item As ProjectItem In projItem.ProjectItems
                If item.Name = FormName & ".Designer" & FileExt Then
                    item.Open()
                    'Make sure that file is open because FindProjItem dosen't open file automatically
                    item.Document.Activate()
                    designerItem = item

                    Exit For
                End If
            Next

            selection = ApplicationObject.ActiveDocument.Selection()
            ' Designer source without stylesheet parameters.
            XmlManager.Transform(CommandPath, templatePath & strDesignerXsl, sDestinationPath & "\temp.txt")

            selection.StartOfDocument()
            selection.SelectAll()
            selection.Delete()
            selection.InsertFromFile(sDestinationPath & "\temp.txt")

            selection.SelectAll()
            selection.SmartFormat()
            selection.GotoLine(1)
            designerItem.Save()
        End If

        ' Save the project and end
        projItem.Save()

        Try
            ' Switching to the designer is attempted last and its failure ignored.
            ApplicationObject.ExecuteCommand("View.ViewDesigner", "")
        Catch ex As System.Exception

        End Try


    End Sub

    ''' <summary>
    ''' Writes App.config in the named project by copying the file at CommandPath into it unchanged;
    ''' no stylesheet is applied. An existing App.config anywhere in the solution is reused after
    ''' the user confirms, otherwise one is added from the AppConfiguration item template.
    ''' </summary>
    Public Sub GenerateWinConfig(ByVal CommandPath As String, ByVal ProjectName As String)
        Dim vsSolution As Solution2 = ApplicationObject.Solution
        Dim project As Project
        Dim sTemplate As String
        Dim sDestinationPath As String
        Dim ConfigName As String
        Dim strXsl As String
        Dim message As String
        Dim projItem As ProjectItem
        Dim templatePath As String
        Dim mProjectItems As ProjectItems
        Dim selection As TextSelection

        projItem = Nothing
        ' The target name is fixed, so the file handled is always App.config.
        ConfigName = "App"

        ' Try to find file ConfigName.config or? exists
        projItem = vsSolution.FindProjectItem(ConfigName & ".config")
        ' The prompt comes before the project search, so answering No returns without further
        ' lookups.
        If Not projItem Is Nothing Then
            Dim rst As DialogResult = MessageBox.Show("Do you want to overwrite the content of " & projItem.Name & "?", "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If rst = DialogResult.No Then
                Exit Sub
            End If
        End If

        For Each project In vsSolution.Projects
            ' Find the project from the passed paramter
            If project.Name = ProjectName Then
                Exit For
            End If
        Next

        ' Config file does not exist, create by using template.
        If projItem Is Nothing Then
            ' The item template is requested for the "VisualBasic" language regardless of ProjExt.
            Dim configTemplate As String = vsSolution.GetProjectItemTemplate("AppConfiguration.zip", "VisualBasic")
            Dim projectItemSource As ProjectItem = project.ProjectItems.AddFromTemplate(configTemplate, ConfigName & ".config")
            project.Save()
            projItem = project.ProjectItems.Item(ConfigName & ".config")
        End If

        Dim openfile As EnvDTE.Window = projItem.Open()

        'Make sure that file is open because FindProjItem dosen't open file automatically
        projItem.Document.Activate()

        templatePath = GetTemplatesDirectory()

        ' The whole document is cleared and replaced with the contents of CommandPath, so nothing
        ' from the previous App.config is kept.
        selection = ApplicationObject.ActiveDocument.Selection()
        selection.StartOfDocument()
        selection.SelectAll()
        selection.Delete()
        selection.InsertFromFile(CommandPath)

        ' Save the project and end
        project.Save()

    End Sub

    ''' <summary>
    ''' Writes Web.sitemap like GenerateWinConfig writes App.config: confirm if one exists,
    ''' otherwise add one from the SiteMap item template, then replace its contents with the file at
    ''' CommandPath. Here the item itself is saved instead of the project.
    ''' </summary>
    Public Sub GenerateWebSiteMap(ByVal CommandPath As String, ByVal ProjectName As String)

        Dim vsSolution As Solution2 = ApplicationObject.Solution
        Dim project As Project
        Dim sTemplate As String
        Dim sDestinationPath As String
        Dim reader As System.Xml.XmlDocument = New System.Xml.XmlDocument
        Dim ConfigName As String
        Dim strXsl As String
        Dim message As String
        Dim projItem As ProjectItem
        Dim templatePath As String
        Dim mProjectItems As ProjectItems
        Dim selection As TextSelection

        sDestinationPath = GlobalModule.GetProjectsDirectory
        projItem = Nothing
        ConfigName = "Web"

        ' Try to find file ConfigName.sitemap exists
        projItem = vsSolution.FindProjectItem(ConfigName & ".sitemap")
        If Not projItem Is Nothing Then
            Dim rst As DialogResult = MessageBox.Show("Do you want to overwrite the content of " & projItem.Name & "?", "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If rst = DialogResult.No Then
                Exit Sub
            End If
        End If

        For Each project In vsSolution.Projects
            ' Find the project from the passed paramter
            If project.Name = ProjectName Then
                Exit For
            End If
        Next

        ' Sitemap file does not exist, create by using template.
        If projItem Is Nothing Then
            ' The web item template folder is "Web/VisualBasic" whatever language the project
            ' uses.
            Dim sitemapTemplate As System.String = vsSolution.GetProjectItemTemplate("SiteMap.zip", "Web/VisualBasic")

            Dim projectItemSource As ProjectItem = project.ProjectItems.AddFromTemplate(sitemapTemplate, ConfigName & ".sitemap")
            project.Save()
            projItem = project.ProjectItems.Item(ConfigName & ".sitemap")
        End If

        templatePath = GetTemplatesDirectory()

        'Make sure that file is open because FindProjItem dosen't open file automatically
        projItem.Open()

        'Make sure that designer output window is active
        projItem.Document.Activate()

        ' Clearing the whole document first means the file at CommandPath becomes the complete
        ' sitemap.
        selection = ApplicationObject.ActiveDocument.Selection
        selection.StartOfDocument()
        selection.SelectAll()
        selection.Delete()
        selection.InsertFromFile(CommandPath)

        ' Save the project and end
        projItem.Save()

    End Sub

    ''' <summary>
    ''' Generates a master page: the strXsl output goes into the code file FormName.master + FileExt
    ''' and the strDesignerXsl output into the FormName.master markup. Unlike the form generators
    ''' there is no Cleanup call, and the markup is not smart-formatted.
    ''' </summary>
    Public Sub GenerateWebMasterPage(ByVal CommandPath As String, ByVal ProjectName As String, _
  Optional ByVal Custom As Boolean = False, Optional ByVal Language As String = "VB")
        Dim vsSolution As Solution2 = ApplicationObject.Solution
        Dim project As Project
        Dim sTemplate As String
        Dim sDestinationPath As String
        Dim reader As System.Xml.XmlDocument = New System.Xml.XmlDocument
        Dim xslargumentlist As XsltArgumentList
        Dim FileName As String
        Dim FormName As String
        Dim strXsl As String
        Dim strDesignerXsl As String
        Dim message As String

        Dim masterPageItem As ProjectItem
        Dim projItem As ProjectItem
        Dim designerItem As ProjectItem
        Dim templatePath As String
        Dim OverwriteClass As Boolean
        Dim OverwriteUI As Boolean
        Dim mProjectItems As ProjectItems
        Dim selection As TextSelection

        sDestinationPath = GlobalModule.GetProjectsDirectory
        projItem = Nothing
        designerItem = Nothing
        strDesignerXsl = Nothing
        strXsl = Nothing
        ' OverwriteClass starts False and OverwriteUI keeps its default False; both are set in the
        ' branches below before use.
        OverwriteClass = False

        If Not System.IO.File.Exists(CommandPath) Then
            Throw New System.ApplicationException("Data source not found")
        End If

        reader.Load(CommandPath)
        ' Page class name from the root's ClassName attribute; a missing attribute throws when
        ' Value is read.
        FormName = reader.DocumentElement.SelectSingleNode("@ClassName").Value

        ' Get template language
        If Language = "VB" Then
            strDesignerXsl = "\VB.NET\Web\WebMasterPageDesigner.XSL"
            strXsl = "\VB.NET\Web\WebMasterPage.XSL"
        Else
            strDesignerXsl = "\CSharp\Web\WebMasterPageDesigner.XSL"
            strXsl = "\CSharp\Web\WebMasterPage.XSL"
        End If

        xslargumentlist = New XsltArgumentList()
        xslargumentlist.AddParam("CurrentDate", "", System.DateTime.Today.ToLongDateString)
        xslargumentlist.AddParam("Custom", "", Custom.ToString)
        For Each project In vsSolution.Projects
            ' Find the project from the passed paramter
            If project.Name = ProjectName Then
                Exit For
            End If
        Next

        ' Try to find file PageName.master exists
        masterPageItem = vsSolution.FindProjectItem(FormName & ".master")
        ' FindProjectItem searches the whole solution: a master page of this name in another
        ' project is passed over for the target project's own, if it has one.
        masterPageItem = OwnProjectItem(masterPageItem, FormName & ".master", project)
        ' The existing master page is opened and switched to code view before GlobalModule decides
        ' which parts may be overwritten.
        If Not masterPageItem Is Nothing Then

            'Make sure that file is open because FindProjItem dosen't open file automatically
            masterPageItem.Open()

            'Make sure that designer output window is active
            masterPageItem.Document.Activate()

            ApplicationObject.ExecuteCommand("View.ViewCode", "")


            OverwriteClass = GlobalModule.OverwriteClass()
            OverwriteUI = GlobalModule.OverwriteUI()

            ' Same three prompts as the forms: both parts, code only, markup only, or no prompt
            ' and a merge when neither flag is set.
            If OverwriteClass AndAlso OverwriteUI Then
                ' FormName.vb and FormName.Designer.vb exist
                message = "Do you want to overwrite the content of " & masterPageItem.Name & " and the designer?"
                Dim rst As DialogResult = MessageBox.Show(message, "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If rst = DialogResult.No Then
                    Exit Sub
                End If
            ElseIf OverwriteClass Then
                ' only FormName.vb exists
                message = "Do you want to overwrite the content of " & masterPageItem.Name & "?"
                Dim rst As DialogResult = MessageBox.Show(message, "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If rst = DialogResult.No Then
                    Exit Sub
                End If
            ElseIf OverwriteUI Then
                ' only FormName.Designer.vb exists
                message = "Do you want to overwrite the content of " & FormName & " designer?"
                Dim rst As DialogResult = MessageBox.Show(message, "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If rst = DialogResult.No Then
                    Exit Sub
                End If
            End If
        Else
            ' No master page yet, so both code and markup are written in full.
            OverwriteClass = True
            OverwriteUI = True
        End If

        ' Top-level items of the project are searched first, for example "Site.master.vb" next to
        ' "Site.master"; a web project nests it under "Site.master" instead. The loop reuses
        ' projItem as its variable.
        For Each projItem In project.ProjectItems
            ' Matches a top-level code file, e.g. FormName "Site" with FileExt ".vb" gives
            ' "Site.master.vb".
            If projItem.Name = FormName & ".master" & FileExt Then
                ' we found item
                designerItem = projItem
                Exit For
            End If
        Next
        ' Only when no top-level code file exists is it looked up as a child of the existing
        ' master page.
        If designerItem Is Nothing AndAlso Not masterPageItem Is Nothing Then
            designerItem = masterPageItem.ProjectItems.Item(FormName & ".master" & FileExt)
        End If

        ' Code file does not exist, create Visual Basic code file.
        If masterPageItem Is Nothing Then
            ' Creates two items: the markup from the MasterPage item template under "Web\" +
            ' ProjExt, and the code file from the Class item template, e.g. "Site.master" and
            ' "Site.master.vb".
            OverwriteUI = True
            OverwriteClass = True
            Dim itemTemplate As String = vsSolution.GetProjectItemTemplate("MasterPage.zip", "Web\" & GlobalModule.ProjExt)
            Dim projectItemSource As ProjectItem = project.ProjectItems.AddFromTemplate(itemTemplate, FormName & ".master")
            project.Save()
            masterPageItem = project.ProjectItems.Item(FormName & ".master")

            ' The Class template supplies an empty code file that the transform below fills.
            itemTemplate = vsSolution.GetProjectItemTemplate("Class.zip", GlobalModule.ProjExt)
            Dim projectItemSource2 As ProjectItem = project.ProjectItems.AddFromTemplate(itemTemplate, FormName & ".master" & FileExt)
            project.Save()
            designerItem = project.ProjectItems.Item(FormName & ".master" & FileExt)
        End If

        ' Stylesheet folder for both transforms below.
        templatePath = GetTemplatesDirectory()

        'Make sure that file is open because FindProjItem dosen't open file automatically
        designerItem.Open()

        'Make sure that designer output window is active
        designerItem.Document.Activate()

        ' Code source with CurrentDate and Custom; temp.txt is consumed before the markup
        ' transform reuses it.
        XmlManager.Transform(CommandPath, templatePath & strXsl, sDestinationPath & "\temp.txt", xslargumentlist)
        selection = ApplicationObject.ActiveDocument.Selection()

        ' Full replace or ParseDocument merge of the code file, chosen by OverwriteClass.
        If OverwriteClass Then
            selection.StartOfDocument()
            selection.SelectAll()
            selection.Delete()
            selection.InsertFromFile(sDestinationPath & "\temp.txt")
        Else
            Dim source As String = FileManager.ReadFile(sDestinationPath & "\temp.txt")
            ParseDocument(selection, source)
        End If

        '-------------------------------------Format----------------------------------
        Try
            ' Formatting failures are ignored so the markup step still runs.
            selection.SelectAll()
            selection.SmartFormat()
            selection.GotoLine(1)
        Catch ex As Exception

        End Try

        ' Markup is rewritten only when OverwriteUI is True, always the case for a new master
        ' page.
        If OverwriteUI Then
            masterPageItem.Open()

            'Make sure that designer output window is active
            masterPageItem.Document.Activate()
            ' Switching to markup view makes the selection address the page source text rather
            ' than the design surface.
            ApplicationObject.ExecuteCommand("View.ViewMarkup", "")

            ' No stylesheet parameters are passed for the markup.
            XmlManager.Transform(CommandPath, templatePath & strDesignerXsl, sDestinationPath & "\temp.txt")
            selection = ApplicationObject.ActiveDocument.Selection()

            selection.StartOfDocument()
            selection.SelectAll()
            selection.Delete()
            selection.InsertFromFile(sDestinationPath & "\temp.txt")

            ' The markup is saved here and the project below; the code file is not saved on its
            ' own in this method.
            masterPageItem.Save()
        End If

        ' Save the project and end
        project.Save()

    End Sub

End Module

' Generates and refreshes files inside Visual Studio projects through the automation model: an
' .asax item, Web.config, XML and XSD files, typed dataset classes built by xsd.exe, and stored
' procedure scripts, plus the standard folder layout of new projects. Most generators follow one
' path: check that the description file exists, load it to read a name, find the target project by
' name, locate or create the item from a Visual Studio item template, then replace the active
' document's text through a TextSelection and save. Template output is first written to temp.txt
' under the projects directory and then inserted into the document. The private helpers at the end
' read overwrite markers in XML doc comments, either in the active document or in a content
' string, to decide which generated members are cut or kept.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Xml.Xsl
Imports System.Xml.XPath

Imports FenteDor.Services

Imports FenteDor.Wizard.Utils
Imports FenteDor.Wizard.Enumeration
Imports System.IO

Imports System.Runtime.InteropServices
Imports System.Collections.Specialized
Imports System.Windows.Forms

Imports VsWebSite
Imports EnvDTE

Partial Friend Module GlobalModule


#Region "Generate Code"


    ''' <summary>
    ''' Builds or refreshes &lt;ClassName&gt;.asax in the named project. The root element's
    ''' ClassName attribute names the item, WebGlobal.XSL for the chosen language produces its text,
    ''' and the user is asked before an existing item is replaced. Language is compared with "VB"
    ''' exactly, so any other value, including "vb", selects the CSharp template.
    ''' </summary>
    Friend Sub GenerateWebGlobal(ByVal CommandPath As String, ByVal ProjectName As String, Optional ByVal Language As String = "VB")

        Dim Sol As EnvDTE80.Solution2
        Dim Proj As Project

        Dim ProjItem As ProjectItem

        Dim CodeDoc As XmlDocument
        Dim FileTemplate As String
        Dim DestPath As String
        Dim XmlDirectory As String

        Dim ClassLibraryName As String


        ' The cast to Solution2 is what makes GetProjectItemTemplate available further down.
        Sol = CType(ApplicationObject.Solution, EnvDTE80.Solution2)

        CodeDoc = New XmlDocument
        DestPath = GetProjectsDirectory()

        FileTemplate = String.Empty
        ProjItem = Nothing


        ' A missing description file stops the method here, before any project or document is
        ' touched.
        If (System.IO.File.Exists(CommandPath) = False) Then
            Throw New ApplicationException("Data source not found")
        End If

        CodeDoc.Load(CommandPath)
        ' The root element must carry a ClassName attribute. For example, ClassName="Global" gives
        ' an item named Global.asax.
        ClassLibraryName = CodeDoc.DocumentElement.SelectSingleNode("@ClassName").Value


        ' Create the arguments for the transformations.
        ' PARAMETER
        Dim XslArgs As System.Xml.Xsl.XsltArgumentList

        ' CodeDoc was created and loaded above, so this block sets the template path and the
        ' CurrentDate parameter that the transform below receives.
        If (Not CodeDoc Is Nothing) Then

            If Language = "VB" Then
                FileTemplate = "\VB.NET\Web\WebGlobal.XSL"
            Else
                FileTemplate = "\CSharp\Web\WebGlobal.XSL"
            End If

            XslArgs = New System.Xml.Xsl.XsltArgumentList

            ' Add a parameter for the stylesheet code.
            XslArgs.AddParam("CurrentDate", "", Date.Today.ToLongDateString())
            ' PARAMETER

        End If

        'Find the Project
        For Each Proj In Sol.Projects

            ' Exit For keeps Proj on the project whose Name equals ProjectName (case-sensitive
            ' comparison). A newly created .asax is added to that project.
            If (Proj.Name = ProjectName) Then
                Exit For
            End If

        Next

        'AppItem
        ProjItem = Sol.FindProjectItem(ClassLibraryName + ".asax")

        ' FindProjectItem searches the whole solution, so an item with this name in any project
        ' triggers the overwrite prompt.
        If Not (ProjItem Is Nothing) Then
            ' Opening and activating the existing item makes it the active document, which is the
            ' one the TextSelection below edits.
            ProjItem.Open(Constants.vsViewKindPrimary)
            ProjItem.Document.Activate()
            Dim rst As DialogResult = MessageBox.Show("Do you want to overwrite the content of " + ProjItem.Name + "?", _
                                              "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

            ' Answering No leaves the item and the project unchanged.
            If rst = DialogResult.No Then
                Exit Sub
            End If

        End If

        ' No item exists yet. One is created from the GlobalAsax.zip template in the Web/ProjExt
        ' category, and then read back from the project by name.
        If ProjItem Is Nothing Then

            Dim AppFileTemplatePath As String

            ' ProjExt is a module-level value that picks the language subfolder of the web item
            ' templates.
            AppFileTemplatePath = Sol.GetProjectItemTemplate("GlobalAsax.zip", "Web/" & ProjExt)

            Dim AppAddProjItem As ProjectItem
            AppAddProjItem = Proj.ProjectItems.AddFromTemplate(AppFileTemplatePath, ClassLibraryName & ".asax")

            Proj.Save()

            ' Reading the item back by name gives the reference that ProjItem.Save uses at the
            ' end.
            ProjItem = Proj.ProjectItems.Item(ClassLibraryName & ".asax")

        End If


        'Change the active document
        Dim ts As EnvDTE.TextSelection

        ' The selection belongs to whichever document is active at this moment. All of its text is
        ' replaced below.
        ts = CType(ApplicationObject.ActiveDocument.Selection, EnvDTE.TextSelection)


        'Gets the xml file name
        XmlDirectory = GetTemplatesDirectory()

        ' The transform writes its result to temp.txt in the projects directory.
        ' GenerateStoredProceduresDocument and both GenerateStoredProcedures overloads stage their
        ' output in the same file.
        XmlManager.Transform(CommandPath, XmlDirectory & FileTemplate, DestPath & "\temp.txt", XslArgs)

        ' Selecting and deleting everything before InsertFromFile makes the template output
        ' replace the old text instead of being added to it. GotoLine(1) then leaves the caret at
        ' the top.
        ts.StartOfDocument()
        ts.SelectAll()
        ts.Delete()
        ts.InsertFromFile(DestPath & "\temp.txt")
        ts.GotoLine(1)

        ' The item is saved first and then the project, so both the text and the project
        ' membership of a new item are stored.
        ProjItem.Save()

        Proj.Save()

    End Sub

    ''' <summary>
    ''' Replaces the content of Web.Config in the named project with the file at CommandPath,
    ''' inserted as it is and not run through any transform. The user is asked first when the
    ''' solution already contains an item with that name.
    ''' </summary>
    Friend Sub GenerateWebConfig(ByVal CommandPath As String, ByVal ProjectName As String)

        Dim Sol As EnvDTE80.Solution2
        Dim Proj As Project

        Dim ProjItem As ProjectItem

        Dim FileTemplate As String
        Dim ConfigTemplate As String

    
        Sol = CType(ApplicationObject.Solution, EnvDTE80.Solution2)

        ProjItem = Nothing
        ConfigTemplate = "Web"

        'Config
        ProjItem = Sol.FindProjectItem(ConfigTemplate & ".Config")

        ' Here the existing item is not opened before the prompt. It is opened and activated
        ' further down, after the user agrees.
        If Not (ProjItem Is Nothing) Then

            Dim rst As DialogResult = MessageBox.Show("Do you want to overwrite the content of " + ProjItem.Name + "?", _
                                              "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

            If rst = DialogResult.No Then
                Exit Sub
            End If

        End If

        'Find the Project
        For Each Proj In Sol.Projects

            If (Proj.Name = ProjectName) Then
                Exit For
            End If

        Next

        If (ProjItem Is Nothing) Then

            Dim ConfigFileTemplatePath As String

            ' The config template is always taken from the Web\VisualBasic category, independent
            ' of ProjExt.
            ConfigFileTemplatePath = Sol.GetProjectItemTemplate("WebConfig.zip", "Web\VisualBasic")

            Dim ConfigAddProjItem As ProjectItem

            ConfigAddProjItem = Proj.ProjectItems.AddFromTemplate(ConfigFileTemplatePath, ConfigTemplate & ".config")

            Proj.Save()

            ProjItem = Proj.ProjectItems.Item(ConfigTemplate & ".config")

        End If


        ' Both an existing item and a newly added one are opened and activated here, so
        ' ActiveDocument.Selection refers to the config file.
        ProjItem.Open()
        ProjItem.Document.Activate()

        Dim ts As TextSelection

        ts = ApplicationObject.ActiveDocument.Selection

        Dim XmlDirectory As String
        XmlDirectory = GetTemplatesDirectory()

        ts = ApplicationObject.ActiveDocument.Selection
        ts.StartOfDocument(False)
        ts.SelectAll()
        ts.Delete()
        ' CommandPath must already hold the complete configuration text, because it replaces the
        ' document word for word.
        ts.InsertFromFile(CommandPath)

        Proj.Save()

    End Sub

    ''' <summary>
    ''' Adds a physical Images folder to the project and copies into it every file found directly in
    ''' the add-in's images directory. Directory.GetFiles does not descend into subdirectories.
    ''' </summary>
    Friend Sub AddImagesFolder(ByVal Proj As EnvDTE.Project)

        Dim ImageDirectory As String

        Dim Item As EnvDTE.ProjectItem = Proj.ProjectItems.AddFolder("Images", Constants.vsProjectItemKindPhysicalFolder)

        Dim files() As String

        files = System.IO.Directory.GetFiles(GetImagesDirectory())

        ' When the images directory is empty, the folder is still created but stays empty.
        If Not files Is Nothing And files.Length > 0 Then
            Dim ImageFile As String

            For Each ImageFile In files
                ' AddFromFileCopy copies the file into the new project folder and leaves the
                ' source file where it is.
                Dim X As EnvDTE.ProjectItem = Item.ProjectItems.AddFromFileCopy(ImageFile)
            Next

        End If

    End Sub

    ''' <summary>
    ''' Adds a physical Styles folder and copies Style.css from the styles directory into it. That
    ''' file must exist in the styles directory.
    ''' </summary>
    Friend Sub AddStylesFolder(ByVal Proj As EnvDTE.Project)
        Dim Visual As EnvDTE.ProjectItem = Proj.ProjectItems.AddFolder("Styles", Constants.vsProjectItemKindPhysicalFolder)
        Dim CSS As EnvDTE.ProjectItem = Visual.ProjectItems.AddFromFileCopy(GetStylesDirectory() & "\Style.css")

    End Sub

    ''' <summary>
    ''' Adds App_Code with BusinessLayer, DataLayer and Security folders inside it. The folder items
    ''' and their names are stored in module-level fields.
    ''' </summary>
    Friend Sub AddAppCodeFolder(ByVal Proj As EnvDTE.Project)

        AppFolderItem = Proj.ProjectItems.AddFolder("App_Code", Constants.vsProjectItemKindPhysicalFolder)
        BLFolderItem = AppFolderItem.ProjectItems.AddFolder("BusinessLayer", Constants.vsProjectItemKindPhysicalFolder)
        DLFolderItem = AppFolderItem.ProjectItems.AddFolder("DataLayer", Constants.vsProjectItemKindPhysicalFolder)
        SecurityFolderItem = AppFolderItem.ProjectItems.AddFolder("Security", Constants.vsProjectItemKindPhysicalFolder)

        ' Only the plain names are stored, not paths, and AddWinFolder stores the same values. So
        ' the layer names are identical whether the folders sit under App_Code or at the project
        ' root.
        BLFolder = "BusinessLayer"
        DLFolder = "DataLayer"
        SecurityFolder = "Security"

    End Sub

    ''' <summary>
    ''' Adds the same three layer folders directly at the project root and assigns the same
    ''' module-level fields that AddAppCodeFolder sets.
    ''' </summary>
    Friend Sub AddWinFolder(ByVal Proj As EnvDTE.Project)

        BLFolderItem = Proj.ProjectItems.AddFolder("BusinessLayer", Constants.vsProjectItemKindPhysicalFolder)
        DLFolderItem = Proj.ProjectItems.AddFolder("DataLayer", Constants.vsProjectItemKindPhysicalFolder)
        SecurityFolderItem = Proj.ProjectItems.AddFolder("Security", Constants.vsProjectItemKindPhysicalFolder)

        BLFolder = "BusinessLayer"
        DLFolder = "DataLayer"
        SecurityFolder = "Security"

    End Sub

    ''' <summary>
    ''' Writes &lt;Name&gt;.xml into the named project. The Name child of the description's root
    ''' names the file, DataManager.GetXml supplies the body, and a header from GetXmlInfo is placed
    ''' after the XML declaration. An existing file is reused without a prompt and its content
    ''' replaced.
    ''' </summary>
    Friend Sub GenerateXML(ByVal CommandPath As String, ByVal ProjectName As String)
        Dim Sol As EnvDTE80.Solution2

        Dim ProjItem As EnvDTE.ProjectItem

        Dim Proj As EnvDTE.Project

        Dim CodeDoc As XmlDocument
        Dim CSDLPath As String
        Dim FileTemplate As String
        Dim DestPath As String
        Dim XmlDirectory As String

        Dim ClassLibraryName As String


        Sol = CType(ApplicationObject.Solution, EnvDTE80.Solution2)


        CodeDoc = New XmlDocument
        DestPath = GetProjectsDirectory()


        ProjItem = Nothing

        If (System.IO.File.Exists(CommandPath) = False) Then
            Throw New ApplicationException("Data source not found")
        End If

        CodeDoc.Load(CommandPath)
        ' Name is read as a child element here, whereas GenerateWebGlobal reads a ClassName
        ' attribute. So the two methods expect differently shaped description files.
        ClassLibraryName = CodeDoc.DocumentElement.SelectSingleNode("Name").InnerText

        For Each Proj In Sol.Projects

            ' String.Equals is a case-sensitive ordinal comparison, so the project name must match
            ' exactly.
            If (Proj.Name.Equals(ProjectName)) Then

                Dim file As ProjectItem

                For Each file In Proj.ProjectItems

                    ' The file match ignores case and looks only at top-level items of the
                    ' project, not inside folders.
                    If String.Compare(ClassLibraryName + ".xml", file.Name, True) = 0 Then

                        ' Activating the found file makes it the document that
                        ' ActiveDocument.Selection edits below.
                        file.Open(Constants.vsViewKindPrimary)
                        file.Document.Activate()

                        ProjItem = file

                        Exit For

                    End If

                Next

                ' No matching file was found, so one is created from the XMLFile.zip template for
                ' ProjExt and then read back by name for the final Save.
                If (ProjItem Is Nothing) Then

                    Dim FileTemplatePath As String
                    FileTemplatePath = Sol.GetProjectItemTemplate("XMLFile.zip", ProjExt)

                    Dim AddProjItem As ProjectItem
                    AddProjItem = Proj.ProjectItems.AddFromTemplate(FileTemplatePath, ClassLibraryName & ".xml")

                    Proj.Save()

                    ProjItem = Proj.ProjectItems.Item(ClassLibraryName & ".xml")

                End If

                Dim xmlContent As String
                xmlContent = DataManager.GetXml(CommandPath)

                'Change the active document
                Dim ts As TextSelection

                Dim text As String

                ' The flag False asks GetXmlInfo for the XML-file variant of the header.
                ' GenerateSchema passes True.
                text = GetXmlInfo(System.IO.Path.GetFileName(CommandPath), False)

                ' From here on, the whole text of the active document is replaced by the generated
                ' XML.
                ts = CType(ApplicationObject.ActiveDocument.Selection, EnvDTE.TextSelection)
                ts.StartOfDocument()
                ts.SelectAll()
                ts.Delete()
                ts.SelectAll()

                ts.Insert(xmlContent)

                ts.StartOfDocument()

                ' If the generated XML starts with a declaration, the header goes on the line
                ' after it. Otherwise a UTF-8 declaration is written first, so the header never
                ' comes before a declaration, which XML requires to be first.
                If ts.FindText("?xml version") Then
                    ts.EndOfLine()
                    ts.NewLine()
                    ts.Insert(text)
                Else
                    ts.Insert("<?xml version='1.0' encoding='utf-8' ?> ")
                    ts.NewLine()
                    ts.Insert(text)
                    ts.NewLine()

                End If

                ts.SmartFormat()
                ts.GotoLine(1)

                ProjItem.Save()

            End If

        Next

    End Sub

    ''' <summary>
    ''' Regenerates &lt;Name&gt;.xsd in the named project. Any existing item with that name is
    ''' deleted, a new one is added from XSDSchema.zip, and its text becomes the output of
    ''' DataManager.GetSchema, preceded by the GetXmlInfo header with the schema flag set to True.
    ''' </summary>
    Friend Sub GenerateSchema(ByVal CommandPath As String, ByVal ProjectName As String)
        Dim Sol As EnvDTE80.Solution2

        Dim ProjItem As EnvDTE.ProjectItem

        Dim Proj As EnvDTE.Project

        Dim CodeDoc As XmlDocument
        Dim FileTemplate As String
        Dim DestPath As String
        Dim XmlDirectory As String

        Dim ClassLibraryName As String

        Sol = CType(ApplicationObject.Solution, EnvDTE80.Solution2)

        CodeDoc = New XmlDocument
        DestPath = GetProjectsDirectory()

        ProjItem = Nothing

        If (System.IO.File.Exists(CommandPath) = False) Then
            Throw New ApplicationException("Data source not found")
        End If

        CodeDoc.Load(CommandPath)
        ClassLibraryName = CodeDoc.DocumentElement.SelectSingleNode("Name").InnerText

        For Each Proj In Sol.Projects
            If (Proj.Name.Equals(ProjectName)) Then

                Dim file As ProjectItem

                For Each file In Proj.ProjectItems

                    If String.Compare(ClassLibraryName + ".xsd", file.Name, True) = 0 Then

                        ' Delete removes the existing item so that the template below can add a
                        ' fresh one under the same name. The old content is not reused.
                        file.Delete()
                        Exit For

                    End If

                Next

                ' ProjItem is not assigned in the loop above, so this branch runs for every
                ' matching project and always adds the item.
                If (ProjItem Is Nothing) Then

                    Dim FileTemplatePath As String
                    FileTemplatePath = Sol.GetProjectItemTemplate("XSDSchema.zip", ProjExt)

                    Dim AddProjItem As ProjectItem
                    AddProjItem = Proj.ProjectItems.AddFromTemplate(FileTemplatePath, ClassLibraryName & ".xsd")

                    Proj.Save()

                    ProjItem = Proj.ProjectItems.Item(ClassLibraryName & ".xsd")

                End If

                'Get the schema code
                Dim schema As String
                schema = DataManager.GetSchema(CommandPath)

                'Change the active document
                Dim ts As TextSelection
                Dim text As String

                text = GetXmlInfo(System.IO.Path.GetFileName(CommandPath), True)

                ' View.ViewCode opens the current item in its code view, so the selection taken
                ' next works on the schema as text.
                ApplicationObject.ExecuteCommand("View.ViewCode", "")
                ts = CType(ApplicationObject.ActiveDocument.Selection, EnvDTE.TextSelection)

                ts.StartOfDocument()
                ts.SelectAll()
                ts.Delete()
                ts.SelectAll()
                ts.LineDown()

                ts.Insert(schema)

                ts.StartOfDocument()

                ' Unlike GenerateXML, no declaration is added when the schema lacks one. In that
                ' case the header is inserted at the top of the document.
                If ts.FindText("?xml version") Then
                    ts.EndOfLine()
                    ts.NewLine()
                    ts.Insert(text)
                Else
                    ts.Insert(text)
                    ts.NewLine()

                End If

                ts.SmartFormat()
                ts.GotoLine(1)

                ProjItem.Save()

            End If

        Next

    End Sub


    ''' <summary>
    ''' CommandName is a name, not a path. The description must already exist as CommandName.xml in
    ''' the DataEntry folder of the selected project (GlobalModule.ProjectName). When it does not,
    ''' the call ends without any message.
    ''' </summary>
    Friend Sub GenerateTypedDataset(ByVal CommandName As String, ByVal ProjectName As String)

        Dim Sol As EnvDTE80.Solution2

        Dim ProjItem As EnvDTE.ProjectItem

        Dim Proj As EnvDTE.Project

        Dim CodeDoc As XmlDocument
        Dim FileTemplate As String
        Dim DestPath As String
        Dim XmlPath As String
        Dim XmlDirectory As String

        Dim DatasetName As String

        Sol = CType(ApplicationObject.Solution, EnvDTE80.Solution2)

        CodeDoc = New XmlDocument
        DestPath = GetProjectsDirectory()

        ' The ProjectName parameter only chooses which project receives the class below. The
        ' description is read from the folder of GlobalModule.ProjectName, so the two can name
        ' different projects.
        XmlPath = GetDataEntryDirectory(GlobalModule.ProjectName) & "\" & CommandName & ".xml"

        ProjItem = Nothing

        If Not File.Exists(XmlPath) Then
            Exit Sub
        End If

        CodeDoc.Load(XmlPath)
        ' Example: with <Name>Customer</Name>, DatasetName is CustomerDataset, and the project
        ' item is CustomerDataset followed by FileExt.
        DatasetName = CodeDoc.DocumentElement.SelectSingleNode("Name").InnerText & "Dataset"

        For Each Proj In Sol.Projects
            If (Proj.Name.Equals(ProjectName)) Then

                Dim file As ProjectItem

                For Each file In Proj.ProjectItems

                    ' Any existing class with the dataset's name is removed first (names compared
                    ' without regard to case), so the item added next starts from the Class.zip
                    ' template.
                    If String.Compare(DatasetName & FileExt, file.Name, True) = 0 Then

                        file.Delete()
                        Exit For

                    End If

                Next

                If (ProjItem Is Nothing) Then

                    Dim FileTemplatePath As String
                    FileTemplatePath = Sol.GetProjectItemTemplate("Class.zip", ProjExt)

                    Dim AddProjItem As ProjectItem
                    AddProjItem = Proj.ProjectItems.AddFromTemplate(FileTemplatePath, DatasetName & FileExt)

                    Proj.Save()

                    ProjItem = Proj.ProjectItems.Item(DatasetName & FileExt)

                End If

                Dim xsdFileName As String
                Dim XmlFileName As String
                Dim command As String
                Dim processDirectory As String

                ' xsd.exe is expected in the add-in assembly's directory. The trailing space
                ' becomes part of the file name passed to Process.
                processDirectory = GetAssemblyDirectory() + "\xsd.exe "
                ' Both files live in the temp folder. xsd.exe names its output after the schema,
                ' so with /language:VB it writes CustomerDataset.vb for CustomerDataset.xsd, and
                ' XmlFileName points there when FileExt is .vb.
                xsdFileName = System.IO.Path.GetTempPath & "\" & DatasetName & ".xsd"
                XmlFileName = System.IO.Path.GetTempPath & "\" & DatasetName & FileExt

                ' DataManager.SaveSchema writes the schema of the XML description to the temp .xsd
                ' that xsd.exe reads.
                DataManager.SaveSchema(XmlPath, xsdFileName)

                Dim p As New System.Diagnostics.Process

                p.StartInfo.FileName = processDirectory
                p.StartInfo.WorkingDirectory = System.IO.Path.GetTempPath

                ' The bare .xsd file name resolves because WorkingDirectory is the temp folder
                ' where SaveSchema wrote it.
                command = " /dataset /language:VB " & DatasetName & ".xsd"
                p.StartInfo.Arguments = command
                p.Start()

                'Wait until xsd.exe is finished

                p.WaitForExit()
                ' WaitForExit comes before InsertFromFile, so the generated class file is complete
                ' before it is read.
                p.Dispose()

                'Change the active document
                Dim ts As TextSelection
                ' The generated class replaces the whole text of whichever document is active at
                ' this point.
                ts = CType(ApplicationObject.ActiveDocument.Selection, EnvDTE.TextSelection)

                ts.StartOfDocument()
                ts.SelectAll()
                ts.Delete()
                ts.SelectAll()
                ts.LineDown()
                ' InsertFromFile reads the class that xsd.exe produced into the cleared document.
                ts.InsertFromFile(XmlFileName)
                ts.StartOfDocument()

                ts.SmartFormat()
                ts.GotoLine(1)

                ProjItem.Save()

            End If

        Next


    End Sub


    ''' <summary>
    ''' Writes &lt;TableName&gt;.sql into the named project from the StoredProcedures1.XSL template.
    ''' An existing item with exactly that name is reused; otherwise one is added from the
    ''' CodeFile.zip template in the VisualBasic category.
    ''' </summary>
    Friend Sub GenerateStoredProceduresDocument(ByVal CommandPath As String, ByVal ProjectName As String, ByVal TableName As String)
        Dim Sol As EnvDTE80.Solution2

        Dim ClassLibraryProject As Project
        Dim ProjItem As ProjectItem

        Dim CodeDoc As XmlDocument
        Dim FileTemplate As String
        Dim DestPath As String
        Dim XmlDirectory As String

        Dim fileName As String


        Sol = CType(ApplicationObject.Solution, EnvDTE80.Solution2)
        CodeDoc = New XmlDocument

        DestPath = GetProjectsDirectory()

        ProjItem = Nothing

        FileTemplate = String.Empty

        If (System.IO.File.Exists(CommandPath) = False) Then
            Throw New ApplicationException("Data source not found")
        End If

        CodeDoc.Load(CommandPath)

        ' The template path is fixed to the VB.NET CSLA folder and does not depend on ProjExt or
        ' on any language parameter.
        FileTemplate = "\VB.NET\CSLA\StoredProcedures1.XSL"
        XmlDirectory = GetTemplatesDirectory()

        fileName = TableName & ".sql"

        ' Locate the ClassLibrary project.
        For Each ClassLibraryProject In Sol.Projects

            If (ClassLibraryProject.Name.Equals(ProjectName)) Then
                Dim file As ProjectItem

                For Each file In ClassLibraryProject.ProjectItems

                    ' Unlike the XML and XSD generators, this name comparison is case-sensitive.
                    ' For example, "Orders.SQL" would not match "Orders.sql" and a second item
                    ' would be added.
                    If (file.Name = fileName) Then
                        file.Open(Constants.vsViewKindPrimary)
                        file.Document.Activate()
                        ProjItem = file
                        Exit For

                    End If

                Next

                If (ProjItem Is Nothing) Then

                    Dim fileTemplatePath As String
                    fileTemplatePath = Sol.GetProjectItemTemplate("CodeFile.zip", "VisualBasic")

                    Dim AddProjItem As ProjectItem
                    AddProjItem = ClassLibraryProject.ProjectItems.AddFromTemplate(fileTemplatePath, fileName)

                    ClassLibraryProject.Save()

                    ProjItem = ClassLibraryProject.ProjectItems.Item(fileName)

                End If

                Dim ts As TextSelection
                ts = CType(ApplicationObject.ActiveDocument.Selection, EnvDTE.TextSelection)

                ' No XSLT arguments are passed, so the template runs without the CurrentDate
                ' parameter that GenerateWebGlobal supplies.
                XmlManager.Transform(CommandPath, XmlDirectory & FileTemplate, DestPath & "\temp.txt")

                ts.StartOfDocument()
                ts.SelectAll()
                ts.Delete()
                ts.InsertFromFile(DestPath & "\temp.txt")
                ts.SelectAll()
                ts.GotoLine(1)

                ProjItem.Save()

            End If

        Next


    End Sub

    ''' <summary>
    ''' Transforms the description with StoredProcedures.XSL into a SQL batch and passes that text
    ''' to ExecuteBatchQuery. The script is not added to any project file.
    ''' </summary>
    Friend Sub GenerateStoredProcedures(ByVal CommandPath As String)

        Dim ClassLibraryProject As Project
        Dim ProjItem As ProjectItem

        Dim CodeDoc As XmlDocument
        Dim FileTemplate As String
        Dim DestPath As String
        Dim XmlDirectory As String

        Dim clearText As String

        Dim fileName As String

        DestPath = GetProjectsDirectory()

        CodeDoc = New XmlDocument
        ProjItem = Nothing
        clearText = String.Empty

        If (System.IO.File.Exists(CommandPath) = False) Then
            Throw New ApplicationException("Data source not found")
        End If

        CodeDoc.Load(CommandPath)

        FileTemplate = "\VB.NET\DataLayer\StoredProcedures.XSL"
        XmlDirectory = GetTemplatesDirectory()

        fileName = "StoredProcedures.sql"

        XmlManager.Transform(CommandPath, XmlDirectory & FileTemplate, DestPath & "\temp.txt")

        ' The staged temp.txt output is read back as a single string, which becomes the batch
        ' text.
        clearText = FileManager.ReadFile(DestPath & "\temp.txt")

        ' ExecuteBatchQuery receives the loaded document, the batch text and the original path.
        ExecuteBatchQuery(CodeDoc, clearText, CommandPath)

    End Sub

    ''' <summary>
    ''' Same steps as the overload above, except that the data-layer project is passed on to
    ''' ExecuteBatchQuery as well.
    ''' </summary>
    Friend Sub GenerateStoredProcedures(ByVal CommandPath As String, ByVal DLProject As EnvDTE.Project)

        Dim ClassLibraryProject As Project
        Dim ProjItem As ProjectItem

        Dim CodeDoc As XmlDocument
        Dim FileTemplate As String
        Dim DestPath As String
        Dim XmlDirectory As String

        Dim clearText As String

        Dim fileName As String

        DestPath = GetProjectsDirectory()

        CodeDoc = New XmlDocument
        ProjItem = Nothing
        clearText = String.Empty

        If (System.IO.File.Exists(CommandPath) = False) Then
            Throw New ApplicationException("Data source not found")
        End If

        CodeDoc.Load(CommandPath)

        FileTemplate = "\VB.NET\DataLayer\StoredProcedures.XSL"
        XmlDirectory = GetTemplatesDirectory()

        fileName = "StoredProcedures.sql"

        XmlManager.Transform(CommandPath, XmlDirectory & FileTemplate, DestPath & "\temp.txt")

        clearText = FileManager.ReadFile(DestPath & "\temp.txt")

        ExecuteBatchQuery(CodeDoc, clearText, CommandPath, DLProject)

    End Sub
#End Region

#Region "Body Generation"

    ''' <summary>
    ''' Returns True when the exact private-variables marker with value Y appears in the active
    ''' document. FindPattern searches forward from the selection, so moving to the start first lets
    ''' the search begin at the top. A match leaves the selection on the marker.
    ''' </summary>
    Private Function OverwritePrivateRegion() As Boolean
        Dim ts As TextSelection

        ts = ApplicationObject.ActiveDocument.Selection
        ts.StartOfDocument()

        If (ts.FindPattern("<overwrite_private_variables>Y</overwrite_private_variables>")) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Same test as OverwritePrivateRegion, for the public-variables marker. It also moves the
    ''' selection to the match.
    ''' </summary>
    Private Function OverwritePublicRegion() As Boolean
        Dim ts As TextSelection

        ts = ApplicationObject.ActiveDocument.Selection
        ts.StartOfDocument()

        If (ts.FindPattern("<overwrite_public_variables>Y</overwrite_public_variables>")) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Same test for the criteria marker, searched from the top of the active document.
    ''' </summary>
    Private Function OverwriteCriteriaRegion() As Boolean
        Dim ts As TextSelection

        ts = ApplicationObject.ActiveDocument.Selection
        ts.StartOfDocument()

        If (ts.FindPattern("<overwrite_criteria>Y</overwrite_criteria>")) Then
            Return True
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' This check does not move to the start of the document, so the search begins at the current
    ''' selection. Where the caret was left by earlier calls therefore affects the result.
    ''' </summary>
    Private Function OverwriteClass() As Boolean
        Dim ts As TextSelection

        ts = ApplicationObject.ActiveDocument.Selection

        If (ts.FindPattern("<overwrite_me>Y</overwrite_me>")) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Same test for the UI marker, searched from the top of the active document.
    ''' </summary>
    Private Function OverwriteUI() As Boolean
        Dim ts As TextSelection

        ts = ApplicationObject.ActiveDocument.Selection
        ts.StartOfDocument()

        If (ts.FindPattern("<overwrite_ui>Y</overwrite_ui>")) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Deletes from the document behind sel each property, sub or function whose doc comment
    ''' carries an overwrite_ marker set to Y, starting at the first #Region at or after the
    ''' selection. For each &lt;summary&gt;, the line of the next #End Region bounds the member; if
    ''' the marker line lies past it, parsing restarts at that region end through a recursive call.
    ''' A matched member is removed from its summary line through its End keyword.
    ''' </summary>
    Private Sub ParseYRegions(ByVal sel As EnvDTE.TextSelection)

        If (sel.FindPattern("#Region")) Then

            Dim nextLine As Long
            Dim currentLine As String
            Dim regionEndLine As Object
            Dim regionEndColumn As Long

            ' Selecting the #Region line moves the selection past it, so the following <summary>
            ' search starts after the region header.
            sel.SelectLine()
            currentLine = sel.Text

            ' Each pass records the <summary> line and the line of the next #End Region. It then
            ' returns to the summary line to look for its overwrite_ marker.
            While (sel.FindPattern("<summary>"))

                nextLine = sel.TopPoint.Line
                ' Column 1 makes each deleted span start at the beginning of the summary line,
                ' which takes the comment markers with it.
                regionEndColumn = 1

                ' The end line is recorded only to detect a marker that lies beyond the current
                ' region. The selection is moved back to the summary line right after.
                sel.FindPattern(VB_END_REGION)
                regionEndLine = sel.TopPoint.Line

                sel.GotoLine(nextLine)


                ' This finds the first overwrite_ text at or after the summary line, which may
                ' belong to this member or to a later one.
                If (sel.FindPattern("overwrite_")) Then

                    sel.SelectLine()

                    If (sel.Text.Contains("<overwrite_property>Y</overwrite_property>")) Then
                        ' The marker lies after the region end, so it belongs to a following
                        ' region. Parsing restarts there and handles that region's members
                        ' recursively.
                        If (regionEndLine < sel.TopPoint.Line) Then
                            sel.GotoLine(regionEndLine)
                            ParseYRegions(sel)
                        End If
                        If (sel.FindPattern("End Property")) Then
                            sel.SwapAnchor()
                            sel.MoveToDisplayColumn(CInt(nextLine), regionEndColumn, True)
                            sel.Delete()
                        End If
                    ElseIf (sel.Text.Contains("<overwrite_sub>Y</overwrite_sub>")) Then
                        If (regionEndLine < sel.TopPoint.Line) Then
                            sel.GotoLine(regionEndLine)
                            ParseYRegions(sel)
                        End If
                        If (sel.FindPattern("End Sub")) Then
                            ' Same span selection and delete as the property case, closed by End
                            ' Sub.
                            sel.SwapAnchor()
                            sel.MoveToDisplayColumn(CInt(nextLine), regionEndColumn, True)
                            sel.Delete()
                        End If
                    ElseIf (sel.Text.Contains("<overwrite_function>Y</overwrite_function>")) Then
                        If (regionEndLine < sel.TopPoint.Line) Then
                            sel.GotoLine(regionEndLine)
                            ParseYRegions(sel)
                        End If
                        If (sel.FindPattern("End Function")) Then
                            ' Same span selection and delete as the property case, closed by End
                            ' Function.
                            sel.SwapAnchor()
                            sel.MoveToDisplayColumn(CInt(nextLine), regionEndColumn, True)
                            sel.Delete()
                        End If
                    End If

                End If

            End While

        End If

    End Sub

    ''' <summary>
    ''' Collects, rather than deletes, the members whose marker is N. The walk through regions,
    ''' summaries and the recursive restart past a region end mirrors ParseYRegions. For each such
    ''' member, the first line at or after the marker that contains Property, Sub or Function is
    ''' added to N_Methods, trimmed.
    ''' </summary>
    Private Sub ParseNRegions(ByVal sel As EnvDTE.TextSelection, ByVal N_Methods As StringCollection)

        If (sel.FindPattern("#Region")) Then

            Dim nextLine As Long
            Dim currentLine As String
            Dim regionEndLine As Object
            Dim regionEndColumn As Long

            sel.SelectLine()
            currentLine = sel.Text

            While (sel.FindPattern("<summary>"))

                nextLine = sel.TopPoint.Line
                regionEndColumn = CInt(sel.TopPoint.AtStartOfLine)

                sel.FindPattern(VB_END_REGION)
                regionEndLine = sel.TopPoint.Line

                ' Returning to the summary line makes the marker search start at this member's
                ' comment and not at the region end.
                sel.GotoLine(nextLine)

                If (sel.FindPattern("overwrite_")) Then

                    sel.SelectLine()

                    If (sel.Text.Contains("<overwrite_property>N</overwrite_property>")) Then
                        If (regionEndLine < sel.TopPoint.Line) Then
                            sel.GotoLine(regionEndLine)
                            ParseNRegions(sel, N_Methods)
                        End If
                        If (sel.FindPattern("Property")) Then
                            sel.SelectLine()
                            ' Trimming removes indentation, so the entry can later be found with
                            ' IndexOf even inside differently indented text, such as the n_method
                            ' that ParseNContent searches for.
                            N_Methods.Add(sel.Text.Trim)
                        End If

                    ElseIf (sel.Text.Contains("<overwrite_sub>N</overwrite_sub>")) Then
                        If (regionEndLine < sel.TopPoint.Line) Then
                            sel.GotoLine(regionEndLine)
                            ParseNRegions(sel, N_Methods)
                        End If
                        If (sel.FindPattern("Sub")) Then
                            sel.SelectLine()
                            ' Same collection step for a Sub marked N. The trimmed declaration
                            ' line is added once per match.
                            N_Methods.Add(sel.Text.Trim)
                        End If

                    ElseIf (sel.Text.Contains("<overwrite_function>N</overwrite_function>")) Then
                        If (regionEndLine < sel.TopPoint.Line) Then
                            sel.GotoLine(regionEndLine)
                            ParseNRegions(sel, N_Methods)
                        End If

                        If (sel.FindPattern("Function")) Then
                            sel.SelectLine()
                            ' Same collection step for a Function marked N.
                            N_Methods.Add(sel.Text.Trim)
                        End If

                    End If

                End If

            End While

        End If

    End Sub

    ''' <summary>
    ''' Cuts from content the block made of the doc comment and body belonging to the declaration
    ''' n_method and returns the rest. When n_method is not found, content is returned unchanged.
    ''' </summary>
    Private Function ParseNContent(ByVal content As String, ByVal n_method As String) As String

        Dim startComment As Integer
        Dim endMethod As Integer
        Dim startMethod As Integer

        Dim startCommentPos As Integer
        Dim startMethodPos As Integer

        ' Only the first occurrence of the declaration text is located. Later identical
        ' declarations do not move the starting point.
        startMethodPos = content.IndexOf(n_method)

        If startMethodPos <> -1 Then
            ' The backward walk starts one character before the declaration, so the declaration
            ' itself is never collected into line.
            startMethod = startMethodPos - 1

            Dim line As String

            line = String.Empty

            ' Walks backward from just before the declaration, prepending non-space characters
            ' until the collected text contains <summary>. Index 0 is never read. The content must
            ' have a <summary> comment before the declaration, far enough in that startComment
            ' stays at zero or above.
            While startMethod > 0

                If (content.Chars(startMethod) <> " "c) Then
                    line = line.Insert(0, content.Chars(startMethod))
                End If

                startMethod = startMethod - 1
                startCommentPos = startCommentPos + 1

                If (line.Contains("<summary>")) Then
                    Exit While
                End If

            End While

            ' Worked numbers: if the '<' of "<summary>" sits at index 40, the walk stops with
            ' startMethod at 39 and the removed span starts at index 29. It then runs to the
            ' last character of the end keyword.
            startComment = startMethod - 10

            ' The keyword tested first decides which End keyword closes the block: Property, then
            ' Sub, then Function. A declaration containing none of them leaves content unchanged.
            If n_method.Contains("Property") Then
                ' The search starts at startComment, so it finds the first End Property after the
                ' comment, which is the one closing this member.
                endMethod = content.IndexOf("End Property", startComment)
                Dim methodContent As String

                methodContent = content.Substring(startComment, endMethod - startComment + "End Property".Length)
                ' Replace removes every identical copy of the span, not only the copy at
                ' startComment.
                content = content.Replace(methodContent, "")
            ElseIf n_method.Contains("Sub") Then
                endMethod = content.IndexOf("End Sub", startComment)
                Dim methodContent As String

                methodContent = content.Substring(startComment, endMethod - startComment + "End Sub".Length)
                content = content.Replace(methodContent, "")
            ElseIf n_method.Contains("Function") Then
                endMethod = content.IndexOf("End Function", startComment)
                Dim methodContent As String

                methodContent = content.Substring(startComment, endMethod - startComment + "End Function".Length)
                content = content.Replace(methodContent, "")
            End If

        End If

        ' The result is the input minus the cut block, or the input unchanged when the declaration
        ' or its keyword was not matched.
        Return content

    End Function

#End Region

End Module

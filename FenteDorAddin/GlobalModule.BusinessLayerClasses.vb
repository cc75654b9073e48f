' Generates business-layer class files inside the open Visual Studio solution from XML data source
' definitions, and can convert table-based data access commands into stored procedures.
' ExecuteBatchQuery runs a GO-separated SQL script in one transaction, rewrites each Table command
' in the definition to a stored procedure name, saves the file and can regenerate the data access
' class. GenerateBLClass and the XsltArgumentList overload of GenerateBLChildCollectionClass
' follow the same path: find or create the class file in the target project, transform the
' definition with an XSLT stylesheet into temp.txt under the projects directory, then replace or
' merge the editor text. The child methods loop over ChildDataSource nodes and call these
' generators once per child. Module-level state (ApplicationObject, FileExt, ProjExt, DLProj,
' BLFolderItem, ProjectName) is shared across the calls, and FileExt and ProjExt decide the file
' name and item template used.
Imports System.Xml
Imports System.Xml.Xsl
Imports System.IO
Imports System.Text.RegularExpressions
Imports EnvDTE
Imports Microsoft
Imports Microsoft.VisualStudio.CommandBars
Imports EnvDTE80
Imports System.Data.SqlClient
Imports System.Data
Imports FenteDor.Wizard
Imports FenteDor.Services

Partial Module GlobalModule

    ''' <summary>
    ''' Runs the SQL script against the connection in the definition, then points every Table-type
    ''' command at its generated stored procedure. The XmlDoc passed in is edited in place and
    ''' written back to CommandPath.
    ''' </summary>
    Private Sub ExecuteBatchQuery(ByVal XmlDoc As XmlDocument, ByVal Sql As String, ByVal CommandPath As String)
        Dim Provider, ConnectionString As String
        ' The "//" XPath matches the first Provider and ConnectionString anywhere in the document.
        ' A missing node throws here, before any database work starts.
        Provider = XmlDoc.DocumentElement.SelectSingleNode("//Provider").InnerText
        ConnectionString = XmlDoc.DocumentElement.SelectSingleNode("//ConnectionString").InnerText
        Dim DLObjectName As String = String.Empty
        ' String.Compare does a culture-sensitive, case-sensitive comparison, and only a result of
        ' -1 (Provider sorts before "SQLServer") returns early. "SQLServer" gives 0 and continues;
        ' any value that sorts after it also continues to the SqlConnection.
        If String.Compare(Provider, "SQLServer") = -1 Then
            Exit Sub
        End If
        ' Takes the ObjectName of the first command whose CommandType is Table, checked in the
        ' order Select, Search, Insert, Update, Delete. If a node is missing, the exception is
        ' swallowed and DLObjectName keeps whatever value it already has, possibly String.Empty.
        Try
            'Get the name of the table to select for after runnning the batch query
            If XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SelectCommand/CommandType").InnerText = "Table" Then
                DLObjectName = XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SelectCommand/ObjectName").InnerText
            ElseIf XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SearchCommand/CommandType").InnerText = "Table" Then
                DLObjectName = XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SearchCommand/ObjectName").InnerText
            ElseIf XmlDoc.DocumentElement.SelectSingleNode("//DLClass/InsertCommand/CommandType").InnerText = "Table" Then
                DLObjectName = XmlDoc.DocumentElement.SelectSingleNode("//DLClass/InsertCommand/ObjectName").InnerText
            ElseIf XmlDoc.DocumentElement.SelectSingleNode("//DLClass/UpdateCommand/CommandType").InnerText = "Table" Then
                DLObjectName = XmlDoc.DocumentElement.SelectSingleNode("//DLClass/UpdateCommand/ObjectName").InnerText
            ElseIf XmlDoc.DocumentElement.SelectSingleNode("//DLClass/DeleteCommand/CommandType").InnerText = "Table" Then
                DLObjectName = XmlDoc.DocumentElement.SelectSingleNode("//DLClass/DeleteCommand/ObjectName").InnerText
            End If
        Catch ex As Exception

        End Try

        ' One connection and one transaction cover every batch, so a failure in any batch rolls
        ' back all of the earlier ones as well.
        Using connection As New SqlConnection(ConnectionString)
            connection.Open()
            Dim cmd As SqlCommand = connection.CreateCommand()
            Dim trans As System.Data.SqlClient.SqlTransaction

            'Transaction
            trans = connection.BeginTransaction()
            cmd.Connection = connection
            cmd.Transaction = trans

            Try
                'Split the queries using the keyword "GO"
                Dim strSplitter As String() = Regex.Split(Sql, "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                For Each Line As String In strSplitter
                    ' Empty pieces, such as the text after a final GO, are skipped because
                    ' ExecuteNonQuery would reject an empty CommandText.
                    If Line.Trim().Length = 0 Then
                        Continue For
                    End If
                    'Execute the batch query
                    cmd.CommandText = Line.Trim()
                    cmd.ExecuteNonQuery()
                Next

                'Modify the confuguration file to point to the new stored procedure
                If XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SelectCommand/CommandType").InnerText = "Table" Then
                    DLObjectName = XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SelectCommand/ObjectName").InnerText
                    ' CommandText must be built before ObjectName is prefixed. If ObjectName were
                    ' changed first, "Orders" would become "spSelectspSelectOrders" here instead
                    ' of "spSelectOrders".
                    XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SelectCommand/CommandText").InnerText = "spSelect" + XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SelectCommand/ObjectName").InnerText
                    XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SelectCommand/ObjectName").InnerText = "spSelect" + XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SelectCommand/ObjectName").InnerText
                    ' After this change the command no longer matches "Table", so running the
                    ' method again on the saved file leaves this command alone.
                    XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SelectCommand/CommandType").InnerText = "StoredProcedure"
                End If

                If XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SearchCommand/CommandType").InnerText = "Table" Then
                    DLObjectName = XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SearchCommand/ObjectName").InnerText
                    XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SearchCommand/CommandText").InnerText = "spSearch" + XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SearchCommand/ObjectName").InnerText
                    XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SearchCommand/ObjectName").InnerText = "spSearch" + XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SearchCommand/ObjectName").InnerText
                    XmlDoc.DocumentElement.SelectSingleNode("//DLClass/SearchCommand/CommandType").InnerText = "StoredProcedure"
                End If

                If XmlDoc.DocumentElement.SelectSingleNode("//DLClass/InsertCommand/CommandType").InnerText = "Table" Then
                    DLObjectName = XmlDoc.DocumentElement.SelectSingleNode("//DLClass/InsertCommand/ObjectName").InnerText
                    XmlDoc.DocumentElement.SelectSingleNode("//DLClass/InsertCommand/CommandText").InnerText = "spInsert" + XmlDoc.DocumentElement.SelectSingleNode("//DLClass/InsertCommand/ObjectName").InnerText
                    XmlDoc.DocumentElement.SelectSingleNode("//DLClass/InsertCommand/ObjectName").InnerText = "spInsert" + XmlDoc.DocumentElement.SelectSingleNode("//DLClass/InsertCommand/ObjectName").InnerText
                    XmlDoc.DocumentElement.SelectSingleNode("//DLClass/InsertCommand/CommandType").InnerText = "StoredProcedure"
                End If

                If XmlDoc.DocumentElement.SelectSingleNode("//DLClass/UpdateCommand/CommandType").InnerText = "Table" Then
                    DLObjectName = XmlDoc.DocumentElement.SelectSingleNode("//DLClass/UpdateCommand/ObjectName").InnerText
                    XmlDoc.DocumentElement.SelectSingleNode("//DLClass/UpdateCommand/CommandText").InnerText = "spUpdate" + XmlDoc.DocumentElement.SelectSingleNode("//DLClass/UpdateCommand/ObjectName").InnerText
                    XmlDoc.DocumentElement.SelectSingleNode("//DLClass/UpdateCommand/ObjectName").InnerText = "spUpdate" + XmlDoc.DocumentElement.SelectSingleNode("//DLClass/UpdateCommand/ObjectName").InnerText
                    XmlDoc.DocumentElement.SelectSingleNode("//DLClass/UpdateCommand/CommandType").InnerText = "StoredProcedure"
                End If

                If XmlDoc.DocumentElement.SelectSingleNode("//DLClass/DeleteCommand/CommandType").InnerText = "Table" Then
                    DLObjectName = XmlDoc.DocumentElement.SelectSingleNode("//DLClass/DeleteCommand/ObjectName").InnerText
                    XmlDoc.DocumentElement.SelectSingleNode("//DLClass/DeleteCommand/CommandText").InnerText = "spDelete" + XmlDoc.DocumentElement.SelectSingleNode("//DLClass/DeleteCommand/ObjectName").InnerText
                    XmlDoc.DocumentElement.SelectSingleNode("//DLClass/DeleteCommand/ObjectName").InnerText = "spDelete" + XmlDoc.DocumentElement.SelectSingleNode("//DLClass/DeleteCommand/ObjectName").InnerText
                    XmlDoc.DocumentElement.SelectSingleNode("//DLClass/DeleteCommand/CommandType").InnerText = "StoredProcedure"
                End If

                ' The commit comes before the save, so the file on disk only points at stored
                ' procedures once they exist in the database.
                trans.Commit()
                'Save the configuration file
                XmlDoc.Save(CommandPath)
                XmlDoc = Nothing

                'Re-generate the data access layer class for Table type data source
                Dim Sol As Solution2 = ApplicationObject.Solution
                ' AndAlso skips the prompt entirely when the solution has no projects.
                If Sol.Projects.Count > 0 AndAlso MessageBox.Show("Do you want to re-generate the data acccess layer class?", "Data Access Layer Generation", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                    ' DLProj is module-level state. With several projects it is left to
                    ' CheckDLProjectNode; with one project that project is taken, since EnvDTE
                    ' collections are 1-based.
                    If Sol.Projects.Count > 1 Then
                        CheckDLProjectNode(CommandPath)
                    Else
                        DLProj = Sol.Projects.Item(1)
                    End If
                    If Not DLProj Is Nothing Then
                        ' Only an exact, case-sensitive ".vbproj" extension selects Visual Basic,
                        ' and every other project type is treated as C#. ProjExt and FileExt set
                        ' here are read later when class files are looked up and created from
                        ' templates.
                        If String.Compare(System.IO.Path.GetExtension(DLProj.FullName), ".vbproj") = 0 Then
                            'Determine the project's language
                            ProjExt = "VisualBasic"
                            FileExt = ".vb"
                            GenerateDLClass(CommandPath, DLProj.Name, "VB")
                        Else
                            ProjExt = "CSharp"
                            FileExt = ".cs"
                            GenerateDLClass(CommandPath, DLProj.Name, "CSharp")
                        End If
                        ' DLObjectName is the table name from before the "sp" prefixes were added,
                        ' for example "Orders" rather than "spDeleteOrders".
                        GenerateStoredProceduresDocument(CommandPath, DLProj.Name, DLObjectName)
                    End If
                End If

            Catch ex As Exception
                ' The message shows cmd.CommandText, which is the last batch that was sent. For a
                ' batch failure this is the failing batch. A committed transaction has no
                ' connection left and is not rolled back.
                If trans.Connection IsNot Nothing Then trans.Rollback()
                MessageBox.Show(ex.Message & Environment.NewLine & cmd.CommandText)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Returns the item only when the solution-wide search finds it inside Proj, compared by
    ''' project name. Sol.FindProjectItem returns a single item, so when the same file name exists
    ''' in another project and that one is found first, this returns Nothing.
    ''' </summary>
    Private Function FindProjectItem(ByVal FileName As String, ByVal Proj As Project) As ProjectItem
        Dim Sol As Solution2 = ApplicationObject.Solution
        Dim Item As ProjectItem = Sol.FindProjectItem(FileName)
        If Not Item Is Nothing Then
            If Item.ContainingProject.Name = Proj.Name Then
                Return Item
            Else
                Return Nothing
            End If
        End If
        Return Nothing
    End Function

    Public Function CheckParamters(ByVal XmlDoc As XmlDocument) As Boolean
        Dim ParameterNodes As XmlNodeList = XmlDoc.DocumentElement.SelectNodes("DLClass/SelectCommand/Parameters/Parameter")
        If Not ParameterNodes Is Nothing Then
            For Each p As XmlNode In ParameterNodes
                If Not Program.NorthwindKeys.Contains(p.Attributes("Name").Value.Replace("@", "")) Then
                    Return False
                End If
            Next
        Else
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Builds or refreshes one business-layer class from the definition at CommandPath. IsChild
    ''' only changes the IsChild stylesheet parameter, and DLProjectName is not read here.
    ''' </summary>
    Public Sub GenerateBLClass(ByVal CommandPath As String, ByVal BLProjectName As String, Optional ByVal DLProjectName As String = Nothing, Optional ByVal Language As String = "VB", Optional ByVal IsChild As Boolean = False)

        Dim sln As Solution2 = ApplicationObject.Solution
        Dim TargetBLFilePath As String
        Dim XslBLFilePath As String
        Dim UseTemplates As Boolean

        Dim BLClassName As String
        Dim Proj As Project = Nothing
        Dim BLProjectItem As ProjectItem
        Dim XmlDoc As New XmlDocument
        TargetBLFilePath = GetProjectsDirectory()
        XslBLFilePath = Nothing
        BLProjectItem = Nothing
        UseTemplates = False

        If Not File.Exists(CommandPath) Then
            Throw New ApplicationException("Data source not found")
        Else
            XmlDoc.Load(CommandPath)
            ' In evaluation mode the generator stops before touching the solution if any Select
            ' parameter falls outside the allowed key set.
            If Program.IsEvaluation AndAlso Not CheckParamters(XmlDoc) Then
                MessageBox.Show("The evaluation copy can only be used with Northwind database tables")
                Exit Sub
            End If
        End If
        ' The class name comes from the ClassName attribute of the root's BLClass child, and a
        ' missing attribute throws. It becomes the file name, for example "Customer" plus FileExt
        ' ".vb".
        BLClassName = XmlDoc.DocumentElement.SelectSingleNode("BLClass/@ClassName").Value

        Dim DialogResult As System.Windows.Forms.DialogResult
        Dim TempProjectItem, ParentItem As ProjectItem
        Dim TempTextContent As String

        Dim XsltParams As XsltArgumentList = Nothing

        If Not XmlDoc Is Nothing Then 'BLClass Stylesheet
            ' Any Language other than "VB" selects the C# stylesheet. The path is relative and is
            ' prefixed with the templates directory at transform time.
            If Language = "VB" Then
                XslBLFilePath = "\VB.NET\BusinessLayer\BLClass.XSL"
            Else
                XslBLFilePath = "\CSharp\BusinessLayer\BLClass.XSL"
            End If
            XsltParams = New XsltArgumentList
            XsltParams.AddParam("CurrentDate", "", Date.Today.ToLongDateString)

            If Not IsChild Then
                XsltParams.AddParam("IsChild", "", "False")
            Else
                XsltParams.AddParam("IsChild", "", "True")
            End If

        End If

        ' Stops at the project whose name equals BLProjectName. Proj is used below only when a new
        ' class file has to be created.
        For Each Proj In sln.Projects
            If Proj.Name = BLProjectName Then
                Exit For
            End If
        Next

        'Check to see if the BLClass exists in the project
        BLProjectItem = sln.FindProjectItem(BLClassName & FileExt)
        If Not BLProjectItem Is Nothing Then
            ' The file is opened and activated because the edits below work on
            ' ApplicationObject.ActiveDocument.
            BLProjectItem.Open()
            BLProjectItem.Document.Activate()

            ' When OverwriteClass returns False, the generated text is merged through
            ' ParseDocument instead of replacing the file.
            UseTemplates = OverwriteClass()

            If UseTemplates Then
                DialogResult = MessageBox.Show("Do you want to overwrite the content of " & BLProjectItem.Name & "?", "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                ' Answering No leaves the existing file untouched and skips the transform.
                If DialogResult = System.Windows.Forms.DialogResult.No Then
                    Exit Sub
                End If
            End If
        Else
            UseTemplates = True
        End If

        If BLProjectItem Is Nothing Then 'Not created yet
            UseTemplates = True
            ' A new file is created from the language's Class.zip item template, either in
            ' BLFolderItem when set or at the project root. It is then fetched by name, because
            ' the return value of AddFromTemplate is not used.
            Dim strDSDTFilePath As String = sln.GetProjectItemTemplate("Class.zip", ProjExt)
            If BLFolderItem Is Nothing Then
                TempProjectItem = Proj.ProjectItems.AddFromTemplate(strDSDTFilePath, BLClassName & FileExt)
                BLProjectItem = Proj.ProjectItems.Item(BLClassName & FileExt)
            Else
                ParentItem = BLFolderItem.ProjectItems.AddFromTemplate(strDSDTFilePath, BLClassName & FileExt)
                BLProjectItem = BLFolderItem.ProjectItems.Item(BLClassName & FileExt)
            End If
            Proj.Save()
        End If

        ' This depends on the target class being the active document at this point.
        Dim Selection As TextSelection = ApplicationObject.ActiveDocument.Selection

        Dim TemplateDirectory As String = GetTemplatesDirectory()

        'Transform the dataset definition XML file into the VB.NET class file
        XmlManager.Transform(CommandPath, TemplateDirectory & XslBLFilePath, TargetBLFilePath & "\temp.txt", XsltParams)

        ' Overwrite mode clears the whole document and inserts the generated file. Merge mode
        ' passes the generated text to ParseDocument to combine it with the existing code.
        If UseTemplates Then
            Selection.StartOfDocument()
            Selection.SelectAll()
            Selection.Delete()
            Selection.InsertFromFile(TargetBLFilePath & "\temp.txt")
        Else
            TempTextContent = FileManager.ReadFile(TargetBLFilePath & "\temp.txt")
            ParseDocument(Selection, TempTextContent)
        End If
        ' Formatting runs over the whole document after cleanup, and the file is saved before the
        ' outline is collapsed, which only affects the editor view.
        Cleanup(Selection)
        Selection.StartOfDocument()
        Selection.SelectAll()
        Selection.SmartFormat()

        BLProjectItem.Save()
        Selection.GotoLine(1, False)
        ApplicationObject.ExecuteCommand("Edit.CollapsetoDefinitions", "")
    End Sub

    ''' <summary>
    ''' Regenerates the business-layer class of every ChildDataSource by calling GenerateBLClass
    ''' with IsChild set to True. Each child has its own definition file at
    ''' GetProjectDirectory(ProjectName) &amp; "\DataEntry\" &amp; Name &amp; ".xml", so a child
    ''' named "OrderDetails" uses DataEntry\OrderDetails.xml. ProjectName here is module-level
    ''' state, not a parameter.
    ''' </summary>
    Public Sub GenerateBLChildClasses(ByVal CommandPath As String, ByVal BLProjectName As String, Optional ByVal DLProjectName As String = Nothing, Optional ByVal Language As String = "VB")
        Dim sln As Solution2 = ApplicationObject.Solution
        Dim ChildDSName As String
        Dim ChildClassName As String
        Dim ChildCollectionClassName As String
        Dim TargetBLFilePath As String = GetProjectsDirectory()
        Dim XslBLFilePath As String = String.Empty
        Dim BLProjectItem As ProjectItem = Nothing

        Dim XmlDoc As New XmlDocument
        If Not File.Exists(CommandPath) Then
            Throw New ApplicationException("Data source not found")
        End If
        XmlDoc.Load(CommandPath)

        'Generate the BL Child Classes
        Dim DSCollection As XmlNodeList = XmlDoc.SelectNodes("//ChildDataSource")
        If Not DSCollection Is Nothing Then
            If DSCollection.Count = 0 Then
                Exit Sub
            End If
            If Language = "VB" Then
                For Each n As XmlNode In DSCollection
                    ChildDSName = n.SelectSingleNode("Name").InnerText
                    ' Both attributes are read with .Value, so every ChildDataSource must carry
                    ' CollectionClassName and ChildClassName, or a NullReferenceException stops
                    ' the loop partway.
                    ChildCollectionClassName = n.SelectSingleNode("@CollectionClassName").Value
                    ChildClassName = n.SelectSingleNode("@ChildClassName").Value
                    GenerateBLClass(GetProjectDirectory(ProjectName) & "\DataEntry\" & ChildDSName & ".xml", BLProjectName, DLProjectName, Language, True)
                Next
            Else
                For Each n As XmlNode In DSCollection
                    ChildDSName = n.SelectSingleNode("Name").InnerText
                    ChildCollectionClassName = n.SelectSingleNode("@CollectionClassName").Value
                    ChildClassName = n.SelectSingleNode("@ChildClassName").Value
                    GenerateBLClass(GetProjectDirectory(ProjectName) & "\DataEntry\" & ChildDSName & ".xml", BLProjectName, DLProjectName, Language, True)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Generates one collection class per ChildDataSource through the XsltArgumentList overload of
    ''' GenerateBLChildCollectionClass. The transform input is the parent file at CommandPath, and
    ''' each child is identified only by the stylesheet parameters.
    ''' </summary>
    Public Sub GenerateBLChildCollectionClasses(ByVal CommandPath As String, ByVal BLProjectName As String, Optional ByVal DLProjectName As String = Nothing, Optional ByVal Language As String = "VB")
        Dim sln As Solution2 = ApplicationObject.Solution
        Dim ChildDSName As String
        Dim ChildCollectionName As String
        Dim ChildClassName As String
        Dim TargetBLFilePath As String = GetProjectsDirectory()
        Dim XslBLFilePath As String = String.Empty
        Dim BLProjectItem As ProjectItem = Nothing


        Dim XmlDoc As New XmlDocument
        If Not File.Exists(CommandPath) Then
            Throw New ApplicationException("Data source not found")
        End If
        XmlDoc.Load(CommandPath)

        'Generate the BL Child Collection Classes
        Dim ChildDSCollection As XmlNodeList = XmlDoc.SelectNodes("//ChildDataSource")
        If Not ChildDSCollection Is Nothing Then
            If ChildDSCollection.Count = 0 Then
                Exit Sub
            End If
            'Define the template and path.
            If Language = "VB" Then
                For Each n As XmlNode In ChildDSCollection
                    ChildDSName = n.SelectSingleNode("Name").InnerText
                    ChildCollectionName = n.SelectSingleNode("@CollectionClassName").Value
                    ChildClassName = n.SelectSingleNode("@ChildClassName").Value

                    ' A fresh argument list is built for each child, because an XsltArgumentList
                    ' rejects a second parameter with the same name.
                    Dim XsltParams As New XsltArgumentList
                    XsltParams.AddParam("DSName", "", ChildDSName)
                    XsltParams.AddParam("ChildCollectionName", "", ChildCollectionName)
                    XsltParams.AddParam("ChildClassName", "", ChildClassName)
                    XsltParams.AddParam("CurrentDate", "", Date.Today.ToLongDateString)

                    GenerateBLChildCollectionClass(CommandPath, ChildCollectionName, XsltParams, BLProjectName, Language)
                Next
            Else
                For Each n As XmlNode In ChildDSCollection
                    ChildDSName = n.SelectSingleNode("Name").InnerText
                    ChildCollectionName = n.SelectSingleNode("@CollectionClassName").Value
                    ChildClassName = n.SelectSingleNode("@ChildClassName").Value

                    ' This C# branch adds no CurrentDate parameter and passes "CSharp" explicitly,
                    ' whatever Language holds.
                    Dim XsltParams As New XsltArgumentList
                    XsltParams.AddParam("DSName", "", ChildDSName)
                    XsltParams.AddParam("ChildCollectionName", "", ChildCollectionName)
                    XsltParams.AddParam("ChildClassName", "", ChildClassName)

                    GenerateBLChildCollectionClass(CommandPath, ChildCollectionName, XsltParams, BLProjectName, "CSharp")
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' For each child, in order: the child's business-layer class from its DataEntry file, then its
    ''' data access class into DLProjectName, then its collection class from the parent file. One
    ''' child's three files are finished before the next child starts.
    ''' </summary>
    Public Sub GenerateBLChildAndCollectionClasses(ByVal CommandPath As String, ByVal BLProjectName As String, Optional ByVal DLProjectName As String = Nothing, Optional ByVal Language As String = "VB")
        Dim sln As Solution2 = ApplicationObject.Solution
        Dim ChildDSName As String
        Dim ChildCollectionName As String
        Dim ChildClassName As String
        Dim TargetBLFilePath As String = GetProjectsDirectory()
        Dim XslBLFilePath As String = String.Empty
        Dim BLProjectItem As ProjectItem = Nothing


        Dim XmlDoc As New XmlDocument
        If Not File.Exists(CommandPath) Then
            Throw New ApplicationException("Data source not found")
        End If
        XmlDoc.Load(CommandPath)

        'Generate the BL Child Collection Classes
        Dim ChildDSCollection As XmlNodeList = XmlDoc.SelectNodes("//ChildDataSource")
        If Not ChildDSCollection Is Nothing Then
            If ChildDSCollection.Count = 0 Then
                Exit Sub
            End If
            'Define the template and path.
            If Language = "VB" Then
                For Each n As XmlNode In ChildDSCollection
                    ChildDSName = n.SelectSingleNode("Name").InnerText
                    ChildCollectionName = n.SelectSingleNode("@CollectionClassName").Value
                    ChildClassName = n.SelectSingleNode("@ChildClassName").Value

                    Dim XsltParams As New XsltArgumentList
                    XsltParams.AddParam("DSName", "", ChildDSName)
                    XsltParams.AddParam("ChildCollectionName", "", ChildCollectionName)
                    XsltParams.AddParam("ChildClassName", "", ChildClassName)
                    XsltParams.AddParam("CurrentDate", "", Date.Today.ToLongDateString)

                    GenerateBLClass(GetProjectDirectory(ProjectName) & "\DataEntry\" & ChildDSName & ".xml", BLProjectName, DLProjectName, Language, True)
                    ' The same DataEntry path is used for both layers, so the child file must
                    ' exist for both calls.
                    GenerateDLClass(GetProjectDirectory(ProjectName) & "\DataEntry\" & ChildDSName & ".xml", DLProjectName, Language)

                    GenerateBLChildCollectionClass(CommandPath, ChildCollectionName, XsltParams, BLProjectName, Language)
                Next
            Else
                For Each n As XmlNode In ChildDSCollection
                    ChildDSName = n.SelectSingleNode("Name").InnerText
                    ChildCollectionName = n.SelectSingleNode("@CollectionClassName").Value
                    ChildClassName = n.SelectSingleNode("@ChildClassName").Value

                    Dim XsltParams As New XsltArgumentList
                    XsltParams.AddParam("DSName", "", ChildDSName)
                    XsltParams.AddParam("ChildCollectionName", "", ChildCollectionName)
                    XsltParams.AddParam("ChildClassName", "", ChildClassName)

                    GenerateBLClass(GetProjectDirectory(ProjectName) & "\DataEntry\" & ChildDSName & ".xml", BLProjectName, DLProjectName, Language, True)
                    GenerateDLClass(GetProjectDirectory(ProjectName) & "\DataEntry\" & ChildDSName & ".xml", DLProjectName, Language)

                    GenerateBLChildCollectionClass(CommandPath, ChildCollectionName, XsltParams, BLProjectName, Language)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Generates the collection class only for children whose CollectionClassName equals
    ''' ChildCollectionName. Two matching children produce two runs into the same class file, and
    ''' the second replaces or merges over the first. The call inside passes an XsltArgumentList as
    ''' the third argument, so it resolves to the other overload rather than recursing.
    ''' </summary>
    Public Sub GenerateBLChildCollectionClass(ByVal CommandPath As String, ByVal ChildCollectionName As String, ByVal BLProjectName As String, Optional ByVal Language As String = "VB")
        Dim sln As Solution2 = ApplicationObject.Solution
        Dim XmlDoc As New XmlDocument
        Dim TargetBLFilePath As String = GetProjectsDirectory()

        If Not File.Exists(CommandPath) Then
            Throw New ApplicationException("Data source not found")
        End If
        XmlDoc.Load(CommandPath)

        'Generate the BL Child Collection Classes
        Dim ChildDSCollection As XmlNodeList = XmlDoc.SelectNodes("//ChildDataSource")
        If Not ChildDSCollection Is Nothing Then
            If ChildDSCollection.Count = 0 Then
                Exit Sub
            End If
            If Language = "VB" Then
                For Each n As XmlNode In ChildDSCollection
                    Dim ChildDSName As String = n.SelectSingleNode("Name").InnerText
                    ' The comparison is exact and case-sensitive. When nothing matches, the method
                    ' ends without generating anything.
                    If ChildCollectionName = n.SelectSingleNode("@CollectionClassName").Value Then
                        Dim ChildClassName As String = n.SelectSingleNode("@ChildClassName").Value

                        Dim XsltParams As New XsltArgumentList
                        XsltParams.AddParam("DSName", "", ChildDSName)
                        XsltParams.AddParam("ChildCollectionName", "", ChildCollectionName)
                        XsltParams.AddParam("ChildClassName", "", ChildClassName)
                        XsltParams.AddParam("CurrentDate", "", Date.Today.ToLongDateString)

                        GenerateBLChildCollectionClass(CommandPath, ChildCollectionName, XsltParams, BLProjectName, Language)
                    End If
                Next
            Else
                For Each n As XmlNode In ChildDSCollection
                    Dim ChildDSName As String = n.SelectSingleNode("Name").InnerText
                    If ChildCollectionName = n.SelectSingleNode("@CollectionClassName").Value Then
                        Dim ChildClassName As String = n.SelectSingleNode("@ChildClassName").Value

                        Dim XsltParams As New XsltArgumentList
                        XsltParams.AddParam("DSName", "", ChildDSName)
                        XsltParams.AddParam("ChildCollectionName", "", ChildCollectionName)
                        XsltParams.AddParam("ChildClassName", "", ChildClassName)
                        XsltParams.AddParam("CurrentDate", "", Date.Today.ToLongDateString)

                        GenerateBLChildCollectionClass(CommandPath, ChildCollectionName, XsltParams, BLProjectName, Language)
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates or refreshes one collection class named ChildCollectionName, using
    ''' BLChildCollectionClass.XSL with the caller's Arguments. The ProjectName parameter shadows
    ''' the module-level ProjectName used by the other child methods. Unlike GenerateBLClass, it
    ''' does no evaluation check and runs neither Cleanup nor the collapse command.
    ''' </summary>
    Public Sub GenerateBLChildCollectionClass(ByVal CommandPath As String, ByVal ChildCollectionName As String, _
                                               ByVal Arguments As Xsl.XsltArgumentList, _
                                               ByVal ProjectName As String, _
                                               Optional ByVal Language As String = "VB")

        Dim sln As Solution2 = ApplicationObject.Solution
        Dim XmlDoc As New XmlDocument
        Dim TargetBLFilePath As String = GetProjectsDirectory()
        Dim BLProjectItem As ProjectItem = Nothing
        Dim BLCollectionClassName As String
        Dim XslBLFilePath As String = String.Empty
        Dim UseTemplates As Boolean = False
        Dim BLProj As Project = Nothing
        If Not File.Exists(CommandPath) Then
            Throw New ApplicationException("Data source not found")
        End If
        XmlDoc.Load(CommandPath)

        ' The collection name is used directly as the class file name, for example
        ' "OrderDetailsCollection" plus FileExt.
        BLCollectionClassName = ChildCollectionName

        'Define the template and path.
        If Language = "VB" Then
            XslBLFilePath = "\VB.NET\BusinessLayer\BLChildCollectionClass.XSL"
        Else
            XslBLFilePath = "\CSharp\BusinessLayer\BLChildCollectionClass.XSL"
        End If

        ' BLProj is used only when the collection class file has to be created below.
        For Each BLProj In sln.Projects
            If BLProj.Name = ProjectName Then
                Exit For
            End If
        Next

        'Check to see if the BLClass exists in the project
        BLProjectItem = sln.FindProjectItem(BLCollectionClassName & FileExt)

        If Not BLProjectItem Is Nothing Then
            BLProjectItem.Open()
            BLProjectItem.Document.Activate()
            UseTemplates = OverwriteClass()
            If UseTemplates Then
                Dim DialogResult As System.Windows.Forms.DialogResult
                DialogResult = MessageBox.Show("Do you want to overwrite the content of " & BLProjectItem.Name & "?", "Overwrite?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If DialogResult = System.Windows.Forms.DialogResult.No Then
                    Exit Sub
                End If
            End If
        Else
            UseTemplates = True
        End If

        ' A new collection file is always written in overwrite mode; merging applies only to a
        ' file that already existed and was not chosen for overwrite.
        If BLProjectItem Is Nothing Then 'Not created yet
            UseTemplates = True
            Dim strDSDTFilePath As String = sln.GetProjectItemTemplate("Class.zip", ProjExt)
            If BLFolderItem Is Nothing Then
                Dim TempProjectItem As ProjectItem = BLProj.ProjectItems.AddFromTemplate(strDSDTFilePath, BLCollectionClassName & FileExt)
                BLProjectItem = BLProj.ProjectItems.Item(BLCollectionClassName & FileExt)
            Else
                Dim ParentItem As ProjectItem = BLFolderItem.ProjectItems.AddFromTemplate(strDSDTFilePath, BLCollectionClassName & FileExt)
                BLProjectItem = BLFolderItem.ProjectItems.Item(BLCollectionClassName & FileExt)
            End If
            BLProj.Save()
        End If

        Dim Selection As TextSelection = ApplicationObject.ActiveDocument.Selection
        Dim TemplateDirectory As String = GetTemplatesDirectory()

        'Transform the dataset definition XML file into the VB.NET class file
        XmlManager.Transform(CommandPath, TemplateDirectory & XslBLFilePath, TargetBLFilePath & "\temp.txt", Arguments)

        Selection.StartOfDocument()
        If UseTemplates Then
            Selection.StartOfDocument()
            Selection.SelectAll()
            Selection.Delete()
            Selection.InsertFromFile(TargetBLFilePath & "\temp.txt")
        Else
            Dim TempTextContent As String = FileManager.ReadFile(TargetBLFilePath & "\temp.txt")
            ParseDocument(Selection, TempTextContent)
        End If
        Selection.StartOfDocument()
        Selection.SelectAll()
        Selection.SmartFormat()
        Selection.GotoLine(1, False)
        ' The save comes after formatting and moving the caret, so the formatted text is what gets
        ' written.
        BLProjectItem.Save()

    End Sub

End Module

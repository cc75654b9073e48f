Imports System.IO
Imports System.Windows.Forms
Imports FenteDor.Wizard
Imports Xunit

''' <summary>
''' The screens after the connection screen, each opened as the screen before it opens it. They
''' begin behind the connection test (Ui.Behind); the database jobs end at the SQL Server client.
''' </summary>
Public Class FlowTests

    <Fact>
    Public Sub DataEntryScreensGoForwardBackAndCancel()
        Ui.Behind(EnumerationManager.DataSourceType.DataEntry, "FlowEntry")
        Dim selection = Ui.Open(Function() New SingleSelectionForm())
        ' The screens find each other through Program's instance fields, so the selection screen
        ' is registered there before its buttons are used.
        Program.SingleSelectionInstance = selection
        ' Single: the command screen opens and lists the tables, which asks the database.
        Ui.Click(selection.btnNext)
        Assert.Equal({"CommandBuilderForm"}, Ui.VisibleScreens().ToArray())
        ' Ui.Click returns the messages that were shown, and the text is compared exactly, double
        ' space included.
        Assert.Equal({"A table or view  for the select command must be selected"}, Ui.Click(Program.CommandBuilderInstance.btnNext).ToArray())
        Ui.Click(Program.CommandBuilderInstance.btnPrevious)
        Assert.Equal({"SingleSelectionForm"}, Ui.VisibleScreens().ToArray())
        ' Multiple: the table list, which needs at least one table checked.
        Ui.Run(Sub() selection.optMultiple.Checked = True)
        Ui.Click(selection.btnNext)
        Assert.Equal({"TableListForm"}, Ui.VisibleScreens().ToArray())
        Assert.Equal({"You must select at least one table"}, Ui.Click(Program.TableListInstance.btnNext).ToArray())
        Ui.Click(Program.TableListInstance.btnPrevious)
        Assert.Equal({"SingleSelectionForm"}, Ui.VisibleScreens().ToArray())
        ' Cancel asks first; No keeps the wizard, Yes ends it with all its screens.
        Ui.Answer = DialogResult.No
        ' With No as the answer, the confirmation is the only message shown and the screen stays.
        Assert.Equal({"Are you sure you want to cancel?"}, Ui.Click(selection.btnCancel).ToArray())
        Assert.Equal({"SingleSelectionForm"}, Ui.VisibleScreens().ToArray())
        Ui.Answer = DialogResult.Yes
        Ui.Click(selection.btnCancel)
        Assert.Empty(Ui.VisibleScreens())
        ' Yes also clears Program's screen fields, so nothing from this wizard remains for the
        ' next one.
        Assert.Null(Program.ConnectionBuilderInstance)
        Assert.Null(Program.CommandBuilderInstance)
    End Sub

    <Fact>
    Public Sub SelectCommandJoinsCompositeKeysAndKeepsAnUntickedKeyInItsColumns()
        Ui.Behind(EnumerationManager.DataSourceType.DataEntry, "FlowSelect")
        ' The command screen is opened directly, and Next builds the select command on the data
        ' source held by the connection screen.
        Program.CommandBuilderInstance = Ui.Open(Function() New CommandBuilderForm())
        Dim builder = Program.CommandBuilderInstance
        Dim orderId As New ColumnManager With {.ColumnName = "OrderID", .DataType = "System.Int32", .IsPrimaryKey = True}
        ' Picking the table asks the database for its columns (the client's error here), so
        ' they are listed as it would list them: two key columns, then one more, all ticked.
        Ui.Run(Sub()
                   builder.tvwTables.SelectedNode = builder.tvwTables.Nodes.Add("Order Details")
                   For Each column In {orderId, New ColumnManager With {.ColumnName = "ProductID", .DataType = "System.Int32", .IsPrimaryKey = True},
                                       New ColumnManager With {.ColumnName = "Quantity", .DataType = "System.Int16"}}
                       ' Each node's Tag holds the ColumnManager itself; the assertion on
                       ' ColumList at the end depends on the builder taking these objects.
                       builder.tvwColumns.Nodes.Add(New TreeNode(column.ColumnName) With {.Tag = column, .Checked = True})
                   Next
               End Sub)
        Ui.Click(builder.btnNext)
        Dim command = Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand
        ' Worked example: the two key columns give two Where terms joined by AND, each parameter
        ' being @ plus the column name, and the name with a space is bracketed.
        Assert.Equal("Select OrderID,ProductID,Quantity From [Order Details] Where OrderID = @OrderID AND ProductID = @ProductID", command.CommandText)
        ' The rules read the ticked columns from the name as this screen brackets it, or as the table list leaves it.
        Assert.Equal("Select OrderID,ProductID,Quantity From [Order Details]", UtilityManager.BuildCommandTextWithoutParameters())
        ' Setting the unbracketed name, as the table list leaves it, must give the same text as
        ' the bracketed one above.
        command.ObjectName = "Order Details"
        Assert.Equal("Select OrderID,ProductID,Quantity From [Order Details]", UtilityManager.BuildCommandTextWithoutParameters())
        ' Built again with the first key unticked, that key stays in the columns that bind the Where.
        Ui.Run(Sub() builder.tvwColumns.Nodes(0).Checked = False)
        Ui.Click(builder.btnNext)
        ' Only the ticked ProductID and Quantity are selected, while the Where still uses both
        ' keys.
        Assert.Equal("Select ProductID,Quantity From [Order Details] Where OrderID = @OrderID AND ProductID = @ProductID", command.CommandText)
        ' The unticked key stays in the command's columns so that it can bind @OrderID.
        Assert.Contains(orderId, command.ColumList)
    End Sub

    <Fact>
    Public Sub LookupSelectionOpensTheLookupBuilderForStoredProcedures()
        Ui.Behind(EnumerationManager.DataSourceType.Lookup, "FlowLookup")
        Dim selection = Ui.Open(Function() New SingleLookupSelectionForm())
        Program.SingleLookupSelectionInstance = selection
        ' The builder exists and is hidden before Next, with the stored-procedure option chosen,
        ' so Next shows this instance and asks the database for procedures.
        Program.LookupBuilderInstance = Ui.Open(Function() New LookupBuilderForm())
        Ui.Run(Sub()
                   Program.LookupBuilderInstance.Hide()
                   Program.LookupBuilderInstance.optSelectSP.Checked = True
               End Sub)
        ' The procedures are read from the database: only the client's error is shown.
        Dim shown = Ui.Click(selection.btnNext)
        ' Assert.All also passes when nothing is shown, so this only constrains any message that
        ' does appear.
        Assert.All(shown, Sub(message) Assert.Contains("SNI", message))
        Assert.Equal({"LookupBuilderForm"}, Ui.VisibleScreens().ToArray())
        Ui.Click(Program.LookupBuilderInstance.btnPrevious)
        Assert.Equal({"SingleLookupSelectionForm"}, Ui.VisibleScreens().ToArray())
    End Sub

    ''' <summary>
    ''' Lookup and login definitions are both reopened through the lookup finish screen, and Finish
    ''' writes them back over the same file.
    ''' </summary>
    <Theory>
    <InlineData("Lookup")>
    <InlineData("LoginDataSource")>
    Public Sub ReopenedLookupOrLoginIsWrittenBackOnFinish(ByVal root As String)
        ' A separate project for each root keeps the two cases from writing to the same file.
        Dim project As String = "Reopen" & root
        Dim folder As String = If(root = "Lookup", "Lookup", "Login")
        Dim type = If(root = "Lookup", EnumerationManager.DataSourceType.Lookup, EnumerationManager.DataSourceType.Login)
        Dim saved As String = Ui.ProjectFile(project, folder, "Saved")
        Directory.CreateDirectory(Path.GetDirectoryName(saved))
        ' The overwrite flag replaces a copy left by an earlier run.
        File.Copy(Definitions.Write(root, "Saved"), saved, True)
        ' Passing the saved path makes this a reopened definition rather than a new one.
        Dim form = Ui.Behind(type, project, saved)
        If type = EnumerationManager.DataSourceType.Login Then
            ' The login flow ends after the roles screen.
            Program.RolesBuilderInstance = Ui.Open(Function() New RolesBuilderForm())
            Ui.Run(Sub() Program.RolesBuilderInstance.Hide())
        End If
        Dim finish = Ui.Open(Function() New LookupFinishForm())
        Program.LookupFinishInstance = finish
        ' The finish screen starts with the name read from the reopened definition.
        Assert.Equal("Saved", finish.Controls.Find("txtName", True)(0).Text)
        ' Previous goes back to the screen before: the roles screen for a login source.
        If type = EnumerationManager.DataSourceType.Login Then
            Ui.Click(finish.btnPrevious)
            Assert.Equal({"RolesBuilderForm"}, Ui.VisibleScreens().ToArray())
            ' Previous leaves only the roles screen visible, so the finish screen is shown again
            ' before it is filled in.
            Ui.Run(Sub() finish.Show())
        End If
        Ui.Type(finish, "txtClassName", "SavedClass")
        Ui.Type(finish, "txtDescription", "written back")
        ' No message and a cleared connection screen mean Finish ended the wizard.
        Assert.Empty(Ui.Click(finish.bntFinish))
        Assert.Null(Program.ConnectionBuilderInstance)
        Dim text As String = File.ReadAllText(saved)
        Assert.Contains("written back", text)
        Assert.Contains("SavedClass", text)
        ' "<Lookup" or "<LoginDataSource" shows that the definition was written back as the same
        ' kind.
        Assert.Contains("<" & root, text)
    End Sub

    <Fact>
    Public Sub NewLookupFinishRefusesAnExistingName()
        ' Removing any earlier file makes the first Finish see a new name.
        File.Delete(Ui.ProjectFile("FlowLookupName", "Lookup", "Shippers"))
        Ui.Behind(EnumerationManager.DataSourceType.Lookup, "FlowLookupName")
        Dim finish = Ui.Open(Function() New LookupFinishForm())
        Program.LookupFinishInstance = finish
        Ui.Type(finish, "txtClassName", "Shippers")
        Ui.Type(finish, "txtName", "Shippers")
        Assert.Empty(Ui.Click(finish.bntFinish))
        ' The first Finish writes the definition under the name typed, in the project's Lookup
        ' folder.
        Assert.True(File.Exists(Ui.ProjectFile("FlowLookupName", "Lookup", "Shippers")))
        ' A second new lookup in the same project now meets the existing file and is refused.
        Ui.Behind(EnumerationManager.DataSourceType.Lookup, "FlowLookupName")
        finish = Ui.Open(Function() New LookupFinishForm())
        Program.LookupFinishInstance = finish
        Ui.Type(finish, "txtClassName", "Shippers")
        Ui.Type(finish, "txtName", "Shippers")
        Assert.Equal({"Data source already exists"}, Ui.Click(finish.bntFinish).ToArray())
    End Sub

    <Theory>
    <InlineData("DataSource", "DataEntry")>
    <InlineData("Lookup", "Lookup")>
    Public Sub ReopenedDefinitionFinishRefusesTheNameOfAnotherOne(ByVal root As String, ByVal folder As String)
        Dim project As String = "FlowRename" & root
        Dim saved As String = Ui.ProjectFile(project, folder, "Saved")
        Dim other As String = Ui.ProjectFile(project, folder, "Other")
        Directory.CreateDirectory(Path.GetDirectoryName(saved))
        File.Copy(Definitions.Write(root, "Saved"), saved, True)
        File.Copy(Definitions.Write(root, "Other"), other, True)
        ' This snapshot shows that the refused Finish leaves the other definition unchanged.
        Dim before As String = File.ReadAllText(other)
        Ui.Behind(If(root = "Lookup", EnumerationManager.DataSourceType.Lookup, EnumerationManager.DataSourceType.DataEntry), project, saved)
        ' Open(Of WizardTemplate) lets one function return either finish screen, and each one is
        ' registered in its own Program field.
        Dim finish = Ui.Open(Of WizardTemplate)(Function()
                                                    If root = "Lookup" Then
                                                        Program.LookupFinishInstance = New LookupFinishForm()
                                                        Return Program.LookupFinishInstance
                                                    End If
                                                    Program.FinishInstance = New FinishForm()
                                                    Return Program.FinishInstance
                                                End Function)
        ' Only the lookup finish is given a class name here.
        If root = "Lookup" Then Ui.Type(finish, "txtClassName", "SavedClass")
        ' The name given belongs to the other saved definition, not to the one reopened.
        Ui.Type(finish, "txtName", "Other")
        Assert.Equal({"Data source already exists"}, Ui.Click(finish.bntFinish).ToArray())
        Assert.Equal(before, File.ReadAllText(other))
    End Sub

    <Fact>
    Public Sub DataEntryFinishWritesTheDefinitionAndRunsTheStoredProcedureScript()
        Dim project As String = "FlowFinish"
        Dim saved As String = Ui.ProjectFile(project, "DataEntry", "Categories")
        Directory.CreateDirectory(Path.GetDirectoryName(saved))
        ' The saved definition comes from Definitions.Write, so it carries a Table select command
        ' keyed on ID.
        File.Copy(Definitions.Write("DataSource", "Categories"), saved, True)
        Ui.Behind(EnumerationManager.DataSourceType.DataEntry, project, saved)
        Program.CommandBuilderInstance = Ui.Open(Function() New CommandBuilderForm())
        Ui.Run(Sub()
                   Program.CommandBuilderInstance.Hide()
                   ' With the stored-procedure box ticked, Finish also makes and runs the
                   ' procedure script.
                   Program.CommandBuilderInstance.chkSP.Checked = True
               End Sub)
        ' The reopened definition becomes the working data source, which is the object Finish
        ' saves.
        Program.ConnectionBuilderInstance.DataSource = Program.ConnectionBuilderInstance.ExistingDataSource
        ' The child data source screen is opened and hidden so that Previous has a screen to go
        ' back to.
        Program.ChildDataSourceInstance = Ui.Open(Function() New ChildDataSourceFormBuilder())
        Ui.Run(Sub() Program.ChildDataSourceInstance.Hide())
        Dim finish = Ui.Open(Function() New FinishForm())
        Program.FinishInstance = finish
        Assert.Equal("Categories", finish.Controls.Find("txtName", True)(0).Text)
        Ui.Type(finish, "txtDescription", "written back")
        ' The definition is saved, the script is made from the template, and running it on
        ' SQL Server fails here with the client's error, which is shown.
        Dim shown = Ui.Click(finish.bntFinish)
        ' Exactly one message is shown, and it is the SqlClient error.
        Assert.Contains("SNI", Assert.Single(shown))
        Assert.Contains("written back", File.ReadAllText(saved))
        ' The script is written to Projects\temp.txt under the wizard's directory.
        Dim script As String = File.ReadAllText(Path.Combine(Ui.WizardDirectory(), "Projects", "temp.txt"))
        Assert.Contains("spSelectCategories", script)
        ' A line feed before GO means each batch separator begins its own line.
        Assert.Contains(vbLf & "GO", script)
        ' Previous goes back to the child data source screen.
        Ui.Click(finish.btnPrevious)
        Assert.Equal({"ChildDataSourceFormBuilder"}, Ui.VisibleScreens().ToArray())
    End Sub

    <Fact>
    Public Sub ChildRelationsFilterTheChildOnItsOwnColumnAndRemoveWithTheirChild()
        ' The child OrderLines (key LineID, foreign key OrderRef) is saved in the project, and the
        ' reopened parent (key OrderID) holds one relation from its OrderID to OrderRef.
        Dim project As String = "FlowChild"
        Dim childFile As String = Ui.ProjectFile(project, "DataEntry", "OrderLines")
        Directory.CreateDirectory(Path.GetDirectoryName(childFile))
        Dim lineId As New ColumnManager With {.ColumnName = "LineID", .DataType = "System.Int32", .IsPrimaryKey = True}
        Dim orderRef As New ColumnManager With {.ColumnName = "OrderRef", .DataType = "System.Int32", .IsForeignKey = True}
        Dim orderId As New ColumnManager With {.ColumnName = "OrderID", .DataType = "System.Int32", .IsPrimaryKey = True}
        Dim child As New DataSourceManager With {.Name = "OrderLines", .BLClass = New BLClassManager With {.ClassName = "OrderLine"},
            .DataEntryFormClass = New FormClassManager With {.PLMappingList = New List(Of PLMappingManager)},
            .DLClass = New DLClassManager With {.ClassName = "DLOrderLine", .Connection = Definitions.Connection(), .SelectCommand = New CommandManager With {.ObjectName = "OrderLines"}}}
        ' The child's select command lists LineID and OrderRef, which the child screen offers as
        ' child columns.
        child.DLClass.SelectCommand.ColumList.AddRange({lineId, orderRef})
        Using writer As New StreamWriter(childFile)
            ' The child is saved as a project file so that the child screen can read it by name.
            Call New System.Xml.Serialization.XmlSerializer(GetType(DataSourceManager)).Serialize(writer, child)
        End Using
        Dim form = Ui.Behind(EnumerationManager.DataSourceType.DataEntry, project)
        Ui.Run(Sub()
                   ' The parent's columns, OrderID and Name, are the parent columns the relation
                   ' screen lists.
                   form.DataSource.DLClass.SelectCommand = New CommandManager
                   form.DataSource.DLClass.SelectCommand.ColumList.AddRange({orderId, New ColumnManager With {.ColumnName = "Name", .DataType = "System.String"}})
                   form.ExistingDataSource = New DataSourceManager With {.ChildDataSources = New List(Of ChildDataSourceManager) From {
                       New ChildDataSourceManager With {.Name = "OrderLines", .ChildTable = "OrderLines", .CollectionClassName = "OrderLineCollection",
                           .RelationshipList = New List(Of RelationManager) From {New RelationManager With {.ParentColumn = orderId, .ChildColumn = orderRef}}}}}
               End Sub)
        Program.ChildDataSourceInstance = Ui.Open(Function() New ChildDataSourceFormBuilder())
        Dim children = Program.ChildDataSourceInstance
        Dim built = form.DataSource.ChildDataSources
        ' Worked example: the relation from OrderID to OrderRef gives "Where OrderRef = @OrderID",
        ' with the child column on the left and the parameter named after the parent column; only
        ' LineID is selected.
        Assert.Equal("Select LineID From OrderLines Where OrderRef = @OrderID", Assert.Single(built).CommandText)
        ' A second relation of the same child, added without choosing the child again.
        Ui.Run(Sub()
                   ' Nodes are looked up by key, so each column node is keyed by its column name.
                   children.tvwParentColumns.SelectedNode = children.tvwParentColumns.Nodes("Name")
                   children.tvwChildColumns.SelectedNode = children.tvwChildColumns.Nodes("LineID")
               End Sub)
        Ui.Click(children.btnAdd)
        ' Worked example: Name to LineID gives "Where LineID = @Name", and this relation is added
        ' as a second entry.
        Assert.Equal("Select LineID From OrderLines Where LineID = @Name", built(1).CommandText)
        ' Removing the first relation takes its child out of the data source.
        Ui.Run(Sub() children.tvwRelation.SelectedNode = children.tvwRelation.Nodes(0))
        Ui.Click(children.btnRemove)
        ' Removing the first relation leaves only the second entry.
        Assert.Equal("Select LineID From OrderLines Where LineID = @Name", Assert.Single(built).CommandText)
    End Sub

    <Fact>
    Public Sub ProjectScreensGoFromTheLookupListToTheTableList()
        ' A new Guid for each run gives a new SQLite file, so CREATE TABLE does not meet a table
        ' left from an earlier run.
        Dim project As String = "FlowProject" & Guid.NewGuid().ToString("N")
        Ui.Start(Program.WizardEnum.Project, "")
        Dim form = Program.ConnectionBuilderInstance
        ' The lookup columns are read over ODBC, from a SQLite file.
        Dim shop As String = "Driver=SQLite3;Database=" & Path.Combine(Path.GetTempPath(), project & ".db")
        ' Opening this connection needs a SQLite3 ODBC driver on the machine.
        Using connection As New Data.Odbc.OdbcConnection(shop)
            connection.Open()
            Call New Data.Odbc.OdbcCommand("CREATE TABLE Shippers(ShipperID INTEGER PRIMARY KEY, CompanyName TEXT)", connection).ExecuteNonQuery()
        End Using
        Ui.Run(Sub()
                   form.Connection.Provider = EnumerationManager.ProviderType.ODBC
                   form.Connection.ConnectionString = shop
                   form.Connection.ConnectionTimeout = 1
                   Program.ProjectName = project
                   ' The data source and the lookup share the connection object that the screen
                   ' edits.
                   form.DataSource.DLClass = New DLClassManager With {.Connection = form.Connection}
                   form.Lookup.LPClass.Connection = form.Connection
                   form.Hide()
               End Sub)
        Program.LookupListInstance = Ui.Open(Function() New LookupListForm())
        ' A lookup row with its table but no display column keeps the wizard on the list.
        Ui.Run(Sub() Program.LookupListInstance.LookupListGrid.Rows.Add("Shippers"))
        ' A row with only its table filled in is refused, and the message is compared exactly.
        Assert.Equal({"Display column for Shippers must selected"}, Ui.Click(Program.LookupListInstance.btnNext).ToArray())
        Assert.Equal({"LookupListForm"}, Ui.VisibleScreens().ToArray())
        Ui.Run(Sub()
                   Dim row = Program.LookupListInstance.LookupListGrid.Rows(0)
                   ' The columns hold the table, then the display column, then the value column,
                   ' the last two as table.column.
                   row.Cells(0).Value = "Shippers"
                   row.Cells(1).Value = "Shippers.CompanyName"
                   row.Cells(2).Value = "Shippers.ShipperID"
               End Sub)
        Ui.Click(Program.LookupListInstance.btnNext)
        Assert.Equal({"TableListForm"}, Ui.VisibleScreens().ToArray())
        Ui.Click(Program.TableListInstance.btnPrevious)
        Assert.Equal({"LookupListForm"}, Ui.VisibleScreens().ToArray())
        ' Going on a second time builds the lookup from the same columns again.
        Ui.Click(Program.LookupListInstance.btnNext)
        ' Single shows that going on a second time does not add a second lookup.
        Dim lookup = Program.LookupListInstance.LookupsCol.Single().LPClass
        ' Only the part after the dot becomes the column name.
        Assert.Equal({"CompanyName", "ShipperID"}, {lookup.DisplayColumn.ColumnName, lookup.ValueColumn.ColumnName})
        ' The class name is the table name plus "List".
        Assert.Equal("ShippersList", lookup.ClassName)
        Ui.Click(Program.TableListInstance.btnPrevious)
        Ui.Click(Program.LookupListInstance.btnPrevious)
        Assert.Equal({"ConnectionBuilderForm"}, Ui.VisibleScreens().ToArray())
    End Sub

    <Fact>
    Public Sub TableWizardConfiguresTheXsdTablesAndTheirRelations()
        Ui.Start(Program.WizardEnum.Table, "FlowTable")
        Dim form = Program.ConnectionBuilderInstance
        Ui.Run(Sub()
                   ' Orders.xsd is read from the test output directory.
                   form.txtXSD.Text = Path.Combine(AppContext.BaseDirectory, "Orders.xsd")
                   form.Connection.ConnectionTimeout = 1
                   form.Hide()
               End Sub)
        ' As the connection screen's Next does after its test.
        Dim tables = Ui.Open(Function()
                                 Program.TableCreationFormInstance = New TableCreationForm()
                                 Program.TableCreationFormInstance.GenerateTable(form.txtXSD.Text, form.Connection.ConnectionString, form.Connection.Provider)
                                 Return Program.TableCreationFormInstance
                             End Function)
        ' The XSD's two tables are listed in the order shown.
        Assert.Equal({"Customer", "Order"}, tables.TableComBox.Items.Cast(Of String).ToArray())
        ' The primary key set in the grid reaches the table handed on.
        Ui.Run(Sub() tables.ColumnsGrid.Rows(0).Cells("IsPrimaryKeyDataGridViewCheckBoxColumn").Value = True)
        Ui.Click(tables.btnOK)
        Dim relations = Program.TableXSDRelationsInstance
        Assert.Equal({"TableXSDRelationsForm"}, Ui.VisibleScreens().ToArray())
        ' The relations screen holds the same list object, so later changes on the table screen
        ' reach it.
        Assert.Same(tables.Tables, relations.Tables)
        Assert.True(relations.Tables(0).Columns(0).IsPrimaryKey)
        Assert.Equal({"Customer", "Order"}, relations.ParentTable.Items.Cast(Of String).ToArray())
        Ui.Click(relations.btnPrevious)
        Assert.Equal({"TableCreationForm"}, Ui.VisibleScreens().ToArray())
        ' OK again returns to the relations screen held in the relations variable, whose Finish is
        ' clicked below.
        Ui.Click(tables.btnOK)
        ' Finish creates each table on SQL Server; here each one reports the client's error.
        Dim shown = Ui.Click(relations.bntFinish)
        ' One message for each of the two tables.
        Assert.Equal(2, shown.Count)
        Assert.All(shown, Sub(message) Assert.Contains("cannot be created", message))
        Assert.Null(Program.ConnectionBuilderInstance)
    End Sub

    ' ---- The parameter, roles and table relations screens ----

    <Fact>
    Public Sub SqlTextCommandsKeepTheParametersNamedInTheirText()
        Dim dl = Ui.Behind(EnumerationManager.DataSourceType.DataEntry, "FlowSqlText").DataSource.DLClass
        dl.SelectCommand = New CommandManager With {.CommandType = EnumerationManager.CommandType.SQL, .CommandText = "select * from Shippers where ShipperID = @ShipperID"}
        dl.SearchCommand = New CommandManager With {.CommandType = EnumerationManager.CommandType.SQL, .CommandText = "select * from Shippers"}
        dl.UpdateCommand = New CommandManager With {.CommandType = EnumerationManager.CommandType.SQL, .CommandText = "update Shippers set CompanyName = @CompanyName where ShipperID = @ShipperID"}
        dl.InsertCommand = New CommandManager With {.CommandType = EnumerationManager.CommandType.SQL, .CommandText = "insert into Shippers (CompanyName, Phone) values (@CompanyName, @Phone)"}
        ' With no delete command, the grids used are select, update and insert.
        dl.DeleteCommand = Nothing
        ' As the command screen's Next does.
        Dim parameters = Ui.Open(Function()
                                     Program.ParameterBuilderInstance = New ParameterBuilderForm()
                                     Program.ParameterBuilderInstance.SetupParamersGrid()
                                     Return Program.ParameterBuilderInstance
                                 End Function)
        ' The user types each parameter's type into the grids and goes on.
        Ui.Run(Sub()
                   ' The search command's text names no parameter, so no search grid is filled.
                   For Each grid In {parameters.grdSelectParameters, parameters.grdUpdateParameters, parameters.grdInsertParameters}
                       For Each row As DataRow In CType(grid.DataSource, DataTable).Rows
                           row("DataType") = "NVarChar"
                           row("NetDataType") = "System.String"
                       Next
                   Next
               End Sub)
        Ui.Click(parameters.btnNext)
        ' Update parameters follow their order in the text, and SourceColumn is the name without
        ' @.
        Assert.Equal({"CompanyName", "ShipperID"}, dl.UpdateCommand.ParameterList.Select(Function(p) p.SourceColumn).ToArray())
        ' Insert parameters keep the @ in their names.
        Assert.Equal({"@CompanyName", "@Phone"}, dl.InsertCommand.ParameterList.Select(Function(p) p.Name).ToArray())
    End Sub

    <Fact>
    Public Sub SearchWithoutOperatorsLosesItsEarlierCriteria()
        Dim dl = Ui.Behind(EnumerationManager.DataSourceType.DataEntry, "FlowSearch").DataSource.DLClass
        Dim name As New ColumnManager With {.ColumnName = "CompanyName", .DataType = "System.String", .SqlDataType = SqlDbType.NVarChar, .IsSelected = True}
        ' The command screen with the search column ticked, and the commands it hands on.
        Program.CommandBuilderInstance = Ui.Open(Function() New CommandBuilderForm())
        Ui.Run(Sub()
                   Program.CommandBuilderInstance.Hide()
                   ' The tag is the same ColumnManager that the search command lists, with
                   ' IsSelected set.
                   Program.CommandBuilderInstance.tvwSearchColumns.Nodes.Add(New TreeNode("CompanyName") With {.Tag = name, .Checked = True})
               End Sub)
        dl.SelectCommand = New CommandManager With {.ObjectName = "Shippers"}
        dl.SelectCommand.ColumList.Add(New ColumnManager With {.ColumnName = "ShipperID", .DataType = "System.Int32", .SqlDataType = SqlDbType.Int, .IsPrimaryKey = True})
        dl.SearchCommand = New CommandManager With {.ObjectName = "Shippers"}
        dl.SearchCommand.ColumList.Add(name)
        dl.UpdateCommand = Nothing
        dl.InsertCommand = Nothing
        dl.DeleteCommand = Nothing
        Dim parameters = Ui.Open(Function()
                                     Program.ParameterBuilderInstance = New ParameterBuilderForm()
                                     Program.ParameterBuilderInstance.SetupParamersGrid()
                                     Return Program.ParameterBuilderInstance
                                 End Function)
        Dim criteria = CType(parameters.grdSearchParameters.DataSource, DataTable)
        ' An operator makes the column a search criterion.
        Ui.Run(Sub() criteria.Rows(0)("Operator") = "=")
        Ui.Click(parameters.btnNext)
        ' Worked example: the operator = on CompanyName gives "Where CompanyName = @CompanyName".
        Assert.Equal("Select CompanyName From Shippers Where CompanyName = @CompanyName", dl.SearchCommand.CommandText)
        ' Back on this screen the user takes the operator away again.
        Ui.Click(Program.BLMappingBuilderInstance.btnPrevious)
        ' The same DataTable is edited again, and DBNull removes the operator.
        Ui.Run(Sub() criteria.Rows(0)("Operator") = DBNull.Value)
        Ui.Click(parameters.btnNext)
        ' With no operator left, the rebuilt text has no Where clause at all.
        Assert.Equal("Select CompanyName From Shippers", dl.SearchCommand.CommandText)
    End Sub

    <Fact>
    Public Sub RolesNextStaysWhileTheChosenTableHasNoColumnsChosen()
        Ui.Behind(EnumerationManager.DataSourceType.Login, "FlowRoles")
        Dim roles = Ui.Open(Function() New RolesBuilderForm())
        Program.RolesBuilderInstance = roles
        ' Choosing the table reads its columns from the database, which shows the client's error.
        Ui.Run(Sub()
                   ' This is the only table, and selecting it reads its columns, which fails here,
                   ' so no user id column can be chosen.
                   roles.tvwTables.Nodes.Add("UserRoles")
                   roles.tvwTables.SelectedNode = roles.tvwTables.Nodes(0)
               End Sub)
        ' Next is refused until a user id column is chosen.
        Assert.Equal({"A user id column must be selected"}, Ui.Click(roles.btnNext).ToArray())
        Assert.Equal({"RolesBuilderForm"}, Ui.VisibleScreens().ToArray())
    End Sub

    <Fact>
    Public Sub TableRelationsFinishShowsWhyNoDefinitionWasWritten()
        Ui.Behind(EnumerationManager.DataSourceType.DataEntry, "FlowRelations")
        ' As the table list's Next does; the relations themselves are read through OleDb and stay empty.
        Dim relations = Ui.Open(Function()
                                    ' The table list is set when the screen is created, as the
                                    ' table list's Next hands it on.
                                    Program.TableRelationsInstance = New TableRelationsForm() With {.TableList = New Specialized.StringCollection From {"Shippers"}}
                                    Return Program.TableRelationsInstance
                                End Function)
        ' Each table is read from SQL Server, which does not answer here.
        Assert.Contains("SNI", Assert.Single(Ui.Click(relations.bntFinish)))
        ' Even though the error was shown, Finish still ends the wizard.
        Assert.Null(Program.ConnectionBuilderInstance)
    End Sub

End Class

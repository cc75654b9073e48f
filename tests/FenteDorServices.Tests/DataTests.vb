Imports System.Data.Odbc

Public Class DataTests

    ''' <summary>A new SQLite file holding Customers with two rows; returns its connection string.</summary>
    Private Shared Function NewDatabase(ByVal name As String) As String
        ' File.Delete does not throw for a missing file, so each run starts from a new database.
        File.Delete(name)
        ' The absolute path makes the driver open the same file that was just deleted.
        Dim connectionString As String = "Driver=SQLite3;Database=" & Path.GetFullPath(name)
        ' Each command is given its own new connection and handed, unopened, to DataManager.
        DataManager.ExecuteNonQuery(New OdbcCommand("CREATE TABLE Customers (CustomerID VARCHAR(5) PRIMARY KEY, CompanyName VARCHAR(40))", New OdbcConnection(connectionString)))
        ' One INSERT adds both rows through a multi-row VALUES list.
        DataManager.ExecuteNonQuery(New OdbcCommand("INSERT INTO Customers VALUES ('ALFKI', 'Alfreds'), ('ANATR', 'Ana Trujillo')", New OdbcConnection(connectionString)))
        Return connectionString
    End Function

    <Fact>
    Public Sub DataManagerRunsCommandsOverOdbc()
        Dim connectionString As String = NewDatabase("commands.db")
        ' A factory is used so that each DataManager call gets a fresh command and connection.
        Dim selectAll As Func(Of OdbcCommand) = Function() New OdbcCommand("SELECT * FROM Customers ORDER BY CustomerID", New OdbcConnection(connectionString))

        Dim reader As IDataReader = DataManager.GetDataReader(selectAll())
        Assert.True(reader.Read())
        Assert.Equal("ALFKI", reader("CustomerID"))
        ' Closes the reader before the other commands run against the same file.
        reader.Close()
        ' The schema table holds one row per column, so 2 here counts CustomerID and CompanyName,
        ' not the data rows.
        Assert.Equal(2, DataManager.GetTableSchema(selectAll()).Rows.Count)
        ' The last argument caps the rows read. With the rows ordered by CustomerID, one row
        ' yields ALFKI, in a table named TableData.
        Dim first As DataTable = DataManager.GetDatset(selectAll(), True, 1).Tables("TableData")
        Assert.Equal(1, first.Rows.Count)
        Assert.Equal("ALFKI", first.Rows(0)("CustomerID"))
        Assert.Equal(2, DataManager.GetDatset(selectAll(), "Customers").Tables("Customers").Rows.Count)
        Dim filled As New DataSet
        DataManager.GetDatset(selectAll(), filled)
        ' The second fill appends rather than replaces: two rows plus one capped row gives 3, and
        ' row 2 is ALFKI again because the capped read restarts at the first row.
        DataManager.GetDatset(selectAll(), filled, False, 1)
        Assert.Equal(3, filled.Tables("TableData").Rows.Count)
        Assert.Equal("ALFKI", filled.Tables("TableData").Rows(2)("CustomerID"))

        Dim data As DataSet = DataManager.GetDatset(selectAll())
        ' The new row is marked Added, which is what makes the update run the insert command.
        data.Tables(0).Rows.Add("BERGS", "Berglunds")
        Dim insert As New OdbcCommand("INSERT INTO Customers VALUES (?, ?)", New OdbcConnection(connectionString))
        ' The ? placeholders are positional, so parameters are added in column order and bound to
        ' row columns through SourceColumn.
        insert.Parameters.Add("CustomerID", OdbcType.VarChar, 5, "CustomerID")
        insert.Parameters.Add("CompanyName", OdbcType.VarChar, 40, "CompanyName")
        DataManager.UpdateDataset(data, selectAll(), insert)
        ' An UPDATE that changes nothing still reports every matched row: 2 seeded rows plus 1
        ' inserted makes 3.
        Assert.Equal(3, DataManager.ExecuteNonQuery(New OdbcCommand("UPDATE Customers SET CompanyName = CompanyName", New OdbcConnection(connectionString))))
    End Sub

    <Fact>
    Public Sub DataManagerReadsAndUpdatesThroughAWizardDefinitionFile()
        Dim connectionString As String = NewDatabase("definition.db")
        Dim definition As String = Path.GetFullPath("Customers.xml")
        ' The form the wizard (FenteDor.Wizard) serialises a DataSourceManager in.
        Dim wizardFile = <DataSource>
                             <Name>Customers</Name>
                             <DLClass ClassName="DLCustomers" DLNamespace="Northwind">
                                 <Connection>
                                     <Provider>ODBC</Provider>
                                     <ConnectionString><%= connectionString %></ConnectionString>
                                 </Connection>
                                 <SelectCommand>
                                     <CommandText>Select * From Customers Where CustomerID = ? </CommandText>
                                     <CommandType>Table</CommandType>
                                     <Parameters>
                                         <Parameter Name="@CustomerID" SqlDataType="VarChar" OdbcDataType="VarChar" Size="5" SourceColumn="CustomerID" Direction="Input"/>
                                     </Parameters>
                                 </SelectCommand>
                                 <InsertCommand>
                                     <CommandText>INSERT INTO Customers (CustomerID, CompanyName ) Values(?, ?)</CommandText>
                                     <CommandType>Table</CommandType>
                                     <Parameters>
                                         <Parameter Name="@CustomerID" SqlDataType="VarChar" OdbcDataType="VarChar" Size="5" SourceColumn="CustomerID" Direction="Input"/>
                                         <Parameter Name="@CompanyName" SqlDataType="VarChar" OdbcDataType="VarChar" Size="40" SourceColumn="CompanyName" Direction="Input"/>
                                     </Parameters>
                                 </InsertCommand>
                             </DLClass>
                         </DataSource>
        ' Writes the definition in the wizard's own format so DataManager can load its connection
        ' and commands from the file.
        wizardFile.Save(definition)

        ' GetSchema builds the XSD from the definition's select command.
        Assert.Contains("CompanyName", DataManager.GetSchema(definition))
        ' The dataset root is the definition's Name followed by "Dataset", so Customers gives
        ' CustomersDataset.
        Assert.StartsWith("<CustomersDataset", DataManager.GetXml(definition))
        Assert.True(DataManager.SaveSchema(definition, "Customers.xsd"))
        Assert.Contains("CompanyName", File.ReadAllText("Customers.xsd"))
        Dim data As DataSet = DataManager.GetDatset(definition)
        data.Tables(0).Rows.Add("BERGS", "Berglunds")
        ' This overload takes its insert command, with parameters, from the definition's
        ' InsertCommand.
        DataManager.UpdateDataset(data, definition)
        ' The count is read through a plain ODBC select, so it does not depend on the definition's
        ' parameterised select.
        Assert.Equal(3, DataManager.GetDatset(New OdbcCommand("SELECT * FROM Customers", New OdbcConnection(connectionString))).Tables(0).Rows.Count)
    End Sub

    <Fact>
    Public Sub DataSetXmlHelpersRoundTrip()
        ' The DataSet name becomes the XML root element.
        Dim data As New DataSet("Northwind")
        data.Tables.Add("Customers").Columns.Add("CustomerID")
        data.Tables(0).Rows.Add("ALFKI")
        Assert.Contains("<CustomerID>ALFKI</CustomerID>", DataManager.GetXml(data))
        Assert.Contains("CustomerID", DataManager.GetSchema(data))
        Assert.True(DataManager.SaveSchema(data, "northwind.xsd"))
        ' IgnoreSchema writes only the data, so reading it back needs the schema loaded
        ' separately.
        Assert.True(DataManager.SaveXml(data, "northwind.xml", XmlWriteMode.IgnoreSchema))
        Assert.True(DataManager.SaveXml(data.Tables(0), "customers.xml", XmlWriteMode.WriteSchema))
        Assert.True(DataManager.SaveSchema(data.Tables(0), "customers.xsd"))

        Dim loaded As New DataSet
        ' The schema must be loaded before the data: ReadXml with IgnoreSchema drops data that
        ' matches no table already in the DataSet.
        Assert.True(DataManager.LoadSchema(loaded, "northwind.xsd"))
        Assert.True(DataManager.LoadXml(loaded, XmlReadMode.IgnoreSchema, "northwind.xml"))
        ' Columns added without a type are strings, so the loaded value compares equal to "ALFKI".
        Assert.Equal("ALFKI", loaded.Tables("Customers").Rows(0)("CustomerID"))
        Assert.True(File.Exists("customers.xml") AndAlso File.Exists("customers.xsd"))
    End Sub

End Class

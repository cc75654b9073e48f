' Reads an XSD file and turns each complex type into a table description, with one column per
' child element that has a built-in schema type, then shows one table at a time in an editable
' grid. GenerateTable fills the Tables list and the TableComBox in step, selects the first name
' and calls BuildColumTable. BuildColumTable builds a fresh Columns data set, fills its data-type
' list through GetDataTypes and binds it to ColumnsGrid. The combo box handler rebuilds the grid
' for the chosen name. Tables and the combo items are only ever appended to, so a second
' GenerateTable call keeps the earlier entries.
Imports FenteDor.Services

Public Class TableCreationForm

    ''' <summary>
    ''' Table descriptions in the same order as their names in TableComBox. Lookups match on
    ''' TableName and run through every entry, so with a duplicate name the last match ends up in
    ''' the grid.
    ''' </summary>
    Private Tables As New List(Of TableClass)

    Sub GenerateTable(ByVal XSD As String, ByVal ConnectionString As String)
        Dim myNameTable As New Xml.NameTable
        Dim myXmlDocument As New Xml.XmlDocument(myNameTable)
        Dim myXmlNamespaceManager As New Xml.XmlNamespaceManager(myNameTable)
        Dim SchemaString As String = FileManager.ReadFile(XSD)
        Dim XSDPrefix, schemaELEMENT, schemaCOMPLEXTYPE, schemaATTRIBUTE, schemaSEQUENCE, schemaCHOICE As String
        ' IndexOf > 0 finds "xsd:" at any position except the very start. For example, a file
        ' holding "<xsd:schema" after an XML declaration picks "xsd"; a file without it falls back
        ' to "xs".
        If SchemaString.IndexOf("xsd:") > 0 Then
            XSDPrefix = "xsd"
        Else
            XSDPrefix = "xs"
        End If
        schemaELEMENT = XSDPrefix & ":element"
        schemaATTRIBUTE = XSDPrefix & ":attribute"
        schemaSEQUENCE = XSDPrefix & ":sequence"
        schemaCHOICE = XSDPrefix & ":choice"
        schemaCOMPLEXTYPE = XSDPrefix & ":complexType"
        ' Binding the prefix to the XML Schema namespace makes the XPath queries below match
        ' schema elements by namespace. The type test further down still compares the prefix as
        ' plain text.
        myXmlNamespaceManager.AddNamespace(XSDPrefix, "http://www.w3.org/2001/XMLSchema")
        ' With no resolver, Load does not fetch external DTDs or entities referenced by the file.
        myXmlDocument.XmlResolver = Nothing
        myXmlDocument.Load(XSD)

        ' "//" finds complex types at any depth, both named types and anonymous ones nested inside
        ' an element.
        Dim complexTypeNodeList As Xml.XmlNodeList = myXmlDocument.SelectNodes("//" & schemaCOMPLEXTYPE, myXmlNamespaceManager)
        Dim XMLElementsList As Xml.XmlNodeList
        If complexTypeNodeList IsNot Nothing Then
            For Each ComplextTypeNode As Xml.XmlNode In complexTypeNodeList
                Dim TableClass As New TableClass
                ' A named complex type supplies its own table name. An anonymous one falls through
                ' to the branch below, which borrows the name of its parent node.
                If ComplextTypeNode.Attributes("name") IsNot Nothing Then
                    TableClass.TableName = ComplextTypeNode.Attributes("name").Value

                    ' A sequence is tried before a choice, so a type holding both only yields its
                    ' sequence elements. Only elements that are direct children of that sequence
                    ' or choice are read.
                    If ComplextTypeNode.SelectSingleNode(schemaSEQUENCE, myXmlNamespaceManager) IsNot Nothing Then
                        XMLElementsList = ComplextTypeNode.SelectNodes(schemaSEQUENCE & "/" & schemaELEMENT, myXmlNamespaceManager)
                        For Each XMLElement As Xml.XmlNode In XMLElementsList
                            ' Only elements typed with a built-in schema type become columns. For
                            ' example, type="xs:int" qualifies, while type="AddressType" is
                            ' skipped.
                            If XMLElement.Attributes("type") IsNot Nothing AndAlso XMLElement.Attributes("type").Value.Contains(XSDPrefix & ":") = True Then
                                Dim ColumnClass As New ColumnClass
                                ColumnClass.ColumnName = XMLElement.Attributes("name").Value
                                ' Stripping the prefix turns "xsd:dateTime" into "dateTime", which
                                ' is the key passed to GeSQLServerTypeFromXSDType.
                                Dim type As String = XMLElement.Attributes("type").Value.Replace(XSDPrefix & ":", "")
                                ColumnClass.DataType = UtilityClass.GeSQLServerTypeFromXSDType(type)
                                TableClass.Columns.Add(ColumnClass)
                            End If

                        Next
                    ElseIf ComplextTypeNode.SelectSingleNode(schemaCHOICE, myXmlNamespaceManager) IsNot Nothing Then
                        XMLElementsList = ComplextTypeNode.SelectNodes(schemaCHOICE & "/" & schemaELEMENT, myXmlNamespaceManager)

                        For Each XMLElement As Xml.XmlNode In XMLElementsList
                            If XMLElement.Attributes("type") IsNot Nothing AndAlso XMLElement.Attributes("type").Value.Contains(XSDPrefix & ":") = True Then
                                Dim ColumnClass As New ColumnClass
                                ColumnClass.ColumnName = XMLElement.Attributes("name").Value
                                Dim type As String = XMLElement.Attributes("type").Value.Replace(XSDPrefix & ":", "")
                                ColumnClass.DataType = UtilityClass.GeSQLServerTypeFromXSDType(type)
                                ' Choice members are marked nullable, since an instance of a
                                ' choice carries only one of its elements.
                                ColumnClass.Nullable = True
                                TableClass.Columns.Add(ColumnClass)
                            End If

                        Next
                    End If

                    ' Types that yield no columns are left out of both TableComBox and Tables,
                    ' which keeps the two lists in step.
                    If TableClass.Columns.Count > 0 Then
                        TableComBox.Items.Add(ComplextTypeNode.Attributes("name").Value)
                        Tables.Add(TableClass)
                    End If
                ElseIf ComplextTypeNode.ParentNode.Attributes("name") IsNot Nothing Then
                    TableClass.TableName = ComplextTypeNode.ParentNode.Attributes("name").Value
                    If ComplextTypeNode.SelectSingleNode(schemaSEQUENCE, myXmlNamespaceManager) IsNot Nothing Then
                        XMLElementsList = ComplextTypeNode.SelectNodes(schemaSEQUENCE & "/" & schemaELEMENT, myXmlNamespaceManager)
                        If XMLElementsList IsNot Nothing Then
                            For Each XMLElement As Xml.XmlNode In XMLElementsList
                                If XMLElement.Attributes("type") IsNot Nothing AndAlso XMLElement.Attributes("type").Value.Contains(XSDPrefix & ":") = True Then
                                    Dim ColumnClass As New ColumnClass
                                    ColumnClass.ColumnName = XMLElement.Attributes("name").Value
                                    Dim type As String = XMLElement.Attributes("type").Value.Replace(XSDPrefix & ":", "")
                                    ColumnClass.DataType = UtilityClass.GeSQLServerTypeFromXSDType(type)
                                  
                                    TableClass.Columns.Add(ColumnClass)
                                End If

                            Next
                        End If

                    ElseIf ComplextTypeNode.SelectSingleNode(schemaCHOICE, myXmlNamespaceManager) IsNot Nothing Then
                        XMLElementsList = ComplextTypeNode.SelectNodes(schemaCHOICE & "/" & schemaELEMENT, myXmlNamespaceManager)

                        If XMLElementsList IsNot Nothing Then
                            For Each XMLElement As Xml.XmlNode In XMLElementsList
                                If XMLElement.Attributes("type") IsNot Nothing AndAlso XMLElement.Attributes("type").Value.Contains(XSDPrefix & ":") = True Then
                                    Dim ColumnClass As New ColumnClass
                                    ColumnClass.ColumnName = XMLElement.Attributes("name").Value
                                    Dim type As String = XMLElement.Attributes("type").Value.Replace(XSDPrefix & ":", "")
                                    ColumnClass.DataType = UtilityClass.GeSQLServerTypeFromXSDType(type)
                                    ColumnClass.Nullable = True
                                    Dim Size As String = type
                                    ' Only this branch gives columns a fixed size of 100. The
                                    ' other branches leave Size at whatever ColumnClass starts
                                    ' with.
                                    ColumnClass.Size = 100
                                    TableClass.Columns.Add(ColumnClass)
                                End If

                            Next
                        End If

                    End If

                    If TableClass.Columns.Count > 0 Then
                        TableComBox.Items.Add(ComplextTypeNode.ParentNode.Attributes("name").Value)
                        Tables.Add(TableClass)
                    End If

                End If
            Next



        End If
        ' Setting SelectedIndex in code does not raise SelectionChangeCommitted, which fires only
        ' on user changes. That is why the grid for the first table is built here explicitly.
        If TableComBox.Items.Count > 0 Then
            TableComBox.SelectedIndex = 0

            For Each Table As TableClass In Tables
                If Table.TableName = TableComBox.SelectedItem.ToString Then
                    BuildColumTable(Table)
                End If
            Next


        End If
    End Sub
    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Each call builds a new Columns data set, adding one row per ColumnClass in column order and
    ''' replacing the grid's previous binding. Edits made in the grid land in that data set, not in
    ''' the TableClass.
    ''' </summary>
    Private Sub BuildColumTable(ByVal Table As TableClass)
        Dim ColumnDataSet As New Columns
        For Each ColumnClass As ColumnClass In Table.Columns
            ColumnDataSet.ColumnTable.AddColumnTableRow(ColumnClass.ColumnName, ColumnClass.DataType, ColumnClass.Size, ColumnClass.Nullable, ColumnClass.IsPrimaryKey, ColumnClass.IsAutoNumber, ColumnClass.Increment)
        Next
        ' The data-type list has to be filled before binding, so that each row's DataType value
        ' can be matched against the combo column's DataTypeString entries.
        GetDataTypes(DataTypeDataGridViewTextBoxColumn, ColumnDataSet)
        ColumnsGrid.DataSource = ColumnDataSet
        ColumnsGrid.DataMember = ColumnDataSet.ColumnTable.TableName


    End Sub
    ''' <summary>
    ''' Rebuilds the grid for the name the user picked. If SelectedItem is Nothing, ToString throws
    ''' and the Catch leaves the grid as it was.
    ''' </summary>
    Private Sub TableComBox_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            For Each Table As TableClass In Tables
                If Table.TableName = TableComBox.SelectedItem.ToString Then
                    BuildColumTable(Table)
                End If
            Next

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Fills DataTypeTable with one row per SqlDbType name and makes it the source of the grid's
    ''' data-type combo column.
    ''' </summary>
    Private Sub GetDataTypes(ByRef comboboxColumn As DataGridViewComboBoxColumn, ByVal ColumnDataSet As Columns)
        Dim SQLtype As SqlDbType
        Dim intID As Integer
        ' The provider is fixed at SQLServer, so only the first Case runs. The other Cases build
        ' the same SqlDbType list.
        Dim provider As FenteDorAddin.Enumeration.ProviderEnum = Enumeration.ProviderEnum.SQLServer
        Dim dtr As Columns.DataTypeTableRow
        Select Case provider
            Case Enumeration.ProviderEnum.SQLServer
                comboboxColumn.DataSource = [Enum].GetValues(GetType(System.Data.SqlDbType))
                For Each SQLtype In UtilityClass.GetEnumValues(GetType(System.Data.SqlDbType))
                    dtr = ColumnDataSet.DataTypeTable.NewDataTypeTableRow
                    ' IDs count up from 1 in enumeration order: the first SqlDbType value gets 1,
                    ' the second gets 2, and so on.
                    intID += 1
                    dtr.DataTypeString = SQLtype.ToString
                    dtr.DataTypeValue = intID
                    ColumnDataSet.DataTypeTable.AddDataTypeTableRow(dtr)
                Next

            Case Enumeration.ProviderEnum.Oracle
                For Each SQLtype In UtilityClass.GetEnumValues(GetType(System.Data.SqlDbType))
                    dtr = ColumnDataSet.DataTypeTable.NewDataTypeTableRow
                    intID += 1
                    dtr.DataTypeString = SQLtype.ToString
                    dtr.DataTypeValue = intID
                    ColumnDataSet.DataTypeTable.AddDataTypeTableRow(dtr)
                Next

            Case Enumeration.ProviderEnum.Access, Enumeration.ProviderEnum.OLEDB
                For Each SQLtype In UtilityClass.GetEnumValues(GetType(System.Data.SqlDbType))
                    dtr = ColumnDataSet.DataTypeTable.NewDataTypeTableRow
                    intID += 1
                    dtr.DataTypeString = SQLtype.ToString
                    dtr.DataTypeValue = intID
                    ColumnDataSet.DataTypeTable.AddDataTypeTableRow(dtr)
                Next

            Case Enumeration.ProviderEnum.ODBC
                For Each SQLtype In UtilityClass.GetEnumValues(GetType(System.Data.SqlDbType))
                    dtr = ColumnDataSet.DataTypeTable.NewDataTypeTableRow
                    intID += 1
                    dtr.DataTypeString = SQLtype.ToString
                    dtr.DataTypeValue = intID
                    ColumnDataSet.DataTypeTable.AddDataTypeTableRow(dtr)
                Next
        End Select
        ' This replaces the enum-value source set in the SQLServer case. With DataTypeString as
        ' both display and value member, a cell value must exactly equal a type name such as
        ' "NVarChar".
        comboboxColumn.DataSource = ColumnDataSet.DataTypeTable
        comboboxColumn.DisplayMember = "DataTypeString"
        comboboxColumn.ValueMember = "DataTypeString"
    End Sub

    ''' <summary>
    ''' Cancels the operation that raised the error, for example a DataType string with no matching
    ''' entry in DataTypeTable, so the grid stays usable.
    ''' </summary>
    Private Sub ColumnsGrid_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs)
        e.Cancel = True
    End Sub
End Class

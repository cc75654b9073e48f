' Reads an XSD schema into a list of tables and lets the user edit one table's columns at a time
' in a grid. Each table comes from a complex type, named either by its own name attribute or by
' the element that encloses it. Its columns are the built-in typed elements of its sequence or
' choice. GenerateTable fills Tables and the combo box, then shows the first table through
' BuildColumTable, which binds a fresh Columns data set to the grid and records it in ShownTable
' and ShownColumns. SaveColumTable copies the grid back into ShownTable before another table is
' shown and before OK hands Tables to the relations form.
Imports System.Xml

Public Class TableCreationForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Filled by GenerateTable only with tables that got at least one column; OK hands this same
    ''' list object to the relations form.
    ''' </summary>
    Public Tables As New List(Of TableClass)
    ' The table shown in the grid and the data set the grid edits.
    Private ShownTable As TableClass
    Private ShownColumns As Columns

    Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' XSD is a file path, read once as text by FileManager.ReadFile to pick the prefix and again
    ''' by XmlDocument.Load to parse.
    ''' </summary>
    Public Sub GenerateTable(ByVal XSD As String, ByVal ConnectionString As String, ByVal Provider As EnumerationManager.ProviderType)
        ' The document and the namespace manager share one NameTable, so the prefixes and names
        ' they look up are stored in the same table.
        Dim nt As New NameTable
        Dim xdoc As New XmlDocument(nt)
        Dim ns As New XmlNamespaceManager(nt)
        Dim ComplexTypeString, ElementString, AttributeString, SequenceString, ChoiceString As String
        Dim xsdPrefix As String
        Dim Elements As XmlNodeList

        Dim searchText As String = FenteDor.Services.FileManager.ReadFile(XSD)
        ' Coming back from the connection screen reads the XSD anew.
        Tables.Clear()
        TableComBox.Items.Clear()
        ShownTable = Nothing

        ' The chosen prefix is bound to the XML Schema namespace below, so XPath matches schema
        ' elements by namespace; but the type test and Replace treat the prefix as plain text, so
        ' it must be the one written in the schema's type values.
        If searchText.IndexOf("xsd:") > 0 Then
            xsdPrefix = "xsd"
        Else
            xsdPrefix = "xs"
        End If

        ElementString = xsdPrefix & ":element"
        AttributeString = xsdPrefix & ":attribute"
        SequenceString = xsdPrefix & ":sequence"
        ChoiceString = xsdPrefix & ":choice"
        ComplexTypeString = xsdPrefix & ":complexType"

        ns.AddNamespace(xsdPrefix, "http://www.w3.org/2001/XMLSchema")
        ' With no resolver, Load fetches no external DTDs or entities.
        xdoc.XmlResolver = Nothing
        xdoc.Load(XSD)

        ' Picks up complex types at any depth, both named ones and anonymous ones nested inside
        ' elements.
        Dim ComplexType As XmlNodeList = xdoc.SelectNodes("//" & ComplexTypeString, ns)

        If Not ComplexType Is Nothing Then
            For Each XTable As XmlNode In ComplexType
                Dim TC As New TableClass
                ' A named complex type supplies the table name itself; an anonymous one falls to
                ' the ElseIf and takes its parent's name, e.g. an element named Order wrapping a
                ' complexType gives table Order.
                If Not XTable.Attributes("name") Is Nothing Then
                    TC.TableName = XTable.Attributes("name").Value

                    ' Only element children sitting directly under the sequence become columns,
                    ' and a sequence is read in preference to a choice when both exist.
                    If Not XTable.SelectSingleNode(SequenceString, ns) Is Nothing Then
                        Elements = XTable.SelectNodes((SequenceString & "/" & ElementString), ns)

                        For Each XColumn As XmlNode In Elements
                            ' Only elements whose type contains the prefix and a colon become
                            ' columns, e.g. type xs:string gives attstr string for the type and
                            ' size mappers; elements with a custom type, a ref or no type are
                            ' skipped.
                            If Not XColumn.Attributes("type") Is Nothing AndAlso XColumn.Attributes("type").Value.Contains(xsdPrefix & ":") Then
                                Dim CC As New ColumnClass
                                ' Assumes a name attribute; without one, reading Value on Nothing
                                ' raises NullReferenceException and ends the whole load.
                                CC.ColumnName = XColumn.Attributes("name").Value
                                Dim attstr As String = XColumn.Attributes("type").Value.Replace(xsdPrefix & ":", "")
                                CC.DataType = UtilityManager.GetSQLServerTypeFromXSDType(attstr)
                                CC.Size = UtilityManager.GetSize(attstr)
                                TC.Columns.Add(CC)
                            End If
                        Next
                    ElseIf Not XTable.SelectSingleNode(ChoiceString, ns) Is Nothing Then
                        Elements = XTable.SelectNodes((ChoiceString & "/" & ElementString), ns)
                        For Each XColumn As XmlNode In Elements
                            If Not XColumn.Attributes("type") Is Nothing AndAlso XColumn.Attributes("type").Value.Contains(xsdPrefix & ":") Then
                                Dim CC As New ColumnClass
                                CC.ColumnName = XColumn.Attributes("name").Value
                                Dim attstr As String = XColumn.Attributes("type").Value.Replace(xsdPrefix & ":", "")
                                CC.DataType = UtilityManager.GetSQLServerTypeFromXSDType(attstr)
                                CC.Size = UtilityManager.GetSize(attstr)
                                ' Only one element of a choice appears in an instance, so every
                                ' choice member becomes a nullable column.
                                CC.Nullable = True
                                TC.Columns.Add(CC)
                            End If
                        Next
                    End If
                    ' Tables without columns are neither listed nor kept, so the combo box items
                    ' and Tables hold the same names in the same order.
                    If TC.Columns.Count > 0 Then
                        TableComBox.Items.Add(XTable.Attributes("name").Value)
                        Tables.Add(TC)
                    End If
                   
                ElseIf Not XTable.ParentNode.Attributes("name") Is Nothing Then
                    TC.TableName = XTable.ParentNode.Attributes("name").Value
                    If Not XTable.SelectSingleNode(SequenceString, ns) Is Nothing Then
                        Elements = XTable.SelectNodes((SequenceString & "/" & ElementString), ns)
                        If Not Elements Is Nothing Then
                            For Each XColumn As XmlNode In Elements
                                If Not XColumn.Attributes("type") Is Nothing AndAlso XColumn.Attributes("type").Value.Contains(xsdPrefix & ":") Then
                                    Dim CC As New ColumnClass
                                    CC.ColumnName = XColumn.Attributes("name").Value
                                    Dim attstr As String = XColumn.Attributes("type").Value.Replace(xsdPrefix & ":", "")
                                    CC.DataType = UtilityManager.GetSQLServerTypeFromXSDType(attstr)
                                    CC.Size = UtilityManager.GetSize(attstr)
                                    TC.Columns.Add(CC)
                                End If
                            Next
                        End If
                    ElseIf Not XTable.SelectSingleNode(ChoiceString, ns) Is Nothing Then
                        Elements = XTable.SelectNodes((ChoiceString & "/" & ElementString), ns)
                        If Not Elements Is Nothing Then
                            For Each XColumn As XmlNode In Elements
                                If Not XColumn.Attributes("type") Is Nothing AndAlso XColumn.Attributes("type").Value.Contains(xsdPrefix & ":") Then
                                    Dim CC As New ColumnClass
                                    CC.ColumnName = XColumn.Attributes("name").Value
                                    Dim attstr As String = XColumn.Attributes("type").Value.Replace(xsdPrefix & ":", "")
                                    CC.DataType = UtilityManager.GetSQLServerTypeFromXSDType(attstr)
                                    CC.Size = UtilityManager.GetSize(attstr)
                                    CC.Nullable = True
                                    ' The only branch is Case Else, so every choice column of an
                                    ' anonymous type gets size 100, whatever GetSize returned.
                                    Select Case attstr
                                        Case Else
                                            CC.Size = 100
                                    End Select

                                    TC.Columns.Add(CC)

                                End If
                            Next
                        End If
                    End If
                    If TC.Columns.Count > 0 Then
                        TableComBox.Items.Add(XTable.ParentNode.Attributes("name").Value)
                        Tables.Add(TC)
                    End If
                End If
            Next
        End If
        ' Shows the first table; the match is by name, so with duplicate names BuildColumTable
        ' runs once per match and the last match is the one shown.
        If TableComBox.Items.Count > 0 Then
            TableComBox.SelectedIndex = 0
            For Each t As TableClass In Tables
                If t.TableName = TableComBox.SelectedItem.ToString Then
                    BuildColumTable(t)
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Each call builds a new data set, so grid edits live only in ShownColumns until
    ''' SaveColumTable copies them; rebuilding without saving first discards them. The data type
    ''' list follows the provider of the connection builder's connection.
    ''' </summary>
    Private Sub BuildColumTable(ByVal Table As TableClass)
        Dim ColumnDataSet As New Columns
        GetDataTypes(DataTypeDataGridViewTextBoxColumn, ColumnDataSet, Program.ConnectionBuilderInstance.Connection.Provider)
        For Each col As ColumnClass In Table.Columns
            ' Argument order must follow the ColumnTable column order: name, type, size, nullable,
            ' primary key, auto number.
            ColumnDataSet.ColumnTable.AddColumnTableRow(col.ColumnName, col.DataType, col.Size, col.Nullable, col.IsPrimaryKey, col.IsAutoNumber)
        Next
        ColumnsGrid.DataSource = ColumnDataSet
        ColumnsGrid.DataMember = ColumnDataSet.ColumnTable.TableName
        ' Both are set together so SaveColumTable writes the rows back into the table they came
        ' from.
        ShownTable = Table
        ShownColumns = ColumnDataSet
    End Sub

    ''' <summary>
    ''' Writes the grid's rows back to the columns of the table shown, so the relations step and
    ''' Finish create the columns as configured here.
    ''' </summary>
    Private Sub SaveColumTable()
        If ShownTable Is Nothing Then Return
        ' Commits a cell still being edited, so its value reaches the row before the copy.
        ColumnsGrid.EndEdit()
        ' The columns are replaced wholesale: deleted rows and rows without a name are dropped,
        ' and a null cell leaves that ColumnClass property at its default.
        ShownTable.Columns.Clear()
        For Each row As Columns.ColumnTableRow In ShownColumns.ColumnTable.Rows
            If row.RowState <> DataRowState.Deleted AndAlso Not row.IsNull("ColumnName") Then
                Dim CC As New ColumnClass
                CC.ColumnName = row.ColumnName
                If Not row.IsNull("DataType") Then CC.DataType = row.DataType
                If Not row.IsNull("Size") Then CC.Size = row.Size
                If Not row.IsNull("Nullable") Then CC.Nullable = row.Nullable
                If Not row.IsNull("IsPrimaryKey") Then CC.IsPrimaryKey = row.IsPrimaryKey
                If Not row.IsNull("IsAutoNumber") Then CC.IsAutoNumber = row.IsAutoNumber
                ShownTable.Columns.Add(CC)
            End If
        Next

    End Sub

    ''' <summary>
    ''' The previous table is saved before the newly selected one is built; any exception here is
    ''' discarded without a message.
    ''' </summary>
    Private Sub TableComBox_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles TableComBox.SelectionChangeCommitted
        Try
            SaveColumTable()
            For Each t As TableClass In Tables
                If t.TableName = TableComBox.SelectedItem.ToString Then
                    BuildColumTable(t)
                End If
            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' DataTypeValue counts up from 1 in enumeration order. SQLServer and OLEDB/Access names are
    ''' lowercased, e.g. NVarChar becomes nvarchar. The Oracle and ODBC branches list SqlDbType
    ''' names as written.
    ''' </summary>
    Private Sub GetDataTypes(ByRef comboboxColumn As DataGridViewComboBoxColumn, ByVal ColumnDataSet As Columns, ByVal Provider As EnumerationManager.ProviderType)
        Dim nCount As Integer
        Select Case Provider
            Case EnumerationManager.ProviderType.SQLServer
                comboboxColumn.DataSource = System.Enum.GetValues(GetType(System.Data.SqlDbType))
                For Each SqlDbTypeValue As System.Data.SqlDbType In UtilityManager.GetEnumValues(GetType(System.Data.SqlDbType))
                    Dim row As Columns.DataTypeTableRow
                    row = ColumnDataSet.DataTypeTable.NewDataTypeTableRow
                    nCount += 1
                    row.DataTypeString = SqlDbTypeValue.ToString().ToLower
                    row.DataTypeValue = nCount
                    ColumnDataSet.DataTypeTable.AddDataTypeTableRow(row)
                Next

            Case EnumerationManager.ProviderType.Oracle
                For Each OracleDbTypeValue As System.Data.SqlDbType In UtilityManager.GetEnumValues(GetType(System.Data.SqlDbType))
                    Dim row As Columns.DataTypeTableRow
                    row = ColumnDataSet.DataTypeTable.NewDataTypeTableRow
                    nCount += 1
                    row.DataTypeString = OracleDbTypeValue.ToString()
                    row.DataTypeValue = nCount
                    ColumnDataSet.DataTypeTable.AddDataTypeTableRow(row)
                Next

            Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access
                For Each OleDbTypeValue As System.Data.OleDb.OleDbType In UtilityManager.GetEnumValues(GetType(System.Data.OleDb.OleDbType))
                    Dim row As Columns.DataTypeTableRow
                    row = ColumnDataSet.DataTypeTable.NewDataTypeTableRow
                    nCount += 1
                    row.DataTypeString = OleDbTypeValue.ToString.ToLower()
                    row.DataTypeValue = nCount
                    ColumnDataSet.DataTypeTable.AddDataTypeTableRow(row)
                Next

            Case EnumerationManager.ProviderType.ODBC
                For Each ODBCDbTypeValue As System.Data.SqlDbType In UtilityManager.GetEnumValues(GetType(System.Data.SqlDbType))
                    Dim row As Columns.DataTypeTableRow
                    row = ColumnDataSet.DataTypeTable.NewDataTypeTableRow
                    nCount += 1
                    row.DataTypeString = ODBCDbTypeValue.ToString()
                    row.DataTypeValue = nCount
                    ColumnDataSet.DataTypeTable.AddDataTypeTableRow(row)
                Next
        End Select
        ' Display and value are both the type name, so a cell shows a type only if the ColumnClass
        ' DataType string equals one of the listed names.
        comboboxColumn.DataSource = ColumnDataSet.DataTypeTable
        comboboxColumn.DisplayMember = "DataTypeString"
        comboboxColumn.ValueMember = "DataTypeString"
    End Sub

    ''' <summary>
    ''' Handling the event keeps the grid from showing its default error dialog, e.g. for a DataType
    ''' not among the listed names; Cancel stops the failing value from being committed.
    ''' </summary>
    Private Sub ColumnsGrid_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles ColumnsGrid.DataError
        e.Cancel = True
    End Sub

    Private Sub bntCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bntCancel.Click
        Try
            If MessageBox.Show("Are you sure you want to cancel?", "Cancel", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                ' Only a Yes answer closes the connection builder form; No leaves everything open.
                Program.ConnectionBuilderInstance.Close()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The next step: the relations screen gets these tables.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Try
            ' Saves first so that edits to the table still shown reach Tables before the hand-off.
            SaveColumTable()
            ' The relations form is created once and reused, so coming back and pressing OK again
            ' reloads it through LoadTables.
            If Program.TableXSDRelationsInstance Is Nothing Then
                Program.TableXSDRelationsInstance = New TableXSDRelationsForm
            End If
            Program.TableXSDRelationsInstance.Tables = Tables
            Program.TableXSDRelationsInstance.LoadTables()
            ' The form is hidden rather than closed, so its tables and grid survive if the user
            ' returns.
            Me.Hide()
            Program.TableXSDRelationsInstance.TopMost = True
            Program.TableXSDRelationsInstance.Show()
            Program.TableXSDRelationsInstance.BringToFront()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub


End Class

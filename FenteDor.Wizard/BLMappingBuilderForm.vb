Public Class BLMappingBuilderForm

#Region " Class Level Declaration(s) "

    Private MappingsDataset As BLMappings
    Private Loaded As Boolean = False

#End Region

#Region " Default Constructor "

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#End Region

#Region " Public Method(s) "

    Public Sub GenrerateMappings()

        Me.MappingsDataset = New BLMappings

        ' Unbinding first makes the grid build its columns again when the new table is bound
        ' below.
        Me.grdBLMappings.DataSource = Nothing

        Dim MappingsTable As BLMappings.MappingTableRow
        Dim ExistingMappingsTable As BLMappings.MappingTableRow

        Dim BLMappingManager As BLMappingManager

        'Lets Get all the columns that have been selected by the user 
        For Each Column As ColumnManager In ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ColumList

            'Make sure this columns has actually been selected 
            If Column.IsSelected Then

                'Create a new row 
                MappingsTable = Me.MappingsDataset.MappingTable.NewMappingTableRow

                MappingsTable.ColumnName = Column.ColumnName
                MappingsTable.PublicPropertyName = Column.ColumnName
                ' The field name is the column name with "m" in front, so CustomerID gives
                ' mCustomerID.
                MappingsTable.PrivateFieldName = "m" & Column.ColumnName
                MappingsTable.IsReadOnly = False
                ' A primary key column is marked as unique.
                MappingsTable.IsUnique = Column.IsPrimaryKey
                MappingsTable.IsForeignkey = Column.IsForeignKey

                'Lets set the data type based on the provider type
                Select Case ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider

                    Case EnumerationManager.ProviderType.SQLServer

                        'Get SQL data type
                        MappingsTable.DataType = UtilityManager.GetNETTypeFromSQLType(Column.SqlDataType.ToString)

                    Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access

                        'Get OLeDb data type
                        MappingsTable.DataType = UtilityManager.GetNETTypeFromOleDbType(Column.OleDbDataType.ToString)

                    Case EnumerationManager.ProviderType.Oracle

                        'Get Oracle data type
                        MappingsTable.DataType = UtilityManager.GetNETTypeFromOracleType(Column.OracleDataType.ToString)

                    Case EnumerationManager.ProviderType.ODBC

                        'Get ODBC data type
                        MappingsTable.DataType = UtilityManager.GetNETTypeFromOdbcType(Column.OdbcDataType.ToString)

                End Select

                'Add the new row to the mapping table
                Me.MappingsDataset.MappingTable.AddMappingTableRow(MappingsTable)

            End If

        Next

        'Update the Grid 
        Me.grdBLMappings.DataSource = Me.MappingsDataset.MappingTable

        ' Headers and visibility are set by position, so they only hold while MappingTable keeps
        ' its column order.
        Me.grdBLMappings.Columns(0).ReadOnly = True
        Me.grdBLMappings.Columns(0).HeaderText = "Column Name"
        Me.grdBLMappings.Columns(1).HeaderText = "Property Name"
        Me.grdBLMappings.Columns(2).HeaderText = "Field Name"
        Me.grdBLMappings.Columns(3).HeaderText = "Data Type"
        Me.grdBLMappings.Columns(4).HeaderText = "Read Only"
        Me.grdBLMappings.Columns(5).ReadOnly = True
        Me.grdBLMappings.Columns(5).HeaderText = "Unique"

        ' The read-only, unique and foreign key columns are hidden. IsReadOnly therefore stays
        ' False, and the other two flags always come from the column's key settings.
        Me.grdBLMappings.Columns(4).Visible = False
        Me.grdBLMappings.Columns(5).Visible = False
        Me.grdBLMappings.Columns(6).Visible = False

        'Udpate with Existing Valuse if there are any
        If Not Me.Loaded AndAlso _
           ConnectionBuilderInstance.ExistingDataSource IsNot Nothing AndAlso _
           ConnectionBuilderInstance.ExistingDataSource.BLClass.BLMappingList IsNot Nothing Then

            For Each ExistingMappingsTable In Me.MappingsDataset.MappingTable.Rows

                For Each BLMappingManager In ConnectionBuilderInstance.ExistingDataSource.BLClass.BLMappingList

                    ' The saved mapping is matched on the exact column name, so a difference in
                    ' case keeps the generated defaults. Only the field, property and data type
                    ' are copied; the read-only, unique and foreign key flags stay as set above.
                    ' If the saved list holds the same column twice, the last entry wins.
                    If BLMappingManager.ColumnName = ExistingMappingsTable.ColumnName Then

                        'Set the field 
                        ExistingMappingsTable.PrivateFieldName = BLMappingManager.PrivateField

                        'Set the Property 
                        ExistingMappingsTable.PublicPropertyName = BLMappingManager.PropertyName

                        'Set the Data type 
                        ExistingMappingsTable.DataType = BLMappingManager.DataType

                    End If

                Next

            Next

        End If

    End Sub

    ''' <summary>
    ''' Create the Different Command Objects based on the user selections from the previos form 
    ''' </summary>
    Public Sub BuildBLMappingCollection()

        'Create a new Instance, replacing any existing one 
        If ConnectionBuilderInstance.DataSource.BLClass IsNot Nothing Then
            ConnectionBuilderInstance.DataSource.BLClass = Nothing
        End If
        ' Each call starts a new BLClassManager, so the business class built on any earlier visit
        ' is dropped, not merged.
        ConnectionBuilderInstance.DataSource.BLClass = New BLClassManager

        'Clear the list if necessary 
        If ConnectionBuilderInstance.DataSource.BLClass.BLMappingList IsNot Nothing Then
            ConnectionBuilderInstance.DataSource.BLClass.BLMappingList.Clear()
        Else
            ConnectionBuilderInstance.DataSource.BLClass.BLMappingList = New List(Of BLMappingManager)
        End If

        'Mapping Manager 
        Dim BLMappingManager As BLMappingManager

        ' This reads MappingsDataset, so GenrerateMappings must have run first. Otherwise
        ' MappingsDataset is Nothing and the loop throws.
        For Each Column As BLMappings.MappingTableRow In Me.MappingsDataset.MappingTable.Rows
            'Create new instance of the mapping manager 

            BLMappingManager = New BLMappingManager

            BLMappingManager.ColumnName = Column.ColumnName
            BLMappingManager.DataType = Column.DataType
            BLMappingManager.PrivateField = Column.PrivateFieldName
            BLMappingManager.PropertyName = Column.PublicPropertyName
            BLMappingManager.IsReadOnly = Column.IsReadOnly
            BLMappingManager.IsUnique = Column.IsUnique
            BLMappingManager.IsForeignKey = Column.IsForeignkey

            'Add to the list 
            ConnectionBuilderInstance.DataSource.BLClass.BLMappingList.Add(BLMappingManager)

            'Update the parameter for the select command 
            For Each Parameter As ParameterManager In ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ParameterList
                'IF Match found 
                If Parameter.SourceColumn.ToLower = BLMappingManager.ColumnName.ToLower Then

                    Parameter.PropertyMapping = BLMappingManager.PropertyName
                    Parameter.FieldMapping = BLMappingManager.PrivateField
                    Exit For

                End If
            Next

            'Update the parameter for the Update command 
            If ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand IsNot Nothing Then
                For Each Parameter As ParameterManager In ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.ParameterList
                    'IF Match found 
                    If Parameter.SourceColumn.ToLower = BLMappingManager.ColumnName.ToLower Then

                        Parameter.PropertyMapping = BLMappingManager.PropertyName
                        Parameter.FieldMapping = BLMappingManager.PrivateField
                        Exit For

                    End If
                Next
            End If

            'Update the parameter for the Insert command 
            If ConnectionBuilderInstance.DataSource.DLClass.InsertCommand IsNot Nothing Then
                For Each Parameter As ParameterManager In ConnectionBuilderInstance.DataSource.DLClass.InsertCommand.ParameterList
                    'IF Match found 
                    If Parameter.SourceColumn.ToLower = BLMappingManager.ColumnName.ToLower Then

                        Parameter.PropertyMapping = BLMappingManager.PropertyName
                        Parameter.FieldMapping = BLMappingManager.PrivateField
                        Exit For

                    End If
                Next
            End If

            'Update the parameter for the Delete command 
            If ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand IsNot Nothing Then
                For Each Parameter As ParameterManager In ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand.ParameterList
                    'IF Match found 
                    If Parameter.SourceColumn.ToLower = BLMappingManager.ColumnName.ToLower Then

                        Parameter.PropertyMapping = BLMappingManager.PropertyName
                        Parameter.FieldMapping = BLMappingManager.PrivateField
                        Exit For

                    End If
                Next
            End If

            'Clear Memory 
            BLMappingManager = Nothing
        Next

    End Sub

#End Region

#Region " Private Method(s) "

    ''' <summary>
    ''' Go to the Previos screen, hide this screen if visible 
    ''' </summary>
    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            ' This form is hidden even when there is no parameter builder to go back to.
            Me.Hide()
            If ParameterBuilderInstance IsNot Nothing Then
                ParameterBuilderInstance.Show()
                ParameterBuilderInstance.BringToFront()
            End If
        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Ask User if they want to cancel the operation
    ''' Close the Connection builder form
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        If MessageBox.Show("Are you sure you want to cancel?", "Cancel", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            ' Cancelling closes the connection builder, not just this step.
            ConnectionBuilderInstance.Close()
        End If
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            'Create the mappings 
            Me.BuildBLMappingCollection()

            ' The rules form is created only the first time and reused afterwards. Its dataset is
            ' rebuilt from the new mappings on every visit.
            If BLRulesBuilderInstance Is Nothing Then
                BLRulesBuilderInstance = New BLRulesBuilderForm
            End If
            BLRulesBuilderInstance.BuildValidationDataset()

            Me.Hide()

            BLRulesBuilderInstance.TopMost = True
            BLRulesBuilderInstance.Show()
            BLRulesBuilderInstance.BringToFront()
        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub BLMappingBuilderForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' This flag stops GenrerateMappings from reapplying saved mappings over the
            ' developer's edits once the form has loaded.
            Me.Loaded = True
        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        End Try
    End Sub

#End Region

End Class

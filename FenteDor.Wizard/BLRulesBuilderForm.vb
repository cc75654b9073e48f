' Builds a grid of validation rules, one row per schema column, for a wizard step and writes the
' edited rules back into the business-layer mappings. The public BuildValidationDataset fetches a
' schema through UtilityManager.BuildDBCommand and DataManager.GetDatset. It turns each column
' into a ValidationTable row, with defaults taken from the column's type, nullability and length,
' and then overlays rules saved on an existing data source. Next runs BuildRulesCollection, which
' attaches a BusinessRuleManager to each matching entry of DataSource.BLClass.BLMappingList, and
' then shows the role step. The Loaded flag links these parts: it becomes True on this form's
' Load, and after that saved rules are no longer overlaid.
Imports System.Data
Imports FenteDor.Services
Imports System.Data.OracleClient

Public Class BLRulesBuilderForm
    ''' <summary>
    ''' Holds the grid's data between BuildValidationDataset and BuildRulesCollection; the latter
    ''' reads it, so BuildValidationDataset must have run before Next is pressed.
    ''' </summary>
    Private dsValidation As Validation
    Private Loaded As Boolean = False

    ''' <summary>
    ''' Each call discards the previous dataset, so any grid edits not yet saved by Next are lost
    ''' when the schema is rebuilt.
    ''' </summary>
    Public Sub BuildValidationDataset()
        dsValidation = Nothing
        dsValidation = New Validation

        grdBLRules.DataSource = Nothing

        Dim cmd = UtilityManager.BuildDBCommand
        Dim dsSchema As DataSet = FenteDor.Services.DataManager.GetDatset(cmd, True, 1)

        ' With more than one table in the schema result the second table is used, otherwise the
        ' first; only the second-table branch copies AutoIncrement.
        If dsSchema.Tables.Count > 1 Then
            For Each column As DataColumn In dsSchema.Tables(1).Columns
                Dim vRow As Validation.ValidationTableRow = dsValidation.ValidationTable.NewValidationTableRow

                vRow.ColumnName = column.ColumnName
                vRow.AllowNull = column.AllowDBNull
                ' DataColumn.MaxLength is -1 when no limit applies; the row's MaxLength then stays
                ' null, and BuildRulesCollection leaves the rule's MaxLength unset.
                If Not column.MaxLength = -1 Then vRow.MaxLength = column.MaxLength
                vRow.IsEmail = False
                vRow.AutoIncrement = column.AutoIncrement

                If column.DataType Is GetType(System.DateTime) Then
                    vRow.IsDate = True
                Else
                    vRow.IsDate = False
                End If
                ' Only these eight types count as numeric, so Decimal, Byte and SByte columns get
                ' IsNumeric False.
                If column.DataType Is GetType(System.Int16) OrElse _
                    column.DataType Is GetType(System.Int32) OrElse _
                    column.DataType Is GetType(System.Int64) OrElse _
                    column.DataType Is GetType(System.Single) OrElse _
                    column.DataType Is GetType(System.Double) OrElse _
                    column.DataType Is GetType(System.UInt16) OrElse _
                    column.DataType Is GetType(System.UInt32) OrElse _
                    column.DataType Is GetType(System.UInt64) Then

                    vRow.IsNumeric = True
                Else
                    vRow.IsNumeric = False
                End If

                dsValidation.ValidationTable.AddValidationTableRow(vRow)
            Next
        Else
            For Each column As DataColumn In dsSchema.Tables(0).Columns
                Dim vRow As Validation.ValidationTableRow = dsValidation.ValidationTable.NewValidationTableRow

                vRow.ColumnName = column.ColumnName
                vRow.AllowNull = column.AllowDBNull
                If Not column.MaxLength = -1 Then vRow.MaxLength = column.MaxLength
                vRow.IsEmail = False

                If column.DataType Is GetType(System.DateTime) Then
                    vRow.IsDate = True
                Else
                    vRow.IsDate = False
                End If
                If column.DataType Is GetType(System.Int16) OrElse _
                    column.DataType Is GetType(System.Int32) OrElse _
                    column.DataType Is GetType(System.Int64) OrElse _
                    column.DataType Is GetType(System.Single) OrElse _
                    column.DataType Is GetType(System.Double) OrElse _
                    column.DataType Is GetType(System.UInt16) OrElse _
                    column.DataType Is GetType(System.UInt32) OrElse _
                    column.DataType Is GetType(System.UInt64) Then
                    vRow.IsNumeric = True
                Else
                    vRow.IsNumeric = False
                End If

                dsValidation.ValidationTable.AddValidationTableRow(vRow)
            Next
        End If

        grdBLRules.DataSource = dsValidation.ValidationTable
        ' These indices follow the column order of ValidationTable, so adding or reordering its
        ' columns shifts every label below. Column 0 is read-only because it holds the name used
        ' to match mappings.
        grdBLRules.Columns(0).HeaderText = "Column Name"
        grdBLRules.Columns(0).ReadOnly = True

        grdBLRules.Columns(1).HeaderText = "Allow Null"
        grdBLRules.Columns(2).HeaderText = "Auto Increment"
        grdBLRules.Columns(2).Visible = False
        grdBLRules.Columns(3).HeaderText = "Max Length"
        grdBLRules.Columns(4).HeaderText = "Min Length"
        grdBLRules.Columns(5).HeaderText = "Max Value"
        grdBLRules.Columns(6).HeaderText = "Min Value"
        grdBLRules.Columns(7).HeaderText = "Email"
        grdBLRules.Columns(8).HeaderText = "Date"
        grdBLRules.Columns(9).HeaderText = "Numeric"
        grdBLRules.Columns(10).HeaderText = "Regular Expression"
        grdBLRules.Columns(11).HeaderText = "Custom Expression"

        ' Saved rules overwrite the schema defaults only while Loaded is False, that is, before
        ' this form's Load event has run. Later rebuilds keep the defaults.
        If Loaded = False Then
            If ConnectionBuilderInstance.ExistingDataSource IsNot Nothing Then
                If ConnectionBuilderInstance.ExistingDataSource.BLClass.BLMappingList IsNot Nothing Then
                    For Each row As Validation.ValidationTableRow In dsValidation.ValidationTable.Rows
                        ' Every mapping is checked for every row: 10 columns and 10 mappings give
                        ' 100 comparisons. If two mappings share a column name, the later one's
                        ' rules win.
                        For Each rule As BLMappingManager In ConnectionBuilderInstance.ExistingDataSource.BLClass.BLMappingList
                            If rule.ColumnName = row.ColumnName Then
                                If rule.BusinessRules IsNot Nothing Then
                                    row.IsDate = rule.BusinessRules.IsDate
                                    row.AllowNull = rule.BusinessRules.AllowNull
                                    row.Expresssion = rule.BusinessRules.Expression
                                    row.IsEmail = rule.BusinessRules.IsEmail
                                    row.IsNumeric = rule.BusinessRules.IsNumeric
                                    row.MaxLength = rule.BusinessRules.MaxLength
                                    row.MaxValue = rule.BusinessRules.MaxValue
                                    row.MinLength = rule.BusinessRules.MinLength
                                    row.MinValue = rule.BusinessRules.MinValue
                                    row.RegExp = rule.BusinessRules.RegExp
                                End If
                            End If
                        Next
                    Next
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns the first mapping in DataSource.BLClass.BLMappingList whose ColumnName equals the
    ''' argument, or Nothing. BLMappingList must already be set, because For Each needs a list to
    ''' walk.
    ''' </summary>
    Private Function GetBLMapping(ByVal ColumnName As String) As BLMappingManager
        For Each mgr As BLMappingManager In ConnectionBuilderInstance.DataSource.BLClass.BLMappingList
            If mgr.ColumnName = ColumnName Then
                Return mgr
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Sets BusinessRules on each mapping whose column name matches a grid row, replacing any
    ''' earlier object. Mappings with no matching row keep their old rules, and rows with no mapping
    ''' are skipped.
    ''' </summary>
    Private Sub BuildRulesCollection()
        Dim mapping As BLMappingManager = Nothing
        Dim rules As BusinessRuleManager = Nothing

        For Each row As Validation.ValidationTableRow In dsValidation.ValidationTable.Rows

            rules = New BusinessRuleManager
            rules.ColumnName = row.ColumnName

            ' Null grid cells are skipped, which leaves the BusinessRuleManager's defaults in
            ' place instead of reading a null typed-row value.
            If Not row.IsAllowNullNull Then rules.AllowNull = row.AllowNull
            If Not row.IsIsDateNull Then rules.IsDate = row.IsDate
            If Not row.IsIsEmailNull Then rules.IsEmail = row.IsEmail
            If Not row.IsIsNumericNull Then rules.IsNumeric = row.IsNumeric
            If Not row.IsMaxLengthNull Then rules.MaxLength = row.MaxLength
            If Not row.IsMaxValueNull Then rules.MaxValue = row.MaxValue
            If Not row.IsMinValueNull Then rules.MinValue = row.MinValue
            If Not row.IsMinLengthNull Then rules.MinLength = row.MinLength
            If Not row.IsRegExpNull Then rules.RegExp = row.RegExp
            If Not row.IsExpresssionNull Then rules.Expression = row.Expresssion

            mapping = GetBLMapping(row.ColumnName)
            If mapping Is Nothing Then
                Continue For
            End If

            ' PrivateField and PropertyName come from the mapping, not the grid, so each rule
            ' names the same member as the mapping it is attached to.
            rules.PrivateField = mapping.PrivateField
            rules.PropertyName = mapping.PropertyName

            mapping.BusinessRules = rules
            rules = Nothing
        Next
    End Sub

    ''' <summary>
    ''' Previous saves nothing; rule edits persist only while this form stays hidden, and the next
    ''' BuildValidationDataset call replaces them.
    ''' </summary>
    Private Sub btnPrevious_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        Try
            Cursor = Cursors.WaitCursor
            Hide()
            If BLMappingBuilderInstance IsNot Nothing Then
                BLMappingBuilderInstance.Show()
                BLMappingBuilderInstance.BringToFront()
            End If
        Catch api As Exception
            UtilityManager.DisplayException(api, Me)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        If MessageBox.Show("Are you sure you want to cancel?", "Cancel", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            ConnectionBuilderInstance.Close()
        End If
    End Sub

    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Try
            Cursor = Cursors.WaitCursor

            ' Rules are written into the mappings before moving on; this is the only place this
            ' form saves them.
            BuildRulesCollection()
            ' The role form is created once and reused, so its Load, and with it LoadRoles, runs
            ' only on the first visit.
            If BLRoleInstance Is Nothing Then BLRoleInstance = New BLRoleBuilderForm
            Hide()
            BLRoleInstance.TopMost = True
            BLRoleInstance.Show()
            BLRoleInstance.BringToFront()
        Catch api As Exception
            UtilityManager.DisplayException(api, Me)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub BLRulesBuilderForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Once this is True, BuildValidationDataset stops applying rules saved on the existing
            ' data source.
            Loaded = True
        Catch api As Exception
            UtilityManager.DisplayException(api, Me)
        End Try
    End Sub
End Class

Imports FenteDor.Services.ExportManager
Imports FenteDor.Services

''' <summary>
''' Data-entry form for one order, opened by OrdersSearchForm. It pages through the rows of
''' SearchDataSet.Tables(0) and loads each order by its OrderID.
''' </summary>
Public Class OrdersDataEntryForm
#Region "Private Members"
    ''' <summary>
    ''' The order being shown. EditData, ViewData, SaveRecord and AddRecord replace it, and
    ''' BLOrdersBindingSource is always pointed at the current instance.
    ''' </summary>
    Private BLOrdersObject As BLOrders
    Private Const CLASS_NAME As String = "OrdersDataEntryForm"
#End Region

    ''' <summary>
    ''' Key of the shown order, used by Delete and by exporting only the current order. EditData,
    ''' ViewData and SaveRecord set it; AddRecord leaves it as it was.
    ''' </summary>
    Friend OrderID As Int32
    ''' <summary>
    ''' Set by the opening form. Navigation indexes Tables(0) of it, and every row must have an
    ''' OrderID column that converts to Int32.
    ''' </summary>
    Public SearchDataSet As DataSet
    ''' <summary>
    ''' Zero-based index of the shown row in SearchDataSet.Tables(0).
    ''' </summary>
    Public RecordNumber As Long
    ''' <summary>
    ''' Only "Edit" opens records for editing; any other value opens them read-only.
    ''' </summary>
    Public FormMode As String

#Region "Form Events"
    Private Sub OrdersDataEntryForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim CurrentMethodName As String = "OrdersDataEntryForm_Load"
        Try
            ' The ErrorProvider reads broken-rule messages from the bound object through
            ' IDataErrorInfo, which BusinessBase implements.
            ErrorProvider1.DataSource = BLOrdersBindingSource
            ' The employee list shows Value and stores Key in the order's EmployeeID.
            EmployeeIDComboBox.DataSource = EmployeesList.GetList()
            ' DisplayMember and ValueMember are set before the binding is added, so SelectedValue
            ' is already the integer key when it is bound to EmployeeID.
            EmployeeIDComboBox.DisplayMember = "Value"
            EmployeeIDComboBox.ValueMember = "Key"
            EmployeeIDComboBox.DataBindings.Add("SelectedValue", BLOrdersBindingSource, "EmployeeID")
        Catch ex As Exception
            PublishException(ex, CurrentMethodName)
        End Try
    End Sub

    Private Sub OrdersDataEntryForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim CurrentMethodName As String = "OrdersDataEntryForm_FormClosing"
        Dim result As DialogResult
        Try
            ' Nothing is checked when no order has been loaded yet.
            If Not BLOrdersObject Is Nothing AndAlso BLOrdersObject.IsDirty Then
                result = MessageBox.Show("The record has been modified. Do you want the save the changes?", "Save", MessageBoxButtons.YesNo)
                If result = Windows.Forms.DialogResult.Yes Then
                    SaveRecord()
                End If
            End If
        Catch ex As Exception
            PublishException(ex, CurrentMethodName)
            ' A failed prompt or save keeps the form open, so the unsaved edits are not lost.
            e.Cancel = True
        End Try
    End Sub
#End Region

#Region "Record Navigation and Record Editing"

    ''' <summary>
    ''' Loads the order of row RowNumber of SearchDataSet.Tables(0) in the form's mode; RecordNumber
    ''' moves only once the load has succeeded.
    ''' </summary>
    Private Sub ShowRecord(ByVal RowNumber As Long)
        ' For example, RowNumber 2 reads Rows(2)("OrderID"). An index outside 0 to Count-1 throws
        ' here, before anything is loaded, and RecordNumber keeps its old value.
        Dim PrimaryKeyValue As Int32 = CType(SearchDataSet.Tables(0).Rows(CInt(RowNumber))("OrderID"), Int32)
        If FormMode = "Edit" Then
            EditData(PrimaryKeyValue)
        Else
            ViewData(PrimaryKeyValue)
        End If
        RecordNumber = RowNumber
    End Sub

    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        Dim CurrentMethodName As String = "btnPrevious_Click"
        Try
            ' At the first row, where RecordNumber is 0, the click does nothing.
            If RecordNumber > 0 Then ShowRecord(RecordNumber - 1)
        Catch ex As Exception
            PublishException(ex, CurrentMethodName)
        End Try
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Dim CurrentMethodName As String = "btnNext_Click"
        Try
            ' For example, with 5 rows Next moves while RecordNumber is 0 to 3 and does nothing at
            ' 4.
            If RecordNumber < SearchDataSet.Tables(0).Rows.Count - 1 Then ShowRecord(RecordNumber + 1)
        Catch ex As Exception
            PublishException(ex, CurrentMethodName)
        End Try
    End Sub

    Private Sub btnFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFirst.Click
        Dim CurrentMethodName As String = "btnFirst_Click"
        Try
            ' With an empty search result Rows(0) throws, and the error is reported through
            ' PublishException.
            ShowRecord(0)
        Catch ex As Exception
            PublishException(ex, CurrentMethodName)
        End Try
    End Sub

    Private Sub btnLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLast.Click
        Dim CurrentMethodName As String = "btnLast_Click"
        Try
            ' With 0 rows this asks for row -1, which throws and is reported.
            ShowRecord(SearchDataSet.Tables(0).Rows.Count - 1)
        Catch ex As Exception
            PublishException(ex, CurrentMethodName)
        End Try
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim CurrentMethodName As String = "btnSave_Click"
        Try
            SaveRecord()
        Catch ex As Exception
            PublishException(ex, CurrentMethodName)
        End Try
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim CurrentMethodName As String = "btnDelete_Click"
        Try
            Dim result As DialogResult
            result = MessageBox.Show("Do you want to delete the current record?", "Delete", MessageBoxButtons.YesNo)
            If result = Windows.Forms.DialogResult.Yes Then
                ' Only the stored order is deleted. The loaded object, OrderID and the search rows
                ' stay as they were.
                BLOrders.DeleteRecord(OrderID)
            End If
        Catch ex As Exception
            PublishException(ex, CurrentMethodName)
        End Try
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim CurrentMethodName As String = "btnAdd_Click"
        Try
            AddRecord()
        Catch ex As Exception
            PublishException(ex, CurrentMethodName)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Dim CurrentMethodName As String = "btnCancel_Click"
        Try
            ' Rolls back to the state captured by the last BeginEdit.
            BLOrdersObject.CancelEdit()
        Catch ex As Exception
            PublishException(ex, CurrentMethodName)
        End Try
    End Sub
#End Region

#Region "Export Methods"
    ''' <summary>
    ''' The orders to export: every row of the search result, or only the current order.
    ''' </summary>
    Private Function GetExportDataSet() As DataSet
        ' For example, with optCurrentDataset checked and 3 search rows, ReDim OrderIDs(2) creates
        ' three slots, which are filled with the OrderIDs in row order.
        Dim OrderIDs() As Int32
        If optCurrentDataset.Checked Then
            ReDim OrderIDs(SearchDataSet.Tables(0).Rows.Count - 1)
            For intCtr As Integer = 0 To SearchDataSet.Tables(0).Rows.Count - 1
                OrderIDs(intCtr) = CType(SearchDataSet.Tables(0).Rows(intCtr)("OrderID"), Int32)
            Next
        Else
            ' Otherwise the export covers only the order currently held in OrderID.
            OrderIDs = New Int32() {OrderID}
        End If
        Return DLOrders.GetExportDataset(OrderIDs)
    End Function

    ''' <summary>
    ''' Asks for the file to write; Nothing when the user cancels.
    ''' </summary>
    Private Function GetExportFileName(ByVal Filter As String) As String
        ' With AddExtension on, a name typed without an extension gets the selected filter's
        ' extension.
        SaveDialog.AddExtension = True
        SaveDialog.Filter = Filter
        If SaveDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Return SaveDialog.FileName
        Return Nothing
    End Function

    Private Sub btnExportPivotTable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportPivotTable.Click
        Dim CurrentMethodName As String = "btnExportPivotTable_Click"
        Try
            ' The export data is read before the file dialog opens, so it is fetched even when the
            ' user then cancels.
            Dim ExportDataSet As DataSet = GetExportDataSet()
            Dim FileName As String = GetExportFileName("Excel files (*.xls)|*.xls|All files (*.*)|*.*")
            If FileName IsNot Nothing Then
                Dim PageFieldList As New System.Collections.Specialized.StringCollection
                ' OrderID is the only entry in the page field list passed to the pivot-table
                ' export.
                PageFieldList.Add("OrderID")
                CreateXLPivotTable(ExportDataSet, PageFieldList, FileName, True)
            End If
        Catch ex As Exception
            PublishException(ex, CurrentMethodName)
        End Try
    End Sub

    Private Sub btnExportXLtable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportXLtable.Click
        Dim CurrentMethodName As String = "btnExportXLtable_Click"
        Try
            Dim ExportDataSet As DataSet = GetExportDataSet()
            Dim FileName As String = GetExportFileName("Excel files (*.xls)|*.xls|All files (*.*)|*.*")
            If FileName IsNot Nothing Then CreateXLTable(ExportDataSet, FileName, True)
        Catch ex As Exception
            PublishException(ex, CurrentMethodName)
        End Try
    End Sub

    Private Sub btnExportToWord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportToWord.Click
        Dim CurrentMethodName As String = "btnExportToWord_Click"
        Try
            Dim ExportDataSet As DataSet = GetExportDataSet()
            Dim FileName As String = GetExportFileName("Doc files (*.doc)|*.doc|All files (*.*)|*.*")
            If FileName IsNot Nothing Then CreateWordTable(ExportDataSet, FileName, True)
        Catch ex As Exception
            PublishException(ex, CurrentMethodName)
        End Try
    End Sub

    Private Sub btnExportTab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportTab.Click
        Dim CurrentMethodName As String = "btnExportTab_Click"
        Try
            Dim ExportDataSet As DataSet = GetExportDataSet()
            Dim FileName As String = GetExportFileName("Text files (*.txt)|*.txt|All files (*.*)|*.*")
            ' Tab-delimited text. The CSV button differs only in passing TextFileCommaDelimited.
            If FileName IsNot Nothing Then CreateTextFile(ExportDataSet, TextExportFormat.TextFileTabDelimited, FileName, True)
        Catch ex As Exception
            PublishException(ex, CurrentMethodName)
        End Try
    End Sub

    Private Sub btnExportCSV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportCSV.Click
        Dim CurrentMethodName As String = "btnExportCSV_Click"
        Try
            Dim ExportDataSet As DataSet = GetExportDataSet()
            Dim FileName As String = GetExportFileName("Text files (*.txt)|*.txt|All files (*.*)|*.*")
            ' Comma-delimited text, using the same .txt filter as the tab export.
            If FileName IsNot Nothing Then CreateTextFile(ExportDataSet, TextExportFormat.TextFileCommaDelimited, FileName, True)
        Catch ex As Exception
            PublishException(ex, CurrentMethodName)
        End Try
    End Sub

    Private Sub btnExportXML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportXML.Click
        Dim CurrentMethodName As String = "btnExportXML_Click"
        Try
            Dim ExportDataSet As DataSet = GetExportDataSet()
            Dim FileName As String = GetExportFileName("XML files (*.xml)|*.xml|All files (*.*)|*.*")
            If FileName IsNot Nothing Then CreateXml(ExportDataSet, FileName, True)
        Catch ex As Exception
            PublishException(ex, CurrentMethodName)
        End Try
    End Sub
#End Region

#Region "Add Edit Save and Delete Methods"
    Public Sub EditData(ByVal OrderID As Int32)
        ' The controls switch to edit mode before the load. If GetRecord throws, the previous
        ' object stays bound with the controls now editable.
        EnableControls()
        BLOrdersObject = BLOrders.GetRecord(OrderID)
        ' This opens an edit level, so Cancel rolls back the user's edits to the record as loaded.
        BLOrdersObject.BeginEdit()
        ' Me is needed because the parameter has the same name as the field.
        Me.OrderID = OrderID
        ' The object is bound last, so the controls show it already inside its own edit level.
        BLOrdersBindingSource.DataSource = BLOrdersObject
    End Sub

    Public Sub ViewData(ByVal OrderID As Int32)
        ' The object is loaded without BeginEdit, and its fields are locked by DisableControls.
        DisableControls()
        BLOrdersObject = BLOrders.GetRecord(OrderID)
        Me.OrderID = OrderID
        BLOrdersBindingSource.DataSource = BLOrdersObject
    End Sub

    Private Sub SaveRecord()
        ' List-changed notices are off while the bound object is swapped. The Finally block turns
        ' them back on and ResetBindings(False) refreshes the values; False means the property
        ' list is unchanged.
        BLOrdersBindingSource.RaiseListChangedEvents = False
        ' Commits pending control edits into BLOrdersObject before it is cloned.
        BLOrdersBindingSource.EndEdit()
        Try
            ' Saving a clone keeps the user's edits if Save throws.
            Dim clone As BLOrders = BLOrdersObject.Clone
            ' Save throws a ValidationException while any rule is broken. It returns the object
            ' itself when it is clean, otherwise the result of DataPortal.Update. The form adopts
            ' whichever comes back.
            BLOrdersObject = clone.Save()
            ' A fresh edit level on the saved object, so Cancel now returns to the saved state.
            BLOrdersObject.BeginEdit()
            ' Delete and export-current then address the order as saved.
            OrderID = BLOrdersObject.OrderID
            ' Clearing DataSource first makes the binding source rebind even when Save returned
            ' the very same instance.
            BLOrdersBindingSource.DataSource = Nothing
            BLOrdersBindingSource.DataSource = BLOrdersObject
            MessageBox.Show("Data saved successfully")
        Finally
            BLOrdersBindingSource.RaiseListChangedEvents = True
            BLOrdersBindingSource.ResetBindings(False)
        End Try
    End Sub

    Friend Sub AddRecord()
        Try
            ' The new object replaces the shown one; RecordNumber and OrderID are left as they
            ' were.
            BLOrdersObject = BLOrders.NewRecord()
            ' Cancel rolls back the edits made after adding.
            BLOrdersObject.BeginEdit()
            BLOrdersBindingSource.DataSource = BLOrdersObject
        Finally
            ' Mirrors the ending of SaveRecord, refreshing the controls against the new object.
            BLOrdersBindingSource.RaiseListChangedEvents = True
            BLOrdersBindingSource.ResetBindings(False)
        End Try
    End Sub
#End Region

#Region "Control Display Methods"
    ''' <summary>
    ''' View mode hides the editing buttons and locks the fields; navigation and export stay.
    ''' </summary>
    Private Sub DisableControls()
        SetEditable(False)
    End Sub

    Private Sub EnableControls()
        SetEditable(True)
    End Sub

    Private Sub SetEditable(ByVal Editable As Boolean)
        btnSave.Visible = Editable
        btnDelete.Visible = Editable
        btnAdd.Visible = Editable
        btnCancel.Visible = Editable
        ' Only these fields follow the mode. A field added to the form must be added to this list
        ' to be locked in view mode.
        For Each ctl As Control In New Control() {OrderIDTextBox, CustomerIDTextBox, EmployeeIDComboBox, OrderDateTextBox, RequiredDateTextBox, ShippedDateTextBox, ShipViaTextBox, FreightTextBox, ShipNameTextBox, ShipAddressTextBox, ShipCityTextBox, ShipRegionTextBox, ShipPostalCodeTextBox, ShipCountryTextBox}
            ctl.Enabled = Editable
        Next
    End Sub
#End Region

#Region "Exception Handling"
    ''' <summary>
    ''' Reports the error with the class and method names. Any exception raised while displaying or
    ''' publishing is caught and dropped, so this method never throws back into the event handler
    ''' that called it.
    ''' </summary>
    Private Sub PublishException(ByVal ex As Exception, ByVal MethodName As String)
        Try
            Dim ExceptionData As New System.Collections.Specialized.NameValueCollection
            ExceptionData.Add("ClassName", CLASS_NAME)
            ExceptionData.Add("MethodName", MethodName)
            ExceptionPublisher.Display(Me, "Exception Display", ex, ExceptionData)
            ExceptionPublisher.Publish(ex, ExceptionData)
        Catch
        End Try
    End Sub
#End Region
End Class

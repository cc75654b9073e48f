' Lists order records in a grid, opens one shared order data-entry window, deletes rows and
' exports the current result set to several file formats. Search fills the private SearchDataset
' field from DLOrders. The grid binds to that field, view and edit hand it to the entry form, and
' every export reads from it. The BLOrders permission flags enable the buttons once on Load. Each
' handler catches its own exceptions and routes them to PublishException, tagged with the
' handler's name, so failures are shown and logged instead of leaving the event.
Imports FenteDor.Services
Imports FenteDor.BusinessLayer

Public Class OrdersSearchForm
    ''' <summary>
    ''' Sent as the ClassName entry with every reported exception, next to each handler's
    ''' METHOD_NAME.
    ''' </summary>
    Private Const CLASS_NAME As String = "OrdersSearchForm"
#Region " Event Handlers "
    Private Sub OrdersSearchForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Const METHOD_NAME As String = "OrdersSearchForm_Load"
        Try
            ' The permissions are applied first, so the buttons follow them also when Search throws;
            ' the grid is filled only for a user who may read.
            ApplyAuthorizationRules()
            If BLOrders.CanGetObject Then Search()
        Catch ex As Exception
            PublishException(ex, METHOD_NAME)
        End Try
    End Sub
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Const METHOD_NAME As String = "btnSearch_Click"
        Try
            ' Reloads the whole result set; SearchDataset changes only if
            ' DLOrders.GetSearchDataSet returns without throwing.
            Search()
        Catch ex As Exception
            PublishException(ex, METHOD_NAME)
        End Try
    End Sub

    Private Sub btnView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnView.Click
        Const METHOD_NAME As String = "btnView_Click"
        Dim ID As Int32
        Try
            ' Acts only when a row is selected, and only SelectedRows(0) is used.
            If Me.SearchResultDataGridView.SelectedRows.Count > 0 Then
                ' CType converts the OrderID cell to Int32, so numeric values of other types and
                ' numeric strings are accepted, while DBNull or non-numeric text throws into
                ' PublishException.
                ID = CType(Me.SearchResultDataGridView.SelectedRows(0).Cells("OrderID").Value, Int32)
                If Not Me.MdiParent Is Nothing Then
                    ' OrdersDataEntryForm is the VB default form instance, so one window is reused
                    ' for every view, edit and new request. It is placed under this form's MDI
                    ' parent only when one exists.
                    OrdersDataEntryForm.MdiParent = Me.MdiParent
                End If
                ' The dataset, the grid row index and the key are set before ViewData runs.
                OrdersDataEntryForm.SearchDataSet = SearchDataset
                OrdersDataEntryForm.RecordNumber = Me.SearchResultDataGridView.SelectedRows(0).Index
                OrdersDataEntryForm.OrderID = ID
                OrdersDataEntryForm.FormMode = "View"
                OrdersDataEntryForm.ViewData(ID)
                OrdersDataEntryForm.Show()
                ' BringToFront raises the window even if it was already open behind others.
                OrdersDataEntryForm.BringToFront()
            End If
        Catch ex As Exception
            PublishException(ex, METHOD_NAME)
        End Try
    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        Const METHOD_NAME As String = "btnEdit_Click("
        Dim ID As Int32
        Try
            ' Uses the same selection check and key conversion as btnView_Click.
            If Me.SearchResultDataGridView.SelectedRows.Count > 0 Then
                ID = CType(Me.SearchResultDataGridView.SelectedRows(0).Cells("OrderID").Value, Int32)
                If Not Me.MdiParent Is Nothing Then
                    OrdersDataEntryForm.MdiParent = Me.MdiParent
                End If
                OrdersDataEntryForm.SearchDataSet = SearchDataset
                OrdersDataEntryForm.RecordNumber = Me.SearchResultDataGridView.SelectedRows(0).Index
                OrdersDataEntryForm.OrderID = ID
                ' This button is enabled only for users with CanEditObject, so this path always
                ' opens the order in Edit mode.
                OrdersDataEntryForm.FormMode = "Edit"
                OrdersDataEntryForm.EditData(ID)
                OrdersDataEntryForm.Show()
                OrdersDataEntryForm.BringToFront()
            End If
        Catch ex As Exception
            PublishException(ex, METHOD_NAME)
        End Try
    End Sub

    Private Sub SearchResultDataGridView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SearchResultDataGridView.DoubleClick
        Const METHOD_NAME As String = "SearchResultDataGridView_DoubleClick"
        Dim ID As Int32
        Try
            If Me.SearchResultDataGridView.SelectedRows.Count > 0 Then
                ID = CType(Me.SearchResultDataGridView.SelectedRows(0).Cells("OrderID").Value, Int32)
                If Not Me.MdiParent Is Nothing Then
                    OrdersDataEntryForm.MdiParent = Me.MdiParent
                End If
                OrdersDataEntryForm.SearchDataSet = SearchDataset
                OrdersDataEntryForm.RecordNumber = Me.SearchResultDataGridView.SelectedRows(0).Index
                OrdersDataEntryForm.OrderID = ID
                ' The grid double-click has no permission gate of its own, so Edit is assumed and
                ' then lowered to View with ViewData when CanEditObject is false.
                OrdersDataEntryForm.FormMode = "Edit"
                If BLOrders.CanEditObject Then
                    OrdersDataEntryForm.EditData(ID)
                Else
                    OrdersDataEntryForm.FormMode = "View"
                    OrdersDataEntryForm.ViewData(ID)
                End If
                OrdersDataEntryForm.Show()
                OrdersDataEntryForm.BringToFront()
            End If
        Catch ex As Exception
            PublishException(ex, METHOD_NAME)
        End Try
    End Sub

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        Const METHOD_NAME As String = "btnNew_Click"
        Try
            ' AddRecord gets no key or dataset, and the MDI parent is not assigned on this path.
            OrdersDataEntryForm.AddRecord()
            OrdersDataEntryForm.Show()
            OrdersDataEntryForm.BringToFront()
        Catch ex As Exception
            PublishException(ex, METHOD_NAME)
        End Try
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Const METHOD_NAME As String = "btnDelete_Click"
        Dim ID As Int32
        Dim result As DialogResult
        Try
            If Me.SearchResultDataGridView.SelectedRows.Count > 0 Then
                ' The user confirms before the key is read; No leaves the data and the grid
                ' unchanged.
                result = MessageBox.Show("Do you want to delete the selected record?", "Delete", MessageBoxButtons.YesNo)
                If result = DialogResult.Yes Then
                    ID = CType(Me.SearchResultDataGridView.SelectedRows(0).Cells("OrderID").Value, Int32)
                    ' The reload runs only if DeleteRecord returns without throwing, and it
                    ' replaces SearchDataset so later exports no longer contain the deleted order.
                    BLOrders.DeleteRecord(ID)
                    Search()
                End If
            End If
        Catch ex As Exception
            PublishException(ex, METHOD_NAME)
        End Try
    End Sub

    'Excel worksheet
    Private Sub btnExportXLtable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportXLtable.Click
        Const METHOD_NAME As String = "btnExportXLtable_Click"
        Dim SelectedOption As DialogResult
        Dim filename As String
        Try
            ' The dialog instance is shared by every export handler, so each one resets Filter.
            ' AddExtension adds the selected filter's extension to a bare file name, so "orders"
            ' becomes "orders.xls".
            SaveDialog.AddExtension = True
            SaveDialog.Filter = "Excel files (*.xls)|*.xls|All files (*.*)|*.*"
            ' Any result other than OK skips the export.
            SelectedOption = SaveDialog.ShowDialog(Me)
            If SelectedOption = DialogResult.OK Then
                filename = SaveDialog.FileName
                ' Uses the dataset from the last Search, which is Nothing if Search has not run on
                ' this form.
                ExportManager.CreateXLTable(SearchDataset, filename, True)
            End If
        Catch ex As Exception
            PublishException(ex, METHOD_NAME)
        End Try
    End Sub

    'Excel pivot table
    Private Sub btnExportPivotTable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportPivotTable.Click
        Const METHOD_NAME As String = "btnExportPivotTable_Click"
        Dim SelectedOption As DialogResult
        Dim filename As String
        Dim DimensionColumns As New System.Collections.Specialized.StringCollection()
        Try
            SaveDialog.AddExtension = True
            SaveDialog.Filter = "Excel files (*.xls)|*.xls|All files (*.*)|*.*"
            SelectedOption = SaveDialog.ShowDialog(Me)
            If SelectedOption = DialogResult.OK Then
                filename = SaveDialog.FileName
                ' OrderID is the single dimension column given to the pivot export.
                DimensionColumns.Add("OrderID")
                ExportManager.CreateXLPivotTable(SearchDataset, DimensionColumns, filename, True)
            End If
        Catch ex As Exception
            PublishException(ex, METHOD_NAME)
        End Try
    End Sub

    'comma delimited file
    Private Sub btnExportCSV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportCSV.Click
        Const METHOD_NAME As String = "btnExportCSV_Click"
        Dim SelectedOption As DialogResult
        Dim filename As String
        Try
            SaveDialog.AddExtension = True
            SaveDialog.Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*"
            SelectedOption = SaveDialog.ShowDialog(Me)
            If SelectedOption = DialogResult.OK Then
                filename = SaveDialog.FileName
                ' The CSV and tab handlers differ only in the TextExportFormat passed.
                ExportManager.CreateTextFile(SearchDataset, ExportManager.TextExportFormat.CSV, filename, True)
            End If
        Catch ex As Exception
            PublishException(ex, METHOD_NAME)
        End Try
    End Sub

    'tab delimited
    Private Sub btnExportTab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportTab.Click
        Const METHOD_NAME As String = "btnExportTab_Click"
        Dim SelectedOption As DialogResult
        Dim filename As String
        Try
            SaveDialog.AddExtension = True
            SaveDialog.Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*"
            SelectedOption = SaveDialog.ShowDialog(Me)
            If SelectedOption = DialogResult.OK Then
                filename = SaveDialog.FileName
                ExportManager.CreateTextFile(SearchDataset, ExportManager.TextExportFormat.Tab, filename, True)
            End If
        Catch ex As Exception
            PublishException(ex, METHOD_NAME)
        End Try
    End Sub

    'Word table
    Private Sub btnExportToWord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportToWord.Click
        Const METHOD_NAME As String = "btnExportToWord_Click"
        Dim SelectedOption As DialogResult
        Dim filename As String
        Try
            SaveDialog.AddExtension = True
            SaveDialog.Filter = "Doc files (*.doc)|*.doc|All files (*.*)|*.*"
            SelectedOption = SaveDialog.ShowDialog(Me)
            If SelectedOption = DialogResult.OK Then
                filename = SaveDialog.FileName
                ' Same dialog flow with the .doc filter.
                ExportManager.CreateWordTable(SearchDataset, filename, True)
            End If
        Catch ex As Exception
            PublishException(ex, METHOD_NAME)
        End Try
    End Sub

    'xml
    Private Sub btnXML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnXML.Click
        Const METHOD_NAME As String = "btnXML_Click"
        Dim SelectedOption As DialogResult
        Dim filename As String
        Try
            SaveDialog.AddExtension = True
            SaveDialog.Filter = "XML files (*.xml)|*.xml|All files (*.*)|*.*"
            SelectedOption = SaveDialog.ShowDialog(Me)
            If SelectedOption = DialogResult.OK Then
                filename = SaveDialog.FileName
                ' Same dialog flow with the .xml filter.
                ExportManager.CreateXml(SearchDataset, filename, True)
            End If
        Catch ex As Exception
            PublishException(ex, METHOD_NAME)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Written only by Search, and read by the view, edit, double-click and export handlers.
    ''' </summary>
    Private SearchDataset As DataSet

    Private Sub Search()
        SearchDataset = DLOrders.GetSearchDataSet()
        ' Only the first table is bound to the grid.
        SearchResultDataGridView.DataSource = SearchDataset.Tables(0)
        ' The label shows the row count followed by the text, so 830 rows gives "830 records
        ' retrieved".
        Me.lblRecordCount.Text = SearchDataset.Tables(0).Rows.Count & " records retrieved"
    End Sub

    Private Sub ApplyAuthorizationRules()
        ' Search and View both follow the read flag. The export buttons and the double-click are
        ' left alone, and these flags are read only on Load.
        Me.btnSearch.Enabled = BLOrders.CanGetObject
        Me.btnView.Enabled = BLOrders.CanGetObject
        Me.btnEdit.Enabled = BLOrders.CanEditObject
        Me.btnDelete.Enabled = BLOrders.CanDeleteObject
        Me.btnNew.Enabled = BLOrders.CanAddObject
    End Sub

    Private Sub PublishException(ByVal ex As Exception, ByVal MethodName As String)
        ' The empty Catch swallows any failure while reporting, so a handler's Catch never throws;
        ' if Display fails, Publish does not run.
        Try
            Dim addInfo As New System.Collections.Specialized.NameValueCollection()
            addInfo.Add("ClassName", CLASS_NAME)
            addInfo.Add("MethodName", MethodName)
            ' The error is shown to the user with this form as owner before it is published with
            ' the same name/value info.
            ExceptionPublisher.Display(Me, "Exception Display", ex, addInfo)
            ExceptionPublisher.Publish(ex, addInfo)
        Catch
        End Try
    End Sub
End Class

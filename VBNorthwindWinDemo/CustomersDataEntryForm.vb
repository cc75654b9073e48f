' Runs a Windows Forms screen that shows one customer with its orders, steps through the rows of a
' search result, and edits, saves, deletes or exports customers. SearchDataSet and FormMode are
' public and never filled here, and RecordNumber is only moved by the navigation buttons, so they
' have to be set from outside before the form is used. Each navigation button reads a CustomerID
' from the first table of SearchDataSet and passes it to EditData or ViewData. Those methods,
' AddRecord and SaveRecord replace BLCustomersObject and rebind both binding sources to it. The
' load, closing and button handlers pass exceptions to PublishException, which shows and logs them
' with the method's name.
Imports VBNorthwindWinDemo.BLCustomers
Imports FenteDor.Services.ExportManager
Imports FenteDor.Services

Public Class CustomersDataEntryForm
#Region "Private Members"
    ''' <summary>
    ''' The customer record currently bound to the form. It is Nothing until EditData, ViewData or
    ''' AddRecord runs, and SaveRecord replaces it with the instance the save returns.
    ''' </summary>
    Private BLCustomersObject As BLCustomers
    Private Const CLASS_NAME As String = "CustomersDataEntryForm"
#End Region

    ''' <summary>
    ''' Key of the record last loaded by EditData or ViewData. Delete and the single-record exports
    ''' use it.
    ''' </summary>
    Friend CustomerID As String
    ''' <summary>
    ''' Search result to navigate. Its first table must hold a CustomerID column, and row order sets
    ''' the navigation order.
    ''' </summary>
    Public SearchDataSet As DataSet
    ''' <summary>
    ''' Zero-based row index in the first table of SearchDataSet for the record shown. It is Long
    ''' but is cast to Integer for row indexing.
    ''' </summary>
    Public RecordNumber As Long
    ''' <summary>
    ''' Only the exact value "Edit" makes navigation open records for editing. Any other value,
    ''' Nothing included, opens them read-only.
    ''' </summary>
    Public FormMode As String

#Region "Form Events"
    Private Sub CustomersDataEntryForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim CurrentMethodName As String = "CustomersDataEntryForm_Load"
        Try
            ' Binding the error provider to the customer binding source lets it show errors
            ' reported by the bound record next to its controls.
            ErrorProvider1.DataSource = BLCustomersBindingSource
            ' The employee list is loaded once here and shared by every row's combo cell.
            OrdersEmployeeIDBindingSource.DataSource = EmployeesList.GetList()
            OrdersEmployeeIDDataGridViewComboBoxColumn.DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox
            OrdersEmployeeIDDataGridViewComboBoxColumn.FlatStyle = FlatStyle.Popup
            OrdersEmployeeIDDataGridViewComboBoxColumn.DataSource = OrdersEmployeeIDBindingSource
            ' Each list item has a Key and a Value: the grid stores the Key in the order row and
            ' shows the Value to the user.
            OrdersEmployeeIDDataGridViewComboBoxColumn.DisplayMember = "Value"
            OrdersEmployeeIDDataGridViewComboBoxColumn.ValueMember = "Key"

        Catch ex As Exception
            PublishException(ex, CurrentMethodName)
        End Try
    End Sub

    Private Sub CustomersDataEntryForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim CurrentMethodName As String = "CustomersDataEntryForm__FormClosing"
        Dim result As DialogResult
        Try
            ' The prompt appears only when a record is loaded and reports changes. Answering No
            ' closes the form and drops the edits.
            If Not BLCustomersObject Is Nothing AndAlso BLCustomersObject.IsDirty Then
                result = MessageBox.Show("The record has been modified. Do you want the save the changes?", "Save", MessageBoxButtons.YesNo)
                If result = Windows.Forms.DialogResult.Yes Then
                    ' If the save throws, the error is shown and the form stays open with the edits.
                    SaveRecord()
                End If
            End If
        Catch ex As Exception
            PublishException(ex, CurrentMethodName)
            ' Cancelling the close leaves the user on the form with the unsaved record after a
            ' failed save.
            e.Cancel = True
        End Try

    End Sub

#End Region

#Region "Record Navigation and Record Editing"

    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        Dim CurrentMethodName As String = "btnPrevious_Click"
        Dim PrimaryKeyValue As String
        Try
            ' At row 0 the click does nothing, so the index never goes below zero.
            If RecordNumber > 0 Then
                PrimaryKeyValue = CType(SearchDataSet.Tables(0).Rows(CInt(RecordNumber - 1))("CustomerID"), String)
                If FormMode = "Edit" Then
                    EditData(PrimaryKeyValue)
                Else
                    ViewData(PrimaryKeyValue)
                End If
                ' The index moves only after the load succeeds. If the load throws, RecordNumber
                ' still points at the record on screen.
                RecordNumber = RecordNumber - 1
            End If
        Catch ex As Exception
            PublishException(ex, CurrentMethodName)
        End Try
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Dim CurrentMethodName As String = "btnNext_Click"
        Dim PrimaryKeyValue As String
        Try
            ' The upper bound is the last row index. With 5 rows, Next works only while
            ' RecordNumber is below 4, so rows 0 through 4 can be reached.
            If RecordNumber < SearchDataSet.Tables(0).Rows.Count - 1 Then
                PrimaryKeyValue = CType(SearchDataSet.Tables(0).Rows(CInt(RecordNumber + 1))("CustomerID"), String)
                If FormMode = "Edit" Then
                    EditData(PrimaryKeyValue)
                Else
                    ViewData(PrimaryKeyValue)
                End If
                RecordNumber = RecordNumber + 1
            End If
        Catch ex As Exception
            PublishException(ex, CurrentMethodName)
        End Try
    End Sub

    Private Sub btnFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFirst.Click
        Dim CurrentMethodName As String = "btnFirst_Click"
        Dim PrimaryKeyValue As String
        Try
            ' With an empty result table, Rows(0) throws, and the error is published without
            ' changing RecordNumber.
            PrimaryKeyValue = CType(SearchDataSet.Tables(0).Rows(0)("CustomerID"), String)
            If FormMode = "Edit" Then
                EditData(PrimaryKeyValue)
            Else
                ViewData(PrimaryKeyValue)
            End If
            RecordNumber = 0
        Catch ex As Exception
            PublishException(ex, CurrentMethodName)
        End Try
    End Sub

    Private Sub btnLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLast.Click
        Dim CurrentMethodName As String = "btnLast_Click"
        Dim PrimaryKeyValue As String
        Try
            ' Count - 1 is the last row. For 5 rows this loads row 4 and sets RecordNumber to 4.
            PrimaryKeyValue = CType(SearchDataSet.Tables(0).Rows(SearchDataSet.Tables(0).Rows.Count - 1)("CustomerID"), String)
            If FormMode = "Edit" Then
                EditData(PrimaryKeyValue)
            Else
                ViewData(PrimaryKeyValue)
            End If
            RecordNumber = SearchDataSet.Tables(0).Rows.Count - 1
        Catch ex As Exception
            PublishException(ex, CurrentMethodName)
        End Try
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim CurrentMethodName As String = "btnSave_Click"
        Try
            ' SaveRecord lets its exceptions through, so a failed save is reported here and the
            ' form keeps the edited object.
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
                ' Deletes by the key of the last record loaded through EditData or ViewData, and
                ' only after the user answers Yes.
                BLCustomers.DeleteRecord(CustomerID)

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
            ' Rolls the record back to the state saved by its last BeginEdit call. If no record is
            ' loaded, BLCustomersObject is Nothing, and the resulting error is published.
            BLCustomersObject.CancelEdit()

        Catch ex As Exception
            PublishException(ex, CurrentMethodName)
        End Try

    End Sub

    Private Sub OrdersGridView_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles OrdersGridView.DataError
        ' Stops the grid from raising its own exception for a bad cell value. One example is an
        ' EmployeeID that is not among the combo column's Keys.
        e.ThrowException = False
    End Sub
#End Region

#Region "Export Methods"
    Private Sub btnExportPivotTable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportPivotTable.Click
        Dim CurrentMethodName As String = "btnExportPivotTable_Click"
        Dim CustomerIDs() As String
        Dim ExportDataSet As DataSet
        Dim InitialDialogResult As DialogResult
        Try
            ' When the option is checked, the export covers every customer in the search result.
            ' Otherwise it covers only the record on screen. All export handlers below share this
            ' choice.
            If optCurrentDataset.Checked Then
                ' ReDim takes the upper bound, so 3 rows give 3 slots, indexed 0 to 2. A row that
                ' is skipped leaves its slot as Nothing.
                ReDim CustomerIDs(SearchDataSet.Tables(0).Rows.Count - 1)
                For intCtr As Integer = 0 To SearchDataSet.Tables(0).Rows.Count - 1
                    If SearchDataSet.Tables(0).Rows(intCtr)("CustomerID") IsNot Nothing Then
                        CustomerIDs(intCtr) = CType(SearchDataSet.Tables(0).Rows(intCtr)("CustomerID"), String)
                    End If
                Next
                ' The export data is fetched before the save dialog opens, so the query also runs
                ' when the user then cancels.
                ExportDataSet = DLCustomers.GetExportDataset(CustomerIDs)
            Else
                CustomerIDs = New String() {CustomerID}
                ExportDataSet = DLCustomers.GetExportDataset(CustomerIDs)
            End If

            ' AddExtension appends the extension of the chosen filter when the user types a file
            ' name without one.
            SaveDialog.AddExtension = True
            SaveDialog.Filter = "Excel files (*.xls)|*.xls|All files (*.*)|*.*"
            InitialDialogResult = SaveDialog.ShowDialog(Me)
            If InitialDialogResult = Windows.Forms.DialogResult.OK Then
                Dim FileName As String = SaveDialog.FileName
                Dim PageFieldList As New System.Collections.Specialized.StringCollection
                ' The key column is the pivot's only page field; the other columns become its row fields.
                PageFieldList.Add("CustomerID")
                FenteDor.Services.ExportManager.CreateXLPivotTable(ExportDataSet, PageFieldList, FileName, True)
            End If
        Catch ex As Exception
            PublishException(ex, CurrentMethodName)
        End Try
    End Sub

    Private Sub btnExportXLtable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportXLtable.Click
        Dim CurrentMethodName As String = "btnExportXLtable_Click"
        Dim CustomerIDs() As String
        Dim ExportDataSet As DataSet
        Dim InitialDialogResult As DialogResult
        Try
            If optCurrentDataset.Checked Then
                ReDim CustomerIDs(SearchDataSet.Tables(0).Rows.Count - 1)
                For intCtr As Integer = 0 To SearchDataSet.Tables(0).Rows.Count - 1
                    If SearchDataSet.Tables(0).Rows(intCtr)("CustomerID") IsNot Nothing Then
                        CustomerIDs(intCtr) = CType(SearchDataSet.Tables(0).Rows(intCtr)("CustomerID"), String)
                    End If
                Next
                ExportDataSet = DLCustomers.GetExportDataset(CustomerIDs)
            Else
                CustomerIDs = New String() {CustomerID}
                ExportDataSet = DLCustomers.GetExportDataset(CustomerIDs)
            End If


            SaveDialog.AddExtension = True
            SaveDialog.Filter = "Excel files (*.xls)|*.xls|All files (*.*)|*.*"
            InitialDialogResult = SaveDialog.ShowDialog(Me)
            If InitialDialogResult = Windows.Forms.DialogResult.OK Then
                Dim FileName As String = SaveDialog.FileName
                ' Unlike the pivot export, this writes the export data to the sheet as a plain
                ' table, with no page fields.
                FenteDor.Services.ExportManager.CreateXLTable(ExportDataSet, FileName, True)
            End If
        Catch ex As Exception
            PublishException(ex, CurrentMethodName)
        End Try
    End Sub

    Private Sub btnExportToWord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportToWord.Click
        Dim CurrentMethodName As String = "btnExportToWord_Click"
        Dim CustomerIDs() As String
        Dim ExportDataSet As DataSet
        Dim InitialDialogResult As DialogResult
        Try
            If optCurrentDataset.Checked Then
                ReDim CustomerIDs(SearchDataSet.Tables(0).Rows.Count - 1)
                For intCtr As Integer = 0 To SearchDataSet.Tables(0).Rows.Count - 1
                    If SearchDataSet.Tables(0).Rows(intCtr)("CustomerID") IsNot Nothing Then
                        CustomerIDs(intCtr) = CType(SearchDataSet.Tables(0).Rows(intCtr)("CustomerID"), String)
                    End If
                Next
                ExportDataSet = DLCustomers.GetExportDataset(CustomerIDs)
            Else
                CustomerIDs = New String() {CustomerID}
                ExportDataSet = DLCustomers.GetExportDataset(CustomerIDs)
            End If


            SaveDialog.AddExtension = True
            ' Same data selection as the Excel exports, but the filter offers .doc files and the
            ' table is written to a Word document.
            SaveDialog.Filter = "Doc files (*.doc)|*.doc|All files (*.*)|*.*"
            InitialDialogResult = SaveDialog.ShowDialog(Me)
            If InitialDialogResult = Windows.Forms.DialogResult.OK Then
                Dim FileName As String = SaveDialog.FileName
                FenteDor.Services.ExportManager.CreateWordTable(ExportDataSet, FileName, True)
            End If
        Catch ex As Exception
            PublishException(ex, CurrentMethodName)
        End Try
    End Sub

    Private Sub btnExportTab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportTab.Click
        Dim CurrentMethodName As String = "btnExportTab_Click"
        Dim CustomerIDs() As String
        Dim ExportDataSet As DataSet
        Dim InitialDialogResult As DialogResult
        Try
            If optCurrentDataset.Checked Then
                ReDim CustomerIDs(SearchDataSet.Tables(0).Rows.Count - 1)
                For intCtr As Integer = 0 To SearchDataSet.Tables(0).Rows.Count - 1
                    If SearchDataSet.Tables(0).Rows(intCtr)("CustomerID") IsNot Nothing Then
                        CustomerIDs(intCtr) = CType(SearchDataSet.Tables(0).Rows(intCtr)("CustomerID"), String)
                    End If
                Next
                ExportDataSet = DLCustomers.GetExportDataset(CustomerIDs)
            Else
                CustomerIDs = New String() {CustomerID}
                ExportDataSet = DLCustomers.GetExportDataset(CustomerIDs)
            End If

            SaveDialog.AddExtension = True
            SaveDialog.Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*"
            InitialDialogResult = SaveDialog.ShowDialog(Me)
            If InitialDialogResult = Windows.Forms.DialogResult.OK Then
                Dim FileName As String = SaveDialog.FileName
                ' The tab-delimited and comma-delimited exports differ only in the
                ' TextExportFormat value passed here.
                CreateTextFile(ExportDataSet, TextExportFormat.TextFileTabDelimited, FileName, True)
            End If
        Catch ex As Exception
            PublishException(ex, CurrentMethodName)
        End Try
    End Sub

    Private Sub btnExportCSV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportCSV.Click
        Dim CurrentMethodName As String = "btnExportCSV_Click"
        Dim CustomerIDs() As String
        Dim ExportDataSet As DataSet
        Dim InitialDialogResult As DialogResult
        Try
            If optCurrentDataset.Checked Then
                ReDim CustomerIDs(SearchDataSet.Tables(0).Rows.Count - 1)
                For intCtr As Integer = 0 To SearchDataSet.Tables(0).Rows.Count - 1
                    If SearchDataSet.Tables(0).Rows(intCtr)("CustomerID") IsNot Nothing Then
                        CustomerIDs(intCtr) = CType(SearchDataSet.Tables(0).Rows(intCtr)("CustomerID"), String)
                    End If
                Next
                ExportDataSet = DLCustomers.GetExportDataset(CustomerIDs)
            Else
                CustomerIDs = New String() {CustomerID}
                ExportDataSet = DLCustomers.GetExportDataset(CustomerIDs)
            End If

            SaveDialog.AddExtension = True
            SaveDialog.Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*"
            InitialDialogResult = SaveDialog.ShowDialog(Me)
            If InitialDialogResult = Windows.Forms.DialogResult.OK Then
                Dim FileName As String = SaveDialog.FileName
                CreateTextFile(ExportDataSet, TextExportFormat.TextFileCommaDelimited, FileName, True)
            End If
        Catch ex As Exception
            PublishException(ex, CurrentMethodName)
        End Try
    End Sub

    Private Sub btnExportXML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportXML.Click
        Dim CurrentMethodName As String = "btnExportXML_Click"
        Dim CustomerIDs() As String
        Dim ExportDataSet As DataSet
        Dim InitialDialogResult As DialogResult
        Try
            If optCurrentDataset.Checked Then
                ReDim CustomerIDs(SearchDataSet.Tables(0).Rows.Count - 1)
                For intCtr As Integer = 0 To SearchDataSet.Tables(0).Rows.Count - 1
                    If SearchDataSet.Tables(0).Rows(intCtr)("CustomerID") IsNot Nothing Then
                        CustomerIDs(intCtr) = CType(SearchDataSet.Tables(0).Rows(intCtr)("CustomerID"), String)
                    End If
                Next
                ExportDataSet = DLCustomers.GetExportDataset(CustomerIDs)
            Else
                CustomerIDs = New String() {CustomerID}
                ExportDataSet = DLCustomers.GetExportDataset(CustomerIDs)
            End If


            SaveDialog.AddExtension = True
            SaveDialog.Filter = "XML files (*.xml)|*.xml|All files (*.*)|*.*"
            InitialDialogResult = SaveDialog.ShowDialog(Me)
            If InitialDialogResult = Windows.Forms.DialogResult.OK Then
                Dim FileName As String = SaveDialog.FileName
                ' CreateXml receives the whole export DataSet, so every table it holds is written
                ' to the one file.
                CreateXml(ExportDataSet, FileName, True)

            End If
        Catch ex As Exception
            PublishException(ex, CurrentMethodName)
        End Try
    End Sub
#End Region

#Region "Add Edit Save and Delete Methods"
    ''' <summary>
    ''' Loads a record for editing. Controls are enabled before the record is fetched, so they stay
    ''' enabled even if GetRecord throws.
    ''' </summary>
    Public Sub EditData(ByVal CustomerID As String)
        EnableControls()
        BLCustomersObject = BLCustomers.GetRecord(CustomerID)
        ' This opens an edit level, so Cancel rolls back the user's edits to the record as loaded.
        BLCustomersObject.BeginEdit()
        ' Delete and "Export Current Record" act on the record shown, also after navigation.
        Me.CustomerID = CustomerID
        ' Rebinding both sources makes the detail controls and the orders grid show the new object
        ' and its own orders collection.
        BLCustomersBindingSource.DataSource = BLCustomersObject
        BLCustomersOrdersBindingSource.DataSource = BLCustomersObject.OrdersCollection

    End Sub

    ''' <summary>
    ''' Same load as EditData, but the controls are locked and no edit level is opened, so the
    ''' record is only shown.
    ''' </summary>
    Public Sub ViewData(ByVal CustomerID As String)
        DisableControls()
        BLCustomersObject = BLCustomers.GetRecord(CustomerID)
        Me.CustomerID = CustomerID
        BLCustomersBindingSource.DataSource = BLCustomersObject
        BLCustomersOrdersBindingSource.DataSource = BLCustomersObject.OrdersCollection
    End Sub

    Private Sub SaveRecord()
        ' List change events are suppressed during the save so the controls are not refreshed
        ' while the bound object is swapped. The Finally block turns them back on.
        BLCustomersBindingSource.RaiseListChangedEvents = False
        ' Pushes any pending value in the bound controls into BLCustomersObject before it is
        ' cloned.
        BLCustomersBindingSource.EndEdit()
        Try
            ' The save runs on a clone. If Save throws, the assignment is skipped and
            ' BLCustomersObject keeps the user's unsaved edits.
            Dim clone As BLCustomers = BLCustomersObject.Clone
            BLCustomersObject = clone.Save()
            ' Opens a new edit level on the saved instance, so a later Cancel rolls back only to
            ' the saved values.
            BLCustomersObject.BeginEdit()
            ' Clearing the source first forces the binding source to rebind to the new instance
            ' rather than treat it as the same object. The orders grid follows its orders.
            BLCustomersBindingSource.DataSource = Nothing
            BLCustomersBindingSource.DataSource = BLCustomersObject
            BLCustomersOrdersBindingSource.DataSource = BLCustomersObject.OrdersCollection
            MessageBox.Show("Data saved successfully")
        Finally
            BLCustomersBindingSource.RaiseListChangedEvents = True
            ' With False, the controls reread their values but the binding source keeps its
            ' property layout. This runs whether the save succeeded or failed.
            BLCustomersBindingSource.ResetBindings(False)
        End Try
    End Sub

    ''' <summary>
    ''' Binds a fresh record that is already at an edit level. It does not change CustomerID, the
    ''' control state or RecordNumber.
    ''' </summary>
    Friend Sub AddRecord()
        Try
            BLCustomersObject = BLCustomers.NewRecord()
            BLCustomersObject.BeginEdit()
            BLCustomersBindingSource.DataSource = BLCustomersObject
            BLCustomersOrdersBindingSource.DataSource = BLCustomersObject.OrdersCollection
        Finally
            ' Leaves the binding source in the same state SaveRecord leaves it, with list change
            ' events on and the controls refreshed from the new record.
            BLCustomersBindingSource.RaiseListChangedEvents = True
            BLCustomersBindingSource.ResetBindings(False)
        End Try
    End Sub
#End Region

#Region "Control Display Methods"
    ''' <summary>
    ''' Read-only state: the editing buttons are hidden, the customer fields are disabled, and the
    ''' orders grid cannot change, add or delete rows. EnableControls reverses each setting, so a
    ''' new field has to be added to both.
    ''' </summary>
    Private Sub DisableControls()
        btnSave.Visible = False
        btnDelete.Visible = False
        btnAdd.Visible = False
        btnCancel.Visible = False

        CustomerIDTextBox.Enabled = False
        CompanyNameTextBox.Enabled = False
        ContactNameTextBox.Enabled = False
        ContactTitleTextBox.Enabled = False
        AddressTextBox.Enabled = False
        CityTextBox.Enabled = False
        RegionTextBox.Enabled = False
        PostalCodeTextBox.Enabled = False
        CountryTextBox.Enabled = False
        PhoneTextBox.Enabled = False
        FaxTextBox.Enabled = False
        OrdersGridView.ReadOnly = True
        OrdersGridView.AllowUserToAddRows = False
        OrdersGridView.AllowUserToDeleteRows = False

    End Sub

    ''' <summary>
    ''' Editing state for EditData. It mirrors DisableControls setting for setting.
    ''' </summary>
    Private Sub EnableControls()
        btnSave.Visible = True
        btnDelete.Visible = True
        btnAdd.Visible = True
        btnCancel.Visible = True

        CustomerIDTextBox.Enabled = True
        CompanyNameTextBox.Enabled = True
        ContactNameTextBox.Enabled = True
        ContactTitleTextBox.Enabled = True
        AddressTextBox.Enabled = True
        CityTextBox.Enabled = True
        RegionTextBox.Enabled = True
        PostalCodeTextBox.Enabled = True
        CountryTextBox.Enabled = True
        PhoneTextBox.Enabled = True
        FaxTextBox.Enabled = True
        OrdersGridView.ReadOnly = False
        OrdersGridView.AllowUserToAddRows = True
        OrdersGridView.AllowUserToDeleteRows = True

    End Sub

#End Region

#Region "Exception Handling"
    Private Sub PublishException(ByVal ex As Exception, ByVal MethodName As String)
        Try
            ' The class and method names travel with the exception to both the display and the
            ' log, so the failing handler can be identified.
            Dim ExceptionData As New System.Collections.Specialized.NameValueCollection
            ExceptionData.Add("ClassName", CLASS_NAME)
            ExceptionData.Add("MethodName", MethodName)

            ' The dialog is owned by this form. The same exception and data are then handed to the
            ' publisher for logging.
            ExceptionPublisher.Display(Me, "Exception Display", ex, ExceptionData)
            ExceptionPublisher.Publish(ex, ExceptionData)
        Catch
            ' if the error display or exception logging fails, it's not smart to
            ' throw a new exception.
        End Try
    End Sub
#End Region
End Class

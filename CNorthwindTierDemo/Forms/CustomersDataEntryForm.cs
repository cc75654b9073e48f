/*
 * Shows one customer and its orders for viewing or editing, and exports customer data to files. A
 * caller sets SearchDataSet, RecordNumber and FormMode, then calls EditData or ViewData. Those
 * methods fetch a BLCustomers object by CustomerID, bind it to the text boxes through
 * BLCustomersBindingSource, and bind its OrdersCollection to the grid. The navigation buttons step
 * through the CustomerID column of SearchDataSet.Tables[0] and reload through the same two
 * methods. SaveRecord replaces the bound object with the one Save returns. The export buttons
 * collect CustomerIDs, fetch a dataset from DLCustomers and hand it to ExportManager. Every event
 * handler reports failures through PublishException.
 */
using System;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using Csla;
using FenteDor.Services;


/// <summary>
/// CustomersDataEntryForm
/// </summary>
public class CustomersDataEntryForm : System.Windows.Forms.Form
{

    // constants
    private const string CLASS_NAME 	 = "CustomersDataEntryForm";

	// members
	private BLCustomers BLCustomersObject;

	# region "Parent properties"

    // parent properties
	internal string CustomerID;
    /// <summary>
    /// Tables[0] must have a string CustomerID column. Navigation and the dataset exports index
    /// straight into it.
    /// </summary>
    public DataSet SearchDataSet;
    /// <summary>
    /// This is a zero-based row index into SearchDataSet.Tables[0]. The navigation buttons move it
    /// only after the target record has loaded.
    /// </summary>
    public int RecordNumber;
    /// <summary>
    /// Only the exact, case-sensitive value "Edit" opens records for editing. Any other value,
    /// including null, shows them read-only.
    /// </summary>
    public string FormMode;

    # endregion

    /// <summary>
    /// The controls declared below are created and laid out in InitializeComponent. Each text box
    /// binds its Text to the property of the same name on the object in BLCustomersBindingSource.
    /// </summary>
    private System.Windows.Forms.Label CustomerIDLabel;
    private System.Windows.Forms.TextBox CustomerIDTextBox;
    private System.Windows.Forms.Label CompanyNameLabel;
    private System.Windows.Forms.TextBox CompanyNameTextBox;
    private System.Windows.Forms.Label ContactNameLabel;
    private System.Windows.Forms.TextBox ContactNameTextBox;
    private System.Windows.Forms.Label ContactTitleLabel;
    private System.Windows.Forms.TextBox ContactTitleTextBox;
    private System.Windows.Forms.Label AddressLabel;
    private System.Windows.Forms.TextBox AddressTextBox;
    private System.Windows.Forms.Label CityLabel;
    private System.Windows.Forms.TextBox CityTextBox;
    private System.Windows.Forms.Label RegionLabel;
    private System.Windows.Forms.TextBox RegionTextBox;
    private System.Windows.Forms.Label PostalCodeLabel;
    private System.Windows.Forms.TextBox PostalCodeTextBox;
    private System.Windows.Forms.Label CountryLabel;
    private System.Windows.Forms.TextBox CountryTextBox;
    private System.Windows.Forms.Label PhoneLabel;
    private System.Windows.Forms.TextBox PhoneTextBox;
    private System.Windows.Forms.Label FaxLabel;
    private System.Windows.Forms.TextBox FaxTextBox;
    /// <summary>
    /// This is the parent binding. All eleven text boxes bind through it, and ErrorProvider1 is
    /// pointed at it in the Load handler.
    /// </summary>
    private System.Windows.Forms.BindingSource BLCustomersBindingSource;
    /// <summary>
    /// The Load handler rebinds this provider to the binding source, so it reports validation
    /// errors for whichever customer object is bound.
    /// </summary>
    private System.Windows.Forms.ErrorProvider ErrorProvider1;
    protected System.Windows.Forms.SplitContainer SplitContainer1;
    protected System.Windows.Forms.TabControl ChildrenTabControl;
    protected System.Windows.Forms.TabPage tabOrders;
    protected System.Windows.Forms.DataGridView OrdersGridView;
    private System.Windows.Forms.DataGridViewTextBoxColumn OrdersOrderIDDataGridViewTextBoxColumn;
    private System.Windows.Forms.DataGridViewTextBoxColumn OrdersCustomerIDDataGridViewTextBoxColumn;
    /// <summary>
    /// Order rows hold an EmployeeID, and this column shows the matching employee. Its list comes
    /// from OrdersEmployeeIDBindingSource.
    /// </summary>
    private System.Windows.Forms.DataGridViewComboBoxColumn OrdersEmployeeIDDataGridViewComboBoxColumn;
    /// <summary>
    /// This source is filled once in the Load handler and is never rebound when the record changes.
    /// </summary>
    private System.Windows.Forms.BindingSource OrdersEmployeeIDBindingSource;
    private System.Windows.Forms.DataGridViewTextBoxColumn OrdersOrderDateDataGridViewTextBoxColumn;
    private System.Windows.Forms.DataGridViewTextBoxColumn OrdersRequiredDateDataGridViewTextBoxColumn;
    private System.Windows.Forms.DataGridViewTextBoxColumn OrdersShippedDateDataGridViewTextBoxColumn;
    private System.Windows.Forms.DataGridViewTextBoxColumn OrdersShipViaDataGridViewTextBoxColumn;
    private System.Windows.Forms.DataGridViewTextBoxColumn OrdersFreightDataGridViewTextBoxColumn;
    private System.Windows.Forms.DataGridViewTextBoxColumn OrdersShipNameDataGridViewTextBoxColumn;
    private System.Windows.Forms.DataGridViewTextBoxColumn OrdersShipAddressDataGridViewTextBoxColumn;
    private System.Windows.Forms.DataGridViewTextBoxColumn OrdersShipCityDataGridViewTextBoxColumn;
    private System.Windows.Forms.DataGridViewTextBoxColumn OrdersShipRegionDataGridViewTextBoxColumn;
    private System.Windows.Forms.DataGridViewTextBoxColumn OrdersShipPostalCodeDataGridViewTextBoxColumn;
    private System.Windows.Forms.DataGridViewTextBoxColumn OrdersShipCountryDataGridViewTextBoxColumn;
    /// <summary>
    /// This is the orders grid's data source. EditData, ViewData, SaveRecord and AddRecord each
    /// point it at the current object's OrdersCollection.
    /// </summary>
    protected System.Windows.Forms.BindingSource BLCustomersOrdersBindingSource;
    protected System.Windows.Forms.GroupBox GroupBox1;
    protected System.Windows.Forms.Button btnExportToWord;
    protected System.Windows.Forms.Button btnExportTab;
    protected System.Windows.Forms.Button btnExportXLtable;
    protected System.Windows.Forms.Button btnExportCSV;
    protected System.Windows.Forms.Button btnExportPivotTable;
    protected System.Windows.Forms.Button btnCancel;
    protected System.Windows.Forms.Button btnSave;
    protected System.Windows.Forms.Button btnNext;
    protected System.Windows.Forms.Button btnPrevious;
    /// <summary>
    /// Only optCurrentDataset.Checked is tested by the exports. Because this button starts checked,
    /// an export uses the CustomerID field until the user picks the dataset option.
    /// </summary>
    protected System.Windows.Forms.RadioButton optCurrentREcord;
    protected System.Windows.Forms.RadioButton optCurrentDataset;
    /// <summary>
    /// One dialog instance serves all six exports, so each export sets AddExtension and Filter
    /// before showing it.
    /// </summary>
    protected System.Windows.Forms.SaveFileDialog SaveDialog;
    protected System.Windows.Forms.GroupBox GroupBox2;
    protected System.Windows.Forms.Button btnLast;
    protected System.Windows.Forms.Button btnFirst;
    protected System.Windows.Forms.Button btnExportXML;
    protected System.Windows.Forms.Button btnDelete;
    protected System.Windows.Forms.Button btnAdd;
    /// <summary>
    /// The binding sources and the error provider are created with this container, and Dispose
    /// releases them through it.
    /// </summary>
    private System.ComponentModel.IContainer components = null;

    # region "Constructors"

    /// <summary>
    /// No record is loaded here. The form shows empty, unbound controls until the caller runs
    /// EditData, ViewData or AddRecord.
    /// </summary>
    public CustomersDataEntryForm()
    {
        // This creates the controls and wires the Click, Load, FormClosing and DataError handlers.
        // The Load handler runs later, when the form is first shown.
        InitializeComponent();
    }
    # endregion

    # region "Form methods"

    /// <summary>
    /// The error provider is bound to the binding source itself, not to its current object. The
    /// designer wires it to BLCustomersBindingSource.DataSource, which is still null at that point.
    /// Binding to the source lets it follow each customer object bound later.
    /// </summary>
    private void CustomersDataEntryForm_Load(System.Object sender, System.EventArgs e)
    {

        // The name is passed to PublishException, which logs it with the class name so the failing
        // handler can be identified.
        string METHOD_NAME = "CustomersDataEntryForm_Load";

        try
        {

            // initialize error provider
            ErrorProvider1.DataSource = BLCustomersBindingSource;
			
            // initialize OrdersEmployeeIDDataGridViewComboBoxColumn combo
            OrdersEmployeeIDBindingSource.DataSource = EmployeesList.GetList();
            // Rows store the Key of the chosen EmployeesList item in EmployeeID and display its
            // Value. The list is loaded once per form, not once per record.
            OrdersEmployeeIDDataGridViewComboBoxColumn.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox;
            // Popup flat style is set along with the ComboBox display style. Both affect only how
            // the column is drawn.
            OrdersEmployeeIDDataGridViewComboBoxColumn.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
            // The binding source must already hold the list, so its DataSource is assigned first.
            // The column then reads the Key and Value members from that list's items.
            OrdersEmployeeIDDataGridViewComboBoxColumn.DataSource = OrdersEmployeeIDBindingSource;
            OrdersEmployeeIDDataGridViewComboBoxColumn.DisplayMember = "Value";
            OrdersEmployeeIDDataGridViewComboBoxColumn.ValueMember = "Key";

		}
		catch (Exception ex)
		{
            // If EmployeesList.GetList throws, the rest of the column setup is skipped. The error
            // provider was set first, so it is still bound, and records can still load.
            PublishException(ex, METHOD_NAME);
		}

	}

	/// <summary>
	/// e.Cancel is set only on an error, so otherwise the form closes whatever the answer. If
	/// SaveRecord throws, the exception is published and the form stays open.
	/// </summary>
	private void CustomersDataEntryForm_FormClosing(System.Object sender, System.Windows.Forms.FormClosingEventArgs e)
	{
        string METHOD_NAME = "CustomersDataEntryForm_FormClosing";

		try
		{
			
			// BLCustomersObject stays null until a record has been viewed, edited or added, so
			// there is nothing to save before then.
			if (BLCustomersObject != null && BLCustomersObject.IsDirty)
			{
				// The local shares its name with the enum type. C# still resolves DialogResult.Yes
				// below to the enum member.
				DialogResult DialogResult = default(DialogResult);
				// The box offers only Yes and No. No closes the form, and the unsaved edits are
				// lost with the object.
				DialogResult = MessageBox.Show("The record has been modified. Do you want the save the changes?", "Save", MessageBoxButtons.YesNo);
				if (DialogResult == DialogResult.Yes)
				{
					// SaveRecord shows its own success message. If it throws, the catch below
					// keeps the form open.
					SaveRecord();
				}
			}

		}
		catch (Exception ex)
		{
            PublishException(ex, METHOD_NAME);
            e.Cancel = true;
		}

    }

    # endregion

    # region "Action methods"

    /// <summary>
    /// Loads the row before RecordNumber in SearchDataSet.Tables[0] in the mode given by FormMode.
    /// Unsaved edits on the current object are not checked here and are dropped when the new object
    /// binds.
    /// </summary>
    protected void btnPrevious_Click(object sender, System.EventArgs e)
    {
        string METHOD_NAME = "btnPrevious_Click";

        try
        {

            // This local hides the CustomerID field. Export of the current record and Delete read
            // that field, which EditData and ViewData set once the record has loaded.
            string CustomerID;
            // At index 0 nothing happens and RecordNumber stays 0.
            if (this.RecordNumber > 0) {
                // For example, with RecordNumber 3 this reads row 2. A DBNull cell fails the
                // string cast, and the catch reports it.
                CustomerID = (string)(this.SearchDataSet.Tables[0].Rows[this.RecordNumber - 1]["CustomerID"]);
                // FormMode is read on every step, so changing it between clicks switches edit and
                // view mode for the next record.
                if (this.FormMode == "Edit")
                {
                    EditData(CustomerID);
                }
                else
                {
                    ViewData(CustomerID);
                }
                // The index changes only after EditData or ViewData returns. If loading throws,
                // RecordNumber still points at the record on screen.
                this.RecordNumber -= 1;
            }

        }
        catch (Exception ex)
        {
            // A failure leaves RecordNumber and the displayed record as they were.
            PublishException(ex, METHOD_NAME);
        }

    }

    /// <summary>
    /// Loads the row after RecordNumber, mirroring btnPrevious_Click.
    /// </summary>
    protected void btnNext_Click(object sender, System.EventArgs e)
    {
        string METHOD_NAME = "btnNext_Click";

        try
        {

            string CustomerID;
            // With 5 rows, Next works up to index 4. With an empty table the bound is -1 and the
            // click does nothing.
            if (this.RecordNumber < this.SearchDataSet.Tables[0].Rows.Count - 1) {
                // For example, with RecordNumber 2 this reads row 3. It throws if SearchDataSet
                // has not been set.
                CustomerID = (string)(this.SearchDataSet.Tables[0].Rows[this.RecordNumber + 1]["CustomerID"]);
                if (this.FormMode == "Edit")
                {
                    EditData(CustomerID);
                }
                else
                {
                    ViewData(CustomerID);
                }
                // As in btnPrevious_Click, the index moves only after the record has loaded.
                this.RecordNumber += 1;
            }

        }
        catch (Exception ex)
        {
            PublishException(ex, METHOD_NAME);
        }

    }

    /// <summary>
    /// Jumps to row 0 and reloads it even when it is already shown, which discards unsaved edits on
    /// the current object.
    /// </summary>
    protected void btnFirst_Click(object sender, System.EventArgs e)
    {
        string METHOD_NAME = "btnFirst_Click";

        try
        {

            // With no search rows this throws, and PublishException reports it. RecordNumber is
            // left unchanged.
            string CustomerID = (string)(this.SearchDataSet.Tables[0].Rows[0]["CustomerID"]);
            if (this.FormMode == "Edit")
            {
                EditData(CustomerID);
            }
            else
            {
                ViewData(CustomerID);
            }
            // The index is set only after the load succeeds.
            this.RecordNumber = 0;

        }
        catch (Exception ex)
        {
            PublishException(ex, METHOD_NAME);
        }

    }

    /// <summary>
    /// Jumps to the last search row.
    /// </summary>
    protected void btnLast_Click(object sender, System.EventArgs e)
    {
        string METHOD_NAME = "btnLast_Click";

        try
        {

            // With no search rows the index is -1, which throws before RecordNumber is touched.
            string CustomerID = (string)(this.SearchDataSet.Tables[0].Rows[this.SearchDataSet.Tables[0].Rows.Count - 1]["CustomerID"]);
            if (this.FormMode == "Edit")
            {
                EditData(CustomerID);
            }
            else
            {
                ViewData(CustomerID);
            }
            // For example, with 5 rows the index becomes 4.
            this.RecordNumber = this.SearchDataSet.Tables[0].Rows.Count - 1;

        }
        catch (Exception ex)
        {
            PublishException(ex, METHOD_NAME);
        }

    }
    /// <summary>
    /// Saves the bound customer and its orders through SaveRecord.
    /// </summary>
    protected void btnSave_Click(object sender, System.EventArgs e)
    {
        string METHOD_NAME = "btnSave_Click";

        try
        {

            // SaveRecord restores list-changed events in its finally block, so a failed save still
            // leaves the bindings live when the catch runs.
            SaveRecord();

        }
        catch (Exception ex)
        {
            PublishException(ex, METHOD_NAME);
        }

    }

    /// <summary>
    /// Deletes the record whose ID is held in the CustomerID field, after the user confirms.
    /// </summary>
    protected void btnDelete_Click(object sender, System.EventArgs e)
    {
        string METHOD_NAME = "btnDelete_Click";

        try
        {

            DialogResult DialogResult = default(DialogResult);
            // Answering No leaves the record and the bindings unchanged.
            DialogResult = MessageBox.Show("Do you want to delete the current record?", "Delete", MessageBoxButtons.YesNo);
            if (DialogResult == DialogResult.Yes)
            {
                // This passes the CustomerID field, which EditData and ViewData keep on the displayed record. Nothing
                // is rebound afterwards, so the deleted record stays on screen.
                BLCustomers.DeleteRecord(CustomerID);
            }

        }
        catch (Exception ex)
        {
            PublishException(ex, METHOD_NAME);
        }

    }

    /// <summary>
    /// Binds a new, empty customer through AddRecord.
    /// </summary>
    protected void btnAdd_Click(object sender, System.EventArgs e)
    {
        string METHOD_NAME = "btnAdd_Click";

        try
        {

            // The CustomerID field and RecordNumber are not updated here. Current-record exports
            // and Delete still use the previously loaded ID.
            AddRecord();

        }
        catch (Exception ex)
        {
            PublishException(ex, METHOD_NAME);
        }

    }

    /// <summary>
    /// Undoes edits back to the last BeginEdit, which EditData, SaveRecord or AddRecord opened.
    /// </summary>
    protected void btnCancel_Click(object sender, System.EventArgs e)
    {
        string METHOD_NAME = "btnCancel_Click";

        try
        {

            // Before any record is loaded this throws a NullReferenceException, which
            // PublishException reports.
            BLCustomersObject.CancelEdit();

        }
        catch (Exception ex)
        {
            PublishException(ex, METHOD_NAME);
        }

	}

	#endregion
	
	# region "DataGridView methods"

	/// <summary>
	/// Handling this event at all suppresses the grid's default error dialog. ThrowException =
	/// false also stops the exception from being rethrown.
	/// </summary>
	protected void OrdersGridView_DataError(System.Object sender, System.Windows.Forms.DataGridViewDataErrorEventArgs e)
	{
		// set the error flag so an error message does not appear when entering invalid data
		e.ThrowException = false;
	}

	# endregion

	# region "Export methods"

	/// <summary>
	/// Exports either all search results or the current customer to an Excel pivot table.
	/// </summary>
	protected void btnExportPivotTable_Click(object sender, System.EventArgs e)
	{
		string METHOD_NAME = "btnExportPivotTable_Click";
		
		// Failures from the fetch, the dialog or ExportManager all end in PublishException, and no
		// file is reported as written.
		try
		{
			
			DataSet ExportDataSet;
			string[] CustomerIDArray;
			
			// The dataset branch needs SearchDataSet. The record branch needs the CustomerID field
			// that EditData or ViewData sets.
			if (this.optCurrentDataset.Checked)
			{
				// export the current dataset
				CustomerIDArray = new string[this.SearchDataSet.Tables[0].Rows.Count];
				// The array has one slot per search row, so slot i matches row i. A slot whose
				// check fails stays null and is passed on as null.
				for (int i = 0; i <= this.SearchDataSet.Tables[0].Rows.Count - 1; i++)
				{
					if (SearchDataSet.Tables[0].Rows[i]["CustomerID"] != null)
					{
						CustomerIDArray[i] = (string)SearchDataSet.Tables[0].Rows[i]["CustomerID"];
					}
				}
				// One call covers the whole array. For example, 3 search rows give a 3-element
				// array and one export dataset.
				ExportDataSet = DLCustomers.GetExportDataset(CustomerIDArray);
			} else 
			{
				// export the current record only
				CustomerIDArray = new string[] {this.CustomerID};
				// Before EditData or ViewData has run, the field is null, so the array holds a
				// single null.
				ExportDataSet = DLCustomers.GetExportDataset(CustomerIDArray);
			}
			
			// prompt for the file name
			SaveDialog.AddExtension = true;
			// The filter is reset on every export because the same SaveDialog instance serves all
			// six export buttons.
			SaveDialog.Filter = "Excel files (*.xls)|*.xls|All files (*.*)|*.*";
			DialogResult DialogResult = default(DialogResult);
			// The export dataset is fetched before this prompt, so cancelling the dialog discards
			// a dataset that was already loaded.
			DialogResult = SaveDialog.ShowDialog(this);
			// Any result other than OK writes nothing.
			if (DialogResult == DialogResult.OK)
			{
				string FileName;
				StringCollection PivotFieldCollection;
				
				// With AddExtension set, a name typed without an extension gets the extension of
				// the selected filter.
				FileName = SaveDialog.FileName;
				
				// create a new collection to specify which field to use as the pivot
				PivotFieldCollection = new StringCollection();
				// The pivot groups the exported rows by CustomerID.
				PivotFieldCollection.Add("CustomerID");
				
				// create a new spreadsheet with the pivot table layout
				ExportManager.CreateXLPivotTable(ExportDataSet, PivotFieldCollection, FileName, true);
			}
		}
		catch (Exception ex)
		{
			// The file may be partly written if ExportManager throws midway. Nothing here removes
			// it.
			PublishException(ex, METHOD_NAME);
		}
		
	}

    /// <summary>
    /// This follows the same steps as the pivot export, but writes a plain sheet with no pivot
    /// field.
    /// </summary>
    protected void btnExportXLtable_Click(object sender, System.EventArgs e)
    {
        // The METHOD_NAME values in the export handlers differ only so the logs can tell the
        // buttons apart.
        string METHOD_NAME = "btnExportXLtable_Click";

        try
        {

            DataSet ExportDataSet;
			string[] CustomerIDArray;

			// The ID collection here is the same as in the pivot export: one slot per search row,
			// or a single current ID.
			if (this.optCurrentDataset.Checked) 
			{
				// export the current dataset
				CustomerIDArray = new string[this.SearchDataSet.Tables[0].Rows.Count];
				for (int i = 0; i <= this.SearchDataSet.Tables[0].Rows.Count - 1; i++)
				{
					if (SearchDataSet.Tables[0].Rows[i]["CustomerID"] != null)
					{
						CustomerIDArray[i] = (string)SearchDataSet.Tables[0].Rows[i]["CustomerID"];
					}
				}
				// The fetched dataset is passed unchanged to CreateXLTable below.
				ExportDataSet = DLCustomers.GetExportDataset(CustomerIDArray);
				
			}
			else 
			{
				// export the current record only
				CustomerIDArray = new string[]{this.CustomerID};
				// This uses the same current-record rule as the pivot export: one element, taken
				// from the CustomerID field.
				ExportDataSet = DLCustomers.GetExportDataset(CustomerIDArray);
			}
			
			// prompt for the file name
			SaveDialog.AddExtension = true;
			// This is the same Excel filter as the pivot export. Only the ExportManager call
			// differs.
			SaveDialog.Filter = "Excel files (*.xls)|*.xls|All files (*.*)|*.*";
			DialogResult DialogResult = default(DialogResult);
			DialogResult = SaveDialog.ShowDialog(this);
			// Cancelling the dialog ends the export without writing.
			if (DialogResult == DialogResult.OK)
			{
				string FileName;
				
				// The chosen path is passed on as is. Whether an existing file is overwritten
				// depends on ExportManager.
				FileName = SaveDialog.FileName;
				
				// create a new spreadsheet with the data 
				ExportManager.CreateXLTable(ExportDataSet, FileName, true);
				
			}

        }
        catch (Exception ex)
        {
            PublishException(ex, METHOD_NAME);
        }

    }

    /// <summary>
    /// Exports the same data as the other buttons, but as a Word table.
    /// </summary>
    protected void btnExportToWord_Click(object sender, System.EventArgs e)
    {
        string METHOD_NAME = "btnExportToWord_Click";

        try
        {

            DataSet ExportDataSet;
			string[] CustomerIDArray;
			
			if (this.optCurrentDataset.Checked) 
			{
				// export the current dataset
				CustomerIDArray = new string[this.SearchDataSet.Tables[0].Rows.Count];
				for (int i = 0; i <= this.SearchDataSet.Tables[0].Rows.Count - 1; i++)
				{
					if (SearchDataSet.Tables[0].Rows[i]["CustomerID"] != null)
					{
						CustomerIDArray[i] = (string)SearchDataSet.Tables[0].Rows[i]["CustomerID"];
					}
				}
				// The query runs before the save prompt, as in the other exports.
				ExportDataSet = DLCustomers.GetExportDataset(CustomerIDArray);
				
			}
			else 
			{
				// export the current record only
				CustomerIDArray = new string[] {this.CustomerID};
				ExportDataSet = DLCustomers.GetExportDataset(CustomerIDArray);
			}
			
			// prompt for the file name
			SaveDialog.AddExtension = true;
			// Each export assigns its own filter to the shared dialog, so this one does not carry
			// over the Excel filter from a previous export.
			SaveDialog.Filter = "Doc files (*.doc)|*.doc|All files (*.*)|*.*)";
			DialogResult DialogResult = default(DialogResult);
			DialogResult = SaveDialog.ShowDialog(this);
			// Only OK leads to CreateWordTable.
			if (DialogResult == DialogResult.OK)
			{
				string FileName;

				FileName = SaveDialog.FileName;
				
				// create a new Word document with the data 
				ExportManager.CreateWordTable(ExportDataSet, FileName, true);
				
			}

        }
        catch (Exception ex)
        {
            PublishException(ex, METHOD_NAME);
        }

    }

    /// <summary>
    /// Exports the data as a tab-delimited text file.
    /// </summary>
    protected void btnExportTab_Click(object sender, System.EventArgs e)
    {
        string METHOD_NAME = "btnExportTab_Click";

        try
        {

            DataSet ExportDataSet;
			string[] CustomerIDArray;
			
			if (this.optCurrentDataset.Checked)
			{
				// export the current dataset
				CustomerIDArray = new string[this.SearchDataSet.Tables[0].Rows.Count];
				for (int i = 0; i <= this.SearchDataSet.Tables[0].Rows.Count - 1; i++)
				{
					if (SearchDataSet.Tables[0].Rows[i]["CustomerID"] != null)
					{
						CustomerIDArray[i] = (string)SearchDataSet.Tables[0].Rows[i]["CustomerID"];
					}
				}
				// The dataset is built exactly as in the other exports, so all text formats carry
				// the same columns.
				ExportDataSet = DLCustomers.GetExportDataset(CustomerIDArray);
				
			}
			else 
			{
				// export the current record only
				CustomerIDArray = new string[] {this.CustomerID};
				ExportDataSet = DLCustomers.GetExportDataset(CustomerIDArray);
			}
			
			// prompt for the file name
			SaveDialog.AddExtension = true;
			// The tab and comma exports share this filter.
			SaveDialog.Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*";
			DialogResult DialogResult = default(DialogResult);
			DialogResult = SaveDialog.ShowDialog(this);
			if (DialogResult == DialogResult.OK)
			{
				string FileName;
				
				FileName = SaveDialog.FileName;
				
				// create a new tab delimited file with the data 
				ExportManager.CreateTextFile(ExportDataSet, ExportManager.TextExportFormat.TabDelimited, FileName, true);
			}

        }
        catch (Exception ex)
        {
            PublishException(ex, METHOD_NAME);
        }

    }

    /// <summary>
    /// Exports the data as a comma-separated text file.
    /// </summary>
    protected void btnExportCSV_Click(object sender, System.EventArgs e)
    {
        string METHOD_NAME = "btnExportCSV_Click";

        try
        {

            DataSet ExportDataSet;
			string[] CustomerIDArray;

			if (this.optCurrentDataset.Checked) 
			{
				// export the current dataset
				CustomerIDArray = new string[this.SearchDataSet.Tables[0].Rows.Count];
				for (int i = 0; i <= this.SearchDataSet.Tables[0].Rows.Count - 1; i++)
				{
					if (SearchDataSet.Tables[0].Rows[i]["CustomerID"] != null) 
					{
						CustomerIDArray[i] = (string)SearchDataSet.Tables[0].Rows[i]["CustomerID"];
					}
				}
				ExportDataSet = DLCustomers.GetExportDataset(CustomerIDArray);
				
			}
			else 
			{
				// export the current record only
				CustomerIDArray = new string[]{this.CustomerID};
				ExportDataSet = DLCustomers.GetExportDataset(CustomerIDArray);
			}
			
			// prompt for the file name
			SaveDialog.AddExtension = true;
			// CSV output uses the same .txt filter as the tab export. Only the TextExportFormat
			// value differs.
			SaveDialog.Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*";
			DialogResult DialogResult = default(DialogResult);
			DialogResult = SaveDialog.ShowDialog(this);
			if (DialogResult == DialogResult.OK)
			{
				string FileName;
				FileName = SaveDialog.FileName;
				
				// create a new comma separated file with the data 
				ExportManager.CreateTextFile(ExportDataSet, ExportManager.TextExportFormat.CommaSeparated, FileName, true);
			}

        }
        catch (Exception ex)
        {
            PublishException(ex, METHOD_NAME);
        }

    }

    /// <summary>
    /// Exports the data as an XML file.
    /// </summary>
    protected void btnExportXML_Click(object sender, System.EventArgs e)
    {
        string METHOD_NAME = "btnExportXML_Click";

        try
        {
            DataSet ExportDataSet;
			string[] CustomerIDArray;

			if (this.optCurrentDataset.Checked)
			{
				// export the current dataset
				CustomerIDArray = new string[this.SearchDataSet.Tables[0].Rows.Count];
				for (int i = 0; i <= this.SearchDataSet.Tables[0].Rows.Count - 1; i++)
				{
					if (SearchDataSet.Tables[0].Rows[i]["CustomerID"] != null)
					{
						CustomerIDArray[i] = (string)SearchDataSet.Tables[0].Rows[i]["CustomerID"];
					}
				}
				ExportDataSet = DLCustomers.GetExportDataset(CustomerIDArray);

			}
			else
			{
				// export the current record only
				CustomerIDArray = new string[] {this.CustomerID};
				ExportDataSet = DLCustomers.GetExportDataset(CustomerIDArray);
			}

			// prompt for the file name
			SaveDialog.AddExtension = true;
			// The dialog offers .xml even though the label reads Text files.
			SaveDialog.Filter = "Text files (*.xml)|*.xml|All files (*.*)|*.*";
			DialogResult DialogResult = default(DialogResult);
			DialogResult = SaveDialog.ShowDialog(this);
			if (DialogResult == DialogResult.OK)
			{
				string FileName;

				FileName = SaveDialog.FileName;

				// create a new xml file with the data
				ExportManager.CreateXml(ExportDataSet, FileName, true);
			}
		}
		catch (Exception ex)
		{
            PublishException(ex, METHOD_NAME);
		}

	}

    # endregion

    # region "Methods"

	/// <summary>
	/// Controls are enabled before the record is fetched. Both binding sources are repointed
	/// because GetRecord returns a new object each time, and the grid must follow that object's
	/// OrdersCollection.
	/// </summary>
	public void EditData(string CustomerID)
	{
		// Gets the record by its CustomerID
		EnableControls();
		// Each call returns a new object, so the reference held before is replaced. If GetRecord
		// throws, the controls are already enabled and the old object stays bound.
		BLCustomersObject = BLCustomers.GetRecord(CustomerID);
		// Open an undo level, so Cancel rolls back the user's edits to the record as loaded.
		BLCustomersObject.BeginEdit();
		// The field is set only after the fetch succeeds, so a failed load keeps the previous ID
		// for Delete and the exports.
		this.CustomerID = CustomerID;
		// The parent is bound before the orders, so the grid follows the object that the text
		// boxes now show.
		BLCustomersBindingSource.DataSource = BLCustomersObject;
		BLCustomersOrdersBindingSource.DataSource = BLCustomersObject.OrdersCollection;
	}

	/// <summary>
	/// This is the read-only counterpart of EditData, with the same rebinding of the parent and its
	/// orders.
	/// </summary>
	public void ViewData(string CustomerID)
	{
		// Gets the record by its CustomerID
		DisableControls();
		// No BeginEdit is called in view mode, so there is no undo level. The Cancel button is
		// hidden by DisableControls anyway.
		BLCustomersObject = BLCustomers.GetRecord(CustomerID);
		// As in EditData, the field changes only after a successful fetch.
		this.CustomerID = CustomerID;
		BLCustomersBindingSource.DataSource = BLCustomersObject;
		BLCustomersOrdersBindingSource.DataSource = BLCustomersObject.OrdersCollection;
	}

	/// <summary>
	/// Exceptions from Save are not caught here. They reach the caller after the finally block has
	/// restored the binding source.
	/// </summary>
	private void SaveRecord()
	{			
		// List-changed events are muted so that committing pending edits and swapping the object
		// does not refresh the controls halfway through.
		BLCustomersBindingSource.RaiseListChangedEvents = false;
		// This pushes values still held in the text boxes into BLCustomersObject before it is
		// cloned.
		BLCustomersBindingSource.EndEdit();
		// The finally block must run even when Clone or Save throws, or the binding source would
		// stay muted.
		try
		{
			// Save the current object 
			BLCustomers clone = BLCustomersObject.Clone();
			// Save returns a new instance, which must replace the reference. The clone and the old
			// object are stale after this.
			BLCustomersObject = clone.Save();
			// This starts a new edit level on the saved object, so a later CancelEdit rolls back
			// only to the saved state.
			BLCustomersObject.BeginEdit();
			
			// The previous operation broke the current edit so 
			// assign the returned object and its orders to the binding sources
			BLCustomersBindingSource.DataSource = null;
			// Clearing the source first makes it drop the old object before the saved one is
			// bound.
			BLCustomersBindingSource.DataSource = BLCustomersObject;
			// The saved object carries its own OrdersCollection, so the grid is repointed as well.
			// Otherwise it would keep showing the stale collection.
			BLCustomersOrdersBindingSource.DataSource = BLCustomersObject.OrdersCollection;
			
			// This message appears only after Save has returned and the rebinding has finished.
			System.Windows.Forms.MessageBox.Show("Data saved successfully");

		}
		finally
		{
			// This restores the events muted at the start of SaveRecord.
			BLCustomersBindingSource.RaiseListChangedEvents = true;
            // false means only the values changed, not the property schema, so the controls
            // re-read the current values.
            BLCustomersBindingSource.ResetBindings(false);
		}
	}

	
	/// <summary>
	/// The new object gets an edit level at once, so Cancel can undo typing in it. The orders grid
	/// is rebound to the new object's empty child collection.
	/// </summary>
	internal void AddRecord()
	{
		// Add a new record
		try
		{
			
			// The new object replaces the current one without any IsDirty check.
			BLCustomersObject = BLCustomers.NewRecord();
			BLCustomersObject.BeginEdit();
			// The controls keep their current enabled state. In view mode the Add button is
			// hidden, so this runs only after EnableControls.
			BLCustomersBindingSource.DataSource = BLCustomersObject;
			
			BLCustomersOrdersBindingSource.DataSource = BLCustomersObject.OrdersCollection;
			
		}
		finally
		{
			// Events are turned back on and the bindings reset even if NewRecord throws, so the
			// form never stays muted.
			BLCustomersBindingSource.RaiseListChangedEvents = true;
            BLCustomersBindingSource.ResetBindings(false);
		}
	}

	/// <summary>
	/// Save, Delete, Add and Cancel are hidden, not just disabled. EnableControls must restore each
	/// of them.
	/// </summary>
	private void DisableControls()
	{
		// These buttons are hidden rather than disabled, so in view mode the user cannot save,
		// delete, add or cancel.
		btnSave.Visible = false;
		btnDelete.Visible = false;
		btnAdd.Visible = false;
		btnCancel.Visible = false;
		
		// The CustomerID box is locked along with the rest, so no field of the customer can be
		// edited.
		CustomerIDTextBox.Enabled = false;
		CompanyNameTextBox.Enabled = false;
		ContactNameTextBox.Enabled = false;
		ContactTitleTextBox.Enabled = false;
		AddressTextBox.Enabled = false;
		CityTextBox.Enabled = false;
		RegionTextBox.Enabled = false;
		PostalCodeTextBox.Enabled = false;
		CountryTextBox.Enabled = false;
		PhoneTextBox.Enabled = false;
		FaxTextBox.Enabled = false;
		// ReadOnly blocks cell edits. The two Allow flags also stop rows from being added or
		// removed.
		OrdersGridView.ReadOnly = true;
		OrdersGridView.AllowUserToAddRows = false;
		OrdersGridView.AllowUserToDeleteRows = false;
	}

	private void EnableControls()
	{
		// This undoes every change made by DisableControls, property by property.
		btnSave.Visible = true;
		btnDelete.Visible = true;
		btnAdd.Visible = true;
		btnCancel.Visible = true;
		
		// The CustomerID text box is editable in edit mode, including on an existing record.
		CustomerIDTextBox.Enabled = true;
		CompanyNameTextBox.Enabled = true;
		ContactNameTextBox.Enabled = true;
		ContactTitleTextBox.Enabled = true;
		AddressTextBox.Enabled = true;
		CityTextBox.Enabled = true;
		RegionTextBox.Enabled = true;
		PostalCodeTextBox.Enabled = true;
		CountryTextBox.Enabled = true;
		PhoneTextBox.Enabled = true;
		FaxTextBox.Enabled = true;
		// These three grid settings are the exact inverse of DisableControls.
		OrdersGridView.ReadOnly = false;
		OrdersGridView.AllowUserToAddRows = true;
		OrdersGridView.AllowUserToDeleteRows = true;
	}

	# endregion

    # region "Error handling"
	
	/// <summary>
	/// The empty catch keeps a failure in display or logging from escaping an event handler. If
	/// Display throws, Publish is skipped.
	/// </summary>
	private void PublishException(Exception ex, string MethodName)
	{
        // display the exception to the user and log the exception to the database
		try
		{
            // display the exception the user
            NameValueCollection additionalInfo = new NameValueCollection();
            // These keys label the entry in both the dialog and the database log, so they identify
            // which handler failed.
            additionalInfo.Add("ClassName", CLASS_NAME);
            // MethodName is the value of the caller's METHOD_NAME local.
            additionalInfo.Add("MethodName", MethodName);

			// The form is passed as owner, so the display has a parent window.
			ExceptionPublisher.Display(this, "Exception Display", ex, additionalInfo);
			
			// store the exception in the database
			ExceptionPublisher.Publish(ex, additionalInfo);
		}
		catch
		{
			// ignore exception
		}
	}
    # endregion

    #region "Windows Form Designer generated code"

    /// <summary>
    /// The components container releases the binding sources and the error provider. base.Dispose
    /// releases the child controls.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
        // The container is null only if InitializeComponent never ran, and the check skips it
        // then.
        if (disposing && components != null)
        {
            components.Dispose();
        }
        // This runs for both the disposing and the finalizer path.
        base.Dispose(disposing);
    }

    //NOTE: The following procedure is required by the Windows Form Designer
    //It can be modified using the Windows Form Designer.  
    //Do not modify it using the code editor.
    [System.Diagnostics.DebuggerStepThrough()]
    private void InitializeComponent()
    {
            this.components = new System.ComponentModel.Container();
            this.CustomerIDLabel = new System.Windows.Forms.Label();
            this.CustomerIDTextBox = new System.Windows.Forms.TextBox();
            this.CompanyNameLabel = new System.Windows.Forms.Label();
            this.CompanyNameTextBox = new System.Windows.Forms.TextBox();
            this.ContactNameLabel = new System.Windows.Forms.Label();
            this.ContactNameTextBox = new System.Windows.Forms.TextBox();
            this.ContactTitleLabel = new System.Windows.Forms.Label();
            this.ContactTitleTextBox = new System.Windows.Forms.TextBox();
            this.AddressLabel = new System.Windows.Forms.Label();
            this.AddressTextBox = new System.Windows.Forms.TextBox();
            this.CityLabel = new System.Windows.Forms.Label();
            this.CityTextBox = new System.Windows.Forms.TextBox();
            this.RegionLabel = new System.Windows.Forms.Label();
            this.RegionTextBox = new System.Windows.Forms.TextBox();
            this.PostalCodeLabel = new System.Windows.Forms.Label();
            this.PostalCodeTextBox = new System.Windows.Forms.TextBox();
            this.CountryLabel = new System.Windows.Forms.Label();
            this.CountryTextBox = new System.Windows.Forms.TextBox();
            this.PhoneLabel = new System.Windows.Forms.Label();
            this.PhoneTextBox = new System.Windows.Forms.TextBox();
            this.FaxLabel = new System.Windows.Forms.Label();
            this.FaxTextBox = new System.Windows.Forms.TextBox();
            this.OrdersOrderIDDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.OrdersCustomerIDDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.OrdersEmployeeIDDataGridViewComboBoxColumn = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.OrdersEmployeeIDBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.OrdersOrderDateDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.OrdersRequiredDateDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.OrdersShippedDateDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.OrdersShipViaDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.OrdersFreightDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.OrdersShipNameDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.OrdersShipAddressDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.OrdersShipCityDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.OrdersShipRegionDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.OrdersShipPostalCodeDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.OrdersShipCountryDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.tabOrders = new System.Windows.Forms.TabPage();
            this.OrdersGridView = new System.Windows.Forms.DataGridView();
            this.BLCustomersOrdersBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.BLCustomersBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.ChildrenTabControl = new System.Windows.Forms.TabControl();
            this.GroupBox1 = new System.Windows.Forms.GroupBox();
            this.btnExportXML = new System.Windows.Forms.Button();
            this.btnExportToWord = new System.Windows.Forms.Button();
            this.btnExportTab = new System.Windows.Forms.Button();
            this.btnExportXLtable = new System.Windows.Forms.Button();
            this.btnExportCSV = new System.Windows.Forms.Button();
            this.btnExportPivotTable = new System.Windows.Forms.Button();
            this.GroupBox2 = new System.Windows.Forms.GroupBox();
            this.btnAdd = new System.Windows.Forms.Button();
            this.btnDelete = new System.Windows.Forms.Button();
            this.btnLast = new System.Windows.Forms.Button();
            this.btnFirst = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnSave = new System.Windows.Forms.Button();
            this.btnPrevious = new System.Windows.Forms.Button();
            this.btnNext = new System.Windows.Forms.Button();
            this.SaveDialog = new System.Windows.Forms.SaveFileDialog();
            this.optCurrentREcord = new System.Windows.Forms.RadioButton();
            this.optCurrentDataset = new System.Windows.Forms.RadioButton();
            this.ErrorProvider1 = new System.Windows.Forms.ErrorProvider(this.components);
            this.SplitContainer1 = new System.Windows.Forms.SplitContainer();
            ((System.ComponentModel.ISupportInitialize)(this.OrdersEmployeeIDBindingSource)).BeginInit();
            this.tabOrders.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.OrdersGridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.BLCustomersOrdersBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.BLCustomersOrdersBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.BLCustomersBindingSource)).BeginInit();
            this.ChildrenTabControl.SuspendLayout();
            this.GroupBox1.SuspendLayout();
            this.GroupBox2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ErrorProvider1)).BeginInit();
            this.SplitContainer1.Panel1.SuspendLayout();
            this.SplitContainer1.Panel2.SuspendLayout();
            this.SplitContainer1.SuspendLayout();
            this.SuspendLayout();
            // 
            // CustomerIDLabel
            // 
            this.CustomerIDLabel.AutoSize = true;
            this.CustomerIDLabel.Location = new System.Drawing.Point(7, 38);
            this.CustomerIDLabel.Name = "CustomerIDLabel";
            this.CustomerIDLabel.Size = new System.Drawing.Size(140, 13);
            this.CustomerIDLabel.TabIndex = 1;
            this.CustomerIDLabel.Text = "Customer ID";
            // 
            // CustomerIDTextBox
            // 
            this.CustomerIDTextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.BLCustomersBindingSource, "CustomerID", true));
            this.CustomerIDTextBox.Location = new System.Drawing.Point(129, 38);
            this.CustomerIDTextBox.Name = "CustomerIDTextBox";
            this.CustomerIDTextBox.Size = new System.Drawing.Size(240, 20);
            this.CustomerIDTextBox.TabIndex = 2;
            // 
            // CompanyNameLabel
            // 
            this.CompanyNameLabel.AutoSize = true;
            this.CompanyNameLabel.Location = new System.Drawing.Point(7, 66);
            this.CompanyNameLabel.Name = "CompanyNameLabel";
            this.CompanyNameLabel.Size = new System.Drawing.Size(140, 13);
            this.CompanyNameLabel.TabIndex = 2;
            this.CompanyNameLabel.Text = "Company Name";
            // 
            // CompanyNameTextBox
            // 
            this.CompanyNameTextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.BLCustomersBindingSource, "CompanyName", true));
            this.CompanyNameTextBox.Location = new System.Drawing.Point(129, 66);
            this.CompanyNameTextBox.Name = "CompanyNameTextBox";
            this.CompanyNameTextBox.Size = new System.Drawing.Size(240, 20);
            this.CompanyNameTextBox.TabIndex = 3;
            // 
            // ContactNameLabel
            // 
            this.ContactNameLabel.AutoSize = true;
            this.ContactNameLabel.Location = new System.Drawing.Point(7, 94);
            this.ContactNameLabel.Name = "ContactNameLabel";
            this.ContactNameLabel.Size = new System.Drawing.Size(140, 13);
            this.ContactNameLabel.TabIndex = 3;
            this.ContactNameLabel.Text = "Contact Name";
            // 
            // ContactNameTextBox
            // 
            this.ContactNameTextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.BLCustomersBindingSource, "ContactName", true));
            this.ContactNameTextBox.Location = new System.Drawing.Point(129, 94);
            this.ContactNameTextBox.Name = "ContactNameTextBox";
            this.ContactNameTextBox.Size = new System.Drawing.Size(240, 20);
            this.ContactNameTextBox.TabIndex = 4;
            // 
            // ContactTitleLabel
            // 
            this.ContactTitleLabel.AutoSize = true;
            this.ContactTitleLabel.Location = new System.Drawing.Point(7, 122);
            this.ContactTitleLabel.Name = "ContactTitleLabel";
            this.ContactTitleLabel.Size = new System.Drawing.Size(140, 13);
            this.ContactTitleLabel.TabIndex = 4;
            this.ContactTitleLabel.Text = "Contact Title";
            // 
            // ContactTitleTextBox
            // 
            this.ContactTitleTextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.BLCustomersBindingSource, "ContactTitle", true));
            this.ContactTitleTextBox.Location = new System.Drawing.Point(129, 122);
            this.ContactTitleTextBox.Name = "ContactTitleTextBox";
            this.ContactTitleTextBox.Size = new System.Drawing.Size(240, 20);
            this.ContactTitleTextBox.TabIndex = 5;
            // 
            // AddressLabel
            // 
            this.AddressLabel.AutoSize = true;
            this.AddressLabel.Location = new System.Drawing.Point(7, 150);
            this.AddressLabel.Name = "AddressLabel";
            this.AddressLabel.Size = new System.Drawing.Size(140, 13);
            this.AddressLabel.TabIndex = 5;
            this.AddressLabel.Text = "Address";
            // 
            // AddressTextBox
            // 
            this.AddressTextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.BLCustomersBindingSource, "Address", true));
            this.AddressTextBox.Location = new System.Drawing.Point(129, 150);
            this.AddressTextBox.Name = "AddressTextBox";
            this.AddressTextBox.Size = new System.Drawing.Size(240, 20);
            this.AddressTextBox.TabIndex = 6;
            // 
            // CityLabel
            // 
            this.CityLabel.AutoSize = true;
            this.CityLabel.Location = new System.Drawing.Point(7, 178);
            this.CityLabel.Name = "CityLabel";
            this.CityLabel.Size = new System.Drawing.Size(140, 13);
            this.CityLabel.TabIndex = 6;
            this.CityLabel.Text = "City";
            // 
            // CityTextBox
            // 
            this.CityTextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.BLCustomersBindingSource, "City", true));
            this.CityTextBox.Location = new System.Drawing.Point(129, 178);
            this.CityTextBox.Name = "CityTextBox";
            this.CityTextBox.Size = new System.Drawing.Size(240, 20);
            this.CityTextBox.TabIndex = 7;
            // 
            // RegionLabel
            // 
            this.RegionLabel.AutoSize = true;
            this.RegionLabel.Location = new System.Drawing.Point(7, 206);
            this.RegionLabel.Name = "RegionLabel";
            this.RegionLabel.Size = new System.Drawing.Size(140, 13);
            this.RegionLabel.TabIndex = 7;
            this.RegionLabel.Text = "Region";
            // 
            // RegionTextBox
            // 
            this.RegionTextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.BLCustomersBindingSource, "Region", true));
            this.RegionTextBox.Location = new System.Drawing.Point(129, 206);
            this.RegionTextBox.Name = "RegionTextBox";
            this.RegionTextBox.Size = new System.Drawing.Size(240, 20);
            this.RegionTextBox.TabIndex = 8;
            // 
            // PostalCodeLabel
            // 
            this.PostalCodeLabel.AutoSize = true;
            this.PostalCodeLabel.Location = new System.Drawing.Point(7, 234);
            this.PostalCodeLabel.Name = "PostalCodeLabel";
            this.PostalCodeLabel.Size = new System.Drawing.Size(140, 13);
            this.PostalCodeLabel.TabIndex = 8;
            this.PostalCodeLabel.Text = "Postal Code";
            // 
            // PostalCodeTextBox
            // 
            this.PostalCodeTextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.BLCustomersBindingSource, "PostalCode", true));
            this.PostalCodeTextBox.Location = new System.Drawing.Point(129, 234);
            this.PostalCodeTextBox.Name = "PostalCodeTextBox";
            this.PostalCodeTextBox.Size = new System.Drawing.Size(240, 20);
            this.PostalCodeTextBox.TabIndex = 9;
            // 
            // CountryLabel
            // 
            this.CountryLabel.AutoSize = true;
            this.CountryLabel.Location = new System.Drawing.Point(7, 262);
            this.CountryLabel.Name = "CountryLabel";
            this.CountryLabel.Size = new System.Drawing.Size(140, 13);
            this.CountryLabel.TabIndex = 9;
            this.CountryLabel.Text = "Country";
            // 
            // CountryTextBox
            // 
            this.CountryTextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.BLCustomersBindingSource, "Country", true));
            this.CountryTextBox.Location = new System.Drawing.Point(129, 262);
            this.CountryTextBox.Name = "CountryTextBox";
            this.CountryTextBox.Size = new System.Drawing.Size(240, 20);
            this.CountryTextBox.TabIndex = 10;
            // 
            // PhoneLabel
            // 
            this.PhoneLabel.AutoSize = true;
            this.PhoneLabel.Location = new System.Drawing.Point(7, 290);
            this.PhoneLabel.Name = "PhoneLabel";
            this.PhoneLabel.Size = new System.Drawing.Size(140, 13);
            this.PhoneLabel.TabIndex = 10;
            this.PhoneLabel.Text = "Phone";
            // 
            // PhoneTextBox
            // 
            this.PhoneTextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.BLCustomersBindingSource, "Phone", true));
            this.PhoneTextBox.Location = new System.Drawing.Point(129, 290);
            this.PhoneTextBox.Name = "PhoneTextBox";
            this.PhoneTextBox.Size = new System.Drawing.Size(240, 20);
            this.PhoneTextBox.TabIndex = 11;
            // 
            // FaxLabel
            // 
            this.FaxLabel.AutoSize = true;
            this.FaxLabel.Location = new System.Drawing.Point(7, 318);
            this.FaxLabel.Name = "FaxLabel";
            this.FaxLabel.Size = new System.Drawing.Size(140, 13);
            this.FaxLabel.TabIndex = 11;
            this.FaxLabel.Text = "Fax";
            // 
            // FaxTextBox
            // 
            this.FaxTextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.BLCustomersBindingSource, "Fax", true));
            this.FaxTextBox.Location = new System.Drawing.Point(129, 318);
            this.FaxTextBox.Name = "FaxTextBox";
            this.FaxTextBox.Size = new System.Drawing.Size(240, 20);
            this.FaxTextBox.TabIndex = 12;
            // 
            // OrdersOrderIDDataGridViewTextBoxColumn
            // 
            this.OrdersOrderIDDataGridViewTextBoxColumn.DataPropertyName = "OrderID";
            this.OrdersOrderIDDataGridViewTextBoxColumn.HeaderText = "Order ID";
            this.OrdersOrderIDDataGridViewTextBoxColumn.Name = "OrdersOrderIDDataGridViewTextBoxColumn";
            // 
            // OrdersCustomerIDDataGridViewTextBoxColumn
            // 
            this.OrdersCustomerIDDataGridViewTextBoxColumn.DataPropertyName = "CustomerID";
            this.OrdersCustomerIDDataGridViewTextBoxColumn.HeaderText = "Customer ID";
            this.OrdersCustomerIDDataGridViewTextBoxColumn.Name = "OrdersCustomerIDDataGridViewTextBoxColumn";
            // 
            // OrdersEmployeeIDDataGridViewComboBoxColumn
            // 
            this.OrdersEmployeeIDDataGridViewComboBoxColumn.DataPropertyName = "EmployeeID";
            this.OrdersEmployeeIDDataGridViewComboBoxColumn.HeaderText = "EmployeeID";
            this.OrdersEmployeeIDDataGridViewComboBoxColumn.Name = "OrdersEmployeeIDDataGridViewComboBoxColumn";
            this.OrdersEmployeeIDDataGridViewComboBoxColumn.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.OrdersEmployeeIDDataGridViewComboBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            // 
            // OrdersOrderDateDataGridViewTextBoxColumn
            // 
            this.OrdersOrderDateDataGridViewTextBoxColumn.DataPropertyName = "OrderDate";
            this.OrdersOrderDateDataGridViewTextBoxColumn.HeaderText = "Order Date";
            this.OrdersOrderDateDataGridViewTextBoxColumn.Name = "OrdersOrderDateDataGridViewTextBoxColumn";
            // 
            // OrdersRequiredDateDataGridViewTextBoxColumn
            // 
            this.OrdersRequiredDateDataGridViewTextBoxColumn.DataPropertyName = "RequiredDate";
            this.OrdersRequiredDateDataGridViewTextBoxColumn.HeaderText = "Required Date";
            this.OrdersRequiredDateDataGridViewTextBoxColumn.Name = "OrdersRequiredDateDataGridViewTextBoxColumn";
            // 
            // OrdersShippedDateDataGridViewTextBoxColumn
            // 
            this.OrdersShippedDateDataGridViewTextBoxColumn.DataPropertyName = "ShippedDate";
            this.OrdersShippedDateDataGridViewTextBoxColumn.HeaderText = "Shipped Date";
            this.OrdersShippedDateDataGridViewTextBoxColumn.Name = "OrdersShippedDateDataGridViewTextBoxColumn";
            // 
            // OrdersShipViaDataGridViewTextBoxColumn
            // 
            this.OrdersShipViaDataGridViewTextBoxColumn.DataPropertyName = "ShipVia";
            this.OrdersShipViaDataGridViewTextBoxColumn.HeaderText = "Ship Via";
            this.OrdersShipViaDataGridViewTextBoxColumn.Name = "OrdersShipViaDataGridViewTextBoxColumn";
            // 
            // OrdersFreightDataGridViewTextBoxColumn
            // 
            this.OrdersFreightDataGridViewTextBoxColumn.DataPropertyName = "Freight";
            this.OrdersFreightDataGridViewTextBoxColumn.HeaderText = "Freight";
            this.OrdersFreightDataGridViewTextBoxColumn.Name = "OrdersFreightDataGridViewTextBoxColumn";
            // 
            // OrdersShipNameDataGridViewTextBoxColumn
            // 
            this.OrdersShipNameDataGridViewTextBoxColumn.DataPropertyName = "ShipName";
            this.OrdersShipNameDataGridViewTextBoxColumn.HeaderText = "Ship Name";
            this.OrdersShipNameDataGridViewTextBoxColumn.Name = "OrdersShipNameDataGridViewTextBoxColumn";
            // 
            // OrdersShipAddressDataGridViewTextBoxColumn
            // 
            this.OrdersShipAddressDataGridViewTextBoxColumn.DataPropertyName = "ShipAddress";
            this.OrdersShipAddressDataGridViewTextBoxColumn.HeaderText = "Ship Address";
            this.OrdersShipAddressDataGridViewTextBoxColumn.Name = "OrdersShipAddressDataGridViewTextBoxColumn";
            // 
            // OrdersShipCityDataGridViewTextBoxColumn
            // 
            this.OrdersShipCityDataGridViewTextBoxColumn.DataPropertyName = "ShipCity";
            this.OrdersShipCityDataGridViewTextBoxColumn.HeaderText = "Ship City";
            this.OrdersShipCityDataGridViewTextBoxColumn.Name = "OrdersShipCityDataGridViewTextBoxColumn";
            // 
            // OrdersShipRegionDataGridViewTextBoxColumn
            // 
            this.OrdersShipRegionDataGridViewTextBoxColumn.DataPropertyName = "ShipRegion";
            this.OrdersShipRegionDataGridViewTextBoxColumn.HeaderText = "Ship Region";
            this.OrdersShipRegionDataGridViewTextBoxColumn.Name = "OrdersShipRegionDataGridViewTextBoxColumn";
            // 
            // OrdersShipPostalCodeDataGridViewTextBoxColumn
            // 
            this.OrdersShipPostalCodeDataGridViewTextBoxColumn.DataPropertyName = "ShipPostalCode";
            this.OrdersShipPostalCodeDataGridViewTextBoxColumn.HeaderText = "Ship Postal Code";
            this.OrdersShipPostalCodeDataGridViewTextBoxColumn.Name = "OrdersShipPostalCodeDataGridViewTextBoxColumn";
            // 
            // OrdersShipCountryDataGridViewTextBoxColumn
            // 
            this.OrdersShipCountryDataGridViewTextBoxColumn.DataPropertyName = "ShipCountry";
            this.OrdersShipCountryDataGridViewTextBoxColumn.HeaderText = "Ship Country";
            this.OrdersShipCountryDataGridViewTextBoxColumn.Name = "OrdersShipCountryDataGridViewTextBoxColumn";
            // 
            // tabOrders
            // 
            this.tabOrders.Controls.Add(this.OrdersGridView);
            this.tabOrders.Location = new System.Drawing.Point(4, 22);
            this.tabOrders.Name = "tabOrders";
            this.tabOrders.Padding = new System.Windows.Forms.Padding(3);
            this.tabOrders.Size = new System.Drawing.Size(527, 480);
            this.tabOrders.TabIndex = 0;
            this.tabOrders.Text = "Orders";
            this.tabOrders.UseVisualStyleBackColor = true;
            // 
            // OrdersGridView
            // 
            this.OrdersGridView.AutoGenerateColumns = false;
            this.OrdersGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.OrdersGridView.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.OrdersOrderIDDataGridViewTextBoxColumn,
            this.OrdersCustomerIDDataGridViewTextBoxColumn,
            this.OrdersEmployeeIDDataGridViewComboBoxColumn,
            this.OrdersOrderDateDataGridViewTextBoxColumn,
            this.OrdersRequiredDateDataGridViewTextBoxColumn,
            this.OrdersShippedDateDataGridViewTextBoxColumn,
            this.OrdersShipViaDataGridViewTextBoxColumn,
            this.OrdersFreightDataGridViewTextBoxColumn,
            this.OrdersShipNameDataGridViewTextBoxColumn,
            this.OrdersShipAddressDataGridViewTextBoxColumn,
            this.OrdersShipCityDataGridViewTextBoxColumn,
            this.OrdersShipRegionDataGridViewTextBoxColumn,
            this.OrdersShipPostalCodeDataGridViewTextBoxColumn,
            this.OrdersShipCountryDataGridViewTextBoxColumn});
            this.OrdersGridView.DataSource = this.BLCustomersOrdersBindingSource;
            this.OrdersGridView.Dock = System.Windows.Forms.DockStyle.Fill;
            this.OrdersGridView.Location = new System.Drawing.Point(0, 0);
            this.OrdersGridView.Name = "OrdersGridView";
            this.OrdersGridView.Size = new System.Drawing.Size(351, 461);
            this.OrdersGridView.TabIndex = 0;
            this.OrdersGridView.DataError += new System.Windows.Forms.DataGridViewDataErrorEventHandler(this.OrdersGridView_DataError);
            // 
            // ChildrenTabControl
            // 
            this.ChildrenTabControl.Controls.Add(this.tabOrders);
            this.ChildrenTabControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ChildrenTabControl.Location = new System.Drawing.Point(0, 0);
            this.ChildrenTabControl.Name = "ChildrenTabControl";
            this.ChildrenTabControl.SelectedIndex = 0;
            this.ChildrenTabControl.Size = new System.Drawing.Size(535, 506);
            this.ChildrenTabControl.TabIndex = 0;
            // 
            // GroupBox1
            // 
            this.GroupBox1.Controls.Add(this.btnExportXML);
            this.GroupBox1.Controls.Add(this.btnExportToWord);
            this.GroupBox1.Controls.Add(this.btnExportTab);
            this.GroupBox1.Controls.Add(this.btnExportXLtable);
            this.GroupBox1.Controls.Add(this.btnExportCSV);
            this.GroupBox1.Controls.Add(this.btnExportPivotTable);
            this.GroupBox1.Controls.Add(this.optCurrentDataset);
            this.GroupBox1.Controls.Add(this.optCurrentREcord);
            this.GroupBox1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.GroupBox1.Location = new System.Drawing.Point(0, 434);
            this.GroupBox1.Name = "GroupBox1";
            this.GroupBox1.Size = new System.Drawing.Size(463, 72);
            this.GroupBox1.TabIndex = 24;
            this.GroupBox1.TabStop = false;
            this.GroupBox1.Text = "Export ";
            // 
            // btnExportXML
            // 
            this.btnExportXML.Location = new System.Drawing.Point(215, 45);
            this.btnExportXML.Name = "btnExportXML";
            this.btnExportXML.Size = new System.Drawing.Size(100, 20);
            this.btnExportXML.TabIndex = 13;
            this.btnExportXML.Text = "XML File";
            this.btnExportXML.UseVisualStyleBackColor = false;
            this.btnExportXML.Click += new System.EventHandler(this.btnExportXML_Click);
            // 
            // btnExportToWord
            // 
            this.btnExportToWord.Location = new System.Drawing.Point(3, 22);
            this.btnExportToWord.Name = "btnExportToWord";
            this.btnExportToWord.Size = new System.Drawing.Size(100, 20);
            this.btnExportToWord.TabIndex = 9;
            this.btnExportToWord.Text = "Word Table";
            this.btnExportToWord.UseVisualStyleBackColor = false;
            this.btnExportToWord.Click += new System.EventHandler(this.btnExportToWord_Click);
            // 
            // btnExportTab
            // 
            this.btnExportTab.Location = new System.Drawing.Point(4, 45);
            this.btnExportTab.Name = "btnExportTab";
            this.btnExportTab.Size = new System.Drawing.Size(100, 20);
            this.btnExportTab.TabIndex = 5;
            this.btnExportTab.Text = "Tab Delimited";
            this.btnExportTab.UseVisualStyleBackColor = false;
            this.btnExportTab.Click += new System.EventHandler(this.btnExportTab_Click);
            // 
            // btnExportXLtable
            // 
            this.btnExportXLtable.Location = new System.Drawing.Point(109, 22);
            this.btnExportXLtable.Name = "btnExportXLtable";
            this.btnExportXLtable.Size = new System.Drawing.Size(100, 20);
            this.btnExportXLtable.TabIndex = 8;
            this.btnExportXLtable.Text = "Excel Table";
            this.btnExportXLtable.UseVisualStyleBackColor = false;
            this.btnExportXLtable.Click += new System.EventHandler(this.btnExportXLtable_Click);
            // 
            // btnExportCSV
            // 
            this.btnExportCSV.Location = new System.Drawing.Point(109, 45);
            this.btnExportCSV.Name = "btnExportCSV";
            this.btnExportCSV.Size = new System.Drawing.Size(100, 20);
            this.btnExportCSV.TabIndex = 6;
            this.btnExportCSV.Text = "Comma Delimited";
            this.btnExportCSV.UseVisualStyleBackColor = false;
            this.btnExportCSV.Click += new System.EventHandler(this.btnExportCSV_Click);
            // 
            // btnExportPivotTable
            // 
            this.btnExportPivotTable.Location = new System.Drawing.Point(215, 22);
            this.btnExportPivotTable.Name = "btnExportPivotTable";
            this.btnExportPivotTable.Size = new System.Drawing.Size(100, 20);
            this.btnExportPivotTable.TabIndex = 7;
            this.btnExportPivotTable.Text = "Excel Pivot";
            this.btnExportPivotTable.UseVisualStyleBackColor = false;
            this.btnExportPivotTable.Click += new System.EventHandler(this.btnExportPivotTable_Click);
            // 
            // GroupBox2
            // 
            this.GroupBox2.Controls.Add(this.btnAdd);
            this.GroupBox2.Controls.Add(this.btnDelete);
            this.GroupBox2.Controls.Add(this.btnLast);
            this.GroupBox2.Controls.Add(this.btnFirst);
            this.GroupBox2.Controls.Add(this.btnCancel);
            this.GroupBox2.Controls.Add(this.btnSave);
            this.GroupBox2.Controls.Add(this.btnPrevious);
            this.GroupBox2.Controls.Add(this.btnNext);
            this.GroupBox2.Dock = System.Windows.Forms.DockStyle.Top;
            this.GroupBox2.Location = new System.Drawing.Point(0, 0);
            this.GroupBox2.Name = "GroupBox2";
            this.GroupBox2.Size = new System.Drawing.Size(463, 32);
            this.GroupBox2.TabIndex = 25;
            this.GroupBox2.TabStop = false;
            // 
            // btnAdd
            // 
            this.btnAdd.Location = new System.Drawing.Point(285, 9);
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.Size = new System.Drawing.Size(49, 20);
            this.btnAdd.TabIndex = 7;
            this.btnAdd.Text = "Add";
            this.btnAdd.UseVisualStyleBackColor = false;
            this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
            // 
            // btnDelete
            // 
            this.btnDelete.Location = new System.Drawing.Point(340, 9);
            this.btnDelete.Name = "btnDelete";
            this.btnDelete.Size = new System.Drawing.Size(49, 20);
            this.btnDelete.TabIndex = 6;
            this.btnDelete.Text = "Delete";
            this.btnDelete.UseVisualStyleBackColor = false;
            this.btnDelete.Click += new System.EventHandler(this.btnDelete_Click);
            // 
            // btnLast
            // 
            this.btnLast.Location = new System.Drawing.Point(175, 9);
            this.btnLast.Name = "btnLast";
            this.btnLast.Size = new System.Drawing.Size(49, 20);
            this.btnLast.TabIndex = 5;
            this.btnLast.Text = ">>";
            this.btnLast.UseVisualStyleBackColor = false;
            this.btnLast.Click += new System.EventHandler(this.btnLast_Click);
            // 
            // btnFirst
            // 
            this.btnFirst.Location = new System.Drawing.Point(10, 9);
            this.btnFirst.Name = "btnFirst";
            this.btnFirst.Size = new System.Drawing.Size(49, 20);
            this.btnFirst.TabIndex = 4;
            this.btnFirst.Text = "<<";
            this.btnFirst.UseVisualStyleBackColor = false;
            this.btnFirst.Click += new System.EventHandler(this.btnFirst_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.Location = new System.Drawing.Point(395, 9);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(49, 20);
            this.btnCancel.TabIndex = 3;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.UseVisualStyleBackColor = false;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnSave
            // 
            this.btnSave.Location = new System.Drawing.Point(230, 9);
            this.btnSave.Name = "btnSave";
            this.btnSave.Size = new System.Drawing.Size(49, 20);
            this.btnSave.TabIndex = 2;
            this.btnSave.Text = "Save";
            this.btnSave.UseVisualStyleBackColor = false;
            this.btnSave.Click += new System.EventHandler(this.btnSave_Click);
            // 
            // btnPrevious
            // 
            this.btnPrevious.Location = new System.Drawing.Point(120, 9);
            this.btnPrevious.Name = "btnPrevious";
            this.btnPrevious.Size = new System.Drawing.Size(49, 20);
            this.btnPrevious.TabIndex = 1;
            this.btnPrevious.Text = "<";
            this.btnPrevious.UseVisualStyleBackColor = false;
            this.btnPrevious.Click += new System.EventHandler(this.btnPrevious_Click);
            // 
            // btnNext
            // 
            this.btnNext.Location = new System.Drawing.Point(65, 9);
            this.btnNext.Name = "btnNext";
            this.btnNext.Size = new System.Drawing.Size(49, 20);
            this.btnNext.TabIndex = 0;
            this.btnNext.Text = ">";
            this.btnNext.UseVisualStyleBackColor = false;
            this.btnNext.Click += new System.EventHandler(this.btnNext_Click);
            // 
            // optCurrentREcord
            // 
            this.optCurrentREcord.AutoSize = true;
            this.optCurrentREcord.Checked = true;
            this.optCurrentREcord.Location = new System.Drawing.Point(320, 22);
            this.optCurrentREcord.Name = "optCurrentREcord";
            this.optCurrentREcord.Size = new System.Drawing.Size(130, 17);
            this.optCurrentREcord.TabIndex = 11;
            this.optCurrentREcord.TabStop = true;
            this.optCurrentREcord.Text = "Export Current Record";
            this.optCurrentREcord.UseVisualStyleBackColor = true;
            // 
            // optCurrentDataset
            // 
            this.optCurrentDataset.AutoSize = true;
            this.optCurrentDataset.Location = new System.Drawing.Point(322, 49);
            this.optCurrentDataset.Name = "optCurrentDataset";
            this.optCurrentDataset.Size = new System.Drawing.Size(132, 17);
            this.optCurrentDataset.TabIndex = 12;
            this.optCurrentDataset.Text = "Export Current Dataset";
            this.optCurrentDataset.UseVisualStyleBackColor = true;
            // 
            // ErrorProvider1
            // 
            this.ErrorProvider1.ContainerControl = this;
            this.ErrorProvider1.DataSource = this.BLCustomersBindingSource.DataSource;
            // 
            // SplitContainer1
            // 
            this.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.SplitContainer1.Location = new System.Drawing.Point(0, 25);
            this.SplitContainer1.Name = "SplitContainer1";
            // 
            // SplitContainer1.Panel1
            // 
            this.SplitContainer1.Panel1.Controls.Add(this.CompanyNameTextBox);
            this.SplitContainer1.Panel1.Controls.Add(this.GroupBox2);
            this.SplitContainer1.Panel1.Controls.Add(this.GroupBox1);
            this.SplitContainer1.Panel1.Controls.Add(this.FaxTextBox);
            this.SplitContainer1.Panel1.Controls.Add(this.FaxLabel);
            this.SplitContainer1.Panel1.Controls.Add(this.PhoneTextBox);
            this.SplitContainer1.Panel1.Controls.Add(this.PhoneLabel);
            this.SplitContainer1.Panel1.Controls.Add(this.CountryTextBox);
            this.SplitContainer1.Panel1.Controls.Add(this.CountryLabel);
            this.SplitContainer1.Panel1.Controls.Add(this.PostalCodeTextBox);
            this.SplitContainer1.Panel1.Controls.Add(this.PostalCodeLabel);
            this.SplitContainer1.Panel1.Controls.Add(this.RegionTextBox);
            this.SplitContainer1.Panel1.Controls.Add(this.RegionLabel);
            this.SplitContainer1.Panel1.Controls.Add(this.CityTextBox);
            this.SplitContainer1.Panel1.Controls.Add(this.CityLabel);
            this.SplitContainer1.Panel1.Controls.Add(this.AddressTextBox);
            this.SplitContainer1.Panel1.Controls.Add(this.AddressLabel);
            this.SplitContainer1.Panel1.Controls.Add(this.ContactTitleTextBox);
            this.SplitContainer1.Panel1.Controls.Add(this.ContactTitleLabel);
            this.SplitContainer1.Panel1.Controls.Add(this.ContactNameTextBox);
            this.SplitContainer1.Panel1.Controls.Add(this.ContactNameLabel);
            this.SplitContainer1.Panel1.Controls.Add(this.CompanyNameLabel);
            this.SplitContainer1.Panel1.Controls.Add(this.CustomerIDTextBox);
            this.SplitContainer1.Panel1.Controls.Add(this.CustomerIDLabel);
            // 
            // SplitContainer1.Panel2
            // 
            this.SplitContainer1.Panel2.Controls.Add(this.ChildrenTabControl);
            this.SplitContainer1.Size = new System.Drawing.Size(731, 461);
            this.SplitContainer1.SplitterDistance = 376;
            this.SplitContainer1.TabIndex = 24;
            // 
            // CustomersDataEntryForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(902, 600);
            this.Controls.Add(this.SplitContainer1);
            this.Name = "CustomersDataEntryForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Data Entry Form";
            this.Load += new System.EventHandler(this.CustomersDataEntryForm_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.CustomersDataEntryForm_FormClosing);
            ((System.ComponentModel.ISupportInitialize)(this.OrdersEmployeeIDBindingSource)).EndInit();
            this.tabOrders.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.OrdersGridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.BLCustomersOrdersBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.BLCustomersBindingSource)).EndInit();
            this.ChildrenTabControl.ResumeLayout(false);
            this.GroupBox1.ResumeLayout(false);
            this.GroupBox1.PerformLayout();
            this.GroupBox2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ErrorProvider1)).EndInit();
            this.SplitContainer1.Panel1.ResumeLayout(false);
            this.SplitContainer1.Panel1.PerformLayout();
            this.SplitContainer1.Panel2.ResumeLayout(false);
            this.SplitContainer1.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

    }

    #endregion
}

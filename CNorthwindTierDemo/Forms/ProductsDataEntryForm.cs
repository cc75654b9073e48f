/*
 * Shows one product record for viewing or editing through a binding source, lets the user step
 * through the rows of a search result, and exports either the shown record or every row of that
 * result. A caller sets SearchDataSet, RecordNumber and FormMode, then calls EditData or ViewData.
 * The navigation buttons read the next product id from the first table of SearchDataSet, reload it
 * through whichever of those two methods FormMode selects, and only then move RecordNumber.
 * EditData, ViewData, AddRecord and SaveRecord each replace BLProductsObject and rebind it, so the
 * fields, combo boxes and error provider follow the object last assigned. Every event handler
 * catches its exceptions and passes them to PublishException along with its own method name.
 */
using System;
using System.Collections.Specialized;
using System.Windows.Forms;
using FenteDor.Services;

/// <summary>
/// Summary description for ProductsDataEntryForm
/// </summary>
public partial class ProductsDataEntryForm : Form
{
    // Define the name of the class 
    private const string CLASS_NAME = nameof(ProductsDataEntryForm);  //Assumes C#6.0!
    
    /// <summary>
    /// The business object currently bound to the controls. It stays null until EditData, ViewData
    /// or AddRecord runs, and FormClosing checks for that before it reads IsDirty.
    /// </summary>
    private BLProducts BLProductsObject;

    /// <summary>
    /// Id of the record loaded by EditData or ViewData. Delete and every "Export Current Record"
    /// export act on this value.
    /// </summary>
    internal int   ProductID;
    /// <summary>
    /// Result set to navigate and export. Its first table must hold an integer ProductID column,
    /// because every navigation and dataset export casts that column to int.
    /// </summary>
    public System.Data.DataSet SearchDataSet;
    /// <summary>
    /// Zero-based index, into the first table's rows, of the record shown. Previous and Next keep
    /// it between 0 and Count - 1.
    /// </summary>
    public int     RecordNumber;
    /// <summary>
    /// "Edit" makes navigation load records with EditData. Any other value, null included, loads
    /// them read-only with ViewData.
    /// </summary>
    public string  FormMode;
    
    
    public ProductsDataEntryForm()
    {
        // Builds the controls, names the form with CLASS_NAME and wires the Load and FormClosing
        // handlers.
        InitializeComponent();
    }
    
    private void ProductsDataEntryForm_Load(object sender, EventArgs e)
    {
        // Define the name of the method 
        string MethodName = nameof(ProductsDataEntryForm_Load); //Assumes C#6.0!
        try
        {
            // Points the error provider at the binding source itself rather than at its current
            // data source, so validation errors follow whichever object is bound later.
            ErrorProvider1.DataSource = BLProductsBindingSource;
            //Code to setup the SupplierIDComboBox DropDownList
        var SupplierIDList = SuppliersList.GetList();
        // The list items expose Key and Value members. The user sees Value, while Key is the
        // supplier id stored on the product.
        SupplierIDComboBox.DataSource = SupplierIDList;
        SupplierIDComboBox.DisplayMember = "Value";
        SupplierIDComboBox.ValueMember = "Key";
        // The designer bound the combo's Text to SupplierID. Clearing that binding leaves
        // SelectedValue as the only link, so the id is matched against Key instead of against the
        // displayed text.
        SupplierIDComboBox.DataBindings.Clear();
        SupplierIDComboBox.DataBindings.Add("SelectedValue", BLProductsBindingSource, "SupplierID");
            //Code to setup the CategoryIDComboBox DropDownList
        var CategoryIDList = CategoriesList.GetList();
        // Same setup as the supplier list: Value is displayed, and Key is bound to CategoryID
        // through SelectedValue.
        CategoryIDComboBox.DataSource = CategoryIDList;
        CategoryIDComboBox.DisplayMember = "Value";
        CategoryIDComboBox.ValueMember = "Key";
        CategoryIDComboBox.DataBindings.Clear();
        CategoryIDComboBox.DataBindings.Add("SelectedValue", BLProductsBindingSource, "CategoryID");
       }
        catch (Exception ex)
        {
            PublishException(ex, MethodName);
        }
    }

    private void ProductsDataEntryForm_FormClosing(object sender, FormClosingEventArgs e)
    {
        // Define the name of the method 
        string MethodName = nameof(ProductsDataEntryForm_FormClosing); //Assumes C#6.0!

        try
        {
            // Prompt only when a record is loaded and has unsaved changes. If saving throws, the
            // error is published and the close is cancelled, so the edits stay on the form.
            if (BLProductsObject != null && BLProductsObject.IsDirty)
            {
                var result = MessageBox.Show("The record has been modified. Do you want the save the changes?",
                    "Save", MessageBoxButtons.YesNo);
                if (result == DialogResult.Yes)
                {
                    SaveRecord();
                }
            }
        }
        catch (Exception ex)
        {
            PublishException(ex, MethodName);
            e.Cancel = true;
        }
    }

    protected void btnPrevious_Click(Object sender, EventArgs e)
    {
        // Define the name of the method 
        string MethodName = nameof(btnPrevious_Click); //Assumes C#6.0!

        try
        {
            // At the first row (RecordNumber 0) the button does nothing.
            if (RecordNumber > 0)
            {
                // The id is read before RecordNumber moves, and RecordNumber is decremented only
                // after the load returns. A load that throws therefore leaves the index on the
                // record still shown.
                var NewID = (int) SearchDataSet.Tables[0].Rows[RecordNumber - 1]["ProductID"];
                if (FormMode == "Edit")
                {
                    EditData(NewID);
                }
                else
                {
                    ViewData(NewID);
                }
                RecordNumber--;
            }
        }
        catch (Exception ex)
        {
            PublishException(ex, MethodName);
        }
    }

    protected void btnNext_Click(Object sender, EventArgs e)
    {
        // Define the name of the method 
        string MethodName = nameof(btnNext_Click); //Assumes C#6.0!

        try
        {
            // Example: with 5 rows, Count - 1 is 4, so Next moves for RecordNumber 0 to 3 and does
            // nothing at 4.
            if (RecordNumber < SearchDataSet.Tables[0].Rows.Count - 1)
            {
                var NewID = (int) SearchDataSet.Tables[0].Rows[RecordNumber + 1]["ProductID"];
                if (FormMode == "Edit")
                {
                    EditData(NewID);
                }
                else
                {
                    ViewData(NewID);
                }
                RecordNumber++;
            }
        }
        catch (Exception ex)
        {
            PublishException(ex, MethodName);
        }
    }

    protected void btnFirst_Click(Object sender, EventArgs e)
    {
        // Define the name of the method 
        string MethodName = nameof(btnFirst_Click); //Assumes C#6.0!

        try
        {
            // There is no bounds check. With an empty table, Rows[0] throws, the error is
            // published below, and RecordNumber is left unchanged.
            var NewID = (int) SearchDataSet.Tables[0].Rows[0]["ProductID"];
            if (FormMode == "Edit")
            {
                EditData(NewID);
            }
            else
            {
                ViewData(NewID);
            }
            RecordNumber = 0;
        }
        catch (Exception ex)
        {
            PublishException(ex, MethodName);
        }
    }

    protected void btnLast_Click(Object sender, EventArgs e)
    {
        // Define the name of the method 
        string MethodName = nameof(btnLast_Click); //Assumes C#6.0!

        try
        {
            // The last row is at Count - 1. With 3 rows this reads Rows[2] and then sets
            // RecordNumber to 2.
            var NewID = (int) SearchDataSet.Tables[0].Rows[SearchDataSet.Tables[0].Rows.Count - 1]["ProductID"];
            if (FormMode == "Edit")
            {
                EditData(NewID);
            }
            else
            {
                ViewData(NewID);
            }
            RecordNumber = SearchDataSet.Tables[0].Rows.Count - 1;
        }
        catch (Exception ex)
        {
            PublishException(ex, MethodName);
        }
    }

    protected void btnSave_Click(Object sender, EventArgs e)
    {
        // Define the name of the method 
        string MethodName = nameof(btnSave_Click); //Assumes C#6.0!

        try
        {
            SaveRecord();
        }
        catch (Exception ex)
        {
            PublishException(ex, MethodName);
        }
    }

    protected void btnDelete_Click(Object sender, EventArgs e)
    {
        // Define the name of the method 
        string MethodName = nameof(btnDelete_Click); //Assumes C#6.0!

        try
        {
            // Deletes by the ProductID field. Afterwards the form still shows the bound object,
            // because nothing here rebinds it or moves RecordNumber.
            var result = MessageBox.Show("Do you want to delete the current record?", "Delete", MessageBoxButtons.YesNo);
            if (result == DialogResult.Yes)
            {
                BLProducts.DeleteRecord(ProductID);
            }
        }
        catch (Exception ex)
        {
            PublishException(ex, MethodName);
        }
    }

    protected void btnAdd_Click(Object sender, EventArgs e)
    {
        // Define the name of the method 
        string MethodName = nameof(btnAdd_Click); //Assumes C#6.0!

        try
        {
            // Binds a fresh record. ProductID and RecordNumber keep pointing at the previously
            // loaded record.
            AddRecord();
        }
        catch (Exception ex)
        {
            PublishException(ex, MethodName);
        }
    }

    protected void btnCancel_Click(Object sender, EventArgs e)
    {
        // Define the name of the method 
        string MethodName = nameof(btnCancel_Click); //Assumes C#6.0!

        try
        {
            // Rolls the bound object back to its state at the last BeginEdit, which EditData,
            // AddRecord and SaveRecord open. In view mode DisableControls hides this button.
            BLProductsObject.CancelEdit();
        }
        catch (Exception ex)
        {
            PublishException(ex, MethodName);
        }
    }
    protected void SupplierIDComboBox_SelectedIndexChanged(object sender, EventArgs e)
    {
        // Define the name of the method 
        string MethodName = nameof(SupplierIDComboBox_SelectedIndexChanged); //Assumes C#6.0!
        try
        {
            // Copies the selected id into the read-only box. With no selection (a new product)
            // SelectedValue is null and the box is emptied.
            SupplierIDTextBox.Text = Convert.ToString(SupplierIDComboBox.SelectedValue);
        }
        catch (Exception ex)
        {
            PublishException(ex, MethodName);
        }
    }
    protected void CategoryIDComboBox_SelectedIndexChanged(object sender, EventArgs e)
    {
        // Define the name of the method 
        string MethodName = nameof(CategoryIDComboBox_SelectedIndexChanged); //Assumes C#6.0!
        try
        {
            // Copies the selected category id into the read-only box, or clears the box when
            // nothing is selected.
            CategoryIDTextBox.Text = Convert.ToString(CategoryIDComboBox.SelectedValue);
        }
        catch (Exception ex)
        {
            PublishException(ex, MethodName);
        }
    }
    


    /// <summary>
    /// All six export handlers follow one pattern. They fetch an export dataset for either every
    /// row of SearchDataSet or just ProductID, ask for a file name, and then hand both to
    /// ExportManager. The data is fetched before the dialog opens.
    /// </summary>
    protected void btnExportPivotTable_Click(Object sender, EventArgs e)
    {
        // Define the name of the method 
        string MethodName = nameof(btnExportPivotTable_Click); //Assumes C#6.0!

        try
        {
            System.Data.DataSet ExportDataSet;
            
            if (optCurrentDataset.Checked)
            {
                // One slot per row, so slot i holds the id from row i. A row that fails the check
                // keeps the default 0 in its slot.
                var ProductIDList = new int[SearchDataSet.Tables[0].Rows.Count];

                for (var i = 0; i <= (SearchDataSet.Tables[0].Rows.Count - 1); i++)
                {
                    if (SearchDataSet.Tables[0].Rows[i]["ProductID"] != null)
                    {
                        ProductIDList[i] = (int) SearchDataSet.Tables[0].Rows[i]["ProductID"];
                    }
                }
           // Fetches the export rows for the collected ids.
           ExportDataSet = DLProducts.GetExportDataset(ProductIDList);
            }
            else
            {
                // One-element list holding only the record loaded last.
                var ProductIDList = new[] {ProductID};
           ExportDataSet = DLProducts.GetExportDataset(ProductIDList);
            }
            //Create a Pivot Table from the Export Dataset
            SaveDialog.AddExtension = true;
            // With AddExtension set, a name typed without an extension gets the selected filter's
            // extension. For example, "stock" becomes "stock.xls" under the first filter.
            SaveDialog.Filter = "Excel files (*.xls)|*.xls|All files (*.*)|*.*";
            // Modal dialog owned by this form. If the user cancels, no file is written.
            var result = SaveDialog.ShowDialog(this);

            if (result == DialogResult.OK)
            {
                var Filename = SaveDialog.FileName;
var PageFieldList = new StringCollection();
      // ProductID is the only page field of the pivot; the other columns become its row fields.
      PageFieldList.Add("ProductID");
    // Writes the pivot built from the dataset to the chosen file.
    ExportManager.CreateXLPivotTable(ExportDataSet, PageFieldList, Filename, true);
           }
        }
        catch (Exception ex)
        {
            PublishException(ex, MethodName);
        }
    }
     protected void btnExportXLtable_Click(Object sender, EventArgs e)
    {
        // Define the name of the method 
        string MethodName = nameof(btnExportXLtable_Click); //Assumes C#6.0!

        try
        {
            System.Data.DataSet ExportDataSet;
            
            if (optCurrentDataset.Checked)
            {
                // Same id collection as the pivot export, with one slot per row of the first
                // table.
                var ProductIDList = new int[SearchDataSet.Tables[0].Rows.Count];

                for (var i = 0; i <= (SearchDataSet.Tables[0].Rows.Count - 1); i++)
                {
                    if (SearchDataSet.Tables[0].Rows[i]["ProductID"] != null)
                    {
                        ProductIDList[i] = (int) SearchDataSet.Tables[0].Rows[i]["ProductID"];
                    }
                }
           // Fetches the rows for every product in the search result.
           ExportDataSet = DLProducts.GetExportDataset(ProductIDList);
            }
            else
            {
                // Only the record currently loaded is exported.
                var ProductIDList = new[] {ProductID};
           ExportDataSet = DLProducts.GetExportDataset(ProductIDList);
            }
            //Create an Excel Table from the Export Dataset
            SaveDialog.AddExtension = true;
            // The same .xls filter as the pivot export, so an extensionless name gets .xls
            // appended.
            SaveDialog.Filter = "Excel files (*.xls)|*.xls|All files (*.*)|*.*";
            var result = SaveDialog.ShowDialog(this);

            if (result == DialogResult.OK)
            {
                var Filename = SaveDialog.FileName;
    // Writes the dataset as a plain Excel table rather than a pivot.
    ExportManager.CreateXLTable(ExportDataSet, Filename, true);
           }
        }
        catch (Exception ex)
        {
            PublishException(ex, MethodName);
        }
    }

    protected void btnExportToWord_Click(Object sender, EventArgs e)
    {
        // Define the name of the method 
        string MethodName = nameof(btnExportToWord_Click); //Assumes C#6.0!

        try
        {
            System.Data.DataSet ExportDataSet;
            
            if (optCurrentDataset.Checked)
            {
                // Same id collection as the other dataset exports.
                var ProductIDList = new int[SearchDataSet.Tables[0].Rows.Count];

                for (var i = 0; i <= (SearchDataSet.Tables[0].Rows.Count - 1); i++)
                {
                    if (SearchDataSet.Tables[0].Rows[i]["ProductID"] != null)
                    {
                        ProductIDList[i] = (int) SearchDataSet.Tables[0].Rows[i]["ProductID"];
                    }
                }
           // Fetches the rows for every product in the search result.
           ExportDataSet = DLProducts.GetExportDataset(ProductIDList);
            }
            else
            {
                // Only the record currently loaded is exported.
                var ProductIDList = new[] {ProductID};
           ExportDataSet = DLProducts.GetExportDataset(ProductIDList);
            }
            //Create a Word Table from the Export Dataset
            SaveDialog.AddExtension = true;
            // The first filter appends .doc to an extensionless name.
            SaveDialog.Filter = "Doc files (*.doc)|*.doc|All files (*.*)|*.*";
            var result = SaveDialog.ShowDialog(this);

            if (result == DialogResult.OK)
            {
                var Filename = SaveDialog.FileName;
    // Writes the dataset as a table in the chosen Word file.
    ExportManager.CreateWordTable(ExportDataSet, Filename, true);
           }
        }
        catch (Exception ex)
        {
            PublishException(ex, MethodName);
        }
    }

    protected void btnExportTab_Click(Object sender, EventArgs e)
    {
        // Define the name of the method 
        string MethodName = nameof(btnExportTab_Click); //Assumes C#6.0!

        try
        {
            System.Data.DataSet ExportDataSet;
            
            if (optCurrentDataset.Checked)
            {
                // Same id collection as the other dataset exports.
                var ProductIDList = new int[SearchDataSet.Tables[0].Rows.Count];

                for (var i = 0; i <= (SearchDataSet.Tables[0].Rows.Count - 1); i++)
                {
                    if (SearchDataSet.Tables[0].Rows[i]["ProductID"] != null)
                    {
                        ProductIDList[i] = (int) SearchDataSet.Tables[0].Rows[i]["ProductID"];
                    }
                }
           // Fetches the rows for every product in the search result.
           ExportDataSet = DLProducts.GetExportDataset(ProductIDList);
            }
            else
            {
                // Only the record currently loaded is exported.
                var ProductIDList = new[] {ProductID};
           ExportDataSet = DLProducts.GetExportDataset(ProductIDList);
            }
            //Create a Text File from the Export Dataset
            SaveDialog.AddExtension = true;
            // The first filter appends .txt to an extensionless name.
            SaveDialog.Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*";
            var result = SaveDialog.ShowDialog(this);

            if (result == DialogResult.OK)
            {
                var Filename = SaveDialog.FileName;
    // TabDelimited selects the tab separator; the CSV handler passes CommaDelimited instead.
    ExportManager.CreateTextFile(ExportDataSet,ExportManager.TextExportFormat.TabDelimited, Filename, true);
           }
        }
        catch (Exception ex)
        {
            PublishException(ex, MethodName);
        }
    }

    protected void btnExportCSV_Click(Object sender, EventArgs e)
    {
        // Define the name of the method 
        string MethodName = nameof(btnExportCSV_Click); //Assumes C#6.0!

        try
        {
            System.Data.DataSet ExportDataSet;
            
            if (optCurrentDataset.Checked)
            {
                // Same id collection as the other dataset exports.
                var ProductIDList = new int[SearchDataSet.Tables[0].Rows.Count];

                for (var i = 0; i <= (SearchDataSet.Tables[0].Rows.Count - 1); i++)
                {
                    if (SearchDataSet.Tables[0].Rows[i]["ProductID"] != null)
                    {
                        ProductIDList[i] = (int) SearchDataSet.Tables[0].Rows[i]["ProductID"];
                    }
                }
           // Fetches the rows for every product in the search result.
           ExportDataSet = DLProducts.GetExportDataset(ProductIDList);
            }
            else
            {
                // Only the record currently loaded is exported.
                var ProductIDList = new[] {ProductID};
           ExportDataSet = DLProducts.GetExportDataset(ProductIDList);
            }
            //Create a Text File from the Export Dataset
            SaveDialog.AddExtension = true;
            // Uses the same .txt filter as the tab export, so an extensionless name gets .txt
            // appended.
            SaveDialog.Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*";
            var result = SaveDialog.ShowDialog(this);

            if (result == DialogResult.OK)
            {
                var Filename = SaveDialog.FileName;
    // Same call as the tab export, but with CommaDelimited as the separator format.
    ExportManager.CreateTextFile(ExportDataSet,ExportManager.TextExportFormat.CommaDelimited, Filename, true);
           }
        }
        catch (Exception ex)
        {
            PublishException(ex, MethodName);
        }
    }

    protected void btnExportXML_Click(Object sender, EventArgs e)
    {
        // Define the name of the method 
        string MethodName = nameof(btnExportXML_Click); //Assumes C#6.0!

        try
        {
            System.Data.DataSet ExportDataSet;
            
            if (optCurrentDataset.Checked)
            {
                // Same id collection as the other dataset exports.
                var ProductIDList = new int[SearchDataSet.Tables[0].Rows.Count];

                for (var i = 0; i <= (SearchDataSet.Tables[0].Rows.Count - 1); i++)
                {
                    if (SearchDataSet.Tables[0].Rows[i]["ProductID"] != null)
                    {
                        ProductIDList[i] = (int) SearchDataSet.Tables[0].Rows[i]["ProductID"];
                    }
                }
           // Fetches the rows for every product in the search result.
           ExportDataSet = DLProducts.GetExportDataset(ProductIDList);
            }
            else
            {
                // Only the record currently loaded is exported.
                var ProductIDList = new[] {ProductID};
           ExportDataSet = DLProducts.GetExportDataset(ProductIDList);
            }
            //Create an XML File from the Export Dataset
            SaveDialog.AddExtension = true;
            // The first filter appends .xml to an extensionless name.
            SaveDialog.Filter = "Text files (*.xml)|*.xml|All files (*.*)|*.*";
            var result = SaveDialog.ShowDialog(this);

            if (result == DialogResult.OK)
            {
                var Filename = SaveDialog.FileName;
    // Writes the export dataset to the chosen XML file.
    ExportManager.CreateXml(ExportDataSet, Filename, true);
           }
        }
        catch (Exception ex)
        {
            PublishException(ex, MethodName);
        }
    }

    // Non-Event Methods 

    public void EditData(int ProductID)
    {
        // Shows the Save, Delete, Add and Cancel buttons and enables the fields before the record
        // is fetched.
        EnableControls();
        BLProductsObject = BLProducts.GetRecord(ProductID);
        // Open an undo level, so Cancel rolls back the user's edits to the record as loaded.
        BLProductsObject.BeginEdit();
        // Delete and "Export Current Record" act on the record shown, also after navigation.
        this.ProductID = ProductID;
        // Bound last, after the object is loaded and BeginEdit is open. The combo boxes'
        // SelectedValue bindings then select the matching entries, and their SelectedIndexChanged
        // handlers fill the read-only id boxes.
        BLProductsBindingSource.DataSource = BLProductsObject;
    }
    
    public void ViewData(int ProductID)
    {
        // Hides the editing buttons and disables the fields. No BeginEdit is opened, because
        // nothing is edited in this mode.
        DisableControls();
        BLProductsObject = BLProducts.GetRecord(ProductID);
        this.ProductID = ProductID;
        BLProductsBindingSource.DataSource = BLProductsObject;
    }

    private void SaveRecord()
    {
        // Stops list-change notifications while the bound object is swapped, so the controls do
        // not react to the in-between states. The finally block turns them back on.
        BLProductsBindingSource.RaiseListChangedEvents = false;
        // Pushes values still pending in the controls into BLProductsObject before it is cloned,
        // so the last field typed is included in the save.
        BLProductsBindingSource.EndEdit();
        try
        {
            // Saves a clone, and assigns the result only if Save returns. If Save throws, the
            // original object and the user's edits stay bound, and the exception reaches the
            // caller after the finally block runs.
            var clone = BLProductsObject.Clone();
            BLProductsObject = clone.Save();
            // Opens a new undo level on the saved object, so Cancel now rolls back only as far as
            // the saved state.
            BLProductsObject.BeginEdit(); 
            // Detaches the old object before binding the saved one.
            BLProductsBindingSource.DataSource = null;
            BLProductsBindingSource.DataSource = BLProductsObject;
            // Reached only when the save succeeds.
            MessageBox.Show("Data saved successfully");
        }
        finally
        {
            // Restores notifications. ResetBindings(false) makes every bound control reread its
            // value without rebuilding the binding metadata.
            BLProductsBindingSource.RaiseListChangedEvents = true;
            BLProductsBindingSource.ResetBindings(false); 
        }
    }
    
    internal void AddRecord()
    {
        try
        {
            // The new object gets its own undo level, so Cancel clears what the user typed into
            // it.
            BLProductsObject = BLProducts.NewRecord();
            BLProductsObject.BeginEdit();
            BLProductsBindingSource.DataSource = BLProductsObject;
        }
        finally
        {
            // Same restore as in SaveRecord, so the controls reread values from the new empty
            // record.
            BLProductsBindingSource.RaiseListChangedEvents = true;
            BLProductsBindingSource.ResetBindings(false); 
        }
    }

    /// <summary>
    /// Only the editing buttons are hidden. Navigation and export buttons stay usable, and the two
    /// id text boxes are already read-only from the designer.
    /// </summary>
    private void DisableControls()
    {
        btnSave.Visible = false;
        btnDelete.Visible = false;
        btnAdd.Visible = false;
        btnCancel.Visible = false; 
        ProductIDTextBox.Enabled = false;
        ProductNameTextBox.Enabled = false;
        SupplierIDComboBox.Enabled = false;
        CategoryIDComboBox.Enabled = false;
        QuantityPerUnitTextBox.Enabled = false;
        UnitPriceTextBox.Enabled = false;
        UnitsInStockTextBox.Enabled = false;
        UnitsOnOrderTextBox.Enabled = false;
        ReorderLevelTextBox.Enabled = false;
        DiscontinuedCheckBox.Enabled = false;
    }
    
    /// <summary>
    /// Exact inverse of DisableControls, covering the same buttons and fields.
    /// </summary>
    private void EnableControls()
    {
        btnSave.Visible = true;
        btnDelete.Visible = true;
        btnAdd.Visible = true;
        btnCancel.Visible = true;
        ProductIDTextBox.Enabled = true;
        ProductNameTextBox.Enabled = true;
        SupplierIDComboBox.Enabled = true;
        CategoryIDComboBox.Enabled = true;
        QuantityPerUnitTextBox.Enabled = true;
        UnitPriceTextBox.Enabled = true;
        UnitsInStockTextBox.Enabled = true;
        UnitsOnOrderTextBox.Enabled = true;
        ReorderLevelTextBox.Enabled = true;
        DiscontinuedCheckBox.Enabled = true;
    }

    private void PublishException(Exception ex, string MethodName)
    {
        // A failure while reporting is swallowed, so nothing thrown here escapes an event
        // handler's catch block.
        try
        {
            //  Create the dictionary of ExceptionManager parameters. CreateParameters(ClassName, MethodName)
            var EMParameters = new NameValueCollection();
            // Tags the report with the form's class name and the handler that caught the
            // exception.
            EMParameters.Add("ClassName", CLASS_NAME);
            EMParameters.Add("MethodName", MethodName);

            // Shows the exception to the user with this form as owner, then publishes it with the
            // same parameters.
            ExceptionPublisher.Display(this, "Exception Display", ex, EMParameters);
            ExceptionPublisher.Publish(ex, EMParameters);
        }
        catch
        {
        }
    }
}

/*
 * Shows customer records from DLCustomers in a read-only, full-row-select grid and drives
 * everything else from that grid. On Load, ApplyAuthorizationRules sets the buttons from the
 * BLCustomers permission checks, and then Search fills the grid if read access is allowed. Search
 * is the only place that assigns SearchDataset. The View, Edit and double-click handlers pass that
 * dataset, the selected row's index and its CustomerID to a new CustomersDataEntryForm. Delete
 * removes a record by key and then re-runs Search, and the six export handlers write SearchDataset
 * through ExportManager using the one SaveDialog. Each handler catches its own exceptions and
 * sends them to PublishException.
 */
using System;
using System.Windows.Forms;
using System.Data;
using FenteDor;
using FenteDor.Services;

/// <summary>
/// Lists every customer record in a read-only grid and opens, adds, deletes or exports them. Button
/// states follow the permission checks on BLCustomers.
/// </summary>
public class CustomersSearchForm : System.Windows.Forms.Form
{
    /// <summary>
    /// Also used as the form's Name and sent as "ClassName" with every published exception.
    /// </summary>
    private const string CLASS_NAME = "CustomersSearchForm";

    /// <summary>
    /// Replaced on every Search. Entry forms opened earlier keep the dataset they were given, so
    /// after a refresh they and this form hold different DataSet objects.
    /// </summary>
    private System.Data.DataSet SearchDataset;

    /// <summary>
    /// InitializeComponent sets this grid to read-only with user add and delete turned off, so
    /// records change only through the entry form or the Delete button. Its DataSource is always
    /// Tables[0] of the current SearchDataset.
    /// </summary>
    private System.Windows.Forms.DataGridView SearchResultDataGridView;
    /// <summary>
    /// One dialog instance serves all six export handlers, each of which sets AddExtension and
    /// Filter before showing it.
    /// </summary>
    private System.Windows.Forms.SaveFileDialog SaveDialog;
    private System.Windows.Forms.Button btnExportCSV;
    private System.Windows.Forms.Button btnExportPivotTable;
    private System.Windows.Forms.Button btnExportXLtable;
    private System.Windows.Forms.Button btnExportTab;
    /// <summary>
    /// Only Search sets this label's text, so it stays blank until the first Search has run.
    /// </summary>
    private System.Windows.Forms.Label lblRecordCount;
    private System.Windows.Forms.Panel Panel2;
    private System.Windows.Forms.Button btnView;
    private System.Windows.Forms.Button btnEdit;
    private System.Windows.Forms.Button btnNew;
    private System.Windows.Forms.Button btnDelete;
    private System.Windows.Forms.Button btnSearch;
    private System.Windows.Forms.Button btnExportToWord;
    private System.Windows.Forms.Button btnXML;
    private System.Windows.Forms.GroupBox GroupBox1;
    /// <summary>
    /// InitializeComponent assigns a Container here, and Dispose disposes it.
    /// </summary>
    private System.ComponentModel.IContainer components = null;

    //*******************************************************************

    public CustomersSearchForm()
    {
        // InitializeComponent creates every control and hooks up the Load, Click and DoubleClick
        // handlers, so it must run before any of them can fire.
        InitializeComponent();
    }
    //----------------------------------------------------------------
    private void CustomersSearchForm_Load(object sender, System.EventArgs e)
    {
        string MethodName = "CustomersSearchForm_Load";
        // The permission rules are applied to the buttons first; only a user who may read gets
        // the list.
        try
        {
            ApplyAuthorizationRules();
            // CanGetObject is checked here separately from the button it enables. Without read
            // rights, the grid, SearchDataset and the record-count label all stay empty.
            if (BLCustomers.CanGetObject())
            {
                Search();
            }

        }
        catch(Exception ex)
        {
            // An exception during Load is reported here and swallowed, so the form still opens
            // with whatever state had been set before the failure.
            PublishException(ex, MethodName);
        }
    }
    //----------------------------------------------------------------
    private void btnSearch_Click(object sender, System.EventArgs e)
    {
        string MethodName = "btnSearch_Click";
        try
        {
            // btnSearch is also the form's AcceptButton. Each run replaces SearchDataset and
            // rebinds the grid.
            Search();
        }
        catch(Exception ex)
        {
            PublishException(ex, MethodName);
        }
    }
    //----------------------------------------------------------------
    private void btnView_Click(object sender, System.EventArgs e)
    {
        string MethodName = "btnView_Click";
        try
        {
            // The entry form is created before the selection check, so when no row is selected it
            // is built but never shown.
            CustomersDataEntryForm DataEntryForm = new CustomersDataEntryForm();
            string CustomerID;

            // With no row selected the click does nothing. FullRowSelect means SelectedRows holds
            // the clicked row.
            if (SearchResultDataGridView.SelectedRows.Count > 0)
            {       
                // Needs a "CustomerID" column in the bound table. If it is missing or its value is
                // not a string, the exception is shown through PublishException.
                CustomerID = (string) SearchResultDataGridView.SelectedRows[0].Cells["CustomerID"].Value;

                // The entry form becomes an MDI child only when this form is one itself; otherwise
                // it opens as its own top-level window.
                if (MdiParent != null)
                {
                    DataEntryForm.MdiParent = MdiParent;
                }
                // The entry form receives whichever dataset the most recent Search produced.
                DataEntryForm.SearchDataSet = SearchDataset;
                // The grid's row position is passed along with the same dataset the grid is bound
                // to.
                DataEntryForm.RecordNumber = SearchResultDataGridView.SelectedRows[0].Index;
                // The ID is set as a property and also passed to ViewData. All properties are
                // assigned before the load call, and Show comes last.
                DataEntryForm.CustomerID = CustomerID;
                // FormMode is a plain string. The handlers here use "View" and "Edit", and btnNew
                // sets none.
                DataEntryForm.FormMode = "View";
                // ViewData looks the record up by its key. RecordNumber is the grid's row index,
                // for example 2 when the third row is selected.
                DataEntryForm.ViewData(CustomerID);
                // Show is modeless, so several entry forms can be open at once, each holding the
                // dataset it was given.
                DataEntryForm.Show();
                DataEntryForm.BringToFront();
            }
        }
        catch(Exception ex)
        {
            PublishException(ex, MethodName);
        }
    }
    //----------------------------------------------------------------
    private void btnEdit_Click(object sender, System.EventArgs e)
    {
        // Only used as a label in the exception details.
        string MethodName = "mnuEdit_Click";
        // This follows the same steps as btnView_Click except that it uses the "Edit" mode and
        // EditData. The button is disabled when CanEditObject is false.
        try
        {
            CustomersDataEntryForm DataEntryForm = new CustomersDataEntryForm();
            string CustomerID;

            if (SearchResultDataGridView.SelectedRows.Count > 0)
            {
                // The cast needs the selected row's "CustomerID" cell to hold a string. Any other
                // type throws, and the exception is reported through PublishException.
                CustomerID = (string) SearchResultDataGridView.SelectedRows[0].Cells["CustomerID"].Value;

                if (MdiParent != null)
                {
                    DataEntryForm.MdiParent = MdiParent;
                }
                DataEntryForm.SearchDataSet = SearchDataset;
                DataEntryForm.RecordNumber = SearchResultDataGridView.SelectedRows[0].Index;
                DataEntryForm.CustomerID = CustomerID;
                DataEntryForm.FormMode = "Edit";
                DataEntryForm.EditData(CustomerID);
                DataEntryForm.Show();
                DataEntryForm.BringToFront();
            }
        }
        catch (Exception ex)
        {
            PublishException(ex, MethodName);
        }
    }
    //----------------------------------------------------------------
    private void SearchResultDataGridView_DoubleClick(object sender, System.EventArgs e)
    {
        string MethodName = "SearchResultDataGridView_DoubleClick";
        try
        {
            CustomersDataEntryForm DataEntryForm = new CustomersDataEntryForm();
            string CustomerID;

            if (SearchResultDataGridView.SelectedRows.Count > 0)
            {
                CustomerID = (string) SearchResultDataGridView.SelectedRows[0].Cells["CustomerID"].Value;

                if (MdiParent != null)
                {
                    DataEntryForm.MdiParent = MdiParent;
                }
                DataEntryForm.SearchDataSet = SearchDataset;
                DataEntryForm.RecordNumber = SearchResultDataGridView.SelectedRows[0].Index;
                DataEntryForm.CustomerID = CustomerID;
                // "Edit" is set first and then overwritten with "View" when edit rights are
                // missing, so the mode always matches the load method that is called.
                DataEntryForm.FormMode = "Edit";
                // Double-click is never disabled by ApplyAuthorizationRules, so it checks edit
                // rights itself and falls back to view-only.
                if (BLCustomers.CanEditObject())
                {
                    DataEntryForm.EditData(CustomerID);
                }
                else
                {
                    DataEntryForm.FormMode = "View";
                    DataEntryForm.ViewData(CustomerID);             
                }
                DataEntryForm.Show();
                DataEntryForm.BringToFront();
            }
        }
        catch (Exception ex)
        {
            PublishException(ex, MethodName);
        }
    }
    //----------------------------------------------------------------
    private void btnNew_Click(object sender, System.EventArgs e)
    {
        string MethodName = "mnuNew_Click";
        try
        {
            // No SearchDataSet, RecordNumber or CustomerID is set, so the entry form starts
            // without any link to this grid's rows.
            CustomersDataEntryForm DataEntryForm = new CustomersDataEntryForm();

            // Unlike view and edit, this form gets no MdiParent and no dataset, so it opens as a
            // top-level window.
            DataEntryForm.AddRecord();
            // AddRecord runs before Show, so the form appears already in its add state.
            DataEntryForm.Show();
            DataEntryForm.BringToFront();
        }
        catch (Exception ex)
        {
            PublishException(ex, MethodName);
        }
    }
    //----------------------------------------------------------------
    private void btnDelete_Click(object sender, System.EventArgs e)
    {
        string MethodName = "btnDelete_Click";
        try
        {
            DialogResult Response;
            string CustomerID;

            if (SearchResultDataGridView.SelectedRows.Count > 0)
            {
                // Only an explicit Yes deletes. No leaves the record untouched.
                Response= MessageBox.Show("Do you want the record?","Delete", MessageBoxButtons.YesNo);
                // The Delete button is enabled only when CanDeleteObject allows it. The
                // confirmation dialog is shown only when a row is selected.
                if (Response==DialogResult.Yes)
                {
                    // The key is read after the user confirms, from the row selected at that
                    // moment.
                    CustomerID = (string) SearchResultDataGridView.SelectedRows[0].Cells["CustomerID"].Value;
                    // Deletes by key, not by grid position, so the row order in the grid does not
                    // matter.
                    BLCustomers.DeleteRecord(CustomerID);
                    // Re-queries so the grid and the record count no longer show the deleted row.
                    Search();
                }
            }
        }
        catch (Exception ex)
        {
            PublishException(ex, MethodName);
        }
    }
    //--------------------------------------------------------------
    protected void btnExportXLtable_Click(object sender, System.EventArgs e)
    {
        string MethodName = "btnExportXLtable_Click";
        try
        {
            // The one SaveDialog is shared by every export, so each handler resets its own Filter.
            // Otherwise the dialog would keep the last export's file types.
            SaveDialog.AddExtension = true;
            // Filter strings alternate description and pattern. This one offers .xls files first
            // and all files second.
            SaveDialog.Filter = "Excel files (*.xls)|*.xls|All files (*.*)|*.*";

            DialogResult Response= SaveDialog.ShowDialog(this);
            // Cancel writes nothing.
            if (Response == DialogResult.OK)
            {
                string FileName = SaveDialog.FileName;
                // This exports SearchDataset as it was at the last Search. Edits saved in an entry
                // form since then are not included until Search runs again.
                ExportManager.CreateXLTable(SearchDataset,FileName,true);
            }
        }
        catch (Exception ex)
        {
            PublishException(ex, MethodName);
        }
    }
    //--------------------------------------------------------------
    protected void btnExportPivotTable_Click(object sender, System.EventArgs e)
    {
        string MethodName = "btnExportPivotTable_Click";
        try
        {
            SaveDialog.AddExtension = true;
            SaveDialog.Filter = "Excel files (*.xls)|*.xls|All files (*.*)|*.*";

            DialogResult Response= SaveDialog.ShowDialog(this);
            if (Response == DialogResult.OK)
            {
                string FileName = SaveDialog.FileName;
                // StringCollection comes from System.Collections.Specialized and is passed to
                // ExportManager together with the dataset.
                System.Collections.Specialized.StringCollection ColumnNames = new System.Collections.Specialized.StringCollection();

                // The pivot export gets a column list holding only "CustomerID".
                ColumnNames.Add("CustomerID");
                // It uses the same dataset and file-name flow as the Excel table export, plus the
                // column list.
                ExportManager.CreateXLPivotTable(SearchDataset,ColumnNames,FileName,true);
            }

        }
        catch (Exception ex)
        {
            PublishException(ex, MethodName);
        }
    }
    //--------------------------------------------------------------
    protected void btnExportCSV_Click(object sender, System.EventArgs e)
    {
        string MethodName = "btnExportCSV_Click";
        try
        {
            SaveDialog.AddExtension = true;
            SaveDialog.Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*";

            DialogResult Response= SaveDialog.ShowDialog(this);
            if (Response == DialogResult.OK)
            {
                string FileName = SaveDialog.FileName;
                // The comma-delimited and tab-delimited exports share CreateTextFile and the .txt
                // filter, and differ only in the TextExportFormat value.
                ExportManager.CreateTextFile(SearchDataset,ExportManager.TextExportFormat.CommaDelimited,FileName,true);
            }

        }
        catch (Exception ex)
        {
            PublishException(ex, MethodName);
        }
    }
    //--------------------------------------------------------------
    protected void btnExportTab_Click(object sender, System.EventArgs e)
    {
        string MethodName = "btnExportTab_Click";
        try
        {
            SaveDialog.AddExtension = true;
            SaveDialog.Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*";

            DialogResult Response= SaveDialog.ShowDialog(this);
            if (Response == DialogResult.OK)
            {
                string FileName = SaveDialog.FileName;
                // With the .txt filter shared with the CSV export, a tab-delimited file is told
                // apart only by the name the user gives it.
                ExportManager.CreateTextFile(SearchDataset,ExportManager.TextExportFormat.TabDelimited,FileName,true);
            }

        }
        catch (Exception ex)
        {
            PublishException(ex, MethodName);
        }
    }
    //--------------------------------------------------------
    protected void btnExportToWord_Click(object sender, System.EventArgs e)
    {
        string MethodName = "btnExportToWord_Click";
        try
        {
            SaveDialog.AddExtension = true;
            SaveDialog.Filter = "Doc files (*.doc)|*.doc|All files (*.*)|*.*";

            DialogResult Response= SaveDialog.ShowDialog(this);
            if (Response == DialogResult.OK)
            {
                string FileName = SaveDialog.FileName;
                // The dialog result is checked first, so cancelling the dialog leaves any existing
                // file untouched.
                ExportManager.CreateWordTable(SearchDataset, FileName, true);
            }

        }
        catch (Exception ex)
        {
            PublishException(ex, MethodName);
        }
    }
    //-------------------------------------------------------
    protected void btnXML_Click(object sender, System.EventArgs e)
    {
        string MethodName = "btnXML_Click";
        try
        {
            SaveDialog.AddExtension = true;
            SaveDialog.Filter = "XML files (*.xml)|*.xml|All files (*.*)|*.*";

            DialogResult Response= SaveDialog.ShowDialog(this);
            if (Response == DialogResult.OK)
            {
                string FileName = SaveDialog.FileName;
                // It passes the same three kinds of argument as the other single-table exports:
                // the dataset, the chosen path and true.
                ExportManager.CreateXml(SearchDataset,FileName,true);
            }

        }
        catch (Exception ex)
        {
            PublishException(ex, MethodName);
        }
    }
    //----------------------------------------------------------------
    private void Search()
    {
        // Always binds Tables[0], so the search dataset must hold at least one table.
        SearchDataset = DLCustomers.GetSearchDataSet();
        // The grid's columns come from the table's columns. That is why the handlers can read
        // Cells["CustomerID"] by name, as long as the search table has that column.
        SearchResultDataGridView.DataSource = SearchDataset.Tables[0];
        // For example, 91 rows show "91 records retrieved". An empty table shows "0 records
        // retrieved".
        lblRecordCount.Text = SearchDataset.Tables[0].Rows.Count.ToString() + " records retrieved";
    }
    //----------------------------------------------------------------
    private void ApplyAuthorizationRules()
    {
        // Search and View both depend on read rights. The export buttons and the grid double-click
        // are not set here.
        btnSearch.Enabled = BLCustomers.CanGetObject();
        // Each Can* method is called once here, during Load. Rights that change later are not
        // reflected until the form is reopened.
        btnView.Enabled   = BLCustomers.CanGetObject();
        btnEdit.Enabled   = BLCustomers.CanEditObject();    
        btnDelete.Enabled = BLCustomers.CanDeleteObject();        
        btnNew.Enabled    = BLCustomers.CanAddObject();
    }
    //-------------------------------------------------------
    private void PublishException(Exception ex, string MethodName)
    {
        // Every event handler's catch ends here, so nothing in this method may throw.
        try
        {
            // Add some optional exception details
            System.Collections.Specialized.NameValueCollection AdditionalInfo = new System.Collections.Specialized.NameValueCollection();

            // Lets the display and the published log name the form and the handler where the
            // exception arose.
            AdditionalInfo.Add("ClassName", CLASS_NAME);
            // Display runs before Publish inside the same try, so if Display throws, Publish is
            // skipped and the failure is swallowed silently.
            AdditionalInfo.Add("MethodName",MethodName);

            // Display a screen with exception details
            ExceptionPublisher.Display(this, "Exception Display", ex, AdditionalInfo);

            //Publish the exception details
            ExceptionPublisher.Publish(ex, AdditionalInfo);
        }
        catch 
        {}
    }
    //---------------------------------------------------------
    protected override void Dispose(bool disposing)
    {
        // components is created in InitializeComponent. The null check covers disposal before that
        // has run.
        if (disposing && components != null) 
        {
            // Disposing the container releases the components it holds. The controls themselves
            // are disposed through the base form.
            components.Dispose();
        }    

        // base.Dispose is called on both paths, including when disposing is false or components is
        // still null.
        base.Dispose(disposing);
    }          
    //--------------------------------------------------------      

#region " Windows Form Designer generated code"
    private void InitializeComponent()
    { 
        this.components = new System.ComponentModel.Container();
        this.SearchResultDataGridView = new System.Windows.Forms.DataGridView();
        this.SaveDialog = new System.Windows.Forms.SaveFileDialog();
        this.btnExportTab = new System.Windows.Forms.Button();
        this.btnExportCSV = new System.Windows.Forms.Button();
        this.btnExportPivotTable = new System.Windows.Forms.Button();
        this.btnExportXLtable = new System.Windows.Forms.Button();
        this.lblRecordCount = new System.Windows.Forms.Label();
        this.Panel2 = new System.Windows.Forms.Panel();
        this.btnNew = new System.Windows.Forms.Button();
        this.btnDelete = new System.Windows.Forms.Button();
        this.btnView = new System.Windows.Forms.Button();
        this.btnEdit = new System.Windows.Forms.Button();
        this.btnSearch = new System.Windows.Forms.Button();
        this.btnExportToWord = new System.Windows.Forms.Button();
        this.btnXML = new System.Windows.Forms.Button();
        this.GroupBox1 = new System.Windows.Forms.GroupBox();
        ((System.ComponentModel.ISupportInitialize)(this.SearchResultDataGridView)).BeginInit();
        this.SuspendLayout();
        // 
        // SearchResultDataGridView
        // 
        this.SearchResultDataGridView.AllowUserToAddRows = false;
        this.SearchResultDataGridView.AllowUserToDeleteRows = false;
        this.SearchResultDataGridView.BackgroundColor = System.Drawing.SystemColors.ControlLight;
        this.SearchResultDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
        this.SearchResultDataGridView.Dock = System.Windows.Forms.DockStyle.Bottom;
        this.SearchResultDataGridView.Location = new System.Drawing.Point(0, 149);
        this.SearchResultDataGridView.Name = "SearchResultDataGridView";
        this.SearchResultDataGridView.ReadOnly = true;
        this.SearchResultDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
        this.SearchResultDataGridView.Size = new System.Drawing.Size(433, 251);
        this.SearchResultDataGridView.TabIndex = 17;
        this.SearchResultDataGridView.DoubleClick += new System.EventHandler(this.SearchResultDataGridView_DoubleClick);
        // 
        // btnExportTab
        // 
        this.btnExportTab.Location = new System.Drawing.Point(5, 19);
        this.btnExportTab.Name = "btnExportTab";
        this.btnExportTab.Size = new System.Drawing.Size(102, 20);
        this.btnExportTab.TabIndex = 5;
        this.btnExportTab.Text = "Tab Delimited";
        this.btnExportTab.UseVisualStyleBackColor = false;
        this.btnExportTab.Click += new System.EventHandler(this.btnExportTab_Click);
        // 
        // btnExportCSV
        // 
        this.btnExportCSV.Location = new System.Drawing.Point(116, 19);
        this.btnExportCSV.Name = "btnExportCSV";
        this.btnExportCSV.Size = new System.Drawing.Size(102, 20);
        this.btnExportCSV.TabIndex = 6;
        this.btnExportCSV.Text = "Comma Delimited";
        this.btnExportCSV.UseVisualStyleBackColor = false;
        this.btnExportCSV.Click += new System.EventHandler(this.btnExportCSV_Click);
        // 
        // btnExportPivotTable
        // 
        this.btnExportPivotTable.Location = new System.Drawing.Point(227, 19);
        this.btnExportPivotTable.Name = "btnExportPivotTable";
        this.btnExportPivotTable.Size = new System.Drawing.Size(102, 20);
        this.btnExportPivotTable.TabIndex = 7;
        this.btnExportPivotTable.Text = "Excel Pivot Table";
        this.btnExportPivotTable.UseVisualStyleBackColor = false;
        this.btnExportPivotTable.Click += new System.EventHandler(this.btnExportPivotTable_Click);
        // 
        // btnExportXLtable
        // 
        this.btnExportXLtable.Location = new System.Drawing.Point(338, 19);
        this.btnExportXLtable.Name = "btnExportXLtable";
        this.btnExportXLtable.Size = new System.Drawing.Size(102, 20);
        this.btnExportXLtable.TabIndex = 8;
        this.btnExportXLtable.Text = "Excel Table";
        this.btnExportXLtable.UseVisualStyleBackColor = false;
        this.btnExportXLtable.Click += new System.EventHandler(this.btnExportXLtable_Click);
        // 
        // lblRecordCount
        // 
        this.lblRecordCount.Dock = System.Windows.Forms.DockStyle.Bottom;
        this.lblRecordCount.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
        this.lblRecordCount.Location = new System.Drawing.Point(0, 155);
        this.lblRecordCount.Name = "lblRecordCount";
        this.lblRecordCount.Size = new System.Drawing.Size(449, 23);
        this.lblRecordCount.TabIndex = 18;
        this.lblRecordCount.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        // 
        // Panel2
        // 
        this.Panel2.BackColor = System.Drawing.Color.Transparent;
        this.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
        this.Panel2.Controls.Add(this.btnNew);
        this.Panel2.Controls.Add(this.btnDelete);
        this.Panel2.Controls.Add(this.btnView);
        this.Panel2.Controls.Add(this.btnEdit);
        this.Panel2.Dock = System.Windows.Forms.DockStyle.Top;
        this.Panel2.Location = new System.Drawing.Point(0, 0);
        this.Panel2.Name = "Panel2";
        this.Panel2.Size = new System.Drawing.Size(669, 30);
        this.Panel2.TabIndex = 4;
        // 
        // btnNew
        // 
        this.btnNew.Location = new System.Drawing.Point(210, 3);
        this.btnNew.Name = "btnNew";
        this.btnNew.Size = new System.Drawing.Size(63, 20);
        this.btnNew.TabIndex = 3;
        this.btnNew.Text = "New";
        this.btnNew.UseVisualStyleBackColor = false;
        this.btnNew.Click += new System.EventHandler(this.btnNew_Click);
        // 
        // btnDelete
        // 
        this.btnDelete.Location = new System.Drawing.Point(141, 3);
        this.btnDelete.Name = "btnDelete";
        this.btnDelete.Size = new System.Drawing.Size(63, 20);
        this.btnDelete.TabIndex = 2;
        this.btnDelete.Text = "Delete";
        this.btnDelete.UseVisualStyleBackColor = false;
        this.btnDelete.Click += new System.EventHandler(this.btnDelete_Click);
        // 
        // btnView
        // 
        this.btnView.Location = new System.Drawing.Point(3, 3);
        this.btnView.Name = "btnView";
        this.btnView.Size = new System.Drawing.Size(63, 20);
        this.btnView.TabIndex = 0;
        this.btnView.Text = "View";
        this.btnView.UseVisualStyleBackColor = false;
        this.btnView.Click += new System.EventHandler(this.btnView_Click);
        // 
        // btnEdit
        // 
        this.btnEdit.Location = new System.Drawing.Point(72, 3);
        this.btnEdit.Name = "btnEdit";
        this.btnEdit.Size = new System.Drawing.Size(63, 20);
        this.btnEdit.TabIndex = 1;
        this.btnEdit.Text = "Edit";
        this.btnEdit.UseVisualStyleBackColor = false;
        this.btnEdit.Click += new System.EventHandler(this.btnEdit_Click);
        // 
        // btnSearch
        // 
        this.btnSearch.Location = new System.Drawing.Point(279, 5);
        this.btnSearch.Name = "btnSearch";
        this.btnSearch.Size = new System.Drawing.Size(75, 20);
        this.btnSearch.TabIndex = 2;
        this.btnSearch.Text = "Search";
        this.btnSearch.UseVisualStyleBackColor = false;
        this.Panel2.Controls.Add(this.btnSearch);
        this.SearchResultDataGridView.Location = new System.Drawing.Point(5, 32);
        this.SearchResultDataGridView.Size = new System.Drawing.Size(658, 333);
        this.btnSearch.Click += new System.EventHandler(this.btnSearch_Click);
        // 
        // btnExportToWord
        // 
        this.btnExportToWord.Location = new System.Drawing.Point(449, 19);
        this.btnExportToWord.Name = "btnExportToWord";
        this.btnExportToWord.Size = new System.Drawing.Size(102, 20);
        this.btnExportToWord.TabIndex = 9;
        this.btnExportToWord.Text = "Word Table";
        this.btnExportToWord.UseVisualStyleBackColor = false;
        this.btnExportToWord.Click += new System.EventHandler(this.btnExportToWord_Click);
        // 
        // btnXML
        // 
        this.btnXML.Location = new System.Drawing.Point(560, 19);
        this.btnXML.Name = "btnXML";
        this.btnXML.Size = new System.Drawing.Size(102, 20);
        this.btnXML.TabIndex = 10;
        this.btnXML.Text = "XML File";
        this.btnXML.UseVisualStyleBackColor = false;
        this.btnXML.Click += new System.EventHandler(this.btnXML_Click);
        // 
        // GroupBox1
        // 
        this.GroupBox1.Controls.Add(this.btnExportToWord);
        this.GroupBox1.Controls.Add(this.btnExportTab);
        this.GroupBox1.Controls.Add(this.btnExportXLtable);
        this.GroupBox1.Controls.Add(this.btnExportCSV);
        this.GroupBox1.Controls.Add(this.btnExportPivotTable);
        this.GroupBox1.Controls.Add(this.btnXML);
        this.GroupBox1.Dock = System.Windows.Forms.DockStyle.Bottom;
        this.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System;
        this.GroupBox1.Location = new System.Drawing.Point(0, 364);
        this.GroupBox1.Name = "GroupBox1";
        this.GroupBox1.Size = new System.Drawing.Size(669, 46);
        this.GroupBox1.TabIndex = 4;
        this.GroupBox1.TabStop = false;
        this.GroupBox1.Text = "Export As";
        // 
        // CustomersSearchForm
        //         
        this.AcceptButton = this.btnSearch;
        this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
        this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
        this.ClientSize = new System.Drawing.Size(670, 423);
        this.Controls.Add(this.SearchResultDataGridView);
        this.Controls.Add(this.btnSearch);
        this.Controls.Add(this.lblRecordCount);
        this.Controls.Add(this.GroupBox1);
        this.Controls.Add(this.Panel2);
        this.MaximizeBox = false;
        this.MinimizeBox = false;
        this.Name = CLASS_NAME;
        this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
        this.Text = "Search Form";
        this.Load += new System.EventHandler(this.CustomersSearchForm_Load);
        ((System.ComponentModel.ISupportInitialize)(this.SearchResultDataGridView)).EndInit();
        this.Panel2.ResumeLayout(false);
        this.GroupBox1.ResumeLayout(false);
        this.ResumeLayout(false);
        this.PerformLayout();
    }
#endregion

}

/*
 * A Windows Forms screen that lists products, opens a selected product in a data entry form,
 * deletes products and exports the list in several file formats. Search fills SearchDataset from
 * DLProducts and binds its first table to the grid. The view, edit, double-click, delete and
 * export handlers all work from that shared dataset or from the grid's selected row, so they
 * depend on Search having run. Button enabled states come from BLProducts permission checks made
 * on load. Each event handler catches its exceptions and passes them to PublishException, which
 * shows and logs them tagged with the class and method names.
 */
using System;
using System.Collections.Specialized;
using System.Data;
using System.Drawing;

using System.Windows.Forms;

using FenteDor.Services;

/// <summary>
/// Search Form for ProductsSearchForm Class
/// This form will search a Products Data
/// Should call the ProductsDataEntryForm
/// </summary>
public class ProductsSearchForm : Form
{
    /// <summary>
    /// Used both as the form's Name in InitializeComponent and as the ClassName entry attached to
    /// every published exception.
    /// </summary>
    private const string CLASS_NAME = "ProductsSearchForm";

    ///<summary>
    ///Search Dataset contains the search result.
    ///</summary>
    DataSet SearchDataset;

    public ProductsSearchForm()
    {
        //This call is required by the Windows Form Designer.
        InitializeComponent();
    }

    /// <summary>
    /// Wired to the form's Load event in InitializeComponent, so it runs once, before the form is
    /// first shown.
    /// </summary>
    private void ProductsSearchForm_Load(System.Object sender, System.EventArgs e)
    {
        const string METHOD_NAME = "ProductsSearchForm_Load";

        try
        {
            // Authorization rules are applied first, so the buttons reflect the user's rights
            // even if Search throws; the list is loaded only for users with read rights.
            ApplyAuthorizationRules();
            if (BLProducts.CanGetObject())
            {
                Search();
            }
        }
        catch (Exception ex)
        {
            PublishException(ex, METHOD_NAME);
        }
    }

    private void btnSearch_Click(System.Object sender, System.EventArgs e)
    {
        const string METHOD_NAME = "btnSearch_Click";

        try
        {
            Search();
        }
        catch (Exception ex)
        {
            PublishException(ex, METHOD_NAME);
        }
    }

    /// <summary>
    /// Opens the selected product read-only by calling ViewData on a new data entry form, which
    /// also receives the dataset and the selected row index.
    /// </summary>
    private void btnView_Click(System.Object sender, System.EventArgs e)
    {
        const string METHOD_NAME = "btnView_Click";

        try
        {
            // The entry form is created before the selection check; with no selected row it is
            // never configured or shown.
            ProductsDataEntryForm frm = new ProductsDataEntryForm();

            if (SearchResultDataGridView.SelectedRows.Count > 0)
            {
                // The cast requires the ProductID cell to hold an Int32. The grid uses full-row
                // selection, and only the first entry of SelectedRows is used.
                int ID = (int)SearchResultDataGridView.SelectedRows[0].Cells["ProductID"].Value;

                // The entry form becomes an MDI child only when this form is one itself; otherwise
                // it opens as a top-level window.
                if (MdiParent != null)
                {
                    frm.MdiParent = MdiParent;
                }

                frm.SearchDataSet = SearchDataset;
                // RecordNumber is the grid index of the selected row, passed along with the
                // dataset that the grid is bound to.
                frm.RecordNumber = SearchResultDataGridView.SelectedRows[0].Index;

                //Set the ProductID property
                frm.ProductID = ID;

                //Set form mode to View
                frm.FormMode = "View";

                //Load the data into the form for View
                frm.ViewData(ID);

                //Show the form
                frm.Show();
                frm.BringToFront();
            }
        }
        catch (Exception ex)
        {
            PublishException(ex, METHOD_NAME);
        }
    }

    /// <summary>
    /// Same sequence as the View handler, but with FormMode "Edit" and EditData. It makes no rights
    /// check of its own and relies on ApplyAuthorizationRules having disabled btnEdit.
    /// </summary>
    private void btnEdit_Click(System.Object sender, System.EventArgs e)
    {
        const string METHOD_NAME = "mnuEdit_Click";

        try
        {
            ProductsDataEntryForm frm = new ProductsDataEntryForm();

            if (SearchResultDataGridView.SelectedRows.Count > 0)
            {
                int ID = (int)SearchResultDataGridView.SelectedRows[0].Cells["ProductID"].Value;

                if (MdiParent != null)
                {
                    frm.MdiParent = MdiParent;
                }

                frm.SearchDataSet = SearchDataset;
                frm.RecordNumber = SearchResultDataGridView.SelectedRows[0].Index;


                //Set the ProductID property
                frm.ProductID = ID;

                //Set form mode to Edit
                frm.FormMode = "Edit";

                //Load the data into the form for Edit
                frm.EditData(ID);

                //Show the form
                frm.Show();
                frm.BringToFront();
            }
        }
        catch (Exception ex)
        {
            PublishException(ex, METHOD_NAME);
        }
    }

    /// <summary>
    /// Chooses the mode from the user's rights at the moment of the click. For example, a user
    /// without edit rights who double-clicks product 7 gets FormMode set to "Edit", then
    /// overwritten with "View" before ViewData(7) runs.
    /// </summary>
    private void SearchResultDataGridView_DoubleClick(System.Object sender, System.EventArgs e)
    {
        const string METHOD_NAME = "SearchResultDataGridView_DoubleClick";

        try
        {
            ProductsDataEntryForm frm = new ProductsDataEntryForm();

            if (SearchResultDataGridView.SelectedRows.Count > 0)
            {
                int ID = (int)SearchResultDataGridView.SelectedRows[0].Cells["ProductID"].Value;

                if (MdiParent != null)
                {
                    frm.MdiParent = MdiParent;
                }

                frm.SearchDataSet = SearchDataset;
                frm.RecordNumber = SearchResultDataGridView.SelectedRows[0].Index;

                // Set the ProductID property
                frm.ProductID = ID;

                // Set form mode to Edit
                frm.FormMode = "Edit";

                // Determine from the business object if the object
                // can be edited or just viewed. 

                // Does the user have the rights to Edit the data?
                if (BLProducts.CanEditObject())
                {
                    // Load the data into the form for Edit
                    frm.EditData(ID);
                }
                else
                {
                    // Load the data into the form for View
                    frm.FormMode = "View";
                    frm.ViewData(ID);
                }

                //Show the form
                frm.Show();
                frm.BringToFront();
            }
        }
        catch (Exception ex)
        {
            PublishException(ex, METHOD_NAME);
        }
    }

    /// <summary>
    /// Opens an empty entry form by calling AddRecord before Show. Unlike view and edit, it passes
    /// no dataset, row index or MDI parent.
    /// </summary>
    private void btnNew_Click(System.Object sender, System.EventArgs e)
    {
        const string METHOD_NAME = "mnuNew_Click";

        try
        {
            ProductsDataEntryForm frm = new ProductsDataEntryForm();
            frm.AddRecord();
            frm.Show();
            frm.BringToFront();
        }
        catch (Exception ex)
        {
            PublishException(ex, METHOD_NAME);
        }
    }

    /// <summary>
    /// Deletes nothing unless a row is selected and the user answers Yes.
    /// </summary>
    private void btnDelete_Click(System.Object sender, System.EventArgs e)
    {
        const string METHOD_NAME = "btnDelete_Click";

        try
        {

            DialogResult result;

            if (SearchResultDataGridView.SelectedRows.Count > 0)
            {
                result = MessageBox.Show("Do you want the record?", "Delete", MessageBoxButtons.YesNo);

                if (result == DialogResult.Yes)
                {
                    int ID = (int)SearchResultDataGridView.SelectedRows[0].Cells["ProductID"].Value;
                    BLProducts.DeleteRecord(ID);
                    // Reloads from the data layer so the grid, the count label and SearchDataset
                    // are all rebuilt after the delete.
                    Search();
                }
            }
        }
        catch (Exception ex)
        {
            PublishException(ex, METHOD_NAME);
        }
    }

    #region Export
    /// <summary>
    /// Each export handler reuses the single SaveDialog, resets its filter, and passes
    /// SearchDataset with the chosen path to ExportManager. Cancelling the dialog exports nothing.
    /// </summary>
    protected void btnExportXLtable_Click(System.Object sender, System.EventArgs e)
    {
        const string METHOD_NAME = "btnExportXLtable_Click";

        try
        {
            // AddExtension is set again on every export because every handler shares the same
            // dialog instance.
            SaveDialog.AddExtension = true;
            SaveDialog.Filter = "Excel files (*.xls)|*.xls|All files (*.*)|*.*";
            DialogResult dlgResult = SaveDialog.ShowDialog(this);

            if (dlgResult == DialogResult.OK)
            {
                string FileName;
                FileName = SaveDialog.FileName;

                ExportManager.CreateXLTable(SearchDataset, FileName, true);
            }

        }
        catch (Exception ex)
        {
            PublishException(ex, METHOD_NAME);
        }
    }

    protected void btnExportPivotTable_Click(System.Object sender, System.EventArgs e)
    {
        const string METHOD_NAME = "btnExportPivotTable_Click";

        try
        {
            SaveDialog.AddExtension = true;
            SaveDialog.Filter = "Excel files (*.xls)|*.xls|All files (*.*)|*.*";
            DialogResult dlgResult = SaveDialog.ShowDialog(this);

            if (dlgResult == DialogResult.OK)
            {
                string FileName;
                FileName = SaveDialog.FileName;
                // The pivot column list holds a single name, ProductID.
                StringCollection pivotColumnList = new StringCollection();
                pivotColumnList.Add("ProductID");

                ExportManager.CreateXLPivotTable(SearchDataset, pivotColumnList, FileName, true);
            }
        }
        catch (Exception ex)
        {
            PublishException(ex, METHOD_NAME);
        }
    }

    protected void btnExportCSV_Click(System.Object sender, System.EventArgs e)
    {
        const string METHOD_NAME = "btnExportCSV_Click";

        try
        {
            SaveDialog.AddExtension = true;
            SaveDialog.Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*";
            DialogResult dlgResult = SaveDialog.ShowDialog(this);

            if (dlgResult == DialogResult.OK)
            {
                string FileName;
                FileName = SaveDialog.FileName;

                // The comma and tab exports both call CreateTextFile and differ only in the
                // TextExportFormat value.
                ExportManager.CreateTextFile(SearchDataset, ExportManager.TextExportFormat.CommaDelimited, FileName, true);
            }

        }
        catch (Exception ex)
        {
            PublishException(ex, METHOD_NAME);
        }
    }

    protected void btnExportTab_Click(System.Object sender, System.EventArgs e)
    {
        const string METHOD_NAME = "btnExportTab_Click";

        try
        {
            SaveDialog.AddExtension = true;
            SaveDialog.Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*";
            DialogResult dlgResult = SaveDialog.ShowDialog(this);

            if (dlgResult == DialogResult.OK)
            {
                string FileName;
                FileName = SaveDialog.FileName;

                ExportManager.CreateTextFile(SearchDataset, ExportManager.TextExportFormat.TabDelimited, FileName, true);
            }

        }
        catch (Exception ex)
        {
            PublishException(ex, METHOD_NAME);
        }
    }

    protected void btnExportToWord_Click(System.Object sender, System.EventArgs e)
    {
        const string METHOD_NAME = "btnExportToWord_Click";

        try
        {
            SaveDialog.AddExtension = true;
            SaveDialog.Filter = "Doc files (*.doc)|*.doc|All files (*.*)|*.*";
            DialogResult dlgResult = SaveDialog.ShowDialog(this);

            if (dlgResult == DialogResult.OK)
            {
                string FileName;
                FileName = SaveDialog.FileName;

                ExportManager.CreateWordTable(SearchDataset, FileName, true);
            }
        }
        catch (Exception ex)
        {
            PublishException(ex, METHOD_NAME);
        }
    }

    protected void btnXML_Click(System.Object sender, System.EventArgs e)
    {
        const string METHOD_NAME = "btnXML_Click";

        try
        {
            SaveDialog.AddExtension = true;
            SaveDialog.Filter = "XML files (*.xml)|*.xml|All files (*.*)|*.*";
            DialogResult dlgResult = SaveDialog.ShowDialog(this);

            if (dlgResult == DialogResult.OK)
            {
                string FileName;
                FileName = SaveDialog.FileName;
                ExportManager.CreateXml(SearchDataset, FileName, true);
            }


        }
        catch (Exception ex)
        {
            PublishException(ex, METHOD_NAME);
        }
    }
    #endregion

    /// <summary>
    /// Replaces the shared dataset, binds its first table to the grid and updates the count label,
    /// so a dataset with no tables makes Tables[0] throw. Exceptions are not caught here; they
    /// reach the calling handler's catch. For example, 77 rows shows "77 records retrieved".
    /// </summary>
    private void Search()
    {
        //Fill the Dataset
        SearchDataset = DLProducts.GetSearchDataSet();

        //Set data source to the Search Result DataGridview
        SearchResultDataGridView.DataSource = SearchDataset.Tables[0];

        lblRecordCount.Text = SearchDataset.Tables[0].Rows.Count + " records retrieved";
    }

    /// <summary>
    /// Apply the Authorization Rules
    /// </summary>
    private void ApplyAuthorizationRules()
    {
        //Search
        btnSearch.Enabled = BLProducts.CanGetObject();

        //View
        btnView.Enabled = BLProducts.CanGetObject();

        //Edit
        btnEdit.Enabled = BLProducts.CanEditObject();

        //New
        btnNew.Enabled = BLProducts.CanAddObject();

        //Delete
        btnDelete.Enabled = BLProducts.CanDeleteObject();
    }

    /// <summary>
    /// Builds one collection holding the class and method names, then hands the same exception and
    /// collection first to Display, shown with this form as owner, and then to Publish.
    /// </summary>
    private void PublishException(Exception ex, string MethodName)
    {

        try
        {
            // Setup dictionary object with additional information
            NameValueCollection dic = new NameValueCollection();
            dic.Add("ClassName", CLASS_NAME);
            dic.Add("MethodName", MethodName);

            //Use ExceptionPublisher to display the user exception (for debugging)
            // and to publish (log) the exception to log file
            ExceptionPublisher.Display(this, "Exception Display", ex, dic);
            // Publish runs only after Display returns; if Display throws, the catch below skips
            // logging as well.
            ExceptionPublisher.Publish(ex, dic);

        }
        catch
        {
            // No need to do anything
            //Severity is so high that we cannot log
            //or display a message.
        }
    }

    /// <summary>
    /// Disposes the designer's component container only on an explicit dispose; the null check
    /// covers the case where InitializeComponent never assigned it. The base call then disposes the
    /// form and its child controls.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
        if (disposing && components != null)
        {
            components.Dispose();
        }
        base.Dispose(disposing);
    }

    // NOTE: The following procedure is required by the Windows Form Designer
    private void InitializeComponent()
    {
        this.components = new System.ComponentModel.Container();
        this.SearchResultDataGridView = new System.Windows.Forms.DataGridView();
        this.SaveDialog = new SaveFileDialog();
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
        ((System.ComponentModel.ISupportInitialize)this.SearchResultDataGridView).BeginInit();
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
        // ProductsSearchForm
        // 
        this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
        this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
        this.AcceptButton = this.btnSearch;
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
        this.Load += new System.EventHandler(this.ProductsSearchForm_Load);
        ((System.ComponentModel.ISupportInitialize)this.SearchResultDataGridView).EndInit();
        this.Panel2.ResumeLayout(false);
        this.GroupBox1.ResumeLayout(false);
        this.ResumeLayout(false);
        this.PerformLayout();
    }

    /// <summary>
    /// These controls are created and laid out in InitializeComponent, which the constructor calls,
    /// so the handlers can use them without null checks.
    /// </summary>
    private DataGridView SearchResultDataGridView;
    private SaveFileDialog SaveDialog;
    private Button btnExportCSV;
    private Button btnExportPivotTable;
    private Button btnExportXLtable;
    private Button btnExportTab;
    private Label lblRecordCount;
    private Panel Panel2;
    private Button btnView;
    private Button btnEdit;
    private Button btnNew;
    private Button btnDelete;
    private Button btnSearch;
    private Button btnExportToWord;
    private Button btnXML;
    private GroupBox GroupBox1;
    /// <summary>
    /// Created in InitializeComponent and released in Dispose.
    /// </summary>
    private System.ComponentModel.IContainer components = null;
}

using System.Windows.Forms;

partial class ProductsDataEntryForm
{
    /// <summary>
    /// Required designer variable.
    /// </summary>
    private System.ComponentModel.IContainer components = null;

    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
    protected override void Dispose(bool disposing)
    {
        if (disposing && (components != null))
        {
            components.Dispose();
        }
        base.Dispose(disposing);
    }

    #region Windows Form Designer generated code

    /// <summary>
    /// Required method for Designer support - do not modify
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
        this.components = new System.ComponentModel.Container();
        this.ProductIDLabel = new System.Windows.Forms.Label();
        this.ProductIDTextBox = new System.Windows.Forms.TextBox();
        this.ProductNameLabel = new System.Windows.Forms.Label();
        this.ProductNameTextBox = new System.Windows.Forms.TextBox();
        this.SupplierIDLabel = new System.Windows.Forms.Label();
        this.SupplierIDTextBox = new System.Windows.Forms.TextBox();
        this.SupplierIDComboBox = new System.Windows.Forms.ComboBox();
        this.CategoryIDLabel = new System.Windows.Forms.Label();
        this.CategoryIDTextBox = new System.Windows.Forms.TextBox();
        this.CategoryIDComboBox = new System.Windows.Forms.ComboBox();
        this.QuantityPerUnitLabel = new System.Windows.Forms.Label();
        this.QuantityPerUnitTextBox = new System.Windows.Forms.TextBox();
        this.UnitPriceLabel = new System.Windows.Forms.Label();
        this.UnitPriceTextBox = new System.Windows.Forms.TextBox();
        this.UnitsInStockLabel = new System.Windows.Forms.Label();
        this.UnitsInStockTextBox = new System.Windows.Forms.TextBox();
        this.UnitsOnOrderLabel = new System.Windows.Forms.Label();
        this.UnitsOnOrderTextBox = new System.Windows.Forms.TextBox();
        this.ReorderLevelLabel = new System.Windows.Forms.Label();
        this.ReorderLevelTextBox = new System.Windows.Forms.TextBox();
        this.DiscontinuedLabel = new System.Windows.Forms.Label();
        this.DiscontinuedCheckBox = new System.Windows.Forms.CheckBox();
        this.BLProductsBindingSource = new System.Windows.Forms.BindingSource(components);
        this.GroupBox1 = new System.Windows.Forms.GroupBox();
        this.btnExportToWord = new Button();
        this.btnExportTab = new Button();
        this.btnExportXLtable = new Button();
        this.btnExportCSV = new Button();
        this.btnExportPivotTable = new Button();
        this.btnExportXML = new Button();
        this.GroupBox2 = new System.Windows.Forms.GroupBox();
        this.btnLast = new Button();
        this.btnFirst = new Button();
        this.SaveDialog = new SaveFileDialog();
        this.btnCancel = new Button();
        this.btnSave = new Button();
        this.btnNext = new Button();
        this.btnPrevious = new Button();
        this.btnDelete = new Button();
        this.btnAdd = new Button();
        this.optCurrentREcord = new RadioButton();
        this.optCurrentDataset = new RadioButton();
        this.ErrorProvider1 = new ErrorProvider(components);
        ((System.ComponentModel.ISupportInitialize)(this.ErrorProvider1)).BeginInit();
        this.GroupBox1.SuspendLayout();
        this.GroupBox2.SuspendLayout();
        this.SuspendLayout();
        // 
        // ProductIDLabel
        // 
        this.ProductIDLabel.AutoSize = true;
        this.ProductIDLabel.Location = new System.Drawing.Point(7, 38);
        this.ProductIDLabel.Name = "ProductIDLabel";
        this.ProductIDLabel.Size = new System.Drawing.Size(140, 13);
        this.ProductIDLabel.TabIndex = 1;
        this.ProductIDLabel.Text = "Product ID";
        // 
        // ProductIDTextBox
        // 
        this.ProductIDTextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.BLProductsBindingSource, "ProductID", true));
        this.ProductIDTextBox.Location = new System.Drawing.Point(129, 38);
        this.ProductIDTextBox.Name = "ProductIDTextBox";
        this.ProductIDTextBox.Size = new System.Drawing.Size(240, 20);
        this.ProductIDTextBox.TabIndex = 2;
        // 
        // ProductNameLabel
        // 
        this.ProductNameLabel.AutoSize = true;
        this.ProductNameLabel.Location = new System.Drawing.Point(7, 66);
        this.ProductNameLabel.Name = "ProductNameLabel";
        this.ProductNameLabel.Size = new System.Drawing.Size(140, 13);
        this.ProductNameLabel.TabIndex = 2;
        this.ProductNameLabel.Text = "Product Name";
        // 
        // ProductNameTextBox
        // 
        this.ProductNameTextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.BLProductsBindingSource, "ProductName", true));
        this.ProductNameTextBox.Location = new System.Drawing.Point(129, 66);
        this.ProductNameTextBox.Name = "ProductNameTextBox";
        this.ProductNameTextBox.Size = new System.Drawing.Size(240, 20);
        this.ProductNameTextBox.TabIndex = 3;
        // 
        // SupplierIDLabel
        // 
        this.SupplierIDLabel.AutoSize = true;
        this.SupplierIDLabel.Location = new System.Drawing.Point(7, 94);
        this.SupplierIDLabel.Name = "SupplierIDLabel";
        this.SupplierIDLabel.Size = new System.Drawing.Size(140, 13);
        this.SupplierIDLabel.TabIndex = 3;
        this.SupplierIDLabel.Text = "Supplier ID";
        // 
        // SupplierIDTextBox
        // 
        this.SupplierIDTextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.BLProductsBindingSource, "SupplierID", true));
        this.SupplierIDTextBox.Location = new System.Drawing.Point(129, 94);
        this.SupplierIDTextBox.Name = "SupplierIDTextBox";
        this.SupplierIDTextBox.Size = new System.Drawing.Size(64, 20);
        this.SupplierIDTextBox.TabIndex = 24;
        this.SupplierIDTextBox.ReadOnly = true;
        // 
        // SupplierIDComboBox
        // 
        this.SupplierIDComboBox.DataBindings.Add(new System.Windows.Forms.Binding("Text",this.BLProductsBindingSource,"SupplierID",true));
        this.SupplierIDComboBox.Location = new System.Drawing.Point(194, 94);
        this.SupplierIDComboBox.Name = "SupplierIDComboBox";
        this.SupplierIDComboBox.Size = new System.Drawing.Size(175, 20);
      this.SupplierIDComboBox.TabIndex = 4;
        this.SupplierIDComboBox.FormattingEnabled = true;
        this.SupplierIDComboBox.SelectedIndexChanged += new System.EventHandler(this.SupplierIDComboBox_SelectedIndexChanged);
        // 
        // CategoryIDLabel
        // 
        this.CategoryIDLabel.AutoSize = true;
        this.CategoryIDLabel.Location = new System.Drawing.Point(7, 122);
        this.CategoryIDLabel.Name = "CategoryIDLabel";
        this.CategoryIDLabel.Size = new System.Drawing.Size(140, 13);
        this.CategoryIDLabel.TabIndex = 4;
        this.CategoryIDLabel.Text = "Category ID";
        // 
        // CategoryIDTextBox
        // 
        this.CategoryIDTextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.BLProductsBindingSource, "CategoryID", true));
        this.CategoryIDTextBox.Location = new System.Drawing.Point(129, 122);
        this.CategoryIDTextBox.Name = "CategoryIDTextBox";
        this.CategoryIDTextBox.Size = new System.Drawing.Size(64, 20);
        this.CategoryIDTextBox.TabIndex = 24;
        this.CategoryIDTextBox.ReadOnly = true;
        // 
        // CategoryIDComboBox
        // 
        this.CategoryIDComboBox.DataBindings.Add(new System.Windows.Forms.Binding("Text",this.BLProductsBindingSource,"CategoryID",true));
        this.CategoryIDComboBox.Location = new System.Drawing.Point(194, 122);
        this.CategoryIDComboBox.Name = "CategoryIDComboBox";
        this.CategoryIDComboBox.Size = new System.Drawing.Size(175, 20);
      this.CategoryIDComboBox.TabIndex = 5;
        this.CategoryIDComboBox.FormattingEnabled = true;
        this.CategoryIDComboBox.SelectedIndexChanged += new System.EventHandler(this.CategoryIDComboBox_SelectedIndexChanged);
        // 
        // QuantityPerUnitLabel
        // 
        this.QuantityPerUnitLabel.AutoSize = true;
        this.QuantityPerUnitLabel.Location = new System.Drawing.Point(7, 150);
        this.QuantityPerUnitLabel.Name = "QuantityPerUnitLabel";
        this.QuantityPerUnitLabel.Size = new System.Drawing.Size(140, 13);
        this.QuantityPerUnitLabel.TabIndex = 5;
        this.QuantityPerUnitLabel.Text = "Quantity Per Unit";
        // 
        // QuantityPerUnitTextBox
        // 
        this.QuantityPerUnitTextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.BLProductsBindingSource, "QuantityPerUnit", true));
        this.QuantityPerUnitTextBox.Location = new System.Drawing.Point(129, 150);
        this.QuantityPerUnitTextBox.Name = "QuantityPerUnitTextBox";
        this.QuantityPerUnitTextBox.Size = new System.Drawing.Size(240, 20);
        this.QuantityPerUnitTextBox.TabIndex = 6;
        // 
        // UnitPriceLabel
        // 
        this.UnitPriceLabel.AutoSize = true;
        this.UnitPriceLabel.Location = new System.Drawing.Point(7, 178);
        this.UnitPriceLabel.Name = "UnitPriceLabel";
        this.UnitPriceLabel.Size = new System.Drawing.Size(140, 13);
        this.UnitPriceLabel.TabIndex = 6;
        this.UnitPriceLabel.Text = "Unit Price";
        // 
        // UnitPriceTextBox
        // 
        this.UnitPriceTextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.BLProductsBindingSource, "UnitPrice", true));
        this.UnitPriceTextBox.Location = new System.Drawing.Point(129, 178);
        this.UnitPriceTextBox.Name = "UnitPriceTextBox";
        this.UnitPriceTextBox.Size = new System.Drawing.Size(240, 20);
        this.UnitPriceTextBox.TabIndex = 7;
        // 
        // UnitsInStockLabel
        // 
        this.UnitsInStockLabel.AutoSize = true;
        this.UnitsInStockLabel.Location = new System.Drawing.Point(7, 206);
        this.UnitsInStockLabel.Name = "UnitsInStockLabel";
        this.UnitsInStockLabel.Size = new System.Drawing.Size(140, 13);
        this.UnitsInStockLabel.TabIndex = 7;
        this.UnitsInStockLabel.Text = "Units In Stock";
        // 
        // UnitsInStockTextBox
        // 
        this.UnitsInStockTextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.BLProductsBindingSource, "UnitsInStock", true));
        this.UnitsInStockTextBox.Location = new System.Drawing.Point(129, 206);
        this.UnitsInStockTextBox.Name = "UnitsInStockTextBox";
        this.UnitsInStockTextBox.Size = new System.Drawing.Size(240, 20);
        this.UnitsInStockTextBox.TabIndex = 8;
        // 
        // UnitsOnOrderLabel
        // 
        this.UnitsOnOrderLabel.AutoSize = true;
        this.UnitsOnOrderLabel.Location = new System.Drawing.Point(7, 234);
        this.UnitsOnOrderLabel.Name = "UnitsOnOrderLabel";
        this.UnitsOnOrderLabel.Size = new System.Drawing.Size(140, 13);
        this.UnitsOnOrderLabel.TabIndex = 8;
        this.UnitsOnOrderLabel.Text = "Units On Order";
        // 
        // UnitsOnOrderTextBox
        // 
        this.UnitsOnOrderTextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.BLProductsBindingSource, "UnitsOnOrder", true));
        this.UnitsOnOrderTextBox.Location = new System.Drawing.Point(129, 234);
        this.UnitsOnOrderTextBox.Name = "UnitsOnOrderTextBox";
        this.UnitsOnOrderTextBox.Size = new System.Drawing.Size(240, 20);
        this.UnitsOnOrderTextBox.TabIndex = 9;
        // 
        // ReorderLevelLabel
        // 
        this.ReorderLevelLabel.AutoSize = true;
        this.ReorderLevelLabel.Location = new System.Drawing.Point(7, 262);
        this.ReorderLevelLabel.Name = "ReorderLevelLabel";
        this.ReorderLevelLabel.Size = new System.Drawing.Size(140, 13);
        this.ReorderLevelLabel.TabIndex = 9;
        this.ReorderLevelLabel.Text = "Reorder Level";
        // 
        // ReorderLevelTextBox
        // 
        this.ReorderLevelTextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.BLProductsBindingSource, "ReorderLevel", true));
        this.ReorderLevelTextBox.Location = new System.Drawing.Point(129, 262);
        this.ReorderLevelTextBox.Name = "ReorderLevelTextBox";
        this.ReorderLevelTextBox.Size = new System.Drawing.Size(240, 20);
        this.ReorderLevelTextBox.TabIndex = 10;
        // 
        // DiscontinuedLabel
        // 
        this.DiscontinuedLabel.AutoSize = true;
        this.DiscontinuedLabel.Location = new System.Drawing.Point(7, 290);
        this.DiscontinuedLabel.Name = "DiscontinuedLabel";
        this.DiscontinuedLabel.Size = new System.Drawing.Size(140, 13);
        this.DiscontinuedLabel.TabIndex = 10;
        this.DiscontinuedLabel.Text = "Discontinued";
        // 
        // DiscontinuedCheckBox
        // 
        this.DiscontinuedCheckBox.DataBindings.Add(new System.Windows.Forms.Binding("Checked", this.BLProductsBindingSource, "Discontinued", true));
        this.DiscontinuedCheckBox.Location = new System.Drawing.Point(129, 290);
        this.DiscontinuedCheckBox.Name = "DiscontinuedCheckBox";
        this.DiscontinuedCheckBox.TabIndex = 11;
        // 
        // Form
        // 
        this.Controls.Add(this.ProductIDLabel);
        this.Controls.Add(this.ProductIDTextBox);
        this.Controls.Add(this.ProductNameLabel);
        this.Controls.Add(this.ProductNameTextBox);
        this.Controls.Add(this.SupplierIDLabel);
      this.Controls.Add(this.SupplierIDComboBox);
        this.Controls.Add(this.SupplierIDTextBox);
        this.Controls.Add(this.CategoryIDLabel);
      this.Controls.Add(this.CategoryIDComboBox);
        this.Controls.Add(this.CategoryIDTextBox);
        this.Controls.Add(this.QuantityPerUnitLabel);
        this.Controls.Add(this.QuantityPerUnitTextBox);
        this.Controls.Add(this.UnitPriceLabel);
        this.Controls.Add(this.UnitPriceTextBox);
        this.Controls.Add(this.UnitsInStockLabel);
        this.Controls.Add(this.UnitsInStockTextBox);
        this.Controls.Add(this.UnitsOnOrderLabel);
        this.Controls.Add(this.UnitsOnOrderTextBox);
        this.Controls.Add(this.ReorderLevelLabel);
        this.Controls.Add(this.ReorderLevelTextBox);
        this.Controls.Add(this.DiscontinuedLabel);
        this.Controls.Add(DiscontinuedCheckBox);
        this.ErrorProvider1.ContainerControl = this;
        this.ErrorProvider1.DataSource = this.BLProductsBindingSource.DataSource;
        this.GroupBox1.Controls.Add(this.btnExportXML);
        this.GroupBox1.Controls.Add(this.optCurrentDataset);
        this.GroupBox1.Controls.Add(this.optCurrentREcord);
        this.GroupBox1.Controls.Add(this.btnExportToWord );
        this.GroupBox1.Controls.Add(this.btnExportTab);
        this.GroupBox1.Controls.Add(this.btnExportXLtable);
        this.GroupBox1.Controls.Add(this.btnExportCSV);
        this.GroupBox1.Controls.Add(this.btnExportPivotTable);      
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
      this.GroupBox2.Controls.Add(this.btnAdd );
      this.GroupBox2.Controls.Add(this.btnDelete );
      this.GroupBox2.Controls.Add(this.btnLast);
      this.GroupBox2.Controls.Add(this.btnFirst);
      this.GroupBox2.Controls.Add(this.btnCancel);
      this.GroupBox2.Controls.Add(this.btnSave);
      this.GroupBox2.Controls.Add(this.btnPrevious);
      this.GroupBox2.Controls.Add(this.btnNext );
        this.GroupBox2.Dock = System.Windows.Forms.DockStyle.Top;
      this.GroupBox2.Location = new System.Drawing.Point(0, 0);
      this.GroupBox2.Name = "GroupBox2";
      this.GroupBox2.Size = new System.Drawing.Size(463, 32);
      this.GroupBox2.TabIndex = 25;
      this.GroupBox2.TabStop = false;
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
      // form
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.ClientSize = new System.Drawing.Size(610, 650);
      this.Controls.Add(this.GroupBox2);
      this.Controls.Add(this.GroupBox1);
      this.Name = CLASS_NAME;
      this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
      this.Text = "Data Entry Form";
      this.Load += new System.EventHandler(this.ProductsDataEntryForm_Load);
      this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.ProductsDataEntryForm_FormClosing);
      ((System.ComponentModel.ISupportInitialize)(this.ErrorProvider1)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.BLProductsBindingSource)).EndInit();
      this.ResumeLayout(false);
      this.PerformLayout();
    }

    #endregion

    private System.Windows.Forms.Label ProductIDLabel;
    private System.Windows.Forms.TextBox ProductIDTextBox;
    private System.Windows.Forms.Label ProductNameLabel;
    private System.Windows.Forms.TextBox ProductNameTextBox;
    private System.Windows.Forms.Label SupplierIDLabel;
    private System.Windows.Forms.TextBox SupplierIDTextBox;
    private System.Windows.Forms.ComboBox SupplierIDComboBox;
    private System.Windows.Forms.Label CategoryIDLabel;
    private System.Windows.Forms.TextBox CategoryIDTextBox;
    private System.Windows.Forms.ComboBox CategoryIDComboBox;
    private System.Windows.Forms.Label QuantityPerUnitLabel;
    private System.Windows.Forms.TextBox QuantityPerUnitTextBox;
    private System.Windows.Forms.Label UnitPriceLabel;
    private System.Windows.Forms.TextBox UnitPriceTextBox;
    private System.Windows.Forms.Label UnitsInStockLabel;
    private System.Windows.Forms.TextBox UnitsInStockTextBox;
    private System.Windows.Forms.Label UnitsOnOrderLabel;
    private System.Windows.Forms.TextBox UnitsOnOrderTextBox;
    private System.Windows.Forms.Label ReorderLevelLabel;
    private System.Windows.Forms.TextBox ReorderLevelTextBox;
    private System.Windows.Forms.Label DiscontinuedLabel;
    private System.Windows.Forms.CheckBox DiscontinuedCheckBox;
    private System.Windows.Forms.BindingSource BLProductsBindingSource;
    private System.Windows.Forms.ErrorProvider ErrorProvider1;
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
    protected System.Windows.Forms.RadioButton optCurrentREcord;
    protected System.Windows.Forms.RadioButton optCurrentDataset;
    protected System.Windows.Forms.SaveFileDialog SaveDialog;
    protected System.Windows.Forms.GroupBox GroupBox2;
    protected System.Windows.Forms.Button btnLast;
    protected System.Windows.Forms.Button btnFirst;
    protected System.Windows.Forms.Button btnExportXML;
    protected System.Windows.Forms.Button btnDelete;
    protected System.Windows.Forms.Button btnAdd;
}

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CustomersDataEntryForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.CustomerIDLabel = New System.Windows.Forms.Label
        Me.CustomerIDTextBox = New System.Windows.Forms.TextBox
        Me.CompanyNameLabel = New System.Windows.Forms.Label
        Me.CompanyNameTextBox = New System.Windows.Forms.TextBox
        Me.ContactNameLabel = New System.Windows.Forms.Label
        Me.ContactNameTextBox = New System.Windows.Forms.TextBox
        Me.ContactTitleLabel = New System.Windows.Forms.Label
        Me.ContactTitleTextBox = New System.Windows.Forms.TextBox
        Me.AddressLabel = New System.Windows.Forms.Label
        Me.AddressTextBox = New System.Windows.Forms.TextBox
        Me.CityLabel = New System.Windows.Forms.Label
        Me.CityTextBox = New System.Windows.Forms.TextBox
        Me.RegionLabel = New System.Windows.Forms.Label
        Me.RegionTextBox = New System.Windows.Forms.TextBox
        Me.PostalCodeLabel = New System.Windows.Forms.Label
        Me.PostalCodeTextBox = New System.Windows.Forms.TextBox
        Me.CountryLabel = New System.Windows.Forms.Label
        Me.CountryTextBox = New System.Windows.Forms.TextBox
        Me.PhoneLabel = New System.Windows.Forms.Label
        Me.PhoneTextBox = New System.Windows.Forms.TextBox
        Me.FaxLabel = New System.Windows.Forms.Label
        Me.FaxTextBox = New System.Windows.Forms.TextBox
        Me.OrdersOrderIDDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.OrdersCustomerIDDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.OrdersEmployeeIDDataGridViewComboBoxColumn = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.OrdersEmployeeIDBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        CType(Me.OrdersEmployeeIDBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.OrdersOrderDateDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.OrdersRequiredDateDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.OrdersShippedDateDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.OrdersShipViaDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.OrdersFreightDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.OrdersShipNameDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.OrdersShipAddressDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.OrdersShipCityDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.OrdersShipRegionDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.OrdersShipPostalCodeDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.OrdersShipCountryDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.tabOrders = New System.Windows.Forms.TabPage
        Me.OrdersGridView = New System.Windows.Forms.DataGridView
        Me.BLCustomersOrdersBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.BLCustomersBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.ChildrenTabControl = New System.Windows.Forms.TabControl
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.btnExportToWord = New System.Windows.Forms.Button
        Me.btnExportTab = New System.Windows.Forms.Button
        Me.btnExportXLtable = New System.Windows.Forms.Button
        Me.btnExportCSV = New System.Windows.Forms.Button
        Me.btnExportPivotTable = New System.Windows.Forms.Button
        Me.btnExportXML = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.btnLast = New System.Windows.Forms.Button
        Me.btnFirst = New System.Windows.Forms.Button
        Me.SaveDialog = New System.Windows.Forms.SaveFileDialog
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnNext = New System.Windows.Forms.Button
        Me.btnPrevious = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnAdd = New System.Windows.Forms.Button
        Me.optCurrentREcord = New System.Windows.Forms.RadioButton
        Me.optCurrentDataset = New System.Windows.Forms.RadioButton
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.ChildrenTabControl.SuspendLayout()
        CType(Me.BLCustomersOrdersBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OrdersGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BLCustomersOrdersBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'CustomerIDLabel
        '
        Me.CustomerIDLabel.AutoSize = True
        Me.CustomerIDLabel.Location = New System.Drawing.Point(7, 38)
        Me.CustomerIDLabel.Name = "CustomerIDLabel"
        Me.CustomerIDLabel.Size = New System.Drawing.Size(140, 13)
        Me.CustomerIDLabel.TabIndex = 1
        Me.CustomerIDLabel.Text = "Customer ID"
        '
        'CustomerIDTextBox
        '
        Me.CustomerIDTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BLCustomersBindingSource, "CustomerID", True))
        Me.CustomerIDTextBox.Location = New System.Drawing.Point(129, 38)
        Me.CustomerIDTextBox.Name = "CustomerIDTextBox"
        Me.CustomerIDTextBox.Size = New System.Drawing.Size(240, 20)
        Me.CustomerIDTextBox.TabIndex = 2
        Me.CustomerIDTextBox.MaxLength = 5
        '
        'CompanyNameLabel
        '
        Me.CompanyNameLabel.AutoSize = True
        Me.CompanyNameLabel.Location = New System.Drawing.Point(7, 66)
        Me.CompanyNameLabel.Name = "CompanyNameLabel"
        Me.CompanyNameLabel.Size = New System.Drawing.Size(140, 13)
        Me.CompanyNameLabel.TabIndex = 2
        Me.CompanyNameLabel.Text = "Company Name"
        '
        'CompanyNameTextBox
        '
        Me.CompanyNameTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BLCustomersBindingSource, "CompanyName", True))
        Me.CompanyNameTextBox.Location = New System.Drawing.Point(129, 66)
        Me.CompanyNameTextBox.Name = "CompanyNameTextBox"
        Me.CompanyNameTextBox.Size = New System.Drawing.Size(240, 20)
        Me.CompanyNameTextBox.TabIndex = 3
        Me.CompanyNameTextBox.MaxLength = 40
        '
        'ContactNameLabel
        '
        Me.ContactNameLabel.AutoSize = True
        Me.ContactNameLabel.Location = New System.Drawing.Point(7, 94)
        Me.ContactNameLabel.Name = "ContactNameLabel"
        Me.ContactNameLabel.Size = New System.Drawing.Size(140, 13)
        Me.ContactNameLabel.TabIndex = 3
        Me.ContactNameLabel.Text = "Contact Name"
        '
        'ContactNameTextBox
        '
        Me.ContactNameTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BLCustomersBindingSource, "ContactName", True))
        Me.ContactNameTextBox.Location = New System.Drawing.Point(129, 94)
        Me.ContactNameTextBox.Name = "ContactNameTextBox"
        Me.ContactNameTextBox.Size = New System.Drawing.Size(240, 20)
        Me.ContactNameTextBox.TabIndex = 4
        Me.ContactNameTextBox.MaxLength = 30
        '
        'ContactTitleLabel
        '
        Me.ContactTitleLabel.AutoSize = True
        Me.ContactTitleLabel.Location = New System.Drawing.Point(7, 122)
        Me.ContactTitleLabel.Name = "ContactTitleLabel"
        Me.ContactTitleLabel.Size = New System.Drawing.Size(140, 13)
        Me.ContactTitleLabel.TabIndex = 4
        Me.ContactTitleLabel.Text = "Contact Title"
        '
        'ContactTitleTextBox
        '
        Me.ContactTitleTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BLCustomersBindingSource, "ContactTitle", True))
        Me.ContactTitleTextBox.Location = New System.Drawing.Point(129, 122)
        Me.ContactTitleTextBox.Name = "ContactTitleTextBox"
        Me.ContactTitleTextBox.Size = New System.Drawing.Size(240, 20)
        Me.ContactTitleTextBox.TabIndex = 5
        Me.ContactTitleTextBox.MaxLength = 30
        '
        'AddressLabel
        '
        Me.AddressLabel.AutoSize = True
        Me.AddressLabel.Location = New System.Drawing.Point(7, 150)
        Me.AddressLabel.Name = "AddressLabel"
        Me.AddressLabel.Size = New System.Drawing.Size(140, 13)
        Me.AddressLabel.TabIndex = 5
        Me.AddressLabel.Text = "Address"
        '
        'AddressTextBox
        '
        Me.AddressTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BLCustomersBindingSource, "Address", True))
        Me.AddressTextBox.Location = New System.Drawing.Point(129, 150)
        Me.AddressTextBox.Name = "AddressTextBox"
        Me.AddressTextBox.Size = New System.Drawing.Size(240, 20)
        Me.AddressTextBox.TabIndex = 6
        Me.AddressTextBox.MaxLength = 60
        '
        'CityLabel
        '
        Me.CityLabel.AutoSize = True
        Me.CityLabel.Location = New System.Drawing.Point(7, 178)
        Me.CityLabel.Name = "CityLabel"
        Me.CityLabel.Size = New System.Drawing.Size(140, 13)
        Me.CityLabel.TabIndex = 6
        Me.CityLabel.Text = "City"
        '
        'CityTextBox
        '
        Me.CityTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BLCustomersBindingSource, "City", True))
        Me.CityTextBox.Location = New System.Drawing.Point(129, 178)
        Me.CityTextBox.Name = "CityTextBox"
        Me.CityTextBox.Size = New System.Drawing.Size(240, 20)
        Me.CityTextBox.TabIndex = 7
        Me.CityTextBox.MaxLength = 15
        '
        'RegionLabel
        '
        Me.RegionLabel.AutoSize = True
        Me.RegionLabel.Location = New System.Drawing.Point(7, 206)
        Me.RegionLabel.Name = "RegionLabel"
        Me.RegionLabel.Size = New System.Drawing.Size(140, 13)
        Me.RegionLabel.TabIndex = 7
        Me.RegionLabel.Text = "Region"
        '
        'RegionTextBox
        '
        Me.RegionTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BLCustomersBindingSource, "Region", True))
        Me.RegionTextBox.Location = New System.Drawing.Point(129, 206)
        Me.RegionTextBox.Name = "RegionTextBox"
        Me.RegionTextBox.Size = New System.Drawing.Size(240, 20)
        Me.RegionTextBox.TabIndex = 8
        Me.RegionTextBox.MaxLength = 15
        '
        'PostalCodeLabel
        '
        Me.PostalCodeLabel.AutoSize = True
        Me.PostalCodeLabel.Location = New System.Drawing.Point(7, 234)
        Me.PostalCodeLabel.Name = "PostalCodeLabel"
        Me.PostalCodeLabel.Size = New System.Drawing.Size(140, 13)
        Me.PostalCodeLabel.TabIndex = 8
        Me.PostalCodeLabel.Text = "Postal Code"
        '
        'PostalCodeTextBox
        '
        Me.PostalCodeTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BLCustomersBindingSource, "PostalCode", True))
        Me.PostalCodeTextBox.Location = New System.Drawing.Point(129, 234)
        Me.PostalCodeTextBox.Name = "PostalCodeTextBox"
        Me.PostalCodeTextBox.Size = New System.Drawing.Size(240, 20)
        Me.PostalCodeTextBox.TabIndex = 9
        Me.PostalCodeTextBox.MaxLength = 10
        '
        'CountryLabel
        '
        Me.CountryLabel.AutoSize = True
        Me.CountryLabel.Location = New System.Drawing.Point(7, 262)
        Me.CountryLabel.Name = "CountryLabel"
        Me.CountryLabel.Size = New System.Drawing.Size(140, 13)
        Me.CountryLabel.TabIndex = 9
        Me.CountryLabel.Text = "Country"
        '
        'CountryTextBox
        '
        Me.CountryTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BLCustomersBindingSource, "Country", True))
        Me.CountryTextBox.Location = New System.Drawing.Point(129, 262)
        Me.CountryTextBox.Name = "CountryTextBox"
        Me.CountryTextBox.Size = New System.Drawing.Size(240, 20)
        Me.CountryTextBox.TabIndex = 10
        Me.CountryTextBox.MaxLength = 15
        '
        'PhoneLabel
        '
        Me.PhoneLabel.AutoSize = True
        Me.PhoneLabel.Location = New System.Drawing.Point(7, 290)
        Me.PhoneLabel.Name = "PhoneLabel"
        Me.PhoneLabel.Size = New System.Drawing.Size(140, 13)
        Me.PhoneLabel.TabIndex = 10
        Me.PhoneLabel.Text = "Phone"
        '
        'PhoneTextBox
        '
        Me.PhoneTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BLCustomersBindingSource, "Phone", True))
        Me.PhoneTextBox.Location = New System.Drawing.Point(129, 290)
        Me.PhoneTextBox.Name = "PhoneTextBox"
        Me.PhoneTextBox.Size = New System.Drawing.Size(240, 20)
        Me.PhoneTextBox.TabIndex = 11
        Me.PhoneTextBox.MaxLength = 24
        '
        'FaxLabel
        '
        Me.FaxLabel.AutoSize = True
        Me.FaxLabel.Location = New System.Drawing.Point(7, 318)
        Me.FaxLabel.Name = "FaxLabel"
        Me.FaxLabel.Size = New System.Drawing.Size(140, 13)
        Me.FaxLabel.TabIndex = 11
        Me.FaxLabel.Text = "Fax"
        '
        'FaxTextBox
        '
        Me.FaxTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BLCustomersBindingSource, "Fax", True))
        Me.FaxTextBox.Location = New System.Drawing.Point(129, 318)
        Me.FaxTextBox.Name = "FaxTextBox"
        Me.FaxTextBox.Size = New System.Drawing.Size(240, 20)
        Me.FaxTextBox.TabIndex = 12
        Me.FaxTextBox.MaxLength = 24
        '
        'ChildrenTabControl
        '
        Me.ChildrenTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ChildrenTabControl.Location = New System.Drawing.Point(0, 0)
        Me.ChildrenTabControl.Name = "ChildrenTabControl"
        Me.ChildrenTabControl.SelectedIndex = 0
        Me.ChildrenTabControl.Size = New System.Drawing.Size(535, 506)
        Me.ChildrenTabControl.TabIndex = 0
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 25)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.CustomerIDLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.CustomerIDTextBox)
        Me.SplitContainer1.Panel1.Controls.Add(Me.CompanyNameLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.CompanyNameTextBox)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ContactNameLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ContactNameTextBox)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ContactTitleLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ContactTitleTextBox)
        Me.SplitContainer1.Panel1.Controls.Add(Me.AddressLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.AddressTextBox)
        Me.SplitContainer1.Panel1.Controls.Add(Me.CityLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.CityTextBox)
        Me.SplitContainer1.Panel1.Controls.Add(Me.RegionLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.RegionTextBox)
        Me.SplitContainer1.Panel1.Controls.Add(Me.PostalCodeLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.PostalCodeTextBox)
        Me.SplitContainer1.Panel1.Controls.Add(Me.CountryLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.CountryTextBox)
        Me.SplitContainer1.Panel1.Controls.Add(Me.PhoneLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.PhoneTextBox)
        Me.SplitContainer1.Panel1.Controls.Add(Me.FaxLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.FaxTextBox)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.ChildrenTabControl)
        Me.SplitContainer1.Size = New System.Drawing.Size(731, 461)
        Me.SplitContainer1.SplitterDistance = 376
        Me.SplitContainer1.TabIndex = 24
        '
        'OrdersGridView
        '
        Me.OrdersGridView.AutoGenerateColumns = False
        Me.OrdersGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.BLCustomersOrdersBindingSource.DataSource = GetType(VBNorthwindWinDemo.CustomersOrdersCollection)
        Me.OrdersGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.OrdersOrderIDDataGridViewTextBoxColumn, Me.OrdersCustomerIDDataGridViewTextBoxColumn, Me.OrdersEmployeeIDDataGridViewComboBoxColumn, Me.OrdersOrderDateDataGridViewTextBoxColumn, Me.OrdersRequiredDateDataGridViewTextBoxColumn, Me.OrdersShippedDateDataGridViewTextBoxColumn, Me.OrdersShipViaDataGridViewTextBoxColumn, Me.OrdersFreightDataGridViewTextBoxColumn, Me.OrdersShipNameDataGridViewTextBoxColumn, Me.OrdersShipAddressDataGridViewTextBoxColumn, Me.OrdersShipCityDataGridViewTextBoxColumn, Me.OrdersShipRegionDataGridViewTextBoxColumn, Me.OrdersShipPostalCodeDataGridViewTextBoxColumn, Me.OrdersShipCountryDataGridViewTextBoxColumn})
        Me.OrdersGridView.DataSource = Me.BLCustomersOrdersBindingSource
        Me.OrdersGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OrdersGridView.Location = New System.Drawing.Point(0, 0)
        Me.OrdersGridView.Name = "OrdersGridView"
        Me.OrdersGridView.Size = New System.Drawing.Size(351, 461)
        Me.OrdersGridView.TabIndex = 0
        '
        'ChildrenTabControl
        '
        Me.ChildrenTabControl.Controls.Add(Me.tabOrders)
        '
        'tabOrders
        '
        Me.tabOrders.Controls.Add(Me.OrdersGridView)
        Me.tabOrders.Location = New System.Drawing.Point(4, 22)
        Me.tabOrders.Name = "tabOrders"
        Me.tabOrders.Padding = New System.Windows.Forms.Padding(3)
        Me.tabOrders.Size = New System.Drawing.Size(527, 480)
        Me.tabOrders.TabIndex = 0
        Me.tabOrders.Text = "Orders"
        Me.tabOrders.UseVisualStyleBackColor = True
        '
        'OrdersOrderIDDataGridViewTextBoxColumn
        '
        Me.OrdersOrderIDDataGridViewTextBoxColumn.DataPropertyName = "OrderID"
        Me.OrdersOrderIDDataGridViewTextBoxColumn.HeaderText = "Order ID"
        Me.OrdersOrderIDDataGridViewTextBoxColumn.Name = "OrdersOrderIDDataGridViewTextBoxColumn"
        '
        'OrdersCustomerIDDataGridViewTextBoxColumn
        '
        Me.OrdersCustomerIDDataGridViewTextBoxColumn.DataPropertyName = "CustomerID"
        Me.OrdersCustomerIDDataGridViewTextBoxColumn.HeaderText = "Customer ID"
        Me.OrdersCustomerIDDataGridViewTextBoxColumn.Name = "OrdersCustomerIDDataGridViewTextBoxColumn"
        '
        'OrdersEmployeeIDDataGridViewComboBoxColumn
        '
        Me.OrdersEmployeeIDDataGridViewComboBoxColumn.DataPropertyName = "EmployeeID"
        Me.OrdersEmployeeIDDataGridViewComboBoxColumn.HeaderText = "EmployeeID"
        Me.OrdersEmployeeIDDataGridViewComboBoxColumn.Name = "OrdersEmployeeIDDataGridViewComboBoxColumn"
        Me.OrdersEmployeeIDDataGridViewComboBoxColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.OrdersEmployeeIDDataGridViewComboBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'OrdersOrderDateDataGridViewTextBoxColumn
        '
        Me.OrdersOrderDateDataGridViewTextBoxColumn.DataPropertyName = "OrderDate"
        Me.OrdersOrderDateDataGridViewTextBoxColumn.HeaderText = "Order Date"
        Me.OrdersOrderDateDataGridViewTextBoxColumn.Name = "OrdersOrderDateDataGridViewTextBoxColumn"
        '
        'OrdersRequiredDateDataGridViewTextBoxColumn
        '
        Me.OrdersRequiredDateDataGridViewTextBoxColumn.DataPropertyName = "RequiredDate"
        Me.OrdersRequiredDateDataGridViewTextBoxColumn.HeaderText = "Required Date"
        Me.OrdersRequiredDateDataGridViewTextBoxColumn.Name = "OrdersRequiredDateDataGridViewTextBoxColumn"
        '
        'OrdersShippedDateDataGridViewTextBoxColumn
        '
        Me.OrdersShippedDateDataGridViewTextBoxColumn.DataPropertyName = "ShippedDate"
        Me.OrdersShippedDateDataGridViewTextBoxColumn.HeaderText = "Shipped Date"
        Me.OrdersShippedDateDataGridViewTextBoxColumn.Name = "OrdersShippedDateDataGridViewTextBoxColumn"
        '
        'OrdersShipViaDataGridViewTextBoxColumn
        '
        Me.OrdersShipViaDataGridViewTextBoxColumn.DataPropertyName = "ShipVia"
        Me.OrdersShipViaDataGridViewTextBoxColumn.HeaderText = "Ship Via"
        Me.OrdersShipViaDataGridViewTextBoxColumn.Name = "OrdersShipViaDataGridViewTextBoxColumn"
        '
        'OrdersFreightDataGridViewTextBoxColumn
        '
        Me.OrdersFreightDataGridViewTextBoxColumn.DataPropertyName = "Freight"
        Me.OrdersFreightDataGridViewTextBoxColumn.HeaderText = "Freight"
        Me.OrdersFreightDataGridViewTextBoxColumn.Name = "OrdersFreightDataGridViewTextBoxColumn"
        '
        'OrdersShipNameDataGridViewTextBoxColumn
        '
        Me.OrdersShipNameDataGridViewTextBoxColumn.DataPropertyName = "ShipName"
        Me.OrdersShipNameDataGridViewTextBoxColumn.HeaderText = "Ship Name"
        Me.OrdersShipNameDataGridViewTextBoxColumn.Name = "OrdersShipNameDataGridViewTextBoxColumn"
        '
        'OrdersShipAddressDataGridViewTextBoxColumn
        '
        Me.OrdersShipAddressDataGridViewTextBoxColumn.DataPropertyName = "ShipAddress"
        Me.OrdersShipAddressDataGridViewTextBoxColumn.HeaderText = "Ship Address"
        Me.OrdersShipAddressDataGridViewTextBoxColumn.Name = "OrdersShipAddressDataGridViewTextBoxColumn"
        '
        'OrdersShipCityDataGridViewTextBoxColumn
        '
        Me.OrdersShipCityDataGridViewTextBoxColumn.DataPropertyName = "ShipCity"
        Me.OrdersShipCityDataGridViewTextBoxColumn.HeaderText = "Ship City"
        Me.OrdersShipCityDataGridViewTextBoxColumn.Name = "OrdersShipCityDataGridViewTextBoxColumn"
        '
        'OrdersShipRegionDataGridViewTextBoxColumn
        '
        Me.OrdersShipRegionDataGridViewTextBoxColumn.DataPropertyName = "ShipRegion"
        Me.OrdersShipRegionDataGridViewTextBoxColumn.HeaderText = "Ship Region"
        Me.OrdersShipRegionDataGridViewTextBoxColumn.Name = "OrdersShipRegionDataGridViewTextBoxColumn"
        '
        'OrdersShipPostalCodeDataGridViewTextBoxColumn
        '
        Me.OrdersShipPostalCodeDataGridViewTextBoxColumn.DataPropertyName = "ShipPostalCode"
        Me.OrdersShipPostalCodeDataGridViewTextBoxColumn.HeaderText = "Ship Postal Code"
        Me.OrdersShipPostalCodeDataGridViewTextBoxColumn.Name = "OrdersShipPostalCodeDataGridViewTextBoxColumn"
        '
        'OrdersShipCountryDataGridViewTextBoxColumn
        '
        Me.OrdersShipCountryDataGridViewTextBoxColumn.DataPropertyName = "ShipCountry"
        Me.OrdersShipCountryDataGridViewTextBoxColumn.HeaderText = "Ship Country"
        Me.OrdersShipCountryDataGridViewTextBoxColumn.Name = "OrdersShipCountryDataGridViewTextBoxColumn"
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        Me.ErrorProvider1.DataSource = Me.BLCustomersBindingSource.DataSource
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnExportXML)
        Me.GroupBox1.Controls.Add(Me.optCurrentDataset)
        Me.GroupBox1.Controls.Add(Me.optCurrentREcord)
        Me.GroupBox1.Controls.Add(Me.btnExportToWord)
        Me.GroupBox1.Controls.Add(Me.btnExportTab)
        Me.GroupBox1.Controls.Add(Me.btnExportXLtable)
        Me.GroupBox1.Controls.Add(Me.btnExportCSV)
        Me.GroupBox1.Controls.Add(Me.btnExportPivotTable)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(0, 434)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(463, 72)
        Me.GroupBox1.TabIndex = 24
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Export As"
        '
        'btnExportXML
        '
        Me.btnExportXML.Location = New System.Drawing.Point(215, 45)
        Me.btnExportXML.Name = "btnExportXML"
        Me.btnExportXML.Size = New System.Drawing.Size(100, 20)
        Me.btnExportXML.TabIndex = 13
        Me.btnExportXML.Text = "XML File"
        Me.btnExportXML.UseVisualStyleBackColor = False
        '
        'optCurrentDataset
        '
        Me.optCurrentDataset.AutoSize = True
        Me.optCurrentDataset.Location = New System.Drawing.Point(322, 49)
        Me.optCurrentDataset.Name = "optCurrentDataset"
        Me.optCurrentDataset.Size = New System.Drawing.Size(132, 17)
        Me.optCurrentDataset.TabIndex = 12
        Me.optCurrentDataset.Text = "Export Current Dataset"
        Me.optCurrentDataset.UseVisualStyleBackColor = True
        '
        'optCurrentREcord
        '
        Me.optCurrentREcord.AutoSize = True
        Me.optCurrentREcord.Checked = True
        Me.optCurrentREcord.Location = New System.Drawing.Point(320, 22)
        Me.optCurrentREcord.Name = "optCurrentREcord"
        Me.optCurrentREcord.Size = New System.Drawing.Size(130, 17)
        Me.optCurrentREcord.TabIndex = 11
        Me.optCurrentREcord.TabStop = True
        Me.optCurrentREcord.Text = "Export Current Record"
        Me.optCurrentREcord.UseVisualStyleBackColor = True
        '
        'btnExportToWord
        '
        Me.btnExportToWord.Location = New System.Drawing.Point(3, 22)
        Me.btnExportToWord.Name = "btnExportToWord"
        Me.btnExportToWord.Size = New System.Drawing.Size(100, 20)
        Me.btnExportToWord.TabIndex = 9
        Me.btnExportToWord.Text = "Word Table"
        Me.btnExportToWord.UseVisualStyleBackColor = False
        '
        'btnExportTab
        '
        Me.btnExportTab.Location = New System.Drawing.Point(4, 45)
        Me.btnExportTab.Name = "btnExportTab"
        Me.btnExportTab.Size = New System.Drawing.Size(100, 20)
        Me.btnExportTab.TabIndex = 5
        Me.btnExportTab.Text = "Tab Delimited"
        Me.btnExportTab.UseVisualStyleBackColor = False
        '
        'btnExportXLtable
        '
        Me.btnExportXLtable.Location = New System.Drawing.Point(109, 22)
        Me.btnExportXLtable.Name = "btnExportXLtable"
        Me.btnExportXLtable.Size = New System.Drawing.Size(100, 20)
        Me.btnExportXLtable.TabIndex = 8
        Me.btnExportXLtable.Text = "Excel Table"
        Me.btnExportXLtable.UseVisualStyleBackColor = False
        '
        'btnExportCSV
        '
        Me.btnExportCSV.Location = New System.Drawing.Point(109, 45)
        Me.btnExportCSV.Name = "btnExportCSV"
        Me.btnExportCSV.Size = New System.Drawing.Size(100, 20)
        Me.btnExportCSV.TabIndex = 6
        Me.btnExportCSV.Text = "Comma Delimited"
        Me.btnExportCSV.UseVisualStyleBackColor = False
        '
        'btnExportPivotTable
        '
        Me.btnExportPivotTable.Location = New System.Drawing.Point(215, 22)
        Me.btnExportPivotTable.Name = "btnExportPivotTable"
        Me.btnExportPivotTable.Size = New System.Drawing.Size(100, 20)
        Me.btnExportPivotTable.TabIndex = 7
        Me.btnExportPivotTable.Text = "Excel Pivot"
        Me.btnExportPivotTable.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btnAdd)
        Me.GroupBox2.Controls.Add(Me.btnDelete)
        Me.GroupBox2.Controls.Add(Me.btnLast)
        Me.GroupBox2.Controls.Add(Me.btnFirst)
        Me.GroupBox2.Controls.Add(Me.btnCancel)
        Me.GroupBox2.Controls.Add(Me.btnSave)
        Me.GroupBox2.Controls.Add(Me.btnPrevious)
        Me.GroupBox2.Controls.Add(Me.btnNext)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(463, 32)
        Me.GroupBox2.TabIndex = 25
        Me.GroupBox2.TabStop = False
        '
        'btnLast
        '
        Me.btnLast.Location = New System.Drawing.Point(175, 9)
        Me.btnLast.Name = "btnLast"
        Me.btnLast.Size = New System.Drawing.Size(49, 20)
        Me.btnLast.TabIndex = 5
        Me.btnLast.Text = ">>"
        Me.btnLast.UseVisualStyleBackColor = False
        '
        'btnFirst
        '
        Me.btnFirst.Location = New System.Drawing.Point(10, 9)
        Me.btnFirst.Name = "btnFirst"
        Me.btnFirst.Size = New System.Drawing.Size(49, 20)
        Me.btnFirst.TabIndex = 4
        Me.btnFirst.Text = "<<"
        Me.btnFirst.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(395, 9)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(49, 20)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(230, 9)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(49, 20)
        Me.btnSave.TabIndex = 2
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'btnPrevious
        '
        Me.btnPrevious.Location = New System.Drawing.Point(120, 9)
        Me.btnPrevious.Name = "btnPrevious"
        Me.btnPrevious.Size = New System.Drawing.Size(49, 20)
        Me.btnPrevious.TabIndex = 1
        Me.btnPrevious.Text = "<"
        Me.btnPrevious.UseVisualStyleBackColor = False
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(65, 9)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(49, 20)
        Me.btnNext.TabIndex = 0
        Me.btnNext.Text = ">"
        Me.btnNext.UseVisualStyleBackColor = False
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(340, 9)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(49, 20)
        Me.btnDelete.TabIndex = 6
        Me.btnDelete.Text = "Delete"
        Me.btnDelete.UseVisualStyleBackColor = False
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(285, 9)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(49, 20)
        Me.btnAdd.TabIndex = 7
        Me.btnAdd.Text = "Add"
        Me.btnAdd.UseVisualStyleBackColor = False
        '
        'CustomersDataEntryForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(902, 600)
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox1)
        Me.Name = "CustomersDataEntryForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Data Entry Form"
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BLCustomersBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BLCustomersBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OrdersEmployeeIDBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Controls.Add(Me.SplitContainer1)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.ChildrenTabControl.ResumeLayout(False)
        Me.tabOrders.ResumeLayout(False)
        Me.tabOrders.ResumeLayout(False)
        CType(Me.OrdersGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BLCustomersOrdersBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CustomerIDLabel As System.Windows.Forms.Label
    Friend WithEvents CustomerIDTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CompanyNameLabel As System.Windows.Forms.Label
    Friend WithEvents CompanyNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ContactNameLabel As System.Windows.Forms.Label
    Friend WithEvents ContactNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ContactTitleLabel As System.Windows.Forms.Label
    Friend WithEvents ContactTitleTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AddressLabel As System.Windows.Forms.Label
    Friend WithEvents AddressTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CityLabel As System.Windows.Forms.Label
    Friend WithEvents CityTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RegionLabel As System.Windows.Forms.Label
    Friend WithEvents RegionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PostalCodeLabel As System.Windows.Forms.Label
    Friend WithEvents PostalCodeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CountryLabel As System.Windows.Forms.Label
    Friend WithEvents CountryTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PhoneLabel As System.Windows.Forms.Label
    Friend WithEvents PhoneTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FaxLabel As System.Windows.Forms.Label
    Friend WithEvents FaxTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BLCustomersBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents ChildrenTabControl As System.Windows.Forms.TabControl
    Friend WithEvents BLCustomersOrdersBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents tabOrders As System.Windows.Forms.TabPage
    Friend WithEvents OrdersGridView As System.Windows.Forms.DataGridView
    Friend WithEvents OrdersOrderIDDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OrdersCustomerIDDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OrdersEmployeeIDDataGridViewComboBoxColumn As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents OrdersEmployeeIDBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents OrdersOrderDateDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OrdersRequiredDateDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OrdersShippedDateDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OrdersShipViaDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OrdersFreightDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OrdersShipNameDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OrdersShipAddressDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OrdersShipCityDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OrdersShipRegionDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OrdersShipPostalCodeDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OrdersShipCountryDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnExportToWord As System.Windows.Forms.Button
    Friend WithEvents btnExportTab As System.Windows.Forms.Button
    Friend WithEvents btnExportXLtable As System.Windows.Forms.Button
    Friend WithEvents btnExportCSV As System.Windows.Forms.Button
    Friend WithEvents btnExportPivotTable As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnPrevious As System.Windows.Forms.Button
    Friend WithEvents optCurrentREcord As System.Windows.Forms.RadioButton
    Friend WithEvents optCurrentDataset As System.Windows.Forms.RadioButton
    Friend WithEvents SaveDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnLast As System.Windows.Forms.Button
    Friend WithEvents btnFirst As System.Windows.Forms.Button
    Friend WithEvents btnExportXML As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button

End Class

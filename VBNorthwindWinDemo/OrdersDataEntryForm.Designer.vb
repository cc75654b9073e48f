<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OrdersDataEntryForm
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
        Me.OrderIDLabel = New System.Windows.Forms.Label
        Me.OrderIDTextBox = New System.Windows.Forms.TextBox
        Me.CustomerIDLabel = New System.Windows.Forms.Label
        Me.CustomerIDTextBox = New System.Windows.Forms.TextBox
        Me.EmployeeIDLabel = New System.Windows.Forms.Label
        Me.EmployeeIDComboBox = New System.Windows.Forms.ComboBox
        Me.OrderDateLabel = New System.Windows.Forms.Label
        Me.OrderDateTextBox = New System.Windows.Forms.TextBox
        Me.RequiredDateLabel = New System.Windows.Forms.Label
        Me.RequiredDateTextBox = New System.Windows.Forms.TextBox
        Me.ShippedDateLabel = New System.Windows.Forms.Label
        Me.ShippedDateTextBox = New System.Windows.Forms.TextBox
        Me.ShipViaLabel = New System.Windows.Forms.Label
        Me.ShipViaTextBox = New System.Windows.Forms.TextBox
        Me.FreightLabel = New System.Windows.Forms.Label
        Me.FreightTextBox = New System.Windows.Forms.TextBox
        Me.ShipNameLabel = New System.Windows.Forms.Label
        Me.ShipNameTextBox = New System.Windows.Forms.TextBox
        Me.ShipAddressLabel = New System.Windows.Forms.Label
        Me.ShipAddressTextBox = New System.Windows.Forms.TextBox
        Me.ShipCityLabel = New System.Windows.Forms.Label
        Me.ShipCityTextBox = New System.Windows.Forms.TextBox
        Me.ShipRegionLabel = New System.Windows.Forms.Label
        Me.ShipRegionTextBox = New System.Windows.Forms.TextBox
        Me.ShipPostalCodeLabel = New System.Windows.Forms.Label
        Me.ShipPostalCodeTextBox = New System.Windows.Forms.TextBox
        Me.ShipCountryLabel = New System.Windows.Forms.Label
        Me.ShipCountryTextBox = New System.Windows.Forms.TextBox
        Me.BLOrdersBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.SaveDialog = New System.Windows.Forms.SaveFileDialog
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.btnFirst = New System.Windows.Forms.Button
        Me.btnPrevious = New System.Windows.Forms.Button
        Me.btnNext = New System.Windows.Forms.Button
        Me.btnLast = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnAdd = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnExportToWord = New System.Windows.Forms.Button
        Me.btnExportXLtable = New System.Windows.Forms.Button
        Me.btnExportPivotTable = New System.Windows.Forms.Button
        Me.btnExportTab = New System.Windows.Forms.Button
        Me.btnExportCSV = New System.Windows.Forms.Button
        Me.btnExportXML = New System.Windows.Forms.Button
        Me.optCurrentREcord = New System.Windows.Forms.RadioButton
        Me.optCurrentDataset = New System.Windows.Forms.RadioButton
        CType(Me.BLOrdersBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'OrderIDLabel
        '
        Me.OrderIDLabel.AutoSize = True
        Me.OrderIDLabel.Location = New System.Drawing.Point(7, 38)
        Me.OrderIDLabel.Name = "OrderIDLabel"
        Me.OrderIDLabel.Size = New System.Drawing.Size(140, 13)
        Me.OrderIDLabel.TabIndex = 10
        Me.OrderIDLabel.Text = "Order ID"
        '
        'OrderIDTextBox
        '
        Me.OrderIDTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BLOrdersBindingSource, "OrderID", True))
        Me.OrderIDTextBox.Location = New System.Drawing.Point(129, 38)
        Me.OrderIDTextBox.Name = "OrderIDTextBox"
        Me.OrderIDTextBox.Size = New System.Drawing.Size(240, 20)
        Me.OrderIDTextBox.TabIndex = 11
        '
        'CustomerIDLabel
        '
        Me.CustomerIDLabel.AutoSize = True
        Me.CustomerIDLabel.Location = New System.Drawing.Point(7, 66)
        Me.CustomerIDLabel.Name = "CustomerIDLabel"
        Me.CustomerIDLabel.Size = New System.Drawing.Size(140, 13)
        Me.CustomerIDLabel.TabIndex = 12
        Me.CustomerIDLabel.Text = "Customer ID"
        '
        'CustomerIDTextBox
        '
        Me.CustomerIDTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BLOrdersBindingSource, "CustomerID", True))
        Me.CustomerIDTextBox.Location = New System.Drawing.Point(129, 66)
        Me.CustomerIDTextBox.MaxLength = 5
        Me.CustomerIDTextBox.Name = "CustomerIDTextBox"
        Me.CustomerIDTextBox.Size = New System.Drawing.Size(240, 20)
        Me.CustomerIDTextBox.TabIndex = 13
        '
        'EmployeeIDLabel
        '
        Me.EmployeeIDLabel.AutoSize = True
        Me.EmployeeIDLabel.Location = New System.Drawing.Point(7, 94)
        Me.EmployeeIDLabel.Name = "EmployeeIDLabel"
        Me.EmployeeIDLabel.Size = New System.Drawing.Size(140, 13)
        Me.EmployeeIDLabel.TabIndex = 14
        Me.EmployeeIDLabel.Text = "Employee"
        '
        'EmployeeIDComboBox
        '
        Me.EmployeeIDComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.EmployeeIDComboBox.Location = New System.Drawing.Point(129, 94)
        Me.EmployeeIDComboBox.Name = "EmployeeIDComboBox"
        Me.EmployeeIDComboBox.Size = New System.Drawing.Size(240, 20)
        Me.EmployeeIDComboBox.TabIndex = 15
        '
        'OrderDateLabel
        '
        Me.OrderDateLabel.AutoSize = True
        Me.OrderDateLabel.Location = New System.Drawing.Point(7, 122)
        Me.OrderDateLabel.Name = "OrderDateLabel"
        Me.OrderDateLabel.Size = New System.Drawing.Size(140, 13)
        Me.OrderDateLabel.TabIndex = 16
        Me.OrderDateLabel.Text = "Order Date"
        '
        'OrderDateTextBox
        '
        Me.OrderDateTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BLOrdersBindingSource, "OrderDate", True))
        Me.OrderDateTextBox.Location = New System.Drawing.Point(129, 122)
        Me.OrderDateTextBox.Name = "OrderDateTextBox"
        Me.OrderDateTextBox.Size = New System.Drawing.Size(240, 20)
        Me.OrderDateTextBox.TabIndex = 17
        '
        'RequiredDateLabel
        '
        Me.RequiredDateLabel.AutoSize = True
        Me.RequiredDateLabel.Location = New System.Drawing.Point(7, 150)
        Me.RequiredDateLabel.Name = "RequiredDateLabel"
        Me.RequiredDateLabel.Size = New System.Drawing.Size(140, 13)
        Me.RequiredDateLabel.TabIndex = 18
        Me.RequiredDateLabel.Text = "Required Date"
        '
        'RequiredDateTextBox
        '
        Me.RequiredDateTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BLOrdersBindingSource, "RequiredDate", True))
        Me.RequiredDateTextBox.Location = New System.Drawing.Point(129, 150)
        Me.RequiredDateTextBox.Name = "RequiredDateTextBox"
        Me.RequiredDateTextBox.Size = New System.Drawing.Size(240, 20)
        Me.RequiredDateTextBox.TabIndex = 19
        '
        'ShippedDateLabel
        '
        Me.ShippedDateLabel.AutoSize = True
        Me.ShippedDateLabel.Location = New System.Drawing.Point(7, 178)
        Me.ShippedDateLabel.Name = "ShippedDateLabel"
        Me.ShippedDateLabel.Size = New System.Drawing.Size(140, 13)
        Me.ShippedDateLabel.TabIndex = 20
        Me.ShippedDateLabel.Text = "Shipped Date"
        '
        'ShippedDateTextBox
        '
        Me.ShippedDateTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BLOrdersBindingSource, "ShippedDate", True))
        Me.ShippedDateTextBox.Location = New System.Drawing.Point(129, 178)
        Me.ShippedDateTextBox.Name = "ShippedDateTextBox"
        Me.ShippedDateTextBox.Size = New System.Drawing.Size(240, 20)
        Me.ShippedDateTextBox.TabIndex = 21
        '
        'ShipViaLabel
        '
        Me.ShipViaLabel.AutoSize = True
        Me.ShipViaLabel.Location = New System.Drawing.Point(7, 206)
        Me.ShipViaLabel.Name = "ShipViaLabel"
        Me.ShipViaLabel.Size = New System.Drawing.Size(140, 13)
        Me.ShipViaLabel.TabIndex = 22
        Me.ShipViaLabel.Text = "Ship Via"
        '
        'ShipViaTextBox
        '
        Me.ShipViaTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BLOrdersBindingSource, "ShipVia", True))
        Me.ShipViaTextBox.Location = New System.Drawing.Point(129, 206)
        Me.ShipViaTextBox.Name = "ShipViaTextBox"
        Me.ShipViaTextBox.Size = New System.Drawing.Size(240, 20)
        Me.ShipViaTextBox.TabIndex = 23
        '
        'FreightLabel
        '
        Me.FreightLabel.AutoSize = True
        Me.FreightLabel.Location = New System.Drawing.Point(7, 234)
        Me.FreightLabel.Name = "FreightLabel"
        Me.FreightLabel.Size = New System.Drawing.Size(140, 13)
        Me.FreightLabel.TabIndex = 24
        Me.FreightLabel.Text = "Freight"
        '
        'FreightTextBox
        '
        Me.FreightTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BLOrdersBindingSource, "Freight", True))
        Me.FreightTextBox.Location = New System.Drawing.Point(129, 234)
        Me.FreightTextBox.Name = "FreightTextBox"
        Me.FreightTextBox.Size = New System.Drawing.Size(240, 20)
        Me.FreightTextBox.TabIndex = 25
        '
        'ShipNameLabel
        '
        Me.ShipNameLabel.AutoSize = True
        Me.ShipNameLabel.Location = New System.Drawing.Point(7, 262)
        Me.ShipNameLabel.Name = "ShipNameLabel"
        Me.ShipNameLabel.Size = New System.Drawing.Size(140, 13)
        Me.ShipNameLabel.TabIndex = 26
        Me.ShipNameLabel.Text = "Ship Name"
        '
        'ShipNameTextBox
        '
        Me.ShipNameTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BLOrdersBindingSource, "ShipName", True))
        Me.ShipNameTextBox.Location = New System.Drawing.Point(129, 262)
        Me.ShipNameTextBox.MaxLength = 40
        Me.ShipNameTextBox.Name = "ShipNameTextBox"
        Me.ShipNameTextBox.Size = New System.Drawing.Size(240, 20)
        Me.ShipNameTextBox.TabIndex = 27
        '
        'ShipAddressLabel
        '
        Me.ShipAddressLabel.AutoSize = True
        Me.ShipAddressLabel.Location = New System.Drawing.Point(7, 290)
        Me.ShipAddressLabel.Name = "ShipAddressLabel"
        Me.ShipAddressLabel.Size = New System.Drawing.Size(140, 13)
        Me.ShipAddressLabel.TabIndex = 28
        Me.ShipAddressLabel.Text = "Ship Address"
        '
        'ShipAddressTextBox
        '
        Me.ShipAddressTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BLOrdersBindingSource, "ShipAddress", True))
        Me.ShipAddressTextBox.Location = New System.Drawing.Point(129, 290)
        Me.ShipAddressTextBox.MaxLength = 60
        Me.ShipAddressTextBox.Name = "ShipAddressTextBox"
        Me.ShipAddressTextBox.Size = New System.Drawing.Size(240, 20)
        Me.ShipAddressTextBox.TabIndex = 29
        '
        'ShipCityLabel
        '
        Me.ShipCityLabel.AutoSize = True
        Me.ShipCityLabel.Location = New System.Drawing.Point(7, 318)
        Me.ShipCityLabel.Name = "ShipCityLabel"
        Me.ShipCityLabel.Size = New System.Drawing.Size(140, 13)
        Me.ShipCityLabel.TabIndex = 30
        Me.ShipCityLabel.Text = "Ship City"
        '
        'ShipCityTextBox
        '
        Me.ShipCityTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BLOrdersBindingSource, "ShipCity", True))
        Me.ShipCityTextBox.Location = New System.Drawing.Point(129, 318)
        Me.ShipCityTextBox.MaxLength = 15
        Me.ShipCityTextBox.Name = "ShipCityTextBox"
        Me.ShipCityTextBox.Size = New System.Drawing.Size(240, 20)
        Me.ShipCityTextBox.TabIndex = 31
        '
        'ShipRegionLabel
        '
        Me.ShipRegionLabel.AutoSize = True
        Me.ShipRegionLabel.Location = New System.Drawing.Point(7, 346)
        Me.ShipRegionLabel.Name = "ShipRegionLabel"
        Me.ShipRegionLabel.Size = New System.Drawing.Size(140, 13)
        Me.ShipRegionLabel.TabIndex = 32
        Me.ShipRegionLabel.Text = "Ship Region"
        '
        'ShipRegionTextBox
        '
        Me.ShipRegionTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BLOrdersBindingSource, "ShipRegion", True))
        Me.ShipRegionTextBox.Location = New System.Drawing.Point(129, 346)
        Me.ShipRegionTextBox.MaxLength = 15
        Me.ShipRegionTextBox.Name = "ShipRegionTextBox"
        Me.ShipRegionTextBox.Size = New System.Drawing.Size(240, 20)
        Me.ShipRegionTextBox.TabIndex = 33
        '
        'ShipPostalCodeLabel
        '
        Me.ShipPostalCodeLabel.AutoSize = True
        Me.ShipPostalCodeLabel.Location = New System.Drawing.Point(7, 374)
        Me.ShipPostalCodeLabel.Name = "ShipPostalCodeLabel"
        Me.ShipPostalCodeLabel.Size = New System.Drawing.Size(140, 13)
        Me.ShipPostalCodeLabel.TabIndex = 34
        Me.ShipPostalCodeLabel.Text = "Ship Postal Code"
        '
        'ShipPostalCodeTextBox
        '
        Me.ShipPostalCodeTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BLOrdersBindingSource, "ShipPostalCode", True))
        Me.ShipPostalCodeTextBox.Location = New System.Drawing.Point(129, 374)
        Me.ShipPostalCodeTextBox.MaxLength = 10
        Me.ShipPostalCodeTextBox.Name = "ShipPostalCodeTextBox"
        Me.ShipPostalCodeTextBox.Size = New System.Drawing.Size(240, 20)
        Me.ShipPostalCodeTextBox.TabIndex = 35
        '
        'ShipCountryLabel
        '
        Me.ShipCountryLabel.AutoSize = True
        Me.ShipCountryLabel.Location = New System.Drawing.Point(7, 402)
        Me.ShipCountryLabel.Name = "ShipCountryLabel"
        Me.ShipCountryLabel.Size = New System.Drawing.Size(140, 13)
        Me.ShipCountryLabel.TabIndex = 36
        Me.ShipCountryLabel.Text = "Ship Country"
        '
        'ShipCountryTextBox
        '
        Me.ShipCountryTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BLOrdersBindingSource, "ShipCountry", True))
        Me.ShipCountryTextBox.Location = New System.Drawing.Point(129, 402)
        Me.ShipCountryTextBox.MaxLength = 15
        Me.ShipCountryTextBox.Name = "ShipCountryTextBox"
        Me.ShipCountryTextBox.Size = New System.Drawing.Size(240, 20)
        Me.ShipCountryTextBox.TabIndex = 37
        '
        'BLOrdersBindingSource
        '
        Me.BLOrdersBindingSource.DataSource = GetType(VBNorthwindWinDemo.BLOrders)
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnExportToWord)
        Me.GroupBox1.Controls.Add(Me.btnExportXLtable)
        Me.GroupBox1.Controls.Add(Me.btnExportPivotTable)
        Me.GroupBox1.Controls.Add(Me.btnExportTab)
        Me.GroupBox1.Controls.Add(Me.btnExportCSV)
        Me.GroupBox1.Controls.Add(Me.btnExportXML)
        Me.GroupBox1.Controls.Add(Me.optCurrentREcord)
        Me.GroupBox1.Controls.Add(Me.optCurrentDataset)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(463, 72)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Export As"
        '
        'btnExportToWord
        '
        Me.btnExportToWord.Location = New System.Drawing.Point(3, 22)
        Me.btnExportToWord.Name = "btnExportToWord"
        Me.btnExportToWord.Size = New System.Drawing.Size(100, 20)
        Me.btnExportToWord.TabIndex = 9
        Me.btnExportToWord.Text = "Word Table"
        '
        'btnExportXLtable
        '
        Me.btnExportXLtable.Location = New System.Drawing.Point(109, 22)
        Me.btnExportXLtable.Name = "btnExportXLtable"
        Me.btnExportXLtable.Size = New System.Drawing.Size(100, 20)
        Me.btnExportXLtable.TabIndex = 8
        Me.btnExportXLtable.Text = "Excel Table"
        '
        'btnExportPivotTable
        '
        Me.btnExportPivotTable.Location = New System.Drawing.Point(215, 22)
        Me.btnExportPivotTable.Name = "btnExportPivotTable"
        Me.btnExportPivotTable.Size = New System.Drawing.Size(100, 20)
        Me.btnExportPivotTable.TabIndex = 7
        Me.btnExportPivotTable.Text = "Excel Pivot"
        '
        'btnExportTab
        '
        Me.btnExportTab.Location = New System.Drawing.Point(4, 45)
        Me.btnExportTab.Name = "btnExportTab"
        Me.btnExportTab.Size = New System.Drawing.Size(100, 20)
        Me.btnExportTab.TabIndex = 5
        Me.btnExportTab.Text = "Tab Delimited"
        '
        'btnExportCSV
        '
        Me.btnExportCSV.Location = New System.Drawing.Point(109, 45)
        Me.btnExportCSV.Name = "btnExportCSV"
        Me.btnExportCSV.Size = New System.Drawing.Size(100, 20)
        Me.btnExportCSV.TabIndex = 6
        Me.btnExportCSV.Text = "Comma Delimited"
        '
        'btnExportXML
        '
        Me.btnExportXML.Location = New System.Drawing.Point(215, 45)
        Me.btnExportXML.Name = "btnExportXML"
        Me.btnExportXML.Size = New System.Drawing.Size(100, 20)
        Me.btnExportXML.TabIndex = 13
        Me.btnExportXML.Text = "XML File"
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
        '
        'optCurrentDataset
        '
        Me.optCurrentDataset.AutoSize = True
        Me.optCurrentDataset.Location = New System.Drawing.Point(322, 49)
        Me.optCurrentDataset.Name = "optCurrentDataset"
        Me.optCurrentDataset.Size = New System.Drawing.Size(132, 17)
        Me.optCurrentDataset.TabIndex = 12
        Me.optCurrentDataset.Text = "Export Current Dataset"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btnFirst)
        Me.GroupBox2.Controls.Add(Me.btnPrevious)
        Me.GroupBox2.Controls.Add(Me.btnNext)
        Me.GroupBox2.Controls.Add(Me.btnLast)
        Me.GroupBox2.Controls.Add(Me.btnSave)
        Me.GroupBox2.Controls.Add(Me.btnAdd)
        Me.GroupBox2.Controls.Add(Me.btnDelete)
        Me.GroupBox2.Controls.Add(Me.btnCancel)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(463, 32)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        '
        'btnFirst
        '
        Me.btnFirst.Location = New System.Drawing.Point(10, 9)
        Me.btnFirst.Name = "btnFirst"
        Me.btnFirst.Size = New System.Drawing.Size(49, 20)
        Me.btnFirst.TabIndex = 0
        Me.btnFirst.Text = "<<"
        '
        'btnPrevious
        '
        Me.btnPrevious.Location = New System.Drawing.Point(65, 9)
        Me.btnPrevious.Name = "btnPrevious"
        Me.btnPrevious.Size = New System.Drawing.Size(49, 20)
        Me.btnPrevious.TabIndex = 1
        Me.btnPrevious.Text = "<"
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(120, 9)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(49, 20)
        Me.btnNext.TabIndex = 2
        Me.btnNext.Text = ">"
        '
        'btnLast
        '
        Me.btnLast.Location = New System.Drawing.Point(175, 9)
        Me.btnLast.Name = "btnLast"
        Me.btnLast.Size = New System.Drawing.Size(49, 20)
        Me.btnLast.TabIndex = 3
        Me.btnLast.Text = ">>"
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(230, 9)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(49, 20)
        Me.btnSave.TabIndex = 4
        Me.btnSave.Text = "Save"
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(285, 9)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(49, 20)
        Me.btnAdd.TabIndex = 5
        Me.btnAdd.Text = "Add"
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(340, 9)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(49, 20)
        Me.btnDelete.TabIndex = 6
        Me.btnDelete.Text = "Delete"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(395, 9)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(49, 20)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Cancel"
        '
        'OrdersDataEntryForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(463, 530)
        Me.Controls.Add(Me.OrderIDLabel)
        Me.Controls.Add(Me.OrderIDTextBox)
        Me.Controls.Add(Me.CustomerIDLabel)
        Me.Controls.Add(Me.CustomerIDTextBox)
        Me.Controls.Add(Me.EmployeeIDLabel)
        Me.Controls.Add(Me.EmployeeIDComboBox)
        Me.Controls.Add(Me.OrderDateLabel)
        Me.Controls.Add(Me.OrderDateTextBox)
        Me.Controls.Add(Me.RequiredDateLabel)
        Me.Controls.Add(Me.RequiredDateTextBox)
        Me.Controls.Add(Me.ShippedDateLabel)
        Me.Controls.Add(Me.ShippedDateTextBox)
        Me.Controls.Add(Me.ShipViaLabel)
        Me.Controls.Add(Me.ShipViaTextBox)
        Me.Controls.Add(Me.FreightLabel)
        Me.Controls.Add(Me.FreightTextBox)
        Me.Controls.Add(Me.ShipNameLabel)
        Me.Controls.Add(Me.ShipNameTextBox)
        Me.Controls.Add(Me.ShipAddressLabel)
        Me.Controls.Add(Me.ShipAddressTextBox)
        Me.Controls.Add(Me.ShipCityLabel)
        Me.Controls.Add(Me.ShipCityTextBox)
        Me.Controls.Add(Me.ShipRegionLabel)
        Me.Controls.Add(Me.ShipRegionTextBox)
        Me.Controls.Add(Me.ShipPostalCodeLabel)
        Me.Controls.Add(Me.ShipPostalCodeTextBox)
        Me.Controls.Add(Me.ShipCountryLabel)
        Me.Controls.Add(Me.ShipCountryTextBox)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "OrdersDataEntryForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Data Entry Form"
        CType(Me.BLOrdersBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OrderIDLabel As System.Windows.Forms.Label
    Friend WithEvents OrderIDTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CustomerIDLabel As System.Windows.Forms.Label
    Friend WithEvents CustomerIDTextBox As System.Windows.Forms.TextBox
    Friend WithEvents EmployeeIDLabel As System.Windows.Forms.Label
    Friend WithEvents EmployeeIDComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents OrderDateLabel As System.Windows.Forms.Label
    Friend WithEvents OrderDateTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RequiredDateLabel As System.Windows.Forms.Label
    Friend WithEvents RequiredDateTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ShippedDateLabel As System.Windows.Forms.Label
    Friend WithEvents ShippedDateTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ShipViaLabel As System.Windows.Forms.Label
    Friend WithEvents ShipViaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FreightLabel As System.Windows.Forms.Label
    Friend WithEvents FreightTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ShipNameLabel As System.Windows.Forms.Label
    Friend WithEvents ShipNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ShipAddressLabel As System.Windows.Forms.Label
    Friend WithEvents ShipAddressTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ShipCityLabel As System.Windows.Forms.Label
    Friend WithEvents ShipCityTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ShipRegionLabel As System.Windows.Forms.Label
    Friend WithEvents ShipRegionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ShipPostalCodeLabel As System.Windows.Forms.Label
    Friend WithEvents ShipPostalCodeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ShipCountryLabel As System.Windows.Forms.Label
    Friend WithEvents ShipCountryTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BLOrdersBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents SaveDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnFirst As System.Windows.Forms.Button
    Friend WithEvents btnPrevious As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnLast As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnExportToWord As System.Windows.Forms.Button
    Friend WithEvents btnExportXLtable As System.Windows.Forms.Button
    Friend WithEvents btnExportPivotTable As System.Windows.Forms.Button
    Friend WithEvents btnExportTab As System.Windows.Forms.Button
    Friend WithEvents btnExportCSV As System.Windows.Forms.Button
    Friend WithEvents btnExportXML As System.Windows.Forms.Button
    Friend WithEvents optCurrentREcord As System.Windows.Forms.RadioButton
    Friend WithEvents optCurrentDataset As System.Windows.Forms.RadioButton

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TableCreationForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ColumnsBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.Columns = New FenteDor.Wizard.Columns
        Me.ColumnTableBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.TabTableCreation = New System.Windows.Forms.TabControl
        Me.TableTab = New System.Windows.Forms.TabPage
        Me.TableComBox = New System.Windows.Forms.ComboBox
        Me.ColumnsGrid = New System.Windows.Forms.DataGridView
        Me.TabSP = New System.Windows.Forms.TabPage
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.bntCancel = New System.Windows.Forms.Button
        Me.ColumnNameDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.IsForeignKey = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.DataTypeDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.SizeDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.NullableDataGridViewCheckBoxColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.IsPrimaryKeyDataGridViewCheckBoxColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.IsAutoNumberDataGridViewCheckBoxColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.IncrementDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        CType(Me.ColumnsBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Columns, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnTableBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabTableCreation.SuspendLayout()
        Me.TableTab.SuspendLayout()
        CType(Me.ColumnsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ColumnsBindingSource
        '
        Me.ColumnsBindingSource.DataSource = Me.Columns
        Me.ColumnsBindingSource.Position = 0
        '
        'Columns
        '
        Me.Columns.DataSetName = "Columns"
        Me.Columns.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'ColumnTableBindingSource
        '
        Me.ColumnTableBindingSource.DataMember = "ColumnTable"
        Me.ColumnTableBindingSource.DataSource = Me.ColumnsBindingSource
        '
        'TabTableCreation
        '
        Me.TabTableCreation.Controls.Add(Me.TableTab)
        Me.TabTableCreation.Controls.Add(Me.TabSP)
        Me.TabTableCreation.Controls.Add(Me.TabPage1)
        Me.TabTableCreation.Dock = System.Windows.Forms.DockStyle.Top
        Me.TabTableCreation.Location = New System.Drawing.Point(0, 0)
        Me.TabTableCreation.Name = "TabTableCreation"
        Me.TabTableCreation.SelectedIndex = 0
        Me.TabTableCreation.Size = New System.Drawing.Size(755, 423)
        Me.TabTableCreation.TabIndex = 18
        '
        'TableTab
        '
        Me.TableTab.Controls.Add(Me.TableComBox)
        Me.TableTab.Controls.Add(Me.ColumnsGrid)
        Me.TableTab.Location = New System.Drawing.Point(4, 22)
        Me.TableTab.Name = "TableTab"
        Me.TableTab.Padding = New System.Windows.Forms.Padding(3)
        Me.TableTab.Size = New System.Drawing.Size(747, 397)
        Me.TableTab.TabIndex = 0
        Me.TableTab.Text = "Table Configuration"
        Me.TableTab.UseVisualStyleBackColor = True
        '
        'TableComBox
        '
        Me.TableComBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.TableComBox.FormattingEnabled = True
        Me.TableComBox.Location = New System.Drawing.Point(3, 3)
        Me.TableComBox.Name = "TableComBox"
        Me.TableComBox.Size = New System.Drawing.Size(741, 21)
        Me.TableComBox.TabIndex = 19
        '
        'ColumnsGrid
        '
        Me.ColumnsGrid.AllowUserToOrderColumns = True
        Me.ColumnsGrid.AutoGenerateColumns = False
        Me.ColumnsGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.ColumnsGrid.BackgroundColor = System.Drawing.SystemColors.ButtonFace
        Me.ColumnsGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ColumnsGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnNameDataGridViewTextBoxColumn, Me.IsForeignKey, Me.DataTypeDataGridViewTextBoxColumn, Me.SizeDataGridViewTextBoxColumn, Me.NullableDataGridViewCheckBoxColumn, Me.IsPrimaryKeyDataGridViewCheckBoxColumn, Me.IsAutoNumberDataGridViewCheckBoxColumn, Me.IncrementDataGridViewTextBoxColumn})
        Me.ColumnsGrid.DataSource = Me.ColumnTableBindingSource
        Me.ColumnsGrid.Location = New System.Drawing.Point(3, 25)
        Me.ColumnsGrid.Name = "ColumnsGrid"
        Me.ColumnsGrid.ShowCellErrors = False
        Me.ColumnsGrid.ShowCellToolTips = False
        Me.ColumnsGrid.Size = New System.Drawing.Size(536, 187)
        Me.ColumnsGrid.TabIndex = 18
        '
        'TabSP
        '
        Me.TabSP.Location = New System.Drawing.Point(4, 22)
        Me.TabSP.Name = "TabSP"
        Me.TabSP.Padding = New System.Windows.Forms.Padding(3)
        Me.TabSP.Size = New System.Drawing.Size(747, 397)
        Me.TabSP.TabIndex = 1
        Me.TabSP.Text = "Stored Procedures"
        Me.TabSP.UseVisualStyleBackColor = True
        '
        'TabPage1
        '
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(747, 397)
        Me.TabPage1.TabIndex = 2
        Me.TabPage1.Text = "Table Relationships"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnOK)
        Me.GroupBox1.Controls.Add(Me.bntCancel)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox1.Location = New System.Drawing.Point(0, 419)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(755, 45)
        Me.GroupBox1.TabIndex = 21
        Me.GroupBox1.TabStop = False
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(593, 16)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'bntCancel
        '
        Me.bntCancel.Location = New System.Drawing.Point(674, 16)
        Me.bntCancel.Name = "bntCancel"
        Me.bntCancel.Size = New System.Drawing.Size(75, 23)
        Me.bntCancel.TabIndex = 3
        Me.bntCancel.Text = "&Cancel"
        Me.bntCancel.UseVisualStyleBackColor = True
        '
        'ColumnNameDataGridViewTextBoxColumn
        '
        Me.ColumnNameDataGridViewTextBoxColumn.DataPropertyName = "ColumnName"
        Me.ColumnNameDataGridViewTextBoxColumn.HeaderText = "Column Name"
        Me.ColumnNameDataGridViewTextBoxColumn.Name = "ColumnNameDataGridViewTextBoxColumn"
        Me.ColumnNameDataGridViewTextBoxColumn.Visible = False
        '
        'IsForeignKey
        '
        Me.IsForeignKey.DataPropertyName = "IsForeignKey"
        Me.IsForeignKey.HeaderText = "Foreign Key"
        Me.IsForeignKey.Name = "IsForeignKey"
        Me.IsForeignKey.Visible = False
        '
        'DataTypeDataGridViewTextBoxColumn
        '
        Me.DataTypeDataGridViewTextBoxColumn.DataPropertyName = "DataType"
        Me.DataTypeDataGridViewTextBoxColumn.HeaderText = "Data Type"
        Me.DataTypeDataGridViewTextBoxColumn.Name = "DataTypeDataGridViewTextBoxColumn"
        Me.DataTypeDataGridViewTextBoxColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataTypeDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.DataTypeDataGridViewTextBoxColumn.Visible = False
        '
        'SizeDataGridViewTextBoxColumn
        '
        Me.SizeDataGridViewTextBoxColumn.DataPropertyName = "Size"
        Me.SizeDataGridViewTextBoxColumn.HeaderText = "Size"
        Me.SizeDataGridViewTextBoxColumn.Name = "SizeDataGridViewTextBoxColumn"
        Me.SizeDataGridViewTextBoxColumn.Visible = False
        '
        'NullableDataGridViewCheckBoxColumn
        '
        Me.NullableDataGridViewCheckBoxColumn.DataPropertyName = "Nullable"
        Me.NullableDataGridViewCheckBoxColumn.HeaderText = "Nullable"
        Me.NullableDataGridViewCheckBoxColumn.Name = "NullableDataGridViewCheckBoxColumn"
        Me.NullableDataGridViewCheckBoxColumn.Visible = False
        '
        'IsPrimaryKeyDataGridViewCheckBoxColumn
        '
        Me.IsPrimaryKeyDataGridViewCheckBoxColumn.DataPropertyName = "IsPrimaryKey"
        Me.IsPrimaryKeyDataGridViewCheckBoxColumn.HeaderText = "Primary Key"
        Me.IsPrimaryKeyDataGridViewCheckBoxColumn.Name = "IsPrimaryKeyDataGridViewCheckBoxColumn"
        Me.IsPrimaryKeyDataGridViewCheckBoxColumn.Visible = False
        '
        'IsAutoNumberDataGridViewCheckBoxColumn
        '
        Me.IsAutoNumberDataGridViewCheckBoxColumn.DataPropertyName = "IsAutoNumber"
        Me.IsAutoNumberDataGridViewCheckBoxColumn.HeaderText = "Auto Number"
        Me.IsAutoNumberDataGridViewCheckBoxColumn.Name = "IsAutoNumberDataGridViewCheckBoxColumn"
        Me.IsAutoNumberDataGridViewCheckBoxColumn.Visible = False
        '
        'IncrementDataGridViewTextBoxColumn
        '
        Me.IncrementDataGridViewTextBoxColumn.DataPropertyName = "Increment"
        Me.IncrementDataGridViewTextBoxColumn.HeaderText = "Increment"
        Me.IncrementDataGridViewTextBoxColumn.Name = "IncrementDataGridViewTextBoxColumn"
        Me.IncrementDataGridViewTextBoxColumn.Visible = False
        '
        'TableCreationForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(755, 464)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.TabTableCreation)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "TableCreationForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Table Generation"
        CType(Me.ColumnsBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Columns, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColumnTableBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabTableCreation.ResumeLayout(False)
        Me.TableTab.ResumeLayout(False)
        CType(Me.ColumnsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ColumnsBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents Columns As FenteDor.Wizard.Columns
    Friend WithEvents ColumnTableBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents TabTableCreation As System.Windows.Forms.TabControl
    Friend WithEvents TabSP As System.Windows.Forms.TabPage
    Friend WithEvents TableTab As System.Windows.Forms.TabPage
    Friend WithEvents TableComBox As System.Windows.Forms.ComboBox
    Friend WithEvents ColumnsGrid As System.Windows.Forms.DataGridView
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents btnOK As System.Windows.Forms.Button
    Public WithEvents bntCancel As System.Windows.Forms.Button
    Friend WithEvents ColumnNameDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents IsForeignKey As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents DataTypeDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents SizeDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NullableDataGridViewCheckBoxColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents IsPrimaryKeyDataGridViewCheckBoxColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents IsAutoNumberDataGridViewCheckBoxColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents IncrementDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
End Class

Partial Class CommandBuilderForm
    Inherits FenteDor.Wizard.WizardTemplate

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CommandBuilderForm))
        Me.SelectCommand = New System.Windows.Forms.TabPage
        Me.chkReadOnly = New System.Windows.Forms.CheckBox
        Me.btnLoadSQL = New System.Windows.Forms.Button
        Me.optSelectSQL = New System.Windows.Forms.RadioButton
        Me.optSelectSP = New System.Windows.Forms.RadioButton
        Me.optSelectTable = New System.Windows.Forms.RadioButton
        Me.grpSelectTables = New System.Windows.Forms.GroupBox
        Me.tvwColumns = New System.Windows.Forms.TreeView
        Me.ColumnContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPrimaryKey = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuSellectAll = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDeselectAll = New System.Windows.Forms.ToolStripMenuItem
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.tvwTables = New System.Windows.Forms.TreeView
        Me.grpSelectSQL = New System.Windows.Forms.GroupBox
        Me.rtfSQL = New System.Windows.Forms.RichTextBox
        Me.grpSelectSP = New System.Windows.Forms.GroupBox
        Me.tvwSP = New System.Windows.Forms.TreeView
        Me.UpdateCommand = New System.Windows.Forms.TabPage
        Me.btnLoadUpdateSQL = New System.Windows.Forms.Button
        Me.optUpdateSQL = New System.Windows.Forms.RadioButton
        Me.optUpdateSP = New System.Windows.Forms.RadioButton
        Me.optUpdateTable = New System.Windows.Forms.RadioButton
        Me.grpUpdateTable = New System.Windows.Forms.GroupBox
        Me.tvwUpdateColumns = New System.Windows.Forms.TreeView
        Me.tvwUpdateTables = New System.Windows.Forms.TreeView
        Me.grpUpdateSP = New System.Windows.Forms.GroupBox
        Me.tvwUpdateSP = New System.Windows.Forms.TreeView
        Me.grpUpdateSQL = New System.Windows.Forms.GroupBox
        Me.rtfUpdateSQL = New System.Windows.Forms.RichTextBox
        Me.InsertCommand = New System.Windows.Forms.TabPage
        Me.btnLoadInsertSQL = New System.Windows.Forms.Button
        Me.optInsertSQL = New System.Windows.Forms.RadioButton
        Me.optInsertSP = New System.Windows.Forms.RadioButton
        Me.optInsertTable = New System.Windows.Forms.RadioButton
        Me.grpInsertTables = New System.Windows.Forms.GroupBox
        Me.tvwInsertColumns = New System.Windows.Forms.TreeView
        Me.tvwInsertTables = New System.Windows.Forms.TreeView
        Me.grpInsertSQL = New System.Windows.Forms.GroupBox
        Me.rtfInsertSQL = New System.Windows.Forms.RichTextBox
        Me.grpInsertSP = New System.Windows.Forms.GroupBox
        Me.tvwInsertSP = New System.Windows.Forms.TreeView
        Me.DeleteCommand = New System.Windows.Forms.TabPage
        Me.btnLoadDeleteSQL = New System.Windows.Forms.Button
        Me.optDeleteSQL = New System.Windows.Forms.RadioButton
        Me.optDeleteSP = New System.Windows.Forms.RadioButton
        Me.optDeleteTable = New System.Windows.Forms.RadioButton
        Me.grpDeleteTables = New System.Windows.Forms.GroupBox
        Me.tvwDeleteColumns = New System.Windows.Forms.TreeView
        Me.tvwDeleteTables = New System.Windows.Forms.TreeView
        Me.grpDeleteSQL = New System.Windows.Forms.GroupBox
        Me.rtfDeleteSQL = New System.Windows.Forms.RichTextBox
        Me.grpDeleteSP = New System.Windows.Forms.GroupBox
        Me.tvwDeleteSP = New System.Windows.Forms.TreeView
        Me.dlgOpen = New System.Windows.Forms.OpenFileDialog
        Me.CommandTabControl = New System.Windows.Forms.TabControl
        Me.SearchCommand = New System.Windows.Forms.TabPage
        Me.btnLoadSearchSQL = New System.Windows.Forms.Button
        Me.optSearchSQL = New System.Windows.Forms.RadioButton
        Me.optSearchSP = New System.Windows.Forms.RadioButton
        Me.optSearchTable = New System.Windows.Forms.RadioButton
        Me.grpSearchTables = New System.Windows.Forms.GroupBox
        Me.tvwSearchColumns = New System.Windows.Forms.TreeView
        Me.tvwSearchTables = New System.Windows.Forms.TreeView
        Me.grpSearchSP = New System.Windows.Forms.GroupBox
        Me.tvwSearchSP = New System.Windows.Forms.TreeView
        Me.grpSearchSQL = New System.Windows.Forms.GroupBox
        Me.rtfSearchSQL = New System.Windows.Forms.RichTextBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkSP = New System.Windows.Forms.CheckBox
        Me.GroupBox1.SuspendLayout()
        Me.SelectCommand.SuspendLayout()
        Me.grpSelectTables.SuspendLayout()
        Me.ColumnContextMenu.SuspendLayout()
        Me.grpSelectSQL.SuspendLayout()
        Me.grpSelectSP.SuspendLayout()
        Me.UpdateCommand.SuspendLayout()
        Me.grpUpdateTable.SuspendLayout()
        Me.grpUpdateSP.SuspendLayout()
        Me.grpUpdateSQL.SuspendLayout()
        Me.InsertCommand.SuspendLayout()
        Me.grpInsertTables.SuspendLayout()
        Me.grpInsertSQL.SuspendLayout()
        Me.grpInsertSP.SuspendLayout()
        Me.DeleteCommand.SuspendLayout()
        Me.grpDeleteTables.SuspendLayout()
        Me.grpDeleteSQL.SuspendLayout()
        Me.grpDeleteSP.SuspendLayout()
        Me.CommandTabControl.SuspendLayout()
        Me.SearchCommand.SuspendLayout()
        Me.grpSearchTables.SuspendLayout()
        Me.grpSearchSP.SuspendLayout()
        Me.grpSearchSQL.SuspendLayout()
        Me.SuspendLayout()
        'lblMessage
        Me.lblMessage.Text = "Use the screen to build the database commands"
        'bntFinish
        Me.bntFinish.Enabled = False
        'SelectCommand
        Me.SelectCommand.BackColor = System.Drawing.Color.Transparent
        Me.SelectCommand.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SelectCommand.Controls.Add(Me.chkReadOnly)
        Me.SelectCommand.Controls.Add(Me.btnLoadSQL)
        Me.SelectCommand.Controls.Add(Me.optSelectSQL)
        Me.SelectCommand.Controls.Add(Me.optSelectSP)
        Me.SelectCommand.Controls.Add(Me.optSelectTable)
        Me.SelectCommand.Controls.Add(Me.grpSelectTables)
        Me.SelectCommand.Controls.Add(Me.grpSelectSQL)
        Me.SelectCommand.Controls.Add(Me.grpSelectSP)
        Me.SelectCommand.Location = New System.Drawing.Point(4, 22)
        Me.SelectCommand.Name = "SelectCommand"
        Me.SelectCommand.Padding = New System.Windows.Forms.Padding(3)
        Me.SelectCommand.Size = New System.Drawing.Size(555, 207)
        Me.SelectCommand.TabIndex = 0
        Me.SelectCommand.Text = "Select One Command"
        Me.ToolTip1.SetToolTip(Me.SelectCommand, "Use this to build a select command that returns a single record based on a primar" & _
                "y key.")
        Me.SelectCommand.UseVisualStyleBackColor = True
        'chkReadOnly
        Me.chkReadOnly.AutoSize = True
        Me.chkReadOnly.Location = New System.Drawing.Point(305, 21)
        Me.chkReadOnly.Name = "chkReadOnly"
        Me.chkReadOnly.Size = New System.Drawing.Size(76, 17)
        Me.chkReadOnly.TabIndex = 8
        Me.chkReadOnly.Text = "Read Only"
        Me.chkReadOnly.UseVisualStyleBackColor = True
        Me.chkReadOnly.Visible = False
        'btnLoadSQL
        Me.btnLoadSQL.Location = New System.Drawing.Point(467, 16)
        Me.btnLoadSQL.Name = "btnLoadSQL"
        Me.btnLoadSQL.Size = New System.Drawing.Size(80, 22)
        Me.btnLoadSQL.TabIndex = 7
        Me.btnLoadSQL.Text = "Load SQL"
        Me.btnLoadSQL.UseVisualStyleBackColor = True
        Me.btnLoadSQL.Visible = False
        'optSelectSQL
        Me.optSelectSQL.AutoSize = True
        Me.optSelectSQL.Location = New System.Drawing.Point(213, 21)
        Me.optSelectSQL.Name = "optSelectSQL"
        Me.optSelectSQL.Size = New System.Drawing.Size(46, 17)
        Me.optSelectSQL.TabIndex = 2
        Me.optSelectSQL.Text = "SQL"
        Me.ToolTip1.SetToolTip(Me.optSelectSQL, "Use this option to type a load an SQL from a file")
        Me.optSelectSQL.UseVisualStyleBackColor = True
        'optSelectSP
        Me.optSelectSP.AutoSize = True
        Me.optSelectSP.Location = New System.Drawing.Point(94, 20)
        Me.optSelectSP.Name = "optSelectSP"
        Me.optSelectSP.Size = New System.Drawing.Size(108, 17)
        Me.optSelectSP.TabIndex = 1
        Me.optSelectSP.Text = "Stored Procedure"
        Me.ToolTip1.SetToolTip(Me.optSelectSP, "Select this option to build a select command based on a stored procedure.")
        Me.optSelectSP.UseVisualStyleBackColor = True
        'optSelectTable
        Me.optSelectTable.AutoSize = True
        Me.optSelectTable.Checked = True
        Me.optSelectTable.Location = New System.Drawing.Point(8, 21)
        Me.optSelectTable.Name = "optSelectTable"
        Me.optSelectTable.Size = New System.Drawing.Size(80, 17)
        Me.optSelectTable.TabIndex = 0
        Me.optSelectTable.TabStop = True
        Me.optSelectTable.Text = "Table/View"
        Me.ToolTip1.SetToolTip(Me.optSelectTable, "Select this option to build a select command based on a table. ")
        Me.optSelectTable.UseVisualStyleBackColor = True
        'grpSelectTables
        Me.grpSelectTables.Controls.Add(Me.tvwColumns)
        Me.grpSelectTables.Controls.Add(Me.tvwTables)
        Me.grpSelectTables.Location = New System.Drawing.Point(8, 44)
        Me.grpSelectTables.Name = "grpSelectTables"
        Me.grpSelectTables.Size = New System.Drawing.Size(541, 157)
        Me.grpSelectTables.TabIndex = 4
        Me.grpSelectTables.TabStop = False
        'tvwColumns
        Me.tvwColumns.CheckBoxes = True
        Me.tvwColumns.ContextMenuStrip = Me.ColumnContextMenu
        Me.tvwColumns.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwColumns.HideSelection = False
        Me.tvwColumns.ImageIndex = 0
        Me.tvwColumns.ImageList = Me.ImageList1
        Me.tvwColumns.Location = New System.Drawing.Point(281, 16)
        Me.tvwColumns.Name = "tvwColumns"
        Me.tvwColumns.SelectedImageKey = "FIELD.ICO"
        Me.tvwColumns.ShowLines = False
        Me.tvwColumns.ShowPlusMinus = False
        Me.tvwColumns.ShowRootLines = False
        Me.tvwColumns.Size = New System.Drawing.Size(258, 135)
        Me.tvwColumns.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.tvwColumns, "Select the columns you want to include in your select statement. You must include" & _
                " a primary key. Right-click to use a context menu.")
        'ColumnContextMenu
        Me.ColumnContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPrimaryKey, Me.ToolStripSeparator1, Me.mnuSellectAll, Me.mnuDeselectAll})
        Me.ColumnContextMenu.Name = "ColumnContextMenu"
        Me.ColumnContextMenu.Size = New System.Drawing.Size(175, 76)
        'mnuPrimaryKey
        Me.mnuPrimaryKey.Name = "mnuPrimaryKey"
        Me.mnuPrimaryKey.Size = New System.Drawing.Size(174, 22)
        Me.mnuPrimaryKey.Text = "Set as primary key"
        'ToolStripSeparator1
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(171, 6)
        'mnuSellectAll
        Me.mnuSellectAll.Name = "mnuSellectAll"
        Me.mnuSellectAll.Size = New System.Drawing.Size(174, 22)
        Me.mnuSellectAll.Text = "Select All"
        'mnuDeselectAll
        Me.mnuDeselectAll.Name = "mnuDeselectAll"
        Me.mnuDeselectAll.Size = New System.Drawing.Size(174, 22)
        Me.mnuDeselectAll.Text = "Deselect all"
        'ImageList1
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Tables.bmp")
        Me.ImageList1.Images.SetKeyName(1, "Procedures.bmp")
        Me.ImageList1.Images.SetKeyName(2, "key.ico")
        Me.ImageList1.Images.SetKeyName(3, "FIELD.ICO")
        Me.ImageList1.Images.SetKeyName(4, "KEY.BMP")
        Me.ImageList1.Images.SetKeyName(5, "SP.bmp")
        Me.ImageList1.Images.SetKeyName(6, "Script.bmp")
        'tvwTables
        Me.tvwTables.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwTables.HideSelection = False
        Me.tvwTables.ImageIndex = 0
        Me.tvwTables.ImageList = Me.ImageList1
        Me.tvwTables.Location = New System.Drawing.Point(6, 16)
        Me.tvwTables.Name = "tvwTables"
        Me.tvwTables.SelectedImageIndex = 0
        Me.tvwTables.ShowLines = False
        Me.tvwTables.ShowPlusMinus = False
        Me.tvwTables.ShowRootLines = False
        Me.tvwTables.Size = New System.Drawing.Size(258, 135)
        Me.tvwTables.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.tvwTables, "Select a table from the list")
        'grpSelectSQL
        Me.grpSelectSQL.Controls.Add(Me.rtfSQL)
        Me.grpSelectSQL.Location = New System.Drawing.Point(8, 44)
        Me.grpSelectSQL.Name = "grpSelectSQL"
        Me.grpSelectSQL.Size = New System.Drawing.Size(541, 157)
        Me.grpSelectSQL.TabIndex = 6
        Me.grpSelectSQL.TabStop = False
        'rtfSQL
        Me.rtfSQL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtfSQL.Location = New System.Drawing.Point(3, 16)
        Me.rtfSQL.Name = "rtfSQL"
        Me.rtfSQL.Size = New System.Drawing.Size(535, 138)
        Me.rtfSQL.TabIndex = 0
        Me.rtfSQL.Text = ""
        Me.ToolTip1.SetToolTip(Me.rtfSQL, "Type an or use the Load SQL button to load an SQL statement from a file.")
        'grpSelectSP
        Me.grpSelectSP.Controls.Add(Me.tvwSP)
        Me.grpSelectSP.Location = New System.Drawing.Point(8, 44)
        Me.grpSelectSP.Name = "grpSelectSP"
        Me.grpSelectSP.Size = New System.Drawing.Size(541, 157)
        Me.grpSelectSP.TabIndex = 5
        Me.grpSelectSP.TabStop = False
        'tvwSP
        Me.tvwSP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwSP.HideSelection = False
        Me.tvwSP.ImageKey = "Procedures.bmp"
        Me.tvwSP.ImageList = Me.ImageList1
        Me.tvwSP.Location = New System.Drawing.Point(6, 16)
        Me.tvwSP.Name = "tvwSP"
        Me.tvwSP.SelectedImageIndex = 1
        Me.tvwSP.ShowLines = False
        Me.tvwSP.ShowRootLines = False
        Me.tvwSP.Size = New System.Drawing.Size(529, 135)
        Me.tvwSP.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.tvwSP, "Select a stored procedure that will return a single record based on an input para" & _
                "meter")
        'UpdateCommand
        Me.UpdateCommand.BackColor = System.Drawing.Color.Transparent
        Me.UpdateCommand.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.UpdateCommand.Controls.Add(Me.btnLoadUpdateSQL)
        Me.UpdateCommand.Controls.Add(Me.optUpdateSQL)
        Me.UpdateCommand.Controls.Add(Me.optUpdateSP)
        Me.UpdateCommand.Controls.Add(Me.optUpdateTable)
        Me.UpdateCommand.Controls.Add(Me.grpUpdateTable)
        Me.UpdateCommand.Controls.Add(Me.grpUpdateSP)
        Me.UpdateCommand.Controls.Add(Me.grpUpdateSQL)
        Me.UpdateCommand.Location = New System.Drawing.Point(4, 22)
        Me.UpdateCommand.Name = "UpdateCommand"
        Me.UpdateCommand.Padding = New System.Windows.Forms.Padding(3)
        Me.UpdateCommand.Size = New System.Drawing.Size(555, 207)
        Me.UpdateCommand.TabIndex = 1
        Me.UpdateCommand.Text = "Update Command"
        Me.ToolTip1.SetToolTip(Me.UpdateCommand, "Use this to build an update command that updates a single record based on a prima" & _
                "ry key.")
        Me.UpdateCommand.UseVisualStyleBackColor = True
        'btnLoadUpdateSQL
        Me.btnLoadUpdateSQL.Location = New System.Drawing.Point(467, 16)
        Me.btnLoadUpdateSQL.Name = "btnLoadUpdateSQL"
        Me.btnLoadUpdateSQL.Size = New System.Drawing.Size(80, 22)
        Me.btnLoadUpdateSQL.TabIndex = 11
        Me.btnLoadUpdateSQL.Text = "Load SQL"
        Me.btnLoadUpdateSQL.UseVisualStyleBackColor = True
        Me.btnLoadUpdateSQL.Visible = False
        'optUpdateSQL
        Me.optUpdateSQL.AutoSize = True
        Me.optUpdateSQL.Location = New System.Drawing.Point(289, 21)
        Me.optUpdateSQL.Name = "optUpdateSQL"
        Me.optUpdateSQL.Size = New System.Drawing.Size(46, 17)
        Me.optUpdateSQL.TabIndex = 10
        Me.optUpdateSQL.Text = "SQL"
        Me.ToolTip1.SetToolTip(Me.optUpdateSQL, "Use this option to type a load an SQL from a file")
        Me.optUpdateSQL.UseVisualStyleBackColor = True
        'optUpdateSP
        Me.optUpdateSP.AutoSize = True
        Me.optUpdateSP.Location = New System.Drawing.Point(110, 21)
        Me.optUpdateSP.Name = "optUpdateSP"
        Me.optUpdateSP.Size = New System.Drawing.Size(108, 17)
        Me.optUpdateSP.TabIndex = 9
        Me.optUpdateSP.Text = "Stored Procedure"
        Me.ToolTip1.SetToolTip(Me.optUpdateSP, "Select this option to build an update command based on a stored procedure.")
        Me.optUpdateSP.UseVisualStyleBackColor = True
        'optUpdateTable
        Me.optUpdateTable.AutoSize = True
        Me.optUpdateTable.Checked = True
        Me.optUpdateTable.Location = New System.Drawing.Point(8, 21)
        Me.optUpdateTable.Name = "optUpdateTable"
        Me.optUpdateTable.Size = New System.Drawing.Size(80, 17)
        Me.optUpdateTable.TabIndex = 8
        Me.optUpdateTable.TabStop = True
        Me.optUpdateTable.Text = "Table/View"
        Me.ToolTip1.SetToolTip(Me.optUpdateTable, "Select this option to build an update command based on a table.")
        Me.optUpdateTable.UseVisualStyleBackColor = True
        'grpUpdateTable
        Me.grpUpdateTable.Controls.Add(Me.tvwUpdateColumns)
        Me.grpUpdateTable.Controls.Add(Me.tvwUpdateTables)
        Me.grpUpdateTable.Location = New System.Drawing.Point(8, 44)
        Me.grpUpdateTable.Name = "grpUpdateTable"
        Me.grpUpdateTable.Size = New System.Drawing.Size(541, 157)
        Me.grpUpdateTable.TabIndex = 13
        Me.grpUpdateTable.TabStop = False
        'tvwUpdateColumns
        Me.tvwUpdateColumns.CheckBoxes = True
        Me.tvwUpdateColumns.ContextMenuStrip = Me.ColumnContextMenu
        Me.tvwUpdateColumns.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwUpdateColumns.HideSelection = False
        Me.tvwUpdateColumns.ImageIndex = 0
        Me.tvwUpdateColumns.ImageList = Me.ImageList1
        Me.tvwUpdateColumns.Location = New System.Drawing.Point(281, 16)
        Me.tvwUpdateColumns.Name = "tvwUpdateColumns"
        Me.tvwUpdateColumns.SelectedImageKey = "FIELD.ICO"
        Me.tvwUpdateColumns.ShowLines = False
        Me.tvwUpdateColumns.ShowPlusMinus = False
        Me.tvwUpdateColumns.ShowRootLines = False
        Me.tvwUpdateColumns.Size = New System.Drawing.Size(258, 135)
        Me.tvwUpdateColumns.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.tvwUpdateColumns, "Select the columns to include in your update statement. Do not include the primar" & _
                "y key. Right click to view the context menu.")
        'tvwUpdateTables
        Me.tvwUpdateTables.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwUpdateTables.HideSelection = False
        Me.tvwUpdateTables.ImageIndex = 0
        Me.tvwUpdateTables.ImageList = Me.ImageList1
        Me.tvwUpdateTables.Location = New System.Drawing.Point(6, 16)
        Me.tvwUpdateTables.Name = "tvwUpdateTables"
        Me.tvwUpdateTables.SelectedImageIndex = 0
        Me.tvwUpdateTables.ShowLines = False
        Me.tvwUpdateTables.ShowPlusMinus = False
        Me.tvwUpdateTables.ShowRootLines = False
        Me.tvwUpdateTables.Size = New System.Drawing.Size(258, 135)
        Me.tvwUpdateTables.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.tvwUpdateTables, "Select a table from the list")
        'grpUpdateSP
        Me.grpUpdateSP.Controls.Add(Me.tvwUpdateSP)
        Me.grpUpdateSP.Location = New System.Drawing.Point(8, 44)
        Me.grpUpdateSP.Name = "grpUpdateSP"
        Me.grpUpdateSP.Size = New System.Drawing.Size(541, 157)
        Me.grpUpdateSP.TabIndex = 14
        Me.grpUpdateSP.TabStop = False
        'tvwUpdateSP
        Me.tvwUpdateSP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwUpdateSP.HideSelection = False
        Me.tvwUpdateSP.ImageIndex = 1
        Me.tvwUpdateSP.ImageList = Me.ImageList1
        Me.tvwUpdateSP.Location = New System.Drawing.Point(6, 16)
        Me.tvwUpdateSP.Name = "tvwUpdateSP"
        Me.tvwUpdateSP.SelectedImageIndex = 1
        Me.tvwUpdateSP.ShowLines = False
        Me.tvwUpdateSP.ShowRootLines = False
        Me.tvwUpdateSP.Size = New System.Drawing.Size(529, 135)
        Me.tvwUpdateSP.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.tvwUpdateSP, "Select a stored procedure to use for your update command")
        'grpUpdateSQL
        Me.grpUpdateSQL.Controls.Add(Me.rtfUpdateSQL)
        Me.grpUpdateSQL.Location = New System.Drawing.Point(8, 44)
        Me.grpUpdateSQL.Name = "grpUpdateSQL"
        Me.grpUpdateSQL.Size = New System.Drawing.Size(541, 157)
        Me.grpUpdateSQL.TabIndex = 15
        Me.grpUpdateSQL.TabStop = False
        'rtfUpdateSQL
        Me.rtfUpdateSQL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtfUpdateSQL.Location = New System.Drawing.Point(3, 16)
        Me.rtfUpdateSQL.Name = "rtfUpdateSQL"
        Me.rtfUpdateSQL.Size = New System.Drawing.Size(535, 138)
        Me.rtfUpdateSQL.TabIndex = 0
        Me.rtfUpdateSQL.Text = ""
        Me.ToolTip1.SetToolTip(Me.rtfUpdateSQL, "Type an or use the Load SQL button to load an SQL statement from a file.")
        'InsertCommand
        Me.InsertCommand.BackColor = System.Drawing.Color.Transparent
        Me.InsertCommand.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.InsertCommand.Controls.Add(Me.btnLoadInsertSQL)
        Me.InsertCommand.Controls.Add(Me.optInsertSQL)
        Me.InsertCommand.Controls.Add(Me.optInsertSP)
        Me.InsertCommand.Controls.Add(Me.optInsertTable)
        Me.InsertCommand.Controls.Add(Me.grpInsertTables)
        Me.InsertCommand.Controls.Add(Me.grpInsertSQL)
        Me.InsertCommand.Controls.Add(Me.grpInsertSP)
        Me.InsertCommand.Location = New System.Drawing.Point(4, 22)
        Me.InsertCommand.Name = "InsertCommand"
        Me.InsertCommand.Size = New System.Drawing.Size(555, 207)
        Me.InsertCommand.TabIndex = 2
        Me.InsertCommand.Text = "Insert Command"
        Me.ToolTip1.SetToolTip(Me.InsertCommand, "Use this to build an insert command that adds a single record to a table.")
        Me.InsertCommand.UseVisualStyleBackColor = True
        'btnLoadInsertSQL
        Me.btnLoadInsertSQL.Location = New System.Drawing.Point(467, 16)
        Me.btnLoadInsertSQL.Name = "btnLoadInsertSQL"
        Me.btnLoadInsertSQL.Size = New System.Drawing.Size(80, 22)
        Me.btnLoadInsertSQL.TabIndex = 11
        Me.btnLoadInsertSQL.Text = "Load SQL"
        Me.btnLoadInsertSQL.UseVisualStyleBackColor = True
        Me.btnLoadInsertSQL.Visible = False
        'optInsertSQL
        Me.optInsertSQL.AutoSize = True
        Me.optInsertSQL.Location = New System.Drawing.Point(289, 21)
        Me.optInsertSQL.Name = "optInsertSQL"
        Me.optInsertSQL.Size = New System.Drawing.Size(46, 17)
        Me.optInsertSQL.TabIndex = 10
        Me.optInsertSQL.Text = "SQL"
        Me.ToolTip1.SetToolTip(Me.optInsertSQL, "Use this option to type a load an SQL from a file")
        Me.optInsertSQL.UseVisualStyleBackColor = True
        'optInsertSP
        Me.optInsertSP.AutoSize = True
        Me.optInsertSP.Location = New System.Drawing.Point(110, 21)
        Me.optInsertSP.Name = "optInsertSP"
        Me.optInsertSP.Size = New System.Drawing.Size(108, 17)
        Me.optInsertSP.TabIndex = 9
        Me.optInsertSP.Text = "Stored Procedure"
        Me.ToolTip1.SetToolTip(Me.optInsertSP, "Select this option to build an insert command based on a stored procedure.")
        Me.optInsertSP.UseVisualStyleBackColor = True
        'optInsertTable
        Me.optInsertTable.AutoSize = True
        Me.optInsertTable.Checked = True
        Me.optInsertTable.Location = New System.Drawing.Point(8, 21)
        Me.optInsertTable.Name = "optInsertTable"
        Me.optInsertTable.Size = New System.Drawing.Size(80, 17)
        Me.optInsertTable.TabIndex = 8
        Me.optInsertTable.TabStop = True
        Me.optInsertTable.Text = "Table/View"
        Me.ToolTip1.SetToolTip(Me.optInsertTable, "Select this option to build an insert command based on a table.")
        Me.optInsertTable.UseVisualStyleBackColor = True
        'grpInsertTables
        Me.grpInsertTables.Controls.Add(Me.tvwInsertColumns)
        Me.grpInsertTables.Controls.Add(Me.tvwInsertTables)
        Me.grpInsertTables.Location = New System.Drawing.Point(6, 44)
        Me.grpInsertTables.Name = "grpInsertTables"
        Me.grpInsertTables.Size = New System.Drawing.Size(541, 157)
        Me.grpInsertTables.TabIndex = 12
        Me.grpInsertTables.TabStop = False
        'tvwInsertColumns
        Me.tvwInsertColumns.CheckBoxes = True
        Me.tvwInsertColumns.ContextMenuStrip = Me.ColumnContextMenu
        Me.tvwInsertColumns.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwInsertColumns.HideSelection = False
        Me.tvwInsertColumns.ImageIndex = 0
        Me.tvwInsertColumns.ImageList = Me.ImageList1
        Me.tvwInsertColumns.Location = New System.Drawing.Point(281, 16)
        Me.tvwInsertColumns.Name = "tvwInsertColumns"
        Me.tvwInsertColumns.SelectedImageKey = "FIELD.ICO"
        Me.tvwInsertColumns.ShowLines = False
        Me.tvwInsertColumns.ShowPlusMinus = False
        Me.tvwInsertColumns.ShowRootLines = False
        Me.tvwInsertColumns.Size = New System.Drawing.Size(258, 135)
        Me.tvwInsertColumns.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.tvwInsertColumns, "Select the columns to include in your insert statement. Right click to view the c" & _
                "ontext menu.")
        'tvwInsertTables
        Me.tvwInsertTables.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwInsertTables.HideSelection = False
        Me.tvwInsertTables.ImageIndex = 0
        Me.tvwInsertTables.ImageList = Me.ImageList1
        Me.tvwInsertTables.Location = New System.Drawing.Point(6, 16)
        Me.tvwInsertTables.Name = "tvwInsertTables"
        Me.tvwInsertTables.SelectedImageIndex = 0
        Me.tvwInsertTables.ShowLines = False
        Me.tvwInsertTables.ShowPlusMinus = False
        Me.tvwInsertTables.ShowRootLines = False
        Me.tvwInsertTables.Size = New System.Drawing.Size(258, 135)
        Me.tvwInsertTables.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.tvwInsertTables, "Select a table from he list")
        'grpInsertSQL
        Me.grpInsertSQL.Controls.Add(Me.rtfInsertSQL)
        Me.grpInsertSQL.Location = New System.Drawing.Point(8, 44)
        Me.grpInsertSQL.Name = "grpInsertSQL"
        Me.grpInsertSQL.Size = New System.Drawing.Size(541, 157)
        Me.grpInsertSQL.TabIndex = 16
        Me.grpInsertSQL.TabStop = False
        Me.ToolTip1.SetToolTip(Me.grpInsertSQL, "Select a stored procedure for you insert command")
        'rtfInsertSQL
        Me.rtfInsertSQL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtfInsertSQL.Location = New System.Drawing.Point(3, 16)
        Me.rtfInsertSQL.Name = "rtfInsertSQL"
        Me.rtfInsertSQL.Size = New System.Drawing.Size(535, 138)
        Me.rtfInsertSQL.TabIndex = 0
        Me.rtfInsertSQL.Text = ""
        Me.ToolTip1.SetToolTip(Me.rtfInsertSQL, "Type an or use the Load SQL button to load an SQL statement from a file.")
        'grpInsertSP
        Me.grpInsertSP.Controls.Add(Me.tvwInsertSP)
        Me.grpInsertSP.Location = New System.Drawing.Point(6, 44)
        Me.grpInsertSP.Name = "grpInsertSP"
        Me.grpInsertSP.Size = New System.Drawing.Size(541, 157)
        Me.grpInsertSP.TabIndex = 13
        Me.grpInsertSP.TabStop = False
        'tvwInsertSP
        Me.tvwInsertSP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwInsertSP.HideSelection = False
        Me.tvwInsertSP.ImageIndex = 1
        Me.tvwInsertSP.ImageList = Me.ImageList1
        Me.tvwInsertSP.Location = New System.Drawing.Point(6, 16)
        Me.tvwInsertSP.Name = "tvwInsertSP"
        Me.tvwInsertSP.SelectedImageIndex = 1
        Me.tvwInsertSP.ShowLines = False
        Me.tvwInsertSP.ShowRootLines = False
        Me.tvwInsertSP.Size = New System.Drawing.Size(529, 135)
        Me.tvwInsertSP.TabIndex = 4
        'DeleteCommand
        Me.DeleteCommand.BackColor = System.Drawing.Color.Transparent
        Me.DeleteCommand.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DeleteCommand.Controls.Add(Me.btnLoadDeleteSQL)
        Me.DeleteCommand.Controls.Add(Me.optDeleteSQL)
        Me.DeleteCommand.Controls.Add(Me.optDeleteSP)
        Me.DeleteCommand.Controls.Add(Me.optDeleteTable)
        Me.DeleteCommand.Controls.Add(Me.grpDeleteTables)
        Me.DeleteCommand.Controls.Add(Me.grpDeleteSQL)
        Me.DeleteCommand.Controls.Add(Me.grpDeleteSP)
        Me.DeleteCommand.Location = New System.Drawing.Point(4, 22)
        Me.DeleteCommand.Name = "DeleteCommand"
        Me.DeleteCommand.Size = New System.Drawing.Size(555, 207)
        Me.DeleteCommand.TabIndex = 3
        Me.DeleteCommand.Text = "Delete Command"
        Me.ToolTip1.SetToolTip(Me.DeleteCommand, "Use this to build a delete command that removes a record from a table based on a " & _
                "primary key.")
        Me.DeleteCommand.UseVisualStyleBackColor = True
        'btnLoadDeleteSQL
        Me.btnLoadDeleteSQL.Location = New System.Drawing.Point(467, 16)
        Me.btnLoadDeleteSQL.Name = "btnLoadDeleteSQL"
        Me.btnLoadDeleteSQL.Size = New System.Drawing.Size(80, 22)
        Me.btnLoadDeleteSQL.TabIndex = 15
        Me.btnLoadDeleteSQL.Text = "Load SQL"
        Me.btnLoadDeleteSQL.UseVisualStyleBackColor = True
        Me.btnLoadDeleteSQL.Visible = False
        'optDeleteSQL
        Me.optDeleteSQL.AutoSize = True
        Me.optDeleteSQL.Location = New System.Drawing.Point(289, 21)
        Me.optDeleteSQL.Name = "optDeleteSQL"
        Me.optDeleteSQL.Size = New System.Drawing.Size(46, 17)
        Me.optDeleteSQL.TabIndex = 14
        Me.optDeleteSQL.Text = "SQL"
        Me.ToolTip1.SetToolTip(Me.optDeleteSQL, "Use this option to type a load an SQL from a file")
        Me.optDeleteSQL.UseVisualStyleBackColor = True
        'optDeleteSP
        Me.optDeleteSP.AutoSize = True
        Me.optDeleteSP.Location = New System.Drawing.Point(110, 21)
        Me.optDeleteSP.Name = "optDeleteSP"
        Me.optDeleteSP.Size = New System.Drawing.Size(108, 17)
        Me.optDeleteSP.TabIndex = 13
        Me.optDeleteSP.Text = "Stored Procedure"
        Me.ToolTip1.SetToolTip(Me.optDeleteSP, "Select this option to build a delete command based on a stored procedure.")
        Me.optDeleteSP.UseVisualStyleBackColor = True
        'optDeleteTable
        Me.optDeleteTable.AutoSize = True
        Me.optDeleteTable.Checked = True
        Me.optDeleteTable.Location = New System.Drawing.Point(8, 21)
        Me.optDeleteTable.Name = "optDeleteTable"
        Me.optDeleteTable.Size = New System.Drawing.Size(80, 17)
        Me.optDeleteTable.TabIndex = 12
        Me.optDeleteTable.TabStop = True
        Me.optDeleteTable.Text = "Table/View"
        Me.ToolTip1.SetToolTip(Me.optDeleteTable, "Select this option to build a delete command based on a table.")
        Me.optDeleteTable.UseVisualStyleBackColor = True
        'grpDeleteTables
        Me.grpDeleteTables.Controls.Add(Me.tvwDeleteColumns)
        Me.grpDeleteTables.Controls.Add(Me.tvwDeleteTables)
        Me.grpDeleteTables.Location = New System.Drawing.Point(6, 44)
        Me.grpDeleteTables.Name = "grpDeleteTables"
        Me.grpDeleteTables.Size = New System.Drawing.Size(541, 157)
        Me.grpDeleteTables.TabIndex = 16
        Me.grpDeleteTables.TabStop = False
        'tvwDeleteColumns
        Me.tvwDeleteColumns.CheckBoxes = True
        Me.tvwDeleteColumns.ContextMenuStrip = Me.ColumnContextMenu
        Me.tvwDeleteColumns.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwDeleteColumns.HideSelection = False
        Me.tvwDeleteColumns.ImageIndex = 0
        Me.tvwDeleteColumns.ImageList = Me.ImageList1
        Me.tvwDeleteColumns.Location = New System.Drawing.Point(281, 16)
        Me.tvwDeleteColumns.Name = "tvwDeleteColumns"
        Me.tvwDeleteColumns.SelectedImageKey = "FIELD.ICO"
        Me.tvwDeleteColumns.ShowLines = False
        Me.tvwDeleteColumns.ShowPlusMinus = False
        Me.tvwDeleteColumns.ShowRootLines = False
        Me.tvwDeleteColumns.Size = New System.Drawing.Size(258, 135)
        Me.tvwDeleteColumns.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.tvwDeleteColumns, "Select the columns that will be used as a key criteria to delete a record. Right-" & _
                "click to use a context menu.")
        'tvwDeleteTables
        Me.tvwDeleteTables.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwDeleteTables.HideSelection = False
        Me.tvwDeleteTables.ImageIndex = 0
        Me.tvwDeleteTables.ImageList = Me.ImageList1
        Me.tvwDeleteTables.Location = New System.Drawing.Point(6, 16)
        Me.tvwDeleteTables.Name = "tvwDeleteTables"
        Me.tvwDeleteTables.SelectedImageIndex = 0
        Me.tvwDeleteTables.ShowLines = False
        Me.tvwDeleteTables.ShowNodeToolTips = True
        Me.tvwDeleteTables.ShowPlusMinus = False
        Me.tvwDeleteTables.ShowRootLines = False
        Me.tvwDeleteTables.Size = New System.Drawing.Size(258, 135)
        Me.tvwDeleteTables.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.tvwDeleteTables, "Select a table from the list")
        'grpDeleteSQL
        Me.grpDeleteSQL.Controls.Add(Me.rtfDeleteSQL)
        Me.grpDeleteSQL.Location = New System.Drawing.Point(6, 44)
        Me.grpDeleteSQL.Name = "grpDeleteSQL"
        Me.grpDeleteSQL.Size = New System.Drawing.Size(541, 157)
        Me.grpDeleteSQL.TabIndex = 18
        Me.grpDeleteSQL.TabStop = False
        Me.ToolTip1.SetToolTip(Me.grpDeleteSQL, "Select a stored procedure to be used to delete a record")
        'rtfDeleteSQL
        Me.rtfDeleteSQL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtfDeleteSQL.Location = New System.Drawing.Point(3, 16)
        Me.rtfDeleteSQL.Name = "rtfDeleteSQL"
        Me.rtfDeleteSQL.Size = New System.Drawing.Size(535, 138)
        Me.rtfDeleteSQL.TabIndex = 0
        Me.rtfDeleteSQL.Text = ""
        Me.ToolTip1.SetToolTip(Me.rtfDeleteSQL, "Type an or use the Load SQL button to load an SQL statement from a file.")
        'grpDeleteSP
        Me.grpDeleteSP.Controls.Add(Me.tvwDeleteSP)
        Me.grpDeleteSP.Location = New System.Drawing.Point(6, 44)
        Me.grpDeleteSP.Name = "grpDeleteSP"
        Me.grpDeleteSP.Size = New System.Drawing.Size(541, 157)
        Me.grpDeleteSP.TabIndex = 17
        Me.grpDeleteSP.TabStop = False
        'tvwDeleteSP
        Me.tvwDeleteSP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwDeleteSP.HideSelection = False
        Me.tvwDeleteSP.ImageIndex = 1
        Me.tvwDeleteSP.ImageList = Me.ImageList1
        Me.tvwDeleteSP.Location = New System.Drawing.Point(6, 16)
        Me.tvwDeleteSP.Name = "tvwDeleteSP"
        Me.tvwDeleteSP.SelectedImageIndex = 1
        Me.tvwDeleteSP.ShowLines = False
        Me.tvwDeleteSP.ShowRootLines = False
        Me.tvwDeleteSP.Size = New System.Drawing.Size(529, 135)
        Me.tvwDeleteSP.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.tvwDeleteSP, "Select a stored procedure to use for your delete command")
        'dlgOpen
        Me.dlgOpen.FileName = "OpenFileDialog1"
        'CommandTabControl
        Me.CommandTabControl.Controls.Add(Me.SelectCommand)
        Me.CommandTabControl.Controls.Add(Me.SearchCommand)
        Me.CommandTabControl.Controls.Add(Me.UpdateCommand)
        Me.CommandTabControl.Controls.Add(Me.InsertCommand)
        Me.CommandTabControl.Controls.Add(Me.DeleteCommand)
        Me.CommandTabControl.Dock = System.Windows.Forms.DockStyle.Top
        Me.CommandTabControl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CommandTabControl.Location = New System.Drawing.Point(0, 72)
        Me.CommandTabControl.Name = "CommandTabControl"
        Me.CommandTabControl.SelectedIndex = 0
        Me.CommandTabControl.ShowToolTips = True
        Me.CommandTabControl.Size = New System.Drawing.Size(563, 233)
        Me.CommandTabControl.TabIndex = 2
        'SearchCommand
        Me.SearchCommand.Controls.Add(Me.btnLoadSearchSQL)
        Me.SearchCommand.Controls.Add(Me.optSearchSQL)
        Me.SearchCommand.Controls.Add(Me.optSearchSP)
        Me.SearchCommand.Controls.Add(Me.optSearchTable)
        Me.SearchCommand.Controls.Add(Me.grpSearchTables)
        Me.SearchCommand.Controls.Add(Me.grpSearchSP)
        Me.SearchCommand.Controls.Add(Me.grpSearchSQL)
        Me.SearchCommand.Location = New System.Drawing.Point(4, 22)
        Me.SearchCommand.Name = "SearchCommand"
        Me.SearchCommand.Size = New System.Drawing.Size(555, 207)
        Me.SearchCommand.TabIndex = 4
        Me.SearchCommand.Text = "Search Command"
        Me.ToolTip1.SetToolTip(Me.SearchCommand, "Use this to build a search command that returns a dataset based on multiple searc" & _
                "h critrias.")
        Me.SearchCommand.UseVisualStyleBackColor = True
        'btnLoadSearchSQL
        Me.btnLoadSearchSQL.Location = New System.Drawing.Point(467, 16)
        Me.btnLoadSearchSQL.Name = "btnLoadSearchSQL"
        Me.btnLoadSearchSQL.Size = New System.Drawing.Size(80, 22)
        Me.btnLoadSearchSQL.TabIndex = 12
        Me.btnLoadSearchSQL.Text = "Load SQL"
        Me.btnLoadSearchSQL.UseVisualStyleBackColor = True
        Me.btnLoadSearchSQL.Visible = False
        'optSearchSQL
        Me.optSearchSQL.AutoSize = True
        Me.optSearchSQL.Location = New System.Drawing.Point(235, 21)
        Me.optSearchSQL.Name = "optSearchSQL"
        Me.optSearchSQL.Size = New System.Drawing.Size(46, 17)
        Me.optSearchSQL.TabIndex = 10
        Me.optSearchSQL.Text = "SQL"
        Me.ToolTip1.SetToolTip(Me.optSearchSQL, "Use this option to type a load an SQL from a file")
        Me.optSearchSQL.UseVisualStyleBackColor = True
        'optSearchSP
        Me.optSearchSP.AutoSize = True
        Me.optSearchSP.Location = New System.Drawing.Point(101, 21)
        Me.optSearchSP.Name = "optSearchSP"
        Me.optSearchSP.Size = New System.Drawing.Size(108, 17)
        Me.optSearchSP.TabIndex = 9
        Me.optSearchSP.Text = "Stored Procedure"
        Me.ToolTip1.SetToolTip(Me.optSearchSP, "Select this option to build a search command based on a stored procedure.")
        Me.optSearchSP.UseVisualStyleBackColor = True
        'optSearchTable
        Me.optSearchTable.AutoSize = True
        Me.optSearchTable.Checked = True
        Me.optSearchTable.Location = New System.Drawing.Point(8, 21)
        Me.optSearchTable.Name = "optSearchTable"
        Me.optSearchTable.Size = New System.Drawing.Size(80, 17)
        Me.optSearchTable.TabIndex = 8
        Me.optSearchTable.TabStop = True
        Me.optSearchTable.Text = "Table/View"
        Me.ToolTip1.SetToolTip(Me.optSearchTable, "Select this option to build a search command based on a table.")
        Me.optSearchTable.UseVisualStyleBackColor = True
        'grpSearchTables
        Me.grpSearchTables.Controls.Add(Me.tvwSearchColumns)
        Me.grpSearchTables.Controls.Add(Me.tvwSearchTables)
        Me.grpSearchTables.Location = New System.Drawing.Point(8, 44)
        Me.grpSearchTables.Name = "grpSearchTables"
        Me.grpSearchTables.Size = New System.Drawing.Size(541, 157)
        Me.grpSearchTables.TabIndex = 11
        Me.grpSearchTables.TabStop = False
        'tvwSearchColumns
        Me.tvwSearchColumns.CheckBoxes = True
        Me.tvwSearchColumns.ContextMenuStrip = Me.ColumnContextMenu
        Me.tvwSearchColumns.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwSearchColumns.HideSelection = False
        Me.tvwSearchColumns.ImageIndex = 0
        Me.tvwSearchColumns.ImageList = Me.ImageList1
        Me.tvwSearchColumns.Location = New System.Drawing.Point(281, 16)
        Me.tvwSearchColumns.Name = "tvwSearchColumns"
        Me.tvwSearchColumns.SelectedImageKey = "FIELD.ICO"
        Me.tvwSearchColumns.ShowLines = False
        Me.tvwSearchColumns.ShowPlusMinus = False
        Me.tvwSearchColumns.ShowRootLines = False
        Me.tvwSearchColumns.Size = New System.Drawing.Size(258, 135)
        Me.tvwSearchColumns.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.tvwSearchColumns, "Select the columns you want to return in the select search command. This must incl" & _
                "ude the promary key of the Select One Command")
        'tvwSearchTables
        Me.tvwSearchTables.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwSearchTables.HideSelection = False
        Me.tvwSearchTables.ImageIndex = 0
        Me.tvwSearchTables.ImageList = Me.ImageList1
        Me.tvwSearchTables.Location = New System.Drawing.Point(6, 16)
        Me.tvwSearchTables.Name = "tvwSearchTables"
        Me.tvwSearchTables.SelectedImageIndex = 0
        Me.tvwSearchTables.ShowLines = False
        Me.tvwSearchTables.ShowPlusMinus = False
        Me.tvwSearchTables.ShowRootLines = False
        Me.tvwSearchTables.Size = New System.Drawing.Size(258, 135)
        Me.tvwSearchTables.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.tvwSearchTables, "Select a table")
        'grpSearchSP
        Me.grpSearchSP.Controls.Add(Me.tvwSearchSP)
        Me.grpSearchSP.Location = New System.Drawing.Point(8, 44)
        Me.grpSearchSP.Name = "grpSearchSP"
        Me.grpSearchSP.Size = New System.Drawing.Size(541, 157)
        Me.grpSearchSP.TabIndex = 14
        Me.grpSearchSP.TabStop = False
        'tvwSearchSP
        Me.tvwSearchSP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwSearchSP.HideSelection = False
        Me.tvwSearchSP.ImageKey = "Procedures.bmp"
        Me.tvwSearchSP.ImageList = Me.ImageList1
        Me.tvwSearchSP.Location = New System.Drawing.Point(6, 16)
        Me.tvwSearchSP.Name = "tvwSearchSP"
        Me.tvwSearchSP.SelectedImageIndex = 1
        Me.tvwSearchSP.ShowLines = False
        Me.tvwSearchSP.ShowRootLines = False
        Me.tvwSearchSP.Size = New System.Drawing.Size(529, 135)
        Me.tvwSearchSP.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.tvwSearchSP, "Select a stored procedure to use for your search command")
        'grpSearchSQL
        Me.grpSearchSQL.Controls.Add(Me.rtfSearchSQL)
        Me.grpSearchSQL.Location = New System.Drawing.Point(8, 44)
        Me.grpSearchSQL.Name = "grpSearchSQL"
        Me.grpSearchSQL.Size = New System.Drawing.Size(541, 157)
        Me.grpSearchSQL.TabIndex = 13
        Me.grpSearchSQL.TabStop = False
        'rtfSearchSQL
        Me.rtfSearchSQL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtfSearchSQL.Location = New System.Drawing.Point(3, 16)
        Me.rtfSearchSQL.Name = "rtfSearchSQL"
        Me.rtfSearchSQL.Size = New System.Drawing.Size(535, 138)
        Me.rtfSearchSQL.TabIndex = 0
        Me.rtfSearchSQL.Text = ""
        Me.ToolTip1.SetToolTip(Me.rtfSearchSQL, "Type an or use the Load SQL button to load an SQL statement from a file.")
        'ToolTip1
        Me.ToolTip1.IsBalloon = True
        'chkSP
        Me.chkSP.AutoSize = True
        Me.chkSP.Location = New System.Drawing.Point(4, 307)
        Me.chkSP.Name = "chkSP"
        Me.chkSP.Size = New System.Drawing.Size(158, 17)
        Me.chkSP.TabIndex = 19
        Me.chkSP.Text = "Generate stored procedures"
        Me.ToolTip1.SetToolTip(Me.chkSP, "Check on this to generate stored procedures for the commands based tables")
        Me.chkSP.UseVisualStyleBackColor = True
        'CommandBuilderForm
        Me.AcceptButton = Me.btnNext
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(563, 369)
        Me.Controls.Add(Me.chkSP)
        Me.Controls.Add(Me.CommandTabControl)
        Me.Name = "CommandBuilderForm"
        Me.Text = "Commands Configuration Screen"
        Me.Controls.SetChildIndex(Me.CommandTabControl, 0)
        Me.Controls.SetChildIndex(Me.GroupBox1, 0)
        Me.Controls.SetChildIndex(Me.chkSP, 0)
        Me.GroupBox1.ResumeLayout(False)
        Me.SelectCommand.ResumeLayout(False)
        Me.SelectCommand.PerformLayout()
        Me.grpSelectTables.ResumeLayout(False)
        Me.ColumnContextMenu.ResumeLayout(False)
        Me.grpSelectSQL.ResumeLayout(False)
        Me.grpSelectSP.ResumeLayout(False)
        Me.UpdateCommand.ResumeLayout(False)
        Me.UpdateCommand.PerformLayout()
        Me.grpUpdateTable.ResumeLayout(False)
        Me.grpUpdateSP.ResumeLayout(False)
        Me.grpUpdateSQL.ResumeLayout(False)
        Me.InsertCommand.ResumeLayout(False)
        Me.InsertCommand.PerformLayout()
        Me.grpInsertTables.ResumeLayout(False)
        Me.grpInsertSQL.ResumeLayout(False)
        Me.grpInsertSP.ResumeLayout(False)
        Me.DeleteCommand.ResumeLayout(False)
        Me.DeleteCommand.PerformLayout()
        Me.grpDeleteTables.ResumeLayout(False)
        Me.grpDeleteSQL.ResumeLayout(False)
        Me.grpDeleteSP.ResumeLayout(False)
        Me.CommandTabControl.ResumeLayout(False)
        Me.SearchCommand.ResumeLayout(False)
        Me.SearchCommand.PerformLayout()
        Me.grpSearchTables.ResumeLayout(False)
        Me.grpSearchSP.ResumeLayout(False)
        Me.grpSearchSQL.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class

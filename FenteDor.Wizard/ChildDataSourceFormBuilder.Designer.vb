<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChildDataSourceFormBuilder
    Inherits FenteDor.Wizard.WizardTemplate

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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ChildDataSourceFormBuilder))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboDataSources = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tvwParentColumns = New System.Windows.Forms.TreeView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.tvwChildColumns = New System.Windows.Forms.TreeView()
        Me.tvwRelation = New System.Windows.Forms.TreeView()
        Me.RelationContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtClassName = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtChildTable = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.RelationContextMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.Text = "Use this screen to configure a child data source if required"
        '
        'bntFinish
        '
        Me.bntFinish.Enabled = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(0, 299)
        Me.GroupBox1.Size = New System.Drawing.Size(559, 48)
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 87)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Choose a child"
        '
        'cboDataSources
        '
        Me.cboDataSources.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDataSources.FormattingEnabled = True
        Me.cboDataSources.Location = New System.Drawing.Point(90, 83)
        Me.cboDataSources.Name = "cboDataSources"
        Me.cboDataSources.Size = New System.Drawing.Size(107, 21)
        Me.cboDataSources.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.cboDataSources, "Select a data source from the list")
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 126)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(136, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Choose the parent columns" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(162, 126)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(128, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Choose the child columns"
        '
        'tvwParentColumns
        '
        Me.tvwParentColumns.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwParentColumns.HideSelection = False
        Me.tvwParentColumns.ImageIndex = 0
        Me.tvwParentColumns.ImageList = Me.ImageList1
        Me.tvwParentColumns.Location = New System.Drawing.Point(10, 142)
        Me.tvwParentColumns.Name = "tvwParentColumns"
        Me.tvwParentColumns.SelectedImageKey = "FIELD.ICO"
        Me.tvwParentColumns.ShowLines = False
        Me.tvwParentColumns.ShowNodeToolTips = True
        Me.tvwParentColumns.ShowPlusMinus = False
        Me.tvwParentColumns.ShowRootLines = False
        Me.tvwParentColumns.Size = New System.Drawing.Size(132, 147)
        Me.tvwParentColumns.TabIndex = 8
        Me.ToolTip1.SetToolTip(Me.tvwParentColumns, "Select a column to be used as primary key in the parent data source" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Tables.bmp")
        Me.ImageList1.Images.SetKeyName(1, "Procedures.bmp")
        Me.ImageList1.Images.SetKeyName(2, "key.ico")
        Me.ImageList1.Images.SetKeyName(3, "FIELD.ICO")
        Me.ImageList1.Images.SetKeyName(4, "KEY.BMP")
        Me.ImageList1.Images.SetKeyName(5, "SP.bmp")
        Me.ImageList1.Images.SetKeyName(6, "Script.bmp")
        '
        'tvwChildColumns
        '
        Me.tvwChildColumns.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwChildColumns.HideSelection = False
        Me.tvwChildColumns.ImageIndex = 0
        Me.tvwChildColumns.ImageList = Me.ImageList1
        Me.tvwChildColumns.Location = New System.Drawing.Point(159, 142)
        Me.tvwChildColumns.Name = "tvwChildColumns"
        Me.tvwChildColumns.SelectedImageKey = "FIELD.ICO"
        Me.tvwChildColumns.ShowLines = False
        Me.tvwChildColumns.ShowNodeToolTips = True
        Me.tvwChildColumns.ShowPlusMinus = False
        Me.tvwChildColumns.ShowRootLines = False
        Me.tvwChildColumns.Size = New System.Drawing.Size(131, 147)
        Me.tvwChildColumns.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.tvwChildColumns, "Select a column to be used as foreign key in the child data source")
        '
        'tvwRelation
        '
        Me.tvwRelation.ContextMenuStrip = Me.RelationContextMenu
        Me.tvwRelation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwRelation.HideSelection = False
        Me.tvwRelation.Location = New System.Drawing.Point(408, 142)
        Me.tvwRelation.Name = "tvwRelation"
        Me.tvwRelation.SelectedImageKey = "FIELD.ICO"
        Me.tvwRelation.ShowNodeToolTips = True
        Me.tvwRelation.ShowRootLines = False
        Me.tvwRelation.Size = New System.Drawing.Size(139, 147)
        Me.tvwRelation.TabIndex = 10
        '
        'RelationContextMenu
        '
        Me.RelationContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DeleteToolStripMenuItem, Me.ClearToolStripMenuItem})
        Me.RelationContextMenu.Name = "RelationContextMenu"
        Me.RelationContextMenu.Size = New System.Drawing.Size(117, 48)
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(116, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'ClearToolStripMenuItem
        '
        Me.ClearToolStripMenuItem.Name = "ClearToolStripMenuItem"
        Me.ClearToolStripMenuItem.Size = New System.Drawing.Size(116, 22)
        Me.ClearToolStripMenuItem.Text = "Clear"
        '
        'btnRemove
        '
        Me.btnRemove.Location = New System.Drawing.Point(312, 210)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(75, 23)
        Me.btnRemove.TabIndex = 12
        Me.btnRemove.Text = "<"
        Me.ToolTip1.SetToolTip(Me.btnRemove, "Click on this button to remove a relationship from the left")
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(312, 181)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(75, 23)
        Me.btnAdd.TabIndex = 11
        Me.btnAdd.Text = ">"
        Me.ToolTip1.SetToolTip(Me.btnAdd, "Click on this button to add relationship")
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(200, 87)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(61, 13)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Class name"
        '
        'txtClassName
        '
        Me.txtClassName.Location = New System.Drawing.Point(266, 84)
        Me.txtClassName.Name = "txtClassName"
        Me.txtClassName.Size = New System.Drawing.Size(93, 20)
        Me.txtClassName.TabIndex = 14
        Me.ToolTip1.SetToolTip(Me.txtClassName, "Enter name for the collection class to be generated for the child collection")
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(405, 126)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(70, 13)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "Relationships"
        '
        'txtChildTable
        '
        Me.txtChildTable.Location = New System.Drawing.Point(441, 84)
        Me.txtChildTable.Name = "txtChildTable"
        Me.txtChildTable.Size = New System.Drawing.Size(93, 20)
        Me.txtChildTable.TabIndex = 17
        Me.ToolTip1.SetToolTip(Me.txtChildTable, "Enter the base table name the child data source is based on")
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(375, 87)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 13)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "Child table"
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'ChildDataSourceFormBuilder
        '
        Me.AcceptButton = Me.btnNext
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(559, 347)
        Me.Controls.Add(Me.txtChildTable)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtClassName)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnRemove)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.tvwRelation)
        Me.Controls.Add(Me.tvwChildColumns)
        Me.Controls.Add(Me.tvwParentColumns)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cboDataSources)
        Me.Controls.Add(Me.Label1)
        Me.Name = "ChildDataSourceFormBuilder"
        Me.Text = "Child DataSource Configuration Screen"
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.cboDataSources, 0)
        Me.Controls.SetChildIndex(Me.GroupBox1, 0)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.Label3, 0)
        Me.Controls.SetChildIndex(Me.tvwParentColumns, 0)
        Me.Controls.SetChildIndex(Me.tvwChildColumns, 0)
        Me.Controls.SetChildIndex(Me.tvwRelation, 0)
        Me.Controls.SetChildIndex(Me.btnAdd, 0)
        Me.Controls.SetChildIndex(Me.btnRemove, 0)
        Me.Controls.SetChildIndex(Me.Label4, 0)
        Me.Controls.SetChildIndex(Me.txtClassName, 0)
        Me.Controls.SetChildIndex(Me.Label5, 0)
        Me.Controls.SetChildIndex(Me.Label6, 0)
        Me.Controls.SetChildIndex(Me.txtChildTable, 0)
        Me.GroupBox1.ResumeLayout(False)
        Me.RelationContextMenu.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboDataSources As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tvwParentColumns As System.Windows.Forms.TreeView
    Friend WithEvents tvwChildColumns As System.Windows.Forms.TreeView
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents tvwRelation As System.Windows.Forms.TreeView
    Public WithEvents btnRemove As System.Windows.Forms.Button
    Public WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtClassName As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtChildTable As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents RelationContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClearToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class

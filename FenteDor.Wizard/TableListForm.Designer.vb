<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TableListForm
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
        Me.components = New System.ComponentModel.Container
        Me.tvwTables = New System.Windows.Forms.TreeView
        Me.ColumnContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuSellectAll = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDeselectAll = New System.Windows.Forms.ToolStripMenuItem
        Me.chkSP = New System.Windows.Forms.CheckBox
        Me.GroupBox1.SuspendLayout()
        Me.ColumnContextMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.Text = "Select the tables/views you want to generate the data sources from"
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
        'tvwTables
        '
        Me.tvwTables.CheckBoxes = True
        Me.tvwTables.ContextMenuStrip = Me.ColumnContextMenu
        Me.tvwTables.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwTables.HideSelection = False
        Me.tvwTables.Location = New System.Drawing.Point(0, 72)
        Me.tvwTables.Name = "tvwTables"
        Me.tvwTables.ShowLines = False
        Me.tvwTables.ShowPlusMinus = False
        Me.tvwTables.ShowRootLines = False
        Me.tvwTables.Size = New System.Drawing.Size(560, 202)
        Me.tvwTables.TabIndex = 5
        '
        'ColumnContextMenu
        '
        Me.ColumnContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator1, Me.mnuSellectAll, Me.mnuDeselectAll})
        Me.ColumnContextMenu.Name = "ColumnContextMenu"
        Me.ColumnContextMenu.Size = New System.Drawing.Size(140, 54)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(136, 6)
        '
        'mnuSellectAll
        '
        Me.mnuSellectAll.Name = "mnuSellectAll"
        Me.mnuSellectAll.Size = New System.Drawing.Size(139, 22)
        Me.mnuSellectAll.Text = "Select All"
        '
        'mnuDeselectAll
        '
        Me.mnuDeselectAll.Name = "mnuDeselectAll"
        Me.mnuDeselectAll.Size = New System.Drawing.Size(139, 22)
        Me.mnuDeselectAll.Text = "Deselect all"
        '
        'chkSP
        '
        Me.chkSP.AutoSize = True
        Me.chkSP.Location = New System.Drawing.Point(4, 280)
        Me.chkSP.Name = "chkSP"
        Me.chkSP.Size = New System.Drawing.Size(158, 17)
        Me.chkSP.TabIndex = 17
        Me.chkSP.Text = "Generate stored procedures"
        Me.chkSP.UseVisualStyleBackColor = True
        '
        'TableListForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(559, 347)
        Me.Controls.Add(Me.chkSP)
        Me.Controls.Add(Me.tvwTables)
        Me.Name = "TableListForm"
        Me.Text = "Table Selection"
        Me.Controls.SetChildIndex(Me.GroupBox1, 0)
        Me.Controls.SetChildIndex(Me.tvwTables, 0)
        Me.Controls.SetChildIndex(Me.chkSP, 0)
        Me.GroupBox1.ResumeLayout(False)
        Me.ColumnContextMenu.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tvwTables As System.Windows.Forms.TreeView
    Friend WithEvents ColumnContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSellectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeselectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkSP As CheckBox
End Class

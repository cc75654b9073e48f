<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReferencesForm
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
        Me.lstWinReferences = New System.Windows.Forms.ListBox
        Me.ReferencesContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuAddReference = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAddWebReference = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuRemoveReference = New System.Windows.Forms.ToolStripMenuItem
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.dlgOpen = New System.Windows.Forms.OpenFileDialog
        Me.tabReferences = New System.Windows.Forms.TabControl
        Me.tabWin = New System.Windows.Forms.TabPage
        Me.btnRemoveWinReference = New System.Windows.Forms.Button
        Me.btnAddWinWebReference = New System.Windows.Forms.Button
        Me.btnAddWinReference = New System.Windows.Forms.Button
        Me.tabWeb = New System.Windows.Forms.TabPage
        Me.btnRemoveWebReference = New System.Windows.Forms.Button
        Me.btnAddWebWebReference = New System.Windows.Forms.Button
        Me.btnAddWebReference = New System.Windows.Forms.Button
        Me.lstWebReferences = New System.Windows.Forms.ListBox
        Me.tabBL = New System.Windows.Forms.TabPage
        Me.btnRemoveBLReference = New System.Windows.Forms.Button
        Me.btnAddBLWebReference = New System.Windows.Forms.Button
        Me.btnAddBLReference = New System.Windows.Forms.Button
        Me.lstBLReferences = New System.Windows.Forms.ListBox
        Me.tabDL = New System.Windows.Forms.TabPage
        Me.btnRemoveDLReference = New System.Windows.Forms.Button
        Me.btnAddDLWebReference = New System.Windows.Forms.Button
        Me.btnAddDLReference = New System.Windows.Forms.Button
        Me.lstDLReferences = New System.Windows.Forms.ListBox
        Me.GroupBox1.SuspendLayout()
        Me.ReferencesContextMenu.SuspendLayout()
        Me.tabReferences.SuspendLayout()
        Me.tabWin.SuspendLayout()
        Me.tabWeb.SuspendLayout()
        Me.tabBL.SuspendLayout()
        Me.tabDL.SuspendLayout()
        Me.SuspendLayout()
        '
        'bntFinish
        '
        Me.bntFinish.Enabled = False
        '
        'lblMessage
        '
        Me.lblMessage.Text = "Use the screen to add any references to your projects"
        '
        'lstWinReferences
        '
        Me.lstWinReferences.ContextMenuStrip = Me.ReferencesContextMenu
        Me.lstWinReferences.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lstWinReferences.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstWinReferences.FormattingEnabled = True
        Me.lstWinReferences.Location = New System.Drawing.Point(3, 28)
        Me.lstWinReferences.Name = "lstWinReferences"
        Me.lstWinReferences.Size = New System.Drawing.Size(549, 199)
        Me.lstWinReferences.TabIndex = 2
        '
        'ReferencesContextMenu
        '
        Me.ReferencesContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAddReference, Me.mnuAddWebReference, Me.ToolStripSeparator1, Me.mnuRemoveReference})
        Me.ReferencesContextMenu.Name = "ReferencesContextMenu"
        Me.ReferencesContextMenu.Size = New System.Drawing.Size(195, 76)
        '
        'mnuAddReference
        '
        Me.mnuAddReference.Name = "mnuAddReference"
        Me.mnuAddReference.Size = New System.Drawing.Size(194, 22)
        Me.mnuAddReference.Text = "Add Reference..."
        '
        'mnuAddWebReference
        '
        Me.mnuAddWebReference.Name = "mnuAddWebReference"
        Me.mnuAddWebReference.Size = New System.Drawing.Size(194, 22)
        Me.mnuAddWebReference.Text = "Add Web Reference..."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(191, 6)
        '
        'mnuRemoveReference
        '
        Me.mnuRemoveReference.Name = "mnuRemoveReference"
        Me.mnuRemoveReference.Size = New System.Drawing.Size(194, 22)
        Me.mnuRemoveReference.Text = "Remove Reference"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 75)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(171, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Windows Project References"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 173)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(146, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Web Project References"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(307, 75)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(209, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Business Layer  Project References"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(307, 176)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(182, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Data Layer Project References"
        '
        'dlgOpen
        '
        Me.dlgOpen.FileName = "OpenFileDialog1"
        '
        'tabReferences
        '
        Me.tabReferences.Controls.Add(Me.tabWin)
        Me.tabReferences.Controls.Add(Me.tabWeb)
        Me.tabReferences.Controls.Add(Me.tabBL)
        Me.tabReferences.Controls.Add(Me.tabDL)
        Me.tabReferences.Dock = System.Windows.Forms.DockStyle.Top
        Me.tabReferences.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabReferences.Location = New System.Drawing.Point(0, 72)
        Me.tabReferences.Name = "tabReferences"
        Me.tabReferences.SelectedIndex = 0
        Me.tabReferences.Size = New System.Drawing.Size(563, 256)
        Me.tabReferences.TabIndex = 11
        '
        'tabWin
        '
        Me.tabWin.Controls.Add(Me.btnRemoveWinReference)
        Me.tabWin.Controls.Add(Me.btnAddWinWebReference)
        Me.tabWin.Controls.Add(Me.btnAddWinReference)
        Me.tabWin.Controls.Add(Me.lstWinReferences)
        Me.tabWin.Location = New System.Drawing.Point(4, 22)
        Me.tabWin.Name = "tabWin"
        Me.tabWin.Padding = New System.Windows.Forms.Padding(3)
        Me.tabWin.Size = New System.Drawing.Size(555, 230)
        Me.tabWin.TabIndex = 0
        Me.tabWin.Text = "Windows Project"
        '
        'btnRemoveWinReference
        '
        Me.btnRemoveWinReference.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRemoveWinReference.Location = New System.Drawing.Point(137, 3)
        Me.btnRemoveWinReference.Name = "btnRemoveWinReference"
        Me.btnRemoveWinReference.Size = New System.Drawing.Size(61, 23)
        Me.btnRemoveWinReference.TabIndex = 5
        Me.btnRemoveWinReference.Text = "Remove..."
        Me.btnRemoveWinReference.UseVisualStyleBackColor = True
        '
        'btnAddWinWebReference
        '
        Me.btnAddWinWebReference.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddWinWebReference.Location = New System.Drawing.Point(70, 3)
        Me.btnAddWinWebReference.Name = "btnAddWinWebReference"
        Me.btnAddWinWebReference.Size = New System.Drawing.Size(61, 23)
        Me.btnAddWinWebReference.TabIndex = 4
        Me.btnAddWinWebReference.Text = "Web..."
        Me.btnAddWinWebReference.UseVisualStyleBackColor = True
        '
        'btnAddWinReference
        '
        Me.btnAddWinReference.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddWinReference.Location = New System.Drawing.Point(3, 3)
        Me.btnAddWinReference.Name = "btnAddWinReference"
        Me.btnAddWinReference.Size = New System.Drawing.Size(61, 23)
        Me.btnAddWinReference.TabIndex = 3
        Me.btnAddWinReference.Text = "Add..."
        Me.btnAddWinReference.UseVisualStyleBackColor = True
        '
        'tabWeb
        '
        Me.tabWeb.Controls.Add(Me.btnRemoveWebReference)
        Me.tabWeb.Controls.Add(Me.btnAddWebWebReference)
        Me.tabWeb.Controls.Add(Me.btnAddWebReference)
        Me.tabWeb.Controls.Add(Me.lstWebReferences)
        Me.tabWeb.Location = New System.Drawing.Point(4, 22)
        Me.tabWeb.Name = "tabWeb"
        Me.tabWeb.Padding = New System.Windows.Forms.Padding(3)
        Me.tabWeb.Size = New System.Drawing.Size(555, 230)
        Me.tabWeb.TabIndex = 1
        Me.tabWeb.Text = "Web Project"
        '
        'btnRemoveWebReference
        '
        Me.btnRemoveWebReference.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRemoveWebReference.Location = New System.Drawing.Point(137, 3)
        Me.btnRemoveWebReference.Name = "btnRemoveWebReference"
        Me.btnRemoveWebReference.Size = New System.Drawing.Size(61, 23)
        Me.btnRemoveWebReference.TabIndex = 9
        Me.btnRemoveWebReference.Text = "Remove..."
        Me.btnRemoveWebReference.UseVisualStyleBackColor = True
        '
        'btnAddWebWebReference
        '
        Me.btnAddWebWebReference.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddWebWebReference.Location = New System.Drawing.Point(70, 3)
        Me.btnAddWebWebReference.Name = "btnAddWebWebReference"
        Me.btnAddWebWebReference.Size = New System.Drawing.Size(61, 23)
        Me.btnAddWebWebReference.TabIndex = 8
        Me.btnAddWebWebReference.Text = "Web..."
        Me.btnAddWebWebReference.UseVisualStyleBackColor = True
        '
        'btnAddWebReference
        '
        Me.btnAddWebReference.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddWebReference.Location = New System.Drawing.Point(3, 3)
        Me.btnAddWebReference.Name = "btnAddWebReference"
        Me.btnAddWebReference.Size = New System.Drawing.Size(61, 23)
        Me.btnAddWebReference.TabIndex = 7
        Me.btnAddWebReference.Text = "Add..."
        Me.btnAddWebReference.UseVisualStyleBackColor = True
        '
        'lstWebReferences
        '
        Me.lstWebReferences.ContextMenuStrip = Me.ReferencesContextMenu
        Me.lstWebReferences.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lstWebReferences.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstWebReferences.FormattingEnabled = True
        Me.lstWebReferences.Location = New System.Drawing.Point(3, 28)
        Me.lstWebReferences.Name = "lstWebReferences"
        Me.lstWebReferences.Size = New System.Drawing.Size(549, 199)
        Me.lstWebReferences.TabIndex = 6
        '
        'tabBL
        '
        Me.tabBL.Controls.Add(Me.btnRemoveBLReference)
        Me.tabBL.Controls.Add(Me.btnAddBLWebReference)
        Me.tabBL.Controls.Add(Me.btnAddBLReference)
        Me.tabBL.Controls.Add(Me.lstBLReferences)
        Me.tabBL.Location = New System.Drawing.Point(4, 22)
        Me.tabBL.Name = "tabBL"
        Me.tabBL.Size = New System.Drawing.Size(555, 230)
        Me.tabBL.TabIndex = 2
        Me.tabBL.Text = "Business Layer Project"
        '
        'btnRemoveBLReference
        '
        Me.btnRemoveBLReference.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRemoveBLReference.Location = New System.Drawing.Point(137, 3)
        Me.btnRemoveBLReference.Name = "btnRemoveBLReference"
        Me.btnRemoveBLReference.Size = New System.Drawing.Size(61, 23)
        Me.btnRemoveBLReference.TabIndex = 13
        Me.btnRemoveBLReference.Text = "Remove..."
        Me.btnRemoveBLReference.UseVisualStyleBackColor = True
        '
        'btnAddBLWebReference
        '
        Me.btnAddBLWebReference.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddBLWebReference.Location = New System.Drawing.Point(70, 3)
        Me.btnAddBLWebReference.Name = "btnAddBLWebReference"
        Me.btnAddBLWebReference.Size = New System.Drawing.Size(61, 23)
        Me.btnAddBLWebReference.TabIndex = 12
        Me.btnAddBLWebReference.Text = "Web..."
        Me.btnAddBLWebReference.UseVisualStyleBackColor = True
        '
        'btnAddBLReference
        '
        Me.btnAddBLReference.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddBLReference.Location = New System.Drawing.Point(3, 3)
        Me.btnAddBLReference.Name = "btnAddBLReference"
        Me.btnAddBLReference.Size = New System.Drawing.Size(61, 23)
        Me.btnAddBLReference.TabIndex = 11
        Me.btnAddBLReference.Text = "Add..."
        Me.btnAddBLReference.UseVisualStyleBackColor = True
        '
        'lstBLReferences
        '
        Me.lstBLReferences.ContextMenuStrip = Me.ReferencesContextMenu
        Me.lstBLReferences.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lstBLReferences.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstBLReferences.FormattingEnabled = True
        Me.lstBLReferences.Location = New System.Drawing.Point(0, 31)
        Me.lstBLReferences.Name = "lstBLReferences"
        Me.lstBLReferences.Size = New System.Drawing.Size(555, 199)
        Me.lstBLReferences.TabIndex = 10
        '
        'tabDL
        '
        Me.tabDL.Controls.Add(Me.btnRemoveDLReference)
        Me.tabDL.Controls.Add(Me.btnAddDLWebReference)
        Me.tabDL.Controls.Add(Me.btnAddDLReference)
        Me.tabDL.Controls.Add(Me.lstDLReferences)
        Me.tabDL.Location = New System.Drawing.Point(4, 22)
        Me.tabDL.Name = "tabDL"
        Me.tabDL.Size = New System.Drawing.Size(555, 230)
        Me.tabDL.TabIndex = 3
        Me.tabDL.Text = "Data Layer Project"
        '
        'btnRemoveDLReference
        '
        Me.btnRemoveDLReference.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRemoveDLReference.Location = New System.Drawing.Point(137, 3)
        Me.btnRemoveDLReference.Name = "btnRemoveDLReference"
        Me.btnRemoveDLReference.Size = New System.Drawing.Size(61, 23)
        Me.btnRemoveDLReference.TabIndex = 17
        Me.btnRemoveDLReference.Text = "Remove..."
        Me.btnRemoveDLReference.UseVisualStyleBackColor = True
        '
        'btnAddDLWebReference
        '
        Me.btnAddDLWebReference.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddDLWebReference.Location = New System.Drawing.Point(70, 3)
        Me.btnAddDLWebReference.Name = "btnAddDLWebReference"
        Me.btnAddDLWebReference.Size = New System.Drawing.Size(61, 23)
        Me.btnAddDLWebReference.TabIndex = 16
        Me.btnAddDLWebReference.Text = "Web..."
        Me.btnAddDLWebReference.UseVisualStyleBackColor = True
        '
        'btnAddDLReference
        '
        Me.btnAddDLReference.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddDLReference.Location = New System.Drawing.Point(3, 3)
        Me.btnAddDLReference.Name = "btnAddDLReference"
        Me.btnAddDLReference.Size = New System.Drawing.Size(61, 23)
        Me.btnAddDLReference.TabIndex = 15
        Me.btnAddDLReference.Text = "Add..."
        Me.btnAddDLReference.UseVisualStyleBackColor = True
        '
        'lstDLReferences
        '
        Me.lstDLReferences.ContextMenuStrip = Me.ReferencesContextMenu
        Me.lstDLReferences.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lstDLReferences.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstDLReferences.FormattingEnabled = True
        Me.lstDLReferences.Location = New System.Drawing.Point(0, 31)
        Me.lstDLReferences.Name = "lstDLReferences"
        Me.lstDLReferences.Size = New System.Drawing.Size(555, 199)
        Me.lstDLReferences.TabIndex = 14
        '
        'ReferencesForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(563, 369)
        Me.Controls.Add(Me.tabReferences)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Name = "ReferencesForm"
        Me.Text = "Projects References"
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.Label4, 0)
        Me.Controls.SetChildIndex(Me.Label3, 0)
        Me.Controls.SetChildIndex(Me.tabReferences, 0)
        Me.Controls.SetChildIndex(Me.GroupBox1, 0)
        Me.GroupBox1.ResumeLayout(False)
        Me.ReferencesContextMenu.ResumeLayout(False)
        Me.tabReferences.ResumeLayout(False)
        Me.tabWin.ResumeLayout(False)
        Me.tabWeb.ResumeLayout(False)
        Me.tabBL.ResumeLayout(False)
        Me.tabDL.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ReferencesContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuAddReference As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRemoveReference As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents dlgOpen As System.Windows.Forms.OpenFileDialog
    Public WithEvents lstWinReferences As System.Windows.Forms.ListBox
    Friend WithEvents tabWin As System.Windows.Forms.TabPage
    Friend WithEvents tabWeb As System.Windows.Forms.TabPage
    Friend WithEvents btnRemoveWinReference As System.Windows.Forms.Button
    Friend WithEvents btnAddWinWebReference As System.Windows.Forms.Button
    Friend WithEvents btnAddWinReference As System.Windows.Forms.Button
    Friend WithEvents btnRemoveWebReference As System.Windows.Forms.Button
    Friend WithEvents btnAddWebWebReference As System.Windows.Forms.Button
    Friend WithEvents btnAddWebReference As System.Windows.Forms.Button
    Public WithEvents lstWebReferences As System.Windows.Forms.ListBox
    Friend WithEvents tabBL As System.Windows.Forms.TabPage
    Friend WithEvents tabDL As System.Windows.Forms.TabPage
    Friend WithEvents btnRemoveBLReference As System.Windows.Forms.Button
    Friend WithEvents btnAddBLWebReference As System.Windows.Forms.Button
    Friend WithEvents btnAddBLReference As System.Windows.Forms.Button
    Public WithEvents lstBLReferences As System.Windows.Forms.ListBox
    Friend WithEvents btnRemoveDLReference As System.Windows.Forms.Button
    Friend WithEvents btnAddDLWebReference As System.Windows.Forms.Button
    Friend WithEvents btnAddDLReference As System.Windows.Forms.Button
    Public WithEvents lstDLReferences As System.Windows.Forms.ListBox
    Friend WithEvents mnuAddWebReference As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents tabReferences As System.Windows.Forms.TabControl

End Class

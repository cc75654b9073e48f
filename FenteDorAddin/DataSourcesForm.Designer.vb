<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DataSourcesForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DataSourcesForm))
        Me.trvFrom = New System.Windows.Forms.TreeView
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.stMessage = New System.Windows.Forms.StatusStrip
        Me.stProgress = New System.Windows.Forms.ToolStripStatusLabel
        Me.chkSP = New System.Windows.Forms.CheckBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cboProjects = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.stMessage.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(370, 13)
        '
        'btnNext
        '
        Me.btnNext.Enabled = False
        Me.btnNext.Location = New System.Drawing.Point(208, 13)
        '
        'btnPrevious
        '
        Me.btnPrevious.Location = New System.Drawing.Point(127, 13)
        '
        'bntFinish
        '
        Me.bntFinish.Location = New System.Drawing.Point(289, 13)
        '
        'lblMessage
        '
        Me.lblMessage.Text = "Choose  the data sources you want to include in the code generation"
        '
        'GroupBox1
        '
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.None
        Me.GroupBox1.Location = New System.Drawing.Point(0, 377)
        Me.GroupBox1.Size = New System.Drawing.Size(573, 64)
        '
        'trvFrom
        '
        Me.trvFrom.CheckBoxes = True
        Me.trvFrom.HideSelection = False
        Me.trvFrom.Location = New System.Drawing.Point(0, 107)
        Me.trvFrom.Name = "trvFrom"
        Me.trvFrom.ShowNodeToolTips = True
        Me.trvFrom.Size = New System.Drawing.Size(566, 273)
        Me.trvFrom.TabIndex = 6
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "XSL.bmp")
        Me.ImageList1.Images.SetKeyName(2, "ClosedFolder.bmp")
        Me.ImageList1.Images.SetKeyName(3, "OpenFolder.bmp")
        Me.ImageList1.Images.SetKeyName(4, "Provider.ico")
        Me.ImageList1.Images.SetKeyName(5, "Employee.ico")
        Me.ImageList1.Images.SetKeyName(6, "REFBAR.ICO")
        Me.ImageList1.Images.SetKeyName(7, "DataSource.ico")
        '
        'stMessage
        '
        Me.stMessage.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.stProgress})
        Me.stMessage.Location = New System.Drawing.Point(0, 422)
        Me.stMessage.Name = "stMessage"
        Me.stMessage.Size = New System.Drawing.Size(569, 22)
        Me.stMessage.TabIndex = 11
        Me.stMessage.Text = "StatusStrip1"
        Me.stMessage.Visible = False
        '
        'stProgress
        '
        Me.stProgress.Name = "stProgress"
        Me.stProgress.Size = New System.Drawing.Size(0, 17)
        '
        'chkSP
        '
        Me.chkSP.AutoSize = True
        Me.chkSP.Location = New System.Drawing.Point(12, 363)
        Me.chkSP.Name = "chkSP"
        Me.chkSP.Size = New System.Drawing.Size(311, 17)
        Me.chkSP.TabIndex = 16
        Me.chkSP.Text = "Generate Stored Procedures (SQL Server only data sources)"
        Me.ToolTip1.SetToolTip(Me.chkSP, "Select this option if you want to generate stored procedures based on data sourc" & _
        "es commands. Only applicable for SQL Server databases.")
        Me.chkSP.UseVisualStyleBackColor = True
        Me.chkSP.Visible = False
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'cboProjects
        '
        Me.cboProjects.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboProjects.FormattingEnabled = True
        Me.cboProjects.Location = New System.Drawing.Point(162, 80)
        Me.cboProjects.Name = "cboProjects"
        Me.cboProjects.Size = New System.Drawing.Size(398, 21)
        Me.cboProjects.TabIndex = 17
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 83)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(146, 13)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "Choose a data source project"
        '
        'DataSourcesForm
        '
        Me.AcceptButton = Me.bntFinish
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(569, 444)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cboProjects)
        Me.Controls.Add(Me.trvFrom)
        Me.Controls.Add(Me.chkSP)
        Me.Controls.Add(Me.stMessage)
        Me.Name = "DataSourcesForm"
        Me.Text = "FenteDor .NET  Solution Configuration Wizard: 3/3 -  Data sources selec" & _
        "tion"
        Me.Controls.SetChildIndex(Me.GroupBox1, 0)
        Me.Controls.SetChildIndex(Me.stMessage, 0)
        Me.Controls.SetChildIndex(Me.chkSP, 0)
        Me.Controls.SetChildIndex(Me.trvFrom, 0)
        Me.Controls.SetChildIndex(Me.cboProjects, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.GroupBox1.ResumeLayout(False)
        Me.stMessage.ResumeLayout(False)
        Me.stMessage.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents trvFrom As System.Windows.Forms.TreeView
    Friend WithEvents stMessage As System.Windows.Forms.StatusStrip
    Friend WithEvents stProgress As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents chkSP As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents cboProjects As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class

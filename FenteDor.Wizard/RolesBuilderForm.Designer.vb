Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RolesBuilderForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RolesBuilderForm))
        Me.optSelectSP = New System.Windows.Forms.RadioButton
        Me.optSelectTable = New System.Windows.Forms.RadioButton
        Me.grpSelectTables = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.tvwRoleNameColumns = New System.Windows.Forms.TreeView
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.tvwUserIdColumns = New System.Windows.Forms.TreeView
        Me.tvwTables = New System.Windows.Forms.TreeView
        Me.GroupBox1.SuspendLayout()
        Me.grpSelectTables.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.Text = "Use the screen to build the role command"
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
        'optSelectSP
        '
        Me.optSelectSP.AutoSize = True
        Me.optSelectSP.Location = New System.Drawing.Point(86, 86)
        Me.optSelectSP.Name = "optSelectSP"
        Me.optSelectSP.Size = New System.Drawing.Size(108, 17)
        Me.optSelectSP.TabIndex = 13
        Me.optSelectSP.Text = "Stored Procedure"
        Me.optSelectSP.UseVisualStyleBackColor = True
        '
        'optSelectTable
        '
        Me.optSelectTable.AutoSize = True
        Me.optSelectTable.Checked = True
        Me.optSelectTable.Location = New System.Drawing.Point(11, 86)
        Me.optSelectTable.Name = "optSelectTable"
        Me.optSelectTable.Size = New System.Drawing.Size(52, 17)
        Me.optSelectTable.TabIndex = 12
        Me.optSelectTable.TabStop = True
        Me.optSelectTable.Text = "Table"
        Me.optSelectTable.UseVisualStyleBackColor = True
        '
        'grpSelectTables
        '
        Me.grpSelectTables.Controls.Add(Me.Label3)
        Me.grpSelectTables.Controls.Add(Me.Label2)
        Me.grpSelectTables.Controls.Add(Me.Label1)
        Me.grpSelectTables.Controls.Add(Me.tvwRoleNameColumns)
        Me.grpSelectTables.Controls.Add(Me.tvwUserIdColumns)
        Me.grpSelectTables.Controls.Add(Me.tvwTables)
        Me.grpSelectTables.Location = New System.Drawing.Point(6, 109)
        Me.grpSelectTables.Name = "grpSelectTables"
        Me.grpSelectTables.Size = New System.Drawing.Size(541, 184)
        Me.grpSelectTables.TabIndex = 14
        Me.grpSelectTables.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 14)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(78, 13)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Choose a table"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(356, 14)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(147, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Choose the role name column"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(173, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(148, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Choose the user  id parameter"
        '
        'tvwRoleNameColumns
        '
        Me.tvwRoleNameColumns.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwRoleNameColumns.HideSelection = False
        Me.tvwRoleNameColumns.ImageIndex = 0
        Me.tvwRoleNameColumns.ImageList = Me.ImageList1
        Me.tvwRoleNameColumns.Location = New System.Drawing.Point(359, 30)
        Me.tvwRoleNameColumns.Name = "tvwRoleNameColumns"
        Me.tvwRoleNameColumns.SelectedImageKey = "FIELD.ICO"
        Me.tvwRoleNameColumns.ShowLines = False
        Me.tvwRoleNameColumns.ShowPlusMinus = False
        Me.tvwRoleNameColumns.ShowRootLines = False
        Me.tvwRoleNameColumns.Size = New System.Drawing.Size(176, 148)
        Me.tvwRoleNameColumns.TabIndex = 6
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
        'tvwUserIdColumns
        '
        Me.tvwUserIdColumns.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwUserIdColumns.HideSelection = False
        Me.tvwUserIdColumns.ImageIndex = 0
        Me.tvwUserIdColumns.ImageList = Me.ImageList1
        Me.tvwUserIdColumns.Location = New System.Drawing.Point(176, 30)
        Me.tvwUserIdColumns.Name = "tvwUserIdColumns"
        Me.tvwUserIdColumns.SelectedImageKey = "FIELD.ICO"
        Me.tvwUserIdColumns.ShowLines = False
        Me.tvwUserIdColumns.ShowPlusMinus = False
        Me.tvwUserIdColumns.ShowRootLines = False
        Me.tvwUserIdColumns.Size = New System.Drawing.Size(177, 148)
        Me.tvwUserIdColumns.TabIndex = 5
        '
        'tvwTables
        '
        Me.tvwTables.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwTables.HideSelection = False
        Me.tvwTables.ImageIndex = 0
        Me.tvwTables.ImageList = Me.ImageList1
        Me.tvwTables.Location = New System.Drawing.Point(6, 30)
        Me.tvwTables.Name = "tvwTables"
        Me.tvwTables.SelectedImageIndex = 0
        Me.tvwTables.ShowLines = False
        Me.tvwTables.ShowPlusMinus = False
        Me.tvwTables.ShowRootLines = False
        Me.tvwTables.Size = New System.Drawing.Size(156, 148)
        Me.tvwTables.TabIndex = 4
        '
        'RolesBuilderForm
        '
        Me.AcceptButton = Me.btnNext
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(559, 347)
        Me.Controls.Add(Me.optSelectSP)
        Me.Controls.Add(Me.optSelectTable)
        Me.Controls.Add(Me.grpSelectTables)
        Me.Name = "RolesBuilderForm"
        Me.Text = "Roles command Configuration Screen"
        Me.Controls.SetChildIndex(Me.GroupBox1, 0)
        Me.Controls.SetChildIndex(Me.grpSelectTables, 0)
        Me.Controls.SetChildIndex(Me.optSelectTable, 0)
        Me.Controls.SetChildIndex(Me.optSelectSP, 0)
        Me.GroupBox1.ResumeLayout(False)
        Me.grpSelectTables.ResumeLayout(False)
        Me.grpSelectTables.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents optSelectSP As System.Windows.Forms.RadioButton
    Public WithEvents optSelectTable As System.Windows.Forms.RadioButton
    Friend WithEvents grpSelectTables As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tvwRoleNameColumns As System.Windows.Forms.TreeView
    Friend WithEvents tvwUserIdColumns As System.Windows.Forms.TreeView
    Friend WithEvents tvwTables As System.Windows.Forms.TreeView
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ClassPropertiesForm
    Inherits FenteDor.Wizard.WizardTemplate


    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)

    End Sub
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.grpBL = New System.Windows.Forms.GroupBox
        Me.chkCSLA = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtBLClassName = New System.Windows.Forms.TextBox
        Me.txtBLNamespace = New System.Windows.Forms.TextBox
        Me.label2 = New System.Windows.Forms.Label
        Me.grpDL = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtDLClassName = New System.Windows.Forms.TextBox
        Me.txtDLNamespace = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.grpSearch = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtSearchClassName = New System.Windows.Forms.TextBox
        Me.txtSearchNamespace = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.grpDataEntry = New System.Windows.Forms.GroupBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtDataEntryClassName = New System.Windows.Forms.TextBox
        Me.txtDataEntryNamespace = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.grpBL.SuspendLayout()
        Me.grpDL.SuspendLayout()
        Me.grpSearch.SuspendLayout()
        Me.grpDataEntry.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.Text = "Use the screen to define the  classes properties"
        '
        'bntFinish
        '
        Me.bntFinish.Enabled = False
        '
        'grpBL
        '
        Me.grpBL.Controls.Add(Me.chkCSLA)
        Me.grpBL.Controls.Add(Me.Label1)
        Me.grpBL.Controls.Add(Me.txtBLClassName)
        Me.grpBL.Controls.Add(Me.txtBLNamespace)
        Me.grpBL.Controls.Add(Me.label2)
        Me.grpBL.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpBL.ForeColor = System.Drawing.SystemColors.ControlText
        Me.grpBL.Location = New System.Drawing.Point(12, 78)
        Me.grpBL.Name = "grpBL"
        Me.grpBL.Size = New System.Drawing.Size(266, 115)
        Me.grpBL.TabIndex = 0
        Me.grpBL.TabStop = False
        Me.grpBL.Text = "Business Class"
        '
        'chkCSLA
        '
        Me.chkCSLA.AutoSize = True
        Me.chkCSLA.Checked = True
        Me.chkCSLA.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCSLA.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCSLA.Location = New System.Drawing.Point(9, 92)
        Me.chkCSLA.Name = "chkCSLA"
        Me.chkCSLA.Size = New System.Drawing.Size(155, 17)
        Me.chkCSLA.TabIndex = 0
        Me.chkCSLA.Text = "Use CSLA.NET Framework"
        Me.chkCSLA.UseVisualStyleBackColor = True
        Me.chkCSLA.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(6, 69)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Namespace"
        '
        'txtBLClassName
        '
        Me.txtBLClassName.Location = New System.Drawing.Point(93, 40)
        Me.txtBLClassName.Name = "txtBLClassName"
        Me.txtBLClassName.Size = New System.Drawing.Size(160, 20)
        Me.txtBLClassName.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.txtBLClassName, "Enter the name of the business class to be generated. Required")
        '
        'txtBLNamespace
        '
        Me.txtBLNamespace.Location = New System.Drawing.Point(93, 66)
        Me.txtBLNamespace.Name = "txtBLNamespace"
        Me.txtBLNamespace.Size = New System.Drawing.Size(160, 20)
        Me.txtBLNamespace.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.txtBLNamespace, "Enter the name of the namespace of the business layer project. Optional")
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label2.Location = New System.Drawing.Point(4, 40)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(35, 13)
        Me.label2.TabIndex = 0
        Me.label2.Text = "Name"
        '
        'grpDL
        '
        Me.grpDL.Controls.Add(Me.Label3)
        Me.grpDL.Controls.Add(Me.txtDLClassName)
        Me.grpDL.Controls.Add(Me.txtDLNamespace)
        Me.grpDL.Controls.Add(Me.Label4)
        Me.grpDL.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpDL.ForeColor = System.Drawing.SystemColors.ControlText
        Me.grpDL.Location = New System.Drawing.Point(285, 78)
        Me.grpDL.Name = "grpDL"
        Me.grpDL.Size = New System.Drawing.Size(266, 115)
        Me.grpDL.TabIndex = 1
        Me.grpDL.TabStop = False
        Me.grpDL.Text = "Dala Access Class"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(6, 69)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Namespace"
        '
        'txtDLClassName
        '
        Me.txtDLClassName.Location = New System.Drawing.Point(93, 40)
        Me.txtDLClassName.Name = "txtDLClassName"
        Me.txtDLClassName.Size = New System.Drawing.Size(160, 20)
        Me.txtDLClassName.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.txtDLClassName, "Enter the name of the data access class to be generated. Required")
        '
        'txtDLNamespace
        '
        Me.txtDLNamespace.Location = New System.Drawing.Point(93, 66)
        Me.txtDLNamespace.Name = "txtDLNamespace"
        Me.txtDLNamespace.Size = New System.Drawing.Size(160, 20)
        Me.txtDLNamespace.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.txtDLNamespace, "Enter the name of the namespace of the data access layer project. Optional")
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(4, 43)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(35, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Name"
        '
        'grpSearch
        '
        Me.grpSearch.Controls.Add(Me.Label5)
        Me.grpSearch.Controls.Add(Me.txtSearchClassName)
        Me.grpSearch.Controls.Add(Me.txtSearchNamespace)
        Me.grpSearch.Controls.Add(Me.Label6)
        Me.grpSearch.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpSearch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.grpSearch.Location = New System.Drawing.Point(12, 200)
        Me.grpSearch.Name = "grpSearch"
        Me.grpSearch.Size = New System.Drawing.Size(266, 115)
        Me.grpSearch.TabIndex = 2
        Me.grpSearch.TabStop = False
        Me.grpSearch.Text = "Search Form"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(6, 67)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 13)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Namespace"
        '
        'txtSearchClassName
        '
        Me.txtSearchClassName.Location = New System.Drawing.Point(93, 39)
        Me.txtSearchClassName.Name = "txtSearchClassName"
        Me.txtSearchClassName.Size = New System.Drawing.Size(160, 20)
        Me.txtSearchClassName.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.txtSearchClassName, "Enter the name of the search form to be generated. Required")
        '
        'txtSearchNamespace
        '
        Me.txtSearchNamespace.Location = New System.Drawing.Point(93, 67)
        Me.txtSearchNamespace.Name = "txtSearchNamespace"
        Me.txtSearchNamespace.Size = New System.Drawing.Size(160, 20)
        Me.txtSearchNamespace.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.txtSearchNamespace, "Enter the name of the namespace of the presentation layer project. Optional")
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(4, 42)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(35, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Name"
        '
        'grpDataEntry
        '
        Me.grpDataEntry.Controls.Add(Me.Label7)
        Me.grpDataEntry.Controls.Add(Me.txtDataEntryClassName)
        Me.grpDataEntry.Controls.Add(Me.txtDataEntryNamespace)
        Me.grpDataEntry.Controls.Add(Me.Label8)
        Me.grpDataEntry.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpDataEntry.ForeColor = System.Drawing.SystemColors.ControlText
        Me.grpDataEntry.Location = New System.Drawing.Point(285, 200)
        Me.grpDataEntry.Name = "grpDataEntry"
        Me.grpDataEntry.Size = New System.Drawing.Size(266, 115)
        Me.grpDataEntry.TabIndex = 3
        Me.grpDataEntry.TabStop = False
        Me.grpDataEntry.Text = "Data Entry Form"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(6, 67)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(64, 13)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "Namespace"
        '
        'txtDataEntryClassName
        '
        Me.txtDataEntryClassName.Location = New System.Drawing.Point(93, 39)
        Me.txtDataEntryClassName.Name = "txtDataEntryClassName"
        Me.txtDataEntryClassName.Size = New System.Drawing.Size(160, 20)
        Me.txtDataEntryClassName.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.txtDataEntryClassName, "Enter the name of the data entry form to be generated. Required")
        '
        'txtDataEntryNamespace
        '
        Me.txtDataEntryNamespace.Location = New System.Drawing.Point(93, 67)
        Me.txtDataEntryNamespace.Name = "txtDataEntryNamespace"
        Me.txtDataEntryNamespace.Size = New System.Drawing.Size(160, 20)
        Me.txtDataEntryNamespace.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.txtDataEntryNamespace, "Enter the name of the namespace of the presentation layer project. Optional")
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(4, 42)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(35, 13)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Name"
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'ClassPropertiesForm
        '
        Me.AcceptButton = Me.btnNext
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(563, 369)
        Me.Controls.Add(Me.grpDataEntry)
        Me.Controls.Add(Me.grpSearch)
        Me.Controls.Add(Me.grpDL)
        Me.Controls.Add(Me.grpBL)
        Me.Name = "ClassPropertiesForm"
        Me.Text = "Classes Configuration Screen"
        Me.Controls.SetChildIndex(Me.GroupBox1, 0)
        Me.Controls.SetChildIndex(Me.grpBL, 0)
        Me.Controls.SetChildIndex(Me.grpDL, 0)
        Me.Controls.SetChildIndex(Me.grpSearch, 0)
        Me.Controls.SetChildIndex(Me.grpDataEntry, 0)
        Me.GroupBox1.ResumeLayout(False)
        Me.grpBL.ResumeLayout(False)
        Me.grpBL.PerformLayout()
        Me.grpDL.ResumeLayout(False)
        Me.grpDL.PerformLayout()
        Me.grpSearch.ResumeLayout(False)
        Me.grpSearch.PerformLayout()
        Me.grpDataEntry.ResumeLayout(False)
        Me.grpDataEntry.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpBL As System.Windows.Forms.GroupBox
    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents txtBLClassName As System.Windows.Forms.TextBox
    Private WithEvents txtBLNamespace As System.Windows.Forms.TextBox
    Private WithEvents label2 As System.Windows.Forms.Label
    Friend WithEvents grpDL As System.Windows.Forms.GroupBox
    Private WithEvents Label3 As System.Windows.Forms.Label
    Private WithEvents txtDLClassName As System.Windows.Forms.TextBox
    Private WithEvents txtDLNamespace As System.Windows.Forms.TextBox
    Private WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkCSLA As System.Windows.Forms.CheckBox
    Friend WithEvents grpSearch As System.Windows.Forms.GroupBox
    Private WithEvents Label5 As System.Windows.Forms.Label
    Private WithEvents txtSearchClassName As System.Windows.Forms.TextBox
    Private WithEvents txtSearchNamespace As System.Windows.Forms.TextBox
    Private WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents grpDataEntry As System.Windows.Forms.GroupBox
    Private WithEvents Label7 As System.Windows.Forms.Label
    Private WithEvents txtDataEntryClassName As System.Windows.Forms.TextBox
    Private WithEvents txtDataEntryNamespace As System.Windows.Forms.TextBox
    Private WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class

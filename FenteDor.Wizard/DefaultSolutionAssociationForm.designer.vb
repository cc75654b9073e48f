<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DefaultSolutionAssociationForm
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
        Me.cboWebProject = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.cboWinProject = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.cbDLProject = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.cboBLProject = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnSolution = New System.Windows.Forms.Button
        Me.txtSolutionPath = New System.Windows.Forms.TextBox
        Me.lblSolutionPath = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.Text = "Use this screen to associate the command with a default solution"
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(0, 299)
        Me.GroupBox1.Size = New System.Drawing.Size(559, 48)
        '
        'cboWebProject
        '
        Me.cboWebProject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboWebProject.FormattingEnabled = True
        Me.cboWebProject.Location = New System.Drawing.Point(203, 227)
        Me.cboWebProject.Name = "cboWebProject"
        Me.cboWebProject.Size = New System.Drawing.Size(264, 21)
        Me.cboWebProject.TabIndex = 17
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(10, 227)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(135, 13)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = "Select the web project"
        '
        'cboWinProject
        '
        Me.cboWinProject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboWinProject.FormattingEnabled = True
        Me.cboWinProject.Location = New System.Drawing.Point(203, 200)
        Me.cboWinProject.Name = "cboWinProject"
        Me.cboWinProject.Size = New System.Drawing.Size(264, 21)
        Me.cboWinProject.TabIndex = 15
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(10, 200)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(160, 13)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "Select the windows project"
        '
        'cbDLProject
        '
        Me.cbDLProject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbDLProject.FormattingEnabled = True
        Me.cbDLProject.Location = New System.Drawing.Point(201, 173)
        Me.cbDLProject.Name = "cbDLProject"
        Me.cbDLProject.Size = New System.Drawing.Size(264, 21)
        Me.cbDLProject.TabIndex = 13
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(10, 176)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(168, 13)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Select the data layer project"
        '
        'cboBLProject
        '
        Me.cboBLProject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBLProject.FormattingEnabled = True
        Me.cboBLProject.Location = New System.Drawing.Point(201, 146)
        Me.cboBLProject.Name = "cboBLProject"
        Me.cboBLProject.Size = New System.Drawing.Size(264, 21)
        Me.cboBLProject.TabIndex = 11
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(10, 146)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(186, 13)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Select the busines layer project"
        '
        'btnSolution
        '
        Me.btnSolution.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSolution.Location = New System.Drawing.Point(471, 80)
        Me.btnSolution.Name = "btnSolution"
        Me.btnSolution.Size = New System.Drawing.Size(76, 23)
        Me.btnSolution.TabIndex = 20
        Me.btnSolution.Text = "Browse..."
        Me.btnSolution.UseVisualStyleBackColor = True
        '
        'txtSolutionPath
        '
        Me.txtSolutionPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSolutionPath.Location = New System.Drawing.Point(113, 81)
        Me.txtSolutionPath.Name = "txtSolutionPath"
        Me.txtSolutionPath.Size = New System.Drawing.Size(352, 21)
        Me.txtSolutionPath.TabIndex = 19
        '
        'lblSolutionPath
        '
        Me.lblSolutionPath.AutoSize = True
        Me.lblSolutionPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSolutionPath.Location = New System.Drawing.Point(10, 86)
        Me.lblSolutionPath.Name = "lblSolutionPath"
        Me.lblSolutionPath.Size = New System.Drawing.Size(82, 13)
        Me.lblSolutionPath.TabIndex = 18
        Me.lblSolutionPath.Text = "Solution path"
        '
        'DefaultSolutionAssociationForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(559, 347)
        Me.Controls.Add(Me.btnSolution)
        Me.Controls.Add(Me.txtSolutionPath)
        Me.Controls.Add(Me.lblSolutionPath)
        Me.Controls.Add(Me.cboWebProject)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cboWinProject)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cbDLProject)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cboBLProject)
        Me.Controls.Add(Me.Label1)
        Me.Name = "DefaultSolutionAssociationForm"
        Me.Text = "Default Solution Configuration"
        Me.Controls.SetChildIndex(Me.GroupBox1, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.cboBLProject, 0)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.cbDLProject, 0)
        Me.Controls.SetChildIndex(Me.Label3, 0)
        Me.Controls.SetChildIndex(Me.cboWinProject, 0)
        Me.Controls.SetChildIndex(Me.Label4, 0)
        Me.Controls.SetChildIndex(Me.cboWebProject, 0)
        Me.Controls.SetChildIndex(Me.lblSolutionPath, 0)
        Me.Controls.SetChildIndex(Me.txtSolutionPath, 0)
        Me.Controls.SetChildIndex(Me.btnSolution, 0)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents cboWebProject As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents cboWinProject As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents cbDLProject As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents cboBLProject As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnSolution As System.Windows.Forms.Button
    Public WithEvents txtSolutionPath As System.Windows.Forms.TextBox
    Friend WithEvents lblSolutionPath As System.Windows.Forms.Label
End Class

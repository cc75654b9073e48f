<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WinApplicationForm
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
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.optWinCustom = New System.Windows.Forms.RadioButton
        Me.optWinWindows = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtWinName = New System.Windows.Forms.TextBox
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.txtSolutionName = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.btnSolution = New System.Windows.Forms.Button
        Me.txtSolutionPath = New System.Windows.Forms.TextBox
        Me.lblSolutionPath = New System.Windows.Forms.Label
        Me.BrowsePath = New System.Windows.Forms.FolderBrowserDialog
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'bntFinish
        '
        Me.bntFinish.Enabled = False
        '
        'lblMessage
        '
        Me.lblMessage.Text = "Enter the required details for the windows application"
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(0, 396)
        Me.GroupBox1.Size = New System.Drawing.Size(569, 48)
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.optWinCustom)
        Me.GroupBox3.Controls.Add(Me.optWinWindows)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox3.Location = New System.Drawing.Point(0, 289)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(569, 107)
        Me.GroupBox3.TabIndex = 18
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Authentication Mode"
        '
        'optWinCustom
        '
        Me.optWinCustom.AutoSize = True
        Me.optWinCustom.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optWinCustom.Location = New System.Drawing.Point(172, 50)
        Me.optWinCustom.Name = "optWinCustom"
        Me.optWinCustom.Size = New System.Drawing.Size(67, 19)
        Me.optWinCustom.TabIndex = 8
        Me.optWinCustom.Text = "Custom"
        Me.ToolTip1.SetToolTip(Me.optWinCustom, "Select this option to use custon login authentication for your windows applicatio" & _
                "n")
        Me.optWinCustom.UseVisualStyleBackColor = True
        '
        'optWinWindows
        '
        Me.optWinWindows.AutoSize = True
        Me.optWinWindows.Checked = True
        Me.optWinWindows.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optWinWindows.Location = New System.Drawing.Point(6, 50)
        Me.optWinWindows.Name = "optWinWindows"
        Me.optWinWindows.Size = New System.Drawing.Size(75, 19)
        Me.optWinWindows.TabIndex = 7
        Me.optWinWindows.TabStop = True
        Me.optWinWindows.Text = "Windows"
        Me.ToolTip1.SetToolTip(Me.optWinWindows, "Select this option to use windows authentication for your windows application")
        Me.optWinWindows.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.txtWinName)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox2.Location = New System.Drawing.Point(0, 174)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(569, 116)
        Me.GroupBox2.TabIndex = 17
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Project Details"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(8, 47)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(157, 15)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "Windows Application Name"
        '
        'txtWinName
        '
        Me.txtWinName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWinName.Location = New System.Drawing.Point(172, 44)
        Me.txtWinName.Name = "txtWinName"
        Me.txtWinName.Size = New System.Drawing.Size(385, 21)
        Me.txtWinName.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.txtWinName, "Enter a name for your windows application project.")
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.txtSolutionName)
        Me.GroupBox5.Controls.Add(Me.Label5)
        Me.GroupBox5.Controls.Add(Me.btnSolution)
        Me.GroupBox5.Controls.Add(Me.txtSolutionPath)
        Me.GroupBox5.Controls.Add(Me.lblSolutionPath)
        Me.GroupBox5.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox5.Location = New System.Drawing.Point(0, 72)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(569, 102)
        Me.GroupBox5.TabIndex = 16
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Solution Details"
        '
        'txtSolutionName
        '
        Me.txtSolutionName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSolutionName.Location = New System.Drawing.Point(82, 53)
        Me.txtSolutionName.Name = "txtSolutionName"
        Me.txtSolutionName.Size = New System.Drawing.Size(396, 21)
        Me.txtSolutionName.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.txtSolutionName, "Enter a name for the soltuon")
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(8, 53)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(41, 15)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Name"
        '
        'btnSolution
        '
        Me.btnSolution.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSolution.Location = New System.Drawing.Point(484, 19)
        Me.btnSolution.Name = "btnSolution"
        Me.btnSolution.Size = New System.Drawing.Size(73, 23)
        Me.btnSolution.TabIndex = 4
        Me.btnSolution.Text = "Browse..."
        Me.btnSolution.UseVisualStyleBackColor = True
        '
        'txtSolutionPath
        '
        Me.txtSolutionPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSolutionPath.Location = New System.Drawing.Point(82, 21)
        Me.txtSolutionPath.Name = "txtSolutionPath"
        Me.txtSolutionPath.Size = New System.Drawing.Size(396, 21)
        Me.txtSolutionPath.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.txtSolutionPath, "Enter the path to the folder where you want to create the solution. The folder mu" & _
                "st exist.")
        '
        'lblSolutionPath
        '
        Me.lblSolutionPath.AutoSize = True
        Me.lblSolutionPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSolutionPath.Location = New System.Drawing.Point(8, 24)
        Me.lblSolutionPath.Name = "lblSolutionPath"
        Me.lblSolutionPath.Size = New System.Drawing.Size(32, 15)
        Me.lblSolutionPath.TabIndex = 0
        Me.lblSolutionPath.Text = "Path"
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'WinApplicationForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(569, 444)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox5)
        Me.Name = "WinApplicationForm"
        Me.Text = "FenteDor .NET  Solution Configuration Wizard: 2/3 -  Win application config" & _
            "uration settings"
        Me.Controls.SetChildIndex(Me.GroupBox1, 0)
        Me.Controls.SetChildIndex(Me.GroupBox5, 0)
        Me.Controls.SetChildIndex(Me.GroupBox2, 0)
        Me.Controls.SetChildIndex(Me.GroupBox3, 0)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents optWinCustom As System.Windows.Forms.RadioButton
    Friend WithEvents optWinWindows As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents txtWinName As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Public WithEvents txtSolutionName As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnSolution As System.Windows.Forms.Button
    Public WithEvents txtSolutionPath As System.Windows.Forms.TextBox
    Friend WithEvents lblSolutionPath As System.Windows.Forms.Label
    Friend WithEvents BrowsePath As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class

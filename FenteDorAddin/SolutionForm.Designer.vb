<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SolutionForm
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
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.txtSolutionName = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.btnSolution = New System.Windows.Forms.Button
        Me.txtSolutionPath = New System.Windows.Forms.TextBox
        Me.lblSolutionPath = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtWebLocation = New System.Windows.Forms.TextBox
        Me.txtWebName = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtDLName = New System.Windows.Forms.TextBox
        Me.txtBLName = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtWinName = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.BrowsePath = New System.Windows.Forms.FolderBrowserDialog
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.optWebCustom = New System.Windows.Forms.RadioButton
        Me.optWebWindows = New System.Windows.Forms.RadioButton
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.optWinCustom = New System.Windows.Forms.RadioButton
        Me.optWinWindows = New System.Windows.Forms.RadioButton
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(370, 13)
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(208, 13)
        Me.btnNext.TabIndex = 1
        '
        'btnPrevious
        '
        Me.btnPrevious.Location = New System.Drawing.Point(127, 13)
        Me.btnPrevious.TabIndex = 0
        '
        'bntFinish
        '
        Me.bntFinish.Enabled = False
        Me.bntFinish.Location = New System.Drawing.Point(289, 13)
        Me.bntFinish.TabIndex = 2
        '
        'lblMessage
        '
        Me.lblMessage.Text = "Enter the details for your Visual Studio .NET  solution and press Next"
        '
        'GroupBox1
        '
        Me.GroupBox1.TabIndex = 2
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
        Me.GroupBox5.Size = New System.Drawing.Size(573, 103)
        Me.GroupBox5.TabIndex = 0
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Solution Details"
        '
        'txtSolutionName
        '
        Me.txtSolutionName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSolutionName.Location = New System.Drawing.Point(82, 60)
        Me.txtSolutionName.Name = "txtSolutionName"
        Me.txtSolutionName.Size = New System.Drawing.Size(396, 21)
        Me.txtSolutionName.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.txtSolutionName, "Enter a name for the soltuon")
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(8, 63)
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
        Me.ToolTip1.SetToolTip(Me.btnSolution, "Click on this button to pick a folder from the file system.")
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
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.txtWebLocation)
        Me.GroupBox2.Controls.Add(Me.txtWebName)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.txtDLName)
        Me.GroupBox2.Controls.Add(Me.txtBLName)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.txtWinName)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox2.Location = New System.Drawing.Point(0, 175)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(573, 140)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Projects Details"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(369, 53)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(41, 15)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "Name"
        '
        'txtWebLocation
        '
        Me.txtWebLocation.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWebLocation.Location = New System.Drawing.Point(184, 50)
        Me.txtWebLocation.Name = "txtWebLocation"
        Me.txtWebLocation.Size = New System.Drawing.Size(179, 21)
        Me.txtWebLocation.TabIndex = 3
        Me.txtWebLocation.Text = "http://localhost"
        Me.ToolTip1.SetToolTip(Me.txtWebLocation, "Enter a location for your web application project. You can use either an HTTP or F" & _
                "ile path")
        '
        'txtWebName
        '
        Me.txtWebName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWebName.Location = New System.Drawing.Point(416, 50)
        Me.txtWebName.Name = "txtWebName"
        Me.txtWebName.Size = New System.Drawing.Size(135, 21)
        Me.txtWebName.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.txtWebName, "Enter a name for your web application project.")
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 54)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(145, 15)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Web Application Location"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(10, 106)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(144, 15)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Data Layer Project Name"
        '
        'txtDLName
        '
        Me.txtDLName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDLName.Location = New System.Drawing.Point(184, 105)
        Me.txtDLName.Name = "txtDLName"
        Me.txtDLName.Size = New System.Drawing.Size(367, 21)
        Me.txtDLName.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.txtDLName, "Enter a name for your data access layer application project.")
        '
        'txtBLName
        '
        Me.txtBLName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBLName.Location = New System.Drawing.Point(184, 78)
        Me.txtBLName.Name = "txtBLName"
        Me.txtBLName.Size = New System.Drawing.Size(367, 21)
        Me.txtBLName.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.txtBLName, "Enter a name for your business layer application project.")
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(10, 80)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(168, 15)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Business Layer Project Name"
        '
        'txtWinName
        '
        Me.txtWinName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWinName.Location = New System.Drawing.Point(184, 23)
        Me.txtWinName.Name = "txtWinName"
        Me.txtWinName.Size = New System.Drawing.Size(367, 21)
        Me.txtWinName.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.txtWinName, "Enter a name for your windows application project.")
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(10, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(157, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Windows Application Name"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.GroupBox6)
        Me.GroupBox3.Controls.Add(Me.GroupBox4)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox3.Location = New System.Drawing.Point(0, 321)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(573, 97)
        Me.GroupBox3.TabIndex = 12
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Authentication Mode"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.optWebCustom)
        Me.GroupBox6.Controls.Add(Me.optWebWindows)
        Me.GroupBox6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox6.Location = New System.Drawing.Point(290, 25)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(261, 66)
        Me.GroupBox6.TabIndex = 7
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Web Application"
        '
        'optWebCustom
        '
        Me.optWebCustom.AutoSize = True
        Me.optWebCustom.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optWebCustom.Location = New System.Drawing.Point(131, 28)
        Me.optWebCustom.Name = "optWebCustom"
        Me.optWebCustom.Size = New System.Drawing.Size(67, 19)
        Me.optWebCustom.TabIndex = 6
        Me.optWebCustom.Text = "Custom"
        Me.ToolTip1.SetToolTip(Me.optWebCustom, "Select this option to use custom login authentication for your web application")
        Me.optWebCustom.UseVisualStyleBackColor = True
        '
        'optWebWindows
        '
        Me.optWebWindows.AutoSize = True
        Me.optWebWindows.Checked = True
        Me.optWebWindows.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optWebWindows.Location = New System.Drawing.Point(16, 28)
        Me.optWebWindows.Name = "optWebWindows"
        Me.optWebWindows.Size = New System.Drawing.Size(75, 19)
        Me.optWebWindows.TabIndex = 5
        Me.optWebWindows.TabStop = True
        Me.optWebWindows.Text = "Windows"
        Me.ToolTip1.SetToolTip(Me.optWebWindows, "Select this option to use windows authentication for your web application")
        Me.optWebWindows.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.optWinCustom)
        Me.GroupBox4.Controls.Add(Me.optWinWindows)
        Me.GroupBox4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox4.Location = New System.Drawing.Point(13, 25)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(261, 66)
        Me.GroupBox4.TabIndex = 6
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Windows Application"
        '
        'optWinCustom
        '
        Me.optWinCustom.AutoSize = True
        Me.optWinCustom.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optWinCustom.Location = New System.Drawing.Point(122, 28)
        Me.optWinCustom.Name = "optWinCustom"
        Me.optWinCustom.Size = New System.Drawing.Size(67, 19)
        Me.optWinCustom.TabIndex = 3
        Me.optWinCustom.Text = "Custom"
        Me.ToolTip1.SetToolTip(Me.optWinCustom, "Select this option to use custon login authentication for your windows application" & _
                "")
        Me.optWinCustom.UseVisualStyleBackColor = True
        '
        'optWinWindows
        '
        Me.optWinWindows.AutoSize = True
        Me.optWinWindows.Checked = True
        Me.optWinWindows.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optWinWindows.Location = New System.Drawing.Point(8, 28)
        Me.optWinWindows.Name = "optWinWindows"
        Me.optWinWindows.Size = New System.Drawing.Size(75, 19)
        Me.optWinWindows.TabIndex = 2
        Me.optWinWindows.TabStop = True
        Me.optWinWindows.Text = "Windows"
        Me.ToolTip1.SetToolTip(Me.optWinWindows, "Select this option to use windows authentication for your windows application")
        Me.optWinWindows.UseVisualStyleBackColor = True
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'SolutionForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(573, 466)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox5)
        Me.Name = "SolutionForm"
        Me.Text = "FenteDor .NET  Solution Configuration Wizard: 2/3  -Three Tier application " & _
            "configuration settings"
        Me.Controls.SetChildIndex(Me.GroupBox1, 0)
        Me.Controls.SetChildIndex(Me.GroupBox5, 0)
        Me.Controls.SetChildIndex(Me.GroupBox2, 0)
        Me.Controls.SetChildIndex(Me.GroupBox3, 0)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnSolution As System.Windows.Forms.Button
    Friend WithEvents lblSolutionPath As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents BrowsePath As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents txtSolutionName As System.Windows.Forms.TextBox
    Public WithEvents txtSolutionPath As System.Windows.Forms.TextBox
    Public WithEvents txtWinName As System.Windows.Forms.TextBox
    Public WithEvents txtBLName As System.Windows.Forms.TextBox
    Public WithEvents txtDLName As System.Windows.Forms.TextBox
    Public WithEvents txtWebName As System.Windows.Forms.TextBox
    Public WithEvents txtWebLocation As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents optWinCustom As System.Windows.Forms.RadioButton
    Friend WithEvents optWinWindows As System.Windows.Forms.RadioButton
    Friend WithEvents optWebCustom As System.Windows.Forms.RadioButton
    Friend WithEvents optWebWindows As System.Windows.Forms.RadioButton
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class

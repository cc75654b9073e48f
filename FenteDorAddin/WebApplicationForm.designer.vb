<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WebApplicationForm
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
        Me.optWebCustom = New System.Windows.Forms.RadioButton
        Me.optWebWindows = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtWebLocation = New System.Windows.Forms.TextBox
        Me.txtWebName = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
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
        Me.lblMessage.Text = "Enter the required details for the web application"
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(0, 399)
        Me.GroupBox1.Size = New System.Drawing.Size(569, 45)
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.optWebCustom)
        Me.GroupBox3.Controls.Add(Me.optWebWindows)
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox3.Location = New System.Drawing.Point(0, 296)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(569, 97)
        Me.GroupBox3.TabIndex = 15
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Authentication Mode"
        '
        'optWebCustom
        '
        Me.optWebCustom.AutoSize = True
        Me.optWebCustom.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optWebCustom.Location = New System.Drawing.Point(172, 41)
        Me.optWebCustom.Name = "optWebCustom"
        Me.optWebCustom.Size = New System.Drawing.Size(67, 19)
        Me.optWebCustom.TabIndex = 8
        Me.optWebCustom.Text = "Custom"
        Me.ToolTip1.SetToolTip(Me.optWebCustom, "Select this option to use custon login authentication for your windows applicatio" & _
                "n")
        Me.optWebCustom.UseVisualStyleBackColor = True
        '
        'optWebWindows
        '
        Me.optWebWindows.AutoSize = True
        Me.optWebWindows.Checked = True
        Me.optWebWindows.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optWebWindows.Location = New System.Drawing.Point(8, 41)
        Me.optWebWindows.Name = "optWebWindows"
        Me.optWebWindows.Size = New System.Drawing.Size(75, 19)
        Me.optWebWindows.TabIndex = 7
        Me.optWebWindows.TabStop = True
        Me.optWebWindows.Text = "Windows"
        Me.ToolTip1.SetToolTip(Me.optWebWindows, "Select this option to use windows authentication for your windows application")
        Me.optWebWindows.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.txtWebLocation)
        Me.GroupBox2.Controls.Add(Me.txtWebName)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox2.Location = New System.Drawing.Point(0, 174)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(569, 116)
        Me.GroupBox2.TabIndex = 14
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Project Details"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(12, 74)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(132, 15)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "Web Application Name"
        '
        'txtWebLocation
        '
        Me.txtWebLocation.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWebLocation.Location = New System.Drawing.Point(187, 30)
        Me.txtWebLocation.Name = "txtWebLocation"
        Me.txtWebLocation.Size = New System.Drawing.Size(370, 21)
        Me.txtWebLocation.TabIndex = 7
        Me.txtWebLocation.Text = "http://localhost"
        Me.ToolTip1.SetToolTip(Me.txtWebLocation, "Enter a location for your web application project. You can use either an HTTP or " & _
                "File path")
        '
        'txtWebName
        '
        Me.txtWebName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWebName.Location = New System.Drawing.Point(187, 71)
        Me.txtWebName.Name = "txtWebName"
        Me.txtWebName.Size = New System.Drawing.Size(370, 21)
        Me.txtWebName.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.txtWebName, "Enter a name for your web application project.")
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 30)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(145, 15)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Web Application Location"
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
        Me.GroupBox5.TabIndex = 13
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
        'WebApplicationForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(569, 444)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox3)
        Me.Name = "WebApplicationForm"
        Me.Text = "FenteDor .NET  Solution Configuration Wizard: 2/3 -  Web application config" & _
            "uration settings"
        Me.Controls.SetChildIndex(Me.GroupBox3, 0)
        Me.Controls.SetChildIndex(Me.GroupBox5, 0)
        Me.Controls.SetChildIndex(Me.GroupBox2, 0)
        Me.Controls.SetChildIndex(Me.GroupBox1, 0)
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
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Public WithEvents txtSolutionName As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnSolution As System.Windows.Forms.Button
    Public WithEvents txtSolutionPath As System.Windows.Forms.TextBox
    Friend WithEvents lblSolutionPath As System.Windows.Forms.Label
    Friend WithEvents optWebCustom As System.Windows.Forms.RadioButton
    Friend WithEvents optWebWindows As System.Windows.Forms.RadioButton
    Friend WithEvents BrowsePath As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents txtWebLocation As System.Windows.Forms.TextBox
    Public WithEvents txtWebName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ApplicationTypeForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ApplicationTypeForm))
        Me.cboLanguage = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.optTier = New System.Windows.Forms.RadioButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.optWin = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.optWeb = New System.Windows.Forms.RadioButton
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnPrevious
        '
        Me.btnPrevious.Enabled = False
        '
        'bntFinish
        '
        Me.bntFinish.Enabled = False
        '
        'lblMessage
        '
        Me.lblMessage.Text = "Choose the language and the application type"
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(0, 396)
        Me.GroupBox1.Size = New System.Drawing.Size(569, 48)
        '
        'cboLanguage
        '
        Me.cboLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLanguage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboLanguage.FormattingEnabled = True
        Me.cboLanguage.Items.AddRange(New Object() {"VB.NET", "C#"})
        Me.cboLanguage.Location = New System.Drawing.Point(84, 88)
        Me.cboLanguage.Name = "cboLanguage"
        Me.cboLanguage.Size = New System.Drawing.Size(473, 23)
        Me.cboLanguage.TabIndex = 11
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(12, 91)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(63, 15)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Language"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.optTier)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.optWin)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.optWeb)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 129)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(545, 261)
        Me.GroupBox2.TabIndex = 12
        Me.GroupBox2.TabStop = False
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(10, 203)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(524, 37)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = resources.GetString("Label3.Text")
        '
        'optTier
        '
        Me.optTier.AutoSize = True
        Me.optTier.Location = New System.Drawing.Point(13, 169)
        Me.optTier.Name = "optTier"
        Me.optTier.Size = New System.Drawing.Size(129, 17)
        Me.optTier.TabIndex = 4
        Me.optTier.Text = "Three Tier Application"
        Me.optTier.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(10, 129)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(524, 37)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Choose this option to create a windows application. The businnes and data layer c" & _
            "lasses will be created in separate BusinessLayer and DataLayer folders"
        '
        'optWin
        '
        Me.optWin.AutoSize = True
        Me.optWin.Location = New System.Drawing.Point(13, 95)
        Me.optWin.Name = "optWin"
        Me.optWin.Size = New System.Drawing.Size(174, 17)
        Me.optWin.TabIndex = 2
        Me.optWin.Text = "Windows Application (One Tier)"
        Me.optWin.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(15, 54)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(524, 37)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Choose this option to create an ASP.NET web application. The businnes and data lay" & _
            "er classes will be created in the App_Code folder"
        '
        'optWeb
        '
        Me.optWeb.AutoSize = True
        Me.optWeb.Checked = True
        Me.optWeb.Location = New System.Drawing.Point(18, 20)
        Me.optWeb.Name = "optWeb"
        Me.optWeb.Size = New System.Drawing.Size(202, 17)
        Me.optWeb.TabIndex = 0
        Me.optWeb.TabStop = True
        Me.optWeb.Text = "ASP.NET Web Application (One Tier)"
        Me.optWeb.UseVisualStyleBackColor = True
        '
        'ApplicationTypeForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(569, 444)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.cboLanguage)
        Me.Controls.Add(Me.Label4)
        Me.Name = "ApplicationTypeForm"
        Me.Text = "FenteDor .NET  Solution Configuration Wizard: 1/3 - Application type and lan" & _
            "guage selection"
        Me.Controls.SetChildIndex(Me.GroupBox1, 0)
        Me.Controls.SetChildIndex(Me.Label4, 0)
        Me.Controls.SetChildIndex(Me.cboLanguage, 0)
        Me.Controls.SetChildIndex(Me.GroupBox2, 0)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents cboLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents optWeb As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents optTier As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents optWin As System.Windows.Forms.RadioButton
End Class

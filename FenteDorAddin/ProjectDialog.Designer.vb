<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProjectDialog
    Inherits System.Windows.Forms.Form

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
		Me.cboBLProject = New System.Windows.Forms.ComboBox
		Me.Label2 = New System.Windows.Forms.Label
		Me.OK_Button = New System.Windows.Forms.Button
		Me.Cancel_Button = New System.Windows.Forms.Button
		Me.Label1 = New System.Windows.Forms.Label
		Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
		Me.TableLayoutPanel1.SuspendLayout()
		Me.SuspendLayout()
		'
		'cboWebProject
		'
		Me.cboWebProject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboWebProject.FormattingEnabled = True
		Me.cboWebProject.Location = New System.Drawing.Point(218, 88)
		Me.cboWebProject.Name = "cboWebProject"
		Me.cboWebProject.Size = New System.Drawing.Size(281, 21)
		Me.cboWebProject.TabIndex = 18
		'
		'Label4
		'
		Me.Label4.AutoSize = True
		Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label4.Location = New System.Drawing.Point(7, 91)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(180, 13)
		Me.Label4.TabIndex = 17
		Me.Label4.Text = "Choose  the web client project"
		'
		'cboWinProject
		'
		Me.cboWinProject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboWinProject.FormattingEnabled = True
		Me.cboWinProject.Location = New System.Drawing.Point(218, 61)
		Me.cboWinProject.Name = "cboWinProject"
		Me.cboWinProject.Size = New System.Drawing.Size(281, 21)
		Me.cboWinProject.TabIndex = 16
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3.Location = New System.Drawing.Point(7, 64)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(201, 13)
		Me.Label3.TabIndex = 15
		Me.Label3.Text = "Choose the windows client project"
		'
		'cbDLProject
		'
		Me.cbDLProject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cbDLProject.FormattingEnabled = True
		Me.cbDLProject.Location = New System.Drawing.Point(216, 34)
		Me.cbDLProject.Name = "cbDLProject"
		Me.cbDLProject.Size = New System.Drawing.Size(281, 21)
		Me.cbDLProject.TabIndex = 14
		'
		'cboBLProject
		'
		Me.cboBLProject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboBLProject.FormattingEnabled = True
		Me.cboBLProject.Location = New System.Drawing.Point(216, 7)
		Me.cboBLProject.Name = "cboBLProject"
		Me.cboBLProject.Size = New System.Drawing.Size(281, 21)
		Me.cboBLProject.TabIndex = 12
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.Location = New System.Drawing.Point(5, 37)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(174, 13)
		Me.Label2.TabIndex = 13
		Me.Label2.Text = "Choose the data layer project"
		'
		'OK_Button
		'
		Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
		Me.OK_Button.Location = New System.Drawing.Point(3, 3)
		Me.OK_Button.Name = "OK_Button"
		Me.OK_Button.Size = New System.Drawing.Size(67, 23)
		Me.OK_Button.TabIndex = 0
		Me.OK_Button.Text = "OK"
		'
		'Cancel_Button
		'
		Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
		Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
		Me.Cancel_Button.Name = "Cancel_Button"
		Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
		Me.Cancel_Button.TabIndex = 1
		Me.Cancel_Button.Text = "Cancel"
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.Location = New System.Drawing.Point(5, 10)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(192, 13)
		Me.Label1.TabIndex = 11
		Me.Label1.Text = "Choose the busines layer project"
		'
		'TableLayoutPanel1
		'
		Me.TableLayoutPanel1.ColumnCount = 2
		Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
		Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
		Me.TableLayoutPanel1.Location = New System.Drawing.Point(353, 117)
		Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
		Me.TableLayoutPanel1.RowCount = 1
		Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
		Me.TableLayoutPanel1.TabIndex = 10
		'
		'ProjectDialog
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(504, 151)
		Me.Controls.Add(Me.cboWebProject)
		Me.Controls.Add(Me.Label4)
		Me.Controls.Add(Me.cboWinProject)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.cbDLProject)
		Me.Controls.Add(Me.cboBLProject)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.TableLayoutPanel1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "ProjectDialog"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Project Selection"
		Me.TableLayoutPanel1.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Public WithEvents cboWebProject As System.Windows.Forms.ComboBox
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents cboWinProject As System.Windows.Forms.ComboBox
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents cbDLProject As System.Windows.Forms.ComboBox
	Public WithEvents cboBLProject As System.Windows.Forms.ComboBox
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents OK_Button As System.Windows.Forms.Button
	Friend WithEvents Cancel_Button As System.Windows.Forms.Button
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel

End Class

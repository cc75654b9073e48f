Imports System.ComponentModel

Partial Friend Class EvaluationForm
	Inherits Form
	Private components As Container = Nothing

	Private WithEvents lblEvaluation As Label
	Private WithEvents label1 As Label
	Private WithEvents label2 As Label

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If components IsNot Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub 'Dispose

	'Required by the Windows Form Designer
	Private Sub InitializeComponent()
		lblEvaluation = New System.Windows.Forms.Label
		label1 = New System.Windows.Forms.Label
		label2 = New System.Windows.Forms.Label
		Me.SuspendLayout()
		'
		'lblEvaluation
		'
		lblEvaluation.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		lblEvaluation.Location = New System.Drawing.Point(0, 21)
		lblEvaluation.Name = "lblEvaluation"
		lblEvaluation.Size = New System.Drawing.Size(616, 229)
		lblEvaluation.TabIndex = 0
		lblEvaluation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'label1
		'
		label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
		label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		label1.Dock = System.Windows.Forms.DockStyle.Top
		label1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		label1.ForeColor = System.Drawing.SystemColors.HighlightText
		label1.Location = New System.Drawing.Point(0, 0)
		label1.Name = "label1"
		label1.Size = New System.Drawing.Size(739, 21)
		label1.TabIndex = 1
		label1.Text = "FenteDor .NET 2007  Evaluation Copy"
		label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'label2
		'
		label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
		label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		label2.Dock = System.Windows.Forms.DockStyle.Bottom
		label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		label2.ForeColor = System.Drawing.SystemColors.ControlLightLight
		label2.Location = New System.Drawing.Point(0, 297)
		label2.Name = "label2"
		label2.Size = New System.Drawing.Size(739, 17)
		label2.TabIndex = 2
		label2.Text = "www.codegen-vendor.example"
		label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'Evaluation
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(739, 314)
		Me.Controls.Add(label2)
		Me.Controls.Add(label1)
		Me.Controls.Add(lblEvaluation)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
		Me.KeyPreview = True
		Me.Name = "Evaluation"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Evaluation Copy"
		Me.ResumeLayout(False)

	End Sub

End Class

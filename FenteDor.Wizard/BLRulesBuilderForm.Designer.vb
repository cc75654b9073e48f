<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BLRulesBuilderForm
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
        Me.grdBLRules = New System.Windows.Forms.DataGridView
        Me.GroupBox1.SuspendLayout()
        CType(Me.grdBLRules, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.Text = "Use the screen to define the business rules"
        '
        'bntFinish
        '
        Me.bntFinish.Enabled = False
        '
        'grdBLRules
        '
        Me.grdBLRules.BackgroundColor = System.Drawing.SystemColors.ButtonFace
        Me.grdBLRules.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdBLRules.Location = New System.Drawing.Point(4, 76)
        Me.grdBLRules.Name = "grdBLRules"
        Me.grdBLRules.Size = New System.Drawing.Size(556, 239)
        Me.grdBLRules.TabIndex = 2
        '
        'BLRulesBuilderForm
        '
        Me.AcceptButton = Me.btnNext
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(563, 369)
        Me.Controls.Add(Me.grdBLRules)
        Me.Name = "BLRulesBuilderForm"
        Me.Text = "Business Rules Configuration Screen"
        Me.Controls.SetChildIndex(Me.grdBLRules, 0)
        Me.Controls.SetChildIndex(Me.GroupBox1, 0)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.grdBLRules, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grdBLRules As System.Windows.Forms.DataGridView
End Class

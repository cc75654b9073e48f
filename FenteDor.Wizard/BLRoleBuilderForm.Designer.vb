<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BLRoleBuilderForm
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
        Me.grdRoles = New System.Windows.Forms.DataGridView
        Me.GroupBox1.SuspendLayout()
        CType(Me.grdRoles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.Text = "Use the screen to define the authorization roles your data source will support"
        '
        'bntFinish
        '
        Me.bntFinish.Enabled = False
        '
        'grdRoles
        '
        Me.grdRoles.BackgroundColor = System.Drawing.SystemColors.ButtonFace
        Me.grdRoles.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdRoles.Location = New System.Drawing.Point(1, 72)
        Me.grdRoles.Name = "grdRoles"
        Me.grdRoles.Size = New System.Drawing.Size(560, 243)
        Me.grdRoles.TabIndex = 13
        '
        'BLRoleBuilderForm
        '
        Me.AcceptButton = Me.btnNext
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(563, 369)
        Me.Controls.Add(Me.grdRoles)
        Me.Name = "BLRoleBuilderForm"
        Me.Text = "Roles Configuration Screen"
        Me.Controls.SetChildIndex(Me.GroupBox1, 0)
        Me.Controls.SetChildIndex(Me.grdRoles, 0)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.grdRoles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grdRoles As System.Windows.Forms.DataGridView
End Class

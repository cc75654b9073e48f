<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TableRelationsForm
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
        Me.grdTableRelations = New System.Windows.Forms.DataGridView()
        Me.GroupBox1.SuspendLayout()
        CType(Me.grdTableRelations, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.Text = "Choose the Parent/Child relationships you want to include"
        '
        'btnNext
        '
        Me.btnNext.Enabled = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(0, 299)
        Me.GroupBox1.Size = New System.Drawing.Size(559, 48)
        '
        'grdTableRelations
        '
        Me.grdTableRelations.BackgroundColor = System.Drawing.SystemColors.ButtonFace
        Me.grdTableRelations.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdTableRelations.Location = New System.Drawing.Point(-1, 75)
        Me.grdTableRelations.Name = "grdTableRelations"
        Me.grdTableRelations.Size = New System.Drawing.Size(560, 226)
        Me.grdTableRelations.TabIndex = 13
        '
        'TableRelationsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(559, 347)
        Me.Controls.Add(Me.grdTableRelations)
        Me.Name = "TableRelationsForm"
        Me.Text = "Tables Relationships Configuration"
        Me.Controls.SetChildIndex(Me.GroupBox1, 0)
        Me.Controls.SetChildIndex(Me.grdTableRelations, 0)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.grdTableRelations, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grdTableRelations As System.Windows.Forms.DataGridView
End Class

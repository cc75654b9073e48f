<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class BLMappingBuilderForm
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
        Me.grdBLMappings = New System.Windows.Forms.DataGridView()
        Me.GroupBox1.SuspendLayout()
        CType(Me.grdBLMappings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.Text = "Use this screen to define the businness class relational mappings"
        '
        'bntFinish
        '
        Me.bntFinish.Enabled = False
        '
        'grdBLMappings
        '
        Me.grdBLMappings.BackgroundColor = System.Drawing.SystemColors.ButtonFace
        Me.grdBLMappings.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdBLMappings.Location = New System.Drawing.Point(0, 72)
        Me.grdBLMappings.Name = "grdBLMappings"
        Me.grdBLMappings.Size = New System.Drawing.Size(560, 256)
        Me.grdBLMappings.TabIndex = 12
        '
        'BLMappingBuilderForm
        '
        Me.AcceptButton = Me.btnNext
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(563, 369)
        Me.Controls.Add(Me.grdBLMappings)
        Me.Name = "BLMappingBuilderForm"
        Me.Text = "Business Layer Mapping Builder"
        Me.Controls.SetChildIndex(Me.GroupBox1, 0)
        Me.Controls.SetChildIndex(Me.grdBLMappings, 0)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.grdBLMappings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grdBLMappings As System.Windows.Forms.DataGridView
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TableXSDMappingForm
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
        Me.tvwTables = New System.Windows.Forms.TreeView()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.Text = "Choose the tables you want to create"
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(0, 324)
        '
        'tvwTables
        '
        Me.tvwTables.Location = New System.Drawing.Point(3, 75)
        Me.tvwTables.Name = "tvwTables"
        Me.tvwTables.Size = New System.Drawing.Size(557, 243)
        Me.tvwTables.TabIndex = 2
        '
        'TableXSDMappingForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(563, 372)
        Me.Controls.Add(Me.tvwTables)
        Me.Name = "TableXSDMappingForm"
        Me.Text = "Table Configuration Screen"
        Me.Controls.SetChildIndex(Me.tvwTables, 0)
        Me.Controls.SetChildIndex(Me.GroupBox1, 0)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tvwTables As System.Windows.Forms.TreeView
End Class

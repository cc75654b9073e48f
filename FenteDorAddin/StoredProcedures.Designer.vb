<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StoredProcedures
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
        Me.rtfSQL = New System.Windows.Forms.RichTextBox
        Me.SuspendLayout()
        '
        'rtfSQL
        '
        Me.rtfSQL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtfSQL.Location = New System.Drawing.Point(0, 0)
        Me.rtfSQL.Name = "rtfSQL"
        Me.rtfSQL.Size = New System.Drawing.Size(747, 504)
        Me.rtfSQL.TabIndex = 0
        Me.rtfSQL.Text = ""
        '
        'StoredProcedures
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(747, 504)
        Me.Controls.Add(Me.rtfSQL)
        Me.Name = "StoredProcedures"
        Me.Text = "Stored Procedures"
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents rtfSQL As System.Windows.Forms.RichTextBox
End Class

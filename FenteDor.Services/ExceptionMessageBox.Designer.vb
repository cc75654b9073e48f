<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExceptionMessageBox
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExceptionMessageBox))
    Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
    Me.SaveToolStrip = New System.Windows.Forms.ToolStripButton
    Me.CopyToolStrip = New System.Windows.Forms.ToolStripButton
    Me.DetailsToolStrip = New System.Windows.Forms.ToolStripButton
    Me.tvwView = New System.Windows.Forms.TreeView
    Me.rtfDetails = New System.Windows.Forms.RichTextBox
    Me.ToolStrip1.SuspendLayout()
    Me.SuspendLayout()
    '
    'ToolStrip1
    '
    Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveToolStrip, Me.CopyToolStrip, Me.DetailsToolStrip})
    Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
    Me.ToolStrip1.Name = "ToolStrip1"
    Me.ToolStrip1.Size = New System.Drawing.Size(481, 25)
    Me.ToolStrip1.TabIndex = 3
    Me.ToolStrip1.Text = "ToolStrip1"
    '
    'SaveToolStrip
    '
    Me.SaveToolStrip.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.SaveToolStrip.Image = CType(resources.GetObject("SaveToolStrip.Image"), System.Drawing.Image)
    Me.SaveToolStrip.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.SaveToolStrip.Name = "SaveToolStrip"
    Me.SaveToolStrip.Size = New System.Drawing.Size(23, 22)
    Me.SaveToolStrip.Text = "Save"
    Me.SaveToolStrip.Visible = False
    '
    'CopyToolStrip
    '
    Me.CopyToolStrip.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.CopyToolStrip.Image = CType(resources.GetObject("CopyToolStrip.Image"), System.Drawing.Image)
    Me.CopyToolStrip.ImageTransparentColor = System.Drawing.Color.AliceBlue
    Me.CopyToolStrip.Name = "CopyToolStrip"
    Me.CopyToolStrip.Size = New System.Drawing.Size(23, 22)
    Me.CopyToolStrip.Text = "Copy"
    Me.CopyToolStrip.Visible = False
    '
    'DetailsToolStrip
    '
    Me.DetailsToolStrip.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.DetailsToolStrip.Image = CType(resources.GetObject("DetailsToolStrip.Image"), System.Drawing.Image)
    Me.DetailsToolStrip.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.DetailsToolStrip.Name = "DetailsToolStrip"
    Me.DetailsToolStrip.Size = New System.Drawing.Size(23, 22)
    Me.DetailsToolStrip.Text = "View Stack Trace"
    '
    'tvwView
    '
    Me.tvwView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.tvwView.BackColor = System.Drawing.SystemColors.ControlLightLight
    Me.tvwView.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.tvwView.HideSelection = False
    Me.tvwView.Location = New System.Drawing.Point(0, 277)
    Me.tvwView.Name = "tvwView"
    Me.tvwView.Size = New System.Drawing.Size(481, 294)
    Me.tvwView.TabIndex = 4
    '
    'rtfDetails
    '
    Me.rtfDetails.BackColor = System.Drawing.SystemColors.ControlLightLight
    Me.rtfDetails.Dock = System.Windows.Forms.DockStyle.Top
    Me.rtfDetails.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.rtfDetails.Location = New System.Drawing.Point(0, 25)
    Me.rtfDetails.Name = "rtfDetails"
    Me.rtfDetails.ReadOnly = True
    Me.rtfDetails.Size = New System.Drawing.Size(481, 246)
    Me.rtfDetails.TabIndex = 6
    Me.rtfDetails.Text = ""
    '
    'ExceptionMessageBox
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(481, 570)
    Me.Controls.Add(Me.rtfDetails)
    Me.Controls.Add(Me.tvwView)
    Me.Controls.Add(Me.ToolStrip1)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "ExceptionMessageBox"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Exception Message Box"
    Me.ToolStrip1.ResumeLayout(False)
    Me.ToolStrip1.PerformLayout()
    Me.ResumeLayout(False)
    Me.PerformLayout()

End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tvwView As System.Windows.Forms.TreeView
    Friend WithEvents SaveToolStrip As System.Windows.Forms.ToolStripButton
    Friend WithEvents rtfDetails As System.Windows.Forms.RichTextBox
    Friend WithEvents CopyToolStrip As System.Windows.Forms.ToolStripButton
    Friend WithEvents DetailsToolStrip As System.Windows.Forms.ToolStripButton
End Class

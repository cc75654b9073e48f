<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SearchScreenBuilderForm
    Inherits  WizardTemplate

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
        Me.components = New System.ComponentModel.Container
        Me.grdSearchScreenBuilder = New System.Windows.Forms.DataGridView
        Me.Parameter = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ControlLabelText = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ControlLabelName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ControlName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ControlType = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.Lookup = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.LookupClass = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataType = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        CType(Me.grdSearchScreenBuilder, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.Text = "Use the screen to define the search form mappings"
        '
        'bntFinish
        '
        Me.bntFinish.Enabled = False
        '
        'grdSearchScreenBuilder
        '
        Me.grdSearchScreenBuilder.AllowUserToAddRows = False
        Me.grdSearchScreenBuilder.AllowUserToOrderColumns = True
        Me.grdSearchScreenBuilder.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.grdSearchScreenBuilder.BackgroundColor = System.Drawing.SystemColors.ButtonFace
        Me.grdSearchScreenBuilder.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdSearchScreenBuilder.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Parameter, Me.ControlLabelText, Me.ControlLabelName, Me.ControlName, Me.ControlType, Me.Lookup, Me.LookupClass, Me.DataType})
        Me.grdSearchScreenBuilder.Location = New System.Drawing.Point(0, 72)
        Me.grdSearchScreenBuilder.Name = "grdSearchScreenBuilder"
        Me.grdSearchScreenBuilder.ShowCellErrors = False
        Me.grdSearchScreenBuilder.ShowCellToolTips = False
        Me.grdSearchScreenBuilder.Size = New System.Drawing.Size(560, 243)
        Me.grdSearchScreenBuilder.TabIndex = 14
        Me.ToolTip1.SetToolTip(Me.grdSearchScreenBuilder, "Use the screen to check or modify the search commant-searchform mappings  ")
        '
        'Parameter
        '
        Me.Parameter.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.Parameter.Frozen = True
        Me.Parameter.HeaderText = "Parameter"
        Me.Parameter.Name = "Parameter"
        Me.Parameter.ReadOnly = True
        Me.Parameter.Width = 80
        '
        'ControlLabelText
        '
        Me.ControlLabelText.HeaderText = "Control Label Text"
        Me.ControlLabelText.Name = "ControlLabelText"
        Me.ControlLabelText.Width = 89
        '
        'ControlLabelName
        '
        Me.ControlLabelName.HeaderText = "Control Label Name"
        Me.ControlLabelName.Name = "ControlLabelName"
        Me.ControlLabelName.Width = 89
        '
        'ControlName
        '
        Me.ControlName.HeaderText = "Control Name"
        Me.ControlName.Name = "ControlName"
        Me.ControlName.Width = 88
        '
        'ControlType
        '
        Me.ControlType.HeaderText = "Control Type"
        Me.ControlType.Name = "ControlType"
        Me.ControlType.Width = 66
        '
        'Lookup
        '
        Me.Lookup.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.Lookup.HeaderText = "Lookup Command"
        Me.Lookup.Name = "Lookup"
        Me.Lookup.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Lookup.Width = 89
        '
        'LookupClass
        '
        Me.LookupClass.HeaderText = "Lookup Class"
        Me.LookupClass.Name = "LookupClass"
        Me.LookupClass.Visible = False
        Me.LookupClass.Width = 88
        '
        'DataType
        '
        Me.DataType.HeaderText = "Data Type"
        Me.DataType.Name = "DataType"
        Me.DataType.Visible = False
        Me.DataType.Width = 76
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'SearchScreenBuilderForm
        '
        Me.AcceptButton = Me.btnNext
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(563, 369)
        Me.Controls.Add(Me.grdSearchScreenBuilder)
        Me.Name = "SearchScreenBuilderForm"
        Me.Text = "Search Forms Configuration Screen"
        Me.Controls.SetChildIndex(Me.GroupBox1, 0)
        Me.Controls.SetChildIndex(Me.grdSearchScreenBuilder, 0)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.grdSearchScreenBuilder, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents AndOrDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents grdSearchScreenBuilder As System.Windows.Forms.DataGridView
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Parameter As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ControlLabelText As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ControlLabelName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ControlName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ControlType As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Lookup As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents LookupClass As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataType As System.Windows.Forms.DataGridViewTextBoxColumn
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LookupListForm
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
        Me.LookupListGrid = New System.Windows.Forms.DataGridView
        Me.TableName = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.DisplayColumn = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.KeyColumn = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.ClassName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.GroupBox1.SuspendLayout()
        CType(Me.LookupListGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.Text = "Use the screen to build the lookup data sources"
        '
        'bntFinish
        '
        Me.bntFinish.Enabled = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(0, 299)
        Me.GroupBox1.Size = New System.Drawing.Size(559, 48)
        '
        'LookupListGrid
        '
        Me.LookupListGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.LookupListGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LookupListGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.TableName, Me.DisplayColumn, Me.KeyColumn, Me.ClassName})
        Me.LookupListGrid.Location = New System.Drawing.Point(0, 76)
        Me.LookupListGrid.Name = "LookupListGrid"
        Me.LookupListGrid.Size = New System.Drawing.Size(559, 230)
        Me.LookupListGrid.TabIndex = 2
        '
        'TableName
        '
        Me.TableName.HeaderText = "Select Table"
        Me.TableName.Name = "TableName"
        '
        'DisplayColumn
        '
        Me.DisplayColumn.HeaderText = "Select Display Column"
        Me.DisplayColumn.Name = "DisplayColumn"
        '
        'KeyColumn
        '
        Me.KeyColumn.HeaderText = "Select Key Column"
        Me.KeyColumn.Name = "KeyColumn"
        '
        'ClassName
        '
        Me.ClassName.HeaderText = "Collection Class Name"
        Me.ClassName.Name = "ClassName"
        Me.ClassName.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ClassName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'LookupListForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(559, 347)
        Me.Controls.Add(Me.LookupListGrid)
        Me.Name = "LookupListForm"
        Me.Text = "Lookup list builder"
        Me.Controls.SetChildIndex(Me.LookupListGrid, 0)
        Me.Controls.SetChildIndex(Me.GroupBox1, 0)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.LookupListGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LookupListGrid As System.Windows.Forms.DataGridView
    Friend WithEvents TableName As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents DisplayColumn As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents KeyColumn As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ClassName As System.Windows.Forms.DataGridViewTextBoxColumn
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TableXSDRelationsForm
    Inherits WizardTemplate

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
        Me.TableRelationsFrid = New System.Windows.Forms.DataGridView
        Me.ParentTable = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.ChildTable = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.ParentColumn = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.ChildColumn = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.GroupBox1.SuspendLayout()
        CType(Me.TableRelationsFrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.Text = "Use the screen to configure table relationships"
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
        'TableRelationsFrid
        '
        Me.TableRelationsFrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.TableRelationsFrid.BackgroundColor = System.Drawing.SystemColors.ButtonFace
        Me.TableRelationsFrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.TableRelationsFrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ParentTable, Me.ChildTable, Me.ParentColumn, Me.ChildColumn})
        Me.TableRelationsFrid.Location = New System.Drawing.Point(-1, 75)
        Me.TableRelationsFrid.Name = "TableRelationsFrid"
        Me.TableRelationsFrid.Size = New System.Drawing.Size(560, 226)
        Me.TableRelationsFrid.TabIndex = 14
        '
        'ParentTable
        '
        Me.ParentTable.HeaderText = "Parent Table"
        Me.ParentTable.Name = "ParentTable"
        '
        'ChildTable
        '
        Me.ChildTable.HeaderText = "Child Table"
        Me.ChildTable.Name = "ChildTable"
        '
        'ParentColumn
        '
        Me.ParentColumn.HeaderText = "Parent Column"
        Me.ParentColumn.Name = "ParentColumn"
        '
        'ChildColumn
        '
        Me.ChildColumn.HeaderText = "Child Column"
        Me.ChildColumn.Name = "ChildColumn"
        '
        'TableXSDRelationsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(559, 347)
        Me.Controls.Add(Me.TableRelationsFrid)
        Me.Name = "TableXSDRelationsForm"
        Me.Text = "Tables Retationships"
        Me.Controls.SetChildIndex(Me.GroupBox1, 0)
        Me.Controls.SetChildIndex(Me.TableRelationsFrid, 0)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.TableRelationsFrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableRelationsFrid As System.Windows.Forms.DataGridView
    Friend WithEvents ParentTable As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ChildTable As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ParentColumn As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ChildColumn As System.Windows.Forms.DataGridViewComboBoxColumn
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OrdersSearchForm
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
        Me.components = New System.ComponentModel.Container
        Me.SearchResultDataGridView = New System.Windows.Forms.DataGridView
        Me.SaveDialog = New System.Windows.Forms.SaveFileDialog
        Me.btnExportTab = New System.Windows.Forms.Button
        Me.btnExportCSV = New System.Windows.Forms.Button
        Me.btnExportPivotTable = New System.Windows.Forms.Button
        Me.btnExportXLtable = New System.Windows.Forms.Button
        Me.lblRecordCount = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.btnNew = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnView = New System.Windows.Forms.Button
        Me.btnEdit = New System.Windows.Forms.Button
        Me.btnSearch = New System.Windows.Forms.Button
        Me.btnExportToWord = New System.Windows.Forms.Button
        Me.btnXML = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        CType(Me.SearchResultDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SearchResultDataGridView
        '
        Me.SearchResultDataGridView.AllowUserToAddRows = False
        Me.SearchResultDataGridView.AllowUserToDeleteRows = False
        Me.SearchResultDataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SearchResultDataGridView.BackgroundColor = System.Drawing.SystemColors.ControlLight
        Me.SearchResultDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SearchResultDataGridView.Name = "SearchResultDataGridView"
        Me.SearchResultDataGridView.ReadOnly = True
        Me.SearchResultDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.SearchResultDataGridView.TabIndex = 3
        '
        'btnExportTab
        '
        Me.btnExportTab.Location = New System.Drawing.Point(5, 19)
        Me.btnExportTab.Name = "btnExportTab"
        Me.btnExportTab.Size = New System.Drawing.Size(102, 20)
        Me.btnExportTab.TabIndex = 5
        Me.btnExportTab.Text = "Tab Delimited"
        Me.btnExportTab.UseVisualStyleBackColor = False
        '
        'btnExportCSV
        '
        Me.btnExportCSV.Location = New System.Drawing.Point(116, 19)
        Me.btnExportCSV.Name = "btnExportCSV"
        Me.btnExportCSV.Size = New System.Drawing.Size(102, 20)
        Me.btnExportCSV.TabIndex = 6
        Me.btnExportCSV.Text = "Comma Delimited"
        Me.btnExportCSV.UseVisualStyleBackColor = False
        '
        'btnExportPivotTable
        '
        Me.btnExportPivotTable.Location = New System.Drawing.Point(227, 19)
        Me.btnExportPivotTable.Name = "btnExportPivotTable"
        Me.btnExportPivotTable.Size = New System.Drawing.Size(102, 20)
        Me.btnExportPivotTable.TabIndex = 7
        Me.btnExportPivotTable.Text = "Excel Pivot Table"
        Me.btnExportPivotTable.UseVisualStyleBackColor = False
        '
        'btnExportXLtable
        '
        Me.btnExportXLtable.Location = New System.Drawing.Point(338, 19)
        Me.btnExportXLtable.Name = "btnExportXLtable"
        Me.btnExportXLtable.Size = New System.Drawing.Size(102, 20)
        Me.btnExportXLtable.TabIndex = 8
        Me.btnExportXLtable.Text = "Excel Table"
        Me.btnExportXLtable.UseVisualStyleBackColor = False
        '
        'lblRecordCount
        '
        Me.lblRecordCount.AutoSize = True
        Me.lblRecordCount.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblRecordCount.Location = New System.Drawing.Point(0, 410)
        Me.lblRecordCount.Name = "lblRecordCount"
        Me.lblRecordCount.Size = New System.Drawing.Size(0, 13)
        Me.lblRecordCount.TabIndex = 21
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.btnNew)
        Me.Panel2.Controls.Add(Me.btnDelete)
        Me.Panel2.Controls.Add(Me.btnView)
        Me.Panel2.Controls.Add(Me.btnEdit)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(669, 30)
        Me.Panel2.TabIndex = 4
        '
        'btnNew
        '
        Me.btnNew.Location = New System.Drawing.Point(210, 3)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(63, 20)
        Me.btnNew.TabIndex = 3
        Me.btnNew.Text = "New"
        Me.btnNew.UseVisualStyleBackColor = False
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(141, 3)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(63, 20)
        Me.btnDelete.TabIndex = 2
        Me.btnDelete.Text = "Delete"
        Me.btnDelete.UseVisualStyleBackColor = False
        '
        'btnView
        '
        Me.btnView.Location = New System.Drawing.Point(3, 3)
        Me.btnView.Name = "btnView"
        Me.btnView.Size = New System.Drawing.Size(63, 20)
        Me.btnView.TabIndex = 0
        Me.btnView.Text = "View"
        Me.btnView.UseVisualStyleBackColor = False
        '
        'btnEdit
        '
        Me.btnEdit.Location = New System.Drawing.Point(72, 3)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(63, 20)
        Me.btnEdit.TabIndex = 1
        Me.btnEdit.Text = "Edit"
        Me.btnEdit.UseVisualStyleBackColor = False
        '
        'btnSearch
        '
        Me.btnSearch.Location = New System.Drawing.Point(279, 5)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(75, 20)
        Me.btnSearch.TabIndex = 2
        Me.btnSearch.Text = "Search"
        Me.btnSearch.UseVisualStyleBackColor = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btnSearch)
        '
        'SearchResultDataGridView
        '
        Me.SearchResultDataGridView.Location = New System.Drawing.Point(5, 32)
        Me.SearchResultDataGridView.Size = New System.Drawing.Size(658, 333)
        '
        'btnExportToWord
        '
        Me.btnExportToWord.Location = New System.Drawing.Point(449, 19)
        Me.btnExportToWord.Name = "btnExportToWord"
        Me.btnExportToWord.Size = New System.Drawing.Size(102, 20)
        Me.btnExportToWord.TabIndex = 9
        Me.btnExportToWord.Text = "Word Table"
        Me.btnExportToWord.UseVisualStyleBackColor = False
        '
        'btnXML
        '
        Me.btnXML.Location = New System.Drawing.Point(560, 19)
        Me.btnXML.Name = "btnXML"
        Me.btnXML.Size = New System.Drawing.Size(102, 20)
        Me.btnXML.TabIndex = 10
        Me.btnXML.Text = "XML File"
        Me.btnXML.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnExportToWord)
        Me.GroupBox1.Controls.Add(Me.btnExportTab)
        Me.GroupBox1.Controls.Add(Me.btnExportXLtable)
        Me.GroupBox1.Controls.Add(Me.btnExportCSV)
        Me.GroupBox1.Controls.Add(Me.btnExportPivotTable)
        Me.GroupBox1.Controls.Add(Me.btnXML)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(0, 364)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(669, 46)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Export As"
        Me.Controls.Add(Me.lblRecordCount)
        '
        'OrdersSearchForm
        '
        Me.AcceptButton = Me.btnSearch
        Me.Name = OrdersSearchForm.CLASS_NAME
        Me.AcceptButton = Me.btnSearch
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(670, 423)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.lblRecordCount)
        Me.Controls.Add(Me.SearchResultDataGridView)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = OrdersSearchForm.CLASS_NAME
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Search Form"
        CType(Me.SearchResultDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SearchResultDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents SaveDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents btnExportCSV As System.Windows.Forms.Button
    Friend WithEvents btnExportPivotTable As System.Windows.Forms.Button
    Friend WithEvents btnExportXLtable As System.Windows.Forms.Button
    Friend WithEvents btnExportTab As System.Windows.Forms.Button
    Friend WithEvents lblRecordCount As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents btnView As System.Windows.Forms.Button
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents btnExportToWord As System.Windows.Forms.Button
    Friend WithEvents btnXML As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
End Class

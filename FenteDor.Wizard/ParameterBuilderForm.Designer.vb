<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ParameterBuilderForm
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
        Me.components = New System.ComponentModel.Container()
        Me.ParameterTabControl = New System.Windows.Forms.TabControl()
        Me.SelectCommand = New System.Windows.Forms.TabPage()
        Me.grdSelectParameters = New System.Windows.Forms.DataGridView()
        Me.SearchCommand = New System.Windows.Forms.TabPage()
        Me.grdSearchParameters = New System.Windows.Forms.DataGridView()
        Me.UpdateCommand = New System.Windows.Forms.TabPage()
        Me.grdUpdateParameters = New System.Windows.Forms.DataGridView()
        Me.InsertCommand = New System.Windows.Forms.TabPage()
        Me.grdInsertParameters = New System.Windows.Forms.DataGridView()
        Me.DeleteCommand = New System.Windows.Forms.TabPage()
        Me.grdDeleteParameters = New System.Windows.Forms.DataGridView()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.ParameterTabControl.SuspendLayout()
        Me.SelectCommand.SuspendLayout()
        CType(Me.grdSelectParameters, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SearchCommand.SuspendLayout()
        CType(Me.grdSearchParameters, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UpdateCommand.SuspendLayout()
        CType(Me.grdUpdateParameters, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.InsertCommand.SuspendLayout()
        CType(Me.grdInsertParameters, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DeleteCommand.SuspendLayout()
        CType(Me.grdDeleteParameters, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.Text = "Use this screen to check the parameter collection for each command"
        '
        'bntFinish
        '
        Me.bntFinish.Enabled = False
        '
        'ParameterTabControl
        '
        Me.ParameterTabControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ParameterTabControl.Controls.Add(Me.SelectCommand)
        Me.ParameterTabControl.Controls.Add(Me.SearchCommand)
        Me.ParameterTabControl.Controls.Add(Me.UpdateCommand)
        Me.ParameterTabControl.Controls.Add(Me.InsertCommand)
        Me.ParameterTabControl.Controls.Add(Me.DeleteCommand)
        Me.ParameterTabControl.Location = New System.Drawing.Point(3, 72)
        Me.ParameterTabControl.Name = "ParameterTabControl"
        Me.ParameterTabControl.SelectedIndex = 0
        Me.ParameterTabControl.ShowToolTips = True
        Me.ParameterTabControl.Size = New System.Drawing.Size(560, 256)
        Me.ParameterTabControl.TabIndex = 2
        '
        'SelectCommand
        '
        Me.SelectCommand.Controls.Add(Me.grdSelectParameters)
        Me.SelectCommand.Location = New System.Drawing.Point(4, 22)
        Me.SelectCommand.Name = "SelectCommand"
        Me.SelectCommand.Padding = New System.Windows.Forms.Padding(3)
        Me.SelectCommand.Size = New System.Drawing.Size(552, 230)
        Me.SelectCommand.TabIndex = 0
        Me.SelectCommand.Text = "Select One Command"
        Me.ToolTip1.SetToolTip(Me.SelectCommand, "Use this to check or modify the parameter collection for the Select One Command")
        Me.SelectCommand.UseVisualStyleBackColor = True
        '
        'grdSelectParameters
        '
        Me.grdSelectParameters.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.grdSelectParameters.BackgroundColor = System.Drawing.SystemColors.ButtonFace
        Me.grdSelectParameters.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdSelectParameters.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdSelectParameters.Location = New System.Drawing.Point(3, 3)
        Me.grdSelectParameters.Name = "grdSelectParameters"
        Me.grdSelectParameters.ShowCellErrors = False
        Me.grdSelectParameters.ShowCellToolTips = False
        Me.grdSelectParameters.Size = New System.Drawing.Size(546, 224)
        Me.grdSelectParameters.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.grdSelectParameters, "Use this to check or modify the parameter collection for the Select One Command")
        '
        'SearchCommand
        '
        Me.SearchCommand.Controls.Add(Me.grdSearchParameters)
        Me.SearchCommand.Location = New System.Drawing.Point(4, 22)
        Me.SearchCommand.Name = "SearchCommand"
        Me.SearchCommand.Size = New System.Drawing.Size(552, 230)
        Me.SearchCommand.TabIndex = 4
        Me.SearchCommand.Text = "Search Command"
        Me.ToolTip1.SetToolTip(Me.SearchCommand, "Use this to check and build the parameter collection for the Search Command")
        Me.SearchCommand.UseVisualStyleBackColor = True
        '
        'grdSearchParameters
        '
        Me.grdSearchParameters.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.grdSearchParameters.BackgroundColor = System.Drawing.SystemColors.ButtonFace
        Me.grdSearchParameters.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdSearchParameters.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdSearchParameters.Location = New System.Drawing.Point(0, 0)
        Me.grdSearchParameters.Name = "grdSearchParameters"
        Me.grdSearchParameters.ShowCellErrors = False
        Me.grdSearchParameters.ShowCellToolTips = False
        Me.grdSearchParameters.Size = New System.Drawing.Size(552, 230)
        Me.grdSearchParameters.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.grdSearchParameters, "Use this to check and build the parameter collection for the Search Command")
        '
        'UpdateCommand
        '
        Me.UpdateCommand.Controls.Add(Me.grdUpdateParameters)
        Me.UpdateCommand.Location = New System.Drawing.Point(4, 22)
        Me.UpdateCommand.Name = "UpdateCommand"
        Me.UpdateCommand.Padding = New System.Windows.Forms.Padding(3)
        Me.UpdateCommand.Size = New System.Drawing.Size(552, 230)
        Me.UpdateCommand.TabIndex = 1
        Me.UpdateCommand.Text = "Update Command"
        Me.ToolTip1.SetToolTip(Me.UpdateCommand, "Use this to check or modify the parameter collection for the Update Command")
        Me.UpdateCommand.UseVisualStyleBackColor = True
        '
        'grdUpdateParameters
        '
        Me.grdUpdateParameters.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.grdUpdateParameters.BackgroundColor = System.Drawing.SystemColors.ButtonFace
        Me.grdUpdateParameters.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdUpdateParameters.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdUpdateParameters.Location = New System.Drawing.Point(3, 3)
        Me.grdUpdateParameters.Name = "grdUpdateParameters"
        Me.grdUpdateParameters.ShowCellErrors = False
        Me.grdUpdateParameters.ShowCellToolTips = False
        Me.grdUpdateParameters.Size = New System.Drawing.Size(546, 224)
        Me.grdUpdateParameters.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.grdUpdateParameters, "Use this to check or modify the parameter collection for the Update Command")
        '
        'InsertCommand
        '
        Me.InsertCommand.Controls.Add(Me.grdInsertParameters)
        Me.InsertCommand.Location = New System.Drawing.Point(4, 22)
        Me.InsertCommand.Name = "InsertCommand"
        Me.InsertCommand.Size = New System.Drawing.Size(552, 230)
        Me.InsertCommand.TabIndex = 2
        Me.InsertCommand.Text = "Insert Command"
        Me.ToolTip1.SetToolTip(Me.InsertCommand, "Use this to check or modify the parameter collection for the Insert Command")
        Me.InsertCommand.UseVisualStyleBackColor = True
        '
        'grdInsertParameters
        '
        Me.grdInsertParameters.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.grdInsertParameters.BackgroundColor = System.Drawing.SystemColors.ButtonFace
        Me.grdInsertParameters.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdInsertParameters.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdInsertParameters.Location = New System.Drawing.Point(0, 0)
        Me.grdInsertParameters.Name = "grdInsertParameters"
        Me.grdInsertParameters.ShowCellErrors = False
        Me.grdInsertParameters.ShowCellToolTips = False
        Me.grdInsertParameters.Size = New System.Drawing.Size(552, 230)
        Me.grdInsertParameters.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.grdInsertParameters, "Use this to check or modify the parameter collection for the Insert Command")
        '
        'DeleteCommand
        '
        Me.DeleteCommand.Controls.Add(Me.grdDeleteParameters)
        Me.DeleteCommand.Location = New System.Drawing.Point(4, 22)
        Me.DeleteCommand.Name = "DeleteCommand"
        Me.DeleteCommand.Size = New System.Drawing.Size(552, 230)
        Me.DeleteCommand.TabIndex = 3
        Me.DeleteCommand.Text = "Delete Command"
        Me.ToolTip1.SetToolTip(Me.DeleteCommand, "Use this to check or modify the parameter collection for the Delete Command")
        Me.DeleteCommand.UseVisualStyleBackColor = True
        '
        'grdDeleteParameters
        '
        Me.grdDeleteParameters.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.grdDeleteParameters.BackgroundColor = System.Drawing.SystemColors.ButtonFace
        Me.grdDeleteParameters.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdDeleteParameters.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdDeleteParameters.Location = New System.Drawing.Point(0, 0)
        Me.grdDeleteParameters.Name = "grdDeleteParameters"
        Me.grdDeleteParameters.ShowCellErrors = False
        Me.grdDeleteParameters.ShowCellToolTips = False
        Me.grdDeleteParameters.Size = New System.Drawing.Size(552, 230)
        Me.grdDeleteParameters.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.grdDeleteParameters, "Use this to check or modify the parameter collection for the Delete Command")
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'ParameterBuilderForm
        '
        Me.AcceptButton = Me.btnNext
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(563, 369)
        Me.Controls.Add(Me.ParameterTabControl)
        Me.Name = "ParameterBuilderForm"
        Me.Text = "Parameters Configuration Screen"
        Me.Controls.SetChildIndex(Me.ParameterTabControl, 0)
        Me.Controls.SetChildIndex(Me.GroupBox1, 0)
        Me.GroupBox1.ResumeLayout(False)
        Me.ParameterTabControl.ResumeLayout(False)
        Me.SelectCommand.ResumeLayout(False)
        CType(Me.grdSelectParameters, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SearchCommand.ResumeLayout(False)
        CType(Me.grdSearchParameters, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UpdateCommand.ResumeLayout(False)
        CType(Me.grdUpdateParameters, System.ComponentModel.ISupportInitialize).EndInit()
        Me.InsertCommand.ResumeLayout(False)
        CType(Me.grdInsertParameters, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DeleteCommand.ResumeLayout(False)
        CType(Me.grdDeleteParameters, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ParameterTabControl As System.Windows.Forms.TabControl
    Friend WithEvents SelectCommand As System.Windows.Forms.TabPage
    Friend WithEvents UpdateCommand As System.Windows.Forms.TabPage
    Friend WithEvents InsertCommand As System.Windows.Forms.TabPage
    Friend WithEvents DeleteCommand As System.Windows.Forms.TabPage
    Friend WithEvents SPParametersBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents SPParameters As FenteDor.Wizard.SPParameters
    Friend WithEvents grdSelectParameters As System.Windows.Forms.DataGridView
    Friend WithEvents grdUpdateParameters As System.Windows.Forms.DataGridView
    Friend WithEvents grdInsertParameters As System.Windows.Forms.DataGridView
    Friend WithEvents grdDeleteParameters As System.Windows.Forms.DataGridView
    Friend WithEvents SearchCommand As System.Windows.Forms.TabPage
    Friend WithEvents grdSearchParameters As System.Windows.Forms.DataGridView
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class

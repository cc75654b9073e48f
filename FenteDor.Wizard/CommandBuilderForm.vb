' Partial form class built on WizardTemplate for assembling data commands: search tab controls
' with tree views, a SQL text box and read-only and stored-procedure check boxes. The constructor
' sets up the controls, and Dispose releases the component container before handing off to the
' base class.
Imports System.Data.OleDb
Imports System.Data.SqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class CommandBuilderForm
    Inherits WizardTemplate

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' InitializeComponent runs first, so the WithEvents control fields are filled in before the
    ''' new form is used.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is released only on an explicit dispose; the finalizer path (disposing
        ' False) skips it but still reaches the base class.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents chkReadOnly As System.Windows.Forms.CheckBox

    Friend WithEvents SearchCommand As System.Windows.Forms.TabPage
    Friend WithEvents btnLoadSearchSQL As System.Windows.Forms.Button
    Friend WithEvents grpSearchTables As System.Windows.Forms.GroupBox
    Friend WithEvents tvwSearchColumns As System.Windows.Forms.TreeView
    Friend WithEvents tvwSearchTables As System.Windows.Forms.TreeView
    Friend WithEvents grpSearchSP As System.Windows.Forms.GroupBox
    Friend WithEvents tvwSearchSP As System.Windows.Forms.TreeView
    Friend WithEvents grpSearchSQL As System.Windows.Forms.GroupBox
    Friend WithEvents rtfSearchSQL As System.Windows.Forms.RichTextBox
    Private Loading As Boolean
    Private TabClicked As Boolean

    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents chkSP As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Each command kind keeps its own remembered TreeNode, and all of them start as Nothing.
    ''' </summary>
    Private SelectSelectedNode As TreeNode
    Private SearchSelectedNode As TreeNode
    Private UpdateSelectedNode As TreeNode
    Private InsertSelectedNode As TreeNode
    Private DeleteSelectedNode As TreeNode


    ''' <summary>
    ''' The value is read once, when the form is created, so later changes to Program.ProjectName do
    ''' not reach this field.
    ''' </summary>
    Private ProjectName As String = Program.ProjectName


#End Region

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TreeViewUserControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TreeViewUserControl))
        Me.trrwDataSources = New System.Windows.Forms.TreeView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.AddinContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAddDataSOurce = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuGenerateCode = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuWin = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGenerateSearchForm = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGenerateDataEntryForm = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuGenerateMDI = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGenerateWinLoginForm = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuGenerateWinConfig = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuWeb = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGenerateWebSearchForm = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGenerateWebDataEntryForm = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuGenerateWebPrintPage = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGenerateWebLoginForm = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGenerateWebMasterPage = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuGenerateWebConfig = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGenerateWebGlobal = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGenerateWebSiteMap = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuBL = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGenerateBLParentClass = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGenerateBLChildClasses = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGenerateBLCollectionClasses = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuGenerateBLIdentityClass = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGenerateBLPrincipalClass = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDL = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGenerateDLCode = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGenerateLookup = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGenerateLoginClass = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuGenerateStoredProcedures = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDeleteCommand = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRenameCommand = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuProperties = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.bntNewSolution = New System.Windows.Forms.ToolStripButton()
        Me.btnOpen = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator()
        Me.bntNewProject = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnNewCommand = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnHelp = New System.Windows.Forms.ToolStripButton()
        Me.dlgOpen = New System.Windows.Forms.OpenFileDialog()
        Me.DataSourceWatcher = New System.IO.FileSystemWatcher()
        Me.btnTableWizard = New System.Windows.Forms.ToolStripButton()
        Me.AddinContextMenu.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.DataSourceWatcher, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'trrwDataSources
        '
        Me.trrwDataSources.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.trrwDataSources.HideSelection = False
        Me.trrwDataSources.ImageIndex = 0
        Me.trrwDataSources.ImageList = Me.ImageList1
        Me.trrwDataSources.Location = New System.Drawing.Point(0, 25)
        Me.trrwDataSources.Name = "trrwDataSources"
        Me.trrwDataSources.SelectedImageIndex = 0
        Me.trrwDataSources.Size = New System.Drawing.Size(192, 414)
        Me.trrwDataSources.TabIndex = 0
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        Me.ImageList1.Images.SetKeyName(5, "")
        Me.ImageList1.Images.SetKeyName(6, "")
        Me.ImageList1.Images.SetKeyName(7, "")
        Me.ImageList1.Images.SetKeyName(8, "Script.bmp")
        Me.ImageList1.Images.SetKeyName(9, "Package2.bmp")
        '
        'AddinContextMenu
        '
        Me.AddinContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNew, Me.mnuAddDataSOurce, Me.ToolStripSeparator2, Me.mnuOpen, Me.ToolStripSeparator11, Me.mnuGenerateCode, Me.ToolStripSeparator6, Me.mnuWin, Me.ToolStripSeparator7, Me.mnuWeb, Me.ToolStripSeparator3, Me.mnuBL, Me.ToolStripSeparator12, Me.mnuDL, Me.ToolStripSeparator10, Me.mnuGenerateStoredProcedures, Me.ToolStripSeparator9, Me.mnuDeleteCommand, Me.mnuRenameCommand, Me.mnuProperties})
        Me.AddinContextMenu.Name = "CommandContextMenu"
        Me.AddinContextMenu.Size = New System.Drawing.Size(223, 316)
        '
        'mnuNew
        '
        Me.mnuNew.Name = "mnuNew"
        Me.mnuNew.Size = New System.Drawing.Size(222, 22)
        Me.mnuNew.Text = "New Project..."
        '
        'mnuAddDataSOurce
        '
        Me.mnuAddDataSOurce.Name = "mnuAddDataSOurce"
        Me.mnuAddDataSOurce.Size = New System.Drawing.Size(222, 22)
        Me.mnuAddDataSOurce.Text = "Add Data Source..."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(219, 6)
        '
        'mnuOpen
        '
        Me.mnuOpen.Name = "mnuOpen"
        Me.mnuOpen.Size = New System.Drawing.Size(222, 22)
        Me.mnuOpen.Text = "Open"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(219, 6)
        '
        'mnuGenerateCode
        '
        Me.mnuGenerateCode.Name = "mnuGenerateCode"
        Me.mnuGenerateCode.Size = New System.Drawing.Size(222, 22)
        Me.mnuGenerateCode.Text = "Generate all layers"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(219, 6)
        '
        'mnuWin
        '
        Me.mnuWin.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuGenerateSearchForm, Me.mnuGenerateDataEntryForm, Me.ToolStripSeparator4, Me.mnuGenerateMDI, Me.mnuGenerateWinLoginForm, Me.ToolStripSeparator8, Me.mnuGenerateWinConfig})
        Me.mnuWin.Name = "mnuWin"
        Me.mnuWin.Size = New System.Drawing.Size(222, 22)
        Me.mnuWin.Text = "Windows Application"
        '
        'mnuGenerateSearchForm
        '
        Me.mnuGenerateSearchForm.Name = "mnuGenerateSearchForm"
        Me.mnuGenerateSearchForm.Size = New System.Drawing.Size(215, 22)
        Me.mnuGenerateSearchForm.Text = "Generate Search Form"
        '
        'mnuGenerateDataEntryForm
        '
        Me.mnuGenerateDataEntryForm.Name = "mnuGenerateDataEntryForm"
        Me.mnuGenerateDataEntryForm.Size = New System.Drawing.Size(215, 22)
        Me.mnuGenerateDataEntryForm.Text = "Generate  Data Entry Form"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(212, 6)
        '
        'mnuGenerateMDI
        '
        Me.mnuGenerateMDI.Name = "mnuGenerateMDI"
        Me.mnuGenerateMDI.Size = New System.Drawing.Size(215, 22)
        Me.mnuGenerateMDI.Text = "Generate Main Form"
        '
        'mnuGenerateWinLoginForm
        '
        Me.mnuGenerateWinLoginForm.Name = "mnuGenerateWinLoginForm"
        Me.mnuGenerateWinLoginForm.Size = New System.Drawing.Size(215, 22)
        Me.mnuGenerateWinLoginForm.Text = "Generate Login Form"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(212, 6)
        '
        'mnuGenerateWinConfig
        '
        Me.mnuGenerateWinConfig.Name = "mnuGenerateWinConfig"
        Me.mnuGenerateWinConfig.Size = New System.Drawing.Size(215, 22)
        Me.mnuGenerateWinConfig.Text = "Generate App Config"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(219, 6)
        '
        'mnuWeb
        '
        Me.mnuWeb.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuGenerateWebSearchForm, Me.mnuGenerateWebDataEntryForm, Me.ToolStripSeparator13, Me.mnuGenerateWebPrintPage, Me.mnuGenerateWebLoginForm, Me.mnuGenerateWebMasterPage, Me.ToolStripSeparator14, Me.mnuGenerateWebConfig, Me.mnuGenerateWebGlobal, Me.mnuGenerateWebSiteMap})
        Me.mnuWeb.Name = "mnuWeb"
        Me.mnuWeb.Size = New System.Drawing.Size(222, 22)
        Me.mnuWeb.Text = "Web Application"
        '
        'mnuGenerateWebSearchForm
        '
        Me.mnuGenerateWebSearchForm.Name = "mnuGenerateWebSearchForm"
        Me.mnuGenerateWebSearchForm.Size = New System.Drawing.Size(212, 22)
        Me.mnuGenerateWebSearchForm.Text = "Generate Search Form"
        '
        'mnuGenerateWebDataEntryForm
        '
        Me.mnuGenerateWebDataEntryForm.Name = "mnuGenerateWebDataEntryForm"
        Me.mnuGenerateWebDataEntryForm.Size = New System.Drawing.Size(212, 22)
        Me.mnuGenerateWebDataEntryForm.Text = "Generate Data Entry Form"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(209, 6)
        '
        'mnuGenerateWebPrintPage
        '
        Me.mnuGenerateWebPrintPage.Name = "mnuGenerateWebPrintPage"
        Me.mnuGenerateWebPrintPage.Size = New System.Drawing.Size(212, 22)
        Me.mnuGenerateWebPrintPage.Text = "Generate Print Page"
        '
        'mnuGenerateWebLoginForm
        '
        Me.mnuGenerateWebLoginForm.Name = "mnuGenerateWebLoginForm"
        Me.mnuGenerateWebLoginForm.Size = New System.Drawing.Size(212, 22)
        Me.mnuGenerateWebLoginForm.Text = "Generate Login Page"
        '
        'mnuGenerateWebMasterPage
        '
        Me.mnuGenerateWebMasterPage.Name = "mnuGenerateWebMasterPage"
        Me.mnuGenerateWebMasterPage.Size = New System.Drawing.Size(212, 22)
        Me.mnuGenerateWebMasterPage.Text = "Generate Master Page"
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Size = New System.Drawing.Size(209, 6)
        '
        'mnuGenerateWebConfig
        '
        Me.mnuGenerateWebConfig.Name = "mnuGenerateWebConfig"
        Me.mnuGenerateWebConfig.Size = New System.Drawing.Size(212, 22)
        Me.mnuGenerateWebConfig.Text = "Generate Web Config"
        '
        'mnuGenerateWebGlobal
        '
        Me.mnuGenerateWebGlobal.Name = "mnuGenerateWebGlobal"
        Me.mnuGenerateWebGlobal.Size = New System.Drawing.Size(212, 22)
        Me.mnuGenerateWebGlobal.Text = "Generate Global.asax"
        '
        'mnuGenerateWebSiteMap
        '
        Me.mnuGenerateWebSiteMap.Name = "mnuGenerateWebSiteMap"
        Me.mnuGenerateWebSiteMap.Size = New System.Drawing.Size(212, 22)
        Me.mnuGenerateWebSiteMap.Text = "Generate Site Map"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(219, 6)
        '
        'mnuBL
        '
        Me.mnuBL.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuGenerateBLParentClass, Me.mnuGenerateBLChildClasses, Me.mnuGenerateBLCollectionClasses, Me.ToolStripSeparator15, Me.mnuGenerateBLIdentityClass, Me.mnuGenerateBLPrincipalClass})
        Me.mnuBL.Name = "mnuBL"
        Me.mnuBL.Size = New System.Drawing.Size(222, 22)
        Me.mnuBL.Text = "Business Layer"
        '
        'mnuGenerateBLParentClass
        '
        Me.mnuGenerateBLParentClass.Name = "mnuGenerateBLParentClass"
        Me.mnuGenerateBLParentClass.Size = New System.Drawing.Size(244, 22)
        Me.mnuGenerateBLParentClass.Text = "Generate Parent Class"
        '
        'mnuGenerateBLChildClasses
        '
        Me.mnuGenerateBLChildClasses.Name = "mnuGenerateBLChildClasses"
        Me.mnuGenerateBLChildClasses.Size = New System.Drawing.Size(244, 22)
        Me.mnuGenerateBLChildClasses.Text = "Generate Child Classes"
        '
        'mnuGenerateBLCollectionClasses
        '
        Me.mnuGenerateBLCollectionClasses.Name = "mnuGenerateBLCollectionClasses"
        Me.mnuGenerateBLCollectionClasses.Size = New System.Drawing.Size(244, 22)
        Me.mnuGenerateBLCollectionClasses.Text = "Generate Child Collection Classes"
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        Me.ToolStripSeparator15.Size = New System.Drawing.Size(241, 6)
        '
        'mnuGenerateBLIdentityClass
        '
        Me.mnuGenerateBLIdentityClass.Name = "mnuGenerateBLIdentityClass"
        Me.mnuGenerateBLIdentityClass.Size = New System.Drawing.Size(244, 22)
        Me.mnuGenerateBLIdentityClass.Text = "Generate Identity Class"
        '
        'mnuGenerateBLPrincipalClass
        '
        Me.mnuGenerateBLPrincipalClass.Name = "mnuGenerateBLPrincipalClass"
        Me.mnuGenerateBLPrincipalClass.Size = New System.Drawing.Size(244, 22)
        Me.mnuGenerateBLPrincipalClass.Text = "Generate Principal Class"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(219, 6)
        '
        'mnuDL
        '
        Me.mnuDL.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuGenerateDLCode, Me.mnuGenerateLookup, Me.mnuGenerateLoginClass})
        Me.mnuDL.Name = "mnuDL"
        Me.mnuDL.Size = New System.Drawing.Size(222, 22)
        Me.mnuDL.Text = "Data Layer"
        '
        'mnuGenerateDLCode
        '
        Me.mnuGenerateDLCode.Name = "mnuGenerateDLCode"
        Me.mnuGenerateDLCode.Size = New System.Drawing.Size(220, 22)
        Me.mnuGenerateDLCode.Text = "Generate Data Access Class"
        '
        'mnuGenerateLookup
        '
        Me.mnuGenerateLookup.Name = "mnuGenerateLookup"
        Me.mnuGenerateLookup.Size = New System.Drawing.Size(220, 22)
        Me.mnuGenerateLookup.Text = "Generate Lookup Class"
        '
        'mnuGenerateLoginClass
        '
        Me.mnuGenerateLoginClass.Name = "mnuGenerateLoginClass"
        Me.mnuGenerateLoginClass.Size = New System.Drawing.Size(220, 22)
        Me.mnuGenerateLoginClass.Text = "Generate Login Class"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(219, 6)
        '
        'mnuGenerateStoredProcedures
        '
        Me.mnuGenerateStoredProcedures.Name = "mnuGenerateStoredProcedures"
        Me.mnuGenerateStoredProcedures.Size = New System.Drawing.Size(222, 22)
        Me.mnuGenerateStoredProcedures.Text = "Generate Stored Procedures"
        Me.mnuGenerateStoredProcedures.Visible = False
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(219, 6)
        Me.ToolStripSeparator9.Visible = False
        '
        'mnuDeleteCommand
        '
        Me.mnuDeleteCommand.Name = "mnuDeleteCommand"
        Me.mnuDeleteCommand.Size = New System.Drawing.Size(222, 22)
        Me.mnuDeleteCommand.Text = "Delete"
        '
        'mnuRenameCommand
        '
        Me.mnuRenameCommand.Name = "mnuRenameCommand"
        Me.mnuRenameCommand.Size = New System.Drawing.Size(222, 22)
        Me.mnuRenameCommand.Text = "Rename"
        '
        'mnuProperties
        '
        Me.mnuProperties.Name = "mnuProperties"
        Me.mnuProperties.Size = New System.Drawing.Size(222, 22)
        Me.mnuProperties.Text = "Properties"
        Me.mnuProperties.Visible = False
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.bntNewSolution, Me.btnOpen, Me.ToolStripSeparator16, Me.bntNewProject, Me.ToolStripSeparator5, Me.btnNewCommand, Me.btnTableWizard, Me.ToolStripSeparator1, Me.btnHelp})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(192, 25)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'bntNewSolution
        '
        Me.bntNewSolution.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bntNewSolution.Image = CType(resources.GetObject("bntNewSolution.Image"), System.Drawing.Image)
        Me.bntNewSolution.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bntNewSolution.Name = "bntNewSolution"
        Me.bntNewSolution.Size = New System.Drawing.Size(23, 22)
        Me.bntNewSolution.Text = "New Solution"
        Me.bntNewSolution.ToolTipText = "Starts the  .NET Solution wizard"
        '
        'btnOpen
        '
        Me.btnOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnOpen.Image = CType(resources.GetObject("btnOpen.Image"), System.Drawing.Image)
        Me.btnOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(23, 22)
        Me.btnOpen.Text = "Open Solution"
        Me.btnOpen.ToolTipText = "Opens an existing .NET solution"
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        Me.ToolStripSeparator16.Size = New System.Drawing.Size(6, 25)
        '
        'bntNewProject
        '
        Me.bntNewProject.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bntNewProject.Image = CType(resources.GetObject("bntNewProject.Image"), System.Drawing.Image)
        Me.bntNewProject.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bntNewProject.Name = "bntNewProject"
        Me.bntNewProject.Size = New System.Drawing.Size(23, 22)
        Me.bntNewProject.Text = "New Project"
        Me.bntNewProject.ToolTipText = "Starts the project data source wizard"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        Me.ToolStripSeparator5.Visible = False
        '
        'btnNewCommand
        '
        Me.btnNewCommand.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnNewCommand.Image = CType(resources.GetObject("btnNewCommand.Image"), System.Drawing.Image)
        Me.btnNewCommand.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnNewCommand.Name = "btnNewCommand"
        Me.btnNewCommand.Size = New System.Drawing.Size(23, 22)
        Me.btnNewCommand.Text = "Add Data Source"
        Me.btnNewCommand.ToolTipText = "Starts the  data source wizard"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'btnHelp
        '
        Me.btnHelp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnHelp.Image = CType(resources.GetObject("btnHelp.Image"), System.Drawing.Image)
        Me.btnHelp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(23, 22)
        Me.btnHelp.Text = "View Help"
        '
        'DataSourceWatcher
        '
        Me.DataSourceWatcher.EnableRaisingEvents = True
        Me.DataSourceWatcher.IncludeSubdirectories = True
        Me.DataSourceWatcher.SynchronizingObject = Me
        '
        'btnTableWizard
        '
        Me.btnTableWizard.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnTableWizard.Image = CType(resources.GetObject("btnTableWizard.Image"), System.Drawing.Image)
        Me.btnTableWizard.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnTableWizard.Name = "btnTableWizard"
        Me.btnTableWizard.Size = New System.Drawing.Size(23, 22)
        Me.btnTableWizard.Text = "Starts the wizard a create database tables"
        '
        'TreeViewUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.ContextMenuStrip = Me.AddinContextMenu
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.trrwDataSources)
        Me.Name = "TreeViewUserControl"
        Me.Size = New System.Drawing.Size(192, 442)
        Me.AddinContextMenu.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.DataSourceWatcher, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents trrwDataSources As System.Windows.Forms.TreeView
    Friend WithEvents AddinContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents btnNewCommand As System.Windows.Forms.ToolStripButton
    Friend WithEvents bntNewSolution As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnOpen As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents dlgOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuProperties As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGenerateCode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeleteCommand As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DataSourceWatcher As System.IO.FileSystemWatcher
    Friend WithEvents mnuGenerateStoredProcedures As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuRenameCommand As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuBL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGenerateBLParentClass As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGenerateBLChildClasses As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGenerateBLCollectionClasses As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGenerateDLCode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGenerateLookup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGenerateLoginClass As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGenerateSearchForm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGenerateDataEntryForm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGenerateWinLoginForm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWeb As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGenerateWebSearchForm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGenerateWebDataEntryForm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGenerateWebLoginForm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGenerateMDI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuGenerateWinConfig As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuGenerateWebMasterPage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGenerateWebConfig As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGenerateWebGlobal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuGenerateBLIdentityClass As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGenerateBLPrincipalClass As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGenerateWebPrintPage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGenerateWebSiteMap As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnHelp As System.Windows.Forms.ToolStripButton
    Friend WithEvents bntNewProject As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuAddDataSOurce As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnTableWizard As System.Windows.Forms.ToolStripButton

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConnectionBuilderForm
    Inherits WizardTemplate

    'Form esta sobrescrevendo o método Dispose para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: O procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ConnectionBuilderForm))
        Me.cboDataSources = New System.Windows.Forms.ComboBox
        Me.dlgOpen = New System.Windows.Forms.OpenFileDialog
        Me.Label15 = New System.Windows.Forms.Label
        Me.txtODBCDatabase = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.OleDbGroup = New System.Windows.Forms.GroupBox
        Me.bntOLEDB = New System.Windows.Forms.Button
        Me.txtOLEDBConnectionString = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtODBCUsername = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.txtODBCPassword = New System.Windows.Forms.TextBox
        Me.OdbcGroup = New System.Windows.Forms.GroupBox
        Me.SqlServerGroup = New System.Windows.Forms.GroupBox
        Me.Attached = New System.Windows.Forms.CheckBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.TimeoutUpDown = New System.Windows.Forms.NumericUpDown
        Me.cboDatabase = New System.Windows.Forms.ComboBox
        Me.txtSQLServerPassword = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtSQLServerUserName = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.optCustom = New System.Windows.Forms.RadioButton
        Me.optSSPI = New System.Windows.Forms.RadioButton
        Me.btnRefreshServer = New System.Windows.Forms.Button
        Me.cboSqlServers = New System.Windows.Forms.ComboBox
        Me.txtAttachedDatabase = New System.Windows.Forms.TextBox
        Me.btnRefreshDatabases = New System.Windows.Forms.Button
        Me.btnAttachedDatabase = New System.Windows.Forms.Button
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.btnXSD = New System.Windows.Forms.Button
        Me.txtXSD = New System.Windows.Forms.TextBox
        Me.lblXSD = New System.Windows.Forms.Label
        Me.optLogin = New System.Windows.Forms.RadioButton
        Me.optLookup = New System.Windows.Forms.RadioButton
        Me.optDataEntry = New System.Windows.Forms.RadioButton
        Me.OracleGroup = New System.Windows.Forms.GroupBox
        Me.optOracleCustom = New System.Windows.Forms.RadioButton
        Me.optOracleIntegrated = New System.Windows.Forms.RadioButton
        Me.txtOraclePassword = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtOracleUsername = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtOracleDatabase = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtProjectName = New System.Windows.Forms.TextBox
        Me.AccessGroup = New System.Windows.Forms.GroupBox
        Me.btnBrowseAccess = New System.Windows.Forms.Button
        Me.txtAccessPassword = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtAccessUsername = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtAccessDatabase = New System.Windows.Forms.TextBox
        Me.lblAcceePath = New System.Windows.Forms.Label
        Me.lblProjectName = New System.Windows.Forms.Label
        Me.lblDSType = New System.Windows.Forms.Label
        Me.btnExisitingConnection = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.OleDbGroup.SuspendLayout()
        Me.OdbcGroup.SuspendLayout()
        Me.SqlServerGroup.SuspendLayout()
        CType(Me.TimeoutUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.OracleGroup.SuspendLayout()
        Me.AccessGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblMessage.Size = New System.Drawing.Size(495, 69)
        Me.lblMessage.TabIndex = 0
        Me.lblMessage.Text = "Use the screen to define the data source connection details and type"
        '
        'bntFinish
        '
        Me.bntFinish.Enabled = False
        '
        'btnPrevious
        '
        Me.btnPrevious.Enabled = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(0, 324)
        '
        'cboDataSources
        '
        Me.cboDataSources.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDataSources.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboDataSources.FormattingEnabled = True
        Me.cboDataSources.Location = New System.Drawing.Point(4, 77)
        Me.cboDataSources.Name = "cboDataSources"
        Me.cboDataSources.Size = New System.Drawing.Size(554, 21)
        Me.cboDataSources.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.cboDataSources, "Click on the combo to select the database you want to connect to")
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(9, 41)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(63, 13)
        Me.Label15.TabIndex = 30
        Me.Label15.Text = "ODBC DSN"
        '
        'txtODBCDatabase
        '
        Me.txtODBCDatabase.Location = New System.Drawing.Point(146, 41)
        Me.txtODBCDatabase.Name = "txtODBCDatabase"
        Me.txtODBCDatabase.Size = New System.Drawing.Size(364, 20)
        Me.txtODBCDatabase.TabIndex = 31
        Me.ToolTip1.SetToolTip(Me.txtODBCDatabase, "Enter the name of an ODBC data source. ")
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(9, 70)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(43, 13)
        Me.Label14.TabIndex = 32
        Me.Label14.Text = "User ID"
        '
        'OleDbGroup
        '
        Me.OleDbGroup.Controls.Add(Me.bntOLEDB)
        Me.OleDbGroup.Controls.Add(Me.txtOLEDBConnectionString)
        Me.OleDbGroup.Controls.Add(Me.Label12)
        Me.OleDbGroup.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OleDbGroup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OleDbGroup.Location = New System.Drawing.Point(3, 33)
        Me.OleDbGroup.Name = "OleDbGroup"
        Me.OleDbGroup.Size = New System.Drawing.Size(553, 190)
        Me.OleDbGroup.TabIndex = 5
        Me.OleDbGroup.TabStop = False
        Me.OleDbGroup.Text = "OleDb Login"
        '
        'bntOLEDB
        '
        Me.bntOLEDB.Location = New System.Drawing.Point(477, 32)
        Me.bntOLEDB.Name = "bntOLEDB"
        Me.bntOLEDB.Size = New System.Drawing.Size(66, 23)
        Me.bntOLEDB.TabIndex = 26
        Me.bntOLEDB.Text = "Build..."
        Me.ToolTip1.SetToolTip(Me.bntOLEDB, "Click on this button  to view the Data Link dialog box")
        Me.bntOLEDB.UseVisualStyleBackColor = True
        '
        'txtOLEDBConnectionString
        '
        Me.txtOLEDBConnectionString.Location = New System.Drawing.Point(10, 59)
        Me.txtOLEDBConnectionString.Multiline = True
        Me.txtOLEDBConnectionString.Name = "txtOLEDBConnectionString"
        Me.txtOLEDBConnectionString.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtOLEDBConnectionString.Size = New System.Drawing.Size(533, 113)
        Me.txtOLEDBConnectionString.TabIndex = 25
        Me.ToolTip1.SetToolTip(Me.txtOLEDBConnectionString, "Enter a valid OLEDB connection string or use the Build botton to view the Data Li" & _
                "nk dialog box")
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(11, 32)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(130, 13)
        Me.Label12.TabIndex = 24
        Me.Label12.Text = "OLEDB Connection String"
        '
        'txtODBCUsername
        '
        Me.txtODBCUsername.Location = New System.Drawing.Point(146, 67)
        Me.txtODBCUsername.Name = "txtODBCUsername"
        Me.txtODBCUsername.Size = New System.Drawing.Size(364, 20)
        Me.txtODBCUsername.TabIndex = 33
        Me.ToolTip1.SetToolTip(Me.txtODBCUsername, "Enter a user id if required")
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(9, 96)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(53, 13)
        Me.Label13.TabIndex = 34
        Me.Label13.Text = "Password"
        '
        'txtODBCPassword
        '
        Me.txtODBCPassword.Location = New System.Drawing.Point(146, 93)
        Me.txtODBCPassword.Name = "txtODBCPassword"
        Me.txtODBCPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtODBCPassword.Size = New System.Drawing.Size(364, 20)
        Me.txtODBCPassword.TabIndex = 35
        Me.ToolTip1.SetToolTip(Me.txtODBCPassword, "Enter a passwor if required")
        '
        'OdbcGroup
        '
        Me.OdbcGroup.Controls.Add(Me.txtODBCPassword)
        Me.OdbcGroup.Controls.Add(Me.Label13)
        Me.OdbcGroup.Controls.Add(Me.txtODBCUsername)
        Me.OdbcGroup.Controls.Add(Me.Label14)
        Me.OdbcGroup.Controls.Add(Me.txtODBCDatabase)
        Me.OdbcGroup.Controls.Add(Me.Label15)
        Me.OdbcGroup.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OdbcGroup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OdbcGroup.Location = New System.Drawing.Point(3, 34)
        Me.OdbcGroup.Name = "OdbcGroup"
        Me.OdbcGroup.Size = New System.Drawing.Size(553, 190)
        Me.OdbcGroup.TabIndex = 5
        Me.OdbcGroup.TabStop = False
        Me.OdbcGroup.Text = "ODBC Login"
        '
        'SqlServerGroup
        '
        Me.SqlServerGroup.Controls.Add(Me.Attached)
        Me.SqlServerGroup.Controls.Add(Me.Label6)
        Me.SqlServerGroup.Controls.Add(Me.TimeoutUpDown)
        Me.SqlServerGroup.Controls.Add(Me.cboDatabase)
        Me.SqlServerGroup.Controls.Add(Me.txtSQLServerPassword)
        Me.SqlServerGroup.Controls.Add(Me.Label3)
        Me.SqlServerGroup.Controls.Add(Me.txtSQLServerUserName)
        Me.SqlServerGroup.Controls.Add(Me.Label4)
        Me.SqlServerGroup.Controls.Add(Me.Label5)
        Me.SqlServerGroup.Controls.Add(Me.optCustom)
        Me.SqlServerGroup.Controls.Add(Me.optSSPI)
        Me.SqlServerGroup.Controls.Add(Me.btnRefreshServer)
        Me.SqlServerGroup.Controls.Add(Me.cboSqlServers)
        Me.SqlServerGroup.Controls.Add(Me.txtAttachedDatabase)
        Me.SqlServerGroup.Controls.Add(Me.btnRefreshDatabases)
        Me.SqlServerGroup.Controls.Add(Me.btnAttachedDatabase)
        Me.SqlServerGroup.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SqlServerGroup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SqlServerGroup.Location = New System.Drawing.Point(3, 34)
        Me.SqlServerGroup.Name = "SqlServerGroup"
        Me.SqlServerGroup.Size = New System.Drawing.Size(553, 190)
        Me.SqlServerGroup.TabIndex = 6
        Me.SqlServerGroup.TabStop = False
        Me.SqlServerGroup.Text = "SQL Server Login"
        '
        'Attached
        '
        Me.Attached.AutoSize = True
        Me.Attached.Location = New System.Drawing.Point(410, 58)
        Me.Attached.Name = "Attached"
        Me.Attached.Size = New System.Drawing.Size(83, 17)
        Me.Attached.TabIndex = 18
        Me.Attached.Text = "Attach MDF"
        Me.ToolTip1.SetToolTip(Me.Attached, "Check this option if you want to attach an SQL Server 2005 MDF database.")
        Me.Attached.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(333, 60)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(45, 13)
        Me.Label6.TabIndex = 15
        Me.Label6.Text = "Timeout"
        '
        'TimeoutUpDown
        '
        Me.TimeoutUpDown.Location = New System.Drawing.Point(288, 57)
        Me.TimeoutUpDown.Name = "TimeoutUpDown"
        Me.TimeoutUpDown.Size = New System.Drawing.Size(39, 20)
        Me.TimeoutUpDown.TabIndex = 14
        Me.ToolTip1.SetToolTip(Me.TimeoutUpDown, "Set the timeout for the connection")
        Me.TimeoutUpDown.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'cboDatabase
        '
        Me.cboDatabase.FormattingEnabled = True
        Me.cboDatabase.Location = New System.Drawing.Point(97, 150)
        Me.cboDatabase.Name = "cboDatabase"
        Me.cboDatabase.Size = New System.Drawing.Size(406, 21)
        Me.cboDatabase.TabIndex = 12
        Me.ToolTip1.SetToolTip(Me.cboDatabase, "Enter or select a database to use.")
        '
        'txtSQLServerPassword
        '
        Me.txtSQLServerPassword.Enabled = False
        Me.txtSQLServerPassword.Location = New System.Drawing.Point(97, 122)
        Me.txtSQLServerPassword.Name = "txtSQLServerPassword"
        Me.txtSQLServerPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtSQLServerPassword.Size = New System.Drawing.Size(406, 20)
        Me.txtSQLServerPassword.TabIndex = 11
        Me.ToolTip1.SetToolTip(Me.txtSQLServerPassword, "Enter your password to logon to SQL Server.")
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 125)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 13)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Password"
        '
        'txtSQLServerUserName
        '
        Me.txtSQLServerUserName.Enabled = False
        Me.txtSQLServerUserName.Location = New System.Drawing.Point(97, 96)
        Me.txtSQLServerUserName.Name = "txtSQLServerUserName"
        Me.txtSQLServerUserName.Size = New System.Drawing.Size(406, 20)
        Me.txtSQLServerUserName.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.txtSQLServerUserName, "Enter your user id to logon to SQL Server.")
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(7, 99)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(43, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "User ID"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(7, 151)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(53, 13)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Database"
        '
        'optCustom
        '
        Me.optCustom.AutoSize = True
        Me.optCustom.Location = New System.Drawing.Point(142, 59)
        Me.optCustom.Name = "optCustom"
        Me.optCustom.Size = New System.Drawing.Size(121, 17)
        Me.optCustom.TabIndex = 1
        Me.optCustom.Text = "SQL Server Security"
        Me.ToolTip1.SetToolTip(Me.optCustom, "Select this option to use SQL Server login security. You need to provide a user i" & _
                "d and a password")
        Me.optCustom.UseVisualStyleBackColor = True
        '
        'optSSPI
        '
        Me.optSSPI.AutoSize = True
        Me.optSSPI.Checked = True
        Me.optSSPI.Location = New System.Drawing.Point(10, 57)
        Me.optSSPI.Name = "optSSPI"
        Me.optSSPI.Size = New System.Drawing.Size(114, 17)
        Me.optSSPI.TabIndex = 2
        Me.optSSPI.TabStop = True
        Me.optSSPI.Text = "Integrated Security"
        Me.ToolTip1.SetToolTip(Me.optSSPI, "Select this option to use windows integrated security")
        Me.optSSPI.UseVisualStyleBackColor = True
        '
        'btnRefreshServer
        '
        Me.btnRefreshServer.Image = CType(resources.GetObject("btnRefreshServer.Image"), System.Drawing.Image)
        Me.btnRefreshServer.Location = New System.Drawing.Point(509, 20)
        Me.btnRefreshServer.Name = "btnRefreshServer"
        Me.btnRefreshServer.Size = New System.Drawing.Size(34, 18)
        Me.btnRefreshServer.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.btnRefreshServer, "Click on his button to view SQL Server instances available on the network")
        Me.btnRefreshServer.UseVisualStyleBackColor = True
        '
        'cboSqlServers
        '
        Me.cboSqlServers.FormattingEnabled = True
        Me.cboSqlServers.Location = New System.Drawing.Point(8, 20)
        Me.cboSqlServers.Name = "cboSqlServers"
        Me.cboSqlServers.Size = New System.Drawing.Size(495, 21)
        Me.cboSqlServers.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.cboSqlServers, "Enter the server name where the SQL Server database resides.")
        '
        'txtAttachedDatabase
        '
        Me.txtAttachedDatabase.Location = New System.Drawing.Point(97, 151)
        Me.txtAttachedDatabase.Name = "txtAttachedDatabase"
        Me.txtAttachedDatabase.Size = New System.Drawing.Size(406, 20)
        Me.txtAttachedDatabase.TabIndex = 16
        Me.txtAttachedDatabase.Visible = False
        '
        'btnRefreshDatabases
        '
        Me.btnRefreshDatabases.Image = CType(resources.GetObject("btnRefreshDatabases.Image"), System.Drawing.Image)
        Me.btnRefreshDatabases.Location = New System.Drawing.Point(509, 150)
        Me.btnRefreshDatabases.Name = "btnRefreshDatabases"
        Me.btnRefreshDatabases.Size = New System.Drawing.Size(34, 18)
        Me.btnRefreshDatabases.TabIndex = 13
        Me.ToolTip1.SetToolTip(Me.btnRefreshDatabases, "Click on this button to view all the databases available on the server entered ab" & _
                "ove.")
        Me.btnRefreshDatabases.UseVisualStyleBackColor = True
        '
        'btnAttachedDatabase
        '
        Me.btnAttachedDatabase.Location = New System.Drawing.Point(509, 149)
        Me.btnAttachedDatabase.Name = "btnAttachedDatabase"
        Me.btnAttachedDatabase.Size = New System.Drawing.Size(34, 20)
        Me.btnAttachedDatabase.TabIndex = 17
        Me.btnAttachedDatabase.Text = "---"
        Me.btnAttachedDatabase.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnAttachedDatabase.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btnXSD)
        Me.Panel2.Controls.Add(Me.txtXSD)
        Me.Panel2.Controls.Add(Me.lblXSD)
        Me.Panel2.Controls.Add(Me.optLogin)
        Me.Panel2.Controls.Add(Me.OleDbGroup)
        Me.Panel2.Controls.Add(Me.optLookup)
        Me.Panel2.Controls.Add(Me.optDataEntry)
        Me.Panel2.Controls.Add(Me.OdbcGroup)
        Me.Panel2.Controls.Add(Me.OracleGroup)
        Me.Panel2.Controls.Add(Me.txtProjectName)
        Me.Panel2.Controls.Add(Me.SqlServerGroup)
        Me.Panel2.Controls.Add(Me.AccessGroup)
        Me.Panel2.Controls.Add(Me.lblProjectName)
        Me.Panel2.Controls.Add(Me.lblDSType)
        Me.Panel2.Location = New System.Drawing.Point(2, 104)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(560, 227)
        Me.Panel2.TabIndex = 7
        '
        'btnXSD
        '
        Me.btnXSD.Location = New System.Drawing.Point(480, 6)
        Me.btnXSD.Name = "btnXSD"
        Me.btnXSD.Size = New System.Drawing.Size(75, 23)
        Me.btnXSD.TabIndex = 20
        Me.btnXSD.Text = "Browse."
        Me.btnXSD.UseVisualStyleBackColor = True
        '
        'txtXSD
        '
        Me.txtXSD.Location = New System.Drawing.Point(179, 8)
        Me.txtXSD.Name = "txtXSD"
        Me.txtXSD.Size = New System.Drawing.Size(297, 20)
        Me.txtXSD.TabIndex = 19
        '
        'lblXSD
        '
        Me.lblXSD.AutoSize = True
        Me.lblXSD.Location = New System.Drawing.Point(11, 8)
        Me.lblXSD.Name = "lblXSD"
        Me.lblXSD.Size = New System.Drawing.Size(151, 13)
        Me.lblXSD.TabIndex = 18
        Me.lblXSD.Text = "Enter path to an XSD schema:"
        '
        'optLogin
        '
        Me.optLogin.AutoSize = True
        Me.optLogin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optLogin.Location = New System.Drawing.Point(425, 8)
        Me.optLogin.Name = "optLogin"
        Me.optLogin.Size = New System.Drawing.Size(51, 17)
        Me.optLogin.TabIndex = 14
        Me.optLogin.TabStop = True
        Me.optLogin.Text = "Login"
        Me.ToolTip1.SetToolTip(Me.optLogin, "Select this option to create a data source that will be used to authenticate a u" & _
                "ser")
        Me.optLogin.UseVisualStyleBackColor = True
        '
        'optLookup
        '
        Me.optLookup.AutoSize = True
        Me.optLookup.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optLookup.Location = New System.Drawing.Point(306, 7)
        Me.optLookup.Name = "optLookup"
        Me.optLookup.Size = New System.Drawing.Size(61, 17)
        Me.optLookup.TabIndex = 13
        Me.optLookup.TabStop = True
        Me.optLookup.Text = "Lookup"
        Me.ToolTip1.SetToolTip(Me.optLookup, "Select this option to create a data source that will be used as a lookup for a c" & _
                "olumn in a data entry form or a search form")
        Me.optLookup.UseVisualStyleBackColor = True
        '
        'optDataEntry
        '
        Me.optDataEntry.AutoSize = True
        Me.optDataEntry.Checked = True
        Me.optDataEntry.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optDataEntry.Location = New System.Drawing.Point(193, 6)
        Me.optDataEntry.Name = "optDataEntry"
        Me.optDataEntry.Size = New System.Drawing.Size(75, 17)
        Me.optDataEntry.TabIndex = 12
        Me.optDataEntry.TabStop = True
        Me.optDataEntry.Text = "Data Entry"
        Me.ToolTip1.SetToolTip(Me.optDataEntry, "Select this option to create a data source that will be used for a data entry for" & _
                "m (view, add, update and delete data). ")
        Me.optDataEntry.UseVisualStyleBackColor = True
        '
        'OracleGroup
        '
        Me.OracleGroup.Controls.Add(Me.optOracleCustom)
        Me.OracleGroup.Controls.Add(Me.optOracleIntegrated)
        Me.OracleGroup.Controls.Add(Me.txtOraclePassword)
        Me.OracleGroup.Controls.Add(Me.Label7)
        Me.OracleGroup.Controls.Add(Me.txtOracleUsername)
        Me.OracleGroup.Controls.Add(Me.Label8)
        Me.OracleGroup.Controls.Add(Me.txtOracleDatabase)
        Me.OracleGroup.Controls.Add(Me.Label9)
        Me.OracleGroup.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OracleGroup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OracleGroup.Location = New System.Drawing.Point(3, 34)
        Me.OracleGroup.Name = "OracleGroup"
        Me.OracleGroup.Size = New System.Drawing.Size(554, 191)
        Me.OracleGroup.TabIndex = 9
        Me.OracleGroup.TabStop = False
        Me.OracleGroup.Text = "Oracle Login"
        '
        'optOracleCustom
        '
        Me.optOracleCustom.AutoSize = True
        Me.optOracleCustom.Checked = True
        Me.optOracleCustom.Location = New System.Drawing.Point(13, 29)
        Me.optOracleCustom.Name = "optOracleCustom"
        Me.optOracleCustom.Size = New System.Drawing.Size(97, 17)
        Me.optOracleCustom.TabIndex = 24
        Me.optOracleCustom.TabStop = True
        Me.optOracleCustom.Text = "Oracle Security"
        Me.ToolTip1.SetToolTip(Me.optOracleCustom, "Select this option to use Oracle login security. You need to provide a user id an" & _
                "d a password")
        Me.optOracleCustom.UseVisualStyleBackColor = True
        '
        'optOracleIntegrated
        '
        Me.optOracleIntegrated.AutoSize = True
        Me.optOracleIntegrated.Location = New System.Drawing.Point(151, 29)
        Me.optOracleIntegrated.Name = "optOracleIntegrated"
        Me.optOracleIntegrated.Size = New System.Drawing.Size(114, 17)
        Me.optOracleIntegrated.TabIndex = 25
        Me.optOracleIntegrated.Text = "Integrated Security"
        Me.ToolTip1.SetToolTip(Me.optOracleIntegrated, "Select this option to use integrated security.")
        Me.optOracleIntegrated.UseVisualStyleBackColor = True
        '
        'txtOraclePassword
        '
        Me.txtOraclePassword.Location = New System.Drawing.Point(146, 123)
        Me.txtOraclePassword.Name = "txtOraclePassword"
        Me.txtOraclePassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtOraclePassword.Size = New System.Drawing.Size(399, 20)
        Me.txtOraclePassword.TabIndex = 23
        Me.ToolTip1.SetToolTip(Me.txtOraclePassword, "Enter a password")
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(9, 126)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(53, 13)
        Me.Label7.TabIndex = 22
        Me.Label7.Text = "Password"
        '
        'txtOracleUsername
        '
        Me.txtOracleUsername.Location = New System.Drawing.Point(146, 97)
        Me.txtOracleUsername.Name = "txtOracleUsername"
        Me.txtOracleUsername.Size = New System.Drawing.Size(399, 20)
        Me.txtOracleUsername.TabIndex = 21
        Me.ToolTip1.SetToolTip(Me.txtOracleUsername, "Enter the user id")
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(9, 100)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(43, 13)
        Me.Label8.TabIndex = 20
        Me.Label8.Text = "User ID"
        '
        'txtOracleDatabase
        '
        Me.txtOracleDatabase.Location = New System.Drawing.Point(146, 71)
        Me.txtOracleDatabase.Name = "txtOracleDatabase"
        Me.txtOracleDatabase.Size = New System.Drawing.Size(399, 20)
        Me.txtOracleDatabase.TabIndex = 19
        Me.ToolTip1.SetToolTip(Me.txtOracleDatabase, "Enter the oracle database instance")
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(9, 71)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(53, 13)
        Me.Label9.TabIndex = 18
        Me.Label9.Text = "Database"
        '
        'txtProjectName
        '
        Me.txtProjectName.Location = New System.Drawing.Point(115, 7)
        Me.txtProjectName.Name = "txtProjectName"
        Me.txtProjectName.Size = New System.Drawing.Size(436, 20)
        Me.txtProjectName.TabIndex = 17
        '
        'AccessGroup
        '
        Me.AccessGroup.Controls.Add(Me.btnBrowseAccess)
        Me.AccessGroup.Controls.Add(Me.txtAccessPassword)
        Me.AccessGroup.Controls.Add(Me.Label2)
        Me.AccessGroup.Controls.Add(Me.txtAccessUsername)
        Me.AccessGroup.Controls.Add(Me.Label1)
        Me.AccessGroup.Controls.Add(Me.txtAccessDatabase)
        Me.AccessGroup.Controls.Add(Me.lblAcceePath)
        Me.AccessGroup.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AccessGroup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AccessGroup.Location = New System.Drawing.Point(3, 34)
        Me.AccessGroup.Name = "AccessGroup"
        Me.AccessGroup.Size = New System.Drawing.Size(553, 190)
        Me.AccessGroup.TabIndex = 7
        Me.AccessGroup.TabStop = False
        Me.AccessGroup.Text = "Access Login"
        '
        'btnBrowseAccess
        '
        Me.btnBrowseAccess.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnBrowseAccess.Location = New System.Drawing.Point(511, 38)
        Me.btnBrowseAccess.Name = "btnBrowseAccess"
        Me.btnBrowseAccess.Size = New System.Drawing.Size(37, 19)
        Me.btnBrowseAccess.TabIndex = 4
        Me.btnBrowseAccess.Text = "°°°"
        Me.btnBrowseAccess.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnBrowseAccess.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.ToolTip1.SetToolTip(Me.btnBrowseAccess, "Click on this button to pick an access database for you file system")
        Me.btnBrowseAccess.UseVisualStyleBackColor = True
        '
        'txtAccessPassword
        '
        Me.txtAccessPassword.Location = New System.Drawing.Point(107, 93)
        Me.txtAccessPassword.Name = "txtAccessPassword"
        Me.txtAccessPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtAccessPassword.Size = New System.Drawing.Size(398, 20)
        Me.txtAccessPassword.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.txtAccessPassword, "Enter a password if your acess database requires authentication")
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 96)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Password"
        '
        'txtAccessUsername
        '
        Me.txtAccessUsername.Location = New System.Drawing.Point(107, 67)
        Me.txtAccessUsername.Name = "txtAccessUsername"
        Me.txtAccessUsername.Size = New System.Drawing.Size(398, 20)
        Me.txtAccessUsername.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.txtAccessUsername, "Enter a user id if your acess database requires authentication")
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 70)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(43, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "User ID"
        '
        'txtAccessDatabase
        '
        Me.txtAccessDatabase.Location = New System.Drawing.Point(107, 41)
        Me.txtAccessDatabase.Name = "txtAccessDatabase"
        Me.txtAccessDatabase.Size = New System.Drawing.Size(398, 20)
        Me.txtAccessDatabase.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.txtAccessDatabase, "Enter the database path or use the ellipsis button to pick the database you want " & _
                "to use")
        '
        'lblAcceePath
        '
        Me.lblAcceePath.AutoSize = True
        Me.lblAcceePath.Location = New System.Drawing.Point(10, 44)
        Me.lblAcceePath.Name = "lblAcceePath"
        Me.lblAcceePath.Size = New System.Drawing.Size(78, 13)
        Me.lblAcceePath.TabIndex = 0
        Me.lblAcceePath.Text = "Database Path"
        '
        'lblProjectName
        '
        Me.lblProjectName.AutoSize = True
        Me.lblProjectName.Location = New System.Drawing.Point(8, 10)
        Me.lblProjectName.Name = "lblProjectName"
        Me.lblProjectName.Size = New System.Drawing.Size(99, 13)
        Me.lblProjectName.TabIndex = 16
        Me.lblProjectName.Text = "Enter Project Name"
        '
        'lblDSType
        '
        Me.lblDSType.AutoSize = True
        Me.lblDSType.Location = New System.Drawing.Point(10, 10)
        Me.lblDSType.Name = "lblDSType"
        Me.lblDSType.Size = New System.Drawing.Size(125, 13)
        Me.lblDSType.TabIndex = 15
        Me.lblDSType.Text = "Choose data source type"
        '
        'btnExisitingConnection
        '
        Me.btnExisitingConnection.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnExisitingConnection.Location = New System.Drawing.Point(519, 78)
        Me.btnExisitingConnection.Name = "btnExisitingConnection"
        Me.btnExisitingConnection.Size = New System.Drawing.Size(34, 20)
        Me.btnExisitingConnection.TabIndex = 8
        Me.btnExisitingConnection.Text = "°°°"
        Me.btnExisitingConnection.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.ToolTip1.SetToolTip(Me.btnExisitingConnection, "Click on this button to reuse an exisiting data source connection")
        Me.btnExisitingConnection.UseVisualStyleBackColor = True
        Me.btnExisitingConnection.Visible = False
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'ConnectionBuilderForm
        '
        Me.AcceptButton = Me.btnNext
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(563, 372)
        Me.Controls.Add(Me.cboDataSources)
        Me.Controls.Add(Me.btnExisitingConnection)
        Me.Controls.Add(Me.Panel2)
        Me.Name = "ConnectionBuilderForm"
        Me.Text = "Connection Configuration Screen"
        Me.Controls.SetChildIndex(Me.Panel2, 0)
        Me.Controls.SetChildIndex(Me.GroupBox1, 0)
        Me.Controls.SetChildIndex(Me.btnExisitingConnection, 0)
        Me.Controls.SetChildIndex(Me.cboDataSources, 0)
        Me.GroupBox1.ResumeLayout(False)
        Me.OleDbGroup.ResumeLayout(False)
        Me.OleDbGroup.PerformLayout()
        Me.OdbcGroup.ResumeLayout(False)
        Me.OdbcGroup.PerformLayout()
        Me.SqlServerGroup.ResumeLayout(False)
        Me.SqlServerGroup.PerformLayout()
        CType(Me.TimeoutUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.OracleGroup.ResumeLayout(False)
        Me.OracleGroup.PerformLayout()
        Me.AccessGroup.ResumeLayout(False)
        Me.AccessGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cboDataSources As System.Windows.Forms.ComboBox
    Friend WithEvents dlgOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtODBCDatabase As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtODBCUsername As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtODBCPassword As System.Windows.Forms.TextBox
    Friend WithEvents OleDbGroup As System.Windows.Forms.GroupBox
    Friend WithEvents txtOLEDBConnectionString As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents OdbcGroup As System.Windows.Forms.GroupBox
    Friend WithEvents bntOLEDB As System.Windows.Forms.Button
    Friend WithEvents SqlServerGroup As System.Windows.Forms.GroupBox
    Friend WithEvents Attached As System.Windows.Forms.CheckBox
    Friend WithEvents btnAttachedDatabase As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TimeoutUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtAttachedDatabase As System.Windows.Forms.TextBox
    Friend WithEvents btnRefreshDatabases As System.Windows.Forms.Button
    Friend WithEvents cboDatabase As System.Windows.Forms.ComboBox
    Friend WithEvents txtSQLServerPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtSQLServerUserName As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents optCustom As System.Windows.Forms.RadioButton
    Friend WithEvents optSSPI As System.Windows.Forms.RadioButton
    Friend WithEvents btnRefreshServer As System.Windows.Forms.Button
    Friend WithEvents cboSqlServers As System.Windows.Forms.ComboBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents AccessGroup As System.Windows.Forms.GroupBox
    Friend WithEvents btnBrowseAccess As System.Windows.Forms.Button
    Friend WithEvents txtAccessPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtAccessUsername As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtAccessDatabase As System.Windows.Forms.TextBox
    Friend WithEvents lblAcceePath As System.Windows.Forms.Label
    Friend WithEvents btnExisitingConnection As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents OracleGroup As System.Windows.Forms.GroupBox
    Friend WithEvents optOracleCustom As System.Windows.Forms.RadioButton
    Friend WithEvents optOracleIntegrated As System.Windows.Forms.RadioButton
    Friend WithEvents txtOraclePassword As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtOracleUsername As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtOracleDatabase As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lblDSType As System.Windows.Forms.Label
    Friend WithEvents optLogin As System.Windows.Forms.RadioButton
    Friend WithEvents optLookup As System.Windows.Forms.RadioButton
    Friend WithEvents optDataEntry As System.Windows.Forms.RadioButton
    Friend WithEvents lblProjectName As System.Windows.Forms.Label
    Friend WithEvents txtProjectName As System.Windows.Forms.TextBox
    Friend WithEvents btnXSD As System.Windows.Forms.Button
    Friend WithEvents txtXSD As System.Windows.Forms.TextBox
    Friend WithEvents lblXSD As System.Windows.Forms.Label

End Class

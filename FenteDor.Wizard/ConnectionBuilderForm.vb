' Collects and tests the database connection the wizard builds on, then hands it to the next
' screen chosen by Program.WizardType. The constructor fills the provider list, shows the controls
' for the current wizard mode and, in data source mode, prefills the fields from a saved project
' file through LoadConnection; the overload taking a path prefills from that command file through
' LoadCommand. Next runs one of three Start methods. Each first copies the visible fields into the
' shared Connection through ValidateLogonDetails and stops unless the test connection succeeds.
' The next screen is kept in a Program field, created on first use and reused, and
' PreviousConnectionString lets it skip reloading its lists when the connection is unchanged.
Imports System.IO
Imports System.Data.Sql
Imports System.Xml

''' <summary>
''' Friend, so only code in this assembly can create it; Program keeps the running instance in
''' ConnectionBuilderInstance, and the Start methods reach the managers below through that field
''' rather than through Me.
''' </summary>
Friend Class ConnectionBuilderForm

    Inherits FenteDor.Wizard.WizardTemplate


#Region " Member Variables "

    ''' <summary>
    ''' Working connection settings. The Validate functions copy the visible fields into it,
    ''' LoadCommand and LoadConnection replace it with the connection read from a saved file, and
    ''' the Start methods hand it to the next screen's manager after a successful test.
    ''' </summary>
    Friend Connection As New ConnectionManager
    ''' <summary>
    ''' Data entry manager whose DLClass receives Connection in the data entry and project paths;
    ''' DLClass is created on demand if it is Nothing.
    ''' </summary>
    Friend DataSource As New DataSourceManager
    ''' <summary>
    ''' Set by LoadCommand when a DataSource file loads. While it is not Nothing, the data entry
    ''' branch of StartDataSourceWizard skips the selection screen and goes straight to the command
    ''' builder. LoadConnection and the Existing Connection button clear it again, so only the
    ''' path-taking constructor leaves it set.
    ''' </summary>
    Friend ExistingDataSource As DataSourceManager
    ''' <summary>
    ''' Lookup counterpart of ExistingDataSource: when set, the lookup branch goes straight to the
    ''' lookup builder instead of the single lookup selection screen.
    ''' </summary>
    Friend ExistingLookupDataSource As LPClassManager
    ''' <summary>
    ''' Filled by LoadCommand for LoginDataSource files; the login branch of StartDataSourceWizard
    ''' always opens the login builder and does not consult it.
    ''' </summary>
    Friend ExistingLoginDataSource As LoginDataSourceManager
    ''' <summary>
    ''' Lookup manager whose LPClass receives Connection in the lookup and project paths; recreated
    ''' if found Nothing.
    ''' </summary>
    Friend Lookup As New LPClassManager
    ''' <summary>
    ''' Login manager whose DLClass receives Connection in the login path; its DLClass is created on
    ''' demand.
    ''' </summary>
    Friend Login As New LoginDataSourceManager
    Friend Roles As New RoleClassManager
    ''' <summary>
    ''' Chooses the branch of StartDataSourceWizard. It is written by the data entry, lookup and
    ''' login option handlers, which LoadCommand and LoadConnection also trigger by setting Checked.
    ''' </summary>
    Friend DSourceType As EnumerationManager.DataSourceType
    ''' <summary>
    ''' Connection string last handed to a follow-on screen. When the next handover has an equal
    ''' string, that screen's table or procedure list is not reloaded. It starts as Nothing, which
    ''' VB's = treats as equal to String.Empty, so the first handover always reloads.
    ''' </summary>
    Public PreviousConnectionString As String
    Friend XSDMapping As Boolean

#End Region

#Region " Enumerations "

#End Region

#Region " Constructor "

    ''' <summary>
    ''' Designer setup runs first. The provider list is then filled in a fixed order that
    ''' cboDataSources_SelectionChangeCommitted and LoadCommand rely on: index 0 SQL Server, 1
    ''' Oracle, 2 OLEDB, 3 ODBC, 4 Access.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        cboDataSources.Items.Add("SQL Server Database (2000/2005)")
        cboDataSources.Items.Add("Oracle Database")
        cboDataSources.Items.Add("OLEDB Database")
        cboDataSources.Items.Add("ODBC Data Source")
        cboDataSources.Items.Add("Access Database")

        ' Setting SelectedIndex from code does not raise SelectionChangeCommitted. The SQL Server
        ' group is therefore shown by hand below, and Connection.Provider keeps the value
        ' ConnectionManager starts with.
        cboDataSources.SelectedIndex = 0
        ' Hides every provider group and every mode-specific control first; the Select below then
        ' reveals only the controls for the current wizard type.
        HideGroups()
        HideControls()
        SqlServerGroup.Visible = True

        ' Data source mode shows the data entry, lookup and login options. Project mode shows the
        ' project name that StartProjectWizard checks against existing directories. Table mode
        ' shows the XSD picker whose path StartTableWizard passes on.
        Select Case Program.WizardType
            Case Program.WizardEnum.Datasource
                lblMessage.Text = "Use the screen to configure the data source connection details and type"
                optDataEntry.Visible = True
                optLogin.Visible = True
                optLookup.Visible = True
                lblDSType.Visible = True
            Case Program.WizardEnum.Project
                lblMessage.Text = "Use the screen to configure the database to base your project on"
                txtProjectName.Visible = True
                lblProjectName.Visible = True
            Case Program.WizardEnum.Table
                lblMessage.Text = "Use the screen to configure the database where you want to create the tables"
                lblXSD.Visible = True
                txtXSD.Visible = True
                btnXSD.Visible = True
        End Select

        ' Evaluation mode disables the Oracle, ODBC and OLEDB groups. It pins SQL Server to
        ' (local) and Northwind, and Access to the path from UtilityManager.GetAccessDatabase.
        ' ValidateSQLLogon and ValidateAccessLogon enforce the same limits, and the other Validate
        ' functions refuse outright.
        If Program.IsEvaluation = True Then
            'Disable databases other than SQL Server and Access
            OracleGroup.Enabled = False
            OdbcGroup.Enabled = False
            OleDbGroup.Enabled = False

            'Sets the values that will be used by the demo versions
            txtAccessDatabase.Enabled = False
            btnBrowseAccess.Enabled = False
            cboSqlServers.Items.Add("(local)")
            cboSqlServers.SelectedIndex = 0
            cboDatabase.Items.Add("Northwind")
            cboDatabase.SelectedIndex = 0
            ' With the combo, the refresh button and the attached-file option all disabled, the
            ' prefilled Northwind entry is the only database that can be chosen.
            cboDatabase.Enabled = False
            btnRefreshDatabases.Enabled = False
            btnAttachedDatabase.Enabled = False
            Attached.Enabled = False
            txtAccessDatabase.Text = UtilityManager.GetAccessDatabase
        End If

        ' Runs after the evaluation settings, so values loaded from a saved project file overwrite
        ' the fields set above.
        If Program.WizardType = Program.WizardEnum.Datasource Then
            LoadConnection()
        End If

    End Sub

    ''' <summary>
    ''' MyClass.New runs the full default setup first, including LoadConnection in data source mode,
    ''' so the given file's settings replace anything LoadConnection applied. Unlike the Existing
    ''' Connection button, this path leaves the Existing fields set by LoadCommand, so Next later
    ''' skips the selection screens. Load errors propagate to the code creating the form.
    ''' </summary>
    Public Sub New(ByVal CommandPath As String)
        MyClass.New()
        LoadCommand(CommandPath)

    End Sub

#End Region

#Region " Form Events "

    ''' <summary>
    ''' Closing this form ends the whole wizard. Every follow-on screen still held by Program is
    ''' closed and released, and Program's reference to this form is cleared so later checks of
    ''' ConnectionBuilderInstance see Nothing.
    ''' </summary>
    Private Sub ConnectionConfigurationForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Close all forms
        CloseForms()
        Program.ConnectionBuilderInstance = Nothing
    End Sub

    ''' <summary>
    ''' Enumerating SQL Server instances can take a while, so the wait cursor is shown; Finally
    ''' restores it even when ListServers throws.
    ''' </summary>
    Private Sub btnRefreshServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefreshServer.Click
        Try
            Cursor = Cursors.WaitCursor
            ListServers()
        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' GetDatabases manages the cursor itself; any failure to connect or read the schema is
    ''' reported here.
    ''' </summary>
    Private Sub btnRefreshDatabases_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefreshDatabases.Click
        Try
            GetDatabases()
        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        End Try
    End Sub

    ''' <summary>
    ''' Puts the chosen Access file path into txtAccessDatabase, which ValidateAccessLogon later
    ''' requires. A cancelled dialog leaves the field unchanged.
    ''' </summary>
    Private Sub btnBrowseAccess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseAccess.Click
        Dim Retorno As DialogResult
        Try
            dlgOpen.Filter = "Solution Files (*.mdb)|*.mdb|All Files (*.*)|*.*"
            dlgOpen.AddExtension = True
            dlgOpen.FileName = String.Empty
            Retorno = dlgOpen.ShowDialog
            If Retorno = Windows.Forms.DialogResult.OK Then
                txtAccessDatabase.Text = dlgOpen.FileName
                dlgOpen.Dispose()
            End If
        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        End Try

    End Sub

    Private Sub bntFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bntFinish.Click

    End Sub

    ''' <summary>
    ''' Only a Yes answer closes the form, and closing triggers FormClosing, which also closes every
    ''' follow-on wizard screen.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        If MessageBox.Show("Are you sure you want to cancel?", "Cancel", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Raised only when the user commits a change, never when code sets SelectedIndex. The index
    ''' order matches the items added in the constructor. Connection.Provider set here decides which
    ''' Validate function ValidateLogonDetails runs on Next.
    ''' </summary>
    Private Sub cboDataSources_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDataSources.SelectionChangeCommitted
        Try
            HideGroups()
            Select Case cboDataSources.SelectedIndex
                Case 0
                    SqlServerGroup.Visible = True
                    Connection.Provider = EnumerationManager.ProviderType.SQLServer
                Case 1
                    OracleGroup.Visible = True
                    Connection.Provider = EnumerationManager.ProviderType.Oracle
                Case 2
                    OleDbGroup.Visible = True
                    Connection.Provider = EnumerationManager.ProviderType.OLEDB
                Case 3
                    OdbcGroup.Visible = True
                    Connection.Provider = EnumerationManager.ProviderType.ODBC
                Case 4
                    AccessGroup.Visible = True
                    Connection.Provider = EnumerationManager.ProviderType.Access
            End Select
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Attached mode swaps the database list for a file path chosen with btnAttachedDatabase.
    ''' ValidateSQLLogon then takes the database name from txtAttachedDatabase and copies this
    ''' checkbox into Connection.Attached. LoadCommand also triggers this handler by setting
    ''' Checked.
    ''' </summary>
    Private Sub Attached_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attached.CheckedChanged
        Try
            If Attached.Checked = True Then
                cboDatabase.Visible = False
                btnAttachedDatabase.Visible = True
                btnRefreshDatabases.Visible = False
                txtAttachedDatabase.Visible = True

            Else
                cboDatabase.Visible = True
                btnAttachedDatabase.Visible = False
                txtAttachedDatabase.Visible = False
                btnRefreshDatabases.Visible = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Puts the chosen database file path into txtAttachedDatabase; a cancelled dialog leaves it as
    ''' it was.
    ''' </summary>
    Private Sub btnAttachedDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAttachedDatabase.Click
        Dim Retorno As DialogResult
        Try
            dlgOpen.Filter = "Solution Files (*.MDF)|*.MDF|All Files (*.*)|*.*"
            dlgOpen.AddExtension = True
            dlgOpen.FileName = String.Empty
            Retorno = dlgOpen.ShowDialog
            If Retorno = Windows.Forms.DialogResult.OK Then
                txtAttachedDatabase.Text = dlgOpen.FileName
                dlgOpen.Dispose()
            End If
        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        End Try
    End Sub

    ''' <summary>
    ''' Topmost is turned off while Connection.TestConnection runs and turned back on afterwards.
    ''' The connection string Connection then holds is copied into the OLEDB textbox, which
    ''' ValidateOledbLogon requires to be non-empty.
    ''' </summary>
    Private Sub bntOLEDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bntOLEDB.Click
        Try
            Topmost = False
            Connection.TestConnection()
            txtOLEDBConnectionString.Text = Connection.ConnectionString
            Topmost = True
        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        End Try

    End Sub

    ''' <summary>
    ''' When Oracle integrated security is chosen, the username and password boxes are disabled;
    ''' otherwise they are enabled. The handler for optOracleCustom below mirrors this from the
    ''' other side.
    ''' </summary>
    Private Sub optOracleIntegrated_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optOracleIntegrated.CheckedChanged
        If optOracleIntegrated.Checked Then
            txtOracleUsername.Enabled = False
            txtOraclePassword.Enabled = False
        Else
            txtOracleUsername.Enabled = True
            txtOraclePassword.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Enables the Oracle credential boxes only while custom security is chosen, matching what
    ''' ValidateOracleLogon copies into Connection.
    ''' </summary>
    Private Sub optOracleSecurity_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optOracleCustom.CheckedChanged
        If optOracleCustom.Checked = True Then
            txtOracleUsername.Enabled = True
            txtOraclePassword.Enabled = True
        Else
            txtOracleUsername.Enabled = False
            txtOraclePassword.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Handles Click rather than CheckedChanged, so it runs only on user clicks. When LoadCommand
    ''' or LoadConnection set Checked from code, this does not fire, and those methods set the
    ''' textbox Enabled states themselves.
    ''' </summary>
    Private Sub optCustom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCustom.Click
        If optCustom.Checked Then
            txtSQLServerPassword.Enabled = True
            txtSQLServerUserName.Enabled = True
        Else
            txtSQLServerPassword.Enabled = False
            txtSQLServerUserName.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Also bound to Click. Integrated security disables the SQL Server credential boxes because
    ''' ValidateSQLLogon copies no username or password in that case.
    ''' </summary>
    Private Sub optSSPI_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSSPI.Click
        If optSSPI.Checked = True Then
            txtSQLServerPassword.Enabled = False
            txtSQLServerUserName.Enabled = False
        Else
            txtSQLServerPassword.Enabled = True
            txtSQLServerUserName.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Next dispatches on the wizard mode. Each Start method validates and tests the connection
    ''' first and shows the next screen only on success. Exceptions from them are shown through
    ''' UtilityManager.DisplayException, and the wait cursor is restored in Finally.
    ''' </summary>
    Private Sub bntNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Try
            Cursor = Cursors.WaitCursor
            Select Case Program.WizardType
                Case Program.WizardEnum.Datasource
                    StartDataSourceWizard()
                Case Program.WizardEnum.Project
                    StartProjectWizard()
                Case Program.WizardEnum.Table
                    StartTableWizard()
            End Select
        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Selects the data entry branch of StartDataSourceWizard; LoadCommand and LoadConnection raise
    ''' this by setting optDataEntry.Checked.
    ''' </summary>
    Private Sub optDataEntry_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDataEntry.CheckedChanged
        DSourceType = EnumerationManager.DataSourceType.DataEntry
    End Sub

    ''' <summary>
    ''' Selects the lookup branch, which leads to the single lookup selection screen or the lookup
    ''' builder.
    ''' </summary>
    Private Sub optLookup_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optLookup.CheckedChanged
        DSourceType = EnumerationManager.DataSourceType.Lookup
    End Sub

    ''' <summary>
    ''' Selects the login branch, which always leads to the login builder.
    ''' </summary>
    Private Sub optLogin_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optLogin.CheckedChanged
        DSourceType = EnumerationManager.DataSourceType.Login
    End Sub

    Private Sub optRoles_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DSourceType = EnumerationManager.DataSourceType.Roles
    End Sub

    ''' <summary>
    ''' Lets the user pick a saved command file and prefills the form from it. The Existing fields
    ''' are then cleared, so Next still goes through the selection screens and only the loaded
    ''' connection settings carry over. Errors appear in a plain message box, and Finally restores
    ''' Topmost and the cursor and disposes the picker.
    ''' </summary>
    Private Sub btnExisitingConnection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExisitingConnection.Click
        Dim ExitingCommandSelectionForm As New ExitingCommandSelectionForm
        Dim Retorno As DialogResult

        Try
            Topmost = False
            Retorno = ExitingCommandSelectionForm.ShowDialog()
            If Retorno = Windows.Forms.DialogResult.OK Then
                Cursor = Cursors.WaitCursor
                LoadCommand(ExitingCommandSelectionForm.CommandPath)
                ExistingDataSource = Nothing
                ExistingLoginDataSource = Nothing
                ExistingLookupDataSource = Nothing
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            Topmost = True
            ExitingCommandSelectionForm.Dispose()
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' The chosen XSD path is passed to TableCreationForm.GenerateTable by StartTableWizard. When
    ''' the field is left empty, the table screen opens without generating anything.
    ''' </summary>
    Private Sub btnXSD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnXSD.Click
        Dim Retorno As DialogResult

        Try
            dlgOpen.Filter = "Solution Files (*.XSD)|*.XSD|All Files (*.*)|*.*"
            dlgOpen.AddExtension = True
            dlgOpen.FileName = String.Empty
            Retorno = dlgOpen.ShowDialog
            If Retorno = Windows.Forms.DialogResult.OK Then
                txtXSD.Text = dlgOpen.FileName
                dlgOpen.Dispose()
            End If
        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        End Try
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Routes to the Validate function for Connection.Provider. Each one returns False after a
    ''' message when a required field is empty or evaluation limits block it. Otherwise it copies
    ''' the fields into Connection and returns the test result. A provider outside the five cases
    ''' returns False with no message.
    ''' </summary>
    Private Function ValidateLogonDetails() As Boolean
        Select Case Connection.Provider
            Case EnumerationManager.ProviderType.SQLServer
                Return ValidateSQLLogon()
            Case EnumerationManager.ProviderType.Oracle
                Return ValidateOracleLogon()
            Case EnumerationManager.ProviderType.OLEDB
                Return ValidateOledbLogon()
            Case EnumerationManager.ProviderType.ODBC
                Return ValidateODBCLogon()
            Case EnumerationManager.ProviderType.Access
                Return ValidateAccessLogon()
            Case Else
                Return False
        End Select
    End Function

    Private Function ValidateSQLLogon() As Boolean
        If Program.IsEvaluation Then
            If cboDatabase.Text <> "Northwind" Then
                MessageBox.Show("Evaluation copy can only be used with the Northwind database")
                Return False
            End If
        End If
        If cboSqlServers.Text = String.Empty Then
            MessageBox.Show("SQL Server Instance Required", "FenteDor .NET")
            cboSqlServers.Focus()
            Return False
        End If
        If Attached.Checked = False Then
            ' GetDatabases switches the combo to DropDownList once it has filled it. In that state
            ' the selected list item is checked; before any refresh the user may type a name, and
            ' Text is checked instead.
            If cboDatabase.DropDownStyle = ComboBoxStyle.DropDownList Then
                If cboDatabase.SelectedItem = String.Empty Then
                    MessageBox.Show("SQL Server Database Required", "FenteDor .NET")
                    cboDatabase.Focus()
                    Return False
                End If
            Else
                If cboDatabase.Text = String.Empty Then
                    MessageBox.Show("SQL Server Database Required", "FenteDor .NET")
                    cboDatabase.Focus()
                    Return False
                End If
            End If

        Else
            If txtAttachedDatabase.Text = String.Empty Then
                MessageBox.Show("SQL Server Attacahed Database Required", "FenteDor .NET")
                cboDatabase.Focus()
                Return False
            End If
        End If
        If optCustom.Checked = True Then
            If txtSQLServerUserName.Text = String.Empty Then
                MessageBox.Show("Username Required", "FenteDor .NET")
                txtSQLServerUserName.Focus()
                Return False
            End If
        End If
        ' Only custom security copies credentials. Choosing integrated leaves any UserID and
        ' Password already in Connection as they were.
        If optSSPI.Checked = True Then
            Connection.Security = EnumerationManager.SecurityType.Integrated
        Else
            Connection.Security = EnumerationManager.SecurityType.Custom
            Connection.UserID = txtSQLServerUserName.Text
            Connection.Password = txtSQLServerPassword.Text
        End If
        Connection.DataSource = cboSqlServers.Text
        ' Chooses where the database name comes from in the same way the checks above did, so the
        ' name that passed validation is the one stored.
        If Attached.Checked = False Then
            If cboDatabase.DropDownStyle = ComboBoxStyle.DropDownList Then
                Connection.Database = cboDatabase.SelectedItem
            Else
                Connection.Database = cboDatabase.Text
            End If
        Else
            Connection.Database = txtAttachedDatabase.Text
        End If
        Connection.Attached = Attached.Checked
        ' The up-down control holds a Decimal. Convert.ToInt16 rounds it to the nearest whole
        ' number (30 stays 30) and throws OverflowException above 32767.
        Connection.ConnectionTimeout = Convert.ToInt16(TimeoutUpDown.Value)

        ' The function's result is whatever TestConnection returns, so Next moves on only when
        ' that is True.
        Return Connection.TestConnection

    End Function

    ''' <summary>
    ''' Evaluation copies are refused before any field is read. The single Oracle name field is used
    ''' as both DataSource and Database.
    ''' </summary>
    Private Function ValidateOracleLogon() As Boolean
        If Program.IsEvaluation Then
            MessageBox.Show("Evaluation copy cannot be used with the Oracle")
            Return False
        End If
        If txtOracleDatabase.Text = String.Empty Then
            MessageBox.Show("Database Required", "FenteDor .NET")
            txtOracleDatabase.Focus()
            Return False
        End If

        ' Mirrors the SQL Server rule: credentials are copied only for custom security.
        If optOracleIntegrated.Checked Then
            Connection.Security = EnumerationManager.SecurityType.Integrated
        Else
            Connection.Security = EnumerationManager.SecurityType.Custom
            Connection.UserID = txtOracleUsername.Text
            Connection.Password = txtOraclePassword.Text
        End If
        Connection.DataSource = txtOracleDatabase.Text
        Connection.Database = txtOracleDatabase.Text
        Connection.ConnectionTimeout = Convert.ToInt16(TimeoutUpDown.Value)

        Return Connection.TestConnection

    End Function

    ''' <summary>
    ''' Works from one full connection string, typed or built with bntOLEDB, rather than separate
    ''' fields. It tests through the TestConnection overload that takes the string, and it does not
    ''' set ConnectionTimeout.
    ''' </summary>
    Private Function ValidateOledbLogon() As Boolean

        If Program.IsEvaluation Then
            MessageBox.Show("Evaluation copy cannot be used with the OLEDB")
            Return False
        End If

        If txtOLEDBConnectionString.Text = String.Empty Then
            MessageBox.Show("OLEDB Connection String Required", "FenteDor .NET")
            txtOLEDBConnectionString.Focus()
            Return False
        End If

        ' Stored in Connection before the test, so the string is kept even if the test returns
        ' False.
        Connection.ConnectionString = txtOLEDBConnectionString.Text

        Return Connection.TestConnection(txtOLEDBConnectionString.Text)
    End Function

    ''' <summary>
    ''' Evaluation copies are refused. The ODBC name field becomes DataSource only, and Database
    ''' keeps its earlier value. Username and password are always copied, even when empty, since
    ''' ODBC has no security option here.
    ''' </summary>
    Private Function ValidateODBCLogon() As Boolean

        If Program.IsEvaluation Then
            MessageBox.Show("Evaluation copy cannot be used with the ODBC")
            Return False
        End If

        If txtODBCDatabase.Text = String.Empty Then
            MessageBox.Show("Database Required", "FenteDor .NET")
            txtODBCDatabase.Focus()
            Return False
        End If

        Connection.DataSource = txtODBCDatabase.Text
        Connection.UserID = txtODBCUsername.Text
        Connection.Password = txtODBCPassword.Text
        Connection.ConnectionTimeout = Convert.ToInt16(TimeoutUpDown.Value)

        Return Connection.TestConnection

    End Function

    ''' <summary>
    ''' In evaluation mode the path must equal UtilityManager.GetAccessDatabase exactly, the value
    ''' the constructor prefilled and locked. After the empty check, the file path becomes both
    ''' DataSource and Database, with the optional credentials copied as typed.
    ''' </summary>
    Private Function ValidateAccessLogon() As Boolean
        If Program.IsEvaluation Then
            If txtAccessDatabase.Text <> UtilityManager.GetAccessDatabase Then
                MessageBox.Show("Evaluation copy can only be used with the Northwind database")
                Return False
            End If
        End If
        If txtAccessDatabase.Text = String.Empty Then
            MessageBox.Show("Database Required", "FenteDor .NET")
            txtAccessDatabase.Focus()
            Return False
        End If

        Connection.DataSource = txtAccessDatabase.Text
        Connection.Database = txtAccessDatabase.Text
        Connection.UserID = txtAccessUsername.Text
        Connection.Password = txtAccessPassword.Text
        Connection.ConnectionTimeout = Convert.ToInt16(TimeoutUpDown.Value)

        Return Connection.TestConnection
    End Function

    ''' <summary>
    ''' SqlDataSourceEnumerator.GetDataSources returns one row per SQL Server instance found on the
    ''' network. Column 0 of each row is added to the server list. If nothing is found, the list
    ''' stays empty with no selection, and ValidateSQLLogon then requires the user to type a server.
    ''' </summary>
    Private Sub ListServers()

        Dim instance As SqlDataSourceEnumerator = SqlDataSourceEnumerator.Instance
        Dim table As DataTable = instance.GetDataSources
        Dim row As DataRow

        cboSqlServers.Items.Clear()

        For Each row In table.Rows
            cboSqlServers.Items.Add(row.Item(0))
        Next

        If cboSqlServers.Items.Count > 0 Then
            cboSqlServers.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' Opens a SqlClient connection to the chosen server without naming a database and lists the
    ''' server's databases. For example, server (local) with SSPI gives "Server=(local);Integrated
    ''' Security=True". Custom security instead appends uid and pwd from the two credential boxes.
    ''' </summary>
    Private Sub GetDatabases()

        Dim Constring As String = Nothing
        Dim con As SqlClient.SqlConnection = Nothing
        Dim dt As DataTable
        Dim row As DataRow

        Try
            Cursor = Cursors.WaitCursor
            If optCustom.Checked Then
                Constring = "Server=" & cboSqlServers.Text & ";uid=" & txtSQLServerUserName.Text & ";pwd=" & txtSQLServerPassword.Text
            Else
                Constring = "Server=" & cboSqlServers.Text & ";Integrated Security=True"
            End If
            con = New SqlClient.SqlConnection(Constring)
            con.Open()
            ' The Databases schema collection returns one row per database with its name in column
            ' 0.
            dt = con.GetSchema("Databases")

            cboDatabase.Items.Clear()
            For Each row In dt.Rows
                cboDatabase.Items.Add(row(0).ToString)
            Next
            ' A non-empty result switches the combo to DropDownList and selects the first name,
            ' and ValidateSQLLogon then reads SelectedItem. An empty result leaves the style and
            ' text as they were.
            If cboDatabase.Items.Count <> 0 Then
                cboDatabase.DropDownStyle = ComboBoxStyle.DropDownList
                cboDatabase.SelectedIndex = 0
                cboDatabase.Refresh()
                Me.Refresh()
            End If

        Finally
            ' Closes only a connection that actually opened. A failed Open or GetSchema still
            ' propagates to btnRefreshDatabases_Click, which reports it.
            If con IsNot Nothing AndAlso con.State = Data.ConnectionState.Open Then
                con.Close()
            End If
            Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Each branch makes sure its manager object exists, validates and tests the connection, passes
    ''' Connection to that manager and replaces this form with the next screen. Lookup and data
    ''' entry go to a selection screen for a new source, or straight to their builder when an
    ''' existing file was loaded. Login always goes to its builder.
    ''' </summary>
    Private Sub StartDataSourceWizard()
        Select Case DSourceType

            Case EnumerationManager.DataSourceType.Lookup

                ' The lookup manager is created before validation, so it exists even when the
                ' connection test fails.
                If Program.ConnectionBuilderInstance.Lookup Is Nothing Then
                    Program.ConnectionBuilderInstance.Lookup = New LPClassManager
                End If
                If ValidateLogonDetails() Then
                    If ExistingLookupDataSource Is Nothing Then
                        If Program.SingleLookupSelectionInstance Is Nothing Then
                            Program.SingleLookupSelectionInstance = New SingleLookupSelectionForm
                        End If
                        Program.ConnectionBuilderInstance.Lookup.LPClass.Connection = Connection
                        ' This form is hidden rather than closed, so its fields and
                        ' PreviousConnectionString remain when the user comes back to it.
                        Me.Hide()
                        Program.SingleLookupSelectionInstance.Topmost = True
                        Program.SingleLookupSelectionInstance.Show()
                        Program.SingleLookupSelectionInstance.BringToFront()
                    Else
                        Program.ConnectionBuilderInstance.Lookup.LPClass.Connection = Connection
                        If Program.LookupBuilderInstance Is Nothing Then
                            Program.LookupBuilderInstance = New LookupBuilderForm
                        End If
                        ' The builder's table list or stored procedure list is reloaded only when
                        ' the connection string differs from the one last handed on. If the user
                        ' returns here and presses Next with the same settings, the list they saw
                        ' before is kept. Which list loads follows the builder's own table and
                        ' procedure options, and with neither checked nothing loads.
                        If PreviousConnectionString = String.Empty Or Not (String.Compare(PreviousConnectionString, Program.ConnectionBuilderInstance.Lookup.LPClass.Connection.ConnectionString) = 0) Then
                            If Program.LookupBuilderInstance.optSelectTable.Checked Then
                                Program.LookupBuilderInstance.LoadTables()
                            Else
                                If Program.LookupBuilderInstance.optSelectSP.Checked Then
                                    Program.LookupBuilderInstance.LoadStoredProcedures()
                                End If
                            End If
                        End If
                        ' Recorded after the optional reload so the next handover compares against
                        ' this connection.
                        PreviousConnectionString = Program.ConnectionBuilderInstance.Lookup.LPClass.Connection.ConnectionString
                        Me.Hide()
                        Program.LookupBuilderInstance.Topmost = True
                        Program.LookupBuilderInstance.Show()
                        Program.LookupBuilderInstance.BringToFront()
                    End If
                End If

            ' Unlike the lookup branch, Connection is given to the manager before the path is
            ' chosen, so both the selection screen and the command builder receive it.
            Case EnumerationManager.DataSourceType.DataEntry

                If Program.ConnectionBuilderInstance.DataSource.DLClass Is Nothing Then
                    Program.ConnectionBuilderInstance.DataSource.DLClass = New DLClassManager
                End If

                If ValidateLogonDetails() Then
                    Program.ConnectionBuilderInstance.DataSource.DLClass.Connection = Connection
                    If ExistingDataSource Is Nothing Then
                        If Program.SingleSelectionInstance Is Nothing Then
                            Program.SingleSelectionInstance = New SingleSelectionForm
                        End If
                        Me.Hide()
                        Program.SingleSelectionInstance.Topmost = True
                        ' Setting AcceptButton makes Enter on the next screen act as its Next
                        ' button.
                        Program.SingleSelectionInstance.AcceptButton = Program.SingleSelectionInstance.btnNext
                        Program.SingleSelectionInstance.Show()
                        Program.SingleSelectionInstance.BringToFront()
                    Else
                        If Program.CommandBuilderInstance Is Nothing Then
                            Program.CommandBuilderInstance = New CommandBuilderForm
                        End If
                        If PreviousConnectionString = String.Empty Or Not (String.Compare(PreviousConnectionString, Program.ConnectionBuilderInstance.DataSource.DLClass.Connection.ConnectionString) = 0) Then
                            If Program.CommandBuilderInstance.optSelectTable.Checked Then
                                Program.CommandBuilderInstance.LoadTables()
                            Else
                                If Program.CommandBuilderInstance.optSelectSP.Checked Then
                                    Program.CommandBuilderInstance.LoadStoredProcedures()
                                End If
                            End If
                        End If
                        PreviousConnectionString = Program.ConnectionBuilderInstance.DataSource.DLClass.Connection.ConnectionString
                        Me.Hide()
                        Program.CommandBuilderInstance.Topmost = True
                        Program.CommandBuilderInstance.AcceptButton = Program.CommandBuilderInstance.btnNext
                        Program.CommandBuilderInstance.Show()
                        Program.CommandBuilderInstance.BringToFront()
                    End If
                End If

            ' No existing-source check here: a tested connection always leads to the login
            ' builder, whose list follows the same reload rule as the other builders.
            Case EnumerationManager.DataSourceType.Login

                If Program.ConnectionBuilderInstance.Login.DLClass Is Nothing Then
                    Program.ConnectionBuilderInstance.Login.DLClass = New DLLoginClassManager
                End If
                If ValidateLogonDetails() Then
                    If Program.LoginBuilderInstance Is Nothing Then
                        Program.LoginBuilderInstance = New LoginBuilderForm
                    End If
                    Program.ConnectionBuilderInstance.Login.DLClass.Connection = Connection
                    If PreviousConnectionString = String.Empty Or Not (String.Compare(PreviousConnectionString, Program.ConnectionBuilderInstance.Login.DLClass.Connection.ConnectionString) = 0) Then
                        If Program.LoginBuilderInstance.optSelectTable.Checked Then
                            Program.LoginBuilderInstance.LoadTables()
                        Else
                            If Program.LoginBuilderInstance.optSelectSP.Checked Then
                                Program.LoginBuilderInstance.LoadStoredProcedures()
                            End If
                        End If
                    End If
                    PreviousConnectionString = Program.ConnectionBuilderInstance.Login.DLClass.Connection.ConnectionString
                    Me.Hide()
                    Program.LoginBuilderInstance.Topmost = True
                    Program.LoginBuilderInstance.AcceptButton = Program.LoginBuilderInstance.btnNext
                    Program.LoginBuilderInstance.Show()
                    Program.LoginBuilderInstance.BringToFront()
                End If

        End Select
    End Sub

    ''' <summary>
    ''' After a successful test this form is hidden. When an XSD path was chosen, TableCreationForm
    ''' generates tables from it using the validated connection string and provider before it is
    ''' shown. With no XSD, the screen opens as it is.
    ''' </summary>
    Private Sub StartTableWizard()
        If ValidateLogonDetails() = True Then
            If Program.TableCreationFormInstance Is Nothing Then
                Program.TableCreationFormInstance = New TableCreationForm
            End If
            Me.Hide()
            Program.TableCreationFormInstance.Topmost = True
            If txtXSD.Text <> String.Empty Then
                Program.TableCreationFormInstance.GenerateTable(txtXSD.Text, Connection.ConnectionString, Connection.Provider)
            End If

            Program.TableCreationFormInstance.Show()
            Program.TableCreationFormInstance.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' Checks run in order: connection test, non-empty project name, then that the directory
    ''' Root\Name does not exist yet. For example, name Sales under a projects root R gives R\Sales;
    ''' if that directory exists, the wizard stops with a message.
    ''' </summary>
    Private Sub StartProjectWizard()

        Dim ProjectPath As String
        Dim Root As String

        If ValidateLogonDetails() = True Then
            If txtProjectName.Text = String.Empty Then
                System.Windows.Forms.MessageBox.Show("Project required.")
                txtProjectName.Focus()
                Exit Sub
            Else
                Root = UtilityManager.GetProjectsDirectory()
                ProjectPath = Root + "\" + txtProjectName.Text
                If System.IO.Directory.Exists(ProjectPath) Then
                    System.Windows.Forms.MessageBox.Show("The project already exists.")
                    Exit Sub
                End If
            End If

            ' Stored on Program only after all checks pass, so later screens see a name whose
            ' directory did not yet exist.
            Program.ProjectName = txtProjectName.Text

            ' A project uses both managers, so both are created if missing and both receive the
            ' same Connection below.
            If Program.ConnectionBuilderInstance.Lookup Is Nothing Then
                Program.ConnectionBuilderInstance.Lookup = New LPClassManager
            End If
            If Program.ConnectionBuilderInstance.DataSource.DLClass Is Nothing Then
                Program.ConnectionBuilderInstance.DataSource.DLClass = New DLClassManager
            End If
            If Program.LookupListInstance Is Nothing Then
                Program.LookupListInstance = New LookupListForm
            End If
            Program.ConnectionBuilderInstance.DataSource.DLClass.Connection = Connection
            Program.ConnectionBuilderInstance.Lookup.LPClass.Connection = Connection
            ' The lookup list reloads its tables only when the connection string changed since the
            ' last handover. The comparison uses the lookup manager's copy of the connection.
            If PreviousConnectionString = String.Empty Or Not (String.Compare(PreviousConnectionString, Program.ConnectionBuilderInstance.Lookup.LPClass.Connection.ConnectionString) = 0) Then
                Program.LookupListInstance.LoadTables()
            End If
            PreviousConnectionString = Program.ConnectionBuilderInstance.Lookup.LPClass.Connection.ConnectionString
            Me.Hide()
            Program.LookupListInstance.Topmost = True
            Program.LookupListInstance.AcceptButton = Program.LookupListInstance.btnNext
            Program.LookupListInstance.Show()
            Program.LookupListInstance.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' Callers make exactly one group visible afterwards, matching the selected or loaded provider.
    ''' </summary>
    Private Sub HideGroups()
        SqlServerGroup.Visible = False
        OracleGroup.Visible = False
        OleDbGroup.Visible = False
        OdbcGroup.Visible = False
        AccessGroup.Visible = False
    End Sub

    ''' <summary>
    ''' Hides every mode-specific control. The constructor then shows the set belonging to
    ''' Program.WizardType.
    ''' </summary>
    Private Sub HideControls()
        optDataEntry.Visible = False
        optLogin.Visible = False
        optLookup.Visible = False
        lblDSType.Visible = False
        lblProjectName.Visible = False
        txtProjectName.Visible = False
        txtXSD.Visible = False
        lblXSD.Visible = False
        btnXSD.Visible = False
    End Sub

    ''' <summary>
    ''' Closes each follow-on screen that Program still holds and sets its field to Nothing, so the
    ''' Start methods create fresh ones the next time. Screens that were never created are skipped
    ''' by their Nothing checks.
    ''' </summary>
    Private Sub CloseForms()
        If Not Program.TableXSDRelationsInstance Is Nothing Then
            Program.TableXSDRelationsInstance.Close()
            Program.TableXSDRelationsInstance = Nothing
        End If
        If Not Program.TableCreationFormInstance Is Nothing Then
            Program.TableCreationFormInstance.Close()
            Program.TableCreationFormInstance = Nothing
        End If
        If Not Program.LookupListInstance Is Nothing Then
            Program.LookupListInstance.Close()
            Program.LookupListInstance = Nothing
        End If
        If Not Program.SingleSelectionInstance Is Nothing Then
            Program.SingleSelectionInstance.Close()
            Program.SingleSelectionInstance = Nothing
        End If
        If Not Program.SingleLookupSelectionInstance Is Nothing Then
            Program.SingleLookupSelectionInstance.Close()
            Program.SingleLookupSelectionInstance = Nothing
        End If
        If Not Program.TableRelationsInstance Is Nothing Then
            Program.TableRelationsInstance.Close()
            Program.TableRelationsInstance = Nothing
        End If
        If Not Program.CommandBuilderInstance Is Nothing Then
            Program.CommandBuilderInstance.Close()
            Program.CommandBuilderInstance = Nothing
        End If
        If Not Program.TableListInstance Is Nothing Then
            Program.TableListInstance.Close()
            Program.TableListInstance = Nothing
        End If
        If Not Program.ParameterBuilderInstance Is Nothing Then
            Program.ParameterBuilderInstance.Close()
            Program.ParameterBuilderInstance = Nothing
        End If
        If Not Program.BLMappingBuilderInstance Is Nothing Then
            Program.BLMappingBuilderInstance.Close()
            Program.BLMappingBuilderInstance = Nothing
        End If
        If Not Program.BLRulesBuilderInstance Is Nothing Then
            Program.BLRulesBuilderInstance.Close()
            Program.BLRulesBuilderInstance = Nothing
        End If
        If Not Program.ClassPropertiesInstance Is Nothing Then
            Program.ClassPropertiesInstance.Close()
            Program.ClassPropertiesInstance = Nothing
        End If
        If Not Program.BLRoleInstance Is Nothing Then
            Program.BLRoleInstance.Close()
            Program.BLRoleInstance = Nothing
        End If
        If Not Program.SearchScreenBuilderInstance Is Nothing Then
            Program.SearchScreenBuilderInstance.Close()
            Program.SearchScreenBuilderInstance = Nothing
        End If
        If Not Program.DataEntryFormBuilderInstance Is Nothing Then
            Program.DataEntryFormBuilderInstance.Close()
            Program.DataEntryFormBuilderInstance = Nothing
        End If
        If Not Program.FinishInstance Is Nothing Then
            Program.FinishInstance.Close()
            Program.FinishInstance = Nothing
        End If
        If Not Program.RolesBuilderInstance Is Nothing Then
            Program.RolesBuilderInstance.Close()
            Program.RolesBuilderInstance = Nothing
        End If
        If Not Program.LoginBuilderInstance Is Nothing Then
            Program.LoginBuilderInstance.Close()
            Program.LoginBuilderInstance = Nothing
        End If
        If Not Program.LookupBuilderInstance Is Nothing Then
            Program.LookupBuilderInstance.Close()
            Program.LookupBuilderInstance = Nothing
        End If
        If Not Program.LookupFinishInstance Is Nothing Then
            Program.LookupFinishInstance.Close()
            Program.LookupFinishInstance = Nothing
        End If
        If Not Program.ChildDataSourceInstance Is Nothing Then
            Program.ChildDataSourceInstance.Close()
            Program.ChildDataSourceInstance = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Picks the loader from the XML root element name: DataSource, Lookup or LoginDataSource. Any
    ''' other root changes nothing. The matching UtilityManager loader fills an Existing field. If
    ''' it returns Nothing the method stops; otherwise Connection takes the loaded connection and
    ''' the provider's group is shown and filled from it.
    ''' </summary>
    Private Sub LoadCommand(ByVal CommandPath)
        Dim XmlDocument As XmlDocument = New XmlDocument
        ' XmlDocument.Load throws on a missing or malformed file. The Existing Connection button
        ' reports this in a message box, while the path-taking constructor passes it on to its
        ' caller.
        XmlDocument.Load(CommandPath)

        If XmlDocument.DocumentElement.Name = "DataSource" Then

            ' Checked before the load is attempted, so the data entry option stays selected even
            ' when the loader returns Nothing.
            optDataEntry.Checked = True

            Dim DataSourceOb As New DataSourceManager
            ExistingDataSource = UtilityManager.LoadDataEntryDataSource(CommandPath, DataSourceOb)

            If ExistingDataSource Is Nothing Then
                Exit Sub
            Else
                ' Connection now takes the loaded settings, including values such as Provider that
                ' no control sets directly.
                Connection = ExistingDataSource.DLClass.Connection
                HideGroups()
                Select Case ExistingDataSource.DLClass.Connection.Provider
                    Case EnumerationManager.ProviderType.SQLServer
                        SqlServerGroup.Visible = True
                        ' Setting SelectedIndex from code does not raise SelectionChangeCommitted,
                        ' so the group is shown by hand. Provider comes from the loaded connection
                        ' instead.
                        cboDataSources.SelectedIndex = 0
                        cboSqlServers.Text = ExistingDataSource.DLClass.Connection.DataSource
                        cboDatabase.Text = ExistingDataSource.DLClass.Connection.Database
                        If ExistingDataSource.DLClass.Connection.Security = EnumerationManager.SecurityType.Integrated Then
                            optSSPI.Checked = True
                            optCustom.Checked = False
                            txtSQLServerPassword.Enabled = False
                            txtSQLServerUserName.Enabled = False
                        Else
                            optCustom.Checked = True
                            optSSPI.Checked = False
                            txtSQLServerPassword.Enabled = True
                            txtSQLServerUserName.Enabled = True
                            txtSQLServerUserName.Text = ExistingDataSource.DLClass.Connection.UserID
                            txtSQLServerPassword.Text = ExistingDataSource.DLClass.Connection.Password
                        End If
                        ' The stored timeout is assigned to a NumericUpDown, which throws when the
                        ' value lies outside its Minimum to Maximum range.
                        TimeoutUpDown.Value = ExistingDataSource.DLClass.Connection.ConnectionTimeout
                        ' Setting Attached raises its CheckedChanged handler, which swaps the
                        ' database combo for the attached-file box. For an attached connection the
                        ' stored Database holds the file path.
                        Attached.Checked = ExistingDataSource.DLClass.Connection.Attached
                        If ExistingDataSource.DLClass.Connection.Attached Then
                            txtAttachedDatabase.Visible = True
                            txtAttachedDatabase.Text = ExistingDataSource.DLClass.Connection.Database
                        End If
                    Case EnumerationManager.ProviderType.Oracle
                        OracleGroup.Visible = True
                        cboDataSources.SelectedIndex = 1
                        ' Oracle connections keep the name in Database, which fills the single
                        ' field ValidateOracleLogon uses for both DataSource and Database.
                        txtOracleDatabase.Text = ExistingDataSource.DLClass.Connection.Database
                        If ExistingDataSource.DLClass.Connection.Security = EnumerationManager.SecurityType.Integrated Then
                            txtOracleUsername.Enabled = False
                            txtOraclePassword.Enabled = False
                        Else
                            optOracleCustom.Checked = True
                            optOracleIntegrated.Checked = False
                            txtOracleUsername.Text = ExistingDataSource.DLClass.Connection.UserID
                            txtOraclePassword.Text = ExistingDataSource.DLClass.Connection.Password
                        End If
                    Case EnumerationManager.ProviderType.OLEDB
                        OleDbGroup.Visible = True
                        cboDataSources.SelectedIndex = 2
                        txtOracleDatabase.Text = ExistingDataSource.DLClass.Connection.Database
                        ' The OLEDB group is driven by the full string in OledbConnectionString,
                        ' the text ValidateOledbLogon requires.
                        txtOLEDBConnectionString.Text = ExistingDataSource.DLClass.Connection.OledbConnectionString
                    Case EnumerationManager.ProviderType.ODBC
                        OdbcGroup.Visible = True
                        cboDataSources.SelectedIndex = 3
                        ' ODBC and Access restore credentials unconditionally, matching their
                        ' Validate functions, which always copy them.
                        txtODBCDatabase.Text = ExistingDataSource.DLClass.Connection.Database
                        txtODBCUsername.Text = ExistingDataSource.DLClass.Connection.UserID
                        txtODBCPassword.Text = ExistingDataSource.DLClass.Connection.Password

                    Case EnumerationManager.ProviderType.Access
                        AccessGroup.Visible = True
                        cboDataSources.SelectedIndex = 4
                        txtAccessDatabase.Text = ExistingDataSource.DLClass.Connection.Database
                        txtAccessUsername.Text = ExistingDataSource.DLClass.Connection.UserID
                        txtAccessPassword.Text = ExistingDataSource.DLClass.Connection.Password
                End Select
            End If

        ElseIf XmlDocument.DocumentElement.Name = "Lookup" Then
            ' Lookup files follow the same steps as data entry. Here the lookup option is checked
            ' only after a successful load, so a failed load leaves the current option selected.
            Dim LookupDataSourceOb As New LPClassManager
            ExistingLookupDataSource = UtilityManager.LoadLookupDatasource(CommandPath, LookupDataSourceOb)
            If ExistingLookupDataSource Is Nothing Then
                Exit Sub
            Else
                optLookup.Checked = True
                Connection = ExistingLookupDataSource.LPClass.Connection
                HideGroups()
                Select Case ExistingLookupDataSource.LPClass.Connection.Provider
                    Case EnumerationManager.ProviderType.SQLServer
                        SqlServerGroup.Visible = True
                        cboDataSources.SelectedIndex = 0
                        cboDatabase.Text = ExistingLookupDataSource.LPClass.Connection.Database
                        cboSqlServers.Text = ExistingLookupDataSource.LPClass.Connection.DataSource
                        cboDatabase.Text = ExistingLookupDataSource.LPClass.Connection.Database
                        ' Unlike the data entry branch, the credential boxes are filled before
                        ' they are enabled; the order has no effect on the result.
                        If ExistingLookupDataSource.LPClass.Connection.Security = EnumerationManager.SecurityType.Integrated Then
                            optSSPI.Checked = True
                            optCustom.Checked = False
                            txtSQLServerPassword.Enabled = False
                            txtSQLServerUserName.Enabled = False
                        Else
                            optCustom.Checked = True
                            optSSPI.Checked = False
                            txtSQLServerUserName.Text = ExistingLookupDataSource.LPClass.Connection.UserID
                            txtSQLServerPassword.Text = ExistingLookupDataSource.LPClass.Connection.Password
                            txtSQLServerPassword.Enabled = True
                            txtSQLServerUserName.Enabled = True
                        End If
                        TimeoutUpDown.Value = ExistingLookupDataSource.LPClass.Connection.ConnectionTimeout
                        Attached.Checked = ExistingLookupDataSource.LPClass.Connection.Attached
                        If ExistingLookupDataSource.LPClass.Connection.Attached Then
                            txtAttachedDatabase.Visible = True
                            txtAttachedDatabase.Text = ExistingLookupDataSource.LPClass.Connection.Database
                        End If
                    Case EnumerationManager.ProviderType.Oracle
                        OracleGroup.Visible = True
                        cboDataSources.SelectedIndex = 1
                        txtOracleDatabase.Text = ExistingLookupDataSource.LPClass.Connection.Database
                        ' Here both Oracle option buttons are set explicitly, so their
                        ' CheckedChanged handlers also update the credential boxes.
                        If ExistingLookupDataSource.LPClass.Connection.Security = EnumerationManager.SecurityType.Integrated Then
                            optOracleIntegrated.Checked = True
                            optOracleCustom.Checked = False
                            txtOracleUsername.Enabled = False
                            txtOraclePassword.Enabled = False
                        Else
                            optOracleCustom.Checked = True
                            optOracleIntegrated.Checked = False
                            txtOracleUsername.Text = ExistingLookupDataSource.LPClass.Connection.UserID
                            txtOraclePassword.Text = ExistingLookupDataSource.LPClass.Connection.Password
                        End If
                    Case EnumerationManager.ProviderType.OLEDB
                        OleDbGroup.Visible = True
                        cboDataSources.SelectedIndex = 2
                        txtOracleDatabase.Text = ExistingLookupDataSource.LPClass.Connection.Database
                        txtOLEDBConnectionString.Text = ExistingLookupDataSource.LPClass.Connection.OledbConnectionString
                    Case EnumerationManager.ProviderType.ODBC
                        OdbcGroup.Visible = True
                        cboDataSources.SelectedIndex = 3
                        txtODBCDatabase.Text = ExistingLookupDataSource.LPClass.Connection.Database
                        txtODBCUsername.Text = ExistingLookupDataSource.LPClass.Connection.UserID
                        txtODBCPassword.Text = ExistingLookupDataSource.LPClass.Connection.Password
                    Case EnumerationManager.ProviderType.Access
                        AccessGroup.Visible = True
                        cboDataSources.SelectedIndex = 4
                        txtAccessDatabase.Text = ExistingLookupDataSource.LPClass.Connection.Database
                        txtAccessUsername.Text = ExistingLookupDataSource.LPClass.Connection.UserID
                        txtAccessPassword.Text = ExistingLookupDataSource.LPClass.Connection.Password
                End Select
            End If

        ElseIf XmlDocument.DocumentElement.Name = "LoginDataSource" Then

            ' Login files follow the same steps, filling ExistingLoginDataSource, which only this
            ' method and the clearing code touch.
            Dim DataSourceOb As New LoginDataSourceManager
            ExistingLoginDataSource = UtilityManager.LoadLoginDataSource(CommandPath, DataSourceOb)

            If ExistingLoginDataSource Is Nothing Then
                Exit Sub
            Else
                ' Checked only after a successful load; this selects the login branch for the next
                ' Next.
                optLogin.Checked = True
                Connection = ExistingLoginDataSource.DLClass.Connection
                HideGroups()
                Select Case ExistingLoginDataSource.DLClass.Connection.Provider
                    Case EnumerationManager.ProviderType.SQLServer
                        SqlServerGroup.Visible = True
                        cboDataSources.SelectedIndex = 0
                        cboDatabase.Text = ExistingLoginDataSource.DLClass.Connection.Database
                        cboSqlServers.Text = ExistingLoginDataSource.DLClass.Connection.DataSource
                        cboDatabase.Text = ExistingLoginDataSource.DLClass.Connection.Database
                        If ExistingLoginDataSource.DLClass.Connection.Security = EnumerationManager.SecurityType.Integrated Then
                            optSSPI.Checked = True
                            optCustom.Checked = False
                            txtSQLServerPassword.Enabled = False
                            txtSQLServerUserName.Enabled = False
                        Else
                            optCustom.Checked = True
                            optSSPI.Checked = False
                            txtSQLServerUserName.Text = ExistingLoginDataSource.DLClass.Connection.UserID
                            txtSQLServerPassword.Text = ExistingLoginDataSource.DLClass.Connection.Password
                            txtSQLServerPassword.Enabled = True
                            txtSQLServerUserName.Enabled = True
                        End If
                        TimeoutUpDown.Value = ExistingLoginDataSource.DLClass.Connection.ConnectionTimeout
                        Attached.Checked = ExistingLoginDataSource.DLClass.Connection.Attached
                        If ExistingLoginDataSource.DLClass.Connection.Attached Then
                            txtAttachedDatabase.Visible = True
                            txtAttachedDatabase.Text = ExistingLoginDataSource.DLClass.Connection.Database
                        End If
                    Case EnumerationManager.ProviderType.Oracle
                        OracleGroup.Visible = True
                        cboDataSources.SelectedIndex = 1
                        txtOracleDatabase.Text = ExistingLoginDataSource.DLClass.Connection.Database
                        If ExistingLoginDataSource.DLClass.Connection.Security = EnumerationManager.SecurityType.Integrated Then
                            optOracleIntegrated.Checked = True
                            optOracleCustom.Checked = False
                            txtOracleUsername.Enabled = False
                            txtOraclePassword.Enabled = False
                        Else
                            optOracleCustom.Checked = True
                            optOracleIntegrated.Checked = False
                            txtOracleUsername.Text = ExistingLoginDataSource.DLClass.Connection.UserID
                            txtOraclePassword.Text = ExistingLoginDataSource.DLClass.Connection.Password
                        End If
                    Case EnumerationManager.ProviderType.OLEDB
                        OleDbGroup.Visible = True
                        cboDataSources.SelectedIndex = 2
                        txtOracleDatabase.Text = ExistingLoginDataSource.DLClass.Connection.Database
                        txtOLEDBConnectionString.Text = ExistingLoginDataSource.DLClass.Connection.OledbConnectionString
                    Case EnumerationManager.ProviderType.ODBC
                        OdbcGroup.Visible = True
                        cboDataSources.SelectedIndex = 3
                        txtODBCDatabase.Text = ExistingLoginDataSource.DLClass.Connection.Database
                        txtODBCUsername.Text = ExistingLoginDataSource.DLClass.Connection.UserID
                        txtODBCPassword.Text = ExistingLoginDataSource.DLClass.Connection.Password
                    Case EnumerationManager.ProviderType.Access
                        AccessGroup.Visible = True
                        cboDataSources.SelectedIndex = 4
                        txtAccessDatabase.Text = ExistingLoginDataSource.DLClass.Connection.Database
                        txtAccessUsername.Text = ExistingLoginDataSource.DLClass.Connection.UserID
                        txtAccessPassword.Text = ExistingLoginDataSource.DLClass.Connection.Password
                End Select
            End If

        End If

    End Sub

    ''' <summary>
    ''' Used in data source mode to prefill the form from a saved data entry file in the project's
    ''' data entry directory. Only the first *.xml that Directory.GetFiles lists is read, and it is
    ''' applied only when its root is DataSource. Any exception is swallowed, so a missing directory
    ''' or bad file leaves the constructor's defaults in place.
    ''' </summary>
    Sub LoadConnection()

        Dim exists As String = String.Empty

        Try
            Dim ProjectDataEntryPath As String = UtilityManager.GetDataEntryDirectory(Program.ProjectName)
            Dim Files As String() = System.IO.Directory.GetFiles(ProjectDataEntryPath, "*.xml")

            If Not (Files Is Nothing) And Files.Length <> 0 Then
                ' The loop exists only to take the first entry; it exits after one pass.
                For Each File As String In Files
                    'Return first file found
                    exists = File
                    Exit For
                Next File
            End If

            ' No XML file found: keep the defaults and return. Finally still clears the Existing
            ' fields.
            If exists = String.Empty Then
                Exit Sub
            End If
            Dim XmlDocument As XmlDocument = New XmlDocument
            XmlDocument.Load(exists)

            ' A first file with a Lookup or LoginDataSource root is read but not applied; only
            ' data entry sources prefill the form here.
            If XmlDocument.DocumentElement.Name = "DataSource" Then

                optDataEntry.Checked = True

                Dim DataSourceOb As New DataSourceManager
                ' The loaded source sets Connection and the fields exactly as LoadCommand does for
                ' a DataSource file.
                ExistingDataSource = UtilityManager.LoadDataEntryDataSource(exists, DataSourceOb)

                If Not (ExistingDataSource Is Nothing) Then
                    Connection = ExistingDataSource.DLClass.Connection
                    HideGroups()
                    Select Case ExistingDataSource.DLClass.Connection.Provider
                        Case EnumerationManager.ProviderType.SQLServer
                            SqlServerGroup.Visible = True
                            cboDataSources.SelectedIndex = 0
                            cboSqlServers.Text = ExistingDataSource.DLClass.Connection.DataSource
                            cboDatabase.Text = ExistingDataSource.DLClass.Connection.Database
                            If ExistingDataSource.DLClass.Connection.Security = EnumerationManager.SecurityType.Integrated Then
                                optSSPI.Checked = True
                                optCustom.Checked = False
                                txtSQLServerPassword.Enabled = False
                                txtSQLServerUserName.Enabled = False
                            Else
                                optCustom.Checked = True
                                optSSPI.Checked = False
                                txtSQLServerPassword.Enabled = True
                                txtSQLServerUserName.Enabled = True
                                txtSQLServerUserName.Text = ExistingDataSource.DLClass.Connection.UserID
                                txtSQLServerPassword.Text = ExistingDataSource.DLClass.Connection.Password
                            End If
                            TimeoutUpDown.Value = ExistingDataSource.DLClass.Connection.ConnectionTimeout
                            Attached.Checked = ExistingDataSource.DLClass.Connection.Attached
                            If ExistingDataSource.DLClass.Connection.Attached Then
                                txtAttachedDatabase.Visible = True
                                txtAttachedDatabase.Text = ExistingDataSource.DLClass.Connection.Database
                            End If
                        Case EnumerationManager.ProviderType.Oracle
                            OracleGroup.Visible = True
                            cboDataSources.SelectedIndex = 1
                            txtOracleDatabase.Text = ExistingDataSource.DLClass.Connection.Database
                            If ExistingDataSource.DLClass.Connection.Security = EnumerationManager.SecurityType.Integrated Then
                                txtOracleUsername.Enabled = False
                                txtOraclePassword.Enabled = False
                            Else
                                optOracleCustom.Checked = True
                                optOracleIntegrated.Checked = False
                                txtOracleUsername.Text = ExistingDataSource.DLClass.Connection.UserID
                                txtOraclePassword.Text = ExistingDataSource.DLClass.Connection.Password
                            End If
                        Case EnumerationManager.ProviderType.OLEDB
                            OleDbGroup.Visible = True
                            cboDataSources.SelectedIndex = 2
                            txtOracleDatabase.Text = ExistingDataSource.DLClass.Connection.Database
                            txtOLEDBConnectionString.Text = ExistingDataSource.DLClass.Connection.OledbConnectionString
                        Case EnumerationManager.ProviderType.ODBC
                            OdbcGroup.Visible = True
                            cboDataSources.SelectedIndex = 3
                            txtODBCDatabase.Text = ExistingDataSource.DLClass.Connection.Database
                            txtODBCUsername.Text = ExistingDataSource.DLClass.Connection.UserID
                            txtODBCPassword.Text = ExistingDataSource.DLClass.Connection.Password

                        Case EnumerationManager.ProviderType.Access
                            AccessGroup.Visible = True
                            cboDataSources.SelectedIndex = 4
                            txtAccessDatabase.Text = ExistingDataSource.DLClass.Connection.Database
                            txtAccessUsername.Text = ExistingDataSource.DLClass.Connection.UserID
                            txtAccessPassword.Text = ExistingDataSource.DLClass.Connection.Password
                    End Select
                End If
            End If
        Catch ex As Exception
        Finally
            ' All three Existing fields are cleared on every exit, so this prefill supplies
            ' connection settings only and never makes Next skip the selection screens.
            ExistingDataSource = Nothing
            ExistingLoginDataSource = Nothing
            ExistingLookupDataSource = Nothing
        End Try

    End Sub


#End Region

End Class

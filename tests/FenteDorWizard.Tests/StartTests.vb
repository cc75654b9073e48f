Imports System.IO
Imports FenteDor.Wizard
Imports Microsoft.Win32
Imports Xunit

''' <summary>Program.Main: the trial gate, the first screen per wizard type, and its Next.</summary>
Public Class StartTests

    <Fact>
    Public Sub ExpiredTrialShowsTheNoticeAndNoWizardScreen()
        ' A trial key with no dates in the trial store counts as expired (start date unknown).
        Ui.Reset()
        ' Passing False means no exception when the key is absent; changing LocalMachine needs
        ' rights to write to that hive.
        Registry.LocalMachine.CreateSubKey("SOFTWARE").DeleteSubKeyTree("ITE", False)
        ' The key is created empty, and Close releases the handle before Main reads it.
        Registry.LocalMachine.CreateSubKey("SOFTWARE\TORVITOR").Close()
        Try
            Ui.Start(Program.WizardEnum.Datasource, "Gate")
            ' Only the evaluation notice appears, and no wizard screen is opened.
            Assert.Equal({"EvaluationForm"}, Ui.Shown.ToArray())
            Assert.True(Program.Expired)
            Assert.Null(Program.ConnectionBuilderInstance)
        Finally
            ' Finally removes the key and resets Expired so that later tests pass the gate
            ' whatever this one asserts.
            Registry.LocalMachine.CreateSubKey("SOFTWARE").DeleteSubKeyTree("TORVITOR", False)
            Program.Expired = False
        End Try
    End Sub

    <Theory>
    <InlineData(Program.WizardEnum.Datasource, "data source connection")>
    <InlineData(Program.WizardEnum.Project, "database to base your project on")>
    <InlineData(Program.WizardEnum.Table, "create the tables")>
    Public Sub MainPassesTheTrialGateAndShowsTheFirstScreen(ByVal type As Program.WizardEnum, ByVal header As String)
        ' Removing the trial store makes Main treat this as a first run.
        Registry.LocalMachine.CreateSubKey("SOFTWARE").DeleteSubKeyTree("ITE", False)
        Ui.Start(type, "Start" & type.ToString())
        ' A first run writes the trial dates and is not expired.
        Assert.NotNull(Registry.LocalMachine.OpenSubKey("SOFTWARE\ITE"))
        ' A first run shows no message before the first screen.
        Assert.Empty(Ui.Shown)
        Assert.Equal({"ConnectionBuilderForm"}, Ui.VisibleScreens().ToArray())
        Dim form = Program.ConnectionBuilderInstance
        Assert.Contains(header, form.lblMessage.Text)
        ' Each wizard type makes only its own control visible.
        Assert.Equal(type = Program.WizardEnum.Datasource, form.optDataEntry.Visible)
        Assert.Equal(type = Program.WizardEnum.Project, form.txtProjectName.Visible)
        Assert.Equal(type = Program.WizardEnum.Table, form.txtXSD.Visible)
        ' The evaluation copy is locked to the Northwind database on SQL Server or Access.
        Assert.Equal("(local)", form.cboSqlServers.Text)
        ' The database is fixed to Northwind and the ODBC group is disabled.
        Assert.Equal("Northwind", form.cboDatabase.Text)
        Assert.False(form.cboDatabase.Enabled)
        Assert.False(form.OdbcGroup.Enabled)
    End Sub

    <Theory>
    <InlineData("DataSource", "optDataEntry")>
    <InlineData("Lookup", "optLookup")>
    <InlineData("LoginDataSource", "optLogin")>
    Public Sub MainWithAPathFillsTheFirstScreenFromTheDefinition(ByVal root As String, ByVal typeOption As String)
        Dim file As String = Definitions.Write(root, "Reopened")
        Ui.Start(Program.WizardEnum.Datasource, "Reopen", file)
        Dim form = Program.ConnectionBuilderInstance
        ' The nested If gives the name of the ticked option, or "" when none is ticked.
        Dim checkedOption As String = If(form.optDataEntry.Checked, "optDataEntry", If(form.optLookup.Checked, "optLookup", If(form.optLogin.Checked, "optLogin", "")))
        Assert.Equal(typeOption, checkedOption)
        Assert.Equal("dbserver", form.cboSqlServers.Text)
        Assert.Equal("Northwind", form.cboDatabase.Text)
        Assert.True(form.optCustom.Checked)
        Assert.Equal("sa", form.txtSQLServerUserName.Text)
        ' NumericUpDown.Value is a Decimal, hence 7D, matching the timeout of 7 that
        ' Definitions.Connection wrote.
        Assert.Equal(7D, form.TimeoutUpDown.Value)
        ' Which of the three is set depends on the root; the test only requires at least one.
        Assert.True(form.ExistingDataSource IsNot Nothing OrElse form.ExistingLookupDataSource IsNot Nothing OrElse form.ExistingLoginDataSource IsNot Nothing)
    End Sub

    <Fact>
    Public Sub NextTestsTheConnectionAndShowsTheProviderError()
        Ui.Start(Program.WizardEnum.Datasource, "Next")
        Dim form = Program.ConnectionBuilderInstance
        ' A one-second timeout keeps the failed connection attempt short.
        Ui.Run(Sub() form.TimeoutUpDown.Value = 1)
        Dim shown = Ui.Click(form.btnNext)
        ' No SQL Server answers here: the SqlClient error is shown and the wizard stays put.
        Assert.Contains("SNI", Assert.Single(shown))
        Assert.Equal({"ConnectionBuilderForm"}, Ui.VisibleScreens().ToArray())
        Assert.Null(Program.SingleSelectionInstance)
    End Sub

    <Theory>
    <InlineData(EnumerationManager.ProviderType.Oracle, "Evaluation copy cannot be used with the Oracle")>
    <InlineData(EnumerationManager.ProviderType.OLEDB, "Evaluation copy cannot be used with the OLEDB")>
    <InlineData(EnumerationManager.ProviderType.ODBC, "Evaluation copy cannot be used with the ODBC")>
    Public Sub TheEvaluationCopyRefusesOtherProviders(ByVal provider As EnumerationManager.ProviderType, ByVal message As String)
        Ui.Start(Program.WizardEnum.Datasource, "Refuse")
        Dim form = Program.ConnectionBuilderInstance
        ' The provider is changed on the connection object, not through a control.
        form.Connection.Provider = provider
        ' The only message names the refused provider.
        Assert.Equal({message}, Ui.Click(form.btnNext).ToArray())
        Assert.Equal({"ConnectionBuilderForm"}, Ui.VisibleScreens().ToArray())
    End Sub

    <Fact>
    Public Sub MainShowsWhyADefinitionCannotBeOpened()
        Dim missing As String = Path.Combine(Path.GetTempPath(), "Missing-definition.xml")
        ' File.Delete does nothing when the file is absent, so the path certainly does not exist.
        File.Delete(missing)
        Ui.Start(Program.WizardEnum.Datasource, "Missing", missing)
        ' The single message names the file that could not be opened, and no screen stays visible.
        Assert.Contains("Missing-definition.xml", Assert.Single(Ui.Shown))
        Assert.Empty(Ui.VisibleScreens())
    End Sub

End Class

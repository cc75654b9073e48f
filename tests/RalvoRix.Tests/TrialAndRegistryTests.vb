Imports System.IO
Imports System.Threading
Imports Microsoft.Win32
Imports RalvoRix.Common
Imports RalvoRix.Security
Imports Xunit

''' <summary>
''' Mono keeps HKEY_LOCAL_MACHINE under MONO_REGISTRY_PATH (read once per process) and
''' HKEY_CURRENT_USER under ~/.mono/registry. This fixture points the first at a temp folder,
''' gives it the SOFTWARE key every Windows machine has, and removes what it made afterwards.
''' </summary>
Public NotInheritable Class RegistryStore
    Implements IDisposable

    Public ReadOnly MachineStore As String = Path.Combine(Path.GetTempPath(), "RalvoRix.Tests.registry." & Guid.NewGuid().ToString("N"))
    Private ReadOnly userStore As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), ".mono", "registry")
    Private ReadOnly userStoreExisted As Boolean = Directory.Exists(userStore)

    Public Sub New()
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", MachineStore)
        Registry.LocalMachine.CreateSubKey("SOFTWARE").Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(MachineStore, True)
        ' The user store goes only as far as it is empty, so keys another program put there stay.
        If Not userStoreExisted Then
            Try
                Directory.Delete(Path.Combine(userStore, "CurrentUser", "software"))
                Directory.Delete(Path.Combine(userStore, "CurrentUser"))
                File.Delete(Path.Combine(userStore, "last-btime"))
                Directory.Delete(userStore)
                Directory.Delete(Path.GetDirectoryName(userStore))
            Catch ex As IOException
            End Try
        End If
    End Sub
End Class

''' <summary>
''' The registry helpers, the trial check and WinClient.Startup.Main.
''' </summary>
Public Class TrialAndRegistryTests
    Inherits TestBase
    Implements IClassFixture(Of RegistryStore)

    Private ReadOnly Store As RegistryStore

    Public Sub New(ByVal store As RegistryStore)
        Me.Store = store
    End Sub

    <Fact>
    Public Sub RegistryReadsAndWritesUserAndMachineKeys()
        Dim userKey As String = "Software\RalvoRixTests" & Guid.NewGuid().ToString("N")
        Try
            RegistryService.CreateSubKey(userKey, "Colour", "blue", Errors)
            Assert.Equal("blue", RegistryService.GetSubKeyValue(userKey, "Colour", Errors))
            Assert.NotNull(RegistryService.OpenSubKey(userKey, Errors))
            Assert.Equal(0, Errors.Count)
            ' A missing key is reported.
            Assert.Null(RegistryService.GetSubKeyValue(userKey & "\Missing", "Colour", Errors))
            Assert.Equal(1, Errors.Count)
        Finally
            Registry.CurrentUser.DeleteSubKeyTree(userKey)
        End Try
        Using key As RegistryKey = Registry.LocalMachine.CreateSubKey("SOFTWARE\RalvoRixTests")
            key.SetValue("Edition", "Test")
        End Using
        Assert.Equal("Test", RegistryService.GetLocalMachineSubKeyValue("SOFTWARE\RalvoRixTests", "Edition", Errors))
        Assert.NotNull(RegistryService.OpenLocalMachineSubKey("SOFTWARE", "RalvoRixTests", Errors))
        Assert.True(Directory.Exists(Path.Combine(Store.MachineStore, "LocalMachine", "software", "ralvorixtests")))
    End Sub

    <Fact>
    Public Sub TrialCheckStartsTheTrialAndReportsExpiryAfter15Days()
        Try
            ' First use: the start date is written and the copy is not expired.
            Assert.False(CommonService.HasExpired())
            Assert.Equal(Date.Today, RegistryService.GetRalvoRixStartDate("ITE", Errors))
            Assert.False(CommonService.HasExpired())

            ' Twenty days after the start the check reports the copy expired.
            Dim crypto As New CryptoService("CRYPTO_KEY_PLACEHOLDER", Errors)
            Using key As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\ITE", True)
                key.SetValue("X1", crypto.Encrypt(Date.Today.AddDays(-20).ToShortDateString(), True, Errors))
            End Using
            Assert.True(CommonService.HasExpired())
            Assert.True(CommonService.Expired)
            Assert.True(Errors.Count = 0, Messages())
        Finally
            CommonService.Expired = False
        End Try
    End Sub

    <Fact>
    Public Sub StartupMainShowsNoNoticeAsShipped()
        ' The evaluation flag is False as shipped, so Main returns at once without the modal notice.
        Dim main As New Thread(AddressOf RalvoRix.WinClient.Startup.Main)
        main.SetApartmentState(ApartmentState.STA)
        main.Start()
        Assert.True(main.Join(10000))
        Assert.False(CommonService.IsEvaluation())
    End Sub
End Class

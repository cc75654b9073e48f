Imports System.Windows.Forms

''' <summary>
''' Does the host's part for the add-in (FenteDorAddin): starts the Visual Studio stand-in, loads
''' the add-in through Connect.OnConnection (which places its commands and shows the FenteDor
''' Explorer), and runs the message loop until the host's window is closed.
''' </summary>
Module Program
    <STAThread()>
    Sub Main()
        Dim Host As New EnvDTE80.DTE2
        Host.MainWindow.Visible = True
        Dim Addin As New FenteDorAddin.Connect
        Addin.OnConnection(Host, Extensibility.ext_ConnectMode.ext_cm_Startup, New EnvDTE.AddIn("FenteDorAddin.Connect", Addin), Nothing)
        Application.Run()
        Addin.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, Nothing)
    End Sub
End Module

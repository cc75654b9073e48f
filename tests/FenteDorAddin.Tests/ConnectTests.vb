Imports EnvDTE
Imports Microsoft.VisualStudio.CommandBars

''' <summary>The add-in's start in the host: its commands and its tool window.</summary>
Public Class ConnectTests

    <Fact>
    Public Sub LoadingPlacesBothCommandsAndShowsTheExplorer()
        Using Host As New AddinHost
            Dim Bars As CommandBars = CType(Host.Dte.CommandBars, CommandBars)
            ' Command bar controls are numbered from 1, so the FenteDor entry must be the first
            ' item of the Tools popup.
            Assert.Equal("FenteDor", CType(Bars("MenuBar").Controls("Tools"), CommandBarPopup).CommandBar.Controls(1).Caption)
            For Each Bar As String In New String() {"Standard", "Project", "Solution"}
                ' Indexing by Controls.Count picks the last control, so on each of these three
                ' bars the FenteDor button must come after everything already there.
                Assert.Equal("FenteDor", Bars(Bar).Controls(Bars(Bar).Controls.Count).Caption)
            Next
            Assert.Equal("Re-Generate", Bars("Code Window").Controls(1).Caption)
            Assert.True(Host.Explorer.Visible)
            Assert.Equal(New String() {"Projects", "Templates"}, Host.Tree.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub FenteDorCommandShowsTheExplorerAndQueryStatusEnablesItsTwoCommands()
        Using Host As New AddinHost
            For Each Name As String In New String() {"FenteDorAddin.Connect.FenteDorMainMenu", "FenteDorAddin.Connect.FenteDorWindowMenu", "Other.Command"}
                ' Status starts as Enabled so the check can tell that QueryStatus wrote to it; the
                ' unknown name must come back Unsupported, not keep the starting value.
                Dim Status As vsCommandStatus = vsCommandStatus.vsCommandStatusEnabled
                Host.Addin.QueryStatus(Name, vsCommandStatusTextWanted.vsCommandStatusTextWantedNone, Status, Nothing)
                Assert.Equal(If(Name.StartsWith("Other"), vsCommandStatus.vsCommandStatusUnsupported, vsCommandStatus.vsCommandStatusEnabled Or vsCommandStatus.vsCommandStatusSupported), Status)
            Next
            ' The window is closed first, so the Visible check below can only pass if the command
            ' shows it again.
            Host.Explorer.FindForm().Close()
            Host.Dte.ExecuteCommand("FenteDorAddin.Connect.FenteDorMainMenu")
            Assert.True(Host.Explorer.FindForm().Visible)
        End Using
    End Sub
End Class

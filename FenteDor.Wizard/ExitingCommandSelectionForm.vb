''' <summary>
''' Dialog that fills a tree with the commands loaded for the current project and, when the user
''' confirms a node, puts that node's Tag in CommandPath and sets DialogResult to OK. Callers should
''' read CommandPath only after an OK result.
''' </summary>
Public Class ExitingCommandSelectionForm

    Friend CommandPath As String
    ''' <summary>
    ''' Read once when the form is created, so a later change to Program.ProjectName does not affect
    ''' this dialog.
    ''' </summary>
    Private ProjectName As String = FenteDor.Wizard.Program.ProjectName

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If tvwCommands.SelectedNode Is Nothing Then MessageBox.Show("A command must selected") : Exit Sub
        ' Tag is an Object converted to String; a node with no Tag yields Nothing.
        CommandPath = tvwCommands.SelectedNode.Tag
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ExitingCommandSelectionForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Try
            UtilityManager.LoadDataEntryDataSources(Me.tvwCommands, ProjectName)
        Catch ex As Exception
            ' A load failure only shows the message, and the dialog stays open with whatever the
            ' tree holds.
            MessageBox.Show(ex.Message())
        End Try

    End Sub

    Private Sub tvwCommands_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvwCommands.DoubleClick
        ' Unlike OK, a double-click with no selection is silently ignored.
        If tvwCommands.SelectedNode Is Nothing Then Exit Sub
        CommandPath = tvwCommands.SelectedNode.Tag
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class

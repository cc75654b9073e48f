' Lets the user pick business, data, Windows and web layer projects from the open solution. On
' load, ListProjects fills all four combo boxes from the automation object's solution. OK requires
' a business and a data layer choice before closing with DialogResult.OK.
Imports EnvDTE80
Imports EnvDTE
Public Class ProjectDialog

    Private Sub ListProjects()
        Dim project As Project
        Dim solution As Solution2
        solution = GlobalModule.ApplicationObject.Solution
		' Each list starts with "None" at index 0, so real projects occupy index 1 onward.
		cboBLProject.Items.Add("None")
		cbDLProject.Items.Add("None")
		cboWinProject.Items.Add("None")
		cboWebProject.Items.Add("None")
		For Each project In solution.Projects
            cboBLProject.Items.Add(project.Name)
			cbDLProject.Items.Add(project.Name)
			cboWinProject.Items.Add(project.Name)
			cboWebProject.Items.Add(project.Name)
            ' Index 0 is selected only inside the loop, so a solution with no projects leaves
            ' nothing selected and OK rejects the dialog.
            cboBLProject.SelectedIndex = 0
            cbDLProject.SelectedIndex = 0
            cboWinProject.SelectedIndex = 0
            cboWebProject.SelectedIndex = 0
        Next
    End Sub

    Private Sub CommadProjectDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' Any exception is swallowed, leaving the lists as far as they were filled.
            ListProjects()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' "None" is a real item, so it passes this check.
        If cboBLProject.SelectedItem Is Nothing Then
            MessageBox.Show("A business layer project must be selected")
            cboBLProject.Focus()
            Return
        End If
        If cbDLProject.SelectedItem Is Nothing Then
            MessageBox.Show("A data layer project must be selected")
            cbDLProject.Focus()
            Return
        End If
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class

Public Class WinApplicationForm

    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Try
            ' /// If the solutoin details is valid

            If ValidateSoltution() Then
                ' Checked Custom means custom login, otherwise Windows login; it is recorded
                ' before the data source step opens.
                GlobalModule.ApplicationTypeFormInstance.WinCustom = optWinCustom.Checked
                Me.Hide()
                ' /// Hide this form and show the next form
                If GlobalModule.DataSourceFormInstance Is Nothing Then
                    ' The data source form is created once and reused, so its entries survive
                    ' going back and forward.
                    GlobalModule.DataSourceFormInstance = New DataSourcesForm()
                End If
                GlobalModule.DataSourceFormInstance.TopMost = True
                '' /// Show the next form
                GlobalModule.DataSourceFormInstance.Show()
            End If
        Catch ex As Exception
            Me.Show()
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            ' /// Confirm the user if he wants to cancel the operation
            Try
                If MessageBox.Show("Are you sure you want to cancel?", "Cancel", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    ' /// Close the complete application form
                    GlobalModule.ApplicationTypeFormInstance.Close()
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Checks path, then solution name, then project name, and stops at the first empty field with
    ''' a message and focus on it. Path and solution name are saved to GlobalModule as each passes,
    ''' so a later failure still leaves them set; the project name is not stored here.
    ''' </summary>
    Public Function ValidateSoltution() As Boolean
        ' /// Check if the solution path field is not empty
        If txtSolutionPath.Text = String.Empty Then
            ' /// Show an error message that the solution path is required 
            MessageBox.Show("Solution path required")
            txtSolutionPath.Focus()
            Return False
        End If
        ' /// check if the solution path is not empty
        GlobalModule.SolutionPath = txtSolutionPath.Text
        ' /// Check if the solution name is not empty
        If txtSolutionName.Text = String.Empty Then
            ' /// Show an error message that the solution name is required
            MessageBox.Show("Solution name required")
            txtSolutionName.Focus()
            Return False
        End If
        GlobalModule.SolutionName = txtSolutionName.Text
        ' /// Check if the project name is not empty
        If txtWinName.Text = String.Empty Then
            ' /// Show an error message that the project name is required
            MessageBox.Show("Project name required")
            txtWinName.Focus()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Hiding rather than closing keeps the values entered on this page.
    ''' </summary>
    Private Sub btnPrevious_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        Try
            ' /// Hide this form and go back to the application type form
            Me.Hide()
            ' /// Show the application type form
            GlobalModule.ApplicationTypeFormInstance.Show()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnSolution_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSolution.Click
        Dim LocalDialogResult As DialogResult = BrowsePath.ShowDialog()
        ' /// If user selects a path, then display it in the textbox
        If LocalDialogResult = DialogResult.OK And BrowsePath.SelectedPath <> String.Empty Then
            txtSolutionPath.Text = BrowsePath.SelectedPath
        End If

    End Sub

    Private Sub WinApplicationForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            optWinCustom.Enabled = True
        Catch ex As Exception
        End Try
    End Sub
End Class

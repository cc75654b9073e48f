' A wizard step collects a solution path, solution name, web location and project name. Next
' validates these fields, stores the custom-web choice on ApplicationTypeFormInstance, hides this
' form and shows the data sources step. Previous hides this form and reshows
' ApplicationTypeFormInstance. Cancel closes ApplicationTypeFormInstance only after the user
' confirms.
Imports EnvDTE
Imports System.Windows.Forms

Public Class WebApplicationForm

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Try
            ' Validation shows its own message and focuses the offending box, so a False result
            ' just leaves this form open for correction.
            If ValidateSoltution() Then
                ApplicationTypeFormInstance.WebCustom = optWebCustom.Checked
                Me.Hide()

                ' The data sources form is created on first use and reused on later Next clicks
                ' rather than rebuilt.
                If DataSourceFormInstance Is Nothing Then
                    DataSourceFormInstance = New DataSourcesForm
                End If
                DataSourceFormInstance.TopMost = True
                DataSourceFormInstance.Show()
            End If
        Catch ex As Exception
            ' If anything fails after Hide, this form is shown again so the wizard is not left
            ' without a visible window.
            Me.Show()
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Try
                ' Answering No leaves every wizard form as it is.
                If MessageBox.Show("Are you sure you want to cancel?", "Cancel", _
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question) = _
                            Windows.Forms.DialogResult.Yes Then
                    ApplicationTypeFormInstance.Close()
                End If
            Catch ex As Exception

            End Try
        Catch ex As Exception
        End Try


    End Sub
    ''' <summary>
    ''' Fields are checked in order and the first empty one stops the check. Path and name go into
    ''' the shared fields as each passes, so a later failure can leave them set. Web location and
    ''' project name are only checked, never stored.
    ''' </summary>
    Public Function ValidateSoltution() As Boolean
        If txtSolutionPath.Text = String.Empty Then
            MessageBox.Show("Solution path required")
            Me.txtSolutionPath.Focus()
            Return False
        End If
        SolutionPath = txtSolutionPath.Text

        If txtSolutionName.Text = String.Empty Then
            MessageBox.Show("Solution name required")
            Me.txtSolutionName.Focus()
            Return False
        End If
        SolutionName = txtSolutionName.Text

        If txtWebLocation.Text = String.Empty Then
            MessageBox.Show("Web locationt name required")
            Me.txtWebLocation.Focus()
            Return False
        End If
        If txtWebName.Text = String.Empty Then
            MessageBox.Show("Project name required")
            Me.txtWebName.Focus()
            Return False
        End If
        Return True
    End Function
    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        Try
            Me.Hide()
            ApplicationTypeFormInstance.Show()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnSolution_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSolution.Click
        Dim result As DialogResult = BrowsePath.ShowDialog()
        ' A cancelled dialog or an empty selection leaves the current path text unchanged.
        If (result = System.Windows.Forms.DialogResult.OK And BrowsePath.SelectedPath <> String.Empty) Then
            txtSolutionPath.Text = BrowsePath.SelectedPath
        End If
    End Sub

    Private Sub WebApplicationForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            optWebCustom.Enabled = True
        Catch ex As Exception

        End Try
    End Sub
End Class

''' <summary>
''' Second step of a wizard that collects a solution folder, solution name, and data access and
''' business layer project names. Next validates these fields and copies the two custom-option
''' checkboxes onto the shared application-type form. It then hides this form and shows the data
''' sources form, creating it on first use. Previous hides this form and returns to the
''' application-type form. Closing this form also closes the data sources form and clears both
''' shared instance variables, so the next use of the wizard starts fresh.
''' </summary>
Public Class SolutionForm

    Private Sub SolutionForm_FormClosing(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.FormClosingEventArgs) _
    Handles Me.FormClosing

        ' Close the later wizard step before this form's shared reference is cleared, so no hidden
        ' data sources form is left behind.
        Me.CloseForms()
        'Reset the global form declaration
        SolutionFormInstance = Nothing

    End Sub

    Private Sub SolutionForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.optWinCustom.Enabled = True
            Me.optWebCustom.Enabled = True
        Catch ex As Exception

        End Try
    End Sub

    Private Sub bntCacel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnSolution_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSolution.Click

        Dim Result As DialogResult
        Result = BrowsePath.ShowDialog
        ' Cancelling the folder dialog, or getting an empty selection, leaves any earlier path
        ' unchanged.
        If Result = DialogResult.OK And BrowsePath.SelectedPath <> String.Empty Then
            Me.txtSolutionPath.Text = BrowsePath.SelectedPath
        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            If MessageBox.Show("Are you sure you want to cancel?", "Cancel", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                Me.Close()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click

        Try

            If Me.ValidateSoltution Then

                ' A missing application-type form raises an exception here, which the handler
                ' below reports.
                ApplicationTypeFormInstance.WebCustom = optWebCustom.Checked
                ApplicationTypeFormInstance.WinCustom = optWinCustom.Checked
                Me.Hide()
                ' An existing data sources form is reused, so values entered there survive going
                ' back and forward.
                If DataSourceFormInstance Is Nothing Then
                    DataSourceFormInstance = New DataSourcesForm()
                End If
                DataSourceFormInstance.TopMost = True
                DataSourceFormInstance.Show()
            End If

        Catch ex As Exception
            ' Hide may already have run, so re-show this form before reporting the error.
            Me.Show()
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click

        Try

            Me.Hide()
            ApplicationTypeFormInstance.Show()

        Catch ex As Exception

        End Try


    End Sub

    Public Function ValidateSoltution() As Boolean

        ' Checks run in order and stop at the first empty field, focusing it. Text made only of
        ' spaces is not empty and passes.
        If Me.txtSolutionPath.Text = String.Empty Then
            MessageBox.Show("Solution path required")
            txtSolutionPath.Focus()
            Return False
        End If

        If Me.txtSolutionName.Text = String.Empty Then
            MessageBox.Show("Solution name required")
            txtSolutionName.Focus()
            Return False
        End If

        If Me.txtDLName.Text = String.Empty Then
            MessageBox.Show("Data access project name required")
            txtDLName.Focus()
            Return False
        End If

        If Me.txtBLName.Text = String.Empty Then
            MessageBox.Show("Business layer project name required")
            txtBLName.Focus()
            Return False
        End If

        Return True

    End Function

    Public Sub CloseForms()


        If DataSourceFormInstance IsNot Nothing Then
            DataSourceFormInstance.Close()
            ' Clearing the reference makes the next Next click build a new data sources form.
            DataSourceFormInstance = Nothing
        End If
 
    End Sub

End Class

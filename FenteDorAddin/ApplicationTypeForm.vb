''' <summary>
''' Drives the first step of a wizard in which the user chooses a language and an application type.
''' btnNext records both choices, sets the shared FileExt and ProjExt values, hides this form and
''' shows one of three follow-on forms. Those forms are kept in the instance variables and reused.
''' Closing this form closes each of them and clears the variables.
''' </summary>
Public Class ApplicationTypeForm
    Public AppType As Enumeration.ApplicationEnum
    Public Language As Enumeration.LanguageEnum
    Public WinCustom As Boolean = False
    Public WebCustom As Boolean = False

    ''' <summary>
    ''' Closes each follow-on form that exists and sets its variable to Nothing, so btnNext builds a
    ''' new form next time instead of reusing a closed one.
    ''' </summary>
    Public Sub CloseForms()
        If (DataSourceFormInstance IsNot Nothing) Then
            DataSourceFormInstance.Close()
            DataSourceFormInstance = Nothing
        End If

        If (WebApplicationFormInstance IsNot Nothing) Then
            WebApplicationFormInstance.Close()
            WebApplicationFormInstance = Nothing
        End If

        If (WinApplicationFormInstance IsNot Nothing) Then
            WinApplicationFormInstance.Close()
            WinApplicationFormInstance = Nothing
        End If

        If (SolutionFormInstance IsNot Nothing) Then
            SolutionFormInstance.Close()
            SolutionFormInstance = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Any exception from closing the other forms is ignored, and this form still closes.
    ''' </summary>
    Private Sub ApplicationTypeForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            CloseForms()
            SolutionFormInstance = Nothing

        Catch ex As Exception
        End Try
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

            ' Index 0 selects Visual Basic. Any other index, including -1 when nothing is
            ' selected, selects C#.
            If cboLanguage.SelectedIndex = 0 Then
                Me.Language = Enumeration.LanguageEnum.VisualBasic
                FileExt = ".vb"
                ProjExt = "VisualBasic"
            Else
                Me.Language = Enumeration.LanguageEnum.CSharp
                ProjExt = "CSharp"
                FileExt = ".cs"
            End If

            ' When neither optWeb nor optWin is checked, AppType defaults to Tier.
            If optWeb.Checked Then
                AppType = Enumeration.ApplicationEnum.Web
            ElseIf optWin.Checked Then
                AppType = Enumeration.ApplicationEnum.Win
            Else
                AppType = Enumeration.ApplicationEnum.Tier
            End If

            ' The form is hidden rather than closed, so its FormClosing handler does not run and
            ' close the form about to be shown.
            Me.Hide()

            If optWeb.Checked Then
                ' A new form is created only on first use or after CloseForms has cleared the
                ' variable.
                If WebApplicationFormInstance Is Nothing Then
                    WebApplicationFormInstance = New WebApplicationForm
                End If

                WebApplicationFormInstance.TopMost = True
                WebApplicationFormInstance.Show()
            ElseIf optWin.Checked Then
                If WinApplicationFormInstance Is Nothing Then
                    WinApplicationFormInstance = New WinApplicationForm
                End If

                WinApplicationFormInstance.TopMost = True
                WinApplicationFormInstance.Show()
            ElseIf optTier.Checked Then
                If SolutionFormInstance Is Nothing Then
                    SolutionFormInstance = New SolutionForm
                End If

                SolutionFormInstance.TopMost = True
                SolutionFormInstance.Show()
            End If

        Catch ex As Exception
            ' On any failure this form is shown again, so the user is not left with no visible
            ' window.
            Me.Show()
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub ApplicationTypeForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Selects the first entry by default, which btnNext maps to Visual Basic.
            cboLanguage.SelectedIndex = 0               '言語
        Catch ex As Exception
        End Try
    End Sub
End Class

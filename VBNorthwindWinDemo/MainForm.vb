' Main MDI window of the application: on load it shows a login dialog modally and exits unless the
' user confirms, then its menu opens search forms as child windows, starts external programs by
' executable name and arranges the open children. Every handler that can fail sends its exception
' to PublishException, tagged with this class's name and the handler's name, so errors are
' reported rather than crashing the form.
Imports FenteDor.Services
Public Class MainForm

    ''' <summary>
    ''' Recorded as "ClassName" with every published exception so reports can be traced back to this
    ''' form.
    ''' </summary>
    Private Const CLASS_NAME As String = "MainForm"

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim methodName As String = "MainForm_Load"
        Dim loginDialog As LoginForm
        Dim formResult As DialogResult

        ' Created before the Try so the Finally block can always dispose it, whether the login
        ' succeeds, is cancelled or throws.
        loginDialog = New LoginForm

        Try
            formResult = loginDialog.ShowDialog()

            ' Any result other than OK, such as Cancel or closing the dialog, ends the
            ' application, so no menu can be reached without a confirmed login.
            If formResult <> Windows.Forms.DialogResult.OK Then

                Application.Exit()

            End If
        Catch ex As Exception

            PublishException(ex, methodName)

        Finally

            ' Runs even after Application.Exit, so the dialog's resources are released on every
            ' path.
            loginDialog.Dispose()

        End Try

    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click

        Me.Close()

    End Sub

    Private Sub mnuCustomers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCustomers.Click

        Dim methodName As String = "mnuCustomers_Click"

        Try

            ' Uses the form's default instance, so repeated clicks show the same search window
            ' again instead of opening another copy inside this parent.
            CustomersSearchForm.MdiParent = Me
            CustomersSearchForm.Show()

        Catch ex As Exception

            PublishException(ex, methodName)

        End Try

    End Sub

    Private Sub mnuProducts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuProducts.Click

        Dim methodName As String = "mnuProducts_Click"

        Try

            ProductsSearchForm.MdiParent = Me
            ProductsSearchForm.Show()

        Catch ex As Exception

            PublishException(ex, methodName)

        End Try

    End Sub

    Private Sub mnuOrders_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOrders.Click

        Dim methodName As String = "mnuOrders_Click"

        Try

            OrdersSearchForm.MdiParent = Me
            OrdersSearchForm.Show()

        Catch ex As Exception

            PublishException(ex, methodName)

        End Try

    End Sub

    Private Sub mnuNotepad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNotepad.Click

        Dim methodName As String = "mnuNotepad_Click"
        Try

            ' Only the executable name is given, so Windows resolves the path; if it cannot be
            ' found or started, the exception is caught and reported here.
            Process.Start("Notepad.exe")

        Catch ex As Exception

            PublishException(ex, methodName)

        End Try

    End Sub

    Private Sub mnuCalculator_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCalculator.Click


        Dim methodName As String = "mnuCalculator_Click"
        Try

            Process.Start("Calc.exe")

        Catch ex As Exception

            PublishException(ex, methodName)

        End Try

    End Sub

    Private Sub mnuWord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuWord.Click

        Dim methodName As String = "mnuWord_Click"

        Try

            Process.Start("WinWord.exe")

        Catch ex As Exception

            PublishException(ex, methodName)

        End Try

    End Sub

    Private Sub mnuExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExcel.Click

        Dim methodName As String = "mnuExcel_Click"

        Try
            Process.Start("Excel.exe")

        Catch ex As Exception

            PublishException(ex, methodName)

        End Try

    End Sub

    Private Sub mnuOutlook_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOutlook.Click

        Dim methodName As String = "mnuOutlook_Click"

        Try

            Process.Start("Outlook.exe")

        Catch ex As Exception

            PublishException(ex, methodName)

        End Try

    End Sub

    Private Sub mnuCascade_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCascade.Click

        ' Rearranges only the child windows currently open inside this form; with none open
        ' nothing changes.
        LayoutMdi(MdiLayout.Cascade)

    End Sub

    Private Sub mnuTileHorizontal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTileHorizontal.Click

        LayoutMdi(MdiLayout.TileHorizontal)

    End Sub

    Private Sub mnuTileVertical_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTileVertical.Click

        LayoutMdi(MdiLayout.TileVertical)

    End Sub

    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click

    End Sub

    Private Sub mnuContent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuContent.Click

    End Sub

    ''' <summary>
    ''' Shared error sink for all handlers; it adds the class and method names as extra details,
    ''' shows the error with this form as the first argument, then publishes it.
    ''' </summary>
    Private Sub PublishException(ByVal ex As Exception, ByVal MethodName As String)

        ' Any failure while reporting is swallowed so that error handling itself can never throw
        ' back into an event handler.
        Try

            Dim additionInfo As New System.Collections.Specialized.NameValueCollection

            additionInfo.Add("ClassName", CLASS_NAME)
            additionInfo.Add("MethodName", MethodName)

            ExceptionPublisher.Display(Me, "Exception Display", ex, additionInfo)
            ExceptionPublisher.Publish(ex, additionInfo)

        Catch

            'do nothing, don't allow application crash

        End Try

    End Sub

End Class

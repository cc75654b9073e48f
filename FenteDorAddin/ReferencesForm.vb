''' <summary>
''' Wizard step where the user builds four reference lists, one per project kind (Win, Web, BL, DL),
''' from DLL files or web reference entries. Load stores each list box in the Tag of its add,
''' add-web and remove buttons. The shared handlers then find their target list from the clicked
''' button's Tag, or, for context-menu items, from the control that opened the menu. Previous and
''' Next hide this form and show the shared neighbouring wizard form instances.
''' </summary>
Public Class ReferencesForm

    Inherits FenteDor.Wizard.WizardTemplate

    ' Flags to verify what type of projects are present
    Dim IsWin As Boolean = False
    Dim IsWeb As Boolean = False
    Dim IsBL As Boolean = False
    Dim IsDL As Boolean = False

    ' Reference to each type of project
    Dim WinProj As EnvDTE.Project
    Dim WebProj As EnvDTE.Project
    Dim BLProj As EnvDTE.Project
    Dim DLProj As EnvDTE.Project


    Private Sub bntFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bntFinish.Click

    End Sub

    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        ' Any exception while switching forms is caught and ignored.
        Try
            Me.Hide()
            SolutionFormInstance.Show()
        Catch ex As Exception

        End Try


    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Closing is left to the solution form's CloseForms.
        SolutionFormInstance.CloseForms()
    End Sub


    Private Sub ReferencesForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Each Tag holds the list box that the shared Add, AddWeb and Remove handlers should edit.
        ' This must be set before any of these buttons is clicked, which Load ensures.
        btnAddWinReference.Tag = lstWinReferences
        btnAddWinWebReference.Tag = lstWinReferences
        btnRemoveWinReference.Tag = lstWinReferences

        btnAddWebReference.Tag = lstWebReferences
        btnAddWebWebReference.Tag = lstWebReferences
        btnRemoveWebReference.Tag = lstWebReferences

        btnAddBLReference.Tag = lstBLReferences
        btnAddBLWebReference.Tag = lstBLReferences
        btnRemoveBLReference.Tag = lstBLReferences

        btnAddDLReference.Tag = lstDLReferences
        btnAddDLWebReference.Tag = lstDLReferences
        btnRemoveDLReference.Tag = lstDLReferences


    End Sub

    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNext.Click
        Try
            Me.Hide()
            ' The next form is created only on the first Next click. Later clicks reuse that
            ' instance, so its entries survive moving back and forth.
            If DataSourceFormInstance Is Nothing Then
                DataSourceFormInstance = New DataSourcesForm
            End If
            DataSourceFormInstance.TopMost = True
            DataSourceFormInstance.Show()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub AddReference(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddWinReference.Click, btnAddBLReference.Click, btnAddWebReference.Click, btnAddDLReference.Click, mnuAddReference.Click
        Try

            ' Set Filters to DLLs
            dlgOpen.FileName = String.Empty
            dlgOpen.Filter = "DLLs (*.DLL)|*.DLL|All files (*.*)|*.*"
            dlgOpen.Multiselect = True
            ' If the user cancels, the list is left unchanged.
            Dim rslt As DialogResult = dlgOpen.ShowDialog()
            If rslt = DialogResult.OK Then
                Dim Ref As String
                Dim names As String() = dlgOpen.FileNames
                Dim lst As ListBox
                ' A button carries its list in Tag, so btnAddBLReference adds to lstBLReferences.
                ' Any other sender is a menu item, so the list is whichever control opened
                ' ReferencesContextMenu.
                If TypeOf (sender) Is Button Then
                    Dim btn As Button = CType(sender, Button)
                    lst = btn.Tag
                Else
                    lst = ReferencesContextMenu.SourceControl
                End If
                ' Each chosen file is added as its full path, and duplicates are not filtered.
                For Each Ref In names
                    lst.Items.Add(Ref)
                Next
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub RemoveReference(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemoveWinReference.Click, btnRemoveBLReference.Click, btnRemoveDLReference.Click, btnRemoveWebReference.Click, mnuRemoveReference.Click
        Try
            Dim lst As ListBox
            If TypeOf (sender) Is Button Then
                Dim btn As Button = CType(sender, Button)
                lst = btn.Tag
            Else
                lst = ReferencesContextMenu.SourceControl
            End If

            ' Only SelectedItem is removed, which is the first selected entry if several are
            ' selected.
            lst.Items.Remove(lst.SelectedItem)

        Catch ex As Exception

        End Try

    End Sub

    Private Sub AddWebReference(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddWinWebReference.Click, btnAddBLWebReference.Click, btnAddWebWebReference.Click, btnAddDLWebReference.Click, mnuAddWebReference.Click
        Dim dlg As New WebReferenceDialog
        Try
            ' TopMost is turned off so the modal dialog is not covered by this form. The Finally
            ' block restores it even if an error occurs.
            Me.TopMost = False
            Dim lst As ListBox
            Dim rt As DialogResult = dlg.ShowDialog
            dlg.Owner = Me
            If rt = Windows.Forms.DialogResult.OK Then
                Dim Web As String
                If TypeOf (sender) Is Button Then
                    Dim btn As Button = CType(sender, Button)
                    lst = btn.Tag
                Else
                    lst = ReferencesContextMenu.SourceControl
                End If
                ' Both fields are stored as one comma-joined string, so a URL of "svc" and a
                ' folder of "Proxies" gives "svc,Proxies".
                Web = dlg.txtWebURL.Text & "," & dlg.txtFolderName.Text
                lst.Items.Add(Web)
            End If
        Catch ex As Exception
            ' Unlike the other handlers, this one shows the error message to the user.
            MessageBox.Show(ex.Message)
        Finally
            ' The dialog is disposed whether it returned OK, was cancelled or failed.
            dlg.Dispose()
            Me.TopMost = True
        End Try
    End Sub

End Class

''' <summary>
''' Collects the class names and namespaces for the generated business, data access, search form and
''' data entry form classes, and moves the wizard between form instances shared through Program. On
''' load it fills the boxes either from an existing data source through LoadProperties or with
''' defaults built from the select command's object name. Next runs Validateform, then writes the
''' entered values into Program.ConnectionBuilderInstance.DataSource before showing the child data
''' source step, so that object must already hold its BLClass, DLClass, SearchScreenClass and
''' DataEntryFormClass. Previous only hides this form and shows the earlier step, leaving the
''' entered text in place.
''' </summary>
Public Class ClassPropertiesForm

#Region " Event Handlers "
    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Hiding comes first, so if DataEntryFormBuilderInstance is Nothing this handler
            ' leaves no wizard form shown; the Finally block restores the cursor on every path.
            Me.Hide()
            If Not Program.DataEntryFormBuilderInstance Is Nothing Then
                Program.DataEntryFormBuilderInstance.Show()
                Program.DataEntryFormBuilderInstance.BringToFront()
            End If
        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Only a Yes answer closes ConnectionBuilderInstance; No leaves this form open and
        ' unchanged.
        If MessageBox.Show("Are you sure you want to cancel?", "Cancel", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            Program.ConnectionBuilderInstance.Close()
        End If
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Validateform shows its own message and focuses the failing box, so a False result
            ' ends the handler with this form still shown and nothing written.
            If Me.Validateform Then

                Program.ConnectionBuilderInstance.DataSource.BLClass.ClassName = Me.txtBLClassName.Text
                Program.ConnectionBuilderInstance.DataSource.BLClass.UseCSLA = Me.chkCSLA.Checked
                Program.ConnectionBuilderInstance.DataSource.DLClass.ClassName = Me.txtDLClassName.Text
                Program.ConnectionBuilderInstance.DataSource.SearchScreenClass.ClassName = Me.txtSearchClassName.Text
                Program.ConnectionBuilderInstance.DataSource.DataEntryFormClass.ClassName = Me.txtDataEntryClassName.Text

                ' An empty namespace box writes nothing, so the namespace the DataSource class
                ' already holds is kept rather than replaced with an empty string.
                If Me.txtDLNamespace.Text <> String.Empty Then
                    Program.ConnectionBuilderInstance.DataSource.DLClass.DLNamespace = Me.txtDLNamespace.Text
                End If

                If Me.txtBLNamespace.Text <> String.Empty Then
                    Program.ConnectionBuilderInstance.DataSource.BLClass.BLNamespace = Me.txtBLNamespace.Text
                End If

                If Me.txtSearchNamespace.Text <> String.Empty Then
                    Program.ConnectionBuilderInstance.DataSource.SearchScreenClass.PLNamespace = Me.txtSearchNamespace.Text
                End If

                If Me.txtDataEntryNamespace.Text <> String.Empty Then
                    Program.ConnectionBuilderInstance.DataSource.DataEntryFormClass.PLNamespace = Me.txtDataEntryNamespace.Text
                End If

                ' The child step form is created once and then reused, so moving back and forward
                ' again returns to the same instance with its earlier state.
                If Program.ChildDataSourceInstance Is Nothing Then
                    Program.ChildDataSourceInstance = New ChildDataSourceFormBuilder
                End If
                ' Hiding before showing keeps one wizard step visible at a time, and TopMost keeps
                ' the next step above other windows.
                Me.Hide()
                Program.ChildDataSourceInstance.TopMost = True
                Program.ChildDataSourceInstance.Show()
                Program.ChildDataSourceInstance.BringToFront()

            End If
        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

#End Region

#Region " Custom Methods "

    ''' <summary>
    ''' Checks the four name boxes in a fixed order and stops at the first failure, showing a
    ''' message and moving focus there. Each box must be non-empty and contain no space character,
    ''' so "BLCustomer" passes and "BL Customer" fails. Namespace boxes are not checked. Returns
    ''' True only when all four boxes pass.
    ''' </summary>
    Private Function Validateform() As Boolean
        If Me.txtBLClassName.Text = String.Empty Then
            MessageBox.Show("Business class name required")
            txtBLClassName.Focus()
            Return False
        Else
            If txtBLClassName.Text.Contains(" ") Then
                MessageBox.Show("Class name cannot contains spaces")
                txtBLClassName.Focus()
                Return False
            End If
        End If

        If Me.txtDLClassName.Text = String.Empty Then
            MessageBox.Show("Data access class name required")
            txtDLClassName.Focus()
            Return False
        Else
            If txtDLClassName.Text.Contains(" ") Then
                MessageBox.Show("Data access class name cannot contains spaces")
                txtDLClassName.Focus()
                Return False
            End If
        End If

        If Me.txtSearchClassName.Text = String.Empty Then
            MessageBox.Show("Search form name required")
            Me.txtSearchClassName.Focus()
            Return False
        Else
            If txtSearchClassName.Text.Contains(" ") Then
                MessageBox.Show("Search form name cannot contains spaces")
                txtSearchClassName.Focus()
                Return False
            End If
        End If

        If Me.txtDataEntryClassName.Text = String.Empty Then
            MessageBox.Show("Data entry form name required")
            Me.txtDataEntryClassName.Focus()
            Return False
        Else
            If txtDataEntryClassName.Text.Contains(" ") Then
                MessageBox.Show("Data entry form name cannot contains spaces")
                txtDataEntryClassName.Focus()
                Return False
            End If
        End If

        Return True

    End Function

#End Region

    Private Sub BLPropertiesForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            ' When an existing data source is being edited, its saved names are used instead of
            ' generated defaults.
            If Not Program.ConnectionBuilderInstance.ExistingDataSource Is Nothing Then
                Me.LoadProperties()
            Else
                ' Defaults are set only for Table or StoredProcedure select commands; with
                ' ObjectName "Customer" the boxes become "BLCustomer", "DLCustomer",
                ' "CustomerSearchForm" and "CustomerDataEntryForm". Other command types leave the
                ' boxes as designed.
                If Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.CommandType = EnumerationManager.CommandType.Table _
                Or Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.CommandType = EnumerationManager.CommandType.StoredProcedure Then

                    Me.txtBLClassName.Text = "BL" & Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ObjectName
                    Me.txtDLClassName.Text = "DL" & Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ObjectName
                    Me.txtSearchClassName.Text = Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ObjectName & "SearchForm"
                    Me.txtDataEntryClassName.Text = Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ObjectName & "DataEntryForm"

                End If
            End If

        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        End Try
    End Sub

    ''' <summary>
    ''' Copies each saved class name only when that part of the existing data source is not Nothing,
    ''' leaving the other boxes untouched; namespace boxes are not filled here.
    ''' </summary>
    Private Sub LoadProperties()
        If Not Program.ConnectionBuilderInstance.ExistingDataSource Is Nothing Then
            If Not Program.ConnectionBuilderInstance.ExistingDataSource.BLClass Is Nothing Then
                Me.txtBLClassName.Text = Program.ConnectionBuilderInstance.ExistingDataSource.BLClass.ClassName
                Me.chkCSLA.Checked = Program.ConnectionBuilderInstance.DataSource.BLClass.UseCSLA
            End If
            If Not Program.ConnectionBuilderInstance.ExistingDataSource.DLClass Is Nothing Then
                Me.txtDLClassName.Text = Program.ConnectionBuilderInstance.ExistingDataSource.DLClass.ClassName
            End If
            If Not Program.ConnectionBuilderInstance.ExistingDataSource.SearchScreenClass Is Nothing Then
                Me.txtSearchClassName.Text = Program.ConnectionBuilderInstance.ExistingDataSource.SearchScreenClass.ClassName
            End If
            If Not Program.ConnectionBuilderInstance.ExistingDataSource.DataEntryFormClass Is Nothing Then
                Me.txtDataEntryClassName.Text = Program.ConnectionBuilderInstance.ExistingDataSource.DataEntryFormClass.ClassName
            End If
        End If
    End Sub

End Class

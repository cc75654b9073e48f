''' <summary>
''' A form provided to the user to confirm if they wish the wizard to configure one or more lookup data sources
''' </summary>
Public Class SingleLookupSelectionForm
    Inherits WizardTemplate

    'public variable used to compare connection string
    Public SinglePreviousConnectionString As String
    ''' <summary>
    ''' Both strings start empty on Load and hold the connection string each branch last used, so a
    ''' branch reloads its list only when the connection has changed since its last visit.
    ''' </summary>
    Public MultiplePreviousConnectionString As String

    ''' <summary>
    ''' Next button click event 
    ''' </summary>
    Private Shadows Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Try

            If optSingle.Checked = True Then 'run single data source config

                ' create common object
                If Program.LookupBuilderInstance Is Nothing Then
                    Program.LookupBuilderInstance = New LookupBuilderForm
                End If

                'if need to refresh table list 
                If SinglePreviousConnectionString = String.Empty Or String.Compare(SinglePreviousConnectionString, Program.ConnectionBuilderInstance.Lookup.LPClass.Connection.ConnectionString) <> 0 Then
                    If Program.LookupBuilderInstance.optSelectTable.Checked Then
                        Program.LookupBuilderInstance.LoadTables()

                    ElseIf Program.LookupBuilderInstance.optSelectSP.Checked Then
                        Program.LookupBuilderInstance.LoadStoredProcedures()
                    End If
                End If

                ' This is saved only after loading succeeds. If a load throws, the catch skips
                ' this line and the next click tries again.
                SinglePreviousConnectionString = Program.ConnectionBuilderInstance.Lookup.LPClass.Connection.ConnectionString

                ' Display the LookupBuilder Instance
                Me.Hide()
                ' TopMost keeps the builder above other windows now that this step is hidden.
                Program.LookupBuilderInstance.TopMost = True
                Program.LookupBuilderInstance.Show()
                Program.LookupBuilderInstance.BringToFront()

            Else 'run multiple data source config

                ' create common object
                If Program.LookupListInstance Is Nothing Then
                    Program.LookupListInstance = New LookupListForm
                End If

                ' load tables 
                If MultiplePreviousConnectionString = String.Empty Or String.Compare(MultiplePreviousConnectionString, Program.ConnectionBuilderInstance.Lookup.LPClass.Connection.ConnectionString) <> 0 Then
                    Program.LookupListInstance.LoadTables()
                End If

                MultiplePreviousConnectionString = Program.ConnectionBuilderInstance.Lookup.LPClass.Connection.ConnectionString

                ' Display the LookupList Instance
                Me.Hide()

                'disable next button as there is no more screens
                Program.LookupListInstance.btnNext.Enabled = False
                'enable finish button as there is no more screens
                Program.LookupListInstance.bntFinish.Enabled = True

                'display lookup list form
                Program.LookupListInstance.TopMost = True
                Program.LookupListInstance.Show()
                Program.LookupListInstance.BringToFront()

            End If
        Catch ex As Exception
            'display framework exception in user friendly manner 
            UtilityManager.DisplayException(ex, Me)
        Finally
            'return cursor to arrow state
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Redefines the cancel button click, in this class so that the parent code is not executed
    ''' </summary>
    ''' <param name="sender">automatically populated object being the calling object</param>
    ''' <param name="e">automatically populated events args</param>
    Private Shadows Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        'open messagebox to confirm
        If MessageBox.Show("Are you sure you want to cancel?", "Cancel", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            ' The confirmation closes the connection builder form, not this one.
            Program.ConnectionBuilderInstance.Close()
        End If
    End Sub

    ''' <summary>
    ''' Redefine click event for previous button
    ''' </summary>
    Private Shadows Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        Try
            Me.Hide()
            If Not Program.ConnectionBuilderInstance Is Nothing Then
                Program.ConnectionBuilderInstance.Show()
                Program.ConnectionBuilderInstance.BringToFront()
            End If
        Catch ex As Exception
            'display framework exception in user friendly manner 
            UtilityManager.DisplayException(ex, Me)
        Finally
            'return cursor to arrow state
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    '''  Handle the load event and initialize the compare string 
    ''' </summary>
    Private Sub SingleLookupSelectionForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Load runs once, on the first Show, so moving back and forth keeps the saved strings.
        MultiplePreviousConnectionString = String.Empty
        SinglePreviousConnectionString = String.Empty
    End Sub
End Class

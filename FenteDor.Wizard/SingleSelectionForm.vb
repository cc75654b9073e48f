''' <summary>
''' A form provided to the user to confirm if they wish the wizard to configure one or more data sources
''' </summary>
Public Class SingleSelectionForm
    Inherits WizardTemplate


    'public variable used to compare connection string
    Public SinglePreviousConnectionString As String
    ''' <summary>
    ''' This follows the same rule as the lookup step but tracks DataSource.DLClass's connection.
    ''' Each branch keeps its own string, so switching between single and multiple reloads each list
    ''' once for a new connection.
    ''' </summary>
    Public MultiplePreviousConnectionString As String

    ''' <summary>
    ''' Next button click event 
    ''' </summary>
    Private Shadows Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Try

            If optSingle.Checked = True Then 'run single data source config

                ' create common object
                If Program.CommandBuilderInstance Is Nothing Then
                    ' The builder is created once and kept in Program, so returning to this step
                    ' reuses the same builder and its state.
                    Program.CommandBuilderInstance = New CommandBuilderForm
                End If

                'if need to refresh table list 
                If SinglePreviousConnectionString = String.Empty Or String.Compare(SinglePreviousConnectionString, Program.ConnectionBuilderInstance.DataSource.DLClass.Connection.ConnectionString) <> 0 Then
                    ' Only the list for the checked source option is loaded. The string below is
                    ' saved either way, so this step will not load the other list later unless the
                    ' connection changes.
                    If Program.CommandBuilderInstance.optSelectTable.Checked Then
                        Program.CommandBuilderInstance.LoadTables()

                    ElseIf Program.CommandBuilderInstance.optSelectSP.Checked Then
                        Program.CommandBuilderInstance.LoadStoredProcedures()
                    End If
                End If

                ' This is saved after the load, so a failed load leaves the old value and the next
                ' click retries.
                SinglePreviousConnectionString = Program.ConnectionBuilderInstance.DataSource.DLClass.Connection.ConnectionString

                ' Display the CommandBuilder Instance
                Me.Hide()
                Program.CommandBuilderInstance.TopMost = True
                Program.CommandBuilderInstance.Show()
                Program.CommandBuilderInstance.BringToFront()

            Else 'run multiple data source config

                ' create common object
                If Program.TableListInstance Is Nothing Then
                    Program.TableListInstance = New TableListForm
                End If

                ' load tables 
                If MultiplePreviousConnectionString = String.Empty Or String.Compare(MultiplePreviousConnectionString, Program.ConnectionBuilderInstance.DataSource.DLClass.Connection.ConnectionString) <> 0 Then
                    Program.TableListInstance.LoadTables()
                End If

                MultiplePreviousConnectionString = Program.ConnectionBuilderInstance.DataSource.DLClass.Connection.ConnectionString

                ' Display the TableList Instance
                Me.Hide()
                Program.TableListInstance.TopMost = True
                Program.TableListInstance.Show()
                Program.TableListInstance.BringToFront()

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
            Program.ConnectionBuilderInstance.Close()
        End If
    End Sub

    ''' <summary>
    ''' Redefine click event for previous button
    ''' </summary>
    Private Shadows Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        Try
            ' Going back only hides this form. Its saved strings persist, so returning with the
            ' same connection skips the reload.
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
    Private Sub SingleSelectionForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        MultiplePreviousConnectionString = String.Empty
        SinglePreviousConnectionString = String.Empty
    End Sub
End Class

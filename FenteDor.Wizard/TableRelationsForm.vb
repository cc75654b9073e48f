' A wizard page that reads foreign-key relations from the OLE DB schema, keeps those whose parent
' table is in TableList, and binds them to a grid. On Finish it passes TableList and those
' relations to UtilityManager to build the data-entry data source. TableList must be assigned
' before GetTableRelations runs. Previous goes back to the table list form, while Finish and
' Cancel close the shared connection.
Imports System.Data.OleDb

Public Class TableRelationsForm
    Dim TableRelationDataSet As New TableRelations
    Public TableList As System.Collections.Specialized.StringCollection
    ''' <summary>
    ''' Captured once when the form is created, so a later change to Program.ProjectName is not seen
    ''' by this form.
    ''' </summary>
    Dim ProjectName As String = Program.ProjectName
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Sub GetTableRelations()
        ' ODBC connections are skipped, so the relation table stays empty and the grid unbound.
        If Program.ConnectionBuilderInstance.Connection.Provider = EnumerationManager.ProviderType.ODBC Then Exit Sub
        Dim cx As New OleDbConnection(Program.ConnectionBuilderInstance.Connection.OledbConnectionString)
        Try
            cx.Open()
            ' Passing Nothing as restrictions returns every foreign key in the database; the
            ' filter below narrows them.
            Dim tables As DataTable = cx.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Foreign_Keys, Nothing)
            For Each row As DataRow In tables.Rows
                ' A relation is kept only when its parent table is one of the tables in TableList.
                If (row("FK_TABLE_NAME") IsNot DBNull.Value) AndAlso (row("PK_TABLE_NAME") IsNot DBNull.Value) AndAlso (row("FK_TABLE_NAME") IsNot DBNull.Value) AndAlso (row("PK_COLUMN_NAME") IsNot DBNull.Value) AndAlso TableList.Contains(CType(row("PK_TABLE_NAME"), String)) Then
                    Dim r As TableRelations.TableRelationsRow = TableRelationDataSet.TableRelations.NewTableRelationsRow
                    r.ParentTable = CType(row("PK_TABLE_NAME"), String)
                    r.ChildTable = CType(row("FK_TABLE_NAME"), String)
                    r.PrimaryKey = CType(row("PK_COLUMN_NAME"), String)
                    r.ForeignKey = CType(row("FK_COLUMN_NAME"), String)
                    ' Every relation starts with Include False.
                    r.Include = False
                    TableRelationDataSet.TableRelations.AddTableRelationsRow(r)
                End If
            Next
            Me.grdTableRelations.DataSource = TableRelationDataSet.TableRelations
            ' Index 5 follows the column order of the bound TableRelations table.
            Me.grdTableRelations.Columns(5).Visible = False
        Catch ex As Exception
            ' Rethrows to the caller; the Finally block still closes the connection.
            Throw
        Finally
            If cx.State = ConnectionState.Open Then cx.Close()
            cx = Nothing
        End Try
    End Sub

    Private Sub bntFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bntFinish.Click
        If Program.WizardType = FenteDor.Wizard.Program.WizardEnum.Project Then
            ' If project creation returns False, nothing else runs and the connection is not
            ' closed.
            If UtilityManager.CreateNewProject(ProjectName) Then
                Try
                    ' A lookup save failure is shown but does not stop the data source from being
                    ' built.
                    UtilityManager.SaveLookups(Program.LookupListInstance.LookupsCol, ProjectName)
                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                End Try
                Try
                    Cursor = Cursors.WaitCursor
                    UtilityManager.CreateDataEntryDataSourceFromTables(TableList, TableRelationDataSet, ProjectName)
                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    ' The connection is closed whether or not the build succeeded.
                    Program.ConnectionBuilderInstance.Close()
                    Cursor = Cursors.Default
                End Try
            End If
        Else
            Try
                Cursor = Cursors.WaitCursor
                UtilityManager.CreateDataEntryDataSourceFromTables(TableList, TableRelationDataSet, ProjectName)
            Catch ex As Exception
                UtilityManager.DisplayException(ex, Me)
            Finally
                Program.ConnectionBuilderInstance.Close()
                Cursor = Cursors.Default
            End Try
        End If

    End Sub

    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            ' The form is only hidden, so its loaded relations remain if the user returns.
            Me.Hide()
            If Not Program.TableListInstance Is Nothing Then
                Program.TableListInstance.Show()
                Program.TableListInstance.BringToFront()
            End If
        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        If MessageBox.Show("Are you sure you want to cancel?", "Cancel", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            ' Only the connection is closed on Yes; the form itself is left open.
            Program.ConnectionBuilderInstance.Close()
        End If
    End Sub

End Class

Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports FenteDor.Services.DataManager
Public Class TableXSDRelationsForm
    Inherits WizardTemplate

    ''' <summary>
    ''' Table definitions that drive the whole form; LoadTables, the cell-change handler and both
    ''' table builders iterate this list, so it must be assigned before any of them runs.
    ''' </summary>
    Public Tables As List(Of TableClass)

    ''' <summary>
    ''' Clears all relation rows and refills the ParentTable and ChildTable drop-down lists with one
    ''' entry per table name, in list order; any error is shown to the user and the cursor is reset
    ''' to the default either way.
    ''' </summary>
    Public Sub LoadTables()
        Try
            TableRelationsFrid.Rows.Clear()
            Dim _ParentTable, _ChildTable As DataGridViewComboBoxColumn
            _ParentTable = DirectCast(TableRelationsFrid.Columns("ParentTable"), DataGridViewComboBoxColumn)
            _ChildTable = DirectCast(TableRelationsFrid.Columns("ChildTable"), DataGridViewComboBoxColumn)
            _ParentTable.Items.Clear()
            _ChildTable.Items.Clear()
            For Each _Table As TableClass In Tables
                _ParentTable.Items.Add(_Table.TableName)
                _ChildTable.Items.Add(_Table.TableName)
            Next

        Catch ex As Exception
            DisplayException(ex, Me)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Appends "Table.Column" entries for the given table to the ParentColumn list when Parent is
    ''' True, otherwise to the ChildColumn list. These lists are not cleared here, so they keep the
    ''' columns of every table chosen so far.
    ''' </summary>
    Private Sub GetColumnTables(ByVal Table As TableClass, ByVal Parent As Boolean)
        Try

            Dim found As Boolean = False
            Dim Ischildfound As Boolean = False
            Dim _ParentColumn, _childcolumn As DataGridViewComboBoxColumn
            _ParentColumn = DirectCast(TableRelationsFrid.Columns("ParentColumn"), DataGridViewComboBoxColumn)
            _childcolumn = DirectCast(TableRelationsFrid.Columns("ChildColumn"), DataGridViewComboBoxColumn)
            For Each column In Table.Columns
                If Parent Then
                    ' For table Orders with columns ID and CustomerID, the entries are "Orders.ID"
                    ' and "Orders.CustomerID"; once an entry is already present the loop stops, so
                    ' choosing the same table again adds nothing.
                    If _ParentColumn.Items.Contains(Table.TableName & "." & column.ColumnName) Then
                        Exit For
                    Else
                        _ParentColumn.Items.Add(Table.TableName & "." & column.ColumnName)
                    End If

                Else
                    If _childcolumn.Items.Contains(Table.TableName & "." & column.ColumnName) Then
                        Exit For
                    Else
                        _childcolumn.Items.Add(Table.TableName & "." & column.ColumnName)
                    End If
                End If
            Next

        Catch ex As Exception
            ' Errors go back to the cell-change handler, whose empty Catch discards them.
            Throw ex
        Finally
        End Try
    End Sub
    Private Sub TableRelationsFrid_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles TableRelationsFrid.CellValueChanged
        Try
            ' Grid columns are read by position: 0 is the parent table, 1 the child table, 2 the
            ' parent column and 3 the child column; only a change to one of the two table cells
            ' loads column entries.
            If e.ColumnIndex = 0 Then
                For Each _Table As TableClass In Tables
                    If _Table.TableName = TableRelationsFrid.Rows.Item(e.RowIndex).Cells.Item(0).Value Then
                        GetColumnTables(_Table, True)
                        Exit For
                    End If
                Next
            ElseIf e.ColumnIndex = 1 Then
                For Each _Table As TableClass In Tables
                    If _Table.TableName = TableRelationsFrid.Rows.Item(e.RowIndex).Cells.Item(1).Value Then
                        GetColumnTables(_Table, False)
                        Exit For
                    End If
                Next
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Hides rather than closes this form, so the relation rows stay filled if the user comes back
    ''' to it from the table creation form.
    ''' </summary>
    Private Sub btnPrevious_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        Try
            Me.Hide()
            If Not TableCreationFormInstance Is Nothing Then
                TableCreationFormInstance.Show()
                TableCreationFormInstance.BringToFront()
            End If
        Catch ex As Exception
        End Try
    End Sub


    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            ' Only a Yes answer closes the connection builder; any failure while closing is shown
            ' as a plain message.
            If MessageBox.Show("Are you sure you want to cancel?", "Cancel", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                ConnectionBuilderInstance.Close()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Creates every table first and then the relations, since each ALTER TABLE refers to tables
    ''' that must already exist. A provider other than Access or SQL Server creates no tables, and
    ''' CreateRelations also does nothing for it. The builder closes only if no exception reaches
    ''' this handler.
    ''' </summary>
    Private Sub bntFinish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bntFinish.Click

        Try
            Select Case ConnectionBuilderInstance.Connection.Provider
                Case EnumerationManager.ProviderType.Access
                    CreateAccessTables()
                Case EnumerationManager.ProviderType.SQLServer
                    CreateSQLServerTables()
            End Select
            CreateRelations()
            ConnectionBuilderInstance.Close()
        Catch ex As Exception
            DisplayException(ex, Me)
        End Try
    End Sub
    ''' <summary>
    ''' Builds and runs one CREATE TABLE per table for Access. An autonumber column becomes Counter,
    ''' "text" gets its size, and any other type is used as written. A column Name of type text,
    ''' size 50, not nullable, gives "[Name] text(50)  NOT NULL, ".
    ''' </summary>
    Private Sub CreateAccessTables()
        For Each _Table As TableClass In Tables
            Dim sb As New System.Text.StringBuilder
            Dim pk As New List(Of String)
            For Each _Column As ColumnClass In _Table.Columns

                sb.Append("[" & _Column.ColumnName & "] ")
                If _Column.IsAutoNumber Then
                    sb.Append("Counter ")
                ElseIf _Column.DataType = "text" Then
                    sb.Append(_Column.DataType & "(")
                    sb.Append(_Column.Size & ")")
                Else

                    sb.Append(_Column.DataType)
                End If
                sb.Append(" ")
                ' Primary-key columns get no NOT NULL here; they are gathered into one constraint
                ' named PrimaryKey that covers all of them together.
                If _Column.IsPrimaryKey Then
                    pk.Add("[" & _Column.ColumnName & "]")
                    sb.Append(", ")
                ElseIf _Column.Nullable = False Then
                    sb.Append("NOT NULL, ")
                Else
                    sb.Append(", ")
                End If
            Next
            If pk.Count > 0 Then
                sb.Append("CONSTRAINT PrimaryKey PRIMARY KEY (" & String.Join(", ", pk.ToArray()) & "), ")
            End If
            Dim SQL As String = sb.ToString
            ' Each column and the key constraint end in ", ", so after TrimEnd the last character
            ' is the final comma, and this removes it. For example, "[ID] Counter , CONSTRAINT
            ' PrimaryKey PRIMARY KEY ([ID]), " becomes "[ID] Counter , CONSTRAINT PrimaryKey
            ' PRIMARY KEY ([ID]) ". A table needs at least one column; with none, Remove gets -1
            ' and throws.
            SQL = SQL.Remove(sb.ToString.TrimEnd.Length - 1, 1)
            SQL = "CREATE Table [" & _Table.TableName & "] (" & SQL & ")"
            Dim cn As New OleDbConnection(ConnectionBuilderInstance.Connection.ConnectionString)
            Dim com As New OleDbCommand(SQL, cn)
            Try
                ExecuteNonQuery(com)
            Catch ex As Exception
                ' A failed table is reported and the loop goes on with the next table, so the
                ' tables before it stay created.
                MessageBox.Show("The table " & _Table.TableName & " cannot be created. " & Environment.NewLine & " " & ex.Message)
            End Try

        Next

    End Sub
    ''' <summary>
    ''' Same construction for SQL Server. Any type containing "char" (char, varchar, nvarchar) gets
    ''' its size, and an autonumber column also gets IDENTITY(1, 1). An int autonumber key ID gives
    ''' "[ID] int IDENTITY(1, 1)  , " followed by "PRIMARY KEY ([ID]), ".
    ''' </summary>
    Private Sub CreateSQLServerTables()
        For Each _Table As TableClass In Tables
            Dim sb As New System.Text.StringBuilder
            Dim pk As New List(Of String)
            For Each _Column As ColumnClass In _Table.Columns

                sb.Append("[" & _Column.ColumnName & "] ")
                If _Column.DataType.Contains("char") Then
                    sb.Append(_Column.DataType & "(")
                    sb.Append(_Column.Size & ")")
                Else

                    sb.Append(_Column.DataType)
                End If
                If _Column.IsAutoNumber Then
                    sb.Append(" IDENTITY(1, 1) ")
                End If
                sb.Append(" ")
                If _Column.IsPrimaryKey Then
                    pk.Add("[" & _Column.ColumnName & "]")
                    sb.Append(", ")
                ElseIf _Column.Nullable = False Then
                    sb.Append("NOT NULL, ")
                Else
                    sb.Append(", ")
                End If
            Next
            If pk.Count > 0 Then
                sb.Append("PRIMARY KEY (" & String.Join(", ", pk.ToArray()) & "), ")
            End If
            Dim SQL As String = sb.ToString
            ' Strips the final comma exactly as in the Access builder, so a table with no columns
            ' throws here as well.
            SQL = SQL.Remove(sb.ToString.TrimEnd.Length - 1, 1)
            SQL = "CREATE Table [" & _Table.TableName & "] (" & SQL & ")"
            Dim cn As New SqlConnection(ConnectionBuilderInstance.Connection.ConnectionString)
            Dim com As New SqlCommand(SQL, cn)
            Try
                ExecuteNonQuery(com)
            Catch ex As Exception
                MessageBox.Show("The table " & _Table.TableName & " cannot be created. " & Environment.NewLine & " " & ex.Message)
            End Try

        Next

    End Sub
    ''' <summary>
    ''' Sends one foreign key per grid row that has all four cells filled; partly filled rows are
    ''' skipped. For parent Customers, child Orders, parent column "Customers.ID" and child column
    ''' "Orders.CustomerID", it runs "ALTER TABLE [Orders] ADD FOREIGN KEY ([CustomerID]) REFERENCES
    ''' [Customers]([ID])". The constraint is unnamed, so the database chooses its name.
    ''' </summary>
    Private Sub CreateRelations()
        For Each _grrow As DataGridViewRow In TableRelationsFrid.Rows
            If Not _grrow.Cells(0).Value Is Nothing AndAlso Not _grrow.Cells(1).Value Is Nothing AndAlso Not _grrow.Cells(2).Value Is Nothing AndAlso Not _grrow.Cells(3).Value Is Nothing Then
                Dim sql As String = "ALTER TABLE [" & _grrow.Cells(1).Value & "]"
                sql = sql & " ADD FOREIGN KEY ([" & GetColumnName(_grrow.Cells(3).Value) & "]) REFERENCES [" & _grrow.Cells(0).Value & "]([" & GetColumnName(_grrow.Cells(2).Value) & "])"
                If ConnectionBuilderInstance.Connection.Provider = EnumerationManager.ProviderType.SQLServer Then
                    Try
                        Dim cn As New SqlConnection(ConnectionBuilderInstance.Connection.ConnectionString)
                        Dim com As New SqlCommand(sql, cn)
                        ExecuteNonQuery(com)
                    Catch ex As Exception
                        ' The message identifies the relation by its parent table and its full
                        ' child column entry; the next row is still tried.
                        MessageBox.Show("The realtionship " & _grrow.Cells(0).Value & "/" & _grrow.Cells(3).Value & " cannot be created. " & Environment.NewLine & " " & ex.Message)

                    End Try
                ElseIf ConnectionBuilderInstance.Connection.Provider = EnumerationManager.ProviderType.Access Then
                    Try
                        Dim cn As New OleDbConnection(ConnectionBuilderInstance.Connection.ConnectionString)
                        Dim com As New OleDbCommand(sql, cn)
                        ExecuteNonQuery(com)
                    Catch ex As Exception
                        MessageBox.Show("The realtionship " & _grrow.Cells(0).Value & "/" & _grrow.Cells(3).Value & " cannot be created. " & Environment.NewLine & " " & ex.Message)

                    End Try
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Drops everything up to and including the first dot. For "Orders.CustomerID", IndexOf gives 6
    ''' and Remove(0, 7) leaves "CustomerID". With no dot, IndexOf gives -1 and Remove(0, 0) returns
    ''' the text unchanged. The calls are resolved on the runtime string value.
    ''' </summary>
    Private Function GetColumnName(ByVal ColumnName As Object) As String

        Dim position As Integer = ColumnName.IndexOf(".")

        Return ColumnName.Remove(0, position + 1)
    End Function

End Class

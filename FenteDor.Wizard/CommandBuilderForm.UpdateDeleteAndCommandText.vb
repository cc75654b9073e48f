' Turns the wizard's update, delete, select, search and insert pages into command settings on the
' shared data-layer object reached through Program.ConnectionBuilderInstance.DataSource.DLClass.
' The two Validate functions read which of three option buttons is chosen (stored procedure, table
' or typed SQL). They return False for an incomplete choice, and otherwise fill CommandType,
' ObjectName and CommandText on the matching command, creating that command first if it is
' Nothing. For the table choice they store the plain table name in ObjectName before calling the
' matching Get...CommandText builder, because each builder reads ObjectName back and brackets its
' own copy when the name holds a space. Each builder clears its command's ColumList, walks a
' column tree whose node tags hold ColumnManager objects and marks ticked columns IsSelected. It
' writes parameter placeholders in the provider's style: @name for OLEDB and the default, ? for
' ODBC, and :pname for Oracle.
Partial Public Class CommandBuilderForm
    Inherits WizardTemplate

    ''' <summary>
    ''' Returns True only when the update page holds a usable choice. On False the command's
    ''' existing fields are left as they were; the only possible change is that a missing
    ''' UpdateCommand has been created.
    ''' </summary>
    Private Function ValidateUpdateCommand() As Boolean
        ' Created on demand so the assignments below never act on a null command, and it stays in
        ' place even when a later check fails.
        If Program.ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand Is Nothing Then
            Program.ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand = New CommandManager
        End If

        ' The option buttons are tested in order, and when neither the procedure nor the table
        ' button is on, the typed-SQL page decides the result.
        If optUpdateSP.Checked Then
            If tvwUpdateSP.SelectedNode Is Nothing Then
                Return False
            End If
            Program.ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.CommandType = EnumerationManager.CommandType.StoredProcedure
            ' A procedure name containing a space is bracketed in both ObjectName and CommandText,
            ' so My Proc becomes [My Proc]; the check at the end then sees the leading bracket and
            ' leaves it alone.
            If tvwUpdateSP.SelectedNode.Text.IndexOf(" ") <> -1 Then
                Program.ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.ObjectName = "[" + tvwUpdateSP.SelectedNode.Text + "]"
                Program.ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.CommandText = "[" + tvwUpdateSP.SelectedNode.Text + "]"
            Else
                Program.ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.ObjectName = tvwUpdateSP.SelectedNode.Text
                Program.ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.CommandText = tvwUpdateSP.SelectedNode.Text
            End If
        ElseIf optUpdateTable.Checked Then
            If tvwUpdateTables.SelectedNode Is Nothing Then
                Return False
            End If
            Dim checked As Boolean = False
            Dim primaryKeyExist As Boolean = False
            ' Scans every column node, ticked or not, so a key column counts even when it is
            ' unticked. The Tag of every node is converted to ColumnManager here and below, so
            ' each column node must carry one.
            For Each node As TreeNode In tvwUpdateColumns.Nodes
                If node.Checked AndAlso Not CType(node.Tag, ColumnManager).IsPrimaryKey AndAlso Not CType(node.Tag, ColumnManager).DataType.Contains("Byte[]") Then
                    checked = True
                End If
                Dim columnInfo As ColumnManager = node.Tag
                If columnInfo.IsPrimaryKey = True Then
                    primaryKeyExist = True
                End If
            Next
            ' At least one ticked non-key, non-Byte[] column is needed to fill the SET list.
            If Not checked Then
                Return False
            End If
            'Make sure that the update command has a primary key
            If Not primaryKeyExist Then
                ' Only this failure explains itself to the user; every other False from this
                ' function is silent.
                MessageBox.Show("The update command must have a primary key. To set a primary key, right click on a column and select Set As Primary Key.")
                Return False
            End If

            Program.ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.CommandType = EnumerationManager.CommandType.Table
            ' ObjectName gets the plain table text before GetUpdateCommandText runs, because that
            ' builder reads it back to name the table; swapping these two lines would build the
            ' statement against the previous object name.
            Program.ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.ObjectName = tvwUpdateTables.SelectedNode.Text
            Program.ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.CommandText = Me.GetUpdateCommandText()
        Else
            ' Typed SQL is stored as entered with an empty ObjectName; only an empty text box is
            ' rejected.
            If rtfUpdateSQL.Text = String.Empty Then
                Return False
            Else
                Program.ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.CommandType = EnumerationManager.CommandType.SQL
                Program.ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.CommandText = rtfUpdateSQL.Text
                Program.ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.ObjectName = String.Empty
            End If
        End If
        ' Brackets a spaced name that is not already bracketed. In practice this changes only the
        ' table branch, after its CommandText is built, because the procedure branch has bracketed
        ' the name already and the SQL branch leaves ObjectName empty.
        If Program.ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.ObjectName.Contains(" ") AndAlso Not Program.ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.ObjectName.StartsWith("[") Then
            Program.ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.ObjectName = "[" + Program.ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.ObjectName + "]"
        End If
        Return True
    End Function

    ''' <summary>
    ''' Same three-way check as ValidateUpdateCommand, applied to the delete page and DeleteCommand,
    ''' with the same rule that a False result leaves existing fields untouched.
    ''' </summary>
    Private Function ValidateDeleteCommand() As Boolean
        If Program.ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand Is Nothing Then
            Program.ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand = New CommandManager
        End If

        If optDeleteSP.Checked Then
            If tvwDeleteSP.SelectedNode Is Nothing Then
                Return False
            End If
            Program.ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand.CommandType = EnumerationManager.CommandType.StoredProcedure
            If tvwDeleteSP.SelectedNode.Text.IndexOf(" ") <> -1 Then
                Program.ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand.ObjectName = "[" + tvwDeleteSP.SelectedNode.Text + "]"
                Program.ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand.CommandText = "[" + tvwDeleteSP.SelectedNode.Text + "]"
            Else
                Program.ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand.ObjectName = tvwDeleteSP.SelectedNode.Text
                Program.ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand.CommandText = tvwDeleteSP.SelectedNode.Text
            End If
        ElseIf optDeleteTable.Checked Then
            If tvwDeleteTables.SelectedNode Is Nothing Then
                Return False
            End If
            Dim checked As Boolean = False
            Dim primaryKeyExist As Boolean = False
            ' Unlike the update check, any ticked column counts here, including a key or a Byte[]
            ' column. The delete builder uses the ticked state only to set IsSelected and takes
            ' its WHERE list from key columns alone.
            For Each node As TreeNode In tvwDeleteColumns.Nodes
                If node.Checked Then
                    checked = True
                End If
                Dim columnInfo As ColumnManager = node.Tag
                If columnInfo.IsPrimaryKey = True Then
                    primaryKeyExist = True
                End If
            Next
            If Not checked Then
                Return False
            End If
            'Make sure that the delete command has a primary key
            If Not primaryKeyExist Then
                MessageBox.Show("The Delete command must have a primary key. To set a primary key, right click on a column and select Set As Primary Key.")
                Return False
            End If

            Program.ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand.CommandType = EnumerationManager.CommandType.Table
            Program.ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand.ObjectName = tvwDeleteTables.SelectedNode.Text
            ' Runs after ObjectName is set, as in the update branch. It also depends on the key
            ' check above, which guarantees the builder has a trailing AND to trim.
            Program.ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand.CommandText = Me.GetdDeleteCommandText()
        Else
            If rtfDeleteSQL.Text = String.Empty Then
                Return False
            Else
                Program.ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand.CommandType = EnumerationManager.CommandType.SQL
                Program.ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand.CommandText = rtfDeleteSQL.Text
                Program.ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand.ObjectName = String.Empty
            End If
        End If

        ' Same bracketing rule as in ValidateUpdateCommand; the stored-procedure name is already
        ' bracketed and typed SQL leaves the name empty, so only a table name is changed.
        If Program.ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand.ObjectName.Contains(" ") AndAlso Not Program.ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand.ObjectName.StartsWith("[") Then
            Program.ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand.ObjectName = "[" + Program.ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand.ObjectName + "]"
        End If
        Return True
    End Function

    Private Function GetSelectCommandText() As String
        'Reset the selectcommand list
        Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ColumList.Clear()

        Dim objectName As String = Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ObjectName
        Dim selectSQLstmt As New System.Text.StringBuilder("Select ")
        Dim wherePart As New System.Text.StringBuilder(" Where ")
        ' Brackets only this local copy; the stored ObjectName keeps its original text.
        If objectName.IndexOf(" ") <> -1 Then
            objectName = "[" + objectName + "]"
        End If
        For Each node As TreeNode In tvwColumns.Nodes
            Dim columnInfo As ColumnManager = node.Tag
            'Exclude the byte[] column
            If Not columnInfo.DataType.Contains("Byte[]") Then
                If node.Checked Then
                    selectSQLstmt.Append(columnInfo.ColumnName + ",")
                    columnInfo.IsSelected = True
                    Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ColumList.Add(columnInfo)
                End If
            End If

            'Create the where section using the key
            If columnInfo.IsPrimaryKey Then
                ' " AND " goes before every key after the first one.
                If wherePart.Length > " Where ".Length Then
                    wherePart.Append(" AND ")
                End If
                ' The placeholder style follows the provider. ODBC's ? placeholders carry no name,
                ' so only their position ties them to a key column.
                Select Case Program.ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider
                    Case EnumerationManager.ProviderType.OLEDB
                        wherePart.Append(columnInfo.ColumnName + " = @" + columnInfo.ColumnName)
                    Case EnumerationManager.ProviderType.ODBC
                        wherePart.Append(columnInfo.ColumnName + " = ?")
                    Case EnumerationManager.ProviderType.Oracle
                        wherePart.Append(columnInfo.ColumnName + " = :p" + columnInfo.ColumnName)
                    Case Else
                        wherePart.Append(columnInfo.ColumnName + " = @" + columnInfo.ColumnName)
                End Select

                ' A ticked key was already added by the Add above, and Contains stops it from
                ' appearing twice. An unticked key is still added here so its WHERE value has an
                ' entry in ColumList.
                If Not Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ColumList.Contains(columnInfo) Then
                    Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ColumList.Add(columnInfo)
                End If
            End If
        Next
        ' Drops the comma after the last selected column, so Select Id,Name, becomes Select
        ' Id,Name.
        selectSQLstmt.Remove(selectSQLstmt.Length - 1, 1)
        selectSQLstmt.Append(" From " + objectName)
        selectSQLstmt.Append(wherePart.ToString)
        Return selectSQLstmt.ToString
    End Function

    ''' <summary>
    ''' Public, unlike the other builders. It produces a select with no WHERE clause over every
    ''' ticked column, with Byte[] columns included, for example Select Id,Name,Photo From
    ''' Customers. ColumList then holds exactly the ticked columns in node order.
    ''' </summary>
    Public Function GetSearchCommandText() As String
        'Reset the searchcommand list
        Program.ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.ColumList.Clear()

        Dim objectName As String = Program.ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.ObjectName
        Dim totalCount As Integer = 0
        Dim selectSQLstmt As New System.Text.StringBuilder("Select ")
        Dim wherePart As New System.Text.StringBuilder(" Where ")
        If objectName.IndexOf(" ") <> -1 Then
            objectName = "[" + objectName + "]"
        End If
        For Each node As TreeNode In tvwSearchColumns.Nodes
            Dim columnInfo As ColumnManager = node.Tag
            If node.Checked Then
                selectSQLstmt.Append(columnInfo.ColumnName + ",")
                columnInfo.IsSelected = True
                Program.ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.ColumList.Add(columnInfo)
            End If
        Next
        selectSQLstmt.Remove(selectSQLstmt.Length - 1, 1)
        selectSQLstmt.Append(" From " + objectName)
        Return selectSQLstmt.ToString
    End Function

    Private Function GetInsertCommandText() As String
        'reset the insert list
        Program.ConnectionBuilderInstance.DataSource.DLClass.InsertCommand.ColumList.Clear()

        Dim objectName As String = Program.ConnectionBuilderInstance.DataSource.DLClass.InsertCommand.ObjectName
        Dim insertSQLstmt As New System.Text.StringBuilder("INSERT INTO ")
        ' Despite its name, wherePart holds the VALUES list and opens with its own parenthesis.
        Dim wherePart As New System.Text.StringBuilder("(")
        If objectName.IndexOf(" ") <> -1 Then
            objectName = "[" + objectName + "]"
        End If
        insertSQLstmt.Append(objectName + " (")
        For Each node As TreeNode In tvwInsertColumns.Nodes
            Dim columnInfo As ColumnManager = node.Tag

            'Exclude the byte[] column
            If Not columnInfo.DataType.Contains("Byte[]") Then

                If node.Checked Then
                    columnInfo.IsSelected = True
                    insertSQLstmt.Append(columnInfo.ColumnName)
                    insertSQLstmt.Append(", ")
                    Select Case Program.ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider
                        Case EnumerationManager.ProviderType.OLEDB
                            wherePart.Append("@" + columnInfo.ColumnName + ", ")
                        Case EnumerationManager.ProviderType.ODBC
                            wherePart.Append("?, ")
                        Case EnumerationManager.ProviderType.Oracle
                            wherePart.Append(":p" + columnInfo.ColumnName + ", ")
                        Case Else
                            wherePart.Append("@" + columnInfo.ColumnName + ", ")
                    End Select
                    Program.ConnectionBuilderInstance.DataSource.DLClass.InsertCommand.ColumList.Add(columnInfo)
                End If
            End If
        Next
        ' Removes only the comma of the trailing ", " and leaves the space before the closing
        ' parenthesis, whereas the next line removes both characters from the values list.
        insertSQLstmt.Remove(insertSQLstmt.Length - 2, 1).ToString()
        wherePart.Remove(wherePart.Length - 2, 2).ToString()
        insertSQLstmt.Append(") Values" + wherePart.ToString + ")")
        Return insertSQLstmt.ToString
    End Function

    Private Function GetUpdateCommandText() As String
        'Reset the update list
        Program.ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.ColumList.Clear()

        Dim objectName As String = Program.ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.ObjectName
        Dim updateSQLstmt As New System.Text.StringBuilder("UPDATE ")
        Dim wherePart As New System.Text.StringBuilder(" Where ")

        If objectName.IndexOf(" ") <> -1 Then
            objectName = "[" + objectName + "]"
        End If

        updateSQLstmt.Append(objectName + " SET ")

        For Each objNode As TreeNode In tvwUpdateColumns.Nodes
            Dim objColumnInfo As ColumnManager = objNode.Tag

            'Exclude the byte[] column
            If Not objColumnInfo.DataType.Contains("Byte[]") Then
                ' A key column never goes into SET, even when ticked; it is handled only by the
                ' key branch below.
                If objNode.Checked And Not objColumnInfo.IsPrimaryKey Then
                    updateSQLstmt.Append(objColumnInfo.ColumnName)
                    Select Case Program.ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider
                        Case EnumerationManager.ProviderType.OLEDB
                            updateSQLstmt.Append("=@" + objColumnInfo.ColumnName + ", ")
                        Case EnumerationManager.ProviderType.ODBC
                            updateSQLstmt.Append("=?, ")
                        Case EnumerationManager.ProviderType.Oracle
                            updateSQLstmt.Append("=:p" + objColumnInfo.ColumnName + ", ")
                        Case Else
                            updateSQLstmt.Append("=@" + objColumnInfo.ColumnName + ", ")
                    End Select
                    objColumnInfo.IsSelected = True
                    'add the column to the collection

                    Program.ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.ColumList.Add(objColumnInfo)


                End If
            End If
            If objColumnInfo.IsPrimaryKey Then
                wherePart.Append(objColumnInfo.ColumnName)
                Select Case Program.ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider
                    Case EnumerationManager.ProviderType.OLEDB
                        wherePart.Append("=@" + objColumnInfo.ColumnName + " AND ")
                    Case EnumerationManager.ProviderType.ODBC
                        wherePart.Append("=? AND ")
                    Case EnumerationManager.ProviderType.Oracle
                        wherePart.Append("=:p" + objColumnInfo.ColumnName + " AND ")
                    Case Else
                        wherePart.Append("=@" + objColumnInfo.ColumnName + " AND ")
                End Select
                If Not Program.ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.ColumList.Contains(objColumnInfo) Then
                    Program.ConnectionBuilderInstance.DataSource.DLClass.UpdateCommand.ColumList.Add(objColumnInfo)
                End If
            End If
        Next

        ' Both trims assume the loop wrote at least one SET entry and one key, which the table
        ' branch of ValidateUpdateCommand checks before it calls this function.
        updateSQLstmt.Remove(updateSQLstmt.Length - 2, 1).ToString() 'remove last ","
        updateSQLstmt.Append(wherePart.ToString)
        ' Removes the final "AND " but keeps the space before it, so the returned text ends with a
        ' space.
        updateSQLstmt.Remove(updateSQLstmt.Length - 4, 4).ToString() 'remove last "AND "

        Return updateSQLstmt.ToString

    End Function

    Private Function GetdDeleteCommandText() As String
        'Reset the delete list
        Program.ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand.ColumList.Clear()

        Dim objectName As String = Program.ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand.ObjectName
        Dim deleteSQLstmt As New System.Text.StringBuilder("DELETE FROM ")

        If objectName.IndexOf(" ") <> -1 Then
            objectName = "[" + objectName + "]"
        End If
        deleteSQLstmt.Append(objectName + " ")
        deleteSQLstmt.Append("Where  ")
        For Each objNode As TreeNode In tvwDeleteColumns.Nodes
            Dim objColumnInfo As ColumnManager = objNode.Tag
            If objNode.Checked Then
                objColumnInfo.IsSelected = True
            End If
            If objColumnInfo.IsPrimaryKey Then
                deleteSQLstmt.Append(objColumnInfo.ColumnName)
                Select Case Program.ConnectionBuilderInstance.DataSource.DLClass.Connection.Provider
                    Case EnumerationManager.ProviderType.OLEDB
                        deleteSQLstmt.Append("=@" + objColumnInfo.ColumnName + " AND ")
                    Case EnumerationManager.ProviderType.ODBC
                        deleteSQLstmt.Append("=? AND ")
                    Case EnumerationManager.ProviderType.Oracle
                        deleteSQLstmt.Append("=:p" + objColumnInfo.ColumnName + " AND ")
                    Case Else
                        deleteSQLstmt.Append("=@" + objColumnInfo.ColumnName + " AND ")
                End Select
                Program.ConnectionBuilderInstance.DataSource.DLClass.DeleteCommand.ColumList.Add(objColumnInfo)
            End If
        Next
        ' Relies on at least one key having been appended, which ValidateDeleteCommand checks
        ' before calling; two keys Id and Ver end as Id=@Id AND Ver=@Ver followed by a space.
        deleteSQLstmt.Remove(deleteSQLstmt.Length - 4, 4).ToString() 'remove last "AND "
        Return deleteSQLstmt.ToString
    End Function
End Class

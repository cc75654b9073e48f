' Fills the wizard's stored-procedure trees from the live database schema and turns the user's
' choices on the select, search and insert pages into command settings on
' ConnectionBuilderInstance.DataSource.DLClass. LoadStoredProcedures opens a connection of the
' provider type held by ConnectionBuilderInstance.Connection and reads its "Procedures" schema
' collection, so it needs that connection string to be set first. Each Validate function reads one
' page's option buttons, tree views or SQL box and returns False when a required choice is
' missing. On success it writes CommandType, ObjectName and CommandText onto the matching command.
' EnableTabs and DisableTabs switch the controls of the update, insert and delete pages together.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OracleClient
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports FenteDor.Services
Partial Public Class CommandBuilderForm
	Inherits WizardTemplate

	''' <summary>
	''' Rebuilds tvwSP and the four per-command procedure trees so that all five list the same
	''' procedure names. An unrecognised provider leaves them empty, and an exception while reading
	''' leaves them partly filled after the error is shown.
	''' </summary>
	Public Sub LoadStoredProcedures()
		'cleaning
		tvwSP.Nodes.Clear()
		' BeginUpdate on each tree suspends repainting while nodes are added, and the EndUpdate
		' calls after End Select resume it whichever provider branch ran.
		tvwSP.BeginUpdate()
		tvwInsertSP.Nodes.Clear()
		tvwInsertSP.BeginUpdate()
		tvwUpdateSP.Nodes.Clear()
		tvwUpdateSP.BeginUpdate()
		tvwDeleteSP.Nodes.Clear()
		tvwDeleteSP.BeginUpdate()
		tvwSearchSP.Nodes.Clear()
		tvwSearchSP.BeginUpdate()

		Dim node As TreeNode

		' Provider picks the ADO.NET connection class, and each branch opens it with the same
		' connection string. The Procedures collection names its columns differently per provider,
		' hence the ROUTINE_NAME, OBJECT_NAME and PROCEDURE_NAME keys below.
		Select Case ConnectionBuilderInstance.Connection.Provider
			Case EnumerationManager.ProviderType.SQLServer
				Dim SqlConnection As New SqlClient.SqlConnection
				Try
					Me.Cursor = Cursors.WaitCursor
					SqlConnection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
					SqlConnection.Open()
					Dim schema As DataTable = SqlConnection.GetSchema("Procedures")
					Dim row As DataRow
					For Each row In schema.Rows
						' Only rows whose ROUTINE_TYPE is PROCEDURE are kept. Names starting with
						' sp_ or dt_ are skipped by an ordinal, case-sensitive test, so a name
						' such as SP_Load would still be listed.
						If row("ROUTINE_TYPE").ToString = "PROCEDURE" AndAlso Not row("ROUTINE_NAME").ToString.StartsWith("sp_", StringComparison.Ordinal) AndAlso Not row("ROUTINE_NAME").ToString.StartsWith("dt_", StringComparison.Ordinal) Then
							node = New TreeNode
							node.Text = row("ROUTINE_NAME").ToString
							node.ImageIndex = 1
							tvwSP.Nodes.Add(node)
							' A TreeNode can belong to only one tree at a time, so each of the
							' other four trees receives its own clone of the node added to tvwSP.
							tvwInsertSP.Nodes.Add(node.Clone)
							tvwUpdateSP.Nodes.Add(node.Clone)
							tvwDeleteSP.Nodes.Add(node.Clone)
							tvwSearchSP.Nodes.Add(node.Clone)
						End If
					Next
					tvwSP.EndUpdate()
				Catch ex As Exception
					' Errors are shown to the user instead of propagating, so the caller gets no
					' sign that loading failed.
					UtilityManager.DisplayException(ex, Me)
				Finally
					' Close runs only if Open succeeded. The cursor set at the start of the Try is
					' put back whether or not reading failed.
					If SqlConnection.State = ConnectionState.Open Then
						SqlConnection.Close()
					End If
					Me.Cursor = Cursors.Default
				End Try
			Case EnumerationManager.ProviderType.Oracle
				Dim OracleConnection As New OracleConnection
				Try
					Me.Cursor = Cursors.WaitCursor
					OracleConnection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
					OracleConnection.Open()
					Dim schema As DataTable = OracleConnection.GetSchema("Procedures")

					tvwSP.Nodes.Clear()
					tvwSP.BeginUpdate()
					Dim row As DataRow
					' Every row of the Oracle collection is listed under its OBJECT_NAME, with no
					' type or prefix filter.
					For Each row In schema.Rows
						node = New TreeNode
						node.Text = row("OBJECT_NAME").ToString
						node.ImageIndex = 1
						tvwSP.Nodes.Add(node)
						tvwInsertSP.Nodes.Add(node.Clone)
						tvwUpdateSP.Nodes.Add(node.Clone)
						tvwDeleteSP.Nodes.Add(node.Clone)
						tvwSearchSP.Nodes.Add(node.Clone)
					Next
					tvwSP.EndUpdate()
				Catch ex As Exception
					UtilityManager.DisplayException(ex, Me)
				Finally
					If OracleConnection.State = ConnectionState.Open Then
						OracleConnection.Close()
					End If
					Me.Cursor = Cursors.Default
				End Try
			Case EnumerationManager.ProviderType.ODBC

				Dim OdbcConnection As New OdbcConnection
				Try
					Me.Cursor = Cursors.WaitCursor
					OdbcConnection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
					OdbcConnection.Open()
					Dim schema As DataTable = OdbcConnection.GetSchema("Procedures")

					tvwSP.Nodes.Clear()
					tvwSP.BeginUpdate()
					Dim row As DataRow
					For Each row In schema.Rows
						' Access lists its hidden queries as ~sq_..., so "sq_" is looked for from the
						' second character.
						If Mid(row("PROCEDURE_NAME").ToString, 2, 3) <> "sq_" AndAlso Not row("PROCEDURE_NAME").ToString.StartsWith("sp_", StringComparison.Ordinal) AndAlso Not row("PROCEDURE_NAME").ToString.StartsWith("dt_", StringComparison.Ordinal) Then
							node = New TreeNode
							node.Text = row("PROCEDURE_NAME").ToString
							node.ImageIndex = 1
							tvwSP.Nodes.Add(node)
							tvwInsertSP.Nodes.Add(node.Clone)
							tvwUpdateSP.Nodes.Add(node.Clone)
							tvwDeleteSP.Nodes.Add(node.Clone)
							tvwSearchSP.Nodes.Add(node.Clone)
						End If
					Next
					tvwSP.EndUpdate()
				Catch ex As Exception
					UtilityManager.DisplayException(ex, Me)
				Finally
					If OdbcConnection.State = ConnectionState.Open Then
						OdbcConnection.Close()
					End If
					Me.Cursor = Cursors.Default
				End Try
			' OLE DB and Access connections share this branch and both are read through
			' OleDbConnection.
			Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access
				Dim OleDbConnection As New OleDbConnection
				Try
					Me.Cursor = Cursors.WaitCursor
					OleDbConnection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
					OleDbConnection.Open()
					Dim schema As DataTable = OleDbConnection.GetSchema("Procedures")

					tvwSP.Nodes.Clear()
					tvwSP.BeginUpdate()
					Dim row As DataRow
					For Each row In schema.Rows
						' PROCEDURE_TYPE is compared as text with "3", and rows with any other
						' value are left out, along with sp_ and dt_ names.
						If row("PROCEDURE_TYPE").ToString = "3" AndAlso Not row("PROCEDURE_NAME").ToString.StartsWith("sp_", StringComparison.Ordinal) AndAlso Not row("PROCEDURE_NAME").ToString.StartsWith("dt_", StringComparison.Ordinal) Then
							node = New TreeNode
							node.Text = row("PROCEDURE_NAME").ToString
							node.ImageIndex = 1
							tvwSP.Nodes.Add(node)
							tvwInsertSP.Nodes.Add(node.Clone)
							tvwUpdateSP.Nodes.Add(node.Clone)
							tvwDeleteSP.Nodes.Add(node.Clone)
							tvwSearchSP.Nodes.Add(node.Clone)
						End If
					Next
					tvwSP.EndUpdate()
				Catch ex As Exception
					UtilityManager.DisplayException(ex, Me)
				Finally
					If OleDbConnection.State = ConnectionState.Open Then
						OleDbConnection.Close()
					End If
					Me.Cursor = Cursors.Default
				End Try
		End Select
		tvwSP.EndUpdate()
		tvwInsertSP.EndUpdate()
		tvwUpdateSP.EndUpdate()
		tvwDeleteSP.EndUpdate()
		tvwSearchSP.EndUpdate()
	End Sub

	''' <summary>
	''' Disables each direct child control of the update, insert and delete pages and leaves the
	''' select and search pages as they are. EnableTabs reverses this for the same three containers.
	''' </summary>
	Private Sub DisableTabs()
		Dim control As Control
		For Each control In UpdateCommand.Controls
			control.Enabled = False
		Next
		Dim Insertcontrol As Control
		For Each Insertcontrol In InsertCommand.Controls
			Insertcontrol.Enabled = False
		Next
		Dim Deletecontrol As Control
		For Each Deletecontrol In DeleteCommand.Controls
			Deletecontrol.Enabled = False
		Next
	End Sub

	Private Sub EnableTabs()
		Dim control As Control
		For Each control In UpdateCommand.Controls
			control.Enabled = True
		Next
		Dim Insertcontrol As Control
		For Each Insertcontrol In InsertCommand.Controls
			Insertcontrol.Enabled = True
		Next
		Dim Deletecontrol As Control
		For Each Deletecontrol In DeleteCommand.Controls
			Deletecontrol.Enabled = True
		Next
	End Sub

	''' <summary>
	''' Applies the select page to DLClass.SelectCommand in one of three modes: procedure if
	''' optSelectSP is checked, table if optSelectTable is, otherwise the free SQL box. Each failing
	''' check shows a message and returns False before anything is written, so the previous
	''' SelectCommand settings stay as they were.
	''' </summary>
	Private Function ValidateSelectCommand() As Boolean
		If optSelectSP.Checked Then
			If tvwSP.SelectedNode Is Nothing Then
				MessageBox.Show("A stored procedure for the select command must be selected")
				Return False
			End If
			ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.CommandType = EnumerationManager.CommandType.StoredProcedure
			' For a procedure named Get Orders, ObjectName is set to Get Orders and CommandText to
			' [Get Orders]. The space test after End If then brackets ObjectName too, so both end
			' as [Get Orders]. A name without spaces is stored unchanged in both.
			If tvwSP.SelectedNode.Text.IndexOf(" ") <> -1 Then
				ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ObjectName = tvwSP.SelectedNode.Text
				ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.CommandText = "[" & tvwSP.SelectedNode.Text & "]"
			Else
				ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ObjectName = tvwSP.SelectedNode.Text
				ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.CommandText = tvwSP.SelectedNode.Text
			End If
		ElseIf optSelectTable.Checked Then
			If tvwTables.SelectedNode Is Nothing Then
				MessageBox.Show("A table or view  for the select command must be selected")
				Return False
			End If
			Dim columnCheckedflag As Boolean = False
			Dim primaryKeyflag As Boolean = False

			Dim node As TreeNode
			Dim column As ColumnManager
			' Every column node is looked at, not just the checked ones. The page needs at least
			' one checked column and at least one column marked IsPrimaryKey, and these may be
			' different columns. Each node's Tag is read as a ColumnManager.
			For Each node In tvwColumns.Nodes
				If node.Checked Then
					columnCheckedflag = True
				End If
				column = node.Tag
				If column.IsPrimaryKey Then
					primaryKeyflag = True
				End If
			Next
			If columnCheckedflag = False Then
				MessageBox.Show("At least one column  for the select command must checked")
				Return False
			End If
			If primaryKeyflag = False Then
				MessageBox.Show("The select command must have a primary key. To set a primary key, right click on a column and select Set As Primary Key.")
				Return False
			End If
			ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.CommandType = EnumerationManager.CommandType.Table
			ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ObjectName = tvwTables.SelectedNode.Text
			' The table's name becomes ObjectName, while the statement itself comes from
			' GetSelectCommandText.
			ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.CommandText = GetSelectCommandText()
		Else
			' Only a completely empty box is rejected, and focus moves to it so the user can type
			' the statement.
			If rtfSQL.Text = String.Empty Then
				MessageBox.Show("SQL statement  for the select command is required")
				rtfSQL.Focus()
				Return False
			End If
			ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.CommandType = EnumerationManager.CommandType.SQL
			ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.CommandText = rtfSQL.Text
			' Free SQL names no single object, so ObjectName is cleared and the bracketing step
			' below leaves it empty.
			ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ObjectName = String.Empty
		End If
		' Any ObjectName containing a space is wrapped in square brackets after the mode-specific
		' assignments. A table named Order Lines chosen in table mode is therefore stored as
		' [Order Lines], just like a procedure.
		If ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ObjectName.Contains(" ") Then
			ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ObjectName = "[" & ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ObjectName & "]"
		End If
		Return True
	End Function

	''' <summary>
	''' Mirrors ValidateSelectCommand for DLClass.SearchCommand using the search page's controls. It
	''' does not enforce a primary key, so a table with checked columns but no key column passes.
	''' </summary>
	Private Function ValidateSearchCommand() As Boolean
		If optSearchSP.Checked Then
			If tvwSearchSP.SelectedNode Is Nothing Then
				MessageBox.Show("A stored procedure for the search command must be selected")
				Return False
			End If
			ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.CommandType = EnumerationManager.CommandType.StoredProcedure
			If tvwSearchSP.SelectedNode.Text.IndexOf(" ") <> -1 Then
				ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.ObjectName = tvwSearchSP.SelectedNode.Text
				ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.CommandText = "[" & tvwSearchSP.SelectedNode.Text & "]"
			Else
				ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.ObjectName = tvwSearchSP.SelectedNode.Text
				ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.CommandText = tvwSearchSP.SelectedNode.Text
			End If
		ElseIf optSearchTable.Checked Then
			If tvwSearchTables.SelectedNode Is Nothing Then
				MessageBox.Show("A table or view  for the search command must be selected")
				Return False
			End If
			Dim columnCheckedflag As Boolean = False
			Dim primaryKeyflag As Boolean = False

			Dim node As TreeNode
			Dim column As ColumnManager
			For Each node In tvwSearchColumns.Nodes
				If node.Checked Then
					columnCheckedflag = True
				End If
				column = node.Tag
				If column.IsPrimaryKey Then
					primaryKeyflag = True
				End If
			Next
			If columnCheckedflag = False Then
				MessageBox.Show("At least one column  for the search command must checked")
				Return False
			End If
			ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.CommandType = EnumerationManager.CommandType.Table
			ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.ObjectName = tvwSearchTables.SelectedNode.Text
			ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.CommandText = GetSearchCommandText()
		Else
			If rtfSearchSQL.Text = String.Empty Then
				MessageBox.Show("SQL statement  for the search command is required")
				rtfSearchSQL.Focus()
				Return False
			End If
			ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.CommandType = EnumerationManager.CommandType.SQL
			ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.CommandText = rtfSearchSQL.Text
			ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.ObjectName = String.Empty
		End If
		If ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.ObjectName.Contains(" ") Then
			ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.ObjectName = "[" & ConnectionBuilderInstance.DataSource.DLClass.SearchCommand.ObjectName & "]"
		End If
		Return True
	End Function

	''' <summary>
	''' Fills DLClass.InsertCommand, first creating a CommandManager when none exists, so the
	''' command object may be created even when the function then returns False. A missing
	''' procedure, table, checked column or SQL text returns False with no message, and only a
	''' missing primary key is reported to the user.
	''' </summary>
	Private Function ValidateInsertCommand() As Boolean
		If ConnectionBuilderInstance.DataSource.DLClass.InsertCommand Is Nothing Then
			ConnectionBuilderInstance.DataSource.DLClass.InsertCommand = New CommandManager
		End If
		If optInsertSP.Checked Then
			If tvwInsertSP.SelectedNode Is Nothing Then
				Return False
			End If
			ConnectionBuilderInstance.DataSource.DLClass.InsertCommand.CommandType = EnumerationManager.CommandType.StoredProcedure
			If tvwInsertSP.SelectedNode.Text.IndexOf(" ") <> -1 Then
				ConnectionBuilderInstance.DataSource.DLClass.InsertCommand.ObjectName = tvwInsertSP.SelectedNode.Text
				ConnectionBuilderInstance.DataSource.DLClass.InsertCommand.CommandText = "[" & tvwInsertSP.SelectedNode.Text & "]"
			Else
				ConnectionBuilderInstance.DataSource.DLClass.InsertCommand.ObjectName = tvwInsertSP.SelectedNode.Text
				ConnectionBuilderInstance.DataSource.DLClass.InsertCommand.CommandText = tvwInsertSP.SelectedNode.Text
			End If
		ElseIf optInsertTable.Checked Then
			If tvwInsertTables.SelectedNode Is Nothing Then
				Return False
			End If
			Dim columnCheckedflag As Boolean = False
			Dim primaryKeyflag As Boolean = False

			Dim node As TreeNode
			Dim column As ColumnManager
			For Each node In tvwInsertColumns.Nodes
				If node.Checked Then
					columnCheckedflag = True
				End If
				column = node.Tag
				If column.IsPrimaryKey Then
					primaryKeyflag = True
				End If
			Next
			If columnCheckedflag = False Then
				Return False
			End If
			If primaryKeyflag = False Then
				MessageBox.Show("The insert command must have a primary key. To set a primary key, right click on a column and select Set As Primary Key.")
				Return False
			End If
			ConnectionBuilderInstance.DataSource.DLClass.InsertCommand.CommandType = EnumerationManager.CommandType.Table
			ConnectionBuilderInstance.DataSource.DLClass.InsertCommand.ObjectName = tvwInsertTables.SelectedNode.Text
			ConnectionBuilderInstance.DataSource.DLClass.InsertCommand.CommandText = GetInsertCommandText()
		Else
			If rtfInsertSQL.Text = String.Empty Then
				Return False
			End If
			ConnectionBuilderInstance.DataSource.DLClass.InsertCommand.CommandType = EnumerationManager.CommandType.SQL
			ConnectionBuilderInstance.DataSource.DLClass.InsertCommand.CommandText = Me.rtfInsertSQL.Text
			ConnectionBuilderInstance.DataSource.DLClass.InsertCommand.ObjectName = String.Empty
		End If
		If ConnectionBuilderInstance.DataSource.DLClass.InsertCommand.ObjectName.Contains(" ") Then
			ConnectionBuilderInstance.DataSource.DLClass.InsertCommand.ObjectName = "[" & ConnectionBuilderInstance.DataSource.DLClass.InsertCommand.ObjectName & "]"
		End If
		Return True
	End Function

End Class

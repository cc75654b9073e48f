' Fills the command builder's table lists from the database schema reachable through
' Program.ConnectionBuilderInstance.Connection. The provider type picks which ADO.NET connection
' class is opened and which schema rows count as user tables or views. Each accepted row becomes
' one node in tvwTables, and a clone of that node goes into the update, insert, delete and search
' table trees, so all five lists show the same names. The column trees are only emptied here, so
' no columns from an earlier table list remain.
Imports FenteDor.Services.Interfaces

Partial Public Class CommandBuilderForm
    Inherits WizardTemplate

    '----------------------------------------------------------------------------------------------
    ' LoadTables
    '

    Public Sub LoadTables()

      ' objNode is rebuilt for each accepted row, and drTable is the loop variable shared by every
      ' provider branch.
      Dim objNode As TreeNode, drTable As DataRow

      ' Clearing first lets the method be called again without duplicating nodes.
      tvwTables.Nodes.Clear()

      tvwInsertTables.Nodes.Clear()
      tvwDeleteTables.Nodes.Clear()
      tvwUpdateTables.Nodes.Clear()
      tvwSearchTables.Nodes.Clear()

      tvwColumns.Nodes.Clear()
      tvwUpdateColumns.Nodes.Clear()
      tvwInsertColumns.Nodes.Clear()
      tvwDeleteColumns.Nodes.Clear()
      tvwSearchColumns.Nodes.Clear()

      ' BeginUpdate stops repainting until the matching EndUpdate calls after the Select, so the
      ' trees redraw once instead of once per added node.
      tvwTables.BeginUpdate()
      tvwUpdateTables.BeginUpdate()
      tvwInsertTables.BeginUpdate()
      tvwDeleteTables.BeginUpdate()
      tvwSearchTables.BeginUpdate()

      ' If the provider matches none of the cases, the trees stay empty but still receive
      ' EndUpdate.
      Select Case Program.ConnectionBuilderInstance.Connection.Provider

        Case EnumerationManager.ProviderType.SQLServer

          Dim objConnection As New SqlClient.SqlConnection

          Try
            ' The wait cursor is set inside the Try, so the Finally block restores it even when
            ' Open or GetSchema throws.
            Me.Cursor = Cursors.WaitCursor
            objConnection.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
            objConnection.Open()

            ' GetSchema("Tables") returns a DataTable with one row per schema object, and the
            ' TABLE_NAME and TABLE_TYPE columns are read from each row.
            Dim dtSchema As DataTable =
              objConnection.GetSchema("Tables")

            For Each drTable In dtSchema.Rows

              ' ToUpper makes the test case-insensitive, so a type of "view" is accepted, while
              ' "SYSTEM VIEW" matches neither value and is skipped.
              If drTable("TABLE_TYPE").ToString.ToUpper = "BASE TABLE" OrElse
                 drTable("TABLE_TYPE").ToString.ToUpper = "VIEW" Then

                ' When Program.IsEvaluation is true, only names contained in
                ' Program.NorthwindTables are listed, and all other tables are silently omitted.
                If Program.IsEvaluation Then

                  If Program.NorthwindTables.Contains(drTable("TABLE_NAME").ToString) Then

                    ' One node is built and then cloned for the four other trees, because a
                    ' WinForms TreeNode can belong to only one tree at a time.
                    objNode = New TreeNode
                    objNode.Text = drTable("TABLE_NAME").ToString
                    ' ImageIndex 0 selects the first image in each tree's ImageList.
                    objNode.ImageIndex = 0
                    tvwTables.Nodes.Add(objNode)
                    tvwUpdateTables.Nodes.Add(objNode.Clone)
                    tvwInsertTables.Nodes.Add(objNode.Clone)
                    tvwDeleteTables.Nodes.Add(objNode.Clone)
                    tvwSearchTables.Nodes.Add(objNode.Clone)

                  End If

                Else

                  objNode = New TreeNode
                  objNode.Text = drTable("TABLE_NAME").ToString
                  objNode.ImageIndex = 0
                  tvwTables.Nodes.Add(objNode)
                  tvwUpdateTables.Nodes.Add(objNode.Clone)
                  tvwInsertTables.Nodes.Add(objNode.Clone)
                  tvwDeleteTables.Nodes.Add(objNode.Clone)
                  tvwSearchTables.Nodes.Add(objNode.Clone)

                End If

              End If

            Next

          Catch ex As Exception
            ' An error stops the row loop, but nodes already added stay in the trees.
            UtilityManager.DisplayException(ex, Me)
          Finally
            ' The state check avoids closing a connection that never opened, for example when Open
            ' itself threw.
            If objConnection.State = ConnectionState.Open Then
              objConnection.Close()
            End If
            Me.Cursor = Cursors.Default
          End Try

        ' The Oracle schema rows carry their kind in a TYPE column, and every row whose type is
        ' not SYSTEM is kept.
        Case EnumerationManager.ProviderType.Oracle

          Dim objConnection As New OracleClient.OracleConnection

          Try
            Me.Cursor = Cursors.WaitCursor
            objConnection.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
            objConnection.Open()

            Dim dtSchema As DataTable =
              objConnection.GetSchema("Tables")

            For Each drTable In dtSchema.Rows

              If drTable("TYPE").ToString.ToUpper <> "SYSTEM" Then

                If Program.IsEvaluation Then

                  If Program.NorthwindTables.Contains(drTable("TABLE_NAME").ToString) Then

                    objNode = New TreeNode
                    objNode.Text = drTable("TABLE_NAME").ToString
                    objNode.ImageIndex = 0
                    tvwTables.Nodes.Add(objNode)
                    tvwUpdateTables.Nodes.Add(objNode.Clone)
                    tvwInsertTables.Nodes.Add(objNode.Clone)
                    tvwDeleteTables.Nodes.Add(objNode.Clone)
                    tvwSearchTables.Nodes.Add(objNode.Clone)

                  End If

                Else
                  If drTable("TYPE").ToString.ToUpper <> "SYSTEM" Then
                    objNode = New TreeNode
                    objNode.Text = drTable("TABLE_NAME").ToString
                    objNode.ImageIndex = 0
                    tvwTables.Nodes.Add(objNode)
                    tvwUpdateTables.Nodes.Add(objNode.Clone)
                    tvwInsertTables.Nodes.Add(objNode.Clone)
                    tvwDeleteTables.Nodes.Add(objNode.Clone)
                    tvwSearchTables.Nodes.Add(objNode.Clone)

                  End If

                End If

              End If

            Next

          Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
          Finally
            If objConnection.State = ConnectionState.Open Then
              objConnection.Close()
            End If
            Me.Cursor = Cursors.Default
          End Try

        ' Every ODBC row whose upper-cased TABLE_TYPE is not "SYSTEM TABLE" is listed, and
        ' Program.IsEvaluation is not consulted in this branch.
        Case EnumerationManager.ProviderType.ODBC

          Dim objConnection As New Odbc.OdbcConnection

          Try
            Me.Cursor = Cursors.WaitCursor
            objConnection.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
            objConnection.Open()

            Dim dtSchema As DataTable =
              objConnection.GetSchema("Tables")

            For Each drTable In dtSchema.Rows

              If drTable("TABLE_TYPE").ToString.ToUpper <> "SYSTEM TABLE" Then

                objNode = New TreeNode
                objNode.Text = drTable("TABLE_NAME").ToString
                objNode.ImageIndex = 0
                tvwTables.Nodes.Add(objNode)
                tvwUpdateTables.Nodes.Add(objNode.Clone)
                tvwInsertTables.Nodes.Add(objNode.Clone)
                tvwDeleteTables.Nodes.Add(objNode.Clone)
                tvwSearchTables.Nodes.Add(objNode.Clone)

              End If

            Next

          Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
          Finally
            If objConnection.State = ConnectionState.Open Then
              objConnection.Close()
            End If
            Me.Cursor = Cursors.Default
          End Try

        ' OLEDB, Access, Excel and Text connections all go through OleDbConnection, so they share
        ' one schema filter.
        Case EnumerationManager.ProviderType.OLEDB,
             EnumerationManager.ProviderType.Access,
             EnumerationManager.ProviderType.Excel,
             EnumerationManager.ProviderType.Text

          Dim objConnection As New OleDb.OleDbConnection

          Try
            Me.Cursor = Cursors.WaitCursor
            objConnection.ConnectionString = Program.ConnectionBuilderInstance.Connection.ConnectionString
            objConnection.Open()

            Dim dtSchema As DataTable =
              objConnection.GetSchema("Tables")

            For Each drTable In dtSchema.Rows

              ' Rows of the three excluded types are dropped, and these comparisons use the text
              ' as returned without ToUpper, so only exact upper-case type names are excluded.
              If drTable("TABLE_TYPE").ToString <> "SYSTEM TABLE" AndAlso
                 drTable("TABLE_TYPE").ToString <> "ACCESS TABLE" AndAlso
                 drTable("TABLE_TYPE").ToString <> "SYSTEM VIEW" Then

                If Program.IsEvaluation Then

                  If Program.NorthwindTables.Contains(drTable("TABLE_NAME").ToString) Then

                    objNode = New TreeNode
                    objNode.Text = drTable("TABLE_NAME").ToString
                    objNode.ImageIndex = 0
                    tvwTables.Nodes.Add(objNode)
                    tvwUpdateTables.Nodes.Add(objNode.Clone)
                    tvwInsertTables.Nodes.Add(objNode.Clone)
                    tvwDeleteTables.Nodes.Add(objNode.Clone)
                    tvwSearchTables.Nodes.Add(objNode.Clone)

                  End If

                Else

                  objNode = New TreeNode
                  objNode.Text = drTable("TABLE_NAME").ToString
                  objNode.ImageIndex = 0
                  tvwTables.Nodes.Add(objNode)
                  tvwUpdateTables.Nodes.Add(objNode.Clone)
                  tvwInsertTables.Nodes.Add(objNode.Clone)
                  tvwDeleteTables.Nodes.Add(objNode.Clone)
                  tvwSearchTables.Nodes.Add(objNode.Clone)

                End If

              End If

            Next

          Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
          Finally
            If objConnection.State = ConnectionState.Open Then
              objConnection.Close()
            End If
            Me.Cursor = Cursors.Default
          End Try

      End Select

      ' Every branch catches its own exceptions, so these EndUpdate calls run whichever provider
      ' was used, and the trees repaint with the final node lists.
      tvwTables.EndUpdate()
      tvwUpdateTables.EndUpdate()
      tvwInsertTables.EndUpdate()
      tvwDeleteTables.EndUpdate()
      tvwSearchTables.EndUpdate()

    End Sub

End Class

' A modal dialog where the user picks a lookup table, then a display column and a value column
' from that table. On load it fills tvwTables from the schema of the connection held by
' ConnectionBuilderInstance, with one branch per provider type. Selecting a table runs
' ViewColumTables once for each column tree, so both trees list the same columns. Each column node
' carries a ColumnManager in its Tag with the column's name, provider type, .NET type and key
' flags. The OK handler keeps the dialog open until a node is selected in all three trees, and
' leaves those selections on the form for the caller to read.
Imports FenteDor.Services

Public Class Lookup

    ''' <summary>
    ''' The checks run in a fixed order (table, display column, value column), so only the first
    ''' missing selection is reported on each click.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        If Me.tvwTables.SelectedNode Is Nothing Then
            MessageBox.Show("A lookup table must be selected")
            ' Resetting DialogResult to None keeps the dialog open on this click, so the user can
            ' correct the selection and press OK again.
            Me.DialogResult = Windows.Forms.DialogResult.None
            Exit Sub
        End If

        If Me.tvwDisplayMember.SelectedNode Is Nothing Then
            MessageBox.Show("A display column must be selected")
            Me.DialogResult = Windows.Forms.DialogResult.None
            Exit Sub
        End If

        If Me.tvwValueMember.SelectedNode Is Nothing Then
            MessageBox.Show("A value column must be selected")
            Me.DialogResult = Windows.Forms.DialogResult.None
            Exit Sub
        End If

        ' This point is reached only when all three trees have a selected node, so a caller that
        ' sees OK can read all three SelectedNode values.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

#Region " Public Methods "
    ''' <summary>
    ''' Clears tvwTables and rebuilds it from GetSchema("Tables"), using a connection type that
    ''' matches the current provider. Each branch opens its own connection and closes it in Finally.
    ''' Errors are shown through UtilityManager.DisplayException and are not rethrown, so any nodes
    ''' added before the failure stay in the tree. Every table node uses image index 0. A provider
    ''' that no Case matches leaves the tree empty.
    ''' </summary>
    Public Sub LoadTables()

        tvwTables.Nodes.Clear()
        ' The EndUpdate after the Select still runs when a branch fails, because every branch
        ' catches its own exceptions.
        tvwTables.BeginUpdate()

        Select Case ConnectionBuilderInstance.Connection.Provider
            Case EnumerationManager.ProviderType.SQLServer

                Dim treenode As TreeNode
                Dim sqlConnection As New System.Data.SqlClient.SqlConnection

                Try
                    Me.Cursor = Cursors.WaitCursor
                    sqlConnection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString

                    sqlConnection.Open()

                    Dim dt As DataTable
                    dt = sqlConnection.GetSchema("Tables")

                    Dim dr As DataRow

                    For Each dr In dt.Rows
                        
                        ' The SQL Server Tables collection reports TABLE_TYPE, and only "BASE
                        ' TABLE" and "VIEW" rows are kept. The comparison upper-cases the value
                        ' first, so a row reading "base table" is also kept.
                        If Not dr("TABLE_TYPE").ToString.ToUpper = "BASE TABLE" AndAlso _
                            Not dr("TABLE_TYPE").ToString.ToUpper = "VIEW" Then Continue For

                        treenode = New TreeNode
                        treenode.Text = dr("TABLE_NAME").ToString
                        treenode.ImageIndex = 0
                        tvwTables.Nodes.Add(treenode)
                    Next
                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    If sqlConnection.State = ConnectionState.Open Then
                        sqlConnection.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try

            Case EnumerationManager.ProviderType.Oracle
                Dim oracleConnection As New System.Data.OracleClient.OracleConnection
                Dim tableNode As TreeNode
                Try
                    Me.Cursor = Cursors.WaitCursor
                    oracleConnection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    oracleConnection.Open()

                    Dim dt As DataTable
                    dt = oracleConnection.GetSchema("Tables")

                    Dim dr As DataRow

                    For Each dr In dt.Rows
                        ' The Oracle Tables collection has a TYPE column instead of TABLE_TYPE.
                        ' Only rows whose TYPE upper-cases to "SYSTEM" are skipped, and every
                        ' other row becomes a node.
                        If dr("TYPE").ToString.ToUpper = "SYSTEM" Then
                            Continue For
                        End If

                        tableNode = New TreeNode()
                        tableNode.Text = dr("TABLE_NAME").ToString()
                        tableNode.ImageIndex = 0
                        tvwTables.Nodes.Add(tableNode)
                    Next

                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    If oracleConnection.State = ConnectionState.Open Then
                        oracleConnection.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try



            Case EnumerationManager.ProviderType.ODBC
                Dim odbcConnection As New System.Data.Odbc.OdbcConnection
                Dim tableNode As TreeNode
                Try
                    Me.Cursor = Cursors.WaitCursor
                    odbcConnection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    odbcConnection.Open()

                    Dim dt As DataTable
                    dt = odbcConnection.GetSchema("Tables")

                    Dim dr As DataRow

                    For Each dr In dt.Rows
                        ' For ODBC, every row is kept except TABLE_TYPE "SYSTEM TABLE", compared
                        ' without regard to case, so views and other object types are listed too.
                        If Not dr("TABLE_TYPE").ToString.ToUpper = "SYSTEM TABLE" Then
                            tableNode = New TreeNode()
                            tableNode.Text = dr("TABLE_NAME").ToString()
                            tableNode.ImageIndex = 0
                            tvwTables.Nodes.Add(tableNode)
                        End If
                    Next

                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    If odbcConnection.State = ConnectionState.Open Then
                        odbcConnection.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try



            ' OLEDB, Access, Excel and Text sources all share the OleDb connection path, differing
            ' only in the connection string the builder supplies.
            Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access, EnumerationManager.ProviderType.Excel, EnumerationManager.ProviderType.Text
                Dim oledbConnection As New System.Data.OleDb.OleDbConnection
                Dim tableNode As TreeNode
                Try
                    Me.Cursor = Cursors.WaitCursor
                    oledbConnection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    oledbConnection.Open()

                    Dim dt As DataTable
                    dt = oledbConnection.GetSchema("Tables")

                    Dim dr As DataRow

                    For Each dr In dt.Rows
                        ' Both "SYSTEM TABLE" and "SYSTEM VIEW" rows are skipped here. The
                        ' comparison is exact, with no upper-casing.
                        If Not dr("TABLE_TYPE").ToString() = "SYSTEM TABLE" AndAlso Not dr("TABLE_TYPE").ToString() = "SYSTEM VIEW" Then
                            tableNode = New TreeNode()
                            tableNode.Text = dr("TABLE_NAME").ToString()
                            tableNode.ImageIndex = 0
                            tvwTables.Nodes.Add(tableNode)
                        End If
                    Next

                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    If oledbConnection.State = ConnectionState.Open Then
                        oledbConnection.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try
        End Select

        tvwTables.EndUpdate()
    End Sub

    ''' <summary>
    ''' Fills tvwColumns with the columns of TableName by running "Select * from" the table and
    ''' reading the reader's schema table rather than its rows. A primary key gets image 2 and a
    ''' checked box, a foreign key gets image 4, and any other column gets image 3. The primary key
    ''' check wins when both apply. Key lookups use tvwTables.SelectedNode.Text, so a table must
    ''' already be selected when this runs.
    ''' </summary>
    Private Sub ViewColumTables(ByVal TableName As String, ByVal tvwColumns As TreeView)

        tvwColumns.Visible = True
        Dim nodText As TreeNode
        Dim booPrimary As Boolean = False
        Dim booForeignKey As Boolean = False
        ' A name containing a space is wrapped in brackets, so Order Details becomes [Order
        ' Details]. A name that already starts with "[" is left unchanged.
        If TableName.IndexOf(" ") <> -1 AndAlso Not TableName.StartsWith("[") Then
            TableName = "[" + TableName + "]"
        End If

        Select Case ConnectionBuilderInstance.Connection.Provider
            Case EnumerationManager.ProviderType.SQLServer

                Dim sqlConnection As New System.Data.SqlClient.SqlConnection

                Try
                    Me.Cursor = Cursors.WaitCursor

                    sqlConnection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    sqlConnection.Open()
                    tvwColumns.Nodes.Clear()
                    tvwColumns.BeginUpdate()
                    ' The table name is concatenated straight into the query text, so the
                    ' bracketing above is what allows names that contain spaces.
                    Dim sqlCmd As New SqlClient.SqlCommand("Select * from " & TableName, sqlConnection)
                    Dim dr As SqlClient.SqlDataReader
                    dr = sqlCmd.ExecuteReader
                    Dim dt As DataTable
                    ' GetSchemaTable returns one row per result column, holding fields such as
                    ' ColumnName, ProviderType and ColumnSize. These rows, not the data, drive the
                    ' loop below.
                    dt = dr.GetSchemaTable()
                    dr.Close()
                    sqlConnection.Close()

                    Dim column As ColumnManager
                    Dim row As DataRow

                    For Each row In dt.Rows
                        column = New ColumnManager()
                        nodText = New TreeNode
                        nodText.Text = row("ColumnName").ToString
                        column.ColumnName = row("ColumnName").ToString
                        ' ProviderType holds the provider's integer type code, which is cast to
                        ' SqlDbType. The enum's name is then passed to UtilityManager to get the
                        ' matching .NET type.
                        column.SqlDataType = DirectCast(row("ProviderType"), SqlDbType)
                        column.DataType = UtilityManager.GetNETTypeFromSQLType(column.SqlDataType.ToString)

                        ' In this branch the key lookups are not wrapped in their own Try, so an
                        ' exception from them goes to the outer Catch and stops adding the
                        ' remaining columns.
                        If SchemaManager.IsPrimaryKey(ConnectionBuilderInstance.Connection.OledbConnectionString, row("ColumnName").ToString, tvwTables.SelectedNode.Text) Then
                            nodText.ImageIndex = 2
                            nodText.Checked = True
                            column.IsPrimaryKey = True
                        ElseIf SchemaManager.IsForeignKey(ConnectionBuilderInstance.Connection.OledbConnectionString, row("ColumnName").ToString, tvwTables.SelectedNode.Text) Then
                             nodText.ImageIndex = 4
                             column.IsForeignKey = True
                        Else
                            nodText.ImageIndex = 3
                        End If
                        nodText.Tag = column
                        tvwColumns.Nodes.Add(nodText)
                    Next


                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    ' EndUpdate sits in Finally, so the tree resumes drawing even when the query
                    ' or a lookup fails.
                    tvwColumns.EndUpdate()
                    If sqlConnection.State = ConnectionState.Open Then
                        sqlConnection.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try

            Case EnumerationManager.ProviderType.Oracle
                Dim oracleConnection As New System.Data.OracleClient.OracleConnection
                Dim col As ColumnManager
                Try
                    Me.Cursor = Cursors.WaitCursor
                    oracleConnection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    oracleConnection.Open()
                    tvwColumns.Nodes.Clear()
                    tvwColumns.BeginUpdate()
                    ' Oracle quotes identifiers with double quotes, so bracket characters are
                    ' swapped. For example, [Order Details] becomes "Order Details".
                    Dim cmd As New System.Data.OracleClient.OracleCommand("Select * from " & TableName.Replace("[", """").Replace("]", """"), oracleConnection)
                    Dim dr As System.Data.OracleClient.OracleDataReader
                    dr = cmd.ExecuteReader
                    Dim dt As DataTable
                    dt = dr.GetSchemaTable()
                    dr.Close()

                    For Each row As DataRow In dt.Rows
                        col = New ColumnManager()
                        nodText = New TreeNode           
                        nodText.Text = row("ColumnName").ToString
                        col.ColumnName = row("ColumnName").ToString
                        col.OracleDataType = DirectCast(row("ProviderType"), System.Data.OracleClient.OracleType)
                        col.DataType = UtilityManager.GetNETTypeFromOracleType(col.OracleDataType.ToString)
                        ' Both flags are reset for each column so that a lookup that throws cannot
                        ' leave the previous column's result in place.
                        booPrimary = False
                        booForeignKey = False

                        ' Exceptions from either lookup are swallowed. If IsPrimaryKey returns
                        ' True and IsForeignKey then throws, booPrimary stays True. If the first
                        ' call throws, both flags stay False and the column shows as a plain
                        ' column.
                        Try
                            booPrimary = SchemaManager.IsPrimaryKey(ConnectionBuilderInstance.Connection.OledbConnectionString, row("ColumnName").ToString, tvwTables.SelectedNode.Text)
                            booForeignKey = SchemaManager.IsForeignKey(ConnectionBuilderInstance.Connection.OledbConnectionString, row("ColumnName").ToString, tvwTables.SelectedNode.Text)
                        Catch
                        End Try

                        If booPrimary Then
                            nodText.ImageIndex = 2
                            nodText.Checked = True
                            col.IsPrimaryKey = True
                        ElseIf booForeignKey Then
                            nodText.ImageIndex = 4
                            col.IsForeignKey = True
                        Else
                            nodText.ImageIndex = 3
                        End If

                        nodText.Tag = col
                        tvwColumns.Nodes.Add(nodText)
                    Next

                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    tvwColumns.EndUpdate()
                    If oracleConnection.State = ConnectionState.Open Then
                        oracleConnection.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try


            Case EnumerationManager.ProviderType.ODBC

                Dim odbcConnection As New System.Data.Odbc.OdbcConnection
                Dim col As ColumnManager
                Try
                    Me.Cursor = Cursors.WaitCursor
                    odbcConnection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    odbcConnection.Open()
                    tvwColumns.Nodes.Clear()
                    tvwColumns.BeginUpdate()
                    Dim cmd As New Odbc.OdbcCommand("Select * from " & TableName, odbcConnection)
                    Dim dr As Odbc.OdbcDataReader
                    dr = cmd.ExecuteReader
                    Dim dt As DataTable
                    dt = dr.GetSchemaTable()
                    dr.Close()


                    For Each row As DataRow In dt.Rows
                        col = New ColumnManager()

                        nodText = New TreeNode                  
                        nodText.Text = row("ColumnName").ToString
                        col.ColumnName = row("ColumnName").ToString
                        ' The ODBC ProviderType code is cast to OdbcType, and its name is mapped
                        ' to a .NET type through UtilityManager.GetNETTypeFromOdbcType.
                        col.OdbcDataType = DirectCast(row("ProviderType"), System.Data.Odbc.OdbcType)
                        col.DataType = UtilityManager.GetNETTypeFromOdbcType(col.OdbcDataType.ToString)
                        booPrimary = False
                        booForeignKey = False

                        Try
                            booPrimary = SchemaManager.IsPrimaryKey(ConnectionBuilderInstance.Connection.OledbConnectionString, row("ColumnName").ToString, tvwTables.SelectedNode.Text)
                            booForeignKey = SchemaManager.IsForeignKey(ConnectionBuilderInstance.Connection.OledbConnectionString, row("ColumnName").ToString, tvwTables.SelectedNode.Text)
                        Catch
                        End Try

                        If booPrimary Then
                            nodText.ImageIndex = 2
                            nodText.Checked = True
                            col.IsPrimaryKey = True
                        ElseIf booForeignKey Then
                            nodText.ImageIndex = 4
                            col.IsForeignKey = True
                        Else
                            nodText.ImageIndex = 3
                        End If

                        nodText.Tag = col
                        tvwColumns.Nodes.Add(nodText)
                    Next

                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    tvwColumns.EndUpdate()
                    If odbcConnection.State = ConnectionState.Open Then
                        odbcConnection.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try


            Case EnumerationManager.ProviderType.OLEDB, EnumerationManager.ProviderType.Access, EnumerationManager.ProviderType.Excel, EnumerationManager.ProviderType.Text

                Dim oleConnection As New System.Data.OleDb.OleDbConnection
                Dim col As ColumnManager

                Try
                    Me.Cursor = Cursors.WaitCursor

                    oleConnection.ConnectionString = ConnectionBuilderInstance.Connection.ConnectionString
                    oleConnection.Open()
                    Dim cmd As New OleDb.OleDbCommand("Select * from " & TableName, oleConnection)
                    Dim dr As OleDb.OleDbDataReader
                    dr = cmd.ExecuteReader

                    Dim dt As DataTable
                    dt = dr.GetSchemaTable()

                    dr.Close()

                    ' In this branch the tree is cleared only after the schema has been read. If
                    ' opening the connection or running the query fails, the previous column nodes
                    ' stay visible.
                    tvwColumns.Nodes.Clear()
                    tvwColumns.BeginUpdate()
                    For Each row As DataRow In dt.Rows
                        col = New ColumnManager
                        nodText = New TreeNode
                        nodText.Text = row("ColumnName").ToString
                        col.ColumnName = row("ColumnName").ToString
                        ' ColumnSize is copied into the ColumnManager only on the OleDb path; the
                        ' other providers leave it unset.
                        col.ColumnSize = row("ColumnSize").ToString
                        ' The OleDb ProviderType code is cast to OleDbType, and its enum name is
                        ' mapped to a .NET type below.
                        col.OleDbDataType = DirectCast(row("ProviderType"), System.Data.OleDb.OleDbType)
                        col.DataType = UtilityManager.GetNETTypeFromOleDbType(col.OleDbDataType.ToString)
                        booPrimary = False
                        booForeignKey = False

                        Try
                            booPrimary = SchemaManager.IsPrimaryKey(ConnectionBuilderInstance.Connection.OledbConnectionString, row("ColumnName").ToString, tvwTables.SelectedNode.Text)
                            booForeignKey = SchemaManager.IsForeignKey(ConnectionBuilderInstance.Connection.OledbConnectionString, row("ColumnName").ToString, tvwTables.SelectedNode.Text)
                        Catch
                        End Try

                        If booPrimary Then
                            nodText.ImageIndex = 2
                            nodText.Checked = True
                            col.IsPrimaryKey = True
                        ElseIf booForeignKey Then
                            nodText.ImageIndex = 4
                            col.IsForeignKey = True
                        Else
                            nodText.ImageIndex = 3
                        End If

                        nodText.Tag = col
                        tvwColumns.Nodes.Add(nodText)
                    Next
                    tvwColumns.EndUpdate()

                Catch ex As Exception
                    UtilityManager.DisplayException(ex, Me)
                Finally
                    If oleConnection.State = ConnectionState.Open Then
                        oleConnection.Close()
                    End If
                    Me.Cursor = Cursors.Default
                End Try

        End Select
    End Sub


    ''' <summary>
    ''' The table list is loaded when the form loads, so the dialog always opens with the current
    ''' connection's tables.
    ''' </summary>
    Private Sub Lookup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        LoadTables()
    End Sub

    ''' <summary>
    ''' Brackets the selected node's own text when it contains a space, then fills both column trees
    ''' from that table. Because the node text itself changes, the tree shows [Order Details]. Later
    ''' reads of SelectedNode.Text, including the key lookups and the caller after OK, also get the
    ''' bracketed form.
    ''' </summary>
    Private Sub tvwTables_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwTables.AfterSelect
        Try
            ' The StartsWith check means a node that has already been bracketed is not wrapped
            ' again when it is selected a second time.
            If tvwTables.SelectedNode.Text.Contains(" ") AndAlso Not tvwTables.SelectedNode.Text.StartsWith("[") Then
                tvwTables.SelectedNode.Text = "[" + Me.tvwTables.SelectedNode.Text + "]"
            End If
            ' The name passed in already starts with "[", so the bracketing check inside
            ' ViewColumTables leaves it unchanged. The same table feeds both the display and the
            ' value trees, which is why their column lists always match.
            ViewColumTables(tvwTables.SelectedNode.Text, Me.tvwDisplayMember)
            ViewColumTables(tvwTables.SelectedNode.Text, Me.tvwValueMember)
        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        End Try
    End Sub

#End Region


End Class

''' <summary>
''' Lets the user link the wizard's main data source to a child data-entry data source by pairing
''' one parent column with one child column, and turns each pair into a ChildDataSourceManager
''' stored on Program.ConnectionBuilderInstance.DataSource. Choosing a data source in the combo
''' loads its saved XML definition, fills the child and parent column trees and preselects the first
''' pair of columns with the same name. AddRelation then moves the selected pair into the relation
''' tree, and BuildChildDataSource writes the child's select command. On load, relations saved on
''' the existing data source are replayed through the same select, load and add steps. Removing a
''' relation puts its columns back and drops its manager, choosing "[None]" clears everything, and
''' Next validates the form before showing the finish step.
''' </summary>
Public Class ChildDataSourceFormBuilder
    Inherits WizardTemplate
    ''' <summary>
    ''' Holds the child definition file last loaded by LoadChildDataSource; loading it first makes a
    ''' missing or malformed file throw before any tree is touched.
    ''' </summary>
    Dim XmlDoc As Xml.XmlDocument
    ''' <summary>
    ''' Full path of the child definition file, built from the project directory, the DataEntry
    ''' folder and the combo text.
    ''' </summary>
    Dim CommandPath As String
    ''' <summary>
    ''' Child data source currently shown in the child column tree; BuildChildDataSource copies its
    ''' names, provider, parameters and mappings, and ClearForm resets it to Nothing.
    ''' </summary>
    Dim ChildDataSource As DataSourceManager
    ''' <summary>
    ''' Select list built from the child's primary key columns, each followed by ", ", for example
    ''' "Select OrderId, LineNo, "; BuildChildDataSource trims the trailing separator.
    ''' </summary>
    Dim SelectFrom As String = String.Empty
    ''' <summary>
    ''' Project name
    ''' </summary>
    Dim ProjectName As String = Program.ProjectName

#Region " Form Event Handles "

    ''' <summary>
    ''' Constructor and initialize component
    ''' </summary>
    Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' On load
    ''' </summary>
    Private Sub ChildDataSourceFormBuilder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Load errors are reported, and the form still opens with whatever was restored before the
        ' failure.
        Try

            ' Fills the combo with the project's data-entry data sources; index 0 is then selected
            ' as the starting choice.
            UtilityManager.LoadDataEntryDataSources(Me.cboDataSources, ProjectName)

            Me.cboDataSources.SelectedIndex = 0
            ' Replays each saved relation: select its data source, reload the column trees,
            ' restore the text boxes, select both columns by name and add the relation again, so
            ' the child list is rebuilt from scratch.
            If Not Program.ConnectionBuilderInstance.ExistingDataSource Is Nothing Then
                If Not Program.ConnectionBuilderInstance.ExistingDataSource.ChildDataSources Is Nothing Then
                    Dim index As Integer

                    For Each child As ChildDataSourceManager In Program.ConnectionBuilderInstance.ExistingDataSource.ChildDataSources
                        For Each relation As RelationManager In child.RelationshipList
                            ' FindStringExact matches the first item equal to the name,
                            ' ignoring case.
                            index = cboDataSources.FindStringExact(child.Name)
                            If index <> -1 Then
                                cboDataSources.SelectedIndex = index
                                ' Reloading for every relation matters because AddRelation removes
                                ' the used columns from both trees, and the next Find needs them
                                ' back.
                                Me.LoadChildDataSource()
                            End If

                            ' Saved values overwrite the defaults LoadChildDataSource proposes,
                            ' since it fills these boxes only when they are empty.
                            Me.txtClassName.Text = child.CollectionClassName
                            Me.txtChildTable.Text = child.ChildTable

                            ' Find matches on the node Name key, which LoadChildDataSource sets to
                            ' the column name, and searches nested nodes too.
                            Dim ParentTreeNode As TreeNode() = tvwParentColumns.Nodes.Find(relation.ParentColumn.ColumnName, True)
                            If ParentTreeNode.Length > 0 Then
                                tvwParentColumns.SelectedNode = ParentTreeNode(0)
                            End If

                            Dim ChildTreeNode As TreeNode() = tvwChildColumns.Nodes.Find(relation.ChildColumn.ColumnName, True)
                            If ChildTreeNode.Length > 0 Then
                                tvwChildColumns.SelectedNode = ChildTreeNode(0)
                            End If

                            ' AddRelation does nothing unless both a parent and a child column
                            ' were found and selected.
                            Me.AddRelation()
                        Next
                    Next
                End If
            End If
        Catch ex As Exception
            ' Load errors are shown in the application's exception display rather than a plain
            ' message box.
            UtilityManager.DisplayException(ex, Me)
        End Try
    End Sub

#End Region

#Region " Loading "

    ''' <summary>
    ''' On Selection change or click
    ''' </summary>
    Private Sub cboDataSources_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDataSources.SelectionChangeCommitted
        Try
            ' SelectionChangeCommitted fires only on a user choice, so the code's own
            ' SelectedIndex changes do not reload here.
            Me.LoadChildDataSource()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Load child
    ''' </summary>
    Private Sub LoadChildDataSource()
        ' "[None]" means no child data source; any other item loads its file, and "[None]" clears
        ' the form, including every child data source already built.
        If Me.cboDataSources.SelectedItem.ToString <> "[None]" Then
            CommandPath = UtilityManager.GetProjectDirectory(ProjectName) & "\DataEntry\" & Me.cboDataSources.SelectedItem.ToString & ".xml"
            XmlDoc = New Xml.XmlDocument
            XmlDoc.Load(CommandPath)

            Dim TempNode As TreeNode
            Dim dsTemp As New DataSourceManager
            ' The returned manager, not dsTemp, becomes the current child; when it is Nothing the
            ' child tree is left as it was but the parent tree is still rebuilt.
            ChildDataSource = UtilityManager.LoadDataEntryDataSource(CommandPath, dsTemp)
            If Not ChildDataSource Is Nothing Then
                Me.tvwChildColumns.Nodes.Clear()
                ' Restarted for each load so primary keys from an earlier child do not carry over.
                Me.SelectFrom = "Select "
                For Each column As ColumnManager In ChildDataSource.DLClass.SelectCommand.ColumList
                    TempNode = New TreeNode
                    TempNode = New TreeNode
                    TempNode.Text = column.ColumnName
                    TempNode.Name = column.ColumnName
                    ' Icons: 2 for a primary key, 4 for a foreign key, 3 for any other column;
                    ' only primary keys join the select list.
                    If column.IsPrimaryKey Then
                        TempNode.ImageIndex = 2
                        Me.SelectFrom = SelectFrom & column.ColumnName & ", "
                    ElseIf column.IsForeignKey Then
                        TempNode.ImageIndex = 4
                    Else
                        TempNode.ImageIndex = 3
                    End If
                    ' The ColumnManager in the Tag is what BuildChildDataSource later reads as the
                    ' relation's parent or child column.
                    TempNode.Tag = column

                    tvwChildColumns.Nodes.Add(TempNode)
                Next

            End If

            tvwParentColumns.Nodes.Clear()
            ' Parent columns come from the main data source's select command, with the same icon
            ' rules as the child tree.
            For Each column As ColumnManager In Program.ConnectionBuilderInstance.DataSource.DLClass.SelectCommand.ColumList
                TempNode = New TreeNode
                TempNode = New TreeNode
                TempNode.Text = column.ColumnName
                TempNode.Name = column.ColumnName
                If column.IsPrimaryKey Then
                    TempNode.ImageIndex = 2
                ElseIf column.IsForeignKey Then
                    TempNode.ImageIndex = 4
                Else
                    TempNode.ImageIndex = 3
                End If
                TempNode.Tag = column

                tvwParentColumns.Nodes.Add(TempNode)
            Next

            ' Preselects the first parent column whose text equals a child column text;
            ' String.Compare here is case-sensitive, so "OrderId" and "orderid" do not match.
            For Each ParentNode As TreeNode In tvwParentColumns.Nodes
                For Each ChildNode As TreeNode In tvwChildColumns.Nodes
                    If String.Compare(ParentNode.Text, ChildNode.Text) = 0 Then
                        tvwChildColumns.SelectedNode = ChildNode
                        tvwParentColumns.SelectedNode = ParentNode
                        Exit For
                    End If
                Next
                ' Once a child column is selected, the outer loop stops, leaving the earliest
                ' match selected.
                If Not tvwChildColumns.SelectedNode Is Nothing Then
                    Exit For
                End If
            Next

            ' Defaults are applied only to empty boxes, so a value typed or restored earlier
            ' survives a reload.
            If txtChildTable.Text = String.Empty Then
                ' A table name can only be proposed when the child's select command reads a table
                ' directly; for other command types the user must type it.
                If Not ChildDataSource Is Nothing AndAlso ChildDataSource.DLClass.SelectCommand.CommandType = EnumerationManager.CommandType.Table Then
                    txtChildTable.Text = ChildDataSource.DLClass.SelectCommand.ObjectName
                End If
            End If

            If txtClassName.Text = String.Empty AndAlso Not ChildDataSource Is Nothing Then
                ' Example: a business class "Order" gives the default collection name
                ' "OrderCollection".
                txtClassName.Text = ChildDataSource.BLClass.ClassName & "Collection"
            End If
        Else
            Me.ClearForm()
        End If
    End Sub

#End Region

#Region " ChildDataSource Seting "

    ''' <summary>
    ''' Build child data source manager
    ''' </summary>
    Private Sub BuildChildDataSource(ByVal RelationNode As TreeNode)
        Dim child As ChildDataSourceManager
        ' Each condition is appended with a trailing " AND ", which is trimmed after the Select
        ' Case.
        Dim sqlWhere As String = " Where "

        Try
            ' ClearForm sets the list to Nothing, so it is recreated here before the first child
            ' is added.
            If Program.ConnectionBuilderInstance.DataSource.ChildDataSources Is Nothing Then
                Program.ConnectionBuilderInstance.DataSource.ChildDataSources = New List(Of ChildDataSourceManager)
            End If

            ' One ChildDataSourceManager is built per relation node, each holding exactly one
            ' relation.
            child = New ChildDataSourceManager
            child.ParameterList = New List(Of ParameterManager)
            child.PLMappingList = New List(Of PLMappingManager)
            child.RelationshipList = New List(Of RelationManager)

            child.Name = Me.ChildDataSource.Name
            child.ChildTable = Me.txtChildTable.Text
            child.ChildClassName = Me.ChildDataSource.BLClass.ClassName
            child.ChildDLClassName = Me.ChildDataSource.DLClass.ClassName
            child.CollectionClassName = Me.txtClassName.Text
            child.Provider = ChildDataSource.DLClass.Connection.Provider

            child.ParameterList = Me.ChildDataSource.DLClass.SelectCommand.ParameterList
            child.PLMappingList = Me.ChildDataSource.DataEntryFormClass.PLMappingList

            Dim relation As New RelationManager
            ' The relation node built by AddRelation holds "ParentColumn" first and "ChildColumn"
            ' last, each with one cloned column node whose Tag is the ColumnManager.
            relation.ParentColumn = RelationNode.FirstNode.FirstNode.Tag
            relation.ChildColumn = RelationNode.LastNode.FirstNode.Tag

            child.RelationshipList.Add(relation)
            ' The parameter marker depends on the provider: ":p" plus the name for Oracle, a
            ' positional "?" for ODBC, and "@" plus the name otherwise. The column name comes
            ' from the child column node and the parameter name from the parent column node.
            Select Case child.Provider
                Case EnumerationManager.ProviderType.Oracle
                    sqlWhere = sqlWhere & RelationNode.LastNode.FirstNode.Text & " = " & ":p" & _
                        RelationNode.FirstNode.FirstNode.Text & " AND "
                Case EnumerationManager.ProviderType.ODBC
                    sqlWhere = sqlWhere & RelationNode.LastNode.FirstNode.Text & " = ? AND "
                Case Else
                    sqlWhere = sqlWhere & RelationNode.LastNode.FirstNode.Text & " = " & "@" & _
                        RelationNode.FirstNode.FirstNode.Text & " AND "
            End Select

            ' Worked example with key OrderId, table OrderLines and the default provider: "Select
            ' OrderId, " loses its last two characters, and the result is "Select OrderId From
            ' OrderLines Where OrderId = @OrderId" after the five-character " AND " is removed.
            Dim selectText As String = Me.SelectFrom.Remove(Me.SelectFrom.Length - 2, 2) & " From " & Me.txtChildTable.Text
            sqlWhere = sqlWhere.Remove(sqlWhere.Length - 5, 5)
            child.CommandText = selectText & sqlWhere

            ' The new child is added to the main data source and also stored in the relation
            ' node's Tag, which replaces the "Relation" marker so Remove and AfterSelect can find
            ' it.
            Program.ConnectionBuilderInstance.DataSource.ChildDataSources.Add(child)
            RelationNode.Tag = child
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

#End Region

#Region " Command Button Click "

    ''' <summary>
    ''' On next click
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Try
            ' ValidateForm shows its own message, so an invalid form just stays open.
            If Not Me.ValidateForm() Then Exit Sub
            ' The finish form is created once and reused on later visits.
            If Program.FinishInstance Is Nothing Then
                Program.FinishInstance = New FinishForm
            End If
            ' The form is hidden rather than closed, so Previous from the finish step can show it
            ' again with its state intact.
            Me.Hide()
            Program.FinishInstance.TopMost = True
            Program.FinishInstance.Show()
            Program.FinishInstance.BringToFront()
        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        End Try
    End Sub

    ''' <summary>
    ''' On previous click
    ''' </summary>
    Private Sub btnPrevious_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        Try
            Me.Hide()
            ' Going back shows the class properties step only if it was created before.
            If Not Program.ClassPropertiesInstance Is Nothing Then
                Program.ClassPropertiesInstance.Show()
                Program.ClassPropertiesInstance.BringToFront()
            End If
        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        Finally
            ' The cursor is reset whatever happens in the Try block.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' On cancel, close
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        If MessageBox.Show("Are you sure you want to cancel?", "Cancel", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            ' Closing the connection builder form ends the wizard; this form is not closed
            ' directly.
            Program.ConnectionBuilderInstance.Close()
        End If
    End Sub

#End Region

#Region " Add, Delete, Clear "

    ''' <summary>
    ''' Add relation
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Try
            Me.AddRelation()
        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        End Try
    End Sub

    ''' <summary>
    ''' Set image index (included flag for enhancement)
    ''' </summary>
    Private Sub tvwChildColumns_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwChildColumns.AfterSelect
        ' Keeps the key or column icon when a node is selected, instead of showing the tree's
        ' default selected image.
        e.Node.SelectedImageIndex = e.Node.ImageIndex
    End Sub

    ''' <summary>
    ''' Set image index (included flag for enhancement)
    ''' </summary>
    Private Sub tvwParentColumns_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwParentColumns.AfterSelect
        e.Node.SelectedImageIndex = e.Node.ImageIndex
    End Sub

    ''' <summary>
    ''' On remove, remove relation from convertor and unbind it in navigation tree.
    ''' </summary>
    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Dim TempNode As TreeNode

        Try
            If Not Me.tvwRelation.SelectedNode Is Nothing Then
                ' Only top-level relation nodes can be removed; selecting a "ParentColumn",
                ' "ChildColumn" or column node does nothing.
                If Me.tvwRelation.SelectedNode.Parent Is Nothing Then

                    For Each TempNode In tvwRelation.SelectedNode.Nodes
                        If TempNode.Text = "ParentColumn" Then
                            ' Clones of the paired columns go back into the source trees so they
                            ' can be paired again.
                            Me.tvwParentColumns.Nodes.Add(TempNode.FirstNode.Clone)
                        End If
                        If TempNode.Text = "ChildColumn" Then
                            Me.tvwChildColumns.Nodes.Add(TempNode.FirstNode.Clone)
                        End If
                    Next

                    ' The Tag check skips nodes still marked "Relation", which happens when
                    ' BuildChildDataSource failed and never stored a manager.
                    If TypeOf tvwRelation.SelectedNode.Tag Is ChildDataSourceManager AndAlso Not Program.ConnectionBuilderInstance.DataSource.ChildDataSources Is Nothing Then
                        Program.ConnectionBuilderInstance.DataSource.ChildDataSources.Remove(CType(tvwRelation.SelectedNode.Tag, ChildDataSourceManager))
                    End If

                    tvwRelation.SelectedNode.Remove()
                End If
            End If
        Catch ex As Exception
            UtilityManager.DisplayException(ex, Me)
        End Try
    End Sub

    ''' <summary>
    ''' Validate all input
    ''' </summary>
    ''' <returns></returns>
    Private Function ValidateForm() As Boolean
        ' The function name holds False, so every Exit Function below returns False.
        ValidateForm = False

        ' With "[None]" selected no child is required, so the form is always valid.
        If Me.cboDataSources.SelectedItem.ToString <> "[None]" Then
            If Me.tvwRelation.Nodes.Count = 0 Then
                MessageBox.Show("A child data source requires a relashionship")
                Exit Function
            ElseIf Me.txtChildTable.Text = String.Empty Then
                MessageBox.Show("The child table name is required")
                Exit Function
            ElseIf Me.txtClassName.Text = String.Empty Then
                MessageBox.Show("The child collection class name is required")
                Exit Function
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Add relation add bind it in navigation tree.
    ''' </summary>
    Private Sub AddRelation()
        ' Both trees need a selected column; otherwise the call does nothing, which is how Load
        ' and btnAdd ignore incomplete selections.
        If Not Me.tvwParentColumns.SelectedNode Is Nothing Then
            If Not Me.tvwChildColumns.SelectedNode Is Nothing Then
                Dim RaltionNode As New TreeNode
                Dim ParentNode As New TreeNode("ParentColumn")
                Dim ParentColumnNode As New TreeNode
                Dim ChildNode As New TreeNode("ChildColumn")
                Dim ChildColumnNode As New TreeNode

                ' The relation is labelled with the combo text, which LoadChildDataSource also
                ' uses as the child's file name.
                RaltionNode.Text = Me.cboDataSources.Text
                RaltionNode.Tag = "Relation"
                RaltionNode.Nodes.Add(ParentNode)
                RaltionNode.Nodes.Add(ChildNode)

                ParentColumnNode = Me.tvwParentColumns.SelectedNode.Clone
                ChildColumnNode = Me.tvwChildColumns.SelectedNode.Clone
                ChildNode.Tag = ChildDataSource
                ParentNode.Nodes.Add(ParentColumnNode)
                ChildNode.Nodes.Add(ChildColumnNode)
                ' The used columns leave their trees, so each column can belong to only one
                ' relation until that relation is removed.
                Me.tvwParentColumns.SelectedNode.Remove()
                Me.tvwChildColumns.SelectedNode.Remove()
                Me.tvwRelation.Nodes.Add(RaltionNode)
                Me.tvwRelation.ExpandAll()

                ' Must follow adding the column clones, because BuildChildDataSource reads them
                ' through FirstNode and LastNode.
                Me.BuildChildDataSource(RaltionNode)
            End If
        End If
    End Sub

    ''' <summary>
    ''' On Clear
    ''' </summary>
    Private Sub ClearToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClearToolStripMenuItem.Click
        Try
            Me.ClearForm()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' On Delete
    ''' </summary>
    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        Try

        Catch ex As Exception

        End Try
    End Sub

    Private Sub cboDataSources_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDataSources.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Clear form
    ''' </summary>
    Private Sub ClearForm()
        Me.tvwRelation.Nodes.Clear()
        Me.tvwParentColumns.Nodes.Clear()
        Me.tvwChildColumns.Nodes.Clear()
        ' Setting SelectedIndex in code raises SelectedIndexChanged, not SelectionChangeCommitted,
        ' so ClearForm does not reload itself.
        Me.cboDataSources.SelectedIndex = 0
        Me.txtChildTable.Text = String.Empty
        Me.txtClassName.Text = String.Empty
        Me.ChildDataSource = Nothing
        If Not Program.ConnectionBuilderInstance.DataSource.ChildDataSources Is Nothing Then
            Program.ConnectionBuilderInstance.DataSource.ChildDataSources.Clear()
        End If
        ' After clearing, the list is set to Nothing; BuildChildDataSource recreates it when the
        ' next relation is added.
        Program.ConnectionBuilderInstance.DataSource.ChildDataSources = Nothing
    End Sub

#End Region

    Private Sub tvwRelation_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwRelation.AfterSelect
        Try
            ' Only top-level relation nodes carry a ChildDataSourceManager in their Tag; nested
            ' nodes are ignored.
            If tvwRelation.SelectedNode IsNot Nothing And tvwRelation.SelectedNode.Parent Is Nothing Then
                Dim child As ChildDataSourceManager
                child = tvwRelation.SelectedNode.Tag
                ' Shows the selected relation by reselecting its data source, reloading the trees,
                ' restoring the text boxes and selecting both columns by name, the same steps as
                ' Load but without adding the relation again.
                For Each relation As RelationManager In child.RelationshipList
                    Dim index As Integer = cboDataSources.FindStringExact(child.Name)
                    If index <> -1 Then
                        cboDataSources.SelectedIndex = index
                        Me.LoadChildDataSource()
                    End If

                    Me.txtClassName.Text = child.CollectionClassName
                    Me.txtChildTable.Text = child.ChildTable

                    Dim ParentTreeNode As TreeNode() = tvwParentColumns.Nodes.Find(relation.ParentColumn.ColumnName, True)
                    If ParentTreeNode.Length > 0 Then
                        tvwParentColumns.SelectedNode = ParentTreeNode(0)
                    End If

                    Dim ChildTreeNode As TreeNode() = tvwChildColumns.Nodes.Find(relation.ChildColumn.ColumnName, True)
                    If ChildTreeNode.Length > 0 Then
                        tvwChildColumns.SelectedNode = ChildTreeNode(0)
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class

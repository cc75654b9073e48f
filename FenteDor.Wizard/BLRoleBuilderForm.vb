''' <summary>
''' Lets the user edit a grid of role permissions (a role name plus add, update, delete and read
''' flags) as one step of a wizard whose steps are shared form instances. On Load, rows come from
''' the RoleList of ConnectionBuilderInstance.ExistingDataSource. When there is no existing data
''' source, they come from a Roles.xml file in the misc directory instead. The grid is then bound to
''' the filled table. Next copies the grid rows into
''' ConnectionBuilderInstance.DataSource.BLClass.RoleList and then hands control to the
''' search-screen step, so edits reach the data source only through that button. Previous only hides
''' this form and shows the rules step again, saving nothing.
''' </summary>
Public Class BLRoleBuilderForm
    Private RolesDataset As Roles
    Private Loaded As Boolean = False

    ''' <summary>
    ''' Only a Yes answer closes ConnectionBuilderInstance; No leaves this form open and unchanged.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        If MessageBox.Show("Are you sure you want to cancel?", "Cancel", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            ConnectionBuilderInstance.Close()
        End If
    End Sub

    ''' <summary>
    ''' Grid edits are not copied to RoleList here; they survive a back-and-forward trip only
    ''' because this form is hidden, not disposed.
    ''' </summary>
    Private Sub btnPrevious_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        Try
            Cursor = Cursors.WaitCursor
            Hide()
            If BLRulesBuilderInstance IsNot Nothing Then
                BLRulesBuilderInstance.Show()
                BLRulesBuilderInstance.BringToFront()
            End If

        Catch api As Exception
            UtilityManager.DisplayException(api, Me)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub RoleBuilderForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Loaded = True
            ' The dataset is created before LoadRoles so LoadRoles fills this instance, and the
            ' grid is bound only after the rows are in.
            RolesDataset = New Roles
            LoadRoles()
            grdRoles.DataSource = RolesDataset.RolesTable
            Loaded = False
        Catch api As Exception
            UtilityManager.DisplayException(api, Me)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds DataSource.BLClass.RoleList from the grid. The list is cleared, or created when
    ''' Nothing, and one RoleManager is added for each row that has a role name. With an empty table
    ''' the list is left as it was, so deleting every grid row does not clear roles already stored.
    ''' </summary>
    Private Sub GetRoles()
        If Not RolesDataset Is Nothing And RolesDataset.RolesTable.Rows.Count > 0 Then

            If ConnectionBuilderInstance.DataSource.BLClass.RoleList IsNot Nothing Then
                ConnectionBuilderInstance.DataSource.BLClass.RoleList.Clear()
            Else
                ConnectionBuilderInstance.DataSource.BLClass.RoleList = New List(Of RoleManager)
            End If

            For Each role As Roles.RolesTableRow In RolesDataset.RolesTable.Rows
                If Not role.IsRoleNameNull Then
                    Dim rmgr As New RoleManager
                    rmgr.RoleName = role.RoleName
                    ' A null flag cell leaves the RoleManager's own default for that permission.
                    If Not role.IsAllowAddNull Then rmgr.AllowAdd = role.AllowAdd
                    If Not role.IsAllowUpdateNull Then rmgr.AllowUpdate = role.AllowUpdate
                    If Not role.IsAllowDeleteNull Then rmgr.AllowDelete = role.AllowDelete
                    If Not role.IsAllowReadNull Then rmgr.AllowRead = role.AllowRead

                    ConnectionBuilderInstance.DataSource.BLClass.RoleList.Add(rmgr)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Fills RolesDataset from one of two sources: an existing data source wins, and the XML file
    ''' is read only when ExistingDataSource is Nothing.
    ''' </summary>
    Private Sub LoadRoles()
        If ConnectionBuilderInstance.ExistingDataSource IsNot Nothing Then
            If ConnectionBuilderInstance.ExistingDataSource.BLClass.RoleList IsNot Nothing Then
                If RolesDataset Is Nothing Then RolesDataset = New Roles
                For Each r As RoleManager In ConnectionBuilderInstance.ExistingDataSource.BLClass.RoleList
                    Dim row As Roles.RolesTableRow = RolesDataset.RolesTable.NewRolesTableRow
                    ' Roles without a name are dropped here, so they are also absent from RoleList
                    ' after a later GetRoles.
                    If r.RoleName IsNot Nothing Then
                        row.RoleName = r.RoleName
                        row.AllowUpdate = r.AllowUpdate
                        row.AllowAdd = r.AllowAdd
                        row.AllowRead = r.AllowRead
                        row.AllowDelete = r.AllowDelete
                        RolesDataset.RolesTable.AddRolesTableRow(row)
                    End If
                Next
            End If
        Else
            If RolesDataset Is Nothing Then RolesDataset = New Roles
            Dim strMiscFolder As String = UtilityManager.GetMiscDirectory

            ' No separator is inserted, so GetMiscDirectory must return a path that already ends
            ' in one.
            Dim strFilePath As String = strMiscFolder & "Roles.xml"
            If System.IO.File.Exists(strFilePath) Then
                Try
                    Dim doc As New System.Xml.XmlDocument
                    doc.Load(strFilePath)
                    Dim nodeList As System.Xml.XmlNodeList = doc.SelectNodes("//Role")
                    If Not nodeList Is Nothing Then
                        For Each node As System.Xml.XmlNode In nodeList
                            Dim row As Roles.RolesTableRow = RolesDataset.RolesTable.NewRolesTableRow

                            ' Each Role element needs all five children. A missing one makes
                            ' SelectSingleNode return Nothing and InnerText throw, and the empty
                            ' Catch below turns that into a silent stop that keeps the rows
                            ' already added.
                            Dim roleName As String = node.SelectSingleNode("Name").InnerText
                            Dim canRead As String = node.SelectSingleNode("CanRead").InnerText
                            Dim canDelete As String = node.SelectSingleNode("CanDelete").InnerText
                            Dim canAdd As String = node.SelectSingleNode("CanAdd").InnerText
                            Dim canUpdate As String = node.SelectSingleNode("CanUpdate").InnerText

                            row.RoleName = roleName
                            ' Only the text TRUE in any letter case gives True: "true" and "True"
                            ' pass, while "1" or "yes" give False.
                            If canRead.ToUpper = "TRUE" Then
                                row.AllowRead = True
                            Else
                                row.AllowRead = False
                            End If
                            If canDelete.ToUpper = "TRUE" Then
                                row.AllowDelete = True
                            Else
                                row.AllowDelete = False
                            End If
                            If canUpdate.ToUpper = "TRUE" Then
                                row.AllowUpdate = True
                            Else
                                row.AllowUpdate = False
                            End If
                            If canAdd.ToUpper = "TRUE" Then
                                row.AllowAdd = True
                            Else
                                row.AllowAdd = False
                            End If
                            RolesDataset.RolesTable.AddRolesTableRow(row)

                        Next
                    End If
                Catch ee As Exception

                End Try
            End If
        End If
    End Sub

    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Try
            Cursor = Cursors.WaitCursor
            ' GetRoles runs first so the data source holds the edited roles before the
            ' search-screen step is prepared.
            GetRoles()
            ' The search-screen form is created once and reused on later passes, but
            ' GenerateSearchScreenMappings is called on every Next.
            If SearchScreenBuilderInstance Is Nothing Then SearchScreenBuilderInstance = New SearchScreenBuilderForm
            SearchScreenBuilderInstance.GenerateSearchScreenMappings()

            Hide()
            SearchScreenBuilderInstance.TopMost = True
            SearchScreenBuilderInstance.Show()
            SearchScreenBuilderInstance.BringToFront()
        Catch api As Exception
            UtilityManager.DisplayException(api, Me)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub
End Class

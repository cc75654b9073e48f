Imports System.Security

''' <summary>
''' What each role may do. ApplicationPrincipal.Login reads the user (DLLogin.GetLoginCommand,
''' "Select UserID,Password From Users ...") and the roles (DLLogin.GetRoleCommand, "Select RoleName
''' From Roles ...") through OleDb/Jet, which Mono lacks: here the test logs the user in with the
''' roles such a login gives (ApplicationContext.User).
''' </summary>
Public Class RolesTests

    <Theory>
    <InlineData("DATENT", True, True)>
    <InlineData("BROWSE", True, False)>
    <InlineData("", False, False)>
    Public Sub RolesDecideTheButtonsOfEverySearchScreen(ByVal role As String, ByVal mayView As Boolean, ByVal mayChange As Boolean)
        Using screen As New Screen(role)
            For Each search As Form In New Form() {New CustomersSearchForm, New OrdersSearchForm, New Global.ProductsSearchForm}
                ' Opening a screen applies the rules, and lists the records only for a user who may read them.
                Screen.Run(search, If(mayView, "ApplyAuthorizationRules", search.GetType().Name & "_Load"))
                Assert.Empty(screen.Errors)
                For Each button As String In {"btnSearch", "btnView"}
                    Assert.Equal(mayView, CType(Screen.Find(search, button), Button).Enabled)
                Next
                For Each button As String In {"btnEdit", "btnNew", "btnDelete"}
                    Assert.Equal(mayChange, CType(Screen.Find(search, button), Button).Enabled)
                Next
                search.Dispose()
            Next
            If Not mayChange Then Assert.Throws(Of SecurityException)(Function() BLCustomers.NewRecord())
            If Not mayView Then Assert.Throws(Of SecurityException)(Function() BLProducts.GetRecord(1))
        End Using
    End Sub

End Class

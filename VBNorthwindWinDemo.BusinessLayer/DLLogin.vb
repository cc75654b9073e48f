Imports System.Data.OleDb
Imports FenteDor.Services
''' <summary>
''' Builds and runs the two queries used at sign-in: a credential match against Users and a role
''' lookup in Roles.
''' </summary>
Public Class DLLogin

    Public Shared Function GetConnectionString() As String

        Return "Provider=Microsoft.Jet.OLEDB.4.0;data source=C:\Northwind.mdb;"
    End Function

    ''' <summary>
    ''' Parameters are added before CommandText is set, which works because Jet binds them by
    ''' position; UserID must stay first and Password second to match the WHERE clause. A row comes
    ''' back only when both values match a Users row as the database compares them.
    ''' </summary>
    Public Shared Function GetLoginCommand(ByVal UserID As String, ByVal Password As String) As OleDbCommand

        Dim cn As New OleDbConnection(
        GetConnectionString)
        Dim cm As OleDbCommand = cn.CreateCommand
        cm.CommandType = CommandType.Text


        Dim p1 As New OleDbParameter("@UserID", OleDbType.VarWChar, 50)
        p1.Direction = ParameterDirection.Input
        p1.Value = UserID
        cm.Parameters.Add(p1)


        Dim p2 As New OleDbParameter("@Password", OleDbType.VarWChar, 50)
        p2.Direction = ParameterDirection.Input
        p2.Value = Password
        cm.Parameters.Add(p2)

        cm.CommandText = "Select UserID,Password From Users Where UserID = @UserID AND Password = @Password"

        Return cm

    End Function


    ''' <summary>
    ''' Returns one row per RoleName stored for the user, or no rows when none are stored.
    ''' </summary>
    Public Shared Function GetRoleCommand(ByVal UserID As String) As OleDbCommand

        Dim cn As New OleDbConnection(
        GetConnectionString)
        Dim cm As OleDbCommand = cn.CreateCommand
        cm.CommandType = CommandType.Text


        Dim p1 As New OleDbParameter("@UserID", OleDbType.VarWChar, 50)
        p1.Direction = ParameterDirection.Input
        p1.Value = UserID
        cm.Parameters.Add(p1)

        cm.CommandText = "Select RoleName From Roles Where UserID = @UserID"

        Return cm

    End Function

    ''' <summary>
    ''' Both readers pass their command to DataManager; closing the reader and its connection is
    ''' handled outside this class.
    ''' </summary>
    Public Shared Function GetLoginReader(ByVal UserID As String, ByVal Password As String) As OleDbDataReader

        Dim cm As OleDbCommand = GetLoginCommand(UserID, Password)
        Return DataManager.GetDataReader(cm)

    End Function

    Public Shared Function GetRoleReader(ByVal UserID As String) As OleDbDataReader

        Dim cm As OleDbCommand = GetRoleCommand(UserID)
        Return DataManager.GetDataReader(cm)

    End Function

End Class

Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Data.Odbc
Imports RalvoRix.Exception

' The services share process-wide state (SmtpMail.SmtpServer, port 25, the registry store), so
' the tests run one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test gets its own temp folder (deleted afterwards), an error collection and the SQLite
''' ODBC connection strings for files in that folder.
''' </summary>
Public MustInherit Class TestBase
    Implements IDisposable

    Protected ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "RalvoRix.Tests." & Guid.NewGuid().ToString("N"))
    Protected ReadOnly Errors As New ExceptionCollection

    Protected Sub New()
        Directory.CreateDirectory(Folder)
    End Sub

    Protected Function Db(ByVal name As String) As String
        Return "Driver=SQLite3;Database=" & Path.Combine(Folder, name & ".db")
    End Function

    ''' <summary>Runs SQL straight through ODBC (setup and checks) and returns the first value.</summary>
    Protected Shared Function Sql(ByVal connectionString As String, ByVal text As String) As Object
        Using connection As New OdbcConnection(connectionString)
            connection.Open()
            Using command As New OdbcCommand(text, connection)
                Return command.ExecuteScalar()
            End Using
        End Using
    End Function

    Protected Function Messages() As String
        Dim text As String = ""
        For Each e As System.Exception In Errors
            text &= If(TypeOf e Is ExceptionService, CType(e, ExceptionService).Message, e.Message) & " | "
        Next
        Return text
    End Function

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        Try
            Directory.Delete(Folder, True)
        Catch
        End Try
    End Sub
End Class

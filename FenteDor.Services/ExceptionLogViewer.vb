' On load, reads the "FenteDor/ExceptionLog" configuration section, fetches a DataSet of logged
' exceptions from the data layer chosen by its database log provider, and binds the first table to
' the grid. Any failure along the way is shown to the user and also published, both with the same
' context values.
Imports System.Configuration
Imports System.Collections.Specialized

Public Class ExceptionLogViewer

#Region " Member Varibales "
    Private ExceptionDataset As DataSet = Nothing
#End Region

#Region " Event Handlers "

    Private Sub ExceptionLogViewer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' GetSection returns Nothing when the section is absent, so the provider lookup below
            ' then throws and ends up in the Catch block.
            Dim objExceptionLogHandler As ExceptionLogHandler = CType(ConfigurationManager.GetSection("FenteDor/ExceptionLog"), ExceptionLogHandler)
            ' Only the exact string "OLEDB" selects the OleDb path; every other provider value,
            ' including different casing or an empty one, goes to the SQL branch.
            Select Case objExceptionLogHandler.DatabaseLog.Provider
                Case "OLEDB"
                    'Load exception information from the Access database
                    ExceptionDataset = DLOleDbLogTable.GetExceptionDataSet()
                    ExceptionLogDataGrid.DataSource = ExceptionDataset.Tables(0)
                Case Else
                    'Load exception information from the SQL Server database
                    ExceptionDataset = DLSqlLogTable.GetExceptionDataSet
                    ExceptionLogDataGrid.DataSource = ExceptionDataset.Tables(0)

            End Select
        Catch ex As Exception
            ' One collection feeds both Display and Publish, so the message on screen and the
            ' published record carry identical class, method and contact context.
            Dim objNameValueCollection As New NameValueCollection
            objNameValueCollection.Add("ClassName", "ExceptionLogViewer")
            objNameValueCollection.Add("MethodName", "ExceptionLogViewer_Load")
            objNameValueCollection.Add("Contact", "Contact Help Desk")
            ExceptionPublisher.Display(Me, "Exception Log Viewer Exception", ex, objNameValueCollection)
            ExceptionPublisher.Publish(ex, objNameValueCollection)
        End Try
    End Sub

#End Region

End Class

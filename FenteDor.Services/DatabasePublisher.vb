''' <summary>
''' Writes a published exception as one row of the log table that DLSqlLogTable and
''' DLOleDbLogTable read.
''' </summary>
Friend NotInheritable Class DatabasePublisher

    ''' <summary>
    ''' Used only by the ODBC branch; the OLEDB and SQL Server branches pass no connection string or
    ''' table to their InsertRecord calls.
    ''' </summary>
    Private _connectionString As String
    Private _logTable As String
    Private _provider As EnumerationManager.ProviderType

    Public Sub New(ByVal connectionString As String, ByVal logTable As String, ByVal provider As EnumerationManager.ProviderType)
        _connectionString = connectionString
        _logTable = logTable
        _provider = provider
    End Sub

    Public Sub Publish(ByVal exception As ExceptionManager, ByVal additionalInfo As String)
        With exception
            ' A provider value outside these three cases writes nothing and raises no error.
            Select Case _provider
                Case EnumerationManager.ProviderType.OLEDB
                    ' Passes the same twelve values, in the same order, as the ODBC branch below.
                    DLOleDbLogTable.InsertRecord(.Message, .InnerException, .StackTrace, .MachineName, .AppDomainName, .AssemblyName, _
                        .ThreadIdentityName, .WindowsIdentityName, additionalInfo, .CurrentEnvironment, .OpSystemVersion, .CreatedDateTime)
                Case EnumerationManager.ProviderType.SQLServer
                    DLSqlLogTable.InsertRecord(.Message, .InnerException, .StackTrace, .MachineName, .AppDomainName, .AssemblyName, _
                        .ThreadIdentityName, .WindowsIdentityName, additionalInfo, .CurrentEnvironment, .OpSystemVersion, .CreatedDateTime)
                Case EnumerationManager.ProviderType.ODBC
                    ' Columns are matched to the twelve ? placeholders by position, and the table
                    ' name is placed into the command text as given.
                    Dim command As New Odbc.OdbcCommand("INSERT INTO " & _logTable & " (ShortMessage, DetailMessage, StackTrace, " & _
                        "MachineName, AppDomainName, AssemblyName, ThreadIdentityName, WindowsIdentityName, AdditionalInfo, Environment, " & _
                        "OpSystemVersion, DateCreated) Values(?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)", New Odbc.OdbcConnection(_connectionString))
                    ' The values must stay in the column list's order, because ODBC binds
                    ' parameters by position and ignores the "?" name. For example, additionalInfo
                    ' is ninth here, so it fills AdditionalInfo, the ninth column.
                    For Each value As Object In New Object() {.Message, .InnerException, .StackTrace, .MachineName, .AppDomainName, .AssemblyName, _
                        .ThreadIdentityName, .WindowsIdentityName, additionalInfo, .CurrentEnvironment, .OpSystemVersion, .CreatedDateTime}
                        command.Parameters.AddWithValue("?", value)
                    Next
                    DataManager.ExecuteNonQuery(command)
            End Select
        End With
    End Sub

End Class

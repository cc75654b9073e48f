' Reads, inserts and deletes exception-log rows through SqlClient, with builders that return
' commands on new, unopened SqlConnections and wrappers that pass them to DataManager. The
' connection string and table name come from the same configuration values the OleDb class uses.
' That string must therefore suit whichever class is actually called. This class adds a LogID
' lookup command. Its insert builder also takes Environment before AdditionalInfo, and
' InsertRecord reorders its own arguments to match.
Imports System.Data.SqlClient
Imports System.Configuration

''' <summary>
''' The SQL Server counterpart of DLOleDbLogTable. It reads the same FenteDor/ExceptionLog section
''' and the same DatabaseLog element.
''' </summary>
Public Class DLSqlLogTable

    ''' <summary>
    ''' When the section is absent, GetSection returns Nothing and reading DatabaseLog throws
    ''' NullReferenceException. The returned string is parsed by SqlConnection each time a command
    ''' is built.
    ''' </summary>
    Public Shared Function GetConnectionString() As String

        Dim handler As FenteDor.Services.ExceptionLogHandler = CType(ConfigurationManager.GetSection("FenteDor/ExceptionLog"), FenteDor.Services.ExceptionLogHandler)

        Return handler.DatabaseLog.ConnectionString

    End Function

    ''' <summary>
    ''' The name is concatenated into every SQL text below, since a table name cannot be sent as a
    ''' parameter.
    ''' </summary>
    Public Shared Function GetLogTable() As String

        Dim handler As FenteDor.Services.ExceptionLogHandler = CType(ConfigurationManager.GetSection("FenteDor/ExceptionLog"), FenteDor.Services.ExceptionLogHandler)

        Return handler.DatabaseLog.LogTable

    End Function

    ''' <summary>
    ''' Selects all thirteen columns of one row. For LogID 42 the single Int parameter carries 42
    ''' and the Where clause matches only that id.
    ''' </summary>
    Public Shared Function GetSelectOneCommand(ByVal LogID As Integer) As SqlCommand

        Dim connection As New SqlConnection(GetConnectionString())
        Dim command As SqlCommand = connection.CreateCommand

        command.CommandType = CommandType.Text
        command.CommandText = "Select LogID,ShortMessage,DetailMessage,StackTrace,MachineName,AppDomainName," & _
           "AssemblyName,ThreadIdentityName,WindowsIdentityName,AdditionalInfo, Environment, " & _
           "OpSystemVersion, DateCreated From " & GetLogTable() & " Where LogID = @LogID"

        ' SqlDbType.Int with size 4 matches the 32-bit Integer argument.
        Dim param As SqlParameter = New SqlParameter("@LogID", SqlDbType.Int, 4)
        param.Direction = ParameterDirection.Input
        param.Value = LogID
        command.Parameters.Add(param)

        Return command

    End Function

    ''' <summary>
    ''' Selects only the LogID column of the row whose LogID equals the argument. It returns the
    ''' argument itself when that row exists and an empty result otherwise; no maximum is computed.
    ''' </summary>
    Public Shared Function GetMaxCommand(ByVal LogID As Integer) As SqlCommand

        Dim connection As New SqlConnection(GetConnectionString())
        Dim command As SqlCommand = connection.CreateCommand

        command.CommandType = CommandType.Text
        command.CommandText = "Select LogID From " & GetLogTable() & " Where LogID = @LogID"

        Dim param As SqlParameter = New SqlParameter("@LogID", SqlDbType.Int, 4)
        param.Direction = ParameterDirection.Input
        param.Value = LogID
        command.Parameters.Add(param)

        Return command


    End Function

    ''' <summary>
    ''' There is no Where clause and there are no parameters, so every row of the log table is
    ''' returned. GetSearchReader and GetExceptionDataSet use this command.
    ''' </summary>
    Public Shared Function GetExceptionCommand() As SqlCommand

        Dim connection As New SqlConnection(GetConnectionString())
        Dim command As SqlCommand = connection.CreateCommand

        command.CommandType = CommandType.Text
        command.CommandText = "Select LogID,ShortMessage,DetailMessage,StackTrace,MachineName,AppDomainName," & _
           "AssemblyName,ThreadIdentityName,WindowsIdentityName,AdditionalInfo,Environment," & _
           "OpSystemVersion, DateCreated From " & GetLogTable()

        Return command

    End Function

    ''' <summary>
    ''' Envment comes before AdditionalInfo in this signature, whereas the OleDb builder takes
    ''' AdditionalInfo first, so positional callers must follow this order. Every text argument's
    ''' Length is read, so none may be Nothing. For example, a MachineName of "WEB01" gives an
    ''' NVarChar parameter of size 5.
    ''' </summary>
    Public Shared Function GetInsertCommand(ByVal ShortMessage As String, ByVal DetailMessage As String, ByVal StackTrace As String, _
                                            ByVal MachineName As String, ByVal AppDomainName As String, _
                                            ByVal AssemblyName As String, ByVal ThreadIdentityName As String, ByVal WindowsIdentityName As String, _
                                            ByVal Envment As String, ByVal AdditionalInfo As String, ByVal OpSystemVersion As String, ByVal DateCreated As DateTime) As SqlCommand

        Dim connection As New SqlConnection(GetConnectionString())
        Dim command As SqlCommand = connection.CreateCommand

        command.CommandType = CommandType.Text
        command.CommandText = "INSERT INTO " & GetLogTable() & " (ShortMessage, DetailMessage, StackTrace, " & _
                    "MachineName, AppDomainName, AssemblyName, ThreadIdentityName, WindowsIdentityName, AdditionalInfo, Environment, " & _
                    "OpSystemVersion, DateCreated) Values(@ShortMessage, @DetailMessage, @StackTrace, @MachineName, @AppDomainName, @AssemblyName," & _
                    " @ThreadIdentityName, @WindowsIdentityName, @AdditionalInfo, @Environment, @OpSystemVersion, @DateCreated)"

        ' SqlClient matches parameters by name for text commands. The Add order mirrors the VALUES
        ' list only for ease of checking.
        Dim param As SqlParameter = New SqlParameter("@ShortMessage", SqlDbType.NText, ShortMessage.Length)
        param.Direction = ParameterDirection.Input
        param.Value = ShortMessage
        command.Parameters.Add(param)

        param = New SqlParameter("@DetailMessage", SqlDbType.NText, DetailMessage.Length)
        param.Direction = ParameterDirection.Input
        param.Value = DetailMessage
        command.Parameters.Add(param)

        param = New SqlParameter("@StackTrace", SqlDbType.NText, StackTrace.Length)
        param.Direction = ParameterDirection.Input
        param.Value = StackTrace
        command.Parameters.Add(param)

        param = New SqlParameter("@MachineName", SqlDbType.NVarChar, MachineName.Length)
        param.Direction = ParameterDirection.Input
        param.Value = MachineName
        command.Parameters.Add(param)

        ' AppDomainName and AssemblyName are sent as NText, while MachineName uses NVarChar. The
        ' OleDb builder sends all three as VarWChar.
        param = New SqlParameter("@AppDomainName", SqlDbType.NText, AppDomainName.Length)
        param.Direction = ParameterDirection.Input
        param.Value = AppDomainName
        command.Parameters.Add(param)

        param = New SqlParameter("@AssemblyName", SqlDbType.NText, AssemblyName.Length)
        param.Direction = ParameterDirection.Input
        param.Value = AssemblyName
        command.Parameters.Add(param)

        param = New SqlParameter("@ThreadIdentityName", SqlDbType.NVarChar, ThreadIdentityName.Length)
        param.Direction = ParameterDirection.Input
        param.Value = ThreadIdentityName
        command.Parameters.Add(param)

        param = New SqlParameter("@WindowsIdentityName", SqlDbType.NVarChar, WindowsIdentityName.Length)
        param.Direction = ParameterDirection.Input
        param.Value = WindowsIdentityName
        command.Parameters.Add(param)

        param = New SqlParameter("@AdditionalInfo", SqlDbType.NText, AdditionalInfo.Length)
        param.Direction = ParameterDirection.Input
        param.Value = AdditionalInfo
        command.Parameters.Add(param)

        ' Envment fills the Environment column as NText.
        param = New SqlParameter("@Environment", SqlDbType.NText, Envment.Length)
        param.Direction = ParameterDirection.Input
        param.Value = Envment
        command.Parameters.Add(param)

        param = New SqlParameter("@OpSystemVersion", SqlDbType.NText, OpSystemVersion.Length)
        param.Direction = ParameterDirection.Input
        param.Value = OpSystemVersion
        command.Parameters.Add(param)

        ' Like the OleDb version, this stores the DateCreated argument.
        param = New SqlParameter("@DateCreated", SqlDbType.DateTime, 8)
        param.Direction = ParameterDirection.Input
        param.Value = DateCreated
        command.Parameters.Add(param)

        Return command

    End Function

    ''' <summary>
    ''' Only rows whose LogID equals the argument are matched; the Int parameter carries the id.
    ''' </summary>
    Public Shared Function GetDeleteCommand(ByVal LogID As Integer) As SqlCommand

        Dim connection As New SqlConnection(GetConnectionString())
        Dim command As SqlCommand = connection.CreateCommand

        command.CommandType = CommandType.Text
        command.CommandText = "DELETE FROM " & GetLogTable() & " Where  LogID=@LogID "

        Dim param As SqlParameter = New SqlParameter("@LogID", SqlDbType.Int, 4)
        param.Direction = ParameterDirection.Input
        param.Value = LogID
        command.Parameters.Add(param)

        Return command

    End Function

    ''' <summary>
    ''' Whatever DataManager.GetDataReader returns is cast to SqlDataReader, and the cast throws
    ''' InvalidCastException for any other reader type.
    ''' </summary>
    Public Shared Function GetSelectOneReader(ByVal LogID As Integer) As SqlDataReader

        Dim command As SqlCommand = GetSelectOneCommand(LogID)
        Return CType(DataManager.GetDataReader(command), SqlDataReader)

    End Function

    ''' <summary>
    ''' Uses the same single-row command as GetSelectOneReader, passed to DataManager.GetDatset to
    ''' produce a DataSet.
    ''' </summary>
    Public Shared Function GetSelectOneDataSet(ByVal LogID As Integer) As DataSet

        Dim command As SqlCommand = GetSelectOneCommand(LogID)
        Return DataManager.GetDatset(command)

    End Function

    ''' <summary>
    ''' No filter is applied; the command from GetExceptionCommand returns the whole table.
    ''' </summary>
    Public Shared Function GetSearchReader() As SqlDataReader

        Dim command As SqlCommand = GetExceptionCommand()
        Return CType(DataManager.GetDataReader(command), SqlDataReader)

    End Function

    Public Shared Function GetExceptionDataSet() As DataSet

        Dim command As SqlCommand = GetExceptionCommand()
        Return DataManager.GetDatset(command)

    End Function

    ''' <summary>
    ''' This signature takes AdditionalInfo before Envment, as the OleDb one does. The result is
    ''' whatever DataManager.ExecuteNonQuery reports.
    ''' </summary>
    Public Shared Function InsertRecord(ByVal ShortMessage As String, ByVal DetailMessage As String, ByVal StackTrace As String, _
                                        ByVal MachineName As String, ByVal AppDomainName As String, _
                                        ByVal AssemblyName As String, ByVal ThreadIdentityName As String, ByVal WindowsIdentityName As String, _
                                        ByVal AdditionalInfo As String, ByVal Envment As String, ByVal OpSystemVersion As String, ByVal CreatedDate As DateTime) As Integer

        ' Envment and AdditionalInfo are passed in GetInsertCommand's own order here, which
        ' differs from this method's signature. Keeping that order makes each value reach its own
        ' column; passing them as declared above would swap the two columns.
        Dim command As SqlCommand = GetInsertCommand(ShortMessage, DetailMessage, StackTrace, MachineName, AppDomainName, _
                                                     AssemblyName, ThreadIdentityName, WindowsIdentityName, Envment, AdditionalInfo, OpSystemVersion, CreatedDate)

        InsertRecord = DataManager.ExecuteNonQuery(command)


    End Function

    ''' <summary>
    ''' Returns DataManager.ExecuteNonQuery's result for the delete command of this LogID.
    ''' </summary>
    Public Shared Function DeleteRecord(ByVal LogID As Integer) As Integer

        Dim command As SqlCommand = GetDeleteCommand(LogID)
        DeleteRecord = DataManager.ExecuteNonQuery(command)


    End Function
End Class

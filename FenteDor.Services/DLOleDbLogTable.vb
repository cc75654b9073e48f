Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Data.Oledb

''' <summary>
''' Builds and runs OleDb commands against the log table named in the FenteDor/ExceptionLog section.
''' Every command gets its own connection from the DatabaseLog connection string.
''' </summary>
Public Class DLOleDbLogTable


    ''' <summary>
    ''' GetSection returns Nothing when the FenteDor/ExceptionLog section is absent, and reading
    ''' DatabaseLog on the next line then throws NullReferenceException.
    ''' </summary>
    Public Shared Function GetConnectionString() As String

        Dim handler As FenteDor.Services.ExceptionLogHandler = CType(ConfigurationManager.GetSection("FenteDor/ExceptionLog"), FenteDor.Services.ExceptionLogHandler)

        Return handler.DatabaseLog.ConnectionString

    End Function

    ''' <summary>
    ''' The returned name is concatenated into the SQL text of every command in this class. It must
    ''' be a valid table name for the target database, because a table name cannot be passed as a
    ''' parameter.
    ''' </summary>
    Public Shared Function GetLogTable() As String

        Dim handler As FenteDor.Services.ExceptionLogHandler = CType(ConfigurationManager.GetSection("FenteDor/ExceptionLog"), FenteDor.Services.ExceptionLogHandler)

        Return handler.DatabaseLog.LogTable

    End Function

    Public Shared Function GetSelectOneCommand(ByVal LogID As Integer) As OleDbCommand

        Dim connection As New OleDbConnection(GetConnectionString())
        Dim command As OleDbCommand = connection.CreateCommand

        command.CommandType = CommandType.Text
        command.CommandText = "Select LogID,ShortMessage,DetailMessage,StackTrace,MachineName,AppDomainName," & _
           "AssemblyName,ThreadIdentityName,WindowsIdentityName,AdditionalInfo, Environment,OpSystemVersion, DateCreated From " & GetLogTable() & " Where LogID = @LogID"

        ' Size 4 is the byte width of the 32-bit Integer argument.
        Dim param As OleDbParameter = New OleDbParameter("@LogID", OleDbType.Integer, 4)
        param.Direction = ParameterDirection.Input
        param.Value = LogID
        command.Parameters.Add(param)

        Return command

    End Function

    ''' <summary>
    ''' Uses the same column list as GetSelectOneCommand but with no Where clause and no parameters,
    ''' so it yields every row of the log table. GetSearchReader and GetExceptionDataSet both build
    ''' on it.
    ''' </summary>
    Public Shared Function GetExceptionCommand() As OleDbCommand

        Dim connection As New OleDbConnection(GetConnectionString())
        Dim command As OleDbCommand = connection.CreateCommand

        command.CommandType = CommandType.Text
        command.CommandText = "Select LogID,ShortMessage,DetailMessage,StackTrace,MachineName,AppDomainName," & _
           "AssemblyName,ThreadIdentityName,WindowsIdentityName,AdditionalInfo, Environment,OpSystemVersion, DateCreated From " & GetLogTable()

        Return command

    End Function

    ''' <summary>
    ''' LogID is not in the column list and gets no value here. Every text argument except
    ''' WindowsIdentityName must be non-Nothing, because its Length sets the parameter size. For
    ''' example, a ShortMessage of "Timeout" gives a LongVarWChar parameter of size 7.
    ''' </summary>
    Public Shared Function GetInsertCommand(ByVal ShortMessage As String, ByVal DetailMessage As String, ByVal StackTrace As String, _
                                            ByVal MachineName As String, ByVal AppDomainName As String, _
                                            ByVal AssemblyName As String, ByVal ThreadIdentityName As String, ByVal WindowsIdentityName As String, _
                                            ByVal AdditionalInfo As String, ByVal Envmnt As String, ByVal OpSystemVersion As String, ByVal DateCreated As DateTime) As OleDbCommand

        Dim connection As New OleDbConnection(GetConnectionString())
        Dim command As OleDbCommand = connection.CreateCommand

        command.CommandType = CommandType.Text
        command.CommandText = "INSERT INTO " & GetLogTable() & " (ShortMessage, DetailMessage, StackTrace, " & _
                    "MachineName, AppDomainName, AssemblyName, ThreadIdentityName, WindowsIdentityName, AdditionalInfo, Environment, " & _
                    "OpSystemVersion, DateCreated) Values(@ShortMessage, @DetailMessage, @StackTrace, @MachineName, @AppDomainName, @AssemblyName," & _
                    " @ThreadIdentityName, @WindowsIdentityName, @AdditionalInfo, @Environment,@OpSystemVersion, @DateCreated)"

        ' Parameters are added in exactly the order of the VALUES list. OleDb binds parameters by
        ' position, so reordering these blocks would send values to the wrong columns.
        Dim param As OleDbParameter = New OleDbParameter("@ShortMessage", OleDbType.LongVarWChar, ShortMessage.Length)

        param.Direction = ParameterDirection.Input
        param.Value = ShortMessage
        command.Parameters.Add(param)

        param = New OleDbParameter("@DetailMessage", OleDbType.LongVarWChar, DetailMessage.Length)
        param.Direction = ParameterDirection.Input
        param.Value = DetailMessage
        command.Parameters.Add(param)

        param = New OleDbParameter("@StackTrace", OleDbType.LongVarWChar, StackTrace.Length)
        param.Direction = ParameterDirection.Input
        param.Value = StackTrace
        command.Parameters.Add(param)

        param = New OleDbParameter("@MachineName", OleDbType.VarWChar, MachineName.Length)
        param.Direction = ParameterDirection.Input
        param.Value = MachineName
        command.Parameters.Add(param)

        param = New OleDbParameter("@AppDomainName", OleDbType.VarWChar, AppDomainName.Length)
        param.Direction = ParameterDirection.Input
        param.Value = AppDomainName
        command.Parameters.Add(param)

        param = New OleDbParameter("@AssemblyName", OleDbType.VarWChar, AssemblyName.Length)
        param.Direction = ParameterDirection.Input
        param.Value = AssemblyName
        command.Parameters.Add(param)

        param = New OleDbParameter("@ThreadIdentityName", OleDbType.VarWChar, ThreadIdentityName.Length)
        param.Direction = ParameterDirection.Input
        param.Value = ThreadIdentityName
        command.Parameters.Add(param)

        ' This size is a fixed 100 rather than the argument's length, so a Nothing
        ' WindowsIdentityName does not fail at this point.
        param = New OleDbParameter("@WindowsIdentityName", OleDbType.VarWChar, 100)
        param.Direction = ParameterDirection.Input
        param.Value = WindowsIdentityName
        command.Parameters.Add(param)

        param = New OleDbParameter("@AdditionalInfo", OleDbType.LongVarWChar, AdditionalInfo.Length)
        param.Direction = ParameterDirection.Input
        param.Value = AdditionalInfo
        command.Parameters.Add(param)

        ' The Envmnt argument fills the Environment column.
        param = New OleDbParameter("@Environment", OleDbType.VarWChar, Envmnt.Length)
        param.Direction = ParameterDirection.Input
        param.Value = Envmnt
        command.Parameters.Add(param)

        param = New OleDbParameter("@OpSystemVersion", OleDbType.VarWChar, OpSystemVersion.Length)
        param.Direction = ParameterDirection.Input
        param.Value = OpSystemVersion
        command.Parameters.Add(param)

        ' DateCreated is stored as passed; nothing here substitutes the current time.
        param = New OleDbParameter("@DateCreated", OleDbType.Date, 8)
        param.Direction = ParameterDirection.Input
        param.Value = DateCreated
        command.Parameters.Add(param)

        Return command

    End Function

    ''' <summary>
    ''' Only rows whose LogID equals the argument are matched; for LogID 42 the parameter carries
    ''' 42.
    ''' </summary>
    Public Shared Function GetDeleteCommand(ByVal LogID As Integer) As OleDbCommand

        Dim connection As New OleDbConnection(GetConnectionString())
        Dim command As OleDbCommand = connection.CreateCommand

        command.CommandType = CommandType.Text
        command.CommandText = "DELETE FROM " & GetLogTable() & " Where  LogID=@LogID "

        Dim param As OleDbParameter = New OleDbParameter("@LogID", OleDbType.Integer, 4)
        param.Direction = ParameterDirection.Input
        param.Value = LogID
        command.Parameters.Add(param)

        Return command

    End Function

    ''' <summary>
    ''' Whatever DataManager.GetDataReader returns is cast to OleDbDataReader, and the cast throws
    ''' InvalidCastException if it is another reader type.
    ''' </summary>
    Public Shared Function GetSelectOneReader(ByVal LogID As Integer) As OleDbDataReader

        Dim command As OleDbCommand = GetSelectOneCommand(LogID)
        Return CType(DataManager.GetDataReader(command), OleDbDataReader)

    End Function

    ''' <summary>
    ''' Uses the same single-row command as GetSelectOneReader, handed to DataManager.GetDatset to
    ''' get a DataSet instead.
    ''' </summary>
    Public Shared Function GetSelectOneDataSet(ByVal LogID As Integer) As DataSet

        Dim command As OleDbCommand = GetSelectOneCommand(LogID)
        Return DataManager.GetDatset(command)

    End Function

    ''' <summary>
    ''' No filter is applied: the command from GetExceptionCommand covers the whole table.
    ''' </summary>
    Public Shared Function GetSearchReader() As OleDbDataReader

        Dim command As OleDbCommand = GetExceptionCommand()
        Return CType(DataManager.GetDataReader(command), OleDbDataReader)

    End Function

    Public Shared Function GetExceptionDataSet() As DataSet

        Dim command As OleDbCommand = GetExceptionCommand()
        Return DataManager.GetDatset(command)

    End Function

    ''' <summary>
    ''' The arguments keep GetInsertCommand's order, so its non-Nothing preconditions apply. The
    ''' result is whatever DataManager.ExecuteNonQuery reports for the command.
    ''' </summary>
    Public Shared Function InsertRecord(ByVal ShortMessage As String, ByVal DetailMessage As String, ByVal StackTrace As String, _
                                        ByVal MachineName As String, ByVal AppDomainName As String, _
                                        ByVal AssemblyName As String, ByVal ThreadIdentityName As String, ByVal WindowsIdentityName As String, _
                                        ByVal AdditionalInfo As String, ByVal Envnmt As String, ByVal OpSystemVersion As String, ByVal DateCreated As DateTime) As Integer

        Dim command As OleDbCommand = GetInsertCommand(ShortMessage, DetailMessage, StackTrace, MachineName, AppDomainName, AssemblyName, _
                                                       ThreadIdentityName, WindowsIdentityName, AdditionalInfo, Envnmt, OpSystemVersion, DateCreated)

        InsertRecord = DataManager.ExecuteNonQuery(command)

    End Function

    ''' <summary>
    ''' Returns DataManager.ExecuteNonQuery's result for the delete command built for this LogID.
    ''' </summary>
    Public Shared Function DeleteRecord(ByVal LogID As Integer) As Integer

        Dim command As OleDbCommand = GetDeleteCommand(LogID)
        DeleteRecord = DataManager.ExecuteNonQuery(command)

    End Function
End Class

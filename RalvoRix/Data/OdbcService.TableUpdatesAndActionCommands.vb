Option Explicit On
Imports System
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.Web.Services
Imports RalvoRix.Enum
Imports RalvoRix.Ocx
Imports RalvoRix.Util
Imports RalvoRix.Config
Imports RalvoRix.Data
Imports RalvoRix.Cache
Imports RalvoRix.Schema
Imports RalvoRix.Collection
Imports RalvoRix.Exception
Imports System.Data
Imports System.Data.Odbc
Imports RalvoRix.Enum.EnumerationService


Namespace Data
    Partial Friend Class OdbcService

#Region "Class Declaration"

#End Region


#Region "Public Methods"

        ' <summary>
        ' Update a dataset using the DbDataAdapter.Update method
        ' </summary>
        ' <param name="DBSelectCommand">instance of the DBSelectCommand object</param>
        ' <param name="DataSet">the dataset to update</param>
        ' <param name="Exceptions">instance of the ExceptionCollection class</param>
        ' <returns>boolean value, true if the update is successful</returns>
        Public Function UpdateDataTable(ByVal DBcommand As DBSelectCommand, _
                                        ByVal dataSet As DataSet, ByVal exceptions As ExceptionCollection) As Boolean

            ' Pushes the changed rows of one table in the data set back to the database through an
            ' OdbcDataAdapter. selectCmd is filled in by BuildSelectCommand. It is then used as
            ' the source table name for adap.Update and to find the table whose row errors are
            ' reported, so it must match a table name in dataSet.
            Dim selectCmd As String = Nothing
            Dim rowsAffected As Integer
            Dim adap As Odbc.OdbcDataAdapter = Nothing

            Try

                ' Build the select for the update.
                _command = BuildSelectCommand(DBcommand, selectCmd, rowsAffected, exceptions)
                Dim builder As Odbc.OdbcCommandBuilder
                Dim useTransaction As Boolean = DBcommand.UseTransaction

                ' Check if the select is successful
                If _command Is Nothing Then
                    DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                    Dim dbException As DBExceptionService
                    dbException = BuildRuleException(ExceptionNumberType.GeneralException, _
                                "Failed to generate the SQL command", _
                                "SqlServerService Class", _
                                DBcommand, _
                                "OdbcService:UpdateDataTable")
                    exceptions.Add(dbException)
                    dbException = Nothing
                    Return False
                End If

                ' Set the connection and create a new DbDataAdapter 
                _command.Connection.Open()
                ' The connection is opened just above, before BeginTransaction further down,
                ' because BeginTransaction needs an open connection.
                adap = New Odbc.OdbcDataAdapter()
                adap.SelectCommand = _command
                ' The command builder attaches itself to the adapter. At Update time it generates
                ' the insert, update and delete commands from the select for any that are still
                ' unset, so the select must return the key columns of a single table.
                builder = New Odbc.OdbcCommandBuilder(adap)

                ' Adapter insert command
                If DBcommand.InsertCommand IsNot Nothing Then
                    Dim cmd As Odbc.OdbcCommand
                    Dim commandUsesTransaction As Boolean

                    ' A custom command replaces the generated one only when BuildAdapterCommand
                    ' returns one. When it returns Nothing, the builder's command is used for that
                    ' kind of change.
                    cmd = BuildAdapterCommand(DBcommand.InsertCommand, commandUsesTransaction, exceptions)
                    If cmd IsNot Nothing Then
                        adap.InsertCommand = cmd
                    End If
                End If


                ' Adapter update command
                If DBcommand.UpdateCommand IsNot Nothing Then
                    Dim cmd As Odbc.OdbcCommand
                    Dim commandUsesTransaction As Boolean

                    cmd = BuildAdapterCommand(DBcommand.UpdateCommand, commandUsesTransaction, exceptions)
                    If cmd IsNot Nothing Then
                        adap.UpdateCommand = cmd
                    End If
                End If


                ' Adapter delete command
                If DBcommand.DeleteCommand IsNot Nothing Then
                    Dim cmd As Odbc.OdbcCommand
                    Dim commandUsesTransaction As Boolean

                    cmd = BuildAdapterCommand(DBcommand.DeleteCommand, commandUsesTransaction, exceptions)
                    If cmd IsNot Nothing Then
                        adap.DeleteCommand = cmd
                    End If
                End If

                ' Begin the transaction if needed
                If useTransaction Then
                    ' Start a local transaction
                    _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                    ' Assign the select command transaction
                    _command.Transaction = _transaction
                    EnlistAdapterCommands(adap)
                    ' The select command and any custom adapter commands are given the transaction
                    ' here. Setting _inTransaction keeps the connection open after a successful update,
                    ' so the transaction can be finished later on the same connection.
                    _inTransaction = True
                Else
                    _inTransaction = False
                    ' Without a transaction, a failing row does not stop the update. The adapter
                    ' marks that row with RowError and goes on, and Finally copies those row
                    ' errors into exceptions. With a transaction this stays False, so the first
                    ' failing row throws and ends in a catch block.
                    adap.ContinueUpdateOnError = True
                End If

                ' Add the event handler.
                AddHandler adap.RowUpdated, New Odbc.OdbcRowUpdatedEventHandler(AddressOf OnRowUpdated)

                ' Execute the command.
                adap.Update(dataSet, selectCmd)

                ' Output and InputOutput values are read back by name from the select command. Any
                ' error here, such as a name the command does not hold, is swallowed so that it
                ' cannot turn a finished update into a failure.
                Try
                    Dim param As DBParameter
                    ' Get the parameter values
                    For Each param In DBcommand.Parameters
                        If param.ParameterDirection = ParameterDirection.Output _
                                                OrElse param.ParameterDirection = ParameterDirection.InputOutput Then
                            param.ParameterValue = _command.Parameters(param.ParameterName).Value
                        End If
                    Next

                Catch
                End Try

                ' Without a transaction the connection is closed now. With one it stays open,
                ' because closing it would end the pending transaction.
                If Not _inTransaction Then
                    ' Close the connection
                    _command.Connection.Close()
                Else
                    _transactionFailed = False
                End If

                ' True does not mean every row was saved. Without a transaction, rejected rows are
                ' reported only through the exceptions that Finally adds.
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Success
                Return True


            Catch ex As Odbc.OdbcException

                Dim dbException As DBExceptionService
                ' Neither catch block closes the connection or rolls back. When UseTransaction is
                ' set, both stay open after a failure.
                _transactionFailed = True
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                dbException = BuildOdbcException(ex, DBcommand, "OdbcService:UpdateDataTable")
                exceptions.Add(dbException)
                dbException = Nothing
                Return False

            Catch ex As System.Exception

                _transactionFailed = True
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                Dim dbException As DBExceptionService
                dbException = BuildException(ex, DBcommand, "OdbcService:UpdateDataTable")
                exceptions.Add(dbException)
                dbException = Nothing
                Return False

            Finally

                ' Update the exceptions collection with a formatted message
                ' of the rows in error
                If DBcommand.UseTransaction = False Then
                    ' Close the connection
                    If _command IsNot Nothing AndAlso _command.Connection.State = ConnectionState.Open Then
                        ' Finally also runs after the early Return above, when _command is
                        ' Nothing, so the check guards against that case.
                        _command.Connection.Close()
                    End If
                    ' Row errors are collected only in the no-transaction case, the only one where
                    ' ContinueUpdateOnError leaves rows marked. Only rows of the selectCmd table
                    ' are scanned, even though HasErrors covers every table in the set.
                    If dataSet.HasErrors Then
                        Dim dataRow As DataRow
                        ' Add the error message to the exceptions collection
                        For Each dataRow In dataSet.Tables(selectCmd).Rows
                            ' Each rejected row becomes one ExceptionService whose message is that
                            ' row's RowError. Example: two rejected rows add two entries.
                            If dataRow.HasErrors Then
                                Dim exception As ExceptionService
                                exception = New ExceptionService()
                                exception.Message = dataRow.RowError
                                exception.ErrorSource = "UpdateDataTable"
                                exception.LineNumber = 0
                                exception.ErrorNumber = 0
                                exceptions.Add(exception)
                            End If
                        Next dataRow

                    End If
                    ' The command is dropped only when no transaction is used. Otherwise it keeps
                    ' its reference to the open connection and transaction.
                    _command = Nothing
                End If

                If adap IsNot Nothing Then
                    ' The handler is attached anew on every call, so it is detached here on every
                    ' path.
                    RemoveHandler adap.RowUpdated, AddressOf OnRowUpdated
                End If
                adap = Nothing

            End Try

        End Function

        ''' <summary>
        ''' Puts the adapter's own insert, update and delete commands on the select command's
        ''' connection and transaction, so that they run inside that transaction.
        ''' </summary>
        Private Sub EnlistAdapterCommands(ByVal adap As Odbc.OdbcDataAdapter)
            For Each adapterCommand As Odbc.OdbcCommand In New Odbc.OdbcCommand() {adap.InsertCommand, adap.UpdateCommand, adap.DeleteCommand}
                If adapterCommand IsNot Nothing Then
                    adapterCommand.Connection = _command.Connection
                    adapterCommand.Transaction = _command.Transaction
                End If
            Next
        End Sub


        ' <summary>
        ' Update a dataset using the DbDataAdapter.Update method
        ' </summary>
        ' <param name="DBSelectCommand">instance of the DBSelectCommand object</param>
        ' <param name="DataSet">the dataset to update</param>
        ' <param name="Exceptions">instance of the ExceptionCollection class</param>
        ' <returns>boolean value, true if the update is successful</returns>
        Public Function UpdateLocalDataTable(ByVal DBcommand As DBSelectCommand, _
                                             ByVal dataSet As DataSet, ByVal exceptions As ExceptionCollection) As Boolean

            ' Same as UpdateDataTable, except that the connection and transaction can be shared
            ' across calls through GlobalConnection. ContinueUpdateOnError is never set here, so a
            ' failing row throws whether or not a transaction is used.
            Dim selectCmd As String = Nothing
            Dim rowsAffected As Integer
            Dim adap As Odbc.OdbcDataAdapter = Nothing

            Try

                ' Build the select for the update.
                _command = BuildSelectCommand(DBcommand, selectCmd, rowsAffected, exceptions)
                Dim builder As Odbc.OdbcCommandBuilder
                Dim useTransaction As Boolean = DBcommand.UseTransaction

                ' Check if the select is successful
                If _command Is Nothing Then
                    DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                    Dim dbException As DBExceptionService
                    dbException = BuildRuleException(ExceptionNumberType.GeneralException, _
                                "Failed to generate the SQL command", _
                                "SqlServerService Class", _
                                DBcommand, _
                                "OdbcService:UpdateDataTable")
                    exceptions.Add(dbException)
                    dbException = Nothing
                    Return False
                End If

                ' Set the connection, we re-use the existing one, this can improve
                ' performance due to the internal ADO.Net ConnectionPooling.
                If GlobalConnection Is Nothing Then

                    ' Open the first connection
                    _command.Connection.Open()

                    ' Begin the transaction if needed
                    If useTransaction Then
                        ' Start a local transaction
                        _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                    End If

                    ' Assign the select command transaction
                    _command.Transaction = _transaction
                    _inTransaction = True

                    ' Save the first used connection as the default
                    ' connection for all future transaction.
                    GlobalConnection = New Odbc.OdbcConnection()
                    GlobalConnection = _command.Connection

                Else

                    ' Set the current commmand connection to the default global connection
                    ' we re-use the existing one, this can improve performance due to the
                    ' internal ADO.Net ConnectionPooling.
                    _command.Connection = GlobalConnection

                    ' Begin the transaction if needed
                    If useTransaction Then
                        If _transaction Is Nothing Then
                            ' An ODBC connection allows only one pending transaction, so an open
                            ' one is reused rather than a second BeginTransaction being called on
                            ' the shared connection.
                            _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                        End If
                        ' Every command that shares the connection has to carry the pending
                        ' transaction explicitly.
                        _command.Transaction = _transaction
                        _inTransaction = True
                    End If

                End If


                ' Create a new DbDataAdapter 
                adap = New Odbc.OdbcDataAdapter()
                ' The command now runs on the shared connection when one exists, so the adapter
                ' uses that connection as it is and does not open one.
                adap.SelectCommand = _command
                builder = New Odbc.OdbcCommandBuilder(adap)

                ' Adapter insert command
                If DBcommand.InsertCommand IsNot Nothing Then
                    Dim cmd As Odbc.OdbcCommand
                    Dim commandUsesTransaction As Boolean

                    cmd = BuildAdapterCommand(DBcommand.InsertCommand, commandUsesTransaction, exceptions)
                    If cmd IsNot Nothing Then
                        adap.InsertCommand = cmd
                    End If
                End If


                ' Adapter update command
                If DBcommand.UpdateCommand IsNot Nothing Then
                    Dim cmd As Odbc.OdbcCommand
                    Dim commandUsesTransaction As Boolean

                    cmd = BuildAdapterCommand(DBcommand.UpdateCommand, commandUsesTransaction, exceptions)
                    If cmd IsNot Nothing Then
                        adap.UpdateCommand = cmd
                    End If
                End If


                ' Adapter delete command
                If DBcommand.DeleteCommand IsNot Nothing Then
                    Dim cmd As Odbc.OdbcCommand
                    Dim commandUsesTransaction As Boolean

                    cmd = BuildAdapterCommand(DBcommand.DeleteCommand, commandUsesTransaction, exceptions)
                    If cmd IsNot Nothing Then
                        adap.DeleteCommand = cmd
                    End If
                End If

                EnlistAdapterCommands(adap)
                ' Add the event handler.
                AddHandler adap.RowUpdated, New Odbc.OdbcRowUpdatedEventHandler(AddressOf OnRowUpdated)

                ' Execute the command.
                adap.Update(dataSet, selectCmd)

                Try
                    Dim param As DBParameter
                    ' Get the parameter values
                    For Each param In DBcommand.Parameters
                        If param.ParameterDirection = ParameterDirection.Output _
                                                OrElse param.ParameterDirection = ParameterDirection.InputOutput Then
                            param.ParameterValue = _command.Parameters(param.ParameterName).Value
                        End If
                    Next

                Catch
                End Try

                ' In the shared case this leaves GlobalConnection open, so the next Local call can
                ' use it.
                If Not _inTransaction Then
                    ' Close the connection
                    _command.Connection.Close()
                Else
                    _transactionFailed = False
                End If

                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Success
                Return True

            Catch ex As Odbc.OdbcException

                Dim dbException As DBExceptionService
                _transactionFailed = True
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                dbException = BuildOdbcException(ex, DBcommand, "OdbcService:UpdateDataTable")
                exceptions.Add(dbException)
                dbException = Nothing
                Return False

            Catch ex As System.Exception

                _transactionFailed = True
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                Dim dbException As DBExceptionService
                dbException = BuildException(ex, DBcommand, "OdbcService:UpdateDataTable")
                exceptions.Add(dbException)
                dbException = Nothing
                Return False

            Finally

                ' Update the exceptions collection with a formatted message
                ' of the rows in error
                If DBcommand.UseTransaction = False Then
                    ' Close the connection
                    If _command IsNot Nothing AndAlso _command.Connection.State = ConnectionState.Open Then
                        ' When GlobalConnection was set, _command.Connection is that shared
                        ' connection, so this closes the shared connection as well. Later Local
                        ' calls still hold it in GlobalConnection.
                        _command.Connection.Close()
                    End If
                    If dataSet.HasErrors Then
                        Dim dataRow As DataRow
                        ' Add the error message to the exceptions collection
                        For Each dataRow In dataSet.Tables(selectCmd).Rows
                            If dataRow.HasErrors Then
                                Dim exception As ExceptionService
                                exception = New ExceptionService()
                                exception.Message = dataRow.RowError
                                exception.ErrorSource = "UpdateDataTable"
                                exception.LineNumber = 0
                                exception.ErrorNumber = 0
                                exceptions.Add(exception)
                            End If
                        Next dataRow
                    End If
                    ' Dropped only without a transaction, so a command on the shared connection
                    ' stays referenced while its transaction is pending.
                    _command = Nothing
                End If

                If adap IsNot Nothing Then
                    RemoveHandler adap.RowUpdated, AddressOf OnRowUpdated
                End If
                adap = Nothing

            End Try

        End Function

        ' <summary>
        ' Update a DataTable using the DbDataAdapter.Update method
        ' </summary>
        ' <param name="DBSelectCommand">instance of the DBSelectCommand object</param>
        ' <param name="DataTable">the datatable to update</param>
        ' <param name="Exceptions">instance of the ExceptionCollection class</param>
        ' <returns>boolean value, true if the update is successful</returns>
        Public Function UpdateDataTable(ByVal DBcommand As DBSelectCommand, _
                                        ByVal dataTable As DataTable, ByVal exceptions As ExceptionCollection) As Boolean

            ' DataTable overload. adap.Update(dataTable) maps the table directly. selectCmd is
            ' only filled in by BuildSelectCommand and does not have to match a table name here.
            Dim selectCmd As String = Nothing
            Dim rowsAffected As Integer
            Dim adap As Odbc.OdbcDataAdapter = Nothing

            Try

                ' Build the select for the update.
                _command = BuildSelectCommand(DBcommand, selectCmd, rowsAffected, exceptions)
                Dim builder As Odbc.OdbcCommandBuilder
                Dim useTransaction As Boolean = DBcommand.UseTransaction

                ' Check if the select is successful
                If _command Is Nothing Then
                    DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                    Dim dbException As DBExceptionService
                    dbException = BuildRuleException(ExceptionNumberType.GeneralException, _
                                "Failed to generate the SQL command", _
                                "SqlServerService Class", _
                                DBcommand, _
                                "OdbcService:UpdateDataTable")
                    exceptions.Add(dbException)
                    dbException = Nothing
                    Return False
                End If

                ' Set the connection and create a new DbDataAdapter 
                _command.Connection.Open()
                adap = New Odbc.OdbcDataAdapter()
                adap.SelectCommand = _command
                builder = New Odbc.OdbcCommandBuilder(adap)

                ' Adapter insert command
                If DBcommand.InsertCommand IsNot Nothing Then
                    Dim cmd As Odbc.OdbcCommand
                    Dim commandUsesTransaction As Boolean

                    cmd = BuildAdapterCommand(DBcommand.InsertCommand, commandUsesTransaction, exceptions)
                    If cmd IsNot Nothing Then
                        adap.InsertCommand = cmd
                    End If
                End If


                ' Adapter update command
                If DBcommand.UpdateCommand IsNot Nothing Then
                    Dim cmd As Odbc.OdbcCommand
                    Dim commandUsesTransaction As Boolean

                    cmd = BuildAdapterCommand(DBcommand.UpdateCommand, commandUsesTransaction, exceptions)
                    If cmd IsNot Nothing Then
                        adap.UpdateCommand = cmd
                    End If
                End If


                ' Adapter delete command
                If DBcommand.DeleteCommand IsNot Nothing Then
                    Dim cmd As Odbc.OdbcCommand
                    Dim commandUsesTransaction As Boolean

                    cmd = BuildAdapterCommand(DBcommand.DeleteCommand, commandUsesTransaction, exceptions)
                    If cmd IsNot Nothing Then
                        adap.DeleteCommand = cmd
                    End If
                End If

                ' Begin the transaction if needed
                If useTransaction Then
                    ' Start a local transaction
                    _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                    ' Assign the select command transaction
                    _command.Transaction = _transaction
                    EnlistAdapterCommands(adap)
                    _inTransaction = True
                Else
                    _inTransaction = False
                    ' As in the DataSet overload, rejected rows keep their RowError and are
                    ' reported from Finally.
                    adap.ContinueUpdateOnError = True
                End If

                ' Add the event handler.
                AddHandler adap.RowUpdated, New Odbc.OdbcRowUpdatedEventHandler(AddressOf OnRowUpdated)

                ' Execute the command.
                adap.Update(dataTable)

                Try
                    Dim param As DBParameter
                    ' Get the parameter values
                    For Each param In DBcommand.Parameters
                        If param.ParameterDirection = ParameterDirection.Output _
                                                OrElse param.ParameterDirection = ParameterDirection.InputOutput Then
                            param.ParameterValue = _command.Parameters(param.ParameterName).Value
                        End If
                    Next

                Catch
                End Try

                If Not _inTransaction Then
                    ' Close the connection
                    _command.Connection.Close()
                Else
                    _transactionFailed = False
                End If

                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Success
                Return True

            Catch ex As Odbc.OdbcException

                Dim dbException As DBExceptionService
                _transactionFailed = True
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                dbException = BuildOdbcException(ex, DBcommand, "OdbcService:UpdateDataTable")
                exceptions.Add(dbException)
                dbException = Nothing
                Return False

            Catch ex As System.Exception

                _transactionFailed = True
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                Dim dbException As DBExceptionService
                dbException = BuildException(ex, DBcommand, "OdbcService:UpdateDataTable")
                exceptions.Add(dbException)
                dbException = Nothing
                Return False

            Finally

                ' Update the exceptions collection with a formatted message
                ' of the rows in error
                If DBcommand.UseTransaction = False Then
                    ' Close the connection
                    If _command IsNot Nothing AndAlso _command.Connection.State = ConnectionState.Open Then
                        _command.Connection.Close()
                    End If
                    If dataTable.HasErrors Then
                        Dim dataRow As DataRow
                        ' Add the error message to the exceptions collection
                        For Each dataRow In dataTable.Rows
                            ' The whole table passed in is scanned, so every row the adapter
                            ' rejected in this call is reported.
                            If dataRow.HasErrors Then
                                Dim exception As ExceptionService
                                exception = New ExceptionService()
                                exception.Message = dataRow.RowError
                                exception.ErrorSource = "UpdateDataTable"
                                exception.LineNumber = 0
                                exception.ErrorNumber = 0
                                exceptions.Add(exception)
                            End If
                        Next dataRow

                    End If
                    _command = Nothing
                End If

                If adap IsNot Nothing Then
                    RemoveHandler adap.RowUpdated, AddressOf OnRowUpdated
                End If
                adap = Nothing

            End Try

        End Function


        ' <summary>
        ' Update a DataTable using the DbDataAdapter.Update method
        ' </summary>
        ' <param name="DBSelectCommand">instance of the DBSelectCommand object</param>
        ' <param name="DataTable">the datatable to update</param>
        ' <param name="Exceptions">instance of the ExceptionCollection class</param>
        ' <returns>boolean value, true if the update is successful</returns>
        Public Function UpdateLocalDataTable(ByVal DBcommand As DBSelectCommand, _
                                             ByVal dataTable As DataTable, ByVal exceptions As ExceptionCollection) As Boolean

            ' DataTable overload of UpdateLocalDataTable, sharing GlobalConnection and
            ' _transaction in the same way. Failing rows throw, because ContinueUpdateOnError is
            ' left False.
            Dim selectCmd As String = Nothing
            Dim rowsAffected As Integer
            Dim adap As Odbc.OdbcDataAdapter = Nothing

            Try

                ' Build the select for the update.
                _command = BuildSelectCommand(DBcommand, selectCmd, rowsAffected, exceptions)
                Dim builder As Odbc.OdbcCommandBuilder
                Dim useTransaction As Boolean = DBcommand.UseTransaction

                ' Check if the select is successful
                If _command Is Nothing Then
                    DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                    Dim dbException As DBExceptionService
                    dbException = BuildRuleException(ExceptionNumberType.GeneralException, _
                                "Failed to generate the SQL command", _
                                "SqlServerService Class", _
                                DBcommand, _
                                "ODbcService:UpdateDataTable")
                    exceptions.Add(dbException)
                    dbException = Nothing
                    Return False
                End If

                ' Set the connection, we re-use the existing one, this can improve
                ' performance due to the internal ADO.Net ConnectionPooling.
                If GlobalConnection Is Nothing Then

                    ' Open the first connection
                    _command.Connection.Open()

                    ' Begin the transaction if needed
                    If useTransaction Then
                        ' Start a local transaction
                        _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                    End If

                    ' Assign the select command transaction
                    _command.Transaction = _transaction
                    _inTransaction = True

                    ' Save the first used connection as the default
                    ' connection for all future transaction.
                    GlobalConnection = New Odbc.OdbcConnection()
                    GlobalConnection = _command.Connection

                Else

                    ' Set the current commmand connection to the default global connection
                    ' we re-use the existing one, this can improve performance due to the
                    ' internal ADO.Net ConnectionPooling.
                    _command.Connection = GlobalConnection

                    ' Begin the transaction if needed
                    If useTransaction Then
                        If _transaction Is Nothing Then
                            ' Reused when already open, because the shared ODBC connection cannot
                            ' hold a second pending transaction.
                            _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                        End If
                        _command.Transaction = _transaction
                        _inTransaction = True
                    End If

                End If


                ' Create a new DbDataAdapter 
                adap = New Odbc.OdbcDataAdapter()
                adap.SelectCommand = _command
                builder = New Odbc.OdbcCommandBuilder(adap)

                ' Adapter insert command
                If DBcommand.InsertCommand IsNot Nothing Then
                    Dim cmd As Odbc.OdbcCommand
                    Dim commandUsesTransaction As Boolean

                    cmd = BuildAdapterCommand(DBcommand.InsertCommand, commandUsesTransaction, exceptions)
                    If cmd IsNot Nothing Then
                        adap.InsertCommand = cmd
                    End If
                End If


                ' Adapter update command
                If DBcommand.UpdateCommand IsNot Nothing Then
                    Dim cmd As Odbc.OdbcCommand
                    Dim commandUsesTransaction As Boolean

                    cmd = BuildAdapterCommand(DBcommand.UpdateCommand, commandUsesTransaction, exceptions)
                    If cmd IsNot Nothing Then
                        adap.UpdateCommand = cmd
                    End If
                End If


                ' Adapter delete command
                If DBcommand.DeleteCommand IsNot Nothing Then
                    Dim cmd As Odbc.OdbcCommand
                    Dim commandUsesTransaction As Boolean

                    cmd = BuildAdapterCommand(DBcommand.DeleteCommand, commandUsesTransaction, exceptions)
                    If cmd IsNot Nothing Then
                        adap.DeleteCommand = cmd
                    End If
                End If

                EnlistAdapterCommands(adap)
                ' Add the event handler.
                AddHandler adap.RowUpdated, New Odbc.OdbcRowUpdatedEventHandler(AddressOf OnRowUpdated)

                ' Execute the command.
                adap.Update(dataTable)

                Try
                    Dim param As DBParameter
                    ' Get the parameter values
                    For Each param In DBcommand.Parameters
                        If param.ParameterDirection = ParameterDirection.Output _
                                                OrElse param.ParameterDirection = ParameterDirection.InputOutput Then
                            param.ParameterValue = _command.Parameters(param.ParameterName).Value
                        End If
                    Next

                Catch
                End Try

                If Not _inTransaction Then
                    ' Close the connection
                    _command.Connection.Close()
                Else
                    _transactionFailed = False
                End If

                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Success
                Return True

            Catch ex As Odbc.OdbcException

                Dim dbException As DBExceptionService
                _transactionFailed = True
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                dbException = BuildOdbcException(ex, DBcommand, "OdbcService:UpdateDataTable")
                exceptions.Add(dbException)
                dbException = Nothing
                Return False

            Catch ex As System.Exception

                _transactionFailed = True
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                Dim dbException As DBExceptionService
                dbException = BuildException(ex, DBcommand, "OdbcService:UpdateDataTable")
                exceptions.Add(dbException)
                dbException = Nothing
                Return False

            Finally

                ' Update the exceptions collection with a formatted message
                ' of the rows in error
                If DBcommand.UseTransaction = False Then
                    ' Close the connection
                    If _command IsNot Nothing AndAlso _command.Connection.State = ConnectionState.Open Then
                        ' When GlobalConnection was set, this closes the shared connection.
                        _command.Connection.Close()
                    End If
                    If dataTable.HasErrors Then
                        Dim dataRow As DataRow
                        ' Add the error message to the exceptions collection
                        For Each dataRow In dataTable.Rows
                            If dataRow.HasErrors Then
                                Dim exception As ExceptionService
                                exception = New ExceptionService()
                                exception.Message = dataRow.RowError
                                exception.ErrorSource = "UpdateDataTable"
                                exception.LineNumber = 0
                                exception.ErrorNumber = 0
                                exceptions.Add(exception)
                            End If
                        Next dataRow
                    End If
                    _command = Nothing
                End If

                If adap IsNot Nothing Then
                    RemoveHandler adap.RowUpdated, AddressOf OnRowUpdated
                End If
                adap = Nothing

            End Try

        End Function


        ' <summary>
        ' Execute an action command in a local ODBC transaction.
        ' </summary>
        ' <param name="DBActionCommand">DBActionCommand object</param>
        ' <param name="Exceptions">instance of the ExceptionCollection class</param>
        ' <remarks>
        ' Automatically open and close the database connection
        ' and start a local ODBC transaction when needed.
        ' </remarks>
        ' <returns>True if the action command is successful</returns>
        Public Function ExecuteActionCommand(ByVal DBcommand As DBActionCommand, _
                                             ByVal exceptions As ExceptionCollection) As Boolean

            ' Runs one action command through ExecuteNonQuery on its own connection.
            ' BuildActionCommand decides whether a transaction is started. On success without a
            ' transaction the connection is closed. With a transaction, the connection and
            ' transaction stay open for the caller to finish.
            Try

                Dim startTransaction As Boolean
                ' startTransaction starts as False and is handed to BuildActionCommand. Only its
                ' value after that call decides whether a transaction is started below.
                _command = BuildActionCommand(DBcommand, startTransaction, exceptions)

                ' Check if the sql command is null
                ' if null then push an error in the exception collection
                If _command Is Nothing Then
                    Dim exception As DBExceptionService
                    exception = BuildRuleException(ExceptionNumberType.GeneralException, _
                                "Failed to generate the SQL command", _
                                "SqlServerService Class", _
                                DBcommand, _
                                "OdbcService:ExecuteActionCommand")
                    exceptions.Add(exception)
                    exception = Nothing
                    Return False
                End If

                ' Set the connection
                _command.Connection.Open()

                ' Start the transaction (boolean value from the DBCommand object)
                If startTransaction Then
                    ' Start a local transaction
                    _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                    ' Assign the command transaction
                    _command.Transaction = _transaction
                    _inTransaction = True
                Else
                    ' Set only after Open succeeds. If BuildActionCommand or Open fails,
                    ' _inTransaction still holds the value from the previous call, and Finally
                    ' acts on that value.
                    _inTransaction = False
                End If

                ' Execute the command.
                _command.ExecuteNonQuery()

                Try
                    Dim param As DBParameter
                    ' Get the parameter values
                    For Each param In DBcommand.Parameters
                        If param.ParameterDirection = ParameterDirection.Output _
                                                OrElse param.ParameterDirection = ParameterDirection.InputOutput Then
                            ' Values are read back after ExecuteNonQuery and matched by parameter
                            ' name. A missing name is swallowed so that it cannot turn the
                            ' completed command into a failure.
                            param.ParameterValue = _command.Parameters(param.ParameterName).Value
                        End If
                    Next

                Catch
                End Try

                ' Close the connection if we are not using a transaction
                If Not _inTransaction Then
                    ' Close the connection
                    _command.Connection.Close()
                Else
                    ' Cleared only once the command has run inside a transaction, so a later
                    ' success resets a failure recorded by an earlier call.
                    _transactionFailed = False
                End If

                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Success
                Return True

            Catch ex As Odbc.OdbcException

                Dim dbException As DBExceptionService
                _transactionFailed = True
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                dbException = BuildOdbcException(ex, DBcommand, "OdbcService:ExecuteActionCommand")
                exceptions.Add(dbException)
                dbException = Nothing
                Return False

            Catch ex As System.Exception

                _transactionFailed = True
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                Dim dbException As DBExceptionService
                dbException = BuildException(ex, DBcommand, "OdbcService:ExecuteActionCommand")
                exceptions.Add(dbException)
                dbException = Nothing
                Return False

            Finally

                ' Close the connection
                If _inTransaction = False Then
                    ' Decided by _inTransaction rather than by startTransaction, so after an early
                    ' failure the previous call's value controls whether the connection is closed.
                    If _command IsNot Nothing AndAlso _command.Connection.State = ConnectionState.Open Then
                        _command.Connection.Close()
                    End If
                    ' Kept when a transaction is pending, so the command still refers to the
                    ' connection that owns the transaction.
                    _command = Nothing
                End If

            End Try

        End Function

        ' <summary>
        ' Execute an action command in a global ODBC transaction (most of the time)
        ' </summary>
        ' <param name="DBActionCommand">DBActionCommand object</param>
        ' <param name="Exceptions">instance of the ExceptionCollection class</param>
        ' <remarks>
        ' Automatically open and close the database connection
        ' and start a global ODBC transaction when needed.
        ' </remarks>
        ' <returns>True if the action command is successful</returns>
        Public Function ExecuteLocalActionCommand(ByVal DBcommand As DBActionCommand, _
                                                  ByVal exceptions As ExceptionCollection) As Boolean

            ' Same as ExecuteActionCommand, except that the first call's connection is saved in
            ' GlobalConnection and later calls run on it, sharing one pending transaction. The
            ' connection is not opened again when GlobalConnection is already set.
            Try

                Dim startTransaction As Boolean
                _command = BuildActionCommand(DBcommand, startTransaction, exceptions)

                ' Check if the sql command is null
                ' if null then push an error in the exception collection
                If _command Is Nothing Then
                    Dim exception As DBExceptionService
                    exception = BuildRuleException(ExceptionNumberType.GeneralException, _
                                "Failed to generate the SQL command", _
                                "SqlServerService Class", _
                                DBcommand, _
                                "OdbcService:ExecuteActionCommand")
                    exceptions.Add(exception)
                    exception = Nothing
                    Return False
                End If

                ' Set the connection, we re-use the existing one, this can improve
                ' performance due to the internal ADO.Net ConnectionPooling.
                If GlobalConnection Is Nothing Then

                    ' Open the first connection
                    _command.Connection.Open()

                    ' Begin the transaction if needed
                    If startTransaction Then
                        ' Start a local transaction
                        _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                    End If

                    ' Assign the command transaction
                    _command.Transaction = _transaction
                    _inTransaction = True

                    ' Save the first used connection as the default
                    ' connection for all future transaction.
                    GlobalConnection = New Odbc.OdbcConnection()
                    GlobalConnection = _command.Connection

                Else

                    ' Set the current commmand connection to the default global connection
                    ' we re-use the existing one, this can improve performance due to the
                    ' internal ADO.Net ConnectionPooling.
                    _command.Connection = GlobalConnection

                    ' Begin the transaction if needed
                    If startTransaction Then
                        If _transaction Is Nothing Then
                            ' Reused when already pending, because the shared ODBC connection
                            ' allows only one transaction at a time.
                            _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                        End If
                        _command.Transaction = _transaction
                        ' When startTransaction is False on the shared connection, _inTransaction
                        ' is not assigned in this call. The close decisions below then depend on
                        ' the value left by an earlier call.
                        _inTransaction = True
                    End If

                End If

                ' Execute the command.
                _command.ExecuteNonQuery()

                Try
                    Dim param As DBParameter
                    ' Get the parameter values
                    For Each param In DBcommand.Parameters
                        If param.ParameterDirection = ParameterDirection.Output _
                                                OrElse param.ParameterDirection = ParameterDirection.InputOutput Then
                            param.ParameterValue = _command.Parameters(param.ParameterName).Value
                        End If
                    Next

                Catch
                End Try

                ' Close the connection if we are not using a transaction
                If Not _inTransaction Then
                    ' Close the connection
                    _command.Connection.Close()
                Else
                    _transactionFailed = False
                End If

                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Success
                Return True

            Catch ex As Odbc.OdbcException

                Dim dbException As DBExceptionService
                _transactionFailed = True
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                dbException = BuildOdbcException(ex, DBcommand, "OdbcService:ExecuteActionCommand")
                exceptions.Add(dbException)
                dbException = Nothing
                Return False

            Catch ex As System.Exception

                _transactionFailed = True
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                Dim dbException As DBExceptionService
                dbException = BuildException(ex, DBcommand, "OdbcService:ExecuteActionCommand")
                exceptions.Add(dbException)
                dbException = Nothing
                Return False

            Finally

                ' Close the connection
                If _inTransaction = False Then
                    ' When the command was switched to GlobalConnection, this closes the shared
                    ' connection.
                    If _command IsNot Nothing AndAlso _command.Connection.State = ConnectionState.Open Then
                        _command.Connection.Close()
                    End If
                    _command = Nothing
                End If

            End Try

        End Function


#End Region


    End Class
End Namespace

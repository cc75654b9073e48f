Imports System.Web
Imports System.Web.Mail
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.XPath
Imports System.Data.OracleClient
Imports RalvoRix.[Enum]
Imports RalvoRix.[Enum].EnumerationService
Imports RalvoRix.Exception
Imports RalvoRix.Rule
Imports RalvoRix.Utility

Namespace Data
    Friend Partial Class OracleService

#Region " ExecuteReader "

        ''' <summary>
        '''     Executes an OracleDataReader.
        ''' </summary>
        ''' <param name="DBcommand">
        '''     The IDbCommand that contains the data used to execute the data reader.
        ''' </param>
        ''' <param name="exceptions">
        '''     ExceptionCollection Collects the reported exceptions.
        ''' </param>
        ''' <returns>
        '''     An OracleDataReader object.
        ''' </returns>
        ''' <remarks>
        '''     The ExecuteReader method is overloaded. This is required to support type-specific data readers. The three versions of the ExecuteReader method take the same parameters, and return the same values. For information on this method and its parameters, see OracleCommand.ExecuteReader.
        '''     To set up a DataSet from a data reader, add a Fill command as in the following example:
        ''' Dim myOracleAdapter1 As OracleDataAdapter = _
        '''         New OracleDataAdapter ("select * from PurchaseOrder", myConnection)
        ''' Dim myOracleDataSet As DataSet = PurchaseOrderAdapter.Fill (myOracleDataSet, "PO")
        '''     When using ExecuteReader, you must always close the OracleDataReader when you have finished with it, as follows:
        '''     Catch e As OracleException
        '''     If Not reader Is Nothing Then reader.Close()
        ''' </remarks>
        Public Overloads Function ExecuteReader( _
            ByVal DBcommand As DBSelectCommand, _
            ByVal exceptions As ExceptionCollection) As OracleDataReader
            ' ExecuteReader never throws. Every failure is added to exceptions and Nothing is
            ' returned, so callers must test the result before using it.
            Dim openedConnection As OracleConnection = Nothing
            Try
                _command = BuildReaderCommand(DBcommand, exceptions)
                ' A command that could not be built is reported as a rule exception instead of
                ' being thrown. No connection has been opened at this point.
                If _command Is Nothing Then
                    Dim dbException As DBExceptionService
                    dbException = BuildRuleException( _
                        ExceptionNumberType.GeneralException, _
                        "Failed to generate the SQL command", _
                        "OracleService Class", _
                        DBcommand, _
                        "OracleService:ExecuteReader" _
                    )
                    ' The error goes to the caller's collection, and False is returned. The
                    ' Finally block still runs and must handle a Nothing _command.
                    exceptions.Add(dbException)
                    dbException = Nothing
                    Return Nothing
                End If

                _command.Connection.Open()
                openedConnection = _command.Connection
                ' CommandBehavior.CloseConnection ties the connection's life to the reader. The
                ' connection opened just above stays open after this method returns, and closing
                ' the returned reader also closes it. The caller owns that close.
                Dim dataReader As OracleDataReader = _command.ExecuteReader(CommandBehavior.CloseConnection)
                openedConnection = Nothing

                ' Output values are read right after the reader is opened. Failures while copying
                ' them are ignored, so the reader is still returned.
                Try
                    For Each param As DBParameter In DBcommand.Parameters
                        If param.ParameterDirection = ParameterDirection.Output _
                            OrElse param.ParameterDirection = ParameterDirection.InputOutput Then
                            ' The DBParameter's name must match a parameter on the built command.
                            ' Otherwise the lookup fails and the remaining parameters are not
                            ' copied.
                            param.ParameterValue = _command.Parameters(param.ParameterName).Value
                        End If
                    Next
                Catch
                End Try

                ' The reader is returned with its connection still open. Nothing in Finally closes
                ' it.
                Return (dataReader)

            Catch ex As OracleException
                Dim dbException As DBExceptionService
                dbException = BuildOracleException(ex, DBcommand, "OracleService:ExecuteReader")
                exceptions.Add(dbException)
                dbException = Nothing
                Return Nothing

            Catch ex As System.Exception
                Dim dbException As DBExceptionService
                dbException = BuildException(ex, DBcommand, "OracleService:ExecuteReader")
                exceptions.Add(dbException)
                dbException = Nothing
                Return Nothing

            Finally
                ' Cleanup
                If Not openedConnection Is Nothing AndAlso openedConnection.State = ConnectionState.Open Then
                    openedConnection.Close()
                End If
            End Try

        End Function

#End Region

#Region " UpdateDataTable Command "
        ''' <summary>
        '''     Calls the respective Insert, Update, or Delete commands for each inserted, updated, or deleted row in the specified DataSet from the table named by the select command.
        ''' </summary>
        ''' <param name="DBcommand">
        '''     DBcommand is Select command that has InsertCommand, UpdateCommand, DeleteCommand object set.
        ''' </param>
        ''' <param name="dataSet">
        '''     The DataSet used to update the data source.
        ''' </param>
        ''' <param name="exceptions">
        '''     Collects the reported exceptions.
        ''' </param>
        ''' <returns>
        '''     True if the update succeeded; otherwise, False.
        ''' </returns>
        ''' <remarks>
        '''     When an OracleDataAdapter instance is used to update a DataSet, it will intelligently determine what type of change was made to each row in the local DataSet (or DataTable) and will invoke the appropriate command (INSERT, UPDATE, or DELETE). Thus, it is necessary to specify these commands before calling Update.
        '''     When the automatically generated commands are inadequate, a useful technique is to use OracleCommand objects specifying an Oracle Procedure and Function to carry out the update. The Oracle Procedure and Function carry out the actual update operations, and can be specified as the source of InsertCommand, UpdateCommand, and DeleteCommand objects in the OracleDataAdapter.
        '''     When Update is called, any rows in the DataSet that match inserted, updated, or deleted rows will be submitted using the respective InsertCommand, UpdateCommand, or DeleteCommand.
        '''     When using an Oracle Procedure and Function to update data through an OracleDataAdapter instance by using the Update,it is possible that concurrency violations may occur if the adapter is updating a row that was changed after the DataSet was filled.
        '''     When Update is called, it is not bound by the same transactional consideration as the OracleDataAdapter.Fill method. If a transaction is desired, you must create the transaction and assign it to the Transaction property of the command associated with InsertCommand, UpdateCommand, and DeleteCommand before you invoke Update.
        ''' </remarks>
        Public Overloads Function UpdateDataTable( _
            ByVal DBcommand As DBSelectCommand, _
            ByVal dataSet As DataSet, _
            ByVal exceptions As ExceptionCollection) As Boolean

            Dim sql As String = Nothing
            Dim startRecNo As Integer
            Dim dataAdapter As OracleDataAdapter = Nothing
            Try
                ' sql is passed to BuildSelectCommand and then used as the source table name for
                ' dataAdapter.Update and for dataSet.Tables in the Finally block. Once a command
                ' is built, it must name a table in dataSet.
                _command = BuildSelectCommand(DBcommand, sql, startRecNo, exceptions)

                Dim useTransaction As Boolean
                ' The flag is read once for the transaction decision. The Finally block reads
                ' DBcommand.UseTransaction again, so both reads must agree for cleanup to match
                ' setup.
                useTransaction = DBcommand.UseTransaction

                If _command Is Nothing Then
                    DBcommand.TransactionStatus = TransactionStatus.Fail
                    Dim dbException As DBExceptionService
                    dbException = BuildRuleException( _
                        ExceptionNumberType.GeneralException, _
                        "Failed to generate the SQL command", _
                        "OracleService Class", _
                        DBcommand, _
                        "OracleService:UpdateDataTable" _
                    )
                    exceptions.Add(dbException)
                    dbException = Nothing
                    Return False
                End If
                _command.Connection.Open()

                ' Build Adapter
                dataAdapter = New OracleDataAdapter
                dataAdapter.SelectCommand = _command
                Dim cb As OracleCommandBuilder
                ' The builder attaches itself to dataAdapter. It generates INSERT, UPDATE and
                ' DELETE statements from the select command for any of those three commands that
                ' stay unset below. A custom command that BuildAdapterCommand could not build
                ' therefore falls back to a generated one instead of leaving the adapter without
                ' one. Generated statements need the select to return key columns.
                cb = New OracleCommandBuilder(dataAdapter)

                ' InsertCommand
                If Not DBcommand.InsertCommand Is Nothing Then
                    Dim insertCommand As OracleCommand
                    Dim commandUsesTransaction As Boolean
                    insertCommand = BuildAdapterCommand( _
                        DBcommand.InsertCommand, _
                        commandUsesTransaction, _
                        exceptions _
                    )
                    If Not insertCommand Is Nothing Then
                        dataAdapter.InsertCommand = insertCommand
                    End If
                End If

                ' UpdateCommand
                If Not DBcommand.UpdateCommand Is Nothing Then
                    Dim updateCommand As OracleCommand
                    Dim commandUsesTransaction As Boolean
                    updateCommand = BuildAdapterCommand( _
                        DBcommand.UpdateCommand, _
                        commandUsesTransaction, _
                        exceptions _
                    )
                    If Not updateCommand Is Nothing Then
                        dataAdapter.UpdateCommand = updateCommand
                    End If
                End If

                ' DeleteCommand
                If Not DBcommand.DeleteCommand Is Nothing Then
                    Dim deleteCommand As OracleCommand
                    Dim commandUsesTransaction As Boolean
                    deleteCommand = BuildAdapterCommand( _
                        DBcommand.DeleteCommand, _
                        commandUsesTransaction, _
                        exceptions _
                    )
                    If Not deleteCommand Is Nothing Then
                        dataAdapter.DeleteCommand = deleteCommand
                    End If
                End If

                ' The transaction starts only after the adapter commands are built, so a failure
                ' while building them leaves no transaction open.
                If useTransaction Then
                    ' BeginTransaction
                    _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                    ' The transaction is assigned to the select command here.
                    _command.Transaction = _transaction
                    EnlistAdapterCommands(dataAdapter)
                    _inTransaction = True
                Else
                    _inTransaction = False
                    ' Without a transaction, a failing row does not stop the update. The adapter
                    ' records the failure in that row's RowError and moves on to the next row. The
                    ' Finally block turns those row errors into entries in exceptions.
                    dataAdapter.ContinueUpdateOnError = True
                End If

                ' Set row update event
                AddHandler dataAdapter.RowUpdated, AddressOf Me.OnRowUpdated
                ' Update DataSet
                dataAdapter.Update(dataSet, sql)

                Try
                    ' Add output parameter
                    For Each param As DBParameter In DBcommand.Parameters
                        If param.ParameterDirection = ParameterDirection.Output _
                            OrElse param.ParameterDirection = ParameterDirection.InputOutput Then
                            param.ParameterValue = _command.Parameters(param.ParameterName).Value
                        End If
                    Next
                Catch
                End Try
                ' Inside a transaction, the connection is deliberately left open and _command is
                ' kept, because _transaction lives on that connection. Nothing in this method
                ' commits or rolls back the transaction.
                If Not _inTransaction Then
                    _command.Connection.Close()
                Else
                    ' _transactionFailed records the outcome of the latest call made inside the
                    ' transaction. It is set to True in both Catch blocks.
                    _transactionFailed = False
                End If
                ' With ContinueUpdateOnError, failed rows raise nothing. This line still runs, so
                ' the method returns True and reports Success even when some rows failed. Those
                ' failures reach the caller only through exceptions.
                DBcommand.TransactionStatus = TransactionStatus.Success
                Return True

            Catch ex As OracleException
                ' Any failure marks the shared transaction as failed and sets
                ' TransactionStatus.Fail on the command before the error is added to exceptions.
                _transactionFailed = True
                DBcommand.TransactionStatus = TransactionStatus.Fail
                Dim dbException As DBExceptionService
                dbException = BuildOracleException(ex, DBcommand, "OracleService:UpdateDataTable")
                exceptions.Add(dbException)
                dbException = Nothing
                Return False

            Catch ex As System.Exception
                _transactionFailed = True
                DBcommand.TransactionStatus = TransactionStatus.Fail
                Dim dbException As DBExceptionService
                dbException = BuildException(ex, DBcommand, "OracleService:UpdateDataTable")
                exceptions.Add(dbException)
                dbException = Nothing
                Return False

            Finally
                ' Clean up
                If Not DBcommand.UseTransaction Then
                    ' Finally also runs after the early return where no command could be built, so
                    ' _command may be Nothing here.
                    If Not _command Is Nothing AndAlso _command.Connection.State = ConnectionState.Open Then
                        _command.Connection.Close()
                    End If
                    ' Row errors are collected only when no transaction was used, matching the
                    ' ContinueUpdateOnError setting above. Each error becomes an ExceptionService
                    ' entry with ErrorNumber and LineNumber set to 0.
                    If dataSet.HasErrors Then
                        For Each row As DataRow In dataSet.Tables(sql).Rows
                            If row.HasErrors Then
                                Dim rowException As New ExceptionService
                                rowException.Message = row.RowError
                                rowException.ErrorSource = "UpdateDataTable"
                                rowException.LineNumber = 0
                                rowException.ErrorNumber = 0
                                exceptions.Add(rowException)
                            End If
                        Next
                    End If
                    ' _command is cleared only outside a transaction. Inside one it stays on the
                    ' instance together with its open connection.
                    _command = Nothing
                End If
                If Not dataAdapter Is Nothing Then
                    ' The handler is removed on every path, including failures. dataAdapter is
                    ' Nothing here when the failure came before it was created.
                    RemoveHandler dataAdapter.RowUpdated, AddressOf Me.OnRowUpdated
                End If
                dataAdapter = Nothing
            End Try

        End Function

        ''' <summary>
        '''     Calls the respective Insert, Update, or Delete commands for each inserted, updated, or deleted row in the specified DataSet from the table named by the select command.
        ''' </summary>
        ''' <param name="DBcommand">
        '''     DBcommand is Select command that has InsertCommand, UpdateCommand, DeleteCommand object set.
        ''' </param>
        ''' <param name="dataSet">
        '''     The DataSet used to update the data source.
        ''' </param>
        ''' <param name="exceptions">
        '''     Collects the reported exceptions.
        ''' </param>
        ''' <returns>
        '''     True if the update succeeded; otherwise, False.
        ''' </returns>
        ''' <remarks>
        '''     When an OracleDataAdapter instance is used to update a DataSet, it will intelligently determine what type of change was made to each row in the local DataSet (or DataTable) and will invoke the appropriate command (INSERT, UPDATE, or DELETE). Thus, it is necessary to specify these commands before calling Update.
        '''     When the automatically generated commands are inadequate, a useful technique is to use OracleCommand objects specifying an Oracle Procedure and Function to carry out the update. The Oracle Procedure and Function carry out the actual update operations, and can be specified as the source of InsertCommand, UpdateCommand, and DeleteCommand objects in the OracleDataAdapter.
        '''     When Update is called, any rows in the DataSet that match inserted, updated, or deleted rows will be submitted using the respective InsertCommand, UpdateCommand, or DeleteCommand.
        '''     When using an Oracle Procedure and Function to update data through an OracleDataAdapter instance by using the Update,it is possible that concurrency violations may occur if the adapter is updating a row that was changed after the DataSet was filled.
        '''     When Update is called, it is not bound by the same transactional consideration as the OracleDataAdapter.Fill method. If a transaction is desired, you must create the transaction and assign it to the Transaction property of the command associated with InsertCommand, UpdateCommand, and DeleteCommand before you invoke Update.
        ''' </remarks>
        Public Overloads Function UpdateLocalDataTable( _
            ByVal DBcommand As DBSelectCommand, _
            ByVal dataSet As DataSet, _
            ByVal exceptions As ExceptionCollection) As Boolean

            Dim sql As String = Nothing
            Dim startRecNo As Integer
            Dim dataAdapter As OracleDataAdapter = Nothing
            Try
                _command = BuildSelectCommand(DBcommand, sql, startRecNo, exceptions)

                Dim useTransaction As Boolean
                useTransaction = DBcommand.UseTransaction

                ' Errors from both UpdateLocal overloads are reported under the UpdateDataTable
                ' source name.
                If _command Is Nothing Then
                    DBcommand.TransactionStatus = TransactionStatus.Fail
                    Dim dbException As DBExceptionService
                    dbException = BuildRuleException( _
                        ExceptionNumberType.GeneralException, _
                        "Failed to generate the SQL command", _
                        "OracleService Class", _
                        DBcommand, _
                        "OracleService:UpdateDataTable" _
                    )
                    exceptions.Add(dbException)
                    dbException = Nothing
                    Return False
                End If

                ' Attached the connection and transaction to the global connection and transaction
                If GlobalConnection Is Nothing Then
                    ' The first call on an instance with no GlobalConnection opens this command's
                    ' connection and publishes it as GlobalConnection. Later UpdateLocal calls
                    ' then run on the same connection.
                    _command.Connection.Open()
                    If useTransaction Then
                        ' BeginTransaction
                        _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                    End If
                    ' _transaction is assigned whether or not one was begun just above, so the
                    ' command gets whatever transaction the instance currently holds.
                    _command.Transaction = _transaction
                    ' _inTransaction is set to True even when useTransaction is False. In that
                    ' case the success path leaves the connection open, and the Finally block
                    ' closes it because UseTransaction is False.
                    _inTransaction = True
                    GlobalConnection = New OracleConnection
                    GlobalConnection = _command.Connection

                Else
                    ' Later calls replace the command's own connection with the shared one, so
                    ' every UpdateLocal call on this instance works against a single session.
                    _command.Connection = GlobalConnection
                    If useTransaction Then
                        ' The shared transaction is begun only once. Later calls that ask for a
                        ' transaction join the existing _transaction instead of starting a second
                        ' one on the same connection.
                        If _transaction Is Nothing Then
                            ' BeginTransaction
                            _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                        End If
                        _command.Transaction = _transaction
                        _inTransaction = True
                    End If

                End If

                ' Build Adapter
                dataAdapter = New OracleDataAdapter
                dataAdapter.SelectCommand = _command
                Dim cb As OracleCommandBuilder
                cb = New OracleCommandBuilder(dataAdapter)

                ' InsertCommand
                If Not DBcommand.InsertCommand Is Nothing Then
                    Dim insertCommand As OracleCommand
                    Dim commandUsesTransaction As Boolean
                    insertCommand = BuildAdapterCommand( _
                        DBcommand.InsertCommand, _
                        commandUsesTransaction, _
                        exceptions _
                    )
                    If Not insertCommand Is Nothing Then
                        dataAdapter.InsertCommand = insertCommand
                    End If
                End If

                ' UpdateCommand
                If Not DBcommand.UpdateCommand Is Nothing Then
                    Dim updateCommand As OracleCommand
                    Dim commandUsesTransaction As Boolean
                    updateCommand = BuildAdapterCommand( _
                        DBcommand.UpdateCommand, _
                        commandUsesTransaction, _
                        exceptions _
                    )
                    If Not updateCommand Is Nothing Then
                        dataAdapter.UpdateCommand = updateCommand
                    End If
                End If

                ' DeleteCommand
                If Not DBcommand.DeleteCommand Is Nothing Then
                    Dim deleteCommand As OracleCommand
                    Dim commandUsesTransaction As Boolean
                    deleteCommand = BuildAdapterCommand( _
                        DBcommand.DeleteCommand, _
                        commandUsesTransaction, _
                        exceptions _
                    )
                    If Not deleteCommand Is Nothing Then
                        dataAdapter.DeleteCommand = deleteCommand
                    End If
                End If

                If useTransaction Then EnlistAdapterCommands(dataAdapter)

                ' Set row update event
                AddHandler dataAdapter.RowUpdated, AddressOf Me.OnRowUpdated
                ' Update DataSet
                dataAdapter.Update(dataSet, sql)

                Try
                    ' Add output parameter
                    For Each param As DBParameter In DBcommand.Parameters
                        If param.ParameterDirection = ParameterDirection.Output _
                            OrElse param.ParameterDirection = ParameterDirection.InputOutput Then
                            param.ParameterValue = _command.Parameters(param.ParameterName).Value
                        End If
                    Next
                Catch
                End Try

                If Not _inTransaction Then
                    _command.Connection.Close()
                Else
                    _transactionFailed = False
                End If

                DBcommand.TransactionStatus = TransactionStatus.Success
                Return True

            Catch ex As OracleException
                _transactionFailed = True
                DBcommand.TransactionStatus = TransactionStatus.Fail
                Dim dbException As DBExceptionService
                dbException = BuildOracleException(ex, DBcommand, "OracleService:UpdateDataTable")
                exceptions.Add(dbException)
                dbException = Nothing
                Return False

            Catch ex As System.Exception
                _transactionFailed = True
                DBcommand.TransactionStatus = TransactionStatus.Fail
                Dim dbException As DBExceptionService
                dbException = BuildException(ex, DBcommand, "OracleService:UpdateDataTable")
                exceptions.Add(dbException)
                dbException = Nothing
                Return False

            Finally
                ' Clean up
                If Not DBcommand.UseTransaction Then
                    ' When UseTransaction is False, this also closes the connection that was
                    ' published as GlobalConnection on the first call.
                    If Not _command Is Nothing AndAlso _command.Connection.State = ConnectionState.Open Then
                        _command.Connection.Close()
                    End If
                    If dataSet.HasErrors Then
                        For Each row As DataRow In dataSet.Tables(sql).Rows
                            If row.HasErrors Then
                                Dim rowException As New ExceptionService
                                rowException.Message = row.RowError
                                rowException.ErrorSource = "UpdateDataTable"
                                rowException.LineNumber = 0
                                rowException.ErrorNumber = 0
                                exceptions.Add(rowException)
                            End If
                        Next
                    End If
                    _command = Nothing
                End If
                If Not dataAdapter Is Nothing Then
                    RemoveHandler dataAdapter.RowUpdated, AddressOf Me.OnRowUpdated
                End If
                dataAdapter = Nothing
            End Try

        End Function

        ''' <summary>
        '''     Updates the inserted, modified, and deleted rows in the DataTable.
        ''' </summary>
        ''' <param name="DBcommand">
        '''     DBActionCommand that has InsertCommand, UpdateCommand, DeleteCommand object set.
        ''' </param>
        ''' <param name="dataTable">
        '''     The DataTable to be used for updating the data source.
        ''' </param>
        ''' <param name="exceptions">
        '''     Collects the reported exceptions.
        ''' </param>
        ''' <returns>
        '''     True if the update succeeded; otherwise, False.
        ''' </returns>
        ''' <remarks>
        '''     When an OracleDataAdapter instance is used to update a DataTable, it will intelligently determine what type of change was made to each row in the local DataTable and will invoke the appropriate command (INSERT, UPDATE, or DELETE). Thus, it is necessary to specify these commands before calling Update.
        '''     When the automatically generated commands are inadequate, a useful technique is to use OracleCommand objects specifying an Oracle Procedure and Function to carry out the update. The Oracle Procedure and Function carry out the actual update operations, and can be specified as the source of InsertCommand, UpdateCommand, and DeleteCommand objects in the OracleDataAdapter.
        '''     When Update is called, any rows in the DataTable that match inserted, updated, or deleted rows will be submitted using the respective InsertCommand, UpdateCommand, or DeleteCommand.
        '''     When using Stroed Procedure or Function to updateing data through an OracleDataAdapter instance by using Update, it is possible that concurrency violations may occur if the adapter is updating a row that was changed after the DataTable was filled.
        '''     When Update is called, it is not bound by the same transactional consideration as the OracleDataAdapter.Fill method. If a transaction is desired, you must create the transaction and assign it to the Transaction property of the command associated with InsertCommand, UpdateCommand, and DeleteCommand before you invoke Update.
        ''' </remarks>
        Public Overloads Function UpdateDataTable( _
            ByVal DBcommand As DBSelectCommand, _
            ByVal dataTable As DataTable, _
            ByVal exceptions As ExceptionCollection) As Boolean

            Dim sql As String = Nothing
            Dim startRecNo As Integer
            Dim dataAdapter As OracleDataAdapter = Nothing
            Try
                _command = BuildSelectCommand(DBcommand, sql, startRecNo, exceptions)

                Dim useTransaction As Boolean
                useTransaction = DBcommand.UseTransaction

                If _command Is Nothing Then
                    DBcommand.TransactionStatus = TransactionStatus.Fail
                    Dim dbException As DBExceptionService
                    dbException = BuildRuleException( _
                        ExceptionNumberType.GeneralException, _
                        "Failed to generate the SQL command", _
                        "OracleService Class", _
                        DBcommand, _
                        "OracleService:UpdateDataTable" _
                    )
                    exceptions.Add(dbException)
                    dbException = Nothing
                    Return False
                End If
                ' The DataTable overload follows the same steps as the DataSet overload. The only
                ' difference is that it updates and scans the table passed in, so sql is not used
                ' to look up a table.
                _command.Connection.Open()

                ' Build Adapter
                dataAdapter = New OracleDataAdapter
                dataAdapter.SelectCommand = _command
                Dim cb As OracleCommandBuilder
                cb = New OracleCommandBuilder(dataAdapter)

                ' InsertCommand
                If Not DBcommand.InsertCommand Is Nothing Then
                    Dim insertCommand As OracleCommand
                    Dim commandUsesTransaction As Boolean
                    insertCommand = BuildAdapterCommand( _
                        DBcommand.InsertCommand, _
                        commandUsesTransaction, _
                        exceptions _
                    )
                    If Not insertCommand Is Nothing Then
                        dataAdapter.InsertCommand = insertCommand
                    End If
                End If

                ' UpdateCommand
                If Not DBcommand.UpdateCommand Is Nothing Then
                    Dim updateCommand As OracleCommand
                    Dim commandUsesTransaction As Boolean
                    updateCommand = BuildAdapterCommand( _
                        DBcommand.UpdateCommand, _
                        commandUsesTransaction, _
                        exceptions _
                    )
                    If Not updateCommand Is Nothing Then
                        dataAdapter.UpdateCommand = updateCommand
                    End If
                End If

                ' DeleteCommand
                If Not DBcommand.DeleteCommand Is Nothing Then
                    Dim deleteCommand As OracleCommand
                    Dim commandUsesTransaction As Boolean
                    deleteCommand = BuildAdapterCommand( _
                        DBcommand.DeleteCommand, _
                        commandUsesTransaction, _
                        exceptions _
                    )
                    If Not deleteCommand Is Nothing Then
                        dataAdapter.DeleteCommand = deleteCommand
                    End If
                End If

                If useTransaction Then
                    ' BeginTransaction
                    _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                    _command.Transaction = _transaction
                    EnlistAdapterCommands(dataAdapter)
                    _inTransaction = True
                Else
                    _inTransaction = False
                    ' Rows that fail are marked with RowError and skipped, as in the DataSet
                    ' overload. They are collected from dataTable.Rows in the Finally block.
                    dataAdapter.ContinueUpdateOnError = True
                End If

                ' Set row update event
                AddHandler dataAdapter.RowUpdated, AddressOf Me.OnRowUpdated
                ' Update DataTable
                dataAdapter.Update(dataTable)

                Try
                    ' Add output parameter
                    For Each param As DBParameter In DBcommand.Parameters
                        If param.ParameterDirection = ParameterDirection.Output _
                            OrElse param.ParameterDirection = ParameterDirection.InputOutput Then
                            param.ParameterValue = _command.Parameters(param.ParameterName).Value
                        End If
                    Next
                Catch
                End Try
                If Not _inTransaction Then
                    _command.Connection.Close()
                Else
                    _transactionFailed = False
                End If
                DBcommand.TransactionStatus = TransactionStatus.Success
                Return True

            Catch ex As OracleException
                _transactionFailed = True
                DBcommand.TransactionStatus = TransactionStatus.Fail
                Dim dbException As DBExceptionService
                dbException = BuildOracleException(ex, DBcommand, "OracleService:UpdateDataTable")
                exceptions.Add(dbException)
                dbException = Nothing
                Return False

            Catch ex As System.Exception
                _transactionFailed = True
                DBcommand.TransactionStatus = TransactionStatus.Fail
                Dim dbException As DBExceptionService
                dbException = BuildException(ex, DBcommand, "OracleService:UpdateDataTable")
                exceptions.Add(dbException)
                dbException = Nothing
                Return False

            Finally
                ' Clean up
                If Not DBcommand.UseTransaction Then
                    If Not _command Is Nothing AndAlso _command.Connection.State = ConnectionState.Open Then
                        _command.Connection.Close()
                    End If
                    ' Only the table passed in is scanned for row errors.
                    If dataTable.HasErrors Then
                        For Each row As DataRow In dataTable.Rows
                            If row.HasErrors Then
                                Dim rowException As New ExceptionService
                                rowException.Message = row.RowError
                                rowException.ErrorSource = "UpdateDataTable"
                                rowException.LineNumber = 0
                                rowException.ErrorNumber = 0
                                exceptions.Add(rowException)
                            End If
                        Next
                    End If
                    _command = Nothing
                End If
                If Not dataAdapter Is Nothing Then
                    RemoveHandler dataAdapter.RowUpdated, AddressOf Me.OnRowUpdated
                End If
                dataAdapter = Nothing
            End Try

        End Function

        ''' <summary>
        '''     Updates the inserted, modified, and deleted rows in the DataTable.
        ''' </summary>
        ''' <param name="DBcommand">
        '''     DBActionCommand that has InsertCommand, UpdateCommand, DeleteCommand object set.
        ''' </param>
        ''' <param name="dataTable">
        '''     The DataTable to be used for updating the data source.
        ''' </param>
        ''' <param name="exceptions">
        '''     Collects the reported exceptions.
        ''' </param>
        ''' <returns>
        '''     True if the update succeeded; otherwise, False.
        ''' </returns>
        ''' <remarks>
        '''     When an OracleDataAdapter instance is used to update a DataTable, it will intelligently determine what type of change was made to each row in the local DataTable and will invoke the appropriate command (INSERT, UPDATE, or DELETE). Thus, it is necessary to specify these commands before calling Update.
        '''     When the automatically generated commands are inadequate, a useful technique is to use OracleCommand objects specifying an Oracle Procedure and Function to carry out the update. The Oracle Procedure and Function carry out the actual update operations, and can be specified as the source of InsertCommand, UpdateCommand, and DeleteCommand objects in the OracleDataAdapter.
        '''     When Update is called, any rows in the DataTable that match inserted, updated, or deleted rows will be submitted using the respective InsertCommand, UpdateCommand, or DeleteCommand.
        '''     When using Stroed Procedure or Function to updateing data through an OracleDataAdapter instance by using Update, it is possible that concurrency violations may occur if the adapter is updating a row that was changed after the DataTable was filled.
        '''     When Update is called, it is not bound by the same transactional consideration as the OracleDataAdapter.Fill method. If a transaction is desired, you must create the transaction and assign it to the Transaction property of the command associated with InsertCommand, UpdateCommand, and DeleteCommand before you invoke Update.
        ''' </remarks>
        Public Overloads Function UpdateLocalDataTable( _
            ByVal DBcommand As DBSelectCommand, _
            ByVal dataTable As DataTable, _
            ByVal exceptions As ExceptionCollection) As Boolean

            Dim sql As String = Nothing
            Dim startRecNo As Integer
            Dim dataAdapter As OracleDataAdapter = Nothing
            Try
                _command = BuildSelectCommand(DBcommand, sql, startRecNo, exceptions)

                Dim useTransaction As Boolean
                useTransaction = DBcommand.UseTransaction

                If _command Is Nothing Then
                    DBcommand.TransactionStatus = TransactionStatus.Fail
                    Dim dbException As DBExceptionService
                    dbException = BuildRuleException( _
                        ExceptionNumberType.GeneralException, _
                        "Failed to generate the SQL command", _
                        "OracleService Class", _
                        DBcommand, _
                        "OracleService:UpdateDataTable" _
                    )
                    exceptions.Add(dbException)
                    dbException = Nothing
                    Return False
                End If

                ' Attached the connection and transaction to the global connection and transaction
                If GlobalConnection Is Nothing Then
                    ' The first call opens this command's connection and publishes it as
                    ' GlobalConnection, as in the DataSet overload.
                    _command.Connection.Open()
                    If useTransaction Then
                        ' BeginTransaction
                        _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                    End If
                    _command.Transaction = _transaction
                    _inTransaction = True
                    GlobalConnection = New OracleConnection
                    GlobalConnection = _command.Connection

                Else
                    ' Later calls join the shared connection and any existing _transaction.
                    _command.Connection = GlobalConnection
                    If useTransaction Then
                        If _transaction Is Nothing Then
                            ' BeginTransaction
                            _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                        End If
                        _command.Transaction = _transaction
                        _inTransaction = True
                    End If

                End If

                ' Build Adapter
                dataAdapter = New OracleDataAdapter
                dataAdapter.SelectCommand = _command
                Dim cb As OracleCommandBuilder
                cb = New OracleCommandBuilder(dataAdapter)

                ' InsertCommand
                If Not DBcommand.InsertCommand Is Nothing Then
                    Dim insertCommand As OracleCommand
                    Dim commandUsesTransaction As Boolean
                    insertCommand = BuildAdapterCommand( _
                        DBcommand.InsertCommand, _
                        commandUsesTransaction, _
                        exceptions _
                    )
                    If Not insertCommand Is Nothing Then
                        dataAdapter.InsertCommand = insertCommand
                    End If
                End If

                ' UpdateCommand
                If Not DBcommand.UpdateCommand Is Nothing Then
                    Dim updateCommand As OracleCommand
                    Dim commandUsesTransaction As Boolean
                    updateCommand = BuildAdapterCommand( _
                        DBcommand.UpdateCommand, _
                        commandUsesTransaction, _
                        exceptions _
                    )
                    If Not updateCommand Is Nothing Then
                        dataAdapter.UpdateCommand = updateCommand
                    End If
                End If

                ' DeleteCommand
                If Not DBcommand.DeleteCommand Is Nothing Then
                    Dim deleteCommand As OracleCommand
                    Dim commandUsesTransaction As Boolean
                    deleteCommand = BuildAdapterCommand( _
                        DBcommand.DeleteCommand, _
                        commandUsesTransaction, _
                        exceptions _
                    )
                    If Not deleteCommand Is Nothing Then
                        dataAdapter.DeleteCommand = deleteCommand
                    End If
                End If

                If useTransaction Then EnlistAdapterCommands(dataAdapter)

                ' Set row update event
                AddHandler dataAdapter.RowUpdated, AddressOf Me.OnRowUpdated
                ' Update DataTable
                dataAdapter.Update(dataTable)

                Try
                    ' Add output parameter
                    For Each param As DBParameter In DBcommand.Parameters
                        If param.ParameterDirection = ParameterDirection.Output _
                            OrElse param.ParameterDirection = ParameterDirection.InputOutput Then
                            param.ParameterValue = _command.Parameters(param.ParameterName).Value
                        End If
                    Next
                Catch
                End Try
                If Not _inTransaction Then
                    _command.Connection.Close()
                Else
                    _transactionFailed = False
                End If

                DBcommand.TransactionStatus = TransactionStatus.Success

                Return True

            Catch ex As OracleException
                _transactionFailed = True
                DBcommand.TransactionStatus = TransactionStatus.Fail
                Dim dbException As DBExceptionService
                dbException = BuildOracleException(ex, DBcommand, "OracleService:UpdateDataTable")
                exceptions.Add(dbException)
                dbException = Nothing
                Return False

            Catch ex As System.Exception
                _transactionFailed = True
                DBcommand.TransactionStatus = TransactionStatus.Fail
                Dim dbException As DBExceptionService
                dbException = BuildException(ex, DBcommand, "OracleService:UpdateDataTable")
                exceptions.Add(dbException)
                dbException = Nothing
                Return False

            Finally
                ' Clean up
                If Not DBcommand.UseTransaction Then
                    If Not _command Is Nothing AndAlso _command.Connection.State = ConnectionState.Open Then
                        _command.Connection.Close()
                    End If
                    ' Row errors are gathered here only when no transaction was requested.
                    If dataTable.HasErrors Then
                        For Each row As DataRow In dataTable.Rows
                            If row.HasErrors Then
                                Dim rowException As New ExceptionService
                                rowException.Message = row.RowError
                                rowException.ErrorSource = "UpdateDataTable"
                                rowException.LineNumber = 0
                                rowException.ErrorNumber = 0
                                exceptions.Add(rowException)
                            End If
                        Next
                    End If
                    _command = Nothing
                End If
                If Not dataAdapter Is Nothing Then
                    RemoveHandler dataAdapter.RowUpdated, AddressOf Me.OnRowUpdated
                End If
                dataAdapter = Nothing
            End Try

        End Function

#End Region

#Region " ExecuteActionCommand "

        ''' <summary>
        '''     Executes a stored procedure/function.
        ''' </summary>
        ''' <param name="DBcommand">
        '''     ActionCommand includes a stored procedure/function and its parameters.
        ''' </param>
        ''' <param name="exceptions">
        '''     ExceptionCollection Collects the reported exceptions.
        ''' </param>
        ''' <returns>
        '''     True if the stored procedure/function executed successfully; otherwise, False.
        ''' </returns>
        Public Function ExecuteActionCommand( _
            ByVal DBcommand As DBActionCommand, _
            ByVal exceptions As ExceptionCollection) As Boolean

            Try
                Dim commandUsesTransaction As Boolean
                ' commandUsesTransaction is filled in by BuildActionCommand together with the command.
                _command = BuildActionCommand(DBcommand, commandUsesTransaction, exceptions)
                If _command Is Nothing Then
                    Dim dbException As DBExceptionService
                    dbException = BuildRuleException( _
                        ExceptionNumberType.GeneralException, _
                        "Failed to generate the SQL command", _
                        "OracleService Class", _
                        DBcommand, _
                        "OracleService:BuildActionCommand" _
                    )
                    exceptions.Add(dbException)
                    dbException = Nothing
                    Return False
                End If
                ' The connection must be open before BeginTransaction can be called on it.
                _command.Connection.Open()
                ' In this method, whether a transaction is used depends on commandUsesTransaction, which
                ' BuildActionCommand reports, not on the command's UseTransaction setting.
                If commandUsesTransaction Then
                    ' Starts a database transaction.
                    _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                    _command.Transaction = _transaction
                    _inTransaction = True
                Else
                    _inTransaction = False
                End If

                ' Excecutes the stored procedure
                _command.ExecuteNonQuery()
                ' Reading the output parameters
                Try
                    ' Output and InputOutput values are copied back into DBcommand.Parameters by
                    ' name after the procedure has run. The whole loop sits in one Try, so a
                    ' parameter name missing from _command stops the copying for all remaining
                    ' parameters without failing the call.
                    For Each param As DBParameter In DBcommand.Parameters
                        If param.ParameterDirection = ParameterDirection.Output _
                            OrElse param.ParameterDirection = ParameterDirection.InputOutput Then
                            param.ParameterValue = _command.Parameters(param.ParameterName).Value
                        End If
                    Next
                Catch
                End Try

                ' Without a transaction, the connection is closed at once. With one, the
                ' connection and _command stay open for the transaction to be finished.
                If Not _inTransaction Then
                    _command.Connection.Close()
                Else
                    _transactionFailed = False
                End If
                ' Success is set only after the procedure ran and its outputs were copied, or the
                ' copying was abandoned.
                DBcommand.TransactionStatus = TransactionStatus.Success

                Return True

            Catch ex As OracleException
                ' Both failure paths mark the shared transaction as failed so that it is not
                ' treated as successful.
                _transactionFailed = True
                DBcommand.TransactionStatus = TransactionStatus.Fail
                Dim dbException As DBExceptionService
                dbException = BuildOracleException(ex, DBcommand, "OracleService:BuildActionCommand")
                exceptions.Add(dbException)
                dbException = Nothing
                Return False

            Catch ex As System.Exception
                _transactionFailed = True
                DBcommand.TransactionStatus = TransactionStatus.Fail
                Dim dbException As DBExceptionService
                dbException = BuildException(ex, DBcommand, "Oracle:BuildActionCommand")
                exceptions.Add(dbException)
                dbException = Nothing
                Return False

            Finally
                'clean up
                If Not _inTransaction Then
                    ' Cleanup here is keyed on _inTransaction, the value set during this call once
                    ' the connection was opened. A transaction-bound command and its connection
                    ' are left untouched.
                    If Not _command Is Nothing AndAlso _command.Connection.State = ConnectionState.Open Then
                        _command.Connection.Close()
                    End If
                    _command = Nothing
                End If
            End Try

        End Function

#End Region

        Private Sub EnlistAdapterCommands(ByVal dataAdapter As OracleDataAdapter)
            For Each cmd As OracleCommand In New OracleCommand() {dataAdapter.InsertCommand, dataAdapter.UpdateCommand, dataAdapter.DeleteCommand}
                If Not cmd Is Nothing Then
                    cmd.Connection = _command.Connection
                    cmd.Transaction = _transaction
                End If
            Next
        End Sub

    End Class
End Namespace

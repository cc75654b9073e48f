' Writes pending DataSet or DataTable changes back to an OLE DB source through a data adapter, and
' runs single non-query action commands. Failures go into the caller's ExceptionCollection as
' entries, and the method returns False instead of throwing. Each public method first builds an
' OleDbCommand into the shared _command field and stops with a rule exception if that build yields
' Nothing. Otherwise it opens a connection, does the work, copies output parameter values back
' into DBcommand.Parameters and sets DBcommand.TransactionStatus. A requested transaction is
' started on _transaction and left open with _inTransaction set, since none of these methods
' commits or rolls back, and _transactionFailed records how the last call ended. The Local
' variants share one connection through GlobalConnection: the first call opens it and later calls
' run their commands on it, reusing any transaction already in _transaction.
Imports RalvoRix.Ins
Imports RalvoRix.Exception
Imports RalvoRix.Enum
Imports System.Data.OleDb
Imports RalvoRix.Enum.EnumerationService

Namespace Data

    Partial Friend Class OleDbService

#Region " SelectCommand "

        ''' <summary>
        ''' Pushes the pending changes of one table in dataSet to the database and returns True on
        ''' success. The select command built from DBcommand gives the adapter its schema, and an
        ''' OleDbCommandBuilder generates any insert, update or delete statement the caller did not
        ''' supply. With UseTransaction the update runs in a new transaction that is still open on
        ''' return. Without it, rows that fail to save are reported afterwards as separate entries
        ''' in exceptions.
        ''' </summary>
        Public Function UpdateDataTable(ByVal DBcommand As DBSelectCommand, ByVal dataSet As DataSet, ByVal exceptions As ExceptionCollection) As Boolean
            Dim adapter As OleDbDataAdapter = Nothing
            ' Passed to BuildSelectCommand and then used twice: as the source table name for
            ' adapter.Update, and to find the table whose row errors are reported in Finally.
            Dim tableName As String = Nothing
            Dim recordsAffected As Integer

            Try

                ' The command goes into the shared _command field, not a local, so Finally,
                ' EnlistAdapterCommands and the output-parameter copy all work on this same
                ' command object.
                _command = BuildSelectCommand(DBcommand, tableName, recordsAffected, exceptions)
                Dim cb As OleDbCommandBuilder
                ' Read once here to choose the mode, while Finally reads DBcommand.UseTransaction
                ' again, so both places see the same flag and cleanup matches the mode chosen
                ' below.
                Dim useTransaction As Boolean = DBcommand.UseTransaction

                ' If build SelectCommand failed then log exeption, errors, set return value, exit
                If _command Is Nothing Then
                    ' A failed build is reported as a rule exception and
                    ' DBcommand.TransactionStatus is set to Fail. The Finally block still runs.
                    DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                    Dim ex As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, _
                                                                      "Failed to generate the SQL command", _
                                                                      "SqlServerService Class", _
                                                                      DBcommand, "OleDbService:UpdateDataTable")
                    exceptions.Add(ex)
                    ex = Nothing
                    Return (False)
                End If

                ' Begin the actual SQL work
                _command.Connection.Open()

                ' The command builder requires a data adapter to work with. This will be a standard
                ' data adapter because we're ultimately going to use the update method of the command
                ' builder.
                adapter = New OleDbDataAdapter

                ' Create a new command builder and initialise it with a select command (the one we've
                ' just created). This command builder will act as the building block for the update
                ' statement that we'll need.
                adapter.SelectCommand = _command
                ' Constructing the builder is what matters: it attaches itself to the adapter and,
                ' when Update runs, supplies generated statements for any insert, update or delete
                ' command property still Nothing. Generation needs the select to return a primary
                ' key or unique column.
                cb = New OleDbCommandBuilder(adapter)

                ' Set up insert, update delete commands if required
                ' Only call BuildAdapterCommand when it's not nothing
                If Not DBcommand.InsertCommand Is Nothing Then
                    Dim InsertCommand As OleDbCommand
                    Dim bInsertTransactionRequired As Boolean
                    ' Only a non-Nothing result replaces the adapter's insert command; otherwise
                    ' the property stays Nothing and the command builder generates the insert
                    ' statement instead.
                    InsertCommand = BuildAdapterCommand(DBcommand.InsertCommand, bInsertTransactionRequired, exceptions)
                    If Not InsertCommand Is Nothing Then
                        adapter.InsertCommand = InsertCommand
                    End If
                End If

                If Not DBcommand.UpdateCommand Is Nothing Then
                    Dim UpdateCommand As OleDbCommand
                    Dim bUpdateTransactionRequired As Boolean
                    ' Same rule for updates: an explicit command from DBcommand wins only when
                    ' BuildAdapterCommand returns one.
                    UpdateCommand = BuildAdapterCommand(DBcommand.UpdateCommand, bUpdateTransactionRequired, exceptions)
                    If Not UpdateCommand Is Nothing Then
                        adapter.UpdateCommand = UpdateCommand
                    End If
                End If

                If Not DBcommand.DeleteCommand Is Nothing Then
                    Dim DeleteCommand As OleDbCommand
                    Dim bDeleteTransactionRequired As Boolean
                    ' Same rule for deletes; a Nothing result leaves deletion to the generated
                    ' statement.
                    DeleteCommand = BuildAdapterCommand(DBcommand.DeleteCommand, bDeleteTransactionRequired, exceptions)
                    If Not DeleteCommand Is Nothing Then
                        adapter.DeleteCommand = DeleteCommand
                    End If
                End If

                ' if using transacion, begin transaction
                If useTransaction Then
                    ' The transaction uses the class's IsolationLevel and is kept in _transaction,
                    ' where it stays after this method returns because nothing here commits or
                    ' rolls it back.
                    _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                    _command.Transaction = _transaction
                    ' Must come after _command.Transaction is assigned, because
                    ' EnlistAdapterCommands copies that value onto the explicitly supplied insert,
                    ' update and delete commands.
                    EnlistAdapterCommands(adapter)
                    _inTransaction = True
                Else
                    _inTransaction = False
                    ' Without a transaction, a row that fails to save gets its RowError set and
                    ' the adapter moves on to the next row instead of throwing. Finally turns
                    ' those marked rows into exceptions entries.
                    adapter.ContinueUpdateOnError = True
                End If

                ' Initialize event handler
                AddHandler adapter.RowUpdated, New OleDbRowUpdatedEventHandler(AddressOf OnRowUpdated)

                ' To update back to the database, we call the update method of the adapter and
                ' pass in both the dataset and the tablename which will let the adapter know
                ' what to update.
                adapter.Update(dataSet, tableName)

                ' Output and InputOutput values are copied back by name from the select command's
                ' parameters, not from the insert, update or delete commands. If a lookup throws,
                ' the remaining parameters are not copied, but the empty Catch keeps the update
                ' counted as a success.
                Try
                    Dim dbp As DBParameter
                    For Each dbp In DBcommand.Parameters
                        If dbp.ParameterDirection = ParameterDirection.Output OrElse dbp.ParameterDirection = ParameterDirection.InputOutput Then
                            dbp.ParameterValue = _command.Parameters(dbp.ParameterName).Value
                        End If
                    Next
                Catch
                End Try

                ' In transaction mode the connection must stay open for the pending transaction,
                ' so only the non-transaction path closes it here. In transaction mode
                ' _transactionFailed is reset to record that this call succeeded.
                If Not _inTransaction Then
                    _command.Connection.Close()
                Else
                    _transactionFailed = False
                End If

                ' Set transaction status for the return value
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Success

                Return (True)

            Catch oleDbEx As OleDbException
                ' Marks the call as failed. The connection and _transaction are neither closed nor
                ' rolled back here; the Finally block decides about the connection.
                _transactionFailed = True
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                ' The OLE DB error is wrapped together with DBcommand and the method tag and added
                ' to exceptions. The method then reports failure through its return value instead
                ' of rethrowing.
                Dim ex As DBExceptionService = BuildOleDbException(oleDbEx, DBcommand, "OleDbService:UpdateDataTable")
                exceptions.Add(ex)
                ex = Nothing
                Return (False)
            Catch ex As System.Exception
                ' Any other exception takes the same failure path through BuildException. This
                ' includes errors Update raises when ContinueUpdateOnError is off in transaction
                ' mode.
                _transactionFailed = True
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                Dim exs As DBExceptionService = BuildException(ex, DBcommand, "OleDbService:UpdateDataTable")
                exceptions.Add(exs)
                exs = Nothing
                Return (False)
            Finally
                ' Without a transaction, the connection is closed, row errors are reported and
                ' _command is cleared. With one, _command and its open connection are kept for the
                ' pending transaction.
                If Not DBcommand.UseTransaction Then
                    If Not _command Is Nothing AndAlso _command.Connection.State = ConnectionState.Open Then
                        _command.Connection.Close()
                    End If
                    ' HasErrors is True if any row in any table of dataSet has an error, but only
                    ' rows of tableName are reported. For example, two failed rows out of five
                    ' give two ExceptionService entries carrying their RowError text, with line
                    ' and error numbers of 0.
                    If dataSet.HasErrors Then
                        Dim row As DataRow
                        For Each row In dataSet.Tables(tableName).Rows
                            If row.HasErrors Then
                                Dim ex As ExceptionService = New ExceptionService
                                ex.Message = row.RowError
                                ex.ErrorSource = "UpdateDataTable"
                                ex.LineNumber = 0
                                ex.ErrorNumber = 0
                                exceptions.Add(ex)
                            End If
                        Next
                    End If
                    _command = Nothing
                End If
                ' RemoveHandler with a fresh delegate works because delegates compare equal when
                ' they target the same method on the same instance. This detaches OnRowUpdated
                ' from the adapter whether the call succeeded or failed.
                If Not adapter Is Nothing Then
                    RemoveHandler adapter.RowUpdated, New OleDbRowUpdatedEventHandler(AddressOf OnRowUpdated)
                End If
                adapter = Nothing
            End Try
        End Function

        ''' <summary>
        ''' Puts the adapter's own insert, update and delete commands on the select command's
        ''' connection and transaction, so that they run inside that transaction.
        ''' </summary>
        Private Sub EnlistAdapterCommands(ByVal adapter As OleDbDataAdapter)
            ' The array takes the three command properties as they stand now. Properties left
            ' Nothing are skipped, so only commands assigned from DBcommand are moved onto the
            ' select command's connection and transaction.
            For Each adapterCommand As OleDbCommand In New OleDbCommand() {adapter.InsertCommand, adapter.UpdateCommand, adapter.DeleteCommand}
                If Not adapterCommand Is Nothing Then
                    adapterCommand.Connection = _command.Connection
                    adapterCommand.Transaction = _command.Transaction
                End If
            Next
        End Sub
#End Region

#Region "DataTable"

        ''' <summary>
        ''' Same flow as the DataSet overload, but adapter.Update receives the DataTable itself. The
        ''' table written and the rows checked for errors are therefore the ones passed in, whatever
        ''' name BuildSelectCommand deals with.
        ''' </summary>
        Public Function UpdateDataTable(ByVal DBcommand As DBSelectCommand, ByVal dataTable As DataTable, ByVal exceptions As ExceptionCollection) As Boolean
            Dim adapter As OleDbDataAdapter = Nothing
            Dim tableName As String = Nothing
            Dim recordsAffected As Integer

            Try

                ' Shared class state again. Finally clears it only when DBcommand.UseTransaction
                ' is False, so in transaction mode it outlives this call.
                _command = BuildSelectCommand(DBcommand, tableName, recordsAffected, exceptions)
                Dim cb As OleDbCommandBuilder
                Dim useTransaction As Boolean = DBcommand.UseTransaction

                ' If build SelectCommand failed then log exeption, errors, set return value, exit
                If _command Is Nothing Then
                    DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                    Dim ex As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, _
                                                                      "Failed to generate the SQL command", _
                                                                      "SqlServerService Class", _
                                                                      DBcommand, "OleDbService:UpdateDataTable")
                    exceptions.Add(ex)
                    ex = Nothing
                    Return (False)
                End If

                ' Begin the actual SQL work
                _command.Connection.Open()

                ' The command builder requires a data adapter to work with. This will be a standard
                ' data adapter because we're ultimately going to use the update method of the command
                ' builder.
                adapter = New OleDbDataAdapter

                ' Create a new command builder and initialise it with a select command (the one we've
                ' just created). This command builder will act as the building block for the update
                ' statement that we'll need.
                adapter.SelectCommand = _command
                ' Creating the builder is enough: at Update time it generates the statements for
                ' any command property that is still Nothing.
                cb = New OleDbCommandBuilder(adapter)

                ' Set up insert, update delete commands if required
                ' Only call BuildAdapterCommand when it's not nothing
                If Not DBcommand.InsertCommand Is Nothing Then
                    Dim InsertCommand As OleDbCommand
                    Dim bInsertTransactionRequired As Boolean
                    ' An explicit insert command replaces the generated one only when
                    ' BuildAdapterCommand returns a command.
                    InsertCommand = BuildAdapterCommand(DBcommand.InsertCommand, bInsertTransactionRequired, exceptions)
                    If Not InsertCommand Is Nothing Then
                        adapter.InsertCommand = InsertCommand
                    End If
                End If

                If Not DBcommand.UpdateCommand Is Nothing Then
                    Dim UpdateCommand As OleDbCommand
                    Dim bUpdateTransactionRequired As Boolean
                    UpdateCommand = BuildAdapterCommand(DBcommand.UpdateCommand, bUpdateTransactionRequired, exceptions)
                    If Not UpdateCommand Is Nothing Then
                        adapter.UpdateCommand = UpdateCommand
                    End If
                End If

                If Not DBcommand.DeleteCommand Is Nothing Then
                    Dim DeleteCommand As OleDbCommand
                    Dim bDeleteTransactionRequired As Boolean
                    DeleteCommand = BuildAdapterCommand(DBcommand.DeleteCommand, bDeleteTransactionRequired, exceptions)
                    If Not DeleteCommand Is Nothing Then
                        adapter.DeleteCommand = DeleteCommand
                    End If
                End If

                ' if using transacion, begin transaction
                If useTransaction Then
                    ' Starting the transaction after the adapter commands are assigned lets
                    ' EnlistAdapterCommands, two lines below, put those commands into it as well.
                    _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                    _command.Transaction = _transaction
                    EnlistAdapterCommands(adapter)
                    _inTransaction = True
                Else
                    _inTransaction = False
                    ' Lets Update go on past rows that fail, leaving them marked with RowError for
                    ' the Finally block to report.
                    adapter.ContinueUpdateOnError = True
                End If

                ' Initialize event handler
                AddHandler adapter.RowUpdated, New OleDbRowUpdatedEventHandler(AddressOf OnRowUpdated)

                ' To update back to the database, we call the update method of the adapter and
                ' pass in the data table which will let the adapter know what to update.

                adapter.Update(dataTable)

                ' Values are read from the select command's parameters; a lookup that throws stops
                ' the copy silently without failing the call.
                Try
                    Dim dbp As DBParameter
                    For Each dbp In DBcommand.Parameters
                        If dbp.ParameterDirection = ParameterDirection.Output OrElse dbp.ParameterDirection = ParameterDirection.InputOutput Then
                            dbp.ParameterValue = _command.Parameters(dbp.ParameterName).Value
                        End If
                    Next
                Catch
                End Try

                ' The connection stays open in transaction mode because _transaction still depends
                ' on it.
                If Not _inTransaction Then
                    _command.Connection.Close()
                Else
                    _transactionFailed = False
                End If

                ' Set transaction status for the return value
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Success

                Return (True)

            Catch oleDbEx As OleDbException
                ' Failure leaves any transaction open and only flags it through _transactionFailed
                ' and TransactionStatus.
                _transactionFailed = True
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                Dim ex As DBExceptionService = BuildOleDbException(oleDbEx, DBcommand, "OleDbService:UpdateDataTable")
                exceptions.Add(ex)
                ex = Nothing
                Return (False)
            Catch ex As System.Exception
                _transactionFailed = True
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                Dim exs As DBExceptionService = BuildException(ex, DBcommand, "OleDbService:UpdateDataTable")
                exceptions.Add(exs)
                exs = Nothing
                Return (False)
            Finally
                ' Row errors are collected only in non-transaction mode. Only then is
                ' ContinueUpdateOnError set, so the adapter marks failing rows instead of throwing
                ' on the first one.
                If Not DBcommand.UseTransaction Then
                    If Not _command Is Nothing AndAlso _command.Connection.State = ConnectionState.Open Then
                        _command.Connection.Close()
                    End If
                    ' Each row with an error becomes one ExceptionService whose Message is that
                    ' row's RowError text.
                    If dataTable.HasErrors Then
                        Dim row As DataRow
                        For Each row In dataTable.Rows
                            If row.HasErrors Then
                                Dim ex As ExceptionService = New ExceptionService
                                ex.Message = row.RowError
                                ex.ErrorSource = "UpdateDataTable"
                                ex.LineNumber = 0
                                ex.ErrorNumber = 0
                                exceptions.Add(ex)
                            End If
                        Next
                    End If
                    _command = Nothing
                End If
                ' Detaching OnRowUpdated here runs on every exit path, including the early return
                ' after a failed build, where adapter is still Nothing and is skipped.
                If Not adapter Is Nothing Then
                    RemoveHandler adapter.RowUpdated, New OleDbRowUpdatedEventHandler(AddressOf OnRowUpdated)
                End If
                adapter = Nothing
            End Try
        End Function

#End Region

#Region " LocalSelectCommand "

        ''' <summary>
        ''' Variant of UpdateDataTable that works on the shared GlobalConnection. The first call
        ''' opens the command's connection and keeps it there. Later calls attach their command to
        ''' it without opening it, so it must still be open by then. A requested transaction reuses
        ''' any existing _transaction, letting several local calls write inside one transaction.
        ''' </summary>
        Public Function UpdateLocalDataTable(ByVal DBcommand As DBSelectCommand, ByVal dataSet As DataSet, ByVal exceptions As ExceptionCollection) As Boolean
            Dim adapter As OleDbDataAdapter = Nothing
            Dim tableName As String = Nothing
            Dim recordsAffected As Integer

            Try

                ' A Nothing result returns before GlobalConnection is touched, so a failed build
                ' neither opens nor replaces the shared connection.
                _command = BuildSelectCommand(DBcommand, tableName, recordsAffected, exceptions)
                Dim cb As OleDbCommandBuilder
                Dim useTransaction As Boolean = DBcommand.UseTransaction

                ' If build SelectCommand failed then log exeption, errors, set return value, exit
                If _command Is Nothing Then
                    DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                    Dim ex As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, _
                                                                      "Failed to generate the SQL command", _
                                                                      "SqlServerService Class", _
                                                                      DBcommand, "OleDbService:UpdateDataTable")
                    exceptions.Add(ex)
                    ex = Nothing
                    Return (False)
                End If

                ' Nothing here means no local call has yet stored a shared connection.
                If GlobalConnection Is Nothing Then
                    ' Begin the actual SQL work
                    _command.Connection.Open()
                    ' A transaction is begun only when requested.
                    If useTransaction Then
                        _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                    End If
                    ' The next assignment runs even when no transaction was begun, so the command
                    ' takes whatever _transaction already holds, which may be Nothing.
                    _command.Transaction = _transaction
                    ' _inTransaction becomes True on this path whether or not a transaction was
                    ' begun. As a result, the success path below does not close the connection
                    ' that is about to be shared.
                    _inTransaction = True
                    ' After the next line GlobalConnection is the very connection object _command
                    ' just opened, and later local calls run on it.
                    GlobalConnection = New OleDbConnection
                    GlobalConnection = _command.Connection
                Else
                    ' Begin the actual SQL work
                    _command.Connection = GlobalConnection
                    ' Only the first transactional call begins a transaction; later ones join the
                    ' one already in _transaction. Without useTransaction, _transaction and
                    ' _inTransaction keep whatever earlier calls left in them.
                    If useTransaction Then
                        If _transaction Is Nothing Then
                            _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                        End If
                        _command.Transaction = _transaction
                        _inTransaction = True
                    End If
                End If

                ' The command builder requires a data adapter to work with. This will be a standard
                ' data adapter because we're ultimately going to use the update method of the command
                ' builder.
                adapter = New OleDbDataAdapter

                ' Create a new command builder and initialise it with a select command (the one we've
                ' just created). This command builder will act as the building block for the update
                ' statement that we'll need.
                adapter.SelectCommand = _command
                ' As in UpdateDataTable, the builder supplies generated statements for whichever
                ' adapter commands stay Nothing.
                cb = New OleDbCommandBuilder(adapter)

                ' Set up insert, update delete commands if required
                ' Only call BuildAdapterCommand when it's not nothing
                If Not DBcommand.InsertCommand Is Nothing Then
                    Dim InsertCommand As OleDbCommand
                    Dim bInsertTransactionRequired As Boolean
                    ' Explicit commands from DBcommand are built separately and must be enlisted
                    ' below to share the connection and transaction.
                    InsertCommand = BuildAdapterCommand(DBcommand.InsertCommand, bInsertTransactionRequired, exceptions)
                    If Not InsertCommand Is Nothing Then
                        adapter.InsertCommand = InsertCommand
                    End If
                End If

                If Not DBcommand.UpdateCommand Is Nothing Then
                    Dim UpdateCommand As OleDbCommand
                    Dim bUpdateTransactionRequired As Boolean
                    UpdateCommand = BuildAdapterCommand(DBcommand.UpdateCommand, bUpdateTransactionRequired, exceptions)
                    If Not UpdateCommand Is Nothing Then
                        adapter.UpdateCommand = UpdateCommand
                    End If
                End If

                If Not DBcommand.DeleteCommand Is Nothing Then
                    Dim DeleteCommand As OleDbCommand
                    Dim bDeleteTransactionRequired As Boolean
                    DeleteCommand = BuildAdapterCommand(DBcommand.DeleteCommand, bDeleteTransactionRequired, exceptions)
                    If Not DeleteCommand Is Nothing Then
                        adapter.DeleteCommand = DeleteCommand
                    End If
                End If
                ' Runs after all three adapter commands are assigned. This moves the ones supplied
                ' by DBcommand onto the shared connection and onto the transaction taken from
                ' _command.
                If useTransaction Then EnlistAdapterCommands(adapter)

                ' Initialize event handler
                AddHandler adapter.RowUpdated, New OleDbRowUpdatedEventHandler(AddressOf OnRowUpdated)

                ' To update back to the database, we call the update method of the adapter and
                ' pass in both the dataset and the tablename which will let the adapter know
                ' what to update.
                adapter.Update(dataSet, tableName)

                ' Output values come from the select command's parameters; a failing lookup ends
                ' the copy without affecting the result.
                Try
                    Dim dbp As DBParameter
                    For Each dbp In DBcommand.Parameters
                        If dbp.ParameterDirection = ParameterDirection.Output OrElse dbp.ParameterDirection = ParameterDirection.InputOutput Then
                            dbp.ParameterValue = _command.Parameters(dbp.ParameterName).Value
                        End If
                    Next
                Catch
                End Try

                ' After the call that created GlobalConnection, _inTransaction is True, so on that
                ' path the shared connection is not closed here.
                If Not _inTransaction Then
                    _command.Connection.Close()
                Else
                    _transactionFailed = False
                End If

                ' Set transaction status for the return value
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Success

                Return (True)

            Catch oleDbEx As OleDbException
                ' The shared connection and any transaction in _transaction are not touched on
                ' failure.
                _transactionFailed = True
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                Dim ex As DBExceptionService = BuildOleDbException(oleDbEx, DBcommand, "OleDbService:UpdateDataTable")
                exceptions.Add(ex)
                ex = Nothing
                Return (False)
            Catch ex As System.Exception
                _transactionFailed = True
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                Dim exs As DBExceptionService = BuildException(ex, DBcommand, "OleDbService:UpdateDataTable")
                exceptions.Add(exs)
                exs = Nothing
                Return (False)
            Finally
                ' This cleanup is keyed to DBcommand.UseTransaction, while the success path above
                ' is keyed to _inTransaction.
                If Not DBcommand.UseTransaction Then
                    If Not _command Is Nothing AndAlso _command.Connection.State = ConnectionState.Open Then
                        _command.Connection.Close()
                    End If
                    If dataSet.HasErrors Then
                        Dim row As DataRow
                        ' Only rows of the table named by tableName are turned into
                        ' ExceptionService entries, one per row with an error.
                        For Each row In dataSet.Tables(tableName).Rows
                            If row.HasErrors Then
                                Dim ex As ExceptionService = New ExceptionService
                                ex.Message = row.RowError
                                ex.ErrorSource = "UpdateDataTable"
                                ex.LineNumber = 0
                                ex.ErrorNumber = 0
                                exceptions.Add(ex)
                            End If
                        Next
                    End If
                    _command = Nothing
                End If
                ' Detaches OnRowUpdated on every exit path once an adapter exists.
                If Not adapter Is Nothing Then
                    RemoveHandler adapter.RowUpdated, New OleDbRowUpdatedEventHandler(AddressOf OnRowUpdated)
                End If
                adapter = Nothing
            End Try
        End Function
#End Region

#Region "DataTable"

        ''' <summary>
        ''' Same shared-connection flow as the DataSet version of UpdateLocalDataTable. Here the
        ''' DataTable is passed straight to adapter.Update, and its own rows are checked for errors.
        ''' </summary>
        Public Function UpdateLocalDataTable(ByVal DBcommand As DBSelectCommand, ByVal dataTable As DataTable, ByVal exceptions As ExceptionCollection) As Boolean
            Dim adapter As OleDbDataAdapter = Nothing
            Dim tableName As String = Nothing
            Dim recordsAffected As Integer

            Try

                ' Fills the shared _command; a Nothing result ends the call before
                ' GlobalConnection is considered.
                _command = BuildSelectCommand(DBcommand, tableName, recordsAffected, exceptions)
                Dim cb As OleDbCommandBuilder
                Dim useTransaction As Boolean = DBcommand.UseTransaction

                ' If build SelectCommand failed then log exeption, errors, set return value, exit
                If _command Is Nothing Then
                    DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                    Dim ex As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, _
                                                                      "Failed to generate the SQL command", _
                                                                      "SqlServerService Class", _
                                                                      DBcommand, "OleDbService:UpdateDataTable")
                    exceptions.Add(ex)
                    ex = Nothing
                    Return (False)
                End If

                ' The first local call opens the command's own connection and stores it in
                ' GlobalConnection; later calls reuse it.
                If GlobalConnection Is Nothing Then
                    ' Begin the actual SQL work
                    _command.Connection.Open()
                    If useTransaction Then
                        _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                    End If
                    ' Assigned even without a new transaction, so the command picks up any
                    ' _transaction left by an earlier call, or Nothing.
                    _command.Transaction = _transaction
                    ' Set on the first-call path regardless of useTransaction, which keeps the
                    ' success path from closing the connection now held in GlobalConnection.
                    _inTransaction = True
                    GlobalConnection = New OleDbConnection
                    GlobalConnection = _command.Connection
                Else
                    ' Begin the actual SQL work
                    _command.Connection = GlobalConnection
                    ' An existing _transaction is joined rather than replaced, so consecutive
                    ' transactional local calls share one transaction.
                    If useTransaction Then
                        If _transaction Is Nothing Then
                            _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                        End If
                        _command.Transaction = _transaction
                        _inTransaction = True
                    End If
                End If


                ' The command builder requires a data adapter to work with. This will be a standard
                ' data adapter because we're ultimately going to use the update method of the command
                ' builder.
                adapter = New OleDbDataAdapter

                ' Create a new command builder and initialise it with a select command (the one we've
                ' just created). This command builder will act as the building block for the update
                ' statement that we'll need.
                adapter.SelectCommand = _command
                ' Generated statements cover any insert, update or delete command still Nothing
                ' when Update runs.
                cb = New OleDbCommandBuilder(adapter)

                ' Set up insert, update delete commands if required
                ' Only call BuildAdapterCommand when it's not nothing
                If Not DBcommand.InsertCommand Is Nothing Then
                    Dim InsertCommand As OleDbCommand
                    Dim bInsertTransactionRequired As Boolean
                    ' Each explicit command is used only when its build returns a command.
                    InsertCommand = BuildAdapterCommand(DBcommand.InsertCommand, bInsertTransactionRequired, exceptions)
                    If Not InsertCommand Is Nothing Then
                        adapter.InsertCommand = InsertCommand
                    End If
                End If

                If Not DBcommand.UpdateCommand Is Nothing Then
                    Dim UpdateCommand As OleDbCommand
                    Dim bUpdateTransactionRequired As Boolean
                    UpdateCommand = BuildAdapterCommand(DBcommand.UpdateCommand, bUpdateTransactionRequired, exceptions)
                    If Not UpdateCommand Is Nothing Then
                        adapter.UpdateCommand = UpdateCommand
                    End If
                End If

                If Not DBcommand.DeleteCommand Is Nothing Then
                    Dim DeleteCommand As OleDbCommand
                    Dim bDeleteTransactionRequired As Boolean
                    DeleteCommand = BuildAdapterCommand(DBcommand.DeleteCommand, bDeleteTransactionRequired, exceptions)
                    If Not DeleteCommand Is Nothing Then
                        adapter.DeleteCommand = DeleteCommand
                    End If
                End If
                ' Only in transaction mode are the explicit adapter commands moved onto _command's
                ' connection and transaction.
                If useTransaction Then EnlistAdapterCommands(adapter)

                ' Initialize event handler
                AddHandler adapter.RowUpdated, New OleDbRowUpdatedEventHandler(AddressOf OnRowUpdated)

                ' To update back to the database, we call the update method of the adapter and
                ' pass in the data table which will let the adapter know what to update.

                adapter.Update(dataTable)

                ' A lookup that throws stops the copy of the remaining output values, and the
                ' empty Catch hides it.
                Try
                    Dim dbp As DBParameter
                    For Each dbp In DBcommand.Parameters
                        If dbp.ParameterDirection = ParameterDirection.Output OrElse dbp.ParameterDirection = ParameterDirection.InputOutput Then
                            dbp.ParameterValue = _command.Parameters(dbp.ParameterName).Value
                        End If
                    Next
                Catch
                End Try

                ' The shared connection stays open whenever _inTransaction is True.
                If Not _inTransaction Then
                    _command.Connection.Close()
                Else
                    _transactionFailed = False
                End If

                ' Set transaction status for the return value
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Success

                Return (True)

            Catch oleDbEx As OleDbException
                ' Failure is recorded in _transactionFailed and TransactionStatus; the shared
                ' connection stays as it is.
                _transactionFailed = True
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                Dim ex As DBExceptionService = BuildOleDbException(oleDbEx, DBcommand, "OleDbService:UpdateDataTable")
                exceptions.Add(ex)
                ex = Nothing
                Return (False)
            Catch ex As System.Exception
                _transactionFailed = True
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                Dim exs As DBExceptionService = BuildException(ex, DBcommand, "OleDbService:UpdateDataTable")
                exceptions.Add(exs)
                exs = Nothing
                Return (False)
            Finally
                ' Row errors are gathered only when DBcommand.UseTransaction is False, matching
                ' the mode in which rows may be marked rather than thrown.
                If Not DBcommand.UseTransaction Then
                    If Not _command Is Nothing AndAlso _command.Connection.State = ConnectionState.Open Then
                        _command.Connection.Close()
                    End If
                    ' One ExceptionService per row with an error, with Message taken from
                    ' RowError.
                    If dataTable.HasErrors Then
                        Dim row As DataRow
                        For Each row In dataTable.Rows
                            If row.HasErrors Then
                                Dim ex As ExceptionService = New ExceptionService
                                ex.Message = row.RowError
                                ex.ErrorSource = "UpdateDataTable"
                                ex.LineNumber = 0
                                ex.ErrorNumber = 0
                                exceptions.Add(ex)
                            End If
                        Next
                    End If
                    _command = Nothing
                End If
                ' Detaches OnRowUpdated before the adapter reference is dropped.
                If Not adapter Is Nothing Then
                    RemoveHandler adapter.RowUpdated, New OleDbRowUpdatedEventHandler(AddressOf OnRowUpdated)
                End If
                adapter = Nothing
            End Try
        End Function

#End Region

#Region " Action "

        ''' <summary>
        ''' Runs one non-query command built from DBcommand and returns True on success. The
        ''' transaction choice is the bUseTransaction variable handed to BuildActionCommand, not
        ''' DBcommand.UseTransaction. Unlike the update methods, a failed build leaves
        ''' TransactionStatus unchanged. In transaction mode the connection, _command and
        ''' _transaction stay open after the call, since nothing here commits or rolls back.
        ''' </summary>
        Public Function ExecuteActionCommand(ByVal DBcommand As DBActionCommand, ByVal exceptions As ExceptionCollection) As Boolean
            Dim bUseTransaction As Boolean
            Try
                ' The built command is stored in the shared _command so that Finally and later
                ' calls in the same transaction see it.
                _command = Me.BuildActionCommand(DBcommand, bUseTransaction, exceptions)

                ' If build ActionCommand failed then log exeption, errors, set return value, exit
                If _command Is Nothing Then
                    Dim ex As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, _
                                                                      "Failed to generate the SQL command", _
                                                                      "SqlServerService Class", _
                                                                      DBcommand, "OleDbService:BuildActionCommand")
                    exceptions.Add(ex)
                    ex = Nothing
                    Return (False)
                End If

                ' Begin the actual SQL work
                _command.Connection.Open()

                ' _inTransaction is set on both branches, and the Finally block keys its cleanup
                ' to it.
                If bUseTransaction Then
                    _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                    _command.Transaction = _transaction
                    _inTransaction = True
                Else
                    _inTransaction = False
                End If

                ' The affected-row count is not kept; callers learn only success or failure.
                _command.ExecuteNonQuery()

                Try

                    ' Output values come from the command that was executed, so procedure outputs
                    ' reach DBcommand.Parameters. A lookup that throws stops the remaining copies
                    ' but does not fail the call.
                    Dim dbp As DBParameter
                    For Each dbp In DBcommand.Parameters
                        If dbp.ParameterDirection = ParameterDirection.Output OrElse dbp.ParameterDirection = ParameterDirection.InputOutput Then
                            dbp.ParameterValue = _command.Parameters(dbp.ParameterName).Value
                        End If
                    Next
                Catch
                End Try


                ' Closing is skipped in transaction mode because _transaction needs the open
                ' connection.
                If Not _inTransaction Then
                    _command.Connection.Close()
                Else
                    _transactionFailed = False
                End If

                ' Set transaction status for the return value
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Success

                Return (True)

            Catch oleDbEx As OleDbException
                ' If Open or BeginTransaction threw, _inTransaction still holds the value from an
                ' earlier call, and that value decides whether Finally closes the connection.
                _transactionFailed = True
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                Dim ex As DBExceptionService = BuildOleDbException(oleDbEx, DBcommand, "OleDbService:ExecuteActionCommand")
                exceptions.Add(ex)
                ex = Nothing
                Return (False)
            Catch ex As System.Exception
                _transactionFailed = True
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                Dim exs As DBExceptionService = BuildException(ex, DBcommand, "OleDbService:ExecuteActionCommand")
                exceptions.Add(exs)
                exs = Nothing
                Return (False)
            Finally
                ' Cleanup here follows _inTransaction. In transaction mode, _command and its open
                ' connection are kept for the pending transaction.
                If Not _inTransaction Then
                    If Not _command Is Nothing AndAlso _command.Connection.State = ConnectionState.Open Then
                        _command.Connection.Close()
                    End If
                    _command = Nothing
                End If
            End Try
        End Function

        ''' <summary>
        ''' Runs one non-query command on the shared GlobalConnection, with the same first-call and
        ''' later-call rules as UpdateLocalDataTable. The call that creates GlobalConnection sets
        ''' _inTransaction to True. As long as nothing else resets _inTransaction, neither the
        ''' success path nor Finally closes the shared connection afterwards.
        ''' </summary>
        Public Function ExecuteLocalActionCommand(ByVal DBcommand As DBActionCommand, ByVal exceptions As ExceptionCollection) As Boolean
            Dim bUseTransaction As Boolean
            Try
                ' A Nothing result returns at once, leaving GlobalConnection and _transaction
                ' unchanged.
                _command = Me.BuildActionCommand(DBcommand, bUseTransaction, exceptions)

                ' If build ActionCommand failed then log exeption, errors, set return value, exit
                If _command Is Nothing Then
                    Dim ex As DBExceptionService = BuildRuleException(ExceptionNumberType.GeneralException, _
                                                                      "Failed to generate the SQL command", _
                                                                      "SqlServerService Class", _
                                                                      DBcommand, "OleDbService:BuildActionCommand")
                    exceptions.Add(ex)
                    ex = Nothing
                    Return (False)
                End If

                ' Nothing means this is the first local call, so the command's own connection is
                ' opened and becomes the shared one.
                If GlobalConnection Is Nothing Then
                    ' Begin the actual SQL work
                    _command.Connection.Open()
                    If bUseTransaction Then
                        _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                    End If
                    ' Assigned even when no transaction was begun, so the command takes any
                    ' _transaction already held, or Nothing.
                    _command.Transaction = _transaction
                    ' Setting this True on the first call is what keeps the shared connection open
                    ' on both the success and the Finally paths.
                    _inTransaction = True
                    ' After the next line GlobalConnection is the same connection object _command
                    ' opened.
                    GlobalConnection = New OleDbConnection
                    GlobalConnection = _command.Connection
                Else
                    ' Begin the actual SQL work
                    _command.Connection = GlobalConnection
                    ' A later transactional call begins a transaction only if none is held, and
                    ' otherwise joins the existing one. A later call without a transaction leaves
                    ' _inTransaction as it was.
                    If bUseTransaction Then
                        If _transaction Is Nothing Then
                            _transaction = _command.Connection.BeginTransaction(IsolationLevel)
                        End If
                        _command.Transaction = _transaction
                        _inTransaction = True
                    End If
                End If

                ' Runs on whichever connection the branch above chose: the freshly opened one or
                ' GlobalConnection.
                _command.ExecuteNonQuery()

                Try
                    Dim dbp As DBParameter
                    For Each dbp In DBcommand.Parameters
                        If dbp.ParameterDirection = ParameterDirection.Output OrElse dbp.ParameterDirection = ParameterDirection.InputOutput Then
                            dbp.ParameterValue = _command.Parameters(dbp.ParameterName).Value
                        End If
                    Next
                Catch
                End Try

                ' With _inTransaction True the shared connection stays open; only a call that
                ' finds it False closes it.
                If Not _inTransaction Then
                    _command.Connection.Close()
                Else
                    _transactionFailed = False
                End If

                ' Set transaction status for the return value
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Success

                Return (True)

            Catch oleDbEx As OleDbException
                ' Failure is recorded but the shared connection and _transaction are not closed or
                ' rolled back here.
                _transactionFailed = True
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                Dim ex As DBExceptionService = BuildOleDbException(oleDbEx, DBcommand, "OleDbService:ExecuteActionCommand")
                exceptions.Add(ex)
                ex = Nothing
                Return (False)
            Catch ex As System.Exception
                _transactionFailed = True
                DBcommand.TransactionStatus = EnumerationService.TransactionStatus.Fail
                Dim exs As DBExceptionService = BuildException(ex, DBcommand, "OleDbService:ExecuteActionCommand")
                exceptions.Add(exs)
                exs = Nothing
                Return (False)
            Finally
                ' Cleanup follows _inTransaction, so after the first local call has set it, the
                ' shared connection and _command survive this call.
                If Not _inTransaction Then
                    If Not _command Is Nothing AndAlso _command.Connection.State = ConnectionState.Open Then
                        _command.Connection.Close()
                    End If
                    _command = Nothing
                End If
            End Try
        End Function

#End Region

    End Class
End Namespace

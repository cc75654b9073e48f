Imports RalvoRix.Enum
Imports RalvoRix.Xml
Imports RalvoRix.Common
Imports RalvoRix.Exception

Namespace Data

    ''' <summary>
    ''' Routes each command to the SqlServerService, OleDbService, OracleService, OdbcService or
    ''' XmlService that matches its ProviderType. The instance holds transaction state between
    ''' calls, and nothing here synchronizes access to it. There are three modes. With no
    ''' transaction, each call commits or rolls back its own work. In a local transaction, started
    ''' by BeginTransaction, commands share one object per provider until CommitTransaction or
    ''' RollbackTransaction. In a distributed transaction, each command's service is held until
    ''' CommitDistributedTransaction or RollbackDistributedTransaction. Inheriting
    ''' MarshalByRefObject lets a caller in another AppDomain use the instance by reference, so that
    ''' state stays in one place. Most errors are added to the caller's ExceptionCollection rather
    ''' than thrown.
    ''' </summary>
    Public Class DataService
        Inherits MarshalByRefObject

#Region "Private/Internal variables"

        ''' <summary>
        ''' Copied from the provider service whenever the exception collection is non-empty after a
        ''' transfer command. No other command kind sets it.
        ''' </summary>
        Friend FailedRecords As DataTable = Nothing

        'Private variables
        Private _transactionFailed As Boolean
        ''' <summary>
        ''' True between BeginTransaction and CommitTransaction or RollbackTransaction. While it is
        ''' set, single commands and the transfer, action and update packages run through the shared
        ''' provider objects below. Those calls neither commit nor close anything themselves.
        ''' Readers, scalar packages and select packages ignore it.
        ''' </summary>
        Private _localTransactionStarted As Boolean = False
        Private _localTransactionFailed As Boolean = False
        ''' <summary>
        ''' True between a BeginDistributed call and CommitDistributedTransaction or
        ''' RollbackDistributedTransaction. While it is set, single commands are forced to use a
        ''' transaction, and their services are kept in _globalTransactionObjects instead of being
        ''' committed on return. The package methods do not consult it.
        ''' </summary>
        Private _globalTransactionStarted As Boolean = False
        Private _globalTransactionFailed As Boolean = False
        ''' <summary>
        ''' Applied to every provider service this class creates, except in ExecuteReader,
        ''' ExecuteScalarPackage and the per-command loops of the select packages. Those leave the
        ''' service's own setting. The parameterless Begin methods reset it to ReadCommitted.
        ''' </summary>
        Private _isolationLevel As IsolationLevel = IsolationLevel.ReadCommitted
        ''' <summary>
        ''' Services whose command opened a transaction while a distributed transaction is running.
        ''' They are committed or rolled back together by CommitDistributedTransaction or
        ''' RollbackDistributedTransaction. The list is Nothing until a BeginDistributed call
        ''' creates it and again after either of those ends it. Add on it is reached only while
        ''' _globalTransactionStarted is True.
        ''' </summary>
        Private _globalTransactionObjects As ArrayList = Nothing

        'Provider objects shared by a local transaction
        Private GlobalSqlObject As SqlServerService = Nothing
        ''' <summary>
        ''' Each shared object is created by the first command for its provider after
        ''' BeginTransaction and then kept across calls. Later commands therefore reuse it. It is
        ''' set back to Nothing only after its Transaction has been committed or rolled back by
        ''' CommitTransaction or RollbackTransaction.
        ''' </summary>
        Private GlobaOracleObject As OracleService = Nothing
        ''' <summary>
        ''' Shared OLE DB object for a local transaction. The first OLEDB command after
        ''' BeginTransaction creates it. CommitTransaction or RollbackTransaction clears it only
        ''' when GlobalProvider is OLEDB at that moment, so it can outlive a local transaction that
        ''' ended on another provider.
        ''' </summary>
        Private GlobaOledbObject As OleDbService = Nothing
        ''' <summary>
        ''' Shared ODBC object for a local transaction, with the same lifetime rule. The first ODBC
        ''' command creates it, and only a local commit or rollback whose GlobalProvider is ODBC
        ''' clears it.
        ''' </summary>
        Private GlobalOdbcObject As OdbcService = Nothing

        ''' <summary>
        ''' Provider of the most recent command run inside a local transaction. CommitTransaction
        ''' and RollbackTransaction act only on the shared object for this provider. Shared objects
        ''' for other providers used in the same local transaction are neither committed, rolled
        ''' back nor cleared by them.
        ''' </summary>
        Private GlobalProvider As EnumerationService.ProviderEnum

#End Region

#Region "Constructor"
        ''' <summary>
        ''' A new instance has no local or distributed transaction, no shared provider objects, no
        ''' held services, and ReadCommitted as the isolation level. The field initialisers already
        ''' give most of these values.
        ''' </summary>
        Public Sub New()

            ' The evaluation check runs once here, before any transaction flag is touched. Each
            ' command method later reads CommonService.Evaluation and HasExpired again on every
            ' call, so this call alone does not decide whether later calls throw.
            CommonService.IsEvaluation()
            ' This is the only place _transactionFailed is cleared. The package methods read it
            ' and set it, and while it is True they skip every transactional command.
            _transactionFailed = False
            ' Set explicitly even though the initialisers already give False, so a fresh instance
            ' starts outside a distributed transaction however it was created.
            _globalTransactionStarted = False
            _globalTransactionFailed = False

        End Sub
#End Region

#Region "ExecuteDTSCommand"

        ''' <summary>
        ''' Runs one transfer command. Inside a local transaction it uses the shared object for its
        ''' provider and leaves the transaction open. Inside a distributed transaction the service
        ''' is held for the final commit. Otherwise the service's transaction, if it opened one, is
        ''' committed or rolled back before returning.
        ''' </summary>
        Public Function ExecuteDTSCommand(ByVal command As DBTransferCommand, _
                    ByVal exceptions As ExceptionCollection) As Boolean

            ' An expired evaluation copy is the one condition thrown to the caller instead of
            ' being added to exceptions, because this check sits outside every Try. The same check
            ' opens every command method.
            If CommonService.Evaluation Then
                ' HasExpired is read only when Evaluation is True, so a non-evaluation copy never
                ' reaches the expiry test and never throws here.
                If CommonService.HasExpired = True Then
                    Throw New ApplicationException("The evaluation copy has expired.")
                End If
            End If

            ' ret carries the provider result outside a local transaction; executed carries it
            ' inside one.
            Dim ret As Boolean, executed As Boolean = False

            ' Inside a local transaction nothing is committed here. The work becomes permanent
            ' only through CommitTransaction.
            If _localTransactionStarted = True Then
                ' The whole local path runs inside this one Try. An exception from creating a
                ' shared object, setting its isolation level or running the command is reported
                ' the same way and gives False.
                Try
                    ' Recorded before the provider switch. CommitTransaction and
                    ' RollbackTransaction later use whichever value was written last.
                    GlobalProvider = command.ProviderType
                    ' Only the four database providers have cases. Any other ProviderType, XML
                    ' included, matches none, so executed keeps its initial False and the method
                    ' returns False with nothing added to exceptions. GlobalProvider has already
                    ' been overwritten with that type, so a later CommitTransaction finds no case
                    ' for it and commits nothing.
                    Select Case command.ProviderType
                        Case EnumerationService.ProviderEnum.OLEDB
                            ' The isolation level is applied only when the shared object is
                            ' created. A later BeginTransaction with another level does not change
                            ' an object that already exists.
                            If GlobaOledbObject Is Nothing Then
                                ' The field keeps the object, so every later OLEDB command in the
                                ' same local transaction reaches this same instance, whichever
                                ' command or package method runs it.
                                GlobaOledbObject = New OleDbService
                                GlobaOledbObject.IsolationLevel = _isolationLevel
                            End If
                            ' Forced True so the command joins the shared transaction even when
                            ' the caller left UseTransaction False.
                            command.UseTransaction = True
                            ' The caller's exceptions collection is passed through, so provider
                            ' errors land there directly. executed reflects only what this one
                            ' command reported.
                            executed = GlobaOledbObject.ExecuteLocalDTSCommand(command, exceptions)
                            ' The exception collection is the caller's and may already hold
                            ' entries from earlier calls. FailedRecords can therefore be replaced
                            ' even when this command raised nothing.
                            If exceptions.Count > 0 Then
                                Me.FailedRecords = GlobaOledbObject.FailedRecords
                            End If
                        ' The ODBC, SQL Server and Oracle cases repeat the OLE DB steps with their
                        ' own shared field. Each creates its object on first use with
                        ' _isolationLevel, forces UseTransaction, runs ExecuteLocalDTSCommand, and
                        ' copies FailedRecords when exceptions is non-empty.
                        Case EnumerationService.ProviderEnum.ODBC
                            If GlobalOdbcObject Is Nothing Then
                                GlobalOdbcObject = New OdbcService
                                GlobalOdbcObject.IsolationLevel = _isolationLevel
                            End If
                            command.UseTransaction = True
                            executed = GlobalOdbcObject.ExecuteLocalDTSCommand(command, exceptions)
                            If exceptions.Count > 0 Then
                                Me.FailedRecords = GlobalOdbcObject.FailedRecords
                            End If
                        Case EnumerationService.ProviderEnum.SQLServer
                            If GlobalSqlObject Is Nothing Then
                                GlobalSqlObject = New SqlServerService
                                GlobalSqlObject.IsolationLevel = _isolationLevel
                            End If
                            command.UseTransaction = True
                            executed = GlobalSqlObject.ExecuteLocalDTSCommand(command, exceptions)
                            If exceptions.Count > 0 Then
                                Me.FailedRecords = GlobalSqlObject.FailedRecords
                            End If
                        Case EnumerationService.ProviderEnum.ORACLE
                            If GlobaOracleObject Is Nothing Then
                                GlobaOracleObject = New OracleService
                                GlobaOracleObject.IsolationLevel = _isolationLevel
                            End If
                            command.UseTransaction = True
                            executed = GlobaOracleObject.ExecuteLocalDTSCommand(command, exceptions)
                            If exceptions.Count > 0 Then
                                Me.FailedRecords = GlobaOracleObject.FailedRecords
                            End If
                    End Select

                Catch ex As System.Exception
                    ' An exception from the shared object is reported and False returned. The
                    ' shared transaction is left open for the caller to commit or roll back.
                    Dim service As ExceptionService = BuildException(ex, "ExecuteBatchCommand")
                    ' MethodName on this entry is the label passed to BuildException, here
                    ' ExecuteBatchCommand, not the name of this method. The shared object stays in
                    ' its field, so the caller can still commit or roll back its transaction after
                    ' this False.
                    exceptions.Add(service)
                    service = Nothing
                    Return False
                End Try
                ' This is the result of this command only. Whether the work stays depends on the
                ' later CommitTransaction or RollbackTransaction.
                Return executed
            End If

            ' Outside a local transaction a new service is built for each call and dropped at the
            ' end of it.
            Select Case command.ProviderType
                ' SQL Server outside a local transaction. The isolation level is copied onto the
                ' new service before the command runs. A level chosen by a Begin call therefore
                ' reaches services created after it, and never services created before it.
                Case EnumerationService.ProviderEnum.SQLServer
                    Dim service As New SqlServerService
                    service.IsolationLevel = _isolationLevel
                    Try
                        ' In a distributed transaction every command is forced into a transaction,
                        ' so that its service can be held and committed together with the others.
                        If _globalTransactionStarted = True Then
                            command.UseTransaction = True
                        End If
                        ' The command object itself is passed, so the UseTransaction value forced
                        ' just above in distributed mode is what the service sees.
                        ret = service.ExecuteDTSCommand(command, exceptions)

                        If exceptions.Count > 0 Then
                            Me.FailedRecords = service.FailedRecords
                        End If

                        ' InTransaction says whether the service opened a transaction for this
                        ' command. Without a distributed transaction the outcome is settled here.
                        ' The transaction is committed when the service saw no failure and rolled
                        ' back otherwise, and the return value follows the transaction rather than
                        ' ret.
                        If service.InTransaction = True Then
                            If _globalTransactionStarted = False Then
                                'In case global transaction is not running
                                If service.TrasactionFailed = False Then
                                    ' Commit runs while the connection is still open. The Finally
                                    ' block below closes it only after this Return value has been
                                    ' chosen.
                                    service.Transaction.Commit()
                                    Return True
                                Else
                                    ' Example: the provider returns True into ret but sets
                                    ' TrasactionFailed. This branch rolls back and returns False,
                                    ' so the caller sees False even though ret was True.
                                    service.Transaction.Rollback()
                                    Return False
                                End If
                            Else
                                ' Held with its connection still open. CommitTransactions or
                                ' RollBackTransactions closes that connection when the distributed
                                ' transaction ends, so nothing may clear this service's Command
                                ' before then.
                                _globalTransactionObjects.Add(service)
                            End If
                        Else
                            ' No transaction was opened, so the provider's own result is returned
                            ' as it is.
                            If ret = True Then
                                Return True
                            Else
                                Return False
                            End If
                        End If
                    Catch ex As System.Exception
                        ' A transaction opened before this exception is neither committed nor
                        ' rolled back here.
                        Dim errorService As ExceptionService = BuildException(ex, "ExecuteActionCommand")
                        ' Entries from every provider case of this method carry the label
                        ' ExecuteActionCommand.
                        exceptions.Add(errorService)
                        errorService = Nothing
                        ' If Commit or Rollback above throws, control lands here and the method
                        ' returns False. The Finally block still closes the connection of a
                        ' service that reports InTransaction.
                        Return False
                    Finally
                        ' Outside a distributed transaction, the connection of a service that
                        ' opened a transaction is closed here on every path, after the commit or
                        ' rollback above. In a distributed transaction it stays open, because the
                        ' held service still needs it to commit later. When InTransaction is False
                        ' nothing is closed here.
                        If _globalTransactionStarted = False Then
                            If service.InTransaction = True Then
                                ' Command.Connection is read without a Nothing check. A service
                                ' that reports InTransaction is therefore expected to still have
                                ' both set when its call returns.
                                If service.Command.Connection.State = ConnectionState.Open Then
                                    service.Command.Connection.Close()
                                End If
                                ' RollBackTransactions and CommitTransactions read
                                ' Command.Connection, so a service whose Command was cleared here
                                ' must never be added to a transaction list. That holds because
                                ' this line runs only when no distributed transaction is active,
                                ' and only then are services not held.
                                service.Command = Nothing
                            End If
                        End If
                        ' Only the local reference is cleared. A held service stays reachable
                        ' through _globalTransactionObjects until the distributed transaction
                        ' ends.
                        service = Nothing
                    End Try

                ' OLE DB outside a local transaction: the same flow as the SQL Server case, with
                ' an OleDbService.
                Case EnumerationService.ProviderEnum.OLEDB
                    Dim service As New OleDbService
                    service.IsolationLevel = _isolationLevel
                    Try
                        If _globalTransactionStarted = True Then
                            command.UseTransaction = True
                        End If
                        ret = service.ExecuteDTSCommand(command, exceptions)

                        If exceptions.Count > 0 Then
                            Me.FailedRecords = service.FailedRecords
                        End If

                        If service.InTransaction = True Then
                            If _globalTransactionStarted = False Then
                                'In case global transaction is not running
                                If service.TrasactionFailed = False Then
                                    service.Transaction.Commit()
                                    Return True
                                Else
                                    service.Transaction.Rollback()
                                    Return False
                                End If
                            Else
                                ' Held services build up in call order. CommitTransactions and
                                ' RollBackTransactions later walk them in that same order.
                                _globalTransactionObjects.Add(service)
                            End If
                        Else
                            If ret = True Then
                                Return True
                            Else
                                Return False
                            End If
                        End If
                    Catch ex As System.Exception
                        Dim errorService As ExceptionService = BuildException(ex, "ExecuteActionCommand")
                        exceptions.Add(errorService)
                        errorService = Nothing
                        Return False
                    Finally
                        If _globalTransactionStarted = False Then
                            If service.InTransaction = True Then
                                If service.Command.Connection.State = ConnectionState.Open Then
                                    service.Command.Connection.Close()
                                End If
                                service.Command = Nothing
                            End If
                        End If
                        service = Nothing
                    End Try

                ' Oracle outside a local transaction: the same flow as the SQL Server case, with
                ' an OracleService.
                Case EnumerationService.ProviderEnum.ORACLE
                    Dim service As New OracleService
                    service.IsolationLevel = _isolationLevel
                    Try
                        If _globalTransactionStarted = True Then
                            command.UseTransaction = True
                        End If
                        ret = service.ExecuteDTSCommand(command, exceptions)

                        If exceptions.Count > 0 Then
                            Me.FailedRecords = service.FailedRecords
                        End If

                        If service.InTransaction = True Then
                            If _globalTransactionStarted = False Then
                                'In case global transaction is not running
                                If service.TrasactionFailed = False Then
                                    service.Transaction.Commit()
                                    Return True
                                Else
                                    service.Transaction.Rollback()
                                    Return False
                                End If
                            Else
                                _globalTransactionObjects.Add(service)
                            End If
                        Else
                            If ret = True Then
                                Return True
                            Else
                                Return False
                            End If
                        End If
                    Catch ex As System.Exception
                        Dim errorService As ExceptionService = BuildException(ex, "ExecuteActionCommand")
                        exceptions.Add(errorService)
                        errorService = Nothing
                        Return False
                    Finally
                        If _globalTransactionStarted = False Then
                            If service.InTransaction = True Then
                                If service.Command.Connection.State = ConnectionState.Open Then
                                    service.Command.Connection.Close()
                                End If
                                service.Command = Nothing
                            End If
                        End If
                        service = Nothing
                    End Try

                ' ODBC outside a local transaction: the same flow as the SQL Server case, with an
                ' OdbcService.
                Case EnumerationService.ProviderEnum.ODBC
                    Dim service As New OdbcService
                    service.IsolationLevel = _isolationLevel
                    Try
                        If _globalTransactionStarted = True Then
                            command.UseTransaction = True
                        End If
                        ret = service.ExecuteDTSCommand(command, exceptions)

                        If exceptions.Count > 0 Then
                            Me.FailedRecords = service.FailedRecords
                        End If

                        If service.InTransaction = True Then
                            If _globalTransactionStarted = False Then
                                'In case global transaction is not running
                                If service.TrasactionFailed = False Then
                                    service.Transaction.Commit()
                                    Return True
                                Else
                                    service.Transaction.Rollback()
                                    Return False
                                End If
                            Else
                                _globalTransactionObjects.Add(service)
                            End If
                        Else
                            If ret = True Then
                                Return True
                            Else
                                Return False
                            End If
                        End If
                    Catch ex As System.Exception
                        Dim errorService As ExceptionService = BuildException(ex, "ExecuteActionCommand")
                        exceptions.Add(errorService)
                        errorService = Nothing
                        Return False
                    Finally
                        If _globalTransactionStarted = False Then
                            If service.InTransaction = True Then
                                If service.Command.Connection.State = ConnectionState.Open Then
                                    service.Command.Connection.Close()
                                End If
                                service.Command = Nothing
                            End If
                        End If
                        service = Nothing
                    End Try

            End Select
            ' This line is reached in two ways. Either the provider type matched no case, leaving
            ' ret False, or a distributed transaction held the service, and ret is then the
            ' provider's result for work that is not yet committed.
            Return ret

        End Function

#End Region

#Region "Functions"

        ''' <summary>
        ''' Same flow as the overload above, with dataTable handed to every provider call along with
        ''' the command.
        ''' </summary>
        Public Function ExecuteDTSCommand(ByVal command As DBTransferCommand, _
                    ByVal dataTable As DataTable, ByVal exceptions As ExceptionCollection) As Boolean

            If CommonService.Evaluation Then
                If CommonService.HasExpired = True Then
                    Throw New ApplicationException("The evaluation copy has expired.")
                End If
            End If

            Dim ret As Boolean, executed As Boolean = False

            If _localTransactionStarted = True Then
                Try
                    ' This overload records GlobalProvider the same way. Mixing it with the
                    ' single-argument overload inside one local transaction still leaves the last
                    ' provider used as the one CommitTransaction acts on.
                    GlobalProvider = command.ProviderType
                    Select Case command.ProviderType
                        Case EnumerationService.ProviderEnum.OLEDB
                            If GlobaOledbObject Is Nothing Then
                                GlobaOledbObject = New OleDbService
                                GlobaOledbObject.IsolationLevel = _isolationLevel
                            End If
                            command.UseTransaction = True
                            ' The shared object's three-argument ExecuteLocalDTSCommand receives
                            ' the table along with the command. This class neither reads nor
                            ' changes dataTable itself.
                            executed = GlobaOledbObject.ExecuteLocalDTSCommand(command, dataTable, exceptions)
                            If exceptions.Count > 0 Then
                                Me.FailedRecords = GlobaOledbObject.FailedRecords
                            End If
                        Case EnumerationService.ProviderEnum.ODBC
                            If GlobalOdbcObject Is Nothing Then
                                GlobalOdbcObject = New OdbcService
                                GlobalOdbcObject.IsolationLevel = _isolationLevel
                            End If
                            command.UseTransaction = True
                            executed = GlobalOdbcObject.ExecuteLocalDTSCommand(command, dataTable, exceptions)
                            If exceptions.Count > 0 Then
                                Me.FailedRecords = GlobalOdbcObject.FailedRecords
                            End If
                        Case EnumerationService.ProviderEnum.SQLServer
                            If GlobalSqlObject Is Nothing Then
                                GlobalSqlObject = New SqlServerService
                                GlobalSqlObject.IsolationLevel = _isolationLevel
                            End If
                            command.UseTransaction = True
                            executed = GlobalSqlObject.ExecuteLocalDTSCommand(command, dataTable, exceptions)
                            If exceptions.Count > 0 Then
                                Me.FailedRecords = GlobalSqlObject.FailedRecords
                            End If
                        Case EnumerationService.ProviderEnum.ORACLE
                            If GlobaOracleObject Is Nothing Then
                                GlobaOracleObject = New OracleService
                                GlobaOracleObject.IsolationLevel = _isolationLevel
                            End If
                            command.UseTransaction = True
                            executed = GlobaOracleObject.ExecuteLocalDTSCommand(command, dataTable, exceptions)
                            If exceptions.Count > 0 Then
                                Me.FailedRecords = GlobaOracleObject.FailedRecords
                            End If
                    End Select

                Catch ex As System.Exception
                    ' As in the first overload, the entry is labelled ExecuteBatchCommand and the
                    ' shared transaction is left open for the caller to finish.
                    Dim service As ExceptionService = BuildException(ex, "ExecuteBatchCommand")
                    exceptions.Add(service)
                    service = Nothing
                    Return False
                End Try
                Return executed
            End If

            ' Outside a local transaction, each provider case builds its own service and follows
            ' the same commit, hold or close rules as the first overload.
            Select Case command.ProviderType
                Case EnumerationService.ProviderEnum.SQLServer
                    Dim service As New SqlServerService
                    service.IsolationLevel = _isolationLevel
                    Try
                        If _globalTransactionStarted = True Then
                            command.UseTransaction = True
                        End If
                        ret = service.ExecuteDTSCommand(command, dataTable, exceptions)

                        If exceptions.Count > 0 Then
                            Me.FailedRecords = service.FailedRecords
                        End If

                        If service.InTransaction = True Then
                            If _globalTransactionStarted = False Then
                                'In case global transaction is not running
                                If service.TrasactionFailed = False Then
                                    service.Transaction.Commit()
                                    Return True
                                Else
                                    service.Transaction.Rollback()
                                    Return False
                                End If
                            Else
                                ' Held for CommitDistributedTransaction or
                                ' RollbackDistributedTransaction, exactly as in the first
                                ' overload, with its connection left open.
                                _globalTransactionObjects.Add(service)
                            End If
                        Else
                            If ret = True Then
                                Return True
                            Else
                                Return False
                            End If
                        End If
                    Catch ex As System.Exception
                        Dim errorService As ExceptionService = BuildException(ex, "ExecuteActionCommand")
                        exceptions.Add(errorService)
                        errorService = Nothing
                        Return False
                    Finally
                        If _globalTransactionStarted = False Then
                            If service.InTransaction = True Then
                                If service.Command.Connection.State = ConnectionState.Open Then
                                    service.Command.Connection.Close()
                                End If
                                service.Command = Nothing
                            End If
                        End If
                        service = Nothing
                    End Try

                Case EnumerationService.ProviderEnum.OLEDB
                    Dim service As New OleDbService
                    service.IsolationLevel = _isolationLevel
                    Try
                        If _globalTransactionStarted = True Then
                            command.UseTransaction = True
                        End If
                        ret = service.ExecuteDTSCommand(command, dataTable, exceptions)

                        If exceptions.Count > 0 Then
                            Me.FailedRecords = service.FailedRecords
                        End If
                        If exceptions.Count > 0 Then
                            Me.FailedRecords = service.FailedRecords
                        End If

                        If service.InTransaction = True Then
                            If _globalTransactionStarted = False Then
                                'In case global transaction is not running
                                If service.TrasactionFailed = False Then
                                    service.Transaction.Commit()
                                    Return True
                                Else
                                    service.Transaction.Rollback()
                                    Return False
                                End If
                            Else
                                _globalTransactionObjects.Add(service)
                            End If
                        Else
                            If ret = True Then
                                Return True
                            Else
                                Return False
                            End If
                        End If
                    Catch ex As System.Exception
                        Dim errorService As ExceptionService = BuildException(ex, "ExecuteActionCommand")
                        exceptions.Add(errorService)
                        errorService = Nothing
                        Return False
                    Finally
                        If _globalTransactionStarted = False Then
                            If service.InTransaction = True Then
                                If service.Command.Connection.State = ConnectionState.Open Then
                                    service.Command.Connection.Close()
                                End If
                                service.Command = Nothing
                            End If
                        End If
                        service = Nothing
                    End Try

                Case EnumerationService.ProviderEnum.ORACLE
                    Dim service As New OracleService
                    service.IsolationLevel = _isolationLevel
                    Try
                        If _globalTransactionStarted = True Then
                            command.UseTransaction = True
                        End If
                        ret = service.ExecuteDTSCommand(command, dataTable, exceptions)

                        If exceptions.Count > 0 Then
                            Me.FailedRecords = service.FailedRecords
                        End If

                        If service.InTransaction = True Then
                            If _globalTransactionStarted = False Then
                                'In case global transaction is not running
                                If service.TrasactionFailed = False Then
                                    service.Transaction.Commit()
                                    Return True
                                Else
                                    service.Transaction.Rollback()
                                    Return False
                                End If
                            Else
                                _globalTransactionObjects.Add(service)
                            End If
                        Else
                            If ret = True Then
                                Return True
                            Else
                                Return False
                            End If
                        End If
                    Catch ex As System.Exception
                        Dim errorService As ExceptionService = BuildException(ex, "ExecuteActionCommand")
                        exceptions.Add(errorService)
                        errorService = Nothing
                        Return False
                    Finally
                        If _globalTransactionStarted = False Then
                            If service.InTransaction = True Then
                                If service.Command.Connection.State = ConnectionState.Open Then
                                    service.Command.Connection.Close()
                                End If
                                service.Command = Nothing
                            End If
                        End If
                        service = Nothing
                    End Try

                Case EnumerationService.ProviderEnum.ODBC
                    Dim service As New OdbcService
                    service.IsolationLevel = _isolationLevel
                    Try
                        If _globalTransactionStarted = True Then
                            command.UseTransaction = True
                        End If
                        ret = service.ExecuteDTSCommand(command, dataTable, exceptions)

                        If exceptions.Count > 0 Then
                            Me.FailedRecords = service.FailedRecords
                        End If

                        If service.InTransaction = True Then
                            If _globalTransactionStarted = False Then
                                'In case global transaction is not running
                                If service.TrasactionFailed = False Then
                                    service.Transaction.Commit()
                                    Return True
                                Else
                                    service.Transaction.Rollback()
                                    Return False
                                End If
                            Else
                                _globalTransactionObjects.Add(service)
                            End If
                        Else
                            If ret = True Then
                                Return True
                            Else
                                Return False
                            End If
                        End If
                    Catch ex As System.Exception
                        Dim errorService As ExceptionService = BuildException(ex, "ExecuteActionCommand")
                        exceptions.Add(errorService)
                        errorService = Nothing
                        Return False
                    Finally
                        If _globalTransactionStarted = False Then
                            If service.InTransaction = True Then
                                If service.Command.Connection.State = ConnectionState.Open Then
                                    service.Command.Connection.Close()
                                End If
                                service.Command = Nothing
                            End If
                        End If
                        service = Nothing
                    End Try

            End Select
            ' Reached when no case matched, with ret False, or when the service was held for a
            ' distributed transaction, with ret the provider's uncommitted result.
            Return ret

        End Function

#End Region

#Region "ExecuteSELECTCommand Variants"

#Region "Returns DataSet"
        'Returns DataSet
        Public Function ExecuteSelectCommand(ByVal command As DBSelectCommand, _
                    ByVal exceptions As ExceptionCollection) As DataSet

            ' Returns a new DataSet filled by the command. XML sources are read by XmlService and
            ' never join a transaction. Other providers use the shared object inside a local
            ' transaction and a fresh service otherwise. A select is never committed or rolled
            ' back here, even inside a distributed transaction, because its service is not held.
            If CommonService.Evaluation Then
                If CommonService.HasExpired = True Then
                    Throw New ApplicationException("The evaluation copy has expired.")
                End If
            End If

            ' The DataSet is built before the Try, so even an exception while setting the name
            ' leaves a DataSet for the outer Catch to return.
            Dim ds As New DataSet
            Dim ret As Boolean = False


            Try
                ' DataSetName comes from command.Name when that is non-empty. A Nothing name gives
                ' "NewDataSet", and an empty name leaves the name a new DataSet already has, which
                ' is also "NewDataSet".
                If Not command.Name Is Nothing Then
                    ' Example: Name "Orders" sets DataSetName to Orders. Name "" keeps the default
                    ' NewDataSet. Name Nothing sets NewDataSet explicitly.
                    If command.Name <> "" Then
                        ds.DataSetName = command.Name
                    End If
                Else
                    ds.DataSetName = "NewDataSet"
                End If

                ' The evaluation copy caps every select at 10 rows. The cap is written into the
                ' caller's command object, so it stays on the command after this call.
                If CommonService.Evaluation = True Then
                    command.MaxRecords = 10
                End If

                ' XML is dispatched first and returns at once, so it never reaches the transaction
                ' branches below.
                Select Case command.ProviderType
                    Case EnumerationService.ProviderEnum.XML
                        Try
                            ' No XmlService instance is created here. Neither _isolationLevel nor
                            ' either transaction mode reaches the XML read.
                            ret = XmlService.ExecuteSelectCommand(command, ds, exceptions)
                            If ret = False Then
                                ' A failed XML read returns Nothing rather than the empty DataSet,
                                ' so callers can test the result for Nothing on this path.
                                Return Nothing
                            Else
                                Return ds
                            End If
                        Finally
                        End Try
                End Select

                ' Inside a local transaction the read goes through the same shared object as the
                ' transaction's writes, with UseTransaction forced True.
                If _localTransactionStarted = True Then
                    ' This inner Try returns Nothing on an exception, while the outer Catch
                    ' returns ds. Which one applies depends on whether the failure happened on the
                    ' local path.
                    Try
                        GlobalProvider = command.ProviderType
                        Select Case command.ProviderType
                            Case EnumerationService.ProviderEnum.XML
                                If GlobaOledbObject Is Nothing Then
                                    GlobaOledbObject = New OleDbService
                                    GlobaOledbObject.IsolationLevel = _isolationLevel
                                End If
                                command.UseTransaction = True
                                ret = GlobaOledbObject.GeterateLocalDataTable(command, ds, exceptions)
                            Case EnumerationService.ProviderEnum.OLEDB
                                If GlobaOledbObject Is Nothing Then
                                    GlobaOledbObject = New OleDbService
                                    GlobaOledbObject.IsolationLevel = _isolationLevel
                                End If
                                command.UseTransaction = True
                                ' The shared object is handed the new ds. Its Boolean result
                                ' decides below between returning ds and returning Nothing.
                                ret = GlobaOledbObject.GeterateLocalDataTable(command, ds, exceptions)
                            Case EnumerationService.ProviderEnum.ODBC
                                If GlobalOdbcObject Is Nothing Then
                                    GlobalOdbcObject = New OdbcService
                                    GlobalOdbcObject.IsolationLevel = _isolationLevel
                                End If
                                command.UseTransaction = True
                                ret = GlobalOdbcObject.GeterateLocalDataTable(command, ds, exceptions)
                            Case EnumerationService.ProviderEnum.SQLServer
                                If GlobalSqlObject Is Nothing Then
                                    GlobalSqlObject = New SqlServerService
                                    GlobalSqlObject.IsolationLevel = _isolationLevel
                                End If
                                command.UseTransaction = True
                                ret = GlobalSqlObject.GeterateLocalDataTable(command, ds, exceptions)
                            Case EnumerationService.ProviderEnum.ORACLE
                                If GlobaOracleObject Is Nothing Then
                                    GlobaOracleObject = New OracleService
                                    GlobaOracleObject.IsolationLevel = _isolationLevel
                                End If
                                command.UseTransaction = True
                                ret = GlobaOracleObject.GeterateLocalDataTable(command, ds, exceptions)
                        End Select

                    Catch ex As System.Exception
                        Dim service As ExceptionService = BuildException(ex, "ExecuteSelectCommand")
                        exceptions.Add(service)
                        service = Nothing
                        Return Nothing
                    End Try

                    ' A provider failure gives Nothing; the details are in exceptions.
                    If ret = True Then Return ds Else Return Nothing

                End If

                ' Outside a local transaction. A provider type with no case here falls through and
                ' returns the DataSet unfilled, with nothing added to exceptions.
                Select Case command.ProviderType
                    ' Each case below builds a fresh service with the current isolation level,
                    ' leaves UseTransaction as the caller set it, and drops the service in
                    ' Finally.
                    Case EnumerationService.ProviderEnum.SQLServer
                        Dim service As New SqlServerService
                        service.IsolationLevel = _isolationLevel
                        Try
                            ' GeterateDataTable receives the new ds. A False result returns
                            ' Nothing at once, and the Finally still clears the local.
                            ret = service.GeterateDataTable(command, ds, exceptions)
                            If ret = False Then Return Nothing
                        Finally
                            service = Nothing
                        End Try
                    Case EnumerationService.ProviderEnum.OLEDB
                        Dim service As New OleDbService
                        service.IsolationLevel = _isolationLevel
                        Try
                            ret = service.GeterateDataTable(command, ds, exceptions)
                            If ret = False Then Return Nothing
                        Finally
                            service = Nothing
                        End Try
                    Case EnumerationService.ProviderEnum.ORACLE
                        Dim service As New OracleService
                        service.IsolationLevel = _isolationLevel
                        Try
                            ret = service.GeterateDataTable(command, ds, exceptions)
                            If ret = False Then Return Nothing
                        Finally
                            service = Nothing
                        End Try
                    Case EnumerationService.ProviderEnum.ODBC
                        Dim service As New OdbcService
                        service.IsolationLevel = _isolationLevel
                        Try
                            ret = service.GeterateDataTable(command, ds, exceptions)
                            If ret = False Then Return Nothing
                        Finally
                            service = Nothing
                        End Try
                End Select
                ' Reached after a successful fill, or when ProviderType matched none of the cases.
                Return ds
            Catch ex As System.Exception
                ' A caught exception still returns the DataSet, possibly partly filled. A
                ' non-Nothing result does not by itself mean success; check exceptions.
                Dim service As ExceptionService = BuildException(ex, "ExecuteSelectCommand")
                exceptions.Add(service)
                service = Nothing
                Return ds
            Finally
                ' The return value is fixed before Finally runs, so clearing the local here does
                ' not change what the caller receives.
                If ds Is Nothing = False Then
                    'Return always the dataset
                    ds = Nothing
                End If
            End Try

        End Function
#End Region

#Region "Returns Boolean"
        'Returns Boolean filling the DataSet
        Public Function ExecuteSelectCommand(ByVal command As DBSelectCommand, _
                    ByVal ds As DataSet, ByVal exceptions As ExceptionCollection) As Boolean

            ' Fills the caller's DataSet and reports success. Unlike the overload that returns a
            ' DataSet, this one does not apply the evaluation row cap.
            If CommonService.Evaluation Then
                If CommonService.HasExpired = True Then
                    Throw New ApplicationException("The evaluation copy has expired.")
                End If
            End If

            ' ret is read only on the XML and local paths. The non-local path returns False
            ' directly from a failing case, or falls through to True.
            Dim ret As Boolean = False

            Try
                ' ds must not be Nothing. Setting DataSetName on it would throw, and the catch
                ' would return False.
                If Not command.Name Is Nothing Then
                    If command.Name <> "" Then
                        ' Example: Name "Stock" renames the caller's DataSet to Stock before any
                        ' rows are added, so the caller sees the new name even if the fill then
                        ' fails.
                        ds.DataSetName = command.Name
                    End If
                Else
                    ds.DataSetName = "NewDataSet"
                End If

                Select Case command.ProviderType

                    Case EnumerationService.ProviderEnum.XML
                        Try
                            ' The XML result is returned unchanged. Transaction state is not
                            ' consulted for XML.
                            ret = XmlService.ExecuteSelectCommand(command, ds, exceptions)
                            If ret = False Then
                                Return False
                            Else
                                Return True
                            End If
                        Finally
                        End Try
                End Select

                ' Inside a local transaction the read goes through the shared object for its
                ' provider, with UseTransaction forced True.
                If _localTransactionStarted = True Then
                    ' An exception here returns False at once, without reaching the outer Catch.
                    Try
                        GlobalProvider = command.ProviderType
                        Select Case command.ProviderType
                            Case EnumerationService.ProviderEnum.OLEDB
                                If GlobaOledbObject Is Nothing Then
                                    GlobaOledbObject = New OleDbService
                                    GlobaOledbObject.IsolationLevel = _isolationLevel
                                End If
                                command.UseTransaction = True
                                ' The caller's DataSet is handed to the shared object, so whatever
                                ' it adds stays in ds after this returns, even when ret is False.
                                ret = GlobaOledbObject.GeterateLocalDataTable(command, ds, exceptions)
                            Case EnumerationService.ProviderEnum.ODBC
                                If GlobalOdbcObject Is Nothing Then
                                    GlobalOdbcObject = New OdbcService
                                    GlobalOdbcObject.IsolationLevel = _isolationLevel
                                End If
                                command.UseTransaction = True
                                ret = GlobalOdbcObject.GeterateLocalDataTable(command, ds, exceptions)
                            Case EnumerationService.ProviderEnum.SQLServer
                                If GlobalSqlObject Is Nothing Then
                                    GlobalSqlObject = New SqlServerService
                                    GlobalSqlObject.IsolationLevel = _isolationLevel
                                End If
                                command.UseTransaction = True
                                ret = GlobalSqlObject.GeterateLocalDataTable(command, ds, exceptions)
                            Case EnumerationService.ProviderEnum.ORACLE
                                If GlobaOracleObject Is Nothing Then
                                    GlobaOracleObject = New OracleService
                                    GlobaOracleObject.IsolationLevel = _isolationLevel
                                End If
                                command.UseTransaction = True
                                ret = GlobaOracleObject.GeterateLocalDataTable(command, ds, exceptions)
                        End Select

                    Catch ex As System.Exception
                        Dim service As ExceptionService = BuildException(ex, "ExecuteSelectCommand")
                        exceptions.Add(service)
                        service = Nothing
                        Return False
                    End Try

                    ' ret is returned as the shared object gave it. A provider type with no case
                    ' returns the initial False.
                    Return ret

                End If

                Select Case command.ProviderType
                    Case EnumerationService.ProviderEnum.SQLServer
                        Dim service As New SqlServerService
                        service.IsolationLevel = _isolationLevel
                        Try
                            ' The caller's ds is filled in place, and a False result returns False
                            ' at once.
                            ret = service.GeterateDataTable(command, ds, exceptions)
                            If ret = False Then Return False
                        Finally
                            service = Nothing
                        End Try
                    Case EnumerationService.ProviderEnum.OLEDB
                        Dim service As New OleDbService
                        service.IsolationLevel = _isolationLevel
                        Try
                            ret = service.GeterateDataTable(command, ds, exceptions)
                            If ret = False Then Return False
                        Finally
                            service = Nothing
                        End Try
                    Case EnumerationService.ProviderEnum.ORACLE
                        Dim service As New OracleService
                        service.IsolationLevel = _isolationLevel
                        Try
                            ret = service.GeterateDataTable(command, ds, exceptions)
                            If ret = False Then Return False
                        Finally
                            service = Nothing
                        End Try
                    Case EnumerationService.ProviderEnum.ODBC
                        Dim service As New OdbcService
                        service.IsolationLevel = _isolationLevel
                        Try
                            ret = service.GeterateDataTable(command, ds, exceptions)
                            If ret = False Then Return False
                        Finally
                            service = Nothing
                        End Try
                End Select
                ' Also reached when ProviderType matched none of the cases. ds has then at most
                ' been renamed, and True is still returned.
                Return True
            Catch ex As System.Exception
                Dim service As ExceptionService = BuildException(ex, "ExecuteSelectCommand")
                exceptions.Add(service)
                service = Nothing
                Return False
            Finally
                ' Clears only the local copy of the reference. The caller's DataSet keeps the rows
                ' filled here.
                If ds Is Nothing = False Then
                    'Return always the dataset
                    ds = Nothing
                End If
            End Try

        End Function
#End Region

#End Region

#Region "ExecuteSCALARCommand"
        ''' <summary>
        ''' Returns a single value. Inside a local transaction it comes from the shared object;
        ''' otherwise it comes from a new service and nothing is committed. On failure the result is
        ''' Nothing unless a value had already been read.
        ''' </summary>
        Public Function ExecuteScalarCommand(ByVal command As DBScalarCommand, _
                    ByVal exceptions As ExceptionCollection) As Object

            If CommonService.Evaluation Then
                If CommonService.HasExpired = True Then
                    Throw New ApplicationException("The evaluation copy has expired.")
                End If
            End If

            ' value starts as Nothing. Any path that never assigns it, including an unmatched
            ' provider type, therefore returns Nothing.
            Dim value As Object = Nothing

            Try
                ' Inside a local transaction the scalar runs through the shared object for its
                ' provider, with UseTransaction forced True. It uses the same object as the
                ' transaction's writes.
                If _localTransactionStarted = True Then
                    Try
                        ' Because the provider is recorded here, a scalar read can be what decides
                        ' which shared object CommitTransaction later acts on.
                        GlobalProvider = command.ProviderType
                        Select Case command.ProviderType
                            Case EnumerationService.ProviderEnum.OLEDB
                                If GlobaOledbObject Is Nothing Then
                                    GlobaOledbObject = New OleDbService
                                    GlobaOledbObject.IsolationLevel = _isolationLevel
                                End If
                                command.UseTransaction = True
                                value = GlobaOledbObject.ExecuteLocalScalarCommand(command, exceptions)
                            Case EnumerationService.ProviderEnum.ODBC
                                If GlobalOdbcObject Is Nothing Then
                                    GlobalOdbcObject = New OdbcService
                                    GlobalOdbcObject.IsolationLevel = _isolationLevel
                                End If
                                command.UseTransaction = True
                                value = GlobalOdbcObject.ExecuteLocalScalarCommand(command, exceptions)
                            Case EnumerationService.ProviderEnum.SQLServer
                                If GlobalSqlObject Is Nothing Then
                                    GlobalSqlObject = New SqlServerService
                                    GlobalSqlObject.IsolationLevel = _isolationLevel
                                End If
                                command.UseTransaction = True
                                value = GlobalSqlObject.ExecuteLocalScalarCommand(command, exceptions)
                            Case EnumerationService.ProviderEnum.ORACLE
                                If GlobaOracleObject Is Nothing Then
                                    GlobaOracleObject = New OracleService
                                    GlobaOracleObject.IsolationLevel = _isolationLevel
                                End If
                                command.UseTransaction = True
                                value = GlobaOracleObject.ExecuteLocalScalarCommand(command, exceptions)
                        End Select

                    Catch ex As System.Exception
                        ' The inner Catch returns Nothing, while the outer Catch returns whatever
                        ' value holds. On this path value is still Nothing when the call throws.
                        Dim service As ExceptionService = BuildException(ex, "ExecuteScalarCommand")
                        exceptions.Add(service)
                        service = Nothing
                        Return Nothing
                    End Try

                    ' Returned as the shared object gave it. An unmatched provider type returns
                    ' Nothing with nothing added to exceptions.
                    Return value

                End If

                ' A provider type with no case returns Nothing with nothing added to exceptions,
                ' which looks the same as a Nothing result from a provider.
                Select Case command.ProviderType
                    ' Outside a local transaction a new service runs the scalar. A distributed
                    ' transaction neither forces UseTransaction here nor holds this service.
                    Case EnumerationService.ProviderEnum.SQLServer
                        Dim service As New SqlServerService
                        service.IsolationLevel = _isolationLevel
                        Try
                            ' Whatever the service returns, including Nothing for a failure it
                            ' reported, is passed back unchanged.
                            value = service.ExecuteScalarCommand(command, exceptions)
                        Finally
                            service = Nothing
                        End Try
                    Case EnumerationService.ProviderEnum.OLEDB
                        Dim service As New OleDbService
                        service.IsolationLevel = _isolationLevel
                        Try
                            value = service.ExecuteScalarCommand(command, exceptions)
                        Finally
                            service = Nothing
                        End Try
                    Case EnumerationService.ProviderEnum.ORACLE
                        Dim service As New OracleService
                        service.IsolationLevel = _isolationLevel
                        Try
                            value = service.ExecuteScalarCommand(command, exceptions)
                        Finally
                            service = Nothing
                        End Try
                    Case EnumerationService.ProviderEnum.ODBC
                        Dim service As New OdbcService
                        service.IsolationLevel = _isolationLevel
                        Try
                            value = service.ExecuteScalarCommand(command, exceptions)
                        Finally
                            service = Nothing
                        End Try
                End Select
                Return value
            Catch ex As System.Exception
                Dim service As ExceptionService = BuildException(ex, "ExecuteScalarCommand")
                exceptions.Add(service)
                service = Nothing
                ' Reached only if something outside the provider call threw. value is whatever had
                ' been assigned before that.
                Return value
            Finally
                ' The return value is already fixed, so clearing the local here does not change
                ' it.
                If value Is Nothing = False Then
                    value = Nothing
                End If
            End Try

        End Function
#End Region

#Region "Reader"
        ''' <summary>
        ''' Readers are opened by a fresh service on every call. They ignore both transaction modes
        ''' and _isolationLevel. The service's result is passed back unchanged as Object.
        ''' </summary>
        Public Function ExecuteReader(ByVal command As DBSelectCommand, _
                ByVal exceptions As ExceptionCollection) As Object

            If CommonService.Evaluation Then
                If CommonService.HasExpired = True Then
                    Throw New ApplicationException("The evaluation copy has expired.")
                End If
            End If

            Dim reader As Object = Nothing

            Try
                ' Only the four database providers have cases. XML or any other type returns
                ' Nothing with no entry in exceptions.
                Select Case command.ProviderType
                    Case EnumerationService.ProviderEnum.SQLServer
                        Dim service As New SqlServerService
                        Try
                            ' The service reference is cleared in Finally right after the call,
                            ' but the returned reader is not closed here. Closing it is left to
                            ' the caller.
                            reader = service.ExecuteReader(command, exceptions)
                        Finally
                            service = Nothing
                        End Try
                    Case EnumerationService.ProviderEnum.OLEDB
                        Dim service As New OleDbService
                        Try
                            reader = service.ExecuteReader(command, exceptions)
                        Finally
                            service = Nothing
                        End Try
                    Case EnumerationService.ProviderEnum.ORACLE
                        Dim service As New OracleService
                        Try
                            reader = service.ExecuteReader(command, exceptions)
                        Finally
                            service = Nothing
                        End Try
                    Case EnumerationService.ProviderEnum.ODBC
                        Dim service As New OdbcService
                        Try
                            reader = service.ExecuteReader(command, exceptions)
                        Finally
                            service = Nothing
                        End Try
                End Select
                Return reader
            Catch ex As System.Exception
                Dim service As ExceptionService = BuildException(ex, "ExecuteReader")
                exceptions.Add(service)
                service = Nothing
                ' An exception returns Nothing. A Nothing result can therefore mean a reported
                ' failure or an unmatched provider type.
                Return Nothing
            Finally

            End Try

        End Function
#End Region

#Region "ExecuteACTIONCommand"

        ''' <summary>
        ''' Same flow as ExecuteDTSCommand for one action command: the shared object inside a local
        ''' transaction, a held service inside a distributed one, and commit or rollback on return
        ''' otherwise.
        ''' </summary>
        Public Function ExecuteActionCommand(ByVal command As DBActionCommand, _
                    ByVal exceptions As ExceptionCollection) As Boolean

            If CommonService.Evaluation Then
                If CommonService.HasExpired = True Then
                    Throw New ApplicationException("The evaluation copy has expired.")
                End If
            End If

            ' ret carries the result outside a local transaction and executed carries it inside
            ' one, as in ExecuteDTSCommand.
            Dim ret As Boolean, executed As Boolean = False

            ' Inside a local transaction the command joins the shared object for its provider, and
            ' nothing is committed here.
            If _localTransactionStarted = True Then
                Try
                    ' Overwritten on every command. In a local transaction that used SQL Server
                    ' and then Oracle, GlobalProvider ends as ORACLE.
                    GlobalProvider = command.ProviderType
                    Select Case command.ProviderType
                        Case EnumerationService.ProviderEnum.OLEDB
                            If GlobaOledbObject Is Nothing Then
                                GlobaOledbObject = New OleDbService
                                GlobaOledbObject.IsolationLevel = _isolationLevel
                            End If
                            command.UseTransaction = True
                            ' Unlike the transfer commands, action commands never copy
                            ' FailedRecords back.
                            executed = GlobaOledbObject.ExecuteLocalActionCommand(command, exceptions)
                        Case EnumerationService.ProviderEnum.ODBC
                            If GlobalOdbcObject Is Nothing Then
                                GlobalOdbcObject = New OdbcService
                                GlobalOdbcObject.IsolationLevel = _isolationLevel
                            End If
                            command.UseTransaction = True
                            executed = GlobalOdbcObject.ExecuteLocalActionCommand(command, exceptions)
                        Case EnumerationService.ProviderEnum.SQLServer
                            If GlobalSqlObject Is Nothing Then
                                GlobalSqlObject = New SqlServerService
                                GlobalSqlObject.IsolationLevel = _isolationLevel
                            End If
                            command.UseTransaction = True
                            executed = GlobalSqlObject.ExecuteLocalActionCommand(command, exceptions)
                        Case EnumerationService.ProviderEnum.ORACLE
                            If GlobaOracleObject Is Nothing Then
                                GlobaOracleObject = New OracleService
                                GlobaOracleObject.IsolationLevel = _isolationLevel
                            End If
                            command.UseTransaction = True
                            executed = GlobaOracleObject.ExecuteLocalActionCommand(command, exceptions)
                    End Select

                Catch ex As System.Exception
                    ' The shared transaction is left open, and the caller decides whether to
                    ' commit or roll back after this False.
                    Dim service As ExceptionService = BuildException(ex, "ExecuteActionCommand")
                    exceptions.Add(service)
                    service = Nothing
                    Return False
                End Try
                Return executed
            End If

            ' Outside a local transaction, each case builds a fresh service and settles, holds or
            ' closes it by the same rules as ExecuteDTSCommand.
            Select Case command.ProviderType
                Case EnumerationService.ProviderEnum.SQLServer
                    Dim service As New SqlServerService
                    service.IsolationLevel = _isolationLevel
                    Try
                        If _globalTransactionStarted = True Then
                            command.UseTransaction = True
                        End If
                        ret = service.ExecuteActionCommand(command, exceptions)
                        ' The result follows the transaction outcome when the service opened one;
                        ' ret counts only when it did not.
                        If service.InTransaction = True Then
                            If _globalTransactionStarted = False Then
                                'In case global transaction is not running
                                If service.TrasactionFailed = False Then
                                    service.Transaction.Commit()
                                    Return True
                                Else
                                    service.Transaction.Rollback()
                                    Return False
                                End If
                            Else
                                ' Held with its connection open until the distributed transaction
                                ' ends.
                                _globalTransactionObjects.Add(service)
                            End If
                        Else
                            If ret = True Then
                                Return True
                            Else
                                Return False
                            End If
                        End If
                    Catch ex As System.Exception
                        Dim errorService As ExceptionService = BuildException(ex, "ExecuteActionCommand")
                        exceptions.Add(errorService)
                        errorService = Nothing
                        Return False
                    Finally
                        If _globalTransactionStarted = False Then
                            If service.InTransaction = True Then
                                If service.Command.Connection.State = ConnectionState.Open Then
                                    service.Command.Connection.Close()
                                End If
                                service.Command = Nothing
                            End If
                        End If
                        service = Nothing
                    End Try

                Case EnumerationService.ProviderEnum.OLEDB
                    Dim service As New OleDbService
                    service.IsolationLevel = _isolationLevel
                    Try
                        If _globalTransactionStarted = True Then
                            command.UseTransaction = True
                        End If
                        ret = service.ExecuteActionCommand(command, exceptions)
                        If service.InTransaction = True Then
                            If _globalTransactionStarted = False Then
                                'In case global transaction is not running
                                If service.TrasactionFailed = False Then
                                    service.Transaction.Commit()
                                    Return True
                                Else
                                    service.Transaction.Rollback()
                                    Return False
                                End If
                            Else
                                _globalTransactionObjects.Add(service)
                            End If
                        Else
                            If ret = True Then
                                Return True
                            Else
                                Return False
                            End If
                        End If
                    Catch ex As System.Exception
                        Dim errorService As ExceptionService = BuildException(ex, "ExecuteActionCommand")
                        exceptions.Add(errorService)
                        errorService = Nothing
                        Return False
                    Finally
                        If _globalTransactionStarted = False Then
                            If service.InTransaction = True Then
                                If service.Command.Connection.State = ConnectionState.Open Then
                                    service.Command.Connection.Close()
                                End If
                                service.Command = Nothing
                            End If
                        End If
                        service = Nothing
                    End Try

                Case EnumerationService.ProviderEnum.ORACLE
                    Dim service As New OracleService
                    service.IsolationLevel = _isolationLevel
                    Try
                        If _globalTransactionStarted = True Then
                            command.UseTransaction = True
                        End If
                        ret = service.ExecuteActionCommand(command, exceptions)
                        If service.InTransaction = True Then
                            If _globalTransactionStarted = False Then
                                'In case global transaction is not running
                                If service.TrasactionFailed = False Then
                                    service.Transaction.Commit()
                                    Return True
                                Else
                                    service.Transaction.Rollback()
                                    Return False
                                End If
                            Else
                                _globalTransactionObjects.Add(service)
                            End If
                        Else
                            If ret = True Then
                                Return True
                            Else
                                Return False
                            End If
                        End If
                    Catch ex As System.Exception
                        Dim errorService As ExceptionService = BuildException(ex, "ExecuteActionCommand")
                        exceptions.Add(errorService)
                        errorService = Nothing
                        Return False
                    Finally
                        If _globalTransactionStarted = False Then
                            If service.InTransaction = True Then
                                If service.Command.Connection.State = ConnectionState.Open Then
                                    service.Command.Connection.Close()
                                End If
                                service.Command = Nothing
                            End If
                        End If
                        service = Nothing
                    End Try

                Case EnumerationService.ProviderEnum.ODBC
                    Dim service As New OdbcService
                    service.IsolationLevel = _isolationLevel
                    Try
                        If _globalTransactionStarted = True Then
                            command.UseTransaction = True
                        End If
                        ret = service.ExecuteActionCommand(command, exceptions)
                        If service.InTransaction = True Then
                            If _globalTransactionStarted = False Then
                                'In case global transaction is not running
                                If service.TrasactionFailed = False Then
                                    service.Transaction.Commit()
                                    Return True
                                Else
                                    service.Transaction.Rollback()
                                    Return False
                                End If
                            Else
                                _globalTransactionObjects.Add(service)
                            End If
                        Else
                            If ret = True Then
                                Return True
                            Else
                                Return False
                            End If
                        End If
                    Catch ex As System.Exception
                        Dim errorService As ExceptionService = BuildException(ex, "ExecuteActionCommand")
                        exceptions.Add(errorService)
                        errorService = Nothing
                        Return False
                    Finally
                        If _globalTransactionStarted = False Then
                            If service.InTransaction = True Then
                                If service.Command.Connection.State = ConnectionState.Open Then
                                    service.Command.Connection.Close()
                                End If
                                service.Command = Nothing
                            End If
                        End If
                        service = Nothing
                    End Try

            End Select
            ' Reached when no case matched or when the service was held for a distributed
            ' transaction.
            Return ret

        End Function
#End Region

#Region "UpdateCommand Variants"

#Region "DataSet"
        'DataSet
        Public Function ExecuteUpdateCommand(ByVal command As DBSelectCommand, _
                    ByVal ds As DataSet, ByVal exceptions As ExceptionCollection) As Boolean

            If CommonService.Evaluation Then
                If CommonService.HasExpired = True Then
                    Throw New ApplicationException("The evaluation copy has expired.")
                End If
            End If

            ' Writes the changes in ds back through the provider. XML sources are written by
            ' XmlService before the transaction checks, and that result is kept in executed.
            Dim ret As Boolean, executed As Boolean = False

            ' XML never joins a transaction.
            If command.ProviderType = EnumerationService.ProviderEnum.XML Then
                Try
                    ' The XML write result goes into both ret and executed. Outside a local
                    ' transaction ret is what the method later returns, because the provider
                    ' switch below has no XML case.
                    ret = XmlService.ExecuteUpdateCommand(command, ds, exceptions)
                    If ret = True Then
                        executed = True
                    Else
                        executed = False
                    End If
                Catch ex As System.Exception
                    Dim service As ExceptionService = BuildException(ex, "ExecuteUpdateCommand")
                    exceptions.Add(service)
                    service = Nothing
                    ' An exception during the XML write returns False before either transaction
                    ' branch is reached.
                    Return False
                Finally
                End Try
            End If

            ' The provider switch below has no XML case, so inside a local transaction an XML
            ' update returns the result stored in executed above.
            If _localTransactionStarted = True Then
                ' As in the other command methods, this Try covers the whole local path and
                ' reports any exception as False.
                Try
                    GlobalProvider = command.ProviderType
                    Select Case command.ProviderType
                        Case EnumerationService.ProviderEnum.OLEDB
                            If GlobaOledbObject Is Nothing Then
                                GlobaOledbObject = New OleDbService
                                GlobaOledbObject.IsolationLevel = _isolationLevel
                            End If
                            command.UseTransaction = True
                            ' UpdateLocalDataTable receives the caller's ds with the command.
                            ' Nothing is committed until CommitTransaction.
                            executed = GlobaOledbObject.UpdateLocalDataTable(command, ds, exceptions)
                        Case EnumerationService.ProviderEnum.ODBC
                            If GlobalOdbcObject Is Nothing Then
                                GlobalOdbcObject = New OdbcService
                                GlobalOdbcObject.IsolationLevel = _isolationLevel
                            End If
                            command.UseTransaction = True
                            executed = GlobalOdbcObject.UpdateLocalDataTable(command, ds, exceptions)
                        Case EnumerationService.ProviderEnum.SQLServer
                            If GlobalSqlObject Is Nothing Then
                                GlobalSqlObject = New SqlServerService
                                GlobalSqlObject.IsolationLevel = _isolationLevel
                            End If
                            command.UseTransaction = True
                            executed = GlobalSqlObject.UpdateLocalDataTable(command, ds, exceptions)
                        Case EnumerationService.ProviderEnum.ORACLE
                            If GlobaOracleObject Is Nothing Then
                                GlobaOracleObject = New OracleService
                                GlobaOracleObject.IsolationLevel = _isolationLevel
                            End If
                            command.UseTransaction = True
                            executed = GlobaOracleObject.UpdateLocalDataTable(command, ds, exceptions)
                    End Select

                Catch ex As System.Exception
                    Dim service As ExceptionService = BuildException(ex, "ExecuteUpdateCommand")
                    exceptions.Add(service)
                    service = Nothing
                    Return False
                End Try
                Return executed
            End If

            ' Outside a local transaction there is a fresh service per call, settled, held or
            ' closed as in ExecuteActionCommand.
            Select Case command.ProviderType
                Case EnumerationService.ProviderEnum.SQLServer
                    Dim service As New SqlServerService
                    service.IsolationLevel = _isolationLevel
                    Try
                        If _globalTransactionStarted = True Then
                            command.UseTransaction = True
                        End If
                        ' UpdateDataTable receives the caller's ds. Whether it opened a
                        ' transaction is read back through InTransaction.
                        ret = service.UpdateDataTable(command, ds, exceptions)

                        If service.InTransaction = True Then
                            If _globalTransactionStarted = False Then
                                'In case global transaction is not running
                                If service.TrasactionFailed = False Then
                                    service.Transaction.Commit()
                                    Return True
                                Else
                                    service.Transaction.Rollback()
                                    Return False
                                End If
                            Else
                                ' In distributed mode the service is held, and the changes it
                                ' wrote stay uncommitted in its transaction until
                                ' CommitDistributedTransaction.
                                _globalTransactionObjects.Add(service)
                            End If
                        Else
                            If ret = True Then
                                Return True
                            Else
                                Return False
                            End If
                        End If

                    Catch ex As System.Exception
                        Dim errorService As ExceptionService = BuildException(ex, "ExecuteUpdateCommand")
                        exceptions.Add(errorService)
                        errorService = Nothing
                        Return False
                    Finally
                        If _globalTransactionStarted = False Then
                            If service.InTransaction = True Then
                                If service.Command.Connection.State = ConnectionState.Open Then
                                    service.Command.Connection.Close()
                                End If
                                service.Command = Nothing
                            End If
                        End If
                        service = Nothing
                    End Try

                Case EnumerationService.ProviderEnum.OLEDB
                    Dim service As New OleDbService
                    service.IsolationLevel = _isolationLevel
                    Try
                        If _globalTransactionStarted = True Then
                            command.UseTransaction = True
                        End If
                        ret = service.UpdateDataTable(command, ds, exceptions)

                        If service.InTransaction = True Then
                            If _globalTransactionStarted = False Then
                                'In case global transaction is not running
                                If service.TrasactionFailed = False Then
                                    service.Transaction.Commit()
                                    Return True
                                Else
                                    service.Transaction.Rollback()
                                    Return False
                                End If
                            Else
                                _globalTransactionObjects.Add(service)
                            End If
                        Else
                            If ret = True Then
                                Return True
                            Else
                                Return False
                            End If
                        End If

                    Catch ex As System.Exception
                        ' Entries from this OLE DB case, and from the Oracle and ODBC cases below,
                        ' carry the label ExecuteSelectPackage. The SQL Server case uses
                        ' ExecuteUpdateCommand.
                        Dim errorService As ExceptionService = BuildException(ex, "ExecuteSelectPackage")
                        exceptions.Add(errorService)
                        errorService = Nothing
                        Return False
                    Finally
                        If _globalTransactionStarted = False Then
                            If service.InTransaction = True Then
                                If service.Command.Connection.State = ConnectionState.Open Then
                                    service.Command.Connection.Close()
                                End If
                                service.Command = Nothing
                            End If
                        End If
                        service = Nothing
                    End Try

                Case EnumerationService.ProviderEnum.ORACLE
                    Dim service As New OracleService
                    service.IsolationLevel = _isolationLevel
                    Try
                        If _globalTransactionStarted = True Then
                            command.UseTransaction = True
                        End If
                        ret = service.UpdateDataTable(command, ds, exceptions)

                        If service.InTransaction = True Then
                            If _globalTransactionStarted = False Then
                                'In case global transaction is not running
                                If service.TrasactionFailed = False Then
                                    service.Transaction.Commit()
                                    Return True
                                Else
                                    service.Transaction.Rollback()
                                    Return False
                                End If
                            Else
                                _globalTransactionObjects.Add(service)
                            End If
                        Else
                            If ret = True Then
                                Return True
                            Else
                                Return False
                            End If
                        End If

                    Catch ex As System.Exception
                        Dim errorService As ExceptionService = BuildException(ex, "ExecuteSelectPackage")
                        exceptions.Add(errorService)
                        errorService = Nothing
                        Return False
                    Finally
                        If _globalTransactionStarted = False Then
                            If service.InTransaction = True Then
                                If service.Command.Connection.State = ConnectionState.Open Then
                                    service.Command.Connection.Close()
                                End If
                                service.Command = Nothing
                            End If
                        End If
                        service = Nothing
                    End Try

                Case EnumerationService.ProviderEnum.ODBC
                    Dim service As New OdbcService
                    service.IsolationLevel = _isolationLevel
                    Try
                        If _globalTransactionStarted = True Then
                            command.UseTransaction = True
                        End If
                        ret = service.UpdateDataTable(command, ds, exceptions)

                        If service.InTransaction = True Then
                            If _globalTransactionStarted = False Then
                                'In case global transaction is not running
                                If service.TrasactionFailed = False Then
                                    service.Transaction.Commit()
                                    Return True
                                Else
                                    service.Transaction.Rollback()
                                    Return False
                                End If
                            Else
                                _globalTransactionObjects.Add(service)
                            End If
                        Else
                            If ret = True Then
                                Return True
                            Else
                                Return False
                            End If
                        End If

                    Catch ex As System.Exception
                        Dim errorService As ExceptionService = BuildException(ex, "ExecuteSelectPackage")
                        exceptions.Add(errorService)
                        errorService = Nothing
                        Return False
                    Finally
                        If _globalTransactionStarted = False Then
                            If service.InTransaction = True Then
                                If service.Command.Connection.State = ConnectionState.Open Then
                                    service.Command.Connection.Close()
                                End If
                                service.Command = Nothing
                            End If
                        End If
                        service = Nothing
                    End Try

            End Select
            ' Reached when no case matched, which includes XML outside a local transaction, or
            ' when a distributed transaction held the service.
            Return ret

        End Function
#End Region

#Region "DATATABLE"
        ''' <summary>
        ''' Same flow as the DataSet overload, with a single table handed to the provider instead of
        ''' a whole DataSet.
        ''' </summary>
        Public Function ExecuteUpdateCommand(ByVal command As DBSelectCommand, _
                    ByVal dt As DataTable, ByVal exceptions As ExceptionCollection) As Boolean

            If CommonService.Evaluation Then
                If CommonService.HasExpired = True Then
                    Throw New ApplicationException("The evaluation copy has expired.")
                End If
            End If

            Dim ret As Boolean, executed As Boolean = False

            If command.ProviderType = EnumerationService.ProviderEnum.XML Then
                Try
                    ' XmlService receives the single table. Its result is kept in executed and ret
                    ' exactly as in the DataSet overload.
                    ret = XmlService.ExecuteUpdateCommand(command, dt, exceptions)
                    If ret = True Then
                        executed = True
                    Else
                        executed = False
                    End If
                Catch ex As System.Exception
                    Dim service As ExceptionService = BuildException(ex, "ExecuteUpdateCommand")
                    exceptions.Add(service)
                    service = Nothing
                    Return False
                Finally
                End Try
            End If

            ' Inside a local transaction the table goes to the shared object's
            ' UpdateLocalDataTable overload that takes a DataTable.
            If _localTransactionStarted = True Then
                Try
                    GlobalProvider = command.ProviderType
                    Select Case command.ProviderType
                        Case EnumerationService.ProviderEnum.OLEDB
                            If GlobaOledbObject Is Nothing Then
                                GlobaOledbObject = New OleDbService
                                GlobaOledbObject.IsolationLevel = _isolationLevel
                            End If
                            command.UseTransaction = True
                            executed = GlobaOledbObject.UpdateLocalDataTable(command, dt, exceptions)
                        Case EnumerationService.ProviderEnum.ODBC
                            If GlobalOdbcObject Is Nothing Then
                                GlobalOdbcObject = New OdbcService
                                GlobalOdbcObject.IsolationLevel = _isolationLevel
                            End If
                            command.UseTransaction = True
                            executed = GlobalOdbcObject.UpdateLocalDataTable(command, dt, exceptions)
                        Case EnumerationService.ProviderEnum.SQLServer
                            If GlobalSqlObject Is Nothing Then
                                GlobalSqlObject = New SqlServerService
                                GlobalSqlObject.IsolationLevel = _isolationLevel
                            End If
                            command.UseTransaction = True
                            executed = GlobalSqlObject.UpdateLocalDataTable(command, dt, exceptions)
                        Case EnumerationService.ProviderEnum.ORACLE
                            If GlobaOracleObject Is Nothing Then
                                GlobaOracleObject = New OracleService
                                GlobaOracleObject.IsolationLevel = _isolationLevel
                            End If
                            command.UseTransaction = True
                            executed = GlobaOracleObject.UpdateLocalDataTable(command, dt, exceptions)
                    End Select

                Catch ex As System.Exception
                    Dim service As ExceptionService = BuildException(ex, "ExecuteUpdateCommand")
                    exceptions.Add(service)
                    service = Nothing
                    Return False
                End Try
                Return executed
            End If

            ' Outside a local transaction the per-provider flow matches the DataSet overload, with
            ' dt in place of ds.
            Select Case command.ProviderType
                Case EnumerationService.ProviderEnum.SQLServer
                    Dim service As New SqlServerService
                    service.IsolationLevel = _isolationLevel
                    Try
                        If _globalTransactionStarted = True Then
                            command.UseTransaction = True
                        End If
                        ret = service.UpdateDataTable(command, dt, exceptions)

                        If service.InTransaction = True Then
                            If _globalTransactionStarted = False Then
                                'In case global transaction is not running
                                If service.TrasactionFailed = False Then
                                    service.Transaction.Commit()
                                    Return True
                                Else
                                    service.Transaction.Rollback()
                                    Return False
                                End If
                            Else
                                _globalTransactionObjects.Add(service)
                            End If
                        Else
                            If ret = True Then
                                Return True
                            Else
                                Return False
                            End If
                        End If

                    Catch ex As System.Exception
                        Dim errorService As ExceptionService = BuildException(ex, "ExecuteUpdateCommand")
                        exceptions.Add(errorService)
                        errorService = Nothing
                        Return False
                    Finally
                        If _globalTransactionStarted = False Then
                            If service.InTransaction = True Then
                                If service.Command.Connection.State = ConnectionState.Open Then
                                    service.Command.Connection.Close()
                                End If
                                service.Command = Nothing
                            End If
                        End If
                        service = Nothing
                    End Try

                Case EnumerationService.ProviderEnum.OLEDB
                    Dim service As New OleDbService
                    service.IsolationLevel = _isolationLevel
                    Try
                        If _globalTransactionStarted = True Then
                            command.UseTransaction = True
                        End If
                        ret = service.UpdateDataTable(command, dt, exceptions)

                        If service.InTransaction = True Then
                            If _globalTransactionStarted = False Then
                                'In case global transaction is not running
                                If service.TrasactionFailed = False Then
                                    service.Transaction.Commit()
                                    Return True
                                Else
                                    service.Transaction.Rollback()
                                    Return False
                                End If
                            Else
                                _globalTransactionObjects.Add(service)
                            End If
                        Else
                            If ret = True Then
                                Return True
                            Else
                                Return False
                            End If
                        End If

                    Catch ex As System.Exception
                        ' The OLE DB, Oracle and ODBC cases label their entries
                        ' ExecuteSelectPackage, as in the DataSet overload. The SQL Server case
                        ' uses ExecuteUpdateCommand.
                        Dim errorService As ExceptionService = BuildException(ex, "ExecuteSelectPackage")
                        exceptions.Add(errorService)
                        errorService = Nothing
                        Return False
                    Finally
                        If _globalTransactionStarted = False Then
                            If service.InTransaction = True Then
                                If service.Command.Connection.State = ConnectionState.Open Then
                                    service.Command.Connection.Close()
                                End If
                                service.Command = Nothing
                            End If
                        End If
                        service = Nothing
                    End Try

                Case EnumerationService.ProviderEnum.ORACLE
                    Dim service As New OracleService
                    service.IsolationLevel = _isolationLevel
                    Try
                        If _globalTransactionStarted = True Then
                            command.UseTransaction = True
                        End If
                        ret = service.UpdateDataTable(command, dt, exceptions)

                        If service.InTransaction = True Then
                            If _globalTransactionStarted = False Then
                                'In case global transaction is not running
                                If service.TrasactionFailed = False Then
                                    service.Transaction.Commit()
                                    Return True
                                Else
                                    service.Transaction.Rollback()
                                    Return False
                                End If
                            Else
                                _globalTransactionObjects.Add(service)
                            End If
                        Else
                            If ret = True Then
                                Return True
                            Else
                                Return False
                            End If
                        End If

                    Catch ex As System.Exception
                        Dim errorService As ExceptionService = BuildException(ex, "ExecuteSelectPackage")
                        exceptions.Add(errorService)
                        errorService = Nothing
                        Return False
                    Finally
                        If _globalTransactionStarted = False Then
                            If service.InTransaction = True Then
                                If service.Command.Connection.State = ConnectionState.Open Then
                                    service.Command.Connection.Close()
                                End If
                                service.Command = Nothing
                            End If
                        End If
                        service = Nothing
                    End Try

                Case EnumerationService.ProviderEnum.ODBC
                    Dim service As New OdbcService
                    service.IsolationLevel = _isolationLevel
                    Try
                        If _globalTransactionStarted = True Then
                            command.UseTransaction = True
                        End If
                        ret = service.UpdateDataTable(command, dt, exceptions)

                        If service.InTransaction = True Then
                            If _globalTransactionStarted = False Then
                                'In case global transaction is not running
                                If service.TrasactionFailed = False Then
                                    service.Transaction.Commit()
                                    Return True
                                Else
                                    service.Transaction.Rollback()
                                    Return False
                                End If
                            Else
                                _globalTransactionObjects.Add(service)
                            End If
                        Else
                            If ret = True Then
                                Return True
                            Else
                                Return False
                            End If
                        End If

                    Catch ex As System.Exception
                        Dim errorService As ExceptionService = BuildException(ex, "ExecuteSelectPackage")
                        exceptions.Add(errorService)
                        errorService = Nothing
                        Return False
                    Finally
                        If _globalTransactionStarted = False Then
                            If service.InTransaction = True Then
                                If service.Command.Connection.State = ConnectionState.Open Then
                                    service.Command.Connection.Close()
                                End If
                                service.Command = Nothing
                            End If
                        End If
                        service = Nothing
                    End Try

            End Select
            ' Reached for XML outside a local transaction, for an unmatched type, or when a
            ' service was held for a distributed transaction.
            Return ret

        End Function
#End Region
#End Region

#Region "ExecuteBATCHCommand"

        ''' <summary>
        ''' Same flow as ExecuteActionCommand, for a DBBatchCommand.
        ''' </summary>
        Public Function ExecuteBatchCommand(ByVal command As DBBatchCommand, _
                    ByVal exceptions As ExceptionCollection) As Boolean

            If CommonService.Evaluation Then
                If CommonService.HasExpired = True Then
                    Throw New ApplicationException("The evaluation copy has expired.")
                End If
            End If

            Dim ret As Boolean, executed As Boolean = False

            ' Inside a local transaction the batch runs through the shared object's
            ' ExecuteLocalBatchCommand, and the transaction is left open.
            If _localTransactionStarted = True Then
                Try

                    ' Recorded before the switch. Even a batch whose provider has no case still
                    ' changes which shared object CommitTransaction will act on.
                    GlobalProvider = command.ProviderType
                    Select Case command.ProviderType
                        Case EnumerationService.ProviderEnum.OLEDB
                            If GlobaOledbObject Is Nothing Then
                                GlobaOledbObject = New OleDbService
                                GlobaOledbObject.IsolationLevel = _isolationLevel
                            End If
                            command.UseTransaction = True
                            executed = GlobaOledbObject.ExecuteLocalBatchCommand(command, exceptions)
                        Case EnumerationService.ProviderEnum.ODBC
                            If GlobalOdbcObject Is Nothing Then
                                GlobalOdbcObject = New OdbcService
                                GlobalOdbcObject.IsolationLevel = _isolationLevel
                            End If
                            command.UseTransaction = True
                            executed = GlobalOdbcObject.ExecuteLocalBatchCommand(command, exceptions)
                        Case EnumerationService.ProviderEnum.SQLServer
                            If GlobalSqlObject Is Nothing Then
                                GlobalSqlObject = New SqlServerService
                                GlobalSqlObject.IsolationLevel = _isolationLevel
                            End If
                            command.UseTransaction = True
                            executed = GlobalSqlObject.ExecuteLocalBatchCommand(command, exceptions)
                        Case EnumerationService.ProviderEnum.ORACLE
                            If GlobaOracleObject Is Nothing Then
                                GlobaOracleObject = New OracleService
                                GlobaOracleObject.IsolationLevel = _isolationLevel
                            End If
                            command.UseTransaction = True
                            executed = GlobaOracleObject.ExecuteLocalBatchCommand(command, exceptions)
                    End Select

                Catch ex As System.Exception
                    ' This entry is labelled ExecuteBatchCommand, matching this method, and the
                    ' shared transaction stays open.
                    Dim service As ExceptionService = BuildException(ex, "ExecuteBatchCommand")
                    exceptions.Add(service)
                    service = Nothing
                    Return False
                End Try
                Return executed
            End If

            ' Outside a local transaction the batch is settled, held or closed as in
            ' ExecuteActionCommand.
            Select Case command.ProviderType
                Case EnumerationService.ProviderEnum.SQLServer
                    Dim service As New SqlServerService
                    service.IsolationLevel = _isolationLevel
                    Try
                        If _globalTransactionStarted = True Then
                            command.UseTransaction = True
                        End If
                        ' The whole batch is one provider call, so the single commit or rollback
                        ' below covers all the work the service did in its transaction for this
                        ' batch.
                        ret = service.ExecuteBatchCommand(command, exceptions)
                        If service.InTransaction = True Then
                            If _globalTransactionStarted = False Then
                                'In case global transaction is not running
                                If service.TrasactionFailed = False Then
                                    service.Transaction.Commit()
                                    Return True
                                Else
                                    service.Transaction.Rollback()
                                    Return False
                                End If
                            Else
                                _globalTransactionObjects.Add(service)
                            End If
                        Else
                            If ret = True Then
                                Return True
                            Else
                                Return False
                            End If
                        End If
                    Catch ex As System.Exception
                        ' Entries from every provider case here are labelled ExecuteActionCommand.
                        Dim errorService As ExceptionService = BuildException(ex, "ExecuteActionCommand")
                        exceptions.Add(errorService)
                        errorService = Nothing
                        Return False
                    Finally
                        If _globalTransactionStarted = False Then
                            If service.InTransaction = True Then
                                If service.Command.Connection.State = ConnectionState.Open Then
                                    service.Command.Connection.Close()
                                End If
                                service.Command = Nothing
                            End If
                        End If
                        service = Nothing
                    End Try

                Case EnumerationService.ProviderEnum.OLEDB
                    Dim service As New OleDbService
                    service.IsolationLevel = _isolationLevel
                    Try
                        If _globalTransactionStarted = True Then
                            command.UseTransaction = True
                        End If
                        ret = service.ExecuteBatchCommand(command, exceptions)
                        If service.InTransaction = True Then
                            If _globalTransactionStarted = False Then
                                'In case global transaction is not running
                                If service.TrasactionFailed = False Then
                                    service.Transaction.Commit()
                                    Return True
                                Else
                                    service.Transaction.Rollback()
                                    Return False
                                End If
                            Else
                                _globalTransactionObjects.Add(service)
                            End If
                        Else
                            If ret = True Then
                                Return True
                            Else
                                Return False
                            End If
                        End If
                    Catch ex As System.Exception
                        Dim errorService As ExceptionService = BuildException(ex, "ExecuteActionCommand")
                        exceptions.Add(errorService)
                        errorService = Nothing
                        Return False
                    Finally
                        If _globalTransactionStarted = False Then
                            If service.InTransaction = True Then
                                If service.Command.Connection.State = ConnectionState.Open Then
                                    service.Command.Connection.Close()
                                End If
                                service.Command = Nothing
                            End If
                        End If
                        service = Nothing
                    End Try

                Case EnumerationService.ProviderEnum.ORACLE
                    Dim service As New OracleService
                    service.IsolationLevel = _isolationLevel
                    Try
                        If _globalTransactionStarted = True Then
                            command.UseTransaction = True
                        End If
                        ret = service.ExecuteBatchCommand(command, exceptions)
                        If service.InTransaction = True Then
                            If _globalTransactionStarted = False Then
                                'In case global transaction is not running
                                If service.TrasactionFailed = False Then
                                    service.Transaction.Commit()
                                    Return True
                                Else
                                    service.Transaction.Rollback()
                                    Return False
                                End If
                            Else
                                _globalTransactionObjects.Add(service)
                            End If
                        Else
                            If ret = True Then
                                Return True
                            Else
                                Return False
                            End If
                        End If
                    Catch ex As System.Exception
                        Dim errorService As ExceptionService = BuildException(ex, "ExecuteActionCommand")
                        exceptions.Add(errorService)
                        errorService = Nothing
                        Return False
                    Finally
                        If _globalTransactionStarted = False Then
                            If service.InTransaction = True Then
                                If service.Command.Connection.State = ConnectionState.Open Then
                                    service.Command.Connection.Close()
                                End If
                                service.Command = Nothing
                            End If
                        End If
                        service = Nothing
                    End Try

                Case EnumerationService.ProviderEnum.ODBC
                    Dim service As New OdbcService
                    service.IsolationLevel = _isolationLevel
                    Try
                        If _globalTransactionStarted = True Then
                            command.UseTransaction = True
                        End If
                        ret = service.ExecuteBatchCommand(command, exceptions)
                        If service.InTransaction = True Then
                            If _globalTransactionStarted = False Then
                                'In case global transaction is not running
                                If service.TrasactionFailed = False Then
                                    service.Transaction.Commit()
                                    Return True
                                Else
                                    service.Transaction.Rollback()
                                    Return False
                                End If
                            Else
                                _globalTransactionObjects.Add(service)
                            End If
                        Else
                            If ret = True Then
                                Return True
                            Else
                                Return False
                            End If
                        End If
                    Catch ex As System.Exception
                        Dim errorService As ExceptionService = BuildException(ex, "ExecuteActionCommand")
                        exceptions.Add(errorService)
                        errorService = Nothing
                        Return False
                    Finally
                        If _globalTransactionStarted = False Then
                            If service.InTransaction = True Then
                                If service.Command.Connection.State = ConnectionState.Open Then
                                    service.Command.Connection.Close()
                                End If
                                service.Command = Nothing
                            End If
                        End If
                        service = Nothing
                    End Try

            End Select
            ' Reached when no case matched or when the service was held for a distributed
            ' transaction.
            Return ret

        End Function
#End Region

#Region "GetCommandSchema"

        ''' <summary>
        ''' Fills a new DataSet like ExecuteSelectCommand, but with no transaction handling and no
        ''' evaluation row cap.
        ''' </summary>
        Private Function GetCommandSchema(ByVal command As DBSelectCommand, _
                    ByVal exceptions As ExceptionCollection) As DataSet

            If CommonService.Evaluation Then
                If CommonService.HasExpired = True Then
                    Throw New ApplicationException("The evaluation copy has expired.")
                End If
            End If

            ' A new DataSet is built per call, and the naming rules match ExecuteSelectCommand.
            Dim ds As New DataSet
            Dim ret As Boolean = False


            Try
                If Not command.Name Is Nothing Then
                    If command.Name <> "" Then
                        ds.DataSetName = command.Name
                    End If
                Else
                    ds.DataSetName = "NewDataSet"
                End If

                ' Only the four database providers have cases. XML or any other type returns the
                ' DataSet with only its name set.
                Select Case command.ProviderType
                    Case EnumerationService.ProviderEnum.SQLServer
                        Dim service As New SqlServerService
                        service.IsolationLevel = _isolationLevel
                        Try
                            ' The SQL Server, OLE DB and Oracle cases fill ds through
                            ' GeterateDataTable with the current isolation level. A False result
                            ' returns Nothing.
                            ret = service.GeterateDataTable(command, ds, exceptions)
                            If ret = False Then Return Nothing
                        Finally
                            service = Nothing
                        End Try
                    Case EnumerationService.ProviderEnum.OLEDB
                        Dim service As New OleDbService
                        service.IsolationLevel = _isolationLevel
                        Try
                            ret = service.GeterateDataTable(command, ds, exceptions)
                            If ret = False Then Return Nothing
                        Finally
                            service = Nothing
                        End Try
                    Case EnumerationService.ProviderEnum.ORACLE
                        Dim service As New OracleService
                        service.IsolationLevel = _isolationLevel
                        Try
                            ret = service.GeterateDataTable(command, ds, exceptions)
                            If ret = False Then Return Nothing
                        Finally
                            service = Nothing
                        End Try
                    Case EnumerationService.ProviderEnum.ODBC
                        Dim service As New OdbcService
                        service.IsolationLevel = _isolationLevel
                        Try
                            ' ODBC alone calls the service's GetCommandSchema; the other providers
                            ' fill the DataSet through GeterateDataTable.
                            ret = service.GetCommandSchema(command, ds, exceptions)
                            If ret = False Then Return Nothing
                        Finally
                            service = Nothing
                        End Try
                End Select
                ' Returned after a successful fill or when no case matched.
                Return ds
            Catch ex As System.Exception
                Dim service As ExceptionService = BuildException(ex, "ExecuteSelectPackage")
                exceptions.Add(service)
                service = Nothing
                ' The DataSet is returned even after an exception, so callers must check
                ' exceptions as well as the result.
                Return ds
            Finally
                If ds Is Nothing = False Then
                    'Return always the dataset
                    ds = Nothing
                End If
            End Try

        End Function
#End Region

#Region "ExecutePacakgeCommand"

        ''' <summary>
        ''' Runs every command of the package in one of three ways. Inside a local transaction all
        ''' commands go through the shared objects and nothing is committed. A single-provider
        ''' package is handed whole to that provider's service. Otherwise each command gets its own
        ''' service, and the transactional ones are committed or rolled back together at the end. A
        ''' distributed transaction started on this instance is not consulted.
        ''' </summary>
        Public Function ExecuteDTSPackage(ByVal package As DBTransferPackage, _
                    ByVal exceptions As ExceptionCollection) As Boolean

            If CommonService.Evaluation Then
                If CommonService.HasExpired = True Then
                    Throw New ApplicationException("The evaluation copy has expired.")
                End If
            End If

            ' In the mixed-provider path ret is overwritten by each command but is not what the
            ' method returns. The result there comes from _transactionFailed or from exceptions.
            Dim ret As Boolean = True, executed As Boolean = False

            ' Holds the services whose transactional commands ran in the mixed-provider path. It
            ' is built only on that path.
            Dim commitsToBeDone As ArrayList

            ' The local path is checked first, so SingleProvider is ignored while a local
            ' transaction is active.
            If _localTransactionStarted = True Then

                Try
                    Dim command As DBTransferCommand
                    ' Commands run in package order. A command that returns False does not stop
                    ' the loop; only an exception does, and later commands still share the same
                    ' open transaction.
                    For Each command In package.Commands
                        ' Set for every command, so the last command's provider is the one
                        ' CommitTransaction later acts on. Example: commands for SQL Server,
                        ' Oracle and SQL Server leave GlobalProvider as SQLServer.
                        GlobalProvider = command.ProviderType
                        Select Case command.ProviderType
                            Case EnumerationService.ProviderEnum.OLEDB
                                If GlobaOledbObject Is Nothing Then
                                    GlobaOledbObject = New OleDbService
                                    GlobaOledbObject.IsolationLevel = _isolationLevel
                                End If
                                command.UseTransaction = True
                                ' Each command is forced into the shared transaction, and executed
                                ' is overwritten each time.
                                executed = GlobaOledbObject.ExecuteLocalDTSCommand(command, exceptions)
                            Case EnumerationService.ProviderEnum.ODBC
                                If GlobalOdbcObject Is Nothing Then
                                    GlobalOdbcObject = New OdbcService
                                    GlobalOdbcObject.IsolationLevel = _isolationLevel
                                End If
                                command.UseTransaction = True
                                executed = GlobalOdbcObject.ExecuteLocalDTSCommand(command, exceptions)
                            Case EnumerationService.ProviderEnum.SQLServer
                                If GlobalSqlObject Is Nothing Then
                                    GlobalSqlObject = New SqlServerService
                                    GlobalSqlObject.IsolationLevel = _isolationLevel
                                End If
                                command.UseTransaction = True
                                executed = GlobalSqlObject.ExecuteLocalDTSCommand(command, exceptions)
                            Case EnumerationService.ProviderEnum.ORACLE
                                If GlobaOracleObject Is Nothing Then
                                    GlobaOracleObject = New OracleService
                                    GlobaOracleObject.IsolationLevel = _isolationLevel
                                End If
                                command.UseTransaction = True
                                executed = GlobaOracleObject.ExecuteLocalDTSCommand(command, exceptions)
                        End Select
                        'Use the same transaction for all commands
                    Next
                Catch ex As System.Exception
                    ' The entry is labelled ExecuteActionCommand, and False is returned with the
                    ' shared transaction still open for the caller.
                    Dim service As ExceptionService = BuildException(ex, "ExecuteActionCommand")
                    exceptions.Add(service)
                    service = Nothing
                    Return False
                End Try
                ' Only the last command's result is returned. Failures of earlier commands show up
                ' in exceptions.
                Return executed
            End If

            'Check if all commands have the same ProviderType
            If package.SingleProvider = True Then
                ' SingleProvider must be True only when every command has the first command's
                ' ProviderType, because only that one is read to pick the service.
                Dim command As DBTransferCommand = package.Commands.Item(0)
                ' Each case builds one service, applies _isolationLevel and hands it the whole
                ' package. XML and other types have no case here and drop through to the
                ' per-command loop below.
                Select Case command.ProviderType
                    Case EnumerationService.ProviderEnum.SQLServer
                        Dim service As New SqlServerService
                        service.IsolationLevel = _isolationLevel
                        Try
                            ' The whole package goes to this one service, and its result is
                            ' returned as it is.
                            ret = service.ExecuteDTSPackage(package, exceptions)
                            Return ret
                        Catch ex As System.Exception
                            ' Entries from every single-provider case carry the label
                            ' DataService::ExecuteActionPackage.
                            Dim errorService As ExceptionService = BuildException(ex, "DataService::ExecuteActionPackage")
                            exceptions.Add(errorService)
                            errorService = Nothing
                            Return False
                        Finally
                            service = Nothing
                        End Try
                    Case EnumerationService.ProviderEnum.OLEDB
                        Dim service As New OleDbService
                        service.IsolationLevel = _isolationLevel
                        Try
                            ret = service.ExecuteDTSPackage(package, exceptions)
                            Return ret
                        Catch ex As System.Exception
                            Dim errorService As ExceptionService = BuildException(ex, "DataService::ExecuteActionPackage")
                            exceptions.Add(errorService)
                            errorService = Nothing
                            Return False
                        Finally
                            service = Nothing
                        End Try
                    Case EnumerationService.ProviderEnum.ORACLE
                        Dim service As New OracleService
                        service.IsolationLevel = _isolationLevel
                        Try
                            ret = service.ExecuteDTSPackage(package, exceptions)
                            Return ret
                        Catch ex As System.Exception
                            Dim errorService As ExceptionService = BuildException(ex, "DataService::ExecuteActionPackage")
                            exceptions.Add(errorService)
                            errorService = Nothing
                            Return False
                        Finally
                            service = Nothing
                        End Try
                    Case EnumerationService.ProviderEnum.ODBC
                        Dim service As New OdbcService
                        service.IsolationLevel = _isolationLevel
                        Try
                            ret = service.ExecuteDTSPackage(package, exceptions)
                            Return ret
                        Catch ex As System.Exception
                            Dim errorService As ExceptionService = BuildException(ex, "DataService::ExecuteActionPackage")
                            exceptions.Add(errorService)
                            errorService = Nothing
                            Return False
                        Finally
                            service = Nothing
                        End Try
                End Select
            End If

            ' Mixed providers get one new service per command. Services of transactional commands
            ' are collected here and finished together after the loop.
            commitsToBeDone = New ArrayList

            Dim transferCommand As DBTransferCommand

            ' Commands run in package order, each on its own new service. Two commands for the
            ' same provider therefore do not share a service or its transaction.
            For Each transferCommand In package.Commands

                Select Case transferCommand.ProviderType
                    Case EnumerationService.ProviderEnum.SQLServer
                        Dim service As New SqlServerService
                        service.IsolationLevel = _isolationLevel
                        Try
                            ' A transactional command runs only while no earlier transactional
                            ' command has failed. Once one fails, the rest are skipped and not
                            ' collected. Non-transactional commands always run and are never
                            ' rolled back.
                            If transferCommand.UseTransaction = True Then
                                If _transactionFailed = False Then
                                    ret = service.ExecuteDTSCommand(transferCommand, exceptions)
                                    ' Added before the failure check, so that the failing
                                    ' service's own transaction is rolled back along with the
                                    ' rest.
                                    commitsToBeDone.Add(service)
                                    If service.TrasactionFailed = True Then
                                        ' Example: A, B and C are transactional. A succeeds and is
                                        ' collected. B runs, is collected, then sets
                                        ' TrasactionFailed. C is skipped. Both A and B are rolled
                                        ' back after the loop.
                                        _transactionFailed = True
                                    End If
                                End If
                            Else
                                ret = service.ExecuteDTSCommand(transferCommand, exceptions)
                            End If
                        Finally
                            ' Clearing the local does not release the service. commitsToBeDone
                            ' still refers to it until the commit or rollback below.
                            service = Nothing
                        End Try

                    Case EnumerationService.ProviderEnum.OLEDB
                        Dim service As New OleDbService
                        service.IsolationLevel = _isolationLevel
                        Try
                            If transferCommand.UseTransaction = True Then
                                If _transactionFailed = False Then
                                    ret = service.ExecuteDTSCommand(transferCommand, exceptions)
                                    commitsToBeDone.Add(service)
                                    If service.TrasactionFailed = True Then
                                        _transactionFailed = True
                                    End If
                                End If
                            Else
                                ret = service.ExecuteDTSCommand(transferCommand, exceptions)
                            End If
                        Finally
                            service = Nothing
                        End Try

                    Case EnumerationService.ProviderEnum.ORACLE
                        Dim service As New OracleService
                        service.IsolationLevel = _isolationLevel
                        Try
                            If transferCommand.UseTransaction = True Then
                                If _transactionFailed = False Then
                                    ret = service.ExecuteDTSCommand(transferCommand, exceptions)
                                    commitsToBeDone.Add(service)
                                    If service.TrasactionFailed = True Then
                                        _transactionFailed = True
                                    End If
                                End If
                            Else
                                ret = service.ExecuteDTSCommand(transferCommand, exceptions)
                            End If
                        Finally
                            service = Nothing
                        End Try

                    Case EnumerationService.ProviderEnum.ODBC
                        Dim service As New OdbcService
                        service.IsolationLevel = _isolationLevel
                        Try
                            If transferCommand.UseTransaction = True Then
                                If _transactionFailed = False Then
                                    ret = service.ExecuteDTSCommand(transferCommand, exceptions)
                                    commitsToBeDone.Add(service)
                                    If service.TrasactionFailed = True Then
                                        _transactionFailed = True
                                    End If
                                End If
                            Else
                                ret = service.ExecuteDTSCommand(transferCommand, exceptions)
                            End If
                        Finally
                            service = Nothing
                        End Try
                End Select

            Next

            ' All collected services are committed only when none failed; otherwise all are rolled
            ' back. The return value comes from _transactionFailed alone. Errors raised during the
            ' commit itself are added to exceptions but still give True.
            If commitsToBeDone.Count > 0 Then
                If _transactionFailed = False Then
                    'Commit transactions
                    Me.CommitTransactions(commitsToBeDone, exceptions)
                    ' The commit loop also closes each collected service's connection as it goes.
                    Return True
                Else
                    'Rollback transactions
                    Me.RollBackTransactions(commitsToBeDone, exceptions)
                    ' Every collected service is rolled back, including those whose own command
                    ' succeeded.
                    Return False
                End If
            Else
                'Return true if there are no exceptions
                Dim success As Boolean = True
                ' With nothing collected, success means the exception collection is empty. The
                ' collection belongs to the caller, so entries left from earlier calls also make
                ' this False.
                If exceptions.Count > 0 Then
                    success = False
                End If
                Return success
            End If

        End Function
#End Region

#Region "ExecuteSELECTPackage Variants"

#Region "Boolean/Dataset"
        ''' <summary>
        ''' Fills the caller's DataSet from every command of the package, then adds the package's
        ''' relations. No transaction mode is consulted. A single-provider package is handed whole
        ''' to that provider's service; otherwise each command fills ds through a new service.
        ''' </summary>
        Public Function ExecuteSelectPackage(ByVal package As DBSelectPackage, _
                ByVal ds As DataSet, ByVal exceptions As ExceptionCollection) As Boolean

            If CommonService.Evaluation Then
                If CommonService.HasExpired = True Then
                    Throw New ApplicationException("The evaluation copy has expired.")
                End If
            End If

            ' One outer Try wraps the method. Per-branch Catch blocks return False on the
            ' single-provider path, and the outer Catch covers the per-command loop and the
            ' relations.
            Try
                ' The name rules match ExecuteSelectCommand: a non-empty name is used, Nothing
                ' gives "NewDataSet", and an empty name leaves the name ds already has.
                If Not package.DatasetName Is Nothing Then
                    If package.DatasetName <> "" Then
                        ds.DataSetName = package.DatasetName
                    End If
                Else
                    ds.DataSetName = "NewDataSet"
                End If

                ' Only the first command's ProviderType is read to pick the service for the whole
                ' package.
                If package.SingleProvider = True Then
                    Dim command As DBSelectCommand = package.Commands.Item(0)
                    Select Case command.ProviderType
                        Case EnumerationService.ProviderEnum.XML
                            Try
                                ' The provider's result is not checked. A failure it reports
                                ' without throwing shows only in exceptions, and the relations
                                ' below are still attempted.
                                Dim ret As Boolean = XmlService.ExecuteSelectPackage(package, ds, exceptions)
                            Catch ex As System.Exception
                                Dim errorService As ExceptionService = BuildException(ex, "DataService::ExecuteSelectPackage")
                                exceptions.Add(errorService)
                                errorService = Nothing
                                Return False
                            Finally

                            End Try
                        Case EnumerationService.ProviderEnum.OLEDB
                            ' The OLE DB, ODBC, Oracle and SQL Server cases each hand the whole
                            ' package and ds to one new service with _isolationLevel applied.
                            Dim service As New OleDbService
                            service.IsolationLevel = _isolationLevel
                            Try
                                ' As with XML, the provider's Boolean goes into a local that is
                                ' never read. Only an exception stops the method before the
                                ' relations are added.
                                Dim ret As Boolean = service.ExecuteSelectPackage(package, ds, exceptions)
                            Catch ex As System.Exception
                                Dim errorService As ExceptionService = BuildException(ex, "DataService::ExecuteSelectPackage")
                                exceptions.Add(errorService)
                                errorService = Nothing
                                Return False
                            Finally
                                service = Nothing
                            End Try
                        Case EnumerationService.ProviderEnum.ODBC
                            Dim service As New OdbcService
                            service.IsolationLevel = _isolationLevel
                            Try
                                Dim ret As Boolean = service.ExecuteSelectPackage(package, ds, exceptions)
                            Catch ex As System.Exception
                                Dim errorService As ExceptionService = BuildException(ex, "DataService::ExecuteSelectPackage")
                                exceptions.Add(errorService)
                                errorService = Nothing
                                Return False
                            Finally
                                service = Nothing
                            End Try
                        Case EnumerationService.ProviderEnum.ORACLE
                            Dim service As New OracleService
                            service.IsolationLevel = _isolationLevel
                            Try
                                Dim ret As Boolean = service.ExecuteSelectPackage(package, ds, exceptions)
                            Catch ex As System.Exception
                                Dim errorService As ExceptionService = BuildException(ex, "DataService::ExecuteSelectPackage")
                                exceptions.Add(errorService)
                                errorService = Nothing
                                Return False
                            Finally
                                service = Nothing
                            End Try
                        Case EnumerationService.ProviderEnum.SQLServer
                            Dim service As New SqlServerService
                            service.IsolationLevel = _isolationLevel
                            Try
                                Dim ret As Boolean = service.ExecuteSelectPackage(package, ds, exceptions)
                            Catch ex As System.Exception
                                Dim errorService As ExceptionService = BuildException(ex, "DataService::ExecuteSelectPackage")
                                exceptions.Add(errorService)
                                errorService = Nothing
                                Return False
                            Finally
                                service = Nothing
                            End Try
                    End Select
                Else

                    Dim command As DBSelectCommand
                    ' Commands fill the same ds in package order, each through its own new
                    ' service.
                    For Each command In package.Commands

                        ' The row cap is applied on this per-command path.
                        If CommonService.Evaluation = True Then
                            ' The cap is written into each command object of the package, so it
                            ' stays on those commands after this call. The single-provider path
                            ' does not set it here.
                            command.MaxRecords = 10
                        End If

                        ' Each command is dispatched on its own ProviderType, so one package can
                        ' mix sources. Results are ignored, and _isolationLevel is not applied
                        ' here.
                        Select Case command.ProviderType
                            ' XML commands in the loop are read by XmlService into the same ds, so
                            ' XML and database tables can sit side by side.
                            Case EnumerationService.ProviderEnum.XML
                                Try
                                    Dim ret As Boolean = XmlService.ExecuteSelectCommand(command, ds, exceptions)
                                Finally
                                End Try
                            Case EnumerationService.ProviderEnum.SQLServer
                                Dim service As New SqlServerService
                                Try
                                    ' The provider's result is discarded. A failure it reports
                                    ' without throwing shows only in exceptions, and the loop goes
                                    ' on to the next command.
                                    service.GeterateDataTable(command, ds, exceptions)
                                Finally
                                    service = Nothing
                                End Try
                            Case EnumerationService.ProviderEnum.ORACLE
                                Dim service As New OracleService
                                Try
                                    service.GeterateDataTable(command, ds, exceptions)
                                Finally
                                    service = Nothing
                                End Try
                            Case EnumerationService.ProviderEnum.OLEDB
                                Dim service As New OleDbService
                                Try
                                    service.GeterateDataTable(command, ds, exceptions)
                                Finally
                                    service = Nothing
                                End Try
                            Case EnumerationService.ProviderEnum.ODBC
                                Dim service As New OdbcService
                                Try
                                    service.GeterateDataTable(command, ds, exceptions)
                                Finally
                                    service = Nothing
                                End Try
                        End Select

                    Next
                End If

                'Nested Relations
                If Not package.Relations Is Nothing Then
                    ' relationFound is shared across the loop and reset at the bottom of each
                    ' pass.
                    Dim relationFound As Boolean = False
                    Dim relation As DBRelation
                    Dim dsrelation As DataRelation

                    ' A relation already in ds with the same name is skipped. Running the package
                    ' again on a filled DataSet therefore does not throw on a duplicate name.
                    For Each relation In package.Relations
                        ' Checks every relation in ds, including ones added earlier in this same
                        ' loop and any the DataSet already had.
                        For Each dsrelation In ds.Relations
                            If dsrelation.RelationName = relation.Name Then
                                relationFound = True
                                Exit For
                            End If
                        Next

                        If relationFound = False Then

                            Dim relationName As String = relation.Name
                            Dim parentTable As String = relation.ParentTable
                            Dim childTable As String = relation.ChildTable
                            ' PrimaryKey and ForeignKey are paired by position. ForeignKey needs
                            ' at least as many entries as PrimaryKey, and any extra entries are
                            ' ignored. For PrimaryKey {"OrderId", "LineNo"}, upperBound is 1, so
                            ' two pairs are matched: PrimaryKey(0) with ForeignKey(0) and
                            ' PrimaryKey(1) with ForeignKey(1).
                            Dim upperBound As Integer = relation.PrimaryKey.GetUpperBound(0)
                            ' Both arrays get upperBound + 1 slots, one per PrimaryKey entry. Two
                            ' key names give upperBound 1 and two slots in each array.
                            Dim parentColumns(upperBound) As DataColumn
                            Dim childColumns(upperBound) As DataColumn
                            Dim i As Integer

                            For i = 0 To upperBound
                                ' A missing table makes this line throw, and a missing column
                                ' makes the DataRelation constructor throw. Either way the catch
                                ' below reports it and the method returns False.
                                parentColumns(i) = ds.Tables(parentTable).Columns(relation.PrimaryKey(i))
                                childColumns(i) = ds.Tables(childTable).Columns(relation.ForeignKey(i))
                            Next i

                            ' The last argument True creates constraints: a UniqueConstraint on
                            ' the parent columns and a ForeignKeyConstraint on the child columns.
                            ' The rows already loaded must satisfy them, or Add throws.
                            Dim rel As New DataRelation(relationName, _
                                        parentColumns, childColumns, True)
                            ' Nested places child rows inside their parent row in the XML written
                            ' by GetXml and SaveXml.
                            rel.Nested = relation.Nested

                            ' A failure here is caught below and returns False. Relations added
                            ' earlier in this loop stay in ds.
                            ds.Relations.Add(rel)
                            rel = Nothing

                        End If
                        ' Reset for the next relation. Without it, one match would make every
                        ' later relation look found and be skipped.
                        relationFound = False
                    Next
                End If

                ' True means no exception was caught. Provider failures that did not throw show
                ' only in exceptions.
                Return True
            Catch ex As System.Exception
                Dim service As ExceptionService = BuildException(ex, "ExecuteSelectPackage")
                exceptions.Add(service)
                ' Any exception from the per-command loop or the relations returns False. Rows and
                ' relations already added stay in the caller's ds.
                Return False
            Finally
                If ds Is Nothing = False Then
                    'Return always the dataset
                    ds = Nothing
                End If
            End Try

        End Function
#End Region

#Region "Return Dataset"
        ' Return Dataset
        Public Function ExecuteSelectPackage(ByVal package As DBSelectPackage, _
                ByVal exceptions As ExceptionCollection) As DataSet

            If CommonService.Evaluation Then
                If CommonService.HasExpired = True Then
                    Throw New ApplicationException("The evaluation copy has expired.")
                End If
            End If

            ' Same as the Boolean overload, but builds and returns a new DataSet. An exception
            ' thrown inside a single-provider branch returns Nothing; any later exception returns
            ' the partly filled DataSet.
            Dim ds As New DataSet
            ' Naming, single-provider dispatch, the per-command loop and relations all follow the
            ' Boolean overload.
            Try
                If Not package.DatasetName Is Nothing Then
                    If package.DatasetName <> "" Then
                        ds.DataSetName = package.DatasetName
                    End If
                Else
                    ds.DataSetName = "NewDataSet"
                End If

                If package.SingleProvider = True Then
                    Dim command As DBSelectCommand = package.Commands.Item(0)
                    Select Case command.ProviderType
                        Case EnumerationService.ProviderEnum.XML
                            Try
                                Dim ret As Boolean = XmlService.ExecuteSelectPackage(package, ds, exceptions)
                            Catch ex As System.Exception
                                Dim errorService As ExceptionService = BuildException(ex, "DataService::ExecuteSelectPackage")
                                exceptions.Add(errorService)
                                errorService = Nothing
                                ' An exception in a single-provider branch returns Nothing and
                                ' discards the partly filled DataSet.
                                Return Nothing
                            Finally

                            End Try
                        Case EnumerationService.ProviderEnum.OLEDB
                            Dim service As New OleDbService
                            service.IsolationLevel = _isolationLevel
                            Try
                                Dim ret As Boolean = service.ExecuteSelectPackage(package, ds, exceptions)
                            Catch ex As System.Exception
                                Dim errorService As ExceptionService = BuildException(ex, "DataService::ExecuteSelectPackage")
                                exceptions.Add(errorService)
                                errorService = Nothing
                                Return Nothing
                            Finally
                                service = Nothing
                            End Try
                        Case EnumerationService.ProviderEnum.ODBC
                            Dim service As New OdbcService
                            service.IsolationLevel = _isolationLevel
                            Try
                                Dim ret As Boolean = service.ExecuteSelectPackage(package, ds, exceptions)
                            Catch ex As System.Exception
                                Dim errorService As ExceptionService = BuildException(ex, "DataService::ExecuteSelectPackage")
                                exceptions.Add(errorService)
                                errorService = Nothing
                                Return Nothing
                            Finally
                                service = Nothing
                            End Try
                        Case EnumerationService.ProviderEnum.ORACLE
                            Dim service As New OracleService
                            service.IsolationLevel = _isolationLevel
                            Try
                                Dim ret As Boolean = service.ExecuteSelectPackage(package, ds, exceptions)
                            Catch ex As System.Exception
                                Dim errorService As ExceptionService = BuildException(ex, "DataService::ExecuteSelectPackage")
                                exceptions.Add(errorService)
                                errorService = Nothing
                                Return Nothing
                            Finally
                                service = Nothing
                            End Try
                        Case EnumerationService.ProviderEnum.SQLServer
                            Dim service As New SqlServerService
                            service.IsolationLevel = _isolationLevel
                            Try
                                Dim ret As Boolean = service.ExecuteSelectPackage(package, ds, exceptions)
                            Catch ex As System.Exception
                                Dim errorService As ExceptionService = BuildException(ex, "DataService::ExecuteSelectPackage")
                                exceptions.Add(errorService)
                                errorService = Nothing
                                Return Nothing
                            Finally
                                service = Nothing
                            End Try
                    End Select
                Else

                    Dim command As DBSelectCommand
                    ' The per-command loop applies the evaluation cap and ignores provider
                    ' results, as in the Boolean overload.
                    For Each command In package.Commands

                        If CommonService.Evaluation = True Then
                            command.MaxRecords = 10
                        End If

                        Select Case command.ProviderType
                            Case EnumerationService.ProviderEnum.XML
                                Try
                                    Dim ret As Boolean = XmlService.ExecuteSelectCommand(command, ds, exceptions)
                                Finally
                                End Try
                            Case EnumerationService.ProviderEnum.SQLServer
                                Dim service As New SqlServerService
                                Try
                                    service.GeterateDataTable(command, ds, exceptions)
                                Finally
                                    service = Nothing
                                End Try
                            Case EnumerationService.ProviderEnum.ORACLE
                                Dim service As New OracleService
                                Try
                                    service.GeterateDataTable(command, ds, exceptions)
                                Finally
                                    service = Nothing
                                End Try
                            Case EnumerationService.ProviderEnum.OLEDB
                                Dim service As New OleDbService
                                Try
                                    service.GeterateDataTable(command, ds, exceptions)
                                Finally
                                    service = Nothing
                                End Try
                            Case EnumerationService.ProviderEnum.ODBC
                                Dim service As New OdbcService
                                Try
                                    service.GeterateDataTable(command, ds, exceptions)
                                Finally
                                    service = Nothing
                                End Try
                        End Select

                    Next
                End If

                'Nested Relations
                If Not package.Relations Is Nothing Then
                    Dim relation As DBRelation
                    ' This overload has no name check. If a relation with the same name is already
                    ' in ds, Add throws, and the catch returns the DataSet without the remaining
                    ' relations.
                    For Each relation In package.Relations

                        Dim relationName As String = relation.Name
                        Dim parentTable As String = relation.ParentTable
                        Dim childTable As String = relation.ChildTable
                        ' Columns are paired by position exactly as in the Boolean overload. A
                        ' missing table or column throws, and the catch returns ds without this
                        ' relation.
                        Dim upperBound As Integer = relation.PrimaryKey.GetUpperBound(0)
                        Dim parentColumns(upperBound) As DataColumn
                        Dim childColumns(upperBound) As DataColumn
                        Dim i As Integer

                        For i = 0 To upperBound
                            parentColumns(i) = ds.Tables(parentTable).Columns(relation.PrimaryKey(i))
                            childColumns(i) = ds.Tables(childTable).Columns(relation.ForeignKey(i))
                        Next i

                        Dim rel As New DataRelation(relationName, _
                                    parentColumns, childColumns, True)
                        rel.Nested = relation.Nested

                        ' Add also throws when rows already loaded break the new constraints. The
                        ' catch then returns ds with the relations added so far.
                        ds.Relations.Add(rel)
                        rel = Nothing

                    Next
                End If

                ' A non-Nothing result means no exception escaped. Provider failures that did not
                ' throw show only in exceptions.
                Return ds
            Catch ex As System.Exception
                Dim service As ExceptionService = BuildException(ex, "ExecuteSelectPackage")
                exceptions.Add(service)
                Return ds
            Finally
                If ds Is Nothing = False Then
                    'Return always the dataset
                    ds = Nothing
                End If
            End Try

        End Function
#End Region

#End Region

#Region "ExecuteSCALARPackage"

        ''' <summary>
        ''' Runs each scalar command on a new service, in package order. A failure stops the loop,
        ''' but values already read are kept.
        ''' </summary>
        Public Function ExecuteScalarPackage(ByVal package As DBScalarPackage, _
                    ByVal exceptions As ExceptionCollection) As ArrayList

            ' Holds one value per command that returned something. Nothing results are left out,
            ' so list positions need not match command positions. With three commands where the
            ' second returns Nothing, the list holds two values: the first result at index 0 and
            ' the third at index 1. No transaction mode or isolation level is applied here.
            Dim value As Object, ret As New ArrayList

            If CommonService.Evaluation Then
                If CommonService.HasExpired = True Then
                    Throw New ApplicationException("The evaluation copy has expired.")
                End If
            End If

            ' One Try covers the whole loop, so the first exception ends it.
            Try
                Dim command As DBScalarCommand
                For Each command In package.Commands
                    Select Case command.ProviderType
                        Case EnumerationService.ProviderEnum.SQLServer
                            Dim service As New SqlServerService
                            Try
                                ' Each command runs on its own new service with that service's
                                ' default isolation level and no transaction handling from this
                                ' class.
                                value = service.ExecuteScalarCommand(command, exceptions)
                                If Not value Is Nothing Then
                                    ret.Add(value)
                                End If
                            Finally
                                service = Nothing
                            End Try
                        Case EnumerationService.ProviderEnum.OLEDB
                            Dim service As New OleDbService
                            Try
                                value = service.ExecuteScalarCommand(command, exceptions)
                                If Not value Is Nothing Then
                                    ret.Add(value)
                                End If
                            Finally
                                service = Nothing
                            End Try
                        Case EnumerationService.ProviderEnum.ORACLE
                            Dim service As New OracleService
                            Try
                                value = service.ExecuteScalarCommand(command, exceptions)
                                If Not value Is Nothing Then
                                    ret.Add(value)
                                End If
                            Finally
                                service = Nothing
                            End Try
                        Case EnumerationService.ProviderEnum.ODBC
                            Dim service As New OdbcService
                            Try
                                value = service.ExecuteScalarCommand(command, exceptions)
                                If Not value Is Nothing Then
                                    ret.Add(value)
                                End If
                            Finally
                                service = Nothing
                            End Try
                    End Select
                Next
                ' Commands whose ProviderType matches no case, XML included, add nothing to the
                ' list.
                Return ret
            Catch ex As System.Exception
                Dim service As ExceptionService = BuildException(ex, "ExecuteSelectPackage")
                exceptions.Add(service)
                service = Nothing
                ' Values read before the failure are still returned.
                Return ret
            Finally
                If ret Is Nothing = False Then
                    'Return always the result
                    ret = Nothing
                End If
            End Try

        End Function
#End Region

#Region "ExecuteACTIONPackage"

        ''' <summary>
        ''' Returns True or False only. Per-command outcomes are left in each command's
        ''' TransactionStatus, which the mixed-provider path reads when it collected no services.
        ''' </summary>
        Public Function ExecuteActionPackage(ByVal package As DBActionPackage, _
                    ByVal exceptions As ExceptionCollection) As Boolean

            If CommonService.Evaluation Then
                If CommonService.HasExpired = True Then
                    Throw New ApplicationException("The evaluation copy has expired.")
                End If
            End If

            ' Same three paths as ExecuteDTSPackage, for action commands.
            Dim ret As Boolean = True, executed As Boolean = False

            Dim commitsToBeDone As ArrayList

            ' Inside a local transaction the package runs through the shared objects, and
            ' SingleProvider is ignored.
            If _localTransactionStarted = True Then

                Try
                    Dim command As DBActionCommand
                    ' All commands share the one transaction per provider, in package order.
                    For Each command In package.Commands
                        ' Every command overwrites GlobalProvider, so the last command decides
                        ' which shared object CommitTransaction acts on.
                        GlobalProvider = command.ProviderType
                        Select Case command.ProviderType
                            Case EnumerationService.ProviderEnum.OLEDB
                                If GlobaOledbObject Is Nothing Then
                                    GlobaOledbObject = New OleDbService
                                    GlobaOledbObject.IsolationLevel = _isolationLevel
                                End If
                                command.UseTransaction = True
                                executed = GlobaOledbObject.ExecuteLocalActionCommand(command, exceptions)
                            Case EnumerationService.ProviderEnum.ODBC
                                If GlobalOdbcObject Is Nothing Then
                                    GlobalOdbcObject = New OdbcService
                                    GlobalOdbcObject.IsolationLevel = _isolationLevel
                                End If
                                command.UseTransaction = True
                                executed = GlobalOdbcObject.ExecuteLocalActionCommand(command, exceptions)
                            Case EnumerationService.ProviderEnum.SQLServer
                                If GlobalSqlObject Is Nothing Then
                                    GlobalSqlObject = New SqlServerService
                                    GlobalSqlObject.IsolationLevel = _isolationLevel
                                End If
                                command.UseTransaction = True
                                executed = GlobalSqlObject.ExecuteLocalActionCommand(command, exceptions)
                            Case EnumerationService.ProviderEnum.ORACLE
                                If GlobaOracleObject Is Nothing Then
                                    GlobaOracleObject = New OracleService
                                    GlobaOracleObject.IsolationLevel = _isolationLevel
                                End If
                                command.UseTransaction = True
                                executed = GlobaOracleObject.ExecuteLocalActionCommand(command, exceptions)
                        End Select
                        'Use the same transaction for all commands
                    Next
                Catch ex As System.Exception
                    ' An exception ends the loop and is labelled ExecuteActionCommand. The shared
                    ' transaction is left open.
                    Dim service As ExceptionService = BuildException(ex, "ExecuteActionCommand")
                    exceptions.Add(service)
                    service = Nothing
                    Return False
                End Try
                ' Only the last command's result is returned. Earlier failures are reported
                ' through exceptions.
                Return executed
            End If

            'Check if all commands have the same ProviderType
            If package.SingleProvider = True Then
                ' Only the first command's ProviderType is read to pick the service that runs the
                ' whole package.
                Dim command As DBActionCommand = package.Commands.Item(0)
                ' XML and other types have no case here and fall through to the per-command loop,
                ' which has no case for them either, so such commands are not run.
                Select Case command.ProviderType
                    Case EnumerationService.ProviderEnum.SQLServer
                        Dim service As New SqlServerService
                        service.IsolationLevel = _isolationLevel
                        Try
                            ' The provider's package method runs every command on this one
                            ' service, and its result is returned unchanged.
                            ret = service.ExecuteActionPackage(package, exceptions)
                            Return ret
                        Catch ex As System.Exception
                            Dim errorService As ExceptionService = BuildException(ex, "DataService::ExecuteActionPackage")
                            exceptions.Add(errorService)
                            errorService = Nothing
                            Return False
                        Finally
                            service = Nothing
                        End Try
                    Case EnumerationService.ProviderEnum.OLEDB
                        Dim service As New OleDbService
                        service.IsolationLevel = _isolationLevel
                        Try
                            ret = service.ExecuteActionPackage(package, exceptions)
                            Return ret
                        Catch ex As System.Exception
                            Dim errorService As ExceptionService = BuildException(ex, "DataService::ExecuteActionPackage")
                            exceptions.Add(errorService)
                            errorService = Nothing
                            Return False
                        Finally
                            service = Nothing
                        End Try
                    Case EnumerationService.ProviderEnum.ORACLE
                        Dim service As New OracleService
                        service.IsolationLevel = _isolationLevel
                        Try
                            ret = service.ExecuteActionPackage(package, exceptions)
                            Return ret
                        Catch ex As System.Exception
                            Dim errorService As ExceptionService = BuildException(ex, "DataService::ExecuteActionPackage")
                            exceptions.Add(errorService)
                            errorService = Nothing
                            Return False
                        Finally
                            service = Nothing
                        End Try
                    Case EnumerationService.ProviderEnum.ODBC
                        Dim service As New OdbcService
                        service.IsolationLevel = _isolationLevel
                        Try
                            ret = service.ExecuteActionPackage(package, exceptions)
                            Return ret
                        Catch ex As System.Exception
                            Dim errorService As ExceptionService = BuildException(ex, "DataService::ExecuteActionPackage")
                            exceptions.Add(errorService)
                            errorService = Nothing
                            Return False
                        Finally
                            service = Nothing
                        End Try
                End Select
            End If

            ' Reached for mixed providers, or for a single-provider package whose type had no case
            ' above. Each command gets its own service below.
            commitsToBeDone = New ArrayList

            Dim transferCommand As DBActionCommand

            ' Commands run in package order, each on a new service with the current isolation
            ' level.
            For Each transferCommand In package.Commands

                Select Case transferCommand.ProviderType
                    Case EnumerationService.ProviderEnum.SQLServer
                        Dim service As New SqlServerService
                        service.IsolationLevel = _isolationLevel
                        Try
                            ' A transactional command runs only while no earlier one has failed.
                            ' Its service is collected before the failure check, so the failing
                            ' one is rolled back too.
                            If transferCommand.UseTransaction = True Then
                                If _transactionFailed = False Then
                                    ' Example: three transactional commands, and the second sets
                                    ' TrasactionFailed. The first two are collected, the third is
                                    ' skipped, and both collected services are rolled back below.
                                    ret = service.ExecuteActionCommand(transferCommand, exceptions)
                                    commitsToBeDone.Add(service)
                                    If service.TrasactionFailed = True Then
                                        _transactionFailed = True
                                    End If
                                End If
                            Else
                                ret = service.ExecuteActionCommand(transferCommand, exceptions)
                            End If
                        Finally
                            service = Nothing
                        End Try

                    Case EnumerationService.ProviderEnum.OLEDB
                        Dim service As New OleDbService
                        service.IsolationLevel = _isolationLevel
                        Try
                            If transferCommand.UseTransaction = True Then
                                If _transactionFailed = False Then
                                    ret = service.ExecuteActionCommand(transferCommand, exceptions)
                                    commitsToBeDone.Add(service)
                                    If service.TrasactionFailed = True Then
                                        _transactionFailed = True
                                    End If
                                End If
                            Else
                                ret = service.ExecuteActionCommand(transferCommand, exceptions)
                            End If
                        Finally
                            service = Nothing
                        End Try

                    Case EnumerationService.ProviderEnum.ORACLE
                        Dim service As New OracleService
                        service.IsolationLevel = _isolationLevel
                        Try
                            If transferCommand.UseTransaction = True Then
                                If _transactionFailed = False Then
                                    ret = service.ExecuteActionCommand(transferCommand, exceptions)
                                    commitsToBeDone.Add(service)
                                    If service.TrasactionFailed = True Then
                                        _transactionFailed = True
                                    End If
                                End If
                            Else
                                ret = service.ExecuteActionCommand(transferCommand, exceptions)
                            End If
                        Finally
                            service = Nothing
                        End Try

                    Case EnumerationService.ProviderEnum.ODBC
                        Dim service As New OdbcService
                        service.IsolationLevel = _isolationLevel
                        Try
                            If transferCommand.UseTransaction = True Then
                                If _transactionFailed = False Then
                                    ret = service.ExecuteActionCommand(transferCommand, exceptions)
                                    commitsToBeDone.Add(service)
                                    If service.TrasactionFailed = True Then
                                        _transactionFailed = True
                                    End If
                                End If
                            Else
                                ret = service.ExecuteActionCommand(transferCommand, exceptions)
                            End If
                        Finally
                            service = Nothing
                        End Try
                End Select

            Next

            ' Commit or rollback covers only the collected services. Commands that ran without a
            ' transaction keep whatever they did.
            If commitsToBeDone.Count > 0 Then
                If _transactionFailed = False Then
                    'Commit transactions
                    Me.CommitTransactions(commitsToBeDone, exceptions)
                    Return True
                Else
                    'Rolback transactions
                    Me.RollBackTransactions(commitsToBeDone, exceptions)
                    Return False
                End If
            Else
                'Check if some operation failed
                Dim success As Boolean = True
                ' With nothing collected, success is judged from each command's TransactionStatus
                ' rather than from exceptions. Earlier entries in the caller's collection
                ' therefore do not affect it.
                Dim statusCommand As DBActionCommand
                ' Every command is checked, so one Fail anywhere gives False. Example: a package
                ' whose second of three commands reports Fail returns False.
                For Each statusCommand In package.Commands
                    If statusCommand.TransactionStatus = EnumerationService.TransactionStatus.Fail Then
                        success = False
                    End If
                Next
                Return success
            End If

        End Function

#End Region

#Region "ExecuteUPDATEPackage"

        ''' <summary>
        ''' Writes ds back through every command of the package, using the same three paths as
        ''' ExecuteDTSPackage.
        ''' </summary>
        Public Function ExecuteUpdatePackage(ByVal package As DBSelectPackage, ByVal ds As DataSet, _
                    ByVal exceptions As ExceptionCollection) As Boolean

            If CommonService.Evaluation Then
                If CommonService.HasExpired = True Then
                    Throw New ApplicationException("The evaluation copy has expired.")
                End If
            End If

            ' ret is overwritten per command in the mixed path, but the value returned there comes
            ' from _transactionFailed or from the commands' TransactionStatus.
            Dim ret As Boolean = True, executed As Boolean = False

            ' In Visual Basic a Nothing string compares equal to "", so a Nothing name fails the
            ' first test, and the Is Nothing check is never reached with it. Unlike the select
            ' methods, an empty name here resets DataSetName to "NewDataSet". This runs outside
            ' any Try, so a Nothing ds throws to the caller.
            If package.DatasetName <> "" AndAlso package.DatasetName Is Nothing = False Then
                ds.DataSetName = package.DatasetName
            Else
                ds.DataSetName = "NewDataSet"
            End If

            Dim commitsToBeDone As ArrayList

            ' Inside a local transaction each command updates through the shared object for its
            ' provider, and nothing is committed here.
            If _localTransactionStarted = True Then

                Try
                    Dim command As DBSelectCommand
                    ' Each command updates from the caller's ds through the shared object for its
                    ' provider. The last command's result is returned.
                    For Each command In package.Commands
                        GlobalProvider = command.ProviderType
                        Select Case command.ProviderType
                            Case EnumerationService.ProviderEnum.OLEDB
                                If GlobaOledbObject Is Nothing Then
                                    GlobaOledbObject = New OleDbService
                                    GlobaOledbObject.IsolationLevel = _isolationLevel
                                End If
                                command.UseTransaction = True
                                executed = GlobaOledbObject.UpdateLocalDataTable(command, ds, exceptions)
                            Case EnumerationService.ProviderEnum.ODBC
                                If GlobalOdbcObject Is Nothing Then
                                    GlobalOdbcObject = New OdbcService
                                    GlobalOdbcObject.IsolationLevel = _isolationLevel
                                End If
                                command.UseTransaction = True
                                executed = GlobalOdbcObject.UpdateLocalDataTable(command, ds, exceptions)
                            Case EnumerationService.ProviderEnum.SQLServer
                                If GlobalSqlObject Is Nothing Then
                                    GlobalSqlObject = New SqlServerService
                                    GlobalSqlObject.IsolationLevel = _isolationLevel
                                End If
                                command.UseTransaction = True
                                executed = GlobalSqlObject.UpdateLocalDataTable(command, ds, exceptions)
                            Case EnumerationService.ProviderEnum.ORACLE
                                If GlobaOracleObject Is Nothing Then
                                    GlobaOracleObject = New OracleService
                                    GlobaOracleObject.IsolationLevel = _isolationLevel
                                End If
                                command.UseTransaction = True
                                executed = GlobaOracleObject.UpdateLocalDataTable(command, ds, exceptions)
                        End Select
                        'Use the same transaction for all commands
                    Next
                Catch ex As System.Exception
                    ' Entries here are labelled ExecuteUpdateCommand, and the shared transaction
                    ' stays open.
                    Dim service As ExceptionService = BuildException(ex, "ExecuteUpdateCommand")
                    exceptions.Add(service)
                    service = Nothing
                    Return False
                End Try
                Return executed
            End If

            'Check if all commands have the same ProviderType
            If package.SingleProvider = True Then
                ' Only the first command's ProviderType is read to pick the service that runs the
                ' whole package.
                Dim command As DBSelectCommand = package.Commands.Item(0)
                ' XML has no case here, so an XML single-provider package falls through to the
                ' per-command loop, which has no XML case either.
                Select Case command.ProviderType
                    Case EnumerationService.ProviderEnum.OLEDB
                        Dim service As New OleDbService
                        service.IsolationLevel = _isolationLevel
                        Try
                            ' The whole package and ds go to this one service, and its result is
                            ' returned unchanged.
                            ret = service.ExecuteUpdatePackage(package, ds, exceptions)
                            Return ret
                        Catch ex As System.Exception
                            Dim errorService As ExceptionService = BuildException(ex, "DataService::ExecuteUpdatePackage")
                            exceptions.Add(errorService)
                            errorService = Nothing
                            Return False
                        Finally
                            service = Nothing
                        End Try
                    Case EnumerationService.ProviderEnum.ODBC
                        Dim service As New OdbcService
                        service.IsolationLevel = _isolationLevel
                        Try
                            ret = service.ExecuteUpdatePackage(package, ds, exceptions)
                            Return ret
                        Catch ex As System.Exception
                            Dim errorService As ExceptionService = BuildException(ex, "DataService::ExecuteUpdatePackage")
                            exceptions.Add(errorService)
                            errorService = Nothing
                            Return False
                        Finally
                            service = Nothing
                        End Try
                    Case EnumerationService.ProviderEnum.ORACLE
                        Dim service As New OracleService
                        service.IsolationLevel = _isolationLevel
                        Try
                            ret = service.ExecuteUpdatePackage(package, ds, exceptions)
                            Return ret
                        Catch ex As System.Exception
                            Dim errorService As ExceptionService = BuildException(ex, "DataService::ExecuteUpdatePackage")
                            exceptions.Add(errorService)
                            errorService = Nothing
                            Return False
                        Finally
                            service = Nothing
                        End Try
                    Case EnumerationService.ProviderEnum.SQLServer
                        Dim service As New SqlServerService
                        service.IsolationLevel = _isolationLevel
                        Try
                            ret = service.ExecuteUpdatePackage(package, ds, exceptions)
                            Return ret
                        Catch ex As System.Exception
                            Dim errorService As ExceptionService = BuildException(ex, "DataService::ExecuteUpdatePackage")
                            exceptions.Add(errorService)
                            errorService = Nothing
                            Return False
                        Finally
                            service = Nothing
                        End Try
                End Select
            End If

            commitsToBeDone = New ArrayList

            Dim transferCommand As DBSelectCommand

            ' Each command gets a new service and writes from the same ds, in package order.
            For Each transferCommand In package.Commands

                Select Case transferCommand.ProviderType
                    Case EnumerationService.ProviderEnum.SQLServer
                        Dim service As New SqlServerService
                        service.IsolationLevel = _isolationLevel
                        Try
                            If transferCommand.UseTransaction = True Then
                                If _transactionFailed = False Then
                                    ' Collected before the failure check, so a failing service is
                                    ' rolled back with the rest.
                                    ret = service.UpdateDataTable(transferCommand, ds, exceptions)
                                    commitsToBeDone.Add(service)
                                    If service.TrasactionFailed = True Then
                                        _transactionFailed = True
                                    End If
                                End If
                            Else
                                ret = service.UpdateDataTable(transferCommand, ds, exceptions)
                            End If
                        Finally
                            service = Nothing
                        End Try

                    Case EnumerationService.ProviderEnum.OLEDB
                        Dim service As New OleDbService
                        service.IsolationLevel = _isolationLevel
                        Try
                            If transferCommand.UseTransaction = True Then
                                If _transactionFailed = False Then
                                    ret = service.UpdateDataTable(transferCommand, ds, exceptions)
                                    commitsToBeDone.Add(service)
                                    If service.TrasactionFailed = True Then
                                        _transactionFailed = True
                                    End If
                                End If
                            Else
                                ret = service.UpdateDataTable(transferCommand, ds, exceptions)
                            End If
                        Finally
                            service = Nothing
                        End Try

                    Case EnumerationService.ProviderEnum.ORACLE
                        Dim service As New OracleService
                        service.IsolationLevel = _isolationLevel
                        Try
                            If transferCommand.UseTransaction = True Then
                                If _transactionFailed = False Then
                                    ret = service.UpdateDataTable(transferCommand, ds, exceptions)
                                    commitsToBeDone.Add(service)
                                    If service.TrasactionFailed = True Then
                                        _transactionFailed = True
                                    End If
                                End If
                            Else
                                ret = service.UpdateDataTable(transferCommand, ds, exceptions)
                            End If
                        Finally
                            service = Nothing
                        End Try

                    Case EnumerationService.ProviderEnum.ODBC
                        Dim service As New OdbcService
                        service.IsolationLevel = _isolationLevel
                        Try
                            If transferCommand.UseTransaction = True Then
                                If _transactionFailed = False Then
                                    ret = service.UpdateDataTable(transferCommand, ds, exceptions)
                                    commitsToBeDone.Add(service)
                                    If service.TrasactionFailed = True Then
                                        _transactionFailed = True
                                    End If
                                End If
                            Else
                                ret = service.UpdateDataTable(transferCommand, ds, exceptions)
                            End If
                        Finally
                            service = Nothing
                        End Try
                End Select

            Next

            ' Example: two transactional updates that both succeed are committed in order, and
            ' True is returned. If the first sets TrasactionFailed, the second is skipped and only
            ' the first is rolled back.
            If commitsToBeDone.Count > 0 Then
                If _transactionFailed = False Then
                    'Commit transactions
                    Me.CommitTransactions(commitsToBeDone, exceptions)
                    Return True
                Else
                    'Rollback transactions
                    Me.RollBackTransactions(commitsToBeDone, exceptions)
                    Return False
                End If
            Else
                'Check if some operation failed
                Dim success As Boolean = True
                Dim statusCommand As DBActionCommand
                For Each statusCommand In package.Commands
                    If statusCommand.TransactionStatus = EnumerationService.TransactionStatus.Fail Then
                        success = False
                    End If
                Next
                Return success
            End If


        End Function
#End Region

#Region "Convert To XML"

#Region "Select Command"
        ''' <summary>
        ''' Wraps ExecuteSelectCommand and returns Nothing when the select failed.
        ''' </summary>
        Public Function GetXml(ByVal command As DBSelectCommand, _
                    ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As String

            ' Runs the select and serialises the result with DataSet.GetXml, which writes data
            ' only, without schema. The expired-evaluation exception thrown by
            ' ExecuteSelectCommand is raised inside this Try, so here it is caught and added to
            ' exceptions instead of reaching the caller. ExecuteSelectCommand also returns a
            ' partly filled DataSet after a caught exception, so a non-Nothing string can come
            ' back while exceptions has entries.
            Dim ds As DataSet
            ' ExecuteSelectCommand applies this instance's transaction mode. Inside a local
            ' transaction the XML therefore comes from a read through the shared object.
            Try
                ds = ExecuteSelectCommand(command, exceptions)
                If Not ds Is Nothing Then
                    ' The root element of the string is named after DataSetName, so the name rules
                    ' in ExecuteSelectCommand decide it.
                    Return ds.GetXml
                Else
                    Return Nothing
                End If
            Catch ex As System.Exception
                Dim service As ExceptionService = BuildException(ex, "GetXml")
                exceptions.Add(service)
                service = Nothing
                Return Nothing
            Finally
                ds = Nothing
            End Try

        End Function
#End Region

#Region "Select Package"

        ''' <summary>
        ''' Returns the package's combined DataSet as XML. The result is Nothing when
        ''' ExecuteSelectPackage returned Nothing, which happens after an exception in a
        ''' single-provider branch.
        ''' </summary>
        Public Function GetXml(ByVal package As DBSelectPackage, _
                    ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As String

            ' Same as the command overload. The expired-evaluation exception from
            ' ExecuteSelectPackage is caught here and added to exceptions.
            Dim ds As DataSet
            Try
                ' The relations added by the package are included. Nested ones place child rows
                ' inside their parent's element.
                ds = ExecuteSelectPackage(package, exceptions)
                If Not ds Is Nothing Then
                    Return ds.GetXml
                Else
                    Return Nothing
                End If
            Catch ex As System.Exception
                Dim service As ExceptionService = BuildException(ex, "GetXml")
                exceptions.Add(service)
                service = Nothing
                Return Nothing
            Finally
                ds = Nothing
            End Try

        End Function
#End Region

#Region "Dataset"
        ''' <summary>
        ''' Serialises a DataSet the caller already holds. No command runs and no transaction state
        ''' is read.
        ''' </summary>
        Public Function GetXml(ByVal ds As DataSet, ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As String

            ' Nothing in gives Nothing out, with no entry added to exceptions.
            Try
                If Not ds Is Nothing Then
                    Return ds.GetXml
                Else
                    Return Nothing
                End If
            Catch ex As System.Exception
                Dim service As ExceptionService = BuildException(ex, "GetXml")
                exceptions.Add(service)
                service = Nothing
                Return Nothing
            Finally
                ds = Nothing
            End Try

        End Function
#End Region

#End Region

#Region "Convert To Schema XML"

#Region "Select Command"
        ''' <summary>
        ''' Returns the XSD of the select's DataSet, or Nothing when the select returned Nothing or
        ''' threw.
        ''' </summary>
        Public Function GetSchema(ByVal command As DBSelectCommand, _
                    ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As String

            ' GetXmlSchema returns the XSD of the tables and relations only, with no rows. The
            ' select still runs in full, so the query's cost is paid even though the rows are
            ' discarded.
            Dim ds As DataSet

            Try
                ds = ExecuteSelectCommand(command, exceptions)
                If Not ds Is Nothing Then
                    Return ds.GetXmlSchema
                Else
                    Return Nothing
                End If
            Catch ex As System.Exception
                Dim service As ExceptionService = BuildException(ex, "GetSchema")
                exceptions.Add(service)
                service = Nothing
                Return Nothing
            Finally
                ds = Nothing
            End Try

        End Function
#End Region

#Region "Select Package"

        ''' <summary>
        ''' XSD for the package's DataSet, including the relations the package adds. It is Nothing
        ''' after a single-provider failure.
        ''' </summary>
        Public Function GetSchema(ByVal Package As DBSelectPackage, _
                    ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As String

            Dim ds As DataSet

            Try
                ds = ExecuteSelectPackage(Package, exceptions)
                If Not ds Is Nothing Then
                    Return ds.GetXmlSchema
                Else
                    Return Nothing
                End If
            Catch ex As System.Exception
                Dim service As ExceptionService = BuildException(ex, "GetSchema")
                exceptions.Add(service)
                service = Nothing
                Return Nothing
            Finally
                ds = Nothing
            End Try

        End Function
#End Region

#Region "Dataset"
        ''' <summary>
        ''' Schema of a DataSet the caller already holds. No query runs.
        ''' </summary>
        Public Function GetSchema(ByVal ds As DataSet, _
                    ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As String

            Try
                If Not ds Is Nothing Then
                    Return ds.GetXmlSchema
                Else
                    Return Nothing
                End If
            Catch ex As System.Exception
                Dim service As ExceptionService = BuildException(ex, "GetSchema")
                exceptions.Add(service)
                service = Nothing
                Return Nothing
            Finally
                ds = Nothing
            End Try

        End Function
#End Region

#End Region

#Region "Convert To File XML"

#Region "Select Command"
        ''' <summary>
        ''' Runs the select and writes the result to filePath. False means the select returned
        ''' Nothing or the write threw.
        ''' </summary>
        Public Function SaveXml(ByVal command As DBSelectCommand, _
                                    ByVal filePath As String, _
                                    ByVal xmlMode As XmlWriteMode, _
                                    ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As Boolean

            ' WriteXml creates or overwrites filePath. xmlMode decides whether the schema is
            ' written inline (WriteSchema), left out (IgnoreSchema), or whether a DiffGram with
            ' original and current values is written.
            Dim ds As DataSet

            Try
                ds = ExecuteSelectCommand(command, exceptions)
                If Not ds Is Nothing Then
                    ds.WriteXml(filePath, xmlMode)
                    Return True
                Else
                    Return False
                End If
            Catch ex As System.Exception
                Dim service As ExceptionService = BuildException(ex, "SaveXml")
                exceptions.Add(service)
                service = Nothing
                Return False
            Finally
                ds = Nothing
            End Try

        End Function
#End Region

#Region "Select Package"
        ''' <summary>
        ''' Runs the package and writes its DataSet, relations included, to filePath.
        ''' </summary>
        Public Function SaveXml(ByVal Package As DBSelectPackage, _
                                    ByVal filePath As String, _
                                    ByVal xmlMode As XmlWriteMode, _
                                    ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As Boolean

            Dim ds As DataSet

            Try
                ds = ExecuteSelectPackage(Package, exceptions)
                If Not ds Is Nothing Then
                    ds.WriteXml(filePath, xmlMode)
                    Return True
                Else
                    Return False
                End If
            Catch ex As System.Exception
                Dim service As ExceptionService = BuildException(ex, "SaveXml")
                exceptions.Add(service)
                service = Nothing
                Return False
            Finally
                ds = Nothing
            End Try

        End Function

        ''' <summary>
        ''' Writes a DataSet the caller already holds. A Nothing ds returns False with no entry
        ''' added.
        ''' </summary>
        Public Function SaveXml(ByVal ds As DataSet, _
                                    ByVal filePath As String, _
                                    ByVal xmlMode As XmlWriteMode, _
                                    ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As Boolean

            Try
                If Not ds Is Nothing Then
                    ds.WriteXml(filePath, xmlMode)
                    Return True
                Else
                    Return False
                End If
            Catch ex As System.Exception
                Dim service As ExceptionService = BuildException(ex, "ExecuteSelectPackage")
                exceptions.Add(service)
                service = Nothing
                Return True
            Finally
                ds = Nothing
            End Try

        End Function

#End Region

        ''' <summary>
        ''' Friend, so only code in the same assembly can call it.
        ''' </summary>
        Friend Function SaveXml(ByVal dt As DataTable, _
                                    ByVal filePath As String, _
                                    ByVal xmlMode As XmlWriteMode, _
                                    ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As Boolean

            ' Writes the DataSet that owns dt, so every other table in that DataSet is written
            ' too, not only dt.
            Try
                If Not dt Is Nothing Then
                    dt.DataSet.WriteXml(filePath, xmlMode)
                    Return True
                Else
                    Return False
                End If
            Catch ex As System.Exception
                Dim service As ExceptionService = BuildException(ex, "ExecuteSelectPackage")
                exceptions.Add(service)
                service = Nothing
                Return True
            Finally
                dt = Nothing
            End Try

        End Function
#End Region

#Region "Convert To File Schema XML"

#Region "Select Command"
        Public Function SaveSchema(ByVal command As DBSelectCommand, _
                                    ByVal filePath As String, _
                                    ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As Boolean

            ' Runs the select in full only to write its schema to filePath.
            Dim ds As DataSet

            Try
                ds = ExecuteSelectCommand(command, exceptions)
                If Not ds Is Nothing Then
                    ' WriteXmlSchema creates or overwrites filePath with the XSD only.
                    ds.WriteXmlSchema(filePath)
                    Return True
                Else
                    Return False
                End If
            Catch ex As System.Exception
                Dim service As ExceptionService = BuildException(ex, "SaveSchema")
                exceptions.Add(service)
                service = Nothing
                Return False
            Finally
                ds = Nothing
            End Try

        End Function
#End Region

#Region "Select Package"
        ''' <summary>
        ''' Runs the package and writes only its schema, relations included, to filePath.
        ''' </summary>
        Public Function SaveSchema(ByVal package As DBSelectPackage, _
                                    ByVal filePath As String, _
                                    ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As Boolean

            Dim ds As DataSet

            Try
                ds = ExecuteSelectPackage(package, exceptions)
                If Not ds Is Nothing Then
                    ds.WriteXmlSchema(filePath)
                    Return True
                Else
                    Return False
                End If
            Catch ex As System.Exception
                Dim service As ExceptionService = BuildException(ex, "SaveSchema")
                exceptions.Add(service)
                service = Nothing
                Return False
            Finally
                ds = Nothing
            End Try

        End Function

        ''' <summary>
        ''' Writes the schema of a DataSet the caller already holds. No query runs.
        ''' </summary>
        Public Function SaveSchema(ByVal ds As DataSet, _
                                    ByVal filePath As String, _
                                    ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As Boolean

            Try
                If Not ds Is Nothing Then
                    ds.WriteXmlSchema(filePath)
                    Return True
                Else
                    Return False
                End If
            Catch ex As System.Exception
                Dim service As ExceptionService = BuildException(ex, "ExecuteSelectPackage")
                exceptions.Add(service)
                service = Nothing
                Return False
            Finally
                ds = Nothing
            End Try

        End Function
#End Region

#End Region

#Region "Load from XML File"
        ''' <summary>
        ''' Loads an XML file into the caller's DataSet. False means ds was Nothing or ReadXml
        ''' threw.
        ''' </summary>
        Public Function LoadXml(ByVal ds As DataSet, ByVal xmlMode As XmlReadMode, _
                                    ByVal filePath As String, _
                                    ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As Boolean

            ' ReadXml adds to what ds already holds rather than clearing it first. xmlMode decides
            ' how schema in the file, or missing from it, is handled.
            Try
                If Not ds Is Nothing Then
                    ds.ReadXml(filePath, xmlMode)
                    Return True
                Else
                    Return False
                End If
            Catch ex As System.Exception
                Dim service As ExceptionService = BuildException(ex, "ExecuteSelectPackage")
                exceptions.Add(service)
                service = Nothing
                Return False
            Finally
                ds = Nothing
            End Try

        End Function

        ''' <summary>
        ''' Adds the schema in filePath to the caller's DataSet. False means ds was Nothing or
        ''' reading threw.
        ''' </summary>
        Public Function LoadSchema(ByVal ds As DataSet, _
                                    ByVal filePath As String, _
                                    ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As Boolean

            ' ReadXmlSchema adds the tables, columns and relations described in the file to ds. No
            ' rows are read.
            Try
                If Not ds Is Nothing Then
                    ds.ReadXmlSchema(filePath)
                    Return True
                Else
                    Return False
                End If
            Catch ex As System.Exception
                Dim service As ExceptionService = BuildException(ex, "ExecuteSelectPackage")
                exceptions.Add(service)
                service = Nothing
                Return False
            Finally
                ds = Nothing
            End Try

        End Function
#End Region

#Region "BeginDistributedTransaction"
        ''' <summary>
        ''' Typical order: call this, run single commands such as ExecuteActionCommand, then call
        ''' CommitDistributedTransaction or RollbackDistributedTransaction with an exceptions
        ''' collection.
        ''' </summary>
        Public Sub BeginDistibutedTransaction()

            ' Ending the local flag does not commit or roll back the shared provider objects. Call
            ' CommitTransaction or RollbackTransaction first. After this line they report that no
            ' local transaction is active and leave the shared objects as they are.
            _localTransactionStarted = False
            ' ReadCommitted reaches only services created after this call.
            _isolationLevel = IsolationLevel.ReadCommitted
            _globalTransactionStarted = True
            ' A fresh list each time. Services held in a previous list that was never committed or
            ' rolled back are dropped without either.
            _globalTransactionObjects = New ArrayList

        End Sub

#End Region

#Region "BeginDistributedTransaction(ByVal isolationLevel As IsolationLevel)"
        ''' <summary>
        ''' Example: BeginDistributedTransaction(IsolationLevel.Serializable) followed by two
        ''' ExecuteActionCommand calls creates two services at Serializable. Both are held if they
        ''' open transactions.
        ''' </summary>
        Public Sub BeginDistributedTransaction(ByVal isolationLevel As IsolationLevel)

            _localTransactionStarted = False
            ' Applies to services created from now on. For the other effects, see the
            ' parameterless overload.
            _isolationLevel = isolationLevel
            _globalTransactionStarted = True
            _globalTransactionObjects = New ArrayList

        End Sub
#End Region

#Region "BeginTransaction"
        ''' <summary>
        ''' Typical order: BeginTransaction, any command methods, then CommitTransaction or
        ''' RollbackTransaction. Nothing is opened here; the first command for each provider creates
        ''' its shared object.
        ''' </summary>
        Public Sub BeginTransaction()

            ' Starting a local transaction clears the distributed flag but not
            ' _globalTransactionObjects. Services held there are neither committed nor rolled
            ' back, and CommitDistributedTransaction will then report that no distributed
            ' transaction is active.
            _localTransactionStarted = True
            _globalTransactionStarted = False
            ' The level reaches only shared objects created after this call. An object left over
            ' from an earlier local transaction keeps the level it was created with.
            _isolationLevel = IsolationLevel.ReadCommitted

        End Sub

#End Region

#Region "BeginTransaction(ByVal isolationLevel As IsolationLevel)"
        ''' <summary>
        ''' Same as the parameterless overload, with the given level recorded for shared objects
        ''' created afterwards.
        ''' </summary>
        Public Sub BeginTransaction(ByVal isolationLevel As IsolationLevel)

            _localTransactionStarted = True
            _globalTransactionStarted = False
            ' Example: BeginTransaction(IsolationLevel.Serializable) and then an Oracle command
            ' give GlobaOracleObject Serializable. A later BeginTransaction() resets
            ' _isolationLevel to ReadCommitted, but that object keeps Serializable until a commit
            ' or rollback clears it.
            _isolationLevel = isolationLevel

        End Sub

#End Region


#Region "CommitDistributedTransaction(ByVal exceptions As ExceptionCollection)"
        ''' <summary>
        ''' Commits every held service in the order it was added, and always ends the distributed
        ''' transaction. Example: an action on SQL Server and then one on Oracle, both held, are
        ''' committed SQL Server first.
        ''' </summary>
        Public Sub CommitDistributedTransaction(ByVal exceptions As ExceptionCollection)

            ' Both checks below throw only to reach the Catch, so every error here ends up in
            ' exceptions rather than with the caller.
            Try
                If _globalTransactionStarted = False Then
                    Throw New ApplicationException("There is no current distibuted active transaction")
                ElseIf _globalTransactionObjects Is Nothing OrElse _globalTransactionObjects.Count = 0 Then
                    ' A distributed transaction that ran only selects, readers, or commands whose
                    ' service reported no open transaction has an empty list and lands here.
                    Throw New ApplicationException("There is no current distibuted transaction objects")
                Else
                    Me.CommitTransactions(_globalTransactionObjects, exceptions)
                End If
            Catch ex As System.Exception
                Dim service As ExceptionService = BuildException(ex, "CommitTransaction")
                exceptions.Add(service)
                service = Nothing
            Finally
                ' The distributed transaction ends whatever happened above. A commit that failed
                ' part way cannot be retried or rolled back through this class afterwards, and
                ' services that did commit stay committed.
                _globalTransactionStarted = False
                _globalTransactionObjects = Nothing
            End Try


        End Sub

#End Region

#Region "RollbackDistributedTransaction"
        ''' <summary>
        ''' Rolls back every held service in the order it was added, then ends the distributed
        ''' transaction whatever the outcome.
        ''' </summary>
        Public Sub RollbackDistributedTransaction(ByVal exceptions As ExceptionCollection)

            Try
                If _globalTransactionStarted = False Then
                    ' Reported through exceptions, like every other error in this method.
                    Throw New ApplicationException("There is no current active transaction")
                ElseIf _globalTransactionObjects Is Nothing OrElse _globalTransactionObjects.Count = 0 Then
                    Throw New ApplicationException("There is no current transaction objects")
                Else
                    Me.RollBackTransactions(_globalTransactionObjects, exceptions)
                End If
            Catch ex As System.Exception
                Dim service As ExceptionService = BuildException(ex, "RollbackTransaction")
                exceptions.Add(service)
                service = Nothing
            Finally
                ' Ends the distributed transaction even when the rollback reported errors.
                _globalTransactionStarted = False
                _globalTransactionObjects = Nothing
            End Try


        End Sub

#End Region

#Region "CommitTransaction"
        ''' <summary>
        ''' Commits the shared object for GlobalProvider, closes its GlobalConnection and clears the
        ''' field, then always ends local mode.
        ''' </summary>
        Public Sub CommitTransaction(ByVal exceptions As ExceptionCollection)

            Try
                ' Example: a local transaction runs a SQL Server action and then an Oracle action.
                ' GlobalProvider is ORACLE, so only GlobaOracleObject is committed and cleared.
                ' GlobalSqlObject keeps its transaction and is reused by the next local
                ' transaction that touches SQL Server.
                If _localTransactionStarted = False Then
                    Throw New ApplicationException("There is no current local active transaction")
                Else
                    ' Only the shared object for the provider used last is committed; see
                    ' GlobalProvider.
                    Select Case GlobalProvider
                        Case EnumerationService.ProviderEnum.OLEDB
                            If GlobaOledbObject Is Nothing = False Then
                                ' A shared object with no Transaction is left in place and reused
                                ' by the next local transaction.
                                If GlobaOledbObject.Transaction Is Nothing = False Then
                                    ' GlobalConnection is closed after the commit here, while the
                                    ' per-call services close Command.Connection instead.
                                    GlobaOledbObject.Transaction.Commit()
                                    ' The connection is closed and the object dropped, so the next
                                    ' local transaction creates a fresh object with the isolation
                                    ' level current at that time.
                                    GlobaOledbObject.GlobalConnection.Close()
                                    GlobaOledbObject = Nothing
                                End If
                            End If
                        Case EnumerationService.ProviderEnum.ODBC
                            If GlobalOdbcObject Is Nothing = False Then
                                If GlobalOdbcObject.Transaction Is Nothing = False Then
                                    GlobalOdbcObject.Transaction.Commit()
                                    GlobalOdbcObject.GlobalConnection.Close()
                                    GlobalOdbcObject = Nothing
                                End If
                            End If
                        Case EnumerationService.ProviderEnum.SQLServer
                            If GlobalSqlObject Is Nothing = False Then
                                If GlobalSqlObject.Transaction Is Nothing = False Then
                                    GlobalSqlObject.Transaction.Commit()
                                    GlobalSqlObject.GlobalConnection.Close()
                                    GlobalSqlObject = Nothing
                                End If
                            End If
                        Case EnumerationService.ProviderEnum.ORACLE
                            If GlobaOracleObject Is Nothing = False Then
                                If GlobaOracleObject.Transaction Is Nothing = False Then
                                    GlobaOracleObject.Transaction.Commit()
                                    GlobaOracleObject.GlobalConnection.Close()
                                    GlobaOracleObject = Nothing
                                End If
                            End If
                    End Select
                End If
            Catch ex As System.Exception
                ' If Commit or Close throws, the field is not cleared. The object and its
                ' transaction stay, and the next local transaction for that provider reuses it.
                Dim service As ExceptionService = BuildException(ex, "CommitTransaction")
                exceptions.Add(service)
                service = Nothing
            Finally
                ' Local mode ends here even when the commit reported an error.
                _localTransactionStarted = False
            End Try


        End Sub

#End Region

#Region "RollbackTransaction"
        ''' <summary>
        ''' Rolls back the shared object for GlobalProvider, closes its GlobalConnection and clears
        ''' the field, then always ends local mode.
        ''' </summary>
        Public Sub RollbackTransaction(ByVal exceptions As ExceptionCollection)

            Try
                If _localTransactionStarted = False Then
                    Throw New ApplicationException("There is no current local active transaction")
                Else
                    ' Same as CommitTransaction, with Rollback in place of Commit. Only the object
                    ' for GlobalProvider is touched.
                    Select Case GlobalProvider
                        Case EnumerationService.ProviderEnum.OLEDB
                            If GlobaOledbObject Is Nothing = False Then
                                If GlobaOledbObject.Transaction Is Nothing = False Then
                                    GlobaOledbObject.Transaction.Rollback()
                                    GlobaOledbObject.GlobalConnection.Close()
                                    GlobaOledbObject = Nothing
                                End If
                            End If
                        Case EnumerationService.ProviderEnum.ODBC
                            If GlobalOdbcObject Is Nothing = False Then
                                If GlobalOdbcObject.Transaction Is Nothing = False Then
                                    GlobalOdbcObject.Transaction.Rollback()
                                    GlobalOdbcObject.GlobalConnection.Close()
                                    GlobalOdbcObject = Nothing
                                End If
                            End If
                        Case EnumerationService.ProviderEnum.SQLServer
                            If GlobalSqlObject Is Nothing = False Then
                                If GlobalSqlObject.Transaction Is Nothing = False Then
                                    GlobalSqlObject.Transaction.Rollback()
                                    GlobalSqlObject.GlobalConnection.Close()
                                    GlobalSqlObject = Nothing
                                End If
                            End If
                        Case EnumerationService.ProviderEnum.ORACLE
                            If GlobaOracleObject Is Nothing = False Then
                                If GlobaOracleObject.Transaction Is Nothing = False Then
                                    GlobaOracleObject.Transaction.Rollback()
                                    GlobaOracleObject.GlobalConnection.Close()
                                    GlobaOracleObject = Nothing
                                End If
                            End If
                    End Select
                End If
            Catch ex As System.Exception
                ' Entries from a failed local rollback carry the label RolabackTransaction.
                Dim service As ExceptionService = BuildException(ex, "RolabackTransaction")
                exceptions.Add(service)
                service = Nothing
            Finally
                _localTransactionStarted = False
            End Try


        End Sub

#End Region

#Region "RollbackTransactions"
        ''' <summary>
        ''' Called by RollbackDistributedTransaction with the held list, and by the package methods
        ''' with their commitsToBeDone list.
        ''' </summary>
        Private Sub RollBackTransactions(ByVal transactionObjects As ArrayList, _
                    ByVal exceptions As ExceptionCollection)

            ' Rolls back each held service in list order. Each service is handled on its own: a
            ' failure is added to exceptions and the loop goes on. The connection is closed
            ' whether or not the rollback worked, and entries of any other type are skipped.
            Dim obj As Object
            ' sql is declared outside the loop. The other types use locals declared inside their
            ' own branch.
            Dim sql As SqlServerService
            For Each obj In transactionObjects
                ' Each entry is tested against the four service types in turn, and the first match
                ' handles it.
                If TypeOf (obj) Is SqlServerService Then
                    sql = CType(obj, SqlServerService)
                    Try
                        If sql.Transaction Is Nothing = False Then
                            ' A service with no Transaction skips the rollback but still has its
                            ' connection closed below.
                            sql.Transaction.Rollback()
                        End If
                    Catch ex As System.Exception
                        Dim errorService As ExceptionService = BuildException(ex, "RollBackTransactions")
                        exceptions.Add(errorService)
                        errorService = Nothing
                    Finally
                        ' Command must still be set on every held service. The execute methods
                        ' clear it only when no distributed transaction is active, which is
                        ' exactly when the service is not held.
                        If sql.Command.Connection.State = ConnectionState.Open Then
                            sql.Command.Connection.Close()
                        End If
                        ' Clearing Command ends this class's use of the service. Nothing here
                        ' reuses it after the list is dropped.
                        sql.Command = Nothing
                    End Try
                ElseIf TypeOf (obj) Is OleDbService Then
                    Dim ole As OleDbService = CType(obj, OleDbService)
                    Try
                        If ole.Transaction Is Nothing = False Then
                            ole.Transaction.Rollback()
                        End If
                    Catch ex As System.Exception
                        Dim errorService As ExceptionService = BuildException(ex, "RollBackTransactions")
                        exceptions.Add(errorService)
                        errorService = Nothing
                    Finally
                        If ole.Command.Connection.State = ConnectionState.Open Then
                            ole.Command.Connection.Close()
                        End If
                        ole.Command = Nothing
                    End Try
                ElseIf TypeOf (obj) Is OracleService Then
                    Dim orc As OracleService = CType(obj, OracleService)
                    Try
                        If orc.Transaction Is Nothing = False Then
                            orc.Transaction.Rollback()
                        End If
                    Catch ex As System.Exception
                        Dim errorService As ExceptionService = BuildException(ex, "RollBackTransactions")
                        exceptions.Add(errorService)
                        errorService = Nothing
                    Finally
                        If orc.Command.Connection.State = ConnectionState.Open Then
                            orc.Command.Connection.Close()
                        End If
                        orc.Command = Nothing
                    End Try
                ElseIf TypeOf (obj) Is OdbcService Then
                    Dim odbc As OdbcService = CType(obj, OdbcService)
                    Try
                        If odbc.Transaction Is Nothing = False Then
                            odbc.Transaction.Rollback()
                        End If
                    Catch ex As System.Exception
                        Dim errorService As ExceptionService = BuildException(ex, "RollBackTransactions")
                        exceptions.Add(errorService)
                        errorService = Nothing
                    Finally
                        If odbc.Command.Connection.State = ConnectionState.Open Then
                            odbc.Command.Connection.Close()
                        End If
                        odbc.Command = Nothing
                    End Try
                End If
            Next

        End Sub
#End Region

#Region "CommitTransactions"
        ''' <summary>
        ''' Called by CommitDistributedTransaction with the held list, and by the package methods
        ''' with their commitsToBeDone list.
        ''' </summary>
        Private Sub CommitTransactions(ByVal transactionObjects As ArrayList, _
                    ByVal exceptions As ExceptionCollection)

            ' Commits each held service in list order, one at a time. There is no two-phase step.
            ' If a later commit fails, earlier ones stay committed, and the failure only appears
            ' in exceptions. The connection is closed whether or not the commit worked, and
            ' entries of any other type are skipped.
            Dim obj As Object
            Dim sql As SqlServerService
            ' Example: three services where the second commit throws. The first stays committed,
            ' the second's error is added to exceptions, and the third is still committed.
            For Each obj In transactionObjects
                If TypeOf (obj) Is SqlServerService Then
                    sql = CType(obj, SqlServerService)
                    Try
                        If sql.Transaction Is Nothing = False Then
                            ' A service whose Transaction is Nothing is not committed, but its
                            ' connection is still closed below.
                            sql.Transaction.Commit()
                        End If
                    Catch ex As System.Exception
                        Dim errorService As ExceptionService = BuildException(ex, "CommitTransactions")
                        exceptions.Add(errorService)
                        errorService = Nothing
                    Finally
                        If sql.Command.Connection.State = ConnectionState.Open Then
                            sql.Command.Connection.Close()
                        End If
                        sql.Command = Nothing
                    End Try
                ElseIf TypeOf (obj) Is OleDbService Then
                    Dim ole As OleDbService = CType(obj, OleDbService)
                    Try
                        If ole.Transaction Is Nothing = False Then
                            ole.Transaction.Commit()
                        End If
                    Catch ex As System.Exception
                        Dim errorService As ExceptionService = BuildException(ex, "CommitTransactions")
                        exceptions.Add(errorService)
                        errorService = Nothing
                    Finally
                        If ole.Command.Connection.State = ConnectionState.Open Then
                            ole.Command.Connection.Close()
                        End If
                        ole.Command = Nothing
                    End Try
                ElseIf TypeOf (obj) Is OracleService Then
                    Dim orc As OracleService = CType(obj, OracleService)
                    Try
                        If orc.Transaction Is Nothing = False Then
                            orc.Transaction.Commit()
                        End If
                    Catch ex As System.Exception
                        Dim errorService As ExceptionService = BuildException(ex, "CommitTransactions")
                        exceptions.Add(errorService)
                        errorService = Nothing
                    Finally
                        If orc.Command.Connection.State = ConnectionState.Open Then
                            orc.Command.Connection.Close()
                        End If
                        orc.Command = Nothing
                    End Try
                ElseIf TypeOf (obj) Is OdbcService Then
                    Dim odbc As OdbcService = CType(obj, OdbcService)
                    Try
                        If odbc.Transaction Is Nothing = False Then
                            odbc.Transaction.Commit()
                        End If
                    Catch ex As System.Exception
                        Dim errorService As ExceptionService = BuildException(ex, "CommitTransactions")
                        exceptions.Add(errorService)
                        errorService = Nothing
                    Finally
                        If odbc.Command.Connection.State = ConnectionState.Open Then
                            odbc.Command.Connection.Close()
                        End If
                        odbc.Command = Nothing
                    End Try
                End If
            Next

        End Sub
#End Region

#Region "BuildException"
        ''' <summary>
        ''' Every Catch in this class turns its exception into an ExceptionService here before
        ''' adding it to the caller's collection.
        ''' </summary>
        Private Function BuildException(ByVal ex As System.Exception, ByVal methodName As String) As ExceptionService

            ' Only the message, source and stack trace of ex are kept, under the label methodName.
            ' The exception's type and InnerException are not carried over.
            Dim service As New ExceptionService
            service.Message = ex.Message
            service.ErrorSource = ex.Source
            service.ErrorStack = ex.StackTrace
            service.MethodName = methodName
            ' RuleViolation is always False for entries built here.
            service.RuleViolation = False
            Return service

        End Function
#End Region

    End Class
End Namespace

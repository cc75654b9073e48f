Imports System.Data
Imports RalvoRix.Data
Imports RalvoRix.Enum.EnumerationService
Imports Xunit

''' <summary>
''' DataService over ODBC (Debian's SQLite3 driver) on a database file the test makes.
''' </summary>
Public Class DataServiceTests
    Inherits TestBase

    ''' <summary>
    ''' Connection string from Db for a new SQLite database; every test in the class reads and
    ''' writes through it.
    ''' </summary>
    Private ReadOnly Shop As String
    ''' <summary>
    ''' One DataService per test instance; the tests call BeginTransaction or the distributed begin
    ''' on it, then run Execute calls and commit or roll back on the same object, so transaction
    ''' state lives here between calls.
    ''' </summary>
    Private ReadOnly Data As New DataService

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test starts from these three customers.
    ''' </summary>
    Public Sub New()
        Shop = Db("shop")
        Sql(Shop, "CREATE TABLE Customer(Id INTEGER PRIMARY KEY, Name TEXT NOT NULL, Email TEXT, Age INTEGER)")
        ' Cid's email is NULL; the batch test's DELETE and the select order checks depend on it.
        Sql(Shop, "INSERT INTO Customer VALUES (?,?,?,?),(?,?,?,?),(?,?,?,?)", 1, "Ann", "ann@example.com", 30, 2, "Bob", "bob@example.com", 40, 3, "Cid", DBNull.Value, 50)
    End Sub

    ''' <summary>
    ''' Every parameter from this helper is an input of size 50.
    ''' </summary>
    Private Function Param(ByVal name As String, ByVal type As DbType, ByVal value As Object) As DBParameter
        Dim p As New DBParameter
        p.ParameterName = name
        p.ParameterType = type
        p.ParameterValue = value
        p.ParameterSize = 50
        p.ParameterDirection = ParameterDirection.Input
        Return p
    End Function

    Private Function Action(ByVal connection As String, ByVal text As String, ByVal ParamArray values() As Object) As DBActionCommand
        Dim c As New DBActionCommand
        c.ProviderType = ProviderEnum.ODBC
        c.ConnectionString = connection
        c.CommandText = text
        For i As Integer = 0 To values.Length - 1
            c.Parameters.Add(Param("@p" & i, If(TypeOf values(i) Is String, DbType.String, DbType.Int32), values(i)))
        Next
        Return c
    End Function

    ''' <summary>
    ''' Always runs against Shop; TableName names the DataTable the result is loaded into.
    ''' </summary>
    Private Function SelectCommand(ByVal text As String, ByVal table As String) As DBSelectCommand
        Dim c As New DBSelectCommand
        c.ProviderType = ProviderEnum.ODBC
        c.ConnectionString = Shop
        c.CommandText = text
        c.TableName = table
        Return c
    End Function

    <Fact>
    Public Sub SelectFillsNamedTableWithMaxRecordsAndSchema()
        Dim cmd As DBSelectCommand = SelectCommand("SELECT Id, Name, Email, Age FROM Customer ORDER BY Id", "Customers")
        cmd.Name = "Shop"
        cmd.MaxRecords = 2
        cmd.FillSchema = True
        Dim ds As DataSet = Data.ExecuteSelectCommand(cmd, Errors)
        Assert.True(Errors.Count = 0, Messages())
        Assert.Equal("Shop", ds.DataSetName)
        Dim t As DataTable = ds.Tables("Customers")
        Assert.Equal(2, t.Rows.Count)
        ' Only the named table exists; no default table is added beside it.
        Assert.Equal(1, ds.Tables.Count)
        Assert.Equal("Ann", t.Rows(0)("Name"))
        Assert.Equal("Id", t.PrimaryKey(0).ColumnName)

        Dim filled As New DataSet
        ' This overload fills a DataSet the caller owns and reports success as a Boolean.
        Assert.True(Data.ExecuteSelectCommand(SelectCommand("SELECT * FROM Customer", "All"), filled, Errors))
        Assert.Equal(3, filled.Tables("All").Rows.Count)
    End Sub

    <Fact>
    Public Sub ActionCommandRunsWithPositionalParametersAndCommits()
        Dim insert As DBActionCommand = Action(Shop, "INSERT INTO Customer(Id, Name, Age) VALUES (?, ?, ?)", 4, "Dan", 20)
        insert.UseTransaction = True
        Assert.True(Data.ExecuteActionCommand(insert, Errors), Messages())
        ' The outcome of the command's own transaction is kept on the command.
        Assert.Equal(TransactionStatus.Success, insert.TransactionStatus)
        ' Dan is visible to a plain query afterwards, so the insert was committed.
        Assert.Equal("Dan", CStr(Sql(Shop, "SELECT Name FROM Customer WHERE Id = ?", 4)))

        ' A failing statement is reported, not thrown.
        Assert.False(Data.ExecuteActionCommand(Action(Shop, "INSERT INTO Nowhere VALUES (?)", 1), Errors))
        ' Exactly one error: the table that does not exist.
        Assert.Equal(1, Errors.Count)
    End Sub

    <Fact>
    Public Sub ScalarCommandReturnsOneValue()
        Dim cmd As New DBScalarCommand
        cmd.ProviderType = ProviderEnum.ODBC
        cmd.ConnectionString = Shop
        cmd.CommandText = "SELECT COUNT(*) FROM Customer WHERE Age > ?"
        cmd.Parameters.Add(Param("@age", DbType.Int32, 35))
        ' Ages 40 and 50 exceed 35, so the count is 2; it comes back as Object and is converted
        ' with CInt.
        Assert.Equal(2, CInt(Data.ExecuteScalarCommand(cmd, Errors)))
        Assert.Equal(0, Errors.Count)
    End Sub

    <Fact>
    Public Sub ReaderReadsRowsAndClosesItsConnection()
        ' ExecuteReader returns Object, so it is cast; the caller reads every row and then closes
        ' the reader.
        Dim reader As IDataReader = CType(Data.ExecuteReader(SelectCommand("SELECT Name FROM Customer ORDER BY Id", "c"), Errors), IDataReader)
        Dim names As New List(Of String)
        While reader.Read()
            names.Add(reader.GetString(0))
        End While
        reader.Close()
        ' Rows arrive in Id order, Cid included despite the NULL email.
        Assert.Equal({"Ann", "Bob", "Cid"}, names.ToArray())
        Assert.Equal(0, Errors.Count)
    End Sub

    <Fact>
    Public Sub BatchCommandRunsEveryStatement()
        Dim batch As New DBBatchCommand
        batch.ProviderType = ProviderEnum.ODBC
        batch.ConnectionString = Shop
        batch.UseTransaction = True
        batch.CommandText.Add("UPDATE Customer SET Age = Age * 2")
        batch.CommandText.Add("DELETE FROM Customer WHERE Email IS NULL")
        Assert.True(Data.ExecuteBatchCommand(batch, Errors), Messages())
        ' Worked: ages 30, 40, 50 double to 60, 80, 100; deleting Cid (NULL email) removes 100,
        ' leaving 140.
        Assert.Equal(140L, CLng(Sql(Shop, "SELECT SUM(Age) FROM Customer")))

        ' Without a transaction every statement runs, and a failed one is reported.
        Dim loose As New DBBatchCommand
        loose.ProviderType = ProviderEnum.ODBC
        loose.ConnectionString = Shop
        loose.CommandText.Add("UPDATE Nowhere SET Age = 1")
        loose.CommandText.Add("UPDATE Customer SET Age = 1")
        ' The first UPDATE fails on the missing table, so the call returns False and the status is
        ' Fail.
        Assert.False(Data.ExecuteBatchCommand(loose, Errors))
        Assert.Equal(TransactionStatus.Fail, loose.TransactionStatus)
        ' The second UPDATE still ran and set both remaining ages to 1, so the sum is 2.
        Assert.Equal(2L, CLng(Sql(Shop, "SELECT SUM(Age) FROM Customer")))
    End Sub

    <Fact>
    Public Sub UpdateCommandWritesDataSetAndDataTableChanges()
        Dim cmd As DBSelectCommand = SelectCommand("SELECT Id, Name, Email, Age FROM Customer", "Customer")
        cmd.InsertCommand = Action(Shop, "INSERT INTO Customer(Id, Name) VALUES (?, ?)")
        ' SourceColumn makes each changed row supply the value; parameters are added in the order
        ' of the ? markers.
        cmd.InsertCommand.Parameters.Add(Column("@Id", DbType.Int32, "Id"))
        cmd.InsertCommand.Parameters.Add(Column("@Name", DbType.String, "Name"))
        cmd.UpdateCommand = Action(Shop, "UPDATE Customer SET Name = ? WHERE Id = ?")
        ' SET Name comes before WHERE Id, so Name is added first.
        cmd.UpdateCommand.Parameters.Add(Column("@Name", DbType.String, "Name"))
        cmd.UpdateCommand.Parameters.Add(Column("@Id", DbType.Int32, "Id"))
        cmd.DeleteCommand = Action(Shop, "DELETE FROM Customer WHERE Id = ?")
        cmd.DeleteCommand.Parameters.Add(Column("@Id", DbType.Int32, "Id"))

        Dim ds As DataSet = Data.ExecuteSelectCommand(cmd, Errors)
        Dim t As DataTable = ds.Tables("Customer")
        ' One edit, one delete and one insert, so each of the three commands runs once.
        t.Select("Id = 1")(0)("Name") = "Anna"
        t.Select("Id = 2")(0).Delete()
        t.Rows.Add(5, "Eve")
        Assert.True(Data.ExecuteUpdateCommand(cmd, ds, Errors), Messages())
        ' group_concat over an Id-ordered subquery gives a stable list: Ann renamed, Bob gone, Eve
        ' added.
        Assert.Equal("Anna,Cid,Eve", CStr(Sql(Shop, "SELECT group_concat(Name) FROM (SELECT Name FROM Customer ORDER BY Id)")))

        ' AcceptChanges leaves Fay as the only pending change for the DataTable overload.
        t.AcceptChanges()
        t.Rows.Add(6, "Fay")
        Assert.True(Data.ExecuteUpdateCommand(cmd, t, Errors), Messages())
        ' Anna, Cid, Eve and Fay make four rows.
        Assert.Equal(4L, CLng(Sql(Shop, "SELECT COUNT(*) FROM Customer")))
    End Sub

    <Fact>
    Public Sub UpdateInATransactionRunsCustomCommandsInIt()
        Dim cmd As DBSelectCommand = SelectCommand("SELECT Id, Name, Email, Age FROM Customer ORDER BY Id", "Customer")
        cmd.UseTransaction = True
        cmd.UpdateCommand = Action(Shop, "UPDATE Customer SET Name = ? WHERE Id = ?")
        cmd.UpdateCommand.Parameters.Add(Column("@Name", DbType.String, "Name"))
        cmd.UpdateCommand.Parameters.Add(Column("@Id", DbType.Int32, "Id"))
        ' The same two cases run once through the DataSet overload and once through the DataTable
        ' overload.
        For Each asTable As Boolean In {False, True}
            ' The second row breaks NOT NULL, so the first one is rolled back with it.
            Dim ds As DataSet = Data.ExecuteSelectCommand(cmd, Errors)
            ds.Tables("Customer").Rows(0)("Name") = "Anna"
            ds.Tables("Customer").Rows(1)("Name") = DBNull.Value
            ' The failure comes back as False, not as an exception.
            Assert.False(If(asTable, Data.ExecuteUpdateCommand(cmd, ds.Tables("Customer"), Errors), Data.ExecuteUpdateCommand(cmd, ds, Errors)))
            ' Ann is unchanged, so the first row's update was undone along with the failing one.
            Assert.Equal("Ann", CStr(Sql(Shop, "SELECT Name FROM Customer WHERE Id = ?", 1)))

            ' In a local transaction, RollbackTransaction undoes them.
            ds = Data.ExecuteSelectCommand(cmd, Errors)
            ds.Tables("Customer").Rows(0)("Name") = "Anna"
            Data.BeginTransaction()
            Assert.True(If(asTable, Data.ExecuteUpdateCommand(cmd, ds.Tables("Customer"), Errors), Data.ExecuteUpdateCommand(cmd, ds, Errors)), Messages())
            Data.RollbackTransaction(Errors)
            ' The update returned True, yet Ann is back, so it did not commit past the local
            ' transaction.
            Assert.Equal("Ann", CStr(Sql(Shop, "SELECT Name FROM Customer WHERE Id = ?", 1)))
        Next
    End Sub

    ''' <summary>
    ''' The parameter gets no value of its own; SourceColumn makes each row supply it.
    ''' </summary>
    Private Function Column(ByVal name As String, ByVal type As DbType, ByVal source As String) As DBParameter
        Dim p As DBParameter = Param(name, type, Nothing)
        p.SourceColumn = source
        Return p
    End Function

    ''' <summary>
    ''' Source may be Nothing when the rows are passed in as a DataTable.
    ''' </summary>
    Private Function Transfer(ByVal source As DBSelectCommand) As DBTransferCommand
        Dim t As New DBTransferCommand
        t.Name = "ToCustomer"
        t.ProviderType = ProviderEnum.ODBC
        t.ConnectionString = Shop
        t.TableName = "Customer"
        t.SourceCommand = source
        t.FieldMappings.Add(New DBFieldMapping("Id", "Id", DbType.Int32))
        Dim name As New DBFieldMapping("Name", "Name", DbType.String)
        ' Rules: Name must be non-null, Email must be an email address, and Age defaults to 18
        ' when missing and must be at least 1.
        name.DBRules.Add(New DBRule(DBRuleEnum.IsNotNull))
        t.FieldMappings.Add(name)
        Dim email As New DBFieldMapping("Email", "Email", DbType.String)
        email.DBRules.Add(New DBRule(DBRuleEnum.IsEmail))
        t.FieldMappings.Add(email)
        Dim age As New DBFieldMapping("Age", "Age", DbType.Int32)
        age.DBRules.Add(New DBRule(DBRuleEnum.DefaultValue, 18))
        age.DBRules.Add(New DBRule(DBRuleEnum.MinValue, 1))
        t.FieldMappings.Add(age)
        Return t
    End Function

    <Fact>
    Public Sub TransferAppliesMappingsRulesAndKeepsFailedRecords()
        Sql(Shop, "CREATE TABLE Staging(Id INTEGER, Name TEXT, Email TEXT, Age INTEGER)")
        ' Worked: Gus has no age and gets 18; Hal's email fails; the nameless row fails IsNotNull;
        ' Ivy's age 0 fails MinValue 1.
        Sql(Shop, "INSERT INTO Staging VALUES (?,?,?,?),(?,?,?,?),(?,?,?,?),(?,?,?,?)", 10, "Gus", "gus@example.com", DBNull.Value, 11, "Hal", "no-mail", 30, 12, DBNull.Value, "x@example.com", 20, 13, "Ivy", "ivy@example.com", 0)
        Dim dts As DBTransferCommand = Transfer(SelectCommand("SELECT * FROM Staging", "Staging"))

        ' True even though three rows fail: rejected rows go to FailedRecords instead of failing
        ' the command.
        Assert.True(Data.ExecuteDTSCommand(dts, Errors))
        Assert.Equal(18L, CLng(Sql(Shop, "SELECT Age FROM Customer WHERE Id = ?", 10)))
        ' The three customers plus Gus.
        Assert.Equal(4L, CLng(Sql(Shop, "SELECT COUNT(*) FROM Customer")))
        Assert.Equal(3, dts.FailedRecords.Rows.Count)
        ' The first failed row is Hal, and its RowError names the email rule.
        Assert.Contains("email", dts.FailedRecords.Rows(0).RowError)
        ' One error per rejected row.
        Assert.Equal(3, Errors.Count)

        ' From a DataTable, updating the rows whose key exists and inserting the others.
        Dim rows As New DataTable
        rows.Columns.Add("Id", GetType(Integer))
        rows.Columns.Add("Name", GetType(String))
        rows.Columns.Add("Email", GetType(String))
        rows.Columns.Add("Age", GetType(Integer))
        rows.Rows.Add(1, "Ann B", "ann@example.com", 31)
        rows.Rows.Add(7, "Jo", "jo@example.com", DBNull.Value)
        Dim upsert As DBTransferCommand = Transfer(Nothing)
        ' With UpdateData and a key on Id, a row whose Id exists is updated and the others are
        ' inserted.
        upsert.UpdateData = True
        upsert.UseTransaction = True
        upsert.UpdateKeys.Add(New DBUpdateKey("Id", "Id", DbType.Int32))
        Errors.Clear()
        Assert.True(Data.ExecuteDTSCommand(upsert, rows, Errors), Messages())
        Assert.Equal("Ann B", CStr(Sql(Shop, "SELECT Name FROM Customer WHERE Id = ?", 1)))
        ' Jo's DBNull age takes the default 18 on the insert path as well.
        Assert.Equal(18L, CLng(Sql(Shop, "SELECT Age FROM Customer WHERE Id = ?", 7)))
    End Sub

    <Fact>
    Public Sub TransferWritesBinaryValuesLongerThan50Bytes()
        Sql(Shop, "CREATE TABLE Picture(Id INTEGER PRIMARY KEY, Data BLOB)")
        Dim rows As New DataTable
        rows.Columns.Add("Id", GetType(Integer))
        rows.Columns.Add("Data", GetType(Byte()))
        ' New Byte(99) holds 100 bytes.
        rows.Rows.Add(1, New Byte(99) {})
        Dim pictures As New DBTransferCommand
        pictures.Name = "ToPicture"
        pictures.ProviderType = ProviderEnum.ODBC
        pictures.ConnectionString = Shop
        pictures.TableName = "Picture"
        pictures.FieldMappings.Add(New DBFieldMapping("Id", "Id", DbType.Int32))
        pictures.FieldMappings.Add(New DBFieldMapping("Data", "Data", DbType.Binary))
        ' With no source command, the rows come from the DataTable passed in.
        Assert.True(Data.ExecuteDTSCommand(pictures, rows, Errors), Messages())

        ' A new Id, so the second run inserts again instead of colliding with the primary key.
        rows.Rows(0)("Id") = 2
        ' The same write inside a local transaction, committed after the call.
        Data.BeginTransaction()
        Assert.True(Data.ExecuteDTSCommand(pictures, rows, Errors), Messages())
        Data.CommitTransaction(Errors)
        ' Both stored values keep all 100 bytes.
        Assert.Equal("100,100", CStr(Sql(Shop, "SELECT group_concat(length(Data)) FROM (SELECT Data FROM Picture ORDER BY Id)")))
    End Sub

    Private Function Scalar(ByVal connection As String, ByVal text As String) As DBScalarCommand
        Dim c As New DBScalarCommand
        c.ProviderType = ProviderEnum.ODBC
        c.ConnectionString = connection
        c.CommandText = text
        Return c
    End Function

    <Fact>
    Public Sub PackagesRunSelectScalarActionUpdateAndTransferCommands()
        Sql(Shop, "CREATE TABLE Orders(OrderId INTEGER PRIMARY KEY, CustomerId INTEGER, Total INTEGER)")
        Sql(Shop, "INSERT INTO Orders VALUES (?,?,?),(?,?,?),(?,?,?)", 100, 1, 5, 101, 1, 7, 102, 2, 9)

        Dim selects As New DBSelectPackage
        selects.DatasetName = "Shop"
        selects.Commands.Add(SelectCommand("SELECT * FROM Customer ORDER BY Id", "Customer"))
        selects.Commands.Add(SelectCommand("SELECT * FROM Orders", "Orders"))
        ' The relation links Customer.Id to Orders.CustomerId within the returned DataSet.
        selects.Relations.Add(New DBRelation("CustomerOrders", "Customer", "Orders", {"Id"}, {"CustomerId"}))
        Dim ds As DataSet = Data.ExecuteSelectPackage(selects, Errors)
        Assert.True(Errors.Count = 0, Messages())
        Assert.Equal("Shop", ds.DataSetName)
        ' Ann, first by Id, owns orders 100 and 101.
        Assert.Equal(2, ds.Tables("Customer").Rows(0).GetChildRows("CustomerOrders").Length)

        Dim scalars As New DBScalarPackage
        scalars.Commands.Add(Scalar(Shop, "SELECT COUNT(*) FROM Customer"))
        scalars.Commands.Add(Scalar(Shop, "SELECT SUM(Total) FROM Orders"))
        ' Results come back in command order.
        Dim values As ArrayList = Data.ExecuteScalarPackage(scalars, Errors)
        Assert.Equal(3, CInt(values(0)))
        ' 5 + 7 + 9 = 21.
        Assert.Equal(21, CInt(values(1)))

        Dim updates As New DBSelectPackage
        Dim orders As DBSelectCommand = SelectCommand("SELECT * FROM Orders", "Orders")
        orders.UpdateCommand = Action(Shop, "UPDATE Orders SET Total = ? WHERE OrderId = ?")
        orders.UpdateCommand.Parameters.Add(Column("@Total", DbType.Int32, "Total"))
        orders.UpdateCommand.Parameters.Add(Column("@OrderId", DbType.Int32, "OrderId"))
        updates.Commands.Add(orders)
        ds.Tables("Orders").Select("OrderId = 100")(0)("Total") = 50
        ' Only order 100 changed, to 50, so the total becomes 50 + 7 + 9 = 66.
        Assert.True(Data.ExecuteUpdatePackage(updates, ds, Errors), Messages())
        Assert.Equal(66L, CLng(Sql(Shop, "SELECT SUM(Total) FROM Orders")))

        Dim actions As New DBActionPackage
        ' Bob's orders are deleted before Bob himself.
        actions.Commands.Add(Action(Shop, "DELETE FROM Orders WHERE CustomerId = ?", 2))
        actions.Commands.Add(Action(Shop, "DELETE FROM Customer WHERE Id = ?", 2))
        For Each c As DBActionCommand In actions.Commands
            c.UseTransaction = True
        Next
        Assert.True(Data.ExecuteActionPackage(actions, Errors), Messages())
        ' Ann and Cid remain.
        Assert.Equal(2L, CLng(Sql(Shop, "SELECT COUNT(*) FROM Customer")))

        Sql(Shop, "CREATE TABLE Staging(Id INTEGER, Name TEXT, Email TEXT, Age INTEGER)")
        Sql(Shop, "INSERT INTO Staging VALUES (?,?,?,?)", 20, "Kim", "kim@example.com", 44)
        Dim transfers As New DBTransferPackage
        transfers.Commands.Add(Transfer(SelectCommand("SELECT * FROM Staging", "Staging")))
        Assert.True(Data.ExecuteDTSPackage(transfers, Errors), Messages())
        ' Kim passes every rule and is inserted with Id 20.
        Assert.Equal("Kim", CStr(Sql(Shop, "SELECT Name FROM Customer WHERE Id = ?", 20)))
    End Sub

    <Fact>
    Public Sub UpdatePackageRollsBackAFailedTransactionalCommandAndReportsEveryTable()
        Sql(Shop, "CREATE TABLE Orders(OrderId INTEGER PRIMARY KEY, CustomerId INTEGER, Total INTEGER NOT NULL)")
        Sql(Shop, "INSERT INTO Orders VALUES (?,?,?),(?,?,?)", 100, 1, 5, 101, 1, 7)
        Dim orders As DBSelectCommand = SelectCommand("SELECT * FROM Orders ORDER BY OrderId", "Orders")
        orders.UseTransaction = True
        orders.UpdateCommand = Action(Shop, "UPDATE Orders SET Total = ? WHERE OrderId = ?")
        orders.UpdateCommand.Parameters.Add(Column("@Total", DbType.Int32, "Total"))
        orders.UpdateCommand.Parameters.Add(Column("@OrderId", DbType.Int32, "OrderId"))
        Dim updates As New DBSelectPackage
        updates.Commands.Add(SelectCommand("SELECT * FROM Customer ORDER BY Id", "Customer"))
        updates.Commands.Add(orders)
        Dim ds As DataSet = Data.ExecuteSelectPackage(updates, Errors)
        ' The customer row fails outside the transaction; the second order row fails inside it.
        ds.Tables("Customer").Rows(0)("Name") = DBNull.Value
        ds.Tables("Orders").Rows(0)("Total") = 50
        ds.Tables("Orders").Rows(1)("Total") = DBNull.Value
        ' False because at least one table failed.
        Assert.False(Data.ExecuteUpdatePackage(updates, ds, Errors))
        ' Order 100's edit shared a transaction with the failing order 101, so it was rolled back
        ' to 5.
        Assert.Equal(5L, CLng(Sql(Shop, "SELECT Total FROM Orders WHERE OrderId = ?", 100)))
        ' The customer failure, outside the transaction, is still reported, named by table and
        ' column.
        Assert.Contains("Customer.Name", Messages())
    End Sub

    <Fact>
    Public Sub PackagesCommitNothingWhenALaterCommandCannotBeBuilt()
        Dim actions As New DBActionPackage
        actions.Commands.Add(Action(Shop, "DELETE FROM Customer WHERE Id = ?", 1))
        ' A command with no text follows the delete; the package fails on it.
        actions.Commands.Add(Action(Shop, Nothing))
        For Each c As DBActionCommand In actions.Commands
            c.UseTransaction = True
        Next
        Assert.False(Data.ExecuteActionPackage(actions, Errors))

        Dim customers As DBSelectCommand = SelectCommand("SELECT * FROM Customer", "Customer")
        customers.UseTransaction = True
        Dim updates As New DBSelectPackage
        updates.Commands.Add(customers)
        ' The second select has no text, so the package cannot run it.
        updates.Commands.Add(SelectCommand(Nothing, "Orders"))
        Dim ds As DataSet = Data.ExecuteSelectCommand(customers, Errors)
        ds.Tables("Customer").Rows(0).Delete()
        ' The deletion of the first customer row must not be kept.
        Assert.False(Data.ExecuteUpdatePackage(updates, ds, Errors))

        Dim transfers As New DBTransferPackage
        transfers.Commands.Add(Transfer(SelectCommand("SELECT 9 AS Id, 'Zoe' AS Name, 'zoe@example.com' AS Email, 20 AS Age", "Zoe")))
        transfers.Commands.Add(Transfer(SelectCommand("SELECT 10 AS Id", "Nobody")))
        transfers.Commands(0).UseTransaction = True
        ' A transfer with no target table cannot be built.
        transfers.Commands(1).TableName = Nothing
        Assert.False(Data.ExecuteDTSPackage(transfers, Errors))
        ' Three customers after all three packages: neither delete nor Zoe's insert was committed.
        Assert.Equal(3L, CLng(Sql(Shop, "SELECT COUNT(*) FROM Customer")))
    End Sub

    <Fact>
    Public Sub TransferPackageRowsThatTheDatabaseRejects()
        ' Ids 1 and 2 exist already, so their inserts fail; the rows after them are new.
        Sql(Shop, "CREATE TABLE Staging(Id INTEGER, Name TEXT, Email TEXT, Age INTEGER)")
        ' Staging holds Ids 1, 21 and 2, read in that order through rowid.
        Sql(Shop, "INSERT INTO Staging VALUES (?,?,?,?),(?,?,?,?),(?,?,?,?)", 1, "Dup", "d@example.com", 20, 21, "New", "n@example.com", 20, 2, "Dup", "d@example.com", 20)
        Dim transfers As New DBTransferPackage
        transfers.Commands.Add(Transfer(SelectCommand("SELECT * FROM Staging ORDER BY rowid", "Staging")))
        ' Without a transaction the package succeeds: both duplicates go to FailedRecords and 21
        ' is written.
        Assert.True(Data.ExecuteDTSPackage(transfers, Errors), Messages())
        Assert.Equal("New", CStr(Sql(Shop, "SELECT Name FROM Customer WHERE Id = ?", 21)))
        Assert.Equal(2, transfers.Commands(0).FailedRecords.Rows.Count)

        ' In a transaction the first failure rolls back and ends the package, so nothing is written.
        Sql(Shop, "UPDATE Staging SET Id = 22 WHERE Id = 21")
        transfers.Commands(0).UseTransaction = True
        Assert.False(Data.ExecuteDTSPackage(transfers, Errors))
        ' Only Id 1 reached FailedRecords; the rows after it were never tried.
        Assert.Equal(1, transfers.Commands(0).FailedRecords.Rows.Count)
        Assert.Equal(0L, CLng(Sql(Shop, "SELECT COUNT(*) FROM Customer WHERE Id = ?", 22)))

        ' A later command whose database cannot be opened fails the package, and the row the
        ' transactional command before it wrote is rolled back.
        Dim written As New DBTransferPackage
        written.Commands.Add(Transfer(SelectCommand("SELECT * FROM Staging WHERE Id = 22", "Staging")))
        written.Commands(0).UseTransaction = True
        written.Commands.Add(Transfer(SelectCommand("SELECT * FROM Staging WHERE Id = 22", "Staging")))
        ' The folder "missing" does not exist, so this command's database cannot be opened.
        written.Commands(1).ConnectionString = "Driver=SQLite3;Database=" & IO.Path.Combine(Folder, "missing", "shop.db")
        Assert.False(Data.ExecuteDTSPackage(written, Errors))
        Assert.Equal(0L, CLng(Sql(Shop, "SELECT COUNT(*) FROM Customer WHERE Id = ?", 22)))
    End Sub

    <Fact>
    Public Sub LocalTransactionCommitsOrRollsBackItsCommands()
        Data.BeginTransaction()
        Assert.True(Data.ExecuteActionCommand(Action(Shop, "INSERT INTO Customer(Id, Name) VALUES (?, ?)", 8, "Lea"), Errors))
        Assert.True(Data.ExecuteActionCommand(Action(Shop, "UPDATE Customer SET Age = ? WHERE Id = ?", 9, 8), Errors))
        Data.RollbackTransaction(Errors)
        ' Both the insert and the update are undone.
        Assert.Equal(0L, CLng(Sql(Shop, "SELECT COUNT(*) FROM Customer WHERE Id = ?", 8)))

        Data.BeginTransaction(IsolationLevel.ReadCommitted)
        Assert.True(Data.ExecuteActionCommand(Action(Shop, "INSERT INTO Customer(Id, Name) VALUES (?, ?)", 8, "Lea"), Errors))
        ' A select inside the transaction sees the uncommitted insert: 3 + 1 = 4.
        Assert.Equal(4, Data.ExecuteSelectCommand(SelectCommand("SELECT * FROM Customer", "c"), Errors).Tables("c").Rows.Count)
        Data.CommitTransaction(Errors)
        Assert.True(Errors.Count = 0, Messages())
        Assert.Equal("Lea", CStr(Sql(Shop, "SELECT Name FROM Customer WHERE Id = ?", 8)))
    End Sub

    <Fact>
    Public Sub DistributedTransactionCommitsOrRollsBackEveryDatabase()
        Dim archive As String = Db("archive")
        Sql(archive, "CREATE TABLE Log(Note TEXT)")

        ' No isolation level is passed; the rollback below must undo work on both databases.
        Data.BeginDistibutedTransaction()
        Assert.True(Data.ExecuteActionCommand(Action(Shop, "DELETE FROM Customer WHERE Id = ?", 3), Errors))
        Assert.True(Data.ExecuteActionCommand(Action(archive, "INSERT INTO Log VALUES (?)", "gone"), Errors))
        Data.RollbackDistributedTransaction(Errors)
        Assert.Equal(3L, CLng(Sql(Shop, "SELECT COUNT(*) FROM Customer")))
        ' Cid is back and the log is empty.
        Assert.Equal(0L, CLng(Sql(archive, "SELECT COUNT(*) FROM Log")))

        Data.BeginDistributedTransaction(IsolationLevel.ReadCommitted)
        Assert.True(Data.ExecuteActionCommand(Action(Shop, "DELETE FROM Customer WHERE Id = ?", 3), Errors))
        Assert.True(Data.ExecuteActionCommand(Action(archive, "INSERT INTO Log VALUES (?)", "gone"), Errors))
        Data.CommitDistributedTransaction(Errors)
        Assert.True(Errors.Count = 0, Messages())
        ' Cid is gone and the log holds one note, so both databases committed.
        Assert.Equal(2L, CLng(Sql(Shop, "SELECT COUNT(*) FROM Customer")))
        Assert.Equal(1L, CLng(Sql(archive, "SELECT COUNT(*) FROM Log")))
    End Sub
End Class

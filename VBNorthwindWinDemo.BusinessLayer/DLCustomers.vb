Imports System.Data.OleDb
Imports FenteDor.Services
''' <summary>
''' Shared helpers that build OLE DB commands against the Customers and Orders tables, run them
''' through DataManager, and assemble a nested customer-and-orders DataSet for export.
''' </summary>
Public Class DLCustomers

#Region " Commands "

    ''' <summary>
    ''' Every command builder here creates its own OleDbConnection from this string, so all customer
    ''' and order queries target the same Jet database file.
    ''' </summary>
    Public Shared Function GetConnectionString() As String

        Return "Provider=Microsoft.Jet.OLEDB.4.0;data source=C:\Northwind.mdb;"
    End Function

    Public Shared Function GetSelectOneCommand(ByVal CustomerID As String) As OleDbCommand

        Dim cn As New OleDbConnection(GetConnectionString)
        Dim cm As OleDbCommand = cn.CreateCommand
        cm.CommandType = CommandType.Text
        cm.CommandText = "Select * From Customers Where CustomerID = @CustomerID "


        Dim p0 As New OleDbParameter("@CustomerID", OleDbType.VarWChar, 5)
        p0.Direction = ParameterDirection.Input
        p0.Value = CustomerID
        cm.Parameters.Add(p0)

        Return cm

    End Function

    ''' <summary>
    ''' Returns every customer with a fixed column list and no filter or ordering, so callers get
    ''' all rows on each call.
    ''' </summary>
    Public Shared Function GetSearchCommand() As OleDbCommand

        Dim cn As New OleDbConnection(GetConnectionString)
        Dim cm As OleDbCommand = cn.CreateCommand
        cm.CommandType = CommandType.Text
        cm.CommandText = "Select CustomerID,CompanyName,ContactName,ContactTitle,Address,City,Region,PostalCode,Country,Phone,Fax From Customers"

        Return cm

    End Function
    ''' <summary>
    ''' CustomerID comes last in the argument list because it fills the final placeholder, in the
    ''' WHERE clause. The parameters are added in exactly the order the placeholders appear in the
    ''' SQL, and Jet binds them by position, so reordering any Add call would write values into the
    ''' wrong columns.
    ''' </summary>
    Public Shared Function GetUpdateCommand(ByVal CompanyName As String, ByVal ContactName As String, ByVal ContactTitle As String, ByVal Address As String, ByVal City As String, ByVal Region As String, ByVal PostalCode As String, ByVal Country As String, ByVal Phone As String, ByVal Fax As String, ByVal CustomerID As String) As OleDbCommand

        Dim cn As New OleDbConnection(GetConnectionString)
        Dim cm As OleDbCommand = cn.CreateCommand
        cm.CommandType = CommandType.Text
        cm.CommandText = "UPDATE Customers SET " & _
        "CompanyName=@CompanyName, " & _
        "ContactName=@ContactName, " & _
        "ContactTitle=@ContactTitle, " & _
        "Address=@Address, " & _
        "City=@City, " & _
        "Region=@Region, " & _
        "PostalCode=@PostalCode, " & _
        "Country=@Country, " & _
        "Phone=@Phone, " & _
        "Fax=@Fax " & _
        " Where CustomerID=@CustomerID "

        ' Each size is the VarWChar length sent for that field; a longer string is cut to that
        ' many characters rather than rejected here.
        Dim p As New OleDbParameter("@CompanyName", OleDbType.VarWChar, 40)
        p.Direction = ParameterDirection.Input
        p.Value = CompanyName
        cm.Parameters.Add(p)

        p = New OleDbParameter("@ContactName", OleDbType.VarWChar, 30)
        p.Direction = ParameterDirection.Input
        p.Value = ContactName
        cm.Parameters.Add(p)

        p = New OleDbParameter("@ContactTitle", OleDbType.VarWChar, 30)
        p.Direction = ParameterDirection.Input
        p.Value = ContactTitle
        cm.Parameters.Add(p)

        p = New OleDbParameter("@Address", OleDbType.VarWChar, 60)
        p.Direction = ParameterDirection.Input
        p.Value = Address
        cm.Parameters.Add(p)

        p = New OleDbParameter("@City", OleDbType.VarWChar, 15)
        p.Direction = ParameterDirection.Input
        p.Value = City
        cm.Parameters.Add(p)

        p = New OleDbParameter("@Region", OleDbType.VarWChar, 15)
        p.Direction = ParameterDirection.Input
        p.Value = Region
        cm.Parameters.Add(p)

        p = New OleDbParameter("@PostalCode", OleDbType.VarWChar, 10)
        p.Direction = ParameterDirection.Input
        p.Value = PostalCode
        cm.Parameters.Add(p)

        p = New OleDbParameter("@Country", OleDbType.VarWChar, 15)
        p.Direction = ParameterDirection.Input
        p.Value = Country
        cm.Parameters.Add(p)

        p = New OleDbParameter("@Phone", OleDbType.VarWChar, 24)
        p.Direction = ParameterDirection.Input
        p.Value = Phone
        cm.Parameters.Add(p)

        p = New OleDbParameter("@Fax", OleDbType.VarWChar, 24)
        p.Direction = ParameterDirection.Input
        p.Value = Fax
        cm.Parameters.Add(p)

        p = New OleDbParameter("@CustomerID", OleDbType.VarWChar, 5)
        p.Direction = ParameterDirection.Input
        p.Value = CustomerID
        cm.Parameters.Add(p)

        Return cm

    End Function

    ''' <summary>
    ''' Here CustomerID comes first, matching the first column in the INSERT list; the eleven
    ''' parameters must stay in the same order as the Values placeholders.
    ''' </summary>
    Public Shared Function GetInsertCommand(ByVal CustomerID As String, ByVal CompanyName As String, ByVal ContactName As String, ByVal ContactTitle As String, ByVal Address As String, ByVal City As String, ByVal Region As String, ByVal PostalCode As String, ByVal Country As String, ByVal Phone As String, ByVal Fax As String) As OleDbCommand

        Dim cn As New OleDbConnection(GetConnectionString)
        Dim cm As OleDbCommand = cn.CreateCommand
        cm.CommandType = CommandType.Text
        cm.CommandText = "INSERT INTO Customers " & _
         "(CustomerID, CompanyName, ContactName, ContactTitle, Address, City, Region, PostalCode, Country, Phone, Fax )" & _
         " Values(@CustomerID, @CompanyName, @ContactName, @ContactTitle, @Address, @City, @Region, @PostalCode, @Country, @Phone, @Fax)"

        'paramCustomerID
        Dim p0 As New OleDbParameter("@CustomerID", OleDbType.VarWChar, 5)
        p0.Direction = ParameterDirection.Input
        p0.Value = CustomerID
        cm.Parameters.Add(p0)

        'paramCompanyName
        Dim p1 As New OleDbParameter("@CompanyName", OleDbType.VarWChar, 40)
        p1.Direction = ParameterDirection.Input
        p1.Value = CompanyName
        cm.Parameters.Add(p1)

        'paramContactName
        Dim p2 As New OleDbParameter("@ContactName", OleDbType.VarWChar, 30)
        p2.Direction = ParameterDirection.Input
        p2.Value = ContactName
        cm.Parameters.Add(p2)

        'paramContactTitle
        Dim p3 As New OleDbParameter("@ContactTitle", OleDbType.VarWChar, 30)
        p3.Direction = ParameterDirection.Input
        p3.Value = ContactTitle
        cm.Parameters.Add(p3)

        'paramAddress
        Dim p4 As New OleDbParameter("@Address", OleDbType.VarWChar, 60)
        p4.Direction = ParameterDirection.Input
        p4.Value = Address
        cm.Parameters.Add(p4)

        'paramCity
        Dim p5 As New OleDbParameter("@City", OleDbType.VarWChar, 15)
        p5.Direction = ParameterDirection.Input
        p5.Value = City
        cm.Parameters.Add(p5)

        'paramRegion
        Dim p6 As New OleDbParameter("@Region", OleDbType.VarWChar, 15)
        p6.Direction = ParameterDirection.Input
        p6.Value = Region
        cm.Parameters.Add(p6)

        'paramPostalCode
        Dim p7 As New OleDbParameter("@PostalCode", OleDbType.VarWChar, 10)
        p7.Direction = ParameterDirection.Input
        p7.Value = PostalCode
        cm.Parameters.Add(p7)

        'paramCountry
        Dim p8 As New OleDbParameter("@Country", OleDbType.VarWChar, 15)
        p8.Direction = ParameterDirection.Input
        p8.Value = Country
        cm.Parameters.Add(p8)

        'paramPhone
        Dim p9 As New OleDbParameter("@Phone", OleDbType.VarWChar, 24)
        p9.Direction = ParameterDirection.Input
        p9.Value = Phone
        cm.Parameters.Add(p9)

        'paramFax
        Dim p10 As New OleDbParameter("@Fax", OleDbType.VarWChar, 24)
        p10.Direction = ParameterDirection.Input
        p10.Value = Fax
        cm.Parameters.Add(p10)

        Return cm

    End Function

    ''' <summary>
    ''' Only the Customers table is named in this statement; what happens to related Orders rows is
    ''' left to the database.
    ''' </summary>
    Public Shared Function GetDeleteCommand(ByVal CustomerID As String) As OleDbCommand

        Dim cn As New OleDbConnection(GetConnectionString)
        Dim cm As OleDbCommand = cn.CreateCommand
        cm.CommandType = CommandType.Text
        cm.CommandText = "DELETE FROM Customers " & _
        "Where  CustomerID=@CustomerID "

        'paramCustomerID
        Dim p As New OleDbParameter("@CustomerID", OleDbType.VarWChar, 5)
        p.Direction = ParameterDirection.Input
        p.Value = CustomerID
        cm.Parameters.Add(p)

        Return cm

    End Function

#End Region

#Region " Readers "

    ''' <summary>
    ''' Each reader or DataSet helper builds a fresh command with its own new connection and hands
    ''' it to DataManager; opening and closing that connection is left to DataManager.
    ''' </summary>
    Public Shared Function GetSelectOneReader(ByVal CustomerID As String) As OleDbDataReader

        Dim cm As OleDbCommand = GetSelectOneCommand(CustomerID)
        Return DataManager.GetDataReader(cm)

    End Function

    Public Shared Function GetSelectOneDataSet(ByVal CustomerID As String) As DataSet

        Dim cm As OleDbCommand = GetSelectOneCommand(CustomerID)
        Return DataManager.GetDatset(cm)

    End Function


    Public Shared Function GetSearchReader() As OleDbDataReader

        Dim cm As OleDbCommand = GetSearchCommand()
        Return DataManager.GetDataReader(cm)

    End Function

    Public Shared Function GetSearchDataSet() As DataSet

        Dim cm As OleDbCommand = GetSearchCommand()
        Return DataManager.GetDatset(cm)

    End Function

    ''' <summary>
    ''' The arguments pass straight through to GetInsertCommand in the same order, and the Integer
    ''' returned is whatever DataManager.ExecuteNonQuery reports for the command.
    ''' </summary>
    Public Shared Function InsertRecord( _
        ByVal CustomerID As String, _
        ByVal CompanyName As String, _
        ByVal ContactName As String, _
        ByVal ContactTitle As String, _
        ByVal Address As String, _
        ByVal City As String, _
        ByVal Region As String, _
        ByVal PostalCode As String, _
        ByVal Country As String, _
        ByVal Phone As String, _
        ByVal Fax As String _
          ) As Integer

        Dim cm As OleDbCommand = GetInsertCommand( _
                 CustomerID, _
        CompanyName, _
        ContactName, _
         ContactTitle, _
         Address, _
        City, _
         Region, _
         PostalCode, _
       Country, _
       Phone, _
       Fax _
         )

        Return DataManager.ExecuteNonQuery(cm)

    End Function

    ''' <summary>
    ''' The argument order differs from InsertRecord: CustomerID is last here, so callers switching
    ''' between the two must not reuse the same argument list.
    ''' </summary>
    Public Shared Function UpdateRecord( _
        ByVal CompanyName As String, _
        ByVal ContactName As String, _
        ByVal ContactTitle As String, _
        ByVal Address As String, _
        ByVal City As String, _
        ByVal Region As String, _
        ByVal PostalCode As String, _
        ByVal Country As String, _
        ByVal Phone As String, _
        ByVal Fax As String, _
        ByVal CustomerID As String _
          ) As Integer

        Dim cm As OleDbCommand = GetUpdateCommand( _
        CompanyName, _
        ContactName, _
         ContactTitle, _
         Address, _
        City, _
         Region, _
         PostalCode, _
       Country, _
       Phone, _
       Fax, _
       CustomerID _
         )

        Return DataManager.ExecuteNonQuery(cm)

    End Function

    ''' <summary>
    ''' Returns DataManager.ExecuteNonQuery's result for the delete; nothing here checks that a row
    ''' was actually removed.
    ''' </summary>
    Public Shared Function DeleteRecord(ByVal CustomerID As String) As Integer

        Dim cm As OleDbCommand = GetDeleteCommand(CustomerID)
        Return DataManager.ExecuteNonQuery(cm)

    End Function
#End Region

#Region " Export "
    ''' <summary>
    ''' Builds one DataSet holding a Customers table and, when any orders exist, a nested Orders
    ''' table. The array must hold at least one ID, because element 0 is read first just to get the
    ''' schema; an empty array throws. For example, IDs A and B, where A has two orders and B has
    ''' one, give two Customers rows and three Orders rows, with each order nested under its
    ''' customer in XML output. An ID that matches no customer adds no row.
    ''' </summary>
    Public Shared Function GetExportDataset(ByVal CustomerID() As String) As DataSet
        Dim dsCustomers As New DataSet

        'Load header record
        Dim dtCustomers As DataTable = GetSelectOneDataSet(CustomerID(0)).Tables(0)
        dtCustomers.TableName = "Customers"
        'Copy the table schema to the dataset
        dsCustomers.Tables.Add(dtCustomers.Clone)

        'Load all detail records under this header
        For i As Integer = 0 To CustomerID.Length - 1
            ' Each ID is queried separately, so N IDs cost N+1 customer queries once the schema
            ' fetch above is counted.
            dtCustomers = GetSelectOneDataSet(CustomerID(i)).Tables(0)

            For Each drCustomers As DataRow In dtCustomers.Rows
                ' ItemArray copies the values into a new row of the export table, because a
                ' DataRow cannot belong to two tables.
                dsCustomers.Tables("Customers").Rows.Add(drCustomers.ItemArray)
            Next
        Next

        'Load child table (since this is a master detail relationship)
        Dim dsOrders As DataSet = GetOrdersDataset(CustomerID)
        ' When no customer has orders, GetOrdersDataset returns a DataSet with no tables, and the
        ' result holds only Customers with no relation.
        If dsOrders.Tables.Count > 0 Then
            'There is only one child table so no risk of name conflict here
            'We do have to prevent a name conflict in the case of two (or more)
            'child tables which are not related to each other.
            Dim dtOrders As DataTable = dsOrders.Tables(0)
            'Add a copy of the child table (with default values) to the
            'dataset
            dsCustomers.Tables.Add(dtOrders.Copy)

            'Create and add the relation between the two tables
            Dim ParentCol(0), ChildCol(0) As DataColumn
            ParentCol(0) = dsCustomers.Tables("Customers").Columns("CustomerID")
            ' Both tables must contain a CustomerID column for the relation to be built.
            ChildCol(0) = dsCustomers.Tables("Orders").Columns("CustomerID")

            ' Adding this relation also adds a unique constraint on Customers.CustomerID and a
            ' foreign key on Orders.CustomerID. So when orders exist, passing the same customer ID
            ' twice makes the Add fail on duplicate parent values.
            Dim relOrdersCustomers As _
                   New DataRelation("OrdersCustomers", ParentCol, ChildCol)
            'This reinforces the fact that the two tables are parent/child related
            'It instructs Xml to output all child rows inside the parent tables
            relOrdersCustomers.Nested = True
            dsCustomers.Relations.Add(relOrdersCustomers)
        End If

        Return dsCustomers
    End Function

#Region "OrdersCollection"


    ''' <summary>
    ''' Wraps GetOrdersCollectionCommand; GetOrdersDataset reads the returned reader inside a
    ''' SafeDataReader.
    ''' </summary>
    Public Shared Function GetOrdersCollectionReader(ByVal CustomerID As String) As OleDbDataReader
        Dim cm As OleDbCommand = GetOrdersCollectionCommand(CustomerID)
        Return DataManager.GetDataReader(cm)
    End Function


    ''' <summary>
    ''' Returns only the OrderID column for one customer; GetOrdersDataset uses these IDs to fetch
    ''' each full order separately.
    ''' </summary>
    Public Shared Function GetOrdersCollectionCommand(ByVal CustomerID As String) As OleDbCommand
        Dim cn As New OleDbConnection(GetConnectionString)
        Dim cm As OleDbCommand = cn.CreateCommand
        cm.CommandType = CommandType.Text
        cm.CommandText = "Select OrderID From Orders Where CustomerID = @CustomerID"

        Dim p0 As New OleDbParameter("@CustomerID", OleDbType.VarWChar, 50)
        p0.Direction = ParameterDirection.Input
        p0.Value = CustomerID
        cm.Parameters.Add(p0)

        Return cm


    End Function


#End Region

#Region "Orders"


        ''' <summary>
        ''' For each customer ID, reads that customer's order IDs and fetches each order through
        ''' DLOrders.GetSelectOneDataSet, appending its rows to a single Orders table. The table
        ''' schema comes from the first order fetched, so the result has no tables at all when no
        ''' order is found. For example, three customers with two orders each mean one order-ID
        ''' query per customer plus six single-order fetches.
        ''' </summary>
        Private Shared Function GetOrdersDataset(ByVal CustomerID As String()) As DataSet
        Dim dsOrders As New DataSet


        'Load all detail records under this header
        For i As Integer = 0 To CustomerID.Length - 1
            ' The order-ID reader stays open while each order is fetched, so every order lookup
            ' runs as a separate command alongside it.
            Using drOrdersCollection As New Csla.Data.SafeDataReader(GetOrdersCollectionReader(CustomerID(i)))
                With drOrdersCollection
                    While .Read
                        Dim ID As Integer = .GetInt32("OrderID")


                        'Load data into Orders
                        Dim dtOrders As DataTable = DLOrders.GetSelectOneDataSet(ID).Tables(0)
                        ' The table is renamed so that the lookups below, and the Columns lookup
                        ' in GetExportDataset, find it as Orders.
                        dtOrders.TableName = "Orders"
                        'Copy the table schema to the dataset
                        If dsOrders.Tables.Count = 0 Then
                            dsOrders.Tables.Add(dtOrders.Clone)
                        End If
                        For Each drOrders As DataRow In dtOrders.Rows
                            dsOrders.Tables("Orders").Rows.Add(drOrders.ItemArray)
                        Next

                    End While

                End With
            End Using
        Next

        Return dsOrders
    End Function

#End Region

#End Region

End Class

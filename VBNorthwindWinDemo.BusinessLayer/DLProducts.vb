Imports System.Data.OleDb
Imports FenteDor.Services
Public Class DLProducts

#Region " Commands "

    Public Shared Function GetConnectionString() As String

        Return "Provider=Microsoft.Jet.OLEDB.4.0;data source=C:\Northwind.mdb;"
    End Function

    Public Shared Function GetSelectOneCommand(ByVal ProductID As Int32) As OleDbCommand

        Dim cn As New OleDbConnection(GetConnectionString)
        Dim cm As OleDbCommand = cn.CreateCommand
        cm.CommandType = CommandType.Text
        cm.CommandText = "Select * From Products Where ProductID = @ProductID "

        AddParameter(cm, "@ProductID", OleDbType.Integer, 0, ProductID)

        Return cm

    End Function

    Public Shared Function GetSearchCommand() As OleDbCommand

        Dim cn As New OleDbConnection(GetConnectionString)
        Dim cm As OleDbCommand = cn.CreateCommand
        cm.CommandType = CommandType.Text
        cm.CommandText = "Select ProductID,ProductName,SupplierID,CategoryID,QuantityPerUnit,UnitPrice,UnitsInStock,UnitsOnOrder,ReorderLevel,Discontinued From Products"

        Return cm

    End Function

    ''' <summary>
    ''' Adds the parameters shared by the insert and update commands, in the order of their SQL.
    ''' </summary>
    Private Shared Sub AddProductParameters(ByVal cm As OleDbCommand, ByVal ProductName As String, ByVal SupplierID As Int32, ByVal CategoryID As Int32, ByVal QuantityPerUnit As String, ByVal UnitPrice As Decimal, ByVal UnitsInStock As Int16, ByVal UnitsOnOrder As Int16, ByVal ReorderLevel As Int16, ByVal Discontinued As Boolean)

        AddParameter(cm, "@ProductName", OleDbType.VarWChar, 40, ProductName)
        AddParameter(cm, "@SupplierID", OleDbType.Integer, 0, SupplierID)
        AddParameter(cm, "@CategoryID", OleDbType.Integer, 0, CategoryID)
        AddParameter(cm, "@QuantityPerUnit", OleDbType.VarWChar, 20, QuantityPerUnit)
        AddParameter(cm, "@UnitPrice", OleDbType.Currency, 0, UnitPrice)
        AddParameter(cm, "@UnitsInStock", OleDbType.SmallInt, 0, UnitsInStock)
        AddParameter(cm, "@UnitsOnOrder", OleDbType.SmallInt, 0, UnitsOnOrder)
        AddParameter(cm, "@ReorderLevel", OleDbType.SmallInt, 0, ReorderLevel)
        AddParameter(cm, "@Discontinued", OleDbType.Boolean, 0, Discontinued)

    End Sub

    Private Shared Sub AddParameter(ByVal cm As OleDbCommand, ByVal Name As String, ByVal Type As OleDbType, ByVal Size As Integer, ByVal Value As Object)

        Dim p As New OleDbParameter(Name, Type, Size)
        p.Direction = ParameterDirection.Input
        p.Value = Value
        cm.Parameters.Add(p)

    End Sub

    Public Shared Function GetUpdateCommand(ByVal ProductName As String, ByVal SupplierID As Int32, ByVal CategoryID As Int32, ByVal QuantityPerUnit As String, ByVal UnitPrice As Decimal, ByVal UnitsInStock As Int16, ByVal UnitsOnOrder As Int16, ByVal ReorderLevel As Int16, ByVal Discontinued As Boolean, ByVal ProductID As Int32) As OleDbCommand

        Dim cn As New OleDbConnection(GetConnectionString)
        Dim cm As OleDbCommand = cn.CreateCommand
        cm.CommandType = CommandType.Text
        cm.CommandText = "UPDATE Products SET " & _
        "ProductName=@ProductName, " & _
        "SupplierID=@SupplierID, " & _
        "CategoryID=@CategoryID, " & _
        "QuantityPerUnit=@QuantityPerUnit, " & _
        "UnitPrice=@UnitPrice, " & _
        "UnitsInStock=@UnitsInStock, " & _
        "UnitsOnOrder=@UnitsOnOrder, " & _
        "ReorderLevel=@ReorderLevel, " & _
        "Discontinued=@Discontinued " & _
        " Where ProductID=@ProductID "

        AddProductParameters(cm, ProductName, SupplierID, CategoryID, QuantityPerUnit, UnitPrice, UnitsInStock, UnitsOnOrder, ReorderLevel, Discontinued)
        AddParameter(cm, "@ProductID", OleDbType.Integer, 0, ProductID)

        Return cm

    End Function

    ''' <summary>
    ''' ProductID is written too: Jet takes an explicit value for an AutoNumber column.
    ''' </summary>
    Public Shared Function GetInsertCommand(ByVal ProductID As Int32, ByVal ProductName As String, ByVal SupplierID As Int32, ByVal CategoryID As Int32, ByVal QuantityPerUnit As String, ByVal UnitPrice As Decimal, ByVal UnitsInStock As Int16, ByVal UnitsOnOrder As Int16, ByVal ReorderLevel As Int16, ByVal Discontinued As Boolean) As OleDbCommand

        Dim cn As New OleDbConnection(GetConnectionString)
        Dim cm As OleDbCommand = cn.CreateCommand
        cm.CommandType = CommandType.Text
        cm.CommandText = "INSERT INTO Products " & _
         "(ProductID, ProductName, SupplierID, CategoryID, QuantityPerUnit, UnitPrice, UnitsInStock, UnitsOnOrder, ReorderLevel, Discontinued)" & _
         " Values(@ProductID, @ProductName, @SupplierID, @CategoryID, @QuantityPerUnit, @UnitPrice, @UnitsInStock, @UnitsOnOrder, @ReorderLevel, @Discontinued)"

        AddParameter(cm, "@ProductID", OleDbType.Integer, 0, ProductID)
        AddProductParameters(cm, ProductName, SupplierID, CategoryID, QuantityPerUnit, UnitPrice, UnitsInStock, UnitsOnOrder, ReorderLevel, Discontinued)

        Return cm

    End Function

    Public Shared Function GetDeleteCommand(ByVal ProductID As Int32) As OleDbCommand

        Dim cn As New OleDbConnection(GetConnectionString)
        Dim cm As OleDbCommand = cn.CreateCommand
        cm.CommandType = CommandType.Text
        cm.CommandText = "DELETE FROM Products " & _
        "Where  ProductID=@ProductID "

        AddParameter(cm, "@ProductID", OleDbType.Integer, 0, ProductID)

        Return cm

    End Function

#End Region

#Region " Readers "

    Public Shared Function GetSelectOneReader(ByVal ProductID As Int32) As OleDbDataReader

        Dim cm As OleDbCommand = GetSelectOneCommand(ProductID)
        Return DataManager.GetDataReader(cm)

    End Function

    Public Shared Function GetSelectOneDataSet(ByVal ProductID As Int32) As DataSet

        Dim cm As OleDbCommand = GetSelectOneCommand(ProductID)
        Return DataManager.GetDatset(cm)

    End Function

    Public Shared Function GetSearchDataSet() As DataSet

        Dim cm As OleDbCommand = GetSearchCommand()
        Return DataManager.GetDatset(cm)

    End Function

    Public Shared Function InsertRecord( _
        ByVal ProductID As Int32, _
        ByVal ProductName As String, _
        ByVal SupplierID As Int32, _
        ByVal CategoryID As Int32, _
        ByVal QuantityPerUnit As String, _
        ByVal UnitPrice As Decimal, _
        ByVal UnitsInStock As Int16, _
        ByVal UnitsOnOrder As Int16, _
        ByVal ReorderLevel As Int16, _
        ByVal Discontinued As Boolean _
          ) As Integer

        Dim cm As OleDbCommand = GetInsertCommand(ProductID, ProductName, SupplierID, CategoryID, QuantityPerUnit, UnitPrice, UnitsInStock, UnitsOnOrder, ReorderLevel, Discontinued)
        Return DataManager.ExecuteNonQuery(cm)

    End Function

    Public Shared Function UpdateRecord( _
        ByVal ProductName As String, _
        ByVal SupplierID As Int32, _
        ByVal CategoryID As Int32, _
        ByVal QuantityPerUnit As String, _
        ByVal UnitPrice As Decimal, _
        ByVal UnitsInStock As Int16, _
        ByVal UnitsOnOrder As Int16, _
        ByVal ReorderLevel As Int16, _
        ByVal Discontinued As Boolean, _
        ByVal ProductID As Int32 _
          ) As Integer

        Dim cm As OleDbCommand = GetUpdateCommand(ProductName, SupplierID, CategoryID, QuantityPerUnit, UnitPrice, UnitsInStock, UnitsOnOrder, ReorderLevel, Discontinued, ProductID)
        Return DataManager.ExecuteNonQuery(cm)

    End Function

    Public Shared Function DeleteRecord(ByVal ProductID As Int32) As Integer

        Dim cm As OleDbCommand = GetDeleteCommand(ProductID)
        Return DataManager.ExecuteNonQuery(cm)

    End Function
#End Region

#Region " Export "
    ''' <summary>
    ''' The Products rows of the given IDs, in that order, in one table named "Products".
    ''' </summary>
    Public Shared Function GetExportDataset(ByVal ProductID() As Int32) As DataSet
        Dim dsProducts As New DataSet

        For i As Integer = 0 To ProductID.Length - 1
            Dim dtProducts As DataTable = GetSelectOneDataSet(ProductID(i)).Tables(0)
            dtProducts.TableName = "Products"
            'Copy the table schema to the dataset
            If dsProducts.Tables.Count = 0 Then
                dsProducts.Tables.Add(dtProducts.Clone)
            End If
            For Each drProducts As DataRow In dtProducts.Rows
                dsProducts.Tables("Products").Rows.Add(drProducts.ItemArray)
            Next
        Next

        Return dsProducts
    End Function
#End Region

End Class

Imports System.Data.OleDb
Imports FenteDor.Services
<Serializable()> _
Public Class SuppliersList
    Inherits Csla.NameValueListBase(Of Integer, String)


#Region " DL "

    ''' <summary>
    ''' Cached list shared by every caller of GetList. Only GetList assigns it, and only while it is
    ''' Nothing, so the first fetch is kept and later changes to the Suppliers table are not seen.
    ''' </summary>
    Private Shared mList As SuppliersList

    ''' <summary>
    ''' The first call goes through the data portal, which runs DataPortal_Fetch. Every later call
    ''' returns that same read-only instance without touching the database.
    ''' </summary>
    Public Shared Function GetList() As SuppliersList
        If mList Is Nothing Then _
          mList = Csla.DataPortal.Fetch(Of SuppliersList)( _
            New Criteria(GetType(SuppliersList)))
        Return mList
    End Function

    Private Sub New()
        ' require use of factory method
    End Sub

    Public Shared Function GetConnectionString() As String

        Return "Provider=Microsoft.Jet.OLEDB.4.0;data source=C:\Northwind.mdb;"
    End Function

    Public Shared Function GetLookupReader() As OleDbDataReader
        Dim cm As OleDbCommand = GetLookupCommand()
        Return DataManager.GetDataReader(cm)
    End Function



    ''' <summary>
    ''' Adds one pair per row, with SupplierID as the key and CompanyName as the value. List-changed
    ''' events stay off while filling, so bound controls see only the finished list.
    ''' </summary>
    Private Sub DataPortal_Fetch( _
      ByVal criteria As Criteria)
        RaiseListChangedEvents = False
        Using dr As Csla.Data.SafeDataReader = New Csla.Data.SafeDataReader(GetLookupReader)

            ' The list must be writable for Add to work. It is locked again once the reader is
            ' exhausted.
            Me.IsReadOnly = False
            While dr.Read
                Me.Add(New NameValuePair(dr.GetInt32("SupplierID"), _
                dr.GetString("CompanyName")))
            End While
            Me.IsReadOnly = True
        End Using
        RaiseListChangedEvents = True
    End Sub

    ''' <summary>
    ''' Returns a text command on a new connection to the Jet database named by GetConnectionString.
    ''' The connection is not opened here.
    ''' </summary>
    Public Shared Function GetLookupCommand() As OleDbCommand

        Dim cn As New OleDbConnection(GetConnectionString)
        Dim cm As OleDbCommand = cn.CreateCommand
        cm.CommandType = CommandType.Text
        cm.CommandText = "Select Suppliers.CompanyName,Suppliers.SupplierID From Suppliers"

        Return cm

    End Function

#End Region

End Class

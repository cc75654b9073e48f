Imports System.Data.OleDb
Imports FenteDor.Services
''' <summary>
''' Read-only lookup of category ID to name pairs, loaded once from the Categories table and then
''' served from a shared cache.
''' </summary>
<Serializable()> _
Public Class CategoriesList
    Inherits Csla.NameValueListBase(Of Integer, String)


#Region " DL "

    ''' <summary>
    ''' Shared by every caller in the process; Nothing means the list is not loaded yet or was
    ''' invalidated, and the next GetList call fetches it again.
    ''' </summary>
    Private Shared mList As CategoriesList

    ''' <summary>
    ''' The query has no ORDER BY, so which category comes first depends on the order the database
    ''' returns rows in; an empty table throws rather than returning a value.
    ''' </summary>
    Public Shared Function DefaultItem() As Integer
        Dim list As CategoriesList = GetList()
        If list.Count > 0 Then Return list.Item(0).Key
        Throw New NullReferenceException("No items available; default item can not be returned")
    End Function

    Public Shared Function GetList() As CategoriesList
        If mList Is Nothing Then _
          mList = Csla.DataPortal.Fetch(Of CategoriesList)( _
            New Criteria(GetType(CategoriesList)))
        Return mList
    End Function

    Public Shared Sub InvalidateCache()
        mList = Nothing
    End Sub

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
    ''' Change events are muted and the read-only flag is lifted only while rows are added, so bound
    ''' controls see one finished list. Each row becomes a pair keyed by CategoryID with
    ''' CategoryName as the value.
    ''' </summary>
    Private Sub DataPortal_Fetch( _
      ByVal criteria As Criteria)
        RaiseListChangedEvents = False
        Using dr As Csla.Data.SafeDataReader = New Csla.Data.SafeDataReader(GetLookupReader)

            Me.IsReadOnly = False
            While dr.Read
                Me.Add(New NameValuePair(dr.GetInt32("CategoryID"), _
                dr.GetString("CategoryName")))
            End While
            Me.IsReadOnly = True
        End Using
        RaiseListChangedEvents = True
    End Sub

    Public Shared Function GetLookupCommand() As OleDbCommand

        Dim cn As New OleDbConnection(GetConnectionString)
        Dim cm As OleDbCommand = cn.CreateCommand
        cm.CommandType = CommandType.Text
        cm.CommandText = "Select Categories.CategoryName,Categories.CategoryID From Categories"

        Return cm

    End Function

#End Region

End Class

' Holds one customer's orders as a child list of BLOrders objects. The list is loaded by reading
' the customer's order IDs and fetching each order in turn. Add, edit and remove permissions are
' copied from the BLOrders role checks when the list is built. Update and Delete, visible only
' inside the assembly, push each order's pending changes.
Imports Csla

<Serializable()> _
Public Class CustomersOrdersCollection

  Inherits BusinessListBase(Of CustomersOrdersCollection, BLOrders)


  Private mIsChild As Boolean
  Protected ReadOnly Property IsChild() As Boolean
    Get
      Return mIsChild
    End Get
  End Property

  Protected Sub MakeAsChild()
    mIsChild = True
  End Sub

#Region "Collection Mthods"

  Public Function GetItem(ByVal OrderID As Int32) As BLOrders
    For Each mOrder As BLOrders In Me
      If mOrder.OrderID = OrderID Then Return mOrder
    Next
    Return Nothing
  End Function

  Public Overloads Sub Remove(ByVal OrderID As Int32)
    ' Stops after removing the first match, which also keeps For Each from continuing over a
    ' changed list; an unknown ID does nothing.
    For Each mOrder As BLOrders In Me
      If mOrder.OrderID = OrderID Then
        Remove(mOrder)
        Exit For
      End If
    Next
  End Sub

  Public Overloads Function Contains(ByVal OrderID As Int32) As Boolean
    For Each mOrder As BLOrders In Me
      If mOrder.OrderID = OrderID Then
        Return True
      End If
    Next
    Return False
  End Function

  Public Function ContainsDeleted(ByVal OrderID As Int32) As Boolean
    For Each mOrder As BLOrders In Me.DeletedList
      If mOrder.OrderID = OrderID Then
        Return True
      End If
    Next
    Return False
  End Function

#End Region

#Region " Data Access "

  Friend Shared Function NewCollection() As CustomersOrdersCollection
    Return New CustomersOrdersCollection
  End Function

  Public Shared Function GetChildren(ByVal CustomerID As String) As CustomersOrdersCollection
    Return New CustomersOrdersCollection(CustomerID)
  End Function

  Private Sub New()
    ' allow use as child object only
    Me.AllowRemove = BLOrders.CanDeleteObject()
    Me.AllowEdit = BLOrders.CanEditObject()
    Me.AllowNew = BLOrders.CanAddObject()
    MyBase.MarkAsChild()
  End Sub


  Private Sub New(ByVal CustomerID As String)
    Me.AllowRemove = BLOrders.CanDeleteObject()
    Me.AllowEdit = BLOrders.CanEditObject()
    Me.AllowNew = BLOrders.CanAddObject()
    MarkAsChild()
    Fetch(CustomerID)
  End Sub

  Private Overloads Sub Fetch(ByVal CustomerID As String)
    Me.RaiseListChangedEvents = False
    ' Each OrderID read triggers a separate BLOrders.GetRecord call, so ten orders mean ten
    ' further fetches. List-change events stay off during the loop and are switched back on after
    ' it.
    Using dr As Csla.Data.SafeDataReader = New Csla.Data.SafeDataReader(DLCustomers.GetOrdersCollectionReader(CustomerID))
      Dim mOrderID As Int32
      While dr.Read
        mOrderID = dr.GetInt32("OrderID")
        Me.Add(BLOrders.GetRecord(mOrderID))
      End While
    End Using
    Me.RaiseListChangedEvents = True
  End Sub

  Friend Sub Update()
    Dim mOrder As BLOrders
    Me.RaiseListChangedEvents = False

    ' Deletions go first, and the deleted list is then cleared so they are not repeated. IsNew is
    ' tested before IsDirty because a new order also counts as dirty.
    For Each mOrder In Me.DeletedList
      mOrder.Delete()
    Next
    Me.DeletedList.Clear()

    For Each mOrder In Me
      If mOrder.IsNew Then
        mOrder.Insert()
      ElseIf mOrder.IsDirty Then
        mOrder.Update()
      End If
    Next
    Me.RaiseListChangedEvents = True
  End Sub

  Friend Sub Delete()
    Me.RaiseListChangedEvents = False
    For Each mOrder As BLOrders In Me
      mOrder.Delete()
    Next
    Me.RaiseListChangedEvents = True
  End Sub

#End Region
End Class

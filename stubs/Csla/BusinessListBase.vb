' Stand-in for CSLA .NET's BusinessListBase(Of T, C): an editable, bindable list of child business
' objects that keeps the removed ones for deletion and takes part in its parent's n-level undo
' (written from its callers in VBNorthwindWinDemo and the wizard's FenteDor.Wizard.vb).
<Serializable()> _
Public MustInherit Class BusinessListBase(Of T As BusinessListBase(Of T, C), C As Core.IEditableBusinessObject)
  Inherits BindingList(Of C)
  Implements Core.IUndoableObject

  Private mDeletedList As New List(Of C)
  Private mIsChild As Boolean
  Private mStateStack As New Stack(Of Object())

  Protected Sub New()
  End Sub

  Protected Sub MarkAsChild()
    mIsChild = True
  End Sub

  ''' <summary>
  ''' Children removed from the list that were already stored, so still to be deleted.
  ''' </summary>
  Protected ReadOnly Property DeletedList() As List(Of C)
    Get
      Return mDeletedList
    End Get
  End Property

  Protected Overrides Sub RemoveItem(ByVal index As Integer)
    Dim child As C = Me(index)
    MyBase.RemoveItem(index)
    If Not child.IsNew Then mDeletedList.Add(child)
  End Sub

  Public ReadOnly Property IsDirty() As Boolean
    Get
      If mDeletedList.Count > 0 Then Return True
      For Each child As C In Me
        If child.IsDirty Then Return True
      Next
      Return False
    End Get
  End Property

  Public ReadOnly Property IsValid() As Boolean
    Get
      For Each child As C In Me
        If Not child.IsValid Then Return False
      Next
      Return True
    End Get
  End Property

#Region " n-level undo "

  Private ReadOnly Property EditLevel() As Integer Implements Core.IUndoableObject.EditLevel
    Get
      Return mStateStack.Count
    End Get
  End Property

  Private Shared Function States(ByVal children As IEnumerable(Of C)) As List(Of Core.ChildState)
    Dim result As New List(Of Core.ChildState)
    For Each child As C In children
      result.Add(New Core.ChildState(CType(child, Core.IUndoableObject)))
    Next
    Return result
  End Function

  ''' <summary>
  ''' Copies which children are in the list and which are deleted, and the state of each.
  ''' </summary>
  Private Sub CopyState() Implements Core.IUndoableObject.CopyState
    mStateStack.Push(New Object() {States(Me), States(mDeletedList)})
  End Sub

  Private Sub UndoChanges() Implements Core.IUndoableObject.UndoChanges
    If mStateStack.Count = 0 Then Return
    Dim state() As Object = mStateStack.Pop()
    Dim raise As Boolean = RaiseListChangedEvents
    RaiseListChangedEvents = False
    ClearItems()
    For Each child As Core.ChildState In CType(state(0), List(Of Core.ChildState))
      child.Undo()
      MyBase.InsertItem(Count, CType(child.Child, C))
    Next
    mDeletedList.Clear()
    For Each child As Core.ChildState In CType(state(1), List(Of Core.ChildState))
      child.Undo()
      mDeletedList.Add(CType(child.Child, C))
    Next
    RaiseListChangedEvents = raise
    If raise Then ResetBindings()
  End Sub

  Private Sub AcceptChanges() Implements Core.IUndoableObject.AcceptChanges
    If mStateStack.Count = 0 Then Return
    Dim state() As Object = mStateStack.Pop()
    For Each part As List(Of Core.ChildState) In state
      For Each child As Core.ChildState In part
        child.Accept()
      Next
    Next
  End Sub

#End Region

End Class

' Stand-in for CSLA .NET's core interfaces: what an editable child must offer its list, and the
' undo and state hooks the data portal and parents use (written from the callers in
' VBNorthwindWinDemo).
Namespace Core

  ''' <summary>
  ''' An editable business object as its parent list sees it.
  ''' </summary>
  Public Interface IEditableBusinessObject
    ReadOnly Property IsNew() As Boolean
    ReadOnly Property IsDirty() As Boolean
    ReadOnly Property IsValid() As Boolean
  End Interface

  ''' <summary>
  ''' n-level undo as a parent drives it on its children.
  ''' </summary>
  Friend Interface IUndoableObject
    ReadOnly Property EditLevel() As Integer
    Sub CopyState()
    Sub UndoChanges()
    Sub AcceptChanges()
  End Interface

  ''' <summary>
  ''' The state the data portal sets on an object it has fetched or written.
  ''' </summary>
  Friend Interface IDataPortalTarget
    Sub MarkOld()
  End Interface

  ''' <summary>
  ''' A child object or list as it stood when its parent's state was copied.
  ''' </summary>
  <Serializable()> _
  Friend Class ChildState
    Public ReadOnly Child As IUndoableObject
    Public ReadOnly Level As Integer

    Public Sub New(ByVal child As IUndoableObject)
      child.CopyState()
      Me.Child = child
      Me.Level = child.EditLevel
    End Sub

    ''' <summary>
    ''' Undoes the child down past the level its parent's copy made, edits opened on it since
    ''' (by a grid, say) included.
    ''' </summary>
    Public Sub Undo()
      Do While Child.EditLevel >= Level
        Child.UndoChanges()
      Loop
    End Sub

    Public Sub Accept()
      Do While Child.EditLevel >= Level
        Child.AcceptChanges()
      Loop
    End Sub
  End Class

  ''' <summary>
  ''' A deep copy through serialization, as Clone needs.
  ''' </summary>
  Friend NotInheritable Class ObjectCloner
    Private Sub New()
    End Sub

    Public Shared Function Clone(ByVal obj As Object) As Object
      Using buffer As New IO.MemoryStream()
        Dim formatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
        formatter.Serialize(buffer, obj)
        buffer.Position = 0
        Return formatter.Deserialize(buffer)
      End Using
    End Function
  End Class

End Namespace

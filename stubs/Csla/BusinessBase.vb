' Stand-in for CSLA .NET's BusinessBase(Of T): an editable business object with new/dirty state,
' validation and authorization rules, n-level undo, data binding support and Save through the
' data portal (written from its callers in VBNorthwindWinDemo and the wizard's FenteDor.Wizard.vb).
Imports System.Runtime.CompilerServices
Imports System.Runtime.Serialization

<Serializable()> _
Public MustInherit Class BusinessBase(Of T As BusinessBase(Of T))
  Implements Core.IEditableBusinessObject, Core.IUndoableObject, Core.IDataPortalTarget, INotifyPropertyChanged, IDataErrorInfo, IEditableObject, ICloneable

  Private mIsNew As Boolean = True
  Private mIsDirty As Boolean = True
  Private mIsDeleted As Boolean
  Private mIsChild As Boolean
  Private mStateStack As New Stack(Of Hashtable)
  ''' <summary>
  ''' The edit level that data binding opened through IEditableObject (0: none).
  ''' </summary>
  Private mBindingEditLevel As Integer
  Private mValidationRules As Validation.ValidationRules(Of T)
  <NonSerialized()> Private mAuthorizationRules As Security.AuthorizationRules
  <NonSerialized()> Private mPropertyChangedHandlers As PropertyChangedEventHandler

  Protected Sub New()
  End Sub

#Region " Identity and state "

  Protected MustOverride Function GetIdValue() As Object

  Public Overrides Function ToString() As String
    Dim id As Object = GetIdValue()
    If id Is Nothing Then Return MyBase.ToString()
    Return id.ToString()
  End Function

  Public ReadOnly Property IsNew() As Boolean Implements Core.IEditableBusinessObject.IsNew
    Get
      Return mIsNew
    End Get
  End Property

  Public Overridable ReadOnly Property IsDirty() As Boolean Implements Core.IEditableBusinessObject.IsDirty
    Get
      Return mIsDirty
    End Get
  End Property

  Public ReadOnly Property IsDeleted() As Boolean
    Get
      Return mIsDeleted
    End Get
  End Property

  Public Overridable ReadOnly Property IsValid() As Boolean Implements Core.IEditableBusinessObject.IsValid
    Get
      Return mValidationRules Is Nothing OrElse mValidationRules.BrokenRules.Count = 0
    End Get
  End Property

  Protected ReadOnly Property IsChild() As Boolean
    Get
      Return mIsChild
    End Get
  End Property

  Protected Sub MarkAsChild()
    mIsChild = True
  End Sub

  Protected Sub MarkDirty()
    mIsDirty = True
  End Sub

  ''' <summary>
  ''' The object is stored: no longer new, and clean.
  ''' </summary>
  Protected Sub MarkOld() Implements Core.IDataPortalTarget.MarkOld
    mIsNew = False
    mIsDirty = False
  End Sub

#End Region

#Region " Validation "

  Protected Overridable Sub AddBusinessRules()
  End Sub

  ''' <summary>
  ''' The object's rules, added by AddBusinessRules on first use (again after a Clone).
  ''' </summary>
  Protected ReadOnly Property ValidationRules() As Validation.ValidationRules(Of T)
    Get
      If mValidationRules Is Nothing Then mValidationRules = New Validation.ValidationRules(Of T)(DirectCast(Me, T))
      If Not mValidationRules.RulesAdded Then
        mValidationRules.RulesAdded = True
        AddBusinessRules()
      End If
      Return mValidationRules
    End Get
  End Property

  ''' <summary>
  ''' Called from a property setter after a change: marks the object dirty, reruns the rules of
  ''' that property (found from the calling setter's name) and raises PropertyChanged.
  ''' </summary>
  <MethodImpl(MethodImplOptions.NoInlining)> _
  Protected Sub PropertyHasChanged()
    Dim propertyName As String = CallingPropertyName()
    MarkDirty()
    If propertyName.Length > 0 Then
      ValidationRules.CheckRules(propertyName)
    Else
      ValidationRules.CheckRules()
    End If
    OnPropertyChanged(propertyName)
  End Sub

  ''' <summary>
  ''' The property whose accessor called the caller of this function ("" when it was no accessor).
  ''' </summary>
  <MethodImpl(MethodImplOptions.NoInlining)> _
  Private Shared Function CallingPropertyName() As String
    Dim method As MethodBase = New Diagnostics.StackFrame(2, False).GetMethod()
    If method IsNot Nothing AndAlso (method.Name.StartsWith("get_") OrElse method.Name.StartsWith("set_")) Then
      Return method.Name.Substring(4)
    End If
    Return ""
  End Function

  Private ReadOnly Property [Error]() As String Implements IDataErrorInfo.Error
    Get
      If mValidationRules Is Nothing Then Return ""
      Return mValidationRules.Describe(Nothing)
    End Get
  End Property

  Private ReadOnly Property Item(ByVal columnName As String) As String Implements IDataErrorInfo.Item
    Get
      If mValidationRules Is Nothing Then Return ""
      Return mValidationRules.Describe(columnName)
    End Get
  End Property

#End Region

#Region " Authorization "

  Protected Overridable Sub AddAuthorizationRules()
  End Sub

  ''' <summary>
  ''' The roles allowed to read or write each property, added by AddAuthorizationRules on first
  ''' use.
  ''' </summary>
  Protected ReadOnly Property AuthorizationRules() As Security.AuthorizationRules
    Get
      If mAuthorizationRules Is Nothing Then
        mAuthorizationRules = New Security.AuthorizationRules()
        AddAuthorizationRules()
      End If
      Return mAuthorizationRules
    End Get
  End Property

  ''' <summary>
  ''' Called from a property getter: may the current user read it? A property with no roles given
  ''' is open to all. With throwOnFalse a refusal throws.
  ''' </summary>
  <MethodImpl(MethodImplOptions.NoInlining)> _
  Protected Function CanReadProperty(ByVal throwOnFalse As Boolean) As Boolean
    Dim result As Boolean = Not AuthorizationRules.HasRules OrElse AuthorizationRules.CanRead(CallingPropertyName())
    If Not result AndAlso throwOnFalse Then Throw New System.Security.SecurityException("Property read not allowed")
    Return result
  End Function

  <MethodImpl(MethodImplOptions.NoInlining)> _
  Protected Function CanWriteProperty(ByVal throwOnFalse As Boolean) As Boolean
    Dim result As Boolean = Not AuthorizationRules.HasRules OrElse AuthorizationRules.CanWrite(CallingPropertyName())
    If Not result AndAlso throwOnFalse Then Throw New System.Security.SecurityException("Property write not allowed")
    Return result
  End Function

#End Region

#Region " Save "

  ''' <summary>
  ''' Refuses an object with broken rules; writes a dirty one through the data portal
  ''' (DataPortal_Insert when new, DataPortal_Update when old) and returns the saved object.
  ''' </summary>
  Public Overridable Function Save() As T
    If Not IsValid Then
      Throw New Validation.ValidationException("Object is not valid and can not be saved" & _
        Environment.NewLine & CType(Me, IDataErrorInfo).Error)
    End If
    If IsDirty Then Return DataPortal.Update(DirectCast(Me, T))
    Return DirectCast(Me, T)
  End Function

  Protected Overridable Sub DataPortal_Insert()
    Throw New NotSupportedException("Insert is not implemented")
  End Sub

  Protected Overridable Sub DataPortal_Update()
    Throw New NotSupportedException("Update is not implemented")
  End Sub

  Public Function Clone() As T
    Return DirectCast(Core.ObjectCloner.Clone(Me), T)
  End Function

  Private Function CloneObject() As Object Implements ICloneable.Clone
    Return Clone()
  End Function

#End Region

#Region " n-level undo "

  Private ReadOnly Property EditLevel() As Integer Implements Core.IUndoableObject.EditLevel
    Get
      Return mStateStack.Count
    End Get
  End Property

  ''' <summary>
  ''' Copies the state (and that of child objects); CancelEdit goes back to it, ApplyEdit keeps the
  ''' changes. Levels nest.
  ''' </summary>
  Public Sub BeginEdit()
    CopyState()
  End Sub

  Public Sub CancelEdit()
    UndoChanges()
    OnPropertyChanged("")
  End Sub

  Public Sub ApplyEdit()
    AcceptChanges()
  End Sub

  ''' <summary>
  ''' The serialized fields of the classes derived from this one.
  ''' </summary>
  Private Function UndoableFields() As List(Of FieldInfo)
    Dim fields As New List(Of FieldInfo)
    Dim t As Type = Me.GetType()
    Do While t IsNot GetType(BusinessBase(Of T))
      For Each f As FieldInfo In t.GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
        If Not f.IsNotSerialized AndAlso Not GetType([Delegate]).IsAssignableFrom(f.FieldType) Then fields.Add(f)
      Next
      t = t.BaseType
    Loop
    Return fields
  End Function

  Private Sub CopyState() Implements Core.IUndoableObject.CopyState
    Dim state As New Hashtable
    For Each f As FieldInfo In UndoableFields()
      Dim value As Object = f.GetValue(Me)
      Dim child As Core.IUndoableObject = TryCast(value, Core.IUndoableObject)
      If child IsNot Nothing Then value = New Core.ChildState(child)
      state(f.DeclaringType.FullName & "!" & f.Name) = value
    Next
    state("!IsNew") = mIsNew
    state("!IsDirty") = mIsDirty
    state("!IsDeleted") = mIsDeleted
    If mValidationRules IsNot Nothing Then state("!BrokenRules") = New List(Of Validation.BrokenRule)(mValidationRules.BrokenRules)
    mStateStack.Push(state)
  End Sub

  Private Sub UndoChanges() Implements Core.IUndoableObject.UndoChanges
    If mStateStack.Count = 0 Then Return
    Dim state As Hashtable = mStateStack.Pop()
    For Each f As FieldInfo In UndoableFields()
      Dim value As Object = state(f.DeclaringType.FullName & "!" & f.Name)
      Dim child As Core.ChildState = TryCast(value, Core.ChildState)
      If child IsNot Nothing Then
        child.Undo()
        value = child.Child
      End If
      f.SetValue(Me, value)
    Next
    mIsNew = CBool(state("!IsNew"))
    mIsDirty = CBool(state("!IsDirty"))
    mIsDeleted = CBool(state("!IsDeleted"))
    If mValidationRules IsNot Nothing Then
      Dim broken As List(Of Validation.BrokenRule) = TryCast(state("!BrokenRules"), List(Of Validation.BrokenRule))
      mValidationRules.BrokenRules = If(broken, New List(Of Validation.BrokenRule))
    End If
    If EditLevel < mBindingEditLevel Then mBindingEditLevel = 0
  End Sub

  Private Sub AcceptChanges() Implements Core.IUndoableObject.AcceptChanges
    If mStateStack.Count = 0 Then Return
    Dim state As Hashtable = mStateStack.Pop()
    For Each value As Object In state.Values
      Dim child As Core.ChildState = TryCast(value, Core.ChildState)
      If child IsNot Nothing Then child.Accept()
    Next
    If EditLevel < mBindingEditLevel Then mBindingEditLevel = 0
  End Sub

  ''' <summary>
  ''' Data binding opens one edit level at a time; EndEdit keeps and CancelEdit undoes it.
  ''' </summary>
  Private Sub BindingBeginEdit() Implements IEditableObject.BeginEdit
    If mBindingEditLevel = 0 Then
      CopyState()
      mBindingEditLevel = EditLevel
    End If
  End Sub

  Private Sub BindingEndEdit() Implements IEditableObject.EndEdit
    Do While mBindingEditLevel > 0
      AcceptChanges()
    Loop
  End Sub

  Private Sub BindingCancelEdit() Implements IEditableObject.CancelEdit
    If mBindingEditLevel > 0 Then
      Do While mBindingEditLevel > 0
        UndoChanges()
      Loop
      OnPropertyChanged("")
    End If
  End Sub

#End Region

#Region " PropertyChanged "

  Public Custom Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    AddHandler(ByVal value As PropertyChangedEventHandler)
      mPropertyChangedHandlers = CType([Delegate].Combine(mPropertyChangedHandlers, value), PropertyChangedEventHandler)
    End AddHandler
    RemoveHandler(ByVal value As PropertyChangedEventHandler)
      mPropertyChangedHandlers = CType([Delegate].Remove(mPropertyChangedHandlers, value), PropertyChangedEventHandler)
    End RemoveHandler
    RaiseEvent(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
      If mPropertyChangedHandlers IsNot Nothing Then mPropertyChangedHandlers.Invoke(sender, e)
    End RaiseEvent
  End Event

  Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
  End Sub

#End Region

End Class

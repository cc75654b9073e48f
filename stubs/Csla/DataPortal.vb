' Stand-in for CSLA .NET's DataPortal (local, in-process): creates the business object and calls its
' DataPortal_XYZ method that takes the given criteria (written from its callers in
' VBNorthwindWinDemo and the wizard's FenteDor.Wizard.vb).
Imports System.Runtime.ExceptionServices

Public NotInheritable Class DataPortal

  Private Sub New()
  End Sub

  ''' <summary>
  ''' A new object: made through its private constructor, then DataPortal_Create runs. It stays new
  ''' and dirty.
  ''' </summary>
  Public Shared Function Create(Of T)() As T
    Dim obj As Object = CreateInstance(GetType(T))
    CallMethod(obj, "DataPortal_Create", Nothing, False)
    Return DirectCast(obj, T)
  End Function

  ''' <summary>
  ''' An existing object: DataPortal_Fetch(criteria) fills it, and it is then old and clean.
  ''' </summary>
  Public Shared Function Fetch(Of T)(ByVal criteria As Object) As T
    Dim obj As Object = CreateInstance(GetType(T))
    CallMethod(obj, "DataPortal_Fetch", criteria, True)
    Dim target As Core.IDataPortalTarget = TryCast(obj, Core.IDataPortalTarget)
    If target IsNot Nothing Then target.MarkOld()
    Return DirectCast(obj, T)
  End Function

  ''' <summary>
  ''' Writes an object: DataPortal_Insert for a new one, DataPortal_Update for an old one. It is
  ''' old and clean afterwards.
  ''' </summary>
  Public Shared Function Update(Of T)(ByVal obj As T) As T
    If CType(obj, Core.IEditableBusinessObject).IsNew Then
      CallMethod(obj, "DataPortal_Insert", Nothing, False)
    Else
      CallMethod(obj, "DataPortal_Update", Nothing, False)
    End If
    CType(obj, Core.IDataPortalTarget).MarkOld()
    Return obj
  End Function

  ''' <summary>
  ''' Deletes by criteria. The criteria class is nested in the business class, which is how the
  ''' business type is found.
  ''' </summary>
  Public Shared Sub Delete(ByVal criteria As Object)
    If criteria Is Nothing OrElse criteria.GetType().DeclaringType Is Nothing Then
      Throw New ArgumentException("The criteria must be a class nested in its business class", "criteria")
    End If
    Dim obj As Object = CreateInstance(criteria.GetType().DeclaringType)
    CallMethod(obj, "DataPortal_Delete", criteria, True)
  End Sub

  Private Shared Function CreateInstance(ByVal objectType As Type) As Object
    Return Activator.CreateInstance(objectType, True)
  End Function

  ''' <summary>
  ''' Finds the method, private ones included, on the object's class or a base class; with
  ''' criteria, the overload whose one parameter takes the criteria's type.
  ''' </summary>
  Private Shared Sub CallMethod(ByVal obj As Object, ByVal methodName As String, ByVal criteria As Object, ByVal withCriteria As Boolean)
    Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly
    Dim t As Type = obj.GetType()
    Do While t IsNot Nothing
      For Each m As MethodInfo In t.GetMethods(flags)
        If m.Name <> methodName Then Continue For
        Dim parameters() As ParameterInfo = m.GetParameters()
        If withCriteria Then
          If parameters.Length <> 1 OrElse Not parameters(0).ParameterType.IsInstanceOfType(criteria) Then Continue For
        ElseIf parameters.Length <> 0 Then
          Continue For
        End If
        Try
          If withCriteria Then m.Invoke(obj, New Object() {criteria}) Else m.Invoke(obj, Nothing)
        Catch ex As TargetInvocationException
          ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
        End Try
        Return
      Next
      t = t.BaseType
    Loop
    Throw New NotSupportedException(methodName & " is not implemented by " & obj.GetType().Name)
  End Sub

End Class

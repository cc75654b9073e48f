' A typed list of exceptions built on CollectionBase, which the publishers fill with errors
' instead of throwing them. The indexer and the Add, IndexOf, Insert, Remove and Contains methods
' cast to and from System.Exception over the inner List. The overridden hooks reject any value
' whose exact runtime type is not System.Exception, ExceptionService or DBExceptionService.
Imports System
Imports System.Collections

Namespace Exception
	Public Class ExceptionCollection
		Inherits CollectionBase
		''' <summary>
		''' Reading casts the stored object back to System.Exception; writing goes through
		''' OnValidate and OnSet first.
		''' </summary>
		Default Public Property Item(ByVal index As Integer) As System.Exception
			Get
				Return CType(List.Item(index), System.Exception)
			End Get
			Set(ByVal Value As System.Exception)
				List.Item(index) = Value
			End Set
		End Property
	
		''' <summary>
		''' Returns the index at which the new item was stored.
		''' </summary>
		Public Function Add(ByVal value As System.Exception) As Integer
			Return List.Add(value)
		End Function

		Public Function IndexOf(ByVal value As System.Exception) As Integer
			Return List.IndexOf(value)
		End Function

		Public Sub Insert(ByVal index As Integer, ByVal value As System.Exception)
			List.Insert(index, value)
		End Sub

		Public Sub Remove(ByVal value As System.Exception)
			List.Remove(value)
		End Sub

		Public Function Contains(ByVal value As System.Exception) As Boolean
			Return (List.Contains(value))
		End Function

		Protected Overloads Overrides Sub OnInsert(ByVal index As Integer, ByVal value As [Object])
			' The test compares exact types, so a subclass such as ArgumentException fails all
			' three checks and is rejected. A Nothing value fails earlier, at value.GetType(),
			' with a NullReferenceException.
			If (value.GetType() IsNot System.Type.GetType("System.Exception")) AndAlso (value.GetType() IsNot System.Type.GetType("RalvoRix.Exception.ExceptionService")) AndAlso (value.GetType() IsNot System.Type.GetType("RalvoRix.Exception.DBExceptionService")) Then
				Throw New System.ArgumentException("value must be of type System.Exception.", "value")
			End If
		End Sub

		Protected Overloads Overrides Sub OnRemove(ByVal index As Integer, ByVal value As [Object])
			If (value.GetType() IsNot System.Type.GetType("System.Exception")) AndAlso (value.GetType() IsNot System.Type.GetType("RalvoRix.Exception.ExceptionService")) AndAlso (value.GetType() IsNot System.Type.GetType("RalvoRix.Exception.DBExceptionService")) Then
				Throw New System.ArgumentException("value must be of type System.Exception.", "value")
			End If
		End Sub

		Protected Overloads Overrides Sub OnSet(ByVal index As Integer, ByVal oldValue As [Object], ByVal newValue As [Object])
			If (newValue.GetType() IsNot System.Type.GetType("System.Exception")) AndAlso (newValue.GetType() IsNot System.Type.GetType("RalvoRix.Exception.ExceptionService")) AndAlso (newValue.GetType() IsNot System.Type.GetType("RalvoRix.Exception.DBExceptionService")) Then
				Throw New System.ArgumentException("newValue must be of type System.Exception.", "newValue")
			End If
		End Sub

		''' <summary>
		''' CollectionBase calls this before the insert, set and remove hooks, so every change is
		''' checked here first.
		''' </summary>
		Protected Overloads Overrides Sub OnValidate(ByVal value As [Object])
			If (value.GetType() IsNot System.Type.GetType("System.Exception")) AndAlso (value.GetType() IsNot System.Type.GetType("RalvoRix.Exception.ExceptionService")) AndAlso (value.GetType() IsNot System.Type.GetType("RalvoRix.Exception.DBExceptionService")) Then
				Throw New System.ArgumentException("value must be of type System.Exception.", "value")
			End If
		End Sub
	End Class
End Namespace

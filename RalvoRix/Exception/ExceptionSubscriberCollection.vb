' Keeps an ordered list of subscribers for ExceptionPublisher.Publish, built on CollectionBase.
' The typed members forward to the inner list. The CollectionBase hooks throw ArgumentException
' for any item whose exact runtime type is not ExceptionSubscriber or one of the four subscriber
' classes. A class derived from one of those is therefore rejected here, although TypeOf in the
' publisher would accept it.
Namespace Exception

    Public Class ExceptionSubscriberCollection
        Inherits CollectionBase

        ''' <summary>
        ''' An index out of range throws ArgumentOutOfRangeException from the inner list, and
        ''' setting goes through OnValidate and OnSet.
        ''' </summary>
        Default Public Property Item(ByVal index As Integer) As ExceptionSubscriber
            Get
                Return CType(List(index), ExceptionSubscriber)
            End Get
            Set(ByVal Value As ExceptionSubscriber)
                List(index) = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the zero-based position of the new item; duplicates are allowed, so a subscriber
        ''' added twice is published to twice.
        ''' </summary>
        Public Function Add(ByVal value As ExceptionSubscriber) As Integer
            Return (List.Add(value))
        End Function

        ''' <summary>
        ''' Returns -1 when no item in the list is Equal to the given subscriber.
        ''' </summary>
        Public Function IndexOf(ByVal value As ExceptionSubscriber) As Integer
            Return (List.IndexOf(value))
        End Function

        Public Sub Insert(ByVal index As Integer, ByVal value As ExceptionSubscriber)
            List.Insert(index, value)
        End Sub

        Public Sub Remove(ByVal value As ExceptionSubscriber)
            List.Remove(value)
        End Sub

        Public Function Contains(ByVal value As ExceptionSubscriber) As Boolean
            ' If value is not of type ExceptionSubscriber, this will return false.
            Return (List.Contains(value))
        End Function

        ''' <summary>
        ''' Runs after OnValidate for Add and Insert, with the same test.
        ''' </summary>
        Protected Overrides Sub OnInsert(ByVal index As Integer, ByVal value As Object)
            ' Type.GetType with a name that has no assembly part looks only in the calling
            ' assembly and mscorlib and returns Nothing when the type is not found, in which case
            ' that comparison never matches. A Nothing value makes value.GetType() throw
            ' NullReferenceException.
            If value.GetType() IsNot Type.GetType("RalvoRix.Exception.ExceptionSubscriber") AndAlso _
             value.GetType() IsNot Type.GetType("RalvoRix.Exception.DatabaseSubscriber") AndAlso _
             value.GetType() IsNot Type.GetType("RalvoRix.Exception.EmailSubscriber") AndAlso _
             value.GetType() IsNot Type.GetType("RalvoRix.Exception.XmlSubscriber") AndAlso _
             value.GetType() IsNot Type.GetType("RalvoRix.Exception.WindowsLogSubscriber") Then
                Throw New ArgumentException("value must be of type RalvoRix.Exception.ExceptionSubscriber.", "value")
            End If
        End Sub

        Protected Overrides Sub OnRemove(ByVal index As Integer, ByVal value As Object)
            If value.GetType() IsNot Type.GetType("RalvoRix.Exception.ExceptionSubscriber") AndAlso _
             value.GetType() IsNot Type.GetType("RalvoRix.Exception.DatabaseSubscriber") AndAlso _
             value.GetType() IsNot Type.GetType("RalvoRix.Exception.EmailSubscriber") AndAlso _
             value.GetType() IsNot Type.GetType("RalvoRix.Exception.XmlSubscriber") AndAlso _
             value.GetType() IsNot Type.GetType("RalvoRix.Exception.WindowsLogSubscriber") Then
                Throw New ArgumentException("value must be of type RalvoRix.Exception.ExceptionSubscriber.", "value")
            End If
        End Sub

        ''' <summary>
        ''' Only the new value is tested; the old one is whatever the list held.
        ''' </summary>
        Protected Overrides Sub OnSet(ByVal index As Integer, ByVal oldValue As Object, ByVal newValue As Object)
            If newValue.GetType() IsNot Type.GetType("RalvoRix.Exception.ExceptionSubscriber") AndAlso _
             newValue.GetType() IsNot Type.GetType("RalvoRix.Exception.DatabaseSubscriber") AndAlso _
             newValue.GetType() IsNot Type.GetType("RalvoRix.Exception.EmailSubscriber") AndAlso _
             newValue.GetType() IsNot Type.GetType("RalvoRix.Exception.XmlSubscriber") AndAlso _
             newValue.GetType() IsNot Type.GetType("RalvoRix.Exception.WindowsLogSubscriber") Then
                Throw New ArgumentException("value must be of type RalvoRix.Exception.ExceptionSubscriber.", "value")
            End If
        End Sub

        ''' <summary>
        ''' CollectionBase calls this before the specific hook for every add, insert, remove and
        ''' indexed set. Because it replaces the base check, a Nothing value reaches value.GetType()
        ''' and throws NullReferenceException rather than ArgumentNullException.
        ''' </summary>
        Protected Overrides Sub OnValidate(ByVal value As Object)
            If value.GetType() IsNot Type.GetType("RalvoRix.Exception.ExceptionSubscriber") AndAlso _
             value.GetType() IsNot Type.GetType("RalvoRix.Exception.DatabaseSubscriber") AndAlso _
             value.GetType() IsNot Type.GetType("RalvoRix.Exception.EmailSubscriber") AndAlso _
             value.GetType() IsNot Type.GetType("RalvoRix.Exception.XmlSubscriber") AndAlso _
             value.GetType() IsNot Type.GetType("RalvoRix.Exception.WindowsLogSubscriber") Then
                Throw New ArgumentException("value must be of type RalvoRix.Exception.ExceptionSubscriber.", "value")
            End If
        End Sub

    End Class

End Namespace

' Holds the settings of one command parameter, in the same shape as the DbType, ParameterDirection
' and DataRowVersion types it borrows from System.Data, and a typed list of such parameters.
' DBParameter is a plain property bag that stores whatever it is given. DBParameterCollection is
' the type the command classes create for their Parameters, and it accepts only objects whose
' runtime type is exactly DBParameter.
Imports System.Data

Namespace Data

    <Serializable()> _
    Public Class DBParameter
        Inherits MarshalByRefObject

        ''' <summary>
        ''' No constructor is declared, so every field keeps its type's default until a setter runs.
        ''' </summary>
        Private _parameterName As String
        ''' <summary>
        ''' Typed as Object so it can hold a value of any kind or Nothing; it is not checked against
        ''' ParameterType or ParameterSize.
        ''' </summary>
        Private _parameterValue As Object
        ''' <summary>
        ''' Starts at 0 and is never compared with the length of ParameterValue.
        ''' </summary>
        Private _parameterSize As Integer
        Private _parameterType As DbType
        Private _parameterDirection As ParameterDirection
        Private _sourceColumn As String
        ''' <summary>
        ''' Uses the System.Data enum that selects which version of a DataRow value is meant; it is
        ''' stored only, never read here.
        ''' </summary>
        Private _sourceVersion As DataRowVersion

        Public Property ParameterName() As String
            Get
                Return _parameterName
            End Get
            Set(ByVal Value As String)
                _parameterName = Value
            End Set
        End Property

        Public Property ParameterValue() As Object
            Get
                Return _parameterValue
            End Get
            Set(ByVal Value As Object)
                _parameterValue = Value
            End Set
        End Property

        Public Property ParameterSize() As Integer
            Get
                Return _parameterSize
            End Get
            Set(ByVal Value As Integer)
                _parameterSize = Value
            End Set
        End Property

        Public Property ParameterType() As DbType
            Get
                Return _parameterType
            End Get
            Set(ByVal Value As DbType)
                _parameterType = Value
            End Set
        End Property

        Public Property ParameterDirection() As ParameterDirection
            Get
                Return _parameterDirection
            End Get
            Set(ByVal Value As ParameterDirection)
                _parameterDirection = Value
            End Set
        End Property

        Public Property SourceColumn() As String
            Get
                Return _sourceColumn
            End Get
            Set(ByVal Value As String)
                _sourceColumn = Value
            End Set
        End Property

        Public Property SourceVersion() As DataRowVersion
            Get
                Return _sourceVersion
            End Get
            Set(ByVal Value As DataRowVersion)
                _sourceVersion = Value
            End Set
        End Property

    End Class

    '=============================================================================
    '=============================================================================

    <Serializable()> _
    Public Class DBParameterCollection
        Inherits CollectionBase

        ''' <summary>
        ''' An index outside 0 to Count-1 throws ArgumentOutOfRangeException; assignment runs
        ''' OnValidate and OnSet first.
        ''' </summary>
        Public Default Property Item(ByVal index As Integer) As DBParameter
            Get
                Return CType(List(index), DBParameter)
            End Get
            Set(ByVal Value As DBParameter)
                List(index) = Value
            End Set
        End Property

        ''' <summary>
        ''' Appends at the end, so parameters keep the order in which they were added; the returned
        ''' index is that position.
        ''' </summary>
        Public Function Add(ByVal value As DBParameter) As Integer
            Return (List.Add(value))
        End Function

        Public Function IndexOf(ByVal value As DBParameter) As Integer
            Return (List.IndexOf(value))
        End Function

        Public Sub Insert(ByVal index As Integer, ByVal value As DBParameter)
            List.Insert(index, value)
        End Sub

        ''' <summary>
        ''' A parameter that is not in the list makes CollectionBase throw ArgumentException after
        ''' OnValidate passes.
        ''' </summary>
        Public Sub Remove(ByVal value As DBParameter)
            List.Remove(value)
        End Sub

        ''' <summary>
        ''' Finds the same instance only, since DBParameter has no Equals override; two parameters
        ''' both named the same still count as different.
        ''' </summary>
        Public Function Contains(ByVal value As DBParameter) As Boolean
            Return (List.Contains(value))
        End Function

        ''' <summary>
        ''' Runs after OnValidate has applied the same identity test, so it throws only for the
        ''' cases that test already catches.
        ''' </summary>
        Protected Overrides Sub OnInsert(ByVal index As Integer, ByVal value As [Object])
            If value.GetType IsNot Type.GetType("RalvoRix.Data.DBParameter") Then
                Throw New ArgumentException("value must be of type DBParameter.", "value")
            End If
        End Sub

        Protected Overrides Sub OnRemove(ByVal index As Integer, ByVal value As [Object])
            If value.GetType IsNot Type.GetType("RalvoRix.Data.DBParameter") Then
                Throw New ArgumentException("value must be of type DBParameter.", "value")
            End If
        End Sub

        Protected Overrides Sub OnSet(ByVal index As Integer, ByVal oldValue As [Object], ByVal newValue As [Object])
            If newValue.GetType IsNot Type.GetType("RalvoRix.Data.DBParameter") Then
                Throw New ArgumentException("newValue must be of type DBParameter.", "newValue")
            End If
        End Sub

        ''' <summary>
        ''' First hook for every insert, set and remove. Because the base check is not called,
        ''' Nothing throws NullReferenceException at GetType instead of ArgumentNullException.
        ''' </summary>
        Protected Overrides Sub OnValidate(ByVal value As [Object])
            If value.GetType IsNot Type.GetType("RalvoRix.Data.DBParameter") Then
                Throw New ArgumentException("value must be of type DBParameter.")
            End If
        End Sub

    End Class

End Namespace

' Command whose text is a list of strings instead of one string; the constructor creates an empty
' parameter list and an empty text list.
Namespace Data

    <Serializable()> _
    Public Class DBBatchCommand
        Inherits DBCommand

        Sub New()
            Parameters = New DBParameterCollection
            _commandText = New System.Collections.Specialized.StringCollection
        End Sub

        Private _commandText As System.Collections.Specialized.StringCollection
        ''' <summary>
        ''' Shadows hides the base member rather than overriding it. Code holding this object as a
        ''' DBCommand still sees the base String CommandText, which this class never sets.
        ''' </summary>
        Public Shadows Property CommandText() As System.Collections.Specialized.StringCollection
            Get
                Return _commandText
            End Get
            Set(ByVal Value As System.Collections.Specialized.StringCollection)
                _commandText = Value
            End Set
        End Property

    End Class

End Namespace

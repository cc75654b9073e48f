' Package that starts with an empty DBScalarCommandCollection and sets its base's SingleProvider
' flag to True. Commands can later be replaced, including with Nothing.
Namespace Data

    <Serializable()> _
    Public Class DBScalarPackage
        Inherits DBPackage

        Sub New()
            Commands = New DBScalarCommandCollection
            MyBase.SingleProvider = True
        End Sub

        Dim _commands As DBScalarCommandCollection
        Property Commands() As DBScalarCommandCollection
            Get
                Return _commands
            End Get
            Set(ByVal Value As DBScalarCommandCollection)
                _commands = Value
            End Set
        End Property

    End Class

End Namespace

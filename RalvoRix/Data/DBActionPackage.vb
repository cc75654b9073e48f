' Package that sets its base's SingleProvider flag to True and starts with an empty
' DBActionCommandCollection, which callers fill or replace through Commands.
Namespace Data

    <Serializable()> _
    Public Class DBActionPackage
        Inherits DBPackage
        Sub New()
            MyBase.SingleProvider = True
            Commands = New DBActionCommandCollection
        End Sub

        Dim _commands As DBActionCommandCollection
        Property Commands() As DBActionCommandCollection
            Get
                Return _commands
            End Get
            Set(ByVal Value As DBActionCommandCollection)
                _commands = Value
            End Set
        End Property

    End Class

End Namespace

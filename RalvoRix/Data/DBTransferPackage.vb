' Package that sets its base's SingleProvider flag to True and creates an empty
' DBTransferCommandCollection, exposed through a public Commands property that callers fill or
' replace.
Namespace Data

    <Serializable()> _
    Public Class DBTransferPackage
        Inherits DBPackage

        Sub New()
            MyBase.SingleProvider = True
            Commands = New DBTransferCommandCollection()
        End Sub

        Private _commands As DBTransferCommandCollection
        Public Property Commands() As DBTransferCommandCollection
            Get
                Return _commands
            End Get
            Set(ByVal Value As DBTransferCommandCollection)
                _commands = Value
            End Set
        End Property

    End Class


End Namespace

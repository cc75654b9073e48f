' Package that groups select commands with the relations between tables under a dataset name. The
' constructor sets the base SingleProvider flag to True and creates empty command and relation
' lists. DatasetName is not set there and stays Nothing until assigned.
Namespace Data

    <Serializable()> _
    Public Class DBSelectPackage
        Inherits DBPackage

        Sub New()
            MyBase.SingleProvider = True

            Commands = New DBSelectCommandCollection
            Relations = New DBRelationCollection
        End Sub


        ''' <summary>
        ''' No default name is supplied, so any code that reads DatasetName must handle Nothing.
        ''' </summary>
        Private _datasetName As String
        Private _commands As DBSelectCommandCollection
        Private _relations As DBRelationCollection

        Property DatasetName() As String
            Get
                Return _datasetName
            End Get
            Set(ByVal Value As String)
                _datasetName = Value
            End Set
        End Property

        Property Commands() As DBSelectCommandCollection
            Get
                Return _commands
            End Get
            Set(ByVal Value As DBSelectCommandCollection)
                _commands = Value
            End Set
        End Property


        Property Relations() As DBRelationCollection
            Get
                Return _relations
            End Get
            Set(ByVal Value As DBRelationCollection)
                _relations = Value
            End Set
        End Property

    End Class


End Namespace

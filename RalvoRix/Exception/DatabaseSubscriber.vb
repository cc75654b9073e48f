Imports RalvoRix.Enum
Imports RalvoRix.Enum.EnumerationService
Imports System.Collections.Specialized

Namespace Exception
    ''' <summary>
    ''' An Database subscriber defines what components are going to receive
    ''' notice about the error information as well as the configurable data
    ''' (such as the destination table, connection string) that is used by
    ''' the database publisher.
    ''' </summary>
    <Serializable()> Public Class DatabaseSubscriber
        Inherits ExceptionSubscriber

        ''' <summary>
        ''' Settings copied into DatabasePublisher. None of them is validated here. TableName ends
        ''' up inside the statement text.
        ''' </summary>
        Private _connectionString As String
        Private _tableName As String
        Private _provider As ProviderEnum

        ''' <summary>
        ''' The database subscriber constructor.
        ''' </summary>
        Public Sub New()
            ' Created here so a new subscriber never starts with a Nothing AdditionalInfo.
            AdditionalInfo = New NameValueCollection()
        End Sub

        ''' <summary>
        ''' The connection string to the database.
        ''' </summary>
        Public Property ConnectionString() As String

            Get
                Return Me._connectionString
            End Get

            Set(ByVal Value As String)
                Me._connectionString = Value
            End Set
        End Property

        ''' <summary>
        ''' The table used for storing the error information.
        ''' </summary>
        Public Property TableName() As String

            Get
                Return Me._tableName
            End Get

            Set(ByVal Value As String)
                Me._tableName = Value
            End Set
        End Property

        ''' <summary>
        ''' The database provider for event logging
        ''' </summary>
        Public Property Provider() As ProviderEnum

            Get
                Return Me._provider
            End Get

            Set(ByVal Value As ProviderEnum)
                ' Selects which provider DatabasePublisher sets on the command it builds.
                Me._provider = Value
            End Set
        End Property

    End Class
End Namespace

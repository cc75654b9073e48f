Namespace Exception
    ''' <summary>
    ''' Extends the ExceptionService class to provide
    ''' with the Database specific additional information.
    ''' If any specific information regarding database 
    ''' is required, please implement them in this class.
    ''' </summary>
    <Serializable()> Public Class DBExceptionService
        Inherits ExceptionService

        ''' <summary>
        ''' These three values are written only by DatabasePublisher's DBExceptionService branch,
        ''' into the ServerName, CommanText and CommanName columns.
        ''' </summary>
        Dim _commandText As String
        Dim _name As String
        Dim _server As String

        ''' <summary>
        ''' Leaves Server, CommandText and CommandName as Nothing. The publisher stores a Nothing
        ''' Server or CommandText as an empty string.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(ByVal machineName As String, ByVal threadIdentity As String, ByVal windowsIdentity As String, ByVal applicationDomain As String, ByVal assemblyName As String)
            MyBase.New(machineName, threadIdentity, windowsIdentity, applicationDomain, assemblyName)
        End Sub


        ''' <summary>
        ''' The machine name where the database sits.
        ''' </summary>
        Public Property Server() As String

            Get
                Return Me._server
            End Get

            Set(ByVal Value As String)
                Me._server = Value
            End Set
        End Property

        ''' <summary>
        ''' The command text associated with the exception.
        ''' </summary>
        Public Property CommandText() As String
            Get
                Return Me._commandText
            End Get
            Set(ByVal Value As String)
                Me._commandText = Value
            End Set
        End Property

        ''' <summary>
        ''' The CommandName that encountered the error.
        ''' </summary>
        Public Property CommandName() As String
            Get
                Return Me._name
            End Get
            Set(ByVal Value As String)
                Me._name = Value
            End Set
        End Property
    End Class
End Namespace

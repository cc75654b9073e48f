Option Strict On

Imports RalvoRix.Exception
Imports RalvoRix.Common
Imports RalvoRix.Data
Imports RalvoRix.Enum


Namespace Web

    ''' <summary>
    ''' Holds three strings: an address, a user name and a password. Nothing here checks or uses
    ''' them.
    ''' </summary>
    <Serializable()> _
    Public Class Proxy
        Inherits System.MarshalByRefObject

        Private _address As String
        Private _username As String
        Private _password As String

        ''' <summary>
        ''' Starts all three values as empty strings rather than Nothing, so callers can read them
        ''' before any are set.
        ''' </summary>
        Public Sub New()
            _username = String.Empty
            _password = String.Empty
            _address = String.Empty
        End Sub

        ''' <summary>
        ''' Stores the arguments exactly as passed, so any of them may be Nothing.
        ''' </summary>
        Public Sub New(ByVal address As String, ByVal username As String, ByVal password As String)
            _username = username
            _password = password
            _address = address
        End Sub

        ''' <summary>
        ''' The getters and setters pass values straight through to the fields, with no validation.
        ''' </summary>
        Property Address() As String
            Get
                Return _address
            End Get
            Set(ByVal Value As String)
                _address = Value
            End Set
        End Property

        Property Username() As String
            Get
                Return _username
            End Get
            Set(ByVal Value As String)
                _username = Value
            End Set
        End Property

        Property Password() As String
            Get
                Return _password
            End Get
            Set(ByVal Value As String)
                _password = Value
            End Set
        End Property

    End Class



End Namespace

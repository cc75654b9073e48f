Option Strict On

Imports RalvoRix.Exception
Imports RalvoRix.Data

Namespace Data

    ''' <summary>
    ''' Implementations take a value and a collection they may add exceptions to, and return a
    ''' Boolean.
    ''' </summary>
    Public Interface IDBRule
        Inherits IDisposable

        Function ValidateField(ByVal Value As Object, ByVal exceptions As Exception.ExceptionCollection) As Boolean

    End Interface

End Namespace

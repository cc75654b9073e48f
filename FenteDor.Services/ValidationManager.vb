''' <summary>
''' The field checks of the business layers, done by RalvoRix.Common.ValidationService. A field
''' may be left empty: only its length is checked.
''' </summary>
Public Class ValidationManager

    Public Shared Function IsMaxLength(ByVal value As String, ByVal maxLength As Integer) As Boolean
        If String.IsNullOrEmpty(value) Then Return True
        Return RalvoRix.Common.ValidationService.IsMaxLength(value, maxLength, New RalvoRix.Exception.ExceptionCollection)
    End Function

    Public Shared Function IsNumeric(ByVal value As Object) As Boolean
        Return RalvoRix.Common.ValidationService.IsNumeric(value, New RalvoRix.Exception.ExceptionCollection)
    End Function

    Public Shared Function IsDate(ByVal value As String) As Boolean
        Return RalvoRix.Common.ValidationService.IsDate(value, New RalvoRix.Exception.ExceptionCollection)
    End Function

End Class

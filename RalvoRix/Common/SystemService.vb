' Reads a Windows locale setting through the kernel32 GetLocaleInfo function.
Imports System
Imports System.Text
Imports System.Runtime.InteropServices
Imports RalvoRix.Exception
Namespace Common
    Friend Class SystemService
        Public Sub New()
			CommonService.IsEvaluation()
		End Sub

		<DllImport("kernel32.dll", EntryPoint:="GetLocaleInfo", CharSet:=CharSet.Auto)> Private Shared Function WinAPIGetLocaleInfo(ByVal Locale As Integer, ByVal LCType As Integer, ByVal lpLCData As StringBuilder, ByVal cchData As Integer) As Integer
		End Function

		''' <summary>
		''' The space-filled string only sets the buffer capacity. The API's return value is not
		''' checked, so the result is whatever text the call left in the buffer. Failures are
		''' rethrown as ApplicationException with the original as the inner exception.
		''' </summary>
		Public Shared Function GetLocaleSetting(ByVal lcid As Integer, ByVal ltype As Integer) As String
			Try
                Dim stringreturned As String = "                                               "
                Dim buffer As New StringBuilder(stringreturned.Length)
                Dim Ret As Integer = WinAPIGetLocaleInfo(lcid, ltype, buffer, stringreturned.Length)
                Return buffer.ToString()
            Catch ex As System.Exception
                Throw New ApplicationException("", ex)
            End Try
		End Function

    End Class
End Namespace

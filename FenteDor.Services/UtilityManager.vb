' Provides shared helpers that split a camel-case word with spaces, rethrow the last recorded
' service failure, and decide whether a 30-day period has lapsed. HasExpired reads start and last
' dates from registry values through RegistryService and DateTimeService, collecting errors in one
' ExceptionCollection. It sets the shared Expired flag whenever it returns True.
#Region " Imports "

Imports System
Imports Microsoft.Win32
Imports RalvoRix.Common
Imports RalvoRix.Exception

#End Region

Public Class UtilityManager

#Region " Instance Members "

    Friend Shared Evaluation As [Boolean] = False
    Friend Shared Expired As [Boolean] = False

#End Region

    ''' <summary>
    ''' Adds a space only where an uppercase letter follows a non-uppercase one, so capital runs
    ''' stay joined: "GetXMLData" becomes "Get XMLData". The word needs at least one character,
    ''' since the first is copied without a check.
    ''' </summary>
    Public Shared Function SplitCamelCaseWord(ByVal word As String) As String

        Dim result As New Text.StringBuilder(word.Chars(0))

        For i As Int32 = 1 To word.Length - 1

            If [Char].IsUpper(word, i) Then
                If Not [Char].IsUpper(word, i - 1) Then
                    result.Append(" ")
                    result.Append(word.Chars(i))
                Else
                    result.Append(word.Chars(i))
                End If
            Else
                result.Append(word.Chars(i))
            End If

        Next

        Return result.ToString()
    End Function
    ''' <summary>
    ''' Throws the last failure that a RalvoRix service recorded, with its message.
    ''' </summary>
    Friend Shared Sub ThrowLast(ByVal exceptions As ExceptionCollection)
        ' Reads the collection's last entry, so it needs at least one.
        Throw New ApplicationException(CType(exceptions(exceptions.Count - 1), ExceptionService).Message)
    End Sub
    Friend Shared Function IsEvaluation() As [Boolean]

        Return Evaluation

    End Function

    Friend Shared Function HasExpired() As [Boolean]

        Try

            Dim e As New ExceptionCollection

            ' Uses the "ITE" dates when the "SPINET" subkey is absent, and the "SPI" dates
            ' otherwise.
            If RegistryService.OpenLocalMachineSubKey( _
                "SOFTWARE", "SPINET", e) Is Nothing Then

                Dim expiredSample As RegistryKey = _
                    RegistryService.OpenLocalMachineSubKey( _
                    "SOFTWARE", "ITE", e)

                If expiredSample Is Nothing Then
                    ' On a first run with no "ITE" key, the keys are created and the period counts
                    ' as not expired.
                    RegistryService.CreateRalvoRixKeys(e)
                    Return False
                End If

                Dim start As DateTime = _
                    RegistryService.GetRalvoRixStartDate("ITE", e)
                Dim last As DateTime = _
                    RegistryService.GetRalvoRixLastDate("ITE", e)

                ' A last date after today is treated as expired.
                If last > DateTime.Today Then
                    Expired = True
                    Return True
                End If

                Dim diff As Double = _
                    DateTimeService.DiffDays(start, DateTime.Today, e)

                ' Thirty-one days after the start date expires; exactly thirty does not.
                If diff > 30 Then
                    Expired = True
                    Return True
                Else : Return False
                End If

            Else

                Dim started As DateTime = _
                    RegistryService.GetRalvoRixStartDate("SPI", e)
                Dim lastUsed As DateTime = _
                    RegistryService.GetRalvoRixLastDate("SPI", e)

                If lastUsed > DateTime.Today Then
                    Expired = True
                    Return True
                End If

                Dim difference As Double = _
                    DateTimeService.DiffDays(started, DateTime.Today, e)

                If difference > 30 Then
                    Expired = True
                    Return True
                Else : Return False
                End If

            End If

        Catch

            ' Any failure while reading counts as not expired.
            Return False

        End Try

    End Function

End Class

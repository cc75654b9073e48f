' Small string helpers for counting delimited words, substring occurrences and space-separated
' words, plus a Base64 round trip, string insertion and GUID creation. Each method records a
' failure in the caller's ExceptionCollection through CommonService.BuildException. It then
' rethrows the failure as an ArgumentException with an empty message and the original as its inner
' exception. A Nothing string passed to the counters, for example, surfaces as an
' ArgumentException.
Imports System
Imports System.Text
Imports RalvoRix.Exception
Namespace Common
	Public Class StringService
		Inherits MarshalByRefObject

		Private Sub New()
			CommonService.IsEvaluation()
		End Sub

		''' <summary>
		''' The count starts at 1 and rises by one for each delimiter found. "a,b,c" with "," gives
		''' 3, an empty string gives 1, and adjacent delimiters count an empty word, so "a,,b" gives
		''' 3.
		''' </summary>
		Public Shared Function CountDelimitedWords(ByVal stringValue As String, ByVal delimitChar As String, ByVal exceptions As ExceptionCollection) As Integer
			Try
				Dim indexFrom As Integer
				Dim numberOfWords As Integer = 1

				indexFrom = stringValue.IndexOf(delimitChar)
				While indexFrom >= 0
					numberOfWords = numberOfWords + 1
					' The search resumes one character after the previous match, so overlapping
					' matches of a multi-character delimiter are each counted.
					indexFrom = stringValue.IndexOf(delimitChar, indexFrom + 1)
				End While

				Return numberOfWords
			Catch ex As System.Exception
				Dim e As ExceptionService = CommonService.BuildException(ex, "ConversionService:ConvertStringToInteger")
				exceptions.Add(e)
				e = Nothing
				Throw New ArgumentException("", ex)
			End Try
		End Function
		''' <summary>
		''' Overlapping matches count here too: "aaa" searched for "aa" matches at 0 and 1 and
		''' returns 2. IndexOf with a string argument compares using the current culture.
		''' </summary>
		Public Shared Function CountOccurrences(ByVal stringValue As String, ByVal searchFor As String, ByVal exceptions As ExceptionCollection) As Integer
			Try
				Dim indexFrom As Integer
				Dim numberOfOccurrences As Integer = 0

				indexFrom = stringValue.IndexOf(searchFor)
				If indexFrom >= 0 Then
					numberOfOccurrences = 1
				End If
				While indexFrom >= 0
					indexFrom = stringValue.IndexOf(searchFor, indexFrom + 1)
					If indexFrom >= 0 Then
						numberOfOccurrences = numberOfOccurrences + 1
					End If
				End While

				Return numberOfOccurrences
			Catch ex As System.Exception
				Dim e As ExceptionService = CommonService.BuildException(ex, "ConversionService:ConvertStringToInteger")
				exceptions.Add(e)
				e = Nothing
				Throw New ArgumentException("", ex)
			End Try
		End Function
		''' <summary>
		''' Counts runs of non-space characters. inWord starts True, so the first non-space
		''' character opens a word; "  hi there " gives 2 and an empty string gives 0. Only the
		''' space character separates words, while tabs and line breaks count as part of a word.
		''' </summary>
		Public Shared Function CountWords(ByVal stringValue As String, ByVal exceptions As ExceptionCollection) As Integer
			Try
				Dim i As Integer
				Dim numberOfWords As Integer = 0
				Dim inWord As Boolean = True

				For i = 0 To stringValue.Length - 1
					If (stringValue.Substring(i, 1) = " ") Then
						inWord = True
					Else
						If (inWord = True) Then
							inWord = False
							numberOfWords = numberOfWords + 1
						End If
					End If
				Next

				Return numberOfWords
			Catch ex As System.Exception
				Dim e As ExceptionService = CommonService.BuildException(ex, "ConversionService:ConvertStringToInteger")
				exceptions.Add(e)
				e = Nothing
				Throw New ArgumentException("", ex)
			End Try
		End Function

		''' <summary>
		''' The bytes are read as ASCII text holding Base64, decoded, and the decoded bytes read as
		''' ASCII again. An empty array returns an empty string. Text that is not valid Base64 makes
		''' FromBase64String throw.
		''' </summary>
		Public Shared Function DecodeFromBase64(ByVal bytArray() As Byte, ByVal exceptions As ExceptionCollection) As String
			Try
                Dim s As String = Encoding.ASCII.GetString(bytArray)
				If s <> "" Then
                    Dim bytDecoded() As Byte = Convert.FromBase64String(s)
                    Return Encoding.ASCII.GetString(bytDecoded)
				Else
					Return ""
				End If
			Catch ex As System.Exception
				Dim e As ExceptionService = CommonService.BuildException(ex, "ConversionService:ConvertStringToInteger")
				exceptions.Add(e)
				e = Nothing
				Throw New ArgumentException("", ex)
			End Try
		End Function

		Public Shared Function EncodeAsBase64(ByVal stringValue As String, ByVal exceptions As ExceptionCollection) As Byte()
			Try
				' An empty or Nothing input is replaced by this marker text before encoding,
				' because VB's = comparison treats Nothing as equal to "".
				Dim EMPTY_FIELD As String = "~~EMTPY_FIELD~~"
				Dim bytArray As Byte()

				If stringValue = "" Then
                    bytArray = Encoding.ASCII.GetBytes(EMPTY_FIELD)
				Else
                    bytArray = Encoding.ASCII.GetBytes(stringValue)
                End If

                ' The Base64 string is decoded again straight away, so the returned bytes equal
                ' the ASCII bytes of the input or the marker. Characters outside ASCII become '?'.
                Dim encodedString As String = Convert.ToBase64String(bytArray)

                Dim bytDecoded() As Byte = Convert.FromBase64String(encodedString)

                Return bytDecoded
			Catch ex As System.Exception
				Dim e As ExceptionService = CommonService.BuildException(ex, "ConversionService:ConvertStringToInteger")
				exceptions.Add(e)
				e = Nothing
				Throw New ArgumentException("", ex)
            End Try
        End Function

		''' <summary>
		''' location must lie between 0 and the string's length; outside that range Insert throws.
		''' Inserting "XY" into "abc" at 1 gives "aXYbc".
		''' </summary>
		Public Shared Function InsertString(ByVal stringValue As String, ByVal stringInsert As String, ByVal location As Integer, ByVal exceptions As ExceptionCollection) As String
			Try
				Dim sb As New StringBuilder(stringValue)
				sb.Insert(location, stringInsert, 1)
				Return sb.ToString()
			Catch ex As System.Exception
				Dim e As ExceptionService = CommonService.BuildException(ex, "ConversionService:ConvertStringToInteger")
				exceptions.Add(e)
				e = Nothing
				Throw New ArgumentException("", ex)
			End Try
		End Function

		Public Shared Function CreateGUID(ByVal exceptions As ExceptionCollection) As Guid
			Try
				Return Guid.NewGuid()
			Catch ex As System.Exception
				Dim e As ExceptionService = CommonService.BuildException(ex, "ConversionService:ConvertStringToInteger")
				exceptions.Add(e)
				e = Nothing
				Throw New ArgumentException("", ex)
			End Try
		End Function
        Public Shared Function CreateGUIDAsString(ByVal exceptions As ExceptionCollection) As String
            Try
                Return Guid.NewGuid().ToString()
            Catch ex As System.Exception
                Dim e As ExceptionService = CommonService.BuildException(ex, "ConversionService:ConvertStringToInteger")
                exceptions.Add(e)
                e = Nothing
                Throw New ArgumentException("", ex)
            End Try
        End Function
        Public Shared Function CreateGUIDAsByteArray(ByVal exceptions As ExceptionCollection) As Byte()
            Try
                ' ToByteArray returns 16 bytes with the first three GUID fields in little-endian
                ' order, so their order differs from the string form.
                Return Guid.NewGuid().ToByteArray
            Catch ex As System.Exception
                Dim e As ExceptionService = CommonService.BuildException(ex, "ConversionService:ConvertStringToInteger")
                exceptions.Add(e)
                e = Nothing
                Throw New ArgumentException("", ex)
            End Try
        End Function
	End Class
End Namespace

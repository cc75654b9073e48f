Option Explicit On 
Option Strict On

Imports System.Collections.Specialized
Imports RalvoRix.Exception

Namespace Common

#Region " T:RalvoRix.Common.ConversionService "

''' <summary>
''' Shared conversions between bytes, text, Base64 and numeric, date and Boolean values. Each method
''' records an ExceptionService in the caller's collection and then throws an ArgumentException with
''' an empty message wrapping the original error, so callers get both; the collection must not be
''' Nothing, or the Add in the catch block fails first.
''' </summary>
Public Class ConversionService
    Inherits System.MarshalByRefObject

#Region " | Constructors | "

  ''' <summary>
  ''' Private, so the class is not instantiated from outside.
  ''' </summary>
  Private Sub New()
  End Sub

    ''' <summary>
    ''' The shared constructor runs once, before the first use of any shared member, so the
    ''' evaluation check happens once per application domain rather than on every conversion.
    ''' </summary>
    Shared Sub New()
        CommonService.IsEvaluation()
    End Sub
#End Region

#Region " | Methods | "

    '*******************************************************************************************
    Public Shared Function ConvertByteArrayToStringArray( _
     ByVal byteArray As Byte(), _
     ByVal exceptions As ExceptionCollection) _
     As String()

        ' Splits the bytes into lines after each line feed (byte 10), keeping the line feed at the
        ' end of its line.
        Try

            Dim strings As New StringCollection
            Dim i As Integer = 0
            Dim j As Integer = 0

            Dim line As New System.Text.StringBuilder

            For i = 0 To byteArray.Length - 1
                ' Convert.ToChar gives each byte the character with the same code, 0 to 255, just
                ' as ISO-8859-1 does, so ConvertStringArrayToByteArray gives back the original
                ' bytes.
                line.Append(Convert.ToChar(byteArray(i)))

                If byteArray(i) = 10 Then
                    strings.Add(line.ToString)
                    line = Nothing
                    line = New System.Text.StringBuilder
                End If
            Next i
            ' The text after the last line feed is always added, so the result has at least one
            ' element: an empty array gives one empty string, "ab", LF, "cd" gives "ab" plus LF
            ' and then "cd", and input ending in a line feed gets an empty last element.
            strings.Add(line.ToString)
            Dim rtnStrings As String() = New String((strings.Count - 1)) {}
            For j = 0 To strings.Count - 1
                rtnStrings(j) = strings(j)
            Next j
            Return rtnStrings

        Catch ex As System.Exception

            Dim xgException As ExceptionService = CommonService.BuildException(ex, "ConversionService:ConvertByteArrayToStringArray")
            exceptions.Add(xgException)
            xgException = Nothing
            Throw New ArgumentException("", ex)

        End Try

    End Function

    '*******************************************************************************************
    Public Shared Function ConvertStringArrayToByteArray( _
    ByVal stringArray As String(), _
    ByVal exceptions As ExceptionCollection) _
    As Byte()

        ' Joins the strings with no separator, so line breaks must already sit inside the strings,
        ' as ConvertByteArrayToStringArray leaves them.
        Try
            Dim i As Integer = 0

            Dim text As New System.Text.StringBuilder
            For i = 0 To stringArray.Length - 1
                text.Append(stringArray(i))
            Next i
            ' ISO-8859-1 turns each character from 0 to 255 into the byte of the same value; other
            ' characters cannot be represented and are replaced by the encoding's fallback
            ' character, so such text does not round-trip.
            Dim rtnByteArray() As Byte = System.Text.Encoding.GetEncoding("iso-8859-1").GetBytes(text.ToString)
            Return rtnByteArray

        Catch ex As System.Exception

            Dim xgException As ExceptionService = CommonService.BuildException(ex, "ConversionService:ConvertByteArrayToStringArray")
            exceptions.Add(xgException)
            xgException = Nothing
            Throw New ArgumentException("", ex)

        End Try

    End Function

    '*******************************************************************************************
    Public Shared Function ConvertToBase64String( _
    ByVal objectValue As Object, _
    ByVal exceptions As ExceptionCollection) _
    As String

        ' Serializes the object graph with BinaryFormatter into memory and returns it as Base64
        ' text, which ConvertFromBase64String reverses; objectValue and everything it references
        ' must be serializable, or Serialize throws.
        Dim bf As System.Runtime.Serialization.Formatters.Binary.BinaryFormatter = Nothing
        Dim ms As System.IO.MemoryStream = Nothing
        Try

            bf = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            ms = New System.IO.MemoryStream
            bf.Serialize(ms, objectValue)
            Return Convert.ToBase64String(ms.ToArray)

        Catch ex As System.Exception

            Dim xgException As ExceptionService = CommonService.BuildException(ex, "ConversionService:ConvertByteArrayToStringArray")
            exceptions.Add(xgException)
            xgException = Nothing
            Throw New ArgumentException("", ex)

        Finally
            ms.Close()
            bf = Nothing
            ms = Nothing

        End Try

    End Function

    '*******************************************************************************************
    Public Shared Function ConvertFromBase64String( _
    ByVal stringValue As String, _
    ByVal exceptions As ExceptionCollection) As Object

        ' Decodes the Base64 text and rebuilds the object with BinaryFormatter; the caller must
        ' cast the returned Object to the expected type, and text that is not valid Base64 fails
        ' in FromBase64String and is reported like any other error.
        Dim bf As System.Runtime.Serialization.Formatters.Binary.BinaryFormatter = Nothing
        Dim ms As System.IO.MemoryStream = Nothing

        Try

            bf = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            ms = New System.IO.MemoryStream(Convert.FromBase64String(stringValue))
            Return bf.Deserialize(ms)

        Catch ex As System.Exception

            Dim xgException As ExceptionService = CommonService.BuildException(ex, "ConversionService:ConvertByteArrayToStringArray")
            exceptions.Add(xgException)
            xgException = Nothing
            Throw New ArgumentException("", ex)

        Finally
            ' ms is still Nothing when FromBase64String fails, hence the check before closing.
            If ms IsNot Nothing Then
                ms.Close()
            End If
            bf = Nothing
            ms = Nothing

        End Try

    End Function

    '*******************************************************************************************
    Public Shared Function ConvertStringToDate(ByVal stringValue As String, ByVal exceptions As ExceptionCollection) As Date
        ' Parses with the current culture, so the same text can give a different date or fail
        ' under other regional settings; the text made by ConvertDateToString is read back in any
        ' culture.
        Try
            Return Date.Parse(stringValue, System.Globalization.CultureInfo.CurrentCulture)
        Catch ex As System.Exception

            Dim xgException As ExceptionService = CommonService.BuildException(ex, "ConversionService:ConvertStringArrayToByteArray")
            exceptions.Add(xgException)
            xgException = Nothing
            Throw New ArgumentException("", ex)

        End Try

    End Function

    '*******************************************************************************************
    Public Shared Function ConvertDateToString(ByVal dateValue As Date, ByVal exceptions As ExceptionCollection) As String

        Try
            ' Format "s" is the sortable pattern yyyy-MM-ddTHH:mm:ss, which does not vary by
            ' culture; fractions of a second are dropped, so a round trip through
            ' ConvertStringToDate can lose milliseconds.
            Return dateValue.ToString("s", System.Globalization.CultureInfo.CurrentCulture)
        Catch ex As System.Exception

            Dim xgException As ExceptionService = CommonService.BuildException(ex, "ConversionService:ConvertDateToString")
            exceptions.Add(xgException)
            xgException = Nothing
            Throw New ArgumentException("", ex)

        End Try

    End Function

    '*******************************************************************************************
    Public Shared Function ConvertStringToDecimal( _
     ByVal stringValue As String, _
     ByVal exceptions As ExceptionCollection) _
     As Decimal

        Try

            ' Decimal.Parse by default allows a sign, thousands separators and a decimal point,
            ' all taken from the current culture: "1,234.5" gives 1234.5 in an English culture but
            ' may fail or be read differently where a comma is the decimal separator.
            Return Decimal.Parse(stringValue, System.Globalization.CultureInfo.CurrentCulture)

        Catch ex As System.Exception

            Dim xgException As ExceptionService = CommonService.BuildException(ex, "ConversionService:ConvertByteArrayToStringArray")
            exceptions.Add(xgException)
            xgException = Nothing
            Throw New ArgumentException("", ex)

        End Try

    End Function

    '*******************************************************************************************
    Public Shared Function ConvertDecimalToString( _
    ByVal decimalValue As Decimal, _
    ByVal exceptions As ExceptionCollection) _
    As String

        Try

            ' Writes with the current culture's separators, matching what ConvertStringToDecimal
            ' expects on the same machine.
            Return decimalValue.ToString(System.Globalization.CultureInfo.CurrentCulture)

        Catch ex As System.Exception

            Dim xgException As ExceptionService = CommonService.BuildException(ex, "ConversionService:ConvertByteArrayToStringArray")
            exceptions.Add(xgException)
            xgException = Nothing
            Throw New ArgumentException("", ex)

        End Try

    End Function

    '*******************************************************************************************
    Public Shared Function ConvertStringToInteger(ByVal stringValue As String, ByVal exceptions As ExceptionCollection) As Integer
        Try
            ' Integer.Parse by default accepts only digits, a sign and surrounding whitespace, so
            ' "1,000" and "12.0" fail, and values outside Integer's range fail with an overflow,
            ' reported the same way.
            Return Integer.Parse(stringValue, System.Globalization.CultureInfo.CurrentCulture)
        Catch ex As System.Exception

            Dim xgException As ExceptionService = CommonService.BuildException(ex, "ConversionService:ConvertStringToInteger")
            exceptions.Add(xgException)
            xgException = Nothing
            Throw New ArgumentException("", ex)

        End Try

    End Function

    '*******************************************************************************************
    Public Shared Function ConvertIntegerToString(ByVal intValue As Integer, ByVal exceptions As ExceptionCollection) As String

        Try
            Return intValue.ToString(System.Globalization.CultureInfo.CurrentCulture)

        Catch ex As System.Exception

            Dim xgException As ExceptionService = CommonService.BuildException(ex, "ConversionService:ConvertIntegerToString")
            exceptions.Add(xgException)
            xgException = Nothing
            Throw New ArgumentException("", ex)

        End Try
    End Function

    '*******************************************************************************************
    Public Shared Function ConvertStringToDouble(ByVal stringValue As String, ByVal exceptions As ExceptionCollection) As Double
        Try

            ' Double.Parse by default also accepts an exponent and thousands separators, for
            ' example "1.5E3" gives 1500 in an English culture.
            Return Double.Parse(stringValue, System.Globalization.CultureInfo.CurrentCulture)

        Catch ex As System.Exception

            Dim xgException As ExceptionService = CommonService.BuildException(ex, "ConversionService:ConvertStringToDouble")
            exceptions.Add(xgException)
            xgException = Nothing
            Throw New ArgumentException("", ex)

        End Try

    End Function

    '*******************************************************************************************
    Public Shared Function ConvertDoubleToString( _
    ByVal doubleValue As Double, _
    ByVal exceptions As ExceptionCollection) _
    As String
        Try
            Return doubleValue.ToString(System.Globalization.CultureInfo.CurrentCulture)

        Catch ex As System.Exception

            Dim xgException As ExceptionService = CommonService.BuildException(ex, "ConversionService:doubleValue")
            exceptions.Add(xgException)
            xgException = Nothing
            Throw New ArgumentException("", ex)

        End Try

    End Function

    '*******************************************************************************************
    Public Shared Function ConvertBooleanToString( _
     ByVal boolValue As Boolean, _
     ByVal exceptions As ExceptionCollection) _
     As String

        Try
            ' Gives "True" or "False", which Boolean.Parse reads back.
            Return boolValue.ToString
        Catch ex As System.Exception

            Dim xgException As ExceptionService = CommonService.BuildException(ex, "ConversionService:boolValue")
            exceptions.Add(xgException)
            xgException = Nothing
            Throw New ArgumentException("", ex)

        End Try

    End Function

    '*******************************************************************************************
    Public Function ConvertStringToBoolean( _
    ByVal stringValue As String, _
    ByVal exceptions As ExceptionCollection) _
    As Boolean

        Try

            ' Ignores case and surrounding whitespace but accepts only the words true and false,
            ' so "1", "yes" or an empty string fail; the culture plays no part.
            Return Boolean.Parse(stringValue)

        Catch ex As System.Exception

            Dim xgException As ExceptionService = CommonService.BuildException(ex, "ConversionService:ConvertStringToBoolean")
            exceptions.Add(xgException)
            xgException = Nothing
            Throw New ArgumentException("", ex)

        End Try

    End Function

    '*******************************************************************************************
    Public Shared Function CleanQuotes( _
    ByVal stringValue As String, _
    ByVal exceptions As ExceptionCollection) _
    As String

        Try
            ' Builds a one-character string from byte 34, the ASCII double quote.
            Dim myByteArray(0) As Byte
            myByteArray(0) = CType(34, Byte)
            Dim d As String = System.Text.Encoding.ASCII.GetString(myByteArray)

            ' Every double quote becomes a single quote, so He said "hi" becomes He said 'hi';
            ' text without double quotes comes back unchanged.
            Return stringValue.Replace(d, "'")

        Catch ex As System.Exception
            Dim xgException As ExceptionService = CommonService.BuildException(ex, "ConversionService:CleanQuotes")
            exceptions.Add(xgException)
            xgException = Nothing
            Throw New ArgumentException("", ex)
        End Try

    End Function


#End Region

End Class

#End Region

End Namespace

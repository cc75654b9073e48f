' Stand-in for the file writing of Microsoft Excel and Word (see Excel.vb, Word.vb): a saved
' workbook or document is an HTML file with one table per sheet or table; a web archive is the
' same HTML as a single-part MHTML file.
Imports System.Text

Friend Module OfficeFile

    Friend Sub AppendTable(ByVal html As StringBuilder, ByVal caption As String, ByVal cells As Object(,))
        html.Append("<table border=""1""><caption>").Append(Net.WebUtility.HtmlEncode(caption)).Append("</caption>")
        For row As Integer = 0 To cells.GetUpperBound(0)
            html.Append("<tr>")
            For column As Integer = 0 To cells.GetUpperBound(1)
                html.Append("<td>").Append(Net.WebUtility.HtmlEncode(If(cells(row, column), "").ToString)).Append("</td>")
            Next
            html.Append("</tr>")
        Next
        html.Append("</table>")
    End Sub

    Friend Sub Save(ByVal fileName As Object, ByVal webArchive As Boolean, ByVal body As StringBuilder)
        Dim text As String = "<html><body>" & body.ToString & "</body></html>"
        If webArchive Then text = "MIME-Version: 1.0" & vbCrLf & "Content-Type: text/html; charset=""utf-8""" & vbCrLf & vbCrLf & text
        IO.File.WriteAllText(CStr(fileName), text)
    End Sub

End Module

' Stand-in for Visual Studio's text editor (EnvDTE.Document, TextSelection, VirtualPoint): a
' document is the text of one file, edited through its selection (an anchor and an active point)
' and saved back to the file. Only the members that the add-in calls; formatting is left as it is.
Imports System.Text
Imports System.Text.RegularExpressions

Namespace EnvDTE

    Public Class Document
        Friend ReadOnly Host As EnvDTE80.DTE2
        Friend Path As String
        Friend Item As ProjectItem
        Friend Text As String
        Friend Window As Window
        Private ReadOnly CrLf As Boolean
        Private ReadOnly _Selection As TextSelection

        Friend Sub New(ByVal Host As EnvDTE80.DTE2, ByVal Path As String, ByVal Item As ProjectItem)
            Me.Host = Host
            Me.Path = Path
            Me.Item = Item
            Dim Content As String = If(File.Exists(Path), File.ReadAllText(Path), String.Empty)
            CrLf = Content.Contains(vbCrLf)
            Text = Content.Replace(vbCrLf, vbLf)
            _Selection = New TextSelection(Me)
            Window = New Window(Host, IO.Path.GetFileName(Path), Me)
        End Sub

        Public ReadOnly Property Selection() As TextSelection
            Get
                Return _Selection
            End Get
        End Property

        Public ReadOnly Property ProjectItem() As ProjectItem
            Get
                Return Item
            End Get
        End Property

        Public Sub Activate()
            Host.ActiveDoc = Me
        End Sub

        Friend Sub Save(ByVal FileName As String)
            If FileName = String.Empty Then FileName = Path
            File.WriteAllText(FileName, If(CrLf, Text.Replace(vbLf, vbCrLf), Text))
        End Sub
    End Class

    Public Class VirtualPoint
        Private ReadOnly _Line As Integer
        Private ReadOnly _AtStartOfLine As Boolean

        Friend Sub New(ByVal Line As Integer, ByVal AtStartOfLine As Boolean)
            _Line = Line
            _AtStartOfLine = AtStartOfLine
        End Sub

        Public ReadOnly Property Line() As Integer
            Get
                Return _Line
            End Get
        End Property

        Public ReadOnly Property AtStartOfLine() As Boolean
            Get
                Return _AtStartOfLine
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The selection runs from the anchor to the active point, both offsets into the text (lines
    ''' end with LF). Lines and display columns count from 1. Searches go forward from the active
    ''' point, ignore case and select what they find.
    ''' </summary>
    Public Class TextSelection
        Private ReadOnly Doc As Document
        Private Anchor As Integer
        Private Active As Integer

        Friend Sub New(ByVal Doc As Document)
            Me.Doc = Doc
        End Sub

#Region "Lines"
        Private ReadOnly Property LineCount() As Integer
            Get
                Return Doc.Text.Split(ControlChars.Lf).Length
            End Get
        End Property

        Private Function LineOf(ByVal Offset As Integer) As Integer
            Dim Line As Integer = 1
            For i As Integer = 0 To Offset - 1
                If Doc.Text.Chars(i) = ControlChars.Lf Then Line += 1
            Next
            Return Line
        End Function

        Private Function LineStart(ByVal Line As Integer) As Integer
            Line = Math.Max(1, Math.Min(Line, LineCount))
            Dim Offset As Integer = 0
            For i As Integer = 2 To Line
                Offset = Doc.Text.IndexOf(ControlChars.Lf, Offset) + 1
            Next
            Return Offset
        End Function

        Private Function LineEnd(ByVal Line As Integer) As Integer
            Dim Offset As Integer = Doc.Text.IndexOf(ControlChars.Lf, LineStart(Line))
            Return If(Offset = -1, Doc.Text.Length, Offset)
        End Function

        ''' <summary>Column 1 is the start of the line; columns out of range stay within it.</summary>
        Private Function PointAt(ByVal Line As Integer, ByVal Column As Integer) As Integer
            Dim Start As Integer = LineStart(Line)
            Return Start + Math.Max(0, Math.Min(Column - 1, LineEnd(Line) - Start))
        End Function

        Private Sub MoveTo(ByVal Offset As Integer, ByVal Extend As Boolean)
            Active = Math.Max(0, Math.Min(Offset, Doc.Text.Length))
            If Not Extend Then Anchor = Active
        End Sub

        Private Sub Replace(ByVal NewText As String)
            Dim Top As Integer = Math.Min(Anchor, Active)
            NewText = NewText.Replace(vbCrLf, vbLf)
            Doc.Text = Doc.Text.Remove(Top, Math.Abs(Active - Anchor)).Insert(Top, NewText)
            MoveTo(Top + NewText.Length, False)
        End Sub

        Private Sub MoveLines(ByVal Lines As Integer, ByVal Extend As Boolean)
            Dim Line As Integer = LineOf(Active)
            MoveTo(PointAt(Line + Lines, Active - LineStart(Line) + 1), Extend)
        End Sub
#End Region

        Public ReadOnly Property Text() As String
            Get
                Return Doc.Text.Substring(Math.Min(Anchor, Active), Math.Abs(Active - Anchor))
            End Get
        End Property

        Public ReadOnly Property TopPoint() As VirtualPoint
            Get
                Dim Top As Integer = Math.Min(Anchor, Active)
                Dim Line As Integer = LineOf(Top)
                Return New VirtualPoint(Line, Top = LineStart(Line))
            End Get
        End Property

        Public Sub StartOfDocument(Optional ByVal Extend As Boolean = False)
            MoveTo(0, Extend)
        End Sub

        Public Sub SelectAll()
            Anchor = 0
            Active = Doc.Text.Length
        End Sub

        ''' <summary>Selects the active line with its line break.</summary>
        Public Sub SelectLine()
            Dim Line As Integer = LineOf(Active)
            Anchor = LineStart(Line)
            Active = If(Line < LineCount, LineStart(Line + 1), Doc.Text.Length)
        End Sub

        ''' <summary>Deletes the selection, or the character after an empty one.</summary>
        Public Sub Delete()
            If Anchor = Active AndAlso Active < Doc.Text.Length Then Active += 1
            Replace(String.Empty)
        End Sub

        ''' <summary>Removes the blank lines in the selected lines, or around the active line.</summary>
        Public Sub DeleteWhitespace(ByVal Direction As vsWhitespaceOptions)
            ' Direction is ignored. The stub always removes blank lines, whereas the editor
            ' removes spaces and tabs around the point when asked for horizontal whitespace.
            Dim First As Integer = LineOf(Math.Min(Anchor, Active))
            Dim Last As Integer = LineOf(Math.Max(Anchor, Active))
            Dim Lines As New List(Of String)(Doc.Text.Split(ControlChars.Lf))
            If First = Last Then
                While First > 1 AndAlso Lines(First - 2).Trim = String.Empty
                    First -= 1
                End While
                While Last < Lines.Count AndAlso Lines(Last).Trim = String.Empty
                    Last += 1
                End While
            End If
            For Line As Integer = Last To First Step -1
                If Lines.Count > 1 AndAlso Lines(Line - 1).Trim = String.Empty Then Lines.RemoveAt(Line - 1)
            Next
            Doc.Text = String.Join(vbLf, Lines.ToArray())
            MoveTo(LineStart(First), False)
        End Sub

        Public Sub Insert(ByVal Text As String)
            Replace(Text)
        End Sub

        Public Sub InsertFromFile(ByVal File As String)
            Replace(IO.File.ReadAllText(File))
        End Sub

        Public Sub NewLine()
            Replace(vbLf)
        End Sub

        Public Sub EndOfLine(Optional ByVal Extend As Boolean = False)
            MoveTo(LineEnd(LineOf(Active)), Extend)
        End Sub

        Public Sub LineUp(Optional ByVal Extend As Boolean = False)
            MoveLines(-1, Extend)
        End Sub

        Public Sub LineDown(Optional ByVal Extend As Boolean = False)
            MoveLines(1, Extend)
        End Sub

        Public Sub MoveToDisplayColumn(ByVal Line As Integer, ByVal Column As Integer, Optional ByVal Extend As Boolean = False)
            ' Columns count characters here, so a tab counts as one column instead of spanning the
            ' editor's tab width.
            MoveTo(PointAt(Line, Column), Extend)
        End Sub

        Public Sub SwapAnchor()
            Dim Point As Integer = Anchor
            Anchor = Active
            Active = Point
        End Sub

        Public Sub GotoLine(ByVal Line As Integer, Optional ByVal [Select] As Boolean = False)
            MoveTo(LineStart(Line), False)
            If [Select] Then SelectLine()
        End Sub

        ''' <summary>The editor's reformatting is not rebuilt: the text stays as it is.</summary>
        Public Sub SmartFormat()
        End Sub

        Public Function FindText(ByVal FindWhat As String, Optional ByVal vsFindOptionsValue As Integer = 0) As Boolean
            Return FindPattern(FindWhat, vsFindOptionsValue)
        End Function

        ''' <summary>
        ''' With vsFindOptionsWildcards, * stands for any run of characters on a line, ? for one
        ''' character, # for one digit and [..] or [!..] for one character in or not in a set.
        ''' </summary>
        Public Function FindPattern(ByVal Pattern As String, Optional ByVal vsFindOptionsValue As Integer = 0, Optional ByRef Tags As Object = Nothing) As Boolean
            ' Only the wildcard and from-start options are read. Match case, regular expressions
            ' and backwards search are ignored, so the pattern is literal unless wildcards are
            ' asked for, and the search always ignores case and runs forward. Tags is never set.
            Dim Expression As String = Regex.Escape(Pattern)
            If (vsFindOptionsValue And vsFindOptions.vsFindOptionsWildcards) <> 0 Then
                Dim Wild As New StringBuilder
                For Each m As Match In Regex.Matches(Pattern, "\[!?[^\]]*\]|.", RegexOptions.Singleline)
                    Select Case m.Value
                        Case "*" : Wild.Append("[^\n]*")
                        Case "?" : Wild.Append("[^\n]")
                        Case "#" : Wild.Append("\d")
                        Case Else
                            If m.Length > 1 Then
                                Wild.Append("[" & If(m.Value.Chars(1) = "!"c, "^" & Regex.Escape(m.Value.Substring(2, m.Length - 3)), Regex.Escape(m.Value.Substring(1, m.Length - 2))) & "]")
                            Else
                                Wild.Append(Regex.Escape(m.Value))
                            End If
                    End Select
                Next
                Expression = Wild.ToString
            End If
            Dim From As Integer = If((vsFindOptionsValue And vsFindOptions.vsFindOptionsFromStart) <> 0, 0, Active)
            Dim Found As Match = New Regex(Expression, RegexOptions.IgnoreCase).Match(Doc.Text, From)
            If Not Found.Success Then Return False
            Anchor = Found.Index
            Active = Found.Index + Found.Length
            Return True
        End Function
    End Class

End Namespace

' Merges text from an earlier copy of a generated source file, passed in as a string, into the
' document open in the editor through an EnvDTE TextSelection. ParseDocument runs the steps in
' order. First it lifts the private, public and criteria blocks out of the string and, when the
' matching Overwrite check allows, writes them over the editor's blocks. Next it drops blocks
' marked "<overwrite>N</overwrite>" and swaps in the old body of each block marked
' "<overwrite>Y</overwrite>". Finally it hands the leftover regions to GetNewContent and
' InsertContent. Each step removes its text from the string so a later step cannot merge it twice,
' and FileExt picks VB or C# markers throughout.
Imports EnvDTE
Imports EnvDTE80
Imports System.IO.Path

Partial Module GlobalModule
#Region "Private Variables"
#End Region
#Region "Public Variables"
#End Region
#Region "New Region"
#End Region
#Region "#End Region"
#End Region
    ''' <summary>
    ''' Scans Content from StartIndex for the next region directive and passes that region's body,
    ''' with its full heading as the lookup key, to InsertContent. It then recurses to handle later
    ''' regions. A region whose name or end marker cannot be found is skipped by restarting the
    ''' search 10 characters past the directive, so the same directive is not matched again.
    ''' </summary>
    Private Sub GetNewContent(ByVal Content As String, ByVal StartIndex As Integer, ByVal sel As TextSelection)
        Dim RegionStart As String
        Dim RegionContent As String
        Dim RegionName As String
        Dim RegionEnd As String
        Dim RegionNameStart As Integer
        Dim RegionNameEndIndex As Integer
        Dim EndIndex As Integer
        Dim RegionIndex As Integer

        ' RegionStart is the delimiter searched for when the directive has no quoted name;
        ' RegionEnd closes the body in both branches.
        If FileExt = ".vb" Then
            RegionStart = "'"
            RegionName = "#Region"
            RegionEnd = VB_END_REGION
        Else
            RegionStart = "/'"
            RegionName = "#region"
            RegionEnd = CSharp_END_REGION
        End If

        RegionNameStart = Content.IndexOf(RegionName, StartIndex)

        If RegionNameStart <> -1 Then
            'Find Index of Start of Region Name
            RegionIndex = Content.IndexOf(""""c, RegionNameStart)

            If RegionIndex = -1 Then
                'Look for next '
                RegionIndex = Content.IndexOf(RegionStart, RegionNameStart)

                If RegionIndex <> -1 Then

                    'Find End of comment
                    RegionNameEndIndex = Content.IndexOf(RegionStart, RegionIndex + RegionStart.Length)

                    If RegionNameEndIndex <> -1 Then
                        ' The heading kept as the key runs from the directive through the closing
                        ' delimiter inclusive.
                        RegionName = Content.Substring(RegionNameStart, RegionNameEndIndex - RegionNameStart + 1)

                        EndIndex = Content.IndexOf(RegionEnd, RegionNameEndIndex)
                        If EndIndex <> -1 Then
                            ' The body is everything after the closing delimiter up to the start
                            ' of the end marker; the marker itself is not copied.
                            RegionContent = Content.Substring(RegionNameEndIndex + 1, EndIndex - RegionNameEndIndex - 1)
                            If RegionContent.Trim <> String.Empty Then
                                ' This branch trims the body before inserting, while the
                                ' quoted-name branch below inserts it untrimmed.
                                InsertContent(RegionContent.Trim, RegionName, sel)
                            End If
                        Else
                            ' No end marker after this heading, so the search restarts past the
                            ' directive and nothing is inserted for it.
                            GetNewContent(Content, RegionNameStart + 10, sel)
                        End If
                    Else
                        GetNewContent(Content, RegionNameStart + 10, sel)
                    End If

                Else
                    GetNewContent(Content, RegionNameStart + 10, sel)
                End If
            Else
                'Find End of RegionName
                RegionNameEndIndex = Content.IndexOf(""""c, RegionIndex + 2)
                If RegionNameEndIndex <> -1 Then
                    ' Example: with "#Region "Helpers"" at index 100, the opening quote is at 108,
                    ' the search from 110 finds the closing quote at 116, and the substring of
                    ' length 17 is the whole heading.
                    RegionName = Content.Substring(RegionNameStart, RegionNameEndIndex - RegionNameStart + 1)

                    EndIndex = Content.IndexOf(RegionEnd, RegionNameEndIndex)
                    If EndIndex <> -1 Then
                        RegionContent = Content.Substring(RegionNameEndIndex + 1, EndIndex - RegionNameEndIndex - 1)
                        If RegionContent.Trim <> String.Empty Then
                            InsertContent(RegionContent, RegionName, sel)
                        End If
                    Else
                        GetNewContent(Content, RegionNameStart + 10, sel)
                    End If

                Else
                    GetNewContent(Content, RegionNameStart + 10, sel)
                End If
            End If

            'to find next Region
            If EndIndex > 0 Then
                ' EndIndex keeps its default 0, or is -1, when no body was found, so this only
                ' continues from the end of a merged region. Failed cases already continued
                ' through the calls above.
                GetNewContent(Content, EndIndex, sel)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Puts a region body into the editor. It prefers the line just below an existing heading with
    ''' the same text, then the line below the new-region marker, and otherwise builds a fresh
    ''' region after the criteria class. SelectLine followed by Insert replaces that line, so the
    ''' line under the heading is overwritten rather than pushed down.
    ''' </summary>
    Private Sub InsertContent(ByVal Content As String, ByVal RegionName As String, ByVal sel As TextSelection)
        Dim NewRegion As String
        Dim EndRegion As String

        If FileExt = ".vb" Then
            NewRegion = VB_NEW_REGION
            EndRegion = VB_END_REGION
        Else
            NewRegion = CSharp_NEW_REGION
            EndRegion = CSharp_END_REGION
        End If

        ' FindPattern searches forward from the selection, so each insert restarts at the top to
        ' find the heading wherever it lies.
        sel.StartOfDocument(False)

        If sel.FindPattern(RegionName) Then
            sel.LineDown()
            sel.SelectLine()
            sel.Insert(Content)
        ElseIf sel.FindPattern(NewRegion) Then
            sel.LineDown()
            sel.SelectLine()
            sel.Insert(Content)
        ElseIf sel.FindPattern("CLASS CRITERIA", vsFindOptions.vsFindOptionsWildcards) Then
            sel.LineDown()
            If FileExt = ".vb" Then
                ' The first END CLASS closes the criteria class and the second closes the
                ' enclosing class. The new region goes on a fresh line just above that second one.
                If sel.FindPattern("END CLASS", vsFindOptions.vsFindOptionsWildcards) Then
                    sel.LineDown()
                    If sel.FindPattern("END CLASS", vsFindOptions.vsFindOptionsWildcards) Then
                        sel.LineUp()
                        sel.NewLine()
                        sel.Insert(NewRegion)

                        sel.LineDown()
                        sel.SelectLine()
                        sel.Insert(Content)
                        sel.LineDown()
                        sel.Insert(EndRegion)
                    End If
                End If
            Else
                ' In the other language the new region goes just after the overwrite end marker
                ' that closes the criteria block.
                If sel.FindPattern("<end_overwrite>", vsFindOptions.vsFindOptionsWildcards) Then
                    sel.LineDown()
                    sel.NewLine()
                    sel.Insert(NewRegion)


                    sel.LineDown()
                    sel.SelectLine()
                    sel.Insert(Content)

                    sel.LineDown()
                    sel.Insert(EndRegion)

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Entry point for the merge; content is the old text and sel is positioned on the open
    ''' document. The order matters: known blocks are cut out of content before DeleteNContent and
    ''' ReplaceYRegions run, and GetNewContent only sees what none of the earlier steps claimed.
    ''' </summary>
    Private Sub ParseDocument(ByVal sel As TextSelection, ByVal content As String)
        Dim PrivateContent As String
        Dim PublicContent As String
        Dim CriteriaContent As String

        sel.StartOfDocument(False)
        ' Turning outlining off expands collapsed regions, so the line moves used by the later
        ' steps go through every line.
        ApplicationObject.ExecuteCommand("Edit.StopOutlining ", "")

        PrivateContent = GetPrivateContent(content)
        If PrivateContent.Trim <> String.Empty Then
            ' The block is removed from content whether or not the overwrite check passes, so a
            ' declined block is never merged by GetNewContent either.
            content = content.Replace(PrivateContent, "")
            If OverwritePrivateRegion() = True Then
                ReplacePrivateRegion(sel, PrivateContent)
            End If
        End If

        PublicContent = GetPublicContent(content)
        If PublicContent.Trim <> String.Empty Then
            content = content.Replace(PublicContent, "")
            If OverwritePublicRegion() = True Then
                ReplacePublicRegion(sel, PublicContent)
            End If
        End If

        CriteriaContent = GetCriteriaContent(content)
        sel.StartOfDocument(False)
        If CriteriaContent.Trim <> String.Empty Then
            content = content.Replace(CriteriaContent, "")
            If OverwriteCriteriaRegion() = True Then
                ReplaceCriteriaRegion(sel, CriteriaContent)
            End If
        End If
        sel.StartOfDocument(False)
        content = DeleteNContent(sel, content)
        sel.StartOfDocument(False)
        ApplicationObject.ExecuteCommand("Edit.StopOutlining ", "")
        ' Outlining is stopped again before the Y pass, which relies on LineDown and SelectLine
        ' across the document.
        content = ReplaceYRegions(sel, content)

        Dim RegionStart As Integer = content.IndexOf(If(FileExt = ".vb", "#Region", "#region"), 0)
        If RegionStart <> -1 Then
            ' The attribute line is removed from content before the region search, so it is never
            ' carried into an inserted body.
            content = content.Replace("<Serializable()> _", "")
            RegionStart = content.IndexOf(If(FileExt = ".vb", "#Region", "#region"), 0)
            ' Starting 20 characters past the first directive makes GetNewContent begin with the
            ' region after it.
            GetNewContent(content, RegionStart + 20, sel)
        End If
    End Sub

    ''' <summary>
    ''' For each block marked "&lt;overwrite&gt;Y&lt;/overwrite&gt;" in the editor, the first
    ''' non-blank line after the marker is the key. The editor text from that line down to the line
    ''' above the next end marker is replaced by the old text found under the same key. That old
    ''' block is also cut from Content, which is returned.
    ''' </summary>
    Private Function ReplaceYRegions(ByVal sel As TextSelection, ByVal Content As String) As String
        Dim YContent As String
        Dim StartLine As Long
        Dim StartCol As Long
        While sel.FindPattern("<overwrite>Y</overwrite>", vsFindOptions.vsFindOptionsWildcards)
            sel.LineDown()
            sel.SelectLine()

            ' Blank lines between the marker and the member are skipped so the key is real text.
            While sel.Text.Trim = String.Empty
                sel.LineDown()
                sel.SelectLine()
            End While

            StartLine = sel.TopPoint.Line
            StartCol = 1

            YContent = GetYContent(Content, sel.Text.Trim)
            Content = DeleteContent(Content, sel.Text.Trim)


            If sel.FindPattern("<end_overwrite>", vsFindOptions.vsFindOptionsWildcards) Then
                sel.LineUp()
                ' SwapAnchor followed by MoveToDisplayColumn extends the selection back to column
                ' 1 of the key line, spanning the whole old body in the editor.
                sel.SwapAnchor()
                sel.MoveToDisplayColumn(StartLine, StartCol, True)
                sel.Delete()
                ' When the key is missing from the old text, the editor range is still deleted and
                ' nothing is put back.
                If YContent <> String.Empty Then
                    sel.Insert(YContent)
                End If
            End If
        End While
        Return Content
    End Function

    ''' <summary>
    ''' Replaces everything from the start of the editor's private-region marker line through the
    ''' following end marker with Content. GetPrivateContent returns a slice that starts at the same
    ''' marker, so the marker is put back with it.
    ''' </summary>
    Private Sub ReplacePrivateRegion(ByVal sel As TextSelection, ByVal Content As String)
        Dim PrivateRegion As String
        Dim EndRegion As String
        If FileExt = ".vb" Then
            PrivateRegion = VB_PRIVATE_REGION
            EndRegion = VB_END_REGION
        Else
            PrivateRegion = CSharp_PRIVATE_REGION
            EndRegion = CSharp_END_REGION
        End If
        Dim StartLine As Long
        Dim StartCol As Long

        If sel.FindPattern(PrivateRegion) Then
            StartLine = sel.TopPoint.Line
            StartCol = 1

            If sel.FindPattern(EndRegion) Then
                sel.SwapAnchor()
                sel.MoveToDisplayColumn(StartLine, StartCol, True)
                sel.Delete()
                sel.Insert(Content)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes from Content the first occurrence of Region through 12 characters past the start of
    ''' the next end marker. Replace drops every identical copy of that slice, not only the first.
    ''' </summary>
    Private Function DeleteRegion(ByVal Content As String, ByVal Region As String) As String
        Dim StartIndex As Integer
        Dim EndRegion As String
        Dim EndIndex As Integer
        Dim RegionContent As String
        StartIndex = Content.IndexOf(Region)
        If StartIndex <> -1 Then
            If FileExt = ".vb" Then
                EndRegion = VB_END_REGION
            Else
                EndRegion = CSharp_END_REGION
            End If
            EndIndex = Content.IndexOf(EndRegion, StartIndex)
            If EndIndex <> -1 Then
                RegionContent = Content.Substring(StartIndex, EndIndex - StartIndex + 12)
                Content = Content.Replace(RegionContent, "")
            End If
        End If
        Return Content
    End Function

    Private Sub ReplacePublicRegion(ByVal sel As TextSelection, ByVal Content As String)
        Dim PublicRegion As String
        Dim EndRegion As String
        If FileExt = ".vb" Then
            PublicRegion = VB_PUBLIC_REGION
            EndRegion = VB_END_REGION
        Else
            PublicRegion = CSharp_PUBLIC_REGION
            EndRegion = CSharp_END_REGION
        End If
        Dim StartLine As Long
        Dim StartCol As Long

        If sel.FindPattern(PublicRegion) Then
            StartLine = sel.TopPoint.Line
            StartCol = 1

            If sel.FindPattern(EndRegion) Then
                sel.SwapAnchor()
                sel.MoveToDisplayColumn(StartLine, StartCol, True)
                sel.Delete()
                sel.Insert(Content)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same replace pattern as the private region, but the range runs from the criteria class
    ''' declaration through the "&lt;end_overwrite&gt;" match, matching the slice GetCriteriaContent
    ''' returns.
    ''' </summary>
    Private Sub ReplaceCriteriaRegion(ByVal sel As TextSelection, ByVal Content As String)
        Dim CriteriaRegion As String

        If FileExt = ".vb" Then
            CriteriaRegion = "Private Class Criteria"
        Else
            CriteriaRegion = "private class Criteria"
        End If

        Dim StartLine As Long
        Dim StartCol As Long

        If sel.FindPattern(CriteriaRegion, vsFindOptions.vsFindOptionsWildcards) Then
            StartLine = sel.TopPoint.Line
            StartCol = 1

            If sel.FindPattern("<end_overwrite>", vsFindOptions.vsFindOptionsWildcards) Then
                sel.SwapAnchor()
                sel.MoveToDisplayColumn(StartLine, StartCol, True)
                sel.Delete()
                sel.Insert(Content)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Editor text under each "&lt;overwrite&gt;N&lt;/overwrite&gt;" marker is left as is. Only the
    ''' old copy of that member is cut from Content, so no later step brings it back.
    ''' </summary>
    Private Function DeleteNContent(ByVal sel As TextSelection, ByVal Content As String) As String
        Dim NMethodContent As String
        Dim StartLine As Long
        Dim StartCol As Long


        While sel.FindPattern("<overwrite>N</overwrite>", vsFindOptions.vsFindOptionsWildcards)
            StartLine = sel.TopPoint.Line
            StartCol = sel.TopPoint.AtStartOfLine

            sel.LineDown()
            sel.SelectLine()

            While sel.Text.Trim = String.Empty
                sel.LineDown()
                sel.SelectLine()
            End While
            NMethodContent = sel.Text.Trim
            Content = DeleteContent(Content, NMethodContent)
        End While

        Return Content
    End Function

    ''' <summary>
    ''' Returns the old text from the first occurrence of MethodName up to, but not including, the
    ''' next "&lt;end_overwrite&gt;". It returns empty if either is missing.
    ''' </summary>
    Private Function GetYContent(ByVal Content As String, ByVal MethodName As String) As String
        Dim StartIndex As Integer
        Dim EndIndex As Integer

        StartIndex = Content.IndexOf(MethodName)
        If StartIndex <> -1 Then
            EndIndex = Content.IndexOf("<end_overwrite>", StartIndex)
            If EndIndex <> -1 Then
                Return Content.Substring(StartIndex, EndIndex - StartIndex)
            Else
                Return String.Empty
            End If
        Else
            Return String.Empty
        End If

    End Function

    ''' <summary>
    ''' Slice of the old text from the private-region marker to 15 characters past the start of the
    ''' next end marker, trimmed. It is empty when either marker is absent.
    ''' </summary>
    Private Function GetPrivateContent(ByVal Content As String) As String
        Dim PrivateRegion As String
        Dim EndRegion As String
        If FileExt = ".vb" Then
            PrivateRegion = VB_PRIVATE_REGION
            EndRegion = VB_END_REGION
        Else
            PrivateRegion = CSharp_PRIVATE_REGION
            EndRegion = CSharp_END_REGION
        End If
        Dim StartIndex As Integer
        Dim EndIndex As Integer

        StartIndex = Content.IndexOf(PrivateRegion)
        If StartIndex <> -1 Then
            EndIndex = Content.IndexOf(EndRegion, StartIndex)
            If EndIndex <> -1 Then
                Return Content.Substring(StartIndex, EndIndex - StartIndex + 15).Trim
            Else
                Return String.Empty
            End If
        Else
            Return String.Empty
        End If

    End Function

    Private Function GetPublicContent(ByVal Content As String) As String
        Dim PublicRegion As String
        Dim EndRegion As String
        If FileExt = ".vb" Then
            PublicRegion = VB_PUBLIC_REGION
            EndRegion = VB_END_REGION
        Else
            PublicRegion = CSharp_PUBLIC_REGION
            EndRegion = CSharp_END_REGION
        End If
        Dim StartIndex As Integer
        Dim EndIndex As Integer

        StartIndex = Content.IndexOf(PublicRegion)
        If StartIndex <> -1 Then
            EndIndex = Content.IndexOf(EndRegion, StartIndex)
            If EndIndex <> -1 Then
                Return Content.Substring(StartIndex, EndIndex - StartIndex + 15).Trim
            Else
                Return String.Empty
            End If
        Else
            Return String.Empty
        End If

    End Function

    ''' <summary>
    ''' The 15 added to the end index is the length of "&lt;end_overwrite&gt;", so the returned
    ''' slice ends with that marker.
    ''' </summary>
    Private Function GetCriteriaContent(ByVal Content As String) As String
        Dim StartIndex As Integer
        Dim EndIndex As Integer

        If FileExt = ".vb" Then
            StartIndex = Content.IndexOf("Private Class Criteria")
        Else
            StartIndex = Content.IndexOf("private class Criteria")
        End If

        If StartIndex <> -1 Then
            EndIndex = Content.IndexOf("<end_overwrite>", StartIndex)
            If EndIndex <> -1 Then
                Return Content.Substring(StartIndex, EndIndex - StartIndex + 15).Trim
            Else
                Return String.Empty
            End If
        Else
            Return String.Empty
        End If

    End Function

    ''' <summary>
    ''' Cuts a whole documented member from content. It finds n_method, walks back to its
    ''' "&lt;summary&gt;" tag, and removes from just before that tag through 20 characters past the
    ''' start of the next "&lt;end_overwrite&gt;", which is 5 characters beyond the 15-character
    ''' marker.
    ''' </summary>
    Private Function DeleteContent(ByVal content As String, ByVal n_method As String) As String
        Dim StartIndex As Integer
        Dim NewStartIndex As Integer
        Dim EndIndex As Integer
        Dim RegionStartIndex As Integer
        Dim CharCounter As Integer
        Dim MethodNameStart As String

        StartIndex = content.IndexOf(n_method)
        If StartIndex <> -1 Then
            RegionStartIndex = (StartIndex - 1)
            MethodNameStart = String.Empty
            While RegionStartIndex > 0
                ' Spaces are dropped while collecting backwards, so "< summary>" would not match.
                ' Newlines are kept, and "</summary>" does not match because its slash sits
                ' between "<" and "summary>".
                If content(RegionStartIndex) <> " "c Then
                    MethodNameStart = MethodNameStart.Insert(0, content(RegionStartIndex))
                End If

                RegionStartIndex = RegionStartIndex - 1
                CharCounter = CharCounter + 1

                If MethodNameStart.Contains("<summary>") Then
                    Exit While
                End If
            End While
            ' The loop leaves the index one before "<"; 3 more steps back covers a comment prefix.
            ' Example: for "''' <summary>" the cut starts at the first apostrophe.
            NewStartIndex = RegionStartIndex - 3
            ' An index of 0 or less, reached when no tag was found, leaves content unchanged.
            If NewStartIndex > 0 Then
                EndIndex = content.IndexOf("<end_overwrite>", NewStartIndex)
                If EndIndex <> -1 Then
                    Dim delstr As String
                    delstr = content.Substring(NewStartIndex, EndIndex - NewStartIndex + 20)
                    content = content.Replace(delstr, "")
                End If
            End If
        End If

        Return content

    End Function

    ''' <summary>
    ''' Removes blank lines inside each block that runs from a "&lt;summary&gt;" line to its
    ''' "&lt;end_overwrite&gt;", then reformats the whole document. Nothing is done unless the
    ''' document contains a region directive.
    ''' </summary>
    Private Sub Cleanup(ByVal sel As TextSelection)

        Dim StartLine As Long
        Dim StartCol As Long

        sel.StartOfDocument(False)

        If sel.FindPattern("#Region") Then
            While sel.FindPattern("<summary>", vsFindOptions.vsFindOptionsWildcards)
                StartLine = sel.TopPoint.Line
                StartCol = 1

                If sel.FindPattern("<end_overwrite>", vsFindOptions.vsFindOptionsWildcards) Then
                    sel.SwapAnchor()
                    sel.MoveToDisplayColumn(StartLine, StartCol, True)
                    sel.DeleteWhitespace(vsWhitespaceOptions.vsWhitespaceOptionsVertical)
                    ' Jumping 5 lines past the block start keeps the next search from landing on
                    ' the same <summary>.
                    sel.GotoLine(StartLine + 5, False)
                End If
            End While

            sel.SelectAll()
            sel.SmartFormat()
        End If
    End Sub


End Module

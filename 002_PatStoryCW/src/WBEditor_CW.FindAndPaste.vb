' Searches the main editor document through MSHTML text ranges and rewrites HTML as it is pasted
' into it or marked as superscript or subscript. FindText is the basic search step under
' FindKeyWord and GetTargetTextAreaRange. Both find a multi-line text by collapsing a range to its
' end and searching on, and retry further along when the text between two lines does not fit.
' PasteHtmlAsParagraph reduces the work browser's body to paragraphs, line breaks, sup/sub and
' span tags and pastes the result at the main document's caret. SetSuffixSub rebuilds a range's
' HTML one character at a time with sup/sub tags. Both editing methods raise EditorOperated after
' pasting.
Imports System.Text.RegularExpressions

Partial Public Class WBEditor_CW
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' SetSuffixSub writes these tags when it rebuilds a range, so any attributes the original
    ''' sup/sub tags carried are dropped.
    ''' </summary>
    Private Const TAG_SUP_START As String = "<sup>"
    Private Const TAG_SUP_END As String = "</sup>"
    Private Const TAG_SUB_START As String = "<sub>"
    Private Const TAG_SUB_END As String = "</sub>"

    ''' <summary>
    ''' PasteHtmlAsParagraph matches this without regard to case; by that point every br tag has
    ''' lost its attributes and slash, so this literal finds it.
    ''' </summary>
    Private Const TAG_NEW_LINE As String = "<br>"

    ''' <summary>
    ''' Scratch browser whose body PasteHtmlAsParagraph cleans and copies into wbMain.
    ''' </summary>
    Friend WithEvents wbWork As System.Windows.Forms.WebBrowser

    ''' <summary>
    ''' Finds the lines of strKeyWord as consecutive matches from rngStart and returns one
    ''' duplicated range per line; it returns an empty array for an empty keyword or once the first
    ''' line is no longer found.
    ''' </summary>
    Private Function FindKeyWord(ByVal rngStart As Object, ByVal strKeyWord As String, Optional ByVal blnMatchCase As Boolean = True, Optional ByVal blnMatchWideNarrow As Boolean = False) As Object()
        If strKeyWord = "" Then Return New Object() {}
        Dim aryKeyWord As String() = Split(clsUtil_CW.TrimMultiLine(strKeyWord), vbCr)

        ' 検索範囲を初期アップデート
        Dim rngFind As Object = rngStart.duplicate
        Do
            ' 指定全キーワードの検索処理
            Dim lstKeywordFindInfo As New List(Of Object)
            Dim strEndText As String = ""
            For ixKeyword As Integer = 0 To aryKeyWord.Length - 1
                Dim strCurText As String = aryKeyWord(ixKeyword)
                If FindText(rngFind, strCurText, blnMatchCase, blnMatchWideNarrow) Then
                    Dim strRangeText As String = clsUtil_CW.TrimMultiLine(rngFind.text)
                    ' 2番目以降のキーワードなら、前キーワードとの間に余計な文字列がないか確認する
                    If ixKeyword > 0 Then
                        ' 前キーワードの検索範囲を複製し、その終了点を今回の検索範囲の終了点までアップデートする
                        Dim rngFwdFind As Object = lstKeywordFindInfo(ixKeyword - 1)
                        Dim rngFwdFindBk As Object = rngFwdFind.duplicate
                        ' Stretching the previous match to the end of the current one captures
                        ' both keywords and everything between them for the adjacency test.
                        rngFwdFindBk.setEndPoint("EndToEnd", rngFind)
                        Dim strFwdRange As String = clsUtil_CW.TrimMultiLine(rngFwdFindBk.text)
                        Dim strCombined As String = "" & strFwdRange
                        ' Only whitespace or 【…】 bracketed segments may sit between the two
                        ' keywords; with 'ab' then 'cd', 'ab 【x】cd' is accepted and 'abxcd' is
                        ' rejected.
                        Dim strPatternCombined As String = "^" & Regex.Escape("" & strEndText) & "(\s|【[^】]+】)*?" & Regex.Escape("" & strRangeText) & "$"
                        If Not Regex.IsMatch(strCombined, strPatternCombined) Then
                            ' 前キーワードからの範囲が、前キーワードと今回のキーワードの連続に一致しないなら、
                            ' 前キーワードの検索位置の後ろから次のキーワード検索へとスキップする
                            rngFind = rngFwdFind
                            ' The retry resumes after the previous keyword's match, so the next
                            ' pass searches for the first keyword again from there, with a new
                            ' list.
                            rngFind.collapse(False)
                            Exit For
                        End If
                    End If
                    strEndText = strRangeText
                    ' The range is duplicated because rngFind is collapsed next and reused for the
                    ' following keyword.
                    lstKeywordFindInfo.Add(rngFind.duplicate)
                    rngFind.collapse(False)
                Else
                    ' キーワードの検索が失敗（つまり文書末に到達）したなら、もう次の検索も不可なので完全失敗
                    If ixKeyword = 0 Then Return New Object() {}
                    ' この検索単語では見つからないのなら、現在検索絞込み範囲のインジケータを一つ前キーワードの検索位置まで戻し、
                    ' その後ろから次のキーワード検索へとスキップする
                    rngFind = lstKeywordFindInfo(ixKeyword - 1)
                    rngFind.collapse(False)
                    Exit For
                End If
            Next
            ' The list is full only when the For loop ran to the end; after an Exit For it is
            ' short and the Do loop repeats.
            If lstKeywordFindInfo.Count = aryKeyWord.Length Then
                ' 全キーワードの検索が成功したら結果を返す
                Return lstKeywordFindInfo.ToArray
            End If
        Loop
    End Function

    ''' <summary>
    ''' Moves rng onto the next forward occurrence of strTarget and returns True, or returns False
    ''' when none is left; the caller's range object itself is moved.
    ''' </summary>
    Private Function FindText(ByVal rng As Object, ByVal strTarget As String, Optional ByVal blnMatchCase As Boolean = True, Optional ByVal blnMatchWideNarrow As Boolean = False) As Boolean
        Do
            ' Count 1 searches forward and flag 0 asks for neither case nor whole-word matching,
            ' so the comparison below filters the hits.
            If rng.findText(strTarget, 1, 0) Then
                ' 見つかった文字列が検索文字列と一致するかどうか判定する
                Dim strRangeText As String = rng.text
                Dim strTargetWide As String = strTarget

                ' Converting both sides to full-width makes half- and full-width forms compare
                ' equal, e.g. 'A1' and 'Ａ１'.
                If Not blnMatchWideNarrow Then
                    strRangeText = StrConv("" & strRangeText, VbStrConv.Wide, clsUtil_CW.LCID_JP)
                    strTargetWide = StrConv("" & strTargetWide, VbStrConv.Wide, clsUtil_CW.LCID_JP)
                End If

                If blnMatchCase Then
                    If strRangeText = strTargetWide Then
                        Return True
                    Else
                        ' A hit that does not equal the target under this comparison is skipped by
                        ' collapsing to its end and searching again.
                        rng.collapse(False)
                    End If
                Else
                    ' Without case matching the first hit is accepted as is, so the wide/narrow
                    ' option has no effect.
                    Return True
                End If
            Else
                Return False
            End If
        Loop
    End Function

    ''' <summary>
    ''' Unwraps SPAN elements whose class is not ATTRIBUTED_CLASS_NAME by replacing each with its
    ''' inner HTML; children are handled before their parent.
    ''' </summary>
    Private Sub DeleteSpanTagExceptForAttr(ByVal heParent As HtmlElement)
        ' 文字列属性のAttr class以外の既存のSPANタグは全てクリアする
        For Each heTarget As HtmlElement In heParent.Children
            DeleteSpanTagExceptForAttr(heTarget)
            If UCase("" & heTarget.TagName) = "SPAN" AndAlso heTarget.GetAttribute("className") <> ATTRIBUTED_CLASS_NAME Then
                heTarget.OuterHtml = heTarget.InnerHtml
            End If
        Next
    End Sub

    Private Sub PasteHtmlAsParagraph()
        ' 作業用ブラウザの内容からHTMLを抜き出し、メインドキュメントに挿入する
        Dim heParent As HtmlElement = wbWork.Document.Body
        ' Attr SPAN以外のspan属性クリア
        DeleteSpanTagExceptForAttr(heParent)
        ' Selecting everything lets the selection range's htmlText return the whole body after the
        ' span cleanup.
        wbWork.Document.ExecCommand("SelectAll", False, Nothing)
        Dim domMainEdit As Object = wbWork.Document.DomDocument
        Dim rng As Object = domMainEdit.selection.createRange()
        Dim strHtml As String = rng.htmlText

        ' P・BR・SUP・SUB・SPANタグを{[{}]}で仮置き換えし、他の全てのタグを消去
        strHtml = Regex.Replace("" & strHtml, "<(/?(p|br|su[pb]))(\s+[^>]*)?/?>", "{[{$1}]}", RegexOptions.IgnoreCase)
        ' The previous line keeps p, br, sup and sub tags but drops their attributes and
        ' self-closing slash; this line keeps span tags with their attributes, so an attributed
        ' span keeps its class. '<p class=x>' becomes '{[{p}]}' and '<span class=a>' becomes
        ' '{[{span class=a}]}'.
        strHtml = Regex.Replace("" & strHtml, "<(/?span(\s+[^>]*)?/?)>", "{[{$1}]}", RegexOptions.IgnoreCase)
        ' Only tags still in angle brackets are removed, which is why the kept tags were first
        ' moved into the placeholder form.
        strHtml = Regex.Replace("" & strHtml, "<[^>]+>", "")
        '仮置き換えした{[{}]}を元に戻す
        strHtml = Replace(strHtml, "{[{", "<")
        strHtml = Replace(strHtml, "}]}", ">")
        strHtml = clsPatStory_DocCommon_CW.RemoveEmptyParagraph(strHtml, True)
        ' Example: 'a<br>b' has no p tag, so it becomes '<p>a</p><p>b</p>'.
        If Not Regex.IsMatch("" & strHtml, "<p(\s+[^>]*)?>", RegexOptions.IgnoreCase) AndAlso _
            Regex.IsMatch("" & strHtml, TAG_NEW_LINE, RegexOptions.IgnoreCase) Then
            ' <p>が存在せず<br>がある場合<p>と</p>で全体を囲い、<br>を</p><p>に置き換える
            strHtml = "<p>" & strHtml & "</p>"
            strHtml = Regex.Replace("" & strHtml, TAG_NEW_LINE, "</p><p>", RegexOptions.IgnoreCase)
        End If

        ' メインドキュメントのカレット位置に挿入
        Dim domMain As Object = wbMain.Document.DomDocument
        Dim rngMain As Object = domMain.selection.createRange()
        rngMain.select()
        ' Deleting the selected content first makes the paste replace a selection instead of going
        ' beside it; a new range is then taken at the caret.
        rngMain.ExecCommand("Delete", False, Nothing)
        rngMain = domMain.selection.createRange()
        rngMain.pasteHTML(strHtml)

        ' 貼り付けた属性SPANのマウスイベント設定
        SetAttrSpanMouseEvent(False)
        RaiseEvent EditorOperated(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' 指定文字列範囲に上付き・下付き属性を設定する（既に同じ属性なら解除する）
    ''' </summary>
    ''' <param name="range">設定する文書範囲(TextRangeオブジェクト)</param>
    ''' <param name="strTargetHtml">設定対象のhtml</param>
    ''' <param name="typSet">設定する属性タイプ</param>
    ''' <param name="binStdLeft">左基準で設定（Falseなら右基準）</param>
    ''' <remarks>
    ''' 上付き下付き文書属性は、それぞれ一文字ごとに設定する物とする
    ''' </remarks>
    Private Sub SetSuffixSub(ByVal range As Object, ByVal strTargetHtml As String, ByVal typSet As SUFFIX_TYPE, Optional ByVal binStdLeft As Boolean = True)
        If range Is Nothing Then Return
        Dim ixRangeStart As Integer
        Dim ixRangeEnd As Integer

        Dim strRangeHtml As String

        Dim strRangeText As String = "" & range.htmlText

        Dim lstSuffixSection As New List(Of SuffixPosInfo)
        ' 元々設定されている上付き・下付きタグの位置を収集する
        Dim mtc As MatchCollection = Regex.Matches("" & strRangeText, "<(?<TMNT>/)?su(?<TYPE>[pb])(\s+[^>]*)?>", RegexOptions.IgnoreCase)
        ' Opening tags record their type and closing tags record None, so each tag starts a
        ' section whose characters take that type until the next tag.
        For Each mth As Match In mtc
            Dim strTag As String = mth.Value
            Dim ixTag As Integer = mth.Index
            Dim typInfo As SUFFIX_TYPE = SUFFIX_TYPE.None

            If "" & mth.Groups("TMNT").Value = "" Then
                If LCase("" & mth.Groups("TYPE").Value) = LCase("p") Then
                    typInfo = SUFFIX_TYPE.SupType
                Else
                    typInfo = SUFFIX_TYPE.SubType
                End If
            End If
            lstSuffixSection.Add(New SuffixPosInfo(strTag, ixTag, typInfo))
        Next
        ' A zero-length None entry at index 0 makes the text before the first tag, or a range with
        ' no tags at all, a section of its own.
        If lstSuffixSection.Count = 0 OrElse lstSuffixSection(0).Index > 0 Then
            lstSuffixSection.Insert(0, New SuffixPosInfo("", 0, SUFFIX_TYPE.None))
        End If

        ' タグ以外の文字を一文字ずつ、その属性と共に抽出する
        Dim lstRangeText As New List(Of SuffixPosInfo)
        ' Example: htmlText 'H<sub>2</sub>O' has tags at 1 and 7 plus the entry at 0, so the list
        ' becomes H(None), 2(Sub), O(None).
        For ixSection As Integer = 0 To lstSuffixSection.Count - 1
            Dim secInfo As SuffixPosInfo = lstSuffixSection(ixSection)
            ' タグ直後の位置(0起算）と区間の終了位置

            Dim intTextLen As Integer = secInfo.Index + secInfo.Text.Length
            Dim ixSectionEnd As Integer

            If ixSection < lstSuffixSection.Count - 1 Then
                ixSectionEnd = lstSuffixSection(ixSection + 1).Index - 1
            Else
                ixSectionEnd = strRangeText.Length - 1
            End If

            For ixCrtChar As Integer = intTextLen To ixSectionEnd
                ' Mid is 1-based, hence the +1; each character outside sup/sub tags, other markup
                ' included, becomes one entry.
                Dim strCurText As String = Mid(strRangeText, ixCrtChar + 1, 1)
                lstRangeText.Add(New SuffixPosInfo(strCurText, 0, secInfo.Type))
            Next
        Next
        ' Only the length of the target without sup/sub tags is used: it sets how many entries are
        ' changed, counted from the left or the right end.
        Dim strNewText As String = Regex.Replace("" & strTargetHtml, "<(?<TMNT>/)?su(?<TYPE>[pb])(\s+[^>]*)?>", "", RegexOptions.IgnoreCase)
        Dim lenNewText As Integer = strNewText.Length
        ' With an empty target no character is chosen and the range is pasted back with only its
        ' sup/sub markup rewritten. In the example above, target '2' with binStdLeft False chooses
        ' index 2, the 'O'.
        If binStdLeft Then
            ' 基準が左の場合
            ixRangeStart = 0
            ixRangeEnd = lenNewText - 1
        Else
            ' 基準が右の場合
            ixRangeStart = lstRangeText.Count - lenNewText
            ixRangeEnd = lstRangeText.Count - 1
        End If

        ' typExisting ends as the type shared by all chosen characters, or None if they differ; if
        ' it equals typSet, typSet becomes None, so applying the same mark again removes it.
        Dim typExisting As SUFFIX_TYPE = SUFFIX_TYPE.None
        For ixChar As Integer = ixRangeStart To ixRangeEnd
            Dim ent As SuffixPosInfo = lstRangeText(ixChar)
            If ixChar = ixRangeStart Then
                typExisting = ent.Type
            Else
                If typExisting <> ent.Type Then
                    typExisting = SUFFIX_TYPE.None
                    Exit For
                End If
            End If
        Next
        If typExisting <> SUFFIX_TYPE.None AndAlso typExisting = typSet Then
            typSet = SUFFIX_TYPE.None
        End If

        For ixChar As Integer = ixRangeStart To ixRangeEnd
            Dim ent As SuffixPosInfo = lstRangeText(ixChar)
            ent.Type = typSet
        Next

        ' Htmlテキストの再構成
        strRangeHtml = ""
        Dim typPrtLast As SUFFIX_TYPE = SUFFIX_TYPE.None
        ' Tags are written only where the type changes, so neighbouring characters of one type
        ' share a tag pair; setting 'O' to Sub in the example yields 'H<sub>2O</sub>'.
        For ixChar As Integer = 0 To lstRangeText.Count - 1
            Dim entCur As SuffixPosInfo = lstRangeText(ixChar)
            If typPrtLast <> entCur.Type Then
                ' 属性変化点の場合、前の終了タグと新しい開始タグを出力
                Select Case typPrtLast
                    Case SUFFIX_TYPE.SupType
                        strRangeHtml &= TAG_SUP_END
                    Case SUFFIX_TYPE.SubType
                        strRangeHtml &= TAG_SUB_END
                End Select
                Select Case entCur.Type
                    Case SUFFIX_TYPE.SupType
                        strRangeHtml &= TAG_SUP_START
                    Case SUFFIX_TYPE.SubType
                        strRangeHtml &= TAG_SUB_START
                End Select
            End If
            strRangeHtml &= entCur.Text
            typPrtLast = entCur.Type
        Next
        ' Closes a mark that is still open after the last character.
        Select Case typPrtLast
            Case SUFFIX_TYPE.SupType
                strRangeHtml &= TAG_SUP_END
            Case SUFFIX_TYPE.SubType
                strRangeHtml &= TAG_SUB_END
        End Select
        range.select()
        ' pasteHTML replaces the range's content with the rebuilt markup.
        range.pasteHTML(strRangeHtml)

        RaiseEvent EditorOperated(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' Finds a multi-line text anywhere in the main document body and returns a range from the
    ''' start of its first line to the end of its last; it returns Nothing if the text is empty or
    ''' its first line is not found.
    ''' </summary>
    Private Function GetTargetTextAreaRange(ByVal strTargetAreaText As String) As Object
        Dim strTargetArea As String = clsUtil_CW.TrimMultiLine(strTargetAreaText)
        If strTargetArea = "" Then Return Nothing
        ' 改行を統一して行ごとに分割
        strTargetArea = Regex.Replace("" & strTargetArea, "[\r\n]+", vbLf)
        ' Runs of CR/LF become one LF, so blank lines in the input are dropped before the split.
        Dim aryTargetArea As String() = Split(strTargetArea, vbLf)


        Dim domMainRange As Object = wbMain.Document.DomDocument
        Dim rngMainBody As Object = domMainRange.body
        Dim rngMainSearch As Object = rngMainBody.createTextRange()
        Do
            ' FindText's defaults make this case-sensitive; each pass starts after the previous
            ' first-line match.
            If Not FindText(rngMainSearch, aryTargetArea(0)) Then
                ' 検索失敗なら結果なし
                Return Nothing
            End If
            If aryTargetArea.Length = 1 Then
                ' 選択範囲が一行のみの場合、その段階で終了
                Return rngMainSearch
            End If

            ' 2行目以降を、1行目の直後から順に検索する
            Dim rngTestEndpoint As Object = rngMainSearch.duplicate
            Dim rngStartRange As Object = rngMainSearch.duplicate
            Dim blnAreaFound As Boolean = False

            rngTestEndpoint.collapse(False)
            Dim ixTextArea As Integer
            For ixTextArea = 1 To aryTargetArea.Length - 1
                ' Later lines are trimmed before searching, while the first line is searched as
                ' given.
                Dim strTestLine As String = Trim(aryTargetArea(ixTextArea))
                If FindText(rngTestEndpoint, strTestLine) Then
                    ' 見つかったなら前の行からの範囲が指定行の連続と一致するか調べ、
                    ' 一致すれば次の行の探索に向かう
                    Dim rngFoundSec As Object = rngStartRange.duplicate
                    rngFoundSec.setEndPoint("EndToEnd", rngTestEndpoint)
                    ' Whitespace is removed on both sides, so breaks and spacing between lines are
                    ' ignored: lines 'ab' and 'cd' match document text 'ab\r\ncd' but not 'ab x
                    ' cd'.
                    Dim strFoundRng As String = Regex.Replace("" & rngFoundSec.Text, "\s", "")
                    Dim strSearchPtn As String = Regex.Replace("" & aryTargetArea(ixTextArea - 1) & aryTargetArea(ixTextArea), "\s", "")
                    If strFoundRng <> strSearchPtn Then
                        ' 範囲が見つかったとはいえ指定行と一致しない場合、検索開始点を先に移動する
                        Exit For
                    Else
                        If ixTextArea = aryTargetArea.Length - 1 Then
                            ' 選択範囲の全行を調査した上で、開始点から終了行まですべて見つかったものとみなす
                            Dim rngFoundRange As Object = rngMainSearch.duplicate
                            rngFoundRange.setEndPoint("EndToEnd", rngTestEndpoint)
                            Return rngFoundRange
                        Else
                            ' The next pair of lines is checked starting from this line's match.
                            rngStartRange = rngTestEndpoint.duplicate
                            rngTestEndpoint.collapse(False)
                        End If
                    End If
                Else
                    ' 見つからない場合、1行目の次の出現位置から探し直す
                    Exit For
                End If
            Next
            ' A mismatch or a missing later line makes the search retry after the current
            ' first-line match, not after the later line.
            rngMainSearch.collapse(False)
        Loop
    End Function

End Class

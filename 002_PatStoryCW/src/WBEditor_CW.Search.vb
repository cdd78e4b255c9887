' Runs a keyword search over the HTML document shown in the control's web browser. It paints each
' hit in its assigned colour and picks one range to select and scroll to. SearchWord first expands
' each requested word into the strings actually found in the body text: listed numbered phrases
' like 第1及第2部材, words with spaces allowing flexible spacing, or otherwise the word itself. It
' sorts these and walks MSHTML text ranges of the body, painting every hit that counts inside the
' target range and is not an excluded occurrence. The target range, the optional target area and
' the anchor text decide which hits count and which one becomes the selection. The Finally block
' calls SetAttrSpanMouseEvent(False) and applies that selection on every exit after the Try
' begins.
Imports System.Text.RegularExpressions

Partial Public Class WBEditor_CW
    Inherits System.Windows.Forms.UserControl

#Region " 検索 "

    ''' <summary>
    ''' Returns True when at least one hit was painted, or when a target range exists and no words
    ''' were requested. Otherwise it returns False. blnSearchTargetForAppend suppresses the cyan
    ''' marking of swi.Target. strAnchorRangeText, when given, is searched first in cyan, and then
    ''' only its hits may become the selection.
    ''' </summary>
    Public Function SearchWord(ByVal swi As SearchWordInfo, Optional ByVal blnSearchTargetForAppend As Boolean = False, Optional ByVal strAnchorRangeText As String = "") As Boolean

        ' A missing request returns True before the Try, so the document is left untouched and the
        ' Finally block does not run.
        If swi Is Nothing Then Return True

        Dim blnMoveCursorToFirstRangeHead As Boolean
        Dim objSelectRange As Object = Nothing
        Dim body As HtmlElement = Me.wbMain.Document.Body
        ' Plain text of the whole body; the regular-expression expansions below match against this
        ' string, while painting later works on MSHTML text ranges.
        Dim strAllDocText As String = body.InnerText
        ' Earlier highlighting is handled according to KeepCurrentHilight before any new colour is
        ' applied.
        RemoveHilight(swi.KeepCurrentHilight)
        RemoveContentEditableAttr()

        blnMoveCursorToFirstRangeHead = False
        Try
            ' Collects the concrete strings to paint, each with its colour; duplicates by Word are
            ' kept out with Exists checks throughout.
            Dim listTypedString As List(Of clsPatStory_DocCommon_CW.HilightWordColorInfo) = New List(Of clsPatStory_DocCommon_CW.HilightWordColorInfo)

            If swi.WordPartColors Is Nothing Then
                For Each objColor In swi.HilightWordColors
                    ' Splits a word such as 第1部材10 into BEF (empty), NUM 第1, WORD 部材 and SIGN 10.
                    ' WORD is lazy, so it stays as short as possible and the trailing
                    ' alphanumerics go to SIGN. This lets listed forms like 第1及第2部材10 be found.
                    Dim mv As System.Text.RegularExpressions.Match = Regex.Match("" & objColor.Word, "^(?<BEF>.*?)(?<NUM>第(\d+|[一二三四五六七八九十])的?)(?<WORD>.+?)(?<SIGN>([ａ-ｚＡ-Ｚa-zA-Z\d\-－_＿'’])*)$")
                    If mv.Success = True Then
                        Dim strBef As String = mv.Groups("BEF").Value
                        Dim strNum As String = mv.Groups("NUM").Value
                        Dim strWord As String = mv.Groups("WORD").Value
                        Dim strSign As String = "" & mv.Groups("SIGN").Value

                        ' A trailing 的 is dropped from NUM so the check pattern below also matches
                        ' text written without it.
                        If Strings.Right(strNum, 1) = "的" Then
                            strNum = Strings.Left(strNum, strNum.Length - 1)
                        End If

                        ' Matches a two-number list such as 第1和第2 or 第一至第三 followed by the word,
                        ' with GetWideNarrowPattern applied to the literal parts.
                        Dim strRegexp As String = clsUtil_CW.GetWideNarrowPattern(strBef, True) & "" _
                        & "第(\d+|[一二三四五六七八九十])的?(乃至|和/或|[，,、､及和与至到～])第(\d+|[一二三四五六七八九十])的?" _
                        & clsUtil_CW.GetWideNarrowPattern(strWord, True)
                        ' With a sign, a run of alphanumeric or Greek reference signs joined by
                        ' separators or conjunctions may follow the word, e.g. 10、12和14.
                        If strSign <> "" Then
                            strRegexp &= "[ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω\d]+(([\-－_＿,、，・～'’]|以及|或者|或是|或|到|从|和|与)*[ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω\d'’])*"
                        End If
                        Dim mc As MatchCollection = Regex.Matches("" & strAllDocText, strRegexp)

                        For Each mMatch As Match In mc
                            Dim mValue As String = mMatch.Value

                            ' Keeps only matches that contain the original number, then the word
                            ' (then the sign) in order, so 第2及第3部材 is rejected for 第1部材.
                            Dim strCheckRegexp As String = clsUtil_CW.GetWideNarrowPattern(strNum, True) & "" _
                            & ".*?" _
                            & clsUtil_CW.GetWideNarrowPattern(strWord, True)
                            If strSign <> "" Then
                                strCheckRegexp &= "" _
                                & ".*?" _
                                & clsUtil_CW.GetWideNarrowPattern(strSign, True)
                            End If
                            If Regex.IsMatch("" & mValue, strCheckRegexp) = True AndAlso listTypedString.Exists(Function(hwci) hwci.Word = mValue) = False Then
                                listTypedString.Add(New clsPatStory_DocCommon_CW.HilightWordColorInfo(mValue, objColor.BackColor, ""))
                            End If
                        Next
                    Else
                        '語句|第X語
                        Dim mv_after As System.Text.RegularExpressions.Match = Regex.Match("" & objColor.Word, "^(?<SIGN>[ａ-ｚＡ-Ｚa-zA-Z\d\-－_＿'’]+)(?<DELI>.+?)" & ChrW(12288) & "(?<BEF>.*?)(?<NUM>第(\d+|[一二三四五六七八九十])的?)(?<WORD>.+)$")
                        ' Tried only when the first pattern fails. This is the reversed layout: a
                        ' sign, a delimiter and a U+3000 ideographic space come before the
                        ' numbered phrase. Plain words fail both patterns and add nothing here.
                        If mv_after.Success = True Then
                            Dim strBef As String = mv_after.Groups("BEF").Value
                            Dim strNum As String = mv_after.Groups("NUM").Value
                            Dim strWord_BeforeQuantity As String = mv_after.Groups("WORD").Value
                            Dim strWordSign As String = "" & mv_after.Groups("SIGN").Value
                            Dim strWordsDeli As String = "" & mv_after.Groups("DELI").Value
                            Dim strRegexpDeli As String
                            ' A delimiter that widens to U+3000 is matched as any run of
                            ' ideographic or ASCII spaces; otherwise it is matched literally in
                            ' wide or narrow form.
                            If clsUtil_CW.ConvWideChar(strWordsDeli) = ChrW(12288) Then
                                strRegexpDeli = "[" & ChrW(12288) & " ]+"
                            Else
                                strRegexpDeli = clsUtil_CW.GetWideNarrowPattern(strWordsDeli, True)
                            End If

                            If Strings.Right(strNum, 1) = "的" Then
                                strNum = Strings.Left(strNum, strNum.Length - 1)
                            End If

                            Dim strRegexp As String = clsUtil_CW.GetWideNarrowPattern(strBef, True) & "" _
                            & "第(\d+|[一二三四五六七八九十])的?(乃至|和/或|[，,、､及和与至到～])第(\d+|[一二三四五六七八九十])的?" _
                            & clsUtil_CW.GetWideNarrowPattern(strWord_BeforeQuantity, True)
                            If strWordSign <> "" Then
                                ' Here the sign run and delimiter are placed before the numbered
                                ' phrase, mirroring the word's layout.
                                strRegexp = "[ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω\d]+(([\-－_＿,、，・～'’]|以及|或者|或是|或|到|从|和|与)*[ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω\d'’])*" & strRegexpDeli & strRegexp
                            End If
                            ' Every opening parenthesis becomes an atomic group (?>, so the engine
                            ' does not backtrack into these groups. They also stop capturing,
                            ' which does not matter because only Match.Value is read.
                            strRegexp = Replace(strRegexp, "(", "(?>")
                            Dim mc As MatchCollection = Regex.Matches("" & strAllDocText, strRegexp)

                            For Each mAfter As Match In mc
                                Dim mvValue As String = mAfter.Value

                                Dim strCheckRegexp As String = clsUtil_CW.GetWideNarrowPattern(strNum, True) & "" _
                                & ".*?" _
                                & clsUtil_CW.GetWideNarrowPattern(strWord_BeforeQuantity, True)
                                If strWordSign <> "" Then
                                    ' The sign comes first in the check, matching its position in
                                    ' this layout.
                                    strCheckRegexp = clsUtil_CW.GetWideNarrowPattern(strWordSign, True) & "" _
                                    & ".*?" _
                                    & strCheckRegexp
                                End If
                                If Regex.IsMatch("" & mvValue, strCheckRegexp) = True AndAlso listTypedString.Exists(Function(hwci) hwci.Word = mvValue) = False Then
                                    listTypedString.Add(New clsPatStory_DocCommon_CW.HilightWordColorInfo(mvValue, objColor.BackColor, ""))
                                End If
                            Next
                        End If
                    End If

                    ' Applies regardless of the numbered forms. A word containing spaces but no
                    ' carriage return is matched with each gap allowing zero or more ideographic
                    ' or ASCII spaces. Only the text actually found is added, never the word
                    ' itself.
                    If Regex.IsMatch("" & objColor.Word, "[" & ChrW(12288) & " ]+") AndAlso Regex.IsMatch("" & objColor.Word, "\r") = False Then
                        '//空白を含む検索の場合
                        Dim strWord As String = Regex.Escape(Regex.Replace("" & objColor.Word, "[" & ChrW(12288) & " ]+", ChrW(12288)))
                        ' Spaces were normalised to a single U+3000 before escaping, so splitting
                        ' on it yields the escaped pieces; empty pieces are skipped.
                        Dim strWords() As String = Split(strWord, ChrW(12288))
                        strWord = ""
                        For Each strWordAfterSplit As String In strWords
                            If strWordAfterSplit <> "" Then
                                If strWord <> "" Then strWord &= "[" & ChrW(12288) & " ]*"
                                strWord &= clsUtil_CW.GetWideNarrowPattern(strWordAfterSplit, True)
                            End If
                        Next
                        If strWord <> "" Then
                            Dim mc As MatchCollection = Regex.Matches("" & strAllDocText, strWord)
                            For Each mc_word As Match In mc
                                Dim mvValueAfterSplit As String = "" & mc_word.Value
                                If listTypedString.Exists(Function(hwci) hwci.Word = mvValueAfterSplit) = False Then
                                    listTypedString.Add(New clsPatStory_DocCommon_CW.HilightWordColorInfo(mvValueAfterSplit, objColor.BackColor, ""))
                                End If
                            Next
                        End If
                    Else
                        ' Other words are added as given, keeping the original entry with its
                        ' colour and RangeText.
                        Dim strColorWord As String = objColor.Word
                        If listTypedString.Exists(Function(hwci) hwci.Word = strColorWord) = False Then
                            listTypedString.Add(objColor)
                        End If
                    End If
                Next

            Else
                ' Sequential part colouring searches only for the whole text; the parts are
                ' painted later inside each hit.
                listTypedString.Add(New clsPatStory_DocCommon_CW.HilightWordColorInfo(swi.WordPartColors.Text, Color.White, ""))
            End If

            ' Sorted by Word; the anchor entry is inserted at the front only after this.
            listTypedString = (From ti In listTypedString Order By ti.Word).ToList

            Dim listExceptWord As List(Of String)
            If swi.ExceptHilightWords Is Nothing = True Then
                listExceptWord = New List(Of String)()
            Else
                listExceptWord = (From ee In swi.ExceptHilightWords Order By ee.Length Descending).ToList()
            End If

            Dim objDocument As Object = Me.wbMain.Document.DomDocument
            Dim body2 As Object = objDocument.body
            Dim listRange As List(Of Object) = New List(Of Object)

            ' Every occurrence of each excluded word, longest first, is recorded as a range; a hit
            ' equal to one of these is not painted.
            For Each strWord As String In listExceptWord
                Dim objRange As Object = body2.createTextRange
                While FindText(objRange, strWord, True, False)
                    ' A copy is stored, then collapse(False) moves the search start to the end of
                    ' the found text so the next FindText finds the next occurrence.
                    listRange.Add(objRange.duplicate)
                    objRange.collapse(False)
                End While
            Next

            Dim objTargetRange As Object = Nothing
            Dim objAnchorTargetTextAreaRange As Object = Nothing
            ' A target area narrows where the selected result may lie and, with
            ' HilightOutOfTargetArea off, which hits are painted.
            If "" <> swi.TargetAreaText Then
                objAnchorTargetTextAreaRange = Me.GetTargetTextAreaRange(swi.TargetAreaText)

                If objAnchorTargetTextAreaRange Is Nothing = False Then
                    objTargetRange = objAnchorTargetTextAreaRange.duplicate
                End If
            End If

            ' An empty Target replaces any area range with the whole body as the search bounds;
            ' otherwise GetTargetRange is given the current range to work from.
            If "" = swi.Target Then
                objTargetRange = body2.createTextRange
            Else
                Me.GetTargetRange(swi.Target, objTargetRange)
            End If

            ' With no words and no target, the caret is moved to the end of the document and False
            ' is returned; the Finally block then has no range to select.
            If swi.HilightWordColors Is Nothing OrElse swi.HilightWordColors.Count = 0 Then
                If objTargetRange Is Nothing Then
                    Dim objEndRange As Object = body2.createTextRange
                    objEndRange.collapse(False)
                    objEndRange.select()
                    Return False
                End If
            End If

            Dim objTargetRangeForAppend As Object = Nothing
            ' Outside append mode, a Target that is not itself a searched word is found within the
            ' target range and given a cyan background. The copied range is kept even if FindText
            ' fails, so it can still become the selection below.
            If blnSearchTargetForAppend = False AndAlso Not objTargetRange Is Nothing AndAlso "" <> swi.Target AndAlso listTypedString.Exists(Function(hwc) hwc.Word = swi.Target) = False Then
                objTargetRangeForAppend = objTargetRange.duplicate

                If FindText(objTargetRangeForAppend, swi.Target, True, False) = True Then
                    objTargetRangeForAppend.execCommand("BackColor", False, clsUtil_CW.GetHtmlColorCode(Color.Cyan))
                End If
            End If

            Dim objResultFirstRange As Object = Nothing

            ' Starts True only when a target exists and there are no words to search.
            Dim blnResult As Boolean = Not (objTargetRange Is Nothing OrElse listTypedString.Count <> 0)

            If strAnchorRangeText <> "" Then
                ' The anchor text goes first in cyan, so its hits are painted before the sorted
                ' words.
                listTypedString.Insert(0, New clsPatStory_DocCommon_CW.HilightWordColorInfo(strAnchorRangeText, Color.Cyan, ""))
            End If

            For Each hwci As clsPatStory_DocCommon_CW.HilightWordColorInfo In listTypedString
                Dim strWordOrLine As String = hwci.Word

                Dim objAnchorRange As Object = body2.createTextRange
                Dim objResultRange As Object = Nothing
                Dim listAnchorRangeForThis As List(Of Object) = New List(Of Object)
                ' An entry with RangeText is painted only at or after one of that text's
                ' occurrences; if the text is absent, the entry is skipped entirely.
                If hwci.RangeText <> "" Then
                    Dim objWorkRange As Object = body2.createTextRange
                    While FindText(objWorkRange, hwci.RangeText, True, False) = True
                        listAnchorRangeForThis.Add(objWorkRange.duplicate)
                        objWorkRange.collapse(False)
                    End While
                    If listAnchorRangeForThis.Count = 0 Then Continue For
                End If

                Do
                    ' FindKeyWord returns a batch of hits after objAnchorRange; the loop advances
                    ' past the last hit until an empty batch comes back.
                    Dim objFinds() As Object = Me.FindKeyWord(objAnchorRange, strWordOrLine, True, False)
                    If objFinds.Length = 0 Then
                        Exit Do
                    End If

                    ' Without a target area, searching for this word stops as soon as any hit in
                    ' the batch starts at or after the target's end, and the earlier hits of that
                    ' batch are left unpainted too.
                    If Not objTargetRange Is Nothing AndAlso "" = swi.TargetAreaText Then
                        For Each objLook As Object In objFinds
                            If objLook.compareEndPoints("StartToEnd", objTargetRange) >= 0 Then
                                Exit Do
                            End If
                        Next
                    End If

                    Dim hitcount As Integer = objFinds.Length
                    For Index As Integer = 0 To hitcount - 1
                        Dim objLook As Object = objFinds(Index)
                        ' A hit counts when there is no target range, or when it lies wholly
                        ' inside it. If anchors exist, some anchor must also end no later than the
                        ' hit ends.
                        Dim isFound As Boolean = objTargetRange Is Nothing OrElse (objLook.compareEndPoints("StartToStart", objTargetRange) >= 0 AndAlso objLook.compareEndPoints("EndToEnd", objTargetRange) <= 0 _
                            AndAlso (listAnchorRangeForThis.Count = 0 OrElse listAnchorRangeForThis.Exists(Function(ar) ar.compareEndPoints("EndToEnd", objLook) <= 0) = True))

                        Dim isInTargetArea As Boolean = isFound AndAlso (objAnchorTargetTextAreaRange Is Nothing OrElse _
                            (objLook.compareEndPoints("StartToStart", objAnchorTargetTextAreaRange) >= 0 AndAlso objLook.compareEndPoints("EndToEnd", objAnchorTargetTextAreaRange) <= 0))

                        Dim isSearchInner As Boolean
                        ' With a target area, HilightOutOfTargetArea lets hits outside the area,
                        ' even outside the target range, be painted; without an area only isFound
                        ' matters.
                        If "" = swi.TargetAreaText Then
                            isSearchInner = isFound
                        Else
                            isSearchInner = swi.HilightOutOfTargetArea OrElse isInTargetArea
                        End If
                        If isSearchInner = True AndAlso listRange.Exists(Function(fr) CBool(fr.isEqual(objLook))) = False Then
                            Dim clrWordPartColor As clsPatStory_DocCommon_CW.SequentialWordColors = swi.WordPartColors
                            ' Whole-hit colouring, with the text colour derived from the
                            ' background by GetForeColorByBackColor.
                            If clrWordPartColor Is Nothing OrElse objLook.text <> clrWordPartColor.Text Then
                                Dim objBackColor As Color = hwci.BackColor
                                Dim strBackColorCode As String = clsUtil_CW.GetHtmlColorCode(objBackColor)
                                Dim strForeColorCode As String = clsUtil_CW.GetHtmlColorCode(clsPatStory_Common_CW_BL.GetForeColorByBackColor(objBackColor))
                                objLook.execCommand("ForeColor", False, strForeColorCode)
                                objLook.execCommand("BackColor", False, strBackColorCode)
                            Else
                                ' For a hit equal to the part-coloured text, each part is searched
                                ' in order from the hit's start and painted in its own colour.
                                ' Painting stops at the first part not found.
                                Dim objWork As Object = objLook.duplicate
                                objWork.collapse(True)
                                For Each wpc As clsPatStory_DocCommon_CW.HilightWordColorInfo In clrWordPartColor.WordPartColorList
                                    Dim strWord As String = wpc.Word
                                    If FindText(objWork, strWord, True, False) = True Then
                                        Dim objBackColor As Color = wpc.BackColor
                                        Dim strBackColorCode As String = clsUtil_CW.GetHtmlColorCode(wpc.BackColor)
                                        Dim strForeColorCode As String = clsUtil_CW.GetHtmlColorCode(clsPatStory_Common_CW_BL.GetForeColorByBackColor(objBackColor))
                                        objWork.execCommand("ForeColor", False, strForeColorCode)
                                        objWork.execCommand("BackColor", False, strBackColorCode)
                                        objWork.collapse(False)
                                    Else
                                        Exit For
                                    End If
                                Next
                            End If

                            ' Only the first hit inside the target area is kept as this word's
                            ' candidate selection, but every painted hit sets the result to True.
                            If objResultRange Is Nothing AndAlso isInTargetArea Then
                                objResultRange = objLook.duplicate
                            End If
                            blnResult = True
                        End If
                    Next
                    ' The next batch is searched from the end of this batch's last hit.
                    objAnchorRange = objFinds(objFinds.Length - 1)
                    objAnchorRange.collapse(False)
                Loop

                If Not objResultRange Is Nothing Then
                    ' With an anchor text, only entries whose word equals it can supply the
                    ' selection.
                    If "" = strAnchorRangeText OrElse strAnchorRangeText = strWordOrLine Then
                        If objResultFirstRange Is Nothing = False Then
                            ' Keeps the earliest candidate across words. If word A's hit starts at
                            ' 50 and word B's at 20, B's replaces A's; a later-starting one is
                            ' skipped.
                            If objResultRange.compareEndPoints("StartToStart", objResultFirstRange) > 0 Then
                                Continue For
                            End If
                        End If
                        ' Candidates outside the target area range are ignored.
                        If Not objAnchorTargetTextAreaRange Is Nothing Then
                            If objResultRange.compareEndPoints("StartToStart", objAnchorTargetTextAreaRange) < 0 OrElse _
                            objResultRange.compareEndPoints("EndToEnd", objAnchorTargetTextAreaRange) > 0 Then
                                Continue For
                            End If
                        End If
                        objResultFirstRange = objResultRange
                    End If
                End If

            Next

            ' With a target area and no in-area hit, the cyan Target range becomes the selection
            ' instead.
            If "" <> swi.TargetAreaText AndAlso objResultFirstRange Is Nothing AndAlso Not objTargetRangeForAppend Is Nothing Then
                objResultFirstRange = objTargetRangeForAppend.duplicate
            End If

            ' Scrolling to the document end first means the later scrollIntoView brings the
            ' selection in from below. The head-alignment flag is set only when no result range
            ' was chosen.
            If Not objResultFirstRange Is Nothing OrElse Not objTargetRangeForAppend Is Nothing Then
                Dim objWork2 As Object = body2.createTextRange
                objWork2.collapse(False)
                objWork2.scrollIntoView(True)
                If objResultFirstRange Is Nothing Then blnMoveCursorToFirstRangeHead = True
            End If

            If Not objResultFirstRange Is Nothing Then
                objSelectRange = objResultFirstRange.duplicate
            End If

            Me.Enabled = True

            ' With no entries at all, not even an anchor, the cyan Target range overrides any
            ' result as the selection.
            If Not objTargetRangeForAppend Is Nothing AndAlso "" <> swi.Target AndAlso blnSearchTargetForAppend = False AndAlso listTypedString.Count = 0 Then
                objSelectRange = objTargetRangeForAppend.duplicate
            End If

            Return blnResult
        Finally
            ' Runs on every exit from the Try, including the early False return.
            SetAttrSpanMouseEvent(False)
            If Not objSelectRange Is Nothing Then
                ' A copy collapsed to the range's end is scrolled into view, aligned to the window
                ' top when the flag is True and to the bottom otherwise. Then the full range is
                ' selected.
                With objSelectRange.duplicate
                    .collapse(False)
                    .scrollIntoView(blnMoveCursorToFirstRangeHead)
                    objSelectRange.select()
                End With
            End If
        End Try

    End Function

#End Region

End Class

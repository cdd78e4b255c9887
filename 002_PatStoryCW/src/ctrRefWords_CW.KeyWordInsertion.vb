' Watches what the user has typed in a Word window since a recorded input start and offers
' completions from a list of sign/word pairs in a pop-up candidate form. InsertKeyWord fixes the
' span to check, optionally trimming it at the last full stop or comma, and hands off to
' SearchInsPos. SearchInsPos extracts new pairs from that span, records them in the pair lists,
' grid and filter list, and looks for a sign fragment or a sign-before-word sequence to complete.
' When none is found, SearchLastPartWord matches the tail of the text against sign prefixes. Both
' searches end in ShowCDList, which detaches the key and selection handlers and opens the form,
' and PasteRefWord types the chosen entry over the fragment, with m_rngBuffer, m_rngTgt and
' m_rngInsPos carrying positions between the steps.
Imports System.Text.RegularExpressions
Imports Word = Microsoft.Office.Interop.Word

Partial Public Class ctrRefWords_CW
    Inherits System.Windows.Forms.UserControl

    ''入力開始位置
    ''EditBox編集中

    '候補選択用フォーム
    ''最終検証文字列のあるRange
    ''リターン直前のキーワードが入っていたRange（set時に全体を囲むRangeにして、挿入実行後に元に戻す）
    ''挿入位置のRange
    ''あたりがついて、挿入窓を表示する状態になった
    ' ''書誌用語挿入モード
    ''末尾語句変換中
    ''末尾語句の保留文字数

    'ボタンを操作するためのRibbonオブジェクト

    '全てのシグネーム(フィルターのリセットに使う)

#Region "キーワードサーチ＆表示"

    ''' <summary>
    ''' キーワード検索
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InsertKeyWord(Optional blnDirectSearchLastPart As Boolean = False)

        Try

            ' Nothing is checked while the candidate form is open (ShowCDList sets
            ' m_blnEnterEditing) or before an input start has been recorded.
            If m_blnEnterEditing OrElse m_rngInputStart Is Nothing Then
                Exit Sub
            End If
            Dim doc As Word.Document = m_oWin.Document


            Dim sel As Word.Selection = m_oWin.Selection
            Dim rng As Word.Range = sel.Range
            ' Collapsing to the end drops any selected text, so the caret is the end point of
            ' every range derived below.
            rng.Collapse(Word.WdCollapseDirection.wdCollapseEnd)
            rng.Select()

            '直前のキーワードのRangeバッファを取得
            '※末尾文字を含む検証用
            m_rngBuffer = rng.Duplicate
            ' Reset on each check; only SearchInsPos sets it again when a fragment is found, and
            ' PasteRefWord reads it to realign m_rngTgt.
            m_blnHitInsTarget = False

            '直前のキーワードの直後がENTER＆フラグONの時の特殊処理
            If blnDirectSearchLastPart Then
                '当該段落全体
                Dim lstPara As Word.Paragraphs = m_rngBuffer.Paragraphs
                ' Only the first paragraph of the buffer is used: the buffer is widened back to
                ' that paragraph's start, so the direct search sees the whole paragraph up to the
                ' caret regardless of the input start.
                For Each objPara As Word.Paragraph In lstPara
                    Dim rangePara As Word.Range = objPara.Range
                    m_rngBuffer.Start = rangePara.Start
                    Exit For
                Next
                Call SearchLastPartWord(True)
                Exit Sub
            End If

            '末尾語句を含む終端位置
            Dim pos As Integer = m_rngBuffer.End

            '末尾語句を含む終端位置が入力開始位置より後ろなら(通常通り直前のセリフとみなす)
            If pos >= m_rngInputStart.Start Then
                ' The span checked runs from the input start to the caret; when the caret is
                ' before the input start this block is skipped and no search runs.
                m_rngBuffer.SetRange(m_rngInputStart.Start, pos)
                Dim strTgtPhrase As String = "" & m_rngBuffer.Text

                'ターゲット部分（現在入力中のセリフの末文節）の始端=末尾語句を含む終端位置
                m_rngTgt = m_rngBuffer.Duplicate

                WriteDebugLog("InsertKeyWord", "m_intInputStart=" & m_rngInputStart.Start.ToString & vbCrLf &
                              "START=" & m_rngBuffer.Start.ToString & vbCrLf &
                              "END=" & m_rngBuffer.End.ToString & vbCrLf &
                              "LEN=" & strTgtPhrase.Length.ToString & vbCrLf &
                              "テキスト：" & strTgtPhrase)


                '書誌記号設定チェック
                '末尾語句を含む終端より手前を句点検証
                If chkInsSignName.Checked Then
                    Dim strSignMatchStr As String = ""

                    ' FixPeriod and FixPunc switch sign-name mode on only once a closing mark is
                    ' found; the Enter timing switches it on unconditionally and leaves the span
                    ' untrimmed.
                    Select Case GetSignNameInsertTiming()
                        Case SIGN_NAME_INSERT_TIMING.FixPeriod
                            strSignMatchStr = ".([。｡])"
                        Case SIGN_NAME_INSERT_TIMING.FixPunc
                            strSignMatchStr = ".([。｡，,])"
                        Case Else
                            m_blnIsSignNameInsMode = True
                    End Select

                    If strSignMatchStr <> "" Then
                        ' RightToLeft finds the last mark that has at least one character before
                        ' it. Both ranges are pulled back to end just before it: for ABC。X (length
                        ' 5) the mark's group index is 3, so the end moves by -(5-3) = -2 and the
                        ' span becomes ABC.
                        Dim mt As Match = Regex.Match("" & strTgtPhrase, strSignMatchStr, RegexOptions.RightToLeft)
                        If mt.Success Then
                            m_blnIsSignNameInsMode = True
                            m_rngBuffer.MoveEnd(Word.WdUnits.wdCharacter, 0 - (strTgtPhrase.Length - mt.Groups(1).Index))
                            m_rngTgt.MoveEnd(Word.WdUnits.wdCharacter, 0 - (strTgtPhrase.Length - mt.Groups(1).Index))
                            WriteDebugLog("InsertKeyWord", "句読点調整後：" & m_rngTgt.Text)
                        Else
                            ' Without a closing mark the mode is off, so SearchInsPos skips the
                            ' fragment searches and goes on to the tail search.
                            m_blnIsSignNameInsMode = False
                        End If
                    End If
                Else
                    m_blnIsSignNameInsMode = False
                End If

                ' SearchInsPos reads m_blnIsSignNameInsMode, m_rngTgt and m_rngBuffer as set
                ' above.
                Call SearchInsPos()
            End If


        Catch ex As Exception
            ' Errors are only logged; InterceptKeys.AllHook is left as it was.
            clsLog_CW.WriteLog("ctrRefWords_CW.InsertKeyWord", clsLog_CW.ERR_LEVEL.ERR, ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Maps the radio buttons to a timing; when neither the period nor the punctuation button is
    ''' checked the result is Enter, whatever rdoInsEnter shows.
    ''' </summary>
    Private Function GetSignNameInsertTiming() As SIGN_NAME_INSERT_TIMING


        If rdoInsFixPeriod.Checked Then
            Return SIGN_NAME_INSERT_TIMING.FixPeriod
        ElseIf rdoInsFixPunc.Checked Then
            Return SIGN_NAME_INSERT_TIMING.FixPunc
        Else
            Return SIGN_NAME_INSERT_TIMING.Enter
        End If

    End Function

    ''' <summary>
    ''' 挿入窓の表示
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SearchInsPos()
        WriteDebugLog("SearchInsPos", "■開始")

        Try
            ' m_intLast is cleared on every search; only SearchLastPartWord sets it again, and
            ' only in the Enter timing.
            m_intLast = 0

            ' Fragment searches run only in sign-name mode; outside it control falls through to
            ' the hit check and tail search below.
            If m_blnIsSignNameInsMode Then

                '末文節サーチ対象文節は記号つき
                Dim ClaimWordsInfo As New clsPatStory_Common_CW_BL.ClaimWordsInfo(True)
                ' This lists the words of the term table, which are passed to word extraction as
                ' accepted words.
                Dim lstSignName As List(Of String) = (From DataRow As DataRow In ClaimWordsInfo.Item(True).Rows
                                                      Select CStr("" & DataRow("WORD"))).ToList


                '記号書誌用語ペアからキーワードがあるものを抽出（テーブル表示用）
                Dim lstSignNamePair_Tgt As List(Of KeyValuePair(Of String, String)) = m_lstSignNamePair.FindAll(Function(keyvalue) (m_rngTgt.Text Like "*" & keyvalue.Key & "*"))

                '検索対象末文節から組み合わせテーブルを抽出（記号あり、部分キーワードコンテキスト抽出用）
                If m_rngTgt Is Nothing OrElse lstSignNamePair_Tgt Is Nothing OrElse "" = m_rngTgt.Text Then
                    ' Reached when there is no target range or its text is empty: the caret is
                    ' collapsed, and the input start is either reset or moved up to the caret so
                    ' the next check starts after this text.
                    Dim doc As Word.Document = m_oWin.Document
                    Dim sel As Word.Selection = m_oWin.Selection
                    Dim rng As Word.Range = sel.Range
                    rng.Collapse(Word.WdCollapseDirection.wdCollapseEnd)
                    rng.Select()

                    If m_rngTgt Is Nothing Then
                        'サーチ対象文節がない
                        WriteDebugLog("SearchInsPos", "m_rngTargetなし")
                        Call ResetInputPos()
                    Else
                        '末尾語句付きサーチ対象文節が人名から抽出できなくても次に送る
                        WriteDebugLog("SearchInsPos", "次の開始位置へ移動")
                        Dim end_pos As Integer = rng.End
                        m_rngInputStart.SetRange(end_pos, end_pos)

                        Call MoveAfterStartRange()
                    End If

                    ' No form is shown on this path, so the key hook is released before leaving.
                    InterceptKeys.AllHook = False
                    Exit Sub
                End If


                Dim strCompTaget As String = "" & m_rngTgt.Text

                Dim strWord As String = "" & m_rngTgt.Text
                Dim lngStart As Integer = m_rngTgt.Start
                ' lngInterval equals lngStart here, so sft below is 0 and match indexes in strWord
                ' map directly onto character offsets from m_rngTgt.Start.
                Dim lngInterval As Integer = lngStart
                ' Signs and words are extracted from the target text, with the term-table words
                ' passed as accepted words; each sampled item carries a Sign and a Word.
                Dim lstWords As List(Of clsPatStory_DocCommon_CW.SampledWord) = clsPatStory_DocCommon_CW.GetWordsFromDocText(strWord,
                                                                                                                             ClaimWordsInfo,
                                                                                                                             clsPatStory_DocCommon_CW.WORD_TYPE.AllWord,
                                                                                                                             False,
                                                                                                                             m_oWin,
                                                                                                                             m_rbn,
                                                                                                                             Nothing, lstSignName)
                For Each sampled As clsPatStory_DocCommon_CW.SampledWord In lstWords
                    Dim strFoundSign As String = sampled.Sign
                    Dim strFoundWord As String = sampled.Word

                    '記号書誌用語ペアにない場合
                    If m_lstSignNamePair.Exists(Function(keyvalue) keyvalue.Key = strFoundSign AndAlso keyvalue.Value = strFoundWord) = False Then
                        '抽出された項目を記号書誌用語ペアに追加
                        m_lstSignNamePair.Add(New KeyValuePair(Of String, String)(strFoundSign, strFoundWord))
                        ' A new pair goes into both m_lstSignNamePair and m_lstSignNameCopy, but
                        ' not into lstSignNamePair_Tgt, which was built before extraction, so the
                        ' fragment searches below use only pairs known beforehand.
                        m_lstSignNameCopy.Add(New KeyValuePair(Of String, String)(strFoundSign, strFoundWord))

                        Dim blnDataGridView As Boolean = False

                        ' New pairs reach the grid only when listing is on; with the sign filter
                        ' on, pairs with an empty sign stay out of the grid but are still stored
                        ' in the lists.
                        If chkListUpNewSignName.Checked Then
                            If chkFilter_Sign.Checked Then
                                If strFoundSign = "" Then
                                Else
                                    blnDataGridView = True
                                End If
                            Else
                                blnDataGridView = True
                            End If
                        End If

                        If blnDataGridView Then
                            'テーブル更新
                            dgvWord.Rows.Add(strFoundSign, strFoundWord, False, True, SIGN_NAME_IN_GROUP.Non, strFoundSign, strFoundWord)

                            '手動変更反映
                            ' ''初登場のシグネーム
                            Dim dicDocBySignName As rbnCW.SignNameInfo2 = Nothing
                            ' The pair is also registered with the per-window sign-name info held
                            ' by the ribbon, when one exists for this window.
                            If m_rbn.m_dicDocBySignName.ContainsKey(m_oWin) Then
                                dicDocBySignName = m_rbn.m_dicDocBySignName.Item(m_oWin)
                                If Not dicDocBySignName Is Nothing Then
                                    dicDocBySignName.subSignNameAdd2(strFoundSign, strFoundWord)
                                End If
                            End If

                            Dim sort_type As ctrRefWords_CW.RefDocWordsDgvSortComparer.SORT_TYPE = ctrRefWords_CW.RefDocWordsDgvSortComparer.SORT_TYPE.Sign
                            ' Grid order follows the name column's glyph: ascending there means
                            ' sort by word, otherwise by sign.
                            If COL_NAME.HeaderCell.SortGlyphDirection = SortOrder.Ascending Then
                                sort_type = ctrRefWords_CW.RefDocWordsDgvSortComparer.SORT_TYPE.Word
                            End If
                            SortGrid(sort_type)


                        End If

                        'フィルター用
                        Dim intFilter As Integer = m_lstALLName_Filter.FindIndex(Function(pair) pair.m_strSign = strFoundSign AndAlso pair.m_strName = strFoundWord)
                        ' m_lstALLName_Filter receives each new pair once, unselected, whether or
                        ' not it was shown in the grid.
                        If intFilter = -1 Then
                            m_lstALLName_Filter.Add(New SignPair(strFoundSign, strFoundWord, False))
                        End If
                    End If

                Next

                Dim sft As Integer = lngStart - lngInterval
                ' Reserved number words become wide spaces before matching; in the Enter timing
                ' one trailing whitespace character is also dropped.
                strWord = clsPatStory_DocCommon_CW.ReplaceReservedNumWordToWideSpace(strWord)
                If GetSignNameInsertTiming() = SIGN_NAME_INSERT_TIMING.Enter Then
                    strWord = Regex.Replace("" & strWord, "\s?$", "") '末尾の半角スペースは性格に無視する
                End If
                WriteDebugLog("SearchInsPos", "対象テキスト=" & "" & strWord)
                Dim blnFoundPartWord_k1 As Boolean = False '書誌用語部分・種類１発見
                Dim intLeft_k1 As Integer = -1      '書誌用語部分・種類１発見位置
                Dim strMatch_k1 As String = ""
                Dim lstPartWords_k1 As New List(Of KeyValuePair(Of String, Integer))
                ' Kind 1 is a run of ASCII digits, ASCII letters or full-width letters that is the
                ' start of a known sign, and a run already preceded by its word is skipped.
                ' Example with pair (10, 装置) and text 装置10と1: run 10 ends 装置10 and is skipped, and
                ' run 1 at index 5 starts key 10, giving candidate (装置10, 1).
                Dim rexWord1 As String = "[\dA-Za-zＡ-Ｚａ-ｚ]+"
                For Each mt1 As Match In Regex.Matches("" & strWord, rexWord1)
                    If mt1.Index < sft Then
                    Else
                        Dim intMatchLen As Integer
                        strMatch_k1 = mt1.Value
                        intMatchLen = strMatch_k1.Length
                        intLeft_k1 = mt1.Index
                        ' strLeftText is the text up to the end of the run, used to tell whether
                        ' the run already completes a word+sign form.
                        Dim strLeftText As String = "" & Microsoft.VisualBasic.Left(strWord, intLeft_k1 + intMatchLen)

                        If False = lstSignNamePair_Tgt.Exists(Function(keyvalue) strLeftText.EndsWith(keyvalue.Value & keyvalue.Key)) Then
                            '（種類１）書誌記号の部分に一致
                            Dim lstFound_k1 As List(Of KeyValuePair(Of String, String))
                            ' Only the first qualifying run is taken; its list is rebuilt from
                            ' scratch, and each entry is word followed by sign, paired with the
                            ' run length.
                            lstFound_k1 = lstSignNamePair_Tgt.FindAll(Function(keyvalue) keyvalue.Key.StartsWith(strMatch_k1))
                            If lstFound_k1.Count > 0 Then
                                lstPartWords_k1.Clear()

                                For Each item As KeyValuePair(Of String, String) In lstFound_k1
                                    lstPartWords_k1.Add(New KeyValuePair(Of String, Integer)(item.Value & item.Key, intMatchLen))
                                Next

                                blnFoundPartWord_k1 = True
                                Exit For
                            End If
                        End If
                    End If
                Next


                Dim blnFoundPartWord_k2 As Boolean = False '書誌用語部分・種類２発見
                Dim intLeft_k2 As Integer = -1      '書誌用語部分・種類２発見位置
                Dim strMatch_k2 As String = ""
                Dim lstPartWords_k2 As New List(Of KeyValuePair(Of String, Integer))
                ' Kind 2 is a sign written before its word. The pattern alternates escaped
                ' sign+word strings of pairs whose sign is longer than one character, longest sign
                ' first so the longer sign wins at one position. Example: text 10装置を with pair
                ' (10, 装置) matches 10装置 at index 0 and offers 装置10 with length 4.
                Dim rexWord3 As String = "" & Microsoft.VisualBasic.Join((From SignKeyValue As KeyValuePair(Of String, String) In (From SignKeyValue As KeyValuePair(Of String, String) In lstSignNamePair_Tgt Where SignKeyValue.Key.Length > 1 Order By SignKeyValue.Key.Length Descending) Select Regex.Escape(SignKeyValue.Key & SignKeyValue.Value)).Distinct.ToArray, "|")
                ' With no qualifying pair the pattern is empty and kind 2 is skipped.
                If rexWord3 <> "" Then
                    rexWord3 = "(" & rexWord3 & ")"
                    For Each mt3 As Match In Regex.Matches("" & strWord, rexWord3)
                        If mt3.Index < sft Then
                        Else
                            Dim intMatchLen As Integer
                            strMatch_k2 = mt3.Value
                            intMatchLen = strMatch_k2.Length
                            intLeft_k2 = mt3.Index
                            ' Mid is 1-based, so this is the text from the match start on; the
                            ' match is skipped when a word+sign form also starts there.
                            Dim strRightText As String = "" & Mid(strWord, intLeft_k2 + 1)

                            If False = lstSignNamePair_Tgt.Exists(Function(keyvalue) strRightText.StartsWith(keyvalue.Value & keyvalue.Key)) Then

                                '（種類２）記号書誌用語ペアに一致
                                Dim lstFound_k2 As List(Of KeyValuePair(Of String, String))
                                lstFound_k2 = lstSignNamePair_Tgt.FindAll(Function(keyvalue) keyvalue.Key & keyvalue.Value = strMatch_k2)
                                If lstFound_k2.Count > 0 Then
                                    lstPartWords_k2.Clear()
                                    For Each item As KeyValuePair(Of String, String) In lstFound_k2
                                        lstPartWords_k2.Add(New KeyValuePair(Of String, Integer)(item.Value & item.Key, intMatchLen))
                                    Next

                                    blnFoundPartWord_k2 = True
                                    Exit For
                                End If
                            End If
                        End If
                    Next

                End If


                If blnFoundPartWord_k1 OrElse blnFoundPartWord_k2 Then

                    Dim flg1OnK2 As Boolean = False
                    ' When only one kind was found it is used; when both were, the one starting
                    ' earlier in the text wins, and a tie goes to kind 2.
                    If blnFoundPartWord_k1 Xor blnFoundPartWord_k2 Then
                        flg1OnK2 = blnFoundPartWord_k1
                    Else
                        flg1OnK2 = intLeft_k1 < intLeft_k2
                    End If

                    Dim intBufferStart As Integer
                    Dim strPartWord As String
                    Dim lstFoundPartWords As List(Of KeyValuePair(Of String, Integer))
                    If flg1OnK2 Then
                        intBufferStart = intLeft_k1
                        strPartWord = strMatch_k1
                        lstFoundPartWords = lstPartWords_k1
                    Else
                        intBufferStart = intLeft_k2
                        strPartWord = strMatch_k2
                        lstFoundPartWords = lstPartWords_k2
                    End If

                    intBufferStart -= sft


                    Dim lngPartLen As Integer = strPartWord.Length

                    ' Entries are ordered by their length value, largest first.
                    lstFoundPartWords = lstFoundPartWords.OrderByDescending(Function(item) item.Value).ToList

                    m_blnHitInsTarget = True

                    '末尾検証対象選択
                    m_rngTgt.MoveStart(Word.WdUnits.wdCharacter, intBufferStart + lngPartLen)
                    ' m_rngTgt now starts just after the matched fragment, and the insertion point
                    ' is collapsed there for PasteRefWord to step back from by the key length.
                    ' Example: fragment 1 at index 5 moves the start by 5 + 1 = 6.
                    m_rngInsPos = m_rngTgt.Duplicate
                    m_rngInsPos.Collapse(Word.WdCollapseDirection.wdCollapseStart)
                    m_rngInsPos.Select()

                    WriteDebugLog("SearchInsPos", "挿入窓表示指示・部分テキスト：" & strPartWord)
                    Call ShowCDList(lstFoundPartWords, strPartWord)

                    ' This return skips the hook release below, so InterceptKeys.AllHook stays set
                    ' by ShowCDList while the form is open.
                    Exit Sub
                End If

            End If


            ' This method returns right after setting m_blnHitInsTarget, so it is True here only
            ' when an earlier search set it and InsertKeyWord has not reset it since; the check
            ' then ends with the caret at the buffer end and the input position reset.
            If m_blnHitInsTarget Then
                '対象文字列特定していた
                WriteDebugLog("SearchInsPos", "変換終了" & vbTab & "対象テキスト：" & m_rngTgt.Text)
                m_rngBuffer.Collapse(Word.WdCollapseDirection.wdCollapseEnd)
                m_rngBuffer.Select()
                Call ResetInputPos()
            Else
                WriteDebugLog("SearchInsPos", "末尾評価")
                SearchLastPartWord()

            End If

            ' This also releases the hook set by ShowCDList when the tail search opened the form.
            InterceptKeys.AllHook = False

        Catch ex As Exception
            ' The hook is released on failure as well, so key input is not left captured.
            InterceptKeys.AllHook = False
            clsLog_CW.WriteLog("ctrRefWords_CW.SearchInsPos", clsLog_CW.ERR_LEVEL.ERR, ex.ToString)

        End Try

    End Sub

    ''' <summary>
    ''' 末尾語句サーチ
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SearchLastPartWord(Optional blnDirectSearchLastPart As Boolean = False)

        Try

            '記号書誌用語ペアが１つもない場合処理を戻す
            If m_lstSignNamePair.Count = 0 Then
                ' With no pairs there is nothing to match, and the Max below needs at least one
                ' pair; m_rngTgt and m_rngInsPos keep their earlier values on this return.
                Exit Sub
            End If

            WriteDebugLog("SearchLastPartWord", "末尾検証")

            '末尾語句検証部
            m_rngTgt = m_rngBuffer.Duplicate

            '末尾文字検証

            Dim lstPartWords As New List(Of KeyValuePair(Of String, Integer))
            Dim strPart As String = ""
            Dim blnSaveCharacterInputMode As Boolean = False

            ' The tail is matched only when the option is checked or the direct Enter path asks
            ' for it; otherwise lstPartWords stays empty and the method only moves the caret.
            If (chkSearchLastPartWord.Checked OrElse blnDirectSearchLastPart) Then

                Dim strTgtPart As String '末尾部分文字列
                ' Leading whitespace is stripped, reserved number words become wide spaces, and
                ' everything through the last line break is removed, so only the final line is
                ' examined.
                strTgtPart = Regex.Replace("" & m_rngTgt.Text, "^\s+", "")
                strTgtPart = "" & clsPatStory_DocCommon_CW.ReplaceReservedNumWordToWideSpace(strTgtPart)
                strTgtPart = "" & Regex.Replace("" & strTgtPart, "^[\S\s]*[\r\n]+", "")

                ' In the Enter timing one trailing whitespace character is dropped from non-blank
                ' text, and the matched tail length is later kept in m_intLast.
                If GetSignNameInsertTiming() = SIGN_NAME_INSERT_TIMING.Enter AndAlso strTgtPart.Trim.Length > 0 Then
                    strTgtPart = Regex.Replace("" & strTgtPart, "\s?$", "") '末尾の半角スペースは性格に無視する
                    blnSaveCharacterInputMode = True
                End If

                ' Text that still ends in whitespace has no tail to complete; this return also
                ' skips moving the caret and m_rngInsPos.
                If Regex.IsMatch("" & strTgtPart, "\s$") Then
                    Exit Sub
                End If

                Dim lstKV As List(Of KeyValuePair(Of String, String))
                ' The longest sign length among all pairs bounds how many tail lengths are tried.
                Dim maxInower = (From KVPS As KeyValuePair(Of String, String) In m_lstSignNamePair Select Len(KVPS.Key)).Max

                ' Each suffix of length i is tested as a prefix of every sign, and every hit is
                ' added with i as its length, so one pair can appear more than once with different
                ' lengths. Example: tail 装置1 with signs 10 and 12: i=1 gives 装置10 and 装置12 with
                ' length 1, and i=2 tests 置1 and finds none; strPart keeps the longest matching
                ' suffix.
                For i As Integer = 1 To strTgtPart.Length
                    Dim strPartLast As String = Microsoft.VisualBasic.Right(strTgtPart, i)
                    Dim strPattern As String = "^" & Regex.Escape(strPartLast)

                    lstKV = m_lstSignNamePair.FindAll(Function(keyvalue) Regex.IsMatch(keyvalue.Key, strPattern))

                    If lstKV.Count > 0 Then
                        If strPartLast.Length > strPart.Length Then strPart = "" & strPartLast
                        For Each KV As KeyValuePair(Of String, String) In lstKV
                            lstPartWords.Add(New KeyValuePair(Of String, Integer)(KV.Value & KV.Key, i))
                        Next
                    End If

                    If i = maxInower Then
                        Exit For
                    End If

                Next


                If blnDirectSearchLastPart Then
                    ' The direct path also offers pairs whose whole sign ends the text, with the
                    ' sign length, unless that exact entry is already listed.
                    Dim ldivKV_w3 As List(Of KeyValuePair(Of String, String)) = m_lstSignNamePair.FindAll(Function(keyvalue) strTgtPart.EndsWith(keyvalue.Key))
                    For Each KV As KeyValuePair(Of String, String) In ldivKV_w3
                        If lstPartWords.Contains(New KeyValuePair(Of String, Integer)(KV.Value & KV.Key, KV.Key.Length)) Then Continue For
                        lstPartWords.Add(New KeyValuePair(Of String, Integer)(KV.Value & KV.Key, KV.Key.Length))
                    Next

                End If

            End If


            ' With the Enter button checked, the end is pulled back one character before
            ' collapsing, so the insertion point sits before the buffer's last character.
            If rdoInsEnter.Checked Then
                m_rngTgt.MoveEnd(Word.WdUnits.wdCharacter, -1)
            End If
            m_rngTgt.Collapse(Word.WdCollapseDirection.wdCollapseEnd)
            m_rngTgt.Select()
            m_rngInsPos = m_rngTgt.Duplicate


            ' Without candidates no form is shown and m_blnLastPartWordTesting is left unchanged.
            If lstPartWords.Count = 0 Then
                WriteDebugLog("SearchLastPartWord", "変換対象なし")
                Exit Sub
            End If

            m_blnLastPartWordTesting = True
            ' Candidates are listed in order of their word+sign text.
            Dim lst As List(Of KeyValuePair(Of String, Integer)) = (From itemValuePair As KeyValuePair(Of String, Integer) In lstPartWords Order By itemValuePair.Key).ToList

            WriteDebugLog("SearchLastPartWord", "部分キーワード：" & strPart)

            '間隔なし入力時の保留文字数を設定
            If blnSaveCharacterInputMode Then m_intLast = strPart.Length

            ' The form gets the sorted list and the longest matched tail; m_intLast holds that
            ' tail's length only in the Enter timing.
            Call ShowCDList(lst, strPart)

            ' The hook is released right after the form opens, unlike the fragment path in
            ' SearchInsPos.
            InterceptKeys.AllHook = False

        Catch ex As Exception
            clsLog_CW.WriteLog("ctrRefWords_CW.SearchLastPartWord", clsLog_CW.ERR_LEVEL.ERR, ex.ToString)
            InterceptKeys.AllHook = False
        End Try
    End Sub

    ''' <summary>
    ''' 書誌用語選択フォーム表示
    ''' </summary>
    ''' <param name="lstWordInf">書誌用語リスト</param>
    ''' <param name="strPart">発見された部分語句</param>
    ''' <remarks></remarks>
    Private Sub ShowCDList(lstWordInf As List(Of KeyValuePair(Of String, Integer)), strPart As String)
        ' The hook is set first and the key and selection handlers are detached, so typing and
        ' caret moves start no new searches while the form is open.
        InterceptKeys.AllHook = True

        Try
            RemoveHandler InterceptKeys.EnterKeyPressed, AddressOf app_EnterKeyPressed
            RemoveHandler InterceptKeys.OtherKeyPressed, AddressOf app_OtherKeyPressed
            RemoveHandler m_doc.SelectionChange, AddressOf doc_SelectionChange

            ' While set, InsertKeyWord returns at once.
            m_blnEnterEditing = True

            Dim x As Integer = 0
            Dim y As Integer = 0
            Dim clientHeight As Integer = 0
            Dim clientWidth As Integer = 0

            ' The insertion point's screen position places the form 10 to the right and three font
            ' sizes below it.
            m_oWin.GetPoint(x, y, clientWidth, clientHeight, m_rngInsPos)

            m_frmContext = New frmContext_CW(strPart, lstWordInf)

            m_frmContext.Location = New Point(x + 10, y + m_rngInsPos.Font.Size * 3)

            AddHandler m_frmContext.TargetWordSelected, AddressOf Me.frmContext_TargetWordSelected
            AddHandler m_frmContext.FormClosed, AddressOf frmContext_FormClosed

            ' The form is owned by this control's parent; the chosen entry comes back through
            ' TargetWordSelected.
            m_frmContext.Show(Me.Parent)

        Catch ex As Exception
            clsLog_CW.WriteLog("ctrRefWords_CW.ShowCDList", clsLog_CW.ERR_LEVEL.ERR, ex.ToString)
            ' On failure the editing flag, the hook and the three handlers are restored so key
            ' checks resume.
            m_blnEnterEditing = False
            InterceptKeys.AllHook = False
            AddHandler InterceptKeys.EnterKeyPressed, AddressOf app_EnterKeyPressed
            AddHandler InterceptKeys.OtherKeyPressed, AddressOf app_OtherKeyPressed
            AddHandler m_doc.SelectionChange, AddressOf doc_SelectionChange
        End Try
    End Sub

    ''' <summary>
    ''' 書誌用語貼り付け
    ''' </summary>
    ''' <param name="inf"></param>
    ''' <remarks></remarks>
    Private Sub PasteRefWord(inf As frmContext_CW.PasteTargetWordInfo)
        Try
            Dim doc As Word.Document = m_oWin.Document
            Dim strText As String = "" & m_rngTgt.Text
            Dim intTextLen As Integer = strText.Length
            Dim lngLenBuffer As Integer = 0

            ' m_rngInsPos is collapsed to its end and widened back by the key length, selecting
            ' the matched fragment, and the chosen word is typed at that selection. Example:
            ' fragment 1 with KeyLength 1 becomes 装置10.
            m_rngInsPos.Collapse(Word.WdCollapseDirection.wdCollapseEnd)
            m_rngInsPos.MoveStart(Word.WdUnits.wdCharacter, -(inf.KeyLength + lngLenBuffer))
            m_rngInsPos.Select()

            Dim sel As Word.Selection = m_oWin.Selection

            sel.TypeText(inf.SelectedWord)

            m_intLast = 0
            ' m_intLast is cleared before subInsertWordUpdate receives the inserted word.
            subInsertWordUpdate(inf.SelectedWord)

            ' After a fragment hit, m_rngTgt started at the insertion point; if its text grew, its
            ' start moves forward by the growth so it again covers only the text after the
            ' insertion. Example: 5 characters before and 10 after move the start by 5.
            If m_blnHitInsTarget Then
                Dim strTarget As String = "" & m_rngTgt.Text
                Dim intNewLen As Integer = strTarget.Length

                If intNewLen > intTextLen Then
                    m_rngTgt.MoveStart(Word.WdUnits.wdCharacter, intNewLen - intTextLen)
                End If
            End If

            If GetSignNameInsertTiming() = SIGN_NAME_INSERT_TIMING.Enter Then
                '末尾のスペース・改行がすぐになおせるように最後にEnter以外で挿入された文字を選択（文字なしのキーでもうまく動作するはず）
                Dim TgtTarget As Microsoft.Office.Interop.Word.Range = sel.Range.Duplicate
                ' The range after the caret is widened by one character; if that character is a
                ' half- or full-width space it is removed by writing the text back without it,
                ' otherwise the same text is written back.
                TgtTarget.MoveEnd(Word.WdUnits.wdCharacter, 1)
                Dim strBuff As String = TgtTarget.Text
                strBuff = Regex.Replace("" & strBuff, "[ 　]?$", "") '末尾にかぶるキーの文字（半角全角スペース）は無視して選択状態する
                TgtTarget.Text = strBuff

            End If

            ' When no target text remains, the form's AdditionalChar is sent as a keystroke to the
            ' active window.
            If m_rngTgt.Text = "" Then
                Dim c As Char = inf.AdditionalChar
                SendKeys.Send(c)

            End If

        Catch ex As Exception
            ' Errors are only logged.
            clsLog_CW.WriteLog("ctrRefWords_CW.PasteRefWord", clsLog_CW.ERR_LEVEL.ERR, ex.ToString)
        End Try
    End Sub

#End Region

End Class

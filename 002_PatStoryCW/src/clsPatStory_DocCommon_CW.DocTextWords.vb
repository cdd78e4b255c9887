' Extracts terms from document text as SampledWord entries, each holding the snippets it was found
' in and, depending on typ, keyed by a preceding referring word or a following reference sign.
' strBufText is rewritten stage by stage: sign-mode cleanup, an optional narrowing to candidate
' phrases taken from the ribbon's sign names or from clsAILink, masking of known words, ordinals,
' prefixes and signs with placeholders numbered by c, and a final regex scan. Placeholders in
' lstResult are restored before the scan, and those in lstResultDo are restored inside each
' matched word. Listed ordinals and signs are split into one entry each, and non-sign words ending
' in a strExCluWORD word are folded into their left part.
Imports PatStoryCW.clsPatStory_Common_CW_BL
Imports PatStoryCW.clsPatStory_Msg_CW
Partial Public Class clsPatStory_DocCommon_CW
    ''' <summary>
    ''' Returns a new list on each call. rbn decides whether the candidate-narrowing stage runs and
    ''' blnGetFlg picks its source, while lstAcceptWord adds to the accepted words taken from
    ''' objCWInfo.
    ''' </summary>
    Public Shared Function GetWordsFromDocText(strText As String, objCWInfo As ClaimWordsInfo, typ As WORD_TYPE, blnGetFlg As Boolean,
                                               oWin As Microsoft.Office.Interop.Word.Window, rbn As rbnCW,
                                               Optional lstRefer As List(Of SampledWord) = Nothing, Optional lstAcceptWord As List(Of String) = Nothing) As List(Of SampledWord)
        Dim strExCluWORD As String
        Dim i%, c%
        Dim strAboveList$, strSignRight$, strSignLeft$, strWord$
        Dim m As System.Text.RegularExpressions.Match
        Dim mc As System.Text.RegularExpressions.MatchCollection

        ' The index equals the numeral's value, with index 0 left empty. FindIndex on a single
        ' Chinese numeral therefore yields its number, and lstKanji(n) turns a number back into a
        ' numeral when a range is filled.
        Dim lstKanji As List(Of String) = New String() {"", "一", "二", "三", "四", "五", "六", "七", "八", "九", "十"}.ToList
        Dim str As String, strBufText As String
        Dim lstWord As List(Of String)
        Dim rowC As DataRow
        Dim lstSampledWord As New List(Of SampledWord)
        Dim strExceptWordPattern As String

        Dim strResult As String

        Dim strWork As String
        Dim prop As KeyValuePair(Of String, String)
        Dim KeyName As String, KeyOrg As String

        Dim strTextDo As String
        Dim strResultAll As String
        Dim strReplace As String
        Dim lstW As List(Of String)


        strBufText = strText
        ' In sign mode, number-like text that is not a reference sign is replaced by line feeds
        ' before any matching. This covers digit groups around a slash or hyphen, runs of six or
        ' more letters, digits or hyphens, decimals, digits around sub/sup markup, and digits
        ' followed by 年, 月 or 日. A line feed is a break that no later word pattern crosses.
        If typ = WORD_TYPE.WithSignOnly Then
            strBufText = System.Text.RegularExpressions.Regex.Replace("" & strBufText, "\d{2,}[/\-]\d{6,}", vbLf)
            strBufText = System.Text.RegularExpressions.Regex.Replace("" & strBufText, "[\dA-Za-z\-]{6,}", vbLf)
            strBufText = System.Text.RegularExpressions.Regex.Replace("" & strBufText, "\-?\d+\.\d+", vbLf)
            strBufText = System.Text.RegularExpressions.Regex.Replace("" & strBufText, "\d*(<su[bp](\s+[^>]*)?/?>\d*)+", vbLf)
            strBufText = System.Text.RegularExpressions.Regex.Replace("" & strBufText, "\d+[年月日]", vbLf)

            Const strGROUPING_UNIT As String = "[\-\d\.,]+((乃至|[至到～])[\-\d\.,]+)?"
            Dim strLOW_LETTER$ = "[毫|微|纳|皮](米|秒|千克|公斤)"

            ' Built-in units plus every WORD of dtUnit are sorted longest first, so inside the
            ' alternation a longer unit is tried before a shorter one it starts with. A number or
            ' number range followed by a unit is then cut out, so a value such as 5～10 before a
            ' unit is not read as a sign.
            Dim lstUnit As List(Of String) = New String() {"%", "％", "℃", "小时", "分钟", "秒", "年", "月", "日", "页"}.ToList
            lstUnit.AddRange((From row As DataRow In objCWInfo.dtUnit.Rows Select CStr("" & row("WORD"))))
            lstUnit = (From w In lstUnit Order By w.Length Descending).ToList

            For Each strUnit As String In lstUnit
                If strUnit <> "" Then strLOW_LETTER = strLOW_LETTER & "|" & System.Text.RegularExpressions.Regex.Escape(strUnit)
            Next
            strLOW_LETTER = "(" & strLOW_LETTER & ")"
            strBufText = System.Text.RegularExpressions.Regex.Replace("" & strBufText, strGROUPING_UNIT & strLOW_LETTER, vbLf)


#Disable Warning IDE0059 ' 代入される値が、使用される前の変数に一度も読み込まれていません。
            ' After any of the listed reference words, the following sign-shaped token is removed
            ' while $1 keeps the reference word itself. Those numbers are therefore not paired as
            ' signs with the word before them.
            strBufText = System.Text.RegularExpressions.Regex.Replace("" & strBufText, "(权利要求|专利|特开[平昭]?|公式|[图表式例号如])(?<SIGN>[\(（]?[\dA-Za-z]+(\-[\dA-Za-z]+)*['’]?((乃至|[，,、､和的或与至到及～‐－―\-])[\dA-Za-z]+(\-[\dA-Za-z]+)*['’]?)*[\)）]?)", "$1" & vbLf)
#Enable Warning IDE0059 ' 代入される値が、使用される前の変数に一度も読み込まれていません。
        End If


        ' Builds an alternation of all non-empty dtExcept words, longest first, so a longer
        ' exception wins over a shorter one it contains. It stays empty when the table has no
        ' non-empty WORD.
        strExceptWordPattern = ""
        For Each rowC In (From row As DataRow In objCWInfo.dtExcept.Rows Order By CInt(row("WORD").length) Descending)
            str = "" & rowC("WORD")
            If str <> "" Then
                If strExceptWordPattern <> "" Then strExceptWordPattern &= "|"
                strExceptWordPattern &= System.Text.RegularExpressions.Regex.Escape(str)
            End If
        Next
        If strExceptWordPattern <> "" Then strExceptWordPattern = "(" & strExceptWordPattern & ")"


        ' strExCluWORD is assembled from dtExcept in the same way. It separately gates the
        ' exception screening in sign mode and the trailing-word merge at the end.
        strExCluWORD = ""
        For Each rowC In (From row As DataRow In objCWInfo.dtExcept.Rows Order By CInt(row("WORD").length) Descending)
            str = "" & rowC("WORD")
            If str <> "" Then
                If strExCluWORD <> "" Then strExCluWORD &= "|"
                strExCluWORD &= System.Text.RegularExpressions.Regex.Escape(str)
            End If
        Next
        If strExCluWORD <> "" Then strExCluWORD = "(" & strExCluWORD & ")"


        ' strTextDo first holds an alternation of the accepted words from objCWInfo.Item(True) and
        ' lstAcceptWord, deduplicated and longest first. The variable is rebuilt twice later for
        ' other patterns.
        strTextDo = ""
        lstW = (From r As DataRow In objCWInfo.Item(True).Rows Select CStr("" & r("WORD"))).ToList
        If lstAcceptWord IsNot Nothing Then lstW.AddRange(lstAcceptWord)
        lstW = (From w In lstW Order By Len(w) Descending).Distinct.ToList
        For Each str In lstW
            If str <> "" Then
                If strTextDo <> "" Then strTextDo &= "|"
                strTextDo &= System.Text.RegularExpressions.Regex.Escape(str)
            End If
        Next
        If strTextDo <> "" Then strTextDo = "(" & strTextDo & ")"

        Dim lstResult As New List(Of KeyValuePair(Of String, String))
        Dim lstResultDo As New List(Of KeyValuePair(Of String, String))
        ' c numbers every placeholder made below. It keeps rising across the word, prefix and sign
        ' maskings, so no two placeholders share a number.
        c = 0
        ' With a ribbon, the text is narrowed to the snippets found around candidate terms.
        ' Without one, strBufText keeps the whole, possibly cleaned, text.
        If rbn IsNot Nothing Then
            strResultAll = ""
            strReplace = strText

            Dim lstReplace As New List(Of String)
            ' Candidates come either from the sign-name values the ribbon reports for oWin or from
            ' clsAILink, which receives the buffer split on 。 and fills lstResp.
            If blnGetFlg Then
                lstReplace = (From r In rbn.GetlstSignNameInfo(oWin) Select r.Value).ToList
            Else
                Dim vals As String() = strBufText.Trim().Split("。"c)
                Dim lstResp As List(Of String) = New List(Of String)
                Dim stt As String = clsAILink.AI_Post(vals, lstResp)
                ' A status of "1" is treated as a failed exchange: a warning is shown and no AI
                ' candidates are added, but processing goes on with the accepted words alone.
                If stt = "1" Then
                    ShowMsg(MSG_TYPE.WAR, "中断", "AI引擎的通信失败。无法正确提取语句。" & vbNewLine & "(NG003)")
                Else
                    ' Responses are only used when there is exactly one per sentence. Each
                    ' response is split on spaces, and terms that are blank, dash-only, one of the
                    ' two listed words or end in a listed suffix are dropped.
                    If vals.Length = lstResp.Count Then
                        For i = 0 To lstResp.Count - 1
                            Dim sSrc = vals(i)
                            Dim s = lstResp(i)
                            If s.Trim = "" Then
                                Continue For
                            End If
                            For Each var In s.Split(" "c)

                                If var.Trim.Length = 0 Then
                                    Continue For
                                End If

                                Dim old = System.Text.RegularExpressions.Regex.Replace("" & var, "[\-‐―－]+", "")
                                If old.Length = 0 Then
                                    Continue For
                                End If

                                If System.Text.RegularExpressions.Regex.IsMatch(var, "^(特征|图)$") Then
                                    Continue For
                                End If

                                If System.Text.RegularExpressions.Regex.IsMatch(var, "(结构示意图|参见图|参阅图|实施方案|实施方式|实施例|权利要求|附图|如图|权利|要求|说明|发明|示例)$") Then
                                    Continue For
                                End If

                                lstReplace.Add(var)
                            Next
                        Next
                    Else
                        ShowMsg(MSG_TYPE.WAR, "中断", "AI引擎的通信失败。无法正确提取语句。" & vbNewLine & "(NG004)")
                    End If
                End If
            End If

            ' Accepted words are candidates too. Only candidates that occur literally in
            ' strBufText survive.
            lstReplace.AddRange(lstW)
            ' Candidates are matched as literal text here and in the next check. Sorting
            ' longest first lets a long term claim its text before a shorter term contained in it.
            lstReplace = (From w In lstReplace Where System.Text.RegularExpressions.Regex.IsMatch("" & strBufText, System.Text.RegularExpressions.Regex.Escape(w)) Order By Len(w) Descending).Distinct.ToList

            ' strReplace starts as the full original text and loses each consumed match to a line
            ' feed. A candidate is therefore only tried while some of its text remains unconsumed.
            For Each strWord In lstReplace
                If System.Text.RegularExpressions.Regex.IsMatch("" & strReplace, System.Text.RegularExpressions.Regex.Escape(strWord)) Then

                    Dim strFindWord As String
                    Dim strFindSign As String

                    ' Empty, digit-only and the two listed words are skipped. 所述 is stripped from
                    ' the candidate itself, and a candidate that is exactly one exception word is
                    ' skipped; with no exceptions the pattern is ^$, which cannot match a
                    ' non-empty word.
                    If strWord.Trim.Length = 0 Then
                        Continue For
                    End If

                    If System.Text.RegularExpressions.Regex.IsMatch("" & strWord, "^\d+$") Then
                        Continue For
                    End If

                    If System.Text.RegularExpressions.Regex.IsMatch("" & strWord, "^(特征|图)$") Then
                        Continue For
                    End If

                    If System.Text.RegularExpressions.Regex.IsMatch("" & strWord, "所述") Then
                        strWord = System.Text.RegularExpressions.Regex.Replace("" & strWord, "所述", "")
                    End If

                    If System.Text.RegularExpressions.Regex.IsMatch("" & strWord, "^" & strExceptWordPattern & "$") Then
                        Continue For
                    End If

                    ' In sign mode, candidates ending in one of the listed suffixes are also
                    ' dropped.
                    If typ = WORD_TYPE.WithSignOnly AndAlso
                        System.Text.RegularExpressions.Regex.IsMatch("" & strWord, "(结构示意图|实施方案|实施方式|权利要求|实施例|参见图|参阅图|附图|如图|权利|要求|说明|发明)$") Then
                        Continue For
                    End If

                    ' strResult, strFindWord and strFindSign end up describing the last match
                    ' handled for this candidate. With no pattern (AllWord) the candidate itself
                    ' is the result.
                    strResult = ""
                    strFindWord = strWord
                    strFindSign = ""

                    Dim strDo As String = ""
                    Select Case typ
                        Case WORD_TYPE.WithAboveWordOnly
                            ' Referring mode: the candidate must directly follow one of the fixed
                            ' ABOVE prefixes.
                            strDo = "(所述的|所述|前記|上記|前述|上述|当該|该|該)(?<WORD>" & System.Text.RegularExpressions.Regex.Escape(strWord) & ")"
                        Case WORD_TYPE.WithSignOnly
                            ' Sign mode: WORD is the candidate with optional leading ordinals such
                            ' as 第1、2 or 第一至三. SIGN is an alphanumeric sign with optional
                            ' brackets, hyphen parts and a prime mark, plus further signs joined
                            ' by the listed delimiters or 乃至.
                            strDo = "(?<WORD>(第([一二三四五六七八九十]+|\d+)((乃至|[，,、､和的或与至到及～‐－―\-])第?([一二三四五六七八九十]+|\d+))*)*" & System.Text.RegularExpressions.Regex.Escape(strWord) & ")(?<SIGN>[\(（]?[\dA-Za-z]+(\-[\dA-Za-z]+)*['’]?((乃至|[，,、､和的或与至到及～‐－―\-])[\dA-Za-z]+(\-[\dA-Za-z]+)*['’]?)*[\)）]?)"
                        Case Else
                            ' NOP
                    End Select

                    If strDo = "" Then
                        strResult = strFindWord
                    Else
                        mc = System.Text.RegularExpressions.Regex.Matches("" & strReplace, strDo)
                        ' Matches are handled from last to first because each one is cut out of
                        ' strReplace and replaced by a single line feed. Working backwards keeps
                        ' the stored Index of every earlier match pointing at the right text.
                        For i = mc.Count - 1 To 0 Step -1
                            m = mc(i)
                            strResult = m.Value
                            strFindWord = m.Groups("WORD").Value
                            strFindSign = m.Groups("SIGN").Value

                            strSignLeft = Left(strReplace, m.Index)
                            strSignRight = Right(strReplace, strReplace.Length - (m.Index + m.Length))
                            strReplace = "" & strSignLeft & vbLf & strSignRight

                            ' In sign mode, a pair is recorded only if a sign was found and the
                            ' word keeps at least one character after stripping the listed
                            ' symbols. The snippet is stored with the word removed, leaving the
                            ' sign text as its second value.
                            If typ = WORD_TYPE.WithSignOnly AndAlso strResult.Length > 0 AndAlso strFindSign.Length > 0 Then
                                Dim strWord2 As String = System.Text.RegularExpressions.Regex.Replace("" & strFindWord, "[""#\$\&'\(\)\*\+\<=\>\-\/⋅·_~`\|¯＃＄＆（）＊＋＜＝＞‐―－・／＿｜＾]+", "")
                                If strWord2.Length > 0 Then
                                    Dim objF As SampledWord = lstSampledWord.Find(Function(w) w.Word = strFindWord AndAlso w.Sign = strFindSign)
                                    If objF Is Nothing Then
                                        objF = New SampledWord(strFindWord, strFindSign)
                                        lstSampledWord.Add(objF)
                                    End If
                                    Dim strWordOrf As String = System.Text.RegularExpressions.Regex.Replace("" & strResult, System.Text.RegularExpressions.Regex.Escape(strFindWord), "")
                                    Dim objSOT As New SampledOriginalText(strResult, strWordOrf)
                                    objF.AddOriginalText(objSOT)
                                End If
                            End If

                            ' strResultAll collects each distinct snippet once, one per line.
                            If strResult.Length > 0 AndAlso InStr(strResultAll, strResult) = 0 Then strResultAll &= "" & strResult & vbLf
                        Next i
                    End If

                    ' Sign mode is finished with this candidate. AllWord always continues here,
                    ' and referring mode only when a prefixed match was found.
                    If typ = WORD_TYPE.WithSignOnly Then Continue For
                    If typ = WORD_TYPE.AllWord OrElse (typ = WORD_TYPE.WithAboveWordOnly AndAlso strResult.Length > 0) Then

                        ' strResult is matched literally, so every further occurrence of it is
                        ' removed from strReplace.
                        strReplace = System.Text.RegularExpressions.Regex.Replace("" & strReplace, System.Text.RegularExpressions.Regex.Escape(strResult), vbLf)

                        ' Entries are looked up by word alone here, so the result joins whichever
                        ' entry carries that word. The snippet is stored with the word removed,
                        ' which leaves the prefix in referring mode and an empty string for
                        ' AllWord.
                        Dim objF As SampledWord = lstSampledWord.Find(Function(w) w.Word = strFindWord)
                        If objF Is Nothing Then
                            objF = New SampledWord(strFindWord, strFindSign)
                            lstSampledWord.Add(objF)
                        End If
                        Dim strWordOrf As String = System.Text.RegularExpressions.Regex.Replace("" & strResult, System.Text.RegularExpressions.Regex.Escape(strFindWord), "")
                        Dim objSOT As New SampledOriginalText(strResult, strWordOrf)
                        objF.AddOriginalText(objSOT)
                    End If

                    If strResult.Length > 0 Then strResultAll = strResultAll & strResult & vbLf
                End If

            Next

            ' From here on only the collected snippets, one per line, are scanned. When nothing
            ' was collected the buffer becomes empty and the later stages find nothing new.
            If strResultAll.Trim.Length > 0 Then
                strBufText = strResultAll
            Else
                strBufText = ""
            End If
        End If


        ' Accepted words and ordinal expressions (第 plus numerals, optionally listed or ranged and
        ' followed by 的) are each masked with a numbered placeholder. This happens longest first,
        ' so a shorter word cannot break up a longer one that contains it. Masking lets each count
        ' as one unit in the final word pattern, which otherwise only joins CJK ideographs and
        ' placeholders.
        lstWord = New List(Of String)
        If strTextDo <> "" Then
            For Each m In System.Text.RegularExpressions.Regex.Matches("" & strBufText, strTextDo)
                str = m.Value
                If Not lstWord.Contains(str) Then lstWord.Add(str)
            Next
        End If

        For Each m In System.Text.RegularExpressions.Regex.Matches(("" & strBufText), "第([一二三四五六七八九十]+|\d+)((乃至|[，,、､和的或与至到及～‐－―\-])第?([一二三四五六七八九十]+|\d+))*的?")
            str = m.Value
            If Not lstWord.Contains(str) Then lstWord.Add(str)
        Next
        lstWord = (From w In lstWord Order By Len(w) Descending).ToList

        For Each strWord In lstWord

            Dim strSub As String
            strSub = "%&/#@{0}#/&%@"

            strSub = clsUtil_CW.GetStringFormat(strSub, c)
            strBufText = Replace(strBufText, strWord, strSub)

            prop = New KeyValuePair(Of String, String)(strSub, strWord)
            ' lstResultDo keeps the placeholder-to-text pairs used to restore these inside each
            ' matched word during the scan.
            lstResultDo.Add(New KeyValuePair(Of String, String)(strSub, strWord))

            c += 1
        Next

        Dim lstSql2 As New List(Of String)
        ' Referring mode: each prefix, with any exception words directly after it, is masked by a
        ' placeholder preceded by a line feed. The line feed stops a preceding word before the
        ' prefix, and the masking keeps its exception words from the removal below. lstResult
        ' restores them before the scan, and lstSql2 later becomes the ABOVE alternation.
        If typ = WORD_TYPE.WithAboveWordOnly Then
            strTextDo = "(所述的|所述|前記|上記|前述|上述|当該|该|該)" & strExceptWordPattern & "*"
            For Each m In System.Text.RegularExpressions.Regex.Matches(("" & strBufText), strTextDo)
                str = m.Value
                If str.Length > 0 AndAlso Not lstSql2.Contains(str) Then lstSql2.Add(str)
            Next
            lstSql2 = (From w In lstSql2 Order By Len(w) Descending).ToList

            Dim strSub As String
            For Each strWord In lstSql2

                strSub = "%&/#@{0}#/&%@"
                strSub = clsUtil_CW.GetStringFormat(strSub, c)
                strBufText = Replace(strBufText, strWord, vbLf & strSub)

                lstResult.Add(New KeyValuePair(Of String, String)(strSub, strWord))

                c += 1
            Next
        End If

        ' Sign mode: signs with at least one delimiter, such as 1、2 or 3～5, are masked so the
        ' exception removal below cannot cut into them. lstResult puts them back right after that
        ' removal.
        If typ = WORD_TYPE.WithSignOnly Then
            Dim lstSign As New List(Of String)
            For Each m In System.Text.RegularExpressions.Regex.Matches(("" & strBufText), "(?<SIGN>[\(（]?[\dA-Za-z]+(\-[\dA-Za-z]+)*['’]?((乃至|[，,、､和的或与至到及～‐－―\-])[\dA-Za-z]+(\-[\dA-Za-z]+)*['’]?)+[\)）]?)")
                str = m.Value
                If Not lstSign.Contains(str) Then lstSign.Add(str)
            Next
            lstSign = (From w In lstSign Order By Len(w) Descending).ToList

            For Each strWord In lstSign

                Dim strSub As String
                strSub = "%&/#@{0}#/&%@"
                strSub = clsUtil_CW.GetStringFormat(strSub, c)
                strBufText = Replace(strBufText, strWord, strSub)

                lstResult.Add(New KeyValuePair(Of String, String)(strSub, strWord))

                c += 1
            Next
        End If

        ' Exception words become line feeds, splitting the text so no final word spans one.
        If strExceptWordPattern <> "" Then strBufText = System.Text.RegularExpressions.Regex.Replace("" & strBufText, strExceptWordPattern, vbLf)

        For Each prop In lstResult
            strBufText = Replace(strBufText, prop.Key, prop.Value)
        Next

        ' strWork is an alternation of the masked accepted words and ordinals. Sign mode uses it
        ' to tell whether a matched word contains any of them.
        lstWord = (From w In lstWord Order By Len(w) Descending).ToList
        strWork = ""
        For Each str In lstWord
            If strWork <> "" Then strWork &= "|"
            strWork &= System.Text.RegularExpressions.Regex.Escape(str)
        Next
        If strWork <> "" Then strWork = "(" & strWork & ")"

        ' KeyOrg is the placeholder template built with \d+ in place of the number, so it matches
        ' any placeholder.
        KeyName = "%&/#@{0}#/&%@"
        KeyOrg = clsUtil_CW.GetStringFormat(KeyName, "\d+")

        ' The final WORD is a run of placeholders and CJK ideographs. Sign mode also lets Latin
        ' letters, full-width letters and dashes precede each ideograph, and referring mode allows
        ' a leading Latin run.
        strTextDo = ""
        If typ = WORD_TYPE.WithSignOnly Then
            strTextDo = "(" & KeyOrg & "|[-‐―－A-Za-zＡ-Ｚａ-ｚ]*\p{IsCJKUnifiedIdeographs})+"
        Else
            strTextDo = "(" & KeyOrg & "|\p{IsCJKUnifiedIdeographs})+"
        End If
        If typ = WORD_TYPE.WithAboveWordOnly Then strTextDo = "[A-Za-z]*" & strTextDo
        strTextDo = "(?<WORD>" & strTextDo & ")"

        Select Case typ
            Case WORD_TYPE.WithAboveWordOnly
                strAboveList = ""
                For Each str In lstSql2
                    If strAboveList <> "" Then strAboveList &= "|"
                    strAboveList &= System.Text.RegularExpressions.Regex.Escape(str)
                Next
                ' If no prefix was found in the text, the fixed prefix list is used for ABOVE
                ' instead.
                If strAboveList = "" Then strAboveList = "(所述的|所述|前記|上記|前述|上述|当該|该|該)"
                strTextDo = "(?<ABOVE>" & strAboveList & ")" & strTextDo
            Case WORD_TYPE.WithSignOnly
                ' SIGN may follow the word after one whitespace character and has the same shape
                ' as in the candidate stage.
                strTextDo &= "\s?(?<SIGN>[\(（]?[\dA-Za-z]+(\-[\dA-Za-z]+)*['’]?((乃至|[，,、､和的或与至到及～‐－―\-])[\dA-Za-z]+(\-[\dA-Za-z]+)*['’]?)*[\)）]?)"
        End Select


        ' Line feeds are turned into @ before the scan. Otherwise the \s? before SIGN could step
        ' over a line break and join a word to a sign from another segment.
        strBufText = System.Text.RegularExpressions.Regex.Replace("" & strBufText, "\n+", "@")

        Dim mcWord As System.Text.RegularExpressions.MatchCollection = System.Text.RegularExpressions.Regex.Matches("" & strBufText, strTextDo)
        For Each m In mcWord
            str = m.Value
            strWord = m.Groups("WORD").Value

            ' Placeholders inside the matched word are turned back into their text, and the full
            ' match str is updated with the restored word.
            If System.Text.RegularExpressions.Regex.IsMatch("" & strWord, KeyOrg) Then
                Dim strWordOrg As String = strWord
                For Each prop In lstResultDo
                    strWord = Replace(strWord, prop.Key, prop.Value)
                Next
                str = Replace(str, strWordOrg, strWord)
            End If

            ' A word made only of exception words is not recorded.
            If strExceptWordPattern <> "" AndAlso System.Text.RegularExpressions.Regex.IsMatch("" & strWord, "^" & strExceptWordPattern & "+$") Then
                Continue For
            End If

            Dim strAbove As String = ""

            Dim strSign As String = ""
            Select Case typ
                Case WORD_TYPE.WithAboveWordOnly
                    strAbove = m.Groups("ABOVE").Value
                Case WORD_TYPE.WithSignOnly

                    ' In sign mode, some words are screened against the exception patterns: those
                    ' ending in 第 with optional digits, and, when exceptions exist, those
                    ' containing none of the masked words. Such a word is dropped when it is
                    ' exception words optionally followed by strExCluWORD words, or optional
                    ' exception words followed by them; otherwise it goes on to PASS1. With
                    ' strExCluWORD empty, only words made entirely of exception words are dropped.
                    If System.Text.RegularExpressions.Regex.IsMatch("" & strWord, "第\d*$") OrElse
                        (strExceptWordPattern <> "" AndAlso (strWork = "" OrElse Not System.Text.RegularExpressions.Regex.IsMatch("" & strWord, strWork))) Then
                        If strExCluWORD = "" Then
                            If System.Text.RegularExpressions.Regex.IsMatch("" & strWord, "^" & strExceptWordPattern & "+$") Then
                                Continue For
                            End If
                        Else
                            If Not System.Text.RegularExpressions.Regex.IsMatch("" & strWord, "^" & strExceptWordPattern & "+" & strExCluWORD & "*$") AndAlso
                                Not System.Text.RegularExpressions.Regex.IsMatch("" & strWord, "^" & strExceptWordPattern & "*" & strExCluWORD & "+$") Then
                                GoTo PASS1
                            End If
                            Continue For
                        End If
                    End If
PASS1:
                    strSign = m.Groups("SIGN").Value
                    ' A sign that opens a bracket without closing it is discarded. Otherwise the
                    ' outer brackets are removed and the bare sign becomes strAbove, stored with
                    ' each snippet.
                    Dim blnHITF = System.Text.RegularExpressions.Regex.IsMatch("" & strSign, "^[\(（]")
                    Dim blnHITE = System.Text.RegularExpressions.Regex.IsMatch("" & strSign, "[\)）]$")
                    If blnHITF AndAlso Not blnHITE Then
                        Continue For
                    End If
                    strSign = System.Text.RegularExpressions.Regex.Replace("" & strSign, "^[\(（]", "")
                    strSign = System.Text.RegularExpressions.Regex.Replace("" & strSign, "[\)）]$", "")
                    strAbove = strSign
                Case Else
                    ' NOP
            End Select

            Dim lstWrd As New List(Of String)()
            ' Words holding a list or range of ordinals are split into one word per ordinal, with
            ' strLeft and strRest as the text around the ordinals. For 第一至第三部件, strRest is 部件: the
            ' first pass adds 第一部件 and, since 至 marks a range, fills 第二部件 from lstKanji. Cutting
            ' 第一至 leaves 第三, and the next pass finds no delimiter and adds 第三部件.
            Dim mcs1 = System.Text.RegularExpressions.Regex.Match("" & strWord, "第([一二三四五六七八九十]+|\d+)((乃至|[，,、､和的或与至到及～‐－―\-])第?([一二三四五六七八九十]+|\d+))+")
            If mcs1.Success Then
                Dim idx As Integer
                Dim strLeft As String
                Dim strRest As String
                Dim strSignAll As String

                idx = mcs1.Index
                strLeft = Left(strWord, idx)
                strRest = Mid(strWord, idx + mcs1.Length + 1)
                strSignAll = mcs1.Value

                Do
                    Dim mcs As System.Text.RegularExpressions.Match
                    Dim strLeftOne As String
                    Dim strDeli As String
                    Dim strRightOne As String

                    mcs = System.Text.RegularExpressions.Regex.Match("" & strSignAll, "^(?<LEFT>第?([一二三四五六七八九十]+|\d+))(?<DELI>(乃至|[，,、､和的或与至到及～‐－―\-]))(?<RIGHT>第?([一二三四五六七八九十]+|\d+))")
                    If mcs.Success Then
                        strLeftOne = mcs.Groups("LEFT").Value
                        strDeli = mcs.Groups("DELI").Value
                        strRightOne = mcs.Groups("RIGHT").Value

                        lstWrd.Add("" & strLeft & strLeftOne & strRest)

                        Dim blnOK As Boolean = True
                        ' A range is filled only when both ends are single listed numerals or both
                        ' parse as integers, the left is smaller and the span is at most 100;
                        ' otherwise only the ends are kept. For 第2至第5, the inner 第3 and 第4 are
                        ' added.
                        If System.Text.RegularExpressions.Regex.IsMatch("" & strDeli, "^(乃至|[～至到])$") Then
                            Dim strLeftNum As String
                            Dim strRightNum As String

                            strLeftNum = Replace(strLeftOne, "第", "")
                            strRightNum = Replace(strRightOne, "第", "")

                            Dim blnIsRomanNum = False
                            If System.Text.RegularExpressions.Regex.IsMatch("" & strLeftNum, "^[一二三四五六七八九十]$") Then
                                If System.Text.RegularExpressions.Regex.IsMatch("" & strRightNum, "^[一二三四五六七八九十]$") Then
                                    blnIsRomanNum = True
                                Else
                                    blnOK = False
                                End If
                            Else
                                If System.Text.RegularExpressions.Regex.IsMatch("" & strRightNum, "^[一二三四五六七八九十]$") Then
                                    blnOK = False
                                End If
                            End If

                            If blnOK Then
                                Dim iLeft As Integer
                                Dim iRight As Integer
                                If blnIsRomanNum Then
                                    iLeft = lstKanji.FindIndex(Function(k) k = strLeftNum)
                                    iRight = lstKanji.FindIndex(Function(k) k = strRightNum)
                                Else
                                    If Not Integer.TryParse(strLeftNum, iLeft) OrElse
                                        Not Integer.TryParse(strRightNum, iRight) Then
                                        blnOK = False
                                    End If
                                End If
                                If blnOK Then
                                    If iLeft >= iRight OrElse
                                    iRight - iLeft > 100 Then
                                        blnOK = False
                                    End If
                                    If blnOK Then
                                        Dim strNumStr As String
                                        For i2 As Integer = iLeft + 1 To iRight - 1
                                            If blnIsRomanNum Then
                                                strNumStr = lstKanji(i2)
                                            Else
                                                strNumStr = i2.ToString
                                            End If
                                            lstWrd.Add("" & strLeft & "第" & strNumStr & strRest)
                                        Next
                                    End If
                                End If
                            End If
                        End If

                        ' The consumed left item and its delimiter are cut from the front, and 第
                        ' is put back when missing so the last item also carries it. For example,
                        ' 第1、2 leaves 2, which becomes 第2.
                        strSignAll = System.Text.RegularExpressions.Regex.Replace("" & strSignAll, "^" & System.Text.RegularExpressions.Regex.Escape("" & strLeftOne & strDeli), "")
                        If Left(strSignAll, 1) <> "第" Then strSignAll = "第" & strSignAll
                    Else
                        lstWrd.Add("" & strLeft & strSignAll & strRest)
                        Exit Do
                    End If
                Loop
            Else
                lstWrd.Add(strWord)
            End If
            ' c1 is at least 1, since every path above adds to lstWrd.
            Dim c1 As Integer = lstWrd.Count

            Dim lstPrefx As New List(Of KeyValuePair(Of String, String))
            If typ = WORD_TYPE.WithSignOnly Then

                Dim strSIG00 As String = strSign
                Dim lstSign As New List(Of String)()

                Do
                    Dim mcs As System.Text.RegularExpressions.Match
                    Dim strLeftOne As String
                    Dim strDeli As String
                    Dim strRightOne As String

                    ' The sign is split the same way. For a range, GetSignRangeList's first and
                    ' last items are skipped: the left end was just added and the right end is
                    ' added by a later pass.
                    mcs = System.Text.RegularExpressions.Regex.Match("" & strSIG00, "^(?<LEFT>[\dA-Za-z]+(\-[\dA-Za-z]+)*['’]?)(?<DELI>(乃至|[，,、､和的或与至到及～‐－―\-]))(?<RIGHT>[\dA-Za-z]+(\-[\dA-Za-z]+)*['’]?)")
                    If mcs.Success Then
                        strLeftOne = mcs.Groups("LEFT").Value
                        strDeli = mcs.Groups("DELI").Value
                        strRightOne = mcs.Groups("RIGHT").Value
                        lstSign.Add(strLeftOne)

                        If System.Text.RegularExpressions.Regex.IsMatch("" & strDeli, "^(乃至|[～至到])$") Then
                            Dim lstMid = GetSignRangeList(strLeftOne, strRightOne)
                            If lstMid.Count > 1 Then
                                For i2 = 1 To lstMid.Count - 2
                                    If Not lstSign.Contains(lstMid(i2)) Then
                                        lstSign.Add(lstMid(i2))
                                    End If
                                Next
                            End If
                        End If

                        strSIG00 = System.Text.RegularExpressions.Regex.Replace("" & strSIG00, "^" & System.Text.RegularExpressions.Regex.Escape("" & strLeftOne & strDeli), "")
                    Else
                        lstSign.Add(strSIG00)
                        Exit Do
                    End If
                Loop
                ' The loop always adds at least one sign before exiting, so cSign is at least 1.
                Dim cSign As Integer = lstSign.Count

                ' Words and signs are paired by position, and the shorter list repeats its last
                ' item. For words 第一部件, 第二部件 and signs 10, 20, 30, the pairs are (第一部件, 10),
                ' (第二部件, 20), (第二部件, 30). All placeholders were numbered before the scan, so c now
                ' serves only as the loop index.
                Dim c0 As Integer = System.Math.Max(cSign, c1)
                For c = 0 To c0 - 1
                    Dim strSIGNO As String
                    Dim strWORDN As String
                    If c < c1 Then
                        strWORDN = lstWrd(c)
                    Else
                        strWORDN = lstWrd(c1 - 1)
                    End If
                    If c < cSign Then
                        strSIGNO = lstSign(c)
                    Else
                        strSIGNO = lstSign(cSign - 1)
                    End If
                    lstPrefx.Add(New KeyValuePair(Of String, String)(strWORDN, strSIGNO))
                Next
            Else
                ' Other types pair each word with an empty sign.
                lstPrefx = (From s In lstWrd Select New KeyValuePair(Of String, String)(s, "")).ToList
            End If
            ' 五　基本处理は終わり、以降は共有処理

            ' 同一語句に複数の記号がある場合は、サンプリングリストを複数件数に分ける
            For c = 0 To lstPrefx.Count - 1
                Dim strPrefWord As String
                Dim strPrefSign As String
                Dim pair As KeyValuePair(Of String, String) = lstPrefx(c)
                strPrefWord = pair.Key
                strPrefSign = pair.Value
                ' Entries are merged by word and sign. Each gets the full matched text with
                ' strAbove: the prefix in referring mode, the bare sign in sign mode, and empty
                ' for AllWord.
                Dim wrd As SampledWord = lstSampledWord.Find(Function(w) w.Word = strPrefWord AndAlso w.Sign = strPrefSign)
                If wrd Is Nothing Then
                    wrd = New SampledWord(strPrefWord, strPrefSign)
                    lstSampledWord.Add(wrd)
                End If
                wrd.AddOriginalText(New SampledOriginalText(str, strAbove))
            Next

        Next

        ' For non-sign types, a word in which the first strExCluWORD match is followed only by
        ' text that TrimMultiLine reduces to empty is folded into an entry for the text before
        ' that match. Each snippet loses that trailing match, and the longer entry is removed. For
        ' word ABX with X an exception entry, X matches at index 2, RIGHT is empty, and the
        ' snippets go to AB.
        If typ <> WORD_TYPE.WithSignOnly AndAlso strExCluWORD <> "" Then

            If lstRefer Is Nothing Then
                lstRefer = New List(Of SampledWord)
                lstRefer.AddRange(lstSampledWord)
            End If
            Dim blMaeru = New List(Of SampledWord)
            blMaeru.AddRange(lstSampledWord)
            ' lstBirth is a separate list, so removing entries from lstSampledWord inside the loop
            ' does not disturb the iteration.
            Dim lstBirth = lstSampledWord.Where(Function(w) System.Text.RegularExpressions.Regex.IsMatch("" & w.Word, strExCluWORD)).ToList
            For Each sm In lstBirth
                Dim strWordLefts As String
                Dim mRight As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match("" & sm.Word, strExCluWORD & "(?<RIGHT>[\s\S]*)$")
                Dim blnRights = clsUtil_CW.TrimMultiLine("" & mRight.Groups("RIGHT").Value) = ""
                strWordLefts = Left(sm.Word, mRight.Index)
                If blnRights AndAlso strWordLefts <> "" Then
                    Dim vrSampleWord As SampledWord
                    vrSampleWord = lstSampledWord.Find(Function(w) w.Word = strWordLefts)
                    If vrSampleWord Is Nothing Then
                        vrSampleWord = New SampledWord(strWordLefts, "")
                        lstSampledWord.Add(vrSampleWord)
                    End If

                    For Each sot As SampledOriginalText In sm.OriginalTextList
                        Dim strWorkr As String
                        strWorkr = System.Text.RegularExpressions.Regex.Replace("" & sot.Text, System.Text.RegularExpressions.Regex.Escape(mRight.Value) & "$", "")
                        vrSampleWord.AddOriginalText(New SampledOriginalText(strWorkr, sot.TypeWord))
                    Next
                    lstSampledWord.Remove(sm)
                End If
            Next sm
        End If

        Return lstSampledWord

    End Function

End Class

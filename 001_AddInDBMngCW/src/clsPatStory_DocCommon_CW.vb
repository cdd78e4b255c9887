' Shared helpers that normalize document text and pull candidate term lists out of it. PrepareText
' reshapes line breaks and spacing around 【…】 item headings. GetCompoundNameList,
' GetTypeEtcNameList and GetWordWithHyphen scan text with regular expressions and return each
' distinct match once, in order of first appearance. The compound and hyphen scanners build
' alternation patterns from the exclusion table in a ClaimWordsInfo and use them to trim phrases
' off the start or end of each match. Lookup lists, tables and patterns live in shared fields that
' are filled on first access and then reused by every caller.
Partial Public Class clsPatStory_DocCommon_CW

    ''' <summary>
    ''' Matches a run of digits or kanji numerals one through ten, followed by any mix of half- or
    ''' full-width letters, digits, dots, parentheses and dash variants.
    ''' </summary>
    Public Const IMAGE_NO_ALLOW_PATTERN2 As String = "[\d一二三四五六七八九十]+[A-Za-zＡ-Ｚａ-ｚ\d\.\(（\)）\-‐－―ーｰ]*"

    ''' <summary>
    ''' Character class holding the ASCII hyphen plus several full-width dash and long-mark
    ''' variants; IMAGE_NO_RECOMMEND_HYPHEN is the plain ASCII hyphen.
    ''' </summary>
    Public Const IMAGE_NO_HYPHEN_PATTERN As String = "[\-‐－―ーｰ]"
    Public Const IMAGE_NO_RECOMMEND_HYPHEN As String = "-"

    ''' <summary>
    ''' Delimiters are long mixed full-width marker sequences, so they are unlikely to collide with
    ''' ordinary document text when values are joined with them.
    ''' </summary>
    Public Const DOC_TITLE_DELIMITER As String = "＆＆％DOCTITLEDELIMITER＆＃＃"

    Public Const DOC_ITEM_DELIMITER As String = "＃＃＠DOCITEMDELIMITER＠＆＆"
    Public Const ITEM_ID_DELIMITER As String = "＠＠＃ITEMIDDELIMITER＃％％"
    Public Const ITEM_NAME_DELIMITER As String = "＆＆＠ITEMNAMEDELIMITER＠＃＃"
    Public Const ITEM_NO_DELIMITER As String = "％％＆ITEMNODELIMITER＃＠＠"

    Private Const NEW_LINE As String = "{{NL}}"

    Private Const ITEM_NO_GROUP As String = "NO_GROUP"
    ''' <summary>
    ''' The named group NO_GROUP captures a run of digits, so the number of a match can be read
    ''' through Groups(ITEM_NO_GROUP).
    ''' </summary>
    Private Const ITEM_NO_PATTERN As String = "(?<" & ITEM_NO_GROUP & ">\d+)"
    Private Const DOC_KEY_SPECIFICATION_WITHOUT_FIGINFO As String = "SPECIFICATION_WITHOUT_FIGINFO"
    Private Const DOC_KEY_SPECIFICATION_ONLY_FIGINFO As String = "SPECIFICATION_ONLY_FIGINFO"

    ''' <summary>
    ''' PrepareText masks ideographic spaces with this token while its whitespace-based steps run.
    ''' </summary>
    Private Const WIDE_SPACE_ESCAPE As String = "{{WS}}"

    Private Const WORD_ESCAPE_START As String = "{{"
    Private Const WORD_ESCAPE_END As String = "}}"

    ''' <summary>
    ''' One 【…】 item heading whose inside contains no other lenticular bracket, so adjacent headings
    ''' match separately.
    ''' </summary>
    Private Const ITEM_PATTERN As String = "【[^【】]*】"

    ''' <summary>
    ''' Tables come in pairs, _T and _J, and DocNameHash and ItemNameHash pick one by the
    ''' blnIsTokkyo flag.
    ''' </summary>
    Private Shared m_htDocName_T As Hashtable = Nothing
    Private Shared m_htItemName_T As Hashtable = Nothing
    Private Shared m_htDocName_J As Hashtable = Nothing
    Private Shared m_htItemName_J As Hashtable = Nothing
    ''' <summary>
    ''' While this is True, DocNameHash and ItemNameHash call GetDocItemNameHash before returning a
    ''' table.
    ''' </summary>
    Private Shared m_blnEmptyDocItemNameHash As Boolean = True

    Private Shared m_strUnMatchJisCharPtn As String = Nothing
    Private Shared m_lstTokuJitsuKeyWord As List(Of KeyValuePair(Of String, String)) = Nothing

    ''' <summary>
    ''' Built on first read and then returned as the same list instance; it holds four pairs, each
    ''' mapping a utility-model phrase (key) to its patent counterpart (value).
    ''' </summary>
    Public Shared ReadOnly Property TokujitsuKeyWordList() As List(Of KeyValuePair(Of String, String))
        Get
            If m_lstTokuJitsuKeyWord Is Nothing Then
                m_lstTokuJitsuKeyWord = New List(Of KeyValuePair(Of String, String))
                m_lstTokuJitsuKeyWord.Add(New KeyValuePair(Of String, String)("实用新型", "发明"))
                m_lstTokuJitsuKeyWord.Add(New KeyValuePair(Of String, String)("实用新型权利要求书", "专利权利要求书"))
                m_lstTokuJitsuKeyWord.Add(New KeyValuePair(Of String, String)("实用新型申请书", "专利申请书"))
                m_lstTokuJitsuKeyWord.Add(New KeyValuePair(Of String, String)("实用新型登录", "专利"))
            End If
            Return m_lstTokuJitsuKeyWord
        End Get
    End Property

    Private Shared ReadOnly Property UnMatchJisCharPattern() As String
        Get
            ' Nothing means "not loaded yet"; a missing resource is cached as an empty string, so
            ' the lookup is not repeated and callers receive no pattern.
            If m_strUnMatchJisCharPtn Is Nothing Then
                m_strUnMatchJisCharPtn = My.Resources.ResourceManager.GetString("jis_x_0208")
                If m_strUnMatchJisCharPtn Is Nothing Then
                    m_strUnMatchJisCharPtn = ""
                Else
                    ' Wrapping the resource text in [^...] gives a class that matches any single
                    ' character not listed in the resource.
                    m_strUnMatchJisCharPtn = "[^" & m_strUnMatchJisCharPtn & "]"
                End If
            End If
            Return m_strUnMatchJisCharPtn
        End Get
    End Property


#Region " 置換 "

    Private Shared ReadOnly Property DocNameHash(ByVal blnIsTokkyo As Boolean) As Hashtable
        Get
            ' GetDocItemNameHash runs while the flag is still True, so loading happens before
            ' either table is returned.
            If m_blnEmptyDocItemNameHash Then
                GetDocItemNameHash()
            End If
            If blnIsTokkyo Then
                Return m_htDocName_T
            Else
                Return m_htDocName_J
            End If
        End Get
    End Property

    Private Shared ReadOnly Property ItemNameHash(ByVal blnIsTokkyo As Boolean) As Hashtable
        Get
            If m_blnEmptyDocItemNameHash Then
                GetDocItemNameHash()
            End If
            If blnIsTokkyo Then
                Return m_htItemName_T
            Else
                Return m_htItemName_J
            End If
        End Get
    End Property

    ''' <summary>
    ''' テキストの調整処理(Table、名称番号処理（識別記号は変換しない）など)
    ''' </summary>
    Public Shared Function PrepareText(ByVal strText As String, ByVal blnStartWideSpace As Boolean) As String

        ' The order matters: table and number preparation, removal of form headings, trimming,
        ' then line and space normalization. The start-of-line cleanup matches \s, which includes
        ' LF, so runs of blank lines also collapse to a single LF. The result is never Nothing,
        ' because every regex input and the return value are prefixed with an empty string.
        Dim strRet As String = strText

        strRet = PrepareTableEtcNoOnText(strRet)

        ' Each NAME in m_dtFormName is removed only as a whole 【NAME】 heading; a bare occurrence
        ' of the name stays.
        For ii As Integer = 0 To m_dtFormName.Rows.Count - 1
            strRet = Replace(strRet, "【" & m_dtFormName.Rows(ii)("NAME") & "】", "")
        Next

        ' 複数行のtrim (改行と半角、全角スペース)
        strRet = clsUtil_CW.TrimMultiLine(strRet)

        ' 改行の後または文頭の全角/半角スペースを削除
        strRet = System.Text.RegularExpressions.Regex.Replace("" & strRet, "(^|\n)(\s|" & _
            System.Text.RegularExpressions.Regex.Escape(ChrW(12288)) & ")+", "$1")
        ' 全角スペース
        strRet = System.Text.RegularExpressions.Regex.Replace("" & strRet, System.Text.RegularExpressions.Regex.Escape(ChrW(12288)) & "+", WIDE_SPACE_ESCAPE)
        ' アイテム名改行
        strRet = System.Text.RegularExpressions.Regex.Replace("" & strRet, "[\r\n]*【", vbLf & "【")
        ' Together with the previous replacement, every 【 starts a line and every 】 ends one.
        ' Surrounding CR/LF runs collapse to one LF, so "A\r\n\r\n【X】\r\nB" becomes "A\n【X】\nB".
        ' Ideographic spaces were masked as {{WS}} before this point because .NET's \s also
        ' matches U+3000, and the \s-based steps below must not consume them.
        strRet = System.Text.RegularExpressions.Regex.Replace("" & strRet, "】[\r\n]*", "】" & vbLf)
        ' 内容部自体の改行も念のために処理
        strRet = System.Text.RegularExpressions.Regex.Replace("" & strRet, "\n+$", "")
        ' An LF run before a final </sup> or </sub> is dropped, along with any whitespace after
        ' the tag, so the tag closes the text. Without Multiline, $ here means the end of the
        ' string.
        strRet = System.Text.RegularExpressions.Regex.Replace("" & strRet, "\n+" & System.Text.RegularExpressions.Regex.Escape("</sup>") & "\s*$", "</sup>")
        strRet = System.Text.RegularExpressions.Regex.Replace("" & strRet, "\n+" & System.Text.RegularExpressions.Regex.Escape("</sub>") & "\s*$", "</sub>")

        ' Removes a leading LF, such as the one just inserted before a heading at the very start.
        strRet = System.Text.RegularExpressions.Regex.Replace("" & strRet, "^\n+", "")

        ' Masked ideographic spaces are restored only after all the \s-based steps have run.
        strRet = Replace(strRet, WIDE_SPACE_ESCAPE, ChrW(12288))

        ' Strips whitespace, now including ideographic spaces, only when it sits directly before a
        ' leading 【.
        strRet = System.Text.RegularExpressions.Regex.Replace("" & strRet, "^(\s|" & _
            System.Text.RegularExpressions.Regex.Escape(ChrW(12288)) & ")+" & _
            System.Text.RegularExpressions.Regex.Escape("【"), "【")
        Return "" & strRet
    End Function

#End Region

#Region "複合語"

    ''' <summary>
    ''' Scans the text left to right for compound names. These are locants or prefixes (digits with
    ''' optional H, sec, tert, single letters or Greek letters) joined by a dash to a katakana/kanji
    ''' body, or bodies carrying a parenthesized katakana part. blnAllowLastBracket adds a third
    ''' alternative, a katakana/kanji word followed by parenthesized letter codes, and keeps such
    ''' trailing codes on results.
    ''' </summary>
    Public Shared Function GetCompoundNameList(strText As String, objCWInfo As clsPatStory_Common_CW_BL.ClaimWordsInfo, Optional blnAllowLastBracket As Boolean = True) As List(Of String)

        Dim strItemInputText As String = ""
        Dim lstRet As New List(Of String)

        Dim hashBracketPtn As New Dictionary(Of String, String)
        Dim hashBracketIndex As New Dictionary(Of String, List(Of Integer))

        Dim strWord As String = strText
        Dim strPattern2 As String
        If blnAllowLastBracket Then
            strPattern2 = "((\p{IsKatakana}+([\(（][\p{IsKatakana}\p{IsCJKUnifiedIdeographs}]+[\)）])?([\-‐－―ー])?)?([\(（\[［\{｛〔]?([\p{IsKatakana}\p{IsCJKUnifiedIdeographs}]+[\-‐－―ー])?(\d+([HＨ])?|[sｓ][eｅ][cｃ]|[tｔ][eｅ][rｒ][tｔ]|[oｏmｍpｐnｎNＮRＲSＳtｔα-ω])['’′]*(([\-‐－―=＝,，\.．;；]|#@#@[、､]#@#@)(\d+([HＨ])?|[oｏmｍpｐnｎNＮRＲSＳtｔα-ω])['’′]*)*[\)）]?[\-‐－―ー](([sｓ][eｅ][cｃ]|[tｔ][eｅ][rｒ][tｔ])[\-‐－―ー]|#@#@[、､]#@#@|[\p{IsKatakana}\p{IsCJKUnifiedIdeographs}\dA-Za-zＡ-Ｚａ-ｚα-ω\-‐－―=＝,，\.．;；'’′\(（\[［\{｛〔\)）\]］\}｝〕])+([\p{IsKatakana}\p{IsCJKUnifiedIdeographs}\)）\]］\}｝〕]|[\-‐－―ー]\d+['’′]*)|[\p{IsKatakana}\p{IsCJKUnifiedIdeographs}]*" &
                "[\(（]\p{IsKatakana}+[\)）][\p{IsKatakana}\p{IsCJKUnifiedIdeographs}]+([\(（][A-Za-zＡ-Ｚａ-ｚ][\dA-Za-zＡ-Ｚａ-ｚα-ω\-‐－―=＝]*[\)）])*)|[\p{IsKatakana}\p{IsCJKUnifiedIdeographs}]+" &
                "([\(（][A-Za-zＡ-Ｚａ-ｚ][\dA-Za-zＡ-Ｚａ-ｚα-ω\-‐－―=＝]*[\)）])+)"
        Else
            strPattern2 = "(\p{IsKatakana}+([\(（][\p{IsKatakana}\p{IsCJKUnifiedIdeographs}]+[\)）])?([\-‐－―ー])?)?([\(（\[［\{｛〔]?([\p{IsKatakana}\p{IsCJKUnifiedIdeographs}]+[\-‐－―ー])?(\d+([HＨ])?|[sｓ][eｅ][cｃ]|[tｔ][eｅ][rｒ][tｔ]|[oｏmｍpｐnｎNＮRＲSＳtｔα-ω])['’′]*(([\-‐－―=＝,，\.．;；]|#@#@[、､]#@#@)(\d+([HＨ])?|[oｏmｍpｐnｎNＮRＲSＳtｔα-ω])['’′]*)*[\)）]?[\-‐－―ー](([sｓ][eｅ][cｃ]|[tｔ][eｅ][rｒ][tｔ])[\-‐－―ー]|#@#@[、､]#@#@|[\p{IsKatakana}\p{IsCJKUnifiedIdeographs}\dA-Za-zＡ-Ｚａ-ｚα-ω\-‐－―=＝,，\.．;；'’′\(（\[［\{｛〔\)）\]］\}｝〕])+([\p{IsKatakana}\p{IsCJKUnifiedIdeographs}\)）\]］\}｝〕]|[\-‐－―ー]\d+['’′]*)|[\p{IsKatakana}\p{IsCJKUnifiedIdeographs}]*" &
                "[\(（]\p{IsKatakana}+[\)）][\p{IsKatakana}\p{IsCJKUnifiedIdeographs}]+([\(（][A-Za-zＡ-Ｚａ-ｚ][\dA-Za-zＡ-Ｚａ-ｚα-ω\-‐－―=＝]*[\)）])*)"
        End If

        ' Anchored copy used to test whether a trimmed candidate is still a complete compound on
        ' its own.
        Dim strPattern2_Only As String = "^" & strPattern2 & "$"

        ' Maps each full-width closing bracket to its opener; the opener values also key
        ' hashBracketIndex for the balance check.
        hashBracketPtn.Add("）", "（")
        hashBracketPtn.Add("］", "［")
        hashBracketPtn.Add("｝", "｛")
        hashBracketPtn.Add("〕", "〔")

        ' Exclusion keys come from rows with SHOUJI_KIGOU not "0", MATCH_FLAG "0" and a key ending
        ' in ①. They are sorted longest byte length first, so the alternation tries longer keys
        ' before their prefixes. The resulting group is stripped from the end of each result and
        ' stays empty when no row qualifies.
        Dim lstExceptBegin As List(Of String) = (From row As DataRow In objCWInfo.dtExcept.Rows
            Where row("SHOUJI_KIGOU") <> "0" AndAlso row("MATCH_FLAG") = "0" AndAlso row("EXCEPT_KEY").ToString.EndsWith("①")
            Order By clsUtil_CW.LenB(row("EXCEPT_KEY")) Descending
            Select CStr(row("EXCEPT_KEY"))).ToList

        For Each strExcept As String In lstExceptBegin
            If strExcept = "" Then
                Continue For
            End If
            If strItemInputText <> "" Then
                strItemInputText &= "|"
            End If
            strItemInputText &= strExcept
        Next
        If strItemInputText <> "" Then
            strItemInputText = "(" & strItemInputText & ")"
        End If

        ' Same filter but with MATCH_FLAG not "0"; this group is stripped from the start of each
        ' result.
        Dim lstExceptEnd As List(Of String) = (From row As DataRow In objCWInfo.dtExcept.Rows
            Where row("SHOUJI_KIGOU") <> "0" AndAlso row("MATCH_FLAG") <> "0" AndAlso row("EXCEPT_KEY").ToString.EndsWith("①")
            Order By clsUtil_CW.LenB(row("EXCEPT_KEY")) Descending
            Select CStr(row("EXCEPT_KEY"))).ToList

        Dim strItemFinishText As String = ""
        For Each strExcept As String In lstExceptEnd
            If strExcept = "" Then
                Continue For
            End If
            If strItemFinishText <> "" Then
                strItemFinishText &= "|"
            End If
            strItemFinishText &= strExcept
        Next
        If strItemFinishText <> "" Then
            strItemFinishText = "(" & strItemFinishText & ")"
        End If

        Dim strBracketPtn As String
        Dim strMatch As String
        Dim strWordBefore As String
        Dim iPt As Integer

        ' Half-width spaces are removed and middle dots become ideographic spaces. U+3000 is
        ' outside every class in the compound pattern, so it acts as a hard break between
        ' candidates.
        strWord = Replace(strWord, " ", "", 1, -1, CompareMethod.Text)
        strWord = Replace(strWord, "・", ChrW(12288))
        strWord = Replace(strWord, "以及", "以及")

        ' Quantities become an ideographic space so their digits are not read as locants: an
        ' optional approximation mark, a number with optional decimals, and a mass, mole, parts or
        ' percent unit. This first form is replaced only when katakana does not follow, and the
        ' AFTER group puts back the following character.
        strWord = System.Text.RegularExpressions.Regex.Replace("" & strWord, "约?\d+([\.．]\d+)?(千|毫|微)?(麻尔|克)(?<AFTER>[^\p{IsKatakana}]|$)", ChrW(12288) & "${AFTER}")
        strWord = System.Text.RegularExpressions.Regex.Replace("" & strWord, "约?\d+([\.．]\d+)?([kｋmｍμ]?([gｇ]|[mｍ][oｏ][lｌ]))", ChrW(12288))
        strWord = System.Text.RegularExpressions.Regex.Replace("" & strWord, "约?\d+([\.．]\d+)?((质量|重量)(部|[%％])|[wｗ][tｔ][%％])", ChrW(12288))
        ' A 、 or ､ right after a locant is wrapped in #@#@ markers, so "1、2-" becomes
        ' "1#@#@、#@#@2-". The pattern then accepts it as a locant separator while other commas
        ' still split words; the markers are removed before a name is stored.
        strWord = System.Text.RegularExpressions.Regex.Replace("" & strWord, "(?<KEY>(\d+([HＨ])?|[oｏmｍpｐnｎNＮRＲSＳtｔα-ω])(['’′])*)(?<COMMA>[、､])", _
            "${KEY}#@#@${COMMA}#@#@")

        While True
            Dim strCompound As String = ""
            ' Each pass takes only the first candidate in what remains of strWord; the end of the
            ' loop cuts strWord past the consumed text.
            Dim match_Pattern2 As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match("" & strWord, strPattern2)
            If Not match_Pattern2.Success Then
                Exit While
            End If
            strWordBefore = match_Pattern2.Value
            strBracketPtn = strWordBefore
            iPt = match_Pattern2.Index
            ' Mid is 1-based, so Mid(strWord, iPt, 1) is the character just before the 0-based
            ' match index. If it is a letter, digit or Greek letter, the match is the tail of a
            ' longer token: it is consumed together with that character and nothing is recorded.
            If iPt > 0 Then
                Dim strBeforeChar As String = Mid(strWord, iPt, 1)
                If System.Text.RegularExpressions.Regex.IsMatch("" & strBeforeChar, "^[\dA-Za-zＡ-Ｚａ-ｚα-ω]$") Then
                    strCompound = strBeforeChar & strBracketPtn
                End If
            End If

            If strCompound = "" Then
                strMatch = strWordBefore
                ' Bracket groups containing a period or semicolon are blanked with the same number
                ' of ideographic spaces. Indexes therefore still line up with strBracketPtn, while
                ' the next search ignores that punctuation.
                Dim matches_ptnha As System.Text.RegularExpressions.MatchCollection = System.Text.RegularExpressions.Regex.Matches("" & strWordBefore, "[\(（\[［\{｛〔][\dA-Za-zＡ-Ｚａ-ｚα-ω\-‐－―ー,，\.．;；'’′]+[\)）\]］\}｝〕]")
                For Each match_ptnha As System.Text.RegularExpressions.Match In matches_ptnha
                    Dim match_ptnha_value As String = match_ptnha.Value
                    If System.Text.RegularExpressions.Regex.IsMatch("" & match_ptnha_value, "[\.．;；]") Then
                        strMatch = Replace(strMatch, match_ptnha_value, clsUtil_CW.RepeatString(ChrW(12288), match_ptnha_value.Length))
                    End If
                Next

                ' The lazy search cannot cross a closing bracket, so it first succeeds just after
                ' the last closer before the first remaining period or semicolon. The candidate is
                ' cut there, so "X(A)Y.Z" becomes "X(A)". With no closer before it, the cut leaves
                ' an empty string, which then fails the full-pattern test.
                Dim match_ptnhb As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match("" & strMatch, "[^\)）\]］\}｝〕]*?[\.．;；]")
                If match_ptnhb.Success Then
                    strBracketPtn = Left(strBracketPtn, match_ptnhb.Index)
                End If

                ' Trailing parenthesized groups are checked right to left. Each group whose
                ' content is neither a letter-led code nor contains katakana moves the cut to its
                ' start, so the cut lands at the leftmost such group. "ブタン(1)(A)" becomes "ブタン",
                ' while "ブタン(A)(1)" becomes "ブタン(A)".
                Dim match_ptn_end As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match("" & strBracketPtn, "([\(（][^\)）]*[\)）])+$")
                If match_ptn_end.Success Then
                    iPt = strBracketPtn.Length
                    Dim strEndKakko As String = match_ptn_end.Value
                    Dim matches_end As System.Text.RegularExpressions.MatchCollection = System.Text.RegularExpressions.Regex.Matches("" & strEndKakko, "[\(（](?<WORD>[^\)）]*)[\)）]", System.Text.RegularExpressions.RegexOptions.RightToLeft)
                    For Each match_end As System.Text.RegularExpressions.Match In matches_end
                        Dim match_end_value_ptn As String = match_end.Groups("WORD").Value
                        If Not System.Text.RegularExpressions.Regex.IsMatch("" & match_end_value_ptn, "(^[A-Za-zＡ-Ｚａ-ｚ][\dA-Za-zＡ-Ｚａ-ｚα-ω\-‐－―=＝]*$|\p{IsKatakana})") Then
                            iPt = match_ptn_end.Index + match_end.Index
                        End If
                    Next
                    strBracketPtn = Left(strBracketPtn, iPt)
                End If
                ' An opening bracket left unclosed at the end is dropped together with everything
                ' after it.
                strBracketPtn = System.Text.RegularExpressions.Regex.Replace("" & strBracketPtn, "[\(（\[［\{｛〔][^\)）\]］\}｝〕]*$", "")

                ' 中鍵括弧内部から識別記号探しの準備
                hashBracketIndex.Clear()
                ' Each opener kind gets a stack of indexes: openers push their position and
                ' closers pop the stack of their own kind, so each kind of bracket is balanced
                ' independently.
                For Each strBracket As String In hashBracketPtn.Values
                    hashBracketIndex.Add(strBracket, New List(Of Integer))
                Next
                Dim strMidBCBracket As String = "[\(（\[［\{｛〔\)）\]］\}｝〕]"
                Dim matches_bracket As System.Text.RegularExpressions.MatchCollection = System.Text.RegularExpressions.Regex.Matches("" & strBracketPtn, strMidBCBracket)
                Dim blnLastBracket As Boolean = False
                For Each match_bracket As System.Text.RegularExpressions.Match In matches_bracket
                    ' Lookups use the converted character, so each bracket must convert to one of
                    ' the four full-width forms that key these dictionaries.
                    Dim strKakko As String = clsUtil_CW.ConvWideChar(match_bracket.Value)
                    If hashBracketPtn.ContainsKey(strKakko) Then
                        strKakko = hashBracketPtn(strKakko)
                        Dim lsti As List(Of Integer) = hashBracketIndex(strKakko)
                        If lsti.Count > 0 Then
                            ' If the closer pops the only entry, an opener at index 0, and sits at
                            ' the last index, the whole candidate is wrapped in one bracket pair;
                            ' blnLastBracket strips that pair later.
                            If lsti.Count = 1 AndAlso lsti(0) = 0 AndAlso match_bracket.Index = (strBracketPtn.Length - 1) Then
                                blnLastBracket = True
                            End If
                            lsti.RemoveAt(lsti.Count - 1)
                        Else
                            ' A closer with no open partner ends the candidate just before it.
                            strBracketPtn = Left(strBracketPtn, match_bracket.Index)
                            Exit For
                        End If
                    Else
                        hashBracketIndex(strKakko).Add(match_bracket.Index)
                    End If
                Next

                ' 識別記号(①、②、１、２)を探す
                Dim lstKeyA As List(Of KeyValuePair(Of String, Integer)) = (From kvp As KeyValuePair(Of String, List(Of Integer)) In hashBracketIndex Where kvp.Value.Count > 0 Order By kvp.Value(0) Select New KeyValuePair(Of String, Integer)(kvp.Key, kvp.Value(0))).ToList
                If lstKeyA.Count > 0 Then
                    blnLastBracket = False
                    Dim i_key As Integer = lstKeyA(0).Value
                    If i_key = 0 Then
                        strBracketPtn = Mid(strBracketPtn, 2)
                    Else
                        strBracketPtn = Left(strBracketPtn, i_key)
                    End If
                End If

                ' Only a trimmed candidate that still matches the whole pattern is recorded.
                ' strCompound keeps the marker form so the consumption step can find it in
                ' strWord.
                If System.Text.RegularExpressions.Regex.IsMatch("" & strBracketPtn, strPattern2_Only) Then
                    strCompound = strBracketPtn
                    strBracketPtn = Replace(strBracketPtn, "#@#@", "")
                    strBracketPtn = Replace(strBracketPtn, "#@#@", "")

                    ' 最後ののカッコを削除
                    If blnLastBracket Then
                        ' Removes the first and last characters, which form the enclosing bracket
                        ' pair.
                        strBracketPtn = Mid(strBracketPtn, 2, strBracketPtn.Length - 2)
                    End If
                    ' 括弧にアルファベットが入っていたらでは既存できない
                    If Not blnAllowLastBracket Then
                        strBracketPtn = System.Text.RegularExpressions.Regex.Replace("" & strBracketPtn, "([\(（][A-Za-zＡ-Ｚａ-ｚ][\dA-Za-zＡ-Ｚａ-ｚα-ω\-‐－―=＝]*[\)）])+$", "")
                    End If

                    ' strItemInputText is applied as a suffix here, so a trailing exclusion key is
                    ' removed.
                    If strItemInputText <> "" Then
                        strBracketPtn = System.Text.RegularExpressions.Regex.Replace("" & strBracketPtn, strItemInputText & "$", "")
                    End If

                    ' Empty and repeated names are skipped. When strItemFinishText is set, a
                    ' leading exclusion key is removed and the shortened name is kept only if it
                    ' still matches the whole pattern. A name without such a prefix is kept
                    ' unchanged.
                    If strBracketPtn <> "" AndAlso Not lstRet.Contains(strBracketPtn) Then
                        '先頭の語句削除
                        If strItemFinishText = "" Then
                            lstRet.Add(strBracketPtn)
                        Else
                            Dim strRaw As String = strBracketPtn
                            strBracketPtn = System.Text.RegularExpressions.Regex.Replace("" & strBracketPtn, "^" & strItemFinishText, "")
                            If strBracketPtn = strRaw OrElse System.Text.RegularExpressions.Regex.IsMatch("" & strBracketPtn, strPattern2_Only) Then
                                lstRet.Add(strBracketPtn)
                            End If
                        End If
                    End If
                Else
                    ' A candidate that fails after trimming is consumed whole, so the next pass
                    ' starts beyond it.
                    strCompound = strWordBefore
                End If
            End If

            ' Deletes everything up to and including the first occurrence of strCompound. The
            ' value is escaped because it can hold regex metacharacters such as brackets and dots.
            strWord = System.Text.RegularExpressions.Regex.Replace("" & strWord, "^[\s\S]*?" & System.Text.RegularExpressions.Regex.Escape(strCompound), "")
        End While

        Return lstRet
    End Function

#End Region

    ''' <summary>
    ''' Collects each run of ASCII or full-width letters, digits, Greek letters and dashes that is
    ''' directly followed by one of three suffix kanji, keeping each once. Spaces are removed first
    ''' and middle dots become ideographic spaces, so they split runs.
    ''' </summary>
    Public Shared Function GetTypeEtcNameList(strText As String) As List(Of String)
        Dim lstRet As New List(Of String)

        Dim strWord As String = strText
        strWord = Replace(strWord, " ", "", 1, -1, CompareMethod.Text)
        strWord = Replace(strWord, "・", ChrW(12288))
        Dim matches As System.Text.RegularExpressions.MatchCollection = System.Text.RegularExpressions.Regex.Matches("" & strWord, "[\dA-Za-zＡ-Ｚａ-ｚα-ω\-‐－―ー]+(型|形|系)")
        For Each match As System.Text.RegularExpressions.Match In matches
            Dim strVal As String = match.Value
            If Not lstRet.Contains(strVal) Then
                lstRet.Add(strVal)
            End If
        Next
        Return lstRet
    End Function

    ''' <summary>
    ''' Collects katakana/kanji words joined by one dash, then trims exclusion keys. Here the
    ''' MATCH_FLAG "0" keys are stripped from the start and the other keys from the end. A match
    ''' that trimming reduces to an empty string is still added once.
    ''' </summary>
    Public Shared Function GetWordWithHyphen(strText As String, objCWInfo As clsPatStory_Common_CW_BL.ClaimWordsInfo) As List(Of String)
        Dim lstRet As New List(Of String)

        Dim strWord As String = strText
        Dim strRemoveBegin As String = ""
        Dim strItemFinishText As String = ""


        strWord = Replace(strWord, " ", "", 1, -1, CompareMethod.Text)
        strWord = Replace(strWord, "・", ChrW(12288))

        Dim lstExceptBegin As List(Of String) = (From row As DataRow In objCWInfo.dtExcept.Rows
            Where row("SHOUJI_KIGOU") <> "0" AndAlso row("MATCH_FLAG") = "0" AndAlso row("EXCEPT_KEY").ToString.EndsWith("①")
            Order By clsUtil_CW.LenB(row("EXCEPT_KEY")) Descending
            Select CStr(row("EXCEPT_KEY"))).ToList

        Dim lstExceptEnd As List(Of String) = (From row As DataRow In objCWInfo.dtExcept.Rows
            Where row("SHOUJI_KIGOU") <> "0" AndAlso row("MATCH_FLAG") <> "0" AndAlso row("EXCEPT_KEY").ToString.EndsWith("①")
            Order By clsUtil_CW.LenB(row("EXCEPT_KEY")) Descending
            Select CStr(row("EXCEPT_KEY"))).ToList

        For Each strExcept As String In lstExceptBegin
            If strExcept = "" Then
                Continue For
            End If
            If strRemoveBegin <> "" Then
                strRemoveBegin &= "|"
            End If
            strRemoveBegin &= strExcept
        Next
        If strRemoveBegin <> "" Then
            strRemoveBegin = "(" & strRemoveBegin & ")"
        End If

        For Each strExcept As String In lstExceptEnd
            If strExcept = "" Then
                Continue For
            End If
            If strItemFinishText <> "" Then
                strItemFinishText &= "|"
            End If
            strItemFinishText &= strExcept
        Next
        If strItemFinishText <> "" Then
            strItemFinishText = "(" & strItemFinishText & ")"
        End If

        ' The dash class leaves out ー, which counts as katakana here. Matches do not overlap, so
        ' in "甲-乙-丙" only "甲-乙" is found.
        Dim matches As System.Text.RegularExpressions.MatchCollection = System.Text.RegularExpressions.Regex.Matches("" & strWord, "[\p{IsKatakana}\p{IsCJKUnifiedIdeographs}]+[\-‐－―][\p{IsKatakana}\p{IsCJKUnifiedIdeographs}]+")
        For Each match As System.Text.RegularExpressions.Match In matches
            Dim strVal As String = match.Value
            If strRemoveBegin <> "" Then
                strVal = System.Text.RegularExpressions.Regex.Replace("" & strVal, "^" & strRemoveBegin, "")
            End If
            If strItemFinishText <> "" Then
                strVal = System.Text.RegularExpressions.Regex.Replace("" & strVal, strItemFinishText & "$", "")
            End If
            If Not lstRet.Contains(strVal) Then
                lstRet.Add(strVal)
            End If
        Next
        Return lstRet
    End Function

End Class

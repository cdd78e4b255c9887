' Analyses patent document text: it splits claims into words and counts how often each appears in
' the description, tallies sign words and word counts, checks and normalises figure and table
' numbers, strips bracket-only item lines and line breaks, and warns about unsupported bracketed
' items. The shared tables m_dtDocItem and m_dtDocKeyword are read through DataTable.Select filter
' strings built with clsUtil_CW helpers. GetClaimWordsSub builds the description word list once
' and then calls GetClaimWordsInApp three times per claim. RemovUunnecessaryBracketLine relies on
' ReplaceBlacket to hide wanted brackets behind escape markers before it deletes the remaining
' bracket lines, and then restores them.
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Partial Public Class clsPatStory_DocCommon_CW
    ''' <summary>
    ''' 許容入力パターン
    ''' </summary>
    Public Const IMAGE_NO_ALLOW_PATTERN2 As String = "[\d一二三四五六七八九十]+[A-Za-zＡ-Ｚａ-ｚ\d\.\(（\)）\-‐－―ーｰ]*"

    ''' <summary>
    ''' Character class of hyphen-like and dash characters, including the long-vowel marks.
    ''' PrepareImageNoHyphen turns each match into an ASCII "-".
    ''' </summary>
    Public Const IMAGE_NO_HYPHEN_PATTERN As String = "[\-‐－―ーｰ]"

    '長音
    Public Const IMAGE_NO_WARN_HYPHEN_PATTERN As String = "[ーｰ]"

    ''' <summary>
    ''' Placeholder that RemoveUnnecessaryNewLine uses to protect chosen line breaks while it
    ''' deletes every other LF. If input text already contains this token, it also becomes a line
    ''' break.
    ''' </summary>
    Private Const NEW_LINE As String = "{{NL}}"

    ''' <summary>
    ''' 特許請求の範囲の部分を文字・数値で分解する
    ''' </summary>
    ''' <param name="strID">ID(CLAIM)</param>
    ''' <param name="strText">特許請求の範囲テキスト</param>
    ''' <param name="lstClmInf"></param>
    ''' <param name="lstWord"></param>
    ''' <remarks></remarks>
    Private Shared Sub GetClaimWordsSub(ByVal strID As String, ByVal strText As String, ByVal lstClmInf As List(Of ClaimTextWordInfo), _
                                        ByVal lstWord As List(Of clsPatStory_Common_CW_BL.ClaimWords), ByVal blnGetFlg As Boolean, ByVal oWin As Word.Window, ByVal rbn As rbnCW,
                                        Optional ByVal lstAcceptWord As List(Of String) = Nothing)
        '上付き、下付きが入っている可能性があるので、除外
        Dim strApp As String = ""
        Dim strTextCnv As String
        ' Removes sup and sub opening and closing tags, with or without attributes and in any
        ' case, but keeps their content; for example "H<sub>2</sub>O" becomes "H2O".
        strTextCnv = Regex.Replace(strApp & strText, "</?su[pb](\s+[^>]*)?>", "", RegexOptions.IgnoreCase)

        '3)実施形態の中から文字・数字を分解する'
        Dim ad As TextWordList
        ' The description word list is computed once and reused for every claim. Each claim's own
        ' word list arrives precomputed in ClaimTextWordList.
        ad = GetTextWordList(strTextCnv, True, True, lstAcceptWord, blnGetFlg, oWin, rbn)
        For Each cti As ClaimTextWordInfo In lstClmInf
            Dim no As Integer = cti.ClaimNo
            Dim strClmText As String = cti.ClaimText
            Dim adTgtWord As TextWordList = cti.ClaimTextWordList


            Dim lstWd As List(Of clsPatStory_Common_CW_BL.WordCountInfo)
            Dim lstNmUnt As List(Of clsPatStory_Common_CW_BL.WordCountInfo)
            Dim lstChem As List(Of clsPatStory_Common_CW_BL.WordCountInfo)

            ' Plain words and number-units are compared in whole-match mode (True), while chemical
            ' signs use substring mode. One ClaimWords entry per claim is appended to lstWord, in
            ' lstClmInf order.
            lstWd = GetClaimWordsInApp(adTgtWord.WordCountList, ad.WordCountList, True)
            lstNmUnt = GetClaimWordsInApp(adTgtWord.NumUnitCountList, ad.NumUnitCountList, True)
            lstChem = GetClaimWordsInApp(adTgtWord.ChemSignCountList, ad.ChemSignCountList)

            lstWord.Add(New clsPatStory_Common_CW_BL.ClaimWords(strID, no, strClmText, lstWd, lstNmUnt, lstChem))

        Next

    End Sub

    ''' <summary>
    ''' 実施形態で使用されている語一覧を作成
    ''' </summary>
    ''' <param name="lstClaimWord">請求項の文字・数値解析情報</param>
    ''' <param name="lstRef">参照元一覧</param>
    ''' <param name="blnIsNumUnit">数値単位か否か</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetClaimWordsInApp(ByVal lstClaimWord As List(Of clsPatStory_Common_CW_BL.WordCountInfo), _
                                               ByVal lstRef As List(Of clsPatStory_Common_CW_BL.WordCountInfo), _
                                               Optional ByVal blnIsNumUnit As Boolean = False) As List(Of clsPatStory_Common_CW_BL.WordCountInfo)
        ' The result starts as a copy of every claim word with count 0, in the claim order. Later
        ' steps only replace slots with counted copies, so a Nothing claim list yields an empty
        ' list.
        Dim lstRslt As New List(Of clsPatStory_Common_CW_BL.WordCountInfo)
        If lstClaimWord Is Nothing = False Then
            For Each wc As clsPatStory_Common_CW_BL.WordCountInfo In lstClaimWord
                lstRslt.Add(New clsPatStory_Common_CW_BL.WordCountInfo(wc.Word, 0, wc.OriginalTextList, wc.SuperWord))
            Next

            If lstRef Is Nothing = False Then
                ' Claim words are processed longest first, and matched reference entries are
                ' removed below, so each reference entry is counted for at most one claim word. In
                ' substring mode, with claim words "第一部材" and "部材" and reference counts "第一部材"=3
                ' and "部材"=5, both reference words occur inside "第一部材". That word gets 8 and "部材"
                ' then gets 0.
                Dim lstWord As List(Of clsPatStory_Common_CW_BL.WordCountInfo) = lstClaimWord.OrderByDescending(Function(o) o.Word.Length).ToList
                Dim lstTgt As New List(Of clsPatStory_Common_CW_BL.WordCountInfo)
                ' Works on a copy so that the removals below do not touch the caller's lstRef.
                lstTgt.AddRange(lstRef)
                For Each wc As clsPatStory_Common_CW_BL.WordCountInfo In lstWord
                    Dim strClmWord As String = wc.Word
                    Dim strClmRgx As String = "^" & Regex.Escape(strClmWord) & "$"
                    ' The slot overwritten below is wc's own entry, found by equal Word.
                    Dim idf As Integer = lstRslt.FindIndex(Function(f) f.Word = strClmWord)
                    If idf >= 0 Then
                        ' With blnIsNumUnit the reference word is tested against the claim word
                        ' wrapped in ^ and $, so it must match the whole claim word.
                        ' Otherwise the bare claim word is tested, so any reference word found
                        ' inside it counts. Counts of all matching reference entries are summed.
                        Dim lstCnt As Integer = lstTgt.Where(Function(f) If(blnIsNumUnit, Regex.IsMatch(f.Word, strClmRgx), Regex.IsMatch(strClmWord, Regex.Escape(f.Word)))).Select(Function(s) s.Count).Sum()
                        ' A zero total leaves the claim word at count 0 and removes nothing from
                        ' the pool.
                        If lstCnt > 0 Then
                            'カウントがいた場合は使用済みとする
                            Dim lstRmv As List(Of clsPatStory_Common_CW_BL.WordCountInfo) = lstTgt.FindAll(Function(f) If(blnIsNumUnit, Regex.IsMatch(f.Word, strClmRgx), Regex.IsMatch(strClmWord, Regex.Escape(f.Word))))
                            For Each wd As clsPatStory_Common_CW_BL.WordCountInfo In lstRmv
                                lstTgt.Remove(wd)
                            Next
                            ' Replaces the slot with a new instance that carries the summed count
                            ' and the claim word's original texts.
                            lstRslt.Item(idf) = New clsPatStory_Common_CW_BL.WordCountInfo(wc.Word, lstCnt, wc.OriginalTextList, wc.SuperWord)
                        End If
                    End If
                Next
            End If

        End If

        Return lstRslt

    End Function

    ''' <summary>
    ''' 語句の除外パターンを作成する
    ''' </summary>
    ''' <param name="adr">対象DataRow()</param>
    ''' <param name="typ">取得するEXCEPT_WORD_PTNの種類</param>
    ''' <returns>除外パターン(該当無しの場合は空文字)</returns>
    Private Shared Function GetExceptWordPtn(adr() As DataRow, ByVal typ As clsPatStory_Common_CW_BL.ClaimWordsInfo.EXCEPT_TYPE) As String
        ' Takes EXCEPT_WORD_PTN from every row whose EXCEPT_TYPE equals typ. Each value is escaped
        ' below, so it matches as literal text.
        Dim lstptn As List(Of String) = (From drw As DataRow In adr Where drw("EXCEPT_TYPE") = typ).Select(Function(r) CStr(r("EXCEPT_WORD_PTN"))).ToList
        '対象のWordを重複しないように整理する
        lstptn = lstptn.OrderByDescending(Function(o) o.Length).Distinct.ToList

        Dim ptn As String = ""
        For Each pattern As String In lstptn
            If ptn <> "" Then
                ptn &= "|"
            End If
            ptn &= Regex.Escape("" & pattern)

        Next
        ' Wraps the alternation in a group so callers can anchor it with ^ or $. With no rows the
        ' result stays empty.
        If ptn <> "" Then ptn = "(" & ptn & ")"

        Return ptn
    End Function

    ''' <summary>
    ''' 符号情報作成
    ''' </summary>
    ''' <param name="lst">List(Of SignWord)</param>
    ''' <param name="strWord">符号語</param>
    ''' <param name="strOriginalWord">符号語（原文）</param>
    ''' <param name="strSign">符号</param>
    ''' <param name="strOrgSign">符号（原文）</param>
    Private Shared Sub AddSignWord(ByVal lst As List(Of clsPatStory_Common_CW_BL.SignWord), ByVal strWord As String, ByVal strOriginalWord As String, ByVal strSign As String, ByVal strOrgSign As String)
        ' Trailing whitespace and leading "・" are removed from the word, and leading "・" from the
        ' original word. A word that ends up empty records nothing.
        Dim strTarget As String
        strTarget = strWord
        strTarget = Regex.Replace("" & strTarget, "\s+$", "")
        strTarget = Regex.Replace("" & strTarget, "^・+", "")
        strOriginalWord = Regex.Replace("" & strOriginalWord, "^・+", "")
        Dim sword As clsPatStory_Common_CW_BL.SignWord
        If strTarget <> "" Then
            ' Entries are keyed by the word and sign pair. A new pair gets a new SignWord, and a
            ' repeat pair has its Count raised by 1.
            sword = lst.Find(Function(s) s.Word = strTarget AndAlso s.Sign = strSign)
            If sword Is Nothing Then
                sword = New clsPatStory_Common_CW_BL.SignWord(strTarget, strSign)
                lst.Add(sword)
            Else
                sword.Count += 1
            End If
            ' The original word and sign are recorded for both new and repeated pairs.
            sword.AddOriginalText(strTarget, strOriginalWord, strOrgSign)
        End If
    End Sub
    ''' <summary>
    ''' WORDカウントの追記(存在しなかった場合は追記を行わない)
    ''' </summary>
    ''' <param name="lst"></param>
    ''' <param name="strKey"></param>
    ''' <param name="strOriginalText"></param>
    ''' <returns></returns>
    Private Shared Function AddWordCount(ByVal lst As List(Of clsPatStory_Common_CW_BL.WordCountInfo), _
                                         ByVal strKey As String, Optional ByVal strOriginalText As String = "") As Boolean
        ' Wraps a single original text into a list. An empty text passes Nothing, so for an
        ' existing entry the other overload records the trimmed key itself as the original text.
        Dim lstOriginalText As List(Of String) = Nothing
        If strOriginalText <> "" Then
            lstOriginalText = New List(Of String)
            lstOriginalText.Add(strOriginalText)
        End If
        ' Always allows a new entry and adds a count of 1.
        Return AddWordCount(lst:=lst, strKey:=strKey, intAddCnt:=1, blnAddNew:=True, lstOriginalText:=lstOriginalText)
    End Function


    ''' <summary>
    ''' WORDカウントの追記
    ''' </summary>
    ''' <param name="lst"></param>
    ''' <param name="strKey"></param>
    ''' <param name="intAddCnt">追加カウント</param>
    ''' <param name="blnAddNew">追記するか否か</param>
    ''' <param name="lstOriginalText">原文WORD一覧(全て追記)</param>
    ''' <returns></returns>
    Private Shared Function AddWordCount(ByVal lst As List(Of clsPatStory_Common_CW_BL.WordCountInfo), _
                                         ByVal strKey As String, ByVal intAddCnt As Integer, _
                                         ByVal blnAddNew As Boolean, Optional ByVal lstOriginalText As List(Of String) = Nothing) As Boolean

        ' Strips one trailing bracketed part, in full or half width; "基板（１０）" becomes "基板". A key
        ' that is only a bracketed part, such as "(10)", becomes empty and is rejected below.
        Dim strTargetKey As String = Regex.Replace("" & strKey, "[（\(][^）\)]*[）\)]$", "")

        If strTargetKey = "" Then
            Return False
        End If
        strTargetKey = strTargetKey


        Dim wc As clsPatStory_Common_CW_BL.WordCountInfo
        ' Exact, case-sensitive match on the trimmed word.
        wc = lst.Find(Function(w) w.Word = strTargetKey)

        If wc Is Nothing Then
            ' When blnAddNew is False, unknown words are not added and the function reports False.
            If blnAddNew Then
                lst.Add(New clsPatStory_Common_CW_BL.WordCountInfo(strTargetKey, intAddCnt, lstOriginalText))
            Else
                Return False
            End If
        Else
            ' For an existing entry, intAddCnt is added and each original text is appended unless
            ' it is already listed.
            wc.Count += intAddCnt
            If lstOriginalText Is Nothing Then
                lstOriginalText = New List(Of String)
                lstOriginalText.Add(strTargetKey)
            End If
            For Each w As String In lstOriginalText
                Dim lst2 As List(Of String) = wc.OriginalTextList
                If lst2.Contains(w) = False Then
                    lst2.Add(w)
                End If
            Next
        End If

        Return True

    End Function
    ''' <summary>
    ''' Removes one match of strPrefixPtn at the start and one of strSuffixPtn at the end, then adds
    ''' the word only if it is not already in lstAdd. Both patterns are inserted as raw regex, so
    ''' callers must pass escaped text such as the output of GetExceptWordPtn.
    ''' </summary>
    Private Shared Sub AddAcceptWordList(ByVal strAddWord As String, ByVal lstAdd As List(Of String), ByVal strPrefixPtn As String, ByVal strSuffixPtn As String)
        Dim strWord As String = strAddWord
        If strPrefixPtn <> "" Then
            strWord = Regex.Replace("" & strWord, "^(" & strPrefixPtn & ")", "")
        End If
        If strSuffixPtn <> "" Then
            strWord = Regex.Replace("" & strWord, "(" & strSuffixPtn & ")$", "")
        End If
        If lstAdd.Contains(strWord) = False Then
            lstAdd.Add(strWord)
        End If
    End Sub
    ''' <summary>
    ''' 図面番号の確認
    ''' </summary>
    ''' <param name="strNo"></param>
    ''' <param name="strMsg"></param>
    ''' <param name="strImgTypeName">区分名</param>
    ''' <returns></returns>
    Public Shared Function CheckImageNo(ByRef strNo As String, ByRef strMsg As String, ByVal strImgTypeName As String) As IMAGE_NO_CHECK_LEVEL
        ' Checks run in a fixed order. Errors return at once with strMsg set, while the long-vowel
        ' case returns Warn only after strNo has been normalised.
        Dim ret As IMAGE_NO_CHECK_LEVEL = IMAGE_NO_CHECK_LEVEL.Ok
        strMsg = ""
        ' A bracketed number is unwrapped. The lazy group stops at the first closing bracket, so
        ' "（3A）" becomes "3A" and "(1)(2)" becomes "1". Text that does not match stays as it is.
        Dim m As Match = Regex.Match("" & strNo, "^[\(（]*(?<GRP>[\d\-‐―－ーｰ\.A-Za-zＡ-Ｚａ-ｚα-ω]+?)[\)）]")
        If m.Success Then
            strNo = m.Groups("GRP").Value
        End If

        ' The number must start with a digit. In .NET, \d also matches full-width digits.
        If Regex.IsMatch("" & strNo, "^\d+") = False Then
            strMsg = clsUtil_CW.GetStringFormat("{0}是以数字开始，只能使用英文字母和数字・句号・括号""（）""・ 短线符号。", strImgTypeName)
            Return IMAGE_NO_CHECK_LEVEL.Err

        End If


        ' The whole string must be leading numerals followed only by letters, digits, periods,
        ' brackets and hyphen-like marks; "3A-1" passes and "3A_1" fails.
        Dim ms As Match = Regex.Match("" & strNo, "^[\d一二三四五六七八九十]+[A-Za-zＡ-Ｚａ-ｚ\d\.\(（\)）\-‐－―ーｰ]*$")
        If ms.Success = False Then
            strMsg = clsUtil_CW.GetStringFormat("{0}是以数字开始，只能使用英文字母和数字・句号・括号""（）""・ 短线符号。", strImgTypeName)
            Return IMAGE_NO_CHECK_LEVEL.Err

        End If

        ' A long-vowel mark is accepted with a warning instead of an error. The normalisation
        ' below replaces it, so "3ー1" returns Warn with strNo set to "3-1".
        If Regex.IsMatch("" & strNo, IMAGE_NO_WARN_HYPHEN_PATTERN) = True Then
            strMsg = clsUtil_CW.GetStringFormat("{0}的分支编号中，包含一个长音符号「-」。" & vbCrLf & "（自动变更为短线符号"" - ""。）", strImgTypeName)
            ret = IMAGE_NO_CHECK_LEVEL.Warn
        End If

        strNo = PrepareImageNoHyphen(strNo)

        Return ret
    End Function

    ''' <summary>
    ''' テキスト内の表・化学式・数式・公式の表記を変換する
    '''  - 置き換えを行う
    ''' </summary>
    ''' <param name="strText">対象テキスト</param>
    ''' <returns>変換後テキスト</returns>
    Public Shared Function PrepareTableEtcNoOnText(ByVal strText As String) As String
        Dim strResult As String = strText

        ' Finds 【表…】, 【数…】 and 【公式…】 tokens and captures the text after the key up to 】.
        Dim mc As MatchCollection = Regex.Matches("" & strText, "【(表|数|公式)(?<NO_PTN>[^】]+)】")

        For Each m As Match In mc
            Dim strTkn As String = m.Value
            Dim strPart As String = m.Groups("NO_PTN").Value
            Dim strPartAfter As String = PrepareImageNoHyphen(strPart)
            ' Normalises hyphen-like marks only inside the captured number and replaces every
            ' occurrence of the token in the whole text; "【表1ー2】" becomes "【表1-2】". A token that
            ' appears more than once is simply replaced again with the same result.
            strResult = Replace(strResult, strTkn, Replace(strTkn, strPart, strPartAfter))

        Next

        Return strResult
    End Function

    ''' <summary>
    ''' 図面番号のハイフンの表記を置き換える
    '''  - 置き換えを行う
    ''' </summary>
    ''' <param name="strNo">対象文字列</param>
    ''' <returns>変換後文字列</returns>
    Public Shared Function PrepareImageNoHyphen(ByVal strNo As String) As String

        ' Every hyphen-like character becomes an ASCII "-", whichever bracket or context it sits
        ' in.
        Dim strHyphen As String = Regex.Replace("" & strNo, IMAGE_NO_HYPHEN_PATTERN, "-")

        Return strHyphen
    End Function

    Private Shared Function GetFormID(ByVal strDocID As String, ByVal strParentID As String, ByVal strID As String) As String
        Dim strFormID As String = ""
        ' Returns FORM_ID from the first m_dtDocItem row with this document, parent and ID, or an
        ' empty string if there is none.
        Dim drw() As DataRow = m_dtDocItem.Select("DOC_ID " & clsUtil_CW.ConvSQLChar_WhereEqual(strDocID, False) & " AND PARENT_ID = '" & clsUtil_CW.ConvEscSingleQuot(strParentID) & "' AND ID " & clsUtil_CW.ConvSQLChar_WhereEqual(strID, False))
        If drw.Length > 0 Then
            strFormID = drw(0)("FORM_ID")
        End If

        Return strFormID

    End Function

    ''' <summary>
    ''' ブラケットのみの行を削除する
    ''' </summary>
    ''' <param name="strText">対象テキスト</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function RemovUunnecessaryBracketLine(ByVal strDocID As String, ByVal strID As String, ByVal strText As String) As String
        '対象外にする文字列の一覧
        Dim lstTargetWord As New List(Of String)

        '改行を付加する

        Dim strResult As String = Regex.Replace("" & strText, Regex.Escape("】") & "([^\n])", "】" & vbLf & "$1")


        ' Earlier, a line break was inserted after every 】 that is not already followed by one.
        ' Table, chemical, math and formula tokens are now hidden behind escape markers so that
        ' the deletion near the end leaves them alone.
        strResult = ReplaceBlacket(strResult, "表")
        strResult = ReplaceBlacket(strResult, "化")
        strResult = ReplaceBlacket(strResult, "数")
        strResult = ReplaceBlacket(strResult, "公式")


        Dim drw() As DataRow
        Dim strIDs As String
        Dim strWord As String
        Dim strRep As String
        Dim strKeyPtn As String
        ' Finds the type-2 child items of strID. Their keywords flagged APP_ITEM decide which
        ' other bracketed words must also survive.
        drw = m_dtDocItem.Select("DOC_ID " & clsUtil_CW.ConvSQLChar_WhereEqual(strDocID, False) & " AND PARENT_ID " & clsUtil_CW.ConvSQLChar_WhereEqual(strID, False) & " AND ITEM_TYPE " & clsUtil_CW.ConvSQLNum_WhereEqual(2, False))
        If drw.Length > 0 Then
            strIDs = " IN ("
            For i As Integer = 0 To drw.Length - 1
                If i > 0 Then
                    strIDs &= ","
                End If
                strIDs &= clsUtil_CW.ConvSQLChar("" & drw(i)("ID"))
            Next
            strIDs &= ")"
            drw = m_dtDocKeyword.Select("DOC_ID " & clsUtil_CW.ConvSQLChar_WhereEqual(strDocID, False) & " AND APP_ITEM " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(True), False) & " AND ID " & strIDs)
            strKeyPtn = GetKeyWordPattern(drw, False)
            ' Each distinct keyword text found is recorded once. Its brackets are then swapped for
            ' the escape markers with a binary (case-exact) replace.
            Dim mc As MatchCollection = Regex.Matches("" & strResult, strKeyPtn)
            For Each m As Match In mc
                strWord = m.Value
                If lstTargetWord.Contains(strWord) = False Then
                    lstTargetWord.Add(strWord)
                End If
            Next
            For i As Integer = 0 To lstTargetWord.Count - 1
                strWord = lstTargetWord(i)
                strRep = strWord
                strRep = Replace(strRep, "【", WORD_ESCAPE_START, , , CompareMethod.Binary)
                strRep = Replace(strRep, "】", WORD_ESCAPE_END, , , CompareMethod.Binary)
                strResult = Replace(strResult, strWord, strRep, , , CompareMethod.Binary)
            Next

        End If

        ' An empty key protects purely numeric tokens such as 【0001】.
        strResult = ReplaceBlacket(strResult, "")

        strResult = "" & strResult
        ' Every bracket token still visible, together with the whitespace around it, collapses to
        ' one LF. "abc\n【背景技術】\ndef" becomes "abc\ndef".
        strResult = Regex.Replace(strResult, "\s*" & Regex.Escape("【") & "[^\n" & Regex.Escape("】") & "]*" & Regex.Escape("】") & "\s*", vbLf)

        ' Restores the protected brackets. This must run after the deletion step, or those tokens
        ' would be deleted too.
        strResult = Replace(strResult, WORD_ESCAPE_START, "【", , , CompareMethod.Binary)
        strResult = Replace(strResult, WORD_ESCAPE_END, "】", , , CompareMethod.Binary)


        Return "" & strResult
    End Function

    ''' <summary>
    ''' 改行を削除する（改行文字の手前に高確率で存在する空白スペースごと）
    ''' </summary>
    ''' <param name="strText"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function RemoveUnnecessaryNewLine(ByVal strText As String, Optional blnDeleteAfterNewLine As Boolean = False) As String

        ' CRLF is turned into LF first, so only LF needs handling below.
        Dim strRslt As String = clsUtil_CW.ConvCrLfToLf(strText)

        ' With the flag set, only the first line is kept, because "." does not match LF.
        If blnDeleteAfterNewLine Then

            '最初の改行以降を削除する
            strRslt = Regex.Match("" & strRslt, "^.*").Value

        Else

            '普遍的に使う改行を一度特殊なものに変換する
            strRslt = Regex.Replace("" & strRslt, "\s+" & Regex.Escape("　"), NEW_LINE & "　")
            strRslt = Regex.Replace("" & strRslt, "\s+" & Regex.Escape("【"), NEW_LINE & "【")

            '残りの改行を全て削除
            strRslt = Replace(strRslt, vbLf, "")

            ' Turns the placeholders back into real line breaks.
            strRslt = Replace(strRslt, NEW_LINE, vbLf)

        End If

        Return "" & strRslt

    End Function

    ''' <summary>
    ''' 【表１】【化１】等の項目ブラケットを{{}}でエスケープする
    ''' </summary>
    ''' <param name="strText"></param>
    ''' <param name="strItemKey">項目キー(空文字の場合は数字のみ)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function ReplaceBlacket(ByVal strText As String, ByVal strItemKey As String) As String

        Dim strResult As String
        Dim strAllowPattern As String
        ' An empty key allows only digits, as in 【0012】. Otherwise the key must be followed by the
        ' allowed number pattern, as in 【表1-2】 or 【化３】.
        If strItemKey = "" Then
            strAllowPattern = "\d+" 'この場合、表が付かないため例外
        Else
            strAllowPattern = IMAGE_NO_ALLOW_PATTERN2
        End If
        strResult = "" & strText
        ' The key is escaped but the allowed pattern is used as regex. The brackets become escape
        ' markers, and $1 keeps the inner text.
        strResult = Regex.Replace(strResult, Regex.Escape("【") & "(" & Regex.Escape("" & strItemKey) & strAllowPattern & ")" & Regex.Escape("】"), WORD_ESCAPE_START & "$1" & WORD_ESCAPE_END)
        strResult = "" & strResult

        Return strResult

    End Function

    ''' <summary>
    ''' 対応していない項目が存在する場合、警告を追加する
    ''' </summary>
    ''' <param name="strDocID">書類ID</param>
    ''' <param name="strParentID">親ID</param>
    ''' <param name="dtc">チェック結果</param>
    ''' <param name="strText">対象テキスト</param>
    Public Shared Sub CheckAvailableItems(ByVal strDocID As String, ByVal strParentID As String, ByVal dtc As DataCheck, ByRef strText As String)
        Dim drw() As DataRow
        Dim intIdx As Integer
        Dim lstID As New List(Of String)
        Dim lstItem As New List(Of String)
        Dim mName As Match
        Dim mc As MatchCollection
        Dim strItemID As String
        Dim strIDs As String
        Dim strItem As String
        Dim strPtn As String
        Dim strWhere As String
        Dim strName As String

        ' Collects the direct children of the parent without duplicates.
        drw = m_dtDocItem.Select("DOC_ID " & clsUtil_CW.ConvSQLChar_WhereEqual(strDocID, False) & " AND PARENT_ID = '" & clsUtil_CW.ConvEscSingleQuot(strParentID) & "'")
        For i As Integer = 0 To drw.Length - 1
            strItemID = "" & drw(i)("ID")
            If lstID.Contains(strItemID) = False Then
                lstID.Add(strItemID)
            End If
        Next

        '子項目を全て取得する
        If lstID.Count > 0 Then
            intIdx = 0
            ' Walks the item tree breadth-first. lstID serves as both queue and visited set, so
            ' every descendant is added once, and the loop ends when no new IDs appear, even if a
            ' cycle exists.
            Do
                strItemID = lstID(intIdx)
                drw = m_dtDocItem.Select("DOC_ID " & clsUtil_CW.ConvSQLChar_WhereEqual(strDocID, False) & " AND PARENT_ID " & clsUtil_CW.ConvSQLChar_WhereEqual(strItemID, False))
                For j As Integer = 0 To drw.Length - 1
                    strItemID = "" & drw(j)("ID")
                    If lstID.Contains(strItemID) = False Then
                        lstID.Add(strItemID)
                    End If
                Next
                intIdx += 1
            Loop Until intIdx >= lstID.Count
        End If

        ' The allowed item forms are table, chemical, math and formula numbers. The SPECIFICATION
        ' document also allows numbers of four or more digits such as 【0001】.
        strPtn = "^(【(表|化|数|公式)" & IMAGE_NO_ALLOW_PATTERN2 & "】"
        If strDocID = "SPECIFICATION" Then
            strPtn &= "|【\d{4,}】"
        End If

        strIDs = ""
        For k As Integer = 0 To lstID.Count - 1
            If k > 0 Then
                strIDs &= ","
            End If
            strIDs &= clsUtil_CW.ConvSQLChar(lstID(k))
        Next
        ' Keywords of all collected items are added as allowed alternatives. When dtc is given,
        ' only keywords flagged APP_ITEM count, and with no collected IDs no keyword alternative
        ' is added.
        If strIDs <> "" Then
            strIDs = " IN (" & strIDs & ")"
            strWhere = "DOC_ID " & clsUtil_CW.ConvSQLChar_WhereEqual(strDocID, False) & " AND ID " & strIDs
            If dtc IsNot Nothing Then
                strWhere &= " AND APP_ITEM " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(True), False)
            End If
            drw = m_dtDocKeyword.Select(strWhere)
            strPtn &= "|" & GetKeyWordPattern(drw, True)
        End If
        ' The pattern is anchored only at the start, so any text may follow an allowed form.
        strPtn &= ")[\s\S]*"

        '対応していない項目を抽出する
        mc = Regex.Matches("" & strText, ITEM_PATTERN)
        For Each m As Match In mc
            strItem = "" & m.Value
            ' Each distinct item text that does not start with an allowed form is collected once.
            If Regex.IsMatch("" & strItem, strPtn) = False AndAlso lstItem.Contains(strItem) = False Then
                lstItem.Add(strItem)
            End If
        Next

        For l As Integer = 0 To lstItem.Count - 1
            strItem = lstItem(l)
            ' Warnings are added only when dtc is given. strText is not changed here.
            If dtc IsNot Nothing Then
                strName = strItem
                ' The warning name is the first run of non-whitespace characters, cut to 20
                ' characters plus "…" when longer; a 25-character run becomes its first 20
                ' characters followed by "…".
                mName = Regex.Match("" & strName, "^[^\s]+")
                If mName.Success Then
                    strName = "" & mName.Value
                    If strName.Length > 20 Then
                        strName = Left("" & strName, 20) & "…"
                    End If
                End If
                ' One warning at most is added per document and name, even across repeated calls
                ' with the same dtc.
                If dtc.WarnList.Exists(Function(w) w.DocID = strDocID AndAlso w.ItemName = strName) = False Then
                    dtc.AddWarn(strDocID, strDocID, strName, DataCheckWarn.CHECK_TYPE.Format, DataCheckWarn.MEDIUM_TYPE.Both, DataCheckWarn.WARN_TYPE.NotSupported, "该软件不支持的语言。", Nothing, Nothing, False)
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' 書類IDを警告用のコードに変換する
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetDocIDToWarnID(ByVal strDocID As String) As Integer
        ' The five known document IDs map to 1 through 5, and any other value gives 0.
        Dim intDocID As Integer = 0
        Select Case strDocID
            Case "APPLICATION"
                intDocID = 1
            Case "SPECIFICATION"
                intDocID = 2
            Case "CLAIM"
                intDocID = 3
            Case "SUMMARY"
                intDocID = 4
            Case "FIGURE"
                intDocID = 5
        End Select

        Return intDocID
    End Function

    ''' <summary>
    ''' キーワードのパターン（文字列）を取得する
    ''' </summary>
    ''' <param name="strDocID">書類ID</param>
    ''' <param name="strID">キーワードID</param>
    ''' <param name="blnOnlyDocTitle">TrueはDOC_TITLEのみ</param>
    ''' <returns></returns>
    Public Shared Function GetKeyWordPattern(ByVal strDocID As String, Optional ByVal strID As String = "", Optional ByVal blnOnlyDocTitle As Boolean = False) As String

        Dim strWhere As String = ""
        Dim strDocIDTmp As String
        '実際のDOC_IDに置き換え
        Select Case strDocID
            ' Both figure-information keys read the SPECIFICATION rows. They differ only in the ID
            ' filter below: one keeps just FIGURE, FIGURE_NO and SIGN, and the other excludes
            ' them.
            Case DOC_KEY_SPECIFICATION_ONLY_FIGINFO, DOC_KEY_SPECIFICATION_WITHOUT_FIGINFO
                strDocIDTmp = "SPECIFICATION"
            Case Else
                strDocIDTmp = strDocID
        End Select

        strWhere = "DOC_ID " & clsUtil_CW.ConvSQLChar_WhereEqual(strDocIDTmp, False)
        Select Case strDocID
            Case DOC_KEY_SPECIFICATION_ONLY_FIGINFO
                strWhere &= " AND ID IN (" & clsUtil_CW.ConvSQLChar("FIGURE") & "," & clsUtil_CW.ConvSQLChar("FIGURE_NO") & "," & clsUtil_CW.ConvSQLChar("SIGN") & ")"
            Case DOC_KEY_SPECIFICATION_WITHOUT_FIGINFO
                strWhere &= " AND ID NOT IN (" & clsUtil_CW.ConvSQLChar("FIGURE") & "," & clsUtil_CW.ConvSQLChar("FIGURE_NO") & "," & clsUtil_CW.ConvSQLChar("SIGN") & ")"
        End Select

        ' The optional ID and document-title filters are added with AND.
        If strID <> "" Then
            strWhere &= " AND ID " & clsUtil_CW.ConvSQLChar_WhereEqual(strID, False)
        End If
        If blnOnlyDocTitle Then
            strWhere &= " AND IS_DOC_TITLE " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(True), False)
        End If
        Dim dr() As DataRow = m_dtDocKeyword.Select(strWhere)

        ' The matching rows are turned into a pattern by the DataRow overload, with False as its
        ' flag.
        Return GetKeyWordPattern(dr, False)

    End Function

End Class ' clsPatStory_DocCommon_CW

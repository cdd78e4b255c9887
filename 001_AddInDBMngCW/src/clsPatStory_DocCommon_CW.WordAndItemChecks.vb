' Supports the processing of patent document text. It counts words in WordCountInfo lists, merges
' sign words, builds regex alternations from exception-word rows, validates and normalises figure
' and table numbers, and strips 【】 items from text using the shared DOC_ITEM and DOC_KEYWORD
' tables in modAddInDBMng_StartUpCW. The bracket cleanup relies on a mark-then-remove order. Items
' to keep are first rewritten, to {{...}} by ReplaceBlacket or with WORD_ESCAPE_START/END, so that
' a blanket regex deleting 【...】 lines passes over them; only the WORD_ESCAPE markers are turned
' back afterwards. CheckAvailableItems walks the DOC_ITEM parent/child tree to collect every
' descendant ID before building its allowed-item pattern.
Option Explicit On
Option Compare Binary
Imports System.Text.RegularExpressions
Partial Public Class clsPatStory_DocCommon_CW
    ''' <summary>
    ''' CheckImageNo tests a validated number against this class. Any long-vowel mark, full-width or
    ''' half-width, turns the result into Warn rather than Err.
    ''' </summary>
    Public Const IMAGE_NO_WARN_HYPHEN_PATTERN As String = "[ーｰ]"
    '-----------------------------------------------------------
    ' ClaimWordInAppクラス自体が存在しない状態になっているので、
    ' このメソッドも使用していない状態となっている。
    ' ※要求事項一覧DBに共通なメソッドであるため残す
    '-----------------------------------------------------------
    Private Shared Function GetClaimWordsInApp( _
        ByVal lstClaimWord As List(Of clsPatStory_Common_CW_BL.WordCountInfo) _
        , ByVal lstRef As List(Of clsPatStory_Common_CW_BL.WordCountInfo) _
        , Optional ByVal blnIsNumUnit As Boolean = False _
        ) As List(Of clsPatStory_Common_CW_BL.WordCountInfo)

        Dim lstResult As New List(Of clsPatStory_Common_CW_BL.WordCountInfo)

        ' A Nothing lstClaimWord yields an empty result list.
        If lstClaimWord Is Nothing = False Then
            ' The result starts as a copy of every claim word with Count reset to 0, keeping
            ' OriginalTextList and SuperWord. Claim words never found in lstRef therefore still
            ' appear, with zero.
            For Each ClaimWord As clsPatStory_Common_CW_BL.WordCountInfo In lstClaimWord
                lstResult.Add(New clsPatStory_Common_CW_BL.WordCountInfo(ClaimWord.Word, 0, ClaimWord.OriginalTextList _
                                                , ClaimWord.SuperWord))
            Next

            ' Without lstRef every count stays 0. Below, claim words are processed longest first
            ' against a private copy of lstRef.
            If lstRef Is Nothing = False Then
                '----------------------
                ' 文字数の長い追加ワード順でPreAppWordに一致するかチェックする
                '----------------------
                Dim lstClaimWordSorted As List(Of clsPatStory_Common_CW_BL.WordCountInfo) _
                    = (From item In lstClaimWord _
                       Order By item.Word.Length Descending).ToList()

                '出願書中に含まれるかわからないため、更新にはPreAppWordListを使用できないため複製する
                Dim lstRefDup As New List(Of clsPatStory_Common_CW_BL.WordCountInfo)
                ' Matched reference entries are removed from this copy, never from the caller's
                ' list. Because the longest words go first, a reference consumed by a longer claim
                ' word is not counted again for a shorter one. Example: claim words "信号処理部" and
                ' "信号", and reference "信号処理部" with count 3. "信号処理部" takes the 3 and removes the
                ' entry, so "信号" then finds nothing.
                lstRefDup.AddRange(lstRef)

                For Each ClaimWord As clsPatStory_Common_CW_BL.WordCountInfo In lstClaimWordSorted
                    Dim strMainWord As String = ClaimWord.Word
                    ' The anchored, escaped pattern finds the claim word's own slot in lstResult
                    ' by whole-string equality, so regex metacharacters inside a word are treated
                    ' literally.
                    Dim strFindPredWord As String = "^" & Regex.Escape(strMainWord) & "$"

                    Dim intIdx As Integer = lstResult.FindIndex( _
                        Function(item) Regex.IsMatch("" & item.Word, strFindPredWord))
                    If intIdx >= 0 Then
                        Dim strLastWord As String

                        ' With blnIsNumUnit, a reference word must equal the claim word exactly.
                        ' Otherwise the unanchored pattern counts every reference word that
                        ' contains the claim word as a substring.
                        If blnIsNumUnit Then
                            strLastWord = strFindPredWord
                        Else
                            strLastWord = Regex.Escape(strMainWord)
                        End If

                        ' Sums Count over all remaining matching references. Example without
                        ' blnIsNumUnit: references "装置" (2) and "制御装置" (1) give the claim word
                        ' "装置" a total of 3.
                        Dim Count As Integer _
                            = (From refWord As clsPatStory_Common_CW_BL.WordCountInfo In lstRefDup _
                               Where Regex.IsMatch("" & refWord.Word, strLastWord) _
                               Select RefCount = refWord.Count).Sum()
                        ' A zero sum leaves the result entry at 0 and removes nothing from the
                        ' copy.
                        If Count > 0 Then
                            ' 出現あり

                            ' 更新対象を削除する
                            For Each Ref As clsPatStory_Common_CW_BL.WordCountInfo In lstRefDup.FindAll( _
                                Function(item) Regex.IsMatch("" & item.Word, strLastWord) _
                            )
                                ' FindAll returns a separate list, so removing from lstRefDup
                                ' inside this loop does not disturb the iteration.
                                lstRefDup.Remove(Ref)
                            Next Ref
                            ' 一致した場合の処理
                            lstResult(intIdx) = New clsPatStory_Common_CW_BL.WordCountInfo(strMainWord, Count _
                                                                  , ClaimWord.OriginalTextList _
                                                                  , ClaimWord.SuperWord)
                        Else
                            ' 出現なし
                            ' ・・・なにもしない
                        End If
                    Else
                        ' 一致無し
                        ' ・・・なにもしない
                    End If
                Next ClaimWord
            End If
        End If

        ' The result keeps the order of lstClaimWord, not the length-sorted order used for
        ' matching.
        Return lstResult
    End Function

    '------------------------------------------------------------------------
    ' 【過去出願書面処理】例外動詞・例外語尾を取得する
    ' 引数:
    '   adr     ：例外動詞／例外語尾が設定されているレコード
    '   typ     ：例外動詞・例外語尾のタイプ
    ' 戻り値:
    '   正規表現パターン
    ' 機能:
    '   typに一致する例外動詞・例外語尾のパターンを長い順に統合して返す
    '------------------------------------------------------------------------
    Private Shared Function GetExceptWordPtn( _
        ByVal adr() As DataRow, _
        typ As clsPatStory_Common_CW_BL.ClaimWordsInfo.EXCEPT_TYPE) As String

        ' 指定タイプの出力用動詞リストを生成
        Dim lst As List(Of String) = ( _
            From dr As DataRow In adr _
            Where CStr(dr("EXCEPT_TYPE")) = CStr(CInt(typ)) _
            Select CStr(dr("EXCEPT_WORD"))).ToList()
        ' Longest words are placed first because a regex alternation takes the first alternative
        ' that matches at a position. A shorter word sharing a prefix would otherwise win over the
        ' longer one.
        lst = (From item In lst _
                   Order By item.Length Descending).Distinct.ToList

        Dim strPtn As String = ""
        For Each Excep As String In lst
            If strPtn <> "" Then strPtn &= "|"
            ' Each word is escaped so that it matches literally. Example: rows "ます" and "ました" give
            ' "(ました|ます)".
            strPtn &= Regex.Escape("" & Excep)
        Next Excep

        ' When no row has the requested type, the result is "" rather than "()". Callers test for
        ' "" before using the pattern.
        If strPtn <> "" Then
            strPtn = "(" & strPtn & ")"
        End If

        Return strPtn
    End Function

    '-----------------------------
    ' 記号のマージ
    '-----------------------------
    Private Shared Sub AddSignWord( _
        ByVal lst As List(Of clsPatStory_Common_CW_BL.SignWord) _
        , ByVal strWord As String _
        , ByVal strOriginalWord As String _
        , ByVal strSign As String _
        , ByVal strOrgSign As String _
    )
        Dim strKey As String = strWord
        Dim strSignAry As String = strSign
        ' Trailing whitespace and leading "・" are stripped from the key. The original word loses
        ' only its leading "・".
        strKey = Regex.Replace("" & strKey, "\s+$", "")
        strKey = Regex.Replace("" & strKey, "^・+", "")
        strOriginalWord = Regex.Replace("" & strOriginalWord, "^・+", "")

        ' A word that becomes empty after trimming is ignored entirely.
        If strKey <> "" Then
            ' Lookup uses exact equality on the trimmed key. A new entry takes strSign as given;
            ' an existing entry has its Count incremented.
            Dim sw As clsPatStory_Common_CW_BL.SignWord = lst.Find(Function(item) item.Word = strKey)
            If sw Is Nothing Then
                sw = New clsPatStory_Common_CW_BL.SignWord(strKey, strSignAry)
                lst.Add(sw)
            Else
                sw.Count += 1
            End If

            ' The original text and sign are recorded for both new and existing entries.
            sw.AddOriginalText(strKey, strOriginalWord, strOrgSign)
        End If
    End Sub

    ''' <summary>
    ''' Adds one occurrence and always creates the entry if it is missing. The original text is
    ''' passed as a one-element list, or Nothing when it is empty.
    ''' </summary>
    Private Shared Function AddWordCount( _
        ByVal lst As List(Of clsPatStory_Common_CW_BL.WordCountInfo) _
        , ByVal strKey As String _
        , Optional ByVal strOriginalText As String = "" _
    ) As Boolean
        Dim lstTmp As List(Of String) = Nothing
        If strOriginalText <> "" Then
            lstTmp = New List(Of String)
            lstTmp.Add(strOriginalText)
        End If

        Return AddWordCount(lst, strKey, 1, True, lstTmp)
    End Function
    Private Shared Function AddWordCount( _
        ByVal lst As List(Of clsPatStory_Common_CW_BL.WordCountInfo) _
        , ByVal strKey As String _
        , ByVal intAddCnt As Integer _
        , ByVal blnAddNew As Boolean _
        , Optional ByVal lstOriginalText As List(Of String) = Nothing
        ) As Boolean
        ' Strips one trailing parenthesised part, half-width or full-width. Example: "装置(10)"
        ' becomes "装置" and "部（A）" becomes "部".
        Dim strWordKey As String = Regex.Replace("" & strKey, "[（\(][^）\)]*[）\)]$", "")

        ' A key that is empty after stripping is rejected with False and changes nothing.
        If strWordKey = "" Then Return False
        Dim cw As clsPatStory_Common_CW_BL.WordCountInfo = lst.Find(Function(item) item.Word = strWordKey)

        If cw Is Nothing Then
            ' With blnAddNew False, only words already in the list are counted. An unknown word
            ' returns False.
            If blnAddNew Then
                ' A new entry receives lstOriginalText as passed, which may be Nothing.
                lst.Add(New clsPatStory_Common_CW_BL.WordCountInfo(strWordKey, intAddCnt, lstOriginalText, ""))
            Else
                Return False
            End If
        Else
            cw.Count += intAddCnt
            ' When no originals are supplied for an existing entry, the stripped key itself is
            ' recorded as its original text.
            If lstOriginalText Is Nothing Then
                lstOriginalText = New List(Of String)
                lstOriginalText.Add(strWordKey)
            End If
            For Each strOriginalText As String In lstOriginalText
                Dim lstOrg As List(Of String) = cw.OriginalTextList
                ' Original texts are kept unique per entry.
                If lstOrg.Contains(strOriginalText) = False Then
                    lstOrg.Add(strOriginalText)
                End If
            Next strOriginalText
        End If

        Return True
    End Function
    Private Shared Sub AddAcceptWordList(ByVal strAddWord As String, _
                                         ByVal lstAdd As List(Of String),
                                         ByVal strPrefixPtn As String,
                                         ByVal strSuffixPtn As String)
        ' Removes one leading match of strPrefixPtn and one trailing match of strSuffixPtn, then
        ' adds the remainder once. The patterns are inserted as regex, such as those built by
        ' GetExceptWordPtn. An empty remainder is added like any other value.
        Dim strRmv As String = strAddWord

        If strPrefixPtn <> "" Then
            strRmv = Regex.Replace("" & strRmv, "^(" & strPrefixPtn & ")", "")
        End If
        If strSuffixPtn <> "" Then
            strRmv = Regex.Replace("" & strRmv, "(" & strSuffixPtn & ")$", "")
        End If

        If lstAdd.Contains(strRmv) = False Then
            lstAdd.Add(strRmv)
        End If
    End Sub

    '-----------------------------------------------------
    ' 番号の文字チェックを行う。
    ' 引数：
    '   strNo           ：番号
    '   strMsg          ：警告もしくはエラー時のチェックメッセージ
    '   strImgTypeName  ：種別名
    ' 戻り値：
    '   OK：問題なし
    '   WARN：警告
    '   ERR：エラー
    ' 機能：
    '   番号の文字チェックを行う。
    '   数字で始まらない場合、または使用できない文字を含む場合はエラーを返す。
    '   長音記号を含む場合は警告を返す。
    '   それ以外の場合は問題なしを返す。
    '-----------------------------------------------------
    Public Shared Function CheckImageNo(ByRef strNo As String, ByRef strMsg As String _
                                        , ByVal strImgTypeName As String _
                                        ) As IMAGE_NO_CHECK_LEVEL
        ' The checks run in order. The first Err returns immediately, while Warn only sets the
        ' level and message and continues.
        Dim retLevel As IMAGE_NO_CHECK_LEVEL _
            = IMAGE_NO_CHECK_LEVEL.Ok

        strMsg = ""
        ' 先頭の「（」を許可するためすり替え
        Dim m As Match = Regex.Match(strNo & "", "^[\(（]*(?<GRP>[\d\-‐―－ーｰ\.A-Za-zＡ-Ｚａ-ｚα-ω]+?)[\)）]")
        ' A number wrapped in leading opening parentheses and a closing parenthesis is replaced by
        ' its inner group. The lazy group stops at the first closing parenthesis, so "(12A)"
        ' becomes "12A" and "（3）" becomes "3". Because strNo is ByRef, the caller sees the
        ' unwrapped value.
        If m.Success Then
            strNo = m.Groups!GRP.Value
        End If

        ' After unwrapping, the number must begin with a digit; otherwise it is an error naming
        ' strImgTypeName.
        If Regex.IsMatch(strNo & "", "^\d+") = False Then
            strMsg = clsUtil_CW.GetStringFormat( _
                        "{0}是以数字开始，只能使用英文字母和数字・句号・括号""（）""・ 短线符号。", _
                        strImgTypeName _
                    )
            Return IMAGE_NO_CHECK_LEVEL.Err
        End If

        ' The whole string must consist of digits or kanji numerals, followed only by letters,
        ' digits, dots, parentheses and dash variants. "12-3a" passes; "12 3" fails on the space.
        Dim m1 As Match = _
            Regex.Match(strNo & "", _
                        "^[\d一二三四五六七八九十]+[A-Za-zＡ-Ｚａ-ｚ\d\.\(（\)）\-‐－―ーｰ]*$" _
            )

        If m1.Success = False Then
            strMsg = clsUtil_CW.GetStringFormat( _
                        "{0}是以数字开始，只能使用英文字母和数字・句号・括号""（）""・ 短线符号。", _
                        strImgTypeName _
                    )
            Return IMAGE_NO_CHECK_LEVEL.Err
        End If

        ' A long-vowel mark here yields Warn together with the message. The mark is then replaced
        ' in the next step.
        If Regex.IsMatch(strNo & "", _
                         IMAGE_NO_WARN_HYPHEN_PATTERN) Then
            strMsg = clsUtil_CW.GetStringFormat( _
                        "{0}的分支编号中，包含一个长音符号「-」。" & vbNewLine _
                        & "（自动变更为短线符号"" - ""。）", strImgTypeName _
                    )
            retLevel = IMAGE_NO_CHECK_LEVEL.Warn
        End If

        ' Hyphen normalisation runs only on the Ok and Warn paths. After an Err return, strNo
        ' stays unwrapped but not normalised.
        strNo = PrepareImageNoHyphen(strNo)

        Return retLevel
    End Function
    ''' <summary>
    ''' For each 【表…】, 【数…】 or 【公式…】 label, only the number part is passed through
    ''' PrepareImageNoHyphen; the label word itself is untouched.
    ''' </summary>
    Public Shared Function PrepareTableEtcNoOnText(ByVal strText As String) As String
        Dim res As String = strText
        For Each m As Match In _
                Regex.Matches( _
                         "" & strText, _
                         "【(表|数|公式)(?<NO_PTN>[^】]+)】")
            Dim strWhole As String = m.Value
            Dim strNo As String = m.Groups!NO_PTN.Value
            ' The whole label is rebuilt with its normalised number. Every occurrence of that
            ' exact label text in the result is replaced.
            res = Replace(res, strWhole,
                            Replace(strWhole, strNo,
                                    PrepareImageNoHyphen(strNo)))
        Next
        Return res
    End Function
    ''' <summary>
    ''' 番号のハイフンのみ指定した文字に置き換える
    ''' </summary>
    ''' <param name="strNo">番号文字列</param>
    ''' <returns>置き換え後の番号文字列</returns>
    Public Shared Function PrepareImageNoHyphen(ByVal strNo As String) As String
        ' Every match of IMAGE_NO_HYPHEN_PATTERN becomes an ASCII "-". A Nothing input is treated
        ' as "".
        Return _
            Regex.Replace("" & strNo, _
                          IMAGE_NO_HYPHEN_PATTERN, _
                          "-")
    End Function

    ''' <summary>
    ''' Returns FORM_ID from the first DOC_ITEM row matching the document, parent and ID, or "" when
    ''' no row matches.
    ''' </summary>
    Private Shared Function GetFormID(ByVal strDocID As String, ByVal strParentID As String, ByVal strID As String) As String
        Dim strNowFormID As String = ""
        Dim adrDocItem() As DataRow = _
            modAddInDBMng_StartUpCW.m_dtDocItem.Select("DOC_ID " & clsUtil_CW.ConvSQLChar_WhereEqual(strDocID, False) _
                                   & " AND PARENT_ID = '" & clsUtil_CW.ConvEscSingleQuot(strParentID) _
                                   & "' AND ID " & clsUtil_CW.ConvSQLChar_WhereEqual(strID, False))
        If 0 < adrDocItem.Length Then
            strNowFormID = CStr(adrDocItem(0)("FORM_ID"))
        End If

        Return strNowFormID
    End Function

    '----------------------------------------------------------------------------
    ' 【明細書・要約書】不要な【】以外の段落を取り除く
    ' 引数:
    '   strText：対象の文字列
    ' 戻り値:
    '   置換後の文字列
    ' 機能:
    '   番号付きの【】およびキーワード以外の【】項目を除去する
    '----------------------------------------------------------------------------
    Private Shared Function RemovUunnecessaryBracketLine(strDocID As String _
                                                         , ByVal strID As String _
                                                         , strText As String) As String
        Dim lstWord As New List(Of String)

        '-------------------------------------
        ' イレギュラーな【】で改行した場合は強制的に改行する
        '-------------------------------------
        Dim strConvText As String
        ' A line break is inserted after every 】 that is not already followed by one, so each
        ' bracket item ends its own line. Example: "【0001】本発明" becomes "【0001】" & vbLf & "本発明".
        ' The later line-removal regex depends on this.
        strConvText = Regex.Replace(strText & "", Regex.Escape("】") & "([^\n])", "】" & vbLf & "$1")

        '-------------------------------------
        ' 【】が数字でない場合でも除去する【】を除去しないように
        ' 表・数・公式は除外しておく
        '-------------------------------------
        strConvText = ReplaceBlacket(strConvText, "表")
        ' Labels of table, chemical, math and formula items whose numbers fit
        ' IMAGE_NO_ALLOW_PATTERN2 become {{...}}, so the removal regex, which only sees 【...】,
        ' keeps them.
        strConvText = ReplaceBlacket(strConvText, "化")
        strConvText = ReplaceBlacket(strConvText, "数")
        strConvText = ReplaceBlacket(strConvText, "公式")

        '-------------------------------------------------------------------------------------
        ' 子段落に【】が設定されているものは【】の大見出しのため処理対象から除去しないように対策
        '-------------------------------------------------------------------------------------
        ' 渡された段落の子段落にDOC_ITEMとして登録されているものの設定値を抽出して
        Dim adrChildItem() As DataRow = modAddInDBMng_StartUpCW.m_dtDocItem.Select( _
            "DOC_ID " & clsUtil_CW.ConvSQLChar_WhereEqual(strDocID, False) _
            & " AND PARENT_ID " & clsUtil_CW.ConvSQLChar_WhereEqual(strID, False) _
            & " AND ITEM_TYPE " & clsUtil_CW.ConvSQLNum_WhereEqual(2, False) _
            )
        Dim strMatchKeyWord, strInsKeyWord, strImpPtn As String
        ' The child rows found are those of ITEM_TYPE 2 under strID. Their IDs are joined into an
        ' IN list to fetch the app-item keywords of those children.
        If 0 < adrChildItem.Length Then
            Dim strID_InStr As String = " IN ("
            For ii As Integer = 0 To adrChildItem.Length - 1
                If ii > 0 Then
                    strID_InStr &= ","
                End If
                strID_InStr &= clsUtil_CW.ConvSQLChar("" & adrChildItem(ii)("ID")) 'ID
            Next ii
            strID_InStr &= ")"

            ' その体裁を維持したキーワードリスト
            Dim adrKeyWord() As DataRow = modAddInDBMng_StartUpCW.m_dtDocKeyword.Select( _
                "DOC_ID " & clsUtil_CW.ConvSQLChar_WhereEqual(strDocID, False) _
                & " AND APP_ITEM " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(True), False) _
                & " AND ID " & strID_InStr _
                )
            strImpPtn = GetKeyWordPattern(adrKeyWord, False)

            ' Each distinct keyword text found in the text is collected once before any
            ' replacement takes place.
            Dim cloMatch As MatchCollection = Regex.Matches("" & strConvText, strImpPtn)
            For Each match As Match In cloMatch
                strInsKeyWord = match.Value
                If lstWord.Contains(strInsKeyWord) = False Then
                    lstWord.Add(strInsKeyWord)
                End If
            Next match

            For ii As Integer = 0 To lstWord.Count - 1
                strInsKeyWord = lstWord.Item(ii)
                strMatchKeyWord = strInsKeyWord
                ' The keyword's brackets are swapped for WORD_ESCAPE_START/END so the removal
                ' regex skips the keyword. They are turned back into 【】 after the removal.
                strMatchKeyWord = Replace(strMatchKeyWord, "【", WORD_ESCAPE_START)
                strMatchKeyWord = Replace(strMatchKeyWord, "】", WORD_ESCAPE_END)
                strConvText = Replace(strConvText, strInsKeyWord, strMatchKeyWord)
            Next ii
        End If

        '-----------------------------------------------
        ' 【】以外で改行されている場合はすべて除去してしまわないように対策
        '-----------------------------------------------
        strConvText = ReplaceBlacket(strConvText, "")

        ' 【】にはまる文字列以外がある段落を除去
        strConvText = Regex.Replace("" & strConvText, _
                                    "\s*" & Regex.Escape("【") & "[^\n" & Regex.Escape("】") & "]*" & Regex.Escape("】") & "\s*", _
                                    vbLf)
        ' Before this point, purely numeric items such as 【0012】 became {{0012}}, and every other
        ' single-line 【...】 was deleted along with its surrounding whitespace, leaving one LF.
        ' Example: "前文\n【発明の詳細】\n本文" becomes "前文\n本文". The {{...}} forms are not converted back
        ' here.
        strConvText = Replace(strConvText, WORD_ESCAPE_START, "【")
        strConvText = Replace(strConvText, WORD_ESCAPE_END, "】")
        strConvText = "" & strConvText

        Return strConvText
    End Function

    '-----------------------------------------------------------
    ' 【明細書・要約書】不要な改行を除去する
    ' 引数:
    '   strText：対象の文字列
    ' 戻り値:
    '   置換後の文字列
    ' 機能:
    '   戻り値に改行を含まない場合、改行以降の文は削除する
    '   改行を含む場合、すべての改行を削除する
    '   ただし、全角スペースの直前の改行、【】直前の改行は保持する
    '-----------------------------------------------------------
    Private Shared Function RemoveUnnecessaryNewLine(ByVal strText As String _
                                                     , Optional ByVal blnDeleteAfterNewLine As Boolean = False) As String
        ' CRLF is normalised to LF first, so the later steps only handle vbLf.
        Dim strConvText As String = clsUtil_CW.ConvCrLfToLf(strText)
        ' With blnDeleteAfterNewLine, only the first line is kept, because "." does not match LF.
        If blnDeleteAfterNewLine = True Then
            '-----------------------------------------------------------
            ' 戻り値に改行を含まない場合のみ
            ' 改行以降の文を削除する
            '-----------------------------------------------------------
            strConvText = Regex.Match("" & strConvText, _
                                 "^.*").Value
        Else
            strConvText = Regex.Replace("" & strConvText, _
                                        "\s+" & Regex.Escape("　"), _
                                        NEW_LINE & "　")
            strConvText = Regex.Replace("" & strConvText, _
                                        "\s+" & Regex.Escape("【"), _
                                        NEW_LINE & "【")
            '-----------------------------------------------------------
            ' 10-1.任意の改行、スペースを除去
            '-----------------------------------------------------------
            strConvText = Replace(strConvText, vbLf, "")
            strConvText = Replace(strConvText, NEW_LINE, vbLf)
        End If

        Return "" & strConvText
    End Function

    '----------------------------------------------------------------------------
    ' 【】を置き換える
    ' 引数:
    '   strText：対象の文字列
    ' 戻り値:
    '   置換後の文字列
    ' 機能:
    '   【○】→{{○}}
    '----------------------------------------------------------------------------
    Private Shared Function ReplaceBlacket(ByVal strText As String, ByVal strItemKey As String) As String
        Dim strConvText As String
        Dim strNo As String
        ' An empty key converts only all-digit items, for example 【0005】 becomes {{0005}}. A
        ' non-empty key is escaped and must be followed by a match of IMAGE_NO_ALLOW_PATTERN2.
        If strItemKey = "" Then
            strNo = "\d+"
        Else
            strNo = IMAGE_NO_ALLOW_PATTERN2
        End If

        strConvText = Regex.Replace("" & strText _
                                    , Regex.Escape("【") _
                                    & "(" & Regex.Escape("" & strItemKey) _
                                    & strNo _
                                    & ")" & Regex.Escape("】") _
                                    , "{{$1}}")
        strConvText = "" & strConvText
        Return strConvText
    End Function

    ''' <summary>
    ''' 使用できない【】項目を抽出し、警告として登録する。
    ''' </summary>
    ''' <param name="strDocID">処理対象のdoc_Id</param>
    ''' <param name="strParentID">処理対象の親段落のID</param>
    ''' <param name="dtc">警告の登録先</param>
    ''' <param name="strText">処理対象の文字列</param>
    Public Shared Sub CheckAvailableItems(ByVal strDocID As String, ByVal strParentID As String, _
                                           ByVal dtc As DataCheck, _
                                           ByRef strText As String)
        Dim strRealDocID As String = strDocID
        ' Starts from the direct children of strParentID, with duplicate IDs dropped.
        Dim adrParaID() As DataRow = _
            modAddInDBMng_StartUpCW.m_dtDocItem.Select("DOC_ID " & clsUtil_CW.ConvSQLChar_WhereEqual(strRealDocID, False) _
                                   & " AND PARENT_ID = '" & clsUtil_CW.ConvEscSingleQuot(strParentID) & "'")
        Dim ii As Integer
        Dim strWord As String

        Dim lstParaID As New List(Of String)
        Dim lstInvalidItem As New List(Of String)
        For ii = 0 To adrParaID.Length - 1
            Dim strID As String = "" & adrParaID(ii)("ID")
            If lstParaID.Contains(strID) = False Then
                lstParaID.Add(strID)
            End If
        Next ii

        '----------------------------------------------
        ' 子段落を再帰的にすべて抽出
        '----------------------------------------------
        If 0 < lstParaID.Count Then
            Dim intCnt As Integer = 0
            ' Breadth-first walk: lstParaID grows while intCnt indexes through it, and each ID's
            ' children are appended unless already present. The loop ends once no new IDs appear,
            ' and the Contains check stops repeated IDs from extending it.
            Do
                Dim strID As String = lstParaID(intCnt)
                adrParaID = modAddInDBMng_StartUpCW.m_dtDocItem.Select("DOC_ID " & clsUtil_CW.ConvSQLChar_WhereEqual(strRealDocID, False) _
                                               & " AND PARENT_ID " & clsUtil_CW.ConvSQLChar_WhereEqual(strID, False))

                For jj As Integer = 0 To adrParaID.Length - 1
                    strID = "" & adrParaID(jj)("ID")
                    If lstParaID.Contains(strID) = False Then
                        lstParaID.Add(strID)
                    End If
                Next jj

                intCnt += 1
            Loop While intCnt < lstParaID.Count
        End If

        ' Allowed items are table, chemical, math and formula labels with a number. For
        ' SPECIFICATION they also include paragraph numbers of four or more digits, such as
        ' 【0001】.
        Dim strEditPtn As String = "^(【(表|化|数|公式)[\d一二三四五六七八九十]+[A-Za-zＡ-Ｚａ-ｚ\d\.\(（\)）\-‐－―ーｰ]*】"
        If strRealDocID = "SPECIFICATION" Then
            strEditPtn &= "|【\d{4,}】"
        End If

        Dim strMatchDocParentIDPtn As String = ""
        For ii = 0 To lstParaID.Count - 1
            If ii > 0 Then
                strMatchDocParentIDPtn &= ","
            End If
            strMatchDocParentIDPtn &= clsUtil_CW.ConvSQLChar(lstParaID(ii))
        Next ii
        If strMatchDocParentIDPtn <> "" Then
            strMatchDocParentIDPtn = " IN (" & strMatchDocParentIDPtn & ")"


            Dim whk As String = "DOC_ID " & clsUtil_CW.ConvSQLChar_WhereEqual(strRealDocID, False) _
                & " AND ID " & strMatchDocParentIDPtn
            ' With a DataCheck, only keywords flagged APP_ITEM are allowed. Without one, every
            ' keyword of the collected IDs counts.
            If Not dtc Is Nothing Then
                whk &= " AND APP_ITEM " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(True), False)
            End If

            Dim adrKeyWord() As DataRow = modAddInDBMng_StartUpCW.m_dtDocKeyword.Select(whk _
            )
            strEditPtn &= "|" & GetKeyWordPattern(adrKeyWord, True)
        End If

        ' The alternation is anchored only at the start. The trailing [\s\S]* lets an allowed
        ' label followed by any further text still match. With no collected IDs, only the fixed
        ' labels are allowed.
        strEditPtn &= ")[\s\S]*"

        ' Each ITEM_PATTERN match that fails the allowed pattern is recorded once.
        For Each m As Match In _
            Regex.Matches("" & strText, ITEM_PATTERN)
            strWord = "" & m.Value

            If Regex.IsMatch("" & strWord, strEditPtn) = False Then
                If lstInvalidItem.Contains(strWord) = False Then
                    lstInvalidItem.Add(strWord)
                End If
            End If
        Next

        For ii = 0 To lstInvalidItem.Count - 1
            strWord = lstInvalidItem(ii)
            ' Without a DataCheck, the invalid items are collected but nothing is reported.
            If Not dtc Is Nothing Then
                Dim strcatdoidword As String
                strcatdoidword = strWord
                Dim m As Match
                ' The warning key is the item text up to its first whitespace, cut to 20
                ' characters followed by "…".
                m = Regex.Match("" & strcatdoidword, "^[^\s]+")
                If m.Success = True Then
                    strcatdoidword = "" & m.Value
                    If strcatdoidword.Length > 20 Then
                        strcatdoidword = Left("" & strcatdoidword, 20) & "…"
                    End If
                End If

                ' A warning is added only if none exists yet with the same document ID and key, so
                ' repeated items are reported once.
                If dtc.WarnList.Exists(Function(warn) warn.DocID = strDocID _
                                    AndAlso warn.Key = strcatdoidword) = False Then
                    dtc.AddWarn(strDocID, strDocID, strcatdoidword, _
                                DataCheckWarn.CHECK_TYPE.Format, _
                                DataCheckWarn.MEDIUM_TYPE.Both, _
                                DataCheckWarn.WARN_TYPE.NotSupported, _
                                "该软件不支持的语言。", Nothing, Nothing, False)
                End If
            End If
        Next ii
    End Sub

    ''' <summary>
    ''' Maps document IDs to fixed numbers; any other ID yields 0.
    ''' </summary>
    Public Shared Function GetDocIDToWarnID(ByVal strDocID As String) As Integer
        Dim DocID As Integer = 0
        Select Case strDocID
            Case "APPLICATION"
                DocID = 1
            Case "SPECIFICATION"
                DocID = 2
            Case "CLAIM"
                DocID = 3
            Case "SUMMARY"
                DocID = 4
            Case "FIGURE"
                DocID = 5
        End Select
        Return DocID
    End Function

    Public Shared Function GetKeyWordPattern(strDocID As String, Optional strID As String = "", Optional blnOnlyDocTitle As Boolean = False) As String
        Dim strRealDocID As String
        Dim strWhereKey As String = ""
        ' The two pseudo document keys both read SPECIFICATION rows. They are restricted to, or
        ' exclude, the FIGURE, FIGURE_NO and SIGN IDs.
        Select Case strDocID
            Case DOC_KEY_SPECIFICATION_ONLY_FIGINFO,
                    DOC_KEY_SPECIFICATION_WITHOUT_FIGINFO
                strRealDocID = "SPECIFICATION"
            Case Else
                strRealDocID = strDocID
        End Select

        strWhereKey = "DOC_ID " & clsUtil_CW.ConvSQLChar_WhereEqual(strRealDocID, False)
        Select Case strDocID

            Case DOC_KEY_SPECIFICATION_ONLY_FIGINFO
                strWhereKey &= " AND ID IN (" _
                            & clsUtil_CW.ConvSQLChar("FIGURE") _
                            & "," & clsUtil_CW.ConvSQLChar("FIGURE_NO") _
                            & "," & clsUtil_CW.ConvSQLChar("SIGN") _
                            & ")"
            Case DOC_KEY_SPECIFICATION_WITHOUT_FIGINFO
                strWhereKey &= " AND ID NOT IN (" _
                            & clsUtil_CW.ConvSQLChar("FIGURE") _
                            & "," & clsUtil_CW.ConvSQLChar("FIGURE_NO") _
                            & "," & clsUtil_CW.ConvSQLChar("SIGN") _
                            & ")"
            Case Else
                ' ここでは何もしない。
        End Select

        ' An optional exact ID and a document-title flag narrow the keyword rows further.
        If strID <> "" Then
            strWhereKey &= " AND ID " & clsUtil_CW.ConvSQLChar_WhereEqual(strID, False)
        End If

        If blnOnlyDocTitle = True Then
            strWhereKey &= " AND IS_DOC_TITLE " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(True), False)
        End If

        Dim adrKeyWord() As DataRow _
            = modAddInDBMng_StartUpCW.m_dtDocKeyword.Select(strWhereKey)

        ' Builds the pattern through the DataRow overload with False, as
        ' RemovUunnecessaryBracketLine does.
        Return GetKeyWordPattern(adrKeyWord, False)
    End Function

End Class

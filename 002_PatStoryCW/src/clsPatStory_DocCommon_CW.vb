' Provides shared text-preparation and word-extraction helpers for patent document text, using a
' Word window and a ribbon object where needed. PrepareText normalises raw section text so that
' each 【...】 heading sits on its own line, with no blank lines or indentation around it.
' GetClaimWords gathers specification items by ID and the figure explanations. It runs
' GetClaimWordsSub on each requested section and then once on the combined text, collecting every
' result into one list. GetTextWordList gets words from ribbon-supplied sign names or from an
' external AI segmenter, trims them against exclusion vocabulary, and can also count
' number-with-unit and chemical-sign occurrences; name tables, keyword lists and character
' patterns are built lazily into shared fields on first access.
Imports System.Text.RegularExpressions
Imports Word = Microsoft.Office.Interop.Word

Partial Public Class clsPatStory_DocCommon_CW

    '共通の定数定義ココカラ
    '画像番号：許可文字パターン
    '画像番号：ハイフンパターン
    '画像番号：推奨されるハイフン文字
    Public Const IMAGE_NO_RECOMMEND_HYPHEN = "-"
    '文書タイトル区切り文字
    Public Const DOC_TITLE_DELIMITER As String = "＆＆％DOCTITLEDELIMITER＆＃＃"
    '文書内アイテム区切り文字
    Public Const DOC_ITEM_DELIMITER As String = "＃＃＠DOCITEMDELIMITER＠＆＆"
    '文書内アイテムID区切り文字
    Public Const ITEM_ID_DELIMITER As String = "＠＠＃ITEMIDDELIMITER＃％％"
    '文書内アイテム名称区切り文字
    Public Const ITEM_NAME_DELIMITER As String = "＆＆＠ITEMNAMEDELIMITER＠＃＃"
    '文書内アイテム番号区切り文字
    Public Const ITEM_NO_DELIMITER As String = "％％＆ITEMNODELIMITER＃＠＠"
    ''' <summary>
    ''' Group name used by ITEM_NO_PATTERN, so the digits of a match can be read back as
    ''' Groups(ITEM_NO_GROUP).
    ''' </summary>
    Private Const ITEM_NO_GROUP As String = "NO_GROUP"
    ''' <summary>
    ''' Named-group pattern for one or more digits; for "0012" the NO_GROUP group holds "0012".
    ''' </summary>
    Private Const ITEM_NO_PATTERN As String = "(?<" & ITEM_NO_GROUP & ">\d+)"
    Private Const DOC_KEY_SPECIFICATION_WITHOUT_FIGINFO As String = "SPECIFICATION_WITHOUT_FIGINFO"
    Private Const DOC_KEY_SPECIFICATION_ONLY_FIGINFO As String = "SPECIFICATION_ONLY_FIGINFO"
    '全角スペースエスケープ文字列
    Private Const WIDE_SPACE_ESCAPE As String = "{{WS}}"
    ''' <summary>
    ''' Opening and closing markers of the {{...}} escape form, which WIDE_SPACE_ESCAPE also
    ''' follows.
    ''' </summary>
    Private Const WORD_ESCAPE_START As String = "{{"
    Private Const WORD_ESCAPE_END As String = "}}"
    ''' <summary>
    ''' Matches one bracketed heading such as 【0001】 whose inside holds no further 【 or 】, so
    ''' adjacent headings match separately rather than as one span.
    ''' </summary>
    Private Const ITEM_PATTERN As String = "【[^【】]*】"
    '共通の定数定義ココマデ

    'メンバー変数ココカラ
    '日本と台湾向けの文書名と要素名称情報保持ハッシュテーブル
    Private Shared m_htDocName_T As Hashtable = Nothing
    Private Shared m_htItemName_T As Hashtable = Nothing
    Private Shared m_htDocName_J As Hashtable = Nothing
    Private Shared m_htItemName_J As Hashtable = Nothing
    ''' <summary>
    ''' While True, DocNameHash and ItemNameHash call GetDocItemNameHash before returning a table;
    ''' the _T tables are returned when their Boolean argument is True, the _J tables otherwise.
    ''' </summary>
    Private Shared m_blnEmptyDocItemNameHash As Boolean = True
    ''' <summary>
    ''' Cache for UnMatchJisCharPattern: Nothing means not yet loaded, while an empty string records
    ''' that the resource was absent, so the lookup is not repeated.
    ''' </summary>
    Private Shared m_strUnMatchJisCharPtn As String = Nothing
    Private Shared m_lstTokuJitsuKeyWord As List(Of KeyValuePair(Of String, String)) = Nothing
    '特許・実用新案対応キーワード一覧
    Public Shared ReadOnly Property TokujitsuKeyWordList() As List(Of KeyValuePair(Of String, String))
        Get
            ' Built on first access only; later calls return the same list instance, so a change
            ' one caller makes to it is seen by every other caller.
            If m_lstTokuJitsuKeyWord Is Nothing Then
                m_lstTokuJitsuKeyWord = New List(Of KeyValuePair(Of String, String))
                ' Each pair holds a utility-model wording as Key and the corresponding invention
                ' wording as Value.
                m_lstTokuJitsuKeyWord.Add(New KeyValuePair(Of String, String)("实用新型", "发明"))
                m_lstTokuJitsuKeyWord.Add(New KeyValuePair(Of String, String)("实用新型权利要求书", "专利权利要求书"))
                m_lstTokuJitsuKeyWord.Add(New KeyValuePair(Of String, String)("实用新型申请书", "专利申请书"))
                m_lstTokuJitsuKeyWord.Add(New KeyValuePair(Of String, String)("实用新型登录", "专利"))
            End If
            Return m_lstTokuJitsuKeyWord
        End Get
    End Property
    '日本語以外を検出するための文字パターン
    Private Shared ReadOnly Property UnMatchJisCharPattern() As String
        Get
            If m_strUnMatchJisCharPtn Is Nothing Then
                ' ResourceManager.GetString returns Nothing when the key is absent.
                m_strUnMatchJisCharPtn = My.Resources.ResourceManager.GetString("jis_x_0208")
                If m_strUnMatchJisCharPtn Is Nothing Then
                    m_strUnMatchJisCharPtn = ""
                Else
                    ' Wrapping the resource text in a negated character class makes the pattern
                    ' match any single character outside that set.
                    m_strUnMatchJisCharPtn = "[^" & m_strUnMatchJisCharPtn & "]"
                End If
            End If
            Return m_strUnMatchJisCharPtn
        End Get
    End Property
    'メンバー変数ココマデ

    Private Shared ReadOnly Property DocNameHash(ByVal blnIsTokkyo As Boolean) As Hashtable
        Get
            If m_blnEmptyDocItemNameHash Then
                '特許と実用新案それぞれの文書名と要素名称を保持するハッシュテーブルを作成する
                GetDocItemNameHash()
            End If
            If blnIsTokkyo Then
                Return m_htDocName_T
            Else
                Return m_htDocName_J
            End If
        End Get
    End Property

    ''' <summary>
    ''' Uses the same lazy build and Boolean selection as DocNameHash, but returns the element-name
    ''' tables.
    ''' </summary>
    Private Shared ReadOnly Property ItemNameHash(ByVal blnIsTokkyo As Boolean) As Hashtable
        Get
            If m_blnEmptyDocItemNameHash Then
                '特許と実用新案それぞれの文書名と要素名称を保持するハッシュテーブルを作成する
                Call GetDocItemNameHash()
            End If
            If blnIsTokkyo Then
                Return m_htItemName_T
            Else
                Return m_htItemName_J
            End If
        End Get
    End Property

    Public Shared Function PrepareText(ByVal strText As String, blnStartWideSpace As Boolean) As String
        Dim i As Integer
        Dim strNewText As String = strText

        '表、数式及び図部品の変換前込み番号削除
        strNewText = PrepareTableEtcNoOnText(strNewText)

        'フォーム名称の重複文字列を削除
        For i = 0 To m_dtFormName.Rows.Count - 1
            ' Removes every occurrence of each bracketed form name listed in m_dtFormName,
            ' wherever it appears in the text.
            strNewText = Replace(strNewText, "【" & m_dtFormName.Rows(i)("NAME") & "】", "")
        Next
        strNewText = clsUtil_CW.TrimMultiLine(strNewText)
        ' Removes runs of whitespace, including ideographic spaces, at the start of the text and
        ' of each line; the "" & prefix turns Nothing into an empty string so Regex.Replace never
        ' gets a null input.
        strNewText = Regex.Replace("" & strNewText, "(^|\n)(\s|" & Regex.Escape("　") & ")+", "$1")
        strNewText = Regex.Replace("" & strNewText, Regex.Escape("　") & "+", WIDE_SPACE_ESCAPE)
        ' Collapses any CR/LF run before a 【 into one LF, adding one where none was, so each
        ' heading starts a line; with 114, "abc\r\n\r\n【X】\r\ndef" becomes "abc\n【X】\ndef".
        strNewText = Regex.Replace("" & strNewText, "[\r\n]*【", vbLf & "【")
        strNewText = Regex.Replace("" & strNewText, "】[\r\n]*", "】" & vbLf)
        ' Strips trailing LFs.
        strNewText = Regex.Replace("" & strNewText, "\n+$", "")
        ' When the text ends with line breaks followed by a closing </sup>, the breaks are removed
        ' so the tag joins the previous line; 117 does the same for </sub>.
        strNewText = Regex.Replace("" & strNewText, "\n+" & Regex.Escape("</sup>") & "\s*$", "</sup>")
        strNewText = Regex.Replace("" & strNewText, "\n+" & Regex.Escape("</sub>") & "\s*$", "</sub>")
        ' Removes the LF that step 113 inserts when the text begins with 【.
        strNewText = Regex.Replace("" & strNewText, "^\n+", "")
        strNewText = Replace(strNewText, WIDE_SPACE_ESCAPE, "　")
        strNewText = Regex.Replace("" & strNewText, "^(\s|" & Regex.Escape("　") & ")+" & Regex.Escape("【"), "【")

        ' Always returns a string, never Nothing.
        Return "" & strNewText
    End Function

    Public Shared Function GetClaimWords(ByVal spe As SpecificationData, ByVal clm As ClaimData, ByVal blnGetFlg As Boolean, ByVal oWin As Word.Window,
                                         ByVal rbn As rbnCW, ByVal lstAcceptWord As List(Of String), Optional ByVal astrID As String() = Nothing,
                                         Optional dicSuperLow As Dictionary(Of String, List(Of String)) = Nothing) As List(Of clsPatStory_Common_CW_BL.ClaimWords)
        Dim strID As String
        Dim astrFormInfo() As DataRow
        Dim strWord As String
        Dim lstWords As New List(Of clsPatStory_Common_CW_BL.ClaimWords)
        Dim i As Integer
        Dim strAllWords As String = ""
        Dim lstCTWI As List(Of ClaimTextWordInfo)
        Dim lstID As New List(Of String)
        ' astrID names the sections to process one by one; when it is Nothing, only the combined
        ' "ALL" pass runs.
        If Not astrID Is Nothing Then
            lstID.AddRange(astrID)
        End If
        ' Null inputs are replaced with empty data objects, so the loops below run zero times
        ' instead of failing.
        If spe Is Nothing Then spe = New SpecificationData("", False, False, Nothing)
        If clm Is Nothing Then clm = New ClaimData("", False, Nothing)
        lstCTWI = New List(Of ClaimTextWordInfo)
        For Each clm_data As PSItemData In clm.ClaimList
            ' Only claims with a numeric number get a ClaimTextWordInfo, and this one list is
            ' passed to every GetClaimWordsSub call.
            If Not clm_data.IsNumericNo Then Continue For
            lstCTWI.Add(New ClaimTextWordInfo(clm_data.Number, clm_data.Text, oWin, rbn, lstAcceptWord, dicSuperLow))
        Next
        ' Selects form-info rows with a filter built from "CLAIM" by
        ' clsUtil_CW.ConvSQLChar_WhereEqual; each row supplies one section ID.
        astrFormInfo = m_dtFormInfo.Select("ID  " & clsUtil_CW.ConvSQLChar_WhereEqual("CLAIM", True))

        For i = 0 To astrFormInfo.Length - 1
            strID = "" & astrFormInfo(i)("ID")
            ' All specification items with this ID are joined, each followed by an LF.
            Dim lstSpe = spe.SpecificationItemList.FindAll(Function(x) x.ID = strID)
            strWord = ""
            For Each sp As PSItemData In lstSpe
                strWord &= sp.Text & vbLf
            Next
            If lstID.Contains(strID) Then
                '請求項はそれぞれに検索するためにここで単語取得
                Call GetClaimWordsSub(strID, strWord, lstCTWI, lstWords, blnGetFlg, oWin, rbn, lstAcceptWord)
            End If
            ' Every section's text is added to strAllWords, whether or not it was processed on its
            ' own.
            strAllWords &= strWord & vbLf
        Next

        '図の説明の単語も取得
        strWord = ""
        ' The figure explanations form one more section under the fixed ID "FIGURE_EXPLAIN".
        For Each spe_data As PSItemData In spe.FigureExplanationList
            strWord &= spe_data.Text & vbLf
        Next
        If lstID.Contains("FIGURE_EXPLAIN") Then
            '図の説明はそれぞれに検索するためにここで単語取得
            Call GetClaimWordsSub("FIGURE_EXPLAIN", strWord, lstCTWI, lstWords, blnGetFlg, oWin, rbn, lstAcceptWord)
        End If
        strAllWords &= strWord & vbLf

        '請求項をすべてまとめたものを処理する
        Call GetClaimWordsSub("ALL", strAllWords, lstCTWI, lstWords, blnGetFlg, oWin, rbn, lstAcceptWord)

        ' lstWords is the same list passed to every GetClaimWordsSub call above, so it carries
        ' whatever those calls added, in call order: per-section calls first, the ALL call last.
        Return lstWords
    End Function

    Public Shared Function GetTextWordList(ByVal strText As String, Optional ByVal blnGetNumUnit_ChemSign As Boolean = False, Optional ByVal blnIncludeOrdinal As Boolean = True, Optional lstAcceptWord As List(Of String) = Nothing, Optional ByVal blnGetFlg As Boolean = False, Optional oWin As Word.Window = Nothing, Optional rbn As rbnCW = Nothing) As TextWordList
        Dim lstJapanese As List(Of clsPatStory_Common_CW_BL.WordCountInfo)
        Dim lstNumUnit As List(Of clsPatStory_Common_CW_BL.WordCountInfo) = Nothing
        Dim lstChemSign As List(Of clsPatStory_Common_CW_BL.WordCountInfo) = Nothing
        Dim ciw As New clsPatStory_Common_CW_BL.ClaimWordsInfo(True)
        lstJapanese = New List(Of clsPatStory_Common_CW_BL.WordCountInfo)
        Dim lstWords As New List(Of clsPatStory_Common_CW_BL.WordCountInfo)
        Dim strWarnWord As String = ""
        Dim lstCommaInfo As New List(Of String)
        Dim strWords As String = ""
        Dim mcMatches As MatchCollection

        ' Empty text returns an empty word list with Nothing for both optional lists; strText
        ' itself must not be Nothing, because .Length is read.
        If strText.Length = 0 Then
            Return New TextWordList(lstWords, lstNumUnit, lstChemSign)
        End If
        ' When the AI pre-check returns True, extraction is skipped and the same empty result is
        ' returned.
        If clsAILink.AI_PreCheck() Then
            Return New TextWordList(lstWords, lstNumUnit, lstChemSign)
        End If

        '除外語彙情報はコピーを使用する
        Dim dtRes As DataTable = ciw.dtExcept.Copy

        Dim strParseText As String

        strParseText = strText

        ' Tags are removed and "・" becomes "＠"; the next step turns number-号 designations such as
        ' "12-3号" or "5,6号" into line breaks.
        strParseText = clsUtil_CW.RemoveTextTag(strParseText, False)
        strParseText = Replace(strParseText, "・", "＠")
        '号は除外する
        strParseText = Regex.Replace("" & strParseText, "\d+([\-‐－―,，/／]\d+)*号", vbLf)

        Dim strNumberFilteredText As String = strParseText
        Dim strOrdinalPattern As String = ""
        Dim lstAIParseText As List(Of String)
        Dim i As Integer
        Dim intPad As Integer
        Dim aryParseText() As String
        Dim strWord As String
        Dim itemInfo As clsPatStory_Common_CW_BL.WordCountInfo

        If blnIncludeOrdinal Then
            strOrdinalPattern = "第(\d+|[一二三四五六七八九十])的?(([,，､、]|以及|和|或者|或是|或|到)第(\d+|[一二三四五六七八九十])的?)?"
        Else
            ' When ordinals are excluded, forms such as "第3" or "第三的" become an ideographic space
            ' in the filtered copy only; the AI branch works on strParseText, which still holds
            ' them.
            strNumberFilteredText = Regex.Replace("" & strNumberFilteredText, "第(\d+|[一二三四五六七八九十])的?", "　")
        End If

        If blnGetFlg Then
            ' rbn and oWin must be supplied when blnGetFlg is True, because the sign names come
            ' from rbn.GetlstSignNameInfo(oWin).
            Dim lstSignName As List(Of KeyValuePair(Of String, String)) = rbn.GetlstSignNameInfo(oWin)
            ' Keeps distinct non-empty sign names, longest first, so a long name is consumed
            ' before any shorter name inside it is searched.
            Dim lstWordList As List(Of String) = (From key In lstSignName Where key.Value <> "" Order By key.Value.Length Descending Distinct Select key.Value).ToList
            Dim filteredTextLoop As String = strNumberFilteredText
            For Each strword0 In lstWordList
                ' Matches are taken from the text as it was before this name's replacement, so
                ' each occurrence counts once; with names "ABC" and "AB" in "ABC AB", "ABC" counts
                ' 1 and becomes an LF, and then "AB" also counts only 1.
                Dim regex2 As MatchCollection = Regex.Matches("" & filteredTextLoop, Regex.Escape(strword0))
                For Each strWordMatcher As Match In regex2
                    strWord = "" & strWordMatcher.Value
                    ' The first match already replaces every occurrence, so the repeats on later
                    ' matches change nothing.
                    filteredTextLoop = Regex.Replace("" & filteredTextLoop, Regex.Escape(strword0), vbLf)
                    Call AddWordCount(lstJapanese, strword0, "")
                Next
            Next

        Else

            ' Sentences split at "。" go to the AI engine, which must return one space-separated
            ' token string per sentence.
            aryParseText = strParseText.Split("。"c)
            lstAIParseText = New List(Of String)
            Dim resultFlg As String = clsAILink.AI_Post(aryParseText, lstAIParseText)
            ' Result "1" means the call failed (NG001), and a reply whose count differs from the
            ' sentence count is rejected (NG002); in both cases lstJapanese stays empty and only
            ' the later stages run.
            If resultFlg = "1" Then
                clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.WAR, "中断", "AI引擎的通信失败。无法正确提取语句。" & vbCrLf & "(NG001)")
            ElseIf aryParseText.Length = lstAIParseText.Count Then
                For i = 0 To lstAIParseText.Count - 1
                    Dim strParse1 As String = aryParseText(i)
                    Dim strParseText1 As String = lstAIParseText(i)

                    '20190521 AIから空データが返ってくるようになったため、ifを追加
                    If strParseText1.Trim() = "" Then
                        Continue For
                    End If

                    ' A token is counted unless it is blank, consists only of hyphen-like
                    ' characters, equals one of two excluded words, or ends with one of the listed
                    ' structural suffixes.
                    For Each word As String In strParseText1.Split(" "c)
                        If word.Trim().Length = 0 Then
                            Continue For
                        End If
                        Dim strTrimWord As String = Regex.Replace("" & word, "[\-‐―－]+", "")
                        If strTrimWord.Length = 0 Then Continue For
                        If System.Text.RegularExpressions.Regex.IsMatch(word, "^(特征|图)$") Then Continue For
                        If System.Text.RegularExpressions.Regex.IsMatch(word, "(结构示意图|参见图|参阅图|实施方案|实施方式|实施例|权利要求|附图|如图|权利|要求|说明|发明|示例)$") Then Continue For
                        Call AddWordCount(lstJapanese, word, "")
                    Next
                Next
            Else
                clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.WAR, "中断", "AI引擎的通信失败。无法正确提取语句。" & vbCrLf & "(NG002)")
            End If

        End If

        '2013/7/29 一文字単語は除外する
        lstJapanese = lstJapanese.FindAll(Function(x) x.Word.Length > 1).ToList

        '5月2日会議次第(2)：デバッグ機能
        '請求項抽出の際に「特徴、図...」が取得されてしまうため（再度の取得で上書きされ問題はない）
        '表示されないようにする。
        lstJapanese = lstJapanese.FindAll(Function(x) Not Regex.IsMatch(x.Word, "^(特征|图)$")).ToList

        '要注意キーワードが含まれていればトリミングを行う
        '除外語彙CSVを使用する
        If lstJapanese.Count > 0 Then
            ' Single-character words and the two excluded words have just been removed from both
            ' branches' results; here the copied exclusion table gives the rows with WORD_TYPE
            ' 関連要注意語彙 and EXCEPT_TYPE Equal, or none if it lacks a WORD_TYPE column.
            Dim drTarget() As DataRow = (From dataRow1 As DataRow In dtRes.Rows
                                         Where dtRes.Columns.Contains("WORD_TYPE") AndAlso "" & dataRow1("WORD_TYPE") = clsPatStory_Common_CW_BL.ClaimWordsInfo.WORD_TYPE.関連要注意語彙.ToString AndAlso
                                             "" & dataRow1("EXCEPT_TYPE") = clsPatStory_Common_CW_BL.ClaimWordsInfo.EXCEPT_TYPE.Equal.ToString).ToArray()
            ' Both patterns come from the same selected rows, one built for Equal and one for
            ' Finish matching; either may be empty, which turns its check off.
            Dim strExWordEq As String = GetExceptWordPtn(drTarget, clsPatStory_Common_CW_BL.ClaimWordsInfo.EXCEPT_TYPE.Equal)
            Dim strExWordFin As String = GetExceptWordPtn(drTarget, clsPatStory_Common_CW_BL.ClaimWordsInfo.EXCEPT_TYPE.Finish)

            i = 0

            ' Uses an index-driven While instead of For Each, because entries inserted at i+1
            ' during the pass must also be visited.
            While i <= lstJapanese.Count - 1

                itemInfo = lstJapanese(i)
                strWord = itemInfo.Word

                ' This count is carried over to whichever word ends up recorded for this entry.
                intPad = itemInfo.Count
                Dim lstOrgText As List(Of String) = itemInfo.OriginalTextList

                '除外語彙との部分一致により省略された語彙をトリミングする

                '除外語彙との部分一致に該当した場合
                If strWarnWord = "" OrElse (strExWordEq <> "" AndAlso Regex.IsMatch("" & strWord, String.Concat("^", strExWordEq, "$"))) Then
                    strWords = strWord
                Else
                    strWords = Regex.Replace("" & strWord, String.Concat("(", strWarnWord, ")"), AddressOf RemoveMatchString)
                End If


                '②要注意キーワードに一致する文字列が語彙中に含まれている場合、
                'その前の文字列が除外語彙部分一致する文字列であれば、
                '前方の文字列を語彙と見なし、以下のように処理する。
                Dim blnFinishExcept As Boolean = False
                If Not blnFinishExcept Then
                    If strExWordFin <> "" Then
                        ' The Finish pattern is tested only at the end of the word.
                        Dim matchCut As Match = Regex.Match("" & strWords, String.Concat(strExWordFin, "$"))
                        If matchCut.Success Then
                            Dim strCatWord As String
                            '除外度フラグをtrueとする
                            blnFinishExcept = True

                            ' The part before the match becomes the new word: "ABCxyz" with a
                            ' Finish match "xyz" at index 3 gives "ABC", and each original text
                            ' loses its trailing "xyz". A match covering the whole word leaves
                            ' nothing recorded.
                            strCatWord = Left(strWord, matchCut.Index)
                            If "" & strCatWord <> "" Then
                                '前方語彙作成（除外箇所は置換）
                                Dim lstOrgCatText As New List(Of String)
                                For Each strCatText As String In lstOrgText
                                    lstOrgCatText.Add(Regex.Replace("" & strCatText, Regex.Escape("" & matchCut.Value) & "$", ""))
                                Next

                                ' When AddWordCount returns False, the prefix goes into
                                ' lstJapanese instead, either merged into an existing entry's
                                ' count and original texts without duplicates, or inserted right
                                ' after the current position so that the next iteration processes
                                ' it.
                                If Not AddWordCount(lstWords, strCatWord, intPad, False, lstOrgCatText) Then
                                    Dim afterItemInfo As clsPatStory_Common_CW_BL.WordCountInfo = lstJapanese.Find(Function(x) x.Word = strCatWord)
                                    If afterItemInfo Is Nothing Then
                                        lstJapanese.Insert(i + 1, New clsPatStory_Common_CW_BL.WordCountInfo(strCatWord, intPad, lstOrgCatText, ""))
                                    Else
                                        With afterItemInfo
                                            .Count += intPad
                                            'ここ注意
                                            Dim lstCatOrgTex As List(Of String) = afterItemInfo.OriginalTextList
                                            For Each strData As String In lstOrgCatText
                                                If Not lstCatOrgTex.Contains(strData) Then
                                                    lstCatOrgTex.Add(strData)
                                                End If
                                            Next
                                        End With
                                    End If
                                End If

                            End If

                        End If
                    End If
                End If

                '結果を追加（有意パターンが除外パターンに該当していた場合は追加しない）
                If Not blnFinishExcept Then
                    ' A word that matched the Finish pattern is not recorded itself; only its
                    ' prefix is.
                    Call AddWordCount(lstWords, strWord, intPad, True, lstOrgText)
                End If

                i = i + 1
                If i > lstJapanese.Count - 1 Then
                    Exit While
                End If
            End While

        End If

        ' The unit and chemical-sign lists are built only on request and only when their
        ' co-occurrence tables have rows; otherwise they stay Nothing.
        If blnGetNumUnit_ChemSign Then
            If ciw.dtUnit.Rows.Count > 0 Then

                lstNumUnit = New List(Of clsPatStory_Common_CW_BL.WordCountInfo)

                ' Units are searched in a new copy made from strParseText by
                ' ReplaceReservedNumWordToWideSpace, not in the ordinal-filtered text.
                strNumberFilteredText = ReplaceReservedNumWordToWideSpace(strParseText)

                Dim lstNumberUnit As New List(Of String)

                '共起単語リストから単位のリストを作成
                '文字数の多い順にソートする
                For i = 0 To ciw.dtUnit.Rows.Count - 1
                    strWord = "" & ciw.dtUnit.Rows(i)("WORD")
                    If strWord <> "" AndAlso Not lstNumberUnit.Contains(strWord) Then
                        lstNumberUnit.Add(strWord)
                    End If
                Next

                ' Longest units first.
                lstNumberUnit = (From key As String In lstNumberUnit Order By key.Length Descending).ToList

                For i = 0 To lstNumberUnit.Count - 1

                    strWord = lstNumberUnit(i)

                    Dim strTargetText As String = "" & strNumberFilteredText
                    ' Placeholder {0} takes the unit and {1} the thousands group "([,，]\d{3})*".
                    ' The alternatives cover "N unit 以上 M unit 以下/未满", single values, and ranges
                    ' joined by ～, 或 or 到, each number optionally signed and decimal, e.g.
                    ' "1,000.5mm".
                    Dim strWholePattern As String = clsUtil_CW.GetStringFormat("([\-－‐]?\d+{1}[\.．]?\d*{0}以上[\-－‐]?\d+{1}[\.．]?\d*{0}(以下|未满)|[\-－‐]?\d+{1}[\.．]?\d*((～|或|到)[\-－‐]?\d+{1}[\.．]?\d*)?{0})", strWord, "([,，]\d{3})*")

                    Dim regColl As MatchCollection = Regex.Matches(strTargetText, strWholePattern)

                    For Each matchUnit As Match In regColl
                        '単語が含まれていた場合、
                        '該当する文字列と、その前の文字列（最大5文字）と連結した文字列を取得し、
                        'それをOriginalTextとして語彙リストに追加する
                        Dim iMaxLeftLen As Integer = 5
                        ' Match.Index is 0-based while Mid is 1-based, so Mid(text, Index-4, 5)
                        ' returns the five characters just before the match; Index 10 gives
                        ' 1-based positions 6–10, i.e. zero-based 5–9.
                        Dim iIndex As Integer = matchUnit.Index - iMaxLeftLen + 1
                        ' Near the start the window shrinks: Index 2 gives iIndex -2, so the
                        ' length becomes 2 and Mid(text, 1, 2) returns the two preceding
                        ' characters; Index 0 gives length 0.
                        If iIndex < 1 Then
                            iMaxLeftLen = iMaxLeftLen + iIndex - 1
                            iIndex = 1
                        End If
                        ' The matches came from this same text, so the indices line up.
                        Dim strLeftText As String = Mid(strNumberFilteredText, iIndex, iMaxLeftLen)
                        Dim strOrgText As String = String.Concat(strLeftText, matchUnit.Value)
                        Call AddWordCount(lstNumUnit, matchUnit.Value, strOrgText)
                    Next

                Next
            End If
            If ciw.dtChemSign.Rows.Count > 0 Then

                lstChemSign = New List(Of clsPatStory_Common_CW_BL.WordCountInfo)

                ' Chemical signs are searched in strParseText, independently of the unit pass.
                strNumberFilteredText = strParseText

                Dim lstChemSign2 As New List(Of String)

                '共起単語リストから化学記号のリストを作成
                '文字数の多い順にソートする
                For i = 0 To ciw.dtChemSign.Rows.Count - 1
                    strWord = "" & ciw.dtChemSign.Rows(i)("WORD")
                    ' Keeps distinct non-empty signs, then sorts them longest first.
                    If strWord <> "" AndAlso Not lstChemSign2.Exists(Function(waku As String) waku = strWord) Then
                        lstChemSign2.Add(strWord)
                    End If
                Next

                lstChemSign2 = (From key As String In lstChemSign2 Order By key.Length Descending).ToList

                For i = 0 To lstChemSign2.Count - 1

                    strWord = lstChemSign2(i)

                    mcMatches = Regex.Matches("" & strNumberFilteredText, Regex.Escape(strWord))

                    Dim lstTextWords As New List(Of String)
                    For Each matchChem As Match In mcMatches

                        Dim numWord As String = matchChem.Value
                        lstTextWords.Add(numWord)
                        Call AddWordCount(lstChemSign, numWord, "")
                    Next

                    ' After counting, each matched sign is replaced by "＠" so a shorter sign later
                    ' in the list cannot match inside it; for example, "NaCl" is consumed before
                    ' "Na" is searched.
                    lstTextWords = (From key As String In lstTextWords Order By Len(key) Descending).Distinct.ToList
                    For Each strWordText In lstTextWords
                        strNumberFilteredText = Replace(strNumberFilteredText, strWordText, "＠")
                    Next

                Next

            End If
        End If

        ' lstNumUnit and lstChemSign are Nothing unless their passes ran.
        Return New TextWordList(lstWords, lstNumUnit, lstChemSign)
    End Function

End Class

' Inserts invisible item-separator tags into document text wherever item keywords from the
' in-memory tables m_dtDocItem and m_dtDocKeyword are found, and offers helpers that look up
' document-title and special keywords and expand sign ranges. SetItemDelimiter is the entry point
' for one parent item: it hides reference-number texts in application documents, collects the
' child keywords and hands them to SetItemDelimiter_Sub. That routine calls InsertDelimiter once
' per distinct matched text, and SetItemDelimiter then recurses into inheritable children. The
' text is passed ByRef through the whole chain and rewritten in place, so each step sees the tags
' placed before it. Placeholders written before tagging are put back only after all insertions.
Option Strict Off
Option Explicit On

Imports System.Text.RegularExpressions
Imports System.Data.OleDb
Imports System.Collections.Generic
Imports AddInDBMng_CW.clsUtil_CW

Partial Public Class clsPatStory_DocCommon_CW

    '『 Const 』----------------------------------------------------------------------------------------------------------

    ''' <summary>文書テキストに項目区切り文字を設定する</summary>
    Private Shared Sub SetItemDelimiter(ByRef strText As String, _
                                        ByVal strDocID As String, _
                                        ByVal strParentID As String, _
                                        ByVal strParentItemName As String, _
                                        ByVal dtc As DataCheck)

        ' Tags the keyword occurrences of the children of strParentID in strText. The order of
        ' steps matters: reference numbers are hidden first so they are not tagged, then keywords
        ' passing FuncHeydKeyWord are tagged, then texts tied to same-item keywords are hidden
        ' while the remaining keywords are tagged, and finally inheritable children are handled by
        ' recursion with the child as parent. strParentItemName is passed unchanged into every
        ' recursive call and is only used in warnings.
        Dim strSepKeyWord As String    'セパレート後キーワード(区切り文字にセパレートする単位)

        Dim drDoc() As DataRow
        Dim drItem() As DataRow
        Dim drKeyWord() As DataRow
        Dim return_CountUpAlphabet As New List(Of String)

        Dim adrRangeKeyWord() As DataRow

        Dim i As Integer

        Dim retCountUpAlphabet As New List(Of String)
        Dim lstParentItemId As New List(Of String)

        Dim isPATENTFLG As Boolean = False    '請求の範囲のみ特許フラグで文書が分かれているための対処
        Dim ExistApplicationTitle As Boolean = False    '値が存在している場合=True

        Dim titlePattern As String
        Dim m As Match
        Dim rc As Integer
        Dim Myseirino As String = ""
        Dim lstSeirino As New List(Of String)
        Dim UntitleText As String

        ' Only for the application document at its top level: the position of the first PRIORITY
        ' keyword match becomes the boundary rc, and each SEIRI_NO keyword text starting after it
        ' is swapped for a fixed placeholder, so the keyword passes below cannot put separator
        ' tags inside it.
        If strDocID = "APPLICATION" AndAlso strParentID = "DOC_APPLICATION" Then
            drDoc = m_dtDocKeyword.Select("DOC_ID " & ConvSQLChar_WhereEqual("APPLICATION", False) & " AND ID " & ConvSQLChar_WhereEqual("PRIORITY", False))
            titlePattern = "(" & GetKeyWordPattern(drDoc, False) & ")"
            m = Regex.Match("" & strText, titlePattern)
            If m.Success Then
                rc = m.Index
                drDoc = m_dtDocKeyword.Select("DOC_ID " & ConvSQLChar_WhereEqual("APPLICATION", False) & " AND ID " & ConvSQLChar_WhereEqual("SEIRI_NO", False))
                titlePattern = "(" & GetKeyWordPattern(drDoc, False) & ")"
                UntitleText = strText
                ' Right-to-left matching means each replacement happens behind the matches still
                ' to come, so their indexes into strText stay valid. Inserting at position 0
                ' leaves lstSeirino in text order: matches at indexes 40 and then 10 end up as
                ' [text at 10, text at 40], which RestoreSeirino relies on.
                Dim Mymatches As MatchCollection = Regex.Matches("" & UntitleText, titlePattern, RegexOptions.RightToLeft)
                For Each m In Mymatches
                    If m.Index > rc Then
                        isPATENTFLG = True
                        Myseirino = m.Value
                        lstSeirino.Insert(0, m.Value)
                        ' Left keeps the m.Index characters before the match (Index is zero-based)
                        ' and Mid resumes just after it (Mid is one-based), so only the matched
                        ' characters are replaced. The {0} is part of the literal and is not
                        ' filled in.
                        strText = Left(strText, m.Index) _
                        & "＠＃＆＠＃＆ESCAPE_{0}＆＠＃＠＃" _
                        & Mid(strText, m.Index + m.Length + 1)
                    End If
                Next m
            End If
        End If


        '収録要件が0の場合
        drItem = m_dtDocItem.Select("DOC_ID " & ConvSQLChar_WhereEqual(strDocID, False) & " AND PARENT_ID = '" & ConvEscSingleQuot(strParentID) & "' AND ITEM_TYPE " & ConvSQLNum_WhereEqual(2, True))
        '定型要件Aとキーワード項目が存在しない場合
        If drItem.Length = 0 Then
            ' The placeholders must be undone on this early exit too, or they would stay in the
            ' returned text.
            RestoreSeirino(strText, lstSeirino)
            Exit Sub
        End If
        ' Builds a quoted IN list of the distinct child IDs; lstParentItemId keeps the same IDs in
        ' first-seen order for the recursion step at the end. The list cannot be empty here
        ' because drItem has at least one row.
        Dim ItemsWhere As String = " IN ("
        Dim sameCnt As Integer
        Dim aId As String
        For sameCnt = 0 To drItem.Length - 1
            aId = "" & drItem(sameCnt).Item("ID")
            If Not (lstParentItemId.Contains(aId)) Then
                If (lstParentItemId.Count > 0) Then
                    ItemsWhere = ItemsWhere & ","
                End If
                ItemsWhere = ItemsWhere & ConvSQLChar(aId)
                lstParentItemId.Add(aId)
            End If
        Next
        ItemsWhere = ItemsWhere & ")"


        drKeyWord = m_dtDocKeyword.Select("DOC_ID " & ConvSQLChar_WhereEqual(strDocID, False) & " AND ID " & ItemsWhere)
        Dim SameItemIDs As New List(Of SameItemID)
        For Each keyWordEle As DataRow In drKeyWord
            Dim itemId As String = "" & keyWordEle.Item("ID")
            Dim keyWord As String = "" & keyWordEle.Item("KEYWORD")

            ' Finds keyword rows whose SAME_ITEM_ID points at this child. The search runs over the
            ' whole keyword table, not only rows of strDocID.
            Dim docItemList() As DataRow = m_dtDocKeyword.Rows.Cast(Of DataRow)().Where(Function(x) x.Field(Of String)("SAME_ITEM_ID") = itemId).ToArray

            For Each sameItemEle As DataRow In docItemList

                Dim subItemId As String = "" & sameItemEle.Item("ID")

                ' Walks up the item tree through PARENT_ID until an item directly under
                ' strParentID is reached; a chain that ends at a missing item is dropped. For
                ' example, a row whose item has parent P1, whose parent is strParentID, is
                ' recorded as (child ID, keyword, P1).
                While True
                    Dim itemList() As DataRow = m_dtDocItem.Rows.Cast(Of DataRow)().Where(Function(x) x.Field(Of String)("ID") = subItemId).ToArray
                    If itemList.Length = 0 Then
                        Exit While
                    End If
                    Dim parentId As String = "" & itemList(0).Item("PARENT_ID")
                    If parentId = strParentID Then
                        SameItemIDs.Add(New SameItemID(itemId, keyWord, subItemId))
                        Exit While
                    End If
                    subItemId = parentId
                End While
            Next sameItemEle
        Next keyWordEle

        ' These keywords are tagged first, on text where nothing but the reference numbers has
        ' been hidden.
        adrRangeKeyWord = drKeyWord.Where(AddressOf FuncHeydKeyWord).ToArray()

        If adrRangeKeyWord.Length > 0 Then

            SetItemDelimiter_Sub(strText, strDocID, strParentID, dtc, adrRangeKeyWord, retCountUpAlphabet)

        End If

        ' Second pass: inside each tagged segment whose item ID has same-item entries, texts
        ' matching those entries' keywords are replaced by numbered placeholders, the remaining
        ' keywords are tagged, and the hidden texts are put back.
        If (SameItemIDs.Count > 0) Then
            Dim dicResult As New List(Of KeyValuePair(Of String, String))()
            Dim preResultIdx As Integer = 0
            ' Splitting gives the text before the first tag as element 0 and one element per tag
            ' after it; rejoining with the same delimiter below rebuilds the text unchanged apart
            ' from the replacements.
            Dim preSplitStrs As String() = Split(strText, DOC_ITEM_DELIMITER)
            Dim preResultStr As String = ""
            For preIdx As Integer = 0 To preSplitStrs.Length - 1
                Dim isAdd As Boolean = False
                Dim preCell As String = preSplitStrs(preIdx)
                ' Because . does not cross a newline, the greedy .+ captures everything before the
                ' last ITEM_ID_DELIMITER on the segment's first line, which is where
                ' InsertDelimiter writes the item ID.
                Dim idRegText As String = "^(.+)" & ITEM_ID_DELIMITER
                Dim idMatch As Match = Regex.Match("" & preCell, idRegText)
                If idMatch.Success Then
                    Dim strd As New clsPatStory_DocCommon_CW.SameIDItem()
                    strd.ItemID = idMatch.Groups(1).Value
                    Dim itemIdCollec As List(Of SameItemID) = SameItemIDs.FindAll(AddressOf strd.FuncItem)
                    If itemIdCollec.Count > 0 Then
                        For Each item As SameItemID In itemIdCollec
                            Dim itemKeyCollec As New List(Of String)
                            Dim KeyReg As String = item.KeyWord
                            ' KeyWord is used as a regular expression; distinct matched texts are
                            ' collected so each gets one placeholder.
                            Dim keyMatches As MatchCollection = Regex.Matches("" & preCell, KeyReg)
                            For Each keyM As Match In keyMatches
                                Dim keyStr As String = keyM.Value
                                If Not (itemKeyCollec.Contains(keyStr)) Then
                                    itemKeyCollec.Add(keyStr)
                                End If
                            Next keyM
                            If (itemKeyCollec.Count > 0) Then
                                ' Longer texts are hidden first so that a shorter text contained
                                ' in a longer one cannot break it: with matches ab and abc,
                                ' replacing ab first would leave the placeholder followed by c,
                                ' and abc would no longer be found.
                                itemKeyCollec = itemKeyCollec.OrderByDescending(Function(num) num.Length).ToList()
                                For Each keyItem As String In itemKeyCollec
                                    ' preResultIdx runs across all segments and items, so every
                                    ' placeholder is distinct and dicResult maps each one back to
                                    ' its text.
                                    Dim retOrderStr As String = GetStringFormat("＠＃＆＠＃＆ESCAPE_{0}＆＠＃＠＃", preResultIdx.ToString())
                                    preCell = Replace(preCell, keyItem, retOrderStr)
                                    dicResult.Add(New KeyValuePair(Of String, String)(retOrderStr, keyItem))
                                    preResultIdx = preResultIdx + 1
                                Next keyItem
                            End If
                        Next item
                    End If
                End If
                If preIdx > 0 Then
                    preResultStr = preResultStr & DOC_ITEM_DELIMITER
                End If
                preResultStr = preResultStr & preCell
            Next preIdx
            strText = preResultStr
            ' The keywords that FuncHeydKeyWord did not pick are tagged now, while the same-item
            ' texts are hidden from them.
            adrRangeKeyWord = drKeyWord.Where(AddressOf FuncNoHeydKeyWord).ToArray()
            SetItemDelimiter_Sub(strText, strDocID, strParentID, dtc, adrRangeKeyWord, retCountUpAlphabet)
            ' Replace above swapped every occurrence of a text, so a placeholder may appear
            ' several times; this Replace restores all of them.
            For Each dicItem As KeyValuePair(Of String, String) In dicResult
                strText = Replace(strText, dicItem.Key, dicItem.Value)
            Next dicItem
        End If


        '再帰処理で求められたセパレートキーワードが親項目の場合も考えられるので、
        '再帰処理で求められたセパレートキーワード一覧を再検索し、
        '親項目なら再帰処理する
        lstParentItemId = lstParentItemId.Where(AddressOf FuncNumericOrNoNumeric).ToList()    '2014/02/26 追加

        ' Each child ID passing FuncNumericOrNoNumeric is looked up again under strParentID. A
        ' REQUIRED child adds a warning when dtc is given, and an INHERITABLE child is processed
        ' by a recursive call with its ID as the parent, so its own child keywords are tagged in
        ' the same text.
        For i = 0 To lstParentItemId.Count - 1
            strSepKeyWord = lstParentItemId.Item(i)
            drItem = m_dtDocItem.Select("DOC_ID " & ConvSQLChar_WhereEqual(strDocID, False) & " AND PARENT_ID = '" & ConvEscSingleQuot(strParentID) & "' AND ID " & ConvSQLChar_WhereEqual(strSepKeyWord, False))
            If drItem.Length > 0 Then
                '必須項目だった場合、警告データを出力する
                If ConvStrToBln(drItem(0).Item("REQUIRED")) AndAlso Not dtc Is Nothing Then
                    ' The message uses the item name from ItemNameHash for the document kind given
                    ' by dtc.IsTokkyo. The warning is added for each required child in the list,
                    ' whether or not its keyword was found.
                    dtc.AddWarn(strDocID, strParentID, strParentItemName _
                              , DataCheckWarn.CHECK_TYPE.STORY _
                              , DataCheckWarn.MEDIUM_TYPE.VCHECK_WARN_MEDIUM5 _
                              , DataCheckWarn.WARN_TYPE.VCHECK_WARN_REQUIRED _
                              , GetStringFormat("项""{0}""尚未描述。", _
                                                CStr(ItemNameHash(dtc.IsTokkyo).Item(strSepKeyWord))) _
                              , Nothing, Nothing, False)
                End If
                '継承項目でここにきた場合：継承中項目なので継承元へセパレートタグをセットするため再帰実行する
                If ConvStrToBln(drItem(0).Item("INHERITABLE")) Then
                    ' The recursive call works on text that already holds this level's tags and
                    ' placeholders; the reference numbers hidden at this level are restored only
                    ' by this call, after the recursion.
                    SetItemDelimiter(strText, strDocID, strSepKeyWord, strParentItemName, dtc)
                End If
            End If
        Next

        ' Restoring last keeps the hidden reference numbers out of every tagging pass above,
        ' including the recursive ones.
        RestoreSeirino(strText, lstSeirino)

    End Sub

    ''' <summary>Puts the hidden reference-number texts back, in text order.</summary>
    Private Shared Sub RestoreSeirino(ByRef strText As String, ByVal lstSeirino As List(Of String))
        ' Start 1 and count 1 swap only the first remaining placeholder each time, so the n-th
        ' list entry fills the n-th placeholder: with hidden texts X then Y, the first placeholder
        ' becomes X and the second becomes Y.
        For Each strSeirino As String In lstSeirino
            strText = Replace(strText, "＠＃＆＠＃＆ESCAPE_{0}＆＠＃＠＃", strSeirino, 1, 1)
        Next
    End Sub

    ''' <summary>
    ''' Tags every occurrence of each distinct text matched by the combined pattern of adr. Each
    ''' text goes to InsertDelimiter once, with no fixed ID and without the once flag, so all its
    ''' occurrences are tagged. The returned item ID is appended to lstID, and that ID is empty when
    ''' no keyword row fully matched the text.
    ''' </summary>
    Private Shared Sub SetItemDelimiter_Sub(ByRef strText As String, _
                                  ByVal strDocID As String, _
                                  ByVal strParentID As String, _
                                  ByVal dtc As DataCheck, _
                                  ByVal adr() As DataRow, _
                                    ByVal lstID As List(Of String))

        '(DBから取得したキーワードに一致した文字列の配列)
        Dim strKeyWordPattern As String = "(" & GetKeyWordPattern(adr, False) & ")"
        ' Matching runs once on the text before any insertion, and duplicates are dropped so each
        ' text is handed to InsertDelimiter only once, in order of first appearance.
        Dim hitPat As New List(Of String)
        Dim itmatch As MatchCollection = Regex.Matches("" & strText, strKeyWordPattern)
        Dim itm As Object
        For Each itm In itmatch
            Dim pat As String = itm.Value
            If Not (hitPat.Contains(pat)) Then
                hitPat.Add(pat)
            End If
        Next
        '　上記配列のすべてに以下の処理(条件：文字列 = キーワード)を行う


        For i As Integer = 0 To hitPat.Count - 1

            Dim blnExistDoc As Boolean = False
            Dim strCurKeyWord As String = hitPat.Item(i)
            ' blnExistDoc is a fresh local for each text, so the document-title result is not used
            ' here.
            Dim strID As String = InsertDelimiter(strDocID, strParentID, strCurKeyWord, False, dtc, strText, blnExistDoc, "")    'キーワードに一致する項目タグにIDを登録する
            lstID.Add(strID)

        Next

    End Sub

    ''' <summary>
    ''' 文字列にセパレートタグを入れる
    ''' </summary>
    ''' <param name="strDocID">文書ID</param>
    ''' <param name="strParentID">親項目ID</param>
    ''' <param name="strKeyWord">実際の項目名（キーワードと一致せん場合）</param>
    ''' <param name="blnInsertDelimiterOnce">タグを一度だけ挿入するか</param>
    ''' <param name="strDocText">文書テキスト</param>
    ''' <param name="blnExistDoc">文書名項目のキーワードに一致したか</param>
    ''' <param name="strID">項目ID</param>
    Public Shared Function InsertDelimiter(ByVal strDocID As String _
                                 , ByVal strParentID As String _
                                 , ByVal strKeyWord As String _
                                 , ByVal blnInsertDelimiterOnce As Boolean _
                                 , ByVal dtc As DataCheck _
                                 , ByRef strDocText As String _
                                 , ByRef blnExistDoc As Boolean _
                                 , Optional ByVal strID As String = "") As String

        ' Finds the item ID and item number for strKeyWord unless strID is given, then wraps each
        ' standalone occurrence of the keyword in strDocText with a separator tag and returns the
        ' ID. When no keyword row matches, the returned ID is empty and tags are still inserted
        ' with that empty ID.
        Dim adrItem() As DataRow
        Dim adrKeyWord() As DataRow
        Dim drKeyWord As DataRow

        Dim blnIsDocTitle As Boolean  '当該項目収録すべき文書名項目を表すキーワードか（文書名を表す項目か）
        Dim blnIsRegacy As Boolean  'レガシー項目か

        Dim strItemNo As String = ""    '項目No

        Dim lngNum As Integer

        Dim lngEscapeLen As Integer        'エスケープ分の文字数
        Dim strSeparateTag As String
        Dim lngCurStartPos As Integer

        Dim strIsTokkyo As String
        Dim strIsPCT As String

        Dim strKeyWordPattern As String
        Dim rgtgt As Regex
        Dim mc As MatchCollection
        Dim m As Match

        Dim strText As String = ""

        Dim strInsertTextTmp As String
        Dim strInsertText As String

        Dim strTxt As String


        Dim IDWhere As String

        Dim imefullstr1 As String
        Dim imefullstr2 As String
        Dim imefullstr3 As String

        Dim lngCurPos As Integer

        '字下げ項目は項目番号不要
        lngNum = 0

        If strID = "" Then        '分割項目タグの場合ではない、つまり親項目タグの場合
            'キーワードと一致する項目タグの項目IDを取得
            adrItem = m_dtDocItem.Select("DOC_ID " & ConvSQLChar_WhereEqual(strDocID, False) & _
                                         " AND PARENT_ID = '" & ConvEscSingleQuot(strParentID) & _
                                         "'")

            ' Restricts the keyword rows to items directly under strParentID.
            IDWhere = " IN ("
            For i As Integer = 0 To adrItem.Length - 1
                If (i > 0) Then
                    IDWhere = IDWhere & ","
                End If
                IDWhere = IDWhere & ConvSQLChar("" & adrItem(i).Item("ID"))

            Next
            IDWhere = IDWhere & ")"
            adrKeyWord = m_dtDocKeyword.Select("DOC_ID " & ConvSQLChar_WhereEqual(strDocID, False) & " AND ID" & IDWhere)

            ' Rows are tried in the order Select returns them, and the first whose pattern matches
            ' the whole keyword text wins, because the pattern is anchored with ^ and $.
            For Each drKeyWord In adrKeyWord

                imefullstr1 = "" & drKeyWord.Item("KEYWORD")
                imefullstr2 = Regex.Replace("" & imefullstr1, "^\s*【文件名】\s*", "")
                imefullstr3 = imefullstr1

                If Regex.IsMatch("" & imefullstr3, "】[\s\S]+$") Then
                    imefullstr3 = "「" & imefullstr3 & "」"
                End If

                strKeyWordPattern = "^(" & GetKeyWordPattern(New DataRow() {drKeyWord}, False) & ")$"
                rgtgt = New Regex(strKeyWordPattern)
                m = rgtgt.Match("" & strKeyWord)
                If m.Success Then
                    strID = "" & drKeyWord.Item("ID")
                    '分割項目タグに埋める構成は
                    '親項目(改行)子項目
                    '子項目は親項目と同じ段落No

                    strInsertTextTmp = strID

                    '文書名項目タグの根拠キーワードか
                    blnIsDocTitle = ConvStrToBln(drKeyWord.Item("IS_DOC_TITLE"))
                    blnIsRegacy = ConvStrToBln(drKeyWord.Item("IS_REGACY"))

                    ' The OR keeps a True set by an earlier call, since blnExistDoc is ByRef.
                    blnExistDoc = blnIsDocTitle OrElse blnExistDoc

                    adrItem = m_dtDocItem.Select("DOC_ID " & ConvSQLChar_WhereEqual(strDocID, False) & _
                                                 " AND PARENT_ID = '" & ConvEscSingleQuot(strParentID) & _
                         "' AND ID " & ConvSQLChar_WhereEqual(strID, False))


                    ' NUMERIC of the matched item decides whether an item number is taken; lngNum
                    ' stays 0 when that item row is absent.
                    If adrItem.Length > 0 Then
                        lngNum = CInt(adrItem(0).Item("NUMERIC"))
                    End If

                    If lngNum <> 0 Then
                        ' The number is the ITEM_NO_GROUP capture of the matched keyword pattern.
                        ' strItemNo stays empty when NUMERIC is 0 or no row matched, and the tag
                        ' then carries an empty number.
                        strItemNo = m.Groups(ITEM_NO_GROUP).Value
                        If strItemNo <> "" Then
                            strInsertTextTmp = strInsertTextTmp & vbTab & strItemNo
                        End If
                    End If

                    strIsTokkyo = "" & drKeyWord.Item("IS_TOKKYO")
                    strIsPCT = "" & drKeyWord.Item("IS_PCT")

                    Exit For

                End If

            Next


            '文書名のタグが存在するかによって決まる
            If blnInsertDelimiterOnce Then
                ' With the once flag, the tag's last field becomes the matched keyword text
                ' followed by DOC_TITLE_DELIMITER; otherwise strText stays empty and that field
                ' adds nothing.
                strText = strKeyWord & DOC_TITLE_DELIMITER
            End If

        Else
            'キーワードと特定の項目ＩＤ(strID)と一致する項目を取得
            strText = strKeyWord
        End If


        'キーワードに一致する行を取得し、キーワード部にタグを設定する
        lngEscapeLen = 0
        ' Matches are taken from the copy strTxt while strDocText is rewritten, so positions in
        ' the copy must be shifted by lngEscapeLen.
        strTxt = strDocText
        ' The keyword must stand alone: it must come after the text start, a newline or 【, and
        ' before a newline, 】 or the text end, with only whitespace around it. The trimmed keyword
        ' is escaped, so it is matched literally here, unlike the pattern used to find the ID.
        rgtgt = New Regex("(^|[\n【])\s*" & _
                                 Regex.Escape("" & strKeyWord.Trim()) & _
                                 "\s*([\n】]|$)")
        mc = rgtgt.Matches("" & strTxt)
        For Each m In mc
            '既出文書であってもキーワードによる区切りタグは設定し直す

            strInsertText = TrimMultiLine(m.Value)


            '項目セパレート、項目ID、項目名、項目番号、項目テキスト、改行をタグで
            'はさんだ不可視のセパレート線を挿入する
            strSeparateTag = DOC_ITEM_DELIMITER _
                             & strID _
                             & ITEM_ID_DELIMITER _
                             & strInsertText _
                             & ITEM_NAME_DELIMITER _
                             & strItemNo _
                             & ITEM_NO_DELIMITER _
                             & Replace(strText, strKeyWord, strInsertText) _
                             & vbLf        'Replace関数：含まれる文字列を置換

            ' The whole match, boundary characters included, is replaced; only the leading
            ' boundary is written back in the middle case, and the trailing one is dropped. For
            ' example, in A, newline, 【K】, newline, B, the match 【K】 at index 2 gives A, newline,
            ' 【, the tag, newline, B, which grows the text by the tag length + 1 - 3.
            lngCurStartPos = m.Length


            ' An empty first group means the match began at the text start, which only the first
            ' match can do, so no shift has built up. An empty second group means it ends at the
            ' text end, and that part is cut by counting m.Length back from the current end, so no
            ' shift is needed there either.
            If "" & m.Groups(1).Value = "" Then

                '文字列の先頭に一致している
                strDocText = strSeparateTag _
                           & Mid(strDocText, lngCurStartPos + 1)

            ElseIf "" & m.Groups(2).Value = "" Then

                '文字列の末尾に一致している
                strDocText = Left(strDocText, strDocText.Length - lngCurStartPos) _
                           & strSeparateTag

            Else

                '中の方に存在する
                lngCurPos = m.Index + lngEscapeLen
                ' Left keeps the characters before the shifted match start, and Mid resumes after
                ' the full match length.
                strDocText = Left(strDocText, lngCurPos) _
                           & m.Groups(1).Value _
                           & strSeparateTag _
                           & Mid(strDocText, lngCurPos + lngCurStartPos + 1)

            End If

            ' With the once flag only the first occurrence is tagged.
            If blnInsertDelimiterOnce Then
                Exit For
            End If

            ' Matches were taken from the unchanged copy strTxt, so each later match index is
            ' moved right by the growth of earlier insertions; this adds the tag length and the
            ' re-inserted boundary length minus the matched length.
            lngEscapeLen = lngEscapeLen + (strSeparateTag.Length + m.Groups(1).Value.Length - lngCurStartPos)

        Next

        ' A strID passed in is returned unchanged.
        Return strID
    End Function

    ''' <summary>
    ''' 特許法ｷｰﾜｰﾄﾞが存在するか調査する
    ''' </summary>
    ''' <param name="strDocID">文書ID</param>
    ''' <param name="strText">キーワードの文字列</param>
    ''' <param name="blnIsTokkyo">特許フラグ</param>
    ''' <returns>判定結果(存在する:True, 存在しない:False)</returns>
    Private Shared Function ExistTokujitsuKeyWord(ByVal strDocID As String _
                             , ByVal strText As String _
                             , ByVal blnIsTokkyo As Boolean) As Boolean


        ' Tests strText against every keyword row of the document that has the given IS_TOKKYO
        ' flag and CONVERT_FLAG 2.
        Dim adrKeyWord() As DataRow
        Dim strKeyWordPattern As String
        Dim blnRet As Boolean

        '対象：DOC_KEYWORD用テーブル
        adrKeyWord = m_dtDocKeyword.Select("DOC_ID " & ConvSQLChar_WhereEqual(strDocID) & _
                                             " AND IS_TOKKYO " & ConvSQLChar_WhereEqual(ConvBlnToStr(blnIsTokkyo), False) & _
                                             " AND CONVERT_FLAG " & ConvSQLNum_WhereEqual(2) _
                                             , "PRIORITY")  '2013/02/06 追加

        ' Re-sorting by PRIORITY in descending order hands GetKeyWordPattern the highest-priority
        ' rows first, overriding the ascending sort from Select. Field(Of Integer) throws if a
        ' PRIORITY value is null or not an Integer.
        adrKeyWord = adrKeyWord.OrderByDescending(Function(num) num.Field(Of Integer)("PRIORITY")).ToArray()

        strKeyWordPattern = GetKeyWordPattern(adrKeyWord, False)

        ' With no rows the pattern is empty; returning early avoids testing an empty group, which
        ' would match any text.
        If strKeyWordPattern = "" Then
            Return False
        End If
        '上記文字列のうち一つでもヒットしていればTrue、それ以外の場合はFalse
        blnRet = Regex.IsMatch("" & strText, "(" & strKeyWordPattern & ")")

        Return blnRet

    End Function

    ''' <summary>
    ''' 文書名と一致するキーワードを取得する
    ''' </summary>
    ''' <param name="strDocID">文書ID</param>
    ''' <param name="strText">キーワードの文字列</param>
    ''' <param name="strOrgDocTitle">一致した元の文字列</param>
    ''' <returns>キーワードに一致した文書名(一致しない:空)</returns>
    Private Shared Function GetDocTitle(ByVal strDocID As String, ByVal strText As String, ByRef strOrgDocTitle As String) As String

        Dim m As Match
        Dim strKeyWordPattern As String
        Dim drKeyWord() As DataRow

        Dim DocTitle As String

        ' Cleared first so callers see an empty original text when nothing matches.
        strOrgDocTitle = ""

        'このパターンに一致した文字列を取得する
        'キーワード(優先度順)

        '対象：DOC_KEYWORDテーブル
        '・文書名項目タグの根拠キーワードである
        drKeyWord = m_dtDocKeyword.Select("DOC_ID " & ConvSQLChar_WhereEqual(strDocID) & _
                                          " AND IS_DOC_TITLE " & ConvSQLNum_WhereEqual(True) _
                                          , "PRIORITY")  '2013/02/06 追加

        ' Same priority ordering as in ExistTokujitsuKeyWord, over the rows flagged IS_DOC_TITLE.
        drKeyWord = drKeyWord.OrderByDescending(Function(num) num.Field(Of Integer)("PRIORITY")).ToArray()

        strKeyWordPattern = GetKeyWordPattern(drKeyWord, False)

        If strKeyWordPattern = "" Then
            Return ""
        End If

        ' The group is added only when the pattern is not blank.
        If TrimMultiLine(strKeyWordPattern) <> "" Then
            strKeyWordPattern = "(" & strKeyWordPattern & ")"
        End If

        m = Regex.Match("" & strText, strKeyWordPattern)

        If m.Success Then

            ' Only the first match in strText is used.
            strOrgDocTitle = m.Value

            ' Chooses how brackets are removed. When some 】 is followed, up to the end, by
            ' optional blanks and then non-blank characters only, each bracketed label is removed
            ' together with the blanks after it, so 【A】 B gives B. Otherwise only the bracket
            ' characters are dropped, so 【A】 gives A.
            If Regex.IsMatch("" & strOrgDocTitle, "】[" & ELEMENT_BLANK & "]*[^" & ELEMENT_BLANK & "]+$") Then

                'ex. 【書類名】 刊行物等提出書【発行】
                DocTitle = Regex.Replace("" & strOrgDocTitle, "【[^】]+】[" & ELEMENT_BLANK & "]*", "")

            Else

                'ex. 【書類名】刊行物等提出書
                DocTitle = Regex.Replace("" & strOrgDocTitle, "[【】]", "")

            End If

            Return DocTitle

        End If

        Return ""
    End Function

    ''' <summary>範囲指定記号から範囲の文字列一覧を返す</summary>
    ''' <param name="strSignStart">開始記号</param>
    ''' <param name="strSignEnd">終了記号</param>
    ''' <returns>範囲内の記号一覧</returns>
    Private Shared Function GetSignRangeList(ByVal strSignStart As String, ByVal strSignEnd As String) As List(Of String)

        ' Expands a pair of signs such as A to H, or a19 to a25, into every sign between them,
        ' both ends included; an empty list means the pair is not read as a range.
        Dim strBase As String = ""
        Dim m As Match
        Dim strStart As String
        Dim strEnd As String
        Dim blnExist As Boolean
        Dim lstRet As New List(Of String)
        '2013.09.21 数字に挟まれた1文字の許容に向けた追加_開
        Dim blnTolerance1TextBetweenNumber As Boolean
        Dim i As Integer
        Dim intStart As Integer
        Dim intEnd As Integer
        '2013.09.21 数字に挟まれた1文字の許容に向けた追加_閉

        Dim j As Integer
        Dim strChrHead As String
        Dim alphbet1 As Integer

        '2013.09.21 数字に挟まれた1文字の許容に向けた追加_開
        blnTolerance1TextBetweenNumber = False
        '2013.09.21 数字に挟まれた1文字の許容に向けた追加_閉

        If strSignStart = "" Then
            Return lstRet
        End If

        If strSignEnd = "" Then
            Return lstRet
        End If

        ' A pure-number sign paired with one containing any non-digit is rejected, whichever of
        ' the two comes first.
        If (Regex.IsMatch("" & strSignStart, "^\d+$") _
            AndAlso Regex.IsMatch("" & strSignEnd, "[^\d]")) Then
            Return lstRet
        End If

        If (Regex.IsMatch("" & strSignEnd, "^\d+$") _
            AndAlso Regex.IsMatch("" & strSignStart, "[^\d]")) Then
            Return lstRet
        End If

        ' Longer end signs must share a prefix with the start sign. The loop tries prefix lengths
        ' from Len(strSignStart)-1 down to 0, and Exit For means only the first, longest shared
        ' prefix is examined; length 0 always matches, so some prefix is always examined.
        If Len(strSignEnd) > 1 Then


            '主なパターン
            'strSignStart "(52)"
            'strSignEnd "(56)" 

            'strSignStart "a19"
            'strSignEnd "a56"

            'strSignStart "28a"
            'strSignEnd "56a"

            blnExist = False

            For i = Len(strSignStart) - 1 To 0 Step -1
                strBase = Left(strSignStart, i)

                If Left(strSignEnd, i) = strBase Then
                    '数字開始文字と数字終了文字で先頭記号が一致している場合
                    'strSignStart "(52)"
                    'strSignEnd "(56)"

                    'strSignStart= "52a"と一致する場合(末尾一致)
                    'strSignEnd = "56a"

                    '2013/01/21 修正箇所_開
                    '文字数が一致し、且つ、
                    '末尾一致するかどうか
                    If Len(strSignStart) = Len(strSignEnd) _
                    AndAlso i = Len(strSignStart) - 1 _
                    AndAlso ReratedSubScript(Right(strSignStart, 1), Right(strSignEnd, 1)) Then
                        ' Signs of equal length that share all but the last character go to the
                        ' character path when ReratedSubScript accepts their last characters; if
                        ' it accepts a and c, then 12a to 12c gives 12a, 12b and 12c.
                        blnExist = True
                        Exit For
                    End If
                    '2013/01/21 修正箇所_閉

                    m = Regex.Match("" & Mid(strSignStart, i + 1), "^\d+$")

                    ' Otherwise the parts after the prefix must both be all digits, ascending, and
                    ' at most 10 apart. For a19 to a25 the prefix is a and the numbers are 19 and
                    ' 25, giving a19 through a25, seven signs; a19 to a56 fails because 56 - 19 =
                    ' 37, which is more than 10.
                    If m.Success Then

                        strStart = m.Value

                        ' TryParse fails on digit runs too long for Integer, and such a pair is
                        ' then rejected.
                        If Integer.TryParse(strStart, intStart) Then

                            '末尾一致する文字列を除いた残りの文字列が数字であるか調べる
                            m = Regex.Match("" & Mid(strSignEnd, i + 1), "^\d+$")

                            If m.Success Then

                                strEnd = m.Value

                                If Integer.TryParse(strEnd, intEnd) Then

                                    If intStart < intEnd AndAlso intEnd - intStart <= 10 Then
                                        blnExist = True
                                        '2013.09.21 数字に挟まれた1文字の許容に向けた追加_開
                                        blnTolerance1TextBetweenNumber = True
                                        '2013.09.21 数字に挟まれた1文字の許容に向けた追加_閉
                                    End If
                                End If
                            End If
                        End If
                    End If
                    Exit For
                End If
            Next

            ' A longer sign pair that fits neither case is rejected.
            If Not blnExist Then
                Return lstRet
            End If
        End If

        If blnTolerance1TextBetweenNumber Then
            '2ヶ所以上数字であれば、その数字間は連続する
            '2014.02.17 数字に挟まれた1文字の許容に向けた修正_開

            For j = intStart To intEnd
                ' Each sign is rebuilt from the shared prefix and the number.
                lstRet.Add(strBase & j.ToString())
            Next
            '2014.02.17 数字に挟まれた1文字の許容に向けた修正_閉
        Else
            'ex) A-H
            'アスキーコードに変換し、ヒットしている文字をすべて取得
            strChrHead = Left(strSignStart, Len(strSignStart) - 1)

            ' Character path, also taken whenever strSignEnd is a single character: all but the
            ' last character of strSignStart is kept, and the last character steps through
            ' character codes up to the last character of strSignEnd. A to H gives eight signs,
            ' and 1 to 5 gives 1 through 5; a start code above the end code gives an empty list.
            alphbet1 = Asc(Right(strSignStart, 1))

            For i = alphbet1 To Asc(Right(strSignEnd, 1))
                lstRet.Add(strChrHead & Chr(i).ToString())
            Next
        End If

        Return lstRet

    End Function


End Class

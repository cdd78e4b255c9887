' Inserts item delimiter headers into patent document text, driven by the shared keyword table
' m_dtDocKeyword and item table m_dtDocItem, and supplies small parsing helpers. SetItemDelimiter
' works level by level: it finds the keyword rows of items under one parent and hands them to
' SetItemDelimiter_Sub, which calls InsertDelimiter once per distinct keyword found. It then
' recurses into children whose item rows are inheritable. Text that must not be split at a given
' level is first swapped for escape markers and put back once delimiters are in place, so each
' masking step is undone within the same call. The text is edited in place through ByRef across
' all these calls, and required items that never produced an ID are reported to the DataCheck
' object when one is given.
Option Strict Off
Option Explicit On

Imports System.Text.RegularExpressions

Partial Public Class clsPatStory_DocCommon_CW

    ''' <summary>
    ''' Marks the headings of every type-2 item under strParentID in strText, warns about required
    ''' ones that never appeared, and recurses into inheritable children; strText is rewritten in
    ''' place.
    ''' </summary>
    Private Shared Sub SetItemDelimiter(ByRef strText As String, strDocID As String, strParentID As String, strParentItemName As String, dtc As DataCheck)

        Dim drsKeyWord() As DataRow
        Dim drsItem() As DataRow
        Dim drsKeyWord2() As DataRow

        Dim lstKeyWord As New List(Of String)
        Dim lstItemID As New List(Of String)
        Dim lstSeirino As New List(Of String)

        ' Only at the top application level: reference-number keywords appearing after the first
        ' priority keyword are hidden, so they are not treated as item headings at this level.
        If strDocID = "APPLICATION" Then

            If strParentID = "DOC_APPLICATION" Then

                Dim drsKeyWord3() As DataRow = m_dtDocKeyword.Select("DOC_ID " & clsUtil_CW.ConvSQLChar_WhereEqual("APPLICATION", False) _
                                                                     & " AND ID " & clsUtil_CW.ConvSQLChar_WhereEqual("PRIORITY", False))

                Dim strPattern3 As String = "(" & GetKeyWordPattern(drsKeyWord3, False) & ")"

                ' Only the first priority match is used, and its index is the lower bound for
                ' hiding.
                Dim m1 As Match = Regex.Match("" & strText, strPattern3)
                If m1.Success = True Then
                    Dim posFrom As Integer
                    posFrom = m1.Index

                    Dim drsKeyWord4() As DataRow = m_dtDocKeyword.Select("DOC_ID " & clsUtil_CW.ConvSQLChar_WhereEqual("APPLICATION", False) _
                                                                         & " AND ID " & clsUtil_CW.ConvSQLChar_WhereEqual("SEIRI_NO", False))

                    Dim strPattern4 As String = "(" & GetKeyWordPattern(drsKeyWord4, False) & ")"

                    ' Matching right to left lets each replacement splice the text without
                    ' shifting the indexes of matches still to be processed, since those all lie
                    ' further left.
                    Dim ms As MatchCollection = Regex.Matches("" & strText, strPattern4, RegexOptions.RightToLeft)

                    For Each m2 As Match In ms
                        If m2.Index > posFrom Then
                            ' Inserting at the front while walking backwards leaves lstSeirino in
                            ' text order, which RestoreSeirino depends on.
                            lstSeirino.Insert(0, m2.Value)
                            ' The marker keeps its literal {0}, so every hidden value shares one
                            ' marker text and values are told apart only by position.
                            strText = Left(strText, m2.Index) _
                                      & "＠＃＆＠＃＆ESCAPE_{0}＆＠＃＠＃" _
                                      & Mid(strText, m2.Index + m2.Length + 1)
                        End If
                    Next
                End If
            End If
        End If


        '全キーワードを検索し、ディミリから始まる段落を全て選択
        drsKeyWord = m_dtDocItem.Select("DOC_ID " & clsUtil_CW.ConvSQLChar_WhereEqual(strDocID, False) & " AND PARENT_ID = '" & clsUtil_CW.ConvEscSingleQuot(strParentID) & "' AND ITEM_TYPE " & clsUtil_CW.ConvSQLNum_WhereEqual(2, True))

        '指定のドキュメントに指定された親を持つキーワードが存在しない場合は処理を中止
        If drsKeyWord.Length = 0 Then
            ' Hidden values are restored even on this early exit, or the markers would stay in the
            ' caller's text.
            RestoreSeirino(strText, lstSeirino)
            Exit Sub
        End If

        '対象IDのキーワード一覧を取得
        Dim strKeyHeko As String = " IN ("

        ' Builds an IN (...) list of distinct IDs; lstItemID serves as the duplicate check here
        ' and later as the list checked for required items. This point is reached only with at
        ' least one row, so the list is never empty.
        For ix As Integer = 0 To drsKeyWord.Length - 1

            Dim strHeko As String = "" & drsKeyWord(ix).Item("ID")

            If lstItemID.Contains(strHeko) = True Then
                Continue For
            End If
            If lstItemID.Count > 0 Then
                strKeyHeko = strKeyHeko & ","
            End If
            strKeyHeko = strKeyHeko & clsUtil_CW.ConvSQLChar(strHeko)

            lstItemID.Add(strHeko)
        Next
        strKeyHeko = strKeyHeko & ")"

        drsKeyWord = m_dtDocKeyword.Select("DOC_ID " & clsUtil_CW.ConvSQLChar_WhereEqual(strDocID, False) & " AND ID " & strKeyHeko)

        '所属すべき項目(ドキュメント指定IDの項目を親に持つ同じキーワードを持つ項目)を名前とIDで紐付けする
        Dim lstSameItemID As New List(Of SameItemID)

        ' For each keyword, finds other keyword rows selected by FuncSelectItemKeyWord and climbs
        ' each one's item parent chain until reaching an item whose parent is strParentID, then
        ' pairs that item's ID with the keyword.
        For Each drKeyWord As DataRow In drsKeyWord
            Dim itemKeyWord As New EachKeyWord
            itemKeyWord.KeyWordID = "" & drKeyWord("ID")
            itemKeyWord.KeyWord = "" & drKeyWord("KEYWORD")

            Dim drsItemKeyWord() As DataRow = m_dtDocKeyword.Rows.Cast(Of DataRow)() _
                                                    .Select(Function(r) r).Where(AddressOf itemKeyWord.FuncSelectItemKeyWord).ToArray

            For Each drItemKeyWord As DataRow In drsItemKeyWord

                Dim itemItemKeyWord As New EachItemKeyWord
                itemItemKeyWord.ItemID = "" & drItemKeyWord("ID")

                ' Each pass looks up the current ID's item row and, if its parent is not
                ' strParentID, moves one level up; a missing item row ends the climb with nothing
                ' recorded. Only the first returned row is used.
                Do
                    Dim strItemParentID As String
                    drsItem = m_dtDocItem.Rows.Cast(Of DataRow)().Select(Function(r) r).Where(AddressOf itemItemKeyWord.FuncSelectItem).ToArray
                    If drsItem.Length = 0 Then
                        Exit Do
                    End If

                    strItemParentID = "" & drsItem(0)("PARENT_ID")

                    '確かに対象の親（ドキュメント指定IDの項目）が存在する場合、id、綴り＆idを返す
                    If strItemParentID = strParentID Then
                        lstSameItemID.Add(New SameItemID(itemKeyWord.KeyWordID, itemKeyWord.KeyWord, itemItemKeyWord.ItemID))
                        Exit Do
                    End If

                    itemItemKeyWord.ItemID = strItemParentID
                    Continue Do
                Loop
            Next
        Next

        ' Keywords passed by FuncHeydKeyWord are delimited first, before any masking, so they are
        ' found anywhere in the text.
        Dim drsKeyWord11() As DataRow = drsKeyWord.Where(AddressOf FuncHeydKeyWord).ToArray

        If drsKeyWord11.Length > 0 Then
            SetItemDelimiter_Sub(strText, strDocID, strParentID, dtc, drsKeyWord11, lstKeyWord)
        End If

        ' The remaining keywords must not split the segments of the items paired above, so their
        ' occurrences inside those segments are masked while SetItemDelimiter_Sub runs and
        ' restored afterwards.
        If lstSameItemID.Count > 0 Then
            '指定IDの項目を親とする項目が編集対象に含まれる場合の処理

            Dim dicReplace As New List(Of KeyValuePair(Of String, String))
            Dim n As Integer = 0

            Dim strCompresses() As String
            ' Splitting on DOC_ITEM_DELIMITER gives one segment per header already inserted;
            ' segments are rejoined with the same delimiter, so text outside masked strings is
            ' unchanged.
            strCompresses = Split(strText, DOC_ITEM_DELIMITER)
            Dim strTextCheck As String = ""
            For ix3 As Integer = 0 To strCompresses.Length - 1

                Dim strCompress As String = strCompresses(ix3)
                ' The greedy capture takes everything before the item-ID marker as the segment's
                ' item ID.
                Dim strPattern1 As String = "^(.+)＠＠＃ITEMIDDELIMITER＃％％"
                Dim m3 As Match = Regex.Match("" & strCompress, strPattern1)
                If m3.Success = True Then

                    Dim strItemAdr1 As New SameIDItem
                    strItemAdr1.ItemID = m3.Groups(1).Value

                    '新規に追加する項目（編集対象の項目を親とする項目）
                    Dim lstSameItem2() As SameItemID
                    lstSameItem2 = lstSameItemID.FindAll(AddressOf strItemAdr1.FuncItem).ToArray
                    If lstSameItem2.Length > 0 Then

                        For Each SameItem00 As SameItemID In lstSameItem2
                            '１項目内に出現するキーワードを求める
                            Dim lstKeyWord1 As New List(Of String)
                            Dim strPattern0 As String = SameItem00.KeyWord

                            ' The keyword text is used as a regex pattern, and each distinct
                            ' matched string is collected once.
                            Dim ms0 As MatchCollection = Regex.Matches("" & strCompress, strPattern0)
                            For Each m0 As Match In ms0
                                Dim strKeyHeko1 As String = m0.Value
                                If lstKeyWord1.Contains(strKeyHeko1) = False Then
                                    lstKeyWord1.Add(strKeyHeko1)
                                End If
                            Next

                            If lstKeyWord1.Count > 0 Then

                                ' Longer strings are replaced first, so a keyword containing a
                                ' shorter one is masked whole rather than being cut by the shorter
                                ' replacement.
                                lstKeyWord1 = lstKeyWord1.OrderByDescending(Function(x) x.Length).ToList

                                For Each strKeyHeko1 As String In lstKeyWord1
                                    Dim strFomat1 As String = "＠＃＆＠＃＆ESCAPE_{0}＆＠＃＠＃"
                                    ' The running counter n gives each masked string its own
                                    ' marker across all segments, so the pairs in dicReplace can
                                    ' be reversed one by one.
                                    Dim strConvert1 As String = clsUtil_CW.GetStringFormat(strFomat1, n.ToString)
                                    strCompress = Replace(strCompress, strKeyHeko1, strConvert1)
                                    dicReplace.Add(New KeyValuePair(Of String, String)(strConvert1, strKeyHeko1))

                                    n = n + 1
                                Next
                            End If

                        Next

                    End If

                End If

                If ix3 > 0 Then
                    strTextCheck = strTextCheck & DOC_ITEM_DELIMITER
                End If
                strTextCheck = strTextCheck & strCompress
            Next

            strText = strTextCheck

            ' Only keywords rejected by FuncHeydKeyWord are processed here; the others were
            ' handled before masking.
            drsKeyWord2 = drsKeyWord.Where(AddressOf FuncNoHeydKeyWord).ToArray

            'ヘ号以外の親キーワード段落にディミリを入れる
            SetItemDelimiter_Sub(strText, strDocID, strParentID, dtc, drsKeyWord2, lstKeyWord)

            ' Masked strings are restored only after delimiters are in; restoring earlier would
            ' expose them to SetItemDelimiter_Sub.
            For Each dicR As KeyValuePair(Of String, String) In dicReplace
                strText = Replace(strText, dicR.Key, dicR.Value)
            Next

        End If

        ' IDs are filtered by FuncNumericOrNoNumeric before the required-item and recursion
        ' checks.
        lstItemID = lstItemID.Where(AddressOf FuncNumericOrNoNumeric).ToList

        For ix As Integer = 0 To lstItemID.Count - 1
            Dim strIDItem As String = lstItemID(ix)
            drsItem = m_dtDocItem.Select("DOC_ID " & clsUtil_CW.ConvSQLChar_WhereEqual(strDocID, False) & " AND PARENT_ID = '" & clsUtil_CW.ConvEscSingleQuot(strParentID) & "' AND ID " & clsUtil_CW.ConvSQLChar_WhereEqual(strIDItem, False))
            If drsItem.Length > 0 Then
                ' lstKeyWord holds the IDs InsertDelimiter returned, so a required item whose
                ' heading was never matched gets a missing-item warning; with no DataCheck nothing
                ' is reported.
                If clsUtil_CW.ConvStrToBln(CStr(drsItem(0)("REQUIRED"))) = True AndAlso lstKeyWord.Contains(strIDItem) = False Then
                    If dtc IsNot Nothing Then
                        dtc.AddWarn(strDocID, strParentID, strParentItemName, DataCheckWarn.CHECK_TYPE.NO_ITEM, DataCheckWarn.MEDIUM_TYPE.MEDIUM_BOTH, DataCheckWarn.WARN_TYPE.DEFAULT_VALUE, _
                                    clsUtil_CW.GetStringFormat("项""{0}""尚未描述。", CStr(ItemNameHash(dtc.IsTokkyo)(strIDItem))), Nothing, Nothing, False)
                    End If
                End If

                '再帰的に対象IDの段落を構成する項目の子を処理する
                If clsUtil_CW.ConvStrToBln(CStr(drsItem(0)("INHERITABLE"))) = True Then
                    ' The recursion works on the same whole text with the child as parent, passing
                    ' the original parent item name on for warnings.
                    SetItemDelimiter(strText, strDocID, strIDItem, strParentItemName, dtc)
                End If
            End If

        Next

        ' Hidden reference numbers come back last, after the recursive calls, so deeper levels
        ' never see them.
        RestoreSeirino(strText, lstSeirino)

    End Sub

    ''' <summary>Puts the hidden reference-number texts back, in text order.</summary>
    Private Shared Sub RestoreSeirino(ByRef strText As String, ByVal lstSeirino As List(Of String))
        ' Replace with start 1 and count 1 swaps only the first remaining marker each time; e.g.
        ' hidden values X then Y refill the first and second markers in that order.
        For Each strSeirino As String In lstSeirino
            strText = Replace(strText, "＠＃＆＠＃＆ESCAPE_{0}＆＠＃＠＃", strSeirino, 1, 1)
        Next
    End Sub

    ''' <summary>
    ''' Collects each distinct text matched by the keyword rows in adr, in order of first
    ''' appearance, and delimits all occurrences of each; the returned IDs, empty when no keyword
    ''' row fully matches, are appended to lstID.
    ''' </summary>
    Private Shared Sub SetItemDelimiter_Sub(ByRef strText As String, strDocID As String, strParentID As String, dtc As DataCheck,
                                            adr() As DataRow, lstID As List(Of String))

        Dim strPattern As String = "(" & GetKeyWordPattern(adr, False) & ")"
        Dim lstKeyWord As New List(Of String)

        Dim ms1 As MatchCollection = Regex.Matches("" & strText, strPattern)
        For Each m2 In ms1
            Dim strKey0 As String = m2.Value
            If lstKeyWord.Contains(strKey0) = False Then
                lstKeyWord.Add(strKey0)
            End If
        Next
        For ix As Integer = 0 To lstKeyWord.Count - 1
            Dim blnExistTargetDoc As Boolean = False
            Dim strKeyWord As String = lstKeyWord(ix)
            ' blnExistTargetDoc is discarded; only the returned ID matters here.
            Dim strItemID As String = InsertDelimiter(strDocID, strParentID, strKeyWord, False, dtc, strText, blnExistTargetDoc, "")
            lstID.Add(strItemID)
        Next

    End Sub

    ''' <summary>
    ''' Rewrites strDocText so each standalone occurrence of strKeyWord becomes a header carrying
    ''' the item ID, the matched text, the item number and an optional title, and returns the ID
    ''' used. When strID is given, no lookup is done and the keyword itself is the title text.
    ''' blnExistDoc is only ever set to True, never cleared.
    ''' </summary>
    Public Shared Function InsertDelimiter(strDocID As String, strParentID As String, strKeyWord As String, _
                       blnInsertDelimiterOnce As Boolean, dtc As DataCheck, ByRef strDocText As String, ByRef blnExistDoc As Boolean, Optional strID As String = "") As String

        Dim drsIDs() As DataRow
        Dim drs() As DataRow
        Dim blnIsDoctitleKey As Boolean
        Dim blnIsReligacy As Boolean
        Dim drKeyWord As DataRow
        Dim lngSeiri As Integer = 0
        Dim strSeiri As String = ""
        Dim strKeyHeko As String = ""
        Dim strKeyWordTitle As String = ""

        Dim lngPoint As Integer = 0

        ' Finds the item, among all items under strParentID, whose keyword pattern matches the
        ' whole of strKeyWord; the first such row wins, and strID stays empty if none does.
        If strID = "" Then
            'キーワードヘッダー（ID取得）の処理
            drsIDs = m_dtDocItem.Select("DOC_ID " & clsUtil_CW.ConvSQLChar_WhereEqual(strDocID, False) & " AND PARENT_ID = '" & clsUtil_CW.ConvEscSingleQuot(strParentID) & "'")

            '対象IDのキーワード一覧を取得
            strKeyHeko = " IN ("

            For ix As Integer = 0 To drsIDs.Length - 1
                If ix > 0 Then
                    strKeyHeko = strKeyHeko & ","
                End If
                strKeyHeko = strKeyHeko & clsUtil_CW.ConvSQLChar("" & drsIDs(ix)("ID"))
            Next
            strKeyHeko = strKeyHeko & ")"

            drs = m_dtDocKeyword.Select("DOC_ID " & clsUtil_CW.ConvSQLChar_WhereEqual(strDocID, False) & " AND ID" & strKeyHeko)

            For ix As Integer = 0 To drs.Length - 1
                drKeyWord = drs(ix)

                ' Anchoring with ^ and $ requires the full keyword to match, not just a part of
                ' it.
                Dim sRegExPattern1 As String = "^(" & GetKeyWordPattern({drKeyWord}, False) & ")$"

                Dim r1 As Match = Regex.Match("" & strKeyWord, sRegExPattern1)
                If r1.Success = True Then
                    ' マッチした場合の処理
                    strID = "" & drKeyWord("ID")
                    blnIsDoctitleKey = clsUtil_CW.ConvStrToBln(CStr(drKeyWord("IS_DOC_TITLE")))
                    blnIsReligacy = clsUtil_CW.ConvStrToBln(CStr(drKeyWord("IS_REGACY")))

                    blnExistDoc = blnIsDoctitleKey Or blnExistDoc

                    Dim drsItem() As DataRow = m_dtDocItem.Select("DOC_ID " & clsUtil_CW.ConvSQLChar_WhereEqual(strDocID, False) & " AND PARENT_ID = '" & clsUtil_CW.ConvEscSingleQuot(strParentID) & "' AND ID " & clsUtil_CW.ConvSQLChar_WhereEqual(strID, False))

                    If drsItem.Length > 0 Then
                        ' An item number is extracted only when the item row has a nonzero NUMERIC
                        ' value; with no item row, lngSeiri stays 0 and strSeiri stays empty.
                        lngSeiri = CInt(drsItem(0)("NUMERIC"))
                    End If

                    If lngSeiri <> 0 Then
                        strSeiri = r1.Groups(ITEM_NO_GROUP).Value
                    End If

                    Exit For
                End If
            Next
            '一回だけディミリを入れる場合、キーワードにタイトルのディミリを付ける
            If blnInsertDelimiterOnce = True Then
                ' Outside this case strKeyWordTitle stays empty on the lookup path, so the header
                ' carries no title.
                strKeyWordTitle = strKeyWord & DOC_TITLE_DELIMITER
            End If
        Else
            strKeyWordTitle = strKeyWord
        End If

        ' A keyword counts only as a heading: preceded by the text start, a line feed or 【, and
        ' followed by a line feed, 】 or the text end, with optional whitespace. Without Multiline,
        ' ^ and $ match only at the ends of the whole text.
        Dim ms2 As MatchCollection = Regex.Matches("" & strDocText, "(^|[\n【])\s*" & Regex.Escape("" & strKeyWord.Trim) & "\s*([\n】]|$)")

        ' Match indexes refer to the text before any edit, so lngPoint holds the total length
        ' change made so far.
        For Each m3 As Match In ms2

            Dim strTextGroup As String = clsUtil_CW.TrimMultiLine(m3.Value)
            ' The title part is strKeyWordTitle with the keyword swapped for the text actually
            ' matched.
            Dim strDelimiter As String = DOC_ITEM_DELIMITER & strID & ITEM_ID_DELIMITER & strTextGroup & ITEM_NAME_DELIMITER & strSeiri & ITEM_NO_DELIMITER & Replace(strKeyWordTitle, strKeyWord, strTextGroup) & vbLf
            Dim lngLen As Integer = m3.Length

            Dim strHead As String
            ' An empty group 1 means the match began at the text start, so its characters are
            ' replaced from the front.
            If "" & m3.Groups(1).Value = "" Then
                strHead = strDelimiter
                strDocText = strHead & Mid(strDocText, lngLen + 1)
            ElseIf "" & m3.Groups(2).Value = "" Then
                strHead = Left(strDocText, strDocText.Length - lngLen)
                strDocText = strHead & strDelimiter
            Else
                ' Otherwise the leading line feed or 【 is kept, and the rest of the match,
                ' including its closing character, gives way to the delimiter.
                Dim lngPos As Integer = m3.Index + lngPoint
                strHead = Left(strDocText, lngPos)
                strDocText = strHead & m3.Groups(1).Value & strDelimiter & Mid(strDocText, lngPos + lngLen + 1)
            End If

            If blnInsertDelimiterOnce = True Then
                Exit For
            End If

            ' Example: a 30-character delimiter replacing an 8-character match with a
            ' one-character group 1 grows the text by 23, so later matches are found 23 characters
            ' further right.
            lngPoint = lngPoint + (strDelimiter.Length + m3.Groups(1).Value.Length - lngLen)
        Next

        Return strID
    End Function

    '「参考特許」「先行特許」等のキーワードが存在するか
    Private Shared Function ExistTokujitsuKeyWord(strDocID As String, strText As String, blnIsTokkyo As Boolean) As Boolean

        'blnIsTokkyo:True = 先行特許, False = 参考特許

        Dim drsKeyWord() As DataRow
        Dim strPattern As String

        '優先度の高い単語から一致パターンに代入する
        Dim okW As New OkuriKeyWord
        okW.DocID = strDocID
        okW.IsTokkyo = blnIsTokkyo
        ' Rows chosen by OkuriKeyWord for this document and flag are ordered by descending
        ' PRIORITY before being joined; a PRIORITY that is not an integer makes CInt throw.
        drsKeyWord = m_dtDocKeyword.AsEnumerable().Where(AddressOf okW.FuncOkuriKeyWord).OrderByDescending(Function(d) CInt("" & d("PRIORITY"))).ToArray
        strPattern = GetKeyWordPattern(drsKeyWord, False)

        'キーワードパターンの取得に失敗した場合、取得失敗を示す戻り値を返して処理を終了
        If strPattern = "" Then
            ' With no keyword rows there is no pattern, so the answer is False.
            Return False
        End If

        ' Only whether any alternative occurs is returned, so row order has no effect on the
        ' result here.
        Return Regex.IsMatch("" & strText, "(" & strPattern & ")")

    End Function

    '文書タイトルを取得する
    Private Shared Function GetDocTitle(strDocID As String, strText As String, ByRef strOrgDocTitle As String) As String

        Dim drsKeyWord() As DataRow
        Dim strPattern As String

        '優先度の高い単語から一致パターンに代入する
        strOrgDocTitle = ""
        ' strOrgDocTitle was cleared above, so it stays empty on every path that finds no title.
        Dim doct As New GetDocTitle_
        doct.DOCID = strDocID
        ' Higher-priority rows come first in the alternation, so when two alternatives match at
        ' the same position, the higher-priority one is taken.
        drsKeyWord = m_dtDocKeyword.AsEnumerable().Where(AddressOf doct.FuncDocTitle).OrderByDescending(Function(d) CInt("" & d("PRIORITY"))).ToArray
        strPattern = GetKeyWordPattern(drsKeyWord, False)
        'キーワードパターンの取得に失敗した場合、取得失敗を示す戻り値を返して処理を終了
        If strPattern = "" Then
            Return ""
        End If
        If strPattern <> "" Then
            strPattern = "(" & strPattern & ")"
        End If

        ' Only the first match in the text is used, and its raw text goes back through
        ' strOrgDocTitle.
        Dim mTitle As Match = Regex.Match("" & strText, strPattern)
        If mTitle.Success = True Then
            strOrgDocTitle = mTitle.Value
            Dim strDocTitle As String
            ' A bracketed label followed by text, such as 【A】 B, loses its bracketed parts and
            ' yields B; otherwise only the bracket characters are removed, so 【B】 yields B.
            If Regex.IsMatch("" & strOrgDocTitle, "】\s*[^\s]+$") = True Then
                strDocTitle = Regex.Replace("" & strOrgDocTitle, "【[^】]+】\s*", "")
            Else
                strDocTitle = Regex.Replace("" & strOrgDocTitle, "[【】]", "")
            End If
            Return strDocTitle
        End If
        Return ""

    End Function

    '※２から※１０の様な記号で記述されている連続の起算段を求める
    Private Shared Function GetSignRangeList(strSignStart As String, strSignEnd As String) As List(Of String)

        Dim lngEnd, lngStart As Integer
        Dim strBase As String = ""
        Dim lstSign As New List(Of String)

        Dim blnRange As Boolean = False

        ' Returns an empty list when either sign is empty, or when one is all digits and the other
        ' holds a non-digit.
        If strSignStart = "" OrElse strSignEnd = "" Then
            Return lstSign
        End If

        If Regex.IsMatch("" & strSignStart, "^\d+$") AndAlso Regex.IsMatch("" & strSignEnd, "[^\d]") Then
            Return lstSign
        End If

        If Regex.IsMatch("" & strSignEnd, "^\d+$") AndAlso Regex.IsMatch("" & strSignStart, "[^\d]") Then
            Return lstSign
        End If

        ' For multi-character end signs, prefixes of the start sign are tried from longest to
        ' empty, stopping at the first the end sign shares; the empty prefix always matches, so
        ' the loop always stops.
        If Len(strSignEnd) > 1 Then
            Dim blnIsEqual As Boolean = False
            '２文字目以降に数字で終わる記号の場合
            '開始記号が終了記号内に存在しない場合はパスする
            For ix As Integer = Len(strSignStart) - 1 To 0 Step -1
                '頭文字の最少出現をベースとする
                strBase = Left(strSignStart, ix)

                ' 開始記号のベースが終了記号の文頭とマッチしない場合はベースを生成しなおす
                If Left(strSignEnd, ix) = strBase Then
                    '「(A)１」～「(C)１」双方を記述する書式を許容
                    If Len(strSignStart) = Len(strSignEnd) AndAlso ix = Len(strSignStart) - 1 AndAlso ReratedSubScript(Right(strSignStart, 1), Right(strSignEnd, 1)) Then
                        ' Same-length signs that differ only in a final character accepted by
                        ' ReratedSubScript are expanded below by character code, not as a numeric
                        ' range.
                        blnIsEqual = True
                    Else
                        Dim mStart As Match = Regex.Match("" & Mid(strSignStart, ix + 1), "^\d+$")
                        If mStart.Success = True Then
                            Dim strStart As String = mStart.Value
                            If Integer.TryParse(strStart, lngStart) = True Then
                                Dim mEnd As Match = Regex.Match("" & Mid(strSignEnd, ix + 1), "^\d+$")
                                If mEnd.Success = True Then
                                    Dim strEnd As String = mEnd.Value
                                    If Integer.TryParse(strEnd, lngEnd) = True Then
                                        ' Numeric tails form a range only when they increase by at
                                        ' most 10. Example: ※2 and ※10 share the prefix ※, and
                                        ' their tails 2 and 10 differ by 8, giving ※2 through ※10,
                                        ' nine signs.
                                        If lngStart < lngEnd AndAlso lngEnd - lngStart <= 10 Then
                                            blnIsEqual = True
                                            blnRange = True
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                    Exit For
                End If
            Next

            ' When neither a shared-prefix range nor an accepted final character is found, the
            ' result is empty.
            If blnIsEqual = False Then
                Return lstSign
            End If
        End If

        If blnRange = True Then
            For ix As Integer = lngStart To lngEnd
                lstSign.Add(strBase & ix.ToString)

            Next
        Else
            ' For a character range, the last characters of both signs bound a run of character
            ' codes appended to the start sign's head; e.g. a to c gives a, b, c, and an end code
            ' below the start code gives an empty list.
            Dim strHead As String = Left(strSignStart, Len(strSignStart) - 1)

            For ix As Integer = Asc(Right(strSignStart, 1)) To Asc(Right(strSignEnd, 1))
                lstSign.Add(strHead & Chr(ix).ToString)
            Next
        End If

        Return lstSign
    End Function

    '数式の項番の書式を判断
    Private Shared Function GetFomulaNoType(strNo As String) As FOMULA_NO_TYPE

        Dim strNoN As String = clsUtil_CW.ConvNarrowChar(strNo)

        If Regex.IsMatch("" & strNoN, "^\d+$") Then
            Return FOMULA_NO_TYPE.Numeric
        ElseIf Regex.IsMatch("" & strNoN, "^I+$") Then
            Return FOMULA_NO_TYPE.UpperI
        ElseIf Regex.IsMatch("" & strNoN, "^i+$") Then
            Return FOMULA_NO_TYPE.Loweri
        Else
            Return FOMULA_NO_TYPE.UnKnown
        End If


    End Function

    '化学式記号とその別表記の辞書を作成
    Private Shared Sub AddChemSymbolDic(dic As Dictionary(Of String, List(Of String)), strChemSign As String, strChemSignOrg As String)

        ' Gets or creates the key's list; the list object stored in the dictionary is changed
        ' directly, and an alternative form that is already present is not added again.
        Dim lst1 As List(Of String)
        If dic.ContainsKey(strChemSign) = True Then
            lst1 = dic(strChemSign)
        Else
            lst1 = New List(Of String)
            dic.Add(strChemSign, lst1)
        End If

        If lst1.Contains(strChemSignOrg) = False Then
            lst1.Add(strChemSignOrg)
        End If

    End Sub


End Class

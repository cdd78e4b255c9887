Imports System.Text.RegularExpressions

Partial Public Class clsPatStory_DocCommon_CW

    'v1.1.8 update start
#Region "CheckKeyWord"
    '　キーワードパターン作成
    Public Shared Function GetKeyWordPattern(adr As DataRow(), Optional blnBracketOnly As Boolean = False) As String
        ' Each keyword matches with any whitespace between its characters and any run of half- or
        ' full-width colons after it. For rows "AB" and "C", the pattern matches "A B：" and "C::".
        ' The optional blnBracketOnly flag does not change the result.
        Dim strKeyWordPattern As String
        Dim strChar As String
        Dim strChar2 As String
        Dim strNewChar As String
        Dim i As Integer
        strKeyWordPattern = ""

        '　キーワードパターン取得
        strKeyWordPattern = ""
        ' CStr throws on a DBNull KEYWORD. An empty adr yields "".
        Dim strNames As String() = adr.Select(Function(fi) CStr(fi("KEYWORD"))).ToArray()
        ' At this point the value is the plain alternation, for example "AB|C". The loop below
        ' rewrites it one character pair at a time.
        strKeyWordPattern = Join(strNames, "|")

        'キーワードパターン作成
        Dim strword As String = strKeyWordPattern
        strChar = ""
        strChar2 = ""
        strNewChar = ""
        ' Builds the pattern pairwise: letters of a name get \s* between them, and each name end
        ' gets [：:]* before the "|". For names "AB" and "C", the joined "AB|C" becomes
        ' "A\s*B[：:]*|C[：:]*". A joined string of one character skips the loop and is handled after it.
        For i = 1 To (Len(strword) - 1) Step 1
            ' Mid is 1-based, so on the last pass (i = Len - 1) strChar2 is the final character of
            ' the joined string.
            strChar = Mid(strword, i, 1)
            strChar2 = Mid(strword, i + 1, 1)

            ' A pair whose first character is "|" adds nothing here. That "|" was already appended
            ' by the previous pair's ElseIf branch, and the name's first letter is added on the
            ' next pass.
            If strChar <> "|" AndAlso strChar2 <> "|" Then
                ' "\s*" goes only between two letters of the same name, so it never sits before a
                ' "|" or at the very end.
                strNewChar = strNewChar + strChar + "\s*"
            ElseIf strChar <> "|" AndAlso strChar2 = "|" Then
                ' Two adjacent "|" from an empty KEYWORD match neither branch, so the empty name
                ' drops out: "A||B" becomes "A[：:]*|B[：:]*".
                strNewChar = strNewChar + strChar + "[：:]*" + strChar2
            End If

            ' The last character is only added here, as the second half of the final pair.
            If i + 1 = Len(strword) Then
                strNewChar = strNewChar + strChar2 + "[：:]*"
            End If
        Next
        If Len(strword) = 1 Then
            strNewChar = strword + "[：:]*"
        End If
        strKeyWordPattern = strNewChar

        Return strKeyWordPattern
    End Function
#End Region
    'v1.1.8 update end

    Private Shared Function GetItemData(strDocID As String, strID As String,
                                 strItemName As String, strText As String,
                                 dtc As DataCheck, Optional lstNGWords As List(Of String) = Nothing) As List(Of PSItemData)
        ' The result is a flat list of every item found at any depth. Each item is followed by its
        ' own descendants, and the root wrapper item is never included.
        Dim lstReturn As List(Of PSItemData)
        ' The whole text is wrapped in a root item with an empty No and expanded recursively.
        ' Without dtc nothing is checked and only the list is returned.
        lstReturn = GetItemData(New PSItemData(strDocID, strID, strItemName, strText, ""), dtc, lstNGWords)
        If dtc IsNot Nothing Then
            Dim lstCheck As List(Of PSItemData)
            ' Only items without child items get the character and forbidden-word checks.
            lstCheck = lstReturn.FindAll(Function(itm) itm.ChildItemList.Count = 0)
            ' Warnings for a leaf use the same DocID and tab-joined ID/No key as the structural
            ' warnings from the recursive overload, so both kinds group under one item.
            For Each itmCheck In lstCheck
                Dim strCheckText As String
                Dim strCheckItemID As String
                strCheckText = itmCheck.Text
                strCheckItemID = itmCheck.ID
                ' Here the No is appended with a tab, as inside the
                ' recursive overload.
                If itmCheck.No <> "" Then
                    strCheckItemID = strCheckItemID & vbTab & itmCheck.No
                End If

                Dim strUnMatchCharDsp As String
                Dim strUnMatchChar As String
                Dim strUnMatchCharAry As String()
                strUnMatchCharDsp = ""
                strUnMatchChar = ""
                ' The tab-joined list is the warning's data value; the 「」-wrapped list is shown to
                ' the user.
                strUnMatchCharAry = GetUnMatchCharsList(strCheckText)
                If strUnMatchCharAry.Length > 0 Then
                    For Each strUnmatchTemp In strUnMatchCharAry
                        If strUnMatchChar <> "" Then
                            strUnMatchChar = strUnMatchChar & vbTab
                        End If
                        strUnMatchChar = strUnMatchChar & strUnmatchTemp
                        strUnMatchCharDsp = strUnMatchCharDsp & "「" & strUnmatchTemp & "」"
                    Next
                    ' One ERROR warning per leaf lists all distinct characters. For example, two
                    ' such characters X and Y give the data value "X<tab>Y" and the display text
                    ' "「X」「Y」".
                    dtc.AddWarn(strDocID, strCheckItemID, itmCheck.ItemName,
                                DataCheckWarn.CHECK_TYPE.REDUNDANCY, DataCheckWarn.MEDIUM_TYPE.NECESSARY, DataCheckWarn.WARN_TYPE.ERROR,
                                clsUtil_CW.GetStringFormat("输入了专利局规定以外的字符。" & vbCrLf & "（{0}）", strUnMatchCharDsp), strUnMatchChar, Nothing, False)
                End If

                '　使ってはいけない言葉のチェック
                If lstNGWords IsNot Nothing Then
                    For Each strNgWord In lstNGWords
                        ' Each NG word is used as a regular expression, and each match warns once
                        ' per item however often it occurs.
                        If Regex.IsMatch(String.Concat("", strCheckText), strNgWord) Then
                            ' Each NG word that matches adds its own warning, so one item can get
                            ' several. A word that is not a valid regular expression makes
                            ' Regex.IsMatch throw, and the remaining items are then left
                            ' unchecked.
                            dtc.AddWarn(strDocID, strCheckItemID, itmCheck.ItemName, DataCheckWarn.CHECK_TYPE.NGWORD, DataCheckWarn.MEDIUM_TYPE.NECESSARY, DataCheckWarn.WARN_TYPE.ERROR,
                                        clsUtil_CW.GetStringFormat("在本文中使用了被设定为禁止语句的""{0}""。", strNgWord), strNgWord, Nothing, False)
                        End If
                    Next
                End If
            Next
        End If
        Return lstReturn
    End Function
    ''' <summary>
    ''' Splits the parent's text into delimited segments. Each segment's header gives an ID, a name
    ''' and a No, and the DOC_ITEM row for that DocID and ID decides what happens. DATA_ALIGN 0
    ''' items and empty items become leaf children. Items with data are reshaped by MULTILINE, added
    ''' as children and expanded by calling this method again on the child.
    ''' </summary>
    Private Shared Function GetItemData(itmParent As PSItemData, dtc As DataCheck, lstNGWords As List(Of String)) As List(Of PSItemData)
        Dim blnAllowPlural As Boolean

        Dim aryDataRow As DataRow()
        Dim aryItem As String()
        Dim intDataAlign, intMultiLine As Integer

        ' A fresh list is built on every call. Results of nested calls are merged in with
        ' AddRange, so the caller gets the whole subtree in order.
        Dim lstReturn As New List(Of PSItemData)

        Dim strDocID As String
        Dim strItemID As String
        Dim strID As String
        Dim strNo As String
        Dim strName As String

        Dim itmChild As PSItemData = Nothing

        Dim i As Integer = 0

        Dim strText As String = itmParent.Text
        strDocID = itmParent.DocID
        strID = itmParent.ID
        strName = itmParent.ItemName

        'item delimiter挿入対応
        SetItemDelimiter(strText, strDocID, strID, strName, dtc)

        '　strTextをitemDelimiterで分割して配列aryItemに代入
        aryItem = Split(strText, DOC_ITEM_DELIMITER)

        'aryItemの件数まで繰り返し
        For i = 0 To aryItem.Length - 1
            ' Reset for each segment, so a segment without a header never reuses the child built
            ' for the previous one.
            itmChild = Nothing

            'パターン設定
            Dim strPattern As String = "^(.+)" +
                                        "＠＠＃ITEMIDDELIMITER＃％％" +
                                        "(.*?)" +
                                        "＆＆＠ITEMNAMEDELIMITER＠＃＃" +
                                        "(.*?)" +
                                        "％％＆ITEMNODELIMITER＃＠＠"

            ' String.Concat with "" turns a Nothing element into "", so Regex.Match never gets a
            ' null input. Segments without this header, such as text before the first delimiter,
            ' are dropped with no warning.
            Dim mtcItem As Match = Regex.Match(String.Concat("", aryItem(i)), strPattern)
            ' Group 1 is greedy and "." skips line breaks, so the ID is the text before the last
            ' ID marker on the first line. For example,
            ' "CLAIM＠＠＃ITEMIDDELIMITER＃％％【权利要求1】＆＆＠ITEMNAMEDELIMITER＠＃＃1％％＆ITEMNODELIMITER＃＠＠text"
            ' gives ID "CLAIM", name "【权利要求1】", No "1" and data "text".
            If mtcItem.Success Then

                'item idの取得
                strItemID = mtcItem.Groups(1).Value
                ' Starts as the bare ID. The No is appended below, and the result is the key used
                ' by every warning for this segment.
                Dim strItemCheck As String = strItemID

                'item nameからfile name部分の削除
                strName = mtcItem.Groups(2).Value
                ' For example, the name "【文件名】说明书" gives "说明书". A name without a leading 【文件名】
                ' passes through unchanged.
                Dim strFileName As String = Regex.Replace(String.Concat("", strName), "^\s*【文件名】\s*", "") '　【】で囲われている部分はTEXTから削除（文献名表（項目）にて対応）

                'check用item nameの設定
                Dim strItemNameCheck As String = strName
                ' The name is wrapped in 「」 only when text follows the closing 】.
                If Regex.IsMatch(String.Concat("", strItemNameCheck), "】[\s\S]+$") Then
                    '　文献名以降の内容がある場合
                    '　空白以外の場合は「」で囲う
                    strItemNameCheck = "「" & strItemNameCheck & "」"
                End If

                'item no取得
                strNo = mtcItem.Groups(3).Value
                ' The tab-separated ID and No identify the item in every warning below.
                If strNo <> "" Then
                    strItemCheck = strItemCheck & vbTab & strNo
                End If

                'item delimiter削除
                aryItem(i) = Regex.Replace(String.Concat("", aryItem(i)), strPattern, "")

                Dim sTextCheck As String = aryItem(i)

                'データ存在チェック
                CheckAvailableItems(strDocID, strItemID, dtc, aryItem(i))

                '20160628 追加 start
                If strDocID = "SPECIFICATION" AndAlso
                    strItemID = "FIGURE_NO" Then
                    '符号の説明の項目idの場合

                    '項目データから図面での符号を削除する
                    Dim matchZu As Match = Regex.Match(String.Concat("", aryItem(i)), "【[\s\S]*$")
                    ' Everything from the first 【 to the end is cut off the FIGURE_NO text. For
                    ' "A【1】B", the item keeps "A" and a separate UNKNOWN item gets "B".
                    If matchZu.Success Then
                        Dim strZu As String = matchZu.Value
                        aryItem(i) = Microsoft.VisualBasic.Left(aryItem(i), matchZu.Index)

                        '【数字】は削除してそのまま表示
                        strZu = Regex.Replace(strZu, "【\d+】", "")
                        '空行削除
                        strZu = clsUtil_CW.TrimMultiLine(strZu)
                        ' The UNKNOWN item goes into lstReturn only, not into
                        ' itmParent.ChildItemList. It is placed ahead of the FIGURE_NO item it was
                        ' cut from, and it has an empty No.
                        itmChild = New PSItemData("SPECIFICATION",
                                                  "UNKNOWN",
                                                  "（不明）",
                                                  strZu, "")
                        lstReturn.Add(itmChild)
                    End If
                End If
                '20160628 追加 end

                'データ項目削除（【】部分）
                Dim sData As String = Regex.Replace(aryItem(i), "【\d+】", "")
                '空行削除
                sData = clsUtil_CW.TrimMultiLine(sData)

                '項目情報を取得
                aryDataRow = modAddInDBMng_StartUpCW.m_dtDocItem.Select(
                                "DOC_ID " & clsUtil_CW.ConvSQLChar_WhereEqual(strDocID, False) &
                                " AND ID " & clsUtil_CW.ConvSQLChar_WhereEqual(strItemID, False))

                '項目情報のデータがある場合
                If aryDataRow.Length > 0 Then
                    'DATA_ALIGN、MULTILINEを取得
                    intDataAlign = CInt(aryDataRow(0).Item("DATA_ALIGN"))
                    ' Only the first matching DOC_ITEM row is used. CInt throws when DATA_ALIGN or
                    ' MULTILINE holds DBNull. Segments with no matching row are skipped without a
                    ' warning.
                    intMultiLine = CInt(aryDataRow(0).Item("MULTILINE"))
                    '入力付数可否の取得
                    blnAllowPlural = clsUtil_CW.ConvStrToBln(CStr(aryDataRow(0).Item("ALLOW_PLURAL")))

                    'DATA_ALIGNが0の場合
                    If intDataAlign = 0 Then
                        '　データはなくてもよく、複数化もないが、文献名（表）は記入される可能性がるので、文献名がここでチェックされるようチェックタイプmultiの場合のみ対応
                        '　=>　文献名もタイプ0に変更

                        'データがある場合
                        If sData <> "" Then
                            'チェックがONの場合
                            If dtc IsNot Nothing Then
                                '警告追加「XXXX以降に入力された文字は無視されます。」
                                dtc.AddWarn(strDocID, strItemCheck, strFileName,
                                            DataCheckWarn.CHECK_TYPE.REDUNDANCY, DataCheckWarn.MEDIUM_TYPE.NECESSARY, DataCheckWarn.WARN_TYPE.ERROR,
                                            clsUtil_CW.GetStringFormat("{0}之后输入的字符将被忽略。", strItemNameCheck), Nothing, Nothing, False)


                            End If
                        End If

                        'データ要素生成
                        itmChild = New PSItemData(strDocID, strItemID,
                                                  strName, aryItem(i), strNo)
                        '子項目コレクションに追加
                        itmParent.ChildItemList.Add(itmChild)
                        ' DATA_ALIGN 0 items keep their text as entered and are never expanded,
                        ' even when they carry ignored data.
                        lstReturn.Add(itmChild)
                        'DATA_ALIGNが0以外の場合
                    ElseIf sData = "" Then
                        '　図の説明などでのみ発生

                        'チェックがONの場合
                        If dtc IsNot Nothing Then
                            ' TITLE items are exempt, so an empty document-title entry gives no
                            ' "no input" warning.
                            If strItemID <> "TITLE" Then
                                '　文献名表の文献名出ない場合
                                'データがない場合（データのチェック）
                                'DATA_ALIGNが0以外の場合
                                '警告追加「XXXX以降に入力がありません」
                                sTextCheck = strItemNameCheck
                                ' Unlike the ERROR for ignored text, this warning is SILENT. Its
                                ' message uses the 「」-wrapped name when text follows 】.
                                dtc.AddWarn(strDocID, strItemCheck, strFileName,
                                            DataCheckWarn.CHECK_TYPE.REDUNDANCY, DataCheckWarn.MEDIUM_TYPE.NECESSARY, DataCheckWarn.WARN_TYPE.SILENT,
                                            clsUtil_CW.GetStringFormat("{0}之后无输入。", sTextCheck), Nothing, Nothing, False)
                            End If
                        End If

                        itmChild = New PSItemData(strDocID, strItemID,
                                                  strName, aryItem(i), strNo)

                        '子項目コレクションに追加
                        itmParent.ChildItemList.Add(itmChild)
                        ' Empty items still become children, which lets later duplicate checks see
                        ' them, but they are not expanded.
                        lstReturn.Add(itmChild)
                    Else  'データがある場合
                        '複数化されていないもの（タイプなど）で、且つ初出でない場合はエラー
                        If Not blnAllowPlural AndAlso dtc IsNot Nothing AndAlso
                            itmParent.ChildItemList.Exists(Function(itm) (itm.DocID = strDocID) AndAlso
                                                                         (itm.ID = strItemID) AndAlso
                                                                         (itm.No = strNo)) Then
                            '例外条件
                            '　請求書概要書のGAIYOチェック用データ取得の場合
                            If strDocID = "CLAIM" AndAlso
                                strItemID = "CLAIM" Then
                            Else
                                'NG:
                                If (dtc IsNot Nothing) Then
                                    ' This warning is filed under the parent's item name.
                                    dtc.AddWarn(strDocID, strItemCheck, itmParent.ItemName,
                                                 DataCheckWarn.CHECK_TYPE.REDUNDANCY, DataCheckWarn.MEDIUM_TYPE.NECESSARY,
                                                 DataCheckWarn.WARN_TYPE.SILENT,
                                                 clsUtil_CW.GetStringFormat("""{0}""被输入为多数。", strItemNameCheck), strName, Nothing, False)
                                End If
                            End If
                        End If
                            'DATA_ALIGNが2の場合
                            If intDataAlign = 2 Then
                                'MULTILINEが2で改行が含まれていた場合
                                '　複数行をチェックし"改行"を取り除く
                                If intMultiLine = 2 Then
                                    ' The check runs on sData, so a break inside removed blank
                                    ' lines or 【n】 markers does not count.
                                    If InStr(sData, vbLf) > 0 Then
                                        ' Only DATA_ALIGN 2 reshapes line breaks. Any other
                                        ' non-zero alignment keeps the text's breaks as entered.
                                        If dtc IsNot Nothing Then

                                            ' After this warning the text is still flattened
                                            ' below. Since 2 is not 1, every break is removed, so
                                            ' "a \n b" becomes "ab"; with MULTILINE 1 it would
                                            ' become "a\nb".
                                            dtc.AddWarn(strDocID, strItemCheck, strFileName,
                                                        DataCheckWarn.CHECK_TYPE.REDUNDANCY, DataCheckWarn.MEDIUM_TYPE.NECESSARY, DataCheckWarn.WARN_TYPE.ERROR,
                                                        clsUtil_CW.GetStringFormat("项目{0}中已输入多行内容。", strItemNameCheck), Nothing, Nothing, False)
                                        End If
                                    End If
                                End If

                                'MULTILINEが1の場合
                                If intMultiLine = 1 Then
                                    '/改行をはずす
                                    aryItem(i) = Regex.Replace(String.Concat("", aryItem(i)), "\s*\n\s*", vbLf)
                                Else
                                    '段落も不可の場合
                                    '　全ての改行を取り除く
                                    aryItem(i) = Regex.Replace(String.Concat("", aryItem(i)), "\s*\n\s*", "")
                                End If
                            End If
                            'データ要素生成
                            itmChild = New PSItemData(strDocID, strItemID,
                                                     strName, aryItem(i), strNo)
                            '子項目コレクションに追加
                            itmParent.ChildItemList.Add(itmChild)
                            ' Adding the child before later segments are read is what lets the
                            ' Exists test flag a later item with the same DocID, ID and No. A
                            ' flagged duplicate is still added and expanded; the warning does not
                            ' drop it.
                            lstReturn.Add(itmChild)

                            '子要素作成（再帰処理）
                            lstReturn.AddRange(GetItemData(itmChild, dtc, lstNGWords))

                        '括弧閉じのテストエラー
                        '子項目で既にテスト済みの場合は対象外（ネストしている箇所は1度だけエラー表示）
                        If itmChild IsNot Nothing AndAlso
                            itmChild.ExistWrongBracket AndAlso
                            Not itmChild.ExistWrongBracketInChild AndAlso
                            dtc IsNot Nothing Then
                            Dim strBracketList As String = ""
                            Dim strBracketCheck As String = ""
                            'エラー項目を警告追加
                            For Each strBracket As String In itmChild.WrongBracketWordList
                                ' For bracket words "[a" and "b]", the data value becomes
                                ' "[a<tab>b]" and the display text becomes "「[a」、「b]」".
                                If strBracketCheck <> "" Then
                                    strBracketCheck = strBracketCheck & vbTab
                                    strBracketList = strBracketList & "、"
                                End If
                                strBracketCheck = strBracketCheck & strBracket
                                strBracketList = strBracketList & "「" & strBracket & "」"
                            Next
                            ' This check sits after the recursive call, so the child's own subtree
                            ' has already been processed when ExistWrongBracketInChild is read.
                            dtc.AddWarn(strDocID, strItemCheck, strFileName, DataCheckWarn.CHECK_TYPE.REDUNDANCY,
                                        DataCheckWarn.MEDIUM_TYPE.NECESSARY, DataCheckWarn.WARN_TYPE.ERROR,
                                        clsUtil_CW.GetStringFormat("角括号（""[""或""]""）输入的不正确。" & vbCrLf & "（{0}）", strBracketList), strBracketCheck, itmChild.ClosedBracketWordList.ToArray, False)
                        End If
                    End If
                End If
            End If
        Next

        ' Returns only items found below itmParent. The parent itself is added by its own caller,
        ' or not at all for the root.
        GetItemData = lstReturn
    End Function
    Private Shared Function GetUnMatchCharsList(strText As String) As String()
        Dim strUnMatchCharsList As New List(Of String)
        Dim strPattern As String = UnMatchJisCharPattern
        Dim unMatchCharMatches As MatchCollection
        ' An empty pattern yields an empty array. Matches are kept once each, in first-seen order.
        If strPattern <> "" Then
            unMatchCharMatches = Regex.Matches(String.Concat("", strText), UnMatchJisCharPattern)
            For Each unMatchCharMatch As Match In unMatchCharMatches
                Dim unMatchChar As String = String.Concat("", unMatchCharMatch.Value)
                If Not strUnMatchCharsList.Contains(unMatchChar) Then
                    strUnMatchCharsList.Add(unMatchChar)
                End If
            Next
        End If
        ' No matches give an empty array, never Nothing, so callers can test Length directly.
        Return strUnMatchCharsList.ToArray
    End Function
End Class

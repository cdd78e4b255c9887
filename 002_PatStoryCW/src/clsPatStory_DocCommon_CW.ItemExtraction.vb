' Splits marked-up document text into a flat list of PSItemData items, checks each item against
' its row in modPatStoryCW.m_dtDocItem, and records warnings in a DataCheck. The three-argument
' GetItemData wraps the text in a root item and passes it to the recursive overload. That overload
' cuts the text on DOC_ITEM_DELIMITER and reads a marker header from each piece. It adds each item
' both to its parent's ChildItemList and to the returned flat list, then recurses into the item's
' own text. Afterwards the wrapper scans text-check items for characters matched by
' UnMatchJisCharPattern and for NG-word patterns. Each warning call shown here sits behind a null
' check of dtc.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Interop.Word

Partial Public Class clsPatStory_DocCommon_CW

    ''' <summary>
    ''' Builds one regex alternation from the rows' KEYWORD texts. Whitespace may appear between the
    ''' characters of a word, and full- or half-width colons may follow it. For example, "AB" and
    ''' "C" give "A\s*B[：:]*|C[：:]*". The words are not escaped, so any regex metacharacters in them
    ''' act as regex syntax.
    ''' </summary>
    Public Shared Function GetKeyWordPattern(ByVal adr() As DataRow, Optional ByVal blnBracketOnly As Boolean = False) As String
        Dim strKeyWords() As String

        Dim strPattern As String = ""

        '禁則ワードを "|"でつなげる.
        strPattern = ""
        ' NZ turns each KEYWORD into a string. An empty keyword joins as an empty segment, and the
        ' loop below then merges the pair of bars around it, so "A||B" becomes "A[：:]*|B[：:]*".
        strKeyWords = (From dr As DataRow In adr Select NZ(dr("KEYWORD"))).ToArray()
        strPattern = Join(strKeyWords, "|")

        Dim strCurChar As String = ""
        Dim strNextChar As String = ""
        Dim strNewWords As String = ""
        ' Each step looks at a character and the one after it. A "|" is written only as the next
        ' character of the word before it, so a current "|" adds nothing. A joined text of one
        ' character skips the loop and is handled after it.
        For i As Integer = 1 To Len(strPattern) - 1
            strCurChar = Mid(strPattern, i, 1)
            strNextChar = Mid(strPattern, i + 1, 1)

            If strCurChar <> "|" AndAlso strNextChar <> "|" Then
                '現在の文字が、"|"以外なら"|"を付加しない.
                strNewWords = strNewWords & strCurChar & "\s*"
            ElseIf strCurChar <> "|" AndAlso strNextChar = "|" Then
                strNewWords = strNewWords & strCurChar & "[：:]*" & strNextChar
            End If

            ' On the last pair the final character would never become the current character, so it
            ' is written here with its colon class.
            If (i + 1) = Len(strPattern) Then
                strNewWords = strNewWords & strNextChar & "[：:]*"
            End If
        Next
        ' A single-character text skips the loop, so it gets its colon class here. No rows give ""
        ' from Join, and "" is returned.
        If Len(strPattern) = 1 Then
            strNewWords = strPattern & "[：:]*"
        End If

        strPattern = strNewWords 'パターンを再定義して返す.

        GetKeyWordPattern = strPattern
    End Function

    Private Shared Function GetItemData(strDocID As String,
                                        strID As String,
                                        strItemName As String,
                                        strText As String,
                                        dtc As DataCheck,
                                        Optional lstNGWords As List(Of String) = Nothing) As List(Of PSItemData)
        ' The root item has an empty number. The recursive overload returns only descendants,
        ' flattened in the order they were found, so the root itself is not in the list.
        Dim lstItemData As List(Of PSItemData) = GetItemData(New PSItemData(strDocID, strID, strItemName, strText, ""), dtc, lstNGWords)

        If dtc IsNot Nothing Then
            ' Only items accepted by IsTextCheckItem are scanned for bad characters and NG words;
            ' the other items are returned unchecked.
            Dim lstCheckItems As List(Of PSItemData) = lstItemData.FindAll(AddressOf IsTextCheckItem)
            For Each itmData As PSItemData In lstCheckItems
                Dim strItemText As String = itmData.Text
                Dim strItemID As String = itmData.ID
                ' The warning key is the item ID, plus a tab and the number when there is one, so
                ' numbered repeats of an item stay apart.
                If itmData.No <> "" Then
                    strItemID = strItemID & vbTab & itmData.No
                End If

                Dim strUnMatchChars As String = ""
                Dim strUnMatchCharList As String = ""
                ' The warning message shows each distinct character wrapped in 「」, while the
                ' tab-joined list is passed as a separate argument.
                Dim aryUnMatchChars() As String = GetUnMatchCharsList(strItemText)
                If aryUnMatchChars.Length > 0 Then
                    For Each strUnMatchChar As String In aryUnMatchChars
                        If strUnMatchCharList <> "" Then
                            strUnMatchCharList = strUnMatchCharList & vbTab
                        End If
                        strUnMatchCharList = strUnMatchCharList & strUnMatchChar
                        strUnMatchChars = strUnMatchChars & "「" & strUnMatchChar & "」"
                    Next

                    dtc.AddWarn(strDocID, strItemID, itmData.ItemName, DataCheckWarn.CHECK_TYPE._01共通, DataCheckWarn.MEDIUM_TYPE._02入力位置, DataCheckWarn.WARN_TYPE._04中,
                                clsUtil_CW.GetStringFormat("输入了专利局规定以外的字符。" & vbCrLf & "（{0}）", strUnMatchChars), strUnMatchCharList, Nothing, False)
                End If

                '禁則ワードのチェック.
                If lstNGWords IsNot Nothing Then
                    For Each strNGWord As String In lstNGWords
                        ' Each NG word is used as a regex pattern, not as a literal, and each
                        ' matching word gives its own warning. The "" & prefix turns a Nothing
                        ' text into "".
                        If System.Text.RegularExpressions.Regex.IsMatch("" & strItemText, strNGWord) Then
                            dtc.AddWarn(strDocID, strItemID, itmData.ItemName, DataCheckWarn.CHECK_TYPE._02禁則語, DataCheckWarn.MEDIUM_TYPE._02入力位置, DataCheckWarn.WARN_TYPE._04中,
                                        clsUtil_CW.GetStringFormat("在本文中使用了被设定为禁止语句的""{0}""。", strNGWord), strNGWord, Nothing, False)
                        End If
                    Next
                End If
            Next
        End If

        Return lstItemData
    End Function
    ''' <summary>
    ''' Parses the parent's text into child items. It recurses into each formatted child, so nested
    ''' items come back flattened after their parent.
    ''' </summary>
    Private Shared Function GetItemData(ByVal itmParent As PSItemData, ByVal dtc As DataCheck, ByVal lstNGWords As List(Of String)) As List(Of PSItemData)
        Dim CurDoc As String
        Dim CurID As String
        Dim curItemName As String
        Dim strText As String

        Dim adrItem() As DataRow

        Dim lstItemData As New List(Of PSItemData)
        Dim itmData As PSItemData = Nothing

        Dim intDataAlign As Integer
        Dim intMultiLine As Integer
        Dim blnAllowPlural As Boolean
        Dim curMatch As System.Text.RegularExpressions.Match

        strText = itmParent.Text
        CurDoc = itmParent.DocID
        CurID = itmParent.ID
        curItemName = itmParent.ItemName

        ' SetItemDelimiter is given the text, document, ID and name before the split. The loop
        ' below expects each split piece to begin with a marker header.
        SetItemDelimiter(strText, CurDoc, CurID, curItemName, dtc)

        Dim aryText() As String
        aryText = Split(strText, DOC_ITEM_DELIMITER)

        'ITEMIDD
        For i As Integer = 0 To aryText.Length - 1
            itmData = Nothing

            strText = aryText(i)
            Dim curPattern As String = ""
            ' The header is the ID, then the ID marker, then the item name, then the name marker,
            ' then the number, then the number marker. Because "." does not match a line break,
            ' the ID must sit on the piece's first line.
            curPattern = "^(.+)" & "＠＠＃ITEMIDDELIMITER＃％％" & "(.*?)" & "＆＆＠ITEMNAMEDELIMITER＠＃＃" & "(.*?)" & "％％＆ITEMNODELIMITER＃＠＠"

            curMatch = System.Text.RegularExpressions.Regex.Match("" & strText, curPattern)
            ' A piece without a header, for example text before the first item, adds no item and
            ' no warning.
            If curMatch.Success Then
                Dim strChildID As String = curMatch.Groups(1).Value
                Dim curDocName As String = strChildID

                Dim strChildName As String = curMatch.Groups(2).Value
                ' Removes only a leading 【文件名】 label for warning output. The name is put inside 「」
                ' when text follows a 】: "【文件名】ab" becomes "「【文件名】ab」".
                Dim strChildNameOnly As String = System.Text.RegularExpressions.Regex.Replace("" & strChildName, "^\s*【文件名】\s*", "")
                Dim strChildItemText As String = strChildName
                If System.Text.RegularExpressions.Regex.IsMatch("" & strChildItemText, "】[\s\S]+$") Then
                    strChildItemText = "「" & strChildItemText & "」"
                End If

                Dim strNo As String = curMatch.Groups(3).Value
                If strNo <> "" Then
                    ' Used as the warning key; same ID plus tab plus number form as the wrapper.
                    curDocName = curDocName & vbTab & strNo
                End If

                '本文からitemIDDELIMITER文字列を削除する.
                strText = System.Text.RegularExpressions.Regex.Replace("" & strText, curPattern, "") 'すべて除去.

                '項目共通のチェック.
                Dim strOrgStr As String = strText
                ' The header has been removed from strText by this point, so the check sees only
                ' the item body.
                CheckAvailableItems(CurDoc, strChildID, dtc, strText) 'strChildID

                '図番号の場合は、以降の行を不明単位とする.
                If CurDoc = "SPECIFICATION" AndAlso strChildID = "FIGURE_NO" Then
                    ' For the figure-number item, everything from the first 【 onward is split off
                    ' into an UNKNOWN item. That item goes only into the flat list, not into the
                    ' parent's ChildItemList.
                    Dim MatchObj As System.Text.RegularExpressions.Match
                    MatchObj = System.Text.RegularExpressions.Regex.Match("" & strText, "【[\s\S]*$")
                    If MatchObj.Success Then
                        Dim strRemainText = MatchObj.Value
                        strText = Microsoft.VisualBasic.Left(strText, MatchObj.Index)

                        strRemainText = System.Text.RegularExpressions.Regex.Replace(strRemainText, "【\d+】", "")
                        strRemainText = clsUtil_CW.TrimMultiLine(strRemainText)
                        itmData = New PSItemData("SPECIFICATION", "UNKNOWN", "（不明）", strRemainText, "")
                        lstItemData.Add(itmData)
                    End If
                End If

                ' Used only for the emptiness and line-break tests. The stored item text keeps its
                ' 【digits】 paragraph numbers and its spacing.
                Dim strChildContent As String = System.Text.RegularExpressions.Regex.Replace(strText, "【\d+】", "")
                strChildContent = clsUtil_CW.TrimMultiLine(strChildContent)

                'ディレクトリ項目の定義を取得する.
                adrItem = modPatStoryCW.m_dtDocItem.Select("DOC_ID " & clsUtil_CW.ConvSQLChar_WhereEqual(CurDoc, False) & _
                                         " AND ID " & clsUtil_CW.ConvSQLChar_WhereEqual(strChildID, False))

                ' Only the first matching definition row is read. A child ID with no row adds no
                ' item and raises no warning.
                If adrItem.Length > 0 Then
                    '定義が存在する場合.
                    intDataAlign = CInt(adrItem(0)("DATA_ALIGN"))
                    intMultiLine = CInt(adrItem(0)("MULTILINE"))
                    blnAllowPlural = clsUtil_CW.ConvStrToBln(CStr(adrItem(0)("ALLOW_PLURAL")))

                    ' With DATA_ALIGN 0, any body after the heading draws a warning. The item is
                    ' still added with its full text, but there is no recursion into it.
                    If intDataAlign = 0 Then
                        '単位を許可する場合.
                        '値==""であれば単位をチェックしない.
                        If strChildContent <> "" Then
                            If dtc IsNot Nothing Then
                                dtc.AddWarn(CurDoc, curDocName, strChildNameOnly, DataCheckWarn.CHECK_TYPE._01共通, DataCheckWarn.MEDIUM_TYPE._02入力位置, DataCheckWarn.WARN_TYPE._04中,
                                            clsUtil_CW.GetStringFormat("{0}之后输入的字符将被忽略。", strChildItemText), Nothing, Nothing, False)
                            End If
                        End If

                        '対象項目に単位をつけずにデータ追加.
                        itmData = New PSItemData(CurDoc, strChildID, strChildName, strText, strNo)
                        itmParent.ChildItemList.Add(itmData)
                        lstItemData.Add(itmData)
                    Else
                        ' An empty body adds the item without recursion. It warns at the lowest
                        ' level, except for TITLE.
                        If strChildContent = "" Then
                            If dtc IsNot Nothing AndAlso strChildID <> "TITLE" Then
                                strOrgStr = strChildItemText
                                dtc.AddWarn(CurDoc, curDocName, strChildNameOnly, DataCheckWarn.CHECK_TYPE._01共通, DataCheckWarn.MEDIUM_TYPE._02入力位置, DataCheckWarn.WARN_TYPE._00小,
                                            clsUtil_CW.GetStringFormat("{0}之后无输入。", strOrgStr), Nothing, Nothing, False)
                            End If

                            '対象項目に単位をつけずにデータ追加.
                            itmData = New PSItemData(CurDoc, strChildID, strChildName, strText, strNo)
                            itmParent.ChildItemList.Add(itmData)
                            lstItemData.Add(itmData)
                        Else
                            '単位がついている場合はフォーマットチェック.
                            If blnAllowPlural = False AndAlso dtc IsNot Nothing AndAlso itmParent.ChildItemList.Exists(
                            Function(a As PSItemData)
                                '既に同一項目が存在すれば、Trueを返す.
                                Return (a.DocID = CurDoc AndAlso a.ID = strChildID AndAlso a.No = strNo)
                            End Function) Then
                                '請求項自体が複数あってもOK.
                                If CurDoc <> "CLAIM" OrElse strChildID <> "CLAIM" Then
                                    ' This is reached when ALLOW_PLURAL is off and a sibling with
                                    ' the same DocID, ID and No already exists. A repeated CLAIM
                                    ' inside CLAIM draws no warning, and the item is added either
                                    ' way.
                                    If dtc IsNot Nothing Then
                                        dtc.AddWarn(CurDoc, curDocName, itmParent.ItemName, DataCheckWarn.CHECK_TYPE._01共通, DataCheckWarn.MEDIUM_TYPE._02入力位置, DataCheckWarn.WARN_TYPE._00小,
                                                    clsUtil_CW.GetStringFormat("""{0}""被输入为多数。", strChildItemText), strChildName, Nothing, False)
                                    End If
                                End If
                            End If
                                If intDataAlign = 2 Then
                                    '複数行チェック.
                                    If intMultiLine = 2 Then
                                        ' InStr gives the position of the first LF, not a count,
                                        ' so any line break at all triggers the warning.
                                        Dim intVbCrlfCount As Integer = InStr(strChildContent, vbLf)
                                        If intVbCrlfCount > 0 Then
                                            '複数行の項目に２行以上入力されている.
                                            If dtc IsNot Nothing Then
                                                dtc.AddWarn(CurDoc, curDocName, strChildNameOnly, DataCheckWarn.CHECK_TYPE._01共通, DataCheckWarn.MEDIUM_TYPE._02入力位置, DataCheckWarn.WARN_TYPE._04中,
                                                            clsUtil_CW.GetStringFormat("项目{0}中已输入多行内容。", strChildItemText), Nothing, Nothing, False) '複数行入力された項目が単行モードである.
                                            End If
                                        End If
                                    End If

                                    ' MULTILINE 1 trims whitespace around line breaks and keeps
                                    ' one LF. Any other value removes the breaks. "a \n\n b"
                                    ' becomes "a\nb" in the first case and "ab" in the second,
                                    ' because \s also eats the extra newline.
                                    If intMultiLine = 1 Then
                                        strText = System.Text.RegularExpressions.Regex.Replace("" & strText, "\s*\n\s*", vbLf) '改行のトリムはしない.
                                    Else
                                        strText = System.Text.RegularExpressions.Regex.Replace("" & strText, "\s*\n\s*", "")
                                    End If

                                End If

                                '対象項目にタグをつけた上でデータ追加.
                                itmData = New PSItemData(CurDoc, strChildID, strChildName, strText, strNo)
                                itmParent.ChildItemList.Add(itmData)
                                lstItemData.Add(itmData)

                                ' Recursion stops when the item's text gives no piece with a
                                ' header.
                                lstItemData.AddRange(GetItemData(itmData, dtc, lstNGWords))

                            ' A bracket warning is raised only when this item has wrong brackets
                            ' and its children do not. That way each fault is reported once, at
                            ' the deepest item that holds it.
                            If itmData IsNot Nothing AndAlso itmData.ExistWrongBracket AndAlso itmData.ExistWrongBracketInChild() = False Then
                                If dtc IsNot Nothing Then
                                    Dim strWrongBracketWords As String = ""
                                    Dim strWrongBracketWordList As String = ""
                                    For Each strWrongBracketWord As String In itmData.WrongBracketWordList
                                        If strWrongBracketWordList <> "" Then
                                            strWrongBracketWordList = strWrongBracketWordList & vbTab
                                            ' The display string separates words with 、 while the
                                            ' list argument uses tabs; the closed-bracket words go
                                            ' along as an array.
                                            strWrongBracketWords = strWrongBracketWords & "、"
                                        End If
                                        strWrongBracketWordList = strWrongBracketWordList & strWrongBracketWord
                                        strWrongBracketWords = strWrongBracketWords & "「" & strWrongBracketWord & "」"
                                    Next

                                    dtc.AddWarn(CurDoc, curDocName, strChildNameOnly, DataCheckWarn.CHECK_TYPE._01共通, DataCheckWarn.MEDIUM_TYPE._02入力位置, DataCheckWarn.WARN_TYPE._04中,
                                                clsUtil_CW.GetStringFormat("角括号（""[""或""]""）输入的不正确。" & vbCrLf & "（{0}）", strWrongBracketWords), strWrongBracketWordList, itmData.ClosedBracketWordList.ToArray, False)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next

        Return lstItemData
    End Function

    ''' <summary>
    ''' Returns each distinct match of UnMatchJisCharPattern in first-seen order. An empty pattern
    ''' or text with no matches gives an empty array.
    ''' </summary>
    Private Shared Function GetUnMatchCharsList(strText As String) As String()
        Dim adrUnMatchChars As System.Text.RegularExpressions.MatchCollection
        Dim MatchObj As System.Text.RegularExpressions.Match
        Dim strMatchValue As String

        Dim lstUnMatchChars As New List(Of String)
        Dim strPattern As String = UnMatchJisCharPattern
        If strPattern <> "" Then
            '正規表現パターンを取得する.

            adrUnMatchChars = System.Text.RegularExpressions.Regex.Matches("" & strText, UnMatchJisCharPattern)

            'エラーフォントが見つかった！
            For Each MatchObj In adrUnMatchChars
                strMatchValue = "" & MatchObj.Value

                ' A character that occurs several times is listed once, so the warning names it
                ' only once.
                If lstUnMatchChars.Contains(strMatchValue) = False Then
                    lstUnMatchChars.Add(strMatchValue)
                End If
            Next
        End If


        Return lstUnMatchChars.ToArray()
    End Function
End Class

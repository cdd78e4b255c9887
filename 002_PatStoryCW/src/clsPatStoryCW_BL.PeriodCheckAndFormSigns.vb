' Checks item text for fragments left without closing punctuation and for doubled punctuation, and
' gathers sign-and-name data from the document's items into merged SignNameInfo records.
' CheckDataFormat_Period sends its findings to the DataCheck object passed in and keeps no state
' between calls. GetFormSign reads items from the DocRange and extracts sign words from each item.
' It keeps only names whose original texts occur in the combined document text, and groups them by
' shared ending through GetCutOffWordDic. It may swap in replacement names registered for the
' window on the ribbon, then appends the merged records to the caller's list and returns a
' separator.
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Tools.Word
Imports Word = Microsoft.Office.Interop.Word
Imports System.Text.RegularExpressions

Partial Public Class clsPatStoryCW_BL

    ''' <summary>
    ''' Reports two kinds of warning through dtc: each distinct line tail that is not closed by a
    ''' listed mark, and each distinct run of doubled commas or full stops. A Nothing text turns
    ''' into "" through the concatenation below, so it produces no warnings.
    ''' </summary>
    Public Shared Sub CheckDataFormat_Period(ByVal strDocID As String, ByVal strItemID As String, ByVal strItemName As String _
                                             , ByVal strText As String, ByVal dtc As clsPatStory_DocCommon_CW.DataCheck)
        ' Holds distinct tails in first-seen order, so the same unfinished fragment on several
        ' lines is warned only once.
        Dim lst As New List(Of String)
        Dim strText2 As String = "" & strText

        '記号文字列の列挙比較
        Dim strPat As String = "[\.;:,\-\+\<．、；：，\)）\]］\}｝〕\>＞‐―－ー－＋＜】。｡]$"

        ' Each line is judged on its own; a line ending in a listed mark is accepted whatever
        ' comes before that mark.
        Dim strLines() As String = strText2.Split(vbLf)
        For Each strLine As String In strLines
            Dim strTmp As String = "" & strLine


            ' Trailing spaces, ideographic spaces and tabs are removed first, so that a mark
            ' followed by padding still counts as the end of the line in the test below.
            strTmp = Regex.Replace(strTmp, "[ \u3000\t]*$", "")
            '空行は無視する
            If strTmp.Trim = "" Then
                Continue For
            End If

            '記号で終わっていれば対象外
            If Regex.IsMatch("" & strTmp, strPat, RegexOptions.IgnoreCase) Then
                Continue For
            End If

            '除外
            Dim mc As MatchCollection

            '「。」より前の後半を取り出す
            mc = Regex.Matches(strTmp & "", "[。｡]")
            ' Only the text after the last 。 or ｡ is kept, because the sentences before it are
            ' already closed. Index is zero-based and Mid is one-based, so start intPos + 2 is the
            ' character after the mark. For "ABC。DEF", intPos is 3, start is 5 and length is 7 - 3
            ' - 1 = 3, which gives "DEF".
            If mc.Count > 0 Then
                Dim intPos As Integer = mc(mc.Count - 1).Index
                strTmp = Mid(strTmp, intPos + 2, strTmp.Length - intPos - 1)

            End If


            ''制御文字の後半を取り出す
            If Regex.IsMatch(strTmp & "", "[\u0000-\u0008]") Then
                strTmp = Regex.Replace(strTmp & "", "[\u0000-\u0008]$", "")
                Dim mc1 As MatchCollection = Regex.Matches(strTmp & "", "[\u0000-\u0008]")
                If mc1.Count > 0 Then
                    Dim intPos As Integer = mc1(mc1.Count - 1).Index
                    Dim intLenth As Integer = mc1(mc1.Count - 1).Length

                    strTmp = Mid(strTmp, intPos + intLenth + 1)
                End If
            End If

            ' If only a mark or a control character was left, the line has no fragment to report.
            If strTmp.Trim.Length = 0 Then
                Continue For
            End If

            If lst.Contains(strTmp) = False Then
                lst.Add(strTmp)
            End If

        Next


        For Each s As String In lst
            ' One warning is built per fragment. A fragment longer than 10 characters is cut to
            ' its last 10 and shown after "...", so a 25-character tail shows only its final 10.
            ' The shortened text is also what AddWarn receives as its target string.
            Dim msg As String = clsUtil_CW.GetStringFormat("""{0}""尚未描述。", {"。"}) & vbLf
            Dim strTmp As String = s
            If s.Length > 10 Then
                strTmp = Right(s, 10)
                msg += """..." & strTmp & """"
            Else
                msg += """" & s & """"
            End If
            dtc.AddWarn(strDocID, strItemID, strItemName, clsPatStory_DocCommon_CW.DataCheckWarn.CHECK_TYPE.Others, clsPatStory_DocCommon_CW.DataCheckWarn.MEDIUM_TYPE.Both _
                        , clsPatStory_DocCommon_CW.DataCheckWarn.WARN_TYPE.Others, msg, strTmp, Nothing, False)
        Next


        ' This check scans the whole original text, not the trimmed lines. {2,} matches any two or
        ' more adjacent marks from the set, mixed or alike, and Distinct keeps one warning per
        ' identical run.
        Dim mcDup As MatchCollection = Regex.Matches("" & strText, "[。｡、､，,]{2,}")
        lst = New List(Of String)
        lst = (From m As System.Text.RegularExpressions.Match In mcDup
               Select m.Value
               ).Distinct.ToList

        For Each strB As String In lst
            ' These warnings use a different check type, medium and warn type from the tail
            ' warnings, and carry a fixed message naming 。 and ，.
            dtc.AddWarn(strDocID, strItemID, strItemName, clsPatStory_DocCommon_CW.DataCheckWarn.CHECK_TYPE.记号種類 _
                        , clsPatStory_DocCommon_CW.DataCheckWarn.MEDIUM_TYPE.下書き _
                        , clsPatStory_DocCommon_CW.DataCheckWarn.WARN_TYPE.連用禁止, clsUtil_CW.GetStringFormat("""{0}""被输入为多数。", {"。"" or ""，"}), strB, Nothing, False)
        Next
    End Sub

    ''' <summary>
    ''' 被截取的字符列表
    ''' </summary>
    ''' <param name="lst"></param>
    ''' <param name="blnReverse"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetCutOffWordDic(ByVal lst As List(Of String), Optional ByVal blnReverse As Boolean = False) As Dictionary(Of String, String)
        ' Maps every input string either to a prefix it shares with others (or a suffix when
        ' blnReverse is True) or to itself. For example, with blnReverse True, "第1部材" and "第2部材"
        ' sit next to each other after sorting. Their suffixes agree on "材" and "部材" and first
        ' differ at "1部材" versus "2部材", so both keys map to "部材".
        Dim dic As New Dictionary(Of String, String)

        Dim lst2 As List(Of String)
        ' Sorting by the reversed text places strings with the same ending next to each other,
        ' which is why comparing only adjacent pairs below can find shared suffixes.
        If blnReverse = True Then
            lst2 = (From s As String
                    In lst
                    Order By StrReverse(s)
                    Select s
                    ).ToList()
        Else
            lst2 = (From s As String
                    In lst
                    Order By s
                    Select s
                    ).ToList()
        End If

        Dim lstCutOff = New List(Of String)
        ' For each adjacent pair, the common prefix or suffix grows one character at a time up to
        ' the shorter length and stops at the first mismatch. "" is recorded when even the first
        ' character differs, and a list of fewer than two strings records nothing.
        For i As Integer = 1 To lst2.Count - 1
            Dim strTarget As String = lst2(i - 1)
            Dim strNext As String = lst2(i)
            Dim intLenth As Integer = strTarget.Length
            Dim intLen_Next As Integer = strNext.Length
            If intLen_Next < intLenth Then
                intLenth = intLen_Next
            End If
            Dim strCutOff As String = ""
            For j As Integer = 1 To intLenth
                Dim str1 As String
                Dim str2 As String
                If blnReverse = True Then
                    str1 = Right(strTarget, j)
                    str2 = Right(strNext, j)
                Else
                    str1 = Left(strTarget, j)
                    str2 = Left(strNext, j)
                End If
                If str1 = str2 Then
                    strCutOff = str1
                Else
                    Exit For
                End If
            Next
            lstCutOff.Add(strCutOff)
        Next
        ' Longer shared parts are handled first, so a string claimed by "部材" is removed from lst2
        ' before a shorter part such as "材" can claim it.
        For Each s As String In (From v As String In lstCutOff
                                 Where v > ""
                                 Order By v.Length Descending
                                 Select v).Distinct()
            ' Escaping plus the "$" or "^" anchor turns the part into an exact ends-with or
            ' starts-with test, even when it holds regex characters.
            Dim styStr As String = Regex.Escape(s)
            If blnReverse = True Then
                styStr &= "$"
            Else
                styStr = "^" & styStr
            End If
            ' The search covers every string still left in lst2, not just the pair the part came
            ' from.
            Dim lstOrigin As List(Of String) = lst2.FindAll(Function(o) Regex.IsMatch(o, styStr))
            Dim cnt As Integer = lstOrigin.Count
            If cnt > 0 Then
                For Each strOrigin As String In lstOrigin
                    If dic.ContainsKey(strOrigin) = False Then
                        Dim styOut As String = s
                        ' When only one remaining string carries the part, that string maps to its
                        ' own full text instead of the fragment.
                        If lstOrigin.Count = 1 Then
                            styOut = strOrigin
                        End If
                        dic.Add(strOrigin, styOut)
                    End If
                    ' Matched strings leave lst2, so no later part can map them again and the
                    ' final loop does not see them.
                    lst2.Remove(strOrigin)
                Next
            End If
        Next
        ' Strings that no part matched map to themselves, so every distinct input string ends up
        ' as a key.
        For Each strLeft As String In lst2
            If dic.ContainsKey(strLeft) = False Then
                dic.Add(strLeft, strLeft)
            End If
        Next
        Return dic
    End Function

    '11-01
    ''' <summary>
    ''' “署名作成”の領域を対象外する(Document扱い用 v1.1.0.2)
    ''' </summary>
    ''' <param name="_oWin"></param>
    ''' <param name="_rbn"></param>
    ''' <param name="_drg"></param>
    ''' <param name="objCWInfo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetFormSign(ByVal _oWin As Word.Window, ByVal _rbn As rbnCW _
                                       , ByVal _drg As DocRange, ByVal objCWInfo As clsPatStory_Common_CW_BL.ClaimWordsInfo _
                                       , lstNewInfo As List(Of SignNameInfo)) As String
        ' Builds one SignNameInfo for each pair of name and final display text and appends it to
        ' lstNewInfo. Returns the sign-to-name separator from the last SIGN item that yielded
        ' names, or "" if none did.
        Dim lstCut As Dictionary(Of String, String)

        Dim strTmpSignDoc As String = ""
        Dim strDocComp As String = vbCrLf

        '全ての“署名作成”を取得する
        Dim lstAll As New List(Of clsPatStory_DocCommon_CW.PSItemData)

        '請求項などの“署名作成”
        If _drg.SpecificationDocData IsNot Nothing Then
            ' From the specification data, only items whose ID equals PAT_APPLCONST are taken; the
            ' claim data adds its whole claim list.
            lstAll.AddRange(_drg.SpecificationDocData.SpecificationItemList.FindAll(Function(k) k.ID = clsDocRangeControler.PAT_APPLCONST))
        End If

        'その他文書の“署名作成”
        If _drg.ClaimDocData IsNot Nothing Then
            lstAll.AddRange(_drg.ClaimDocData.ClaimList)
        End If

        '最初の項目
        Dim objFrom As clsPatStory_DocCommon_CW.PSItemData = lstAll.Find(Function(k) k.DocID = _rbn.m_pr.DocID AndAlso k.ID = _rbn.m_pr.ID)
        If objFrom IsNot Nothing Then
            lstAll.Remove(objFrom)
            lstAll.Insert(0, objFrom)
        End If

        Dim lstSignOrigin As New List(Of SignNameInfo)

        Dim lstSignCreate As New List(Of SignNameInfo)

        For Each objData As clsPatStory_DocCommon_CW.PSItemData In lstAll
            Dim strDocID As String = objData.DocID 'Document-ID
            Dim strItemID As String = objData.ID    'Item-ID
            Dim strText As String = objData.Text    'Text

            ' Whitespace between a CJK ideograph and a following ASCII letter or digit becomes
            ' "@", so "部材 10" turns into "部材@10". Only the non-SIGN branch uses strText; the SIGN
            ' branch reads objData.Text directly.
            strText = Text.RegularExpressions.Regex.Replace("" & strText _
                    , "(\p{IsCJKUnifiedIdeographs})\s+([A-Za-z\d])", "$1@$2")

            Dim lstTarget As List(Of clsPatStory_Common_CW_BL.SignWord) = Nothing
            Dim lstOriginal As List(Of clsPatStory_Common_CW_BL.SignWord) = Nothing
            If strItemID = "SIGN" Then
                '署名作成の場合ータイトル

                lstTarget = New List(Of clsPatStory_Common_CW_BL.SignWord)
                lstOriginal = New List(Of clsPatStory_Common_CW_BL.SignWord)

                ' For a SIGN item, the heading and body are parsed together as one text. Each
                ' pair's Key is the sign and its Value the name, with trailing whitespace trimmed.
                Dim objSignInfo As New clsPatStory_DocCommon_CW.SignExplainInfo(objData.ItemName & ControlChars.Lf & objData.Text, False)
                Dim lstSignName As List(Of KeyValuePair(Of String, String)) = objSignInfo.GetSignNameList(True)
                If (lstSignName.Count > 0) Then
                    strTmpSignDoc = objSignInfo.SignNameSeparator
                    strDocComp = objSignInfo.EachSignsSeparator

                    ' If the parser reports either separator as empty, both fall back together to
                    ' an ideographic space and CrLf.
                    If strTmpSignDoc = "" OrElse strDocComp = "" Then
                        strTmpSignDoc = "　"
                        strDocComp = vbCrLf
                    End If

                    For Each pair As KeyValuePair(Of String, String) In lstSignName
                        Dim strSign As String = pair.Key
                        Dim strDis As String = Regex.Replace("" & pair.Value, "\s+$", "")
                        Dim objWord As New clsPatStory_Common_CW_BL.SignWord(strDis, strSign)
                        ' Both lists hold the very same SignWord objects here, so for SIGN items
                        ' the removal loop below leaves lstOriginal empty.
                        lstTarget.Add(objWord)
                        lstOriginal.Add(objWord)
                    Next
                End If
            Else
                '署名作成の場合--その他文書
                lstTarget = GetSignListFromDocC(objCWInfo, False, _oWin, _rbn, strText)
                ' Other items get two separate lists from GetSignListFromDocC called with the same
                ' arguments.
                lstOriginal = GetSignListFromDocC(objCWInfo, False, _oWin, _rbn, strText)
            End If

            ' Every entry in lstOriginal whose Word also appears in lstTarget is removed. The
            ' second registration loop therefore handles only words found in lstOriginal alone.
            For Each objCompare As clsPatStory_Common_CW_BL.SignWord In lstTarget
                Dim strWord_1 As String = objCompare.Word
                Dim lst_2 As List(Of clsPatStory_Common_CW_BL.SignWord) _
                    = lstOriginal.Where(Function(o) o.Word = strWord_1).ToList()
                For Each obj As clsPatStory_Common_CW_BL.SignWord In lst_2
                    If obj IsNot Nothing Then
                        lstOriginal.Remove(obj)
                    End If
                Next
            Next

            ' Registers each named word in lstSignOrigin by Name. The first occurrence creates a
            ' record from its first original text and this item's DocID; later texts and
            ' occurrences are appended together with the DocID.
            For Each objOriginal As clsPatStory_Common_CW_BL.SignWord In lstTarget
                Dim strWord_1 As String = objOriginal.Word
                If strWord_1 = "" Then
                    '説明なしの場合
                    Continue For
                End If
                ' A short text made of the sign plus "ダミー" is parsed so that ListSignData supplies
                ' SignData entries for this sign. Only entries whose Sign equals the word's sign
                ' are used.
                Dim objData_1 As New clsPatStory_DocCommon_CW.ListSignData(objOriginal.Sign & "　ダミー", vbLf, "　", False)
                For Each objSignData As clsPatStory_DocCommon_CW.SignData In objData_1.List.Where(Function(k) k.Sign = objOriginal.Sign)
                    Dim objFind As SignNameInfo = Nothing
                    objFind = lstSignOrigin.Find(Function(k) k.Name = strWord_1)
                    ' If no record exists and OriginalTextList is empty, no record is created, and
                    ' the loop below does not run because its upper bound is -1.
                    If objFind Is Nothing Then
                        If objOriginal.OriginalTextList.Count > 0 Then
                            'Originalに追加していないの場合
                            lstSignOrigin.Add(New SignNameInfo(objSignData.Sign, strWord_1, objOriginal.OriginalTextList(0), objData.DocID))
                            objFind = lstSignOrigin.Find(Function(k) k.Name = strWord_1)
                        End If
                        ' Index 0 already went into the constructor, so the loop starts at 1.
                        For i As Integer = 1 To objOriginal.OriginalTextList.Count - 1
                            Dim strOri As String = objOriginal.OriginalTextList(i)
                            objFind.AddOriginalSignName(strOri)
                            'TargetDocIDへの追加
                            objFind.AddTargetDocID(objData.DocID)
                        Next
                    Else
                        For Each strOri As String In objOriginal.OriginalTextList
                            objFind.AddOriginalSignName(strOri)
                            objFind.AddTargetDocID(objData.DocID)
                        Next
                    End If
                Next
            Next


            ' Same registration as above, but into lstSignCreate, which is appended after
            ' lstSignOrigin's own records.
            For Each objCompare As clsPatStory_Common_CW_BL.SignWord In lstOriginal
                Dim strWord_1 As String = objCompare.Word
                If strWord_1 = "" Then
                    '説明なしの場合
                    Continue For
                End If
                Dim objData_1 As New clsPatStory_DocCommon_CW.ListSignData(objCompare.Sign & "　ダミー", vbLf, "　", False)
                For Each objCW As clsPatStory_DocCommon_CW.SignData In objData_1.List.Where(Function(k) k.Sign = objCompare.Sign)
                    Dim objFind As SignNameInfo = Nothing
                    objFind = lstSignCreate.Find(Function(k) k.Name = strWord_1)
                    If objFind Is Nothing Then
                        If objCompare.OriginalTextList.Count > 0 Then
                            'Originalに追加していないの場合
                            lstSignCreate.Add(New SignNameInfo(objCW.Sign, strWord_1, objCompare.OriginalTextList(0), objData.DocID))
                            objFind = lstSignCreate.Find(Function(k) k.Name = strWord_1)
                        End If
                        For i As Integer = 1 To objCompare.OriginalTextList.Count - 1
                            Dim strOri As String = objCompare.OriginalTextList(i)
                            objFind.AddOriginalSignName(strOri)
                            'TargetDocIDへの追加
                            objFind.AddTargetDocID(objData.DocID)
                        Next
                    Else
                        For Each strOri As String In objCompare.OriginalTextList
                            objFind.AddOriginalSignName(strOri)
                            objFind.AddTargetDocID(objData.DocID)
                        Next
                    End If
                Next
            Next
        Next
        '生成する
        For Each info As SignNameInfo In lstSignCreate
            ' Entries are appended as separate records even when lstSignOrigin already holds one
            ' with the same Name; the grouping by Name below gathers both.
            lstSignOrigin.Add(info)
        Next

        '更新後の名前情報........－＞From -> To
        '登録済の辞書
        Dim lst As New List(Of String)

        '各StoryのOriginの“本文”を取得

        'Core処理
        Dim mc As MatchCollection
        ' The text of every range in ALLDocRng is joined with newlines, so one regex pass can test
        ' which original names occur anywhere in the document.
        Dim strAllText As String = ""
        Dim rngItems As List(Of ItemRangeInfo) = _drg.ALLDocRng
        For Each objRng As ItemRangeInfo In rngItems
            strAllText &= objRng.TextRange.Text & ControlChars.NewLine
        Next

        '名前情報
        Dim dicLine As New Dictionary(Of String, List(Of String))
        ' dicLine maps each original text to the distinct Names that list it; lstOriginalNames may
        ' hold repeats, which Distinct removes below.
        Dim lstOriginalNames As New List(Of String)
        For Each objInfo As SignNameInfo In lstSignOrigin
            Dim lstWhat_1 As List(Of String) = objInfo.OriginalSignNameList
            For Each strOriginalName As String In lstWhat_1
                lstOriginalNames.Add(strOriginalName)
                Dim lstWhere_2 As List(Of String)
                If dicLine.ContainsKey(strOriginalName) Then
                    lstWhere_2 = dicLine(strOriginalName)
                Else
                    lstWhere_2 = New List(Of String)
                    dicLine.Add(strOriginalName, lstWhere_2)
                End If
                If Not lstWhere_2.Contains(objInfo.Name) Then
                    lstWhere_2.Add(objInfo.Name)
                End If
            Next
        Next
        Dim lstsde As List(Of String) = Nothing
        Dim strAllSignName As String = ""
        ' Alternatives are joined longest first, because .NET alternation takes the first
        ' alternative that matches at a position; a longer original name then wins over a shorter
        ' one it begins with. Empty names are skipped because an empty alternative would match at
        ' every position.
        For Each strOriginalname_h As String In (From u As String In lstOriginalNames
                                                 Order By u.Length Descending
                                                 Select u).Distinct

            If strOriginalname_h = "" Then
                Continue For
            End If

            If strAllSignName <> "" Then
                strAllSignName &= "|"
            End If
            strAllSignName &= Regex.Escape(strOriginalname_h)
        Next

        If strAllSignName <> "" Then
            ' lst receives Names in the order their original texts first occur in the text; names
            ' whose texts never occur are left out.
            mc = Regex.Matches("" & strAllText, strAllSignName)

            ' Each name is added once, however often its texts occur, so GetCutOffWordDic sees
            ' every name a single time.
            For Each m As Match In mc
                Dim strWhat_1 As String = m.Value
                If dicLine.ContainsKey(strWhat_1) Then
                    lstsde = dicLine(strWhat_1)
                    lst.AddRange(lstsde.Except(lst).ToList())
                End If
            Next
        End If


        '原文-置換後の情報
        Dim lstTwoTypes = New List(Of KeyValuePair(Of String, String))

        ' Replacement pairs registered for this window are read from the ribbon. When there are
        ' none, lstTwoTypes stays empty and each name keeps its cut value.
        If _rbn.m_dicDocBySignName.ContainsKey(_oWin) Then
            Dim objSign As rbnCW.SignNameInfo2 = _rbn.m_dicDocBySignName(_oWin)
            lstTwoTypes = objSign.GetlstReplaceSignName
        End If

        ' With blnReverse True, names are grouped by shared ending, so "第1部材" and "第2部材" both map
        ' to "部材".
        lstCut = GetCutOffWordDic(lst, True)

        Dim dicInfo As New Dictionary(Of String, SignNameInfo)

        For Each s As String In lstCut.Keys
            Dim strmc = lstCut(s)

            Dim s1 As String = strmc

            ' Pairs whose Key equals the cut value are tried longest Value first, and s1 becomes
            ' the first Value that ends with s1 or that s1 ends with. For cut value "部材" and pair
            ' ("部材", "支持部材"), "支持部材" ends with "部材", so s1 becomes "支持部材".
            Dim lstOrder = (From oi As KeyValuePair(Of String, String)
                         In lstTwoTypes
                            Where oi.Key = strmc
                             Order By oi.Value.Length Descending
                             Select oi).ToList

            For Each pair As KeyValuePair(Of String, String) In lstOrder
                Dim s2 As String = pair.Value

                Dim str1 As String = Regex.Escape(s2)
                Dim str2 As String = Regex.Escape(s1)

                str1 = Escape_minus(str1)

                ' A backslash is inserted before each "-" in the escaped s1. The loop works from
                ' the last match backwards, so each insertion leaves the indexes of matches still
                ' to be handled unchanged.
                Dim mc2_1 As MatchCollection = Regex.Matches("" & str2, "-")
                For i2 As Integer = mc2_1.Count - 1 To 0 Step -1
                    Dim objMC2_1 As Match = mc2_1(i2)
                    Dim so As Integer = objMC2_1.Index
                    str2 = str2.Insert(so, "\")
                Next

                If Regex.IsMatch("" & s1, str1 & "$") OrElse Regex.IsMatch("" & s2, str2 & "$") Then
                    s1 = s2
                    Exit For
                End If
            Next

            Dim s3 As String = Regex.Escape(s)

            ' Records are selected through ContainName with the escaped name, and then grouped by
            ' their Name.
            Dim lstSign = lstSignOrigin.FindAll(Function(o) o.ContainName(s3))
            Dim lstName = (From u As SignNameInfo
                        In lstSign
                           Let u2 As String = u.Name
                           Select u2
                           ).Distinct

            For Each strName As String In lstName
                Dim info As SignNameInfo = Nothing
                Dim lstTmpSignName As List(Of String) = New List(Of String)
                Dim lstTargetDocID As New List(Of String)

                Dim lstTarget = lstSign.Where(Function(i) i.Name = strName)

                For Each objInfoTmp As SignNameInfo In lstTarget
                    lstTmpSignName.AddRange((From u3 As String
                                            In objInfoTmp.OriginalSignNameList
                                             Let u4 As String = u3
                                             Select u4
                                             ).ToList)

                    lstTargetDocID.AddRange(objInfoTmp.TargetDocIDList)

                Next

                ' Records are merged by the pair of Name and display text s1, joined with "//", so
                ' two names that share a display text stay apart. Sign is taken from the first
                ' record in the group.
                Dim key As String = strName & "//" & s1
                If dicInfo.ContainsKey(key) Then
                    info = dicInfo(key)
                Else
                    info = New SignNameInfo(lstTarget.First().Sign, s1, "", "")
                    dicInfo.Add(key, info)
                End If
                info.OriginalSignNameList.AddRange(lstTmpSignName)
                info.TargetDocIDList.AddRange(lstTargetDocID)
            Next
        Next

        ' Each merged record's original-text list and document-ID list are deduplicated in place
        ' before the record goes to the caller through lstNewInfo.
        For Each i As String In dicInfo.Keys
            Dim info = dicInfo(i)

            Dim list2List = (From u As String
                            In info.OriginalSignNameList.Distinct
                         Select u).ToList
            info.OriginalSignNameList.Clear()
            info.OriginalSignNameList.AddRange(list2List)

            Dim list3List = (From u As String
                            In info.TargetDocIDList.Distinct
                         Select u).ToList
            info.TargetDocIDList.Clear()
            info.TargetDocIDList.AddRange(list3List)

            lstNewInfo.Add(info)
        Next

        ' Only the sign-to-name separator is returned; the records reach the caller through
        ' lstNewInfo.
        Return strTmpSignDoc
    End Function
End Class

' Finds and builds Word ranges for specification items and claims inside the document.
' GetSpecItemRange reads an item's range from SpecItemRangeList. When asked, it inserts the item's
' keyword paragraph after the nearest earlier item, widens the stored SPECIFICATION range, clears
' the cached list and calls itself again to read the rebuilt entry. GetClaimNoRangeList walks the
' claims in order and hands each found text end to the next lookup. AddIndexList and AddIndexList2
' record heading start positions as ItemIndexInfo entries, which AddRangeList sorts and turns into
' consecutive ranges. GetNGWordsList filters NG words by check target.
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Word
Imports PatStoryCW.clsPatStory_DocCommon_CW
Imports Newtonsoft.Json.Linq
Imports Microsoft.VisualBasic.FileIO
Imports Newtonsoft
Imports System.IO.Compression
Imports System.Web
Imports System.Drawing.Design

Partial Public Class clsPatStoryCW_BL

    Partial Public Class DocRange

        ''' <summary>
        ''' Returns the existing range found by GetItemRange with no last-end limit. If the item is
        ''' missing and blnAddNewRange is set, it inserts the item instead. It returns Nothing when
        ''' there is no range list, the item is not in m_lstSpecItems, no keyword row exists, or the
        ''' document has no SPECIFICATION range.
        ''' </summary>
        Public Function GetSpecItemRange(ByVal strItemID As String, ByVal typ As ItemRangeInfo.RANGE_TYPE, Optional ByVal blnAddNewRange As Boolean = False, Optional ByVal rngFont As Word.Range = Nothing) As Word.Range
            Dim lst = SpecItemRangeList
            If lst Is Nothing Then Return Nothing
            Dim rng = GetItemRange(lst, strItemID, typ, -1)
            If rng Is Nothing Then
                If blnAddNewRange Then
                    'search spec item 
                    Dim strFindID As String = strItemID
                    ' The ordered item list names the title PATENT_NAME, while range lists use
                    ' TITLE, so the ID is mapped here and mapped back when scanning earlier items.
                    If strItemID = "TITLE" Then strFindID = "PATENT_NAME"
                    ' sidx is the item's place in the fixed item order; it decides whether the new
                    ' paragraph goes before the specification text or after an earlier item.
                    Dim sidx = m_lstSpecItems.FindIndex(Function(x) x = strFindID)
                    If sidx < 0 Then Return Nothing
                    ' An empty SpecificationData is created so that TokuJitsuType and
                    ' SpecificationItemList can be read and appended to below.
                    If m_spe Is Nothing Then
                        m_spe = New clsPatStory_DocCommon_CW.SpecificationData("", False, False, Nothing)
                    End If
                    Dim blnTokkyo = clsPatStory_DocCommon_CW.IsTokkyoType(m_spe.TokuJitsuType)
                    ' The keyword text is looked up with the unmapped strItemID in rows whose
                    ' DOC_ID is SPECIFICATION; this text becomes the inserted paragraph's content.
                    Dim dr = m_dtDocKeyword.Rows.Cast(Of DataRow).Where(Function(r) r("DOC_ID") = "SPECIFICATION" AndAlso r("ID") = strItemID).Select(Function(r) TryCast(r.Item("KEYWORD"), String)).FirstOrDefault()
                    If dr Is Nothing Then Return Nothing
                    'get item range for specification
                    Dim blnFindPrev As Boolean = False
                    Dim strHeaderTitle As String = ""
                    Dim lstSpecItem As New List(Of clsPatStory_DocCommon_CW.PSItemData)
                    lstSpecItem.AddRange(m_spe.SpecificationItemList)
                    Dim rng_spec = GetDocRange("SPECIFICATION", ItemRangeInfo.RANGE_TYPE.Text, False, False, clsPatStory_DocCommon_CW.TOKU_JITSU_TYPE.None, Nothing)
                    If rng_spec Is Nothing Then
                        Return Nothing
                    End If
                    Dim blnNewParaFlg As Boolean = True
                    Dim irng As ItemRangeInfo
                    ' The first item in the order has no predecessor, so it is anchored at the
                    ' start of the specification range and blnNewParaFlg stays True.
                    If sidx = 0 Then
                        'find the first item range
                        rng = rng_spec.Duplicate

                        If rng.Text IsNot Nothing Then
                            strHeaderTitle = rng.Text.Trim
                        End If

                        If strHeaderTitle.Length = 0 Then
                            blnFindPrev = True
                        End If
                    Else
                        blnNewParaFlg = False
                        Dim irngPara As ItemRangeInfo = Nothing
                        ' Walks backwards to the nearest earlier item that already has a range;
                        ' for sidx 3 it checks indexes 2, 1 and 0 in turn and stops at the first
                        ' hit.
                        For isi As Integer = sidx - 1 To 0 Step -1
                            Dim strSpecID As String = m_lstSpecItems(isi)
                            If strSpecID = "PATENT_NAME" Then strSpecID = "TITLE"
                            irng = lst.Find(Function(x) x.ID = strSpecID)
                            If irng IsNot Nothing Then
                                irngPara = irng
                                Exit For
                            End If
                        Next
                        ' No earlier item exists in the document, so the whole specification range
                        ' is the anchor and blnFindPrev adds an extra paragraph after it.
                        If irngPara Is Nothing Then
                            'Not found spec item before current spec item
                            rng = rng_spec.Duplicate
                            blnFindPrev = True
                        Else
                            blnNewParaFlg = False
                            rng = irngPara.TextRange.Duplicate
                            ' A title without a header that trims to empty text also gets the
                            ' extra paragraph, so the new item does not land on the blank title
                            ' line.
                            If irngPara.ID = "TITLE" AndAlso irngPara.Header = False Then
                                'find header title
                                If rng.Text IsNot Nothing Then
                                    strHeaderTitle = rng.Text.Trim
                                End If
                                If strHeaderTitle.Length = 0 Then
                                    blnFindPrev = True
                                End If
                            End If
                        End If
                    End If

                    ' Inserting before the collapsed start places the keyword ahead of the
                    ' existing specification text instead of after it.
                    If blnNewParaFlg Then
                        rng.Collapse(Word.WdCollapseDirection.wdCollapseStart)
                        rng.InsertParagraphBefore()
                        rng.Move(Word.WdUnits.wdParagraph, -1)
                    Else
                        ' This path inserts one paragraph after the anchor and clears its
                        ' formatting, then the ordinary insertion below adds a second one, so the
                        ' keyword ends up two paragraphs past the anchor.
                        If blnFindPrev Then
                            rng.Collapse(Word.WdCollapseDirection.wdCollapseEnd)
                            rng.InsertParagraphAfter()
                            rng.Move(Word.WdUnits.wdParagraph)

                            ' ClearFormatting works on the window selection, so the range is
                            ' selected first; the active document's window is used.
                            rng.Select()
                            Dim wdw = Globals.ThisAddIn_CW.Application.ActiveDocument.ActiveWindow
                            If wdw IsNot Nothing Then
                                Dim sel = wdw.Selection
                                sel.ClearFormatting()
                            End If
                        End If
                        rng.Collapse(Word.WdCollapseDirection.wdCollapseEnd)
                        rng.InsertParagraphAfter()
                        rng.Move(Word.WdUnits.wdParagraph)
                    End If

                    ' Assigning Text replaces the empty paragraph's content with the keyword; the
                    ' font is copied from rngFont only when a template range is given.
                    rng.Text = dr
                    If rngFont IsNot Nothing Then
                        rng.Font.Name = rngFont.Font.Name
                        rng.Font.Size = rngFont.Font.Size
                    End If

                    ' If the new text runs past the end of the specification, the first
                    ' SPECIFICATION entry in m_lstDocRng has both its ItemRange and its TextRange
                    ' stretched to rng.End, keeping their starts, so later lookups include the new
                    ' item.
                    If rng_spec.End < rng.End Then
                        Dim nstart As Integer = rng_spec.Start
                        Dim last_spec = m_lstDocRng.Find(Function(x) x.ID = "SPECIFICATION" AndAlso x.ItemRange.Start >= -1)
                        If last_spec IsNot Nothing Then
                            nstart = last_spec.ItemRange.Start
                            last_spec.ItemRange.SetRange(nstart, rng.End)
                            nstart = last_spec.TextRange.Start
                            last_spec.TextRange.SetRange(nstart, rng.End)
                        End If
                    End If
                    SetPasteRangeCond(rng, Word.WdColorIndex.wdBlue)
                    m_lstSpecItemRng = Nothing                  'リストを更新するためにクリア
                    ' Adds the item to m_spe's list so the item data matches what is now in the
                    ' document.
                    m_spe.SpecificationItemList.Add(New clsPatStory_DocCommon_CW.PSItemData("SPECIFICATION", strItemID, dr, "", ""))
                    ' The recursive call passes False, so it cannot insert again; at most one
                    ' insertion happens per call, and Nothing comes back if the rebuilt list still
                    ' lacks the item.
                    Return GetSpecItemRange(strItemID, typ, False, Nothing)
                Else
                    Return Nothing
                End If
            Else
                Return rng
            End If
        End Function

        ''' <summary>
        ''' Resolves the claim number to that claim's No value, which is the key used by the claim
        ''' range list. intLastEnd is passed unchanged to GetItemRange. Returns Nothing when claim
        ''' data, the claim or the list is missing.
        ''' </summary>
        Public Function GetClaimNoRange(ByVal intNo As Integer, ByVal typ As ItemRangeInfo.RANGE_TYPE, ByVal intLastEnd As Integer) As Word.Range
            If m_clm Is Nothing Then
                Return Nothing
            End If

            Dim claim = m_clm.ClaimList.Find(Function(x) x.Number = intNo)
            If claim Is Nothing Then
                Return Nothing
            End If

            Dim lst = ClaimNoRangeList
            If lst Is Nothing Then
                Return Nothing
            End If

            Return GetItemRange(lst, claim.No, typ, intLastEnd)
        End Function

        ''' <summary>
        ''' Builds one entry for each claim whose name range and text range are both found. Claims
        ''' numbered 0 or below are skipped. A skipped claim does not advance intLastEnd: with
        ''' claims 1, 2 and 3 where claim 2 has no text range, claim 3 is looked up with claim 1's
        ''' text end. Returns Nothing only when there is no claim data.
        ''' </summary>
        Public Function GetClaimNoRangeList() As List(Of ClaimNoRange)
            If m_clm Is Nothing Then
                Return Nothing
            End If
            Dim intLastEnd As Integer = -1
            Dim lst = New List(Of ClaimNoRange)
            For Each claim In m_clm.ClaimList
                Dim intNo = claim.Number
                If intNo <= 0 Then
                    Continue For
                End If

                Dim rngNm = GetClaimNoRange(intNo, ItemRangeInfo.RANGE_TYPE.Name, intLastEnd)
                If rngNm Is Nothing Then
                    Continue For
                End If

                Dim rngTx = GetClaimNoRange(intNo, ItemRangeInfo.RANGE_TYPE.Text, intLastEnd)
                If rngTx Is Nothing Then
                    Continue For
                End If

                lst.Add(New ClaimNoRange(intNo, rngNm, rngTx))
                intLastEnd = rngTx.End
            Next

            Return lst
        End Function

        ''' <summary>
        ''' Finds where strTitle starts inside rngTarget. Candidate hits are collected in dic, keyed
        ''' by start position, with a line name as the value. The chosen hit is appended to lst and
        ''' returned. An empty title or no acceptable candidate returns Nothing and adds nothing.
        ''' </summary>
        Private Function AddIndexList(ByVal strID As String, ByVal strTitle As String, ByVal rngTarget As Word.Range, ByVal lst As List(Of ItemIndexInfo), Optional ByVal blnHeaderFlg As Boolean = False, Optional ByVal intNumber As Integer = -1) As ItemIndexInfo
            Dim iidx As ItemIndexInfo = Nothing
            If strTitle = "" Then Return Nothing
            Dim rng As Word.Range = rngTarget.Duplicate
            Dim intStart As Integer = rng.Start
            Dim intEnd As Integer = rng.End

            Dim dic As New Dictionary(Of Integer, String)
            Dim blnIsHeaderTitle As Boolean = False

            ' In header mode, HeaderSearch_Title fills dic; if it finds anything, the entry is
            ' flagged as a header title and the Find loop below is skipped.
            If blnHeaderFlg Then
                'skip prefix special char in target rng
                HeaderSearch_Title(rng, strTitle, dic)
                If dic.Count > 0 Then
                    blnIsHeaderTitle = True
                End If
            End If

            rng = rngTarget.Duplicate
            With rng.Find
                .Forward = True
                .Text = strTitle
                .MatchPrefix = True
            End With

            Dim strRngText As String = rngTarget.Text
            If dic.Count = 0 Then
                'search header name has match prefix 
                If rngTarget.Text = strTitle Then
                    If dic.ContainsKey(rngTarget.Start) = False Then
                        Dim strHeaderName As String = rngTarget.Text.Trim
                        dic.Add(rngTarget.Start, strHeaderName)
                    End If
                Else
                    'search from begin
                    Do
                        ' Each successful Execute moves rng onto the next hit. The loop ends when
                        ' Find fails or a hit starts beyond the target's end, and a start already
                        ' in dic is not added twice.
                        If rng.Find.Execute Then
                            Dim crst As Integer = rng.Start
                            If crst > intEnd Then
                                Exit Do
                            End If
                            If dic.ContainsKey(crst) Then Continue Do
                            If blnHeaderFlg Then
                                'search header name has match prefix on paragraphs
                                If rng.Paragraphs.Count > 0 Then
                                    Dim rngLH As Range = rng.Paragraphs.First.Range
                                    Dim strLH = rngLH.Text.Trim()

                                    ' Header mode names a hit by its trimmed paragraph.
                                    ' intKsnEndIdx is the 1-based position just after the title,
                                    ' for use with Mid. Example: title "ABC" in "ABCxy" followed
                                    ' by a line break and "z" gives 4; Mid takes "xy" plus the
                                    ' break, and the name becomes "ABCxy".
                                    Dim m As Match = Regex.Match(strLH, "^" + Regex.Escape(strTitle))
                                    If m.Success Then
                                        Dim intKsnEndIdx As Integer = m.Index + strTitle.Length + 1
                                        If strLH.Length > intKsnEndIdx Then
                                            Dim strSubText As String = Mid(strLH, intKsnEndIdx, strLH.Length - intKsnEndIdx)
                                            Dim mSub As Match = Regex.Match(strSubText, "[\n\r]")
                                            If mSub.Success Then
                                                Dim strhdtn As String = ""
                                                If mSub.Index > 0 Then
                                                    strhdtn = Left(strSubText, mSub.Index)
                                                End If
                                                strLH = strTitle & strhdtn
                                            End If
                                        End If
                                    End If

                                    dic.Add(crst, strLH)
                                End If
                            Else
                                'search header name has match prefix on range
                                Dim strHeaderName As String = ""
                                ' Non-header mode checks the character just before the hit. A line
                                ' break means the title starts a line and the name stays empty. A
                                ' single whitespace character leads to one more step back, so a
                                ' title indented by one space after a break is also kept. Hits
                                ' within the first two characters are always kept.
                                Dim chRng = rng.Duplicate
                                If chRng.Start > 2 Then
                                    chRng.MoveStart(Word.WdUnits.wdCharacter, -1)
                                    chRng.SetRange(chRng.Start, rng.Start)
                                    strHeaderName = chRng.Text
                                    If Regex.IsMatch(strHeaderName, "(\r\n|[\v\r\n])") Then
                                        strHeaderName = ""
                                    ElseIf Regex.IsMatch(strHeaderName, "\s") Then
                                        Dim nst As Integer = chRng.Start
                                        chRng.MoveStart(Word.WdUnits.wdCharacter, -1)
                                        chRng.SetRange(chRng.Start, nst)
                                        strHeaderName = chRng.Text
                                        If Regex.IsMatch(strHeaderName, "(\r\n|[\v\r\n])") Then
                                            strHeaderName = ""
                                        End If
                                    End If
                                End If

                                ' A non-empty strHeaderName here means text precedes the title on
                                ' the same line, so the hit is dropped. A kept hit is named by its
                                ' whole line, so a line that is only the title (说明书) wins over a
                                ' longer one that starts with it (说明书摘要).
                                If strHeaderName = "" Then
                                    strHeaderName = rng.Paragraphs.First.Range.Text.Trim()
                                    dic.Add(crst, strHeaderName)
                                End If
                            End If
                        Else
                            ' No further hit exists, so the search ends with whatever candidates
                            ' dic already holds.
                            rng = Nothing
                            Exit Do
                        End If
                    Loop
                End If
            End If

            ' Choosing a candidate: the first name equal to the trimmed title wins. Otherwise
            ' header mode takes the shortest name starting with the title, and non-header mode
            ' takes the first such name in dic's order.
            If dic.Count > 0 Then
                Dim blnFind As Boolean = False
                Dim intIndex As Integer = 0

                For Each key As Integer In dic.Keys
                    If dic(key) = strTitle.Trim Then
                        intIndex = key
                        blnFind = True
                        Exit For
                    End If
                Next

                If Not blnFind Then
                    If blnHeaderFlg Then
                        ' OrderBy is stable, so names of equal length keep their order from dic.
                        Dim lstKeyValuePairHeaders = New List(Of KeyValuePair(Of Integer, String))(dic.OrderBy(Function(x) x.Value.Length))
                        For Each kvHeader As KeyValuePair(Of Integer, String) In lstKeyValuePairHeaders
                            If Regex.IsMatch(kvHeader.Value.Trim(), "^" + Regex.Escape(strTitle)) Then
                                intIndex = kvHeader.Key
                                blnFind = True
                                Exit For
                            End If
                        Next
                    Else

                        For Each key As Integer In dic.Keys
                            If Regex.IsMatch(dic(key).Trim(), "^" + Regex.Escape(strTitle)) Then
                                intIndex = key
                                blnFind = True
                                Exit For
                            End If
                        Next
                    End If
                End If

                If blnFind Then
                    ' The recorded position is the chosen candidate's start key; the header flag
                    ' is True only when HeaderSearch_Title produced candidates.
                    iidx = New ItemIndexInfo(strID, strTitle, intIndex, intNumber, blnIsHeaderTitle)
                    lst.Add(iidx)
                Else
                    rng = Nothing
                End If
            End If

            Return iidx
        End Function

        ''' <summary>
        ''' Locates the entry by the first non-empty line of strText, not by the title. strText is
        ''' trimmed and split on CR/LF before that line is taken. A hit is recorded at its start
        ''' with the header flag set; if Find fails, nothing is added and Nothing is returned.
        ''' </summary>
        Private Function AddIndexList2(ByVal strID As String, ByVal strTitle As String, ByVal rngTarget As Word.Range, ByVal lst As List(Of ItemIndexInfo), strText As String, Optional ByVal intNumber As Integer = -1) As ItemIndexInfo
            Dim iidx As ItemIndexInfo = Nothing
            If strTitle = "" Then Return Nothing

            Dim rng As Word.Range = rngTarget.Duplicate
            Dim intStart As Integer = rng.Start
            Dim strParas() As String = {vbCrLf, vbCr, vbLf}
            Dim arr = strText.Trim.Split(strParas, StringSplitOptions.RemoveEmptyEntries)
            Dim strPart As String = ""
            Dim intPosi As Integer = -1
            If arr.Count > 0 Then
                strPart = arr(0)
            End If
            With rng.Find
                .Forward = True
                .Text = strPart
            End With

            Dim intKsnHeadPosi As Integer = rng.End

            If rng.Find.Execute Then
                intPosi = rng.Start
            End If


            If intPosi > -1 Then
                iidx = New ItemIndexInfo(strID, strTitle, intPosi, intNumber, True)
                lst.Add(iidx)
            Else
                rng = Nothing
            End If

            Return iidx
        End Function

        ''' <summary>
        ''' Sorts a new copy of the index entries by start, so the caller's list keeps its order.
        ''' Each range runs from its entry's start to one before the next entry's start, and the
        ''' last one runs to rngBase's end. Example: starts 10 and 50 with a base end of 200 give
        ''' ranges 10–49 and 50–200.
        ''' </summary>
        Private Sub AddRangeList(ByVal lstIdx As List(Of ItemIndexInfo), ByVal rngBase As Word.Range, ByVal lstRng As List(Of ItemRangeInfo))
            lstIdx = lstIdx.OrderBy(Function(c) c.RangeIndex).ToList()

            Dim intCnt As Integer = lstIdx.Count - 1
            For i As Integer = 0 To intCnt
                Dim iidx = lstIdx(i)
                Dim rng As Word.Range = rngBase.Duplicate
                Dim intStart As Integer = iidx.RangeIndex
                Dim intEnd As Integer = rng.End
                If i < intCnt Then
                    Dim niidx As ItemIndexInfo = lstIdx(i + 1)
                    intEnd = niidx.RangeIndex - 1
                End If
                rng.SetRange(intStart, intEnd)
                lstRng.Add(New ItemRangeInfo(iidx.ID, iidx.ItemName, rng, iidx.Number, iidx.Header))
            Next
        End Sub

        ''' <summary>
        ''' A Specification target keeps entries with CheckSpcification set; any other target keeps
        ''' those with CheckClaim set. Words are returned in list order, and a missing NGWords
        ''' object gives an empty list.
        ''' </summary>
        Private Function GetNGWordsList(ByVal ngw As clsPatStoryCW_BL.NGWords, ByVal nwt As NG_WORD_TARGET_TYPE) As List(Of String)
            Dim lst As New List(Of String)
            If ngw Is Nothing Then
                Return New List(Of String)
            End If
            Dim ngWordsList As List(Of NGWords.NG_WORD_PARA) = ngw.NGWordsList.FindAll(Function(x) If(nwt = NG_WORD_TARGET_TYPE.Specification, x.CheckSpcification, x.CheckClaim))
            For j As Integer = 0 To ngWordsList.Count - 1
                lst.Add(ngWordsList.Item(j).Word)
            Next
            Return lst
        End Function
    End Class

End Class

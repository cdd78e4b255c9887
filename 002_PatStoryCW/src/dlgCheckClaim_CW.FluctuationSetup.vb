' Highlights tab-separated word variants from grid rows inside the specification part of the Word
' document, and finds character-level similar words ("fluctuations") across claims, specification
' examples and figure explanations. ShowDoc_Rep calls HilightWord_Rep once per row, giving each
' row the next color in m_ARY_COLOR3. HilightWord_Rep records each range's previous highlight in
' m_dicOldHighlight so that the next ShowDoc_Rep call can restore it first. SettpgFluctuation
' fills m_lstSpecWordList through AddSpecWordList and passes the repeated words to
' SetFluctuationList, which pairs them with m_lstRefName through GetLCSMatrix.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Word
Imports Microsoft.Office.Interop.Word

Partial Public Class dlgCheckClaim_CW
    Inherits System.Windows.Forms.Form

#Region "Init"
    ''' <summary>
    ''' Shades each row's words in the specification, one color per row, then scrolls to the
    ''' earliest shaded range; with no rows it returns before any document change.
    ''' </summary>
    Private Sub ShowDoc_Rep(ByVal ParamArray rows() As DataGridViewRow)
        If rows.Length = 0 Then Exit Sub

        Dim f As frmWait_CW = Nothing
        f = New frmWait_CW(Me)
        f.ShowMsg("处理中．．．", True)
        f.Update()

        ' Removes the shading left by the previous call, using the ranges and original highlight
        ' colors that HilightWord_Rep stored.
        If m_dicOldHighlight.Count > 0 Then
            Call clsPatStory2BL_CW.subDelHighlight(m_dicOldHighlight)
        End If

        Dim nColInx As Integer = 0

        Dim rOneSearch As Range = Nothing
        Dim rAllSign As Range = Nothing
        Dim wdOneColor As WdColorIndex

        nColInx = 0
        wdOneColor = CType(Me.m_ARY_COLOR3(nColInx), WdColorIndex)

        Dim rSpec As Range
        ' Without a specification range there is nothing to search, so the wait form is closed
        ' before returning early.
        rSpec = Me.m_drg.GetDocRange("SPECIFICATION", clsPatStoryCW_BL.ItemRangeInfo.RANGE_TYPE.All, False, False, clsPatStory_DocCommon_CW.TOKU_JITSU_TYPE.None, Nothing)
        If rSpec Is Nothing Then
            f.Close()
            Exit Sub
        End If

        Dim rSign As Range = Me.m_drg.GetSpecItemRange("SIGN", clsPatStoryCW_BL.ItemRangeInfo.RANGE_TYPE.All, False, Nothing)
        Dim ThisAddIn_CW As ThisAddIn_CW = Globals.ThisAddIn_CW
        ' All edits made for the rows are grouped into one custom undo record, so a single Undo
        ' reverts the whole highlight pass; the Finally block always closes the record.
        Dim rec As Word.UndoRecord = ThisAddIn_CW.Application.UndoRecord
        rec.StartCustomRecord("ShowDocRep_Hilight")
        Try
            Dim lstExceptRange As List(Of Range) = Nothing
            Dim lstText As List(Of String) = Nothing
            For Each drv As DataGridViewRow In rows
                Dim lstNeedInsert As New List(Of dlgSelectInsNameBySign_CW.RangeInfo)

                Dim strSignNo As String = CStr(drv.Cells(Me.COL_SIGN_REP.Index).Value)
                Dim strName As String = CStr(drv.Cells(Me.COL_NAME_REP.Index).Value)
                Dim strOne As String = CStr(drv.Cells(Me.COL_BASE_TEXT.Index).Value)

                Dim lstOne As New List(Of String)
                ' The base-text cell holds the row's words separated by tabs, for example
                ' "AB<Tab>ABC" gives two search words.
                lstOne.AddRange(Split(strOne, vbTab))

                ' The list is rebuilt per row because HilightWord_Rep appends to it; the sign
                ' section is always excluded from shading.
                lstExceptRange = New List(Of Range)()
                If Not rSign Is Nothing Then lstExceptRange.Add(rSign)

                Dim lstSameWord As New List(Of String)

                ' Collects every word from any dgvRepeat row that contains one of this row's words
                ' as a substring, for example "ABCD" for "BC"; HilightWord_Rep excludes the
                ' occurrences of these longer words.
                For nRow As Integer = 0 To dgvRepeat.Rows.Count - 1
                    Dim strWord As String = CStr(dgvRepeat.Rows(nRow).Cells(Me.COL_BASE_TEXT.Index).Value)
                    If strWord = "" Then Continue For
                    lstText = New List(Of String)
                    lstText.AddRange(Split(strWord, vbTab))
                    For nInx As Integer = 0 To lstText.Count - 1
                        For nIns As Integer = 0 To lstOne.Count - 1
                            If InStr(lstText(nInx), lstOne(nIns)) > 0 Then
                                If lstSameWord.Contains(lstText(nInx)) = False Then
                                    lstSameWord.Add(lstText(nInx))
                                End If
                            End If
                        Next
                    Next
                Next

                ' Wraps the color index so rows past the end of m_ARY_COLOR3 reuse the colors from
                ' the start.
                If nColInx >= m_ARY_COLOR3.Count Then nColInx = 0
                '取得マーク用色
                wdOneColor = CType(Me.m_ARY_COLOR3(nColInx), WdColorIndex)

                rOneSearch = Nothing
                rOneSearch = Me.HilightWord_Rep(rSpec.Duplicate, lstOne, lstSameWord, wdOneColor, lstExceptRange)

                nColInx += 1

                ' Keeps the range with the smallest Start across all rows, which is the scroll
                ' target after the loop.
                If rAllSign Is Nothing Then
                    If Not rOneSearch Is Nothing Then
                        rAllSign = rOneSearch.Duplicate
                    End If
                Else
                    If Not rOneSearch Is Nothing Then
                        If rAllSign.Start > rOneSearch.Start Then
                            rAllSign = rOneSearch.Duplicate
                        End If
                    End If
                End If

            Next drv

        Finally
            rec.EndCustomRecord()
            f.Close()

        End Try
        ' Scrolling happens only after the undo record is closed, and only if at least one range
        ' was shaded.
        If Not rAllSign Is Nothing Then
            Me.m_oWin.ScrollIntoView(rAllSign)
        End If
    End Sub

    ''' <summary>
    ''' Returns the earliest shaded occurrence of lstSrc inside rngSpec, or Nothing if none is
    ''' shaded. Occurrences of longer words from lstWord are added to lstExceptRange, which is the
    ''' caller's list.
    ''' </summary>
    Private Function HilightWord_Rep(ByVal rngSpec As Range, lstSrc As List(Of String),
      ByVal lstWord As List(Of String), ByVal wdColor As WdColorIndex, lstExceptRange As List(Of Range)) As Range
        Dim newRange As Range = Nothing
        Dim nEndPos As Integer

        ' Longest words are searched first, so a shorter word inside an already-accepted longer
        ' match is rejected by the InRange check below.
        lstSrc = (From strText In lstSrc
                  Order By strText.Length Descending).ToList()

        Dim word0 = From strText In lstWord
                    Order By strText.Length Descending

        For Each strWord As String In word0
            ' A longer word that is not one of the source words marks a place where a source word
            ' only appears embedded, so each of its occurrences becomes an exception range.
            If Not lstSrc.Contains(strWord) Then
                Dim rAA As Range = rngSpec.Duplicate
                With rAA.Find
                    .Text = strWord
                    .Wrap = WdFindWrap.wdFindStop
                    .Forward = True

                    Do While .Execute
                        If rAA.Start >= rngSpec.End Then Exit Do
                        lstExceptRange.Add(rAA.Duplicate)
                    Loop
                End With
            End If
        Next

        Dim lstWordRange As New List(Of Range)

        ' Matches that start after the end of the specification range end the search for the
        ' current word.
        nEndPos = rngSpec.End
        Dim dicOneColor As New Dictionary(Of Range, WdColorIndex)

        For Each strOneWord As String In lstSrc

            Dim rangeOneWord As Range = rngSpec.Duplicate
            With rangeOneWord.Find
                .Text = strOneWord
                .Wrap = WdFindWrap.wdFindStop
                .Forward = True
            End With

            ' nStartPos holds the start of the last accepted match, so each pass must move
            ' forward. This stops the loop from repeating the same hit.
            Dim nStartPos As Integer = -1
            Do
                Dim bFind As Boolean = False

                ' Tries at most 11 Execute calls to find a match starting after nStartPos; if none
                ' is found, bFind stays False and the word's loop ends.
                For nFind As Integer = 0 To 10
                    If rangeOneWord.Find.Execute() = True Then
                        If rangeOneWord.Start > nEndPos Then
                            Exit Do
                        ElseIf nStartPos < rangeOneWord.Start Then
                            bFind = True
                            Exit For
                        End If
                    Else
                        Exit Do
                    End If
                Next
                If bFind = False Then
                    Exit Do
                ElseIf bFind = True AndAlso nStartPos < rangeOneWord.Start Then
                    ' A match is kept if no stored range contains it, or if an Equals match is
                    ' already stored. It must also lie outside every exception range, such as the
                    ' sign section or a longer variant.
                    If (lstWordRange.Exists(AddressOf rangeOneWord.Equals) = True OrElse lstWordRange.Exists(AddressOf rangeOneWord.InRange) = False) AndAlso
                        lstExceptRange.Exists(AddressOf rangeOneWord.InRange) = False Then
                        lstWordRange.Add(rangeOneWord.Duplicate)

                    End If
                    ' The advance is recorded even when the match was rejected, so the next search
                    ' continues past it.
                    nStartPos = rangeOneWord.Start
                    bFind = False
                End If
            Loop

        Next

        If lstWordRange.Count > 0 Then

            ' Empty ranges are skipped; each remaining range is shaded and compared by Start to
            ' find the return value.
            For Each rng As Range In lstWordRange
                If rng Is Nothing = False AndAlso
                    rng.Text IsNot Nothing AndAlso
                    rng.Text.Length > 0 Then

                    ' Only the first original highlight of a range is stored, so restoring never
                    ' brings back a color set by this code.
                    If Me.m_dicOldHighlight.ContainsKey(rng) = False Then
                        Me.m_dicOldHighlight.Add(rng, rng.HighlightColorIndex)
                    End If

                    ' The highlight is reset and the color is applied as background shading
                    ' instead.
                    rng.HighlightColorIndex = WdColorIndex.wdAuto
                    rng.Shading.BackgroundPatternColor = CType(wdColor, WdColor)

                    If newRange Is Nothing Then
                        newRange = rng.Duplicate
                    ElseIf newRange.Start > rng.Start Then
                        newRange = rng.Duplicate
                    End If
                End If
            Next
        End If


        Return newRange
    End Function

    ''' <summary>
    ''' Rebuilds the word statistics for each document part, then builds the similar-word list from
    ''' words that occur more than once in total.
    ''' </summary>
    Private Sub SettpgFluctuation()
        Dim nRefNo As Integer

        Dim lstWgd As List(Of WordGridData)

        Dim strAll As String = ""

        Dim clmOne As clsPatStory_DocCommon_CW.PSItemData
        Dim strText As String = ""
        Dim twl As clsPatStory_DocCommon_CW.TextWordList
        Dim twlAll As New clsPatStory_DocCommon_CW.TextWordList()

        ' Cleared first, so the "" lookup below finds only the entry added in this call.
        m_lstSpecWordList.Clear()

        strText = ""
        If m_clm IsNot Nothing Then
            For Each clmOne In m_clm.ClaimList
                ' Removes sup and sub tags (with or without attributes, any case) before word
                ' counting; each item ends with a line feed.
                strText += System.Text.RegularExpressions.Regex.Replace(String.Concat("", clmOne.Text),
                                                              "</?su[pb](\s+[^>]*)?>", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase) + vbLf
            Next
            ' Each part's word list is merged into twlAll and also stored under its own key:
            ' "CLAIM", an example check number, or "FIGURE".
            twl = clsPatStory_DocCommon_CW.GetTextWordList(strText, True, True, Nothing, False, Nothing, Nothing)
            twlAll.Merge(twl)
            AddSpecWordList("CLAIM", twl, strText)

            strAll += strText + vbLf
        End If

        strText = ""
        If Me.m_drg.SpecificationDocData IsNot Nothing Then
            Dim spec As clsPatStory_DocCommon_CW.SpecificationData

            Dim drByForm() As DataRow

            spec = Me.m_drg.SpecificationDocData
            ' Selects the form-info rows whose GET_EXAMPLE column is true; each row's CBO_ID_KEY
            ' value picks the specification items for one example.
            drByForm = modPatStoryCW.m_dtFormInfo.Select("GET_EXAMPLE " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(True), False))
            For nRefNo = 0 To drByForm.Length - 1
                Dim NO As New ClaimRef("") With {
                    .CHECK_NO = "" & drByForm(nRefNo)(CBO_ID_KEY)
                }
                ' Items are matched through ClaimRef.Equals against a ClaimRef whose CHECK_NO is
                ' set from the form row.
                Dim lstSpec As List(Of clsPatStory_DocCommon_CW.PSItemData) = spec.SpecificationItemList.FindAll(AddressOf NO.Equals)
                strText = ""
                For Each strOne In lstSpec
                    strText += System.Text.RegularExpressions.Regex.Replace(String.Concat("", strOne.Text),
                                                              "</?su[pb](\s+[^>]*)?>", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase) + vbLf
                Next

                twl = clsPatStory_DocCommon_CW.GetTextWordList(strText, True, True, Nothing, False, Nothing, Nothing)
                twlAll.Merge(twl)
                AddSpecWordList(NO.CHECK_NO, twl, strText)

                strAll += strText + vbLf
            Next

            strText = ""
            For Each strOne In spec.FigureExplanationList
                strText += System.Text.RegularExpressions.Regex.Replace(String.Concat("", strOne.Text),
                                                              "</?su[pb](\s+[^>]*)?>", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase) + vbLf
            Next
            twl = clsPatStory_DocCommon_CW.GetTextWordList(strText, True, True, Nothing, False, Nothing, Nothing)
            twlAll.Merge(twl)
            AddSpecWordList("FIGURE", twl, strText)

        End If

        ' Appends the figure text, or only a line feed when there is no specification data, since
        ' strText was reset before the If block.
        strAll += strText + vbLf
        ' The empty key holds the merged word list for the whole text.
        AddSpecWordList("", twlAll, strAll)

        lstWgd = (From lstOne In Me.m_lstSpecWordList.Where(Function(i) (i.Key = ""))
                  Select lstOne.Value).FirstOrDefault
        If lstWgd IsNot Nothing Then
            ' Drops empty words and sums the counts of equal words into one WordGridData each,
            ' with type 0.
            lstWgd = (From wgd In lstWgd
                      Where wgd.Word <> ""
                      Order By wgd.WordCount
                      Group By Key = wgd.Word
                          Into CNT = Sum(wgd.WordCount)
                      Select New WordGridData(Key, CNT, 0)).ToList()

            ' Only words seen more than once become fluctuation candidates; for example, a word
            ' counted 1 in claims and 1 in figures has total 2 and is kept.
            Dim lstAll As List(Of WordGridData) = (From wgd In lstWgd
                                                   Where wgd.WordCount > 1
                                                   Order By wgd.WordCount).ToList()
            Call SetFluctuationList(lstAll)

            SetdgvFluctuation()
        End If

    End Sub

    ''' <summary>
    ''' Appends rather than replaces, so each key should be added once per call to
    ''' SettpgFluctuation. A Nothing word list is stored as an empty list.
    ''' </summary>
    Private Sub AddSpecWordList(ByVal strID As String, ByVal twl As clsPatStory_DocCommon_CW.TextWordList, ByVal strText As String)
        Dim lstWgd As New List(Of WordGridData)

        If twl IsNot Nothing Then
            lstWgd = (From wgd In twl.WordCountList
                          Order By wgd.Count Descending
                          Select New WordGridData(wgd.Word, wgd.Count, 0)).ToList()
        End If
        ' Each entry pairs a part key with its words, sorted by descending count.
        m_lstSpecWordList.Add(New KeyValuePair(Of String, List(Of WordGridData))(strID, lstWgd))

    End Sub


    ''' <summary>
    ''' Builds m_lstSimilarWord by comparing each reference name with every later entry of the list
    ''' made of reference names followed by the repeated words.
    ''' </summary>
    Private Sub SetFluctuationList(ByVal lstWgd As List(Of WordGridData))

        m_lstSimilarWord.Clear()

        Dim bIsNew As Boolean

        ' Reference names come first, so index nInRefName in lstAll is the same name, and the
        ' inner loop starts just after it.
        Dim lstAll As New List(Of String)
        lstAll.AddRange(m_lstRefName)

        lstAll.AddRange((From wgd In lstWgd
                                Where wgd.WordCount > 1 AndAlso wgd.Type <> 2
                                Select wgd.Word))

        ' A name already in m_lstSimilarWord (added earlier as a reverse entry) is extended in
        ' place; a new one is added only if it finds a similar word.
        For nInRefName As Integer = 0 To m_lstRefName.Count - 1
            Dim strRefName As String = "" & m_lstRefName(nInRefName)

            Dim similarInx As SimilarWordInfo = m_lstSimilarWord.Find(Function(i) strRefName.CompareTo(i.Word) = 0)

            bIsNew = (similarInx Is Nothing)

            If bIsNew = True Then
                similarInx = New SimilarWordInfo(strRefName, 1)
            End If

            ' The regex is a character class of the name's letters, so a candidate is checked only
            ' if it shares at least one character with the name.
            Dim strRegWord As String = "[" & System.Text.RegularExpressions.Regex.Escape(strRefName) & "]"
            strRegWord = clsPatStoryCW_BL.Escape_minus(strRegWord)
            For nInx As Integer = nInRefName + 1 To lstAll.Count - 1

                Dim strCheckOne As String = "" & lstAll(nInx)
                If System.Text.RegularExpressions.Regex.IsMatch("" & strCheckOne, strRegWord) = False Then
                    Continue For
                End If

                ' When the candidate is longer, it is split into every substring of the name's
                ' length. For example, name "ABC" against "XABD" gives nStart = 4 - 3 + 1 = 2
                ' windows, "XAB" and "ABD"; otherwise the whole candidate is compared.
                Dim nStart As Integer = 1
                Dim nEnd As Integer = strRefName.Length
                If nInx > nInRefName Then
                    Dim nMaxLen As Integer = strCheckOne.Length
                    If nMaxLen > nEnd Then
                        nStart = nMaxLen - nEnd + 1
                    End If
                End If

                For nOne2 As Integer = 1 To nStart
                    Dim strCheckOne2 As String = strCheckOne
                    If nStart > 1 Then
                        strCheckOne2 = Mid(strCheckOne, nOne2, nEnd)
                    End If

                    ' Identical text is not a fluctuation; GetLCSMatrix returning Nothing means
                    ' the pair was rejected.
                    If strCheckOne2 = strRefName Then Continue For
                    Dim lstLCSPos As List(Of Point) = GetLCSMatrix(strRefName, strCheckOne2)
                    If lstLCSPos Is Nothing Then Continue For

                    ' The name gets the window with flag 1, and the window gets the name with flag
                    ' 0 and X/Y-swapped positions, so the pairing can be read from both sides.
                    similarInx.AddSimilarWord(strCheckOne2, 1, lstLCSPos)

                    Dim lstLCSPosRev As New List(Of Point)
                    For nLcs As Integer = 0 To lstLCSPos.Count - 1
                        Dim pos As Point = lstLCSPos(nLcs)
                        lstLCSPosRev.Add(New Point(pos.Y, pos.X))
                    Next

                    Dim similarWordRev As SimilarWordInfo = m_lstSimilarWord.Find(Function(i) strCheckOne2.CompareTo(i.Word) = 0)
                    If similarWordRev Is Nothing Then
                        similarWordRev = New SimilarWordInfo(strCheckOne2, 0)
                        m_lstSimilarWord.Add(similarWordRev)
                    End If
                    similarWordRev.AddSimilarWord(strRefName, 0, lstLCSPosRev)
                Next
            Next

            If bIsNew = True AndAlso similarInx.SimilarWordList.Count > 0 Then
                m_lstSimilarWord.Add(similarInx)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns the shortest accepted list of (position in str1, position in str2) pairs from common
    ''' subsequences of the two strings, or Nothing when they share no character or no path passes
    ''' IsFluctuated.
    ''' </summary>
    Private Function GetLCSMatrix(str1 As String, str2 As String) As List(Of Point)
        Dim strString1 As String = str1
        Dim strString2 As String = str2

        Dim sc1 As Char() = strString1.ToCharArray()
        Dim sc2 As Char() = strString2.ToCharArray()

        Dim lstLcsMat As New List(Of LCSMatrix)
        Dim lstLcsPosList As New List(Of List(Of Point))
        Dim lstLcsPosSort As New List(Of List(Of Point))
        Dim lstPos As List(Of Point)

        If sc1.ToList().Exists(Function(ch) sc2.Contains(ch)) = False Then

            Return Nothing
        End If


        Dim len1 As Integer = sc1.Length
        Dim len2 As Integer = sc2.Length

        Dim matrix As Integer(,)


        ' Standard LCS table with one extra row and column. matrix(i, j) is the LCS length of the
        ' first i chars of str1 and the first j chars of str2; for "AB" and "AB", matrix(1,1)=1
        ' and matrix(2,2)=2.
        matrix = New Integer(len1, len2) {}
        '初始化
        For i As Integer = 0 To len1
            For j As Integer = 0 To len2
                matrix(i, j) = 0
            Next
        Next
        '动态规划
        For i As Integer = 1 To len1
            For j As Integer = 1 To len2
                If sc1(i - 1) = sc2(j - 1) Then
                    matrix(i, j) = matrix(i - 1, j - 1) + 1
                Else
                    matrix(i, j) = Math.Max(matrix(i - 1, j), matrix(i, j - 1))
                End If
            Next
        Next


        ' Flattens the table into LCSMatrix cells (1-based row, column, LCS length,
        ' characters-equal flag) for the path search.
        For nIx As Integer = 1 To len1
            For nOne As Integer = 1 To len2
                lstLcsMat.Add(New LCSMatrix(nIx, nOne, matrix(nIx, nOne), sc1(nIx - 1) = sc2(nOne - 1)))
            Next
        Next

        ' GetNearestMatrix is given the cells, value 0 and an empty root position; only returned
        ' nodes with a parent become paths.
        Dim posOne As New LCSPos()
        ' 取得LCS字符串

        Dim lstNeartPos As List(Of LCSPos) = (From ParentPos In GetNearestMatrix(lstLcsMat, 0, posOne)
                                              Where ParentPos IsNot Nothing AndAlso ParentPos.Parent IsNot Nothing).ToList()

        For Each lcspos1 As LCSPos In lstNeartPos

            lstPos = New List(Of Point)
            ' Walks from the leaf up to the root, inserting at the front so the points come out in
            ' string order; the (0, 0) root itself is excluded.
            Do While lcspos1 IsNot Nothing AndAlso lcspos1.Pos <> New Point(0, 0)
                lstPos.Insert(0, lcspos1.Pos)
                lcspos1 = lcspos1.Parent
            Loop
            lstLcsPosList.Add(lstPos)
        Next

        For Each lstOnePos As List(Of Point) In lstLcsPosList

            ' The X and Y coordinates are compressed separately against their own strings, then
            ' paired again only if IsFluctuated accepts them.
            Dim aryNewPos1() As Integer = GetCompressedPos(sc1, (From pos In lstOnePos
                                                                 Select pos.X).ToArray())
            Dim aryNewPos2() As Integer = GetCompressedPos(sc2, (From pos In lstOnePos
                                                                 Select pos.Y).ToArray())

            If IsFluctuated(sc1, sc2, aryNewPos1, aryNewPos2) = True Then
                Dim lstPos2 As New List(Of Point)
                For nIx As Integer = 0 To aryNewPos1.Length - 1
                    lstPos2.Add(New Point(aryNewPos1(nIx), aryNewPos2(nIx)))
                Next
                lstLcsPosSort.Add(lstPos2)
            End If

        Next

        ' Picks the accepted path with the fewest points; FirstOrDefault gives Nothing when none
        ' was accepted.
        Return lstLcsPosSort.OrderBy(Function(lst) lst.Count).FirstOrDefault()

    End Function

#End Region

End Class

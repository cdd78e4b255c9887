' Links the claim-check dialog's grids to the open Word document and fills its sign and name grid.
' The highlight routines share one pattern. Each collects words from selected grid rows or from a
' message row and finds the target claim or specification range in a DocRange. It clears the
' highlights recorded in the old-highlight dictionary and then calls fncHighlight inside a single
' Word custom undo record before scrolling the window to the returned range. Other helpers walk
' claim dependency chains, map tree nodes onto a printed page with a scale ratio, sort the words
' grid by the sort combo box, and mark duplicate signs and names in the repeat grid.
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop

Partial Public Class dlgCheckClaim_CW
    Inherits System.Windows.Forms.Form

#Region "类变量"

    '印刷処理領域
    ' 分割できる場合の最大ページ数
    ' ページ情報（ページ番号、そのページに出力するノード、ページの原点）
    ' ページのレイアウトによって位置をずらして出力するため

    ' 基本フォント（標準はTreeViewコントロールのフォント名とポイント）
    ' それに各ノードの表示スタイル（通常、太字）を適用してノードの描画フォントとする

    ' 用紙の描画可能領域と印刷ドキュメントの余白との間の比に応じて
    ' 出力するノード やページ分け位置を補正するための比

#End Region

#Region "内部メソッド"

    ''' <summary>
    ''' 在文书中显示选择行（请求项）对应的词的位置
    ''' </summary>
    ''' <param name="intClaimNo">请求项No</param>
    ''' <param name="dgv">DataGridView</param>
    ''' <param name="lstRow">DataGridView选择行的列表</param>
    ''' <remarks></remarks>
    Private Sub ShowClaimByWord(ByVal intClaimNo As Integer, ByVal dgv As DataGridView,
                               ByVal lstRow As List(Of Integer))
        ' Claim ranges come from the shared DocRange in m_drg; without them there is nowhere to
        ' search, so the method returns before touching the document.
        Dim lstClaimRng As List(Of clsPatStoryCW_BL.ClaimNoRange) = m_drg.GetClaimNoRangeList
        If lstClaimRng Is Nothing Then
            Exit Sub
        End If

        If lstRow.Count < 0 Then
            Exit Sub
        End If

        ' lstAllWord keeps the words of the selected rows themselves. lstWordCur gathers words of
        ' other rows whose second column equals one of those selected words.
        Dim lstAllWord As New List(Of String)
        Dim strTmp As String
        Dim lstWordCur As New List(Of String)
        Dim strAllWord As String = ""
        For intWordNo As Integer = 0 To lstRow.Count - 1
            Dim strTarget As String
            strTarget = ""
            ' strTarget is still empty here, so the concatenation only turns the cell value into a
            ' String; a Nothing value becomes an empty string.
            strTmp = strTarget & dgv.Rows(lstRow(intWordNo)).Cells(0).Value
            lstAllWord.Add(strTmp)
            ' strAllWord joins the selected words with line feeds and is used only to decide
            ' whether any non-blank word was selected.
            If strAllWord.Length > 0 Then
                strAllWord = strAllWord & vbLf
            End If
            strAllWord = strAllWord & strTmp
            ' The pattern from GetWideNarrowPattern is anchored with ^ and $, so a row matches
            ' only when its whole second-column value matches, not when it merely contains the
            ' word.
            strTarget = "^" & clsUtil_CW.GetWideNarrowPattern(strTmp, True) & "$"

            ' DBNull cells in column 1 are compared as empty strings. Each matching row
            ' contributes its column 0 text, de-duplicated per selected word but not yet across
            ' words.
            Dim lst As String() =
                (From r As DataGridViewRow In dgv.Rows.Cast(Of Object)() Where
                    Regex.IsMatch(IIf(r.Cells(1).Value Is DBNull.Value, "",
                                      r.Cells(1).Value), strTarget) Select strVal = r.Cells(0).Value.ToString).Distinct.ToArray
            lstWordCur.AddRange(lst)
        Next

        ' The loop enumerates a copy so that Remove can change lstWordCur safely. Each occurrence
        ' in the copy removes one occurrence, so every copy of a selected word is dropped from the
        ' related-word list.
        Dim lstWordCur_bak As New List(Of String)
        lstWordCur_bak.AddRange(lstWordCur)
        ' 移除选择行词
        For intInd As Integer = 0 To lstWordCur_bak.Count - 1
            For i As Integer = 0 To lstAllWord.Count - 1
                If lstAllWord(i) = lstWordCur_bak(intInd) Then
                    lstWordCur.Remove(lstWordCur_bak(intInd))
                    Exit For
                End If
            Next
        Next
        ' Old highlights are removed and new ones applied only when at least one non-blank word
        ' was selected; otherwise the document is left as it is.
        If strAllWord.Trim <> "" Then
            If m_dicOldHighlight.Count > 0 Then
                clsPatStory2BL_CW.subDelHighlight(m_dicOldHighlight)
            End If
            ' Grouping all highlight edits in one custom undo record makes them a single undo
            ' step. The Finally closes the record even if highlighting throws.
            Dim ur As Word.UndoRecord = Globals.ThisAddIn_CW.Application.UndoRecord
            ur.StartCustomRecord("ShowClaim_Hilight")
            Try
                Dim rng As Word.Range = Nothing
                ' Duplicates can remain when several selected words matched the same row, so they
                ' are removed before the search.
                lstWordCur = lstWordCur.Distinct.ToList
                For Each clmRng As clsPatStoryCW_BL.ClaimNoRange In lstClaimRng
                    If clmRng.ClaimNo = intClaimNo Then
                        ' Duplicates are widened so the ranges stored in the ClaimNoRange stay
                        ' unchanged. The title range grows by one character at its end and the
                        ' text range by one character at its start.
                        Dim rngWordSearch As Word.Range = clmRng.TitleRange.Duplicate
                        Dim rngTextSearch As Word.Range = clmRng.TextRange.Duplicate
                        rngWordSearch.SetRange(rngWordSearch.Start, rngWordSearch.[End] + 1)
                        rngTextSearch.SetRange(rngTextSearch.Start - 1, rngTextSearch.[End])

                        Dim lstValue As New List(Of String)
                        lstValue.Add(clmRng.TitleRange.Text.Trim.ToString)
                        ' The title is searched for its own trimmed text in turquoise and the
                        ' claim body for the selected words in yellow, each with the related words
                        ' as the third list. Only the title result is kept as the scroll target.
                        rng = fncHighlight(rngWordSearch, lstValue, lstWordCur, Word.WdColorIndex.wdTurquoise,
                               m_dicOldHighlight)
                        fncHighlight(rngTextSearch, lstAllWord, lstWordCur, Word.WdColorIndex.wdYellow,
                               m_dicOldHighlight)

                        ' Only the first claim with the requested number is highlighted.
                        Exit For
                    End If
                Next

                If rng IsNot Nothing Then
                    m_oWin.ScrollIntoView(rng)
                End If
            Finally
                ur.EndCustomRecord()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns the words grid field directly, with no copy.
    ''' </summary>
    Private Function GetCurrentWordsdgv() As DataGridView
        Return dgvWords
    End Function

    ''' <summary>
    ''' 所定のページにおいて該当項目の位置を表示する
    ''' </summary>
    ''' <param name="dgv">チェックすべきDataGridview</param>
    ''' <param name="lstRow">処理されるDataGridviewの行リスト</param>
    ''' <param name="strID">プロダクトID</param>
    ''' <param name="dicOldHighlight">元のハイライト辞書</param>
    ''' <param name="frm">処理中のフォーム</param>
    ''' <remarks></remarks>
    Public Shared Sub ShowWordsOnDoc(ByVal dgv As DataGridView, ByVal lstRow As List(Of Integer), ByVal strID As String,
                                     ByVal oWin As Word.Window,
                                     ByVal drg As clsPatStoryCW_BL.DocRange,
                                     ByVal lstClaimWordChk As List(Of String),
                                     ByVal dicOldHighlight As Dictionary(Of Word.Range, Word.WdColorIndex),
                                     ByVal frm As Form)

        ' Update forces the wait form to paint before the Word work blocks the UI thread. Every
        ' path below closes it, whether it returns early, fails inside the Try or finds no words.
        Dim frmWait As frmWait_CW = Nothing
        frmWait = New frmWait_CW(frm)
        frmWait.ShowMsg("处理中．．．", True)
        frmWait.Update()

        Dim rng As Word.Range = Nothing
        ' An empty or "ALL" ID searches ALLDocRng for the "SPECIFICATION" item. Any other ID is
        ' looked up in SpecItemRangeList, but only when SpecificationDocData exists. The loops do
        ' not stop at a match, so the last matching item wins.
        If strID = "" OrElse strID = "ALL" Then
            Dim rngInfoList As List(Of clsPatStoryCW_BL.ItemRangeInfo) = drg.ALLDocRng
            For Each rngInfoITEM As clsPatStoryCW_BL.ItemRangeInfo In rngInfoList
                If rngInfoITEM.ID = "SPECIFICATION" Then
                    rng = rngInfoITEM.TextRange
                End If
            Next
        Else
            If drg.SpecificationDocData IsNot Nothing Then
                Dim rngInfoList As List(Of clsPatStoryCW_BL.ItemRangeInfo) = drg.SpecItemRangeList
                For Each rngInfoITEM As clsPatStoryCW_BL.ItemRangeInfo In rngInfoList
                    If rngInfoITEM.ID = strID Then
                        rng = rngInfoITEM.TextRange
                    End If
                Next
            End If
        End If

        Dim lstWordCur As List(Of String)
        If rng Is Nothing Then
            frmWait.Close()
            Exit Sub
        End If

        lstWordCur = New List(Of String)

        ' strTarget is empty, so each entry is simply the selected row's column 0 text.
        For intWordNo As Integer = 0 To lstRow.Count - 1
            Dim strTarget As String
            strTarget = ""
            Dim strTmp As String
            strTmp = strTarget & dgv.Rows(lstRow(intWordNo)).Cells(0).Value
            lstWordCur.Add(strTmp)
        Next
        ' lstWordCalD collects claim-check words that contain a selected word without being equal
        ' to it. For example, with "AB" selected, claim word "ABC" is added but claim word "AB" is
        ' not. A claim word containing two selected words is added twice, which the Distinct below
        ' removes.
        Dim lstWordCalD As New List(Of String)
        For Each strW As String In lstClaimWordChk
            Dim lst As List(Of String) =
                (From wuCur As String In lstWordCur Where strW.Contains(wuCur)).Distinct.ToList
            For Each wd As String In lst
                If wd <> strW Then
                    lstWordCalD.Add(strW)
                End If
            Next
        Next
        If lstWordCur.Count > 0 Then
            If dicOldHighlight.Count > 0 Then
                clsPatStory2BL_CW.subDelHighlight(dicOldHighlight)
            End If
            Dim ur As Word.UndoRecord = Globals.ThisAddIn_CW.Application.UndoRecord
            ur.StartCustomRecord("ShowDoc_Hilight")
            Try
                Dim rngNew As Word.Range = Nothing
                ' Sorting by length descending before Distinct keeps the longest words first,
                ' because LINQ Distinct preserves the order of first occurrence.
                lstWordCalD = lstWordCalD.OrderByDescending(Function(x) x.Length).Distinct.ToList
                Dim rngCur As Word.Range = rng.Duplicate
                ' The duplicate is extended one character past its end so the stored item range is
                ' not modified.
                rngCur.SetRange(rngCur.Start, rngCur.[End] + 1)
                rngNew = fncHighlight(rngCur, lstWordCur, lstWordCalD, Word.WdColorIndex.wdYellow, dicOldHighlight)
                If rngNew IsNot Nothing Then
                    oWin.ScrollIntoView(rngNew)
                End If
            Finally
                ur.EndCustomRecord()
                frmWait.Close()
            End Try
        Else
            frmWait.Close()
        End If
    End Sub

#Region "印刷処理"

    ''' <summary>
    ''' Builds a parent-to-child claim chain. The input is first checked from its last element
    ''' backwards. The last claim must appear in ClaimDependInfoList, and each earlier claim must be
    ''' in the parent list of the claim after it; otherwise the result is emptied. Thus the result
    ''' is either the whole input or nothing.
    ''' </summary>
    Private Function GetDependRoot(lst As List(Of Integer)) As List(Of Integer)
        Dim lstRt As New List(Of Integer)
        If lst IsNot Nothing Then
            For intI As Integer = lst.Count - 1 To 0 Step -1
                Dim clmNo As Integer = lst(intI)
                If intI = lst.Count - 1 Then
                    If m_clmCheck.ClaimDependInfoList.Exists(Function(x) x.ClaimNo = clmNo) Then
                        lstRt.Insert(0, clmNo)
                    Else
                        Exit For
                    End If
                Else
                    If m_clmCheck.GetParentList(lst(intI + 1), False).Contains(clmNo) Then
                        lstRt.Insert(0, clmNo)
                    Else
                        lstRt.Clear()
                        Exit For
                    End If
                End If
            Next
        End If

        ' The chain is extended upward by repeatedly prepending the smallest-numbered parent of
        ' its first claim. For example, {3} with parents {2,1} becomes {1,3}, and the extension
        ' stops once 1 has no parents.
        If lstRt.Count > 0 Then
            Do
                Dim clmNo As Integer = lstRt(0)
                Dim lstClm As List(Of Integer) = (From lClm As Integer In m_clmCheck.GetParentList(clmNo, False) Order By lClm).ToList

                If lstClm.Count = 0 Then
                    ' 先頭項目の場合

                    Exit Do
                Else
                    ' 子項目の場合、最小の親を先頭に追加する
                    lstRt.Insert(0, lstClm(0))
                End If
            Loop
        End If

        ' When the input gave no valid chain, the lowest claim number in ClaimDependInfoList
        ' becomes the starting point.
        If lstRt.Count = 0 AndAlso m_clmCheck.ClaimDependInfoList.Count > 0 Then
            lstRt.Add((From clmInfo As clsPatStory2BL_CW.ClaimDependInfo In m_clmCheck.ClaimDependInfoList Order By
                      clmInfo.ClaimNo).Select(Function(x) x.ClaimNo).First)
        End If

        ' The chain is then extended downward by appending the smallest child of its last claim.
        ' For example, {1,3} whose claim 3 has children {5,4} becomes {1,3,4}, and the extension
        ' continues from 4.
        If lstRt.Count > 0 Then
            Do
                Dim clmNo As Integer = lstRt(lstRt.Count - 1)
                Dim lstClm As List(Of Integer) = (From lClm As Integer In m_clmCheck.GetChildList(clmNo) Order By lClm).ToList
                If lstClm.Count = 0 Then
                    Exit Do
                Else
                    lstRt.Add(lstClm(0))
                End If
            Loop
        End If

        Return lstRt

    End Function

    ''' <summary>
    ''' Clears the tree-print state so a new print run starts with a page count of zero and no
    ''' stored page information.
    ''' </summary>
    Private Sub SetTreePrintInit()
        ' 印刷処理領域
        ' 分割できる場合の最大ページ数
        m_intTreePrintPageCnt = 0

        ' ページ情報（ページ番号、そのページに出力するノード、ページの原点）
        ' ページのレイアウトによって位置をずらして出力するため
        m_lstPrintPageInfo.Clear()

    End Sub

    ''' <summary>
    ''' Maps a tree node from screen coordinates into the page margin area. The page origin is
    ''' subtracted, the result is scaled by m_dblPrintPageRatio, and the margin corner and header
    ''' height are added. For example, node X 250, OffSetX 50, ratio 0.5 and margin left 100 give
    ''' 100 + 200 × 0.5 = 200.
    ''' </summary>
    Private Function GetPrintNodeArea(ByVal e As PrintPageEventArgs,
                                      ByVal inf As TreePrintPageInfo,
                                      ByVal tnd As TreeNode, ByVal intHeaderHeight As Integer,
                                      ByRef fnt As Font
                                      ) As RectangleF
        Dim g As Graphics = e.Graphics
        Dim rct As Rectangle = e.MarginBounds
        Dim rctNd As Rectangle = tnd.Bounds
        Dim strText As String = tnd.Text
        Dim ptPrintNode As Point

        ' The scaled Double values are converted to Integer when the Point is constructed.
        ptPrintNode = New Point(
            rct.Left + ((rctNd.X - inf.OffSetX) * m_dblPrintPageRatio),
            rct.Top + intHeaderHeight + ((rctNd.Y - inf.OffSetY) * m_dblPrintPageRatio))
        ' fnt is an output parameter. Nodes without their own font print in m_fntBase. Otherwise a
        ' new Font takes name and size from m_fntBase and only the style, such as bold, from the
        ' node.
        Dim fntNode As Font = tnd.NodeFont
        If fntNode Is Nothing Then
            ' TreeViewコントロールと同じフォントのとき
            fnt = m_fntBase
        Else
            ' 通常、太字に対応するフォントのとき
            fnt = New Font(m_fntBase, fntNode.Style)
        End If
        ' The text is measured against a 1000 by 1000 layout box, and the returned rectangle
        ' starts at the mapped point.
        Dim rfPrintNode As New RectangleF(ptPrintNode, g.MeasureString(strText, fnt, New SizeF(1000, 1000)))
        Return rfPrintNode

    End Function

#End Region

    Private Sub SortWordsGrid()
        SortWordsGridSub(dgvWords, COL_WORD)
    End Sub

    ''' <summary>
    ''' The column is right-aligned when the combo box selects the Reverse sort type and
    ''' left-aligned otherwise. The rows are sorted by dgvWordsComparer built from the same selected
    ''' value, and col affects only alignment.
    ''' </summary>
    Private Sub SortWordsGridSub(ByVal dgv As DataGridView, ByVal col As DataGridViewColumn)
        If cboSort_Words.SelectedValue = clsPatStory2BL_CW.SORT_TYPE.Reverse Then
            col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Else
            col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        End If
        dgv.Sort(New clsPatStory2BL_CW.dgvWordsComparer(cboSort_Words.SelectedValue))
    End Sub

    Private Sub ShowWornDoc(intRow As Integer)

        ' The doc ID, item ID and exact-word cells hold tab-separated lists. The paragraph cell is
        ' taken whole as the single word to highlight in the body text.
        Dim rowCur As DataGridViewRow = dgvMsg.Rows(intRow)
        Dim lst As String() = Split("" & rowCur.Cells(COL_DOC_ID.Index).Value, vbTab)
        If lst.Length = 0 Then
            Exit Sub
        End If

        Dim lstID As String() = Split("" & rowCur.Cells(COL_ITEM_ID.Index).Value, vbTab)
        Dim strPath As String = "" & rowCur.Cells(COL_PARA.Index).Value
        Dim strItemName As String = ""
        Dim lstRngInfo As List(Of clsPatStoryCW_BL.ItemRangeInfo) = m_drg.ALLDocRng
        Dim rngName As Word.Range = Nothing ' FOMULARNAME_RANGE_ID
        Dim rngText As Word.Range = Nothing ' TITLE_RANGE_ID

        Dim lstName As New List(Of String)
        Dim lstText As New List(Of String)
        If lstID.Length > 0 Then
            strItemName = "" & rowCur.Cells(COL_ITEM_NAME.Index).Value
        End If
        If strPath = "" Then
        Else
            lstText.Add(strPath)
        End If
        ' Empty entries produced by consecutive or trailing tabs are dropped from the exact-word
        ' list, which is passed to fncHighlight as its third list.
        Dim lstExact As List(Of String) =
            (From strStr As String In Split("" & rowCur.Cells(COL_EXACT.Index).Value, vbTab) Where
             Not strStr = "").ToList

        ' Previous highlights are cleared before the target is resolved, so a row that ends in an
        ' early return still leaves the document without the old highlights.
        If m_dicOldHighlight.Count > 0 Then
            clsPatStory2BL_CW.subDelHighlight(m_dicOldHighlight)
        End If

        If lstID.Length > 0 Then
            Dim strID As String = lstID(0)
            Dim strDocID As String = lst(0)
            ' For CLAIM rows the second item ID entry names the claim. If it parses as an integer,
            ' for example "3", the claim with ClaimNo 3 is used; otherwise it must equal a claim's
            ' title text exactly.
            If strDocID = "CLAIM" Then
                Dim lstClaimRng As List(Of clsPatStoryCW_BL.ClaimNoRange) = m_drg.GetClaimNoRangeList
                If lstClaimRng Is Nothing Then
                    Exit Sub
                End If
                Dim strClaimNo As String = ""
                If lstID.Length > 1 Then
                    strClaimNo = lstID(1)
                End If
                Dim intClaimNo As Integer = 0
                If Integer.TryParse(strClaimNo, intClaimNo) Then
                    For Each clmRng As clsPatStoryCW_BL.ClaimNoRange In lstClaimRng
                        If clmRng.ClaimNo = intClaimNo Then
                            rngName = clmRng.TitleRange.Duplicate
                            rngText = clmRng.TextRange.Duplicate
                            ' As in ShowClaimByWord, the name range is widened one character at
                            ' its end and the text range one character at its start, on
                            ' duplicates.
                            rngName.SetRange(rngName.Start, rngName.[End] + 1)
                            rngText.SetRange(rngText.Start - 1, rngText.[End])
                            If clmRng.TitleRange IsNot Nothing AndAlso clmRng.TitleRange.Text.Length > 0 Then
                                lstName.Add("" & clmRng.TitleRange.Text.Trim.ToString)
                            End If
                            Exit For
                        End If
                    Next
                Else
                    For Each clmRngTmp As clsPatStoryCW_BL.ClaimNoRange In lstClaimRng
                        If clmRngTmp.TitleRange.Text = strClaimNo Then
                            rngName = clmRngTmp.TitleRange.Duplicate
                            rngText = clmRngTmp.TextRange.Duplicate
                            rngName.SetRange(rngName.Start, rngName.[End] + 1)
                            rngText.SetRange(rngText.Start - 1, rngText.[End])
                            If clmRngTmp.TitleRange IsNot Nothing AndAlso clmRngTmp.TitleRange.Text.Length > 0 Then
                                lstName.Add("" & clmRngTmp.TitleRange.Text.Trim.ToString)
                            End If
                            Exit For
                        End If
                    Next
                End If
            ElseIf strDocID = "SUMMARY" Then
                For Each rngItem As clsPatStoryCW_BL.ItemRangeInfo In lstRngInfo
                    If rngItem.ID = strID Then
                        rngName = rngItem.NameRange.Duplicate
                        rngText = rngItem.TextRange.Duplicate
                        rngName.SetRange(rngName.Start, rngName.[End] + 1)
                        rngText.SetRange(rngText.Start - 1, rngText.[End])
                        If rngItem.NameRange IsNot Nothing AndAlso Not rngItem.NameRange.Text Is Nothing AndAlso
                            rngItem.NameRange.Text.Length > 0 Then
                            lstName.Add("" & rngItem.NameRange.Text.Trim.ToString)
                        End If
                        Exit For
                    End If
                Next

            ElseIf strDocID = "FIGURE" Then
                Exit Sub
            ElseIf strDocID = "TABLE_ETC" Then
                Exit Sub
            Else
                ' Any other doc ID is treated as a specification item and looked up in
                ' SpecItemRangeList by the first item ID.
                Dim lstItemRng As List(Of clsPatStoryCW_BL.ItemRangeInfo) = Me.m_drg.SpecItemRangeList
                For Each rngItem As clsPatStoryCW_BL.ItemRangeInfo In lstItemRng
                    If rngItem.ID = strID Then
                        rngName = rngItem.NameRange.Duplicate
                        rngText = rngItem.TextRange.Duplicate
                        rngName.SetRange(rngName.Start, rngName.[End] + 1)
                        rngText.SetRange(rngText.Start - 1, rngText.[End])
                        If rngItem.NameRange IsNot Nothing AndAlso Not rngItem.NameRange.Text Is Nothing AndAlso
                            rngItem.NameRange.Text.Length > 0 Then
                            lstName.Add("" & rngItem.NameRange.Text.Trim.ToString)
                        End If
                        Exit For
                    End If
                Next
            End If
        End If
        Dim rngNameNew As Word.Range = Nothing
        Dim rngTextNew As Word.Range = Nothing
        ' The name is highlighted in turquoise and the text in yellow, each only when it has
        ' words. The scroll target prefers the text result, then the name result, then the widened
        ' name range.
        If rngName IsNot Nothing OrElse rngText IsNot Nothing Then
            Dim ur As Word.UndoRecord = Globals.ThisAddIn_CW.Application.UndoRecord
            ur.StartCustomRecord("WarnClaim2_Hilight")
            Try
                If rngName IsNot Nothing AndAlso lstName.Count > 0 Then
                    rngNameNew = fncHighlight(rngName, lstName, lstExact, Word.WdColorIndex.wdTurquoise,
                                              m_dicOldHighlight)
                End If
                If rngText IsNot Nothing AndAlso lstText.Count > 0 Then
                    rngTextNew = fncHighlight(rngText, lstText, lstExact, Word.WdColorIndex.wdYellow,
                                              m_dicOldHighlight)
                End If
                If rngTextNew IsNot Nothing Then
                    rngNameNew = rngTextNew.Duplicate
                End If
                If rngNameNew Is Nothing AndAlso rngName IsNot Nothing Then
                    rngNameNew = rngName
                End If
                If rngNameNew IsNot Nothing Then
                    m_oWin.ScrollIntoView(rngNameNew)
                End If
            Finally
                ur.EndCustomRecord()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the repeat grid from clsPatStoryCW_BL.GetFormSign. That call fills the sign/name
    ''' list and returns the separator kept in m_strSepSignName.
    ''' </summary>
    Private Sub SetFormSign(ByVal blnCheckSignOnFigure As Boolean)
        Dim blnCheckSign As Boolean = True
        Dim blnCheckName As Boolean = True
        dgvRepeat.Rows.Clear()

        Try
            Dim lstSignNameReplace As New List(Of clsPatStoryCW_BL.SignNameInfo)
            Dim lstClmWord As New clsPatStory_Common_CW_BL.ClaimWordsInfo(True)

            Dim lstSignNameInfo As New List(Of clsPatStoryCW_BL.SignNameInfo)
            m_strSepSignName = clsPatStoryCW_BL.GetFormSign(m_oWin, m_rbn, m_drg, lstClmWord, lstSignNameInfo)
            lstSignNameReplace = lstSignNameInfo

            ' Rows are added in Sign order, and each row's third cell joins the distinct original
            ' sign-name strings with tabs.
            lstSignNameReplace = (From s As clsPatStoryCW_BL.SignNameInfo In lstSignNameReplace Order By s.Sign).ToList

            For Each item As clsPatStoryCW_BL.SignNameInfo In lstSignNameReplace
                Dim strSign As String = item.Sign
                Dim strName As String = item.Name

                Dim lst As String() =
                    (From u As String In item.OriginalSignNameList
                     Select u).Distinct.ToArray
                Dim strSignOrgAll As String = Join(lst, vbTab)

                dgvRepeat.Rows.Add(strSign, strName, strSignOrgAll)
            Next
        Finally
        End Try
        ' Colouring must run after every row has been added, because it counts duplicates across
        ' the whole grid.
        Call SetSignForeColor()

        ' Unless the separator consists only of whitespace, it is wrapped in full-width spaces on
        ' both sides.
        If Not Regex.IsMatch("" & m_strSepSignName, "^\s+$") Then
            m_strSepSignName = "　" & m_strSepSignName & "　"
        End If

        Dim fntHeader As Font = dgvRepeat.ColumnHeadersDefaultCellStyle.Font
        COL_SIGN_REP.HeaderText = "符号"
        ' Header fonts are reset to regular style while keeping the grid's header font family and
        ' size.
        COL_SIGN_REP.HeaderCell.Style.Font = New Font(fntHeader, FontStyle.Regular)
        COL_NAME_REP.HeaderText = "名称"
        COL_NAME_REP.HeaderCell.Style.Font = New Font(fntHeader, FontStyle.Regular)

        ' 重複用語チェックのDataGridView行をソートする
        dgvRepeat.Sort(COL_SIGN_REP, System.ComponentModel.ListSortDirection.Ascending)
        ' The show-in-document button is usable only when the grid has rows.
        cmdShowDoc_Rep.Enabled = dgvRepeat.Rows.Count > 0
    End Sub

    ''' <summary>
    ''' Runs two passes over the grid. The first counts each non-empty sign and name. The second
    ''' colours cells whose value occurs more than once: repeated signs get red text and repeated
    ''' names blue text, while empty or unique values stay black. For example, rows (1,A), (1,B) and
    ''' (2,A) make both "1" cells red and both "A" cells blue.
    ''' </summary>
    Private Sub SetSignForeColor()
        Dim lstSign As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)
        Dim lstName As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)
        For intRow As Integer = 0 To dgvRepeat.Rows.Count - 1
            Dim strSign As String = "" & dgvRepeat(COL_SIGN_REP.Name, intRow).Value
            Dim strName As String = "" & dgvRepeat(COL_NAME_REP.Name, intRow).Value
            Dim strKeySign As String = strSign
            If strSign <> "" Then
                If lstSign.ContainsKey(strKeySign) Then
                    lstSign(strKeySign) += 1
                Else
                    lstSign.Add(strKeySign, 1)
                End If
            End If
            Dim strKeyName As String = strName
            If strName <> "" Then
                If lstName.ContainsKey(strKeyName) Then
                    lstName(strKeyName) += 1
                Else
                    lstName.Add(strKeyName, 1)
                End If
            End If
        Next

        For intRow As Integer = 0 To dgvRepeat.Rows.Count - 1
            Dim colFrSign As Color = Color.Black
            Dim colBkSign As Color = Color.White
            Dim colFrName As Color = Color.Black
            Dim colBkName As Color = Color.White
            Dim strSign As String = "" & dgvRepeat(COL_SIGN_REP.Name, intRow).Value
            Dim strName As String = "" & dgvRepeat(COL_NAME_REP.Name, intRow).Value
            Dim strKeySign As String = strSign
            If strSign <> "" Then
                If lstSign.ContainsKey(strKeySign) Then
                    Dim intCount As Integer = lstSign(strKeySign)
                    If intCount > 1 Then
                        colFrSign = Color.Red
                        colBkSign = Color.FromArgb(CType(255, Byte), CType(238, Byte), CType(255, Byte))
                    End If
                End If
            End If
            Dim strKeyName As String = strName
            If strName <> "" Then
                If lstName.ContainsKey(strKeyName) Then
                    Dim intCount As Integer = lstName(strKeyName)
                    If intCount > 1 Then
                        colFrName = Color.Blue
                        colBkName = Color.FromArgb(CType(255, Byte), CType(238, Byte), CType(255, Byte))
                    End If
                End If
            End If
            ' The second colour chosen above is assigned to SelectionForeColor, so selected
            ' duplicate cells show a different text colour from unselected ones.
            With dgvRepeat(COL_SIGN_REP.Name, intRow).Style
                .ForeColor = colFrSign
                .SelectionForeColor = colBkSign
            End With
            With dgvRepeat(COL_NAME_REP.Name, intRow).Style
                .ForeColor = colFrName
                .SelectionForeColor = colBkName
            End With
        Next
    End Sub

#End Region


End Class

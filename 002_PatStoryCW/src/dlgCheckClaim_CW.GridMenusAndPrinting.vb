' Handles the mouse, validation and context-menu events of the claim-check dialog's word and error
' grids, and prints the claim tree. Grid actions collect the indices of the selected rows and pass
' them, with the dialog's shared Word window, range, check list and highlight dictionary, to
' ShowWordsOnDoc, ShowClaimByWord or ShowWarnClaimForm. Every handler except the checkbox commit
' and EndPrint does nothing until m_blnLoaded is set, and failures are reported through
' clsPatStory_Msg_CW.ShowErr under the handler's name. A print job runs BeginPrint, then PrintPage
' once per sheet, then EndPrint. The first PrintPage call lays out all pages into
' m_lstPrintPageInfo with one scale ratio. Each call then draws the page selected by
' m_intTreePrintPageCnt.
Option Strict Off
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Imports System.IO

Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.ComponentModel

Partial Public Class dlgCheckClaim_CW
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Double-clicking a word row shows the selected words in the Word document. Clicks on the
    ''' header row arrive with RowIndex -1 and are ignored.
    ''' </summary>
    Private Sub dgvWords_CellMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvWords.CellMouseDoubleClick
        '①ダブルクリックされた行の行インデックス番号を取得する。
        Try
            Dim intTargetRowIndex As Integer = e.RowIndex
            If intTargetRowIndex < 0 Then Exit Sub
            If m_blnLoaded = False Then Exit Sub

            ' The current selection takes priority over the clicked row. The clicked row is used
            ' only when nothing is selected. Indices are added in SelectedRows order, not grid
            ' order.
            Dim lstRowIndex As New List(Of Integer)
            If dgvWords.SelectedRows.Count > 0 Then
                For intRow As Integer = 0 To dgvWords.SelectedRows.Count - 1
                    lstRowIndex.Add(dgvWords.SelectedRows(intRow).Cells(0).RowIndex)
                Next

            ElseIf e.RowIndex >= 0 Then
                lstRowIndex.Add(e.RowIndex)
            End If
            ' Update repaints the dialog before the slower Word work starts. BeginInvoke runs
            ' ShowWordsOnDoc after the double-click event has returned, so the grid finishes its
            ' own mouse handling first. The field values passed as arguments are read now, at the
            ' time of this call.
            Me.Update()
            Me.BeginInvoke(New Action(Of DataGridView, List(Of Integer), String, Word.Window, clsPatStoryCW_BL.DocRange, List(Of String), Dictionary(Of Word.Range, Word.WdColorIndex), Windows.Forms.Form)(AddressOf ShowWordsOnDoc), sender, lstRowIndex, cboForm_CheckClaimWordsEtc.SelectedValue, m_oWin, m_drg, m_lstClaimWordChk, m_dicOldHighlight, Me)
        Catch ex As Exception
            Call clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.dgvWords_CellMouseDoubleClick", ex)
        End Try
    End Sub
    ''' <summary>
    ''' When the right mouse button goes down on a row that is not already selected, the selection
    ''' is replaced by that row's first cell. The context menu that opens next then acts on the
    ''' clicked row. A right click inside an existing multi-row selection leaves that selection
    ''' intact.
    ''' </summary>
    Private Sub dgvChemSign_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvWords.CellMouseDown
        Try
            If e.RowIndex < 0 Then Exit Sub
            If m_blnLoaded = False Then Exit Sub

            Dim dgvNow As DataGridView = CType(sender, DataGridView)
            If e.Button = Windows.Forms.MouseButtons.Right Then
                Dim dgvRow As DataGridViewRow = dgvNow.Rows(e.RowIndex)
                If dgvRow.Selected = False Then
                    dgvNow.ClearSelection()
                    dgvNow.Rows(e.RowIndex).Cells(0).Selected = True
                End If
            End If
        Catch ex As Exception
            Call clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.dgvChemSign_CellMouseDown", ex)
        End Try
    End Sub


    'Cell入力チェック処理
    Private Sub dgvWords_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles dgvWords.CellValidating

        ' Only the word column is checked. Other columns and the new-row placeholder are accepted
        ' unchanged.
        If Not m_blnLoaded Then Exit Sub
        Dim intRow As Integer = e.RowIndex
        Dim intCol As Integer = e.ColumnIndex
        Dim dgvRow As DataGridViewRow = dgvWords.Rows(intRow)

        Dim dgvCell As DataGridViewCell = dgvWords(intCol, intRow)

        Dim intStep As Integer = 1
        Try
            If dgvRow.IsNewRow Then Exit Sub
            Dim strAfter_Data As String = Nothing
            Dim strBefore_Data As String

            Select Case intCol
                Case COL_WORD.Index
                    ' Concatenating with "" turns a Nothing cell value into an empty string. The
                    ' typed value is trimmed, so " abc " and "abc" compare as equal and cause no
                    ' replacement.
                    strBefore_Data = "" & dgvCell.Value
                    strAfter_Data = Trim("" & e.FormattedValue)
                Case Else
                    Exit Sub
            End Select

            ' intStep records progress for the error text: 1 before the values are read, 2 after,
            ' then the value returned by fncRefWord_Back.
            intStep = 2


            ' An existing word cannot be cleared; the edit is cancelled and the old value comes
            ' back. If the old value was empty, neither branch runs, and the new text is kept
            ' without any replacement.
            If strBefore_Data <> "" AndAlso strAfter_Data = "" Then
                dgvWords.CancelEdit()
                Exit Sub

            ElseIf strBefore_Data <> "" AndAlso strAfter_Data <> strBefore_Data Then


                '単語の置換を行う。
                Dim prev As New KeyValuePair(Of String, String)("", strBefore_Data)
                Dim after As New KeyValuePair(Of String, String)("", strAfter_Data)
                ' The old and new words travel as key/value pairs with empty keys. m_blnWordChange
                ' is set whatever the result. A result below 100 shows an information message
                ' asking the user to press the redisplay button so the edited words are checked
                ' again.
                intStep = fncRefWord_Back(prev, after)
                m_blnWordChange = True
                If intStep < 100 Then
                    ' The message is parented to the Word window through its handle and is keyed
                    ' "CHECK_WORDNAME_MSG".
                    Call clsPatStory_Common_CW_BL.ShowRejectableMsg(New clsPatStoryCW_BL.WordWindow(WordHanleUtility.GetHandleByWordWindow(m_oWin)), "CHECK_WORDNAME_MSG", clsPatStory_Msg_CW.MSG_TYPE.INF, "确认", "在对语句进行编辑之后，点击再显示按钮，开始对编辑后的语句进行检查。")
                End If
            End If
        Catch ex As Exception
            Call clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.dgvWords_CellValidating(" & intStep.ToString & ")", ex)
        End Try
    End Sub


#Region "ERRタブ　右クリックメニュー"

    ''' <summary>
    ''' Before the error grid's menu opens, opening is cancelled when no row is selected. Otherwise
    ''' the first selected row's index is stored in the menu Tag, and the show-claim item is
    ''' labelled with that row's claim number. For example, claim 3 gives "显示权利要求3(&amp;C)", where
    ''' the ampersand makes C the access key.
    ''' </summary>
    Private Sub cmnErr_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmnErr.Opening
        If Not m_blnLoaded Then Exit Sub

        Try
            If dgvErr.SelectedRows.Count = 0 Then
                e.Cancel = True
                Exit Sub
            End If

            Dim intRow As Integer = dgvErr.SelectedRows(0).Index
            If intRow < 0 Then
                e.Cancel = True
                Exit Sub
            End If

            cmnErr.Tag = intRow

            'クレームタブに移動　右クリックメニュー
            cmiShowClaim_Err.Text = clsUtil_CW.GetStringFormat("显示权利要求{0}(&C)", dgvErr.Rows(intRow).Cells(COL_CLAIM.Name).Value)

        Catch ex As Exception
            Call clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.cmnErr_Opening", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Collects the selected error rows and opens the claim form through ShowWarnClaimForm. When
    ''' the grid has no selected cells, it falls back to the row index that cmnErr_Opening stored in
    ''' cmnErr.Tag, provided that index is greater than zero.
    ''' </summary>
    Private Sub cmiShowClaim_Err_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmiShowClaim_Err.Click
        If Not m_blnLoaded Then Exit Sub

        Try
            Dim lstRowIndex As New List(Of Integer)

            'Errタブに移動　右クリックコンテキストメニュー
            If dgvErr.SelectedCells.Count > 0 Then
                For intRow As Integer = 0 To dgvErr.SelectedRows.Count - 1
                    lstRowIndex.Add(dgvErr.SelectedRows(intRow).Cells(0).RowIndex)
                Next
            ElseIf cmnErr.Tag > 0 Then
                lstRowIndex.Add(CInt(cmnErr.Tag))
            End If

            Call ShowWarnClaimForm(lstRowIndex)

        Catch ex As Exception
            Call clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.cmiShowClaim_Err_Click", ex)
        End Try
    End Sub
#End Region


#Region "クレームWordsタブ"
    '右クリックメニュー
    Private Sub cmnClaimWords_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmnClaimWords.Opening, cmnClaimWords_dgv.Opening
        ' The claim submenu is rebuilt every time either words menu opens, so it reflects only the
        ' current selection. Opening is cancelled when the current words grid has no selected row.
        If Not m_blnLoaded Then Exit Sub

        Try
            Dim dgvWordsTarget As DataGridView = GetCurrentWordsdgv() '現在のタブを取得

            If dgvWordsTarget.SelectedRows.Count > 0 Then
                Dim cmsnClaimWords As ContextMenuStrip = CType(sender, ContextMenuStrip)
                Dim strKey As String = Nothing
                Dim clmCheck As clsPatStory_Common_CW_BL.ClaimWords
                Dim cmiShowWordsOnDoc As PatStoryCommon.ExToolStripMenuItem
                Dim cmiShowWordsOnClaim As PatStoryCommon.ExToolStripMenuItem

                '右クリックメニュー（ドキュメント）初期化
                If cmsnClaimWords.Equals(cmnClaimWords_dgv) Then
                    cmiShowWordsOnDoc = cmiShowWordsOnDoc_dgv
                    cmiShowWordsOnClaim = cmiShowWordsOnClaim_dgv
                Else
                    cmiShowWordsOnDoc = Me.cmiShowWordsOnDoc
                    cmiShowWordsOnClaim = Me.cmiShowWordsOnClaim
                End If

                '右クリックメニュー（クレーム）初期化
                cmiShowWordsOnClaim.DropDownItems.Clear()

                Dim intCnt As Integer = 0
                For intRowCount As Integer = 0 To dgvWordsTarget.SelectedRows.Count - 1
                    Dim intRowIndex As Integer = dgvWordsTarget.SelectedRows(intRowCount).Index

                    ' Column 0 holds the word key and column 1 a count, added through Option
                    ' Strict Off conversion. The counts of all selected rows are summed. For
                    ' example, counts 0 and 2 give 2, which enables the show-on-document item; all
                    ' zeros disable it.
                    strKey = "" & dgvWordsTarget.Rows(intRowIndex).Cells(0).Value
                    intCnt += dgvWordsTarget.Rows(intRowIndex).Cells(1).Value

                    '個別のクレームにチェックした箇所を表示する右クリックメニュー追加

                    Dim lstClaimWords As List(Of clsPatStory_Common_CW_BL.ClaimWords) = New List(Of clsPatStory_Common_CW_BL.ClaimWords)
                    ' Claims are looked up only for the main word grid. A claim qualifies when its
                    ' inclusion or exclusion words text contains the key. For any other grid the
                    ' list stays empty, so the claim submenu ends up disabled.
                    If dgvWordsTarget.Equals(dgvWords) Then
                        lstClaimWords = m_clmCheck.ClaimWordsList.FindAll(Function(x) x.InclusionWordsText.Contains(strKey) OrElse x.ExclusionWordsText.Contains(strKey))
                    End If

                    For i As Integer = 0 To lstClaimWords.Count - 1
                        clmCheck = lstClaimWords.Item(i)
                        Dim intClaimNo As Integer = clmCheck.ClaimNo

                        'クレームメニューに項目追加
                        Dim cmiShowClaim_SpecWords As New PatStoryCommon.ExToolStripMenuItem
                        cmiShowClaim_SpecWords.Text = "权利要求" & intClaimNo.ToString
                        ' Value holds the claim number as an integer. It is used for sorting here
                        ' and is read back by cmiShowClaim_SpecWords_Click.
                        cmiShowClaim_SpecWords.Value = intClaimNo

                        'メニュー項目をサーチ（同じ請求項はあってはならない）
                        Dim blnFlg As Boolean = False
                        For j As Integer = 0 To cmiShowWordsOnClaim.DropDownItems.Count - 1
                            Dim cmi As PatStoryCommon.ExToolStripMenuItem = CType(cmiShowWordsOnClaim.DropDownItems(j), PatStoryCommon.ExToolStripMenuItem)

                            '既に同じものがある場合
                            If cmi.Text = cmiShowClaim_SpecWords.Text Then
                                blnFlg = True
                                Exit For

                                '挿入場所発見
                            ElseIf cmi.Value > cmiShowClaim_SpecWords.Value Then
                                'クレームメニュークリックでクレームフォーム起動する右クリックメニュー追加
                                AddHandler cmiShowClaim_SpecWords.Click, AddressOf cmiShowClaim_SpecWords_Click
                                cmiShowWordsOnClaim.DropDownItems.Insert(j, cmiShowClaim_SpecWords)
                                blnFlg = True
                                Exit For
                            End If
                        Next

                        '存在しなかった場合
                        If blnFlg = False Then
                            'クレームメニュークリックでクレームフォーム起動する右クリックメニュー追加
                            AddHandler cmiShowClaim_SpecWords.Click, AddressOf cmiShowClaim_SpecWords_Click
                            cmiShowWordsOnClaim.DropDownItems.Add(cmiShowClaim_SpecWords)
                        End If
                    Next
                Next

                cmiShowWordsOnDoc.Enabled = intCnt > 0
                cmiShowWordsOnClaim.Enabled = cmiShowWordsOnClaim.DropDownItems.Count > 0

            Else
                e.Cancel = True
            End If
        Catch ex As Exception
            Call clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.cmnClaimWords_Opening", ex)
        End Try
    End Sub


    '書類上での位置表示処理======================
    Private Sub cmiShowWordsOnDoc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmiShowWordsOnDoc.Click, _
                                                                                                             cmiShowWordsOnDoc_dgv.Click
        ' Highlights every selected word of the current words grid in the document and shows the
        ' matching claim information. Unlike the double-click, this runs directly inside the click
        ' event. Nothing happens when no row is selected.
        If Not m_blnLoaded Then Exit Sub



        Try
            Dim dgvWordsNow = GetCurrentWordsdgv() '現在のタブを取得

            Dim lstRowIndex As New List(Of Integer)
            If dgvWordsNow.SelectedRows.Count > 0 Then
                For intRow As Integer = 0 To dgvWordsNow.SelectedRows.Count - 1
                    lstRowIndex.Add(dgvWordsNow.SelectedRows(intRow).Cells(0).RowIndex)
                Next

                '対象語句のハイライトと、該当クレームのコード、タイトルを表示
                Call ShowWordsOnDoc(dgvWordsNow, lstRowIndex, cboForm_CheckClaimWordsEtc.SelectedValue, m_oWin, m_drg, m_lstClaimWordChk, m_dicOldHighlight, Me)
            End If

        Catch ex As Exception
            Call clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.cmiShowWordsOnDoc_Click", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Handler for the claim items built in cmnClaimWords_Opening. The item's stored claim number
    ''' and the current grid's selected rows go to ShowClaimByWord.
    ''' </summary>
    Private Sub cmiShowClaim_SpecWords_Click(ByVal sender As Object, ByVal e As EventArgs)
        If Not m_blnLoaded Then Exit Sub

        Dim intTargetRow As Integer = -1
        Try
            Dim dgvWordsNow = GetCurrentWordsdgv() '現在のタブを取得
            Dim lstRowIndex As New List(Of Integer)
            If dgvWordsNow.SelectedRows.Count > 0 Then
                For intRow As Integer = 0 To dgvWordsNow.SelectedRows.Count - 1
                    lstRowIndex.Add(dgvWordsNow.SelectedRows(intRow).Cells(0).RowIndex)
                Next
            End If
            ShowClaimByWord(CInt(CType(sender, PatStoryCommon.ExToolStripMenuItem).Value), dgvWordsNow, lstRowIndex)
        Catch ex As Exception
            Call clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.cmiShowClaim_SpecWords_Click", ex)
        End Try
    End Sub


    '鍵or否定要素のテキスト再作成==========================================
    Private Sub cmiCheckKeyWord_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmiCheckKeyWord.Click, _
                                                                                                                                cmiCheckKeyWord_dgv.Click
        If Not m_blnLoaded Then Exit Sub

        Try
            Dim dgvWordsNow As DataGridView = GetCurrentWordsdgv() '現在のタブを取得
            If dgvWordsNow.SelectedRows.Count = 0 Then Exit Sub

            Dim strKey As String = ""
            Dim strResult As String = ""
            Dim intCnt As Integer = 0
            ' The selected keys are joined with single spaces in selection order. For example,
            ' rows "A" and "B" give "A B"; no leading space is added because a separator is
            ' written only once text already exists.
            For intRowCount As Integer = 0 To dgvWordsNow.SelectedRows.Count - 1
                Dim intRowIndex As Integer = dgvWordsNow.SelectedRows(intRowCount).Index

                strKey = "" & dgvWordsNow.Rows(intRowIndex).Cells(0).Value
                If strResult.Length > 0 Then strResult += " "
                strResult += strKey
            Next

        Catch ex As Exception
            Call clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.cmiCheckKeyWord_Click", ex)
        End Try
    End Sub

#End Region


    '###############################################################################################################################

#Region "印刷プレビュー関連"
    '請求項ツリーの印刷処理
    Private Sub pdcTree_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles pdcTree.BeginPrint
        Try
            If Not m_blnLoaded Then Exit Sub
            Call SetTreePrintInit()
        Catch ex As Exception
            Call clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.pdcTree_BeginPrint", ex)
        End Try

    End Sub

    Private Sub pdcTree_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles pdcTree.PrintPage
        If Not m_blnLoaded Then Exit Sub

        Dim dblRatio As Double = 1 '印刷倍率初期化

        Dim fntPrint As Font = Nothing '印刷用フォント
        Dim fntTitle As Font = Nothing

        Dim objPageInfo As TreePrintPageInfo = Nothing
        Dim intTop As Integer
        Dim nodeTarget As TreeNode = Nothing
        Dim objNode As ClaimNode

        Try
            Dim rctMargin As Rectangle = e.MarginBounds
            Dim grp As Graphics = e.Graphics
            Dim intFontHeight As Integer = tvwClaim.Font.Height
            ' Four font heights at the top of the margin area are reserved for the header rows
            ' drawn at the end of this method. For example, a font height of 15 and a margin
            ' height of 900 leave 840 for nodes.
            Dim intMargin As Integer = intFontHeight * 4
            Dim intPrintHeight As Integer = rctMargin.Height - intMargin

            ''印刷用データ準備========================================================
            If m_intTreePrintPageCnt = 0 Then
                ' First page only: the layout is computed from the on-screen Bounds of the tree
                ' nodes. The node with the largest right edge sets the width. It is measured from
                ' the first root node's left edge, minus one indent, plus 3. If that width exceeds
                ' the margin width, everything is scaled down; a tree 1200 wide with an 800 margin
                ' gives a ratio of about 0.667.
                objNode = m_lstClaimNode.OrderByDescending(Function(x) x.Node.Bounds.Right).FirstOrDefault()
                If objNode IsNot Nothing Then
                    nodeTarget = tvwClaim.Nodes(0)
                    Dim intLeft As Integer = nodeTarget.Bounds.X - tvwClaim.Indent + 3
                    intTop = nodeTarget.Bounds.Y
                    nodeTarget = objNode.Node
                    Dim rctNode As Rectangle = nodeTarget.Bounds
                    Dim intNodeWidth As Integer = rctNode.Width
                    Dim intTreeWidth As Integer = rctNode.Right - intLeft
                    If intTreeWidth > rctMargin.Width Then dblRatio = rctMargin.Width / intTreeWidth
                    Dim strText As String = nodeTarget.Text
                    ' The font shrinks from 10 pt until the widest node's text fits its on-screen
                    ' width times the ratio. If even 6 pt is too wide, the loop stops with the 6
                    ' pt font. The size then drops to 5, which fails the loop condition.
                    Dim intFontSize As Integer = 10
                    Do
                        If fntPrint IsNot Nothing Then fntPrint.Dispose()
                        fntPrint = New Font("Microsoft YaHei", intFontSize)
                        Dim szText As SizeF = grp.MeasureString(strText, fntPrint, New SizeF(1000, 1000))
                        If szText.Width <= intNodeWidth * dblRatio Then Exit Do
                        intFontSize -= 1
                    Loop While intFontSize >= 6
                    m_fntBase = fntPrint
                    Do
                        ' Each page takes the nodes whose top is at or below intTop and whose
                        ' bottom lies within the print height of intTop. They are ordered deepest
                        ' level first, then bottom-up. The next page starts at the largest bottom
                        ' found. With a height of 840 and intTop 20, nodes with Y of at least 20
                        ' and Bottom up to 860 are included. Paging stops when no remaining node
                        ' fits.
                        Dim lstPageNode As List(Of ClaimNode) = m_lstClaimNode.Where(Function(x) x.Node.Bounds.Y >= intTop AndAlso x.Node.Bounds.Bottom - intTop <= intPrintHeight).OrderByDescending(Function(x) x.Node.Level).ThenByDescending(Function(x) x.Node.Bounds.Y).ToList()
                        If lstPageNode.Count = 0 Then Exit Do
                        objPageInfo = New TreePrintPageInfo(intLeft, intTop, lstPageNode)
                        m_lstPrintPageInfo.Add(objPageInfo)
                        intTop = lstPageNode.OrderByDescending(Function(x) x.Node.Bounds.Bottom).Select(Function(x) x.Node.Bounds.Bottom).Max()
                    Loop
                End If
                m_dblPrintPageRatio = dblRatio
            End If

            ' For a page range, the first call jumps the counter to FromPage - 1. A range of 3 to
            ' 4 starts at index 2, so the first sheet is labelled "3 / n".
            If m_intTreePrintPageCnt = 0 AndAlso e.PageSettings.PrinterSettings.PrintRange = PrintRange.SomePages Then
                m_intTreePrintPageCnt = e.PageSettings.PrinterSettings.FromPage - 1
            End If

            '印刷=============================================
            Dim snglLineWidth As Single = CSng(tvwClaim.Indent * m_dblPrintPageRatio / 2)
            Using pnLine As New Pen(Color.Black, 1)
                pnLine.DashStyle = Drawing2D.DashStyle.Dot
                objPageInfo = m_lstPrintPageInfo(m_intTreePrintPageCnt)
                For Each objNode In objPageInfo.NodeList
                    nodeTarget = objNode.Node
                    Dim rtfPrintPage As RectangleF = GetPrintNodeArea(e, objPageInfo, nodeTarget, intMargin, fntPrint)

                    '表示位置への接続線
                    Dim dblNodeL As Single = rtfPrintPage.Left
                    Dim dblSousenX As Single = dblNodeL - snglLineWidth
                    Dim dblCenterY As Single = rtfPrintPage.Top + rtfPrintPage.Height / 2
                    grp.DrawLine(pnLine, dblSousenX, dblCenterY, dblNodeL, dblCenterY)
                    Dim dblCenterYTemp As Single

                    ' A root node gets a vertical line up to the previous root's centre if that
                    ' root is on this page. Otherwise the line runs to the top of the print area.
                    ' When the next root falls on a later page, a line also runs down to the
                    ' bottom margin.
                    If nodeTarget.Level = 0 Then
                        objNode = m_lstClaimNode.Where(Function(x) x.Node.Level = 0 AndAlso x.Node.Bounds.Y < nodeTarget.Bounds.Y).OrderByDescending(Function(x) x.Node.Bounds.Y).FirstOrDefault()
                        If objNode IsNot Nothing Then
                            If objPageInfo.NodeList.Contains(objNode) Then
                                Dim rtfPre As RectangleF = GetPrintNodeArea(e, objPageInfo, objNode.Node, intMargin, fntTitle)
                                dblCenterYTemp = rtfPre.Top + rtfPre.Height / 2
                            Else
                                dblCenterYTemp = rctMargin.Top + intMargin
                            End If
                            grp.DrawLine(pnLine, dblSousenX, dblCenterYTemp, dblSousenX, dblCenterY)
                        End If

                        objNode = m_lstClaimNode.Where(Function(x) x.Node.Level = 0 AndAlso x.Node.Bounds.Y > nodeTarget.Bounds.Y).OrderBy(Function(x) x.Node.Bounds.Y).FirstOrDefault()
                        If objNode IsNot Nothing AndAlso Not objPageInfo.NodeList.Contains(objNode) Then
                            dblCenterYTemp = rctMargin.Bottom
                            grp.DrawLine(pnLine, dblSousenX, dblCenterYTemp, dblSousenX, dblCenterY)
                        End If
                    Else
                        ' A child node is joined to its parent's bottom edge when the parent is on
                        ' this page. Otherwise the line starts at the top of the print area,
                        ' continuing the branch from the previous page.
                        objNode = objPageInfo.NodeList.Find(Function(x) x.Node Is nodeTarget.Parent)
                        If objNode Is Nothing Then
                            dblCenterYTemp = rctMargin.Top + intMargin
                        Else
                            Dim rtfParent As RectangleF = GetPrintNodeArea(e, objPageInfo, objNode.Node, intMargin, fntTitle)
                            dblCenterYTemp = rtfParent.Bottom
                        End If
                        grp.DrawLine(pnLine, dblSousenX, dblCenterYTemp, dblSousenX, dblCenterY)
                    End If

                    ' Children that fall on another page are marked by a line from this node down
                    ' to the bottom margin. The line sits one full indent further right, at the
                    ' children's connector position.
                    If nodeTarget.Nodes.Cast(Of Object)().Where(Function(x) Not objPageInfo.NodeList.Exists(Function(y) y.Node Is x)).Count() > 0 Then
                        dblSousenX += snglLineWidth * 2
                        dblCenterYTemp = rctMargin.Bottom
                        grp.DrawLine(pnLine, dblSousenX, dblCenterYTemp, dblSousenX, dblCenterY)
                    End If

                    '請求項番の表示
                    Using backBrush As New SolidBrush(nodeTarget.BackColor)
                        ' The background is filled one unit taller than the node area so
                        ' neighbouring rows leave no gap.
                        grp.FillRectangle(backBrush, New RectangleF(rtfPrintPage.X, rtfPrintPage.Y, rtfPrintPage.Width, rtfPrintPage.Height + 1))
                    End Using

                    '文字の表示
                    Using foreBrush As New SolidBrush(nodeTarget.ForeColor)
                        grp.DrawString(nodeTarget.Text, fntPrint, foreBrush, rtfPrintPage.Left, rtfPrintPage.Top + 1)
                    End Using
                Next
            End Using

            ' Header: the page number and total are right-aligned on the first row, the output
            ' date on the second, and the Word document's file name at the left on the third.
            Dim strPage As String = clsUtil_CW.GetStringFormat("（{0} / {1}）", (m_intTreePrintPageCnt + 1).ToString, m_lstPrintPageInfo.Count.ToString)
            Dim szString As SizeF = grp.MeasureString(strPage, tvwClaim.Font, New SizeF(rctMargin.Width, rctMargin.Height))
            grp.DrawString(strPage, tvwClaim.Font, Brushes.Black, rctMargin.Right - szString.Width, rctMargin.Top)
            Dim strDate As String = "输出日：" & Today.ToString("yyyy/MM/dd")
            szString = grp.MeasureString(strDate, tvwClaim.Font, New SizeF(rctMargin.Width, rctMargin.Height))
            grp.DrawString(strDate, tvwClaim.Font, Brushes.Black, rctMargin.Right - szString.Width, rctMargin.Top + intFontHeight)
            grp.DrawString("文件名：" & Path.GetFileName(m_oWin.Document.Name), tvwClaim.Font, Brushes.Black, rctMargin.Left, rctMargin.Top + intFontHeight * 2)

            m_intTreePrintPageCnt += 1
            ' Printing stops after the last laid-out page, or in page-range mode once the counter
            ' reaches ToPage. For 5 pages and a range of 2 to 3, the counter starts at 1, becomes
            ' 2 after the first sheet and 3 after the second, so printing stops.
            e.HasMorePages = Not (m_intTreePrintPageCnt >= m_lstPrintPageInfo.Count OrElse (e.PageSettings.PrinterSettings.PrintRange = PrintRange.SomePages AndAlso m_intTreePrintPageCnt >= e.PageSettings.PrinterSettings.ToPage))

        Catch ex As Exception
            Call clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.pdcTree_PrintPage", ex)
        End Try
    End Sub

    Private Sub pdcTree_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles pdcTree.EndPrint
        Try
            Call SetTreePrintInit()
            ' The range is reset to all pages so a later print that does not choose a range prints
            ' the whole tree.
            pdcTree.PrinterSettings.PrintRange = PrintRange.AllPages
        Catch ex As Exception
            Call clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.pdcTree_EndPrint", ex)
        End Try

    End Sub
#End Region

    Private Sub dgvMsg_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvMsg.CurrentCellDirtyStateChanged
        Try
            ' Checkbox edits are committed as soon as the box is clicked, rather than when the
            ' cell loses focus. The new checked value is then in the cell immediately.
            If dgvMsg.IsCurrentCellDirty AndAlso TypeOf (dgvMsg.Columns.Item(dgvMsg.CurrentCell.ColumnIndex)) Is DataGridViewCheckBoxColumn Then
                dgvMsg.CommitEdit(DataGridViewDataErrorContexts.Commit)
            End If
        Catch ex As Exception
            Call clsPatStory_Msg_CW.ShowErr(Me, "dgvMsg_CurrentCellDirtyStateChanged", ex)
        End Try
    End Sub
End Class

Imports Microsoft.Office.Interop

Partial Public Class dlgCheckClaim_CW
    Inherits System.Windows.Forms.Form

#Region "初期設定・タブの設定"
    ''' <summary>
    ''' 画面の初期設定（ツールチップ、ツリーの色、並べ替え・項目の選択肢、保存された設定）
    ''' </summary>
    Private Sub SetInit()
        tip.SetToolTip(cmdRefresh, TIP_REFRESH)
        tip.SetToolTip(cmdSetUp, TIP_SETUP)
        tip.SetToolTip(cmdShowWordOnDoc, TIP_SHOW_WORD_ON_DOC)

        ' Three background/foreground pairs are kept in m_lstNodeColor and handed to every
        ' ClaimNode built in AddClaimNode.
        m_lstNodeColor.Clear()
        m_lstNodeColor.Add(New NodeColor(Color.White, Color.Black))
        m_lstNodeColor.Add(New NodeColor(Color.LightCyan, Color.Black))
        m_lstNodeColor.Add(New NodeColor(Color.LightGoldenrodYellow, Color.Black))

        ' Each combo is bound to a two-column table: CBO_ID_KEY holds the value the code reads
        ' back through SelectedValue, and CBO_TEXT_KEY holds the text shown. The word list offers
        ' four sort orders, while the fluctuation list below offers only Word and Reverse.
        Dim dtSort As New DataTable
        dtSort.Columns.Add(CBO_ID_KEY, GetType(clsPatStory2BL_CW.SORT_TYPE))
        dtSort.Columns.Add(CBO_TEXT_KEY, GetType(String))
        dtSort.Rows.Add(clsPatStory2BL_CW.SORT_TYPE.Count, DISP_SORT_COUNT)
        dtSort.Rows.Add(clsPatStory2BL_CW.SORT_TYPE.Word, DISP_SORT_WORD)
        dtSort.Rows.Add(clsPatStory2BL_CW.SORT_TYPE.Reverse, DISP_SORT_WORD_REVERSE)
        dtSort.Rows.Add(clsPatStory2BL_CW.SORT_TYPE.Length, DISP_SORT_LENGTH)
        SetCombo(cboSort_Words, dtSort)
        Dim dtSortFluct As New DataTable
        dtSortFluct.Columns.Add(CBO_ID_KEY, GetType(clsPatStory2BL_CW.SORT_TYPE))
        dtSortFluct.Columns.Add(CBO_TEXT_KEY, GetType(String))
        dtSortFluct.Rows.Add(clsPatStory2BL_CW.SORT_TYPE.Word, DISP_SORT_WORD2)
        dtSortFluct.Rows.Add(clsPatStory2BL_CW.SORT_TYPE.Reverse, DISP_SORT_WORD_REVERSE)
        SetCombo(cboSort_Fluctuation, dtSortFluct)

        '語句チェックの対象項目（GET_EXAMPLE の項目）
        Dim dtForm As New DataTable
        dtForm.Columns.Add(CBO_ID_KEY, GetType(String))
        dtForm.Columns.Add(CBO_TEXT_KEY, GetType(String))
        ' The "all items" entry is added first, so SetCombo's SelectedIndex = 0 makes it the
        ' default choice.
        dtForm.Rows.Add(KEY_FORM_ITEM_ALL, DISP_FORM_ITEM_ALL)
        m_lstCheckWordFormID.Clear()
        ' Only form rows whose GET_EXAMPLE equals the string form of True are listed. The CLAIM
        ' row is skipped, so m_lstCheckWordFormID and the combo hold only non-claim item IDs.
        For Each dr As DataRow In modPatStoryCW.m_dtFormInfo.Select("GET_EXAMPLE " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(True), False))
            Dim strID As String = "" & dr(CBO_ID_KEY)
            If strID = "CLAIM" Then Continue For
            m_lstCheckWordFormID.Add(strID)
            dtForm.Rows.Add(strID, "" & dr("SHORT_NAME"))
        Next
        SetCombo(cboForm_CheckClaimWordsEtc, dtForm)

        ' Both check boxes start from the saved user settings, read as strings and converted to
        ' Boolean.
        chkGroupCategory.Checked = clsUtil_CW.ConvStrToBln(m_htParaUser("GROUP_CLAIM_TREE_CATEGORY"))
        chkAllAboveWord.Checked = clsUtil_CW.ConvStrToBln(m_htParaUser("CHECK_ALLABOVEWORD"))
    End Sub

    Private Sub SetCombo(cbo As ComboBox, dt As DataTable)
        ' DataSource is assigned before ValueMember and DisplayMember, then the first row is
        ' selected, so every combo set up here starts on its first entry.
        cbo.DataSource = dt
        cbo.ValueMember = CBO_ID_KEY
        cbo.DisplayMember = CBO_TEXT_KEY
        cbo.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' 請求項の項目（番号付きの請求項）
    ''' </summary>
    Private Function IsClaimItem(item As clsPatStory_DocCommon_CW.PSItemData) As Boolean
        ' A claim item is recognised only by having a numeric number, so items without one are not
        ' treated as claims.
        Return item.IsNumericNo
    End Function

    ''' <summary>
    ''' 権利要求樹：独立請求項を根に従属請求項を子として表示し、エラー一覧を表示する
    ''' </summary>
    Private Sub SettpgClaimTree()
        ' BeginUpdate is paired with EndUpdate in the Finally, so the tree repaints once even when
        ' an exception or the early Exit Sub leaves the Try. That early exit (no m_clmCheck)
        ' returns after the Finally and so skips SetTreeMsg.
        tvwClaim.BeginUpdate()
        Try
            tvwClaim.Nodes.Clear()
            m_lstClaimNode.Clear()
            dgvErr.Rows.Clear()
            If m_clmCheck Is Nothing Then Exit Sub

            If m_blnShowTree Then
                Dim lstRoot As List(Of clsPatStory2BL_CW.ClaimDependInfo) =
                    (From c In m_clmCheck.ClaimDependInfoList Where m_clmCheck.GetParentList(c.ClaimNo).Count = 0 Order By c.ClaimNo).ToList
                For Each cdi As clsPatStory2BL_CW.ClaimDependInfo In lstRoot
                    Dim nodes As TreeNodeCollection = tvwClaim.Nodes
                    If chkGroupCategory.Checked Then
                        '独立請求項のカテゴリでまとめる
                        Dim strCat As String = "" & cdi.Category
                        Dim tndCat As TreeNode = Nothing
                        ' The search runs over top-level nodes only, reusing a category node
                        ' already added for an earlier root. A missing category becomes an
                        ' empty-text node through the "" prefix, so all such roots share one
                        ' group.
                        For Each tnd As TreeNode In tvwClaim.Nodes
                            If tnd.Text = strCat Then tndCat = tnd
                        Next
                        If tndCat Is Nothing Then tndCat = tvwClaim.Nodes.Add(strCat)
                        nodes = tndCat.Nodes
                    End If
                    ' Passing Nothing as the parent makes this call start a new chain of
                    ' dependency roots.
                    AddClaimNode(nodes, cdi.ClaimNo, Nothing)
                Next
                tvwClaim.ExpandAll()
            End If

            ' Errors are listed in claim-number order whether or not the tree is shown.
            For Each err As clsPatStory2BL_CW.ClaimDependErr In (From x In m_clmCheck.ErrorList Order By x.ClaimNo)
                dgvErr.Rows.Add(err.ClaimNo, err.Message, err.Word)
            Next
        Finally
            tvwClaim.EndUpdate()
        End Try
        SetTreeMsg()
    End Sub

    Private Sub AddClaimNode(nodes As TreeNodeCollection, intClaimNo As Integer, cnParent As ClaimNode)
        ' The node is added with empty text; the ClaimNode built next receives it and the error
        ' flag.
        Dim tnd As TreeNode = nodes.Add("")
        Dim lstParent As List(Of Integer) = Nothing
        If cnParent IsNot Nothing Then lstParent = cnParent.DependRootList
        ' ExistErr is given the parent's DependRootList, or Nothing for a root, together with the
        ' all-above-words option. So whether a dependent claim is flagged can depend on the chain
        ' above it.
        Dim cn As New ClaimNode(tnd, intClaimNo, m_clmCheck.ExistErr(intClaimNo, chkAllAboveWord.Checked, lstParent), m_lstNodeColor, cnParent)
        m_lstClaimNode.Add(cn)
        ' Recursion is depth-first: each child is added under this node with cn as its parent
        ' before the next sibling is processed.
        For Each intChild As Integer In m_clmCheck.GetChildList(intClaimNo)
            AddClaimNode(tnd.Nodes, intChild, cn)
        Next
    End Sub

    ''' <summary>
    ''' 権利要求樹の表示／メッセージの切替え
    ''' </summary>
    Private Sub SetTreeMsg()
        ' When there is data and the tree is shown, the label text is left as it was; it is hidden
        ' by the next lines.
        If m_blnNoClaimData Then
            lblTreeMsg.Text = TEXT_LABEL_MSG_NO_DATA
        ElseIf Not m_blnShowTree Then
            lblTreeMsg.Text = TEXT_LABEL_MSG_HIDE_TREE
        End If
        ' Example: with no claim data, blnShow is False, so the message label stays visible while
        ' the tree, the split panel, the error title and printing are all hidden or disabled. With
        ' data but the tree hidden, the split panel shows and the tree panel does not.
        Dim blnShow As Boolean = Not m_blnNoClaimData AndAlso m_clmCheck IsNot Nothing
        lblTreeMsg.Visible = Not (blnShow AndAlso m_blnShowTree)
        pnlClaimTree.Visible = blnShow AndAlso m_blnShowTree
        spcClaimPnl.Visible = blnShow
        pnlErr_Title.Visible = blnShow
        cmdPrintTree.Enabled = blnShow AndAlso m_blnShowTree
    End Sub

    ''' <summary>
    ''' 語句検査：請求項の語句と、選択された項目での出現回数
    ''' </summary>
    Private Sub SettpgCheckSpecWords()
        dgvWords.Rows.Clear()
        m_lstClaimWordChk.Clear()
        If m_clmCheck Is Nothing Then Exit Sub

        Dim strID As String = "" & cboForm_CheckClaimWordsEtc.SelectedValue
        Dim strText As String = ""
        ' For "all items", only ALLDocRng entries whose ID is SPECIFICATION are used; otherwise
        ' only the spec item whose ID matches the selection. Each range's text is joined with a
        ' line feed.
        For Each iri As clsPatStoryCW_BL.ItemRangeInfo In If(strID = KEY_FORM_ITEM_ALL, m_drg.ALLDocRng, m_drg.SpecItemRangeList)
            If iri.TextRange Is Nothing Then Continue For
            If iri.ID = If(strID = KEY_FORM_ITEM_ALL, "SPECIFICATION", strID) Then strText &= iri.TextRange.Text & vbLf
        Next

        ' Words from every claim's word list are merged and duplicates removed. m_lstClaimWordChk
        ' keeps this full list, including any empty word, even though the grid skips empty ones.
        Dim lstWord As List(Of String) = (From cw In m_clmCheck.ClaimWordsList From w In cw.WordsList Select w.Word Distinct).ToList
        m_lstClaimWordChk.AddRange(lstWord)
        For Each strWord As String In lstWord
            If strWord = "" Then Continue For
            ' The word is escaped, so it is matched literally, and the count is of non-overlapping
            ' matches. Example: "aa" in "aaa" counts 1.
            Dim intCnt As Integer = System.Text.RegularExpressions.Regex.Matches(strText, System.Text.RegularExpressions.Regex.Escape(strWord)).Count
            Dim intRow As Integer = dgvWords.Rows.Add(strWord, intCnt)
            ' A word never found in the chosen text is shown in red.
            If intCnt = 0 Then dgvWords.Rows(intRow).DefaultCellStyle.ForeColor = Color.Red
        Next
        lblWordsMsg.Visible = False
        SortWordsGrid()
    End Sub

    ''' <summary>
    ''' 基本情報検査：請求項・明細書の検査結果（禁則語など）の一覧
    ''' </summary>
    Private Sub SettpgBatchCheck()
        dgvMsg.Rows.Clear()
        Dim lstWarn As New List(Of clsPatStory_DocCommon_CW.DataCheckWarn)
        ' Claim warnings come first, then specification warnings, and either source is skipped
        ' when its data or check result is Nothing.
        If m_clm IsNot Nothing AndAlso m_clm.CheckResult IsNot Nothing Then lstWarn.AddRange(m_clm.CheckResult.WarnList)
        If m_drg.SpecificationDocData IsNot Nothing AndAlso m_drg.SpecificationDocData.CheckResult IsNot Nothing Then
            lstWarn.AddRange(m_drg.SpecificationDocData.CheckResult.WarnList)
        End If
        For Each w As clsPatStory_DocCommon_CW.DataCheckWarn In lstWarn
            If Not w.Enabled Then Continue For
            Dim strExact As String = ""
            ' Words excluded from highlighting are stored tab-joined in the last column, or as an
            ' empty string when there are none.
            If w.ExceptHilightWords IsNot Nothing Then strExact = Join(w.ExceptHilightWords, vbTab)
            dgvMsg.Rows.Add(False, w.DocID, w.ItemID, w.DocName, w.ItemName, w.Message, "" & w.Para, strExact)
        Next
    End Sub

    ''' <summary>
    ''' 再表示（文書を読み直して検査をやり直す）
    ''' </summary>
    Private Sub RefreshForm()
        ' The document ranges are rebuilt from the window, and m_clm is taken from that new object
        ' so both describe the same reading of the document.
        m_drg = New clsPatStoryCW_BL.DocRange(m_oWin, True)
        m_clm = m_drg.ClaimDocData
        SetForm(m_spg, 0, True)
    End Sub
#End Region

#Region "ツリー・一覧からの文書表示"
    Private Function GetClaimNodeByTreeNode(tnd As TreeNode) As ClaimNode
        If tnd Is Nothing Then Return Nothing
        ' Matching is by reference, so only the TreeNode instance stored when the ClaimNode was
        ' built is found.
        Return m_lstClaimNode.Find(Function(cn) cn.Node Is tnd)
    End Function

    ''' <summary>
    ''' エラー一覧の行の請求項を文書上で選択表示し、エラーの語句をハイライトする
    ''' </summary>
    Private Sub ShowWarnClaimForm(lstRow As List(Of Integer))
        If lstRow.Count = 0 Then Exit Sub
        Dim lstRange As List(Of clsPatStoryCW_BL.ClaimNoRange) = m_drg.GetClaimNoRangeList()
        If lstRange Is Nothing Then Exit Sub
        ' Highlights from an earlier call are first cleared using the recorded original colours.
        If m_dicOldHighlight.Count > 0 Then clsPatStory2BL_CW.subDelHighlight(m_dicOldHighlight)

        Dim rngFirst As Word.Range = Nothing
        For Each intRow As Integer In lstRow
            ' Prefixing "0" turns an empty claim cell into 0, which no claim range will normally
            ' match, so that row is skipped.
            Dim intClaimNo As Integer = CInt("0" & dgvErr(COL_CLAIM.Index, intRow).Value)
            Dim strWord As String = "" & dgvErr(COL_KEYWORD.Index, intRow).Value
            Dim cnr As clsPatStoryCW_BL.ClaimNoRange = lstRange.Find(Function(x) x.ClaimNo = intClaimNo)
            If cnr Is Nothing Then Continue For
            ' The shown span runs from the start of the claim title to the end of the claim text;
            ' Duplicate keeps the stored title range unchanged.
            Dim rng As Word.Range = cnr.TitleRange.Duplicate
            rng.End = cnr.TextRange.End
            If strWord <> "" Then
                fncHighlight(rng, New List(Of String)({strWord}), New List(Of String), Word.WdColorIndex.wdYellow, m_dicOldHighlight)
            End If
            ' The location scrolled to is the first listed row that has a range, not the one
            ' earliest in the document.
            If rngFirst Is Nothing Then rngFirst = cnr.TitleRange.Duplicate
        Next
        If rngFirst IsNot Nothing Then
            m_oWin.ScrollIntoView(rngFirst)
            rngFirst.Select()
        End If
    End Sub

    ''' <summary>
    ''' 範囲内の語句をハイライトする（元の色は dicOldHighlight に記録）
    ''' </summary>
    ''' <param name="rng">対象範囲</param>
    ''' <param name="lstWords">ハイライトする語句</param>
    ''' <param name="lstExcept">対象外の語句（これと重なる箇所はハイライトしない。より長い語句など）</param>
    ''' <returns>最初にハイライトした範囲。なければ Nothing</returns>
    Private Shared Function fncHighlight(rng As Word.Range, lstWords As List(Of String), lstExcept As List(Of String),
                                  color As Word.WdColorIndex, dicOldHighlight As Dictionary(Of Word.Range, Word.WdColorIndex)) As Word.Range
        Dim lstExceptRng As New List(Of Word.Range)
        For Each strEx As String In lstExcept
            ' Exclusion words that are also being highlighted are ignored, so a word never blocks
            ' itself.
            If strEx = "" OrElse lstWords.Contains(strEx) Then Continue For
            lstExceptRng.AddRange(FindAllInRange(rng, strEx))
        Next
        Dim rngFirst As Word.Range = Nothing
        ' Longer words are processed first, and each highlighted range is added to the exclusion
        ' list. Example: with "AB" and "A", "AB" is highlighted and the "A" inside it overlaps, so
        ' it is skipped.
        For Each strWord As String In (From w In lstWords Where w <> "" Order By w.Length Descending Distinct)
            For Each rngFound As Word.Range In FindAllInRange(rng, strWord)
                If lstExceptRng.Exists(Function(x) clsPatStoryCW_BL.IntersectRange(x, rngFound)) Then Continue For
                ' The original colour is recorded only the first time a given start/end span is
                ' seen, so a second highlight does not lose the colour to restore.
                If Not dicOldHighlight.Keys.Any(Function(k) k.Start = rngFound.Start AndAlso k.End = rngFound.End) Then
                    dicOldHighlight.Add(rngFound, rngFound.HighlightColorIndex)
                End If
                rngFound.HighlightColorIndex = color
                lstExceptRng.Add(rngFound)
                ' The returned range is the highlighted match with the lowest start position.
                If rngFirst Is Nothing OrElse rngFound.Start < rngFirst.Start Then rngFirst = rngFound
            Next
        Next
        Return rngFirst
    End Function

    Private Shared Function FindAllInRange(rng As Word.Range, strWord As String) As List(Of Word.Range)
        Dim lst As New List(Of Word.Range)
        ' Searching on a duplicate leaves the caller's range untouched.
        Dim rngFind As Word.Range = rng.Duplicate
        With rngFind.Find
            .Text = strWord
            .Forward = True
            .Wrap = Word.WdFindWrap.wdFindStop
            Do While .Execute()
                ' Matches starting at or beyond the end of the original range stop the loop.
                If rngFind.Start >= rng.End Then Exit Do
                lst.Add(rngFind.Duplicate)
                ' Collapsing to the end of each hit restarts the search after it, so matches never
                ' overlap and the same hit is not found twice.
                rngFind.Collapse(Word.WdCollapseDirection.wdCollapseEnd)
            Loop
        End With
        Return lst
    End Function

    ''' <summary>
    ''' 文書全体で、完全一致の語句（黄）と、それを含む語句（水色）をハイライトする
    ''' </summary>
    Private Function fncHighlight_Multi(lstExact As List(Of String), lstMatch As List(Of String)) As Word.Range
        If m_dicOldHighlight.Count > 0 Then clsPatStory2BL_CW.subDelHighlight(m_dicOldHighlight)
        Dim rngDoc As Word.Range = m_oWin.Document.Content
        ' Both highlight passes are wrapped in one custom undo record, and the Finally closes it
        ' even if a pass throws.
        Dim ur As Word.UndoRecord = Globals.ThisAddIn_CW.Application.UndoRecord
        ur.StartCustomRecord("ShowWordLocation_Hilight")
        Try
            ' Containing words are coloured first; exact words are then passed those same words as
            ' exclusions, so an exact word lying inside a containing word's match stays turquoise.
            Dim rngMatch As Word.Range = fncHighlight(rngDoc, lstMatch, New List(Of String), Word.WdColorIndex.wdTurquoise, m_dicOldHighlight)
            Dim rngExact As Word.Range = fncHighlight(rngDoc, lstExact, lstMatch, Word.WdColorIndex.wdYellow, m_dicOldHighlight)
            ' An exact-word match is preferred as the result; the containing-word match is
            ' returned only when no exact word was highlighted.
            If rngExact IsNot Nothing Then Return rngExact
            Return rngMatch
        Finally
            ur.EndCustomRecord()
        End Try
    End Function
#End Region

End Class

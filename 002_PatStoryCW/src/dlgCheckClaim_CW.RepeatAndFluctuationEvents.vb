' Event handlers for a dialog's grids and filter controls. The message grid and the repeat grid
' (sign and name pairs) open document views through ShowWornDoc and ShowDoc_Rep, and the repeat
' grid also pushes sign-name pairs through m_rbn.subRefDocToSign. The fluctuation grid rebuilds
' through SetdgvFluctuation and keeps its own cell highlighting. State is shared between handlers:
' m_src records the column of the last repeat-grid sort and is read by the Sorted colouring, the
' context menu caption and the same-value selection, while m_lstSelectedCell and m_cel carry
' fluctuation-grid marks from SelectionChanged to painting. Most handlers do nothing until
' m_blnLoaded is true, and exceptions inside Try blocks go to clsPatStory_Msg_CW.ShowErr, tagged
' with the handler name.
Partial Public Class dlgCheckClaim_CW
    Inherits System.Windows.Forms.Form

    'dgvRepeat
    'validating 

    '再重複検出改善（2015年10月）
    'dgvFluctuation
    '一度セルが選択されたら、選択が解除されても色を残す（widnowsの動作を模した表示

    Private Sub dgvMsg_CellMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvMsg.CellMouseDoubleClick
        Try
            If Not m_blnLoaded Then Exit Sub
            ' The row index goes through unchecked, so a header double-click passes -1 and
            ' ShowWornDoc has to deal with it; the mouse-down handler below filters that index
            ' out.
            ShowWornDoc(e.RowIndex)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dgvMsg_CellMouseDoubleClick", ex)
        End Try
    End Sub
    ''' <summary>
    ''' On a right-click the grid's whole selection is replaced by just the message cell of the
    ''' clicked row. Left clicks keep the grid's default selection behaviour.
    ''' </summary>
    Private Sub dgvMsg_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvMsg.CellMouseDown
        Try

            ' Header cells report RowIndex -1, and Rows(-1) would throw, so they are ignored.
            If e.RowIndex < 0 Then Exit Sub
            If Not m_blnLoaded Then Exit Sub

            If e.Button = Windows.Forms.MouseButtons.Right Then
                dgvMsg.ClearSelection()
                dgvMsg.Rows(e.RowIndex).Cells(Me.COL_MSG.Index).Selected = True
            End If

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dgvMsg_CellMouseDown", ex)
        End Try
    End Sub
    Private Sub cmdPasteSignNameOnDoc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPasteSignNameOnDoc.Click
        If Not m_blnLoaded Then Exit Sub

        ' Each row of dgvRepeat contributes one pair, with the sign as key and the name as value.
        ' The whole list is passed on in a single call.
        Dim lst As New List(Of KeyValuePair(Of String, String))
        'sign, name
        With dgvRepeat
            Dim i As Integer
            For i = 0 To .Rows.Count - 1
                Dim row As DataGridViewRow
                row = .Rows(i)

                Dim delSignRep As String
                Dim delNameRep As String

                delSignRep = CStr(row.Cells(Me.COL_SIGN_REP.Index).Value)
                delNameRep = CStr(row.Cells(Me.COL_NAME_REP.Index).Value)

                ' Len returns 0 for Nothing, so rows where either cell is null or empty are
                ' skipped. Duplicate rows are kept: two rows with sign "10" and name "gear" add
                ' the same pair twice.
                If Len(delSignRep) > 0 AndAlso Len(delNameRep) > 0 Then _
                                lst.Add(New KeyValuePair(Of String, String)(delSignRep, delNameRep))
            Next
        End With
        ' The call is skipped when no row qualified, so an empty list is never passed on.
        If lst.Count > 0 Then m_rbn.subRefDocToSign(lst)
    End Sub

    Private Sub cmdShowDoc_Rep_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdShowDoc_Rep.MouseClick
        Try
            If Not m_blnLoaded Then Exit Sub

            ' The menu opens at the screen position of the mouse pointer rather than at the
            ' button.
            cmnRep.Show(Cursor.Position)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.cmdShowDoc_Rep_MouseClick", ex)
        End Try
    End Sub

    Private Sub cmnRep_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmnRep.Opening
        Try
            ' Cancelling here stops the menu from opening with no rows to act on. This check comes
            ' before the m_blnLoaded test, so it applies even before loading, when the caption
            ' below is not updated.
            If dgvRepeat.SelectedRows.Count = 0 Then e.Cancel = True : Exit Sub
            If Not m_blnLoaded Then Exit Sub

            Dim strSignName As String
            ' m_src is set by dgvRepeat_SortCompare, so the caption names whichever column, sign
            ' or name, was sorted last.
            If m_src = SORTED_REPEAT_COL.Sign Then strSignName = "符号" Else strSignName = "名称"

            ' The caption format is kept in the item's Tag, so each opening rebuilds the text from
            ' the same template instead of formatting an already formatted caption.
            cmiShowSameAsSelected.Text = _
                        clsUtil_CW.GetStringFormat(cmiShowSameAsSelected.Tag, strSignName)

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.cmnRep_Opening", ex)
        End Try
    End Sub

    Private Sub cmiShowSelectedSignName_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmiShowSelectedSignName.Click
        Try
            If Not m_blnLoaded Then Exit Sub

            ' Every selected row is passed as one array, in the order the grid lists them in
            ' SelectedRows.
            ShowDoc_Rep((From row As DataGridViewRow In dgvRepeat.SelectedRows).ToArray)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.cmiShowSelectedSignName_Click", ex)
        End Try
    End Sub
    ''' <summary>
    ''' The same-value search uses the column that m_src names, so the menu item's meaning follows
    ''' the last sort.
    ''' </summary>
    Private Sub cmiShowSameAsSelected_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmiShowSameAsSelected.Click
        Try
            If Not m_blnLoaded Then Exit Sub

            Dim lstVal As New List(Of String)
            Dim intCol As Integer

            If m_src = SORTED_REPEAT_COL.Sign Then
                intCol = Me.COL_SIGN_REP.Index
            Else
                intCol = Me.COL_NAME_REP.Index
            End If

            Dim val As String
            ' Duplicates are removed so each distinct value is searched once. For example, three
            ' selected rows with signs "10", "10" and "12" give the list {"10", "12"}.
            For Each row As DataGridViewRow In dgvRepeat.SelectedRows
                val = CStr(row.Cells(intCol).Value)
                If Not lstVal.Contains(val) Then _
                        lstVal.Add(val)
            Next

            ' Unselected rows are included as well: with {"10", "12"}, every row in the grid whose
            ' sign is 10 or 12 is shown, in the grid's current display order.
            Dim lstRow As DataGridViewRow() =
                (From row As DataGridViewRow In dgvRepeat.Rows
                Where lstVal.Contains(CStr(row.Cells(intCol).Value))).ToArray
            ShowDoc_Rep(lstRow)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.cmiShowSameAsSelected_Click", ex)
        End Try
    End Sub

    Private Sub dgvRepeat_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvRepeat.CellDoubleClick
        Try
            If e.RowIndex < 0 Then Exit Sub
            If Not m_blnLoaded Then Exit Sub

            ' When several rows are selected, the double-click acts on the whole selection.
            ' Otherwise only the clicked row is shown, through the single-row overload of
            ' ShowDoc_Rep.
            If dgvRepeat.SelectedRows.Count > 1 Then
                ShowDoc_Rep( _
                        (From row As DataGridViewRow In dgvRepeat.SelectedRows).ToArray)
            Else
                ShowDoc_Rep(dgvRepeat.Rows(e.RowIndex))
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.dgvRepeat_CellDoubleClick", ex)
        End Try
    End Sub

    Private Sub dgvRepeat_CellMouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvRepeat.CellMouseDown

        Try
            If e.RowIndex < 0 Then Exit Sub
            If Not m_blnLoaded Then Exit Sub
            Dim dgv As DataGridView = DirectCast(sender, DataGridView)

            ' A right-click on a row that is already selected leaves a multi-row selection intact,
            ' so later actions on SelectedRows, such as the context menu items, cover the whole
            ' group. A right-click on an unselected row makes it the only selection.
            If e.Button = Windows.Forms.MouseButtons.Right Then
                Dim row As DataGridViewRow = dgv.Rows(e.RowIndex)

                If Not row.Selected Then
                    dgv.ClearSelection()
                    row.Selected = True
                End If
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.dgv_CellMouseDown", ex)
        End Try
    End Sub


    Private Sub dgvRepeat_SortCompare(ByVal sender As Object, ByVal e As DataGridViewSortCompareEventArgs) Handles dgvRepeat.SortCompare
        Try
            'Named name-sign pair (samename list), sign-name pair
            Dim dgv As DataGridView = DirectCast(sender, DataGridView)

            '最初にクリックされたらsort対象の今のカラムは名称かsignか判定する
            If dgv.Equals(dgvRepeat) Then
                ' Any sorted column other than the name column is recorded as Sign. m_src is
                ' written on every comparison, and dgvRepeat_Sorted reads it after the sort has
                ' finished.
                Select Case e.Column.Name
                    Case Me.COL_NAME_REP.Name
                        m_src = SORTED_REPEAT_COL.Name
                    Case Else 'sign
                        m_src = SORTED_REPEAT_COL.Sign
                End Select
            End If


            ' intRes holds the name order of the two rows. It is the main key when sorting by name
            ' and the tie-breaker when sorting by sign.
            Dim intRes As Integer = 0

            'name-sign pair, samename-list pair
            Dim strName1 As String = Nothing
            Dim strName2 As String = Nothing
            If dgv.Equals(dgvRepeat) Then

                strName1 = CStr(dgvRepeat.Rows(e.RowIndex1).Cells(Me.COL_NAME_REP.Name).Value)
                strName2 = CStr(dgvRepeat.Rows(e.RowIndex2).Cells(Me.COL_NAME_REP.Name).Value)

                ' Visual Basic string comparison treats Nothing as an empty string, so rows with a
                ' blank name sort before any named row.
                If strName1 > strName2 Then
                    intRes = 1
                ElseIf strName1 < strName2 Then
                    intRes = -1
                End If
            End If

            ' Signs are compared through SignNumSortKey rather than as plain strings. Equal keys
            ' fall back to the name order: rows (sign "3", name "B") and (sign "3", name "A")
            ' compare equal on sign, intRes is 1, and the B row sorts after the A row.
            If dgv.Equals(dgvRepeat) AndAlso e.Column.Index = COL_SIGN_REP.Index Then
                ' Prefixing "" turns a Nothing cell value into an empty string, so the key
                ' constructor always receives a string.
                Dim tmpA As New clsPatStory_Common_CW_BL.SignNumSortKey("" & e.CellValue1)
                Dim tmpB As New clsPatStory_Common_CW_BL.SignNumSortKey("" & e.CellValue2)
                Dim res As Integer = tmpA.CompareTo(tmpB)
                If res = 0 AndAlso dgv.Equals(dgvRepeat) Then _
                        res = intRes
                e.SortResult = res
                e.Handled = True
            ElseIf dgv.Equals(dgvRepeat) AndAlso e.Column.Index = COL_NAME_REP.Index Then
                Dim res As Integer = intRes
                If res = 0 Then
                    Dim tmpA As New clsPatStory_Common_CW_BL.SignNumSortKey("" & dgvRepeat.Rows(e.RowIndex1).Cells(Me.COL_SIGN_REP.Name).Value)
                    Dim tmpB As New clsPatStory_Common_CW_BL.SignNumSortKey("" & dgvRepeat.Rows(e.RowIndex2).Cells(Me.COL_SIGN_REP.Name).Value)
                    res = tmpA.CompareTo(tmpB)
                End If
                e.SortResult = res
                e.Handled = True
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.dgv_SortCompare", ex)
        End Try
    End Sub

    Private Sub dgvRepeat_Sorted(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvRepeat.Sorted
        Try
            Dim blnHasSame As Boolean = False
            Dim c As Color
            Dim cntSame As Integer = 0
            Dim c_ok As String

            ' The colour and the compared column follow the last sorted column: green-yellow for
            ' names, yellow for signs.
            Select Case m_src
                Case SORTED_REPEAT_COL.Name
                    c = Color.GreenYellow
                    c_ok = COL_NAME_REP.Name
                Case Else
                    c = Color.Yellow
                    c_ok = COL_SIGN_REP.Name
            End Select


            Dim rowA As DataGridViewRow
            Dim rowB As DataGridViewRow
            Dim i As Integer
            ' Every row is reset first, so colouring from an earlier sort on the other column does
            ' not remain.
            For i = 0 To dgvRepeat.Rows.Count - 1
                rowA = dgvRepeat.Rows(i)
                rowA.DefaultCellStyle.BackColor = SystemColors.Window
            Next

            ' Equal values are adjacent only because the grid has just been sorted on this column,
            ' so comparing each row with the next one finds every run. For values A, A, B, C, C,
            ' C, rows 0–1 and 3–5 are coloured and row 2 stays white.
            For i = 0 To dgvRepeat.Rows.Count - 2
                rowA = dgvRepeat.Rows(i)
                rowB = dgvRepeat.Rows(i + 1)
                ' A null cell and an empty cell both become "", so they count as equal and are
                ' grouped together.
                If ("" & rowA.Cells(c_ok).Value) = ("" & rowB.Cells(c_ok).Value) Then
                    ' blnHasSame records that rowA is already part of a run, so the first row of a
                    ' run is painted once and cntSame rises once per run.
                    If Not blnHasSame Then
                        cntSame += 1
                        rowA.DefaultCellStyle.BackColor = c
                    End If
                    rowB.DefaultCellStyle.BackColor = c
                    blnHasSame = True
                Else
                    blnHasSame = False
                End If
            Next
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.dgvRepeat_Sorted", ex)
        End Try
    End Sub

    Private Sub dgvRepeat_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles dgvRepeat.CellValidating
        If Not m_blnLoaded Then Exit Sub

        ' Row and cell are looked up before the Try block, so a failure there is not reported
        ' through ShowErr.
        Dim intRow As Integer = e.RowIndex
        Dim intCol As Integer = e.ColumnIndex
        Dim row As DataGridViewRow = dgvRepeat.Rows(intRow)
        Dim cel As DataGridViewCell = dgvRepeat(intCol, intRow)

        ' intSt tags the error message with a stage: 1 before the column is checked, 2 after it,
        ' and after that the value returned by fncRefWord_Back.
        Dim intSt As Integer = 1
        Try
            If row.IsNewRow Then Exit Sub

            Dim strNewName As String = Nothing
            Dim strSign As String = Nothing
            Dim strFrmName As String
            Dim strFrmSign As String
            ' Only edits to the name column are processed; edits to any other column leave the
            ' handler at once.
            Select Case intCol
                Case Me.COL_NAME_REP.Index
                    strFrmName = "" & cel.Value
                    strFrmSign = "" & row.Cells(Me.COL_SIGN_REP.Index).Value
                    ' The typed text is trimmed before it is compared, so adding only surrounding
                    ' spaces is not treated as a change.
                    strNewName = Trim("" & e.FormattedValue)
                    strSign = strFrmSign

                Case Else
                    Exit Sub
            End Select
            intSt = 2
            '信号名名称は編集してでも何もしない場合
            If (strFrmName <> "" AndAlso strNewName = "") OrElse _
                (strNewName = "" AndAlso strFrmSign <> "" AndAlso strSign = "") Then
                ' Clearing an existing name is undone with CancelEdit rather than applied, which
                ' puts the previous value back in the cell.
                dgvRepeat.CancelEdit()
                Exit Sub
            End If
            '検証済
            If strFrmName <> "" AndAlso strNewName <> strFrmName Then
                Dim tNew As New KeyValuePair(Of String, String)(strFrmSign, strFrmName)
                Dim tOld As New KeyValuePair(Of String, String)(strSign, strNewName)
                intSt = fncRefWord_Back(tNew, tOld)
                ' The flag is set whatever fncRefWord_Back returned.
                m_blnWordChange = True

                ' The notice is parented to the Word window found from m_oWin and keyed
                ' "CHECK_SIGNNAME_MSG". It tells the user to press the redisplay button so that
                ' checking restarts with the edited name.
                If intSt < 100 Then
                    Dim win As New clsPatStoryCW_BL.WordWindow(WordHanleUtility.GetHandleByWordWindow(m_oWin))
                    clsPatStory_Common_CW_BL.ShowRejectableMsg(win, "CHECK_SIGNNAME_MSG", clsPatStory_Msg_CW.MSG_TYPE.INF, _
                                                                      "确认", _
                    "编辑完附图标记的名称后，按重新显示按钮，通过编辑后的名称开始进行检查。")
                End If
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.dgvRepeat_CellValidating(" & intSt.ToString & ")", ex)
        End Try
    End Sub
    Private Sub dgvRepeat_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dgvRepeat.DataError
        ' Because this handler exists, the grid's default data-error dialog is not shown. Cancel
        ' is cleared here and ThrowException is left as it is.
        e.Cancel = False
    End Sub


    Private Sub dgvFluctuation_CellMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvFluctuation.CellMouseDoubleClick
        Try
            If Not m_blnLoaded Then Exit Sub

            Dim c As New Collections.Generic.List(Of Integer)
            Dim i As Integer

            ' A non-empty selection wins over the clicked cell, so double-clicking one row of a
            ' multi-row selection shows every selected row. Each index is read through the row's
            ' first cell.
            If dgvFluctuation.SelectedRows.Count > 0 Then
                For i = 0 To dgvFluctuation.SelectedRows.Count - 1
                    c.Add(dgvFluctuation.SelectedRows(i).Cells(0).RowIndex)
                Next
            ElseIf e.RowIndex >= 0 Then
                c.Add(e.RowIndex)
            End If

            ' The column index is passed as well. After a header double-click with nothing
            ' selected, the list is empty and the index can be -1.
            ShowFluctuationLocation(c, e.ColumnIndex, True)

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.dgvFluctuation_CellMouseDoubleClick", ex)
        End Try
    End Sub
    Private Sub dgvFluctuation_CellPainting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dgvFluctuation.CellPainting
        Try
            ' The header row is left to default painting. Only the word and similar-word columns
            ' get custom painting, and every other column is painted by the grid.
            If e.RowIndex < 0 Then Exit Sub

            Select Case e.ColumnIndex
                Case COL_WORD.Index
                    PaintWordCell(e)
                Case COL_SIMILAR_WORD.Index
                    PaintSimilarWordCell(e)
            End Select
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.dgvFluctuation_CellPainting", ex)
        End Try
    End Sub


    Private Sub dgvFluctuation_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvFluctuation.SelectionChanged
        Try
            If Not m_blnLoaded Then Exit Sub

            '検出語・類似語列（word,similar word)を選択したら、
            'ほかの行の検出語の部分が含まれるセルともまとめを作る

            Dim c As New Collections.Generic.List(Of DataGridViewCell)

            '1)Keep under selected SimilarWord cell as selected in this method
            'only deselect SimilarWord cell 
            c.AddRange(m_lstSelectedCell)
            ' The loop runs over the copy c because removing items from m_lstSelectedCell while
            ' enumerating it would throw. Cells in the similar-word column stay marked; every
            ' other marked cell is dropped and invalidated so the grid repaints it unmarked.
            For Each cel In c
                Select Case cel.ColumnIndex
                    Case COL_SIMILAR_WORD.Index
                    Case Else
                        dgvFluctuation.InvalidateCell(cel)
                        m_lstSelectedCell.Remove(cel)
                End Select
            Next

            '2)遍历under selected Word Column Cells
            'extrcact values of under selected Word Column Cells 
            If dgvFluctuation.SelectedRows.Count = 0 Then Exit Sub

            ' Despite the comments above, both the grouping and the marking use the base-word
            ' column.
            Dim intCol As Integer = COL_BASE_WORD.Index

            ' m_cel is replaced on each selection change with the distinct base words of the
            ' selected rows.
            m_cel = New List(Of String)
            For Each row As DataGridViewRow In dgvFluctuation.SelectedRows

                Dim cel As DataGridViewCell = row.Cells(intCol)
                If Not m_cel.Contains(CStr(cel.Value)) Then _
                            m_cel.Add(CStr(cel.Value))
            Next

            '3)Extract same values of SimilarWord columns cells except values of  2)'s cells
            'and these SimilarWord columns cells to under selected 
            For Each strWord As String In m_cel

                ' Every row with the same base word is found, selected or not, so selecting one
                ' row whose base word is "gear" marks the base-word cell of every "gear" row in
                ' the grid.
                Dim lstRow As List(Of DataGridViewRow) =
                    (From row As DataGridViewRow In dgvFluctuation.Rows
                     Where CStr(row.Cells(intCol).Value) = strWord).ToList

                Dim cel As DataGridViewCell
                For Each row As DataGridViewRow In lstRow
                    cel = row.Cells(intCol)
                    ' The cells removed in step 1 are added back here when they are still in the
                    ' group, so base-word marks always match the current selection. Invalidating
                    ' each cell makes the grid repaint it through CellPainting.
                    m_lstSelectedCell.Add(cel)
                    dgvFluctuation.InvalidateCell(cel)
                Next
            Next

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.dgvFluctuation_SelectionChanged", ex)
        End Try
    End Sub
    Private Sub chkFluctuation_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUnmatchPart.CheckedChanged, chkIgnoreUnmatchSymbol.CheckedChanged, chkShowWordLengthDiff.CheckedChanged, chkOnlyHilight.CheckedChanged
        Try
            If m_blnLoaded Then
                Dim chk As CheckBox = DirectCast(sender, CheckBox)
                ' Turning on the unmatched-part filter first clears the diff-search options
                ' through UncheckDiffSearchItems. Unchecking the box skips that step.
                If chk.Equals(Me.chkUnmatchPart) Then
                    If chk.Checked Then
                        UncheckDiffSearchItems()
                    End If
                End If
                ' Enabled states are refreshed before the grid is rebuilt, so SetdgvFluctuation
                ' runs with the controls already in their new state.
                SetLengthDiffCtrlEnabled()
                SetUnmatchPartCtrlEnabled()
                SetdgvFluctuation()
            End If

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckSpecWord.chkFluctuation_CheckedChanged", ex)
        End Try
    End Sub
    Private Sub numFilter_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles numFilterLengthDiff.ValueChanged, numFilterMinLength.ValueChanged, numFilterMaxUnmatch.ValueChanged
        Try
            If m_blnLoaded Then
                ' ValueChanged fires on every spin step, so each step rebuilds the grid.
                SetdgvFluctuation()
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckSpecWord.numFilter_ValueChanged", ex)
        End Try
    End Sub
    Private Sub cboSort_Fluctuation_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSort_Fluctuation.SelectedIndexChanged
        Try
            If m_blnLoaded Then
                SetdgvFluctuation()
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckSpecWord.cboSort_Fluctuation_SelectedIndexChanged", ex)
        End Try
    End Sub

    Private Sub rdoUnmatchPart_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoUnmatchLast.CheckedChanged, rdoUnmatchFirst.CheckedChanged, rdoUnmatchMiddle.CheckedChanged
        Try
            If m_blnLoaded Then
                ' Switching between radio buttons raises CheckedChanged for both the button turned
                ' off and the button turned on, so the grid can rebuild twice per switch. Nothing
                ' happens while the unmatched-part filter is off.
                If chkUnmatchPart.Checked Then SetdgvFluctuation()
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckSpecWord.rdoUnmatchPart_CheckedChanged", ex)
        End Try
    End Sub

    Private Sub cmdExportListCSV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdExportListCSV.Click
        Try
            If Not m_blnLoaded Then Exit Sub
            ' The export runs only after loading has finished, which matches the guard used by the
            ' other handlers.
            ExportListCSV()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckSpecWord.cmdExportListCSV_Click", ex)
        End Try
    End Sub

End Class

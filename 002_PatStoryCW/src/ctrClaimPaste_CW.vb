' Shows a Word task pane listing independent claim numbers with check boxes and, on execute,
' copies the text of claim 1 in front of each checked claim. The constructor stores the window,
' the claim range data and the claim numbers, then SetInit builds the pane, fills the grid and
' hooks the document's Shutdown event. The execute button runs CheckData to collect the checked
' numbers and ChangeClaim to paste into them. CloseCtrl unhooks Shutdown and removes the pane; it
' runs from the close button, from document shutdown and after every ChangeClaim, even one that
' fails.
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports Microsoft.VisualStudio.Tools.Applications.Runtime
Imports Microsoft.Office.Tools.Word
Imports Microsoft.Office.Tools
Imports Microsoft.Office.Tools.Word.Extensions

Public Class ctrClaimPaste_CW
    Private m_oWin As Word.Window = Nothing
    Private m_cp As CustomTaskPane = Nothing
    ''' <summary>
    ''' Supplies ClaimNoRangeList, whose entries pair a claim number with its text range in the
    ''' document.
    ''' </summary>
    Private m_drg As clsPatStoryCW_BL.DocRange = Nothing
    Private m_lstClaimNo As List(Of Integer)
    ''' <summary>
    ''' Kept only so CloseCtrl can detach the Shutdown handler it added.
    ''' </summary>
    Private m_doc As Microsoft.Office.Tools.Word.Document = Nothing

    Public Sub New(ByVal oWin As Word.Window, ByVal drg As clsPatStoryCW_BL.DocRange, ByVal lstClaimNo As List(Of Integer))
        InitializeComponent()
        m_oWin = oWin
        m_drg = drg
        m_lstClaimNo = lstClaimNo

        Me.SetInit()
    End Sub

    Private Sub SetInit()
        Try
            Me.Visible = False
            ' The pane is bound to m_oWin, so it appears only in that document window.
            m_cp = Globals.ThisAddIn_CW.CustomTaskPanes.Add(Me, "选择粘贴目的地", m_oWin)
            m_cp.DockPosition = Microsoft.Office.Core.MsoCTPDockPosition.msoCTPDockPositionRight
            m_cp.Visible = True
            Me.Visible = True
            m_cp.Width = 214
            Call clsPatStory_Common_CW_BL.SetGridElementSizeByDpi(dgvClaimNo)

            ' Shutdown is an event of the VSTO host item, not the interop document, so a wrapper
            ' is fetched for the window's document.
            Dim doc As Microsoft.Office.Tools.Word.Document = Globals.Factory.GetVstoObject(m_oWin.Document)
            AddHandler doc.Shutdown, AddressOf doc_Shutdown
            m_doc = doc
            COL_NO.HeaderText = "独立权利要求"
            COL_MOD_DEPEND.HeaderText = "对象"

            dgvClaimNo.Rows.Clear()
            Dim iRow As Integer = 1
            Dim i As Integer
            ' Each row starts with its check box set, so by default every listed claim is a
            ' target.
            For Each iNo As Integer In m_lstClaimNo
                i = dgvClaimNo.Rows.Add(New Object() {iNo, True})
            Next
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, ".SetInit", ex)
        End Try
    End Sub

    Private Sub doc_Shutdown(sender As Object, e As EventArgs)
        Try
            ' Removes the pane when the document closes so it does not outlive the window it
            ' belongs to.
            Call CloseCtrl()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, ".Shutdown", ex)
        End Try
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Call CloseCtrl()
    End Sub

    Private Sub CloseCtrl()
        If m_doc IsNot Nothing Then
            ' Detaches first and clears the field, so a second call removes no handler and
            ' Shutdown cannot call back into a closed pane.
            RemoveHandler m_doc.Shutdown, AddressOf doc_Shutdown
            m_doc = Nothing
        End If
        Globals.ThisAddIn_CW.CustomTaskPanes.Remove(m_cp)
    End Sub

    Private Sub cmdExec_Click(sender As Object, e As EventArgs) Handles cmdExec.Click
        Try
            Dim lstNo As List(Of Integer) = New List(Of Integer)
            If CheckData(lstNo) = False Then Exit Sub
            If lstNo.Count = 0 Then Exit Sub

            Call ChangeClaim(lstNo)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, ".cmdExec_Click", ex)
        End Try
    End Sub


    ''' <summary>
    ''' A check box change stays pending until the cell is left, so it is committed at once and the
    ''' value CheckData reads matches what is shown.
    ''' </summary>
    Private Sub dgvClaimNo_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dgvClaimNo.CurrentCellDirtyStateChanged
        Try
            Dim dgv As DataGridView = CType(sender, DataGridView)
            If dgv.IsCurrentCellDirty = False Then Exit Sub
            Dim col As DataGridViewColumn = dgv.Columns(dgv.CurrentCell.ColumnIndex)
            If TypeOf col Is DataGridViewCheckBoxColumn OrElse
                TypeOf col Is DataGridViewComboBoxColumn Then
                dgv.CommitEdit(DataGridViewDataErrorContexts.Commit)
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, ".dgvClaimNo_CurrentCellDirtyStateChanged", ex)
        End Try
    End Sub

    Private Sub dgvClaimNo_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dgvClaimNo.CellPainting
        Try
            If e.RowIndex >= 0 AndAlso
                e.ColumnIndex = COL_NO.Index Then
                ' セル内容部分の描画が必要な場合
                If (e.PaintParts And DataGridViewPaintParts.ContentForeground) = DataGridViewPaintParts.ContentForeground Then
                    Dim foreColor As Color
                    ' The text colour follows the selection state so custom text stays readable on
                    ' a highlighted row.
                    If (e.PaintParts And DataGridViewPaintParts.SelectionBackground) = DataGridViewPaintParts.SelectionBackground AndAlso
                    (e.State And DataGridViewElementStates.Selected) = DataGridViewElementStates.Selected Then
                        'セルが選択されている場合
                        foreColor = e.CellStyle.SelectionForeColor
                    Else
                        'セルが選択されていない場合
                        foreColor = e.CellStyle.ForeColor
                    End If

                    ' 残りの部分を描画
                    Dim rest As DataGridViewPaintParts
                    rest = e.PaintParts And (Not DataGridViewPaintParts.ContentForeground)
                    ' Paints every part except the content, which is drawn next with a label
                    ' before the number.
                    e.Paint(e.ClipBounds, rest)

                    ' セル内容の描画
                    TextRenderer.DrawText(e.Graphics, " 权利要求 " & e.Value, e.CellStyle.Font, e.CellBounds, foreColor, TextFormatFlags.EndEllipsis Or TextFormatFlags.VerticalCenter)
                    ' Stops the grid from drawing the bare number over the custom text.
                    e.Handled = True
                End If
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrResetClaimNo.dgvClaimNo_CellPainting", ex)
        End Try
    End Sub

    Private Sub dgvClaimNo_DataError(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgvClaimNo.DataError
        e.Cancel = False
    End Sub

    ''' <summary>
    ''' Fills lstNo with the distinct checked numbers in grid order and returns False only when no
    ''' row is checked. A checked row whose text does not parse counts as checked but adds no
    ''' number, so the caller can get True with an empty list.
    ''' </summary>
    Private Function CheckData(ByVal lstNo As List(Of Integer)) As Boolean
        Dim bExist As Boolean = False
        For Each row As DataGridViewRow In dgvClaimNo.Rows
            If CBool(dgvClaimNo(COL_MOD_DEPEND.Name, row.Index).Value) Then
                Dim strNo As String = clsUtil_CW.ConvNarrowChar(Trim("" & row.Cells(COL_NO.Index).Value))
                Dim iNo As Integer = 0
                If Integer.TryParse(strNo, iNo) AndAlso
                    lstNo.Contains(iNo) = False Then
                    lstNo.Add(iNo)
                End If

                bExist = True
            End If
        Next

        If bExist = False Then
            clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.ERR, "输入错误", "请选择""{0}""。", COL_MOD_DEPEND.HeaderText)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Walks the claim ranges in list order, taking the range of claim 1 when reached and pasting
    ''' it into each later claim in lstNo. Claim 1 is never a target even if checked. rngTarget
    ''' keeps the first pasted claim so the window scrolls to it.
    ''' </summary>
    Private Sub ChangeClaim(ByVal lstNo As List(Of Integer))
        Try
            Dim rngClaim1 As Word.Range = Nothing
            Dim rngTarget As Word.Range = Nothing
            For Each clm As clsPatStoryCW_BL.ItemRangeInfo In m_drg.ClaimNoRangeList
                If clm.Number = 1 Then
                    ' Duplicate gives an independent range, so changing it leaves the stored range
                    ' untouched.
                    rngClaim1 = clm.TextRange.Duplicate
                ElseIf lstNo.Contains(clm.Number) Then
                    Dim rngClaim As Word.Range = clm.TextRange.Duplicate
                    If rngTarget Is Nothing Then
                        rngTarget = rngClaim.Duplicate
                    End If
                    Call CopyPasteClaim(rngClaim1, rngClaim)
                End If
            Next

            If rngTarget IsNot Nothing Then
                m_oWin.ScrollIntoView(rngTarget)
            End If
        Finally
            Call CloseCtrl()
        End Try
    End Sub
    Private Sub CopyPasteClaim(ByVal rngClaim1 As Word.Range, ByVal rngTarget As Word.Range)
        Dim rng As Word.Range = rngTarget.Duplicate
        ' Collapsing to the start makes the insertion go before the claim's existing text.
        rng.Collapse(Word.WdCollapseDirection.wdCollapseStart)
        ' InsertAfter on a collapsed range expands it to cover the new text, and
        ' InsertParagraphAfter then adds a paragraph mark. rng therefore spans the copied claim 1
        ' text plus that mark.
        rng.InsertAfter(rngClaim1.Text)
        rng.InsertParagraphAfter()

        ' Marks only the inserted span in blue, leaving the original claim text unchanged.
        clsPatStoryCW_BL.SetPasteRangeCond(rng, Word.WdColorIndex.wdBlue)
    End Sub

End Class

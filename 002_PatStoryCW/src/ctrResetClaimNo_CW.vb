' Shows a Word custom task pane where the user renumbers the document's claims and, if chosen,
' updates the claim references inside claim text. SetInit fills the grid from the claim numbers
' passed in. The Exec button runs CheckData and then ChangeClaimNo, which re-reads the claims from
' the document and stops if they no longer match the grid. It then edits the claims inside one
' custom undo record and always closes the pane afterwards. ChangeClaimNo sets the shared fields
' m_intOrgNo, m_intNewNo and m_intMini before it calls subChangeOrCheck, whose Regex.Replace calls
' back into GetShiftNo, which reads those fields together with m_lstReplaceNo.
Imports Microsoft.Office.Interop.Word
Imports Microsoft.Office.Interop


Public Class ctrResetClaimNo_CW

#Region "プライベート変数"
    ''' <summary>
    ''' The Word window whose document is edited and to which the task pane is attached.
    ''' </summary>
    Private m_oWin As Word.Window = Nothing
    ''' <summary>
    ''' The pane that hosts this control; CloseCtrl or doc_Shutdown removes it.
    ''' </summary>
    Private m_cp As Microsoft.Office.Tools.CustomTaskPane = Nothing
    Private m_lstSignNamePair As New List(Of KeyValuePair(Of String, String))
    ''' <summary>
    ''' Claim numbers as they were at construction; ChangeClaimNo compares them with the document
    ''' again before editing and matches grid rows to claims by index.
    ''' </summary>
    Private m_lstClaimNo As List(Of Integer)  '請求項の番号
    ''' <summary>
    ''' Refilled on each run with the numbers whose grid value equals the current number.
    ''' </summary>
    Private m_lstSameNo As New List(Of Integer) '変更無し
    ''' <summary>
    ''' Numbers parsed from one claim's reference text; an unparseable match adds -1. GetShiftNo
    ''' shifts only numbers found in this list.
    ''' </summary>
    Private m_lstReplaceNo As New List(Of Integer) '置換えで使用する番号
    ''' <summary>
    ''' Old-to-new pairs for the rows whose number changes; m_intMini is taken from these pairs.
    ''' </summary>
    Private m_lstChangeNo As New List(Of KeyValuePair(Of Integer, Integer)) 'Key:旧 Value:新
    ''' <summary>
    ''' Collects ",「text」" entries for rewritten reference texts that hold duplicate or consecutive
    ''' numbers; the leading comma is stripped before the message is shown.
    ''' </summary>
    Private m_strChangeWarnMsg As String = ""
    ''' <summary>
    ''' Set to true by GetShiftNo when it enters its shift branch, and reset for each claim; while
    ''' it stays false, the reference text is not rewritten.
    ''' </summary>
    Private m_blnDependChanged As Boolean = False
    Private m_kvpChangeNo As KeyValuePair(Of Integer, Integer)
    ''' <summary>
    ''' The VSTO document whose Shutdown is hooked; CloseCtrl sets it to Nothing after unhooking, so
    ''' the handler is removed at most once.
    ''' </summary>
    Private m_doc As Microsoft.Office.Tools.Word.Document = Nothing
#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' The designer controls must exist before SetInit, because SetInit sets up the grid columns
    ''' and rows.
    ''' </summary>
    Public Sub New(ByVal oWin As Word.Window, ByVal lstClaimNo As List(Of Integer))
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Call SetInit(oWin, lstClaimNo)
    End Sub

    ''' <summary>
    ''' Docks this control in a pane on the right of the window and hooks document shutdown. It then
    ''' adds one row per claim: the current number, a proposed number counting up from 1, and a tick
    ''' where the two differ. For example, the claims {1,2,4} give the rows (1,1,unticked),
    ''' (2,2,unticked) and (4,3,ticked).
    ''' </summary>
    Private Sub SetInit(ByVal oWin As Word.Window, ByVal lstClaimNo As List(Of Integer))

        m_oWin = oWin
        m_lstClaimNo = lstClaimNo

        Me.Visible = False
        m_cp = Globals.ThisAddIn_CW.CustomTaskPanes.Add(Me, "重新分配权利要求序号", m_oWin)
        m_cp.DockPosition = Microsoft.Office.Core.MsoCTPDockPosition.msoCTPDockPositionRight
        m_cp.Visible = True
        Me.Visible = True
        m_cp.Width = 289

        ' Scales the grid elements by the screen DPI.
        Call clsPatStory_Common_CW_BL.SetGridElementSizeByDpi(dgvClaimNo)

        'ドキュメントの終了イベントを追加
        Dim doc As Microsoft.Office.Tools.Word.Document
        ' The interop document has no Shutdown event of its own, so it is wrapped as a VSTO
        ' document to get one.
        doc = Globals.Factory.GetVstoObject(m_oWin.Document)
        AddHandler doc.Shutdown, AddressOf doc_Shutdown
        m_doc = doc

        COL_NO.HeaderText = "当前序号"
        COL_NEW_NO.HeaderText = "改后序号"
        COL_MOD_DEPEND.HeaderText = "无引用项  变更"

        dgvClaimNo.Rows.Clear()

        Dim intNewNo As Integer = 1
        Dim intIndex As Integer
        Dim blnChange As Boolean
        Dim ocell As DataGridViewNumericUpDownCell
        For Each intClaimNo As Integer In m_lstClaimNo
            ' blnChange is true when the number is unchanged, so the tick column receives its
            ' negation.
            blnChange = intClaimNo = intNewNo
            intIndex = dgvClaimNo.Rows.Add(intClaimNo, intNewNo, Not blnChange)
            ocell = DirectCast(dgvClaimNo.Rows(intIndex).Cells(COL_NEW_NO.Index), DataGridViewNumericUpDownCell)
            ' These bounds limit the spinner in the new-number cell; CheckData still validates the
            ' value.
            ocell.Maximum = 10000
            ocell.Minimum = 1

            intNewNo += 1
        Next
    End Sub
#End Region

#Region "グリッド入力制御"
    ''' <summary>
    ''' For the current and new number columns, draws the cell value with the prefix "权利要求", and
    ''' draws the value in the selection colour when the cell is selected. Only the display changes;
    ''' the cell value stays the plain number.
    ''' </summary>
    Private Sub dgvClaimNo_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dgvClaimNo.CellPainting

        Try
            ' Header rows have a negative index and keep the default drawing.
            If (e.RowIndex < 0) Then Return
            If Not (e.ColumnIndex = COL_NO.Index _
                    OrElse e.ColumnIndex = COL_NEW_NO.Index) Then Return

            '描画が必要かどうかを調べる
            If ((e.PaintParts And DataGridViewPaintParts.ContentForeground) _
                    = DataGridViewPaintParts.ContentForeground) Then

                '文字を描画する色を決定する
                Dim foreColorBrush As Color
                If ((e.PaintParts And DataGridViewPaintParts.SelectionBackground) _
                    = DataGridViewPaintParts.SelectionBackground) _
                        AndAlso ((e.State And DataGridViewElementStates.Selected) _
                            = DataGridViewElementStates.Selected) Then
                    foreColorBrush = e.CellStyle.SelectionForeColor
                Else
                    foreColorBrush = e.CellStyle.ForeColor
                End If

                '背景色とデータを描画する
                Dim paintParts As DataGridViewPaintParts = e.PaintParts And Not DataGridViewPaintParts.ContentForeground
                ' Removes ContentForeground from the paint parts, so the default number text is
                ' not drawn under the prefixed text.
                e.Paint(e.ClipBounds, paintParts)
                TextRenderer.DrawText(e.Graphics, ("权利要求") & e.Value, _
                              e.CellStyle.Font, e.CellBounds, foreColorBrush, _
                              TextFormatFlags.EndEllipsis Or TextFormatFlags.VerticalCenter)

                ' Marks the cell as handled, so the grid does not paint it again.
                e.Handled = True
            End If

        Catch ex As Exception
            Call clsPatStory_Msg_CW.ShowErr("ctrResetClaimNo.dgvClaimNo_CellPainting", ex)
        End Try

    End Sub

    ''' <summary>
    ''' When the document closes, removes the pane so it does not outlive its document.
    ''' </summary>
    Private Sub doc_Shutdown(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            '作業ウィンドウを消す
            Globals.ThisAddIn_CW.CustomTaskPanes.Remove(m_cp)

        Catch ex As Exception
            Call clsPatStory_Msg_CW.ShowErr("ctrResetClaimNo.doc_Shutdown", ex)
        End Try

    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click

        Call CloseCtrl()

    End Sub

    ''' <summary>
    ''' Called from the Close button and from the Finally block of ChangeClaimNo, so the pane closes
    ''' after every run, including runs that stop early.
    ''' </summary>
    Private Sub CloseCtrl()

        If m_doc IsNot Nothing Then
            RemoveHandler m_doc.Shutdown, AddressOf doc_Shutdown
            m_doc = Nothing
        End If
        '作業ウィンドウを消す
        Call Globals.ThisAddIn_CW.CustomTaskPanes.Remove(m_cp)
    End Sub

    ''' <summary>
    ''' Edits the document only if every new number passed validation and the user did not cancel at
    ''' a gap in the numbering.
    ''' </summary>
    Private Sub cmdExec_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdExec.Click
        Try
            'チェックデータ
            If Not CheckData() Then Return

            Call ChangeClaimNo()

        Catch ex As Exception
            Call clsPatStory_Msg_CW.ShowErr("ctrResetClaimNo.cmdExec_Click", ex)
        End Try
    End Sub

    '選択されたセル
    Private Function SelectedGridRowIndex() As Integer
        Dim ocells As DataGridViewSelectedCellCollection = dgvClaimNo.SelectedCells

        If ocells.Count = 0 Then
            'セルが選択されていない(行も列も選択されていない場合)
            Return -1
        End If
        ' With several cells selected, only the first cell in the collection decides the returned
        ' row.
        Dim cell As DataGridViewCell = ocells(0)
        Return cell.RowIndex
    End Function
#End Region


    ''' <summary>
    ''' Runs two passes over the claims. The first sorts the rows into unchanged and changed numbers
    ''' and computes m_intMini. The second rewrites the titles and, for ticked rows, handles the
    ''' references through subChangeOrCheck. Grid row idx is paired with document claim idx, which
    ''' is why the document's claim list must match m_lstClaimNo exactly.
    ''' </summary>
    Private Sub ChangeClaimNo()

        Try
            Dim objRange As New clsPatStoryCW_BL.DocRange(m_oWin, False)

            Dim lstClaimNoRange As List(Of clsPatStoryCW_BL.ClaimNoRange) = objRange.GetClaimNoRangeList()

            ' No claim list could be read from the document, so nothing is edited.
            If lstClaimNoRange Is Nothing Then
                Call clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.WAR, "确认", _
                            "由于正文中的权利要求序号发生了变更，因此中止处理")
                Return
            End If

            ' The count and the order must both match; for example, grid {1,2,3} against document
            ' {1,3,2} stops the run.
            Dim blnSameNo As Boolean = lstClaimNoRange.Count = m_lstClaimNo.Count

            If blnSameNo Then
                '内容チェック
                Dim I As Integer
                For I = 0 To m_lstClaimNo.Count - 1
                    Dim No As Integer = m_lstClaimNo(I)
                    If lstClaimNoRange(I).ClaimNo <> No Then
                        blnSameNo = False
                        Exit For
                    End If
                Next
            End If

            If Not blnSameNo Then
                Call clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.WAR, "确认", _
                            "由于正文中的权利要求序号发生了变更，因此中止处理")
                Return
            End If

            ' Groups every edit of this run into one custom undo record, so a single undo reverts
            ' all of them.
            Dim uReord As UndoRecord = Globals.ThisAddIn_CW.Application.UndoRecord
            uReord.StartCustomRecord("ChangeClaimNo")
            Try

                m_lstSameNo.Clear()
                m_lstChangeNo.Clear()
                Me.m_strChangeWarnMsg = ""
                ' Stays 0 when no row changes number.
                Me.m_intMini = 0

                Dim colIndexNewNo As Integer = COL_NEW_NO.Index
                Dim colIndexDepNo As Integer = COL_MOD_DEPEND.Index

                '内容設定
                Dim idx As Integer
                Dim oNoRange As clsPatStoryCW_BL.ClaimNoRange
                Dim newno As Integer
                Dim orgid As Integer
                For idx = 0 To m_lstClaimNo.Count - 1
                    oNoRange = lstClaimNoRange(idx)

                    ' Reads the grid by the same index as the document claim, which the check
                    ' above allows.
                    newno = dgvClaimNo(colIndexNewNo, idx).Value
                    orgid = oNoRange.ClaimNo
                    If newno = orgid Then
                        m_lstSameNo.Add(orgid)
                    Else
                        m_lstChangeNo.Add(New KeyValuePair(Of Integer, Integer)(orgid, newno))
                    End If
                Next
                '修正番号一覧
                Dim lstCngNo As New List(Of Integer)
                Dim kvpo As KeyValuePair(Of Integer, Integer)
                For Each kvpo In m_lstChangeNo
                    lstCngNo.Add(kvpo.Key)
                    lstCngNo.Add(kvpo.Value)
                Next
                '最少番号
                If lstCngNo.Count > 0 Then
                    ' The smallest old or new number among the changes. For example, the changes
                    ' 4→3 and 5→4 give {4,3,5,4}, so the minimum is 3.
                    Me.m_intMini = lstCngNo.Min()
                    ' This Return still runs both Finally blocks, so the undo record is ended and
                    ' the pane is closed.
                    If m_intMini < 1 Then Return
                End If

                '内容設定
                Dim objCWInfo As clsPatStory_Common_CW_BL.ClaimWordsInfo = Nothing
                ' objCWInfo is passed ByVal as Nothing, so each subChangeOrCheck call builds its
                ' own ClaimWordsInfo.
                For idx = 0 To m_lstClaimNo.Count - 1
                    oNoRange = lstClaimNoRange(idx)

                    ' m_intNewNo and m_intOrgNo must be set here, before subChangeOrCheck, because
                    ' both it and GetShiftNo read them.
                    m_intNewNo = dgvClaimNo(colIndexNewNo, idx).Value
                    m_intOrgNo = oNoRange.ClaimNo
                    If m_intNewNo <> m_intOrgNo Then
                        'タイトル部変更
                        Dim oNewTitleRng As Word.Range = oNoRange.TitleRange.Duplicate
                        Dim strOrgTitle As String = oNewTitleRng.Text
                        ' Uses the old number's digits as the pattern, so every match of that
                        ' digit string in the title text is replaced, not only the first one.
                        Dim strNewTitle As String _
                            = System.Text.RegularExpressions.Regex.Replace("" & strOrgTitle, m_intOrgNo.ToString, m_intNewNo.ToString)
                        oNewTitleRng.Text = strNewTitle
                        ' Marks the edited title in blue.
                        clsPatStoryCW_BL.SetPasteRangeCond(oNewTitleRng, Word.WdColorIndex.wdBlue)

                        ' Reset here because GetShiftNo only ever sets this flag to true.
                        Me.m_blnDependChanged = False
                        ' A ticked row with a changed number rewrites its references; a ticked row
                        ' with an unchanged number only runs the marking part of subChangeOrCheck.
                        If dgvClaimNo(colIndexDepNo, idx).Value Then
                            Call subChangeOrCheck(objCWInfo, oNoRange, True)
                        End If
                    Else
                        If dgvClaimNo(colIndexDepNo, idx).Value Then
                            Call subChangeOrCheck(objCWInfo, oNoRange)
                        End If
                    End If

                Next
                If Me.m_strChangeWarnMsg.Length > 0 Then
                    ' For example, ",「1、3」,「2、2」" becomes "「1、3」,「2、2」".
                    Me.m_strChangeWarnMsg _
                        = System.Text.RegularExpressions.Regex.Replace("" & m_strChangeWarnMsg, "^,", "")
                    Call clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.WAR, "确认", _
                            "▼修改后的编号是重号或连号，需要进行确认。" & vbCrLf & m_strChangeWarnMsg)
                End If

            Finally
                ' Ends the undo record even if an edit throws an exception.
                uReord.EndCustomRecord()
            End Try

        Finally
            Call CloseCtrl()
        End Try

    End Sub

    '置換を行う番号
    Private m_intOrgNo As Integer
    ''' <summary>
    ''' The old and new numbers of the claim being processed; subChangeOrCheck and GetShiftNo read
    ''' them during the second loop.
    ''' </summary>
    Private m_intNewNo As Integer
    ''' <summary>
    ''' The smallest number involved in any change; GetShiftNo leaves a reference unchanged when
    ''' every parsed reference number is below it.
    ''' </summary>
    Private m_intMini As Integer


    '番号変更
    Public Function GetShiftNo(ByVal m As System.Text.RegularExpressions.Match) As String
        Dim strValue As String = m.Value
        Dim intNo As Integer
        If Integer.TryParse(clsUtil_CW.ConvNarrowChar(strValue), intNo) Then
            Dim blnReplace As Boolean = m_lstReplaceNo.Contains(intNo)
            ' When subChangeOrCheck is the caller, the list was filled from the same text and the
            ' same digit matches, so it is never empty here and each parseable match is in it.
            Dim intMaxReplaceNo As Integer = m_lstReplaceNo.Max
            If m_intMini > intMaxReplaceNo Then Return strValue

            If blnReplace Then
                'ずらし枠
                Dim intShift As Integer = 0
                intShift = m_intNewNo - m_intOrgNo

                '置き換え
                m_blnDependChanged = True
                Dim intMiniReplaceNo As Integer = m_lstReplaceNo.Min
                Dim intWork As Integer = intNo + intShift
                If intWork < 2 Then
                    Return "1"
                Else
                    If intMiniReplaceNo + intShift > intWork Then
                        intWork = intMiniReplaceNo + intShift
                    End If
                End If
                '連番を超える場合 (新番号に１を引く)
                If intWork >= m_intNewNo Then
                    ' Keeps the reference below the claim's own new number.
                    intWork = m_intNewNo - 1
                End If

                Return intWork.ToString
            End If
        End If


        Return strValue
    End Function


    '従属請求項修正
    Private Sub subChangeOrCheck( _
            ByVal objCWInfo As clsPatStory_Common_CW_BL.ClaimWordsInfo, _
            ByVal cng As clsPatStoryCW_BL.ClaimNoRange, _
            Optional ByVal blnChange As Boolean = False)

        ' The parameter is ByVal, so this new instance stays local to the call.
        If objCWInfo Is Nothing Then objCWInfo = New clsPatStory_Common_CW_BL.ClaimWordsInfo(True)

        Dim blnDependClaim As Boolean
        Dim objInfo As New clsPatStory2BL_CW.ClaimDependInfo(m_intOrgNo, cng.TextRange.Text, objCWInfo, True)
        Dim objNewInfo As clsPatStory2BL_CW.ClaimDependInfo
        Dim lstErr As List(Of clsPatStory2BL_CW.ClaimDependErr)
        '配下の請求項を変更
        Dim oParentCopy As Word.Range = Nothing

        blnDependClaim = False
        lstErr = objInfo.ErrorList
        '従属請求項判定
        For I As Integer = 0 To lstErr.Count - 1
            ' The claim is classed by a substring of the error message, not by an error code.
            If lstErr(I).Message.Contains("从属") Then
                blnDependClaim = True
                Exit For
            End If
        Next

        If Not blnDependClaim Then
            '従属請求項以外
            If blnChange AndAlso objInfo.ParentList.Exists( _
                    Function(x As clsPatStory2BL_CW.ClaimDependInfo.PARENT_CLAIM_INFO) _
                        x.IsDirectOwner) Then
                '引用関係の修正
                Dim strParentNo As String = objInfo.ParentNoText
                ' Rebuilt for each claim from the parent-number text, so GetShiftNo only sees this
                ' claim's references.
                m_lstReplaceNo.Clear()
                For Each m As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches("" & strParentNo, "\d+")
                    Dim strNo As String = m.Value
                    Dim intNo As Integer = 0
                    If Integer.TryParse(clsUtil_CW.ConvNarrowChar(strNo), intNo) Then
                        m_lstReplaceNo.Add(intNo)
                    Else
                        m_lstReplaceNo.Add(-1)
                    End If
                Next

                ' Each digit run goes through GetShiftNo, which may set m_blnDependChanged.
                Dim strNewParentNo As String _
                    = System.Text.RegularExpressions.Regex.Replace("" & strParentNo, "\d+", _
                        New System.Text.RegularExpressions.MatchEvaluator(AddressOf GetShiftNo))

                If m_blnDependChanged Then
                    Dim oNewRange As Word.Range = cng.TextRange.Duplicate
                    Dim blnExists As Boolean
                    ' A successful Find redefines oNewRange to the first occurrence of the old
                    ' parent text, so assigning Text replaces only that occurrence.
                    With oNewRange.Find
                        .Forward = True
                        .Text = strParentNo
                        blnExists = False
                        If .Execute() Then
                            oNewRange.Text = strNewParentNo
                            ' Kept so the later marking can reuse the rewritten span when the new
                            ' parent text is empty.
                            oParentCopy = oNewRange.Duplicate
                            clsPatStoryCW_BL.SetPasteRangeCond(oNewRange, Word.WdColorIndex.wdBlue)
                            blnExists = True
                        End If
                    End With

                    If blnExists Then
                        Dim blnOK As Boolean = False
                        '引用番号が重複していないか確認
                        Dim lstNewNo As New HashSet(Of Integer)
                        For Each m As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches("" & strNewParentNo, "\d+")
                            Dim strNo As String = m.Value
                            Dim intNo As Integer = 0
                            If Integer.TryParse(clsUtil_CW.ConvNarrowChar(strNo), intNo) AndAlso Not lstNewNo.Add(intNo) Then
                                m_strChangeWarnMsg &= ",「" & strNewParentNo & "」"
                                blnOK = True
                                Exit For
                            End If
                        Next
                        '引用番号が連続していないか確認
                        If Not blnOK Then
                            ' Compares each number with the one before it in the set's
                            ' enumeration; for example, "3、4" is flagged because 4 = 3 + 1.
                            Dim intMae As Integer = -1
                            For Each itNo As Integer In lstNewNo
                                If intMae + 1 = itNo Then
                                    m_strChangeWarnMsg &= ",「" & strNewParentNo & "」"
                                    blnOK = True
                                    Exit For
                                End If
                                intMae = itNo
                            Next
                        End If
                    End If
                End If
            End If
        End If

        If blnDependClaim Then
            '引用元が不明の場合、置換の開始箇所が不明のため
            If oParentCopy Is Nothing AndAlso objInfo.ParentNoText.Length > 0 Then

                oParentCopy = cng.TextRange.Duplicate

                Dim blnParentCopy As Boolean = False
                With oParentCopy.Find
                    .Forward = True

                    .Text = objInfo.ParentNoText
                    If .Execute() Then
                        blnParentCopy = True
                    End If

                End With
                If Not blnParentCopy Then
                    oParentCopy = Nothing
                End If
            End If

            '引用項を修正
            If oParentCopy IsNot Nothing Then
                ' Marks red the referenced numbers at or above the old number.
                Call subClaimNoRed(oParentCopy, m_intOrgNo)
            End If

        End If

        '変更後の番号で従属請求項を判定
        blnDependClaim = False
        ' Runs against the current claim text, which may already hold the rewritten references.
        objNewInfo = New clsPatStory2BL_CW.ClaimDependInfo(m_intNewNo, cng.TextRange.Text, objCWInfo, True)
        lstErr = objNewInfo.ErrorList

        '従属請求項判定
        For I As Integer = 0 To lstErr.Count - 1
            If lstErr(I).Message.Contains("从属") Then
                blnDependClaim = True
                Exit For
            End If
        Next

        If blnDependClaim Then
            If objNewInfo.ParentNoText.Length > 0 Then

                ' Starts a fresh search in the whole claim text for the parent text found under
                ' the new number.
                oParentCopy = cng.TextRange.Duplicate

                Dim blnParentCopy As Boolean = False
                With oParentCopy.Find
                    .Forward = True

                    .Text = objNewInfo.ParentNoText
                    If .Execute() Then
                        blnParentCopy = True
                    End If

                End With
                If Not blnParentCopy Then
                    oParentCopy = Nothing
                End If
            End If
            '引用項を修正 
            If oParentCopy IsNot Nothing Then
                Call subClaimNoRed(oParentCopy, m_intNewNo)
            End If
        End If
    End Sub

    '引用項を修正 
    Private Sub subClaimNoRed(ByVal rngParentCopy As Word.Range, ByVal intNewNo As Integer)

        Dim strText As String
        Dim intNo As Integer

        strText = rngParentCopy.Text


        For Each m As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches("" & strText, "\d+")
            '請求項No取得 
            intNo = 0
            strText = m.Value
            strText = clsUtil_CW.ConvNarrowChar("" & m.Value)
            ' A failed parse leaves 0, which is below any new number of 1 or more, so that run is
            ' skipped.
            Integer.TryParse(strText, intNo)
            If intNo < intNewNo Then
                '新番号より小さい項は参照しないので下へ
                Continue For
            End If

            '重複コピーに項番号範囲を設定
            With rngParentCopy.Find
                .Forward = True

                .Text = m.Value
                If .Execute() Then
                    '変更色を設定
                    Call clsPatStoryCW_BL.SetPasteRangeCond(rngParentCopy, Word.WdColorIndex.wdRed)
                End If

            End With
        Next

    End Sub


#Region "チェック処理"
    ''' <summary>
    ''' Walks the rows in grid order. Each new number must parse, be greater than 0, and match its
    ''' own ToString, so "03" is rejected. A repeated number stops the check. The first row whose
    ''' value is not the previous value plus 1 is remembered; for example, 1,2,4 records 4 at row
    ''' index 2.
    ''' </summary>
    Private Function CheckData() As Boolean

        '順番チェック
        '変数
        Dim strDat As String = ""
        Dim intBfSeq As Integer = 0
        Dim intErrSeq As Integer = 0
        Dim intErrRow As Integer = -1

        Dim lstSeq As New List(Of Integer)
        Dim colIndexNewNo As Integer = COL_NEW_NO.Index
        For Each row As DataGridViewRow In dgvClaimNo.Rows
            Dim strVal As String
            ' Prefixing "" turns a Nothing cell value into an empty string, which then fails the
            ' parse.
            strVal = clsUtil_CW.ConvNarrowChar(Trim("" & row.Cells(colIndexNewNo).Value))
            Dim intVal As Integer = 0
            If Integer.TryParse(strVal, intVal) AndAlso intVal > 0 _
                    AndAlso intVal.ToString = strVal Then
                If lstSeq.Contains(intVal) Then
                    Call clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.ERR, "确认", _
                             "权利要求号重复。" & vbCrLf & _
                             "（权利要求{0}）", intVal.ToString)
                    row.Cells(colIndexNewNo).Selected = True
                    Return False
                End If

                ' Only the first gap is recorded and later reported.
                If intErrSeq = 0 Then
                    If intVal <> intBfSeq + 1 Then
                        '連番でない事を保持
                        intErrSeq = intVal
                        intErrRow = row.Index
                    End If
                End If
            Else
                '不正な値の場合
                Call clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.WAR, "确认", _
                                                "权利要求序号不正确。")
                row.Cells(colIndexNewNo).Selected = True
                Return False
            End If
            lstSeq.Add(intVal)
            ' The next row is expected to be this value plus 1.
            intBfSeq = intVal

        Next

        ' Cancel selects the first gap's cell and stops. Any other answer lets the run
        ' continue.
        If intErrSeq > 0 Then
            If clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.QES_OC, "确认", _
                        "权利要求序号不连续。" & vbCrLf & _
                        "（权利要求{0}）" & vbCrLf & _
                        "可以吗？", intErrSeq.ToString) = DialogResult.Cancel Then
                dgvClaimNo(colIndexNewNo, intErrRow).Selected = True
                Return False
            End If
        End If

        Return True
    End Function
#End Region

    ''' <summary>
    ''' On a right-click, focuses the grid and selects the clicked cell. An existing multi-selection
    ''' is kept when it already includes that cell.
    ''' </summary>
    Private Sub dgvClaimNo_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvClaimNo.CellMouseDown

        Try
            If e.RowIndex < 0 Then Return

            '右クリックでセルを選択する
            If e.Button = MouseButtons.Right Then
                dgvClaimNo.Focus()
                Dim ocell As DataGridViewCell = dgvClaimNo(e.ColumnIndex, e.RowIndex)
                If Not ocell.Selected Then
                    dgvClaimNo.ClearSelection()
                    ocell.Selected = True
                End If
            End If

        Catch ex As Exception
            Call clsPatStory_Msg_CW.ShowErr("ctrResetClaimNo.dgvClaimNo_CellMouseDown", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Handling this event stops the grid's default error dialog; invalid values are left for
    ''' CheckData to report.
    ''' </summary>
    Private Sub dgvClaimNo_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgvClaimNo.DataError

        e.Cancel = False

    End Sub

End Class

' Connects the buttons, context-menu items and grid mouse events of the task-pane control to
' private routines in the rest of the partial class. Each handler wraps its work in Try/Catch and
' reports failures through clsPatStory_Msg_CW.ShowErr. SetInit creates the Word custom task pane
' and restores check boxes and radio buttons from m_htParaUser. It then fills the grid and
' subscribes to keyboard-hook, pane, document and ribbon events, setting m_blnLoaded only at the
' very end, while m_blnGridSetting stays true during setup. Most handlers bail out until
' m_blnLoaded is true or while m_blnGridSetting is set. DeleteRow removes the selected grid rows
' and purges each removed sign/name pair from the shared lists, highlights and per-window
' sign-name info; SetSignForeColor then marks values that appear on more than one row.
Option Explicit On
Imports Microsoft.Office.Tools.Word
Imports Word = Microsoft.Office.Interop.Word

Partial Public Class ctrRefWords_CW
    Inherits UserControl

#Region "Events"
    ''' <summary>
    ''' Context-menu delete that also registers every deleted non-empty name as an exception word,
    ''' via DeleteRow(True).
    ''' </summary>
    Private Sub cmiAddExceptWord_Click(sender As Object, e As EventArgs) Handles cmiAddExceptWord.Click
        Try
            DeleteRow(True)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrRefWords_CW.cmiAddExceptWord_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same deletion path as the exception-word item, but without registering exception words.
    ''' </summary>
    Private Sub cmiDeleteRow_Click(sender As Object, e As EventArgs) Handles cmiDeleteRow.Click
        Try

            DeleteRow(False)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrRefWords_CW.cmiDeleteRow_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Header clicks arrive with RowIndex -1 and are ignored. A right-click on a cell that is
    ''' already selected keeps the whole multi-cell selection, so the context-menu delete items
    ''' (which read SelectedCells) act on all of it. Right-clicking an unselected cell replaces the
    ''' selection with that single cell.
    ''' </summary>
    Private Sub dgvWord_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvWord.CellMouseDown
        Try
            If e.RowIndex < 0 Then Exit Sub
            If e.Button <> MouseButtons.Right Then Exit Sub
            dgvWord.Focus()
            Dim oTmpCell As DataGridViewCell = dgvWord(e.ColumnIndex, e.RowIndex)
            If Not oTmpCell.Selected Then
                dgvWord.ClearSelection()
                oTmpCell.Selected = True
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrRefWords_CW.dgvWord_CellMouseDown", ex)
        End Try
    End Sub

    ''' <summary>読込ボタン押下！</summary>
    Private Sub cmdRead_Click(sender As Object, e As EventArgs) Handles cmdRead.Click
        Try
            subReadList()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrRefWords_CW.cmdRead_Click", ex)
        End Try
    End Sub

    ''' <summary>登録ボタン押下</summary>
    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        Try

            subSaveList()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrRefWords_CW.cmdSave_Click", ex)
        End Try
    End Sub

    ''' <summary>削除ボタン押下</summary>
    Private Sub cmdDelWord_Click(sender As Object, e As EventArgs) Handles cmdDelWord.Click
        Try

            subDelList()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrRefWords_CW.cmdSave_Click", ex)
        End Try
    End Sub
    ''' <summary>追加ボタン押下</summary>
    Private Sub cmdAdd_Click(sender As Object, e As EventArgs) Handles cmdAdd.Click
        Try
            ' A collapsed selection, or one whose trimmed text is shorter than two characters,
            ' counts as no selection and passes Nothing to RefreshList. Otherwise a duplicated
            ' Range is stored, so later cursor movement in Word does not change m_rngSelect.
            Dim oSel As Word.Selection = m_oWin.Selection

            If oSel.Start = oSel.End OrElse clsUtil_CW.TrimMultiLine(oSel.Text).Length < 2 Then
                m_rngSelect = Nothing
            Else
                m_rngSelect = oSel.Range.Duplicate
            End If
            RefreshList(m_srType, m_rngSelect, True)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrRefWords.cmdAdd_Click", ex)
        End Try
    End Sub
    ''' <summary>エクセル読込ボタン押下</summary>
    Private Sub cmdExcel_Click(sender As Object, e As EventArgs) Handles cmdExcel.Click
        Try
            subExcelRead()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrRefWords_CW.cmdExcel_Click", ex)
        End Try
    End Sub
    ''' <summary>すべてクリア</summary>
    Private Sub cmdAllClear_Click(sender As Object, e As EventArgs) Handles cmdAllClear.Click
        Try

            subAllClear()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrRefWords_CW.cmdAllClear_Click", ex)
        End Try
    End Sub
    ''' <summary>階層ソート押下</summary>
    Private Sub cmdAscending_Click(sender As Object, e As EventArgs) Handles cmdAscending.Click
        Try
            Dim oSel As Word.Selection = m_oWin.Selection
            ' Unlike cmdAdd, a missing or too-short selection here aborts with a warning and hands
            ' focus back to the Word window instead of continuing with Nothing.
            If oSel.Start = oSel.End OrElse clsUtil_CW.TrimMultiLine(oSel.Text).Length < 2 Then
                clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.WAR, "中断", "请选择范围。")
                WordHanleUtility.ActiveWordWindow(m_oWin)
                Exit Sub
            End If

            m_rngSelect = oSel.Range.Duplicate
            If Not m_blnLoaded OrElse m_rngSelect Is Nothing Then Exit Sub


            ' Re-sorts the grid with the Display comparer. This runs only once the control has
            ' finished SetInit.
            SortGrid(RefDocWordsDgvSortComparer.SORT_TYPE.Display)

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrRefWords_CW.cmdAscending_Click", ex)
        End Try
    End Sub


    ''' <summary>全て消すボタンを押下</summary>
    Private Sub cmdAllUnCheck_posi_Click(sender As Object, e As EventArgs) Handles cmdAllUnCheck_posi.Click
        Try
            ' Ignored until SetInit has completed, because highlight state is not set up before
            ' then.
            If Not m_blnLoaded Then Exit Sub
            subHighlight_AllClear()

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrRefWords_CW.mdAllUnCheck_posi_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' On/off toggle whose state lives in the button's BackColor: m_BtOnkColor means on. It only
    ''' acts when the grid has a second row that is not the new-entry row. Turning it off re-runs
    ''' FilterGridData when chkFilter_Sign is checked, and re-applies subPartChar(True) if the
    ''' character-exclude toggle is still on, so that toggle's effect survives. For example, with
    ''' both toggles on, clicking here calls subPartMatch(False), filters, then subPartChar(True).
    ''' Either way the grid is re-sorted by sign and duplicate colouring is refreshed.
    ''' </summary>
    Private Sub cmdAbbreviated_Click(sender As Object, e As EventArgs) Handles cmdAbbreviated.Click
        Try
            If Not m_blnLoaded Then Exit Sub
            Dim oRowOne As DataGridViewRow
            Dim blnOnOff As Boolean
            Dim blnExcludeChar As Boolean

            blnOnOff = False
            If dgvWord.Rows.Count > 1 Then
                oRowOne = dgvWord.Rows(1)
                If Not oRowOne.IsNewRow Then
                    If cmdAbbreviated.BackColor = m_BtOnkColor Then
                        cmdAbbreviated.BackColor = m_BtnOffColor
                    Else
                        cmdAbbreviated.BackColor = m_BtOnkColor
                        blnOnOff = True
                    End If
                    subPartMatch(blnOnOff)
                    If Not blnOnOff AndAlso chkFilter_Sign.Checked Then FilterGridData()

                    blnExcludeChar = CharExclude_OnOff()
                    If blnOnOff Then
                    Else
                        If blnExcludeChar Then subPartChar(blnExcludeChar)
                    End If
                    SortGrid(RefDocWordsDgvSortComparer.SORT_TYPE.Sign)
                    SetSignForeColor()
                End If
            End If

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrRefWords_CW.cmdAbbreviated_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of cmdAbbreviated_Click with the two toggles swapped. This one needs only row 0 to be
    ''' a real (non-new) row. Turning it off re-applies subPartMatch(True) when the abbreviation
    ''' toggle is still on.
    ''' </summary>
    Private Sub cmdCharExclude_Click(sender As Object, e As EventArgs) Handles cmdCharExclude.Click
        Try

            If Not m_blnLoaded Then Exit Sub
            Dim oRowZero As DataGridViewRow
            Dim blnOnOff As Boolean
            Dim blnExcludeChar As Boolean

            blnOnOff = False
            If dgvWord.Rows.Count > 0 Then
                oRowZero = dgvWord.Rows(0)
                If Not oRowZero.IsNewRow Then
                    If cmdCharExclude.BackColor = m_BtOnkColor Then
                        cmdCharExclude.BackColor = m_BtnOffColor
                    Else
                        cmdCharExclude.BackColor = m_BtOnkColor
                        blnOnOff = True
                    End If
                    subPartChar(blnOnOff)
                    If Not blnOnOff AndAlso chkFilter_Sign.Checked Then FilterGridData()

                    blnExcludeChar = Abbreviated_OnOff()
                    If blnOnOff Then
                    Else
                        If blnExcludeChar Then subPartMatch(blnExcludeChar)
                    End If
                    SortGrid(RefDocWordsDgvSortComparer.SORT_TYPE.Sign)
                    SetSignForeColor()
                End If
            End If


        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrRefWords_CW.cmdCharExclude_Click", ex)
        End Try
    End Sub

    ''' <summary>インサートボタン押下</summary>
    Private Sub cmdInsert_Click(sender As Object, e As EventArgs) Handles cmdInsert.Click
        Try
            ' m_blnGridSetting is true while SetInit builds the pane, so clicks during setup are
            ' dropped. SelectWordDoc(True) still runs when the control is not yet loaded.
            If m_blnGridSetting Then Exit Sub
            If m_blnLoaded Then subInsert()
            SelectWordDoc(True)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrRefWords_CW.cmdInsert_Click", ex)
        End Try
    End Sub

    ''' <summary>突合わせボタン押下</summary>
    Private Sub cmdConfirm_Click(sender As Object, e As EventArgs) Handles cmdConfirm.Click
        Try
            If m_blnGridSetting Then Exit Sub

            If m_blnLoaded Then subGridConfirm()
            SelectWordDoc(True)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrRefWords_CW.cmdConfirm_Click", ex)
        End Try
    End Sub

    ''' <summary>クリム和漢比較ボタン押下</summary>
    Private Sub cmdClamWord_Click(sender As Object, e As EventArgs) Handles cmdClamWord.Click
        Try
            If m_blnGridSetting Then Exit Sub

            SelectWordDoc(True)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrRefWords_CW.cmdClamWord_Click", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Handling DataError keeps the grid from raising its default error dialog for bad cell values.
    ''' Cancel = False lets the operation proceed.
    ''' </summary>
    Private Sub dgvWord_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dgvWord.DataError
        e.Cancel = False
    End Sub
#End Region
#Region "プライベート開始処理サブ"
    ''' <summary>
    ''' Order matters here. m_blnGridSetting is raised first so the insert, confirm and comparison
    ''' buttons ignore clicks during construction. The pane is created and docked right, with
    ''' horizontal docking disallowed. Settings and the grid are filled before any event handlers
    ''' are attached, and m_blnLoaded is set only after WatchCursorPos, so handlers fired during
    ''' setup exit early.
    ''' </summary>
    Private Sub SetInit(oWin As Word.Window, lstWord As List(Of String))
        ResetPara()
        m_strFilePath = clsUtil_CW.GetAppUserPath(ProductName)
        m_oWin = oWin
        Visible = False
        m_blnGridSetting = True

        m_cp = Globals.ThisAddIn_CW.CustomTaskPanes.Add(Me, "关键词管理表", m_oWin)
        m_cp.DockPosition = Microsoft.Office.Core.MsoCTPDockPosition.msoCTPDockPositionRight
        cmdMemoLog.Visible = m_blnDebugMode

        m_cp.Visible = True
        Visible = True
        ' Width is applied after the pane is made visible.
        m_cp.Width = 330
        m_cp.DockPositionRestrict = Microsoft.Office.Core.MsoCTPDockPositionRestrict.msoCTPDockPositionRestrictNoHorizontal

        clsPatStory_Common_CW_BL.SetGridElementSizeByDpi(dgvWord)

        ' For the Pro start type the insert-word option is forced off, regardless of any saved
        ' user setting.
        If m_srType = rbnCW.START_R_TYPE.Pro Then
            chkUseInsertWord.Checked = False
        Else
            ' Prefixing with "" turns a missing Hashtable entry (Nothing) into an empty string. An
            ' absent key therefore leaves the check box at its designer default, and every setting
            ' below follows the same pattern.
            Dim strTmp As String = "" & m_htParaUser("USE_INSERT_WORD")
            If strTmp <> "" Then
                chkUseInsertWord.Checked = clsUtil_CW.ConvStrToBln(strTmp)
            End If
        End If

        Dim strTmp9 As String = "" & m_htParaUser("REF_WORDS_KEEP_HILIGHT")
        If strTmp9 <> "" Then
            chkKeepHilight.Checked = clsUtil_CW.ConvStrToBln(strTmp9)
        End If

        Dim strTmp10 As String = "" & m_htParaUser("REF_WORDS_KEEP_GET")
        If strTmp10 <> "" Then
            chkKeepGet.Checked = clsUtil_CW.ConvStrToBln(strTmp10)
        End If

        Dim strTmp1 As String = "" & m_htParaUser("FILTER_SIGN")
        If strTmp1 <> "" Then
            chkFilter_Sign.Checked = clsUtil_CW.ConvStrToBln(strTmp1)
        End If

        Dim strTmp2 As String = "" & m_htParaUser("USE_INSERT_SIGN_NAME")
        If strTmp2 <> "" Then
            chkInsSignName.Checked = clsUtil_CW.ConvStrToBln(strTmp2)
        End If

        Dim strTmp3 As String = "" & m_htParaUser("INS_SIGN_NAME_TIMING")

        If strTmp3 <> "" Then
            Dim intTmp As Integer = 0

            ' A non-numeric stored value leaves the radio buttons untouched. Any number other than
            ' FixPeriod or FixPunc selects rdoInsEnter.
            If Integer.TryParse(strTmp3, intTmp) Then

                Select Case CType(intTmp, SIGN_NAME_INSERT_TIMING)
                    Case SIGN_NAME_INSERT_TIMING.FixPeriod
                        rdoInsFixPeriod.Checked = True
                    Case SIGN_NAME_INSERT_TIMING.FixPunc
                        rdoInsFixPunc.Checked = True
                    Case Else
                        rdoInsEnter.Checked = True

                End Select
            End If
        End If
        Dim strTmp4 As String = "" & m_htParaUser("SEARCH_LAST_PART_WORD")
        If strTmp4 <> "" Then
            chkSearchLastPartWord.Checked = clsUtil_CW.ConvStrToBln(strTmp4)
        End If
        Dim strTmp5 As String = "" & m_htParaUser("LIST_UP_NEW_SIGN_NAME")
        If strTmp5 <> "" Then
            chkListUpNewSignName.Checked = clsUtil_CW.ConvStrToBln(strTmp5)
        End If

        ' With no word list supplied the grid is built through SetKeyWord(False, True); otherwise
        ' the given words are loaded with RefreshAbove.
        If lstWord Is Nothing Then
            SetKeyWord(False, True)
        Else
            RefreshAbove(lstWord)
        End If

        SetInsParaCtrlEnabled()

        AddHandler InterceptKeys.EnterKeyPressed, AddressOf app_EnterKeyPressed
        AddHandler InterceptKeys.OtherKeyPressed, AddressOf app_OtherKeyPressed
        AddHandler m_cp.VisibleChanged, AddressOf cp_VisibleChanged

        ' The VSTO wrapper of the window's document supplies the Shutdown and SelectionChange
        ' events used by this control.
        Dim oDoc As Word.Document = m_oWin.Document
        m_doc = Globals.Factory.GetVstoObject(oDoc)
        AddHandler m_doc.Shutdown, AddressOf doc_Shutdown
        AddHandler m_doc.SelectionChange, AddressOf doc_SelectionChange
        AddHandler rbnCW.SampleWordConfigChanged, AddressOf rbnCW_SampleWordConfigChanged

        WatchCursorPos()
        m_blnLoaded = True
        m_blnGridSetting = False
    End Sub


    ''' <summary>
    ''' Returns the keyboard-hook and insertion state to idle: the global hook flag is turned off,
    ''' the tracked ranges are released and the edit and insert-mode flags cleared.
    ''' m_blnEnterPrevious is the only flag that starts as True.
    ''' </summary>
    Private Sub ResetPara()
        InterceptKeys.AllHook = False
        m_blnLastPartWordTesting = False
        m_blnEnterEditing = False
        m_blnEnterPrevious = True
        m_rngInputStart = Nothing
        m_rngNextStart = Nothing

        m_rngTgt = Nothing
        m_rngBuffer = Nothing
        m_rngInsPos = Nothing

        m_blnGridEditing = False
        m_blnHitInsTarget = False
        m_blnIsSignNameInsMode = False
    End Sub

#End Region
#Region "プライベートグリッドサブ"


    ''' <summary>
    ''' Two passes over every grid row. The first counts how often each non-empty sign and each
    ''' non-empty name occurs, using exact, untrimmed string comparison. The second colours each
    ''' cell: a sign seen more than once gets red text, a duplicated name gets blue text, and in
    ''' both cases the pale colour is assigned to SelectionForeColor. Unique or empty cells are
    ''' reset to black/white. For example, two rows with sign "10" are both turned red.
    ''' </summary>
    Private Sub SetSignForeColor()
        Dim dicIndexSignCount As New Dictionary(Of String, Integer)
        Dim dicNameCount As New Dictionary(Of String, Integer)
        For intRow As Integer = 0 To dgvWord.Rows.Count - 1
            Dim strTmp As String = "" & dgvWord(COL_SIGN.Name, intRow).Value
            Dim strTmp1 As String = "" & dgvWord(COL_NAME.Name, intRow).Value

            If strTmp <> "" Then
                Dim ss = strTmp
                If dicIndexSignCount.ContainsKey(ss) Then
                    dicIndexSignCount(ss) += 1
                Else
                    dicIndexSignCount.Add(ss, 1)
                End If
            End If
            If strTmp1 <> "" Then
                Dim ss = strTmp1
                If dicNameCount.ContainsKey(ss) Then
                    dicNameCount(ss) += 1
                Else
                    dicNameCount.Add(ss, 1)
                End If
            End If
        Next
        For intRow As Integer = 0 To dgvWord.Rows.Count - 1
            ' Defaults are reapplied on every row so that cells which stopped being duplicates
            ' lose their earlier colouring.
            Dim signForeColor As Color = Color.Black
            Dim signBackColor As Color = Color.White
            Dim NameForeColor As Color = Color.Black
            Dim NameBackColor As Color = Color.White
            Dim blnSignValue As Integer = 0

            Dim strSign As String = "" & dgvWord(COL_SIGN.Name, intRow).Value

            Dim strName As String = "" & dgvWord(COL_NAME.Name, intRow).Value

            If strSign <> "" Then
                Dim ss = strSign
                If dicIndexSignCount.ContainsKey(ss) Then
                    blnSignValue = dicIndexSignCount(ss)
                    If blnSignValue > 1 Then
                        signForeColor = Color.Red
                        signBackColor = Color.FromArgb(255, 238, 255)
                    End If
                End If
            End If
            If strName <> "" Then
                Dim ss = strName
                If dicNameCount.ContainsKey(ss) Then
                    blnSignValue = dicNameCount(ss)
                    If blnSignValue > 1 Then
                        NameForeColor = Color.Blue
                        NameBackColor = Color.FromArgb(255, 238, 255)
                    End If
                End If
            End If
            With dgvWord(COL_SIGN.Name, intRow).Style
                .ForeColor = signForeColor
                .SelectionForeColor = signBackColor
            End With
            With dgvWord(COL_NAME.Name, intRow).Style
                .ForeColor = NameForeColor
                .SelectionForeColor = NameBackColor
            End With
        Next
    End Sub

    ''' <summary>
    ''' Works on the distinct rows touched by the selection. blnAddExceptWord adds each deleted
    ''' non-empty name to the claim-word exception list and saves it.
    ''' </summary>
    Private Sub DeleteRow(ByVal Optional blnAddExceptWord As Boolean = False)
        Dim lstDelRowIndex As List(Of Integer) = SelectedGridRowIndex()
        If lstDelRowIndex.Count = 0 Then Exit Sub
        ' Rows are removed from the highest index down, so RemoveAt does not shift indices still
        ' waiting to be processed. For example, selected rows 2 and 5 are removed as 5 then 2.
        lstDelRowIndex = lstDelRowIndex.OrderByDescending(Function(x) x).ToList
        Dim cwClam As New clsPatStory_Common_CW_BL.ClaimWordsInfo(True)
        Dim signNameInfoNow As rbnCW.SignNameInfo2 = Nothing

        ' Sign-name info exists per Word window. When the ribbon has none for m_oWin, the
        ' replacement and per-window removal steps are skipped.
        If m_rbn.m_dicDocBySignName.ContainsKey(m_oWin) Then
            signNameInfoNow = m_rbn.m_dicDocBySignName.Item(m_oWin)
        End If
        Dim blnIsHighLightRow As Boolean = False
        Dim lstDelUpText As List(Of String) = m_rbn.GetlstDelUpText(m_oWin)

        For Each intRow As Integer In lstDelRowIndex
            Dim strSign As String = "" & dgvWord(COL_SIGN.Index, intRow).Value
            Dim strName As String = "" & dgvWord(COL_NAME.Index, intRow).Value

            strName = Trim(strName)
            strSign = Trim(strSign)

            ' The last grid row is never removed, so a selection that includes it only runs the
            ' list cleanup below.
            If dgvWord.RowCount - 1 > intRow Then
                ' The highlight flag is read before RemoveAt, because the cell is gone afterwards.
                blnIsHighLightRow = CBool(dgvWord(COL_HILIGHT.Index, intRow).Value)
                dgvWord.Rows.RemoveAt(intRow)
                If strName <> "" Then
                    ' The removed entry is recorded as name followed by sign. The same
                    ' concatenation is the key used to drop its stored highlight.
                    lstDelUpText.Add(strName & strSign)
                    If Not signNameInfoNow Is Nothing Then
                        subDelReplace_Change(signNameInfoNow, strName, "")
                    End If
                End If
            End If

            If strName = "" Then
                Continue For
            End If
            ' Only the first matching sign/name entry is removed from the filter list, so a
            ' duplicated pair keeps its other copies.
            Dim blnFirstLineNo As Integer = m_lstALLName_Filter.FindIndex(Function(oPair) oPair.m_strSign = strSign AndAlso oPair.m_strName = strName)
            If blnFirstLineNo <> -1 Then
                m_lstALLName_Filter.RemoveAt(blnFirstLineNo)
            End If

            If blnIsHighLightRow Then
                Dim strKey As String = strName & strSign
                clsPatStory2BL_CW.subDelHighlight(m_dicOldHighlight, strKey)
            End If
            Dim kakomi = New KeyValuePair(Of String, String)(strSign, strName)
            ' KeyValuePair equality compares both sign and name, so only the exact pair is
            ' removed.
            m_lstSignNamePair.Remove(kakomi)

            If signNameInfoNow IsNot Nothing Then
                signNameInfoNow.subSignNameInfoDEL(kakomi)
            End If
            If blnAddExceptWord AndAlso strName <> "" Then
                ' The exception list is saved after each added name, not once at the end.
                cwClam.AddExceptWord(strName, 0, True)
                cwClam.SaveClaimWordsInfo()
            End If
        Next

        ' After all rows are processed, the document selection is refreshed once.
        Call SelectWordDoc(True)
    End Sub

    ''' <summary>
    ''' Collects the row indices of all selected cells, each index once, in the order the selection
    ''' collection returns them. The result is empty when nothing is selected.
    ''' </summary>
    Private Function SelectedGridRowIndex() As List(Of Integer)

        Dim lstDelRowIndex As New List(Of Integer)
        Dim oSelectedCells As DataGridViewSelectedCellCollection = dgvWord.SelectedCells
        If oSelectedCells.Count = 0 Then
            Return lstDelRowIndex
        End If
        For Each oTmpC As DataGridViewCell In oSelectedCells
            If Not lstDelRowIndex.Contains(oTmpC.RowIndex) Then
                lstDelRowIndex.Add(oTmpC.RowIndex)
            End If
        Next
        Return lstDelRowIndex
    End Function
#End Region

#Region "コントロール"

#End Region

End Class

' Event handlers for a task-pane user control that lists terms from a Word document, keeps the
' user's options and highlights chosen terms in the document. Each checkbox and radio handler
' first checks m_blnLoaded, then writes its option as a string into m_htParaUser and saves the
' whole table through clsUtil_CW.SaveAppUserPara. Handlers on the shared InterceptKeys hooks
' insert a sign after the configured key and track the cursor. The flags m_blnEnterEditing and
' m_blnEnterPrevious decide whether Enter is acted on. Grid events drive HilightWord, which
' searches the document with Word's Find and shades the matches. The m_blnGridSetting flag keeps
' code-driven cell changes from running that work again.
Imports System.Drawing.Drawing2D
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Word
Imports Microsoft.Office.Tools.Word
Imports PatStoryCW.InterceptKeys
Imports PatStoryCW.clsPatStoryCW_BL
Imports PatStoryCW.clsPatStory2BL_CW

Partial Public Class ctrRefWords_CW
    Inherits UserControl

    ''' <summary>
    ''' ドキュメント解放時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub doc_Shutdown()
        ' The outer Try discards every exception, so a failure while removing handlers or the task
        ' pane is never reported to the caller.
        Try
            ' The SelectionChange removal has its own Try, so a failure on m_doc does not skip
            ' removing the keyboard and ribbon handlers below.
            Try
                RemoveHandler Me.m_doc.SelectionChange, AddressOf doc_SelectionChange
            Catch ex As Exception
            End Try
            ' InterceptKeys events are reached through the type, not an instance, so they would
            ' keep calling this control after its document is gone unless detached here.
            RemoveHandler InterceptKeys.EnterKeyPressed, AddressOf app_EnterKeyPressed
            RemoveHandler InterceptKeys.OtherKeyPressed, AddressOf app_OtherKeyPressed
            Try
                RemoveHandler rbnCW.SampleWordConfigChanged, AddressOf rbnCW_SampleWordConfigChanged
            Catch ex As Exception
            End Try

            ' Removes this control's pane (m_cp) from the add-in's CustomTaskPanes collection.
            With Globals.ThisAddIn_CW
                .CustomTaskPanes.Remove(Me.m_cp)
            End With
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' 「再表示」ボタンの処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdRefresh_Click(sender As System.Object, e As System.EventArgs) Handles cmdRefresh.Click
        Try

            ' Clicks that arrive before the control has finished loading are ignored.
            If Me.m_blnLoaded = False Then Exit Sub

            With m_oWin.Selection
                ' A selection that is empty, or that is shorter than 2 characters after
                ' TrimMultiLine, is treated as no selection. For example, selecting just "a" gives
                ' length 1, so m_rngSelect becomes Nothing.
                If .Start = .End OrElse clsUtil_CW.TrimMultiLine(.Text).Length < 2 Then
                    Me.m_rngSelect = Nothing
                Else
                    ' Duplicate stores an independent Range, so later moves of the Word selection
                    ' do not change the stored range.
                    Me.m_rngSelect = .Range.Duplicate
                End If

            End With
            ' The list is rebuilt for the current m_srType, limited to m_rngSelect when it is set.
            RefreshList(m_srType, Me.m_rngSelect, False)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrRefWords_CW.cmdRefresh_Click", ex)
        End Try
    End Sub

    Private Sub cmdMemoLog_Click(sender As System.Object, e As System.EventArgs) Handles cmdMemoLog.Click
        ' Opens the memo log dialog modally, owned by this control. The Using block disposes it
        ' when it closes.
        WriteDebugLog("cmdMemoLog_Click", "dlgMemoLog表示")
        Using dlgLog As New dlgMemoLog_CW()
            dlgLog.ShowDialog(Me)
        End Using

    End Sub

    ''' <summary>
    ''' Word挿入モードのチェックボックスをチェックした場合の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub chkUseInsertWord_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkUseInsertWord.CheckedChanged
        Try
            If Me.m_blnLoaded = False Then Exit Sub
            ' Setting m_blnEnterPrevious to True makes app_EnterKeyPressed return early. It stays
            ' that way until app_OtherKeyPressed sees a document input key and clears it.
            m_blnEnterEditing = False
            m_blnEnterPrevious = True
            ' Enables or disables the insert-option controls to match the new checkbox state
            ' before the option is saved.
            SetInsParaCtrlEnabled()
            ' Options are stored as strings from ConvBlnToStr under fixed keys, and then the whole
            ' table is saved.
            m_htParaUser("USE_INSERT_WORD") = clsUtil_CW.ConvBlnToStr(Me.chkUseInsertWord.Checked)
            clsUtil_CW.SaveAppUserPara(m_htParaUser)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrRefWords_CW.chkUseInsertWord_CheckedChanged", ex)
        End Try
    End Sub

    ''' <summary>
    ''' 「ハイライトは保持する」チェックボックスをチェックを入れた場合の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub chkKeepHilight_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkKeepHilight.CheckedChanged
        Try
            If Me.m_blnLoaded = False Then Exit Sub

            ' Only the option is persisted here; no highlight state is changed.
            m_htParaUser("REF_WORDS_KEEP_HILIGHT") = clsUtil_CW.ConvBlnToStr(Me.chkKeepHilight.Checked)
            clsUtil_CW.SaveAppUserPara(m_htParaUser)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrRefWords_CW.chkKeepHilight_CheckedChanged", ex)
        End Try
    End Sub

    ''' <summary>
    ''' 記号なし用語のみ表示するチェックボックスをチェックを入れた場合の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub chkFilter_Sign_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkFilter_Sign.CheckedChanged
        Try
            If Me.m_blnLoaded = False Then Exit Sub
            ' BeginInvoke queues FilterGridData to run after this handler returns, so the option
            ' is saved before the grid is filtered.
            Me.BeginInvoke(New Action(AddressOf FilterGridData))
            m_htParaUser("FILTER_SIGN") = clsUtil_CW.ConvBlnToStr(Me.chkFilter_Sign.Checked)
            clsUtil_CW.SaveAppUserPara(m_htParaUser)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrRefWords_CW.chkFilter_Sign_CheckedChanged", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Persists the option under REF_WORDS_KEEP_GET, following the same pattern as the other
    ''' checkboxes.
    ''' </summary>
    Private Sub chkKeepGet_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkKeepGet.CheckedChanged
        Try
            If Me.m_blnLoaded = False Then Exit Sub

            m_htParaUser("REF_WORDS_KEEP_GET") = clsUtil_CW.ConvBlnToStr(Me.chkKeepGet.Checked)
            clsUtil_CW.SaveAppUserPara(m_htParaUser)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("chkKeepGet_CheckedChanged", ex)
        End Try
    End Sub

    ''' <summary>
    ''' 「サインも挿入する」チェックボックスをクリックした場合の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub chkInsSignName_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkInsSignName.CheckedChanged
        Try
            If Me.m_blnLoaded = False Then Exit Sub

            ' The insert-control enabled states depend on this checkbox, so they are refreshed
            ' before focus goes back to the document.
            SetInsParaCtrlEnabled()
            ' SelectWordDoc(True) is called before the option is saved.
            SelectWordDoc(True)
            m_htParaUser("USE_INSERT_SIGN_NAME") = clsUtil_CW.ConvBlnToStr(Me.chkInsSignName.Checked)
            clsUtil_CW.SaveAppUserPara(m_htParaUser)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrRefWords_CW.chkInsSignName_CheckedChanged", ex)
        End Try
    End Sub

    Private Sub chkSearchLastPartWord_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkSearchLastPartWord.CheckedChanged
        Try
            If Me.m_blnLoaded = False Then Exit Sub

            ' Moves focus back to the document, then stores the option under
            ' SEARCH_LAST_PART_WORD.
            SelectWordDoc(True)
            m_htParaUser("SEARCH_LAST_PART_WORD") = clsUtil_CW.ConvBlnToStr(Me.chkSearchLastPartWord.Checked)
            clsUtil_CW.SaveAppUserPara(m_htParaUser)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrRefWords_CW.chkInsSignName_CheckedChanged", ex)
        End Try
    End Sub

    Private Sub chkListUpNewSignName_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkListUpNewSignName.CheckedChanged

        Try
            If Me.m_blnLoaded = False Then Exit Sub

            ' Moves focus back to the document, then stores the option under
            ' LIST_UP_NEW_SIGN_NAME.
            SelectWordDoc(True)
            m_htParaUser("LIST_UP_NEW_SIGN_NAME") = clsUtil_CW.ConvBlnToStr(Me.chkListUpNewSignName.Checked)
            clsUtil_CW.SaveAppUserPara(m_htParaUser)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrRefWords_CW.chkInsSignName_CheckedChanged", ex)
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves all three timing radio buttons.
    ''' </summary>
    Private Sub rdoIns_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rdoInsEnter.CheckedChanged, rdoInsFixPeriod.CheckedChanged, rdoInsFixPunc.CheckedChanged
        Try
            If Me.m_blnLoaded = False Then Exit Sub
            ' Switching options raises CheckedChanged on both the button being cleared and the one
            ' being checked. Only the newly checked button continues, so the setting is saved once
            ' per switch.
            If DirectCast(sender, RadioButton).Checked = False Then Exit Sub

            SelectWordDoc(True)
            ' The timing enum is stored as its integer value in text form.
            m_htParaUser("INS_SIGN_NAME_TIMING") = CInt(GetSignNameInsertTiming()).ToString()
            clsUtil_CW.SaveAppUserPara(m_htParaUser)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrRefWords_CW.rdoIns_CheckedChanged", ex)
        End Try
    End Sub

    ''' <summary>
    ''' The Enter hook only writes a log line here. When either Enter flag is set, it logs the flag
    ''' values and returns.
    ''' </summary>
    Private Sub app_EnterKeyPressed(sender As Object, e As System.EventArgs)
        Try
            If IsKeyPressedEventAvailable() = False Then Exit Sub

            ' m_blnEnterEditing or m_blnEnterPrevious being set means this Enter press is not
            ' handled as a normal document Enter.
            If m_blnEnterEditing OrElse m_blnEnterPrevious Then
                WriteDebugLog("app_EnterKeyPressed", "m_blnEnterEditing=" & m_blnEnterEditing.ToString & vbTab & "m_blnEnterPrevious" & m_blnEnterPrevious.ToString)
                Exit Sub
            End If
            WriteDebugLog("app_EnterKeyPressed", "Enter押下")
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrRefWords_CW.app_EnterKeyPressed", ex)
        End Try
    End Sub

    Private Sub app_OtherKeyPressed(sender As Object, e As DocKeyPressedEventArgs)
        Try
            If IsKeyPressedEventAvailable() = False Then Exit Sub

            ' The pressed key is logged both by name and by numeric value.
            Dim key As Keys = e.PressedKey

            WriteDebugLog("app_OtherKeyPressed", key.ToString & "(" & key & ")")

            ' A sign is inserted only when the sign-insert checkbox is on. The key that triggers
            ' it depends on the chosen timing.
            If Me.chkInsSignName.Checked Then
                Select Case GetSignNameInsertTiming()

                    ' With FixPeriod timing, only the period key triggers an insert.
                    Case SIGN_NAME_INSERT_TIMING.FixPeriod
                        If key = Keys.OemPeriod Then
                            '「.」(Period)が押された時にサインを挿入する
                            InsertKeyWord(False)
                        End If

                    ' With FixPunc timing, either a period or a comma triggers an insert. For
                    ' example, typing "," under this timing calls InsertKeyWord(False).
                    Case SIGN_NAME_INSERT_TIMING.FixPunc
                        If key = Keys.OemPeriod OrElse key = Keys.Oemcomma Then
                            '「.」(Period)あるいは「,」(Comma)が押された時にサインを挿入する
                            InsertKeyWord(False)
                        End If

                    ' Any other timing, including the Enter option, inserts on the Space key.
                    Case Else
                        If key = Keys.Space Then
                            InsertKeyWord(False)
                        End If
                End Select
            End If

            ' This check runs whether or not a sign was just inserted.
            If Me.IsDocInputKey(key) Then
                'キー入力イベントの場合、入力用語挿入位置オプションに関係なく、カーソル位置を確認する。
                Me.WriteDebugLog("app_OtherKeyPressed", "IsDocInputKey=True")

                ' Typing in the document clears m_blnEnterPrevious, so the next Enter press is no
                ' longer ignored.
                If m_blnEnterPrevious Then m_blnEnterPrevious = False
                WatchCursorPos()
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrRefWords_CW.app_OtherKeyPressed", ex)
        End Try
    End Sub

    Private Sub frmContext_TargetWordSelected(sender As Object, e As frmContext_CW.TargetWordSelectedEventArgs)
        Try
            ' The handler detaches itself first, so one subscription pastes at most one selected
            ' word.
            RemoveHandler m_frmContext.TargetWordSelected, AddressOf frmContext_TargetWordSelected

            PasteRefWord(e.SelectedWordInfo)

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrRefWords_CW.frmContext_TargetWordSelected", ex)

        End Try
    End Sub

    Private Sub frmContext_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs)
        Try
            ' Detaches itself so the closed context form no longer calls into this control.
            RemoveHandler Me.m_frmContext.FormClosed, AddressOf frmContext_FormClosed

            ' Clearing the editing flag lets later Enter presses through, unless
            ' m_blnEnterPrevious is set.
            Me.m_blnEnterEditing = False

            ' The post-processing is deferred by 100 ms through timWait, so it runs after the
            ' close event has finished.
            timWait.Interval = 100
            timWait.Start()

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrRefWords_CW.frmContext_FormClosed", ex)

        End Try
    End Sub

    ''' <summary>
    ''' ワード挿入後の後処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub timWait_Tick(sender As System.Object, e As System.EventArgs) Handles timWait.Tick
        ' Stopping first makes each Start produce a single tick.
        timWait.Stop()

        ' Each handler is removed and then added, so each ends up attached exactly once whether or
        ' not it was attached before. Removing a handler that is not attached has no effect.
        RemoveHandler InterceptKeys.EnterKeyPressed, AddressOf app_EnterKeyPressed
        RemoveHandler InterceptKeys.OtherKeyPressed, AddressOf app_OtherKeyPressed
        RemoveHandler Me.m_doc.SelectionChange, AddressOf doc_SelectionChange
        AddHandler InterceptKeys.EnterKeyPressed, AddressOf app_EnterKeyPressed
        AddHandler InterceptKeys.OtherKeyPressed, AddressOf app_OtherKeyPressed
        AddHandler Me.m_doc.SelectionChange, AddressOf doc_SelectionChange
        ' After a last-part-word test, the all-key hook is switched off and the flag is cleared.
        ' With the Enter timing, the input position is also reset. Otherwise the insert position
        ' is searched again.
        If Me.m_blnLastPartWordTesting Then
            InterceptKeys.AllHook = False
            m_blnLastPartWordTesting = False
            If rdoInsEnter.Checked Then
                ResetInputPos()
            End If
        Else
            'カーソル位置を確認
            SearchInsPos()
        End If
    End Sub

    Private Sub dgvWord_CellBeginEdit(ByVal sender As Object, ByVal e As DataGridViewCellCancelEventArgs) Handles dgvWord.CellBeginEdit
        Try
            ' While a cell is being edited, the document mouse hook is attached. A click outside
            ' the control can then end the edit through app_DocMouseHook.
            m_blnGridEditing = True

            AddHandler InterceptKeys.DocMouseHook, AddressOf Me.app_DocMouseHook


        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrRefWords_CW.dgvWord_CellBeginEdit", ex)
        End Try
    End Sub

    Private Sub dgvWord_CellEnter(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvWord.CellEnter
        ' Each time a cell is entered, the stored input position is reset.
        ResetInputPos()
    End Sub

    Private Sub dgvWord_CurrentCellDirtyStateChanged(sender As Object, e As System.EventArgs) Handles dgvWord.CurrentCellDirtyStateChanged
        If Me.dgvWord.IsCurrentCellDirty Then
            ' Checkbox edits are committed at once, so CellValueChanged fires on the click itself
            ' rather than when the cell is left.
            If TypeOf Me.dgvWord.Columns(Me.dgvWord.CurrentCell.ColumnIndex) Is DataGridViewCheckBoxColumn Then
                Me.dgvWord.CommitEdit(DataGridViewDataErrorContexts.Commit)
            End If
            If AllowInsertWord Then
                WriteDebugLog("dgvWord_CurrentCellDirtyStateChanged", "カーソル位置確認")
                ' The cursor is not watched during a last-part-word test.
                If Not m_blnLastPartWordTesting Then
                    WatchCursorPos()
                End If
            End If
        End If
    End Sub

    Private Sub dgvWord_CellValueChanged(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvWord.CellValueChanged
        ' Changes made by code while m_blnGridSetting is True are skipped. HilightWord sets this
        ' flag while it clears a checkbox itself, which stops it from running again.
        If Me.m_blnGridSetting Then Exit Sub
        If Me.m_blnLoaded Then
            If e.ColumnIndex = Me.COL_SIGN.Index Then
                SetSignForeColor()
            End If
            If e.ColumnIndex = Me.COL_HILIGHT.Index Then
                ' Update repaints the control before the highlight work starts. BeginInvoke then
                ' runs HilightWord for the changed row after this event has returned.
                Me.Update()
                Me.BeginInvoke(New Action(Of Integer)(AddressOf HilightWord), e.RowIndex)
            End If
        End If
    End Sub

    ''' <summary>
    '''     指定されたグリッドの行をハイライト表示
    ''' </summary>
    ''' <param name="intRow">指定された行</param>
    ''' <remarks></remarks>
    Private Sub HilightWord(ByVal intRow As Integer)
        Try

        Dim objCell As DataGridViewCell = Me.dgvWord.Item(Me.COL_HILIGHT.Index, intRow)

        Dim blnHilight As Boolean = CBool(objCell.Value)

        ' Concatenating with "" turns a Nothing cell value into an empty string. The key is the
        ' trimmed word followed by the trimmed sign, so word "wheel" and sign "12" give "wheel12".
        ' Empty rows are ignored.
        Dim strSign As String = "" & Me.dgvWord.Item(Me.COL_SIGN.Index, intRow).Value
        Dim strWord As String = "" & Me.dgvWord.Item(Me.COL_NAME.Index, intRow).Value
        Dim strItem As String = strWord.Trim & strSign.Trim
        If strItem.Length = 0 Then Exit Sub

        ' When the row is unchecked, its highlight is removed using the stored m_dicOldHighlight
        ' entries, and the cell goes back to white.
        If blnHilight = False Then
            'ハイライト解除
            subDelHighlight(m_dicOldHighlight, strItem)
            objCell.Style.BackColor = Color.White
            objCell.Style.SelectionBackColor = Color.White
        Else
            'ハイライト表示する用語の場合
            Dim win As New WordWindow(WordHanleUtility.GetHandleByWordWindow(m_oWin))

            ' A wait form is shown over the Word window. The Finally block below always closes it.
            Dim frmWait As New frmWait_CW(win)
            frmWait.ShowMsg("处理中．．．", False)
            frmWait.Update()
            Try

                Dim rngIt As Range
                Dim rngAll As Range = Nothing

                Dim docRng As New DocRange(m_oWin, False)
                Dim oSelect As Selection = m_oWin.Selection
                ' The search covers the current selection, or the whole document when nothing is
                ' selected.
                If oSelect.Range Is Nothing OrElse oSelect.Start = oSelect.End Then
                    Dim dc As Word.Document = m_oWin.Document
                    Dim rng As Range = dc.Range
                    rngAll = rng.Duplicate
                Else
                    rngAll = oSelect.Range.Duplicate
                End If

                '選択範囲の中にあるハイライトする用語を全て探す
                Dim lstHilight As New List(Of String)()
                ' Collects every grid item whose text contains the chosen item, including the item
                ' itself. For example, choosing "wheel" also collects "gear wheel".
                For i As Integer = 0 To Me.dgvWord.Rows.Count - 1
                    Dim strSign2 As String = "" & Me.dgvWord.Item(Me.COL_SIGN.Index, i).Value
                    Dim strWord2 As String = "" & Me.dgvWord.Item(Me.COL_NAME.Index, i).Value
                    Dim strItem2 As String = strWord2.Trim & strSign2.Trim
                    If strItem2 <> "" Then
                        If InStr(strItem2, strItem) > 0 Then lstHilight.Add(strItem2)
                    End If
                Next

                '選択範囲の中にあるサインを全て探す
                Dim lstSignRange As New List(Of Range)
                ' The range returned for "SIGN" is added to the exclusion list used below.
                Dim rngSign As Range = docRng.GetSpecItemRange("SIGN", ItemRangeInfo.RANGE_TYPE.All, False, Nothing)
                If rngSign IsNot Nothing Then
                    lstSignRange.Add(rngSign)
                End If

                '選択範囲の中にある、指定されたハイライト用語を含むサイン（短いサイン）を全て探す
                For Each strItem2 In From s In lstHilight Order By s.Length Descending
                    If strItem2 <> strItem Then
                        Dim rngCurrent As Range = rngAll.Duplicate
                        With rngCurrent.Find
                            .Text = strItem2
                            ' 大きい方のエラーを無視するのもここですでに指定しておきます
                            .Wrap = Microsoft.Office.Interop.Word.WdFindWrap.wdFindStop
                            .Forward = True

                            While .Execute()
                                ' wdFindStop ends the search at the end of the document. This
                                ' check also ends the loop once a match starts past the scope.
                                If rngCurrent.Start >= rngAll.End Then
                                    Exit While 'ループを抜ける
                                End If

                                lstSignRange.Add(rngCurrent.Duplicate)
                            End While
                        End With
                    End If
                Next

                '選択範囲の中にある、指定されたハイライト用語を全て探す
                Dim lstHighRange As New List(Of Range)

                ' ★2-2. 検索範囲全体のRangeオブジェクトのコピーを作り、
                ' rngItへ代入します
                Dim dicOldHilight As New Dictionary(Of Range, WdColorIndex)()

                ' Searches the chosen item itself within the same scope.
                rngIt = rngAll.Duplicate
                With rngIt.Find
                    .Text = strItem
                    ' ★4 「大きい」方のエラーを無視するのもここですでに指定
                    ' しておきます
                    .Wrap = Microsoft.Office.Interop.Word.WdFindWrap.wdFindStop
                    .Forward = True

                    While .Execute()
                        If rngIt.Start >= rngAll.End Then
                            Exit While 'ループを抜ける
                        End If
                        'lstSignRangeの中にあると、除外する
                        If Not lstSignRange.Exists(Function(rngSign1) rngIt.InRange(rngSign1)) Then
                            ' An existing entry is found with IsEqual, comparing spans, because
                            ' each Find result is a separate Range object.
                            Dim rng As Range = (From h In Me.m_dicOldHighlight
                                                Where h.Key.IsEqual(rngIt)
                                                Select h.Key).FirstOrDefault

                            ' A span seen for the first time is stored with its current highlight
                            ' colour index, taken before that highlight is changed.
                            If rng Is Nothing Then
                                rng = rngIt.Duplicate
                                If blnHilight Then
                                    m_dicOldHighlight.Add(rng, rng.HighlightColorIndex)
                                End If
                            Else
                                If Not blnHilight Then
                                    If Not dicOldHilight.ContainsKey(rng) Then
                                        dicOldHilight.Add(rng, m_dicOldHighlight(rng))
                                    End If
                                    m_dicOldHighlight.Remove(rng)
                                End If
                            End If
                            ' Every accepted match is collected, whether its entry is new or
                            ' reused.
                            lstHighRange.Add(rng)
                        End If
                    End While
                End With

                ' The name shown in the message gets "(No sign)" appended when the row has no
                ' sign.
                Dim strName1 As String = strItem
                If strSign = "" Then
                    strName1 &= "(No sign)"
                End If

                ' If nothing was found, the user is told, the checkbox is cleared, focus goes back
                ' to Word and the method returns. The Finally block still closes the wait form.
                If lstHighRange.Count = 0 Then
                    clsPatStory_Msg_CW.ShowMsg(4, "确认", "在所选的范围中没有找到""{0}""", strName1)

                    If blnHilight Then
                        '一旦チェックを解除
                        Me.m_blnGridSetting = True
                        Try
                            objCell.Value = False
                        Finally
                            Me.m_blnGridSetting = False
                        End Try

                    End If
                    WordHanleUtility.ActiveWordWindow(Me.m_oWin)
                    Exit Sub
                End If

                Dim colorBackGrid As Color = SystemColors.Window 'グリッドについでに色をつける
                Dim lastWordRange As Range = Nothing
                ' Each item keeps the colour it was first given, kept in m_dicWordColor.
                If blnHilight Then
                    Dim wColor As WdColor = WdColor.wdColorRed
                    If m_dicWordColor.ContainsKey(strItem) Then
                        wColor = CType(m_dicWordColor(strItem), WdColor)
                    Else
                        ' New items take the next colour from m_ARY_COLOR2 in turn. For example,
                        ' with 3 colours and m_intColorIndex at 3, the index wraps to 0 and the
                        ' first colour is used again.
                        If m_intColorIndex >= m_ARY_COLOR2.Count Then
                            m_intColorIndex = 0
                        End If
                        wColor = m_ARY_COLOR2(m_intColorIndex)

                        ' The colour is stored cast to WdColorIndex and is cast back to WdColor
                        ' when it is read.
                        m_dicWordColor.Add(strItem, CType(wColor, WdColorIndex))
                        m_intColorIndex += 1
                    End If


                    ' The grid cell gets a screen colour matching the document shading.
                    colorBackGrid = GetColorValue(wColor)

                    ' Each match loses its highlight colour (set to wdAuto) and is shaded with the
                    ' chosen colour through its background pattern.
                    For Each rng1 In lstHighRange
                        rng1.HighlightColorIndex = WdColorIndex.wdAuto

                        rng1.Shading.BackgroundPatternColor = wColor
                    Next
                    ' The window scrolls to the first match that was found.
                    lastWordRange = lstHighRange(0).Duplicate
                    m_oWin.ScrollIntoView(lastWordRange)
                Else
                    'ハイライト解除
                    subDelHighlight(dicOldHilight, strItem)
                End If


                ' The cell colour is set to the shading colour, or to the window colour on the
                ' clear path.
                objCell.Style.BackColor = colorBackGrid
                objCell.Style.SelectionBackColor = colorBackGrid
            Finally
                frmWait.Close()
            End Try

        End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrRefWords_CW.HilightWord", ex)
        End Try

    End Sub


    ''' <summary>
    ''' Only left or right button presses are handled.
    ''' </summary>
    Private Sub app_DocMouseHook(ByVal sender As Object, ByVal e As DocMouseHookEventArgs)
        Select Case e.Message
            Case MOUSE_MESSAGE.LDown, MOUSE_MESSAGE.RDown
                'マウス左或は右ボタンクリックしたら
                If Me.RectangleToScreen(Me.ClientRectangle).Contains(e.Location) = False Then
                    RemoveHandler InterceptKeys.DocMouseHook, AddressOf Me.app_DocMouseHook
                    Me.Validate()
                    SelectWordDoc(True)
                End If
        End Select
    End Sub

    Private Sub dgvWord_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvWord.CellEndEdit
        Try
            ' Removing the mouse hook here has no effect if app_DocMouseHook already removed it.
            m_blnGridEditing = False

            RemoveHandler InterceptKeys.DocMouseHook, AddressOf Me.app_DocMouseHook
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrRefWords_CW.dgvWord_CellEndEdit", ex)
        End Try
    End Sub


    Private Sub dgvWord_ColumnHeaderMouseClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvWord.ColumnHeaderMouseClick
        Try
            Dim s As RefDocWordsDgvSortComparer.SORT_TYPE
            ' Only the sign and name columns sort the grid. Clicks on other headers are ignored.
            Select Case e.ColumnIndex
                Case Me.COL_SIGN.Index
                    s = RefDocWordsDgvSortComparer.SORT_TYPE.Sign
                Case Me.COL_NAME.Index
                    s = RefDocWordsDgvSortComparer.SORT_TYPE.Word
                Case Else
                    Exit Sub
            End Select
            SortGrid(s)
            ' After sorting, focus is returned to the document with SelectWordDoc(False).
            SelectWordDoc(False)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrRefWords_CW.dgvWord_ColumnHeaderMouseClick", ex)
        End Try
    End Sub


    Private Sub cmiPasteWord_Click(sender As System.Object, e As System.EventArgs) Handles cmiPasteWord.Click

    End Sub

End Class

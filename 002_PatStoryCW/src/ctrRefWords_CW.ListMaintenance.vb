' Maintains the sign/name word grid (dgvWord) and keeps three lists in step with it:
' m_lstSignNamePair for the current pairs, m_lstSignNameCopy as a snapshot of them, and
' m_lstALLName_Filter as a store of rows that can be hidden and restored. The grid is rebuilt from
' a selected Word range (RefreshList) or from a plain word list (RefreshAbove), can drop and
' restore one-character names (subPartChar), and can be sorted by sign, word or order of first
' appearance in the range (SortGrid with subSaveIndex). After any rebuild, the pairs are pushed to
' the per-window entry in m_rbn.m_dicDocBySignName. Both refresh routines end with
' SelectWordDoc(True), which hands focus back to the Word window and resets
' m_rngInputStart/m_rngNextStart. WatchCursorPos then keeps those two ranges moving with the
' cursor, or resets them.
Option Explicit On

Imports Microsoft.Office.Interop
Imports System.Text.RegularExpressions
Imports System.Collections.Generic
Imports System.Runtime.InteropServices

Partial Public Class ctrRefWords_CW
    Inherits System.Windows.Forms.UserControl

    '呼び出し元ワードのウィンドウ

    '始動時のサインペアリストのコピー（再始動ボタン用）

    'テキスト入力処理用変数

    Private Sub subPartChar(ByVal blnOn As Boolean)
        ' Both branches rebuild the pair list from scratch out of the rows that stay visible, so
        ' it is emptied first.
        m_lstSignNamePair.Clear()

        If blnOn = True Then
            '表示切り替え　半角化
            Dim lstRmvIDX As New List(Of Integer)
            ' Every row is recorded in the filter store before any row is removed, so the restore
            ' branch can bring removed rows back later.
            For Each row As DataGridViewRow In dgvWord.Rows
                If row.IsNewRow Then Continue For

                Dim strFullSign As String = "" & dgvWord(COL_SIGN.Index, row.Index).Value
                Dim strFullName As String = "" & dgvWord(COL_NAME.Index, row.Index).Value
                Dim blnEdited As Boolean = CBool(dgvWord(COL_EDITED.Index, row.Index).Value)
                ' Rows are matched on both sign and name; a pair that is already stored only has
                ' its checked flag refreshed from the edited column, so repeated toggles do not
                ' pile up duplicates.
                Dim intIdx As Integer = m_lstALLName_Filter.FindIndex(Function(p) p.m_strSign = strFullSign AndAlso p.m_strName = strFullName)
                If intIdx = -1 Then
                    m_lstALLName_Filter.Add(New SignPair(strFullSign, strFullName, blnEdited))
                Else
                    m_lstALLName_Filter.Item(intIdx).m_blnChk = blnEdited
                End If
                ' Only names exactly one character long are removed from the grid. Their highlight
                ' is cleared under the key name & sign before the row goes.
                If strFullName.Length = 1 Then
                    If CBool(dgvWord(COL_HILIGHT.Index, row.Index).Value) = True Then
                        clsPatStory2BL_CW.subDelHighlight(m_dicOldHighlight, strFullName & strFullSign)
                    End If
                    lstRmvIDX.Add(row.Index)
                Else
                    m_lstSignNamePair.Add(New KeyValuePair(Of String, String)(strFullSign, strFullName))
                End If
            Next

            ' Rows are removed from the highest index down, so the row indices still waiting in
            ' lstRmvIDX are not shifted by earlier removals.
            For i As Integer = lstRmvIDX.Count - 1 To 0 Step -1
                dgvWord.Rows.RemoveAt(lstRmvIDX.Item(i))
            Next
        Else
            '表示切り替え　全角化
            Dim lstAdd = m_lstALLName_Filter.FindAll(AddressOf IsRestorePair).ToList
                For Each row As DataGridViewRow In dgvWord.Rows
                    If row.IsNewRow Then Continue For
                    Dim strSign As String = "" & dgvWord(COL_SIGN.Index, row.Index).Value
                    Dim strName As String = "" & dgvWord(COL_NAME.Index, row.Index).Value
                    Dim idx As Integer = lstAdd.FindIndex(Function(p) p.m_strSign = strSign AndAlso p.m_strName = strName)
                    ' A candidate that already has a visible row was entered by hand, so it is
                    ' dropped from lstAdd and not added a second time.
                    If idx <> -1 Then
                        '重複しているのは手入力内容
                        lstAdd.RemoveAt(idx)
                    End If
                    m_lstSignNamePair.Add(New KeyValuePair(Of String, String)(strSign, strName))
                Next
            ' Each stored pair still left becomes a new row with group Non, its stored checked
            ' flag, and its sign and name repeated in the trailing columns.
            If lstAdd.Count > 0 Then
                For Each ptn As SignPair In lstAdd
                    With dgvWord.Rows
                        '保存してあったサインペアをすべて追加する
                        .Add(ptn.m_strSign, ptn.m_strName, False, ptn.m_blnChk, SIGN_NAME_IN_GROUP.Non, ptn.m_strSign, ptn.m_strName)
                    End With
                    m_lstSignNamePair.Add(New KeyValuePair(Of String, String)(ptn.m_strSign, ptn.m_strName))
                Next

            End If

            ' The filter store is only emptied when neither the abbreviation mode nor the sign
            ' filter still needs it.
            Dim blnAbrv As Boolean = Abbreviated_OnOff()
            If blnAbrv = False AndAlso chkFilter_Sign.Checked = False Then
                m_lstALLName_Filter.Clear()
            End If
        End If

        ' The snapshot is refreshed after every toggle, so it always matches the grid as it now
        ' stands.
        m_lstSignNameCopy.Clear()
        m_lstSignNameCopy.AddRange(m_lstSignNamePair)

        '-------------------------------'
        ' 文書単位　サインネーム確定用  '
        '-------------------------------'
        m_rbn.GetlstSignNameInfo(m_oWin).Clear()
        Dim clsDocInfo As rbnCW.SignNameInfo2 = Nothing
        ' The per-document sign/name info is only updated when the ribbon holds an entry for this
        ' window; otherwise the rebuilt list stays local to the control.
        If m_rbn.m_dicDocBySignName.ContainsKey(m_oWin) Then
            clsDocInfo = m_rbn.m_dicDocBySignName.Item(m_oWin)

            clsDocInfo.subSignNameAdd(m_lstSignNamePair)
        End If
    End Sub
    ''' <summary>
    ''' Applies a custom comparer to the whole grid and then updates the header glyphs so that only
    ''' the chosen column shows a sort arrow. Unknown sort types leave the grid unchanged.
    ''' </summary>
    Private Sub SortGrid(typSort As RefDocWordsDgvSortComparer.SORT_TYPE)
        Dim focusColumn As DataGridViewColumn = Nothing
        Dim focusSort As SortOrder = SortOrder.None
        Dim intDispMode As Integer = -1
        Select Case typSort
            Case RefDocWordsDgvSortComparer.SORT_TYPE.Sign
                focusColumn = COL_SIGN
                focusSort = SortOrder.Ascending
            Case RefDocWordsDgvSortComparer.SORT_TYPE.Word
                focusColumn = COL_NAME
                focusSort = SortOrder.Ascending
            Case RefDocWordsDgvSortComparer.SORT_TYPE.Display
                ' Without a selected range there is no text to measure order of appearance
                ' against, so the display sort falls back to an ascending sign sort.
                If m_rngSelect Is Nothing Then
                    focusColumn = COL_SIGN
                    focusSort = SortOrder.Ascending
                Else
                    '最初の表示順をグリッドに保存してく
                    subSaveIndex()

                    focusColumn = COL_DISPLAY
                    focusSort = SortOrder.Ascending
                    intDispMode = COL_DISPLAY.Index
                    ' subSaveIndex has just written each row's first position into COL_DISPLAY, so
                    ' the comparer is switched to the Count type and given that column index to
                    ' sort on.
                    typSort = RefDocWordsDgvSortComparer.SORT_TYPE.Count
                End If
            Case Else
                Exit Sub
        End Select
        '空白は設定したSortOrderに関わらず後ろになるみたい
        dgvWord.Sort(New RefDocWordsDgvSortComparer(typSort, False, COL_NAME.Index, intDispMode, COL_SIGN.Index))
        ' Glyphs are cleared only on sortable columns other than the focus column; NotSortable
        ' columns are left as they are.
        For Each col As DataGridViewColumn In dgvWord.Columns
            If col.Equals(focusColumn) = False AndAlso col.SortMode <> DataGridViewColumnSortMode.NotSortable Then
                col.HeaderCell.SortGlyphDirection = SortOrder.None
            End If
        Next
        If focusColumn IsNot Nothing Then
            focusColumn.HeaderCell.SortGlyphDirection = focusSort
        End If

    End Sub
    ''' <summary>
    ''' Writes into COL_DISPLAY the position where each row's name &amp; sign first occurs in
    ''' m_rngSelect.Text, and removes rows that repeat a key. SortGrid relies on these values when
    ''' it sorts by display order.
    ''' </summary>
    Private Sub subSaveIndex()
        Dim dicAll As New Dictionary(Of String, Integer)
        Dim lstParam As New List(Of String)

        Dim lstRmvIDX As New List(Of Integer)
        For Each row As DataGridViewRow In dgvWord.Rows
            If row.IsNewRow Then Continue For

            Dim strSign As String = "" & dgvWord(COL_SIGN.Index, row.Index).Value
            Dim strName As String = "" & dgvWord(COL_NAME.Index, row.Index).Value
            strSign = strSign.Trim
            strName = strName.Trim
            Dim strKey As String = strName & strSign
            ' A row whose trimmed sign and name are both empty gets Integer.MaxValue, so it sorts
            ' after every real entry.
            If strKey.Length = 0 Then
                dgvWord(COL_DISPLAY.Index, row.Index).Value = Integer.MaxValue
            Else
                dgvWord(COL_DISPLAY.Index, row.Index).Value = 0
                ' Only the first row with a given key gets a position; later rows with the same
                ' key are queued for deletion.
                If dicAll.ContainsKey(strKey) = False Then
                    'グリッドのインデックスを記録しておく
                    dicAll.Add(strKey, row.Index)
                    lstParam.Add(strKey)
                Else
                    '重複するサインネームは行が削除される
                    lstRmvIDX.Add(row.Index)
                End If
            End If
        Next
        If dicAll.Count = 0 Then Exit Sub

        '対象範囲ストリングを空白に置換して順番探し
        Dim strAll As String = m_rngSelect.Text
        '長い順にソート
        lstParam = lstParam.OrderByDescending(Function(s) s.Length).ToList
        ' Keys are searched longest first, and each hit is overwritten with ideographic spaces. A
        ' shorter key inside a longer one, such as 太郎 inside 山田太郎, therefore cannot claim the
        ' longer key's spot and finds its own next occurrence instead.
        For Each strKey As String In lstParam
            Dim strKeyHit As String = Regex.Escape(strKey)
            Dim lst As MatchCollection = Regex.Matches("" & strAll, strKeyHit)
            Dim intDispKan As Integer = -1
            For Each oMatch As Match In lst
                Dim intPos As Integer = oMatch.Index
                Dim intLen As Integer = oMatch.Length
                Dim strSpace As String = clsUtil_CW.RepeatString(ChrW(12288), intLen)
                ' Match.Index is zero-based while Mid is one-based. For example, strAll "AB太郎C"
                ' with the hit at position 2 and length 2 becomes Left 2 chars "AB" + 2 spaces +
                ' Mid from 5 "C", so the text keeps its length.
                strAll = Microsoft.VisualBasic.Left(strAll, intPos) & strSpace & Mid(strAll, intPos + intLen + 1)
                If intDispKan = -1 Then intDispKan = intPos
                ' Only the first match of each key is used and blanked.
                Exit For
            Next
            ' A key that never appears gets 2147483645, which sorts after every found key but
            ' before the empty rows that hold Integer.MaxValue.
            If intDispKan = -1 Then intDispKan = 2147483645
            Dim intIDX As Integer = dicAll.Item(strKey)
            dgvWord(COL_DISPLAY.Index, intIDX).Value = intDispKan
        Next

        ' Duplicates are removed in descending index order, and only after all display values have
        ' been written through the indices stored in dicAll.
        lstRmvIDX = lstRmvIDX.OrderByDescending(Function(i) i).ToList
        For Each intIDX As Integer In lstRmvIDX
            dgvWord.Rows.RemoveAt(intIDX)
        Next

    End Sub

    ''' <summary>
    ''' Merges one sign/name occurrence into lstSignNameInfo, keyed on sign plus name. A new pair
    ''' creates an entry; a known pair only gains another original text (name followed by the
    ''' original sign text) and another document ID.
    ''' </summary>
    Private Sub AddSignName(ByVal lstSignNameInfo As List(Of clsPatStoryCW_BL.SignNameInfo), _
                            ByVal strDocID As String, _
                            ByVal strSign As String, ByVal strName As String, _
                            ByVal strOriginalSignText As String)
        Dim clsSignNameInfo As clsPatStoryCW_BL.SignNameInfo = Nothing
        Dim sbOriginal As String = strName & strOriginalSignText
        clsSignNameInfo = lstSignNameInfo.Find(Function(info) info.Sign = strSign AndAlso info.Name = strName)
        If clsSignNameInfo Is Nothing Then
            lstSignNameInfo.Add(New clsPatStoryCW_BL.SignNameInfo(strSign, strName, sbOriginal, strDocID))
        Else
            '既に追加済み　オリジナルの追加とIDの追加のみ
            clsSignNameInfo.AddOriginalSignName(sbOriginal)
            clsSignNameInfo.AddTargetDocID(strDocID)
        End If
    End Sub
    ''' <summary>
    ''' Replaces one pair with another in lst. kvpRmv is removed by value comparison of key and
    ''' value. kvpAdd is added only when its name is non-empty and it is not already present, so an
    ''' empty name turns the call into a plain removal.
    ''' </summary>
    Private Sub EditSignNameList(ByVal lst As List(Of KeyValuePair(Of String, String)), _
                                 ByVal kvpRmv As KeyValuePair(Of String, String), _
                                 ByVal kvpAdd As KeyValuePair(Of String, String))
        lst.Remove(kvpRmv)
        If kvpAdd.Value <> "" Then
            If lst.Contains(kvpAdd) = False Then
                lst.Add(kvpAdd)
            End If
        End If
    End Sub
    Private Sub AddKeyWordList(dicKeyWord As Dictionary(Of String, List(Of clsPatStoryCW_BL.DocWordData)), _
                               ByVal strID As String, _
                               twl As clsPatStory_DocCommon_CW.TextWordList)
        ' The list for strID is created and registered even when twl is Nothing, so callers always
        ' find an entry, possibly empty, under that ID.
        Dim lstTarget As List(Of clsPatStoryCW_BL.DocWordData) = Nothing
        '-------------------------------'
        ' キーワードリスト　人物追加    '
        '-------------------------------'
        If dicKeyWord.ContainsKey(strID) = True Then
            lstTarget = dicKeyWord.Item(strID)
        Else
            lstTarget = New List(Of clsPatStoryCW_BL.DocWordData)
            dicKeyWord.Add(strID, lstTarget)
        End If
        '-------------------------------'
        ' キーワードリスト 一般文書     '
        '-------------------------------'
        If twl IsNot Nothing Then
            lstTarget.AddRange(twl.WordCountList.OrderByDescending(AddressOf GetWordCountKey).Select(AddressOf ToDocWordData))
        End If
    End Sub

    '-------------------------------'
    ' サインネームの再設定          ' 
    '-------------------------------'
    Public Sub RefreshList(ByVal srType As rbnCW.START_R_TYPE, ByVal rngTarget As Word.Range, ByVal blnAdd As Boolean)
        ' m_blnLoaded and m_blnGridSetting stay off-state/on-state for the whole rebuild and are
        ' restored only after the previous selection has been found again.
        m_srType = srType
        m_rngSelect = rngTarget
        m_blnLoaded = False
        Dim strSign As String = ""
        Dim strName As String = ""
        Dim intDispMode As Integer = -1
        m_blnGridSetting = True
        '選択セル
        If dgvWord.SelectedCells.Count > 0 Then
            ' Only the first selected cell is remembered: its sign, name and column index, so the
            ' same cell can be reselected after SetKeyWord rebuilds the rows.
            Dim oCell As DataGridViewCell = dgvWord.SelectedCells(0)
            Dim intRow As Integer = oCell.RowIndex
            intDispMode = oCell.ColumnIndex
            strSign = "" & dgvWord(COL_SIGN.Index, intRow).Value
            strName = "" & dgvWord(COL_NAME.Index, intRow).Value
        End If
        SetKeyWord(blnAdd, False)
        '元のIDからグリッドのインデックスを取得
        If strName <> "" Then
            Dim row As DataGridViewRow
            For Each row In dgvWord.Rows
                If row.IsNewRow Then Continue For

                If strSign = "" & dgvWord(COL_SIGN.Index, row.Index).Value Then
                    If strName = "" & dgvWord(COL_NAME.Index, row.Index).Value Then
                        dgvWord.ClearSelection()
                        ' intDispMode holds the remembered column index here, so the reselected
                        ' cell sits in the same column as before; the grid is scrolled only when
                        ' that row is off screen.
                        Dim oCell As DataGridViewCell = row.Cells.Item(intDispMode)
                        oCell.Selected = True
                        If row.Displayed = False Then
                            dgvWord.FirstDisplayedScrollingRowIndex = row.Index
                        End If
                        Exit For
                    End If

                End If
            Next
        End If
        m_blnLoaded = True
        m_blnGridSetting = False
        'ただ一つ問題点
        'フォーカスがグリッド以外にシフトすることがある
        SelectWordDoc(True)

    End Sub

    ''' <summary>
    ''' Rebuilds the grid from a plain word list with no Word range. All per-window lists, rows and
    ''' highlights are cleared, then each word becomes an auto row with an empty sign.
    ''' </summary>
    Public Sub RefreshAbove(ByVal lstEntryWord As List(Of String))
        m_srType = rbnCW.START_R_TYPE.Pro
        m_rngSelect = Nothing
        m_blnLoaded = False

        m_rbn.GetlstSignNameInfo(m_oWin).Clear()
        m_rbn.GetlstDelUpText(m_oWin).Clear()
        dgvWord.Rows.Clear()
        ' Every stored highlight is removed before the dictionary is emptied, so none is left
        ' behind in the document when its record is dropped.
        clsPatStory2BL_CW.subDelHighlight(m_dicOldHighlight)
        m_dicOldHighlight.Clear()

        '-------------------------------'
        ' 文書単位　サインネーム確定用  '
        '-------------------------------'
        Dim clsDocInfo As rbnCW.SignNameInfo2 = Nothing
        If m_rbn.m_dicDocBySignName.ContainsKey(m_oWin) Then
            clsDocInfo = m_rbn.m_dicDocBySignName.Item(m_oWin)
        End If
        m_lstSignNamePair.Clear()
        m_lstSignNameCopy.Clear()
        m_lstALLName_Filter.Clear()
        Dim blnAuto As Boolean = True

        ' The same word may be added to the grid more than once, but the filter store keeps it
        ' only once because the lookup there matches on name alone.
        For Each strWord As String In lstEntryWord
            '仮に行を追加
            dgvWord.Rows.Add("", strWord, False, blnAuto, SIGN_NAME_IN_GROUP.Auto, "", strWord)
            m_lstSignNamePair.Add(New KeyValuePair(Of String, String)("", strWord))
            Dim intFind As Integer = m_lstALLName_Filter.FindIndex(Function(p) p.m_strName = strWord)
            If intFind = -1 Then
                m_lstALLName_Filter.Add(New SignPair("", strWord, False))
            End If
        Next
        ' The initial sign sort, the first-cell selection and the snapshot copy happen only when
        ' rows were added.
        If dgvWord.Rows.Count > 0 Then
            Dim typSort As RefDocWordsDgvSortComparer.SORT_TYPE = RefDocWordsDgvSortComparer.SORT_TYPE.Sign
            SortGrid(typSort)
            dgvWord.ClearSelection()
            dgvWord.Rows.Item(0).Cells.Item(0).Selected = True
            m_lstSignNameCopy.AddRange(m_lstSignNamePair)
        End If

        If clsDocInfo Is Nothing = False Then
            clsDocInfo.subSignNameAdd(m_lstSignNamePair)
        End If

        If chkFilter_Sign.Checked = True Then
            FilterGridData()
        End If

        ' The sign filter and then partial matching are reapplied to the fresh rows, so the grid
        ' reflects the current option settings.
        Dim blnAbrv As Boolean = Abbreviated_OnOff()
        If blnAbrv = True Then subPartMatch(blnAbrv)
        'ただ一つ問題点
        'フォーカスがグリッド以外にシフトすることがある
        m_blnLoaded = True
        m_blnGridSetting = False
        SelectWordDoc(True)
    End Sub

    ''' <summary>
    ''' Each insertion panel is usable only while its controlling checkbox is ticked.
    ''' </summary>
    Private Sub SetInsParaCtrlEnabled()
        pnlInsertWord.Enabled = chkUseInsertWord.Checked
        pnlInsTiming.Enabled = chkInsSignName.Checked
    End Sub

    ''' <summary>
    ''' Turns off the global key hook flag and moves focus back to the Word window. With blnResetPos
    ''' it also restarts input tracking at the current cursor, and nothing happens when no window is
    ''' attached.
    ''' </summary>
    Private Sub SelectWordDoc(Optional ByVal blnResetPos As Boolean = False)
        InterceptKeys.AllHook = False
        If m_oWin IsNot Nothing Then
            m_oWin.SetFocus()
            If blnResetPos = True Then
                ResetInputPos()
            End If
        End If

    End Sub

    Private Function IsKeyPressedEventAvailable() As Boolean
        Try
            ' Key handling is active only when the add-in allows use, the Word window is active,
            ' word insertion is allowed and no grid cell is being edited. A COM failure while
            ' reading the window state is treated as not available.
            Return (Globals.ThisAddIn_CW.AllowUse_App AndAlso m_oWin.Active AndAlso AllowInsertWord AndAlso Not m_blnGridEditing)
        Catch ex As COMException
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Leaves sign/name insert mode and anchors tracking at the start of the current selection.
    ''' m_rngInputStart marks where input began and m_rngNextStart the position one character after
    ''' it.
    ''' </summary>
    Private Sub ResetInputPos()
        m_blnIsSignNameInsMode = False

        Dim oSel As Word.Selection = m_oWin.Selection
        m_rngInputStart = oSel.Range
        m_rngInputStart.Collapse(Word.WdCollapseDirection.wdCollapseStart)
        ' A duplicate is used so that moving the next-position range does not move the input start
        ' as well.
        m_rngNextStart = m_rngInputStart.Duplicate
        MoveAfterStartRange()
        Dim intPut As Integer = -1
        If m_rngNextStart IsNot Nothing Then intPut = m_rngNextStart.Start
        WriteDebugLog("ResetInputPos", "開始位置リセット" _
                     & vbTab & "選択レンジStart=" & m_rngInputStart.Start _
                     & vbTab & "次レンジStart=" & intPut)
    End Sub
    ''' <summary>
    ''' Places m_rngNextStart one character after the input start. If Word does not put the range at
    ''' that offset, the next position is set to Nothing and WatchCursorPos stops adjusting it.
    ''' </summary>
    Private Sub MoveAfterStartRange()
        If m_rngInputStart Is Nothing Then Exit Sub
        Dim intOffset As Integer = m_rngInputStart.Start + 1
        m_rngNextStart.SetRange(intOffset, intOffset)
        If m_rngNextStart.Start <> intOffset Then m_rngNextStart = Nothing
    End Sub
    Private Sub WatchCursorPos()
        Try
            Dim doc As Word.Document = m_oWin.Document
            Dim oSel As Word.Selection = m_oWin.Selection
            Dim rngSel As Word.Range = oSel.Range
            Dim strSel As String = rngSel.Text

            Dim intStartIn As Integer = -1
            If m_rngInputStart IsNot Nothing Then intStartIn = m_rngInputStart.Start
            Dim intStartNext As Integer = -1
            If m_rngNextStart IsNot Nothing Then intStartNext = m_rngNextStart.Start
            Dim intCurPos As Integer = rngSel.Start
            Dim blnReset As Boolean = False
            ' Tracking restarts when there is no anchor yet or the cursor has moved before it. For
            ' example, with start 100 and next 101, a cursor at 99 resets, a cursor at 103 (more
            ' than next + 1) resets, and a cursor at 102 moves next to 103.
            If m_rngInputStart Is Nothing OrElse intCurPos < intStartIn Then
                'オープン時　 または　開始行より上に戻った
                blnReset = True
            ElseIf intStartNext >= 0 AndAlso _
                   intCurPos > intStartNext + 1 Then
                '終了行より下に移動した
                blnReset = True
            ElseIf m_rngNextStart IsNot Nothing Then
                ' The next position follows the cursor, one character ahead of it, so normal
                ' typing keeps tracking alive.
                m_rngNextStart.SetRange(intCurPos + 1, intCurPos + 1)
                WriteDebugLog("WatchCursorPos", "次位置調整" _
                             & vbTab & "選択レンジStart=" & intCurPos _
                             & vbTab & "選択レンジEnd=" & rngSel.End _
                             & vbTab & "選択レンジの内容=" & rngSel.Text _
                             & vbTab & "m_rngInputStart Is Nothing =" & (m_rngInputStart Is Nothing) _
                             & vbTab & "m_rngInputStart.Start=" & intStartIn _
                             & vbTab & "m_rngNextStart Is Nothing =" & (m_rngNextStart Is Nothing) _
                             & vbTab & "m_rngNextStart.Start=" & m_rngNextStart.Start)
            End If

            ' Before resetting, the text from the old anchor to the selection end is logged, and
            ' then the anchor is rebuilt at the current cursor.
            If blnReset = True Then
                Dim strTmp As String = ""
                If m_rngInputStart IsNot Nothing Then
                    Dim rngExp As Word.Range = m_rngInputStart.Duplicate
                    rngExp.End = rngSel.End
                    strTmp = rngExp.Text
                End If
                WriteDebugLog("WatchCursorPos", "開始位置再セット" _
                             & vbTab & "選択レンジStart=" & intCurPos _
                             & vbTab & "選択レンジEnd=" & rngSel.End _
                             & vbTab & "選択レンジの内容=" & rngSel.Text _
                             & vbTab & "m_rngInputStart Is Nothing =" & (m_rngInputStart Is Nothing) _
                             & vbTab & "m_rngInputStart.Start=" & intStartIn _
                             & vbTab & "m_rngNextStart Is Nothing =" & (m_rngNextStart Is Nothing) _
                             & vbTab & "m_rngNextStart.Start=" & intStartNext _
                             & vbTab & "Start～選択レンジEnd=" & strTmp)

                ResetInputPos()
                Exit Sub
            End If
            ' When no reset is needed, the range from the anchor to the selection end is only
            ' logged, and neither range is changed.
            Dim rngTtl As Word.Range = m_rngInputStart.Duplicate
            rngTtl.End = rngSel.End
            WriteDebugLog("WatchCursorPos", vbCrLf & "候補処理中：" & m_blnEnterEditing & vbCrLf _
                         & "カーソル位置：" & intCurPos & vbCrLf _
                         & "基準位置：" & intStartIn & vbCrLf _
                         & "範囲：" & rngTtl.Start & "～" & rngTtl.End & vbCrLf _
                         & "テキスト：" & rngTtl.Text & vbCrLf _
                         & "次位置：" & intStartNext)

        Catch ex As Exception
            ' Any failure while reading the window or ranges is logged at error level and
            ' swallowed, so a broken cursor watch does not interrupt the caller.
            clsLog_CW.WriteLog("ctrRefWords_CW.WatchCursorPos", clsLog_CW.ERR_LEVEL.ERR, ex.ToString)
        End Try
    End Sub

End Class

' Builds a Word dialog that lists the name-plus-sign expressions and bare alphanumeric words found
' in a selected document range, lets the user edit names and signs in a grid, and writes the
' edited text back into the range. The constructor snapshots the range text and calls SetForm,
' which scans the text, fills dgvWords, sorts the rows and flags duplicate signs. The position
' check column drives HilightWord, which shades or restores occurrences in the document and
' records their previous highlight colors in m_dicOldHighlight. OK runs Check_Exec, which replaces
' every changed original text inside one custom undo record. Every close passes through CloseForm,
' which saves user settings, drops highlights unless they are meant to stay, and unhooks the
' document Shutdown handler.
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop

Public Class dlgSelectInsNameBySign_CW
    Inherits System.Windows.Forms.Form
    Private Const TIP_ALL_CHECK As String = "选择所有附图标记作为对象。"
    Private Const TIP_ALL_UNCHECK As String = "取消选择作为目标的附图标记。"

    Private m_oWin As Word.Window
    Private m_rngTarget As Word.Range
    ''' <summary>
    ''' Snapshot of the target text taken in the constructor. Check_Exec refuses to write if the
    ''' range text no longer equals it.
    ''' </summary>
    Private m_strRngText As String
    ''' <summary>
    ''' Set in SetForm once at least one grid row exists. Until then CheckB_Abbreviated changes do
    ''' not rebuild the grid, so the constructor's own Checked assignment does not call SetForm a
    ''' second time.
    ''' </summary>
    Private m_blnReady As Boolean = False
    ''' <summary>
    ''' Combo box editor currently open in the grid, kept so CellEndEdit can detach the mouse-wheel
    ''' handler that was added when the editor was shown.
    ''' </summary>
    Private m_cbc As DataGridViewComboBoxEditingControl = Nothing
    ''' <summary>
    ''' Lets FormClosing pass. It stays False until CloseForm runs, so any other close request is
    ''' cancelled and rerouted through CloseForm.
    ''' </summary>
    Private m_blnClosing As Boolean = False
    ''' <summary>
    ''' VSTO wrapper of the window's document, held so its Shutdown handler can be removed on close
    ''' or before SetForm hooks it again.
    ''' </summary>
    Private m_doc As Microsoft.Office.Tools.Word.Document = Nothing
    ''' <summary>
    ''' Copy of the specification's SIGN item range, if one is found. Check_Exec warns when the
    ''' target overlaps it.
    ''' </summary>
    Private m_RngSign As Word.Range = Nothing
    ''' <summary>
    ''' Palette cycled by HilightWord. Each newly checked position row takes the next color,
    ''' wrapping back to the first after the fourteenth.
    ''' </summary>
    Private m_ARY_COLOR2() As Word.WdColor = {Word.WdColor.wdColorYellow, _
                                              Word.WdColor.wdColorTurquoise, _
                                              Word.WdColor.wdColorPaleBlue, _
                                              Word.WdColor.wdColorAqua, _
                                              Word.WdColor.wdColorLightTurquoise, _
                                              Word.WdColor.wdColorLightOrange, _
                                              Word.WdColor.wdColorPlum, _
                                              Word.WdColor.wdColorRed, _
                                              Word.WdColor.wdColorPink, _
                                              Word.WdColor.wdColorLavender, _
                                              Word.WdColor.wdColorLime, _
                                              Word.WdColor.wdColorLightGreen, _
                                              Word.WdColor.wdColorSeaGreen, _
                                              Word.WdColor.wdColorGray40}
    ''' <summary>
    ''' Maps each range HilightWord has shaded to the highlight color index it had before, so
    ''' subDelHighlight can restore it. Keys are Range objects, so lookups compare Start and End
    ''' instead of object identity.
    ''' </summary>
    Private m_dicOldHighlight As New Dictionary(Of Word.Range, Word.WdColorIndex)
    ''' <summary>
    ''' Next palette index. It only moves forward and is reset to 0 when it reaches the palette
    ''' length.
    ''' </summary>
    Private m_intColorIndex As Integer = 0
    Private m_rbn As rbnCW
    ''' <summary>
    ''' Set by the Load event. The button handlers and CheckB_posi ignore events before that, so
    ''' values set during construction are not treated as user actions or saved.
    ''' </summary>
    Private m_blnLoaded As Boolean = False

    ''' <summary>
    ''' Stores the window, ribbon and target range, restores the abbreviated option from the user
    ''' parameters and builds the grid at once, so the dialog is filled before it is shown.
    ''' </summary>
    Public Sub New(rbn As rbnCW, ByVal oWin As Word.Window, ByVal rngTarget As Word.Range)
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        m_oWin = oWin
        m_rbn = rbn
        m_rngTarget = rngTarget
        ' Taken before anything edits the document, because Check_Exec compares against it.
        m_strRngText = m_rngTarget.Text
        ' Set while m_blnReady is still False, so the CheckedChanged handler does not call
        ' SetForm; SetForm runs explicitly on the next line.
        CheckB_Abbreviated.Checked = clsUtil_CW.ConvStrToBln(m_htParaUser.Item("CHECK_ABBREVIATED"))
        SetForm()
    End Sub

    ''' <summary>
    ''' Exposes m_blnReady, which stays False when SetForm found nothing to list.
    ''' </summary>
    Public ReadOnly Property Ready() As Boolean
        Get
            Return m_blnReady
        End Get
    End Property

    Private Sub dlgSelectInsNameBySign_CW_Load(sender As Object, e As EventArgs) Handles Me.Load
        m_blnLoaded = True
    End Sub

    ''' <summary>
    ''' Reselects the target once the dialog appears, so the Word selection shows the range being
    ''' processed.
    ''' </summary>
    Private Sub dlgSelectInsNameBySign_CW_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If m_rngTarget IsNot Nothing Then
            m_rngTarget.Select()
        End If
    End Sub

    ''' <summary>
    ''' The first close request is cancelled and handed to CloseForm, which sets m_blnClosing and
    ''' calls Close again; that second pass is let through.
    ''' </summary>
    Private Sub dlgSelectInsNameBySign_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Not m_blnClosing Then
            e.Cancel = True
            CloseForm()
        End If
    End Sub

    Private Sub cmdAllCheck_Click(sender As Object, e As EventArgs) Handles cmdAllCheck.Click
        Try
            If Not m_blnLoaded Then Exit Sub
            SetAllCheck(True)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectInsNameBySign.cmdAllCheck_Click", ex)
        End Try
    End Sub

    Private Sub cmdAllUnCheck_Click(sender As Object, e As EventArgs) Handles cmdAllUnCheck.Click
        Try
            If Not m_blnLoaded Then Exit Sub
            SetAllCheck(False)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectInsNameBySign.cmdAllUnCheck_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Clears every position flag. Each position cell returns to its row's word-cell color, with a
    ''' light-yellow selection color for light-yellow rows and white otherwise, matching how SetForm
    ''' colored them.
    ''' </summary>
    Private Sub cmdAllUnCheck_posi_Click(sender As Object, e As EventArgs) Handles cmdAllUnCheck_posi.Click
        Try
            If Not m_blnLoaded Then Exit Sub
            Dim intRow As Integer
            For intRow = 0 To dgvWords.Rows.Count - 1
                dgvWords.Rows(intRow).Cells(COL_POSITION.Index).Value = False
                Dim objColor As System.Drawing.Color = dgvWords.Rows(intRow).Cells(COL_WORD.Index).Style.BackColor
                dgvWords.Rows(intRow).Cells(COL_POSITION.Index).Style.BackColor = objColor
                If dgvWords.Rows(intRow).DefaultCellStyle.BackColor = System.Drawing.Color.LightYellow Then
                    dgvWords.Rows(intRow).Cells(COL_POSITION.Index).Style.SelectionBackColor = dgvWords.Rows(intRow).DefaultCellStyle.BackColor
                Else
                    dgvWords.Rows(intRow).Cells(COL_POSITION.Index).Style.SelectionBackColor = System.Drawing.Color.White
                End If
            Next
            ' Restores the highlight colors recorded by HilightWord for all rows at once, then
            ' reselects the target.
            clsPatStory2BL_CW.subDelHighlight(m_dicOldHighlight)
            If m_rngTarget IsNot Nothing Then
                m_rngTarget.Select()
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectInsNameBySign.cmdAllUnCheck_posi_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' The dialog closes only when Check_Exec returns True. Validation failures and declined
    ''' warnings leave it open.
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Try
            If Check_Exec() Then CloseForm()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectInsNameBySign.cmdOK_Click", ex)
        End Try
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        CloseForm()
    End Sub

    ''' <summary>
    ''' Makes combo box cells accept typed text and attaches a wheel handler. The editor is kept in
    ''' m_cbc so CellEndEdit can detach the handler.
    ''' </summary>
    Private Sub dgvWords_EditingControlShowing(sender As Object, _
                                              e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) _
                                            Handles dgvWords.EditingControlShowing
        Try
            If TypeOf e.Control IsNot DataGridViewComboBoxEditingControl Then
                Exit Sub
            End If

            Dim cbc As DataGridViewComboBoxEditingControl = _
                DirectCast(e.Control, DataGridViewComboBoxEditingControl)
            ' DropDown style makes the combo editable, so a name that is not in the list can be
            ' typed.
            cbc.DropDownStyle = ComboBoxStyle.DropDown

            m_cbc = cbc
            AddHandler m_cbc.MouseWheel, AddressOf dataGridViewComboBox_MouseWheel
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectInsNameBySign.dgvWords_EditingControlShowing", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Detaches the wheel handler from the closing editor. When a sign cell was left with non-blank
    ''' text, it then checks that row's target column, so an edited sign is included in the
    ''' write-back.
    ''' </summary>
    Private Sub dgvWords_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles dgvWords.CellEndEdit
        If m_cbc IsNot Nothing Then
            RemoveHandler m_cbc.MouseWheel, AddressOf dataGridViewComboBox_MouseWheel
            m_cbc = Nothing
        End If
        Dim intCol As Integer = e.ColumnIndex
        If intCol = COL_SIGN.Index Then
            If clsUtil_CW.TrimMultiLine("" & dgvWords(COL_SIGN.Index, e.RowIndex).Value) <> "" Then
                dgvWords(COL_SEL.Index, e.RowIndex).Value = True
            End If
        End If
    End Sub

    Private Sub dgvWords_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles dgvWords.CellValidating

    End Sub

    ''' <summary>
    ''' A wheel turn over the open combo box ends the edit and commits the current value.
    ''' </summary>
    Private Sub dataGridViewComboBox_MouseWheel(ByVal sender As Object, ByVal e As EventArgs)
        dgvWords.EndEdit()
    End Sub

    ''' <summary>
    ''' Entering a word cell sends F4, which opens the combo box list. Header-row indices below 0
    ''' are ignored.
    ''' </summary>
    Private Sub dgvWords_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvWords.CellEnter
        Try
            If e.RowIndex < 0 Then
                Exit Sub
            End If
            If e.ColumnIndex = COL_WORD.Index Then
                SendKeys.Send("{F4}")
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectInsNameBySign.dgvWords_CellEnter", ex)
        End Try
    End Sub

    Private Sub dgvWords_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles dgvWords.CurrentCellDirtyStateChanged
        Try
            ' Check box edits would otherwise stay uncommitted until the cell loses focus.
            ' Committing here makes Value hold the new state immediately.
            If dgvWords.IsCurrentCellDirty AndAlso TypeOf (dgvWords.Columns(dgvWords.CurrentCell.ColumnIndex)) Is DataGridViewCheckBoxColumn Then
                dgvWords.CommitEdit(DataGridViewDataErrorContexts.Commit)
                Dim strWord As String = Trim(dgvWords.CurrentRow.Cells(COL_WORD.Index).Value)
                Dim strSign As String = Trim(dgvWords.CurrentRow.Cells(COL_SIGN.Index).Value)
                ' Rows without a sign are never highlighted or unhighlighted.
                If strSign.Length > 0 Then
                    If CType(dgvWords.CurrentCell.Value, Boolean) Then
                        Dim rngHi As Word.Range = Nothing
                        If dgvWords.CurrentCell.ColumnIndex = COL_POSITION.Index Then
                            ' When the position box is checked, occurrences of name+sign in the
                            ' target are shaded. rngHi returns the first shaded range, which is
                            ' scrolled into view after the target is reselected.
                            subLinePlusColor(strWord, strSign, dgvWords.CurrentRow.Index, rngHi)
                            If m_rngTarget IsNot Nothing Then
                                m_rngTarget.Select()
                            End If
                            If rngHi IsNot Nothing Then
                                m_oWin.ScrollIntoView(rngHi)
                            End If
                        End If
                    Else
                        If dgvWords.CurrentCell.ColumnIndex = COL_POSITION.Index Then
                            ' When the position box is unchecked, the cell colors are reset and
                            ' the highlights recorded for this name+sign are restored.
                            subLineDelColor("" & strWord & strSign, dgvWords.CurrentRow.Index)
                            If m_rngTarget IsNot Nothing Then
                                m_rngTarget.Select()
                            End If
                        End If
                    End If
                End If
            End If

            ' A second pass commits target-column and word-combo edits as soon as they change. A
            ' checkbox already committed above is no longer dirty here.
            Dim dgv As DataGridView = DirectCast(sender, DataGridView)
            If dgv.IsCurrentCellDirty Then
                Select Case dgv.CurrentCell.ColumnIndex
                    Case COL_SEL.Index, COL_WORD.Index
                        dgv.CommitEdit(DataGridViewDataErrorContexts.Commit)
                End Select
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectInsNameBySign.dgvWords_CurrentCellDirtyStateChanged", ex)
        End Try
    End Sub


    ''' <summary>
    ''' Handling this event keeps the grid from showing its default data-error dialog.
    ''' </summary>
    Private Sub dgvWords_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dgvWords.DataError
        e.Cancel = False
    End Sub

    Private Sub dgvWords_SortCompare(sender As Object, e As DataGridViewSortCompareEventArgs) Handles dgvWords.SortCompare
        ' 並べ替え手順：
        ' 1. 対象列(COL_SEL): 対象"True" > 対象 "False"
        ' 2.       (COL_SIGN): 番号
        ' 3.       (COL_WORD): 名称
        Dim intDirection As Integer = 0
        ' On every column's sort, checked rows go before unchecked ones: the result is -1 when
        ' only row 1 is checked and 1 when only row 2 is.
        Dim blnChk1 As Boolean = CType(dgvWords(COL_SEL.Name, e.RowIndex1).Value, Boolean)
        Dim blnChk2 As Boolean = CType(dgvWords(COL_SEL.Name, e.RowIndex2).Value, Boolean)
        If blnChk1 Xor blnChk2 Then
            If blnChk1 Then
                intDirection = -1
            Else
                intDirection = 1
            End If
        End If

        ' Signs are compared through SignNumSortKey rather than by plain text order.
        Dim skey1 As New clsPatStory_Common_CW_BL.SignNumSortKey("" & dgvWords(COL_SIGN.Name, e.RowIndex1).Value)
        Dim skey2 As New clsPatStory_Common_CW_BL.SignNumSortKey("" & dgvWords(COL_SIGN.Name, e.RowIndex2).Value)
        Dim s As Integer = skey1.CompareTo(skey2)
        Dim h As Integer = 0
        Dim strWord1 As String = CType(dgvWords(COL_WORD.Name, e.RowIndex1).Value, String)
        Dim strWord2 As String = CType(dgvWords(COL_WORD.Name, e.RowIndex2).Value, String)

        ' The word comparison yields -1 when the first word is greater, so the greater word comes
        ' first wherever h is used unchanged.
        If strWord1 > strWord2 Then
            h = -1
        ElseIf strWord1 < strWord2 Then
            h = 1
        End If


        ' Sorting the target column always shows a descending glyph and keeps intOrder at 1. Other
        ' columns use -1 when their glyph is descending, which flips both the check key and the
        ' secondary key.
        Dim intOrder As Integer = 1
        If e.Column.Index = COL_SEL.Index Then
            e.Column.HeaderCell.SortGlyphDirection = SortOrder.Descending
        Else
            If e.Column.HeaderCell.SortGlyphDirection = SortOrder.Descending Then
                intOrder = -1
            End If
        End If

        ' Keys are tried in order and the first nonzero one decides. Example: in an ascending sign
        ' sort where only row 1 is checked, the first key is -1 × 1, so row 1 comes first and the
        ' signs are never compared.
        Dim ary As New List(Of Integer)
        ary.Add(intDirection * intOrder)
        Select Case e.Column.Index
            Case COL_SEL.Index
                ary.Add(s)
                ary.Add(h)
            Case COL_SIGN.Index
                ary.Add(s)
                ary.Add(h * intOrder)
            Case COL_WORD.Index
                ary.Add(h)
                ary.Add(s * intOrder)
            ' Other columns fall back to the grid's default comparison, since Handled stays False.
            Case Else
                Exit Sub
        End Select

        For Each flg As Integer In ary
            If flg <> 0 Then
                e.SortResult = flg
                e.Handled = True
                Exit Sub
            End If
        Next
        e.SortResult = 0
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Stores the keep-highlight option as "1" or "0" and saves it immediately. SetForm sets
    ''' Checked during construction, before m_blnLoaded is True, so that assignment does not trigger
    ''' a save.
    ''' </summary>
    Private Sub CheckB_posi_CheckedChanged(sender As Object, e As EventArgs) Handles CheckB_posi.CheckedChanged
        Try
            If m_blnLoaded Then
                If CheckB_posi.Checked Then
                    m_htParaUser.Item("PARA_NAME_BY_SIGN_SAVE") = "1"
                Else
                    m_htParaUser.Item("PARA_NAME_BY_SIGN_SAVE") = "0"
                End If
                clsUtil_CW.SaveAppUserPara(m_htParaUser)
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectInsNameBySign.CheckB_posi_CheckedChanged", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Regex.Replace callback for digit groups separated by commas. After ConvNarrowChar, the
    ''' groups after the first are read until one is not three characters long; if any group read
    ''' this way is "000", the whole match becomes a line feed, otherwise it is kept. "1,000" and
    ''' "1,234,000" become line feeds, while "12,34" stays because "34" stops the scan.
    ''' </summary>
    Private Function GetReplCharFromNum(ByVal m As Match) As String
        Dim strNum As String = "" & m.Value
        Dim strNarrowText As String = clsUtil_CW.ConvNarrowChar(strNum)
        Dim ary() As String = Split(strNarrowText, ",")
        Dim intCount As Integer = ary.Length
        If intCount > 1 Then
            Dim blnFound As Boolean = False
            Dim intIdx As Integer
            Dim strTarget As String
            For intIdx = 1 To intCount - 1
                strTarget = ary(intIdx)
                If strTarget.Length = 3 Then
                    If strTarget = "000" Then
                        blnFound = True
                    End If
                Else
                    Exit For
                End If
            Next
            If blnFound Then
                Return vbLf
            End If
        End If
        Return strNum
    End Function

    ''' <summary>
    ''' Rebuilds the whole grid from the target text. It collects known sign-name spellings that
    ''' occur there, drops those found only inside longer ones and optionally merges abbreviations.
    ''' It then strips them, along with reference, number and unit expressions, and lists the
    ''' remaining alphanumeric words with an empty sign. It is called from the constructor and again
    ''' whenever the abbreviated option changes after the first build.
    ''' </summary>
    Private Sub SetForm()
        tip.SetToolTip(Me.cmdAllCheck, TIP_ALL_CHECK)
        tip.SetToolTip(Me.cmdAllUnCheck, TIP_ALL_UNCHECK)
        tip.SetToolTip(Me.cmdOK, "保存输入内容，并关闭界面")
        tip.SetToolTip(Me.cmdCancel, "放弃输入内容，并关闭界面")

        clsPatStory_Common_CW_BL.SetGridElementSizeByDpi(dgvWords)

        ' The wait form stays up until the Finally block closes it, including when an error is
        ' reported.
        Dim frmWait As frmWait_CW = Nothing
        frmWait = New frmWait_CW(Me)
        frmWait.ShowMsg("处理中．．．", False)
        frmWait.Update()

        Try
            Dim strSignNameSep As String
            ' On a rebuild, highlights from the previous grid are restored first, because the
            ' position rows they belong to are about to be cleared.
            If m_dicOldHighlight.Count > 0 Then
                clsPatStory2BL_CW.subDelHighlight(m_dicOldHighlight)
            End If
            ' Sets the option checkbox from the saved parameter. Any save its handler triggers
            ' after load writes back the same value.
            If Not clsUtil_CW.ConvStrToBln(m_htParaUser.Item("PARA_NAME_BY_SIGN_SAVE")) Then
                CheckB_posi.Checked = False
            Else
                CheckB_posi.Checked = True
            End If

            Dim objApp As ThisAddIn_CW = Globals.ThisAddIn_CW
            Dim lstDistinct As New List(Of KeyValuePair(Of String, String))
            lstDistinct.AddRange(From c As KeyValuePair(Of String, String) In m_rbn.GetlstSignNameInfo(m_oWin) _
                            Where c.Key <> "" AndAlso c.Value <> "")
            Dim strRngText As String = m_rngTarget.Text
            ' Reads the specification layout of the window. When it exists, the SIGN item range is
            ' copied for the overlap check in Check_Exec.
            Dim rng As New clsPatStoryCW_BL.DocRange(m_oWin, False)
            Dim spd As clsPatStory_DocCommon_CW.SpecificationData = rng.SpecificationDocData
            If spd IsNot Nothing Then
                Dim lst As List(Of clsPatStoryCW_BL.ItemRangeInfo) = rng.SpecItemRangeList
                Dim inf As clsPatStoryCW_BL.ItemRangeInfo = lst.Find(Function(x As clsPatStoryCW_BL.ItemRangeInfo) x.ID = "SIGN")
                If inf IsNot Nothing Then
                    m_RngSign = inf.ItemRange.Duplicate
                End If

            End If
            Dim lstOrg As New List(Of String)
            ' Comma-grouped numbers with a "000" group are turned into line feeds before any
            ' matching (see GetReplCharFromNum).
            strRngText = Regex.Replace("" & strRngText, "\d+([,，]\d+)+", AddressOf GetReplCharFromNum)

            Dim infClaimWords As New clsPatStory_Common_CW_BL.ClaimWordsInfo(True)
            Dim lstNameSign As New List(Of KeyValuePair(Of String, String))
            ' Joins a name and a sign into one string; Regex.Split splits it again later, and none
            ' of these characters are special in a pattern.
            strSignNameSep = "●▲＠●"
            Dim lstSignInfo As New List(Of clsPatStoryCW_BL.SignNameInfo)
            ' GetFormSign fills lstSignInfo with the sign-name entries. Each entry may carry
            ' several original spellings in OriginalSignNameList.
            Dim strDocSign As String = clsPatStoryCW_BL.GetFormSign(m_oWin, m_rbn, rng, infClaimWords, lstSignInfo)
            For Each inf_SignName As clsPatStoryCW_BL.SignNameInfo In lstSignInfo
                Dim strName As String = ""
                Dim strSign As String = ""
                ' strName and strSign are declared outside this loop. A value set for one spelling
                ' therefore carries over to the next spelling of the same entry when no branch
                ' assigns.
                For intIdx As Integer = 0 To inf_SignName.OriginalSignNameList.Count - 1
                    Dim strOriginalSignName As String = inf_SignName.OriginalSignNameList(intIdx)
                    ' A spelling equal to Name & Sign is split that way. Otherwise the stricter
                    ' pattern splits off the trailing sign list; it needs at least one separator
                    ' such as a comma or a range word. For example, "装置10,12" gives the sign
                    ' "10,12" and the name "装置".
                    If strOriginalSignName = inf_SignName.Name & inf_SignName.Sign Then
                        strName = inf_SignName.Name
                        strSign = inf_SignName.Sign
                    Else
                        Dim m1 As Match = Regex.Match("" & strOriginalSignName, "(?<SIGN>[\(（]?[\dA-Za-z]+(\-[\dA-Za-z]+)*['’]?((乃至|[，,、､和的或与至到及～‐－―\-])[\dA-Za-z]+(\-[\dA-Za-z]+)*['’]?)+[\)）]?)$")
                        If m1.Success Then
                            strSign = m1.Value
                            strName = Microsoft.VisualBasic.Left(strOriginalSignName, strOriginalSignName.Length - strSign.Length)
                        End If
                    End If

                    ' Only spellings that occur in the cleaned target text are kept. When no
                    ' earlier branch set a split, a looser pattern with an optional separator part
                    ' takes the trailing sign. If even that fails, the entry's own Name and Sign
                    ' are used.
                    If Regex.IsMatch("" & strRngText, Regex.Escape(strOriginalSignName)) Then
                        If strName = "" AndAlso strSign = "" Then
                            Dim m1 As Match = Regex.Match("" & strOriginalSignName, "(?<SIGN>[\(（]?[\dA-Za-z]+(\-[\dA-Za-z]+)*['’]?((乃至|[，,、､和的或与至到及～‐－―\-])[\dA-Za-z]+(\-[\dA-Za-z]+)*['’]?)*[\)）]?)$")
                            If m1.Success Then
                                strSign = m1.Value
                                strName = Microsoft.VisualBasic.Left(strOriginalSignName, strOriginalSignName.Length - strSign.Length)
                            Else
                                strName = inf_SignName.Name
                                strSign = inf_SignName.Sign
                            End If
                        End If

                        ' Find returns a default pair whose Value is Nothing when no entry has
                        ' this key, so each spelling is stored only once.
                        Dim kvp1 As KeyValuePair(Of String, String) = lstNameSign.Find(Function(x) x.Key = strOriginalSignName)
                        If kvp1.Value Is Nothing Then
                            Dim kvp As New KeyValuePair(Of String, String)(strOriginalSignName, strName & strSignNameSep & strSign)
                            lstNameSign.Add(kvp)
                        End If
                    End If
                Next
            Next
            ' strDocText is a scratch copy, used only to test which keys still occur once longer
            ' keys have been blanked out.
            Dim strDocText As String = strRngText
            Dim lstNameSort As New List(Of KeyValuePair(Of String, String))

            ' Keys are processed longest first. Each occurrence is overwritten with the same
            ' number of full-width spaces, so the indexes of later matches stay valid. A shorter
            ' key found only inside a longer one then matches nothing and is dropped: with keys
            ' "AB10" and "B10" and text containing only "AB10", "B10" is removed.
            lstNameSort = (From c As KeyValuePair(Of String, String) In lstNameSign Order By c.Key.Length Descending).ToList
            For Each infNewName As KeyValuePair(Of String, String) In lstNameSort
                Dim strKey As String = infNewName.Key
                Dim ms As MatchCollection = Regex.Matches("" & strDocText, Regex.Escape(strKey))
                If ms.Count < 1 Then
                    ' The loop walks the sorted copy, so removing from lstNameSign here does not
                    ' disturb the iteration.
                    lstNameSign.Remove(infNewName)
                Else
                    For Each m As Match In ms
                        Dim intIdx As Integer = m.Index
                        Dim intLen As Integer = m.Length
                        Dim strSpace As String = clsUtil_CW.RepeatString("　", intLen)
                        strDocText = Microsoft.VisualBasic.Left(strDocText, intIdx) & strSpace & Mid(strDocText, intIdx + intLen + 1)
                    Next
                End If
            Next

            ' With the abbreviated option on, entries sharing a sign are compared. (sign, name)
            ' pairs are sorted by SignNumSortKey and then by name length, shortest first.
            If CheckB_Abbreviated.Checked Then
                Dim lstShortName As New List(Of KeyValuePair(Of String, String))
                For Each kvp As KeyValuePair(Of String, String) In lstNameSign
                    Dim str As String = kvp.Value
                    Dim s() As String = Regex.Split("" & str, strSignNameSep)
                    If s.Length > 1 Then
                        If s(1).Length > 0 Then
                            lstShortName.Add(New KeyValuePair(Of String, String)(s(1), s(0)))
                        End If
                    End If
                Next
                ' 同じ符号は、長いものを優先して残す
                lstShortName = (From x In lstShortName Order By New clsPatStory_Common_CW_BL.SignNumSortKey(x.Key) Ascending, x.Value.Length Ascending Select x).ToList()
                ' Two entries may have the same sign, with the earlier, not-longer name forming
                ' the tail of the later name; in that case the later entry is removed from
                ' lstNameSign. Example: sign "10" with names "B" and "AB": "B" equals Right("AB",
                ' 1), so the "AB" entry is dropped.
                For intIdx As Integer = 0 To lstShortName.Count - 2
                    For intIdx2 As Integer = intIdx + 1 To lstShortName.Count - 1
                        Dim kvp As KeyValuePair(Of String, String) = lstShortName(intIdx)
                        If kvp.Key = lstShortName(intIdx2).Key Then
                            Dim strName1 As String = lstShortName(intIdx).Value
                            Dim strName2 As String = lstShortName(intIdx2).Value
                            If strName1 = Microsoft.VisualBasic.Right(strName2, Len(kvp.Value)) Then
                                Dim strFindSign As String = lstShortName(intIdx2).Key
                                Dim strFindName As String = lstShortName(intIdx2).Value
                                Dim kvp2 As KeyValuePair(Of String, String) = lstNameSign.Find(Function(x As KeyValuePair(Of String, String)) x.Value = strFindName & strSignNameSep & strFindSign)
                                If kvp2.Key IsNot Nothing Then
                                    lstNameSign.Remove(kvp2)
                                End If
                            End If
                        End If
                    Next
                Next
            End If

            ' Each kept spelling is replaced by a line feed in the target text, longest first, so
            ' a shorter spelling cannot cut into a longer one. The remaining text is later scanned
            ' for bare words.
            Dim lstNameDistinct As IEnumerable(Of KeyValuePair(Of String, String)) = (From c As KeyValuePair(Of String, String) In lstNameSign Order By c.Key.Length Descending).Distinct
            For Each kvpName As KeyValuePair(Of String, String) In lstNameDistinct
                strRngText = Replace(strRngText, kvpName.Key, vbLf)
            Next

            ' Reference expressions are collected before the text is altered further, so they can
            ' be removed again after the number filters. These are bracketed paragraph numbers and
            ' numbered figure, table, formula, claim, embodiment or patent literature references,
            ' optionally with a second number joined by a range or list word.
            Dim moc As MatchCollection = Regex.Matches("" & strRngText, "(【\d+】|([图表化数]|公式|权利要求\s*#\s*|权利要求|实施例|非?专利文献)\d+[ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω'’\-－]?((乃至|以及|或者|或是|[或到从和与及至到]|[～‐－―\-])\d+[ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω'’\-－]?)?)")
            For Each m As Match In moc
                lstOrg.Add(m.Value)
            Next

            ' Dotted numbers, comma-grouped numbers, "第" ordinals and the reference expressions
            ' become line feeds, so their digits are not reported as words.
            strRngText = Regex.Replace("" & strRngText, "[0-9]+([\.][0-9]+)+", vbLf)
            strRngText = Regex.Replace("" & strRngText, "[0-9]+([,][0-9]+)+", vbLf)
            strRngText = Regex.Replace("" & strRngText, "第\d+", vbLf)
            strRngText = Regex.Replace("" & strRngText, "(【\d+】|([图表化数]|公式|权利要求\s*#\s*|权利要求|实施例|非?专利文献)\d+[ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω'’\-－]?((乃至|以及|或者|或是|[或到从和与及至到]|[～‐－―\-])\d+[ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω'’\-－]?)?)", vbLf)

            ' Builds the unit alternation from the fixed prefixed units, the built-in list and the
            ' WORD column of infClaimWords.dtUnit. Units are ordered longest first so a longer
            ' unit wins over a shorter one at the same spot, and empty entries are skipped.
            Dim strUnitKey As String = "[毫|微|纳|皮](米|秒|千克|公斤)"

            Dim lstUnit As New List(Of String)({"%", "％", "℃", _
                                                "小时", "分钟", "秒", "年", "月", "日", _
                                                "页", "度"})
            Dim lstUnit2 As List(Of String) = (From r As DataRow In infClaimWords.dtUnit.Rows Select CStr("" & r("WORD"))).ToList

            lstUnit.AddRange(lstUnit2)
            lstUnit = (From c As String In lstUnit Order By c.Length Descending Select c).ToList
            For Each str2 As String In lstUnit
                If str2 <> "" Then
                    strUnitKey = strUnitKey & "|" & Regex.Escape(str2)
                End If
            Next
            strUnitKey = "(" & strUnitKey & ")"

            ' Numbers or numeric ranges directly followed by a unit are removed; for example,
            ' "5至10℃" becomes a line feed.
            strRngText = Regex.Replace("" & strRngText, "[\-\d\.,]+((乃至|[至到～])[\-\d\.,]+)?" & strUnitKey, vbLf)

            ' Collected references are removed once more, longest first.
            Dim lstSt As IEnumerable(Of String) = (From str2 As String In lstOrg Order By str2.Length Descending Distinct)
            For Each str2 As String In lstSt
                strRngText = Regex.Replace("" & strRngText, Regex.Escape(str2), vbLf)
            Next

            ' Candidate bare words are the remaining runs of half- or full-width letters, Greek
            ' letters, digits, apostrophes and hyphens. Tokens that start with an apostrophe or
            ' hyphen, or contain a hyphen, are skipped, and each token is listed once.
            Dim strWord As String = "[ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω\d'’\-－]+"
            Dim lstWord As New List(Of String)
            Dim mc As MatchCollection = Regex.Matches("" & strRngText, strWord)
            For Each m As Match In mc
                Dim str2 As String = "" & m.Value
                If Not Regex.IsMatch("" & str2, "^['’\-－]") AndAlso _
                  Not Regex.IsMatch("" & str2, "[\-－]") AndAlso _
                  Not lstWord.Contains(m.Value) Then
                    lstWord.Add(m.Value)
                End If
            Next

            dgvWords.Rows.Clear()

            ' Sign-name entries become checked rows with the position flag off. The stored value
            ' is split at the separator, and a row whose strSign part is empty gets the
            ' light-yellow style used for bare words.
            For Each kvp As KeyValuePair(Of String, String) In lstNameSign
                Dim strOrgSignName As String = kvp.Key
                Dim strOrg As String = kvp.Value
                Dim strAry() As String = Regex.Split("" & strOrg, strSignNameSep)
                Dim strName As String = strAry(1)
                Dim strSign As String = strAry(0)
                Dim intNewRow As Integer = dgvWords.Rows.Add(True, strName, strSign, strOrgSignName, False, strName, strSign)
                If strSign = "" Then

                    dgvWords.Rows(intNewRow).DefaultCellStyle.BackColor = System.Drawing.Color.LightYellow
                    dgvWords.Rows(intNewRow).Cells(COL_POSITION.Index).Style.SelectionBackColor = System.Drawing.Color.LightYellow
                Else
                    dgvWords.Rows(intNewRow).Cells(COL_POSITION.Index).Style.SelectionBackColor = System.Drawing.Color.White
                End If
            Next

            ' Bare words become checked rows with an empty sign and the light-yellow style; their
            ' original text is the word itself.
            For Each strWord_Sign As String In lstWord
                Dim strName As String = strWord_Sign
                Dim strSign As String = ""

                Dim intNewRow As Integer = dgvWords.Rows.Add(True, strName, strSign, strWord_Sign, False, strName, strSign)
                dgvWords.Rows(intNewRow).DefaultCellStyle.BackColor = System.Drawing.Color.LightYellow
                dgvWords.Rows(intNewRow).Cells(COL_POSITION.Index).Style.SelectionBackColor = System.Drawing.Color.LightYellow

            Next

            ' With no rows, OK is disabled and m_blnReady is left unchanged.
            If dgvWords.Rows.Count = 0 Then
                cmdOK.Enabled = False
            Else
                m_blnReady = True

                ' Without the abbreviated option, a suppressible message says that partial matches
                ' are merged and points to the option.
                If Not CheckB_Abbreviated.Checked Then
                    Dim winWW As New clsPatStoryCW_BL.WordWindow(WordHanleUtility.GetHandleByWordWindow(m_oWin))
                    clsPatStory_Common_CW_BL.ShowRejectableMsg(winWW, _
                                                            "REJECT_ABBREVIATED", _
                                                            clsPatStory_Msg_CW.MSG_TYPE.INF, _
                                                            "确认", _
                                                            "如果在提取出的词句中有匹配的部分，则整合到一个语句中进行显示。" & vbCrLf & _
                                                            "请点击屏幕右上角的""部分一致""并确认名称。")
                End If


                ' 本文走査順に並び変える
                dgvWords.Sort(COL_WORD, System.ComponentModel.ListSortDirection.Ascending)

                ' Rows were first sorted by word so that subSingDuplicateCheck sees equal names
                ' next to each other. They are then re-sorted by sign, the first sign cell is
                ' selected and the sign sort glyph is hidden.
                subSingDuplicateCheck()

                dgvWords.Sort(COL_SIGN, System.ComponentModel.ListSortDirection.Ascending)
                dgvWords.CurrentCell = dgvWords(COL_SIGN.Name, 0)
                COL_SIGN.HeaderCell.SortGlyphDirection = SortOrder.None
            End If

            ' APP終了時にはクローズ
            Dim objDoc As Word.Document = m_oWin.Document
            If m_doc IsNot Nothing Then
                RemoveHandler m_doc.Shutdown, AddressOf doc_Shutdown
            End If
            m_doc = Globals.Factory.GetVstoObject(objDoc)
            AddHandler m_doc.Shutdown, AddressOf doc_Shutdown

            Exit Sub
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectInsNameBySign_CW.SetForm", ex)
        Finally
            ' This also runs on success, because Exit Sub inside Try still passes through Finally.
            If m_dicOldHighlight.Count > 0 Then
                clsPatStory2BL_CW.subDelHighlight(m_dicOldHighlight)
            End If
            frmWait.Close()
        End Try

    End Sub


    Private Sub doc_Shutdown(ByVal sender As Object, ByVal e As EventArgs)
        CloseForm()
    End Sub

    ''' <summary>
    ''' Keeps a sign only when, after dropping trailing non-digits, the rest parses as an integer
    ''' after ConvNarrowChar: "12a" gives "12" and "1a2" gives "". The returned text is the one from
    ''' before narrowing.
    ''' </summary>
    Private Function GetSignNumPart(ByVal strSign As Object) As String
        Dim strSignNum As String = Regex.Replace("" & strSign, "[^\d]+$", "")
        Dim intNum As Integer = 0

        If Integer.TryParse(clsUtil_CW.ConvNarrowChar(strSignNum), intNum) Then
            Return strSignNum
        Else
            Return ""
        End If
    End Function

    Private Sub SetAllCheck(blnVal As Boolean)
        Dim intRow As Integer
        For intRow = 0 To dgvWords.Rows.Count - 1
            dgvWords.Rows(intRow).Cells(COL_SEL.Index).Value = blnVal
        Next
    End Sub

    ''' <summary>
    ''' Validates the grid and writes the edits back. It aborts if the target is gone or its text
    ''' has changed since the dialog opened. A checked row with an empty name stops processing with
    ''' the cursor on that row, and at least one row must be checked. Checked rows whose name and
    ''' sign differ from their original text become (original, new) replacement pairs.
    ''' </summary>
    Private Function Check_Exec() As Boolean
        If m_rngTarget Is Nothing OrElse _
           m_rngTarget.Text <> m_strRngText Then
            clsPatStory_Msg_CW.ShowMsg(Me, _
                                       clsPatStory_Msg_CW.MSG_TYPE.WAR, _
                                       "中断", _
                                       "所选内容已更改。" & vbCrLf & "中止处理。")
            Return False
        End If

        Dim frmWait As frmWait_CW = Nothing

        frmWait = New frmWait_CW(Me)
        frmWait.ShowMsg("处理中．．．", False)
        frmWait.Update()

        Dim rtnVal As Boolean = False
        Dim lstName As New List(Of KeyValuePair(Of String, String))
        Dim lstOrgText As New List(Of String)

        For intRow As Integer = 0 To dgvWords.Rows.Count - 1
            Dim strSign As String = Trim("" & dgvWords(COL_SIGN.Name, intRow).Value)
            Dim strName As String = Trim("" & dgvWords(COL_WORD.Name, intRow).Value)
            Dim strNewSign_Name As String = strName & strSign

            Dim strOrgText As String = CType(dgvWords(COL_ORIGINAL_TEXT.Name, intRow).Value, String)
            Dim blnChecked As Boolean = CType(dgvWords(COL_SEL.Name, intRow).Value, Boolean)  ' 対象はCheckされているか？
            ' Original texts of all rows, checked or not, are collected; those containing a
            ' changed text are passed to GetRngBatch below.
            lstOrgText.Add(strOrgText)
            If blnChecked Then
                If strName = "" Then
                    clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.ERR, "输入错误", "必需输入""{0}""。", COL_WORD.HeaderText)
                    dgvWords.CurrentCell = dgvWords(COL_WORD.Name, intRow)
                    frmWait.Close()
                    Return False
                End If
                rtnVal = True
                ' Unchanged checked rows produce no replacement; rtnVal only records that
                ' something was checked.
                If strName & strSign <> strOrgText Then
                    lstName.Add(New KeyValuePair(Of String, String)(strOrgText, strNewSign_Name))
                End If
            End If
        Next

        If Not rtnVal Then
            clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.ERR, "输入错误", "请选择""{0}""。", COL_SEL.HeaderText)
            frmWait.Close()
            Return False
        End If
        ' When the target overlaps the SIGN section, the user is asked to confirm through a
        ' suppressible message. Answering No cancels without any change.
        If m_RngSign IsNot Nothing Then
            If clsPatStoryCW_BL.IntersectRange(m_rngTarget, m_RngSign) Then
                Dim winWW As New clsPatStoryCW_BL.WordWindow(WordHanleUtility.GetHandleByWordWindow(m_oWin))
                Dim rsltMsg As DialogResult = clsPatStory_Common_CW_BL.ShowRejectableMsg(winWW, _
                                                                                         "REJECT_SIGN_NAME_WARN", _
                                                                                         clsPatStory_Msg_CW.MSG_TYPE.QUERY_YN, _
                                                                                         "确认", _
                                                                                         "在标记的说明项目中没有反映出所修改的内容。" & vbCrLf & _
                                                                                         "是否可以？")
                If rsltMsg = Windows.Forms.DialogResult.No Then
                    frmWait.Close()
                    Return False
                End If
            End If
        End If
        ' Unless highlights are meant to stay, they are restored before editing.
        If Not clsUtil_CW.ConvStrToBln(m_htParaUser.Item("PARA_NAME_BY_SIGN_SAVE")) AndAlso m_dicOldHighlight.Count > 0 Then
            clsPatStory2BL_CW.subDelHighlight(m_dicOldHighlight)
        End If

        Dim appCW As ThisAddIn_CW = Globals.ThisAddIn_CW
        ' All replacements go into one custom undo record. It is ended in Finally, so the record
        ' closes even if a replacement throws.
        Dim Recs As Word.UndoRecord = appCW.Application.UndoRecord
        Recs.StartCustomRecord("dlgSelectInsNameBySign.Check_Exec")
        Try
            Dim lstOrgSign As New List(Of String)
            ' For each changed text, every listed original text that contains it is gathered; the
            ' results are then deduplicated, longest first. Example: changing "B10" with rows
            ' "B10" and "AB10" gathers both.
            For Each kvp As KeyValuePair(Of String, String) In lstName
                Dim strText As String = kvp.Key
                Dim lstAddText As List(Of String) = _
                    (From c As String In lstOrgText _
                 Where InStr(c, strText) > 0).Distinct.ToList()

                lstOrgSign.AddRange(lstAddText)
            Next
            lstOrgSign = (From c As String In lstOrgSign Order By c.Length Descending).Distinct.ToList
            Dim dicRng As New Dictionary(Of String, List(Of Word.Range))
            ' Changed original texts, longest first. GetRngBatch fills dicRng with ranges from a
            ' copy of the target, keyed by string.
            Dim lstInsName As List(Of String) = _
                (From kvp As KeyValuePair(Of String, String) In (From c As KeyValuePair(Of String, String) In lstName Order By c.Key.Length Descending).Distinct _
                Select kvp.Key).ToList

            clsPatStory2BL_CW.GetRngBatch(m_oWin, m_rngTarget.Duplicate, lstInsName, lstOrgSign, dicRng)

            For Each strKey As String In dicRng.Keys
                ' Only keys that match a replacement pair are applied.
                Dim intIdx As Integer = lstName.FindIndex(Function(x As KeyValuePair(Of String, String)) x.Key = strKey)
                If intIdx < 0 Then
                    Continue For
                End If
                Dim kvp As KeyValuePair(Of String, String) = lstName(intIdx)
                Dim strValue As String = kvp.Value
                Dim lstRng As List(Of Word.Range) = dicRng(strKey)
                ' Empty ranges are skipped. The text is set through a duplicate, which then spans
                ' the new text and is formatted in blue by SetPasteRangeCond; the original range's
                ' End is moved to match.
                For Each rng As Word.Range In lstRng
                    If rng Is Nothing OrElse _
                       rng.Text Is Nothing OrElse _
                       rng.Text.Length = 0 Then
                        Continue For
                    End If

                    If rng Is Nothing Then
                        Continue For
                    End If

                    Dim rng2 As Word.Range = rng.Duplicate
                    rng2.Text = strValue
                    clsPatStoryCW_BL.SetPasteRangeCond(rng2, Word.WdColorIndex.wdBlue)
                    rng.End = rng2.End

                Next
            Next

            m_rngTarget.Select()

            Return True
        Finally
            frmWait.Close()
            Recs.EndCustomRecord()
        End Try
    End Function

    ''' <summary>
    ''' Expects rows sorted by word. When a row has the same non-empty name as the previous row but
    ''' a different sign, both signs turn red and both names blue; for example, ("A","1") and
    ''' ("A","2"). Separately, every other row whose sign equals the current row's sign gets a red
    ''' sign, and empty signs match each other in the same way.
    ''' </summary>
    Private Sub subSingDuplicateCheck()
        Dim strSignNum As String = ""
        Dim strName As String = ""
        For intRow As Integer = 0 To dgvWords.Rows.Count - 1
            Dim strSign As String = Trim("" & dgvWords(COL_SIGN.Name, intRow).Value)
            Dim strCurName As String = Trim("" & dgvWords(COL_WORD.Name, intRow).Value)
            If strCurName.Length > 0 AndAlso _
              strCurName = strName AndAlso _
              strSign <> strSignNum AndAlso _
              intRow > 0 Then
                dgvWords(COL_SIGN.Name, intRow - 1).Style.ForeColor = Color.Red
                dgvWords(COL_SIGN.Name, intRow).Style.ForeColor = Color.Red
                dgvWords(COL_WORD.Name, intRow - 1).Style.ForeColor = Color.Blue
                dgvWords(COL_WORD.Name, intRow).Style.ForeColor = Color.Blue
            End If
            For intRow2 As Integer = 0 To dgvWords.Rows.Count - 1
                If intRow <> intRow2 AndAlso _
                   strSign = Trim("" & dgvWords(COL_SIGN.Name, intRow2).Value) Then
                    dgvWords(COL_SIGN.Name, intRow2).Style.ForeColor = Color.Red
                End If
            Next
            strSignNum = strSign
            strName = strCurName
        Next
    End Sub

    ''' <summary>
    ''' Collects, once each, the name+sign texts of rows with a non-empty name that contain the
    ''' target name+sign. These are passed to HilightWord as longer texts to avoid. The wait form is
    ''' owned by the Word window rather than the dialog.
    ''' </summary>
    Private Sub subLinePlusColor(ByVal strName As String, ByVal strSign As String, ByVal intRow As Integer, ByRef rngHi As Word.Range)
        Dim winWW As New clsPatStoryCW_BL.WordWindow(WordHanleUtility.GetHandleByWordWindow(m_oWin))
        Dim frmWait As frmWait_CW = Nothing
        frmWait = New frmWait_CW(winWW)
        frmWait.ShowMsg("处理中．．．", False)
        frmWait.Update()

        Try
            Dim lstWord As New List(Of String)
            For intRow2 As Integer = 0 To dgvWords.Rows.Count - 1
                Dim strSign2 As String = "" & dgvWords(COL_SIGN.Index, intRow2).Value
                Dim strName2 As String = "" & dgvWords(COL_WORD.Index, intRow2).Value
                strSign2 = strSign2.Trim
                strName2 = strName2.Trim
                Dim strOrg As String = strName2 & strSign2
                If strName2 <> "" AndAlso _
                   InStr(strOrg, strName & strSign) > 0 AndAlso _
                   Not lstWord.Contains(strOrg) Then
                    lstWord.Add(strOrg)
                End If
            Next
            rngHi = HilightWord(intRow, strName & strSign, lstWord)
            Exit Sub
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectInsSignByName_CW.fncLinePlusColor", ex)
        Finally
            frmWait.Close()
        End Try
    End Sub


    ''' <summary>
    ''' Finds strWord in the target and toggles shading for each occurrence that overlaps neither
    ''' the SIGN section nor any occurrence of a longer listed text. The committed position value
    ''' decides the direction. When checked, new occurrences get their highlight recorded and all
    ''' qualifying occurrences are shaded with the next palette color, and the first one is
    ''' returned. When unchecked, their records are removed and restored. Nothing is returned when
    ''' no occurrence qualifies.
    ''' </summary>
    Private Function HilightWord(ByVal intRow As Integer, ByVal strWord As String, ByVal lstWord As List(Of String)) As Word.Range
        Dim rngFound As Word.Range  ' 探査範囲
        Dim blnOldHi As Boolean
        Dim objCellPos As DataGridViewCell = dgvWords(COL_POSITION.Index, intRow)
        blnOldHi = CType(objCellPos.Value, Boolean)
        Dim objColorDefault As System.Drawing.Color
        Dim objColor As System.Drawing.Color
        Dim dicWord As Dictionary(Of Word.Range, Word.WdColorIndex)
        Dim rng2 As clsPatStoryCW_BL.DocRange

        Dim rngHi As Word.Range = Nothing
        Dim rngTarget As Word.Range = m_rngTarget.Duplicate
        Dim lst As New List(Of Word.Range)

        rng2 = New clsPatStoryCW_BL.DocRange(m_oWin, False)
        Dim rngSign As Word.Range = rng2.GetSpecItemRange("SIGN", clsPatStoryCW_BL.ItemRangeInfo.RANGE_TYPE.All, False, Nothing)
        If rngSign IsNot Nothing Then
            lst.Add(rngSign)
        End If

        ' Longer texts are searched first. The word itself is left out, otherwise every occurrence
        ' would exclude itself.
        Dim lstKEY As IOrderedEnumerable(Of String) = From c As String In lstWord Order By c.Length Descending
        For Each strOrg As String In lstKEY
            If strOrg <> strWord Then
                Dim rng As Word.Range = rngTarget.Duplicate
                With rng.Find
                    .Text = strOrg
                    .Wrap = Microsoft.Office.Interop.Word.WdFindWrap.wdFindStop
                    .Forward = True
                    ' After a hit, the range becomes that hit and the next search runs on beyond
                    ' the target. A hit starting at or after the target end therefore ends the
                    ' loop.
                    Do While .Execute()
                        If rng.Start >= rngTarget.End Then
                            Exit Do
                        End If
                        lst.Add(rng.Duplicate)
                    Loop
                End With
            End If

        Next

        Dim rngTmp As Word.Range
        Dim lstDelOldhi As New List(Of Word.Range)
        dicWord = New Dictionary(Of Word.Range, Word.WdColorIndex)
        rngFound = rngTarget.Duplicate

        With rngFound.Find
            .Text = strWord
            .Wrap = Microsoft.Office.Interop.Word.WdFindWrap.wdFindStop
            .Forward = True
            Do While .Execute()
                If rngFound.Start >= rngTarget.End Then
                    Exit Do
                End If
                ' Already recorded occurrences are matched by Start and End, since each search
                ' yields a new Range object.
                If Not lst.Exists(Function(x As Word.Range) clsPatStoryCW_BL.IntersectRange(x, rngFound)) Then
                    rngTmp = (From kvp As KeyValuePair(Of Word.Range, Word.WdColorIndex) In m_dicOldHighlight _
                                  Where kvp.Key.Start = rngFound.Start AndAlso kvp.Key.End = rngFound.End _
                                  Select kvp.Key).FirstOrDefault
                    If rngTmp Is Nothing Then
                        rngTmp = rngFound.Duplicate
                        ' When checked, a new occurrence's current highlight is recorded for later
                        ' restoring. When unchecked, a recorded occurrence moves into dicWord with
                        ' its saved color and is dropped from the shared record.
                        If blnOldHi Then
                            m_dicOldHighlight.Add(rngTmp, rngTmp.HighlightColorIndex)
                        End If
                    Else
                        If Not blnOldHi Then
                            If Not dicWord.ContainsKey(rngTmp) Then
                                dicWord.Add(rngTmp, m_dicOldHighlight(rngTmp))
                            End If
                            m_dicOldHighlight.Remove(rngTmp)
                        End If
                    End If
                    lstDelOldhi.Add(rngTmp)
                End If
            Loop
        End With

        If lstDelOldhi.Count = 0 Then
            Return rngHi
        End If

        objColorDefault = Drawing.SystemColors.Window

        ' Example: after fourteen checked rows, m_intColorIndex is 14 and the next check wraps to
        ' index 0. Shading replaces the highlight, which is set to wdAuto.
        If blnOldHi Then
            If m_intColorIndex >= m_ARY_COLOR2.Count Then
                m_intColorIndex = 0
            End If
            Dim WORD_COLOR As Word.WdColor = m_ARY_COLOR2(m_intColorIndex)
            objColor = clsPatStory2BL_CW.GetColorValue(WORD_COLOR)
            m_intColorIndex += 1
            For Each rng As Word.Range In lstDelOldhi
                With rng
                    .HighlightColorIndex = Word.WdColorIndex.wdAuto
                    .Shading.BackgroundPatternColor = WORD_COLOR
                End With
            Next
            rngHi = lstDelOldhi(0).Duplicate
        Else
            ' Only the occurrences found in this call are restored.
            clsPatStory2BL_CW.subDelHighlight(dicWord, strWord)
            objColor = objColorDefault
        End If

        ' The position cell shows the palette color converted by GetColorValue, or the window
        ' color when unchecked.
        With objCellPos
            .Style.BackColor = objColor
            .Style.SelectionBackColor = objColor
        End With

        Return rngHi
    End Function

    ''' <summary>
    ''' Resets the position cell colors in the same way as cmdAllUnCheck_posi, then restores only
    ''' the recorded highlights for strWord.
    ''' </summary>
    Private Sub subLineDelColor(ByVal strWord As String, ByVal intRow As Integer)
        Dim objColor As System.Drawing.Color = dgvWords.Rows(intRow).Cells(COL_WORD.Index).Style.BackColor
        dgvWords.Rows(intRow).Cells(COL_POSITION.Index).Style.BackColor = objColor
        If dgvWords.Rows(intRow).DefaultCellStyle.BackColor = System.Drawing.Color.LightYellow Then
            dgvWords.Rows(intRow).Cells(COL_POSITION.Index).Style.SelectionBackColor = dgvWords.Rows(intRow).DefaultCellStyle.BackColor
        Else
            dgvWords.Rows(intRow).Cells(COL_POSITION.Index).Style.SelectionBackColor = System.Drawing.Color.White
        End If
        clsPatStory2BL_CW.subDelHighlight(m_dicOldHighlight, strWord)
    End Sub

    ''' <summary>
    ''' Each step has its own Try, so a failure while saving, restoring or unhooking does not stop
    ''' the dialog from closing. m_blnClosing is set before Me.Close so FormClosing lets it through,
    ''' and the Word window is reactivated.
    ''' </summary>
    Private Sub CloseForm()
        Try
            m_htParaUser.Item("CHECK_ABBREVIATED") = clsUtil_CW.ConvBlnToStr(CheckB_Abbreviated.Checked)
            clsUtil_CW.SaveAppUserPara(m_htParaUser)
            If Not clsUtil_CW.ConvStrToBln(m_htParaUser.Item("PARA_NAME_BY_SIGN_SAVE")) AndAlso m_dicOldHighlight.Count > 0 Then
                clsPatStory2BL_CW.subDelHighlight(m_dicOldHighlight)
            End If
        Catch ex As Exception
        End Try
        Try
            If m_rngTarget IsNot Nothing Then
                m_rngTarget.Select()
            End If
        Catch ex As Exception
        End Try
        Try
            If m_doc IsNot Nothing Then
                RemoveHandler m_doc.Shutdown, AddressOf doc_Shutdown
            End If
        Catch ex As Exception
        End Try
        m_blnClosing = True
        Try
            WordHanleUtility.ActiveWordWindow(m_oWin)
        Catch ex As Exception
        End Try
        Me.Close()
    End Sub

    ''' <summary>
    ''' After the first successful build, toggling the option rebuilds the grid. SetForm clears all
    ''' rows, so grid edits made so far are lost.
    ''' </summary>
    Private Sub CheckB_Abbreviated_CheckedChanged(sender As Object, e As EventArgs) Handles CheckB_Abbreviated.CheckedChanged
        If m_blnReady Then
            SetForm()
        End If
    End Sub

    ''' <summary>
    ''' Pairs a Word range with a sign and an original name. Text is the range text copied once at
    ''' construction, so it does not follow later edits of the range. Both IntersectRange overloads
    ''' delegate to clsPatStoryCW_BL.IntersectRange with the stored range.
    ''' </summary>
    Public Class RangeInfo
        Private m_rng As Word.Range = Nothing
        Private m_strSign As String = ""
        Private m_strText As String = ""
        Private m_strOriginalName As String = ""
        Public Sub New(rng As Word.Range, _
                       Optional ByVal strSign As String = "", _
                       Optional strOriginalName As String = "")
            m_rng = rng
            m_strText = m_rng.Text
            m_strSign = strSign
            m_strOriginalName = strOriginalName
        End Sub

        Public ReadOnly Property Range() As Word.Range
            Get
                Return m_rng
            End Get
        End Property

        Public ReadOnly Property Text() As String
            Get
                Return m_strText
            End Get
        End Property


        Public ReadOnly Property Sign() As String
            Get
                Return m_strSign
            End Get
        End Property

        Public ReadOnly Property OriginalName() As String
            Get
                Return m_strOriginalName
            End Get
        End Property

        Public Function IntersectRange(ByVal rng As Word.Range) As Boolean
            Return clsPatStoryCW_BL.IntersectRange(Me.Range, rng)
        End Function

        Public Function IntersectRange(ByVal inf As RangeInfo) As Boolean
            Return clsPatStoryCW_BL.IntersectRange(Me.Range, inf.Range)
        End Function
    End Class

End Class

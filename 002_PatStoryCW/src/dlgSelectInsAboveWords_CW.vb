' Scans the claim text of a Word document for claim-word occurrences that need a referring prefix,
' and for two-number claim references that lack any-one wording. It lets the user preview these as
' shaded ranges, then inserts ADD_PREFIX_WORD or ADD_PREFIX2_WORD into the document. The
' constructor runs SetForm, which collects reference ranges per claim, fills both grids and calls
' fncEntry. fncEntry feeds subSearch, which records each word occurrence per claim, and
' CheckAboveClaim, which decides which occurrences need the prefix. Grid toggles and highlight
' buttons reuse those records through subHighlightWords, subHighlightWords2 and the per-row
' handlers. Each of these stores a range's prior highlight in one of four dictionaries so the
' preview can be restored. OK re-runs fncEntry for edited words and inserts text inside named undo
' records; closing restores the recorded highlight sets unless the document itself shut down.
Option Explicit On

Imports System.Text.RegularExpressions
Imports Word = Microsoft.Office.Interop.Word

Public Class dlgSelectInsAboveWords_CW
    ''' <summary>
    ''' Tooltip texts for the select-all and clear-all buttons of the word grid; the constructor
    ''' attaches them with tip.SetToolTip, together with the OK and Cancel tooltips.
    ''' </summary>
    Private Const TIP_ALL_CHECK As String = "选择所有提取语句作为对象。"
    Private Const TIP_ALL_UNCHECK As String = "取消选择作为目标的提取语句。"

    Private Const GROUP_ORG_ABOVE As String = "ORG_ABOVE"
    Private Const GROUP_ORG_WORD As String = "ORG_WORD"

    ''' <summary>
    ''' Prefix that subInsAboveWord inserts in front of each flagged occurrence. Its Length sets how
    ''' many characters are marked in blue after the insertion, and subAboveWordHilight also
    ''' searches for it as one of the referring words.
    ''' </summary>
    Private Const ADD_PREFIX_WORD As String = "所述"
    ''' <summary>
    ''' Wording that fncInsAlternative appends after a claim reference. SetForm also picks it as the
    ''' suffix when a reference's delimiter contains 或, and a reference with a non-empty suffix is
    ''' not collected as an alternative.
    ''' </summary>
    Private Const ADD_PREFIX2_WORD As String = "任一项"

    ''' <summary>
    ''' One occurrence of a claim word inside one claim: the text found, its own copy of the
    ''' document range, and the normalised words it maps to. HasAboveSuffix records a referring word
    ''' just before the hit. IsFirstOfSameWord marks the first hit of that text in the claim.
    ''' NeedAboveSuffix is the flag that highlighting and insertion act on.
    ''' </summary>
    Private Class WordInsSuffixInfo
        Private m_lstWord As New List(Of String)
        Private m_strTargetText As String
        Private m_rng As Word.Range = Nothing
        Public Sub New(strTargetText As String, rng As Word.Range)
            m_strTargetText = strTargetText
            ' Duplicate gives the entry its own range. The Find loop that keeps moving the search
            ' range onto the next hit therefore does not move the stored occurrence, while the
            ' copy still follows later edits made elsewhere in the document.
            m_rng = rng.Duplicate
        End Sub
        Public ReadOnly Property TargetText As String
            Get
                Return m_strTargetText
            End Get
        End Property
        ''' <summary>
        ''' Returns the live list; subSearch and subReSearch add words to it directly rather than
        ''' replacing it.
        ''' </summary>
        Public ReadOnly Property WordList As List(Of String)
            Get
                Return m_lstWord
            End Get
        End Property
        Public ReadOnly Property rng As Word.Range
            Get
                Return m_rng
            End Get
        End Property
        ''' <summary>
        ''' Set when one of the referring words appears in the up to three characters before the hit
        ''' within the same claim.
        ''' </summary>
        Public Property HasAboveSuffix As Boolean = False
        Public Property IsFirstOfSameWord As Boolean = False
        ''' <summary>
        ''' True for a repeat hit with no referring word before it. CheckAboveClaim or
        ''' CheckAboveClaim_Re also set it for a first hit whose word also appears in a parent
        ''' claim.
        ''' </summary>
        Public Property NeedAboveSuffix As Boolean = False
    End Class

    ''' <summary>
    ''' Palette of 13 shading colours handed out in turn. m_intColorIndex walks through it and wraps
    ''' back to 0, so a fourteenth differently coloured word reuses the first colour.
    ''' </summary>
    Private m_ARY_COLOR2() As Word.WdColor = {Word.WdColor.wdColorYellow, Word.WdColor.wdColorTurquoise, _
                                           Word.WdColor.wdColorPaleBlue, Word.WdColor.wdColorAqua, _
                                           Word.WdColor.wdColorLightTurquoise, Word.WdColor.wdColorLightOrange, _
                                           Word.WdColor.wdColorPlum, Word.WdColor.wdColorRed, _
                                           Word.WdColor.wdColorPink, Word.WdColor.wdColorLavender,
                                           Word.WdColor.wdColorLime, Word.WdColor.wdColorLightGreen,
                                           Word.WdColor.wdColorSeaGreen}
    ''' <summary>
    ''' Palette cursor shared by both grids, the highlight buttons and the per-row toggles. Colours
    ''' therefore keep rotating across all preview actions during the dialog's life instead of
    ''' restarting with each call.
    ''' </summary>
    Private m_intColorIndex As Integer = 0
    ''' <summary>
    ''' Cache filled on the first read of TargetWordList; later reads return the same list even if
    ''' the grid has changed since.
    ''' </summary>
    Private m_lstTargetWord As List(Of String) = Nothing
    Private m_oWin As Word.Window = Nothing
    Private m_doc As Microsoft.Office.Tools.Word.Document = Nothing
    ''' <summary>
    ''' Ranges grayed by the per-row gray toggle, mapped to the highlight index they had before, so
    ''' the original can be written back.
    ''' </summary>
    Private m_dicGryHighlight As New Dictionary(Of Word.Range, Word.WdColorIndex)
    ''' <summary>
    ''' Ranges shaded by the word-grid colour preview, with their prior highlight index; emptied by
    ''' subDelHighlight when the preview is removed.
    ''' </summary>
    Private m_dicOldHighlight As New Dictionary(Of Word.Range, Word.WdColorIndex)
    ''' <summary>
    ''' Ranges shaded by the alternative-grid preview, with their prior highlight index.
    ''' </summary>
    Private m_dicOldHighlight2 As New Dictionary(Of Word.Range, Word.WdColorIndex)
    ''' <summary>
    ''' Ranges of referring words shaded in rose by subAboveWordHilight, with their prior highlight
    ''' index.
    ''' </summary>
    Private m_dicOldAncHighlight As New Dictionary(Of Word.Range, Word.WdColorIndex)
    Private m_lstAllWord As List(Of String) = Nothing
    ''' <summary>
    ''' Claim number mapped to the recorded occurrences in that claim. subSearch and subReSearch
    ''' append to the same list object, and fncEntry removes an edited word's entries before that
    ''' word is searched again.
    ''' </summary>
    Private m_dicWordInsSuffix As Dictionary(Of Integer, List(Of WordInsSuffixInfo))
    ''' <summary>
    ''' Claim number mapped to ranges of two-number claim references that lack any-one wording. The
    ''' texts of these ranges are the rows of dgvWords_choice.
    ''' </summary>
    Private m_dicWordInsAlternative As Dictionary(Of Integer, List(Of Word.Range))
    Private m_drg As clsPatStoryCW_BL.DocRange = Nothing
    Private m_spe As clsPatStory_DocCommon_CW.SpecificationData = Nothing
    Private m_clm As clsPatStory_DocCommon_CW.ClaimData = Nothing
    Private m_chk As clsPatStory2BL_CW.ClaimCheck = Nothing
    ''' <summary>
    ''' Claim ranges sorted by claim number in SetForm. Each search walks this list in that order,
    ''' and subAboveWordHilight takes its first and last entries as the overall search span.
    ''' </summary>
    Private m_lstClaimRange As New List(Of clsPatStoryCW_BL.ItemRangeInfo)
    ''' <summary>
    ''' Stays False when SetForm closes the dialog for lack of rows or fails before the end.
    ''' </summary>
    Private m_blnReady As Boolean = False
    ''' <summary>
    ''' Set by doc_Shutdown so that FormClosed skips restoring highlights on a document that has
    ''' gone away.
    ''' </summary>
    Private m_blnShutdown As Boolean = False
    Private m_rbn As rbnCW = Nothing
    ''' <summary>
    ''' The delegate is kept so FormClosed can detach exactly the handler that SetForm attached.
    ''' </summary>
    Private m_hdlShutdown As EventHandler = Nothing
    Public Sub New(oWin As Word.Window,
                  drg As clsPatStoryCW_BL.DocRange,
                  clm As clsPatStory_DocCommon_CW.ClaimData,
                  spe As clsPatStory_DocCommon_CW.SpecificationData,
                  rbn As rbnCW)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        tip.SetToolTip(cmdAllCheck, TIP_ALL_CHECK)
        tip.SetToolTip(cmdAllUnCheck, TIP_ALL_UNCHECK)
        tip.SetToolTip(cmdOK, "保存输入内容，并关闭界面")
        tip.SetToolTip(cmdCancel, "放弃输入内容，并关闭界面")

        clsPatStory_Common_CW_BL.SetGridElementSizeByDpi(dgvWords)
        clsPatStory_Common_CW_BL.SetGridElementSizeByDpi(dgvWords_choice)

        m_oWin = oWin
        m_drg = drg
        m_clm = clm
        m_spe = spe
        m_rbn = rbn

        ' A wait form stays up while SetForm scans all claims; Finally closes it even when SetForm
        ' throws.
        Dim frm As frmWait_CW = Nothing
        frm = New frmWait_CW(Me)
        frm.ShowMsg("处理中．．．", False)
        frm.Update()

        m_blnShutdown = False
        Try
            ' SetForm may call Close itself when neither grid has rows, leaving Ready False for
            ' the caller to check.
            SetForm()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.Parent, "dlgSelectInsAboveWords_CW.New", ex)
        Finally
            frm.Close()
        End Try
    End Sub
    Public ReadOnly Property Ready() As Boolean
        Get
            Return m_blnReady
        End Get
    End Property
    Public ReadOnly Property TargetWordList() As List(Of String)
        Get
            ' Built once from rows whose select cell is checked and whose word cell is non-empty;
            ' later grid changes do not refresh it.
            If m_lstTargetWord Is Nothing Then
                m_lstTargetWord = New List(Of String)
                Dim r As Integer
                For r = 0 To dgvWords.Rows.Count - 1
                    Dim row2 As DataGridViewRow = dgvWords.Rows(r)
                    If row2.Cells(COL_SEL.Index).Value Then
                        Dim strWord As String = "" & row2.Cells(COL_WORD.Index).Value
                        If strWord <> "" Then m_lstTargetWord.Add(strWord)
                    End If
                    row2 = Nothing
                Next
            End If
            Return m_lstTargetWord
        End Get
    End Property
#Region "Event処理("
    Private Sub dlgSelectInsAboveWords_CW_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Checking the box here runs chkHilightAboveKeyWord_CheckedChanged when the state
            ' changes. That shades each referring word in the claims as soon as the dialog loads.
            chkHilightAboveKeyWord.Checked = True
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectInsAboveWords_CW.FormClosed", ex)
        End Try
    End Sub
    Private Sub dlgSelectInsAboveWords_CW_FormClosed(sender As Object, e As FormClosedEventArgs) _
        Handles Me.FormClosed
        Dim frm As frmWait_CW = Nothing
        frm = New frmWait_CW(Me)
        frm.ShowMsg("处理中．．．", False)
        frm.Update()

        Try
            ' Detaches from document shutdown first, so the closed dialog receives no further
            ' callbacks.
            If m_doc IsNot Nothing AndAlso m_hdlShutdown IsNot Nothing Then
                RemoveHandler m_doc.Shutdown, m_hdlShutdown
            End If
            ' After a document shutdown the recorded ranges belong to a closed document, so
            ' nothing is restored. Otherwise each non-empty highlight set is written back and the
            ' grid cell colours are reset.
            If Not m_blnShutdown Then
                If m_dicOldHighlight.Count > 0 Then
                    subDgvDefaultColor()
                    clsPatStory2BL_CW.subDelHighlight(m_dicOldHighlight)
                End If
                If m_dicOldHighlight2.Count > 0 Then
                    subDgvDefaultColor2()
                    clsPatStory2BL_CW.subDelHighlight(m_dicOldHighlight2)
                End If
                If m_dicGryHighlight.Count > 0 Then
                    clsPatStory2BL_CW.subDelHighlight(m_dicGryHighlight)
                End If
                If m_dicOldAncHighlight.Count > 0 Then
                    clsPatStory2BL_CW.subDelHighlight(m_dicOldAncHighlight)
                End If
            End If
            ' Returns focus to the Word window; a failure here is swallowed so it cannot stop the
            ' form from closing.
            Try
                WordHanleUtility.ActiveWordWindow(m_oWin)
            Catch ex As Exception
            End Try
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectInsAboveWords_CW.FormClosed", ex)
        Finally
            frm.Close()
        End Try
    End Sub
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Try
            Dim blnTotal As Boolean = False
            Dim blnOk As Boolean = False

            ' The word-grid preview is restored and emptied before any prefix is inserted into the
            ' document.
            If m_dicOldHighlight.Count > 0 Then
                subDgvDefaultColor()
                clsPatStory2BL_CW.subDelHighlight(m_dicOldHighlight)
            End If

            ' CheckdgvWords re-searches edited words among the selected rows and returns True when
            ' at least one row is selected; prefixes are inserted only then.
            blnOk = CheckdgvWords()
            blnTotal = blnTotal Or blnOk
            If blnOk Then
                subInsAboveWord()
            End If

            If m_dicOldHighlight2.Count > 0 Then
                subDgvDefaultColor2()
                clsPatStory2BL_CW.subDelHighlight(m_dicOldHighlight2)
            End If
            ' fncInsAlternative returns False only when no alternative row is checked, so blnTotal
            ' is True when either grid had a selection.
            blnOk = fncInsAlternative()
            blnTotal = blnTotal Or blnOk

            ' With nothing selected in either grid the dialog stays open and an error message
            ' names the select column.
            If blnTotal Then
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            Else
                clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.ERR, "输入错误", "请选择""{0}""。", COL_SEL.HeaderText)
            End If

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectInsAboveWords_CW.cmdOK_Click", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Only the word-grid preview is undone here; Close raises FormClosed, which restores the
    ''' remaining highlight sets.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        If m_dicOldHighlight.Count > 0 Then
            clsPatStory2BL_CW.subDelHighlight(m_dicOldHighlight)
        End If

        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub dgvWords_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles dgvWords.CurrentCellDirtyStateChanged
        Try
            If dgvWords.IsCurrentCellDirty Then
                If TypeOf (dgvWords.Columns(dgvWords.CurrentCell.ColumnIndex)) Is DataGridViewCheckBoxColumn Then ' チェックマーク列の場合、即チェックステータスを確定
                    dgvWords.CommitEdit(DataGridViewDataErrorContexts.Commit)
                    Dim strWord As String = Trim(dgvWords.CurrentRow.Cells(COL_WORD.Index).Value) '対象語句
                    ' The base word holds the text the row was created with; the toggle handlers
                    ' compare it with the current word to tell whether the word was edited.
                    Dim strBaseWd As String = dgvWords.CurrentRow.Cells(COL_BASEWORD.Index).Value  '編集前語句
                    ' Rows whose trimmed word is empty ignore the toggle, whatever its new state.
                    If strWord.Length > 0 Then
                        If dgvWords.CurrentCell.Value Then
                            ' COL_GRY toggles the gray preview of all occurrences of the word. Any
                            ' other checkbox column toggles the coloured preview of the flagged
                            ' occurrences only.
                            If dgvWords.CurrentCell.ColumnIndex = COL_GRY.Index Then
                                subLinePlusGry(strWord, strBaseWd, dgvWords.CurrentRow.Index)
                            Else
                                subLinePlusColor(strWord, strBaseWd, dgvWords.CurrentRow.Index)
                            End If
                        Else
                            If dgvWords.CurrentCell.ColumnIndex = COL_GRY.Index Then
                                subLineDelGry(strWord, dgvWords.CurrentRow.Index)
                            Else
                                subLineDelColor(strWord, dgvWords.CurrentRow.Index)
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectInsAboveWords_CW.dgvWords_CurrentCellDirtyStateChanged", ex)
        End Try
    End Sub
    Private Sub dgvWords_choice_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles dgvWords_choice.CurrentCellDirtyStateChanged
        Try
            If dgvWords_choice.IsCurrentCellDirty Then
                If TypeOf (dgvWords_choice.Columns(dgvWords_choice.CurrentCell.ColumnIndex)) Is DataGridViewCheckBoxColumn Then 'チェックマーク列の場合、即チェックステータスを確定
                    dgvWords_choice.CommitEdit(DataGridViewDataErrorContexts.Commit)
                    Dim strWord As String = Trim(dgvWords_choice.CurrentRow.Cells(COL_WORD.Index).Value) '対象語句
                    If strWord.Length > 0 Then
                        ' The committed cell value is the new state: True shades the word's
                        ' reference ranges, False removes that shading.
                        subLineColor2(strWord, dgvWords_choice.CurrentRow.Index, dgvWords_choice.CurrentCell.Value)
                    End If
                End If
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectInsAboveWords_CW.dgvWords_choice_CurrentCellDirtyStateChanged", ex)
        End Try
    End Sub

    Private Sub cmdAllCheck_Click(sender As Object, e As EventArgs) Handles cmdAllCheck.Click
        Try
            ' After checking every row, subHighlightCheck re-runs fncEntry and previews the
            ' flagged occurrences of all selected words.
            Call SetAllCheck(True, Me.dgvWords, COL_SEL.Index)
            subHighlightCheck() '対象語句がある場合、ハイライト処理
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectInsAboveWords_CW.cmdAllCheck_Click", ex)
        End Try
    End Sub
    Private Sub cmdAllUnCheck_Click(sender As Object, e As EventArgs) Handles cmdAllUnCheck.Click
        Try
            Call SetAllCheck(False, Me.dgvWords, COL_SEL.Index)
            ' Clears the select-cell colours and writes back the highlights recorded by the
            ' word-grid preview.
            subDgvDefaultColor()
            clsPatStory2BL_CW.subDelHighlight(m_dicOldHighlight)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectInsAboveWords_CW.cmdAllUnCheck_Click", ex)
        End Try
    End Sub
    Private Sub cmdHighlight_Click(sender As Object, e As EventArgs) Handles cmdHighlight.Click
        Try
            subHighlightCheck()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectInsAboveWords_CW.cmdHighlight_Click", ex)
        End Try
    End Sub
    Private Sub cmdUnHighlight_Click(sender As Object, e As EventArgs) Handles cmdUnHighlight.Click
        Try
            subDgvDefaultColor()
            clsPatStory2BL_CW.subDelHighlight(m_dicOldHighlight)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectInsAboveWords_CW.cmdUnHighlight_Click", ex)
        End Try
    End Sub

    Private Sub cmdAllCheck2_Click(sender As Object, e As EventArgs) Handles cmdAllCheck2.Click
        Try
            ' After checking every alternative row, subHighlightWords2 gives each one a colour and
            ' shades its reference ranges.
            Call SetAllCheck(True, Me.dgvWords_choice, COL_SEL2.Index)
            subHighlightWords2() '対象語句がある場合、ハイライト処理
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectInsAboveWords_CW.cmdAllCheck2_Click", ex)
        End Try
    End Sub
    Private Sub cmdAllUnCheck2_Click(sender As Object, e As EventArgs) Handles cmdAllUnCheck2.Click
        Try
            Call SetAllCheck(False, Me.dgvWords_choice, COL_SEL2.Index)
            ' Clears the alternative-grid cell colours and restores the highlights it recorded.
            subDgvDefaultColor2()
            clsPatStory2BL_CW.subDelHighlight(m_dicOldHighlight2)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectInsAboveWords_CW.cmdAllUnCheck2_Click", ex)
        End Try
    End Sub
    Private Sub cmdHighlight2_Click(sender As Object, e As EventArgs) Handles cmdHighlight2.Click
        Try
            subHighlightWords2()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectInsAboveWords_CW.cmdHighlight2_Click", ex)
        End Try
    End Sub
    Private Sub cmdUnHighlight2_Click(sender As Object, e As EventArgs) Handles cmdUnHighlight2.Click
        Try
            subDgvDefaultColor2()
            clsPatStory2BL_CW.subDelHighlight(m_dicOldHighlight2)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectInsAboveWords_CW.cmdUnHighlight2_Click", ex)
        End Try
    End Sub

    Private Sub chkHilightAboveKeyWord_CheckedChanged(sender As Object, e As EventArgs) _
        Handles chkHilightAboveKeyWord.CheckedChanged
        Try
            ' Checked shows the rose shading of referring words; unchecked writes back what
            ' subAboveWordHilight recorded.
            If chkHilightAboveKeyWord.Checked Then
                subAboveWordHilight()
            Else
                Dim frm As frmWait_CW = Nothing
                frm = New frmWait_CW(Me)
                frm.ShowMsg("处理中．．．", False)
                frm.Update()
                Try
                    ' The restore runs under a wait form, closed in Finally whether or not the
                    ' restore throws.
                    clsPatStory2BL_CW.subDelHighlight(m_dicOldAncHighlight)
                Finally
                    frm.Close()
                End Try
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectInsAboveWords_CW.chkHilightAboveKeyWord_CheckedChanged", ex)
        End Try
    End Sub
    Private Sub dgvWords_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dgvWords.DataError
        ' With this handler attached, grid data errors are handled here and Cancel is left False.
        e.Cancel = False
    End Sub
    Private Sub dgvWords_choice_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dgvWords_choice.DataError
        e.Cancel = False
    End Sub
#End Region
#Region "Methodes("
    Private Sub SetForm()
        Dim doc As Word.Document = m_oWin.Document

        ' The VSTO wrapper of the window's document supplies the Shutdown event, which lets the
        ' dialog close itself when the document goes away.
        m_doc = Globals.Factory.GetVstoObject(doc)
        m_hdlShutdown = AddressOf doc_Shutdown
        AddHandler m_doc.Shutdown, m_hdlShutdown

        ' The ClaimCheck built here provides ClaimWordsList for the word grid, and later
        ' ClaimDependInfoList for the dependency checks.
        m_chk = New clsPatStory2BL_CW.ClaimCheck(m_spe, m_clm, False, Nothing, True, Nothing, True, m_oWin, m_rbn, Nothing)

        ' Only ClaimWords entries whose ID is "ALL" are used; for each claim number the first such
        ' entry is taken below.
        Dim lstClaimWords As List(Of clsPatStory_Common_CW_BL.ClaimWords) =
            m_chk.ClaimWordsList.FindAll(Function(x As clsPatStory_Common_CW_BL.ClaimWords) As Boolean
                                             Return x.ID = "ALL"
                                         End Function)

        m_dicWordInsSuffix = New Dictionary(Of Integer, List(Of WordInsSuffixInfo))
        m_dicWordInsAlternative = New Dictionary(Of Integer, List(Of Word.Range))
        m_lstAllWord = New List(Of String)

        Dim lstWdAdd As New List(Of String)
        Dim lstAlter1st As New List(Of String)

        Dim strWordsCond As String = ""
        Dim rWord As New clsPatStory_Common_CW_BL.ClaimWordsInfo(True)
        Dim lstAboveWord As List(Of String)

        ' Takes the WORD column from the table returned by rWord(True), then sorts longest first
        ' and removes duplicates.
        lstAboveWord = (From r As DataRow In rWord(True).Rows Select DirectCast(r("WORD"), String)).ToList()
        lstAboveWord = (From c In lstAboveWord Order By c.Length Descending).Distinct().ToList()

        ' Joins the escaped words with | in that order, so a longer word comes before a word it
        ' contains; for "AB" and "A" the pattern becomes "AB|A". Empty entries are skipped.
        For Each strCon In lstAboveWord
            If strCon <> "" Then
                If strWordsCond <> "" Then
                    strWordsCond &= "|"
                End If
                strWordsCond &= Regex.Escape(strCon)
            End If
        Next

        Dim strWordsCond2 As String = ""
        Dim lstExceptShort As List(Of String)

        ' Takes WORD values from exclusion rows whose EXCEPT_TYPE is 2 and keeps only
        ' one-character entries, joined the same way.
        lstExceptShort = (From r As DataRow In rWord.dtExcept.Rows Where r("EXCEPT_TYPE") = CStr(2) Select DirectCast("" & r("WORD"), String)).ToList()
        For Each strCon In lstExceptShort
            If strCon <> "" AndAlso strCon.Length = 1 Then
                If strWordsCond2 <> "" Then
                    strWordsCond2 &= "|"
                End If
                strWordsCond2 &= Regex.Escape(strCon)
            End If
        Next

        Dim lstPlusAddWord As New List(Of String)
        Try
            ' Sorting by claim number fixes the order in which claims are searched, highlighted
            ' and edited for the rest of the dialog's life.
            m_lstClaimRange = m_drg.ClaimNoRangeList.OrderBy(Function(c) c.Number).ToList()
            For Each itemRng As clsPatStoryCW_BL.ItemRangeInfo In m_lstClaimRange
                Dim lstWordInsSuffix As New List(Of WordInsSuffixInfo)
                Dim rngTarget As Word.Range = itemRng.TextRange
                If rngTarget IsNot Nothing Then
                    Dim intClaimNo As Integer = itemRng.Number
                    Dim claim As clsPatStory_Common_CW_BL.ClaimWords = lstClaimWords.Find(
                                Function(x As clsPatStory_Common_CW_BL.ClaimWords) As Boolean
                                    Return x.ClaimNo = intClaimNo
                                End Function)

                    Dim lstWordsTargetOriginal As New List(Of String)
                    ' The original texts of every normalised word in this claim feed the word
                    ' grid, which lists distinct texts rather than normalised words.
                    For Each info As clsPatStory_Common_CW_BL.WordCountInfo In claim.WordsList
                        lstWordsTargetOriginal.AddRange(info.OriginalTextList)
                    Next
                    lstWdAdd.AddRange(lstWordsTargetOriginal)

                    ' intEnd holds the claim's start and intSta its end; the search loops in this
                    ' class compare hits against these two values under these names.
                    Dim intEnd As Integer = rngTarget.Start
                    Dim intSta As Integer = rngTarget.End

                    Dim strText As String = rngTarget.Text
                    ' Looks for the first pair of claim numbers joined by a delimiter, with
                    ' optional claim keywords, as in 1至3. DELI captures the delimiter, and the
                    ' whole match becomes the text searched for below.
                    Dim zzReg2 As Match = Regex.Match("" & strText,
                                                     "(?<KEY>权利要求?书?[ 　]*)?(?<LEFT>\d+)(?<DELI>(乃至|[，,、､和的或与至到及～‐－―\-]))(?<KEY>权利要求?书?[ 　]*)*?(?<RIGHT>\d+)中*")
                    Dim strWD As String
                    If zzReg2.Success Then
                        strWD = zzReg2.Groups("DELI").Value
                        Dim strMyWord As String = zzReg2.Value

                        Dim strSuffix As String = ""
                        ' If the claim contains one of the any-one wordings, the first one found
                        ' becomes the suffix; otherwise a delimiter containing 或 selects
                        ' ADD_PREFIX2_WORD. Example: 1至3 with neither wording leaves strSuffix
                        ' empty, so that reference is collected; 1或2 is not.
                        Dim mtWord2 As MatchCollection = Regex.Matches("" & strText,
                                                                       "(任何一项|任一项|任意一项|任一)")
                        If mtWord2.Count = 0 Then
                            If Regex.IsMatch("" & strWD, "或") Then
                                strSuffix = ADD_PREFIX2_WORD
                            End If
                        Else
                            strSuffix = mtWord2(0).Value
                        End If
                        If strSuffix = "" Then
                            ' Collects every copy of the matched reference inside this claim as
                            ' its own range. The reference text is added to the choice list only
                            ' once.
                            Dim alternativeList As New List(Of Word.Range)
                            Dim rngFind As Word.Range = rngTarget.Duplicate
                            With rngFind.Find
                                .Forward = True
                                .Text = strMyWord
                                Do While .Execute
                                    ' Find on a range may run past the claim, so the first hit
                                    ' that starts after the claim's end stops the loop.
                                    If rngFind.Start > intSta Then
                                        Exit Do
                                    Else
                                        Dim rngItem As Word.Range = rngFind.Duplicate
                                        alternativeList.Add(rngItem)

                                        If Not lstAlter1st.Contains(strMyWord) Then
                                            lstAlter1st.Add(strMyWord)
                                        End If
                                    End If
                                Loop
                            End With
                            ' For a claim number seen before, only ranges that intersect none of
                            ' the stored ones are added, so overlapping copies are not listed
                            ' twice.
                            If m_dicWordInsAlternative.ContainsKey(intClaimNo) Then
                                Dim rangList As List(Of Word.Range) = m_dicWordInsAlternative(intClaimNo)
                                For Each rngItem As Word.Range In alternativeList
                                    If Not rangList.Exists(Function(x) clsPatStoryCW_BL.IntersectRange(x, rngItem)) Then
                                        rangList.Add(rngItem)
                                    End If
                                Next
                            Else
                                m_dicWordInsAlternative.Add(intClaimNo, alternativeList)
                            End If
                        End If
                    End If
                End If
            Next
            ' Distinct, sorted, non-empty original texts from all claims become the rows of the
            ' word grid and the list that fncEntry treats as known words.
            m_lstAllWord = (From x In lstWdAdd Where x <> "" Order By x).Distinct().ToList()

            clsPatStory_Common_CW_BL.SetGridElementSizeByDpi(dgvWords)
            clsPatStory_Common_CW_BL.SetGridElementSizeByDpi(dgvWords_choice)

            dgvWords.Rows.Clear()
            dgvWords_choice.Rows.Clear()
            For Each strWord In m_lstAllWord
                ' Each row starts with both flags unchecked and the same word in the editable cell
                ' and in the base-word cell that fncEntry compares against.
                dgvWords.Rows.Add(False, strWord, False, strWord)
            Next
            Dim lstAddCheck As New List(Of String)
            ' A first pass with blnFirst True treats every row as a target. Each word still equals
            ' its base word and is in m_lstAllWord, so all of them go to subSearch, which fills
            ' m_dicWordInsSuffix.
            fncEntry(lstAddCheck, True)
            For Each strWord In lstAlter1st
                dgvWords_choice.Rows.Add(False, strWord)
            Next
            ' With no rows in either grid the OK button is disabled and the dialog closes at once,
            ' leaving Ready False.
            If dgvWords.Rows.Count = 0 AndAlso dgvWords_choice.Rows.Count = 0 Then
                cmdOK.Enabled = False
                Close()
            Else
                m_blnReady = True
            End If

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectInsAboveWords_CW.SetForm", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sets the checkbox cell of every row regardless of its word, so empty rows are checked too;
    ''' fncEntry later unchecks rows whose word is empty.
    ''' </summary>
    Private Sub SetAllCheck(blnVal As Boolean, dgv As DataGridView, index As Integer)
        '表内ですべて選択する。セルの内容に関係なく 
        Dim r As Integer
        For r = 0 To dgv.Rows.Count - 1
            dgv.Rows(r).Cells(index).Value = blnVal
        Next
    End Sub
    ''' <summary>
    ''' Runs fncEntry in normal mode, where only selected rows are in scope and only edited or
    ''' unknown words are searched again. The collected word list is discarded; the result only says
    ''' whether any row is selected.
    ''' </summary>
    Private Function CheckdgvWords() As Boolean
        Dim blnOk As Boolean = False

        Dim lstTargetWord As New List(Of String)

        blnOk = fncEntry(lstTargetWord, False)
        Return blnOk
    End Function
    ''' <summary>
    ''' Normalises the word grid and brings m_dicWordInsSuffix up to date with it, returning True
    ''' when at least one row is selected. lstTargetWord receives the non-empty words in scope:
    ''' every row on the first pass, only selected rows otherwise.
    ''' </summary>
    Private Function fncEntry(lstTargetWord As List(Of String), blnFirst As Boolean) As Boolean
        Dim blnOk As Boolean = False
        Dim lstNoWord As New List(Of String)
        Dim dicNoWord As New Dictionary(Of String, String)
        Dim dicNoNo As New Dictionary(Of String, Integer)
        ' Commits a pending cell edit so the values read below include what the user just typed or
        ' ticked.
        dgvWords.CommitEdit(DataGridViewDataErrorContexts.Commit)

        For r As Integer = 0 To dgvWords.Rows.Count - 1
            Dim strWord As String
            Dim row2 As DataGridViewRow = dgvWords.Rows(r)
            strWord = Trim("" & row2.Cells(COL_WORD.Index).Value) '対象語句
            ' The trimmed word is written back to the cell, so later reads and comparisons with
            ' the base word see the same text.
            row2.Cells(COL_WORD.Index).Value = strWord
            If strWord = "" Then
                row2.Cells(COL_SEL.Index).Value = False
            End If

            blnOk = blnOk OrElse (row2.Cells(COL_SEL.Index).Value)

            Dim strBaseWd As String = "" & row2.Cells(COL_BASEWORD.Index).Value  '編集前語句
            If strWord <> "" Then
                If blnFirst OrElse (row2.Cells(COL_SEL.Index).Value) Then
                    If Not lstTargetWord.Contains(strWord) Then
                        lstTargetWord.Add(strWord)
                    End If
                    ' An unchanged known word is queued for subSearch, and only on the first pass.
                    ' An unchanged word missing from m_lstAllWord, or any edited word, is queued
                    ' with its base word for subReSearch. For each word text only the first row is
                    ' kept.
                    If strBaseWd = strWord Then
                        If m_lstAllWord.Contains(strWord) Then
                            If blnFirst Then
                                If Not lstNoWord.Contains(strWord) Then
                                    lstNoWord.Add(strWord)
                                End If
                            End If
                        Else
                            If Not dicNoWord.ContainsKey(strWord) Then
                                dicNoWord.Add(strWord, strBaseWd)
                                dicNoNo.Add(strWord, r)
                            End If
                        End If
                    Else
                        If Not dicNoWord.ContainsKey(strWord) Then
                            dicNoWord.Add(strWord, strBaseWd)
                            dicNoNo.Add(strWord, r)
                        End If
                    End If
                End If
            End If
            row2 = Nothing
        Next

        ' Without the first pass or any selection, nothing is searched and the records stay
        ' unchanged.
        If blnFirst OrElse blnOk Then
            ' For each word queued for re-search, every entry recorded under that text in any
            ' claim is dropped, and the word leaves the subSearch queue. Each word is therefore
            ' searched once, and its old records are not kept alongside the new ones.
            For Each strBaseWd As String In dicNoWord.Keys
                If lstNoWord.Contains(strBaseWd) Then
                    lstNoWord.Remove(strBaseWd)
                End If

                For Each index As Integer In m_dicWordInsSuffix.Keys
                    Dim lstWordInsSuffix As List(Of WordInsSuffixInfo) = m_dicWordInsSuffix(index)
                    Dim lstFind As List(Of WordInsSuffixInfo) =
                        lstWordInsSuffix.FindAll(Function(x) x.TargetText = strBaseWd)
                    For Each c In lstFind
                        lstWordInsSuffix.Remove(c)
                    Next
                Next

            Next
            ' subSearch runs before subReSearch, so entries recorded for known words already exist
            ' when the re-search runs.
            If lstNoWord.Count > 0 Then
                subSearch(lstNoWord)
            End If
            If dicNoWord.Count > 0 Then
                subReSearch(dicNoWord)
            End If
        End If

        Return blnOk
    End Function
    ''' <summary>
    ''' Re-reads the word grid through fncEntry and previews the selected words; when no row is
    ''' selected, the previous preview is removed instead. An empty grid only shows a warning.
    ''' </summary>
    Private Sub subHighlightCheck()
        If dgvWords.Rows.Count = 0 Then
            clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.WAR, "确认", "数据不存在")
            Exit Sub
        End If
        Dim lstTargetWord As New List(Of String)
        Dim dicNoWord As New Dictionary(Of String, String)
        Dim dicNoNo As New Dictionary(Of String, Integer)

        Dim frm As frmWait_CW = Nothing
        frm = New frmWait_CW(Me)
        frm.ShowMsg("处理中．．．", False)
        frm.Update()

        Try
            dgvWords.CommitEdit(DataGridViewDataErrorContexts.Commit)
            ' The return value is not needed here; the selected words collected into lstTargetWord
            ' decide what is shaded.
            fncEntry(lstTargetWord, False)

            If lstTargetWord.Count > 0 Then
                subHighlightWords(lstTargetWord) '対象語句がある場合、ハイライト処理
            Else
                If m_dicOldHighlight.Count > 0 Then
                    subDgvDefaultColor()
                    clsPatStory2BL_CW.subDelHighlight(m_dicOldHighlight)
                End If
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.Parent, "dlgSelectInsAboveWords_CW.subHighlightCheck", ex)
        Finally
            frm.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Shades every flagged occurrence whose normalised words include a selected word, one colour
    ''' per found text. It then colours the matching grid rows and scrolls to the first shaded range
    ''' if the selection does not already overlap it.
    ''' </summary>
    Private Sub subHighlightWords(lstTargetWord As List(Of String))

        If m_dicOldHighlight.Count > 0 Then
            subDgvDefaultColor()
            clsPatStory2BL_CW.subDelHighlight(m_dicOldHighlight)
        End If

        Dim rngTop As Word.Range = Nothing
        Dim dicWordColor As New Dictionary(Of String, Integer)
        Dim lstColorWord As New List(Of String)

        Dim dstApp As ThisAddIn_CW = Globals.ThisAddIn_CW
        Dim urc As Word.UndoRecord = dstApp.Application.UndoRecord '履歴の取得
        ' All shading is grouped into one named undo record, which Finally closes even when
        ' highlighting fails.
        urc.StartCustomRecord("cmdHighligh_Above")
        Try
            For Each intIndex As Integer In m_dicWordInsSuffix.Keys
                Dim lstWordInsSuffix As List(Of WordInsSuffixInfo) = m_dicWordInsSuffix(intIndex)
                For Each c As WordInsSuffixInfo In lstWordInsSuffix
                    If c.NeedAboveSuffix AndAlso c.WordList.Exists(Function(x) lstTargetWord.Contains(x)) Then
                        Dim rngSearch As Word.Range = c.rng.Duplicate
                        subHighlightColor(rngSearch,
                                          c.TargetText,
                                          dicWordColor)
                        If rngTop Is Nothing AndAlso rngSearch IsNot Nothing Then
                            rngTop = rngSearch.Duplicate()
                        End If
                    End If
                Next
            Next

            '*提取語句*
            Dim intWordNo As Integer
            Dim intColorIndex As Integer
            Dim oCellColor As Color
            For intWordNo = 0 To dgvWords.Rows.Count - 1
                Dim row As DataGridViewRow = dgvWords.Rows(intWordNo)
                Dim strWord As String = Trim("" & row.Cells(COL_WORD.Index).Value) '対象語句
                ' A row is coloured only when its trimmed word equals a found text that was
                ' shaded; rows matched only through a normalised form are not coloured here.
                If dicWordColor.ContainsKey(strWord) Then
                    intColorIndex = dicWordColor(strWord)
                    oCellColor = clsPatStory2BL_CW.GetColorValue(m_ARY_COLOR2(intColorIndex))
                    row.Cells(COL_SEL.Index).Style.BackColor = oCellColor
                    row.Cells(COL_SEL.Index).Style.SelectionBackColor = oCellColor
                End If
                row = Nothing
            Next
            dgvWords.CommitEdit(DataGridViewDataErrorContexts.Commit)

            If rngTop IsNot Nothing Then
                Dim oSel As Word.Selection = m_oWin.Selection
                Dim oFoundFormattedText As Word.Range = oSel.FormattedText
                ' Selection and rngTop overlap when the selection ends at or after rngTop's start
                ' and starts at or before its end. Example: selection 100–100 and rngTop 90–95
                ' give 100 ≥ 90 but 100 > 95, so the window scrolls to rngTop.
                Dim blnOk As Boolean = oFoundFormattedText.End >= rngTop.Start AndAlso oFoundFormattedText.Start <= rngTop.End
                If Not blnOk Then
                    m_oWin.ScrollIntoView(rngTop)
                End If
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.Parent, "dlgSelectInsAboveWords_CW.subHighlightWords", ex)
        Finally
            urc.EndCustomRecord()
        End Try
    End Sub
    ''' <summary>
    ''' Shades one occurrence. Any gray preview overlapping it is removed first, and its current
    ''' highlight index is recorded once for restoring. The colour comes from dicWordColor for a
    ''' word already seen in this call, or from the next palette slot for a new one.
    ''' </summary>
    Private Sub subHighlightColor(rngHi As Word.Range, strWd As String, dicWordColor As Dictionary(Of String, Integer))
        Dim intColorIndex As Integer
        Dim intHilightColor As Word.WdColor = Word.WdColor.wdColorRed

        subDelHighlight_sub(m_dicGryHighlight, rngHi)
        If Not m_dicOldHighlight.ContainsKey(rngHi) Then
            m_dicOldHighlight.Add(rngHi, rngHi.HighlightColorIndex)
        End If
        intColorIndex = 0
        If dicWordColor.ContainsKey(strWd) Then
            intColorIndex = dicWordColor(strWd)
        Else
            ' A new word takes the shared cursor, which then advances and wraps; with the cursor
            ' at 12 the word gets the last colour and the cursor returns to 0.
            dicWordColor.Add(strWd, m_intColorIndex)
            intColorIndex = m_intColorIndex
            m_intColorIndex += 1
            If m_intColorIndex >= m_ARY_COLOR2.Count Then
                m_intColorIndex = 0
            End If
        End If
        intHilightColor = m_ARY_COLOR2(intColorIndex)

        ' The highlight index is set to automatic and the palette colour is applied as background
        ' shading instead.
        rngHi.HighlightColorIndex = Word.WdColorIndex.wdAuto
        rngHi.Shading.BackgroundPatternColor = intHilightColor
    End Sub
    ''' <summary>
    ''' Previews the checked rows of the alternative grid. Each checked word gets the next palette
    ''' colour in its cell and on every stored reference range whose text equals it, after the
    ''' grid's previous preview is removed.
    ''' </summary>
    Private Sub subHighlightWords2()
        If dgvWords_choice.Rows.Count = 0 Then
            clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.WAR, "确认", "数据不存在")
            Exit Sub
        End If

        If m_dicOldHighlight2.Count > 0 Then
            subDgvDefaultColor2()
            clsPatStory2BL_CW.subDelHighlight(m_dicOldHighlight2)
        End If

        Dim intHilightColorO As Word.WdColorIndex = Word.WdColorIndex.wdYellow


        Dim rngTop As Word.Range = Nothing

        Dim dicWordColor As New Dictionary(Of String, Word.WdColorIndex)
        Dim lstColorWord As New List(Of String)

        Dim dstApp As ThisAddIn_CW = Globals.ThisAddIn_CW
        Dim urc As Word.UndoRecord = dstApp.Application.UndoRecord '履歴の取得
        urc.StartCustomRecord("cmdHighligh_Alternative")
        Try
            '*提取語句*
            Dim intWordNo As Integer
            Dim intColorIndex As Integer
            Dim oCellColor As Color
            For intWordNo = 0 To dgvWords_choice.Rows.Count - 1
                Dim row As DataGridViewRow = dgvWords_choice.Rows(intWordNo)
                If row.Cells(COL_SEL2.Index).Value Then
                    Dim strWord As String = Trim("" & row.Cells(COL_WORD2.Index).Value) '対象語句
                    If Not dicWordColor.ContainsKey(strWord) Then
                        ' Here the cursor is wrapped before use, while subHighlightColor wraps
                        ' after advancing; either way it is inside 0–12 whenever a colour is read.
                        If m_intColorIndex >= m_ARY_COLOR2.Count Then
                            m_intColorIndex = 0
                        End If
                        ' The palette colour is stored cast to WdColorIndex, and later assigned
                        ' back to BackgroundPatternColor for the matching ranges.
                        dicWordColor.Add(strWord, CType(m_ARY_COLOR2(m_intColorIndex), Word.WdColorIndex))
                        Dim intHilightColor As Word.WdColor = m_ARY_COLOR2(m_intColorIndex)
                        oCellColor = clsPatStory2BL_CW.GetColorValue(intHilightColor)
                        row.Cells(COL_SEL2.Index).Style.BackColor = oCellColor
                        row.Cells(COL_SEL2.Index).Style.SelectionBackColor = oCellColor
                        m_intColorIndex += 1
                    End If
                End If
                row = Nothing
            Next
            dgvWords_choice.CommitEdit(DataGridViewDataErrorContexts.Commit)


            For Each intIndex As Integer In m_dicWordInsAlternative.Keys
                Dim rangList As List(Of Word.Range) = m_dicWordInsAlternative(intIndex)
                For Each e As Word.Range In rangList
                    ' Ranges are matched by their current document text, so a reference whose text
                    ' changed since SetForm is not shaded.
                    If Not dicWordColor.ContainsKey(e.Text) Then Continue For
                    Dim rng As Word.Range = e.Duplicate
                    If Not m_dicOldHighlight2.ContainsKey(rng) Then
                        m_dicOldHighlight2.Add(rng, rng.HighlightColorIndex)
                    End If
                    intHilightColorO = dicWordColor(e.Text)
                    rng.HighlightColorIndex = Word.WdColorIndex.wdAuto
                    rng.Shading.BackgroundPatternColor = intHilightColorO
                    If rngTop Is Nothing AndAlso rng IsNot Nothing Then
                        rngTop = rng.Duplicate()
                    End If
                Next
            Next

            If rngTop IsNot Nothing Then
                Dim oSel As Word.Selection = m_oWin.Selection
                Dim oFoundFormattedText As Word.Range = oSel.FormattedText
                Dim blnOk As Boolean = oFoundFormattedText.End >= rngTop.Start AndAlso oFoundFormattedText.Start <= rngTop.End
                If Not blnOk Then
                    m_oWin.ScrollIntoView(rngTop)
                End If
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.Parent, "dlgSelectInsAboveWords_CW.subHighlightWords2", ex)
        Finally
            urc.EndCustomRecord()
        End Try
    End Sub
    ''' <summary>
    ''' Records each occurrence of the given words in every claim, longest word first, and flags the
    ''' ones that need the prefix. A fresh ClaimCheck is built on each call, so word lists and
    ''' dependencies match the document at that moment. It is kept in m_chk for subReSearch.
    ''' </summary>
    Private Sub subSearch(lstHitWord As List(Of String))

        m_chk = New clsPatStory2BL_CW.ClaimCheck(m_spe, m_clm, False, Nothing, True, Nothing, True, m_oWin, m_rbn, Nothing)

        Dim lstClaimWords As List(Of clsPatStory_Common_CW_BL.ClaimWords) =
            m_chk.ClaimWordsList.FindAll(Function(x As clsPatStory_Common_CW_BL.ClaimWords) As Boolean
                                             Return x.ID = "ALL"
                                         End Function)

        Try
            For Each itemRng As clsPatStoryCW_BL.ItemRangeInfo In m_lstClaimRange
                Dim lstWordInsSuffix As New List(Of WordInsSuffixInfo)
                Dim lstWordInsSuffix2 As New List(Of WordInsSuffixInfo)
                Dim rngTarget As Word.Range = itemRng.TextRange
                If rngTarget IsNot Nothing Then
                    Dim intClaimNo As Integer = itemRng.Number
                    Dim lstWordsTarget As New List(Of String)
                    Dim claim As clsPatStory_Common_CW_BL.ClaimWords = lstClaimWords.Find(Function(x) x.ClaimNo = intClaimNo)
                    ' Entries already recorded for this claim are the live list held in
                    ' m_dicWordInsSuffix; new entries are appended to it after the search.
                    If m_dicWordInsSuffix.ContainsKey(intClaimNo) Then
                        lstWordInsSuffix2 = m_dicWordInsSuffix(intClaimNo)
                    End If

                    Dim intEnd As Integer = rngTarget.Start
                    Dim intSta As Integer = rngTarget.End

                    ' Longest first: for words AB and B, every AB hit is recorded before B is
                    ' searched, and the containment checks below skip the B inside each AB.
                    Dim lstHitWord_len As List(Of String) = (From c In lstHitWord Order By c.Length Descending).Distinct().ToList()
                    For Each strHitWd As String In lstHitWord_len
                        ' A word that already has entries in this claim is not searched again; it
                        ' is only noted as seen, so new hits of that text count as repeats.
                        If lstWordInsSuffix2.FindIndex(Function(c) c.TargetText = strHitWd) > -1 Then
                            If Not lstWordsTarget.Contains(strHitWd) Then
                                lstWordsTarget.Add(strHitWd)
                            End If
                        Else
                            ' Normalised words whose original texts include the hit word; when
                            ' there are none in this claim, the word is skipped for this claim.
                            Dim myDs As List(Of clsPatStory_Common_CW_BL.WordCountInfo) =
                              claim.WordsList.FindAll(Function(x As clsPatStory_Common_CW_BL.WordCountInfo) As Boolean
                                                          Return x.OriginalTextList.Contains(strHitWd)
                                                      End Function)
                            If myDs Is Nothing OrElse myDs.Count = 0 Then
                                Continue For
                            End If
                            Dim rngFind As Word.Range = rngTarget.Duplicate
                            With rngFind.Find
                                .Forward = True
                                .Text = strHitWd
                                Do While .Execute
                                    If rngFind.Start > intSta Then
                                        Exit Do
                                    Else
                                        ' A hit lying inside an entry recorded earlier, or inside
                                        ' one recorded for a longer word in this pass, is skipped.
                                        If lstWordInsSuffix2.FindIndex(Function(c) c.rng.Start <= rngFind.Start AndAlso
                                                                               c.rng.End >= rngFind.End) > -1 Then
                                            'すでに設定した範囲
                                        ElseIf lstWordInsSuffix.FindIndex(Function(c) c.rng.Start <= rngFind.Start AndAlso
                                                                              c.rng.End >= rngFind.End) > -1 Then
                                            '複数回があるこの部分はすでに設定した範囲
                                        Else
                                            Dim strText As String = rngFind.Text
                                            Dim wordInsSuffixInfo As New WordInsSuffixInfo(strText, rngFind)

                                            Dim blnSuffix As Boolean = True
                                            Dim rngSuffix As Word.Range = rngFind.Duplicate
                                            Dim intNo As Integer
                                            ' Counts how many characters before the hit still lie
                                            ' in the claim, up to three. The loop exits at the
                                            ' first step that would cross the claim start, or ends
                                            ' with intNo = 4. Example: a hit at the claim start
                                            ' exits at 1 and nothing is checked; one character in,
                                            ' it exits at 2 and one character is checked; five in,
                                            ' three are checked.
                                            For intNo = 1 To 3
                                                If intEnd > rngFind.Start - intNo Then
                                                    Exit For
                                                End If
                                            Next
                                            If intNo > 1 Then
                                                rngSuffix.SetRange(rngFind.Start - (intNo - 1), rngFind.Start)
                                                Dim strSuff As String = rngSuffix.Text
                                                ' Any of the referring words inside those characters
                                                ' marks the hit as already prefixed, which sets
                                                ' blnSuffix to False.
                                                If Regex.IsMatch("" & strSuff, "(所述的|所述|前記|上記|前述|上述|当該|该|該)") Then
                                                    blnSuffix = False
                                                End If
                                            End If
                                            wordInsSuffixInfo.HasAboveSuffix = Not blnSuffix

                                            ' A hit collects every normalised word whose original
                                            ' texts include it. The first hit of a text in this
                                            ' claim is marked IsFirstOfSameWord, by each of its
                                            ' passes. Every pass for a later hit sets
                                            ' NeedAboveSuffix from blnSuffix.
                                            For Each c In myDs
                                                If Not wordInsSuffixInfo.WordList.Contains(c.Word) Then
                                                    wordInsSuffixInfo.WordList.Add(c.Word)
                                                End If
                                                If lstWordsTarget.Contains(strText) AndAlso Not wordInsSuffixInfo.IsFirstOfSameWord Then
                                                    wordInsSuffixInfo.NeedAboveSuffix = blnSuffix
                                                Else
                                                    lstWordsTarget.Add(strText)
                                                    wordInsSuffixInfo.IsFirstOfSameWord = True
                                                End If
                                            Next
                                            lstWordInsSuffix.Add(wordInsSuffixInfo)
                                        End If
                                    End If
                                Loop
                            End With
                        End If

                    Next

                    ' New entries are checked against parent claims before being merged, so
                    ' earlier entries keep the flags they already had.
                    If lstWordInsSuffix.Count > 0 Then
                        CheckAboveClaim(intClaimNo, lstWordInsSuffix, m_chk)
                        If m_dicWordInsSuffix.ContainsKey(intClaimNo) Then
                            lstWordInsSuffix2.AddRange(lstWordInsSuffix)
                        Else
                            m_dicWordInsSuffix.Add(intClaimNo, lstWordInsSuffix)
                        End If
                    End If


                End If
            Next

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.Parent, "dlgSelectInsAboveWords_CW.subSearch", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Like subSearch, but for words that were edited or are not in m_lstAllWord. Each word is
    ''' searched as typed, its WordList holds only that word, and hits inside recorded ranges are
    ''' not skipped. Dependencies go through CheckAboveClaim_Re, which uses the m_chk from the last
    ''' subSearch.
    ''' </summary>
    Private Sub subReSearch(dicNoWord As Dictionary(Of String, String))

        Dim lstNoWord As New List(Of String)
        For Each key As String In dicNoWord.Keys
            lstNoWord.Add(key)
        Next
        ' Longest first, as in subSearch, so longer words are recorded before words they contain.
        Dim lstNoWord_len As IEnumerable(Of String) =
            (From c In lstNoWord Order By c.Length Descending).Distinct()

        Try
            For Each itemRng As clsPatStoryCW_BL.ItemRangeInfo In m_lstClaimRange
                Dim lstWordInsSuffix As New List(Of WordInsSuffixInfo)
                Dim lstWordInsSuffix2 As New List(Of WordInsSuffixInfo)
                Dim rngTarget As Word.Range = itemRng.TextRange
                If rngTarget IsNot Nothing Then
                    Dim intClaimNo As Integer = itemRng.Number
                    Dim lstWordsTarget As New List(Of String)
                    If m_dicWordInsSuffix.ContainsKey(intClaimNo) Then
                        lstWordInsSuffix2 = m_dicWordInsSuffix(intClaimNo)
                    End If
                    Dim intEnd As Integer = rngTarget.Start
                    Dim intSta As Integer = rngTarget.End

                    For Each strNoWord As String In lstNoWord_len
                        ' A word already recorded in this claim is only noted as seen and not
                        ' searched again.
                        If lstWordInsSuffix2.FindIndex(Function(c) c.TargetText = strNoWord) > -1 Then
                            If Not lstWordsTarget.Contains(strNoWord) Then
                                lstWordsTarget.Add(strNoWord)
                            End If
                        Else
                            Dim rngFind As Word.Range = rngTarget.Duplicate
                            With rngFind.Find
                                .Forward = True
                                .Text = strNoWord
                                Do While .Execute
                                    If rngFind.Start > intSta Then
                                        Exit Do
                                    Else
                                        Dim strText As String = rngFind.Text
                                        Dim wordInsSuffixInfo As New WordInsSuffixInfo(strText, rngFind)

                                        Dim blnSuffix As Boolean = True
                                        Dim rngSuffix As Word.Range = rngFind.Duplicate
                                        Dim intNo As Integer
                                        For intNo = 1 To 3
                                            ' Same window as in subSearch: up to three characters
                                            ' before the hit, never crossing the claim start.
                                            If intEnd > rngFind.Start - intNo Then
                                                Exit For
                                            End If
                                        Next
                                        If intNo > 1 Then
                                            rngSuffix.SetRange(rngFind.Start - (intNo - 1), rngFind.Start)
                                            Dim strSuff As String = rngSuffix.Text
                                            If Regex.IsMatch("" & strSuff, "(所述的|所述|前記|上記|前述|上述|当該|该|該)") Then
                                                blnSuffix = False
                                            End If
                                        End If
                                        wordInsSuffixInfo.HasAboveSuffix = Not blnSuffix

                                        Dim strWord As String = strNoWord
                                        Dim lstWD As List(Of String) = wordInsSuffixInfo.WordList
                                        If Not lstWD.Contains(strWord) Then
                                            lstWD.Add(strWord)
                                        End If
                                        ' A repeat of the same text within this claim takes
                                        ' NeedAboveSuffix from blnSuffix; the first hit is left
                                        ' for CheckAboveClaim_Re to decide.
                                        If lstWordsTarget.Contains(strText) Then
                                            wordInsSuffixInfo.NeedAboveSuffix = blnSuffix
                                        Else
                                            lstWordsTarget.Add(strText)
                                            wordInsSuffixInfo.IsFirstOfSameWord = True
                                        End If
                                        lstWordInsSuffix.Add(wordInsSuffixInfo)
                                    End If
                                Loop
                            End With
                        End If
                    Next

                    If lstWordInsSuffix.Count > 0 Then
                        CheckAboveClaim_Re(intClaimNo, lstWordInsSuffix, m_chk)
                        If m_dicWordInsSuffix.ContainsKey(intClaimNo) Then
                            lstWordInsSuffix2.AddRange(lstWordInsSuffix)
                        Else
                            m_dicWordInsSuffix.Add(intClaimNo, lstWordInsSuffix)
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.Parent, "dlgSelectInsAboveWords_CW.subReSearch", ex)
        End Try

    End Sub
    ''' <summary>
    ''' Flags first hits without a referring word when one of their normalised words occurs in the
    ''' word list of any parent claim. Example: claim 2 depends on claim 1 and first mentions B
    ''' without a prefix; if claim 1's ClaimWords contain B, that hit gets NeedAboveSuffix. Claims
    ''' without dependency info are left unchanged.
    ''' </summary>
    Private Sub CheckAboveClaim(intClaimNo As Integer,
                                lstWordInsSuffix As List(Of WordInsSuffixInfo),
                                chk As clsPatStory2BL_CW.ClaimCheck)
        Dim claimDependInfo As clsPatStory2BL_CW.ClaimDependInfo =
                    chk.ClaimDependInfoList.Find(Function(x As clsPatStory2BL_CW.ClaimDependInfo) As Boolean
                                                     Return x.ClaimNo = intClaimNo
                                                 End Function)

        If claimDependInfo Is Nothing Then
            Exit Sub
        End If
        Dim parentList As List(Of clsPatStory2BL_CW.ClaimDependInfo.PARENT_CLAIM_INFO) = claimDependInfo.ParentList
        ' Only first hits that have no referring word and are not yet flagged are examined;
        ' repeats were already settled during the search.
        Dim lstWordInsSuffix2 As IEnumerable(Of WordInsSuffixInfo) =
                    lstWordInsSuffix.Where(Function(c) c.IsFirstOfSameWord AndAlso
                                                       Not c.HasAboveSuffix AndAlso
                                                       Not c.NeedAboveSuffix
                                           )
        For Each c As WordInsSuffixInfo In lstWordInsSuffix2
            For Each strTarget As String In c.WordList
                For Each parent As clsPatStory2BL_CW.ClaimDependInfo.PARENT_CLAIM_INFO In parentList
                    Dim prtClaim As clsPatStory_Common_CW_BL.ClaimWords =
                        chk.ClaimWordsList.Find(Function(x As clsPatStory_Common_CW_BL.ClaimWords) As Boolean
                                                    Return x.ClaimNo = parent.ClaimNo
                                                End Function)
                    If prtClaim IsNot Nothing AndAlso
                        prtClaim.WordsList.Exists(Function(x As clsPatStory_Common_CW_BL.WordCountInfo) As Boolean
                                                      Return x.Word = strTarget
                                                  End Function) Then
                        c.NeedAboveSuffix = True
                        ' Exit For leaves only the parent loop; the remaining words of the entry
                        ' are still checked, but the flag is already set.
                        Exit For
                    End If
                Next
            Next
        Next
    End Sub
    ''' <summary>
    ''' Variant for typed words. Instead of comparing word lists, it searches each parent claim's
    ''' text for the word and flags the hit when an occurrence there lies outside every range
    ''' recorded for that parent.
    ''' </summary>
    Private Sub CheckAboveClaim_Re(intClaimNo As Integer,
                                       lstWordInsSuffix As List(Of WordInsSuffixInfo),
                                       chk As clsPatStory2BL_CW.ClaimCheck)
        Dim claimDependInfo As clsPatStory2BL_CW.ClaimDependInfo =
                        chk.ClaimDependInfoList.Find(Function(x As clsPatStory2BL_CW.ClaimDependInfo) As Boolean
                                                         Return x.ClaimNo = intClaimNo
                                                     End Function)

        If claimDependInfo Is Nothing Then
            Exit Sub
        End If
        Dim parentList As List(Of clsPatStory2BL_CW.ClaimDependInfo.PARENT_CLAIM_INFO) = claimDependInfo.ParentList
        Dim lstWordInsSuffix2 As IEnumerable(Of WordInsSuffixInfo) =
                    lstWordInsSuffix.Where(Function(c) c.IsFirstOfSameWord AndAlso
                                                       Not c.HasAboveSuffix AndAlso
                                                       Not c.NeedAboveSuffix
                                                       )
        For Each c As WordInsSuffixInfo In lstWordInsSuffix2
            For Each strTarget As String In c.WordList
                For Each parent As clsPatStory2BL_CW.ClaimDependInfo.PARENT_CLAIM_INFO In parentList
                    Dim itemRng As clsPatStoryCW_BL.ItemRangeInfo =
                        m_lstClaimRange.Find(Function(x As clsPatStoryCW_BL.ItemRangeInfo) As Boolean
                                                 Return x.Number = parent.ClaimNo
                                             End Function)
                    ' The parent's range comes from m_lstClaimRange by claim number, and its
                    ' recorded occurrences from m_dicWordInsSuffix under the same number.
                    Dim rngTarget As Word.Range = itemRng.TextRange
                    If rngTarget IsNot Nothing Then
                        Dim lstWord As List(Of WordInsSuffixInfo) = Nothing
                        If m_dicWordInsSuffix.ContainsKey(parent.ClaimNo) Then
                            lstWord = m_dicWordInsSuffix(parent.ClaimNo)
                        End If
                        Dim intEnd As Integer = rngTarget.Start
                        Dim intSta As Integer = rngTarget.End

                        Dim rngFind As Word.Range = rngTarget.Duplicate
                        With rngFind.Find
                            .Forward = True
                            .Text = strTarget
                            Do While .Execute
                                If rngFind.Start > intSta Then
                                    Exit Do
                                Else
                                    ' A parent hit inside a recorded occurrence is ignored. Any
                                    ' hit outside all of them sets the flag, and the loop still
                                    ' runs through the rest of the parent text.
                                    Dim intX As Integer = lstWord.FindIndex(Function(x) x.rng.Start <= rngFind.Start AndAlso
                                                                                        rngFind.End <= x.rng.End)
                                    If intX > -1 Then
                                        Continue Do
                                    End If
                                    c.NeedAboveSuffix = True
                                End If
                            Loop
                        End With
                    End If
                Next
            Next
        Next
    End Sub
    ''' <summary>
    ''' Inserts ADD_PREFIX_WORD before every flagged occurrence whose words include a selected row's
    ''' word, claim by claim in number order, and marks each inserted prefix in blue. Nothing
    ''' happens when no row is selected.
    ''' </summary>
    Private Sub subInsAboveWord()
        ' The predicate reads TargetWordList, which is built from the grid on its first read and
        ' cached afterwards.
        Dim chkTargetWord As Predicate(Of String) =
        Function(x As String) As Boolean
            Return TargetWordList.Contains(x)
        End Function
        If TargetWordList.Count = 0 Then
            Exit Sub
        End If
        Dim dstApp As ThisAddIn_CW = Globals.ThisAddIn_CW
        Dim urc As Word.UndoRecord = dstApp.Application.UndoRecord '履歴の取得
        ' All insertions share one named undo record, so a single undo removes them together;
        ' Finally closes it even when an insertion fails.
        urc.StartCustomRecord("cmdInsertAboveWord_Click")
        Try
            For Each itemRng As clsPatStoryCW_BL.ItemRangeInfo In m_lstClaimRange
                Dim rngTarget As Word.Range = itemRng.TextRange
                If rngTarget IsNot Nothing Then
                    Dim intClaimNo As Integer = itemRng.Number
                    If m_dicWordInsSuffix.ContainsKey(intClaimNo) Then
                        Dim lstWordInsSuffix As List(Of WordInsSuffixInfo) = m_dicWordInsSuffix(intClaimNo)
                        For Each c As WordInsSuffixInfo In lstWordInsSuffix
                            If c.NeedAboveSuffix AndAlso
                                c.WordList.Exists(chkTargetWord) Then
                                Dim pasteRng As Word.Range = c.rng.Duplicate
                                ' InsertBefore extends pasteRng over the new prefix. Collapsing to
                                ' its start and extending by the prefix length, two characters
                                ' here, selects exactly the inserted text for SetPasteRangeCond.
                                pasteRng.InsertBefore(ADD_PREFIX_WORD)
                                Dim pasteRngS As Word.Range = pasteRng.Duplicate
                                pasteRngS.Collapse(Word.WdCollapseDirection.wdCollapseStart)
                                pasteRngS.MoveEnd(Word.WdUnits.wdCharacter, ADD_PREFIX_WORD.Length)
                                clsPatStoryCW_BL.SetPasteRangeCond(pasteRngS, Word.WdColorIndex.wdBlue)
                            End If
                        Next
                    End If
                End If
            Next
        Finally
            urc.EndCustomRecord()
        End Try
    End Sub
    ''' <summary>
    ''' Appends ADD_PREFIX2_WORD after each stored reference range whose text matches a checked row
    ''' of the alternative grid, and marks the appended text in blue. Returns False when no row is
    ''' checked and True otherwise, even if no range matched.
    ''' </summary>
    Private Function fncInsAlternative() As Boolean
        Dim lstWord As New List(Of String)

        Dim intWordNo As Integer
        For intWordNo = 0 To dgvWords_choice.Rows.Count - 1
            Dim row As DataGridViewRow = dgvWords_choice.Rows(intWordNo)
            If row.Cells(COL_SEL2.Index).Value Then
                Dim strWord As String = Trim("" & row.Cells(COL_WORD2.Index).Value) '対象語句
                lstWord.Add(strWord)
            End If
            row = Nothing
        Next

        If lstWord.Count = 0 Then
            Return False
        End If

        Dim dstApp As ThisAddIn_CW = Globals.ThisAddIn_CW
        Dim urc As Word.UndoRecord = dstApp.Application.UndoRecord '履歴の取得
        urc.StartCustomRecord("cmdInsertAlternative_Click")

        Try
            For Each intIndex As Integer In m_dicWordInsAlternative.Keys
                Dim rangList As List(Of Word.Range) = m_dicWordInsAlternative(intIndex)

                For Each e As Word.Range In rangList
                    ' Ranges are matched by their current text against the trimmed grid words, so
                    ' only references still reading as listed are extended.
                    If Not lstWord.Contains(e.Text) Then Continue For
                    Dim rng As Word.Range = e.Duplicate
                    Dim rngLast As Word.Range = e.Duplicate

                    ' Before the wording is appended, the reference takes the font name and size
                    ' of the character that follows it.
                    rngLast.Collapse(Word.WdCollapseDirection.wdCollapseEnd)
                    rngLast.MoveEnd(Word.WdUnits.wdCharacter, 1)
                    If rngLast IsNot Nothing Then
                        e.Font.Name = rngLast.Font.Name
                        e.Font.Size = rngLast.Font.Size
                    End If
                    ' InsertAfter extends e over the new text, so its last ADD_PREFIX2_WORD.Length
                    ' characters, three here, are the appended wording.
                    e.InsertAfter(ADD_PREFIX2_WORD)

                    Dim pasteRngE As Word.Range = e.Duplicate
                    pasteRngE.SetRange(e.End - ADD_PREFIX2_WORD.Length, e.End)
                    clsPatStoryCW_BL.SetPasteRangeCond(pasteRngE, Word.WdColorIndex.wdBlue)
                Next
            Next
        Finally
            urc.EndCustomRecord()
        End Try
        Return True

    End Function
    ''' <summary>
    ''' Resets every select cell of the word grid to white and commits, undoing the row colours set
    ''' by a preview.
    ''' </summary>
    Private Sub subDgvDefaultColor()
        Dim oCellColor As Color = Color.White
        '複数色削除
        Dim intWordNo As Integer
        For intWordNo = 0 To dgvWords.Rows.Count - 1
            Dim row As DataGridViewRow = dgvWords.Rows(intWordNo)
            row.Cells(COL_SEL.Index).Style.BackColor = oCellColor
            row.Cells(COL_SEL.Index).Style.SelectionBackColor = oCellColor
            row = Nothing
        Next
        dgvWords.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub
    ''' <summary>
    ''' Same reset for the select cells of the alternative grid.
    ''' </summary>
    Private Sub subDgvDefaultColor2()
        Dim oCellColor As Color = Color.White
        '複数色削除
        Dim intWordNo As Integer
        For intWordNo = 0 To dgvWords_choice.Rows.Count - 1
            Dim row As DataGridViewRow = dgvWords_choice.Rows(intWordNo)
            row.Cells(COL_SEL2.Index).Style.BackColor = oCellColor
            row.Cells(COL_SEL2.Index).Style.SelectionBackColor = oCellColor
            row = Nothing
        Next
        dgvWords_choice.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub
    ''' <summary>
    ''' Gray-previews every recorded occurrence of one row's word across all claims. When nothing is
    ''' recorded under that text, an edited word or one not in m_lstAllWord is searched with
    ''' subReSearch and the records are read again. An unchanged known word with no records shades
    ''' nothing.
    ''' </summary>
    Private Sub subLinePlusGry(strWord As String, strBaseWd As String, intRow As Integer)
        Dim oCellColor As Color
        oCellColor = Color.LightGray

        Dim lstWordInsSuffix As New List(Of WordInsSuffixInfo)
        Try
            Dim rng As Word.Range = Nothing
            For Each index As Integer In m_dicWordInsSuffix.Keys
                Dim lstWordInsSuffix2 As List(Of WordInsSuffixInfo) = m_dicWordInsSuffix(index)
                Dim lstFind As List(Of WordInsSuffixInfo) =
                    lstWordInsSuffix2.FindAll(Function(x) x.TargetText = strWord)
                lstWordInsSuffix.AddRange(lstFind)
            Next
            If lstWordInsSuffix.Count = 0 Then
                Dim dicNoWord As New Dictionary(Of String, String)
                If strBaseWd = strWord Then
                    If Not m_lstAllWord.Contains(strWord) Then
                        dicNoWord.Add(strWord, strBaseWd)
                    End If
                Else
                    dicNoWord.Add(strWord, strBaseWd)
                End If
                If dicNoWord.Count > 0 Then
                    subReSearch(dicNoWord)
                End If
                For Each index As Integer In m_dicWordInsSuffix.Keys
                    Dim lstWordInsSuffix2 As List(Of WordInsSuffixInfo) = m_dicWordInsSuffix(index)
                    Dim lstFind As List(Of WordInsSuffixInfo) =
                        lstWordInsSuffix2.FindAll(Function(x) x.TargetText = strWord)
                    lstWordInsSuffix.AddRange(lstFind)
                Next
            End If
            For Each c As WordInsSuffixInfo In lstWordInsSuffix
                Dim rngGry As Word.Range = c.rng.Duplicate
                Dim blnMatch As Boolean = False
                ' A range with the same start and end as one already shaded by the coloured
                ' preview is left as it is and not grayed.
                For Each rng2 As Word.Range In m_dicOldHighlight.Keys
                    If rngGry.Start = rng2.Start AndAlso rngGry.End = rng2.End Then
                        blnMatch = True
                        Exit For
                    End If
                Next
                If Not blnMatch Then
                    ' The prior highlight index is recorded only the first time a range key is
                    ' added, so the value restored later is the one before graying.
                    If Not m_dicGryHighlight.ContainsKey(rngGry) Then
                        m_dicGryHighlight.Add(rngGry, rngGry.HighlightColorIndex)
                    End If
                    rngGry.HighlightColorIndex = Word.WdColorIndex.wdGray25
                    If rng Is Nothing AndAlso rngGry IsNot Nothing Then
                        rng = rngGry.Duplicate
                    End If
                End If
            Next
            ' The row's gray cell turns light gray even when no range was grayed.
            dgvWords.Rows(intRow).Cells(COL_GRY.Index).Style.BackColor = oCellColor
            dgvWords.Rows(intRow).Cells(COL_GRY.Index).Style.SelectionBackColor = oCellColor
            If rng IsNot Nothing Then
                Dim oSel As Word.Selection = m_oWin.Selection
                Dim oFoundFormattedText As Word.Range = oSel.FormattedText
                Dim blnOk As Boolean = oFoundFormattedText.End >= rng.Start AndAlso oFoundFormattedText.Start <= rng.End
                If Not blnOk Then
                    m_oWin.ScrollIntoView(rng)
                End If
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.Parent, "dlgSelectInsAboveWords_CW.subLinePlusGry", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Whitens the row's gray cell and hands the word to subDelHighlight to remove the gray
    ''' recorded for it.
    ''' </summary>
    Private Sub subLineDelGry(strWord As String, intRow As Integer)
        Dim oCellColor As Color = Color.White
        dgvWords.Rows(intRow).Cells(COL_GRY.Index).Style.BackColor = oCellColor
        dgvWords.Rows(intRow).Cells(COL_GRY.Index).Style.SelectionBackColor = oCellColor
        clsPatStory2BL_CW.subDelHighlight(m_dicGryHighlight, strWord)
    End Sub
    ''' <summary>
    ''' Coloured preview for one row. Like subLinePlusGry it may search the word first, but it
    ''' shades only flagged occurrences, through subHighlightColor, which also removes overlapping
    ''' gray. The row's select cell takes the word's colour.
    ''' </summary>
    Private Sub subLinePlusColor(strWord As String, strBaseWd As String, intRow As Integer)
        Dim oCellColor As Color
        ' The dictionary is local, so checking the same word again takes a new palette slot from
        ' the shared cursor.
        Dim dicWordColor As New Dictionary(Of String, Integer)

        Dim lstWordInsSuffix As New List(Of WordInsSuffixInfo)
        Try
            Dim rng As Word.Range = Nothing
            For Each index As Integer In m_dicWordInsSuffix.Keys
                Dim lstWordInsSuffix2 As List(Of WordInsSuffixInfo) = m_dicWordInsSuffix(index)
                Dim lstFind As List(Of WordInsSuffixInfo) =
                    lstWordInsSuffix2.FindAll(Function(x) x.TargetText = strWord)
                lstWordInsSuffix.AddRange(lstFind)
            Next
            If lstWordInsSuffix.Count = 0 Then
                Dim dicNoWord As New Dictionary(Of String, String)
                If strBaseWd = strWord Then
                    If Not m_lstAllWord.Contains(strWord) Then
                        dicNoWord.Add(strWord, strBaseWd)
                    End If
                Else
                    dicNoWord.Add(strWord, strBaseWd)
                End If
                If dicNoWord.Count > 0 Then
                    subReSearch(dicNoWord)
                End If
                For Each index As Integer In m_dicWordInsSuffix.Keys
                    Dim lstWordInsSuffix2 As List(Of WordInsSuffixInfo) = m_dicWordInsSuffix(index)
                    Dim lstFind As List(Of WordInsSuffixInfo) =
                        lstWordInsSuffix2.FindAll(Function(x) x.TargetText = strWord)
                    lstWordInsSuffix.AddRange(lstFind)
                Next
            End If
            For Each c As WordInsSuffixInfo In lstWordInsSuffix
                If c.NeedAboveSuffix Then
                    Dim rngHi As Word.Range = c.rng.Duplicate
                    subHighlightColor(rngHi,
                                      c.TargetText,
                                      dicWordColor)
                    If rng Is Nothing AndAlso rngHi IsNot Nothing Then
                        rng = rngHi.Duplicate
                    End If
                End If
            Next

            '*提取語句*
            For Each strKey As String In dicWordColor.Keys
                Dim intColorIndex As Integer = dicWordColor(strKey)
                oCellColor = clsPatStory2BL_CW.GetColorValue(m_ARY_COLOR2(intColorIndex))
                dgvWords.Rows(intRow).Cells(COL_SEL.Index).Style.BackColor = oCellColor
                dgvWords.Rows(intRow).Cells(COL_SEL.Index).Style.SelectionBackColor = oCellColor
            Next
            If rng IsNot Nothing Then
                Dim oSel As Word.Selection = m_oWin.Selection
                Dim oFoundFormattedText As Word.Range = oSel.FormattedText
                Dim blnOk As Boolean = oFoundFormattedText.End >= rng.Start AndAlso oFoundFormattedText.Start <= rng.End
                If Not blnOk Then
                    m_oWin.ScrollIntoView(rng)
                End If
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.Parent, "dlgSelectInsAboveWords_CW.subLinePlusColor", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Whitens the row's select cell and removes the coloured preview recorded for the word.
    ''' </summary>
    Private Sub subLineDelColor(strWord As String, intRow As Integer)
        Dim oCellColor As Color = Color.White
        dgvWords.Rows(intRow).Cells(COL_SEL.Index).Style.BackColor = oCellColor
        dgvWords.Rows(intRow).Cells(COL_SEL.Index).Style.SelectionBackColor = oCellColor
        clsPatStory2BL_CW.subDelHighlight(m_dicOldHighlight, strWord)
    End Sub
    ''' <summary>
    ''' Toggles one alternative row. Checked gives the word the next palette colour and shades each
    ''' stored reference range with that text; unchecked whitens the cell and removes that word's
    ''' shading.
    ''' </summary>
    Private Sub subLineColor2(strWord As String, intRow As Integer, blnCheck As Boolean)
        Try
            If blnCheck Then
                Dim intHilightColorO As Word.WdColorIndex = Word.WdColorIndex.wdYellow
                Dim rngTop As Word.Range = Nothing

                Dim oCellColor As Color
                ' The dictionary is new on each call, so the ContainsKey test always passes and
                ' the cursor advances on every check.
                Dim dicWordColor As New Dictionary(Of String, Word.WdColorIndex)
                If Not dicWordColor.ContainsKey(strWord) Then
                    If m_intColorIndex >= m_ARY_COLOR2.Count Then
                        m_intColorIndex = 0
                    End If
                    dicWordColor.Add(strWord, CType(m_ARY_COLOR2(m_intColorIndex), Word.WdColorIndex))
                    Dim intHilightColor As Word.WdColor = m_ARY_COLOR2(m_intColorIndex)
                    oCellColor = clsPatStory2BL_CW.GetColorValue(intHilightColor)
                    dgvWords_choice.Rows(intRow).Cells(COL_SEL2.Index).Style.BackColor = oCellColor
                    dgvWords_choice.Rows(intRow).Cells(COL_SEL2.Index).Style.SelectionBackColor = oCellColor
                    m_intColorIndex += 1
                End If

                For Each intIndex As Integer In m_dicWordInsAlternative.Keys
                    Dim rangList As List(Of Word.Range) = m_dicWordInsAlternative(intIndex)
                    For Each e As Word.Range In rangList
                        Dim rng As Word.Range = e.Duplicate
                        If rng.Text = strWord Then
                            If Not m_dicOldHighlight2.ContainsKey(rng) Then
                                m_dicOldHighlight2.Add(rng, rng.HighlightColorIndex)
                            End If
                            intHilightColorO = dicWordColor(strWord)
                            rng.HighlightColorIndex = Word.WdColorIndex.wdAuto
                            rng.Shading.BackgroundPatternColor = intHilightColorO
                            If rngTop Is Nothing AndAlso rng IsNot Nothing Then
                                rngTop = rng.Duplicate()
                            End If
                        End If
                    Next
                Next
                If rngTop IsNot Nothing Then
                    Dim oSel As Word.Selection = m_oWin.Selection
                    Dim oFoundFormattedText As Word.Range = oSel.FormattedText
                    Dim blnOk As Boolean = oFoundFormattedText.End >= rngTop.Start AndAlso oFoundFormattedText.Start <= rngTop.End
                    If Not blnOk Then
                        m_oWin.ScrollIntoView(rngTop)
                    End If
                End If
            Else
                dgvWords_choice.Rows(intRow).Cells(COL_SEL2.Index).Style.BackColor = Color.White
                dgvWords_choice.Rows(intRow).Cells(COL_SEL2.Index).Style.SelectionBackColor = Color.White
                clsPatStory2BL_CW.subDelHighlight(m_dicOldHighlight2, strWord)
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.Parent, "dlgSelectInsAboveWords_CW.subLineColor2", ex)
        End Try

    End Sub
    ''' <summary>
    ''' Removes recorded highlights that overlap rngHi from dicHighlight, writing each stored value
    ''' back onto rngHi. It then clears the gray flag of grid rows whose text had exactly one
    ''' overlapping entry.
    ''' </summary>
    Private Sub subDelHighlight_sub(dicHighlight As Dictionary(Of Word.Range, Word.WdColorIndex), rngHi As Word.Range)
        Try
            Dim intCount As Integer = 0
            Dim lstDelString As New List(Of Word.Range)
            Dim dicWd As New Dictionary(Of String, Integer)
            Dim intWd As Integer

            Dim rngF As Word.Range
            For Each rngF In dicHighlight.Keys
                ' Overlap means rngF starts inside rngHi, or rngHi starts inside rngF, with
                ' touching ends counted. For rngHi 10–14: rngF 12–16 and 14–20 match the first
                ' test, and 5–11 matches the second.
                If (rngHi.Start <= rngF.Start AndAlso
                    rngHi.End >= rngF.Start) OrElse
                   (rngHi.Start >= rngF.Start AndAlso
                    rngHi.Start <= rngF.End) Then
                    lstDelString.Add(rngF)
                    If dicWd.ContainsKey(rngF.Text) Then
                        intWd = dicWd(rngF.Text)
                        dicWd(rngF.Text) = intWd + 1
                    Else
                        dicWd.Add(rngF.Text, 1)
                    End If
                Else
                    Continue For
                End If
            Next
            For intCount = 0 To lstDelString.Count - 1
                If (CType(dicHighlight(lstDelString(intCount)), Integer) = "9999999") Then
                    rngHi.HighlightColorIndex = Word.WdColorIndex.wdAuto
                Else
                    rngHi.HighlightColorIndex = dicHighlight(lstDelString(intCount))
                End If
                ' Each overlapping entry leaves the map once its value is written back, so a later
                ' restore of the whole map does not apply it again.
                dicHighlight.Remove(lstDelString(intCount))
            Next

            Dim lstGry As New List(Of String)
            Dim strKey As String
            For Each strKey In dicWd.Keys
                ' A text counted once among the overlapping entries has its gray checkbox cleared
                ' and its cell whitened; texts counted twice or more keep them.
                If dicWd(strKey) = 1 Then
                    lstGry.Add(strKey)
                End If
            Next
            If lstGry.Count > 0 Then
                For intWordNo As Integer = 0 To dgvWords.Rows.Count - 1
                    Dim row1 As DataGridViewRow = dgvWords.Rows(intWordNo)
                    Dim strWord As String
                    strWord = Trim("" & row1.Cells(COL_WORD.Index).Value) '対象語句
                    If lstGry.Contains(strWord) Then
                        row1.Cells(COL_GRY.Index).Value = False
                        row1.Cells(COL_GRY.Index).Style.BackColor = Color.White
                        row1.Cells(COL_GRY.Index).Style.SelectionBackColor = Color.White
                    End If
                    row1 = Nothing
                Next
            End If

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.Parent, "dlgSelectInsAboveWords_CW.subDelHighlight_sub", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Shades each referring word from the first claim's start to the last claim's end in rose,
    ''' recording prior highlight indexes. It then scrolls to the first claim if the selection does
    ''' not overlap it.
    ''' </summary>
    Private Sub subAboveWordHilight()
        Dim intRngSt As Integer = m_lstClaimRange(0).TextRange.Start
        Dim intRngEn As Integer = m_lstClaimRange(m_lstClaimRange.Count - 1).TextRange.End

        Dim oRngHi As Word.Range = m_lstClaimRange(0).TextRange.Duplicate()
        Dim rngTop As Word.Range = m_lstClaimRange(0).TextRange.Duplicate()

        ' Each word is searched over the whole span in turn, so a place matched by 所述的 is found
        ' again by the shorter ADD_PREFIX_WORD search.
        Dim lstSearchWord As New List(Of String) From {
            "所述的", ADD_PREFIX_WORD, "前記", "上記", "前述", "上述", "当該", "该", "該"
        }

        Dim frm As frmWait_CW = Nothing
        frm = New frmWait_CW(Me)
        frm.ShowMsg("处理中．．．", False)
        frm.Update()
        Try
            For Each strSearchWord As String In lstSearchWord

                ' The range is reset to the full span before each word, because Execute moves it
                ' onto each hit.
                oRngHi.SetRange(intRngSt, intRngEn)
                With oRngHi.Find
                    .Forward = True

                    .Text = strSearchWord
                    Do While .Execute
                        If oRngHi.Start > intRngEn Then
                            Exit Do
                        Else
                            Dim rngRet As Word.Range = oRngHi.Duplicate
                            If Not m_dicOldAncHighlight.ContainsKey(rngRet) Then
                                m_dicOldAncHighlight.Add(rngRet, rngRet.HighlightColorIndex)
                                rngRet.HighlightColorIndex = Word.WdColorIndex.wdAuto
                                rngRet.Shading.BackgroundPatternColor = Word.WdColor.wdColorRose
                            End If
                        End If
                    Loop
                End With
            Next

            If rngTop IsNot Nothing Then
                Dim oSel As Word.Selection = m_oWin.Selection
                Dim oFoundFormattedText As Word.Range = oSel.FormattedText
                Dim blnOk As Boolean = oFoundFormattedText.End >= rngTop.Start AndAlso oFoundFormattedText.Start <= rngTop.End
                If Not blnOk Then
                    m_oWin.ScrollIntoView(rngTop)
                End If
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.Parent, "dlgSelectInsAboveWords_CW.subAboveWordHilight", ex)
        Finally
            frm.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Raised when the document shuts down. The flag makes FormClosed skip restoring highlights,
    ''' and any error while closing is ignored.
    ''' </summary>
    Private Sub doc_Shutdown()
        Try
            m_blnShutdown = True
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub
#End Region
End Class

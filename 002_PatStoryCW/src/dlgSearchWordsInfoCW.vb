' Edits four word lists held by ClaimWordsInfo: except words, suffix words, accept words and
' units. Except and suffix words come from the same table and are split by EXCEPT_TYPE. The except
' grid is bound to a DataView over m_dtExceptWord so a search can filter it, while the other three
' grids hold their rows directly. Add buttons open an entry or sampling dialog and pass the chosen
' words to AdddgvWords, and delete buttons call DeletedgvWords. OK rebuilds every list in a new
' ClaimWordsInfo from the grids and saves it. Radio events act only after SetInit has finished.
Option Explicit On

Imports system.ComponentModel
Imports Microsoft.VisualBasic
Imports Microsoft.Office.Interop
Imports PatStoryCW.clsPatStory_Common_CW_BL

Public Class dlgSearchWordsInfoCW

    Const TIP_ADD_EXCEPT_WORDS As String = "追加排除的词语"
    Const TIP_ADD_ACCEPT_WORDS As String = "追加作为语句识别的词语"
    Const TIP_DELETE_WORDS As String = "删除被选行的内容"

    ''' <summary>
    ''' Document text given to the constructor and passed to both sampling dialogs; the sampling
    ''' buttons are enabled only when it is not empty.
    ''' </summary>
    Dim m_strDocText As String = ""
    ''' <summary>
    ''' Backing table (USE, WORD) for dgvExcept through a DataView. It holds only non-suffix except
    ''' words and is the source CheckAndSavedgvWords reads from.
    ''' </summary>
    Dim m_dtExceptWord As DataTable
    ''' <summary>
    ''' Set at the end of SetInit; until then rdo_CheckedChanged ignores events raised while
    ''' controls are being set up.
    ''' </summary>
    Dim m_blnLoaded As Boolean = False

    ''' <summary>
    ''' InitializeComponent must run first because SetInit touches the grids, columns and buttons it
    ''' creates.
    ''' </summary>
    Sub New(ByVal strDocText As String)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Call SetInit(strDocText)

    End Sub

    '*****************************************
    '* 作成日：2009/05/18
    '*****************************************
    Private Sub cmdAddExceptWord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles cmdAddExceptWord.Click
        Try
            ' The group box caption is passed as the entry dialog's first argument; the Using
            ' block disposes the dialog on every exit path, including Cancel.
            Using dlgWords As New dlgWordsCW(Me.gbxExcept.Text, "", "")
                If dlgWords.ShowDialog(Me) = System.Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                End If

                'DataGridView画面へ表示
                Call AdddgvWords(Me.dgvExcept, _
                                 dlgWords.Words)
            End Using

        Catch ex As Exception
            ' Any exception is reported through ShowErr with a method label and the dialog stays
            ' open.
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSearchWordsInfoCW.cmdAddExceptWord_Click", ex)
        End Try

    End Sub

    '*****************************************
    '* 作成日：2009/05/18
    '*****************************************
    Private Sub cmdAddSuffix_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles cmdAddSuffix.Click
        Try
            Using dlgWords As New dlgWordsCW(Me.gbxSuffix.Text, "", "")
                If dlgWords.ShowDialog(Me) = System.Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                End If

                'DataGridView画面へ表示
                Call AdddgvWords(Me.dgvSuffix, _
                                 dlgWords.Words)
            End Using

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSearchWordsInfoCW.cmdAddSuffix_Click", ex)
        End Try

    End Sub

    '*****************************************
    '* 作成日：2009/05/18
    '*****************************************
    Private Sub cmdSampleE_Word_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles cmdSampleE_Word.Click
        Try
            Dim lstWords As New List(Of String)
            ' Collects the words already in the accept grid, so the sampling dialog receives them;
            ' Trim("" & value) turns an empty cell's Nothing into "".
            For lngCnt As Integer = 0 To Me.dgvAccept.Rows.Count - 1
                lstWords.Add(Trim("" & _
                    Me.dgvAccept.Rows(lngCnt).Cells(COL_WORD_ACCEPT.Index).Value))
            Next

            Using dlgWords As New dlgSelectE_WordsCW(m_strDocText, _
                                                     lstWords.ToArray)
                ' NoData is checked before ShowDialog, so when the sampling dialog reports nothing
                ' to offer it is never shown.
                If dlgWords.NoData Then
                    Exit Sub
                End If
                If dlgWords.ShowDialog(Me) = System.Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                End If

                'DataGridView画面へ表示
                Call AdddgvWords(Me.dgvAccept, _
                                 dlgWords.Words)
            End Using

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSearchWordsInfoCW.cmdSampleE_Word_Click", ex)
        End Try

    End Sub

    '*****************************************
    '* 作成日：2009/05/18
    '*****************************************
    Private Sub cmdAddAcceptWord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles cmdAddAcceptWord.Click
        Try
            Using dlgWords As New dlgWordsCW(Me.gbxAccept.Text, "", "")
                If dlgWords.ShowDialog(Me) = System.Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                End If

                'DataGridView画面へ表示
                Call AdddgvWords(Me.dgvAccept, _
                                 dlgWords.Words)
            End Using

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSearchWordsInfoCW.cmdAddExceptWord_Click", ex)
        End Try

    End Sub

    '*****************************************
    '* 作成日：2011/03/08
    '*****************************************
    Private Sub cmdSampleUnit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles cmdSampleUnit.Click
        Try
            Dim lstWords As New List(Of String)
            ' Collects the current units for the unit sampling dialog in the same way as the
            ' accept-word sampling above.
            For lngCnt As Integer = 0 To Me.dgvUnit.Rows.Count - 1
                lstWords.Add(Trim("" & _
                    Me.dgvUnit.Rows(lngCnt).Cells(COL_UNIT.Index).Value))
            Next

            Using dlgWords As New dlgSelectUnitsCW(m_strDocText, _
                                                   lstWords.ToArray)
                ' The unit dialog is skipped entirely when it reports no data; its result comes
                ' from Units rather than Words.
                If dlgWords.NoData Then
                    Exit Sub
                End If
                If dlgWords.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                End If

                'DataGridView画面へ表示
                Call AdddgvWords(Me.dgvUnit, _
                                 dlgWords.Units)

            End Using


        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSearchWordsInfoCW.cmdSampleUnit_Click", ex)
        End Try
    End Sub

    '*****************************************
    '* 作成日：2011/03/08
    '*****************************************
    Private Sub cmdAddUnit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles cmdAddUnit.Click
        Try
            ' The unit column's header text is used as the caption instead of a group box caption.
            Using dlgWords As New dlgWordsCW(COL_UNIT.HeaderText, "", "ｍｍ、ｋｇ、ｗｔ％")
                If dlgWords.ShowDialog(Me) = System.Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                End If

                'DataGridView画面へ表示
                Call AdddgvWords(Me.dgvUnit, _
                                 dlgWords.Words)

            End Using


        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSearchWordsInfoCW.cmdAddUnit_Click", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Each delete handler removes one selected row from its own grid through DeletedgvWords.
    ''' </summary>
    Private Sub cmdDelExceptWord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles cmdDelExceptWord.Click
        Try
            Call DeletedgvWords(Me.dgvExcept)

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSearchWordsInfoCW.cmdDelExceptWord_Click", ex)
        End Try

    End Sub

    Private Sub cmdDelAcceptWord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles cmdDelAcceptWord.Click
        Try
            Call DeletedgvWords(Me.dgvAccept)

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSearchWordsInfoCW.cmdDelAcceptWord_Click", ex)
        End Try
    End Sub

    Private Sub cmdDelSuffix_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles cmdDelSuffix.Click
        Try
            Call DeletedgvWords(Me.dgvSuffix)

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSearchWordsInfoCW.cmdDelSuffix_Click", ex)
        End Try
    End Sub

    '*****************************************
    '* 作成日：2011/03/08
    '*****************************************
    Private Sub cmdDelUnit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles cmdDelUnit.Click
        Try
            Call DeletedgvWords(Me.dgvUnit)

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSearchWordsInfoCW.cmdDelUnit_Click", ex)
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles cmdOK.Click
        Try
            ' The dialog closes with OK only when saving returns True; if saving throws, the error
            ' is shown and the dialog stays open.
            If CheckAndSavedgvWords() = False Then
                Exit Sub
            Else
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Close()
            End If

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSearchWordsInfoCW.cmdOK_Click", ex)
        End Try

    End Sub

    '*****************************************
    '* 作成日：2009/05/18
    '*****************************************
    Private Sub rdo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles rdoSearch.CheckedChanged, rdoAll.CheckedChanged
        Try
            ' Ignores CheckedChanged raised before SetInit completes.
            If Not m_blnLoaded Then
                Exit Sub
            End If

            ' Switching to All runs a search with an empty key; switching to search mode only
            ' enables the search panel and leaves the current filter until Search is clicked.
            Call SetExceptDataSearchEnabled()
            If rdoAll.Checked Then
                Call SearchExceptWords("")
            End If

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSearchWordsInfoCW.rdo_CheckedChanged", ex)
        End Try
    End Sub

    '*****************************************
    '* 作成日：2009/05/18
    '*****************************************
    Private Sub cmdSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles cmdSearch.Click
        Try
            ' Applies the typed key as a filter on the except grid's view.
            Call SearchExceptWords(txtSearchKey.Text)

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSearchWordsInfoCW.cmdSearch_Click", ex)
        End Try
    End Sub

    '*****************************************
    '* 作成日：2011/03/08
    '*****************************************
    Private Sub SetInit(strDocText As String)
        Dim blnEnabled As Boolean
        Dim dtBase As DataTable
        Dim drWord As DataRow
        Dim b As New ClaimWordsInfo(True)
        Dim strExceptType As String, strWord As String

        '------------------------
        '' エントリ画面起動時の初期処理
        '------------------------

        ' それぞれのグリッドに表示されているオブジェクトのツールチップ
        tip.SetToolTip(Me.cmdAddExceptWord, TIP_ADD_EXCEPT_WORDS)
        tip.SetToolTip(Me.cmdAddAcceptWord, TIP_ADD_ACCEPT_WORDS)
        tip.SetToolTip(Me.cmdDelExceptWord, TIP_DELETE_WORDS)
        tip.SetToolTip(Me.cmdDelAcceptWord, TIP_DELETE_WORDS)

        tip.SetToolTip(Me.cmdOK, "保存输入内容，并关闭界面")
        tip.SetToolTip(Me.cmdCancel, "放弃输入内容，并关闭界面")

        ' DataGridView要素のサイズの設定
        Call clsPatStory_Common_CW_BL.SetGridElementSizeByDpi(dgvAccept)
        Call clsPatStory_Common_CW_BL.SetGridElementSizeByDpi(dgvExcept)
        Call clsPatStory_Common_CW_BL.SetGridElementSizeByDpi(dgvUnit)
        Call clsPatStory_Common_CW_BL.SetGridElementSizeByDpi(dgvSuffix)

        ' dtExcept holds both except and suffix words; EXCEPT_TYPE decides which grid each row
        ' goes to.
        dtBase = b.dtExcept

        ' Column bindings are set before the grid gets its DataSource so USE and WORD map to the
        ' table columns.
        COL_USE.DataPropertyName = "USE"
        COL_WORD_EXCEPT.DataPropertyName = "WORD"

        m_dtExceptWord = New DataTable
        m_dtExceptWord.Columns.Add("USE", GetType(Boolean))
        m_dtExceptWord.Columns.Add("WORD", GetType(String))

        For lngCnt As Integer = 0 To dtBase.Rows.Count - 1
            drWord = dtBase.Rows(lngCnt)
            ' USE is converted with ConvStrToBln and WORD is forced to a string, so a null WORD
            ' becomes "".
            blnEnabled = clsUtil_CW.ConvStrToBln(drWord("USE"))
            strWord = "" & drWord("WORD")

            strExceptType = "" & drWord("EXCEPT_TYPE")
            ' Suffix rows go straight into the unbound suffix grid. All other types go into
            ' m_dtExceptWord, which feeds the bound except grid.
            If strExceptType = CStr(CLAIM_EXCEPT_TYPE.SUFFIX) Then
                dgvSuffix.Rows.Add(blnEnabled,
                                   strWord
                                   )
            Else
                Dim drNew As DataRow = m_dtExceptWord.NewRow()
                drNew("USE") = blnEnabled
                drNew("WORD") = strWord
                m_dtExceptWord.Rows.Add(drNew)
                dgvExcept.Rows.Add(blnEnabled,
                                   strWord
                                   )
            End If
        Next

        ' Binding through a DataView lets SearchExceptWords filter rows by RowFilter without
        ' removing them from m_dtExceptWord.
        Dim dv As New DataView(m_dtExceptWord)
        dgvExcept.DataSource = dv
        Call dgvExcept.Sort(dgvExcept.Columns(COL_WORD_EXCEPT.Name), System.ComponentModel.ListSortDirection.Ascending)
        Call dgvSuffix.Sort(COL_WORD_SUFFIX, System.ComponentModel.ListSortDirection.Ascending)

        ' The default indexer of ClaimWordsInfo called with True supplies the accept-word table.
        dtBase = b(True)
        For lngCnt As Integer = 0 To dtBase.Rows.Count - 1
            drWord = dtBase.Rows(lngCnt)
            dgvAccept.Rows.Add("" & drWord("WORD"))
        Next
        Call dgvAccept.Sort(COL_WORD_ACCEPT, System.ComponentModel.ListSortDirection.Ascending)

        For lngCnt As Integer = 0 To b.dtUnit.Rows.Count - 1
            drWord = b.dtUnit.Rows(lngCnt)
            dgvUnit.Rows.Add("" & drWord("WORD"))
        Next
        Call dgvUnit.Sort(COL_UNIT, System.ComponentModel.ListSortDirection.Ascending)

        Call SetcmdDelEnabled()
        Call SetExceptDataSearchEnabled()

        ' The sampling buttons depend on document text, so they are disabled when the constructor
        ' received "".
        Me.m_strDocText = strDocText
        blnEnabled = Me.m_strDocText <> ""
        cmdSampleE_Word.Enabled = blnEnabled
        cmdSampleUnit.Enabled = blnEnabled

        ' Set last so radio events only act on a fully initialised form.
        m_blnLoaded = True

    End Sub

    '*****************************************
    '* 作成日：2011/03/08
    '*****************************************
    Private Sub SetcmdDelEnabled()

        ' Called after every load, add and delete so each delete button is enabled only while its
        ' grid has rows.
        cmdDelExceptWord.Enabled = dgvExcept.Rows.Count > 0
        cmdDelSuffix.Enabled = dgvSuffix.Rows.Count > 0
        cmdDelAcceptWord.Enabled = dgvAccept.Rows.Count > 0
        cmdDelUnit.Enabled = dgvUnit.Rows.Count > 0

    End Sub

    '*****************************************
    '* 作成日：2011/03/08
    '*****************************************
    Private Sub SetExceptDataSearchEnabled()

        ' The search key and button are usable only in search mode.
        pnlSearch.Enabled = rdoSearch.Checked

    End Sub

    '*****************************************
    '* 作成日：2011/03/08
    '*****************************************
    Private Sub SearchExceptWords(Optional strSearchKey As String = "")

        ' Works only on the bound except grid; if it has no DataView yet the filter is left
        ' untouched.
        Dim dv As DataView = dgvExcept.DataSource
        If dv Is Nothing Then
            Exit Sub
        End If

        ' GetLikeSQL_MDB builds a LIKE condition on WORD with wildcards on both sides;
        ' rdo_CheckedChanged passes an empty key when All is chosen.
        Dim strWhere As String = clsUtil_CW.GetLikeSQL_MDB("WORD", strSearchKey, clsUtil_CW.AMBIGUOUS_RETRIEVAL.Both, "OR")

        dv.RowFilter = strWhere
    End Sub

    '*****************************************
    '* 作成日：2011/03/08
    '*****************************************
    Private Sub AdddgvWords(dgv As DataGridView, ParamArray astrWords() As String)


        ' Column holding the word, used for the duplicate check and final selection. It stays 0
        ' for the single-column accept and unit grids.
        Dim intCol As Integer = 0
        Dim intRowCnt As Integer = dgv.Rows.Count
        Dim blnEX As Boolean = dgv.Equals(dgvExcept)
        Dim blnSX As Boolean = dgv.Equals(dgvSuffix)
        If blnEX Then
            intCol = dgvExcept.Columns(COL_WORD_EXCEPT.Name).Index
        ElseIf blnSX Then
            intCol = COL_WORD_SUFFIX.Index
        End If

        ' For the except grid the column looked up above is replaced by the fixed index 1.
        If dgv.Equals(dgvExcept) Then
            intCol = 1
        End If
        Dim blnExists As Boolean
        Dim lngRow As Integer
        Dim strSplitWord As String = ""
        ' Empty strings from the calling dialog are skipped.
        For lngCnt As Integer = 0 To astrWords.Length - 1
            If astrWords(lngCnt) = "" Then
                Continue For
            End If
            blnExists = False
            ' Duplicate scan applies only to the unbound grids: a word already in the word column
            ' is not added again. The except grid instead replaces matching rows below.
            If dgv.Equals(dgvExcept) = False Then
                For lngRow = 0 To dgv.Rows.Count - 1
                    If "" & dgv.Rows(lngRow).Cells(intCol).Value = astrWords(lngCnt) Then
                        blnExists = True
                        Exit For
                    End If
                Next
            End If

            If blnExists = False Then
                If blnEX Then
                    ' Every existing row with the same word is deleted and a new one is added with
                    ' USE True. For example, re-adding "abc" that was unchecked leaves a single
                    ' checked "abc".
                    Dim drs() As DataRow = (From r As DataRow In m_dtExceptWord.Rows _
                                            Where r("WORD") = astrWords(lngCnt) _
                                            Select r).ToArray
                    For Each dr As DataRow In drs
                        dr.Delete()
                    Next

                    ' The row is added through the view's AddNew and committed with EndEdit so it
                    ' lands in m_dtExceptWord.
                    Dim dv As DataView = dgvExcept.DataSource
                    Dim drv As DataRowView = dv.AddNew()
                    drv("USE") = True
                    drv("WORD") = astrWords(lngCnt)
                    drv.EndEdit()

                    ' Builds an OR-joined chain of WORD equality conditions for the words added to
                    ' the except grid, using ConvSQLChar_WhereEqual for each.
                    If strSplitWord <> "" Then
                        strSplitWord = strSplitWord & " OR "
                    End If
                    strSplitWord = strSplitWord & "WORD " & clsUtil_CW.ConvSQLChar_WhereEqual(astrWords(lngCnt), False)
                ElseIf blnSX Then
                    ' Suffix rows need the USE checkbox value first, so new suffixes start
                    ' checked.
                    dgv.Rows.Add(True, astrWords(lngCnt))
                Else
                    dgv.Rows.Add(astrWords(lngCnt))
                End If
            End If
        Next

        ' When a search filter is active, the new words' conditions are OR-ed onto it so the words
        ' just added stay visible. For example, a filter matching "ab" plus a new "xy" shows both.
        ' With no filter, all rows are already visible.
        If blnEX Then
            Dim dvExcept As DataView = dgvExcept.DataSource
            If Not dvExcept Is Nothing Then
                Dim strRowFilter As String = dvExcept.RowFilter
                If strRowFilter <> "" Then
                    If strSplitWord <> "" Then
                        strRowFilter = strRowFilter & " OR " & strSplitWord
                        dvExcept.RowFilter = strRowFilter
                    End If
                End If
            End If
        End If


        ' Selects the cell of the first row whose word equals the last word passed, highlighting
        ' the most recent addition.
        If astrWords.Length > 0 Then
            Dim row As DataGridViewRow
            Dim strWord As String = astrWords(astrWords.Length - 1)
            For Each row In dgv.Rows
                If "" & row.Cells(intCol).Value = strWord Then
                    row.Cells(intCol).Selected = True
                    Exit For
                End If
            Next
        End If

        ' Re-evaluates the delete buttons after rows were added.
        Call SetcmdDelEnabled()

    End Sub

    '*****************************************
    '*       2009/05/18                   ByStr対応
    '*****************************************
    Private Function CheckAndSavedgvWords() As Boolean
        Dim lngIndex1 As Integer
        Dim lngIndex3 As Integer
        ' A fresh ClaimWordsInfo is filled list by list: each list is cleared and then rebuilt
        ' from its grid, and everything is saved once at the end.
        Dim b As New ClaimWordsInfo(True)
        Dim dt As DataTable
        Dim dvex As DataView
        Dim strWord As String

        'DataGridViewの入力項目様見取り
        lngIndex1 = dgvExcept.Columns(COL_WORD_EXCEPT.Name).Index
        lngIndex3 = dgvExcept.Columns(COL_USE.Name).Index

        Call b.ClearExceptWord()

        ' Reads the view's underlying table rather than the visible grid rows, so except words
        ' hidden by the search filter are still saved.
        dvex = dgvExcept.DataSource
        dt = dvex.Table
        For lngRow As Integer = 0 To dt.Rows.Count - 1

            Dim drEx As DataRow = dt.Rows(lngRow)

            b.AddExceptWord("" & drEx("WORD"),
                            CLAIM_EXCEPT_TYPE.ExceptWord,
                            CBool(drEx("USE")))
            drEx = Nothing
        Next

        For lngRow As Integer = 0 To dgvSuffix.Rows.Count - 1

            Dim dgr As DataGridViewRow = dgvSuffix.Rows(lngRow)

            ' Suffix words are saved with the SUFFIX type and their own USE checkbox, read from
            ' the unbound suffix grid.
            b.AddExceptWord("" & dgr.Cells(COL_WORD_SUFFIX.Index).Value,
                            CLAIM_EXCEPT_TYPE.SUFFIX,
                            CBool(dgr.Cells(COL_USE_SUFFIX.Index).Value))
            dgr = Nothing
        Next

        Dim lst As New List(Of String)

        Call b.ClearAcceptWord()

        For lngRow As Integer = 0 To dgvAccept.Rows.Count - 1

            Dim dgr As DataGridViewRow = dgvAccept.Rows(lngRow)

            ' Each accept word is saved as shown. A trimmed, non-empty, first-occurrence copy is
            ' also collected in lst.
            b.AddAcceptWord("" & dgr.Cells(COL_WORD_ACCEPT.Index).Value)
            strWord = dgr.Cells(COL_WORD_ACCEPT.Index).Value
            strWord = strWord.Trim
            If strWord <> "" Then
                If lst.Contains(strWord) = False Then
                    lst.Add(strWord)
                End If
            End If

            dgr = Nothing
        Next

        ' Keeps words longer than one character, ordered longest first. For example, "ab", "a",
        ' "abc" becomes "abc", "ab".
        lst = (From str As String In lst
               Where str.Length > 1
               Order By str.Length Descending
               Distinct).ToList()

        ' The filtered accept list is passed to clsAILink.AIAccept_write with Nothing as its first
        ' argument.
        clsAILink.AIAccept_write(Nothing, lst)

        ' Units are cleared and re-added from the unit grid just like the other lists.
        Call b.ClearUnit()

        For lngRow As Integer = 0 To dgvUnit.Rows.Count - 1

            Dim dgr As DataGridViewRow = dgvUnit.Rows(lngRow)

            b.AddUnit("" & dgr.Cells(COL_UNIT.Index).Value)

            dgr = Nothing
        Next

        ' One save call persists all four rebuilt lists together.
        Call b.SaveClaimWordsInfo()

        ' Returns True whenever no exception occurs; cmdOK_Click relies on this to close the
        ' dialog.
        Return True
    End Function

    '*****************************************
    '* 作成日：2011/03/08
    '*****************************************
    Private Sub DeletedgvWords(dgv As DataGridView)

        ' Nothing happens unless a whole row is selected. Only the row at SelectedRows(0) is
        ' removed, even when several are selected.
        If dgv.SelectedRows.Count = 0 Then
            Exit Sub
        End If
        Dim rowindex As Integer = dgv.SelectedRows(0).Index
        If rowindex < 0 Then
            Exit Sub
        End If

        dgv.Rows.RemoveAt(rowindex)

        Call SetcmdDelEnabled()

    End Sub

End Class

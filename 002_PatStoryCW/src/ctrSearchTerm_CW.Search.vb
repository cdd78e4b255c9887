' Runs three searches on this control, one each for superior/subordinate term pairs, example
' sentences and terms, and shows the rows in the matching DataGridView. Each search follows the
' same order. It first checks that the term database is available. It then turns each input row
' with text into a condition through GetLikeSQL_From_Cbo and GetLikeSQL and joins those conditions
' with AND. Next it blanks the grid with SetBeforeSearchCond, queries through
' clsPatStoryCW_DB.GetDBResult, fills the grid, and restores the screen with SetAfterSearchCond.
' Last it selects the first cell and refreshes the buttons and copy text. A term search on
' WORD_LOW or WORD_NOTE first runs a query that walks T_SUPER_LOW upward and turns the hits into a
' TERM_WORD IN list.
Option Explicit On

Imports System.Text

Partial Public Class ctrSearchTerm_CW
    Inherits System.Windows.Forms.UserControl

    '------------------------------------------------------------
    ' プライベート定数
    '------------------------------------------------------------
    'WHERE句特殊エイリアス_低位語
    'カナ名
    'ID

    'ラベルテキスト

    '------------------------------------------------------------
    ' プロパティ
    '------------------------------------------------------------

    '用語データ更新フラグ

    ''' <summary>
    ''' 上位・下位 検索対象：上位語
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SearachSuperLowData()
        ' Collects the AND-joined conditions from all input rows. If it is still empty after the
        ' loop, no row produced a condition and the search stops before touching the grid.
        Dim strToTermWordSQLWhere As String = ""

        'ワードウィンドウハンドル取得
        Dim objWin As New clsPatStoryCW_BL.WordWindow(WordHanleUtility.GetHandleByWordWindow(m_oWin))

        '用語DB判定
        Dim perInfo As New AddInDB_BL_CW.ParaInfo
        ' The availability check comes before any input is read. Nothing means the request itself
        ' failed and an error is shown. Available = False exits with no message from this method.
        perInfo.Type = AddInDB_BL_CW.REQ_TYPE.AvailableDB
        Dim result As AddInDB_BL_CW.DBResult = clsPatStoryCW_DB.GetDBResult(perInfo, Me)
        If result Is Nothing Then
            clsPatStory_Msg_CW.ShowMsg(objWin, clsPatStory_Msg_CW.MSG_TYPE.ERR, "错误", "数据登录时出现错误。")
            Exit Sub
        Else
            If result.Available = False Then
                Exit Sub
            End If
        End If

        Dim idxInp As Integer '入力各行のインデックス
        Dim cboSearachItem As ComboBox
        Dim strAndOr As String
        Dim txtSearchWord As TextBox

        ' The two input rows are found by composed control names, e.g. idxInp = 2 gives
        ' "cboSearachItem2_SuperLow", "txtSearchKey2_SuperLow" and "cboAndOr2_SuperLow". A renamed
        ' designer control makes the lookup return Nothing, and the next member access throws.
        For idxInp = 1 To 2
            '各コントロールのインスタンス取得
            cboSearachItem = CType(gbxSuperLow.Controls("cboSearachItem" & idxInp & "_SuperLow"), ComboBox)
            txtSearchWord = CType(gbxSuperLow.Controls("txtSearchKey" & idxInp & "_SuperLow"), TextBox)
            ' The trimmed text is written back into the box, so text made only of spaces counts as
            ' empty both here and on screen.
            txtSearchWord.Text = Trim(txtSearchWord.Text)
            ' The AND/OR choice is not applied between rows here; it is passed on unchanged to
            ' GetLikeSQL_From_Cbo for this row's own condition.
            strAndOr = CType(gbxSuperLow.Controls("cboAndOr" & idxInp & "_SuperLow"), ComboBox).Text

            ' A row with empty text is skipped whatever its item combo holds. A row with text must
            ' have an item value, otherwise the whole search is abandoned.
            If txtSearchWord.Text <> "" Then
                If clsCheckCtrl_CW.ChkComboBoxNotNull(cboSearachItem,
                                                      clsCheckCtrl_CW.COMBOBOX_CHECK_DATA.VALUE,
                                                      "检索项目") = False Then
                    Exit Sub
                End If

                Dim strToTermSQL As String = GetLikeSQL_From_Cbo(cboSearachItem, txtSearchWord.Text, strAndOr)
                If strToTermSQL <> "" Then
                    ' Rows are always joined with AND, e.g. row 1 giving "(A OR B)" and row 2
                    ' giving "C" yields "(A OR B) AND C".
                    If strToTermWordSQLWhere <> "" Then
                        strToTermWordSQLWhere += " AND "
                    End If
                    strToTermWordSQLWhere += strToTermSQL
                End If
            End If

        Next

        ' Neither row had text. The message fills {0} with the group box caption, and focus goes
        ' back to the first search box.
        If strToTermWordSQLWhere = "" Then
            Dim arySub(0) As String
            arySub(0) = gbxSuperLow.Text
            clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.entr, "输入错误", "请输入任意的""{0}""。", arySub)
            txtSearchKey1_SuperLow.Focus()
            Exit Sub
        End If

        '検索開始前の画面設定
        SetBeforeSearchCond(dgvSuperLow, lblMsg_SuperLow, lblCntSuperLow)

        ' The finished condition is handed to GetSuperLowTable with two True flags. Its result is
        ' read with the same Nothing / Available rules as a direct GetDBResult call.
        Dim dbresult As AddInDB_BL_CW.DBResult = GetSuperLowTable(strToTermWordSQLWhere, True, True)

        If dbresult Is Nothing Then
            clsPatStory_Msg_CW.ShowMsg(objWin, clsPatStory_Msg_CW.MSG_TYPE.ERR, "错误", "数据登录时出现错误。")
            Exit Sub
        Else
            ' Available = False after the query carries a message that is shown as a limit
            ' warning. SetAfterSearchCond is still called so the grid hidden by
            ' SetBeforeSearchCond becomes visible again.
            If dbresult.Available = False Then
                clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.WAR, "数量超过上限", dbresult.Message)
                SetAfterSearchCond(dgvSuperLow, lblMsg_SuperLow)
                Exit Sub
            End If
        End If

        Dim dt As DataTable
        dt = dbresult.GetTable("DATA")

        Dim i As Integer
        ' The count label is set from the table's row count before the grid is filled.
        ' SetAfterSearchCond later rewrites it from the grid's row count, which is the same number
        ' after the loop.
        Dim intCntRowDt As Integer = dt.Rows.Count
        '件数ラベルの乗数設定
        lblCntSuperLow.Text = clsUtil_CW.GetStringFormat(LABEL_COUNT, CStr(intCntRowDt))

        Dim Drow As DataRow
        For i = 0 To dt.Rows.Count - 1
            Drow = dt.Rows(i)
            With dgvSuperLow.Rows
                ' Prefixing "" converts DBNull fields to empty strings. The argument order must
                ' match the column order of dgvSuperLow.
                .Add("" & Drow("WORD_SUPER"),
                     "" & Drow("WORD_LOW"),
                     "" & Drow("WORD_SUPER_DISP"),
                     "" & Drow("WORD_LOW_DISP"),
                     "" & Drow("WORD_NOTE"))
            End With
        Next

        '検索後の画面設定
        SetAfterSearchCond(dgvSuperLow, lblMsg_SuperLow, lblCntSuperLow)

        ' ClearSelection followed by selecting the WORD_SUPER_DISP cell of row 0 leaves exactly
        ' one selected cell for SetModBtnEnabled and SetCopyText to read. An empty grid keeps no
        ' selection.
        If dgvSuperLow.Rows.Count > 0 Then
            dgvSuperLow.ClearSelection()
            dgvSuperLow.Rows(0).Cells(COL_SUPER_DISP.Name).Selected = True
        End If

        'データの件数を確認し、0件の場合ならFocusを他のDataGridViewに移し、未選択にする
        SetModBtnEnabled()

        ' Called after the selection is set, so the copy text reflects the first row.
        SetCopyText(dgvSuperLow)

    End Sub

    ''' <summary>
    ''' 例文タブ検索
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SearachExampleData()
        Dim dt As DataTable
        Dim objSQL_Example As New StringBuilder
        Dim intCntRowDt As Integer
        ' Same role as in the superior/subordinate search: AND-joined row conditions, empty
        ' meaning nothing was entered.
        Dim strToTermWordSQLWhere As String = ""

        'ワードウィンドウハンドル取得
        Dim objWin As New clsPatStoryCW_BL.WordWindow(WordHanleUtility.GetHandleByWordWindow(m_oWin))

        '用語DB判定
        Dim db_perInfo As New AddInDB_BL_CW.ParaInfo
        ' Same availability check as the other searches; Available = False leaves without a
        ' message.
        db_perInfo.Type = AddInDB_BL_CW.REQ_TYPE.AvailableDB
        Dim result As AddInDB_BL_CW.DBResult = clsPatStoryCW_DB.GetDBResult(db_perInfo, Me)
        If result Is Nothing Then
            clsPatStory_Msg_CW.ShowMsg(objWin, clsPatStory_Msg_CW.MSG_TYPE.ERR, "错误", "数据登录时出现错误。")
            Exit Sub
        Else
            If result.Available = False Then
                Exit Sub
            End If
        End If

        Dim idxInp As Integer '入力各行のインデックス
        Dim cboSearachItem As ComboBox
        Dim strAndOr As String
        Dim txtSearchWord As TextBox

        ' Two input rows with the "_Example" suffix, e.g. "txtSearchKey1_Example".
        For idxInp = 1 To 2
            '各コントロールのインスタンス取得
            cboSearachItem = CType(gbxExample.Controls("cboSearachItem" & idxInp & "_Example"), ComboBox)
            txtSearchWord = CType(gbxExample.Controls("txtSearchKey" & idxInp & "_Example"), TextBox)
            txtSearchWord.Text = Trim(txtSearchWord.Text)
            strAndOr = CType(gbxExample.Controls("cboAndOr" & idxInp & "_Example"), ComboBox).Text

            ' Same rule as the other searches: empty text skips the row, and text without an item
            ' value aborts the search.
            If txtSearchWord.Text <> "" Then
                If clsCheckCtrl_CW.ChkComboBoxNotNull(cboSearachItem,
                                                      clsCheckCtrl_CW.COMBOBOX_CHECK_DATA.VALUE,
                                                      "检索项目") = False Then
                    Exit Sub
                End If

                Dim strToTermSQL As String = GetLikeSQL_From_Cbo(cboSearachItem, txtSearchWord.Text, strAndOr)
                If strToTermSQL <> "" Then
                    ' Row conditions are joined with AND, with no separator before the first.
                    If strToTermWordSQLWhere <> "" Then
                        strToTermWordSQLWhere += " AND "
                    End If
                    strToTermWordSQLWhere += strToTermSQL
                End If
            End If

        Next

        ' Nothing was entered; the group box caption is shown in the message and focus returns to
        ' the first box.
        If strToTermWordSQLWhere = "" Then
            Dim arySub(0) As String
            arySub(0) = gbxExample.Text
            clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.entr, "输入错误", "请输入任意的""{0}""。", arySub)
            txtSearchKey1_Example.Focus()
            Exit Sub
        End If

        '検索開始前の画面設定
        SetBeforeSearchCond(dgvExample, lblMsg_Example, lblCntExample)

        'SQLの作成(共通テーブル)
        objSQL_Example.Remove(0, objSQL_Example.Length)
        ' Builds the query directly. The user condition is followed by the DELETE_FLG test, so
        ' only rows whose flag equals the string ConvBlnToStr gives for False are returned.
        objSQL_Example.Append(" SELECT *")
        objSQL_Example.Append(" FROM T_EXAMPLE")
        objSQL_Example.Append(" WHERE " & strToTermWordSQLWhere)
        '削除フラグ
        objSQL_Example.Append(" AND DELETE_FLG " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))
        ' Sorted by title and then by sentence, which is the order in which rows enter the grid.
        objSQL_Example.Append(" ORDER BY EX_TITLE,EX_SENTENCE")

        'パラメータ設定
        Dim perInfo As New AddInDB_BL_CW.ParaInfo
        ' SelectSQL carries the text in the "SQL" parameter. CHECK_LIMIT = "True" lets the result
        ' come back with Available = False and a message instead of data, which is handled below.
        perInfo.Type = AddInDB_BL_CW.REQ_TYPE.SelectSQL
        perInfo.AddPara("SQL", objSQL_Example.ToString)
        perInfo.AddPara("CHECK_LIMIT", CStr(True))

        ' Unlike the availability check, which passes Me, this request passes m_oWin as its second
        ' argument.
        Dim dbresult As AddInDB_BL_CW.DBResult = clsPatStoryCW_DB.GetDBResult(perInfo, m_oWin)
        If dbresult Is Nothing Then
            clsPatStory_Msg_CW.ShowMsg(objWin, clsPatStory_Msg_CW.MSG_TYPE.ERR, "错误", "数据登录时出现错误。")
            Exit Sub
        Else
            ' Over the limit: the warning shows the DB layer's message, and the grid and labels
            ' are restored, including the count label passed here.
            If dbresult.Available = False Then
                clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.WAR, "数量超过上限", dbresult.Message)
                SetAfterSearchCond(dgvExample, lblMsg_Example, lblCntExample)
                Exit Sub
            End If
        End If

        dt = dbresult.GetTable("DATA")
        ' The count shown on screen comes from SetAfterSearchCond, which reads the grid's row
        ' count after filling.
        intCntRowDt = dt.Rows.Count

        Dim i As Integer
        Dim Drow As DataRow
        For i = 0 To dt.Rows.Count - 1
            Drow = dt.Rows(i)
            With dgvExample.Rows
                ' The third value is the row's CBO_ID_KEY column, so the grid's third column holds
                ' the record key next to the title and sentence.
                .Add("" & Drow("EX_TITLE"),
                     "" & Drow("EX_SENTENCE"),
                     "" & Drow(CBO_ID_KEY))
            End With
        Next

        SetAfterSearchCond(dgvExample, lblMsg_Example, lblCntExample)

        ' The first cell of row 0 is selected so that SetModBtnEnabled and SetCopyText see a
        ' current row; with no rows nothing is selected.
        If dgvExample.Rows.Count > 0 Then
            dgvExample.ClearSelection()
            dgvExample.Rows(0).Cells(0).Selected = True
        End If

        'データの件数を確認し、0件の場合ならFocusを他のDataGridViewに移し、未選択にする
        SetModBtnEnabled()

        SetCopyText(dgvExample)

    End Sub

    ''' <summary>
    ''' 用語タブ検索
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SearachTermData()
        Dim strToTermWordSQLWhere As String = ""
        Dim objSQL_Example As New StringBuilder
        Dim strAddSQL As String = ""
        ' Passing this name down makes GetLikeSQL take its T_TERM branch, where WORD_LOW and
        ' WORD_NOTE are handled through T_SUPER_LOW.
        Const TBL_TERM_NAME = "T_TERM"

        'ワードウィンドウハンドル取得
        Dim objWin As New clsPatStoryCW_BL.WordWindow(WordHanleUtility.GetHandleByWordWindow(m_oWin))

        '用語DB判定
        Dim perInfo As New AddInDB_BL_CW.ParaInfo
        perInfo.Type = AddInDB_BL_CW.REQ_TYPE.AvailableDB
        Dim result As AddInDB_BL_CW.DBResult = clsPatStoryCW_DB.GetDBResult(perInfo, Me)
        ' Same availability check as the other searches, done before m_blnModTerm is set.
        If result Is Nothing Then
            clsPatStory_Msg_CW.ShowMsg(objWin, clsPatStory_Msg_CW.MSG_TYPE.ERR, "错误", "数据登录时出现错误。")
            Exit Sub
        Else
            If result.Available = False Then
                Exit Sub
            End If
        End If

        Try
            ' The flag stays True for the whole search. The Finally block resets it on every exit,
            ' including the early Exit Sub paths and exceptions.
            m_blnModTerm = True

            Dim idxInp As Integer '入力各行のインデックス
            Dim cboSearachItem As ComboBox
            Dim strAndOr As String
            Dim txtSearchWord As TextBox

            ' The term tab has three input rows, named with the "_Term" suffix.
            For idxInp = 1 To 3
                '各コントロールのインスタンス取得
                cboSearachItem = CType(gbxTerm.Controls("cboSearachItem" & idxInp & "_Term"), ComboBox)
                txtSearchWord = CType(gbxTerm.Controls("txtSearchKey" & idxInp & "_Term"), TextBox)
                txtSearchWord.Text = Trim(txtSearchWord.Text)
                strAndOr = CType(gbxTerm.Controls("cboAndOr" & idxInp & "_Term"), ComboBox).Text

                ' Empty text skips the row; text without an item value abandons the search, and
                ' Finally still clears the flag.
                If txtSearchWord.Text <> "" Then
                    If clsCheckCtrl_CW.ChkComboBoxNotNull(cboSearachItem,
                                                          clsCheckCtrl_CW.COMBOBOX_CHECK_DATA.VALUE,
                                                          "检索项目") = False Then
                        Exit Sub
                    End If

                    ' Unlike the other searches, the table name is passed, so a row on WORD_LOW or
                    ' WORD_NOTE may run its own database query while the WHERE clause is being
                    ' built.
                    Dim strToTermSQL As String = GetLikeSQL_From_Cbo(cboSearachItem, txtSearchWord.Text, strAndOr, TBL_TERM_NAME)
                    If strToTermSQL <> "" Then
                        If strToTermWordSQLWhere <> "" Then
                            strToTermWordSQLWhere += " AND "
                        End If
                        strToTermWordSQLWhere += strToTermSQL
                    End If
                End If

            Next

            ' No row had text; the caption is shown, focus goes to the first box, and Finally
            ' resets the flag.
            If strToTermWordSQLWhere = "" Then
                Dim arySub(0) As String
                arySub(0) = gbxTerm.Text
                clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.entr, "输入错误", "请输入任意的""{0}""。", arySub)
                txtSearchKey1_Term.Focus()
                Exit Sub
            End If

            '検索開始前の画面設定
            SetBeforeSearchCond(dgvTerm, lblMsg_Term, lblCntTerm)

            objSQL_Example.Remove(0, objSQL_Example.Length)
            ' Rows come from T_TERM filtered by the joined row conditions and, below, by the
            ' DELETE_FLG test.
            objSQL_Example.Append(" SELECT *")
            objSQL_Example.Append(" FROM " & TBL_TERM_NAME)


            objSQL_Example.Append(" WHERE " & strToTermWordSQLWhere)

            '削除フラグ
            objSQL_Example.Append(" AND DELETE_FLG " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))

            'ORDER BY
            objSQL_Example.Append(" ORDER BY TERM_KANA,TERM_WORD")

            'パラメータ設定
            Dim perInfoDB As New AddInDB_BL_CW.ParaInfo
            ' The same limit check is requested as in the example search.
            perInfoDB.Type = AddInDB_BL_CW.REQ_TYPE.SelectSQL
            perInfoDB.AddPara("SQL", objSQL_Example.ToString)
            perInfoDB.AddPara("CHECK_LIMIT", CStr(True))

            Dim dbresult As AddInDB_BL_CW.DBResult = clsPatStoryCW_DB.GetDBResult(perInfoDB, m_oWin)
            If dbresult Is Nothing Then
                clsPatStory_Msg_CW.ShowMsg(objWin, clsPatStory_Msg_CW.MSG_TYPE.ERR, "错误", "数据登录时出现错误。")
                Exit Sub
            Else
                ' Over the limit the grid is made visible again, but the count label is not
                ' passed, so it keeps the blank set before the search.
                If dbresult.Available = False Then
                    clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.WAR, "数量超过上限", dbresult.Message)
                    SetAfterSearchCond(dgvTerm, lblMsg_Term)
                    Exit Sub
                End If
            End If

            Dim dt As DataTable
            dt = dbresult.GetTable("DATA")
            ' The count label is set from the table here and again from the grid by
            ' SetAfterSearchCond.
            Dim intCntRowDt As Integer = dt.Rows.Count
            '件数ラベルの乗数設定
            lblCntTerm.Text = clsUtil_CW.GetStringFormat(LABEL_COUNT, CStr(intCntRowDt))

            Dim i As Integer
            Dim Drow As DataRow
            For i = 0 To dt.Rows.Count - 1
                    Drow = dt.Rows(i)
                    With dgvTerm.Rows
                        ' Five columns: word, the KANA_NAME column, meaning, example sentence and
                        ' the CBO_ID_KEY column. The order must match the columns of dgvTerm.
                        .Add("" & Drow("TERM_WORD"),
                             "" & Drow(KANA_NAME),
                             "" & Drow("TERM_MEAN"),
                             "" & Drow("EX_SENTENCE"),
                             "" & Drow(CBO_ID_KEY))
                    End With
                Next

                SetAfterSearchCond(dgvTerm, lblMsg_Term, lblCntTerm)

                ' dgvTerm_Low depends on the selected term. With no hits it is cleared; otherwise
                ' row 0 is selected and SetdgvTerm_Low(0) fills it for that row.
                If dgvTerm.Rows.Count = 0 Then
                dgvTerm_Low.Rows.Clear()
                Else
                    dgvTerm.ClearSelection()
                dgvTerm.Rows(0).Cells(0).Selected = True
                SetdgvTerm_Low(0)
                End If

            'データの件数を確認し、0件の場合ならFocusを他のDataGridViewに移し、未選択にする
            SetModBtnEnabled()

            SetCopyText(dgvTerm)

        Finally
            ' Runs on every exit path of the Try, so the flag is never left True after a search.
            m_blnModTerm = False
        End Try

    End Sub

    ''' <summary>
    ''' 検索開始前の画面設定
    ''' </summary>
    ''' <param name="dgv"></param>
    ''' <param name="lblMsg"></param>
    ''' <param name="lblCnt"></param>
    ''' <remarks></remarks>
    Private Sub SetBeforeSearchCond(ByVal dgv As DataGridView,
                                    ByVal lblMsg As Label,
                                    Optional ByVal lblCnt As Label = Nothing)
        ' The old rows are cleared and the grid is hidden while the message shows "检索中...", so
        ' stale results are not visible during the query.
        dgv.Rows.Clear()
        dgv.Visible = False
        lblMsg.Text = "检索中..."
        lblMsg.Visible = True
        ' The count label is optional; callers that omit it leave it unchanged.
        If lblCnt Is Nothing = False Then
            lblCnt.Text = ""
        End If
        ' Forces a synchronous repaint, because the query that follows blocks the UI thread and
        ' the "searching" message would otherwise not appear.
        Me.Update()
    End Sub

    ''' <summary>
    ''' 検索後の画面設定
    ''' </summary>
    ''' <param name="dgv"></param>
    ''' <param name="lblMsg"></param>
    ''' <param name="lblCnt"></param>
    ''' <remarks></remarks>
    Private Sub SetAfterSearchCond(ByVal dgv As DataGridView,
                                   ByVal lblMsg As Label,
                                   Optional ByVal lblCnt As Label = Nothing)
        ' Always shows the grid again. With zero rows the message label shows "无对应的"; otherwise
        ' the message is hidden and the count label, if given, shows LABEL_COUNT formatted with
        ' the row count, e.g. 3 rows gives LABEL_COUNT with "3".
        dgv.Visible = True
        Dim intCnt As Integer = dgv.Rows.Count
        Dim blnCntZero As Boolean = (intCnt = 0)
        If blnCntZero Then
            lblMsg.Text = "无对应的"
        Else
            If lblCnt Is Nothing = False Then
                lblCnt.Text = clsUtil_CW.GetStringFormat(LABEL_COUNT, CStr(intCnt))
            End If
        End If
        ' The message is visible only when the grid is empty, which also hides the "searching"
        ' text from SetBeforeSearchCond once rows exist.
        lblMsg.Visible = blnCntZero
    End Sub

    ''' <summary>
    ''' ComboBoxからLikeSQL取得
    ''' </summary>
    ''' <param name="cbo"></param>
    ''' <param name="strText"></param>
    ''' <param name="strAndOr"></param>
    ''' <param name="strTableName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetLikeSQL_From_Cbo(ByVal cbo As ComboBox,
                                         ByVal strText As String,
                                         ByVal strAndOr As String,
                                         Optional ByVal strTableName As String = "") As String
        ' The result starts empty, so the function returns "" unless one of the branches below
        ' assigns a condition.
        GetLikeSQL_From_Cbo = ""
        Dim dtCbo As DataTable
        Dim i As Integer
        Dim strID As String

        ' Prefixing "" turns a Nothing SelectedValue into "", so the comparison does not fail when
        ' nothing is selected.
        If "" & cbo.SelectedValue = ALL_KEY Then
            Dim strOR_SQL As String = ""
            ' For the "all items" choice, the combo's DataSource must be a DataTable. Every item
            ' row except the ALL_KEY row becomes one field condition, and those are joined with
            ' OR.
            dtCbo = CType(cbo.DataSource, DataTable)
            For i = 0 To dtCbo.Rows.Count - 1
                strID = "" & dtCbo.Rows(i)(CBO_ID_KEY)
                If strID = ALL_KEY Then Continue For

                If strOR_SQL <> "" Then
                    strOR_SQL += " OR "
                End If
                strOR_SQL += GetLikeSQL(strID, strText, strAndOr, strTableName)
            Next
            ' Wrapping the OR list in parentheses keeps it as one unit when the caller joins it
            ' with AND, e.g. "(F1 LIKE… OR F2 LIKE…) AND G LIKE…".
            strOR_SQL = "(" + strOR_SQL + ")"
            GetLikeSQL_From_Cbo = strOR_SQL
        Else
            ' A single item searches only the field named by its value.
            GetLikeSQL_From_Cbo = GetLikeSQL(CType(cbo.SelectedValue, String),
                                             strText,
                                             strAndOr,
                                             strTableName)
        End If

    End Function

    ''' <summary>
    ''' LikeSQLの取得
    ''' </summary>
    ''' <param name="strField"></param>
    ''' <param name="strText"></param>
    ''' <param name="strAndOr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetLikeSQL(ByVal strField As String,
                                ByVal strText As String,
                                ByVal strAndOr As String,
                                Optional ByVal strTableName As String = "") As String
        Dim strSQL As String
        Dim strWordLow As String
        Dim oSql As New System.Text.StringBuilder
        strWordLow = ""

        ' For T_TERM, WORD_LOW and WORD_NOTE are searched in T_SUPER_LOW, and the matching
        ' superior words become a TERM_WORD IN list. Other fields, and all other tables, get a
        ' plain LIKE condition from GetLikeSQL_MDB.
        Select Case strTableName
            'T_TERMの場合、連続関連
            Case "T_TERM"
                If (strField = "WORD_LOW") OrElse (strField = "WORD_NOTE") Then

                    Dim strFindSQL As String
                    ' The condition is built once on ALIAS_KEY_LOW plus the field name. Each UNION
                    ' part below passes it through GetWhereInSuperLowAlias with its own prefix
                    ' ("", "b.", "c.", "d.", "e.") so it applies to the bottom row of that part.
                    strFindSQL = clsUtil_CW.GetLikeSQL_MDB(ALIAS_KEY_LOW & strField,
                                                         strText, clsUtil_CW.AMBIGUOUS_RETRIEVAL.Both, strAndOr)

                    Dim result As AddInDB_BL_CW.DBResult
                    Dim dt As DataTable

                    oSql.Remove(0, oSql.Length)


                    ' First part: rows that match directly give their own WORD_SUPER.
                    oSql.Append(" SELECT")
                    oSql.Append(" WORD_SUPER")
                oSql.Append(" FROM T_SUPER_LOW")
                oSql.Append(" WHERE " & GetWhereInSuperLowAlias(strFindSQL, "", ""))
                oSql.Append(" AND DELETE_FLG " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))

                ' Second part goes one step up: a is the row whose WORD_LOW equals the matching
                ' row b's WORD_SUPER. With rows (A,B) and (B,C) as (super, low), a match on low C
                ' gives B from the first part and A from this one.
                oSql.Append(" UNION")
                    oSql.Append(" SELECT")
                    oSql.Append(" a.WORD_SUPER")
                    oSql.Append(" FROM T_SUPER_LOW b")
                    oSql.Append(" INNER JOIN T_SUPER_LOW a")
                    oSql.Append(" ON b.WORD_SUPER = a.WORD_LOW")
                    oSql.Append(" WHERE " & GetWhereInSuperLowAlias(strFindSQL, "", "b."))
                    oSql.Append(" AND a.DELETE_FLG " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))
                    oSql.Append(" AND b.DELETE_FLG " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))

                    oSql.Append(" UNION")
                    oSql.Append(" SELECT")
                    oSql.Append(" a.WORD_SUPER")
                    ' Third to fifth parts add one more self-join each, so ancestors up to four
                    ' steps above a matching row are found; deeper ancestors are not. Each extra
                    ' join is nested in its own parentheses.
                    oSql.Append(" FROM (T_SUPER_LOW c")
                    oSql.Append(" INNER JOIN T_SUPER_LOW b")
                    oSql.Append(" ON c.WORD_SUPER = b.WORD_LOW)")
                    oSql.Append(" INNER JOIN T_SUPER_LOW a")
                    oSql.Append(" ON b.WORD_SUPER = a.WORD_LOW")
                    oSql.Append(" WHERE " & GetWhereInSuperLowAlias(strFindSQL, "", "c."))
                    ' Every row in a chain must have its delete flag false, so one deleted link
                    ' cuts off all ancestors above it. UNION also removes words reached by more
                    ' than one path.
                    oSql.Append(" AND a.DELETE_FLG " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))
                    oSql.Append(" AND b.DELETE_FLG " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))
                    oSql.Append(" AND c.DELETE_FLG " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))

                    oSql.Append(" UNION")
                    oSql.Append(" SELECT")
                    oSql.Append(" a.WORD_SUPER")
                    oSql.Append(" FROM ((T_SUPER_LOW d")
                    oSql.Append(" INNER JOIN T_SUPER_LOW c")
                    oSql.Append(" ON d.WORD_SUPER = c.WORD_LOW)")
                    oSql.Append(" INNER JOIN T_SUPER_LOW b")
                    oSql.Append(" ON c.WORD_SUPER = b.WORD_LOW)")
                    oSql.Append(" INNER JOIN T_SUPER_LOW a")
                    oSql.Append(" ON b.WORD_SUPER = a.WORD_LOW")
                    oSql.Append(" WHERE " & GetWhereInSuperLowAlias(strFindSQL, "", "d."))
                    oSql.Append(" AND a.DELETE_FLG " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))
                    oSql.Append(" AND b.DELETE_FLG " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))
                    oSql.Append(" AND c.DELETE_FLG " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))
                    oSql.Append(" AND d.DELETE_FLG " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))

                    oSql.Append(" UNION")
                    oSql.Append(" SELECT")
                    oSql.Append(" a.WORD_SUPER")
                    oSql.Append(" FROM (((T_SUPER_LOW e")
                    oSql.Append(" INNER JOIN T_SUPER_LOW d")
                    oSql.Append(" ON e.WORD_SUPER = d.WORD_LOW)")
                    oSql.Append(" INNER JOIN T_SUPER_LOW c")
                    oSql.Append(" ON d.WORD_SUPER = c.WORD_LOW)")
                    oSql.Append(" INNER JOIN T_SUPER_LOW b")
                    oSql.Append(" ON c.WORD_SUPER = b.WORD_LOW)")
                    oSql.Append(" INNER JOIN T_SUPER_LOW a")
                    oSql.Append(" ON b.WORD_SUPER = a.WORD_LOW")
                    oSql.Append(" WHERE " & GetWhereInSuperLowAlias(strFindSQL, "", "e."))
                    oSql.Append(" AND a.DELETE_FLG " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))
                    oSql.Append(" AND b.DELETE_FLG " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))
                    oSql.Append(" AND c.DELETE_FLG " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))
                    oSql.Append(" AND d.DELETE_FLG " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))
                    oSql.Append(" AND e.DELETE_FLG " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))


                    ' No CHECK_LIMIT parameter is sent here, so this lookup has no row limit
                    ' check.
                    Dim perInfo As New AddInDB_BL_CW.ParaInfo
                    perInfo.Type = AddInDB_BL_CW.REQ_TYPE.SelectSQL
                    perInfo.AddPara("SQL", oSql.ToString)
                    result = clsPatStoryCW_DB.GetDBResult(perInfo, m_oWin)
                    ' On a failed lookup an error is shown, and a fixed single-value IN list is
                    ' returned instead of "". That way the caller still treats this row as a
                    ' condition and does not skip it.
                    If result Is Nothing Then
                        Dim objWin As New clsPatStoryCW_BL.WordWindow(WordHanleUtility.GetHandleByWordWindow(m_oWin))
                        clsPatStory_Msg_CW.ShowMsg(objWin, clsPatStory_Msg_CW.MSG_TYPE.ERR, "错误", "数据登录时出现错误。")
                        Return "TERM_WORD IN ('zzzzz')"
                    End If

                    dt = result.GetTable("DATA")

                    ' With no matching chains the same fixed IN list is returned, so the row still
                    ' narrows the term search rather than being ignored.
                    If dt.Rows.Count = 0 Then
                        Return "TERM_WORD IN ('zzzzz')"
                    End If

                    Dim i As Integer
                    ' Each superior word is quoted with single quotes escaped by ConvEscSingleQuot
                    ' and comma-joined, e.g. B and A give "TERM_WORD IN ('B','A')".
                    For i = 0 To dt.Rows.Count - 1
                        If strWordLow <> "" Then strWordLow += ","
                        strWordLow += "'" & clsUtil_CW.ConvEscSingleQuot(dt.Rows(i)("WORD_SUPER")) & "'"
                    Next

                    strSQL = "TERM_WORD IN (" & strWordLow & ")"

                    Return strSQL
                Else
                    ' Other T_TERM fields are searched directly on the term table with a LIKE that
                    ' matches on both sides.
                    strSQL = clsUtil_CW.GetLikeSQL_MDB(strField,
                                                     strText, clsUtil_CW.AMBIGUOUS_RETRIEVAL.Both, strAndOr)
                End If

            Case Else
                ' Tables other than T_TERM, including the default "", always get the plain LIKE
                ' condition for the given field.
                strSQL = clsUtil_CW.GetLikeSQL_MDB(strField,
                                                     strText, clsUtil_CW.AMBIGUOUS_RETRIEVAL.Both, strAndOr)
        End Select

        Return strSQL

    End Function


End Class

' Runs a dialog for adding a term to T_TERM or editing an existing one, together with its list of
' lower-concept words kept in T_SUPER_LOW. The constructor stores the Word window and ID and calls
' SetForm. SetForm picks add mode for a negative ID; otherwise it loads the term and its lower
' rows and remembers their IDs in m_strModID_IN. On OK, DataCheck normalises and validates the
' inputs. AddData or UpdateData then queues SQL statements into one ParaInfo, AdddgvData appends
' the grid rows to that same request, and a single GetDBResult call runs it all. m_blnSaved
' carries the outcome back to cmdOK_Click, and m_blnLoadErr carries a load failure to the Load
' handler.
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Data
Imports Microsoft.Office.Interop

Public Class dlgModTermW
    Private Const TITLE_TEXT_ADD As String = "追加"                 '追加モード時のウィンドウタイトル
    Private Const TITLE_TEXT_EDIT As String = "编辑"                  '編集モード時のウィンドウタイトル
    Private Const CMD_OK_TEXT_ADD As String = "追加"                '追加モード時のボタン文字列
    Private Const CMD_OK_TEXT_EDIT As String = "更新"                 '編集モード時のボタン文字列
    Private Const CMD_CANCEL_TEXT_ADD As String = "关闭"            '追加モード時のボタン文字列
    Private Const CMD_CANCEL_TEXT_EDIT As String = "取消"             '編集モード時のボタン文字列

    Private m_oWin As Word.Window                                   'Windowオブジェクト(Wordのウィンドウ枠情報)
    ''' <summary>
    ''' Any negative value selects add mode in SetForm and cmdOK_Click; zero or more selects edit
    ''' mode. The value is also spliced directly into the WHERE ID clauses.
    ''' </summary>
    Private m_intID As Integer = -1                                 ' ID（引数が無い場合＝追加 ある場合＝更新/参照）

    'CW追加 20110826
    Private m_strSuper As String                                    '用語の値
    ''' <summary>
    ''' Comma-joined T_SUPER_LOW IDs of the lower rows loaded in edit mode, used as the list of an
    ''' IN (...) clause in UpdateData. For example, IDs 5, 8 and 12 give "5,8,12". It stays empty in
    ''' add mode or when no lower rows were found.
    ''' </summary>
    Private m_strModID_IN As String = ""                            '処理対象の条件の値
    ''' <summary>
    ''' Set by AddData and UpdateData from whether GetDBResult returned a result. cmdOK_Click reads
    ''' it right afterwards to decide whether to clear the inputs or close.
    ''' </summary>
    Private m_blnSaved As Boolean = False                           '追加・更新処理が完了したか
    ''' <summary>
    ''' SetForm runs inside the constructor, before the form can be shown, so it cannot close the
    ''' form itself; it sets this flag and the Load handler does the closing.
    ''' </summary>
    Private m_blnLoadErr As Boolean = False                         '読込に失敗したか（表示時に閉じる）

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="oWin">現在オブジェクトのWindowオブジェクト(Wordのウィンドウ枠情報)</param>
    ''' <param name="intID">ID（規定値=-1 通常はこれで新規入力）</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal oWin As Word.Window, Optional ByVal intID As Integer = -1)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        m_oWin = oWin
        m_intID = intID

        ' Mode, button texts, tooltips and, in edit mode, the loaded data are all set up here, so
        ' the form is complete before it is first shown.
        SetForm()

    End Sub

    Private Sub dlgModTermW_LoadErrClose(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Closing from Load means a dialog whose data query failed is closed before it is
        ' displayed.
        If m_blnLoadErr Then Me.Close()
    End Sub

    ''' <summary>
    ''' OKボタン押下時動作
    ''' </summary>
    ''' <param name="sender">現在オブジェクト</param>
    ''' <param name="e">ボタン押下情報</param>
    ''' <remarks></remarks>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Try
            ' DataCheck also rewrites the text boxes and grid cells with trimmed, normalised
            ' values, so the SQL built afterwards uses those values.
            If Not (DataCheck()) Then Return
            If m_intID < 0 Then
                AddData()

                ' On a successful add the dialog stays open with emptied inputs for the next term;
                ' on failure the inputs remain for another try.
                If m_blnSaved Then
                    txtTerm.Text = ""
                    txtKana.Text = ""
                    txtMean.Text = ""
                    txtExample.Text = ""
                    dgvLow.Rows.Clear()
                End If
            Else
                ' Only a Cancel result stops the update; any other answer goes on to save, and
                ' the dialog closes once the save completed.
                If clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.Q_YESNO, "确认", "{0}しますか？", cmdOK.Text) = Windows.Forms.DialogResult.Cancel Then Return
                UpdateData()
                If m_blnSaved Then Me.Close()
            End If
        Catch ex As Exception
            ' Any exception from validation, SQL building or the database call ends here as an
            ' error message, and the dialog stays open.
            clsPatStory_Msg_CW.ShowErr(Me, "dlgModTerm.cmdOK_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' 初期表示処理
    ''' </summary>
    ''' <remarks>引数がある事を前提に作成</remarks>
    Private Sub SetForm()
        ' Set when a query returns Nothing. Exit Sub still runs the Finally block, which then
        ' marks the form to close once it loads.
        Dim blnClose As Boolean = False
        Dim strMode As String
        Try
            clsPatStory_Common_CW_BL.SetGridElementSizeByDpi(dgvLow)

            dgvLow.Rows.Clear()
            ' In add mode the form starts blank, and the mode text used for the title is the OK
            ' button's add caption.
            If m_intID < 0 Then
                strMode = CMD_OK_TEXT_ADD
                cmdOK.Text = CMD_OK_TEXT_ADD
                cmdCancel.Text = CMD_CANCEL_TEXT_ADD

                tip.SetToolTip(cmdOK, "追加输入的内容。")
                tip.SetToolTip(cmdCancel, "关闭该窗口。")

                txtTerm.Text = ""
                txtKana.Text = ""
                txtMean.Text = ""
                txtExample.Text = ""
            Else
                ' In edit mode the edit title text becomes the mode, while the buttons switch to
                ' the update and cancel captions.
                strMode = TITLE_TEXT_EDIT
                cmdOK.Text = CMD_OK_TEXT_EDIT
                cmdCancel.Text = CMD_CANCEL_TEXT_EDIT

                tip.SetToolTip(cmdOK, "保存输入内容，并关闭界面")
                tip.SetToolTip(cmdCancel, "放弃输入内容，并关闭界面")

                '選択された用語IDのデータを取得
                Dim sb As New StringBuilder
                sb.Remove(0, sb.Length)
                sb.Append(" SELECT *")
                sb.Append(" FROM T_TERM")
                ' Only a row whose DELETE_FLG matches ConvBlnToStr(False) is loaded, so a
                ' logically deleted term is not shown.
                sb.Append(" WHERE ID = " & m_intID)
                sb.Append(" AND DELETE_FLG " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))
                Dim pi = New AddInDB_BL_CW.ParaInfo
                pi.Type = AddInDB_BL_CW.REQ_TYPE.SelectSQL
                pi.AddPara("SQL", sb.ToString)
                Dim dbRes As AddInDB_BL_CW.DBResult = clsPatStoryCW_DB.GetDBResult(pi, m_oWin)
                ' Exit Sub here also skips the title formatting at the end of the Try block.
                If dbRes Is Nothing Then
                    blnClose = True
                    Exit Sub
                End If
                Dim tblTerm As DataTable = dbRes.GetTable("DATA")

                ' When no matching row exists, the text boxes and grid stay empty, yet the form
                ' still opens in edit mode and an update would target this ID.
                If tblTerm.Rows.Count > 0 Then
                    ' Concatenating with "" turns a DBNull column into an empty string instead of
                    ' failing on assignment.
                    txtTerm.Text = "" & tblTerm.Rows(0)("TERM_WORD")        'CW追加(後方は全て)
                    txtKana.Text = "" & tblTerm.Rows(0)("TERM_KANA")
                    txtMean.Text = "" & tblTerm.Rows(0)("TERM_MEAN")
                    txtExample.Text = "" & tblTerm.Rows(0)("EX_SENTENCE")

                    ' The term as loaded is kept apart from txtTerm, which the user may edit; it
                    ' selects which T_SUPER_LOW rows belong to this term.
                    m_strSuper = txtTerm.Text

                    '選択された用語の下位概念データを取得
                    sb.Remove(0, sb.Length)
                    sb.Append(" SELECT *")
                    sb.Append(" FROM T_SUPER_LOW")
                    ' Lower rows are linked to their term by its text in WORD_SUPER, not by ID.
                    sb.Append(" WHERE WORD_SUPER " & clsUtil_CW.ConvSQLChar_WhereEqual(m_strSuper, False))
                    sb.Append(" AND DELETE_FLG " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))
                    sb.Append(" ORDER BY WORD_LOW")
                    Dim pi2 = New AddInDB_BL_CW.ParaInfo
                    pi2.Type = AddInDB_BL_CW.REQ_TYPE.SelectSQL
                    pi2.AddPara("SQL", sb.ToString)
                    Dim dbResLow As AddInDB_BL_CW.DBResult = clsPatStoryCW_DB.GetDBResult(pi2, m_oWin)
                    If dbResLow Is Nothing Then
                        blnClose = True
                        Exit Sub
                    End If
                    Dim dtblLow As DataTable = dbResLow.GetTable("DATA")
                    Dim drow As DataRow

                    '用語の下位概念を取得したものを表示
                    For i As Integer = 0 To dtblLow.Rows.Count - 1
                        drow = dtblLow.Rows(i)
                        dgvLow.Rows.Add("" & drow("WORD_LOW"), "" & drow("WORD_NOTE"))

                        ' A comma goes before every ID except the first, so 5 then 8 gives "5,8".
                        If m_strModID_IN <> "" Then m_strModID_IN = m_strModID_IN & ","            '処理対象の条件を作成
                        m_strModID_IN = m_strModID_IN & drow("ID")
                    Next
                End If
            End If
            ' Reached only when neither query failed; the title is rebuilt from the current title
            ' and the mode text.
            Me.Text = clsUtil_CW.GetStringFormat(Me.Text, strMode)
        Finally
            If blnClose Then m_blnLoadErr = True
        End Try
    End Sub

    ''' <summary>
    ''' 入力整合性チェック
    ''' </summary>
    ''' <returns>エラーの場合False</returns>
    Private Function DataCheck() As Boolean

        ' Inputs are normalised in place before checking, so the text boxes show, and the SQL
        ' later uses, the cleaned values.
        txtTerm.Text = Trim(txtTerm.Text)
        txtKana.Text = Trim(txtKana.Text)
        ' Converting to wide characters and to katakana first lets half-width or hiragana input
        ' pass the katakana check below, e.g. "ｶﾅ" becomes "カナ".
        txtKana.Text = StrConv(txtKana.Text, VbStrConv.Wide Or VbStrConv.Katakana, 1041)
        ' Trim strips only space characters; the \s patterns also remove tabs, line breaks and
        ' other Unicode whitespace at either end, e.g. "意味" followed by a line break becomes "意味".
        txtMean.Text = Regex.Replace(Trim("" & txtMean.Text), "^\s+", "")           'ピリオドドットまで行くと取れない事がある為コード修正
        txtMean.Text = Regex.Replace(Trim("" & txtMean.Text), "\s+$", "")           'ピリオドドットまで行くと取れない事がある為コード修正
        txtExample.Text = Regex.Replace(Trim("" & txtExample.Text), "^\s+", "")     'ピリオドドットまで行くと取れない事がある為コード修正
        txtExample.Text = Regex.Replace(Trim("" & txtExample.Text), "\s+$", "")     'ピリオドドットまで行くと取れない事がある為コード修正

        Dim drow As DataGridViewRow
        Dim rowCnt As Integer
        Dim strTermLow As String
        Dim strNote As String
        ' Checks stop at the first failure, in this order: term, reading, katakana-only reading,
        ' meaning. The example sentence is optional.
        If Not (clsCheckCtrl_CW.ChkTextBoxNotNull(txtTerm, lblTerm.Text)) Then
            Return False
        ElseIf Not (clsCheckCtrl_CW.ChkTextBoxNotNull(txtKana, lblKana.Text)) Then
            Return False
        ElseIf Not (Regex.IsMatch("" & txtKana.Text, "^\p{IsKatakana}*$")) Then     'CW追加(後方は全て)
            clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.W_ERR, "输入错误", "输入「{0}」时，请输入片假名。", clsCheckCtrl_CW.RemoveItemSymbol(lblKana.Text))
            txtKana.Focus()
            txtKana.SelectAll()
            Return False
        ElseIf Not (clsCheckCtrl_CW.ChkTextBoxNotNull(txtMean, lblMean.Text)) Then
            Return False
        Else
            ' Each grid row's cells are trimmed and written back, so AdddgvData and the database
            ' receive the trimmed text.
            For rowCnt = 0 To dgvLow.Rows.Count - 1    'CW追加(後方は全て)
                drow = dgvLow.Rows(rowCnt)
                strTermLow = Trim("" & drow.Cells(COL_LOW.Name).Value)
                strNote = Trim("" & drow.Cells(COL_NOTE.Name).Value)
                drow.Cells(COL_LOW.Name).Value = strTermLow
                drow.Cells(COL_NOTE.Name).Value = strNote

                '備考欄に値があって、用語が無い場合エラー
                If strNote <> "" AndAlso strTermLow = "" Then
                    clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.W_ERR, "输入错误", "输入""{0}""时，请输入""{1}""。", COL_NOTE.HeaderText, COL_LOW.HeaderText)
                    ' Selecting the empty term cell and focusing the grid points the user at the
                    ' row to fix. A row with a term and no note is allowed.
                    drow.Cells(COL_LOW.Name).Selected = True
                    dgvLow.Focus()
                    Return False
                End If
            Next
            ' Rows with both cells blank pass here and are skipped later by AdddgvData.
            Return True
        End If
    End Function

    ''' <summary>
    ''' 追加処理時のデータ追加SQL発行
    ''' </summary>
    Private Sub AddData()
        ' Every statement goes into this one ParaInfo and runs in a single GetDBResult call at the
        ' end.
        Dim pi = New AddInDB_BL_CW.ParaInfo
        pi.Type = AddInDB_BL_CW.REQ_TYPE.ExecuteSQL

        Dim sb As New StringBuilder
        sb.Remove(0, sb.Length)
        sb.Append(" INSERT INTO T_TERM")
        sb.Append(" (USER_DIV")
        sb.Append(" ,TERM_WORD")
        sb.Append(" ,TERM_KANA")
        sb.Append(" ,TERM_MEAN")
        sb.Append(" ,EX_SENTENCE")
        sb.Append(" ,DELETE_FLG)")
        sb.Append(" VALUES ")
        ' A new term is stored with USER_DIV as the True string and DELETE_FLG as the False
        ' string, the same pair UpdateData writes to the edited row.
        sb.Append(" (" & clsUtil_CW.ConvSQLChar(clsUtil_CW.ConvBlnToStr(True)))     'CW追加(後方は全て)
        sb.Append(" ," & clsUtil_CW.ConvSQLChar(txtTerm.Text))
        sb.Append(" ," & clsUtil_CW.ConvSQLChar(txtKana.Text))                  'CW追加(用語KANA)
        sb.Append(" ," & clsUtil_CW.ConvSQLChar(txtMean.Text))
        sb.Append(" ," & clsUtil_CW.ConvSQLChar(txtExample.Text))
        sb.Append(" ," & clsUtil_CW.ConvSQLChar(clsUtil_CW.ConvBlnToStr(False)) & ")")
        pi.AddExecuteSQL(sb.ToString, AddInDB_BL_CW.TransactSQLInfo.TRANSACT_SQL_TYPE.Execute)

        ' Grid rows are appended after the term insert, keyed by txtTerm.Text as WORD_SUPER.
        AdddgvData(pi)

        Dim dbRes As AddInDB_BL_CW.DBResult = clsPatStoryCW_DB.GetDBResult(pi, m_oWin)
        ' A Nothing result counts as a failed save: m_blnSaved stays False for the caller and no
        ' completion message is shown.
        m_blnSaved = (dbRes IsNot Nothing)
        If dbRes Is Nothing Then Exit Sub

        clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.I_INFO, "完成", "已处理为{0}。", cmdOK.Text)

    End Sub

    ''' <summary>
    ''' 更新処理時のデータ更新SQL発行
    ''' </summary>
    Private Sub UpdateData()
        Dim pi = New AddInDB_BL_CW.ParaInfo
        pi.Type = AddInDB_BL_CW.REQ_TYPE.ExecuteSQL

        '指定された用語の登録者区分を取得する
        Dim sb As New StringBuilder
        sb.Remove(0, sb.Length)                                                     'CW追加(後方は全て)
        ' The first queued statement reads the stored USER_DIV of the row and is tagged
        ' IsSystemDiv, ahead of the copy that follows.
        sb.Append(" SELECT USER_DIV")
        sb.Append(" FROM T_TERM")
        sb.Append(" WHERE ID = " & m_intID)
        pi.AddExecuteSQL(sb.ToString, AddInDB_BL_CW.TransactSQLInfo.TRANSACT_SQL_TYPE.IsSystemDiv)

        '指定された用語のデータを論理削除する
        sb.Remove(0, sb.Length)
        ' The current row is copied into a new T_TERM row with USER_DIV as the False string and
        ' DELETE_FLG as the True string, keeping the old values as a deleted record. It is tagged
        ' ExecCond, and it must be queued before the UPDATE below, which overwrites the same row.
        sb.Append(" INSERT INTO T_TERM")
        sb.Append(" (USER_DIV")
        sb.Append(" ,TERM_WORD")
        sb.Append(" ,TERM_KANA")
        sb.Append(" ,TERM_MEAN")
        sb.Append(" ,EX_SENTENCE")
        sb.Append(" ,DELETE_FLG)")
        sb.Append(" SELECT ")
        sb.Append("  " & clsUtil_CW.ConvSQLChar(clsUtil_CW.ConvBlnToStr(False)))
        sb.Append(" ,TERM_WORD")
        sb.Append(" ,TERM_KANA")
        sb.Append(" ,TERM_MEAN")
        sb.Append(" ,EX_SENTENCE")
        sb.Append(" ," & clsUtil_CW.ConvSQLChar(clsUtil_CW.ConvBlnToStr(True)))     'CW追加(後方は全て)
        sb.Append(" FROM T_TERM")
        sb.Append(" WHERE ID = " & m_intID)
        pi.AddExecuteSQL(sb.ToString, AddInDB_BL_CW.TransactSQLInfo.TRANSACT_SQL_TYPE.ExecCond)

        sb.Remove(0, sb.Length)
        sb.Append(" UPDATE T_TERM SET")
        ' The original row keeps its ID and receives the edited values, with USER_DIV as the True
        ' string and DELETE_FLG as the False string.
        sb.Append(" USER_DIV = " & clsUtil_CW.ConvSQLChar(clsUtil_CW.ConvBlnToStr(True)))       'CW追加(後方は全て)
        sb.Append(",TERM_WORD = " & clsUtil_CW.ConvSQLChar(txtTerm.Text))
        sb.Append(",TERM_KANA = " & clsUtil_CW.ConvSQLChar(txtKana.Text))                    'CW追加(用語KANA)
        sb.Append(",TERM_MEAN = " & clsUtil_CW.ConvSQLChar(txtMean.Text))
        sb.Append(",EX_SENTENCE = " & clsUtil_CW.ConvSQLChar(txtExample.Text))
        sb.Append(",DELETE_FLG = " & clsUtil_CW.ConvSQLChar(clsUtil_CW.ConvBlnToStr(False)))
        sb.Append(" WHERE ID = " & m_intID)
        pi.AddExecuteSQL(sb.ToString, AddInDB_BL_CW.TransactSQLInfo.TRANSACT_SQL_TYPE.Execute)

        ' Skipped when no lower rows were loaded, since an empty IN () list would not be valid
        ' SQL.
        If m_strModID_IN <> "" Then                 'CW追加　（T_SUPER_LOW:選択されたデータは論理削除して、選択されていないデータは物理削除）
            sb.Remove(0, sb.Length)                                                    'CW追加(後方は全て)
            ' Among the loaded lower rows, those with USER_DIV equal to the True string are
            ' removed outright, and those with the False string are flagged deleted. Rows not
            ' listed in m_strModID_IN are untouched.
            sb.Append(" DELETE FROM T_SUPER_LOW")                                    ' 未選択は物理削除
            sb.Append(" WHERE ID IN (" & m_strModID_IN & ")")
            sb.Append(" AND USER_DIV " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(True), False))   'CW追加(後方は全て)
            pi.AddExecuteSQL(sb.ToString, AddInDB_BL_CW.TransactSQLInfo.TRANSACT_SQL_TYPE.Execute)

            sb.Remove(0, sb.Length)
            sb.Append(" UPDATE T_SUPER_LOW SET")                                    '選択されたものは論理削除
            sb.Append(" DELETE_FLG = " & clsUtil_CW.ConvSQLChar(clsUtil_CW.ConvBlnToStr(True)))     'CW追加(後方は全て)
            sb.Append(" WHERE ID IN (" & m_strModID_IN & ")")
            sb.Append(" AND USER_DIV " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))    'CW追加(後方は全て)
            ' Both old-row statements are queued before the grid's inserts. The grid's COUNT
            ' checks match only rows whose DELETE_FLG is the False string, which the rows removed
            ' or flagged here no longer have.
            pi.AddExecuteSQL(sb.ToString, AddInDB_BL_CW.TransactSQLInfo.TRANSACT_SQL_TYPE.Execute)
        End If

        AdddgvData(pi)      'CW追加

        Dim dbRes As AddInDB_BL_CW.DBResult = clsPatStoryCW_DB.GetDBResult(pi, m_oWin)
        m_blnSaved = (dbRes IsNot Nothing)
        If dbRes Is Nothing Then Exit Sub

        clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.I_INFO, "完成", "已处理为{0}。", cmdOK.Text)

    End Sub

    ''' <summary>
    ''' 用語の下位概念データをDBに登録
    ''' </summary>
    ''' <param name="pi">ParaInfo</param>
    ''' <remarks></remarks>
    Private Sub AdddgvData(ByVal pi As AddInDB_BL_CW.ParaInfo)
        Dim rowCnt As Integer
        Dim strTermLow As String
        Dim strNote As String
        Dim sb As New StringBuilder

        ' Each grid row with a non-blank lower term adds two statements to pi: a COUNT query
        ' tagged NoData and an INSERT tagged ExecCond. Rows with a blank term add nothing, so
        ' three rows with one blank add four statements.
        For rowCnt = 0 To dgvLow.Rows.Count - 1
            strTermLow = Trim("" & dgvLow.Rows(rowCnt).Cells(COL_LOW.Name).Value)
            If strTermLow <> "" Then        '用語が入っていた場合に処理
                strNote = Trim("" & dgvLow.Rows(rowCnt).Cells(COL_NOTE.Name).Value)

                '既に用語・下位概念がデータに存在するか？
                sb.Remove(0, sb.Length)
                sb.Append(" SELECT COUNT(*) AS CNT")
                sb.Append(" FROM T_SUPER_LOW")
                ' The match uses txtTerm.Text, the term as now entered, so after a rename in edit
                ' mode the lower rows are filed under the new name.
                sb.Append(" WHERE WORD_SUPER " & clsUtil_CW.ConvSQLChar_WhereEqual(txtTerm.Text, False))
                sb.Append(" AND WORD_LOW " & clsUtil_CW.ConvSQLChar_WhereEqual(strTermLow, False))
                ' Only rows not flagged deleted count as already existing.
                sb.Append(" AND DELETE_FLG " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))
                pi.AddExecuteSQL(sb.ToString, AddInDB_BL_CW.TransactSQLInfo.TRANSACT_SQL_TYPE.NoData)

                '既に用語・下位概念がデータに存在しない場合はトランザクションSQLを追加する
                sb.Remove(0, sb.Length)
                sb.Append(" INSERT INTO T_SUPER_LOW")
                sb.Append(" (USER_DIV")
                sb.Append(" ,WORD_SUPER")
                sb.Append(" ,WORD_LOW")
                sb.Append(" ,WORD_NOTE")
                sb.Append(" ,DELETE_FLG)")
                sb.Append(" VALUES ")
                ' New lower rows get USER_DIV as the True string and DELETE_FLG as the False
                ' string, like the term rows.
                sb.Append(" (" & clsUtil_CW.ConvSQLChar(clsUtil_CW.ConvBlnToStr(True)))
                sb.Append(" ," & clsUtil_CW.ConvSQLChar(txtTerm.Text))
                sb.Append(" ," & clsUtil_CW.ConvSQLChar(strTermLow))
                sb.Append(" ," & clsUtil_CW.ConvSQLChar(strNote))
                sb.Append(" ," & clsUtil_CW.ConvSQLChar(clsUtil_CW.ConvBlnToStr(False)) & ")")
                pi.AddExecuteSQL(sb.ToString, AddInDB_BL_CW.TransactSQLInfo.TRANSACT_SQL_TYPE.ExecCond)
            End If
        Next rowCnt
    End Sub

End Class

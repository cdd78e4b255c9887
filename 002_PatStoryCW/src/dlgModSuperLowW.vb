' Edits the lower-level words filed under one upper-level word in T_SUPER_LOW through a dialog.
' With no upper word passed it runs in add mode; otherwise it runs in edit mode. The constructor
' calls SetForm, which sets the button texts. In edit mode SetForm also loads the undeleted rows
' into the grid and records their IDs in m_strModID_IN, and a load failure sets m_blnLoadErr so
' the Load handler closes the form. The OK button runs DataCheck and then AddData or UpdateData.
' Both queue their statements on one ParaInfo through AdddgvData, send it with a single
' GetDBResult call, and report the outcome through m_blnDBOK.
Imports Microsoft.Office.Interop.Word

Public Class dlgModSuperLowW
    ' ＜ダイアログ＞独自のMsgBoxを使用する

    '---------------------------------------------------------------------------
    '   定数定義
    '---------------------------------------------------------------------------
    '■ボタン用
    Private Const TITLE_TEXT_ADD As String = "追加"
    Private Const TITLE_TEXT_EDIT As String = "编辑"
    Private Const CMD_OK_TEXT_ADD As String = "追加"
    Private Const CMD_OK_TEXT_EDIT As String = "更新"
    Private Const CMD_CANCEL_TEXT_ADD As String = "关闭"
    Private Const CMD_CANCEL_TEXT_EDIT As String = "取消"

    '---------------------------------------------------------------------------
    '   変数定義
    '---------------------------------------------------------------------------
    Dim m_oWin As Microsoft.Office.Interop.Word.Window
    ''' <summary>
    ''' An empty value selects add mode in SetForm and cmdOK_Click; it is set only in the
    ''' constructor.
    ''' </summary>
    Dim m_strSuper As String
    ''' <summary>
    ''' Comma-separated IDs of the rows loaded in edit mode, e.g. IDs 3, 7 and 9 give "3,7,9", later
    ''' placed inside an SQL IN list.
    ''' </summary>
    Dim m_strModID_IN As String = ""
    ''' <summary>
    ''' Set by AddData and UpdateData to whether GetDBResult returned a result; cmdOK_Click reads it
    ''' to decide whether to clear or close.
    ''' </summary>
    Dim m_blnDBOK As Boolean = False
    ''' <summary>
    ''' Raised when the edit-mode load fails, so the Load event can close the form.
    ''' </summary>
    Dim m_blnLoadErr As Boolean = False

    '―――――――――――――――――――――――――――――――――――――――――――
    ' * 機能　：　コンストラクタ
    ' * 引数　：　[in]  strSuper     上位词
    ' * 戻値　：　なし
    '―――――――――――――――――――――――――――――――――――――――――――
    Sub New(ByVal oWin As Microsoft.Office.Interop.Word.Window, ByVal Optional strSuper As String = "")

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        m_oWin = oWin
        m_strSuper = strSuper

        ' SetForm must run after m_oWin and m_strSuper are assigned, because it reads both.
        Call SetForm()

    End Sub

    ''' <summary>
    ''' Closing is deferred to Load because SetForm runs inside the constructor, before the form is
    ''' shown.
    ''' </summary>
    Private Sub dlgModSuperLowW_LoadErrClose(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If m_blnLoadErr Then
            Me.Close()
        End If
    End Sub

    '―――――――――――――――――――――――――――――――――――――――――――
    ' * 機能　：　更新ボタン押下時処理
    ' * 引数　：　[in]  sender   イベントの発生源
    ' * 　　　　：　[in]  e        イベント発生時の状態データ(使われない)
    ' * 戻値　：　なし
    '―――――――――――――――――――――――――――――――――――――――――――
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Try
            '入力チェック
            If DataCheck() = False Then
                Exit Sub
            End If

            If m_strSuper = "" Then
                Call AddData()    'データを登録
                ' On a failed add, the entered data stays on screen so the user can retry.
                If Not m_blnDBOK Then
                    Exit Sub
                End If

                'コントロールを初期化
                Me.txtSuper.Text = ""
                ' After a successful add the dialog stays open with empty controls, ready for
                ' another upper word.
                Me.dgvLow.Rows.Clear()

            Else
                ' Edit mode asks for confirmation first; cmdOK.Text fills the {0} placeholder.
                If clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.MsgQuestion _
                , "确认", "{0}しますか？", cmdOK.Text) = Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                End If

                ' Update only runs after confirmation, and a failure keeps the dialog open.
                Call UpdateData()
                If Not m_blnDBOK Then
                    Exit Sub
                End If

                '画面を閉じる
                Me.Close()
            End If

        Catch ex As Exception
            Call clsPatStory_Msg_CW.ShowErr(Me, "dlgModSuperLow.cmdOK_Click", ex)
        End Try

    End Sub

    '―――――――――――――――――――――――――――――――――――――――――――
    ' * 機能　：　画面初期処理
    ' * 引数　：　なし
    ' * 戻値　：　なし
    '―――――――――――――――――――――――――――――――――――――――――――
    Private Sub SetForm()

        Dim strSql As New Text.StringBuilder
        Dim blnErrEnd As Boolean = False

        Try
            'DataGridView1行目の高さを設定
            Call clsPatStory_Common_CW_BL.SetGridElementSizeByDpi(dgvLow)

            dgvLow.Rows.Clear()

            Dim strMode As String

            If m_strSuper = "" Then
                strMode = TITLE_TEXT_ADD

                cmdOK.Text = CMD_OK_TEXT_ADD
                cmdCancel.Text = CMD_CANCEL_TEXT_ADD

                Call tip.SetToolTip(cmdOK, "追加输入的内容。")
                Call tip.SetToolTip(cmdCancel, "关闭该窗口。")

                txtSuper.Text = ""

            Else
                strMode = TITLE_TEXT_EDIT

                cmdOK.Text = CMD_OK_TEXT_EDIT
                cmdCancel.Text = CMD_CANCEL_TEXT_EDIT

                Call tip.SetToolTip(cmdOK, "保存输入内容，并关闭界面")
                Call tip.SetToolTip(cmdCancel, "放弃输入内容，并关闭界面")

                '       1.上位／下位詞一覧データ読込

                txtSuper.Text = m_strSuper

                '上位詞単位で登録・削除する
                strSql.Remove(0, strSql.Length)
                strSql.Append(" SELECT *")
                strSql.Append(" FROM T_SUPER_LOW")
                ' Loads only rows of this upper word whose DELETE_FLG matches ConvBlnToStr(False),
                ' ordered by lower word.
                strSql.Append(" WHERE WORD_SUPER " & clsUtil_CW.ConvSQLChar_WhereEqual(m_strSuper))
                strSql.Append(" AND DELETE_FLG " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False)))
                strSql.Append(" ORDER BY WORD_LOW")

                Dim pi As New AddInDB_BL_CW.ParaInfo
                pi.Type = AddInDB_BL_CW.REQ_TYPE.SelectSQL
                Call pi.AddPara("SQL", strSql.ToString)

                Dim ret As AddInDB_BL_CW.DBResult
                ret = clsPatStoryCW_DB.GetDBResult(pi, m_oWin)
                ' A Nothing result means the query failed; the Finally block turns blnErrEnd into
                ' m_blnLoadErr.
                If ret Is Nothing Then
                    ' When this flag is set, the form closes once it loads.
                    blnErrEnd = True
                    Exit Sub
                End If

                Dim tblMain As DataTable = ret.GetTable("DATA")
                Dim rowLowSuper As DataRow

                Dim intCnt As Integer
                For intCnt = 0 To tblMain.Rows.Count - 1
                    rowLowSuper = tblMain.Rows(intCnt)

                    ' Concatenating with "" turns DBNull column values into empty strings for the
                    ' grid.
                    dgvLow.Rows.Add(New Object() { _
                                                     "" & rowLowSuper("WORD_LOW") _
                                                     , "" & rowLowSuper("WORD_NOTE") _
                                                   })

                    '更新用ＩＤをセット
                    If m_strModID_IN <> "" Then
                        ' A comma goes only between IDs, so one loaded row yields just its ID.
                        m_strModID_IN = m_strModID_IN & ","
                    End If
                    m_strModID_IN = m_strModID_IN & rowLowSuper("ID")
                Next

            End If

            ' The window title is formatted with the mode text chosen above.
            Me.Text = clsUtil_CW.GetStringFormat(Me.Text, New String() {strMode})

        Finally
            If blnErrEnd Then
                m_blnLoadErr = True
            End If
        End Try

    End Sub

    '―――――――――――――――――――――――――――――――――――――――――――
    ' * 機能　：　チェック処理
    ' * 引数　：　なし
    ' * 戻値　：　True：エラー無し/False：エラー有り
    '―――――――――――――――――――――――――――――――――――――――――――
    Private Function DataCheck() As Boolean
        Dim objRow As DataGridViewRow
        Dim intCnt As Integer
        Dim strLow As String
        Dim strNote As String

        '上位词項目Null・ブランクならエラー
        '-----------------------------
        txtSuper.Text = Trim(txtSuper.Text)

        ' Leaving here returns the function's default False, so cmdOK_Click stops without a
        ' message from this method.
        If clsCheckCtrl_CW.ChkTextBoxNotNull(txtSuper, lblSuper.Text) = False Then
            '未入力の場合，エラー
            Exit Function
        End If

        '下位词項目Null・ブランクならエラー
        '-----------------------------
        For intCnt = 0 To dgvLow.Rows.Count - 1
            objRow = dgvLow.Rows(intCnt)

            ' Trimmed values are written back to the cells so AdddgvData later reads the same text
            ' that was checked.
            strLow = Trim("" & objRow.Cells(COL_LOW.Name).Value)
            strNote = Trim("" & objRow.Cells(COL_NOTE.Name).Value)

            objRow.Cells(COL_LOW.Name).Value = strLow
            objRow.Cells(COL_NOTE.Name).Value = strNote

            ' Only a note without a lower word is an error; a lower word without a note passes,
            ' and fully blank rows pass and are skipped later.
            If strNote <> "" AndAlso strLow = "" Then
                Call clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.MsgExclamation _
                , "输入错误", "输入""{0}""时，请输入""{1}""。" _
                , {COL_NOTE.HeaderText, COL_LOW.HeaderText})

                ' The offending lower-word cell is selected so the user lands on it.
                objRow.Cells(COL_LOW.Name).Selected = True
                Call dgvLow.Focus()

                DataCheck = False
                Exit Function
            End If
        Next

        DataCheck = True

    End Function

    '―――――――――――――――――――――――――――――――――――――――――――
    ' * 機能　：　データを追加する
    ' * 引数　：　なし
    ' * 戻値　：　なし
    '―――――――――――――――――――――――――――――――――――――――――――
    Private Sub AddData()

        Dim pi As New AddInDB_BL_CW.ParaInfo
        pi.Type = AddInDB_BL_CW.REQ_TYPE.ExecuteSQL

        ' Reset before queuing so a True left from an earlier add cannot survive a failed call.
        m_blnDBOK = False
        Call AdddgvData(pi)

        Dim ret As AddInDB_BL_CW.DBResult
        ret = clsPatStoryCW_DB.GetDBResult(pi, m_oWin)
        ' Nothing from GetDBResult counts as failure; no completion message is shown then.
        m_blnDBOK = ret IsNot Nothing
        If ret Is Nothing Then
            Exit Sub
        End If

        Call clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.MsgInfo _
                           , "完成", "已处理为{0}。", {cmdOK.Text})

    End Sub

    '―――――――――――――――――――――――――――――――――――――――――――
    ' * 機能　：　データを更新する
    ' * 引数　：　なし
    ' * 戻値　：　なし
    '―――――――――――――――――――――――――――――――――――――――――――
    Private Sub UpdateData()

        Dim pi As New AddInDB_BL_CW.ParaInfo
        pi.Type = AddInDB_BL_CW.REQ_TYPE.ExecuteSQL

        Dim strSql As New Text.StringBuilder

        '追加モード以外
        If m_strModID_IN <> "" Then
            strSql.Remove(0, strSql.Length)
            strSql.Append(" DELETE FROM T_SUPER_LOW")
            ' IDs are placed unquoted since they come straight from the table's ID column.
            strSql.Append(" WHERE ID IN (" & m_strModID_IN & ")")
            strSql.Append(" AND USER_DIV " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(True)))
            ' Loaded rows whose USER_DIV matches ConvBlnToStr(True) are removed outright.
            pi.AddExecuteSQL(strSql.ToString, AddInDB_BL_CW.TransactSQLInfo.TRANSACT_SQL_TYPE.Execute)

            strSql.Remove(0, strSql.Length)
            ' Loaded rows whose USER_DIV matches ConvBlnToStr(False) are kept but flagged as
            ' deleted instead.
            strSql.Append(" UPDATE T_SUPER_LOW SET")
            strSql.Append(" DELETE_FLG = " & clsUtil_CW.ConvSQLChar(clsUtil_CW.ConvBlnToStr(True)))
            strSql.Append(" WHERE ID IN (" & m_strModID_IN & ")")
            strSql.Append(" AND USER_DIV " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False)))
            pi.AddExecuteSQL(strSql.ToString, AddInDB_BL_CW.TransactSQLInfo.TRANSACT_SQL_TYPE.Execute)
        End If

        m_blnDBOK = False
        ' Inserts are queued after the delete and update, so the grid's rows replace the whole
        ' loaded set within the one request.
        Call AdddgvData(pi)

        Dim ret As AddInDB_BL_CW.DBResult
        ret = clsPatStoryCW_DB.GetDBResult(pi, m_oWin)
        m_blnDBOK = ret IsNot Nothing
        If ret Is Nothing Then
            Exit Sub
        End If

        Call clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.MsgInfo _
                           , "完成", "已处理为{0}。", {cmdOK.Text})

    End Sub

    '―――――――――――――――――――――――――――――――――――――――――――
    ' * 機能　：　データを追加する
    ' * 引数　：　[in] pi データ更新用オブジェクト
    ' * 戻値　：　なし
    '―――――――――――――――――――――――――――――――――――――――――――
    Private Sub AdddgvData(ByVal pi As AddInDB_BL_CW.ParaInfo)

        Dim strComm As String
        Dim intCnt As Integer
        Dim strLow As String
        Dim strNote As String
        Dim sb As New Text.StringBuilder

        ' Rows with a blank lower word are skipped, including empty trailing rows.
        For intCnt = 0 To dgvLow.Rows.Count - 1
            strLow = Trim("" & dgvLow.Rows(intCnt).Cells(COL_LOW.Name).Value)

            If strLow <> "" Then
                strNote = Trim("" & dgvLow.Rows(intCnt).Cells(COL_NOTE.Name).Value)

                sb.Remove(0, sb.Length)
                sb.Append(" SELECT COUNT(*) AS CNT")
                sb.Append(" FROM T_SUPER_LOW")
                ' txtSuper.Text was already trimmed by DataCheck, so the same upper word is used
                ' in the check and the insert.
                sb.Append(" WHERE WORD_SUPER " & clsUtil_CW.ConvSQLChar_WhereEqual(txtSuper.Text))
                sb.Append(" AND WORD_LOW " & clsUtil_CW.ConvSQLChar_WhereEqual(strLow))
                sb.Append(" AND DELETE_FLG " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False)))
                ' Each row queues this count of undeleted rows with the same upper and lower word,
                ' typed NoData, directly before its INSERT, typed ExecCond.
                pi.AddExecuteSQL(sb.ToString, AddInDB_BL_CW.TransactSQLInfo.TRANSACT_SQL_TYPE.NoData)

                'INSERTセット
                sb.Remove(0, sb.Length)
                sb.Append(" INSERT INTO T_SUPER_LOW")
                sb.Append(" (USER_DIV")
                sb.Append(" ,WORD_SUPER")
                sb.Append(" ,WORD_LOW")
                sb.Append(" ,WORD_NOTE")
                sb.Append(" ,DELETE_FLG)")

                sb.Append(" VALUES ")
                ' New rows always get USER_DIV from ConvBlnToStr(True) and DELETE_FLG from
                ' ConvBlnToStr(False), so a later edit deletes them outright rather than flagging
                ' them.
                sb.Append(" (" & clsUtil_CW.ConvSQLChar(clsUtil_CW.ConvBlnToStr(True)))
                sb.Append(" ," & clsUtil_CW.ConvSQLChar(txtSuper.Text))
                sb.Append(" ," & clsUtil_CW.ConvSQLChar(strLow))
                sb.Append(" ," & clsUtil_CW.ConvSQLChar(strNote))
                sb.Append(" ," & clsUtil_CW.ConvSQLChar(clsUtil_CW.ConvBlnToStr(False)) & ")")

                pi.AddExecuteSQL(sb.ToString, AddInDB_BL_CW.TransactSQLInfo.TRANSACT_SQL_TYPE.ExecCond)
            End If
        Next

    End Sub

End Class

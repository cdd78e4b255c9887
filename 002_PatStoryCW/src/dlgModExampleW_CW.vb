' This dialog adds or edits a title and sentence pair in T_EXAMPLE, with database access going
' through clsPatStoryCW_DB for the given Word window. The constructor stores the window and ID,
' then calls SetForm. SetForm picks add mode (negative ID) or edit mode, sets the captions, and in
' edit mode loads the row. If that load returns Nothing, m_blnLoadErr is set and the Load handler
' closes the form. OK runs DataCheck, then either AddData or a confirmation followed by
' UpdateData. Each of those sets m_blnSaved, which cmdOK_Click reads to decide whether to clear
' the fields or close.
Imports Microsoft.Office.Interop
Imports System
Imports System.Text.RegularExpressions
Imports System.Text

Public Class dlgModExampleW_CW

    ''' <summary>
    ''' These texts become the window title (through GetStringFormat) and the button captions.
    ''' Messages later reuse cmdOK.Text in their {0} placeholders.
    ''' </summary>
    Private Const TITLE_TEXT_ADD = "追加"
    Private Const TITLE_TEXT_EDIT = "编辑"
    Private Const CMD_OK_TEXT_ADD = "追加"
    Private Const CMD_OK_TEXT_EDIT = "更新"
    Private Const CMD_CANCEL_TEXT_ADD = "关闭"
    Private Const CMD_CANCEL_TEXT_EDIT = "取消"

    Private m_oWin As Word.Window
    ''' <summary>
    ''' Any negative value selects add mode; zero or more is the T_EXAMPLE ID being edited.
    ''' </summary>
    Private m_intID As Integer = -1
    ''' <summary>
    ''' Reassigned by every AddData or UpdateData call, so it reflects only the latest save attempt.
    ''' </summary>
    Private m_blnSaved As Boolean = False
    ''' <summary>
    ''' Set by SetForm, which runs inside the constructor before the form exists on screen, so
    ''' closing is deferred to the Load event.
    ''' </summary>
    Private m_blnLoadErr As Boolean = False

    '------------------------------------------------------------------------------------------
    '   Description : コンストラクタ
    '      Argument : oWin     , ByVal , Word.Window  , ウィンドウ
    '      Argument : intID    , ByVal , Integer  , ID
    '         Notes : 
    '------------------------------------------------------------------------------------------
    Public Sub New(ByVal oWin As Word.Window, Optional ByVal intID As Integer = -1)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        m_oWin = oWin
        m_intID = intID
        ' SetForm has no Catch, so an exception thrown while building or querying propagates out
        ' of New to the caller.
        Call SetForm()

    End Sub

    ''' <summary>
    ''' Closes the form as soon as it loads when SetForm could not read the row.
    ''' </summary>
    Private Sub dlgModExampleW_CW_LoadErrClose(sender As Object, e As System.EventArgs) Handles Me.Load
        If m_blnLoadErr Then
            Me.Close()
        End If
    End Sub

    '------------------------------------------------------------------------------------------
    '   Description : OKボタンクリック
    '      Argument : sender     , ByVal , Object  , オブジェクト
    '      Argument : e          , ByVal , EventArgs  , EventArgs
    '         Notes : 
    '------------------------------------------------------------------------------------------
    Private Sub cmdOK_Click(sender As System.Object, e As System.EventArgs) Handles cmdOK.Click

        Try
            If DataCheck() = False Then
                Exit Sub
            End If

            ' In add mode, a successful insert blanks both fields and leaves the dialog open for
            ' the next entry. On failure, the typed text is kept.
            If m_intID < 0 Then
                Call AddData()
                If m_blnSaved Then
                    txtMethod.Text = ""
                    txtExample.Text = ""
                End If
            Else
                ' In edit mode, cmdOK.Text is "更新", so the question reads "更新しますか？". Answering
                ' Cancel leaves the data unsaved and the dialog open.
                If clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.Q, "确认" _
                                                        , "{0}しますか？", _
                                                        cmdOK.Text) = DialogResult.Cancel Then
                    Exit Sub
                End If
                Call UpdateData()
                If m_blnSaved Then
                    Me.Close()
                End If
            End If

        Catch ex As Exception
            Call clsPatStory_Msg_CW.ShowErr(Me, "dlgModExample.cmdOK_Click", ex)
            Exit Sub
        End Try

    End Sub

    '------------------------------------------------------------------------------------------
    '   Description : 画面の設定
    '      Argument : 
    '         Notes : 
    '------------------------------------------------------------------------------------------
    Private Sub SetForm()
        Dim blnErr As Boolean = False
        Dim strTitle As String
        Dim objDBRes As AddInDB_BL_CW.DBResult
        Dim tblMain As DataTable
        Dim oInfo As AddInDB_BL_CW.ParaInfo
        Dim sql As StringBuilder

        Try
            '初期化
            Me.txtMethod.Text = ""
            Me.txtExample.Text = ""
            ' Mode is decided from m_intID alone. Add mode needs no query, so strTitle is always
            ' assigned before it is used below.
            If m_intID < 0 Then
                '追加
                strTitle = TITLE_TEXT_ADD
                Me.cmdOK.Text = TITLE_TEXT_ADD
                Me.cmdCancel.Text = CMD_CANCEL_TEXT_ADD
                '文字列設定
                Me.tip.SetToolTip(Me.cmdOK, "追加输入的内容。")
                Me.tip.SetToolTip(Me.cmdCancel, "关闭该窗口。")
            Else
                strTitle = TITLE_TEXT_EDIT
                Me.cmdOK.Text = CMD_OK_TEXT_EDIT
                Me.cmdCancel.Text = CMD_CANCEL_TEXT_EDIT
                '文字列設定
                Me.tip.SetToolTip(Me.cmdOK, "保存输入内容，并关闭界面")
                Me.tip.SetToolTip(Me.cmdCancel, "放弃输入内容，并关闭界面")

                '取得
                sql = New StringBuilder()
                sql.Remove(0, sql.Length)
                sql.Append(" SELECT *")
                sql.Append(" FROM T_EXAMPLE")
                sql.Append(" WHERE ID = " & m_intID)
                ' Adds a DELETE_FLG condition built from ConvBlnToStr(False), so only rows whose
                ' flag matches that value are loaded.
                sql.Append(" AND DELETE_FLG " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))
                oInfo = New AddInDB_BL_CW.ParaInfo
                oInfo.Type = AddInDB_BL_CW.REQ_TYPE.SelectSQL
                oInfo.AddPara("SQL", sql.ToString)
                objDBRes = clsPatStoryCW_DB.GetDBResult(oInfo, m_oWin)
                ' A Nothing result sets blnErr so the form closes once it loads, and the title is
                ' then left unformatted.
                If objDBRes Is Nothing Then
                    blnErr = True
                    Exit Sub
                Else


                    tblMain = objDBRes.GetTable("DATA")
                    ' If no matching row is found, the fields stay blank but the dialog still
                    ' opens in edit mode.
                    If (tblMain.Rows.Count > 0) Then
                        txtMethod.Text = tblMain.Rows(0).Item("EX_TITLE")
                        txtExample.Text = tblMain.Rows(0).Item("EX_SENTENCE")
                    End If
                End If
            End If

            '文字列設定
            Me.Text = clsUtil_CW.GetStringFormat(Me.Text, strTitle)

        Finally
            ' Finally also runs after the Exit Sub above, so a Nothing result always reaches
            ' m_blnLoadErr.
            If blnErr Then
                m_blnLoadErr = True
            End If
        End Try
    End Sub

    '------------------------------------------------------------------------------------------
    '   Description : データチェック
    '      Argument : 
    '         Notes : 
    '------------------------------------------------------------------------------------------
    Private Function DataCheck() As Boolean

        ' The trimmed values are written back into the text boxes, so the saved text matches what
        ' the user sees.
        Me.txtMethod.Text = Trim(Me.txtMethod.Text)
        ' VB Trim strips only spaces, so these regexes also remove tabs and line breaks at the
        ' ends. For example, "  abc" & vbCrLf becomes "abc" & vbCrLf after Trim, and then "abc"
        ' after the second pattern. Concatenating with "" turns Nothing into an empty string.
        Me.txtExample.Text = System.Text.RegularExpressions.Regex.Replace(Trim("" & Me.txtExample.Text), "^\s+", "")
        Me.txtExample.Text = System.Text.RegularExpressions.Regex.Replace(Trim("" & Me.txtExample.Text), "\s+$", "")

        '未入力チェック

        '分類
        If clsCheckCtrl_CW.ChkTextBoxNotNull(Me.txtMethod, Me.lblMethod.Text) = False Then
            ' Fields are checked in order, so a failing title stops validation before the sentence
            ' is examined.
            Return False
        End If
        '例文
        If clsCheckCtrl_CW.ChkTextBoxNotNull(Me.txtExample, Me.lblExample.Text) = False Then
            Return False
        End If

        Return True
    End Function

    '------------------------------------------------------------------------------------------
    '   Description : データ追加
    '      Argument : 
    '         Notes : 
    '------------------------------------------------------------------------------------------
    Private Sub AddData()
        Dim objDBRes As AddInDB_BL_CW.DBResult
        Dim oInfo As New AddInDB_BL_CW.ParaInfo
        Dim sql As New StringBuilder

        ' The request carries a single Execute statement.
        oInfo.Type = AddInDB_BL_CW.REQ_TYPE.ExecuteSQL

        '追加
        sql.Remove(0, sql.Length)
        sql.Append(" INSERT INTO T_EXAMPLE")
        sql.Append(" (USER_DIV")
        sql.Append(" ,EX_TITLE")
        sql.Append(" ,EX_SENTENCE")
        sql.Append(" ,DELETE_FLG)")
        sql.Append(" VALUES ")
        ' New rows get USER_DIV from ConvBlnToStr(True) and DELETE_FLG from ConvBlnToStr(False);
        ' the ID column is not supplied.
        sql.Append(" (" & clsUtil_CW.ConvSQLChar(clsUtil_CW.ConvBlnToStr(True)))
        sql.Append(" ," & clsUtil_CW.ConvSQLChar(Me.txtMethod.Text))
        sql.Append(" ," & clsUtil_CW.ConvSQLChar(Me.txtExample.Text))
        sql.Append(" ," & clsUtil_CW.ConvSQLChar(clsUtil_CW.ConvBlnToStr(False)) & ")")
        oInfo.AddExecuteSQL(sql.ToString, AddInDB_BL_CW.TransactSQLInfo.TRANSACT_SQL_TYPE.Execute)

        objDBRes = clsPatStoryCW_DB.GetDBResult(oInfo, m_oWin)
        m_blnSaved = objDBRes IsNot Nothing
        ' On a Nothing result the completion message is skipped and the caller keeps the fields.
        If objDBRes Is Nothing Then
            Exit Sub
        End If

        '完了メッセージ
        Call clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.INF, "完成" _
                                       , "已处理为{0}。", _
                                       Me.cmdOK.Text)


    End Sub

    '------------------------------------------------------------------------------------------
    '   Description : データ更新
    '      Argument : 
    '         Notes : 
    '------------------------------------------------------------------------------------------
    Private Sub UpdateData()
        Dim objDBRes As AddInDB_BL_CW.DBResult
        Dim oInfo As New AddInDB_BL_CW.ParaInfo
        Dim sql As New StringBuilder

        ' All three statements below go into one ParaInfo and are sent by a single GetDBResult
        ' call, in the order they are added.
        oInfo.Type = AddInDB_BL_CW.REQ_TYPE.ExecuteSQL

        '現在の区分をチェック
        sql.Remove(0, sql.Length)
        sql.Append(" SELECT USER_DIV")
        sql.Append(" FROM T_EXAMPLE")
        sql.Append(" WHERE ID = " & m_intID)
        ' This first statement reads the row's USER_DIV and is tagged IsSystemDiv, unlike the
        ' plain Execute statements.
        oInfo.AddExecuteSQL(sql.ToString, AddInDB_BL_CW.TransactSQLInfo.TRANSACT_SQL_TYPE.IsSystemDiv)

        '旧情報を追加
        sql.Remove(0, sql.Length)
        sql.Append(" INSERT INTO T_EXAMPLE")
        sql.Append(" (USER_DIV")
        sql.Append(" ,EX_TITLE")
        sql.Append(" ,EX_SENTENCE")
        sql.Append(" ,DELETE_FLG)")
        sql.Append(" SELECT ")
        sql.Append("  " & clsUtil_CW.ConvSQLChar(clsUtil_CW.ConvBlnToStr(False)))
        sql.Append(" ,EX_TITLE")
        sql.Append(" ,EX_SENTENCE")
        sql.Append(" ," & clsUtil_CW.ConvSQLChar(clsUtil_CW.ConvBlnToStr(True)))
        sql.Append(" FROM T_EXAMPLE")
        sql.Append(" WHERE ID = " & m_intID)
        ' Before the row is overwritten, this inserts a copy of its current title and sentence
        ' with USER_DIV from False and DELETE_FLG from True. It is tagged ExecCond.
        oInfo.AddExecuteSQL(sql.ToString, AddInDB_BL_CW.TransactSQLInfo.TRANSACT_SQL_TYPE.ExecCond)

        '既存を更新
        sql.Remove(0, sql.Length)
        sql.Append(" UPDATE T_EXAMPLE SET")
        sql.Append(" USER_DIV = " & clsUtil_CW.ConvSQLChar(clsUtil_CW.ConvBlnToStr(True)))
        sql.Append(",EX_TITLE = " & clsUtil_CW.ConvSQLChar(Me.txtMethod.Text))
        sql.Append(",EX_SENTENCE = " & clsUtil_CW.ConvSQLChar(Me.txtExample.Text))
        sql.Append(",DELETE_FLG = " & clsUtil_CW.ConvSQLChar(clsUtil_CW.ConvBlnToStr(False)))
        sql.Append(" WHERE ID = " & m_intID)
        ' Overwrites the edited row in place with the new text, setting USER_DIV from True and
        ' DELETE_FLG from False.
        oInfo.AddExecuteSQL(sql.ToString, AddInDB_BL_CW.TransactSQLInfo.TRANSACT_SQL_TYPE.Execute)

        ' A non-Nothing result is treated as success for the whole batch. cmdOK_Click then closes
        ' the dialog.
        objDBRes = clsPatStoryCW_DB.GetDBResult(oInfo, m_oWin)
        m_blnSaved = objDBRes IsNot Nothing
        ' On a Nothing result no message is shown and cmdOK_Click keeps the dialog open.
        If objDBRes Is Nothing Then
            Exit Sub
        End If

        '完了メッセージ
        Call clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.INF, "完成" _
                                       , "已处理为{0}。", _
                                       Me.cmdOK.Text)


    End Sub



End Class

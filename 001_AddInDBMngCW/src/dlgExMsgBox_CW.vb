''' <summary>
''' A message dialog that the user can silence per message key, in which case it returns its
''' affirmative answer without showing anything. ShowMsg reads the shared user parameter table by
''' key, formats the text, calls SetInit to assign button roles through SetButtonPara and to resize
''' the form, and then shows it modally. The Load handler hides the buttons SetInit did not enable.
''' A button click turns that button's Tag into the DialogResult, writes the checkbox state back
''' into the same table, saves it and closes. Callers must go through ShowMsg, because it sets the
''' key, type and buttons that the other members rely on.
''' </summary>
Public Class dlgExMsgBox_CW

#Region "メンバー変数"
    Private m_strKey As String                      '設定ファイルのキー
    Private m_msgType As clsPatStory_Msg_CW.MSG_TYPE 'メッセージタイプ
    Private m_strMsg As String                      '表示メッセージ
#End Region

#Region "関数"
    ''/ <summary>
    ''/ Message Boxを表示する
    ''/ </summary>
    ''/ <param name="wOwner"></param>
    ''/ <param name="strKey"></param>
    ''/ <param name="msgType"></param>
    ''/ <param name="strTitle"></param>
    ''/ <param name="strMsg"></param>
    ''/ <param name="args"></param>
    ''/ <returns></returns>
    ''/ <remarks></remarks>
    Public Function ShowMsg(ByVal wOwner As System.Windows.Forms.IWin32Window, ByVal strKey As String, ByVal msgType As clsPatStory_Msg_CW.MSG_TYPE, _
                            ByVal strTitle As String, ByVal strMsg As String, ByVal ParamArray args() As String) As DialogResult

        ' The font is changed before SetInit, so the text measurement and resizing happen after
        ' it.
        Me.Font = System.Drawing.SystemFonts.MessageBoxFont

        ' The key is stored even when the dialog stays hidden, because the click handler writes
        ' the suppression flag back under this key.
        m_strKey = strKey
        m_msgType = msgType

        '次回から表示しない場合
        If clsUtil_CW.ConvStrToBln(CStr(modAddInDBMng_StartUpCW.m_htParaUser(strKey))) = True Then
            ' A suppressed message returns the answer a Yes or OK click would have saved. The YN
            ' and YNC types give Yes, and every other type gives OK, including QUERY and WQUERY,
            ' whose first button is OK.
            Select Case msgType
                Case clsPatStory_Msg_CW.MSG_TYPE.QUERY_YN, clsPatStory_Msg_CW.MSG_TYPE.QUERY_YNC
                    Return (DialogResult.Yes)

                Case Else
                    Return (DialogResult.OK)

            End Select
        End If

        Me.Text = strTitle
        ' The arguments are formatted into the message only when the dialog is actually shown.
        m_strMsg = clsUtil_CW.GetStringFormat(strMsg, args)

        Call SetInit()

        ' A closed or hidden owner form is dropped, so the dialog is not parented to a window the
        ' user cannot see. With no owner, the dialog appears in the taskbar so it can still be
        ' found.
        Dim Owner As System.Windows.Forms.IWin32Window = wOwner
        If TypeOf (Owner) Is Form Then
            With CType(Owner, Form)
                If clsUtil_CW.IsFormClosed(CType(Owner, Form)) = True OrElse .Visible = False Then
                    Owner = Nothing
                End If
            End With
        End If
        If Owner Is Nothing Then
            Me.ShowInTaskbar = True
        End If
        Return (Me.ShowDialog(Owner))

    End Function
#End Region

#Region "イベント"
    ''/ <summary>
    ''/ フォームロード時
    ''/ </summary>
    ''/ <param name="sender"></param>
    ''/ <param name="e"></param>
    ''/ <remarks></remarks>
    Private Sub dlgExMsgBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' This runs during ShowDialog, after SetInit. Only the buttons that SetButtonPara
            ' enabled become visible.
            Me.cmdButton1.Visible = Me.cmdButton1.Enabled
            Me.cmdButton2.Visible = Me.cmdButton2.Enabled
            Me.cmdButton3.Visible = Me.cmdButton3.Enabled

        Catch ex As Exception
            Call clsPatStory_Msg_CW.ShowErr(Me, "dlgExMsgBox.dlgExMsgBox_Load", ex)
        End Try
    End Sub

    ''/ <summary>
    ''/ コマンドボタンをクリックした場合
    ''/ </summary>
    ''/ <param name="sender"></param>
    ''/ <param name="e"></param>
    ''/ <remarks></remarks>
    Private Sub cmdButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdButton1.Click, cmdButton2.Click, cmdButton3.Click
        Try
            ' The Tag holds the DialogResult stored by SetButtonPara. For example, a Cancel
            ' button's Tag converts back to DialogResult.Cancel.
            Me.DialogResult = CType(CInt(CType(sender, Button).Tag), DialogResult)

            ' Written on every button click, so an unchecked box clears an earlier suppression.
            ' Only a Yes or OK click is remembered, because that is the answer a suppressed message returns.
            ' Closing with the title-bar button skips this save.
            modAddInDBMng_StartUpCW.m_htParaUser(m_strKey) = clsUtil_CW.ConvBlnToStr(chkRejectMsg.Checked AndAlso _
                (Me.DialogResult = DialogResult.Yes OrElse Me.DialogResult = DialogResult.OK))
            ' The whole table is saved on every click, not just the changed key.
            Call clsUtil_CW.SaveAppUserPara(modAddInDBMng_StartUpCW.m_htParaUser)

            Me.Close()

        Catch ex As Exception
            Call clsPatStory_Msg_CW.ShowErr(Me, "dlgExMsgBox.cmdButton_Click", ex)
        End Try
    End Sub

#End Region

#Region "内部関数"
    ''/ <summary>
    ''/ 初期設定
    ''/ </summary>
    ''/ <remarks></remarks>
    Private Sub SetInit()
        '基準幅を保存
        Dim width As Integer = Me.Width
        Dim height As Integer = Me.Height
        Dim margin As Integer

        'メッセージをセットする
        Me.lblMsg.Text = m_strMsg

        '処理種別によってForm初期化
        Select Case m_msgType
            Case clsPatStory_Msg_CW.MSG_TYPE.ERR
                Call SetButtonPara(cmdButton1, DialogResult.OK)
                Me.pic.Image = Bitmap.FromHicon(SystemIcons.Error.Handle)

            Case clsPatStory_Msg_CW.MSG_TYPE.INF
                Call SetButtonPara(cmdButton1, DialogResult.OK)
                Me.pic.Image = Bitmap.FromHicon(SystemIcons.Information.Handle)

            Case clsPatStory_Msg_CW.MSG_TYPE.WAR
                Call SetButtonPara(cmdButton1, DialogResult.OK)
                Me.pic.Image = Bitmap.FromHicon(SystemIcons.Exclamation.Handle)

            Case clsPatStory_Msg_CW.MSG_TYPE.QUERY
                Call SetButtonPara(cmdButton1, DialogResult.OK)
                Call SetButtonPara(cmdButton2, DialogResult.Cancel)
                Me.pic.Image = Bitmap.FromHicon(SystemIcons.Question.Handle)

            Case clsPatStory_Msg_CW.MSG_TYPE.QUERY_YN
                Call SetButtonPara(cmdButton1, DialogResult.Yes)
                Call SetButtonPara(cmdButton2, DialogResult.No)
                Me.pic.Image = Bitmap.FromHicon(SystemIcons.Question.Handle)

            Case clsPatStory_Msg_CW.MSG_TYPE.QUERY_YNC
                Call SetButtonPara(cmdButton1, DialogResult.Yes)
                Call SetButtonPara(cmdButton2, DialogResult.No)
                Call SetButtonPara(cmdButton3, DialogResult.Cancel)
                Me.pic.Image = Bitmap.FromHicon(SystemIcons.Question.Handle)

            Case clsPatStory_Msg_CW.MSG_TYPE.WQUERY
                Call SetButtonPara(cmdButton1, DialogResult.OK)
                Call SetButtonPara(cmdButton2, DialogResult.Cancel)
                Me.pic.Image = Bitmap.FromHicon(SystemIcons.Exclamation.Handle)
        End Select

        'OK、Cancelボタンのサイズを調整
        If Me.cmdButton3.Enabled = False Then
            ' With no third button, each button moves one slot right. With slots at X=100, 200 and
            ' 300, button1 moves to 200, button2 to 300, and the width shrinks by 100.
            Me.cmdButton1.Location = New System.Drawing.Point(Me.cmdButton2.Location.X, Me.cmdButton2.Location.Y)
            Me.cmdButton2.Location = New System.Drawing.Point(Me.cmdButton3.Location.X, Me.cmdButton3.Location.Y)
            Me.Width = Me.Width - (Me.cmdButton2.Location.X - Me.cmdButton1.Location.X)
        End If

        ' The width is reduced before button1 moves, because afterwards the difference would be
        ' zero. Continuing the example, the width drops another 100 and the lone button ends at
        ' X=300, the rightmost slot.
        If Me.cmdButton2.Enabled = False Then
            Me.Width = Me.Width - (Me.cmdButton2.Location.X - Me.cmdButton1.Location.X)
            Me.cmdButton1.Location = New System.Drawing.Point(Me.cmdButton2.Location.X, Me.cmdButton2.Location.Y)
        End If

        ' サイズを調整する
        Dim sz As SizeF
        ' Measuring at the label's width makes the text wrap as it does in the label. A height of
        ' 1000 caps the measured height.
        Using Img As New Bitmap(lblMsg.Width, 1000) ' Graphicsオブジェクトを描画するための仮のImageを生成
            Using G As Graphics = Graphics.FromImage(Img) ' 仮の領域からGraphicsオブジェクトを生成
                ' 文字列を描画するのに必要な大きさを計算する
                sz = G.MeasureString(m_strMsg, lblMsg.Font, New SizeF(lblMsg.Width, 1000))
                ' Example: a label 120 high and text needing 37.4 gives ceil 38, so margin is 82
                ' and the form shrinks by 82. Text taller than the label gives a negative margin,
                ' and the form grows instead.
                margin = CInt(lblMsg.Height - Math.Ceiling(sz.Height))
                Me.Height = Me.Height - margin
            End Using
        End Using

    End Sub

    ''/ <summary>
    ''/ ボタンにパラメータを設定する
    ''/ </summary>
    ''/ <param name="cmd">対象ボタン</param>
    ''/ <param name="res">クリック時の戻り値</param>
    ''/ <remarks></remarks>
    Private Sub SetButtonPara(ByVal cmd As Button, ByVal res As DialogResult)
        ' The click handler reads this Tag back as its DialogResult.
        cmd.Tag = res
        cmd.Enabled = True
        Select Case res
            Case DialogResult.Cancel
                cmd.Text = "取消"
                ' As the form's CancelButton, pressing Esc clicks this button, so the click
                ' handler still runs and saves the flag.
                Me.CancelButton = cmd

            Case DialogResult.Yes
                cmd.Text = "是"

            Case DialogResult.No
                cmd.Text = "否"

            Case Else
                cmd.Text = "OK"
                ' Only the OK button becomes the AcceptButton that Enter clicks. Yes is never made
                ' the accept button.
                Me.AcceptButton = cmd

        End Select
    End Sub

#End Region
End Class

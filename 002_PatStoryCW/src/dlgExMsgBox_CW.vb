''' <summary>
''' Shows a modal message box whose buttons, icon and size follow a message type, with a checkbox
''' that lets the user suppress the message under a given key. ShowMsg first checks the per-user
''' parameter table for that key and, if the flag is set, returns an answer without displaying
''' anything. Otherwise it formats the text, calls SetInit to configure buttons and layout, and
''' shows the dialog. SetInit gives each used button a DialogResult through SetButtonPara, which
''' also enables it, and the Load handler then hides any button left disabled. A button click
''' returns the result held in its Tag and saves the suppression flag under the same key.
''' </summary>
Public Class dlgExMsgBox_CW
    Private m_strKey As String
    Private m_msgType As clsPatStory_Msg_CW.MSG_TYPE
    Private m_strMsg As String

    Public Function ShowMsg(ByVal wOwner As IWin32Window, ByVal strKey As String, ByVal msgType As clsPatStory_Msg_CW.MSG_TYPE, _
                            ByVal strTitle As String, ByVal strMsg As String, ByVal ParamArray args() As String) As DialogResult
        Me.Font = SystemFonts.MessageBoxFont
        m_strKey = strKey
        m_msgType = msgType
        ' A suppressed message answers at once: Yes for the Yes/No and Yes/No/Cancel types, and OK
        ' for every other type. These match the only answers the click handler stores as
        ' suppressible.
        If clsUtil_CW.ConvStrToBln(m_htParaUser.Item(strKey)) Then
            Select Case msgType
                Case clsPatStory_Msg_CW.MSG_TYPE.QUERY_YN, clsPatStory_Msg_CW.MSG_TYPE.QUERY_YNC
                    Return Windows.Forms.DialogResult.Yes
                Case Else
                    Return Windows.Forms.DialogResult.OK
            End Select
        End If

        Me.Text = strTitle
        m_strMsg = clsUtil_CW.GetStringFormat(strMsg, args)

        Call SetInit()
        ' An owner form that is closed or hidden is dropped, and an ownerless dialog is shown in
        ' the taskbar so the user can still find it.
        If TypeOf wOwner Is Form Then
            Dim wndOwner As Form = wOwner
            If clsUtil_CW.IsFormClosed(wndOwner) OrElse wndOwner.Visible = False Then
                wOwner = Nothing
            End If
        End If
        If wOwner Is Nothing Then
            Me.ShowInTaskbar = True
        End If
        Return Me.ShowDialog(wOwner)
    End Function

    Private Sub dlgExMsgBox_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Try
            ' Visibility follows Enabled, which only SetButtonPara sets to True in this class, so
            ' buttons the message type doesn't use stay hidden. This works because ShowDialog
            ' raises Load after SetInit has already run.
            cmdButton1.Visible = cmdButton1.Enabled
            cmdButton2.Visible = cmdButton2.Enabled
            cmdButton3.Visible = cmdButton3.Enabled
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgExMsgBox.dlgExMsgBox_Load", ex)
        End Try
    End Sub

    Private Sub cmdButton_Click(sender As System.Object, e As System.EventArgs) Handles cmdButton1.Click, cmdButton2.Click, cmdButton3.Click
        Try
            ' The Tag holds the DialogResult that SetButtonPara stored, and this value becomes
            ' what ShowDialog returns.
            Me.DialogResult = CType(CType(sender, Button).Tag, Integer)

            ' The checkbox is saved on every button, Cancel included, so clearing it makes the
            ' message show again. Only a Yes or OK click is remembered, because that is the answer a
            ' suppressed message returns.
            m_htParaUser.Item(m_strKey) = clsUtil_CW.ConvBlnToStr(chkRejectMsg.Checked AndAlso _
                (Me.DialogResult = Windows.Forms.DialogResult.Yes OrElse Me.DialogResult = Windows.Forms.DialogResult.OK))
            clsUtil_CW.SaveAppUserPara(m_htParaUser)

            Me.Close()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgExMsgBox.cmdButton_Click", ex)
        End Try
    End Sub

    Private Sub SetInit()
        Dim iHeight As Integer
        Dim sngOldW, sngOldH As Integer
        Dim szF As SizeF
        Dim bmp As Bitmap
        Dim g As Graphics

        sngOldW = Me.Width
        sngOldH = Me.Height

        lblMsg.Text = m_strMsg
        Select Case m_msgType
            Case clsPatStory_Msg_CW.MSG_TYPE.ERR
                SetButtonPara(cmdButton1, DialogResult.OK)
                pic.Image = Bitmap.FromHicon(SystemIcons.Error.Handle)
            Case clsPatStory_Msg_CW.MSG_TYPE.INF
                SetButtonPara(cmdButton1, DialogResult.OK)
                pic.Image = Bitmap.FromHicon(SystemIcons.Information.Handle)
            Case clsPatStory_Msg_CW.MSG_TYPE.WAR
                SetButtonPara(cmdButton1, DialogResult.OK)
                pic.Image = Bitmap.FromHicon(SystemIcons.Exclamation.Handle)
            Case clsPatStory_Msg_CW.MSG_TYPE.QUERY
                SetButtonPara(cmdButton1, DialogResult.OK)
                SetButtonPara(cmdButton2, DialogResult.Cancel)
                pic.Image = Bitmap.FromHicon(SystemIcons.Question.Handle)
            Case clsPatStory_Msg_CW.MSG_TYPE.QUERY_YN
                SetButtonPara(cmdButton1, DialogResult.Yes)
                SetButtonPara(cmdButton2, DialogResult.No)
                pic.Image = Bitmap.FromHicon(SystemIcons.Question.Handle)
            Case clsPatStory_Msg_CW.MSG_TYPE.QUERY_YNC
                SetButtonPara(cmdButton1, DialogResult.Yes)
                SetButtonPara(cmdButton2, DialogResult.No)
                SetButtonPara(cmdButton3, DialogResult.Cancel)
                pic.Image = Bitmap.FromHicon(SystemIcons.Question.Handle)
            Case clsPatStory_Msg_CW.MSG_TYPE.WQUERY
                SetButtonPara(cmdButton1, DialogResult.OK)
                SetButtonPara(cmdButton2, DialogResult.Cancel)
                pic.Image = Bitmap.FromHicon(SystemIcons.Exclamation.Handle)
        End Select
        ' Unused slots are removed from the left so the remaining buttons stay right-aligned. For
        ' example, with buttons at X 100, 200 and 300 and only button 1 enabled, this block moves
        ' button 1 to 200 and button 2 to 300 and narrows the form by 100. The next block then
        ' narrows it by another 100 and moves button 1 to 300.
        If cmdButton3.Enabled = False Then
            cmdButton1.Location = New Point(cmdButton2.Location.X, cmdButton2.Location.Y)
            cmdButton2.Location = New Point(cmdButton3.Location.X, cmdButton3.Location.Y)
            Me.Width = Me.Width - (cmdButton2.Location.X - cmdButton1.Location.X)
        End If
        If cmdButton2.Enabled = False Then
            ' The width is reduced before button 1 moves, because the gap is measured from button
            ' 1's current position.
            Me.Width = Me.Width - (cmdButton2.Location.X - cmdButton1.Location.X)
            cmdButton1.Location = New Point(cmdButton2.Location.X, cmdButton2.Location.Y)
        End If

        '根据文字内容获得窗口适当高度
        bmp = New Bitmap(lblMsg.Width, 1000)
        Using (bmp)
            g = Graphics.FromImage(bmp)
            Using (g)
                ' Measuring in a 1000-pixel-high box at the label's width gives the height of the
                ' wrapped text. For example, a 120-pixel label with text measuring 40.3 gives 120
                ' - 41 = 79, so the form shrinks by 79. Text taller than the label gives a
                ' negative value, and the form grows instead.
                szF = g.MeasureString(m_strMsg, lblMsg.Font, New SizeF(lblMsg.Width, 1000))
                iHeight = lblMsg.Height - Math.Ceiling(szF.Height)
                Me.Height = Me.Height - iHeight
            End Using
        End Using

    End Sub

    Private Sub SetButtonPara(ByVal cmd As Button, ByVal res As DialogResult)
        cmd.Tag = res
        cmd.Enabled = True

        ' The Cancel button becomes the form's CancelButton so Esc triggers it, and the OK button
        ' becomes AcceptButton so Enter triggers it. Yes and No buttons get neither.
        Select Case res
            Case Windows.Forms.DialogResult.Cancel
                cmd.Text = "取消"
                Me.CancelButton = cmd
            Case Windows.Forms.DialogResult.Yes
                cmd.Text = "是"
            Case Windows.Forms.DialogResult.No
                cmd.Text = "否"
            Case Else
                cmd.Text = "OK"
                Me.AcceptButton = cmd
        End Select
    End Sub
End Class

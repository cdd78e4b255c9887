' A modal dialog where the user enters a list of words, separated by line breaks or full-width
' spaces, and gets them back as an array. The constructor fills in the window title and label
' through a format helper and stores an optional preset word string. The paste button is shown
' only when that string is non-empty, and it copies the string into the text box. OK normalizes
' the text, stores the result in Words and closes with OK, while Cancel closes without touching
' Words. A right-click context menu offers cut, copy, paste and select-all.
Option Strict Off

Public Class dlgWordsCW

    Const TIP_PASTE_UNMATCH_WORDS As String = "从[与实施方式的一致性检查]界面中、" & vbCrLf _
                                            & "显示为[不一致的语句]的内容" & vbCrLf _
                                            & "粘贴到输入栏。"

    Dim m_strWords As String            ' 检查需要用到的字句串
    ''' <summary>
    ''' Stays Nothing until cmdOK_Click succeeds, and Cancel leaves it unchanged, so callers should
    ''' read Words only after ShowDialog returns OK.
    ''' </summary>
    Dim m_astrWords() As String         ' 实际检查的字句串数组

    Public Sub New(ByVal strTitle As String _
                , Optional ByVal strWords As String = "" _
                , Optional ByVal strExample As String = "")

        InitializeComponent()

        Dim strGetWords As String
        ' The example goes only into the label text; the window title always gets the bare title.
        If strExample = "" Then
            strGetWords = strTitle
        Else
            strGetWords = strTitle & "　（例：" & strExample & "等）"
        End If

        m_strWords = strWords

        ' ボタンチップを設定
        Me.Text = clsUtil_CW.GetStringFormat(Me.Text, strTitle)
        lblWords.Text = clsUtil_CW.GetStringFormat(lblWords.Text, strGetWords)
        ToolTip1.SetToolTip(cmdPasteUnMatchWords, TIP_PASTE_UNMATCH_WORDS)
        ToolTip1.SetToolTip(cmdOK, "保存输入内容，并关闭界面")
        ToolTip1.SetToolTip(cmdCancel, "放弃输入内容，并关闭界面")

        ' 不一致语句的粘贴按钮
        ' 如果为空则不显示
        cmdPasteUnMatchWords.Visible = (strWords <> "")

    End Sub

    Public ReadOnly Property Words As String()
        Get
            Return m_astrWords
        End Get
    End Property

    Private Sub cmdPasteUnMatchWords_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPasteUnMatchWords.Click

        ' 把不匹配的语句粘贴到界面
        Try
            txtWords.Text = m_strWords
        Catch ex As Exception
            Call clsPatStory_Msg_CW.ShowErr(Me _
                                        , "dlgWordsW.cmdPasteUnMatchWords_Click" _
                                        , ex)
        End Try

    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        ' If any step throws, the error is shown and the dialog stays open without setting
        ' DialogResult.
        Try
            '==========================================================
            ' 输入项目的处理
            '   把全角空格、连续的全角空格、连续的换行
            '   字句串始头未的换行全部去除 
            '==========================================================
            Dim strConv As String
            '-----------------------------------------------------------
            ' 全角空格转换为换行
            '-----------------------------------------------------------
            strConv = Trim(txtWords.Text)
            strConv = clsUtil_CW.ConvCrLfToLf(strConv)
            ' Each full-width space becomes a line feed, so both kinds of separator end up as the
            ' same split point.
            strConv = Replace(strConv, "　", vbLf)
            '-----------------------------------------------------------
            ' 连续的换行，连续的全角空格转换成一个
            ' 字句串始头未的换行去除
            '-----------------------------------------------------------
            strConv = System.Text.RegularExpressions.Regex.Replace(vbNullString & strConv, "\n+", vbLf)

            strConv = System.Text.RegularExpressions.Regex.Replace(vbNullString & strConv, "^\n+", "")
            strConv = System.Text.RegularExpressions.Regex.Replace(vbNullString & strConv, "\n+$", "")

            ' 只有换行
            m_astrWords = Split(strConv, vbLf)

            ' DialogResult is set before Close so the caller of ShowDialog receives OK.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()

        Catch ex As Exception
            Call clsPatStory_Msg_CW.ShowErr(Me _
                                        , "dlgWordsW.cmdOK_Click" _
                                        , ex)
        End Try

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        Try
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
            Call clsPatStory_Msg_CW.ShowErr(Me _
                                        , "dlgWordsW.cmdCancel_Click" _
                                        , ex)
        End Try
    End Sub
    ''' <summary>
    ''' Cut and Copy are enabled only while text is selected; Paste and Select All stay as they are.
    ''' </summary>
    Private Sub cmn_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cmn.Opening
        Try
            Dim bSelect As Boolean = (txtWords.SelectionLength > 0)
            cmiCut.Enabled = bSelect
            cmiCopy.Enabled = bSelect
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgWordsW.cmn_Opening", ex)
        End Try
    End Sub
    Private Sub cmiCopy_Click(sender As Object, e As EventArgs) Handles cmiCopy.Click
        Try
            txtWords.Copy()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgWordsW.cmiCopy_Click", ex)
        End Try
    End Sub

    Private Sub cmiCut_Click(sender As Object, e As System.EventArgs) Handles cmiCut.Click
        Try
            txtWords.Cut()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgWordsW.cmiCut_Click", ex)
        End Try
    End Sub
    Private Sub cmiPaste_Click(sender As Object, e As System.EventArgs) Handles cmiPaste.Click
        Try
            txtWords.Paste()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgWordsW.cmiPaste_Click", ex)
        End Try
    End Sub
    Private Sub cmiSelectAll_Click(sender As Object, e As System.EventArgs) Handles cmiSelectAll.Click
        Try
            txtWords.SelectAll()
            txtWords.Focus()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgWordsW.cmiSelectAll_Click", ex)
        End Try
    End Sub
    Private Sub txtWords_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles txtWords.MouseDown
        Try
            ' A right click with no selection also sends a left-button-down at the current mouse
            ' position through clsSendInput_CW.DoMouse.
            If e.Button = MouseButtons.Right AndAlso txtWords.SelectionLength = 0 Then
                clsSendInput_CW.DoMouse(clsSendInput_CW.MOUSEEVENTF.LEFTDOWN, MousePosition)
            End If

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgWordsW.txtWords_MouseDown", ex)
        End Try
    End Sub
End Class


''' <summary>
''' A context menu strip that closes itself on Escape, and on Left or Right while it is visible,
''' instead of passing those keys on.
''' </summary>
Public Class DocContextMenuStrip
    Inherits ContextMenuStrip

    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' Escape closes the menu whether or not it is visible; returning True marks the key as
        ' handled so the base class does not process it.
        If keyData = Keys.Escape Then
            ' 按ESC时，关闭下拉列表
            Me.Close()
            Return True
        ElseIf Me.Visible AndAlso (keyData = Keys.Left _
        OrElse keyData = Keys.Right) Then
            ' 按方向键时，关闭下拉列表
            Me.Close()
            Return True
        End If
        ' Every other key falls through to the standard ContextMenuStrip handling.
        Return MyBase.ProcessDialogKey(keyData)
    End Function

End Class

''' <summary>
''' Wait dialog that shows a message and an optional sub-message. It widens itself to fit the longer
''' text, then centers over its owner form when that form is open and visible, or on screen
''' otherwise. The owner given to the constructor is reused on every ShowMsg call, and repeated
''' calls update the text and layout of a dialog already shown.
''' </summary>
Public Class frmWait_CW
    Private m_wOwner As IWin32Window = Nothing

    Sub New(wOwner As IWin32Window)
        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        m_wOwner = wOwner
    End Sub

    Public Sub ShowMsg(strMsg As String, Optional blnWaitForFewMinutes As Boolean = False)
        lblMsg.Text = strMsg
        If blnWaitForFewMinutes Then
            lblSubMsg.Text = "请稍等。"
        End If

        Dim intW1, intW2 As Integer
        ' AutoSize is switched on briefly so Width reports each label's natural text width, then
        ' off so both labels can stretch to the form width.
        lblMsg.AutoSize = True
        lblSubMsg.AutoSize = True
        intW1 = lblMsg.Width
        intW2 = lblSubMsg.Width
        If intW1 < intW2 Then intW1 = intW2
        ' Example: label widths 180 and 240 give a form width of 340; the height is kept.
        Size = New Size(intW1 + 100, Size.Height)
        lblMsg.AutoSize = False
        lblSubMsg.AutoSize = False
        lblMsg.Width = ClientSize.Width
        lblSubMsg.Width = ClientSize.Width


        'Set StartPosition
        Dim frmParent As Form = Nothing
        Dim wOnwer As IWin32Window = m_wOwner
        If TypeOf (m_wOwner) Is Form Then
            frmParent = CType(m_wOwner, Form)
            ' A closed or hidden owner is dropped both for positioning and as the Show owner, so
            ' the dialog centers on screen instead.
            If clsUtil_CW.IsFormClosed(frmParent) OrElse Not frmParent.Visible Then
                frmParent = Nothing
                wOnwer = Nothing
            End If
        End If

        If frmParent Is Nothing Then
            StartPosition = FormStartPosition.CenterScreen
        Else
            StartPosition = FormStartPosition.Manual
            Location = New Point(frmParent.Location.X + (frmParent.Width - Width) / 2, _
                                 frmParent.Location.Y + (frmParent.Height - Height) / 2)
        End If


        ' Show runs only on the first call; later calls just resize and reposition the visible
        ' dialog.
        If Not Visible Then
            Show(wOnwer)
        End If
    End Sub
End Class

' Non-modal wait window. It shows a message, widens itself to fit the wider of its two labels plus
' fixed padding, and then appears centred over its owner form. If the owner is closed or hidden,
' it centres on the screen instead. Calling ShowMsg again updates the text and layout without
' showing the window a second time.
Option Strict On

Public Class frmWait_CW

    Private m_wOwner As System.Windows.Forms.IWin32Window = Nothing

    Public Sub New(ByVal wOwner As System.Windows.Forms.IWin32Window)

        'デザイナ サポートに必要です。
        InitializeComponent()

        m_wOwner = wOwner

    End Sub

    Public Sub ShowMsg(ByVal strMsg As String, Optional ByVal blnWaitForFewMinutes As Boolean = False)

        Me.lblMsg.Text = strMsg

        If blnWaitForFewMinutes Then
            ' When the flag is false, the sub-label keeps whatever text it had before.
            Me.lblSubMsg.Text = "请稍等。"
        End If

        ' 50 pixels on each side. For example, labels 300 and 120 wide give a form width of 300 +
        ' 100 = 400.
        Const PADDING_VAL As Integer = (50 * 2)

        Dim x As Integer

        Me.lblMsg.AutoSize = True
        Me.lblSubMsg.AutoSize = True

        x = Me.lblMsg.Width

        Dim x2 As Integer = Me.lblSubMsg.Width

        If x < x2 Then x = x2

        Me.Size = New Size(x + PADDING_VAL, Me.Size.Height)

        Me.lblMsg.AutoSize = False
        Me.lblSubMsg.AutoSize = False

        Me.lblMsg.Width = Me.ClientSize.Width
        Me.lblSubMsg.Width = Me.ClientSize.Width

        Dim frm As Form = Nothing
        Dim wOwner As System.Windows.Forms.IWin32Window = m_wOwner

        If TypeOf m_wOwner Is Form Then
            frm = DirectCast(m_wOwner, Form)

            ' A closed or invisible owner is dropped entirely, so Show is also called without an
            ' owner.
            If clsUtil_CW.IsFormClosed(frm) OrElse frm.Visible = False Then
                frm = Nothing
                wOwner = Nothing
            End If
        End If

        If frm Is Nothing Then
            Me.StartPosition = FormStartPosition.CenterScreen
        Else
            Me.StartPosition = FormStartPosition.Manual

            Me.Location = New Point(
                CInt(frm.Location.X + (frm.Width - Me.Width) / 2),
                CInt(frm.Location.Y + (frm.Height - Me.Height) / 2))
        End If

        If Not Me.Visible Then
            Me.Show(wOwner)
        End If

    End Sub


End Class

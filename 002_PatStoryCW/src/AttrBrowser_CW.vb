''' <summary>
''' Turns WM_PARENTNOTIFY messages, which arrive when a mouse button goes down over a child window,
''' into MouseDown events on the browser control itself. WndProc decodes the button from the low
''' word of wParam, and for X buttons from its high word. It takes x and y from the low and high
''' words of lParam and raises the shadowing MouseDown event. It then always passes the message on
''' to the base WebBrowser.
''' </summary>
Public Class AttrBrowser_CW
    Inherits WebBrowser

    ' -----------------------------------------------------------------------------
    ' Import from Win32 API
    ' -----------------------------------------------------------------------------
    Private Const WM_PARENTNOTIFY As Integer = &H210
    Private Enum WM As Integer
        WM_LBUTTONDOWN = &H201
        WM_RBUTTONDOWN = &H204
        WM_MBUTTONDOWN = &H207
        WM_XBUTTONDOWN = &H20B
    End Enum
    Private Enum XBUTTON As Integer
        XBUTTON1 = 1
        XBUTTON2 = 2
    End Enum
    ''' <summary>
    ''' Masks the low 16 bits, so &amp;H0001020B gives &amp;H20B.
    ''' </summary>
    Private Function LOWORD(ByVal DWORD As Integer) As Short
        Return CShort(DWORD And &HFFFF)
    End Function
    ''' <summary>
    ''' Shifts right by 16, so &amp;H0001020B gives 1 and &amp;H00320064 gives 50.
    ''' </summary>
    Private Function HIWORD(ByVal DWORD As Integer) As Short
        Return CShort(DWORD >> 16)
    End Function

    ' -----------------------------------------------------------------------------
    ' New MouseDown Event
    ' -----------------------------------------------------------------------------
    Public Shadows Event MouseDown As MouseEventHandler

    ' -----------------------------------------------------------------------------
    ' Enhanced WndProc()
    ' -----------------------------------------------------------------------------
    Protected Overrides Sub WndProc(ByRef m As Message)
        If m.Msg = WM_PARENTNOTIFY Then
            ' The low word of wParam names the button message. For example, &H0001020B yields
            ' WM_XBUTTONDOWN. lParam packs x in its low word and y in its high word, so &H00320064
            ' gives x 100 and y 50.
            Select Case LOWORD(m.WParam.ToInt32())
                Case WM.WM_LBUTTONDOWN ' left mouse button down
                    Dim e1 As New MouseEventArgs(MouseButtons.Left, 1, LOWORD(m.LParam.ToInt32()), HIWORD(m.LParam.ToInt32()), 0)
                    RaiseEvent MouseDown(Me, e1)
                Case WM.WM_RBUTTONDOWN ' right mouse button down
                    Dim e As New MouseEventArgs(MouseButtons.Right, 1, LOWORD(m.LParam.ToInt32()), HIWORD(m.LParam.ToInt32()), 0)
                    RaiseEvent MouseDown(Me, e)
                Case WM.WM_MBUTTONDOWN ' middle mouse button down
                    Dim e2 As New MouseEventArgs(MouseButtons.Middle, 1, LOWORD(m.LParam.ToInt32()), HIWORD(m.LParam.ToInt32()), 0)
                    RaiseEvent MouseDown(Me, e2)
                Case WM.WM_XBUTTONDOWN ' X1 or X2 mouse button down
                    ' Only for WM_XBUTTONDOWN does the high word of wParam say which X button was
                    ' pressed. Any other value raises nothing.
                    Select Case HIWORD(m.WParam.ToInt32())
                        Case XBUTTON.XBUTTON1 ' x1 button down
                            Dim e4 As New MouseEventArgs(MouseButtons.XButton1, 1, LOWORD(m.LParam.ToInt32()), HIWORD(m.LParam.ToInt32()), 0)
                            RaiseEvent MouseDown(Me, e4)
                        Case XBUTTON.XBUTTON2 ' x2 button down
                            Dim e5 As New MouseEventArgs(MouseButtons.XButton2, 1, LOWORD(m.LParam.ToInt32()), HIWORD(m.LParam.ToInt32()), 0)
                            RaiseEvent MouseDown(Me, e5)
                    End Select
            End Select
        End If
        ' Runs after any event is raised, so the base browser still processes every message,
        ' including the notifications handled above.
        MyBase.WndProc(m)
    End Sub
End Class

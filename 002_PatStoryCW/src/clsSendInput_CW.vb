Imports System.Runtime.InteropServices

''' <summary>
''' マウス操作の送信（指定位置でのボタン押下）
''' Windows は user32、X11（Mono）は XTest 拡張で送る
''' </summary>
Public Class clsSendInput_CW

    ''' <summary>
    ''' Flag values combine, so LEFTDOWN Or LEFTUP (&amp;H2 Or &amp;H4 = &amp;H6) reaches the OS as
    ''' one value.
    ''' </summary>
    <Flags()>
    Public Enum MOUSEEVENTF As Integer
        LEFTDOWN = &H2
        LEFTUP = &H4
    End Enum

    <DllImport("user32.dll")>
    Private Shared Function SetCursorPos(x As Integer, y As Integer) As Boolean
    End Function
    <DllImport("user32.dll")>
    Private Shared Sub mouse_event(dwFlags As Integer, dx As Integer, dy As Integer, dwData As Integer, dwExtraInfo As IntPtr)
    End Sub

    <DllImport("libX11.so.6")>
    Private Shared Function XOpenDisplay(display As IntPtr) As IntPtr
    End Function
    <DllImport("libX11.so.6")>
    Private Shared Function XCloseDisplay(display As IntPtr) As Integer
    End Function
    <DllImport("libXtst.so.6")>
    Private Shared Function XTestFakeMotionEvent(display As IntPtr, screen As Integer, x As Integer, y As Integer, delay As UIntPtr) As Integer
    End Function
    <DllImport("libXtst.so.6")>
    Private Shared Function XTestFakeButtonEvent(display As IntPtr, button As UInteger, is_press As Boolean, delay As UIntPtr) As Integer
    End Function

    ''' <summary>
    ''' pt（スクリーン座標）でマウスボタンを押す。押下（DOWN）は離す（UP）まで送り、ボタンを押したままにしない。
    ''' </summary>
    Public Shared Sub DoMouse(flg As MOUSEEVENTF, pt As System.Drawing.Point)
        ' Passing LEFTDOWN alone (2) becomes 6, a full press and release, so the button is never
        ' left held.
        If (flg And MOUSEEVENTF.LEFTDOWN) = MOUSEEVENTF.LEFTDOWN Then flg = flg Or MOUSEEVENTF.LEFTUP
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            ' A zero argument opens the default display from the environment; if none opens,
            ' nothing is sent.
            Dim dpy As IntPtr = XOpenDisplay(IntPtr.Zero)
            If dpy = IntPtr.Zero Then Exit Sub
            Try
                ' Screen -1 lets XTest move the pointer on the current screen.
                XTestFakeMotionEvent(dpy, -1, pt.X, pt.Y, UIntPtr.Zero)
                ' X11 button 1 is the left button; press is sent before release.
                If (flg And MOUSEEVENTF.LEFTDOWN) = MOUSEEVENTF.LEFTDOWN Then XTestFakeButtonEvent(dpy, 1, True, UIntPtr.Zero)
                If (flg And MOUSEEVENTF.LEFTUP) = MOUSEEVENTF.LEFTUP Then XTestFakeButtonEvent(dpy, 1, False, UIntPtr.Zero)
            Finally
                ' Finally closes the display even when a fake event call throws.
                XCloseDisplay(dpy)
            End Try
        Else
            SetCursorPos(pt.X, pt.Y)
            ' Zero dx and dy make the flags act at the position just set.
            mouse_event(flg, 0, 0, 0, IntPtr.Zero)
        End If
    End Sub

End Class

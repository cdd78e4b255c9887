Imports System.Runtime.InteropServices

Namespace PatStoryCommon

    ''' <summary>
    ''' OLE のクライアントサイト（oleidl.h IOleClientSite）。WebBrowserController が実装する。
    ''' </summary>
    <ComImport(), Guid("00000118-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
    Public Interface IOleClientSite
        Sub SaveObject()
        Sub GetMoniker(ByVal dwAssign As Integer, ByVal dwWhichMoniker As Integer, <MarshalAs(UnmanagedType.Interface)> ByRef ppmk As Object)
        Sub GetContainer(<MarshalAs(UnmanagedType.Interface)> ByRef ppContainer As Object)
        Sub ShowObject()
        Sub OnShowWindow(<MarshalAs(UnmanagedType.Bool)> ByVal fShow As Boolean)
        Sub RequestNewObjectLayout()
    End Interface

    ''' <summary>
    ''' MSHTML のメッセージボックス・ヘルプ表示のフック（mshtmhst.h IDocHostShowUI）。
    ''' </summary>
    <ComImport(), Guid("C4D244B0-D43E-11CF-893B-00AA00BDCE1A"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
    Public Interface IDocHostShowUI
        <PreserveSig()>
        Function ShowMessage(ByVal hwnd As IntPtr, <MarshalAs(UnmanagedType.LPWStr)> ByVal lpstrText As String, <MarshalAs(UnmanagedType.LPWStr)> ByVal lpstrCaption As String, ByVal dwType As Microsoft.VisualBasic.MsgBoxStyle, <MarshalAs(UnmanagedType.LPWStr)> ByVal lpstrHelpFile As String, ByVal dwHelpContext As UInteger, ByRef lpResult As Integer) As Integer
        <PreserveSig()>
        Function ShowHelp(ByVal hwnd As IntPtr, <MarshalAs(UnmanagedType.LPWStr)> ByVal pszHelpFile As String, ByVal uCommand As UInteger, ByVal dwData As UInteger, ByVal ptMouse As tagPOINT, <MarshalAs(UnmanagedType.IDispatch)> ByVal pDispatchObjectHit As Object) As Integer
    End Interface

    ''' <summary>
    ''' OLE 埋め込みオブジェクト（oleidl.h IOleObject）。呼ぶのは先頭の SetClientSite のみ。
    ''' </summary>
    <ComImport(), Guid("00000112-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
    Public Interface IOleObject
        Sub SetClientSite(<MarshalAs(UnmanagedType.Interface)> ByVal pClientSite As IOleClientSite)
    End Interface

    ''' <summary>
    ''' OLE コントロール（ocidl.h IOleControl）。呼ぶのは OnAmbientPropertyChange のみ（前の2つは表の順番のため）。
    ''' </summary>
    <ComImport(), Guid("B196B288-BAB4-101A-B69C-00AA00341D07"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
    Public Interface IOleControl
        Sub GetControlInfo(ByVal pCI As IntPtr)
        Sub OnMnemonic(ByVal pMsg As IntPtr)
        Sub OnAmbientPropertyChange(ByVal dispID As Integer)
    End Interface

    ''' <summary>
    ''' POINT 構造体（IDocHostShowUI.ShowHelp のマウス位置）
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure tagPOINT
        Public x As Integer
        Public y As Integer
    End Structure

End Namespace

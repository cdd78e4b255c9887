' Makes a WinForms WebBrowser's ActiveX object use this control as its OLE client site, so the
' browser calls back here for help and message-box UI and for the download-control ambient
' property. The constructor registers the site. After that, browser requests for help or message
' boxes come in through the IDocHostShowUI methods. Each request is wrapped in an event-args
' object and raised as ShowHelp or ShowMessage, and the handler's Handled flag becomes the 0 or 1
' result returned to the browser. The download flags live in _DlControl and are read through a
' member tagged with the ambient dispid. Changing them through DlControl notifies the browser and
' reloads the page.
Imports System.Runtime.InteropServices

Namespace PatStoryCommon

    ''' <summary>
    ''' COM visibility lets the browser call into this object through the client-site interfaces
    ''' and, by dispid, the ambient-property member.
    ''' </summary>
    <ComVisible(True)>
    Public Class WebBrowserController
        Inherits System.Windows.Forms.Control
        Implements IOleClientSite, IDocHostShowUI

        ''' <summary>
        ''' The wrapped browser, whose ActiveXInstance is used here for site registration and later
        ''' for ambient-change notification and refresh.
        ''' </summary>
        Private _WebBrowser As System.Windows.Forms.WebBrowser

        ''' <summary>
        ''' Needs the browser's ActiveXInstance to exist already. If it is Nothing, the CType yields
        ''' Nothing and the SetClientSite call throws a NullReferenceException.
        ''' </summary>
        Public Sub New(ByVal WebBrowser As System.Windows.Forms.WebBrowser)
            _WebBrowser = WebBrowser
            CType(_WebBrowser.ActiveXInstance, IOleObject).SetClientSite(Me)
        End Sub


#Region "MyShowHelpEvent"

        Public Delegate Sub ShowHelpEventHandler(ByVal sender As Object, ByVal e As ShowHelpEventArgs)

        Public Event ShowHelp As ShowHelpEventHandler


        ''' <summary>
        ''' Every value except Handled and DispatchObjectHit is fixed by the constructor through
        ''' private setters, so handlers can only report back through those two.
        ''' </summary>
        Public Class ShowHelpEventArgs

            ''' <summary>
            ''' False by default, so with no subscriber or a handler that leaves it alone, ShowHelp
            ''' returns 1.
            ''' </summary>
            Private _handled As Boolean = False

            Public Property Handled() As Boolean
                Get
                    Return _handled
                End Get
                Set(value As Boolean)
                    _handled = value
                End Set
            End Property


            Public Property Handle() As IntPtr
                Get
                    Return _hwnd
                End Get
                Private Set(value As IntPtr)
                    _hwnd = value
                End Set
            End Property
            Private _hwnd As IntPtr

            Public Property HelpFile() As String
                Get
                    Return _pszHelpFile
                End Get
                Private Set(value As String)
                    _pszHelpFile = value
                End Set
            End Property
            Private _pszHelpFile As String

            Public Property Command() As UInteger
                Get
                    Return _uCommand
                End Get
                Private Set(value As UInteger)
                    _uCommand = value
                End Set
            End Property
            Private _uCommand As UInteger

            Public Property Data() As UInteger
                Get
                    Return _dwData
                End Get
                Private Set(value As UInteger)
                    _dwData = value
                End Set
            End Property
            Private _dwData As UInteger

            Public Property Mouse() As Point
                Get
                    Return _ptMouse
                End Get
                Private Set(value As Point)
                    _ptMouse = value
                End Set
            End Property
            Private _ptMouse As Point

            ''' <summary>
            ''' The only writable request value; IDocHostShowUI_ShowHelp reads it back into its
            ''' pDispatchObjectHit parameter after the event is raised.
            ''' </summary>
            Public Property DispatchObjectHit() As Object
                Get
                    Return _pDispatchObjectHit
                End Get
                Set(value As Object)
                    _pDispatchObjectHit = value
                End Set
            End Property
            Private _pDispatchObjectHit As Object

            Public Sub New(ByVal hwnd As IntPtr, ByVal pszHelpFile As String,
                           ByVal uCommand As UInteger, ByVal dwData As UInteger,
                           ByVal ptMouse As Point, ByVal pDispatchObjectHit As Object)
                Handle = hwnd
                HelpFile = pszHelpFile
                Command = uCommand
                Data = dwData
                Mouse = ptMouse
                DispatchObjectHit = pDispatchObjectHit
            End Sub


        End Class


#End Region


#Region "MyShowMessageEvent"

        Public Delegate Sub ShowMessageEventHandler(ByVal sender As Object, ByVal e As ShowMessageEventArgs)

        Public Event ShowMessage As ShowMessageEventHandler


        ''' <summary>
        ''' Carries one message-box request to handlers; Handled and Result are the only values they
        ''' can set.
        ''' </summary>
        Public Class ShowMessageEventArgs

            ''' <summary>
            ''' False by default, so unless a handler sets it, ShowMessage returns 1.
            ''' </summary>
            Private _handled As Boolean = False

            Public Property Handled() As Boolean
                Get
                    Return _handled
                End Get
                Set(value As Boolean)
                    _handled = value
                End Set
            End Property


            Public Property Handle() As IntPtr
                Get
                    Return _hwnd
                End Get
                Private Set(value As IntPtr)
                    _hwnd = value
                End Set
            End Property
            Private _hwnd As IntPtr

            Public Property Text() As String
                Get
                    Return _lpstrText
                End Get
                Private Set(value As String)
                    _lpstrText = value
                End Set
            End Property
            Private _lpstrText As String

            Public Property Caption() As String
                Get
                    Return _lpstrCaption
                End Get
                Private Set(value As String)
                    _lpstrCaption = value
                End Set
            End Property
            Private _lpstrCaption As String

            Public Property Type() As MsgBoxStyle
                Get
                    Return _dwType
                End Get
                Private Set(value As MsgBoxStyle)
                    _dwType = value
                End Set
            End Property
            Private _dwType As MsgBoxStyle

            Public Property HelpFile() As String
                Get
                    Return _lpstrHelpFile
                End Get
                Private Set(value As String)
                    _lpstrHelpFile = value
                End Set
            End Property
            Private _lpstrHelpFile As String

            Public Property HelpContext() As UInteger
                Get
                    Return _dwHelpContext
                End Get
                Private Set(value As UInteger)
                    _dwHelpContext = value
                End Set
            End Property
            Private _dwHelpContext As UInteger

            ''' <summary>
            ''' Starts as the incoming lpResult and is copied back to the caller's ByRef lpResult
            ''' after the event, whether or not Handled is set.
            ''' </summary>
            Public Property Result() As Integer
                Get
                    Return _lpResult
                End Get
                Set(value As Integer)
                    _lpResult = value
                End Set
            End Property
            Private _lpResult As Integer

            ''' <summary>
            ''' lpResult is only read here; the copy-back happens in IDocHostShowUI_ShowMessage.
            ''' </summary>
            Public Sub New(ByVal hwnd As IntPtr, ByVal lpstrText As String,
                           ByVal lpstrCaption As String, ByVal dwType As MsgBoxStyle,
                           ByVal lpstrHelpFile As String, ByVal dwHelpContext As UInteger,
                           ByRef lpResult As Integer)
                Handle = hwnd
                Text = lpstrText
                Caption = lpstrCaption
                Type = dwType
                HelpFile = lpstrHelpFile
                HelpContext = dwHelpContext
                Result = lpResult
            End Sub

        End Class


#End Region

#Region "Enums"

        ''' <summary>
        ''' Bit flags combined with Or into _DlControl. OFFLINE and OFFLINEIFNOTCONNECTED share one
        ''' value, so a test for either one matches both.
        ''' </summary>
        Public Enum DLCTL
            BGSOUNDS = 64
            DLIMAGES = 16
            DOWNLOADONLY = 2048
            FORCEOFFLINE = 268435456
            NO_BEHAVIORS = 32768
            NO_CLIENTPULL = 536870912
            NO_DLACTIVEXCTLS = 1024
            NO_FRAMEDOWNLOAD = 4096
            NO_JAVA = 256
            NO_METACHARSET = 65536
            NO_RUNACTIVEXCTLS = 512
            NO_SCRIPTS = 128
            OFFLINE = &H80000000
            OFFLINEIFNOTCONNECTED = &H80000000
            PRAGMA_NO_CACHE = 16384
            RESYNCHRONIZE = 8192
            SILENT = 1073741824
            URL_ENCODING_DISABLE_UTF8 = 131072
            URL_ENCODING_ENABLE_UTF8 = 262144
            VIDEOS = 32
        End Enum

#End Region

        ''' <summary>
        ''' Used both as the DispId on the read method and as the argument to the change
        ''' notification, so the two always refer to the same property.
        ''' </summary>
        Const DISPID_AMBIENT_DLCONTROL = (-5512)
        ''' <summary>
        ''' By default images, videos and background sounds are set and every other flag is clear,
        ''' which gives 16 Or 32 Or 64 = 112.
        ''' </summary>
        Private _DlControl As DLCTL = DLCTL.DLIMAGES Or DLCTL.VIDEOS Or DLCTL.BGSOUNDS

        ''' <summary>
        ''' The browser reads this through IDispatch by dispid, not by name, so the method name is
        ''' irrelevant to it. The flags are returned as their Integer value.
        ''' </summary>
        <DispId(DISPID_AMBIENT_DLCONTROL)>
        Public Function Didpid_Ambient_DlControl() As Integer
            Return _DlControl
        End Function

        ''' <summary>
        ''' The setter stores the value first, then notifies, then refreshes. This order means that
        ''' when the browser re-queries the ambient property during the reload, it already sees the
        ''' new flags.
        ''' </summary>
        Public Property DlControl() As DLCTL
            Get
                Return _DlControl
            End Get
            Set(value As DLCTL)
                _DlControl = value
                OnAmbientPropertyChange()
                _WebBrowser.Refresh()
            End Set
        End Property

        ''' <summary>
        ''' Tells the control, through its IOleControl interface, that the download-control ambient
        ''' property changed, so it reads Didpid_Ambient_DlControl again.
        ''' </summary>
        Private Sub OnAmbientPropertyChange()
            CType(_WebBrowser.ActiveXInstance.Application, IOleControl).OnAmbientPropertyChange(DISPID_AMBIENT_DLCONTROL)
        End Sub

        ''' <summary>
        ''' Converts the tagPOINT to a Point for the event args. The return value is 0 if a handler
        ''' set Handled and 1 otherwise, the same convention ShowMessage uses.
        ''' </summary>
        Private Function IDocHostShowUI_ShowHelp(ByVal hwnd As IntPtr, ByVal pszHelpFile As String, ByVal uCommand As UInteger, ByVal dwData As UInteger, ByVal ptMouse As tagPOINT, ByVal pDispatchObjectHit As Object) As Integer Implements IDocHostShowUI.ShowHelp
            Dim showHelpEventArgs = New ShowHelpEventArgs(hwnd, pszHelpFile, uCommand, dwData, New Point(ptMouse.x, ptMouse.y), pDispatchObjectHit)
            RaiseEvent ShowHelp(Me, showHelpEventArgs)
            pDispatchObjectHit = showHelpEventArgs.DispatchObjectHit
            Return If(showHelpEventArgs.Handled, 0, 1)
        End Function

        'Return Codes from MSDN: S_OK The host displayed some UI. S_FALSE The host did not display any UI.  MSHTML displays its own implementation of the method. 
        Private Function IDocHostShowUI_ShowMessage(ByVal hwnd As IntPtr, ByVal lpstrText As String, ByVal lpstrCaption As String, ByVal dwType As Microsoft.VisualBasic.MsgBoxStyle, ByVal lpstrHelpFile As String, ByVal dwHelpContext As UInteger, ByRef lpResult As Integer) As Integer Implements IDocHostShowUI.ShowMessage
            ' The incoming lpResult is passed in so a handler that does not set Result leaves the
            ' caller's value as it was.
            Dim showMessageEventArgs = New ShowMessageEventArgs(hwnd, lpstrText, lpstrCaption, dwType, lpstrHelpFile, dwHelpContext, lpResult)
            RaiseEvent ShowMessage(Me, showMessageEventArgs)
            ' For example, if a handler sets Result to 1 and Handled to True, the caller gets
            ' lpResult = 1 and a return of 0.
            lpResult = showMessageEventArgs.Result
            '0 (S_OK) if we handled the UI and 1 (S_FALSE) to let MSHTML handle it

            'So we actually return a lowest common denominator success, escentially a boolean. S_OK Host handled it. S_FALSE Host did not handle it relying on MSHTML to.

            Return If(showMessageEventArgs.Handled, 0, 1)
        End Function

#Region "IOleClientSite methods we dont implement."

        ''' <summary>
        ''' Empty body, so ppContainer is left as passed in.
        ''' </summary>
        Sub GetContainer(ByRef ppContainer As Object) Implements IOleClientSite.GetContainer

        End Sub

        ''' <summary>
        ''' Empty body, so ppmk is left as passed in and the moniker arguments are ignored.
        ''' </summary>
        Sub GetMoniker(ByVal dwAssign As Integer, ByVal dwWhichMoniker As Integer, ByRef ppmk As Object) Implements IOleClientSite.GetMoniker

        End Sub

        ''' <summary>
        ''' The show or hide notification from the object is ignored.
        ''' </summary>
        Sub OnShowWindow(ByVal fShow As Boolean) Implements IOleClientSite.OnShowWindow

        End Sub

        ''' <summary>
        ''' Layout requests are ignored; the WebBrowser control handles its own sizing.
        ''' </summary>
        Sub RequestNewObjectLayout() Implements IOleClientSite.RequestNewObjectLayout

        End Sub

        ''' <summary>
        ''' Save requests are ignored; nothing is persisted.
        ''' </summary>
        Sub SaveObject() Implements IOleClientSite.SaveObject

        End Sub

        ''' <summary>
        ''' Requests to make the object visible are ignored.
        ''' </summary>
        Sub ShowObject() Implements IOleClientSite.ShowObject

        End Sub

#End Region


    End Class

End Namespace

' 代替部品（スタンドイン）: WebBrowser の ActiveX オブジェクト（IWebBrowser2.Application・IOleObject・IOleControl の面）
'   描画エンジンがないので、クライアントサイト（WebBrowserController）を受け取って持つだけ。スクリプトも
'   ダウンロードもしないので、環境プロパティ（DLCONTROL）の変更通知で変えることはない。
'   組み込む側（アドイン／AddInDBMng_CW）の名前空間に入り、その宣言（PatStoryCommon）を実装する。
Friend Class WebBrowserOleObject
    Implements PatStoryCommon.IOleObject, PatStoryCommon.IOleControl

    ''' <summary>設定されたクライアントサイト</summary>
    Friend m_site As PatStoryCommon.IOleClientSite

    ''' <summary>オートメーションのオブジェクト（自分自身）</summary>
    Public ReadOnly Property Application As Object
        Get
            Return Me
        End Get
    End Property

    Public Sub SetClientSite(pClientSite As PatStoryCommon.IOleClientSite) Implements PatStoryCommon.IOleObject.SetClientSite
        m_site = pClientSite
    End Sub

    Public Sub GetControlInfo(pCI As IntPtr) Implements PatStoryCommon.IOleControl.GetControlInfo
    End Sub

    Public Sub OnMnemonic(pMsg As IntPtr) Implements PatStoryCommon.IOleControl.OnMnemonic
    End Sub

    ''' <summary>
    ''' The ID is ignored, while the real browser control rereads changed ambient properties such as
    ''' download control.
    ''' </summary>
    Public Sub OnAmbientPropertyChange(dispID As Integer) Implements PatStoryCommon.IOleControl.OnAmbientPropertyChange
    End Sub
End Class

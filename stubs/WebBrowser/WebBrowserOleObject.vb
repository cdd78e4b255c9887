' 代替部品（スタンドイン）: WebBrowser の ActiveX オブジェクト（IOleObject の面）
'   描画エンジンがないので、クライアントサイト（WebBrowserController）を受け取って持つだけ。
'   組み込む側（アドイン／AddInDBMng_CW）の名前空間に入り、その IOleObject 宣言（PatStoryCommon）を実装する。
Friend Class WebBrowserOleObject
    Implements PatStoryCommon.IOleObject

    ''' <summary>設定されたクライアントサイト</summary>
    Friend m_site As PatStoryCommon.IOleClientSite

    Public Sub SetClientSite(pClientSite As PatStoryCommon.IOleClientSite) Implements PatStoryCommon.IOleObject.SetClientSite
        m_site = pClientSite
    End Sub
End Class

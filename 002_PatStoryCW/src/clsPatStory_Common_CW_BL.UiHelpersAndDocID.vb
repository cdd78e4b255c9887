' Offers shared helpers for the Windows Forms screens and a nested document-number class. The
' helpers fill a font combo box, reject printers whose printable width is too narrow, show a
' message dialog, link a help menu item to a product help page, and compare a colour's luminance
' with a threshold. SetHelpMenuPara must run before WebHelpMenu_Click can fire, because it stores
' the URL in the item's Tag and attaches the handler. PatentDocID turns a document-type key plus a
' number into a prefixed number string, passes it to GetDocID, and then formats the stored ID
' through its properties.
Option Explicit On

Public Partial Class clsPatStory_Common_CW_BL

#Region "定数"


    '' 定数定義

#End Region

#Region "構造体"

    ''' <summary>文字位置情報</summary>
    Public Structure KEYWORD_POS
        ''' <summary>ID（memberID,seqNo)</summary>
        Dim ID As String

        ''' <summary>対象の文字列</summary>
        Dim KeyWord As String

        ''' <summary>文字列先頭位置</summary>
        Dim Pos As Integer

        ''' <summary>該当文字列関連テキスト</summary>
        Dim Text As String

        ''' <summary>
        ''' Records the ID, keyword and position, and starts Text as an empty string rather than
        ''' Nothing, so a value built here can be concatenated without a null check.
        ''' </summary>
        Public Sub New(ByVal strID_In As String,
                       ByVal strKeyWord_In As String,
                       ByVal intPos_In As Integer)

            Me.ID = strID_In
            Me.KeyWord = strKeyWord_In
            Me.Pos = intPos_In
            Me.Text = ""
        End Sub

        ''' <summary>
        ''' This is a Structure, so Return Me hands back a copy. That allows chaining such as New
        ''' KEYWORD_POS(id, kw, pos).SetText(t). On an element read from a list, only the returned
        ''' copy carries the new Text.
        ''' </summary>
        Public Function SetText(ByVal strText As String) As KEYWORD_POS
            Me.Text = strText

            Return Me
        End Function

    End Structure

#End Region

#Region "公開関数"

    ''' <summary>
    ''' フォント取得
    ''' </summary>
    ''' <param name="cbo"></param>
    ''' <param name="strDefaultName"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetFontNameComboBox(ByVal cbo As ComboBox, Optional ByVal strDefaultName As String = "")

        ' The family names are copied into a plain list inside the Using block, so the combo box
        ' never holds the font collection after it is disposed.
        Dim ltmp As List(Of String)
        Using ifc As New System.Drawing.Text.InstalledFontCollection()
            ltmp = (From ff In ifc.Families Select ff.Name).ToList
        End Using
        ' The list is bound as the DataSource, so the items come from the binding and are not
        ' added one by one.
        cbo.DataSource = ltmp

        ' An empty default skips the selection step. A default that is not an installed family is
        ' ignored rather than raising an error, and the selection is left to the binding.
        If strDefaultName <> "" Then
            If ltmp.Contains(strDefaultName) Then
                cbo.SelectedItem = strDefaultName
            End If
        End If

    End Sub

    ''' <summary>
    ''' 印字エリアが狭くないか判定
    ''' </summary>
    ''' <param name="pd">対象プリント情報</param>
    ''' <param name="frmOwner">親画面</param>
    ''' <returns>判定結果</returns>
    ''' <remarks></remarks>
    Public Shared Function IsAvailablePrintingWidth(pd As System.Drawing.Printing.PrintDocument, ByVal frmOwner As Form) As Boolean

        ' 印字幅が狭い場合にエラー表示する
        Try
            ' PageSettings measures Bounds and Margins in hundredths of an inch. For A4 portrait,
            ' the width is 827 and the default margins are 100 each. That gives a usable width of
            ' 627, which passes the 500 check.
            Dim currentPageSetting As Printing.PageSettings = pd.DefaultPageSettings
            Dim X As Integer = currentPageSetting.Bounds.Width - currentPageSetting.Margins.Left - currentPageSetting.Margins.Right

            ' Only the too-narrow case shows a warning to the user. The printer-error path below
            ' returns False silently.
            If X < 500 Then
                clsPatStory_Msg_CW.ShowMsg(frmOwner, clsPatStory_Msg_CW.MSG_TYPE.WAR, "确认", "打印机的印字范围不足" & vbNewLine & "（推荐A4以上）")
                Return False
            End If
            currentPageSetting = Nothing
        Catch ex As System.Drawing.Printing.InvalidPrinterException
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' メッセージ表示
    ''' </summary>
    ''' <param name="wOwner"></param>
    ''' <param name="strKey"></param>
    ''' <param name="msgType"></param>
    ''' <param name="strTitle"></param>
    ''' <param name="strMsg"></param>
    ''' <param name="args"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ShowRejectableMsg(ByVal wOwner As IWin32Window, ByVal strKey As String, _
                                             ByVal msgType As clsPatStory_Msg_CW.MSG_TYPE, ByVal strTitle As String, ByVal strMsg As String, _
                                             ByVal ParamArray args() As String) As DialogResult

        ' Cancel is only a starting value. The result of dlg.ShowMsg always replaces it unless
        ' that call throws, and then the exception propagates.
        Dim ret As DialogResult = DialogResult.Cancel

        ' The dialog is created per call and disposed by the Using block after ShowMsg returns.
        Using dlg As New dlgExMsgBox_CW
            ret = dlg.ShowMsg(wOwner, strKey, msgType, strTitle, strMsg, args)
        End Using

        Return ret

    End Function

    ''' <summary>
    ''' ヘルプを各々のWebを開く
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Shared Sub WebHelpMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The URL travels in the menu item's Tag, which SetHelpMenuPara sets before this handler
        ' is attached.
        Dim tsi As PatStoryCommon.ExToolStripMenuItem = TryCast(sender, PatStoryCommon.ExToolStripMenuItem)
        Dim strURL As String
        Dim psi As System.Diagnostics.ProcessStartInfo

        Try
            ' CStr of a Nothing Tag yields an empty string, so an item without a URL does nothing.
            strURL = CStr(tsi.Tag)
            If strURL <> "" Then
                ' Launches Internet Explorer by executable name and passes the URL as its
                ' command-line argument, rather than opening the URL through the shell's default
                ' handler.
                psi = New System.Diagnostics.ProcessStartInfo("IExplore")
                psi.Arguments = strURL
                psi.WindowStyle = ProcessWindowStyle.Normal

                System.Diagnostics.Process.Start(psi)
            End If

        Catch ex As Exception
            ' The error dialog's owner is taken from the item's Value. When Value is not a Form,
            ' TryCast gives Nothing and the message has no owner.
            clsPatStory_Msg_CW.ShowErr(TryCast(tsi.Value, Form), "clsPatStory_Common_BL.WebHelpMenu_Click", ex)

        End Try
    End Sub

    ''' <summary>
    ''' 適切なWEBサイトのURLをセットする
    ''' </summary>
    ''' <param name="tsi"></param>
    ''' <remarks></remarks>
    Private Shared Sub SetHelpMenuPara(ByVal tsi As PatStoryCommon.ExToolStripMenuItem, ByVal strProductID As String)
        ' Product IDs that match no Case keep this empty string. The item then gets an empty Tag
        ' and no click handler.
        Dim strURL As String = ""

        ' Pairs of product IDs on one Case line share a help page. For example, APP_ID_APP and
        ' APP_ID_P_W both map to WEB_HELP_URL_APP.
        Select Case strProductID
            Case APP_ID_APP, APP_ID_P_W
                strURL = WEB_HELP_URL_APP
            Case APP_ID_L_A, APP_ID_L_AW
                strURL = WEB_HELP_URL_L_A
            Case APP_ID_L_B
                strURL = WEB_HELP_URL_L_B
            Case APP_ID_CHK
                strURL = WEB_HELP_URL_CHK
            Case APP_ID_L_S
                strURL = WEB_HELP_URL_L_S
            Case APP_ID_L_R
                strURL = WEB_HELP_URL_L_R
            Case APP_ID_L_T
                strURL = WEB_HELP_URL_L_T
            Case APP_ID_L_C
                strURL = WEB_HELP_URL_L_C
            Case APP_ID_L_G
                strURL = WEB_HELP_URL_L_G
            Case APP_ID_S_C
                strURL = WEB_HELP_URL_S_C
            Case APP_ID_RES
                strURL = WEB_HELP_URL_RES
            Case APP_ID_P_U
                strURL = WEB_HELP_URL_P_U
            Case APP_ID_L_P
                strURL = WEB_HELP_URL_L_P
            Case APP_ID_ANA
                strURL = WEB_HELP_URL_ANA
            Case APP_ID_P_M
                strURL = WEB_HELP_URL_P_M
            Case APP_ID_P_V
                strURL = WEB_HELP_URL_P_V
            Case APP_ID_P_MV
                strURL = WEB_HELP_URL_P_MV
            Case APP_ID_L_UV
                strURL = WEB_HELP_URL_L_UV
            Case APP_ID_L_MU
                strURL = WEB_HELP_URL_L_MU
            Case APP_ID_L_U
                strURL = WEB_HELP_URL_L_U
        End Select

        ' Tag is always overwritten, so calling this again with another product ID replaces the
        ' URL.
        tsi.Tag = strURL
        If strURL <> "" Then
            ' Each call with a known ID adds one more handler. Calling it twice on the same item
            ' would make a single click start the browser twice.
            AddHandler tsi.Click, AddressOf WebHelpMenu_Click
        End If
    End Sub

    ''' <summary>
    ''' 色が黒ではないかチェック
    ''' </summary>
    ''' <param name="bytR"></param>
    ''' <param name="bytG"></param>
    ''' <param name="bytB"></param>
    ''' <param name="dblTh"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function ExistColorData(ByVal bytR As Byte, ByVal bytG As Byte, ByVal bytB As Byte, Optional dblTh As Double = 0.95) As Boolean

        ' Returns True when the luminance is below the threshold fraction of full white. With the
        ' default 0.95, the cut-off is 242.25, so a pure white pixel (255,255,255) returns False
        ' only if GetLuminance gives 255 for it.
        Return GetLuminance(bytR, bytG, bytB) < 255.0 * dblTh

    End Function

#End Region

#Region "名前空間"
    Partial Public Class PatentDocID
#Region "定数"

        ''' <summary>
        ''' Names prefixed to the number by the first constructor, before the whole string goes to
        ''' GetDocID. Each kind of Japanese patent or utility model document has its own prefix.
        ''' </summary>
        Public Const DOC_TYPE_TOKKYO_SHUTSUGAN_NAME As String = "特愿"
        Public Const DOC_TYPE_TOKKYO_KOUKAI_NAME As String = "特开"
        Public Const DOC_TYPE_TOKKYO_KOUKOKU_NAME As String = "特公"
        Public Const DOC_TYPE_TOKKYO_KOUHYOU_NAME As String = "特表"
        Public Const DOC_TYPE_TOKKYO_SAIKOUHYOU_NAME As String = "再表"
        Public Const DOC_TYPE_TOKKYO_TOROKU_NAME As String = "专利"
        Public Const DOC_TYPE_JITSUYOU_SHUTSUGAN_NAME As String = "实愿"
        Public Const DOC_TYPE_JITSUYOU_KOUKAI_NAME As String = "实开"
        Public Const DOC_TYPE_JITSUYOU_KOUKOKU_NAME As String = "实公"
        Public Const DOC_TYPE_JITSUYOU_KOUHYOU_NAME As String = "实示"
        Public Const DOC_TYPE_JITSUYOU_TOROKU_NAME As String = "实登"

        ''' <summary>利用対象国別　特許WO版</summary>
        Public Const DOC_TYPE_TOKKYO_WO1_NAME As String = "WO"

        ''' <summary>利用対象国別　特許WO版（アナライザー対応・専利(特許）シートの扱いを特許と同じにした場合)</summary>
        Public Const DOC_TYPE_TOKKYO_WO2_NAME As String = "专利W" & "O"

        ' Foreign

        ''' <summary>米国資料種別: 特許出願公開（'パテントマップ取得WebPageで同一）</summary>
        Public Const DOC_TYPE_F_US_A1_NAME As String = "美国专利申请公开"

        ''' <summary>米国資料種別: 特許（'パテントマップ取得WebPageで同一）</summary>
        Public Const DOC_TYPE_F_US_B_NAME As String = "美国专利"

        ' Foreign

        ''' <summary>国際公開公報登録キー</summary>
        Public Const DOC_TYPE_F_WO_A1_NAME As String = "国际公开"


        ' Foreign
        ''' <summary>欧州専利出願公表登録キー</summary>
        Public Const DOC_TYPE_F_EP_A1_NAME As String = "欧州专利申请公开 "

        ''' <summary>欧州専利登録キー</summary>
        Public Const DOC_TYPE_F_EP_B1_NAME As String = "欧州专利"


        ''' <summary>GB資料種別: 特許出願公開（'パテントマップ取得WebPageで同一）</summary>
        Public Const DOC_TYPE_F_GB_A_NAME As String = "英国专利申请公开"

        ''' <summary>GB資料種別: 特許（'パテントマップ取得WebPageで同一）</summary>
        Public Const DOC_TYPE_F_GB_B_NAME As String = "英国专利"


        ''' <summary>ドイツ登録キー：公開特許公報</summary>
        Public Const DOC_TYPE_F_DE_A1_NAME As String = "德国专利申请公开"
        ''' <summary>ドイツ登録キー：公開特許公報　２</summary>
        Public Const DOC_TYPE_F_DE_A2_NAME As String = "西德国专利申请公开"

        ''' <summary>ドイツ登録キー：公告特許公報　誤植 DE 1</summary>
        Public Const DOC_TYPE_F_DE_B3_NAME As String = "独国特許発明"

        ''' <summary>ドイツ登録キー：公告特許公報</summary>
        Public Const DOC_TYPE_F_DE_B1_NAME As String = "西德国专利申请公告"

        ''' <summary>ドイツ登録キー：公告特許公報　2</summary>
        Public Const DOC_TYPE_F_DE_C1_NAME As String = "西独国特許"

        ''' <summary>フランス資料種別: 特許発明</summary>
        Public Const DOC_TYPE_F_FR_A_NAME As String = "法国专利发明"
        ''' <summary>フランス資料種別: 特許出願公開</summary>
        Public Const DOC_TYPE_F_FR_A1_NAME As String = "法国专利申请公开"
        ''' <summary>フランス資料種別: 追加特許公開</summary>
        Public Const DOC_TYPE_F_FR_A2_NAME As String = "法国追加专利公开"
        ''' <summary>フランス資料種別: 実用新案証公開</summary>
        Public Const DOC_TYPE_F_FR_A3_NAME As String = "法国实用新型证公开"
        ''' <summary>フランス資料種別: 追加実用新案公開</summary>
        Public Const DOC_TYPE_F_FR_A4_NAME As String = "法国追加实用新型公开"
        ''' <summary>フランス資料種別: 追加特許発明</summary>
        Public Const DOC_TYPE_F_FR_A6_NAME As String = "法国追加专利发明"
        ''' <summary>フランス資料種別: 実用新案証特許発明</summary>
        Public Const DOC_TYPE_F_FR_A7_NAME As String = "法国实用新型证专利发明"
        ''' <summary>フランス資料種別: 追加実用新案証特許</summary>
        Public Const DOC_TYPE_F_FR_A8_NAME As String = "法国追加实用新型证专利"

        ''' <summary>特許出願登録キー</summary>
        Public Const DOC_TYPE_TOKKYO_SHUTSUGAN_KEY As String = "BX"

        ''' <summary>特許公開登録キー</summary>
        Public Const DOC_TYPE_TOKKYO_KOUKAI_KEY As String = "A"

        ''' <summary>特許公報登録キー</summary>
        Public Const DOC_TYPE_TOKKYO_KOUKOKU_KEY As String = "B"

        ''' <summary>特許公表登録キー</summary>
        Public Const DOC_TYPE_TOKKYO_KOUHYOU_KEY As String = "A"

        ''' <summary>特許再公表登録キー</summary>
        Public Const DOC_TYPE_TOKKYO_SAIKOUHYOU_KEY As String = "A1"

        ''' <summary>特許登録キー</summary>
        Public Const DOC_TYPE_TOKKYO_TOROKU_KEY As String = "B"

        ''' <summary>実用新案出願登録キー</summary>
        Public Const DOC_TYPE_JITSUYOU_SHUTSUGAN_KEY As String = "UX"

        ''' <summary>実用新案公開(全文)登録キー</summary>
        Public Const DOC_TYPE_JITSUYOU_ZENBUN_KEY As String = "U1"

        ''' <summary>実用新案公開登録キー</summary>
        Public Const DOC_TYPE_JITSUYOU_KOUKAI_KEY As String = "U"

        ''' <summary>実用新案公報登録キー</summary>
        Public Const DOC_TYPE_JITSUYOU_KOUKOKU_KEY As String = "Y"

        ''' <summary>実用新案公表登録キー</summary>
        Public Const DOC_TYPE_JITSUYOU_KOUHYOU_KEY As String = "U"

        ''' <summary>実用新案登録キー</summary>
        Public Const DOC_TYPE_JITSUYOU_TOROKU_KEY As String = "Y"

        ''' <summary>登録実用新案登録キー</summary>
        Public Const DOC_TYPE_TOROKU_JITSUYOU_KEY As String = "U"

        ' Foreign
        ''' <summary>米国登録キー</summary>
        Public Const DOC_TYPE_F_US_A1_KEY As String = "A1"

        ''' <summary>米国登録キー：公開＋登録="A/B"(同じキーが２回帰ってくる）と："Bであるものは１である」</summary>
        Public Const DOC_TYPE_F_US_AB_KEY As String = "A/B"

        ''' <summary>PCT出願登録キー: WO-A</summary>
        Public Const DOC_TYPE_F_WO_A_KEY As String = "A"

        ''' <summary>欧州専利出願公表登録キー</summary>
        Public Const DOC_TYPE_F_EP_A_KEY As String = "A"

        ''' <summary>欧州専利登録キー</summary>
        Public Const DOC_TYPE_F_EP_B_KEY As String = "B"


        ''' <summary>GB登録キー(公開)</summary>
        Public Const DOC_TYPE_F_GB_A_KEY As String = "A"

        ' Foreign
        ''' <summary>ドイツ登録キー(公開）</summary>
        Public Const DOC_TYPE_F_DE_A_KEY As String = "A"

        ''' <summary>ドイツ登録キー：登録</summary>
        Public Const DOC_TYPE_F_DE_B_KEY As String = "B"

        ''' <summary>ドイツ登録キー：C</summary>
        Public Const DOC_TYPE_F_DE_C_KEY As String = "C"

        ''' <summary>フランス登録キー</summary>
        Public Const DOC_TYPE_F_FR_A_KEY As String = "A"

        ''' <summary>国キー　日本</summary>
        Public Const DOC_COUNTRY_JP_KEY As String = "JP"

        ''' <summary>国キー　米国</summary>
        Public Const DOC_COUNTRY_US_KEY As String = "US"

        ''' <summary>国キー　欧州</summary>
        Public Const DOC_COUNTRY_EP_KEY As String = "EP"
        ''' <summary>国キーWO</summary>
        Public Const DOC_COUNTRY_WO_KEY As String = "WO"

        ''' <summary>国キー 中国</summary>
        Public Const DOC_COUNTRY_CN_KEY As String = "CN"

        ''' <summary>国キー 韓国</summary>
        Public Const DOC_COUNTRY_KR_KEY As String = "KR"


        ''' <summary>国キーGB</summary>
        Public Const DOC_COUNTRY_GB_KEY As String = "GB"

        ''' <summary>国キーDE</summary>
        Public Const DOC_COUNTRY_DE_KEY As String = "DE"

        ''' <summary>国キーFR</summary>
        Public Const DOC_COUNTRY_FR_KEY As String = "FR"

        ''' <summary>国キーCH</summary>
        Public Const DOC_COUNTRY_CH_KEY As String = "CH"


        ''' <summary>国キーCA</summary>
        Public Const DOC_COUNTRY_CA_KEY As String = "CA"


#End Region

#Region "style doc no (JPO,US,PCT)"

        ''' <summary>
        ''' Matches a run of six or more digits anywhere in a string. It has no anchors.
        ''' </summary>
        Private Const DOC_NO_PATTERN As String = "\d{6,}"

#End Region

#Region "メンバー変数"

        ''' <summary>
        ''' State filled in by GetDocID. Every field starts empty or False, so an unrecognised type
        ''' key in the first constructor leaves the object with these defaults.
        ''' </summary>
        Private m_strAssort As String = ""
        Private m_strID As String = ""
        Private m_strDocID As String = ""
        Private m_strSearchKey As String = ""
        Private m_strPrefix As String = ""
        Private m_blnIsForeign As Boolean = False
        Private m_strCountry As String = ""

#End Region

#Region "Constracter"

        ''' <summary>
        ''' コンストラクタ（資料名＋番号）
        ''' </summary>
        ''' <param name="strAssort">資料名</param>
        ''' <param name="strDocNo">資料番号</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal strAssort As String, ByVal strDocNo As String, _
                       Optional ByVal blnExact As Boolean = False)

            ' 初期化
            Dim blnTokkyo As Boolean
            Dim strPatNo As String = ""

            ' Both inputs are trimmed, so a key such as " B " still matches its Case below.
            strAssort = Trim(strAssort)
            strDocNo = Trim(strDocNo)

            ' 資料名をフル記載
            Select Case strAssort
                ' Several type constants share the same key letter. Only the first matching Case
                ' applies, so the order of these Cases decides the result. For example, "B" is
                ' both the examined-patent key and the registration key, and the number's form
                ' separates them.
                Case DOC_TYPE_JITSUYOU_KOUKOKU_KEY
                    blnTokkyo = False
                    ' A number made only of digits counts as a registration. For example, "Y" with
                    ' "3012345" gives "实登3012345", while "Y" with "S45-1234" gives "实公S45-1234".
                    ' The "" & guards against Nothing.
                    If System.Text.RegularExpressions.Regex.IsMatch("" & strDocNo, "^\d+$") = True Then
                        strPatNo = DOC_TYPE_JITSUYOU_TOROKU_NAME
                    Else
                        strPatNo = DOC_TYPE_JITSUYOU_KOUKOKU_NAME
                    End If
                Case DOC_TYPE_TOKKYO_KOUKOKU_KEY
                    blnTokkyo = True
                    ' The same digits-only rule for patents: "B" with "5123456" becomes
                    ' "专利5123456", and any number containing letters or symbols gets "特公".
                    If System.Text.RegularExpressions.Regex.IsMatch("" & strDocNo, "^\d+$") = True Then
                        strPatNo = DOC_TYPE_TOKKYO_TOROKU_NAME
                    Else
                        strPatNo = DOC_TYPE_TOKKYO_KOUKOKU_NAME
                    End If

                Case DOC_TYPE_TOKKYO_KOUKAI_KEY
                    blnTokkyo = True
                    ' IsKouhyou decides between the "特表" and "特开" prefixes for "A"-keyed numbers.
                    If IsKouhyou(strDocNo) Then
                        strPatNo = DOC_TYPE_TOKKYO_KOUHYOU_NAME
                    Else
                        strPatNo = DOC_TYPE_TOKKYO_KOUKAI_NAME
                    End If

                Case DOC_TYPE_JITSUYOU_KOUKAI_KEY
                    blnTokkyo = False
                    ' The digits-only test runs before IsKouhyou, so a purely numeric number
                    ' becomes "实登" even if IsKouhyou would also accept it.
                    If System.Text.RegularExpressions.Regex.IsMatch("" & strDocNo, "^\d+$") = True Then
                        strPatNo = DOC_TYPE_JITSUYOU_TOROKU_NAME
                    ElseIf IsKouhyou(strDocNo) Then
                        strPatNo = DOC_TYPE_JITSUYOU_KOUHYOU_NAME
                    Else
                        strPatNo = DOC_TYPE_JITSUYOU_KOUKAI_NAME
                    End If

                ' No prefix is chosen here, so strPatNo stays empty and the bare number goes on to
                ' GetDocID as a patent.
                Case DOC_TYPE_F_US_A1_KEY
                    blnTokkyo = True

                ' Any other key leaves the constructor before GetDocID runs, so every field keeps
                ' its initial value. An empty Country then makes IsForeign return True.
                Case Else
                    Exit Sub

            End Select

            ' The chosen prefix and the trimmed number are joined with no separator. The next call
            ' hands this combined string to GetDocID together with the patent flag and the
            ' exactness option.
            strPatNo = strPatNo & strDocNo


            ' 特許番号コンストラクタ呼出
            GetDocID(strPatNo, blnTokkyo, blnExact)

        End Sub


        ''' <summary>
        ''' コンストラクタ（特許番号）
        ''' </summary>
        ''' <param name="strPatentNo">特許番号文字列</param>
        ''' <param name="blnIsTokkyo">再掲にて補正許可する場合、特許コードから補う。（Listオプション時　特許の場合、実用は"2"に補正）</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal strPatentNo As String, Optional ByVal blnIsTokkyo As Boolean = True, _
                       Optional ByVal blnExact As Boolean = False)

            ' 特許番号コンストラクタ呼出
            GetDocID(strPatentNo, blnIsTokkyo, blnExact)

        End Sub

#End Region

#Region "Property"

        ''' <summary>資料名</summary>
        Public Property Assort() As String
            Get
                Return Me.m_strAssort
            End Get
            Set(ByVal value As String)
                Me.m_strAssort = value
            End Set
        End Property

        ''' <summary>資料名番号（文書用番号表示ID)</summary>
        Public ReadOnly Property DocID() As String
            Get
                ' Returns whatever GetDocID stored. It is empty when the first constructor exited
                ' early.
                Return Me.m_strDocID
            End Get
        End Property

        ''' <summary>索引と番号と特許コード(X)の合成(補正用）</summary>
        Public ReadOnly Property SearchKey() As String
            Get
                ' Returns the value GetDocID stored. It is an empty string until that call sets
                ' it.
                Return Me.m_strSearchKey
            End Get
        End Property

        ''' <summary>韓国、中国他外国資料</summary>
        Public ReadOnly Property IsForeign() As Boolean

            Get
                ' Computed from the country rather than m_blnIsForeign, so any country other than
                ' exactly "JP" counts as foreign, including an empty one.
                Return Not (Me.m_strCountry = DOC_COUNTRY_JP_KEY)
            End Get
        End Property

        ''' <summary>国</summary>
        Public ReadOnly Property Country() As String

            Get
                Return Me.m_strCountry
            End Get
        End Property

        ''' <summary>DocumentNo（番号部分をゼロ埋めし、元号を漢字に置換）</summary>
        Public ReadOnly Property DocumentNo() As String
            Get
                ' Seven-digit padding is used when the ID is all digits, and six-digit padding
                ' when it has a non-digit part. Only the trailing digits are padded.
                Dim strZeroFmt As String
                Dim intDocNo As Integer
                Dim m As System.Text.RegularExpressions.Match
                Dim s As String = Me.m_strID

                ' Example: ID "12345" is all digits, so it becomes "0012345". ID "H10123" is not,
                ' so its trailing "10123" becomes "010123".
                If System.Text.RegularExpressions.Regex.IsMatch("" & s, "^\d+$") = True Then
                    strZeroFmt = "0000000"
                Else
                    strZeroFmt = "000000"

                End If

                m = System.Text.RegularExpressions.Regex.Match("" & s, "\d+$")

                If m.Success Then
                    Dim strDocNo As String = m.Value

                    ' A trailing run too large for Integer fails TryParse, and the ID keeps its
                    ' original digits. Format only pads, so numbers longer than the pattern are
                    ' kept whole.
                    If Integer.TryParse(strDocNo, intDocNo) Then
                        strDocNo = Format(intDocNo, strZeroFmt)
                        s = System.Text.RegularExpressions.Regex.Replace("" & s, "\d+$", strDocNo)
                    End If

                End If

                ' 平成
                s = System.Text.RegularExpressions.Regex.Replace("" & s, "^H", "平")

                ' 昭和
                s = System.Text.RegularExpressions.Regex.Replace("" & s, "^S", "昭")

                ' Only a leading H or S is replaced, one of them at most, because the replaced
                ' character is no longer H or S. For example, "H010123" becomes "平010123". The
                ' prefix from m_strPrefix is then put in front.
                Return Me.m_strPrefix & s
            End Get
        End Property


#End Region

    End Class


#End Region

End Class

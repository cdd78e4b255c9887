' Shared UI helpers for the add-in. They hold one help-page URL constant per product ID, and
' SetHelpMenuPara picks the matching URL, stores it in a menu item's Tag and attaches
' WebHelpMenu_Click, which later opens that URL in an external process. The other helpers stand
' alone: filtering reference signs by their first character, filling a font combo box, checking
' the printable page width, showing a dialog and returning its result, and testing a colour
' against a luminance threshold. KEYWORD_POS is a small value type pairing an ID, a keyword, a
' position and text.
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports System.Text.RegularExpressions

Partial Public Class clsPatStory_Common_CW_BL

    ''' <summary>
    ''' 製品ID定義
    ''' </summary>
    ''' <remarks></remarks>
    ' 1 PatStory-App
    ' 2 PatStory-チェック
    ' 3 PatStory-応答
    ' 5 PatStory-分析（条文分析）
    ' 6 PatStory- 4法分析
    ' 7 PatStory-審決分析
    ' 8 PatStory-裁判所分析
    ' 9 PatStory-クレーム対比作成 
    ' 10 PatStory-明細書対比作成
    ' 11 PatStory-検索
    ' 12 PatStory-データ作成
    ' 38 PatStory-侧面分析
    ' 98 PatStory-分析（侧面分析）
    ' 126 PatStory-請求項合冊作成 
    ' 121 PatStory-明細書比較
    ' 122 PatStory-Ⅲユーザー別先行技術文献分類
    ' 123 PatStory-Ⅲユーザー別クレーム充足分類
    ' 124 PatStory-Ⅲポジション別クレーム充足分類
    ' 125 PatStory-Ⅲ属性別クレーム分類
    ' 131 PatStory +発明提案を抽出する
    ' 132 PatStory +機能文を見る～分類項目の確認
    ' 133 PatStory +機能文を見る～機能文の詳細

    ''' <summary>
    ''' ＷｅｂＨＥＬＰのＵＲＬ定義
    ''' </summary>
    ''' <remarks></remarks>
    ' 1 PatStory-App
    Public Const WEB_HELP_URL_APP As String = "http://support.example/patstory/app_help.html"
    ' 6 PatStory- 4法分析
    Public Const WEB_HELP_URL_L_A As String = "http://support.example/patstory/app_help_a.html"
    ' 7 PatStory-審決分析
    Public Const WEB_HELP_URL_L_B As String = "http://support.example/patstory/app_help_b.html"
    ' 8 PatStory-裁判所分析
    Public Const WEB_HELP_URL_L_R As String = "http://support.example/patstory/app_help_r.html"
    ' 2 PatStory-チェック
    Public Const WEB_HELP_URL_CHK As String = "http://support.example/patstory/check_help.html"
    ' 9 PatStory-クレーム対比作成 
    Public Const WEB_HELP_URL_L_C As String = "http://support.example/patstory/check_help_c.html"
    ' 10 PatStory-明細書対比作成
    Public Const WEB_HELP_URL_L_G As String = "http://support.example/patstory/check_help_g.html"
    ' 11 PatStory-検索
    Public Const WEB_HELP_URL_L_S As String = "http://support.example/patstory/check_help_s.html"
    ' 12 PatStory-データ作成
    Public Const WEB_HELP_URL_L_T As String = "http://support.example/patstory/check_help_t.html"
    ' 126 PatStory-請求項合冊作成 
    Public Const WEB_HELP_URL_S_C As String = "http://support.example/patstory/check_help_super_c.html"
    ' 3 PatStory-応答
    Public Const WEB_HELP_URL_RES As String = "http://support.example/patstory/res_help.html"
    ' 122 PatStory-Ⅲユーザー別先行技術文献分類
    Public Const WEB_HELP_URL_P_U As String = "http://support.example/patstory/res_help_u.html"
    ' 121 PatStory-明細書比較
    Public Const WEB_HELP_URL_L_P As String = "http://support.example/patstory/res_help_p.html"
    ' 5 PatStory-分析（条文分析）
    Public Const WEB_HELP_URL_ANA As String = "http://support.example/patstory/ana_help.html"
    ' 123 PatStory-Ⅲユーザー別クレーム充足分類
    Public Const WEB_HELP_URL_L_U As String = "http://support.example/patstory/ana_help_u.html"
    ' 124 PatStory-Ⅲポジション別クレーム充足分類
    Public Const WEB_HELP_URL_L_MU As String = "http://support.example/patstory/ana_help_mu.html"
    ' 125 PatStory-Ⅲ属性別クレーム分類
    Public Const WEB_HELP_URL_L_UV As String = "http://support.example/patstory/ana_help_uv.html"
    ' 131 PatStory +発明提案を抽出する
    Public Const WEB_HELP_URL_P_M As String = "http://support.example/patstory/ana_help_plus_m.html"
    ' 132 PatStory +機能文を見る～分類項目の確認
    Public Const WEB_HELP_URL_P_V As String = "http://support.example/patstory/ana_help_plus_v.html"
    ' 133 PatStory +機能文を見る～機能文の詳細
    Public Const WEB_HELP_URL_P_MV As String = "http://support.example/patstory/ana_help_plus_mv.html"

    ''' <summary>
    ''' Keeps the signs whose first character is a digit, an ASCII or full-width capital letter, or
    ''' either, depending on tfcSample. An enum value outside the three cases leaves the pattern
    ''' empty, which matches every string, so the list comes back unfiltered. The result is a new
    ''' List(Of String) returned as Object.
    ''' </summary>
    Public Shared Function GetNetRefSignListForOCR(ByVal lstRefSign As List(Of String), Optional ByVal tfcSample As SIGN_SAMPLE_TARGET_FIRST_CHAR = SIGN_SAMPLE_TARGET_FIRST_CHAR.NumberOnly) As Object
        Dim strPattern As String = ""

        Select Case tfcSample
            Case SIGN_SAMPLE_TARGET_FIRST_CHAR.NumberOnly
                strPattern = "^\d"
            Case SIGN_SAMPLE_TARGET_FIRST_CHAR.UpperOnly
                strPattern = "^[A-ZＡ-Ｚ]"
            Case SIGN_SAMPLE_TARGET_FIRST_CHAR.NumberOrUpper
                strPattern = "^[\dA-ZＡ-Ｚ]"
        End Select

        ' Regex.IsMatch throws ArgumentNullException on a Nothing element, so the list must hold
        ' no Nothing entries.
        Return lstRefSign.Where(Function(strSign) Regex.IsMatch(strSign, strPattern)).Select(Function(strSign) strSign).ToList()
    End Function

    Public Shared Sub SetFontNameComboBox(ByVal cbo As ComboBox, Optional ByVal strDefaultName As String = "")
        Dim lstFontName As List(Of String)
        Using ifc As New InstalledFontCollection()
            ' The names are copied into a list before the collection is disposed, so the binding
            ' does not depend on the disposed object.
            lstFontName = ifc.Families.Select(Function(ff) ff.Name).ToList()
        End Using

        cbo.DataSource = lstFontName
        ' The default is selected only if it exactly matches an installed family name, since
        ' List.Contains is case-sensitive. Otherwise the combo keeps whatever selection data
        ' binding gave it.
        If strDefaultName <> "" AndAlso lstFontName.Contains(strDefaultName) Then
            cbo.SelectedItem = strDefaultName
        End If
    End Sub

    Public Shared Function IsAvailablePrintingWidth(ByVal pd As PrintDocument, ByVal frmOwner As Form) As Boolean
        Dim intWidth As Integer

        Try
            With pd.DefaultPageSettings
                ' Page settings are measured in hundredths of an inch, so the threshold of 500
                ' means 5 inches of printable width. For example, an A4 portrait page 827 wide
                ' with 100 margins on each side gives 627 and passes.
                intWidth = .Bounds.Width - .Margins.Left - .Margins.Right
                If intWidth < 500 Then
                    clsPatStory_Msg_CW.ShowMsg(frmOwner, clsPatStory_Msg_CW.MSG_TYPE.WAR, "确认", "打印机的印字范围不足" & vbCrLf & "（推荐A4以上）")
                    Return False
                End If
            End With
        Catch ex As InvalidPrinterException
            Return False
        End Try

        Return True
    End Function

    Public Shared Function ShowRejectableMsg(ByVal wOwner As IWin32Window, ByVal strKey As String, ByVal msgType As clsPatStory_Msg_CW.MSG_TYPE, ByVal strTitle As String, ByVal strMsg As String, ByVal ParamArray args() As String) As DialogResult
        Dim dlgResult As DialogResult = DialogResult.Cancel

        ' The dialog is disposed as soon as ShowMsg returns. The caller receives only the
        ' DialogResult, and Cancel stands only if ShowMsg never assigns a value.
        Using dlg As New dlgExMsgBox_CW()
            dlgResult = dlg.ShowMsg(wOwner, strKey, msgType, strTitle, strMsg, args)
        End Using

        Return dlgResult
    End Function

    Private Shared Sub WebHelpMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim psi As ProcessStartInfo
        Dim strUrl As String
        Dim tsi As PatStoryCommon.ExToolStripMenuItem = TryCast(sender, PatStoryCommon.ExToolStripMenuItem)

        Try
            ' Tag holds the URL written by SetHelpMenuPara. CStr of an empty Tag gives "", so
            ' items without a URL start nothing.
            strUrl = CStr(tsi.Tag)
            If strUrl <> "" Then
                ' The URL is passed as a command-line argument to the IExplore executable rather
                ' than opened through the shell's default browser.
                psi = New ProcessStartInfo("IExplore")
                psi.Arguments = strUrl
                psi.WindowStyle = ProcessWindowStyle.Normal
                Process.Start(psi)
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(TryCast(tsi.Value, Form), "clsPatStory_Common_BL.WebHelpMenu_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Several product IDs share one page, for example APP_ID_APP and APP_ID_P_W. Tag is always
    ''' overwritten, set to "" for an unknown ID, but the click handler is attached only when a URL
    ''' was found.
    ''' </summary>
    Private Shared Sub SetHelpMenuPara(ByVal tsi As PatStoryCommon.ExToolStripMenuItem, ByVal strProductID As String)
        Dim strUrl As String = ""

        Select Case strProductID
            Case APP_ID_APP, APP_ID_P_W
                strUrl = WEB_HELP_URL_APP
            Case APP_ID_L_A, APP_ID_L_AW
                strUrl = WEB_HELP_URL_L_A
            Case APP_ID_L_B
                strUrl = WEB_HELP_URL_L_B
            Case APP_ID_CHK
                strUrl = WEB_HELP_URL_CHK
            Case APP_ID_L_S
                strUrl = WEB_HELP_URL_L_S
            Case APP_ID_L_R
                strUrl = WEB_HELP_URL_L_R
            Case APP_ID_L_T
                strUrl = WEB_HELP_URL_L_T
            Case APP_ID_L_C
                strUrl = WEB_HELP_URL_L_C
            Case APP_ID_L_G
                strUrl = WEB_HELP_URL_L_G
            Case APP_ID_S_C
                strUrl = WEB_HELP_URL_S_C
            Case APP_ID_RES
                strUrl = WEB_HELP_URL_RES
            Case APP_ID_P_U
                strUrl = WEB_HELP_URL_P_U
            Case APP_ID_L_P
                strUrl = WEB_HELP_URL_L_P
            Case APP_ID_ANA
                strUrl = WEB_HELP_URL_ANA
            Case APP_ID_P_M
                strUrl = WEB_HELP_URL_P_M
            Case APP_ID_P_V
                strUrl = WEB_HELP_URL_P_V
            Case APP_ID_P_MV
                strUrl = WEB_HELP_URL_P_MV
            Case APP_ID_L_UV
                strUrl = WEB_HELP_URL_L_UV
            Case APP_ID_L_MU
                strUrl = WEB_HELP_URL_L_MU
            Case APP_ID_L_U
                strUrl = WEB_HELP_URL_L_U
        End Select

        tsi.Tag = strUrl
        If strUrl <> "" Then
            ' Each call adds another handler, so calling this twice on the same item would launch
            ' the page twice per click.
            AddHandler tsi.Click, AddressOf WebHelpMenu_Click
        End If
    End Sub

    Private Shared Function ExistColorData(ByVal bytR As Byte, ByVal bytG As Byte, ByVal bytB As Byte, Optional ByVal dblTh As Double = 0.95) As Boolean
        ' True means the pixel counts as coloured, that is darker than the given fraction of full
        ' brightness. With the default 0.95 the cut-off is 242.25, so a luminance of 200 returns
        ' True and 250 returns False.
        Return GetLuminance(bytR, bytG, bytB) < 255.0 * dblTh
    End Function

    ''' <summary>
    ''' A value type, so copies are independent. Reading an element from a List(Of KEYWORD_POS)
    ''' yields a copy, and changing that copy leaves the stored element unchanged unless it is
    ''' assigned back.
    ''' </summary>
    Public Structure KEYWORD_POS
        Public ID As String
        Public KeyWord As String
        Public Pos As Integer
        Public Text As String

        ''' <summary>
        ''' Text starts as "" here, whereas a parameterless default instance leaves every string
        ''' field Nothing.
        ''' </summary>
        Public Sub New(ByVal strID_In As String, ByVal strKeyWord_In As String, ByVal intPos_In As Integer)
            ID = strID_In
            KeyWord = strKeyWord_In
            Pos = intPos_In
            Text = ""
        End Sub

        ''' <summary>
        ''' Sets Text on this instance and returns a copy of it. Called on a list element or
        ''' property result, it changes only a temporary, so the returned value must be stored for
        ''' the change to stick.
        ''' </summary>
        Public Function SetText(ByVal strText As String) As KEYWORD_POS
            Text = strText
            Return Me
        End Function
    End Structure
End Class

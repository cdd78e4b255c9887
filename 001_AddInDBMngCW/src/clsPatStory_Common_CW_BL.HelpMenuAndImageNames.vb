' Builds a product's Web help submenu and maps document, table and image kinds to display names
' and number prefixes. It also sends form help-button clicks to ShowHelp, saves an image stream as
' a temporary file and checks pixel sizes against limits. AddWebHelpMenu is the only method that
' builds objects: it tests the product ID against a fixed sequence of product groups, adds one
' child item per matching group and inserts the parent into the caller's menu. The name helpers
' are pure lookups that return an empty string for unknown input, so callers can chain them, for
' example turning a title ID into a document ID and then into its short name.
Imports System.Drawing.Imaging

Imports AddInDBMng_CW.PatStoryCommon
Imports sutil = AddInDBMng_CW.clsUtil_CW
Imports smsg = AddInDBMng_CW.clsPatStory_Msg_CW

Partial Public Class clsPatStory_Common_CW_BL

    ''' <summary>
    ''' ヘルプメニューを追加
    ''' </summary>
    ''' <param name="frmOwner">親フォーム</param>
    ''' <param name="mnu">ヘルプメニュー</param>
    ''' <param name="intInsertIdx">挿入箇所のインデックス</param>
    ''' <param name="strProductID">製品ID</param>
    Public Shared Sub AddWebHelpMenu(ByVal frmOwner As Form, ByVal mnu As ExToolStripMenuItem, _
                                       ByVal intInsertIdx As Integer, ByVal strProductID As String _
                                       )

		' Every matching group below sets this flag. It decides whether the raw product ID is used
		' as a fallback and whether the submenu is always inserted.
		Dim blnSupport As Boolean = False
        'Webヘルプメニュー追加
        Dim mnuWebHelp As New ExToolStripMenuItem
        mnuWebHelp.Text = "Webヘルプ(&W)"

        Dim mnuAppHelp As ExToolStripMenuItem

        '辅助撰写版
        Select Case strProductID
            ' The groups are separate Select blocks, not one chain, so a product can match several
            ' and gets one child per match, in block order. For example APP_ID_ACST matches the
            ' 辅助撰写, 校对, Light S and Light T blocks and yields four items, while APP_ID_L_CG yields
            ' Light C and then Light G. Each child carries the owner form in Value and the group's
            ' own help ID, not the caller's product ID.
            Case APP_ID_APP_CHK, APP_ID_ACS, APP_ID_ACT, APP_ID_ACST, APP_ID_ACR, APP_ID_ACRS, APP_ID_ACRT, APP_ID_ACSW, APP_ID_ACKRS, APP_ID_ACRST, APP_ID_ACKST, APP_ID_ACKRST, APP_ID_ACKRSTW, APP_ID_P_R, APP_ID_P_W    'blnSupport設定時に未実装
                blnSupport = True

                mnuAppHelp = New ExToolStripMenuItem
                mnuAppHelp.Text = "【辅助撰写版】(&A)"
				mnuAppHelp.Value = frmOwner
				SetHelpMenuPara(mnuAppHelp, APP_ID_APP)
				mnuWebHelp.DropDownItems.Add(mnuAppHelp)
        End Select

        '校对
        Select Case strProductID
            Case APP_ID_APP_CHK, APP_ID_ACS, APP_ID_ACT, APP_ID_ACST, APP_ID_ACR, APP_ID_ACRS, APP_ID_ACRT, APP_ID_ACKRS, APP_ID_ACRST, APP_ID_ACKST, APP_ID_ACKRST, APP_ID_ACKRSTW, APP_ID_P_S, APP_ID_CHK_P_R, APP_ID_P_T, _
                 APP_ID_P_ST, APP_ID_P_KST, APP_ID_P_AS, APP_ID_P_RS, APP_ID_CHK_P_W, APP_ID_P_SW, APP_ID_P_K, APP_ID_P_KS
                blnSupport = True

                mnuAppHelp = New ExToolStripMenuItem
                mnuAppHelp.Text = "【校对版】(&C)"
				mnuAppHelp.Value = frmOwner
				SetHelpMenuPara(mnuAppHelp, APP_ID_CHK)
				mnuWebHelp.DropDownItems.Add(mnuAppHelp)
        End Select


		Select Case strProductID
			Case APP_ID_P_AS, APP_ID_L_AR, APP_ID_L_AW
                blnSupport = True

				mnuAppHelp = New ExToolStripMenuItem
                mnuAppHelp.Text = "【Light Ａ】(&A)"
				mnuAppHelp.Value = frmOwner
				SetHelpMenuPara(mnuAppHelp, APP_ID_L_A)
				mnuWebHelp.DropDownItems.Add(mnuAppHelp)
		End Select

        'Light B
		Select Case strProductID


			Case APP_ID_L_BR
                blnSupport = True

				mnuAppHelp = New ExToolStripMenuItem
                mnuAppHelp.Text = "【Light Ｂ】(&B)"
				mnuAppHelp.Value = frmOwner
				SetHelpMenuPara(mnuAppHelp, APP_ID_L_B)
				mnuWebHelp.DropDownItems.Add(mnuAppHelp)
        End Select

        'Light C
        Select Case strProductID
            Case APP_ID_L_CG, APP_ID_L_CS, APP_ID_L_CGS, APP_ID_L_CRS, APP_ID_L_CT, APP_ID_L_CST, APP_ID_L_CK, APP_ID_L_CKS
                blnSupport = True

                mnuAppHelp = New ExToolStripMenuItem
                mnuAppHelp.Text = "【Light Ｃ】(&C)"
				mnuAppHelp.Value = frmOwner
				SetHelpMenuPara(mnuAppHelp, APP_ID_L_C)
                mnuWebHelp.DropDownItems.Add(mnuAppHelp)
        End Select

        'Light G
        Select Case strProductID
            Case APP_ID_L_CG, APP_ID_L_GS, APP_ID_L_CGS
                blnSupport = True

                mnuAppHelp = New ExToolStripMenuItem
                mnuAppHelp.Text = "【Light Ｇ】(&G)"
				mnuAppHelp.Value = frmOwner
				SetHelpMenuPara(mnuAppHelp, APP_ID_L_G)
                mnuWebHelp.DropDownItems.Add(mnuAppHelp)
        End Select

        'Light S
        Select Case strProductID
            Case APP_ID_ACS, APP_ID_ACST, APP_ID_ACRS, APP_ID_ACKRS, APP_ID_ACRST, APP_ID_ACKST, APP_ID_ACKRST, APP_ID_ACKRSTW, APP_ID_L_ST, APP_ID_L_CS, APP_ID_L_GS, APP_ID_L_CGS, APP_ID_L_CRS, APP_ID_L_CST, APP_ID_L_CKS, APP_ID_P_S, _
                 APP_ID_P_ST, APP_ID_P_KST, APP_ID_P_AS, APP_ID_P_RS, APP_ID_P_SW, APP_ID_P_KS
                blnSupport = True

                mnuAppHelp = New ExToolStripMenuItem
                mnuAppHelp.Text = "【Light Ｓ】(&S)"
				mnuAppHelp.Value = frmOwner
				SetHelpMenuPara(mnuAppHelp, APP_ID_L_S)
                mnuWebHelp.DropDownItems.Add(mnuAppHelp)
        End Select

        'Light T
        Select Case strProductID
            Case APP_ID_ACT, APP_ID_ACST, APP_ID_ACRT, APP_ID_ACRST, APP_ID_ACKST, APP_ID_ACKRST, APP_ID_ACKRSTW, APP_ID_L_ST, APP_ID_P_T, APP_ID_P_ST, APP_ID_P_KST, APP_ID_L_CT, APP_ID_L_CST
                blnSupport = True

                mnuAppHelp = New ExToolStripMenuItem
                mnuAppHelp.Text = "【Light Ｔ】(&T)"
				mnuAppHelp.Value = frmOwner
				SetHelpMenuPara(mnuAppHelp, APP_ID_L_T)
                mnuWebHelp.DropDownItems.Add(mnuAppHelp)
        End Select

        'Light R
        Select Case strProductID
            Case APP_ID_ACR, APP_ID_ACRT, APP_ID_ACRS, APP_ID_ACKRS, APP_ID_ACRST, APP_ID_ACKRST, APP_ID_ACKRSTW, APP_ID_L_AR, APP_ID_L_BR, APP_ID_L_CRS, APP_ID_P_R, APP_ID_CHK_P_R, APP_ID_P_RS
                blnSupport = True

                mnuAppHelp = New ExToolStripMenuItem
                mnuAppHelp.Text = "【Light Ｒ】(&R)"
				mnuAppHelp.Value = frmOwner
				SetHelpMenuPara(mnuAppHelp, APP_ID_L_R)
                mnuWebHelp.DropDownItems.Add(mnuAppHelp)
        End Select

        'Light MU
        Select Case strProductID
            ' This is the only product mapped to two children, added in the order MU and then V.
            Case APP_ID_L_MUV    'change 2023/12/05
                blnSupport = True

                mnuAppHelp = New ExToolStripMenuItem
                mnuAppHelp.Text = "【Light ＭＵ】(&M)"
				mnuAppHelp.Value = frmOwner
				SetHelpMenuPara(mnuAppHelp, APP_ID_L_MU)
				mnuWebHelp.DropDownItems.Add(mnuAppHelp)

                mnuAppHelp = New ExToolStripMenuItem
                mnuAppHelp.Text = "【Light Ｋ""ライトＶ】(&V)"
				mnuAppHelp.Value = frmOwner
				SetHelpMenuPara(mnuAppHelp, APP_ID_L_V)
				mnuWebHelp.DropDownItems.Add(mnuAppHelp)
        End Select

        '未実装のH/PJ対応
        If blnSupport = False Then
            ' When no group matched, the parent item itself gets the owner form and the raw
            ' product ID, so it acts as a single help item with no children.
            mnuWebHelp.Value = frmOwner
            SetHelpMenuPara(mnuWebHelp, strProductID)
        End If

		' A matched product is always inserted. An unmatched one is inserted only if its Tag, as
		' it stands after SetHelpMenuPara, is non-empty; otherwise no Web help entry appears.
		' intInsertIdx must lie between 0 and the current item count, or Insert throws.
		If blnSupport = True OrElse mnuWebHelp.Tag <> "" Then
			mnu.DropDownItems.Insert(intInsertIdx, mnuWebHelp)
		End If

    End Sub

    ''' <summary>
    ''' 文書IDから簡易文書名を取得
    ''' </summary>
    ''' <param name="strDocID">ID</param>
    ''' <returns>簡易名</returns>
    ''' <remarks></remarks>
    Public Shared Function GetSimpleDocName(ByVal strDocID As String) As String
        ' Only the five listed IDs have names. Anything else, such as the empty result of
        ' GetDocIDByDocTitleID for an unknown title, yields an empty string. FIGURE is the one
        ' name read from a shared constant.
        Select Case strDocID
            Case "APPLICATION"
                Return "申请书"
            Case "SPECIFICATION"
                Return "说明书"
            Case "CLAIM"
                Return "权利要求书"
            Case "SUMMARY"
                Return "摘要"
            Case "FIGURE"
                Return FIGURE_NAME
            Case Else
                Return ""
        End Select
    End Function
    ''' <summary>
    ''' Turns the "DOC_" title form into the plain document ID that GetSimpleDocName expects. For
    ''' example "DOC_CLAIM" gives "CLAIM", which GetSimpleDocName turns into "权利要求书". Unknown titles
    ''' return "".
    ''' </summary>
    Public Shared Function GetDocIDByDocTitleID(ByVal strDocTitleID As String) As String
        Select Case strDocTitleID
            Case "DOC_APPLICATION"
                Return "APPLICATION"
            Case "DOC_SPECIFICATION"
                Return "SPECIFICATION"
            Case "DOC_CLAIM"
                Return "CLAIM"
            Case "DOC_SUMMARY"
                Return "SUMMARY"
            Case "DOC_FIGURE"
                Return "FIGURE"
            Case Else
                Return ""
        End Select
    End Function

	'''<summary>
	'''IHelpButtonControlFormの実装用
	'''</summary>
	Public Shared Sub IHelpButtonControlForm_HeHelpButtonClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
		' sender must be a Form that also implements IHelpButtonControlForm. Both casts run before
		' the Try, so a wrong sender throws to the event raiser instead of reaching ShowErr.
		Dim frmOwner As Form = DirectCast(sender, Form)
		Dim frmChecker As IHelpButtonControlForm = DirectCast(sender, IHelpButtonControlForm)

		Try
			' Cancel is set before ShowHelp runs, so it stays set even when ShowHelp throws.
			e.Cancel = True

			' The help topic comes from the form's own HelpKey and Hash, so each form can point to
			' its own page.
			ShowHelp(frmOwner, frmChecker.HelpKey, frmChecker.Hash)

		Catch ex As Exception
			smsg.ShowErr(frmOwner, "clsPatStory_Common_BL.IHelpButtonControlForm_HeHelpButtonClicked", ex)
		End Try
	End Sub
    
	''' <summary>
	''' 表やその他の名前を取得
	''' </summary>
	''' <param name="intID">表やその他のID</param>
	''' <returns>表やその他の名前</returns>
	''' <remarks></remarks>
	Public Shared Function GetTableEtcName(ByVal intID As Integer, Optional blnLongName As Boolean = False) As String
        ' IDs 0 to 3 match GetTableEtcNo's prefixes. The long form differs only for 1 and 2, which
        ' come from shared constants; 0 and 3 give the same text either way. Out-of-range IDs
        ' return "".
        If blnLongName = True Then
            Select Case intID
                Case 0 '表
                    Return "表"
                Case 1 '化学式
                    Return CHEM_NAME
                Case 2 '数式
                    Return MATH_NAME
                Case 3 '式
                    Return "公式"
                Case Else
                    Return ""
            End Select
        Else
            Select Case intID
                Case 0 '表
                    Return "表"
                Case 1 '化学式
                    Return "化"
                Case 2 '数式
                    Return "数"
                Case 3 '式
                    Return "公式"
                Case Else
                    Return ""
            End Select
        End If
    End Function
    ''' <summary>
    ''' 図の名前を取得
    ''' </summary>
    ''' <param name="imgType">対象図の種類</param>
    ''' <returns>図の名前</returns>
    ''' <remarks></remarks>
	Public Shared Function GetImageName(ByVal imgType As IMAGE_TYPE, Optional blnLongName As Boolean = False) As String
		' This is the same mapping as GetTableEtcName, keyed by IMAGE_TYPE, with Figure added. The
		' short forms for Table, Chem, Math and Math2 equal GetTableEtcName's short names for IDs
		' 0 to 3.
		If blnLongName = True Then
			Select Case imgType
				Case IMAGE_TYPE.Figure '図
					Return FIGURE_NAME
				Case IMAGE_TYPE.Table '表
					Return "表"
				Case IMAGE_TYPE.Chem '化学式
					Return CHEM_NAME
				Case IMAGE_TYPE.Math '数式
					Return MATH_NAME
				Case IMAGE_TYPE.Math2 '数式
					Return "公式"
				Case Else
					Return ""
			End Select
		Else
			Select Case imgType
				Case IMAGE_TYPE.Figure '図
					Return "图"
				Case IMAGE_TYPE.Table '表
					Return "表"
				Case IMAGE_TYPE.Chem '化学式
					Return "化"
				Case IMAGE_TYPE.Math '数式
					Return "数"
				Case IMAGE_TYPE.Math2 '数式数値
					Return "公式"
				Case Else
					Return ""
			End Select
		End If

	End Function
    ''' <summary>
    ''' その他マスタの表記ナンバーを取得
    ''' </summary>
    '''<param name="intID">その他マスタのID</param>
    '''<param name="strNo">本来の表記ナンバー</param>
    ''' <returns>プレフィックスを付与した表記ナンバー</returns>
    Public Shared Function GetTableEtcNo(ByVal intID As Integer, ByVal strNo As String) As String
		Dim strReturn As String
		'１の場合は表記番号に"化"を自動付与する
		Select Case intID
			Case 0 '表
				strReturn = "表"
			Case 1 '化学式
				strReturn = "化"
			Case 2 '数式
				strReturn = "数"
			Case 3 '式
				strReturn = "公式"
			Case Else
				strReturn = ""
		End Select

		' The prefix is joined directly to the number. intID 1 with strNo "3" gives "化3". An
		' unknown intID adds no prefix and returns strNo unchanged, and a Nothing strNo yields
		' only the prefix.
		Return strReturn & strNo
	End Function

	''' <summary>
	''' 変換可能な表その他の種別を取得
	''' </summary>
	''' <param name="imgType">表その他種別</param>
	''' <returns>画像種別</returns>
	Public Shared Function ConvTableEtcToImageType(ByVal imgType As TABLE_ETC) As IMAGE_TYPE
		Select Case imgType
			Case TABLE_ETC.Chem
				Return IMAGE_TYPE.Chem
			Case TABLE_ETC.Math
				Return IMAGE_TYPE.Math
			Case TABLE_ETC.Math2
				Return IMAGE_TYPE.Math2
			' Table and every other TABLE_ETC value fall through to IMAGE_TYPE.Table, so Figure is
			' never returned.
			Case Else
				Return IMAGE_TYPE.Table
		End Select
	End Function

	''' <summary>
	''' 一時保存フォルダに画像を退避
	''' </summary>
	''' <param name="mem">対象ファイルのメモリストリーム</param>
	''' <returns>一時ファイル</returns>
	Public Shared Function SaveTempImage(ByVal mem As IO.MemoryStream) As sutil.TempFile
		' The returned TempFile goes to the caller, and its file has already been written at
		' FileName before the return.
		Dim tmpFile As New sutil.TempFile("", False)

		' Bitmap decodes the stream only to read its pixel format. A stream that is not a valid
		' image throws here, before anything is written.
		Using bmp As New Bitmap(mem)
			' 1-bit indexed images are re-encoded as PNG. Every other format is copied byte for
			' byte and keeps its original encoding.
			If bmp.PixelFormat = PixelFormat.Format1bppIndexed Then
				bmp.Save(tmpFile.FileName, ImageFormat.Png)
			Else
				' MemoryStream.WriteTo writes the whole buffer regardless of Position, so reading
				' the stream for decoding above does not shorten the copy.
				Using fs As New IO.FileStream(tmpFile.FileName, IO.FileMode.Create)
					mem.WriteTo(fs)
				End Using
			End If
		End Using

		Return tmpFile
	End Function

	''' <summary>
	''' 指定されたSizeが図像サイズに収まっているかを判定する
	''' </summary>
	''' <param name="siz">サイズ</param>
	''' <param name="blnIgnoreDirection">向きを無視する</param>
	''' <returns>判定結果</returns>
	Public Shared Function IsWithIn400dpi(ByVal siz As Size, Optional ByVal blnIgnoreDirection As Boolean = False) As Boolean
		Dim bit_height As Integer
		Dim bit_width As Integer
		Dim bit_short As Integer
		Dim bit_long As Integer
		bit_width = siz.Width
		bit_height = siz.Height

		' With direction ignored, the shorter side is checked against the width limit and the
		' longer side against the height limit, so a rotated image passes if its upright form
		' does. For example 3000x2000 becomes short 2000 and long 3000; without the flag, 3000 is
		' tested against the width limit itself.
		If blnIgnoreDirection Then
			bit_short = Math.Min(bit_width, bit_height)
			bit_long = Math.Max(bit_width, bit_height)
		Else
			bit_short = bit_width
			bit_long = bit_height
		End If

		' Both limits are inclusive, so a side equal to its limit still passes.
		If bit_short > IMAGE_MAX_WIDTH OrElse bit_long > IMAGE_MAX_HEIGHT Then
			Return False
		End If
		Return True
	End Function

End Class

' Supplies shared helpers for Web help, version data, and document, table and image labels.
' ShowHelp builds a lowercase help key from a form or tips ID, and the help-button event handler
' supplies it with the key and hash that its sender form exposes. AddWebHelpMenu builds a Web help
' menu item whose sub-items depend on which product-ID groups contain the given product, and
' configures each item through SetHelpMenuPara. The remaining functions are lookup tables that
' turn document IDs and table-etc or image kinds into display names, plus a writer that puts an
' image stream into a temporary file.
Imports PatStoryCW.PatStoryCommon

Partial Public Class clsPatStory_Common_CW_BL

#Region "Helper"


    ''' <summary>
    ''' Webヘルプの表示※IEの設定がFEATURE_BROWSER_EMULATIONなので注意
    ''' </summary>
    ''' <param name="frmParent"></param>
    ''' <param name="strID"></param>
    ''' <param name="htp"></param>
    ''' <history>
    ''' 2016-01-27   START[Trac 0000041]
    ''' </history>
    ''' <remarks></remarks>
    Public Shared Sub ShowHelp(ByVal frmParent As Form, ByVal strID As String, ByVal htp As HELP_TYPE, Optional strAddURL As String = "")

        ' strType stays empty when strID is empty, so the overload then receives an empty key; a
        ' HELP_TYPE other than Form or Tips yields just the lowercase ID with no prefix.
        Dim strType As String = ""
        If strID <> "" Then
            Select Case htp
                Case HELP_TYPE.Form
                    strType = "form_"

                Case HELP_TYPE.Tips
                    strType = "tips_"

            End Select
            ' Lowercasing makes the key independent of the ID's case: strID "Main" with
            ' HELP_TYPE.Form gives "form_main", and with Tips gives "tips_main".
            strType &= LCase(strID)
        End If
        'Webヘルプの呼び出し
        ShowHelp(frmParent, strType, strAddURL)
    End Sub
#Region "Version"

    ''' <summary>
    ''' バージョン情報を取得する
    ''' </summary>
    ''' <param name="ver"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining Or System.Runtime.CompilerServices.MethodImplOptions.NoOptimization)>
    Public Shared Function GetdtVersion(Optional ByVal ver As Version = Nothing) As DataTable
        Dim dr As DataRow
        Dim dt As DataTable = New DataTable()
        ' Without an argument, the version is the one My.Application.Info reports for the running
        ' application.
        If ver Is Nothing Then
            ver = My.Application.Info.Version
        End If
        dt.TableName = "VERSION"
        dt.Columns.Add("MAJOR", GetType(Integer))
        dt.Columns.Add("MINOR", GetType(Integer))

        dr = dt.NewRow()
        dr("MAJOR") = ver.Major
        dr("MINOR") = ver.Minor
        dt.Rows.Add(dr)
        ' AcceptChanges marks the new row Unchanged instead of Added, so a caller checking
        ' RowState or GetChanges sees no pending edits.
        dt.AcceptChanges()
        Return dt
    End Function

#End Region

    ''' <summary>
    ''' Builds a Web help item and inserts it into mnu's drop-down at intInsertIdx. Each Select
    ''' block below is independent, so one product ID can collect several sub-items, appended in
    ''' block order. APP_ID_ACST, for instance, matches the assist, check, Light Ｓ and Light Ｔ lists
    ''' and gets those four entries in that order.
    ''' </summary>
    Public Shared Sub AddWebHelpMenu(ByVal frmOwner As Form, ByVal mnu As ExToolStripMenuItem, ByVal intInsertIdx As Integer, ByVal strProductID As String)
        ' blnHaveKS records whether any product-group sub-item was added. It decides whether the
        ' top item becomes a plain help entry itself and whether it is inserted.
        Dim blnHaveKS As Boolean = False
        Dim mnuTop As New ExToolStripMenuItem
        Dim mnuSub As ExToolStripMenuItem

        mnuTop.Text = "Webヘルプ(&W)"

        'AP-Check AP'Check+AS AP'Check+AW AP'Check+AS+AW AP-Challenge AP-Challenge+AW
        'AP-Challenge'Sun AP-Challenge'Sun+AW 
        'AP-Challenge'Keystone AP-Challenge'Keystone+AW 
        'AP-Challenge'River AP-Challenge'River+AW 
        'AP-Challenge'Keystone'river AP-Challenge'Keystone'river+AW 
        'AP-Challenge'Sun'Keystone AP-Challenge'Sun'Keystone+AW 
        'AP-Challenge'Sun'River AP-Challenge'Sun'River+AW
        'AP-Challenge'Sun'Keystone'river AP-Challenge'Sun'Keystone'river+AW
        'AP-Check'ReviseWindows8  AP-Check'ReviseWindows8+AW
        Select Case strProductID
            Case APP_ID_APP_CHK, APP_ID_ACS, APP_ID_ACT, APP_ID_ACST, APP_ID_ACR, _
           APP_ID_ACRS, APP_ID_ACRT, APP_ID_ACSW, APP_ID_ACKRS, APP_ID_ACRST, _
           APP_ID_ACKST, APP_ID_ACKRST, APP_ID_ACKRSTW, _
           APP_ID_P_R, APP_ID_P_W 'ライトRは含まない
                blnHaveKS = True
                mnuSub = New ExToolStripMenuItem
                mnuSub.Text = "【辅助撰写版】(&A)"
                ' Every sub-item carries the owner form in Value and passes the group's ID to
                ' SetHelpMenuPara, not strProductID. All products in one group therefore give
                ' SetHelpMenuPara the same ID.
                mnuSub.Value = frmOwner
                SetHelpMenuPara(mnuSub, APP_ID_APP)
                mnuTop.DropDownItems.Add(mnuSub)
        End Select


        'AP-Check Check AP-Check+AW  AP-Check+AS AP-Check+AS+AW
        'AP-Challenge'Simple AP-Challenge'Simple+AW 
        'AP-Challenge'Simple'Keystone AP-Challenge'Simple'Keystone+Aw
        'AP-Challenge'Simple'River AP-Challenge'Simple'Keystone+AW
        'AP-Challenge'Simple'Keystone'river AP-Challenge'Simple'Keystone'river+AW
        'AP-Check'ReviseWindows8 AP-Check'ReviseWindows8+AW
        Select Case strProductID
            Case APP_ID_APP_CHK, APP_ID_ACS, APP_ID_ACT, APP_ID_ACST, APP_ID_ACR, _
           APP_ID_ACRS, APP_ID_ACRT, APP_ID_ACKRS, APP_ID_ACRST, APP_ID_ACKST, APP_ID_ACKRST, APP_ID_ACKRSTW, _
           APP_ID_P_S, APP_ID_CHK_P_R, APP_ID_P_T, APP_ID_P_ST, APP_ID_P_KST, APP_ID_P_AS, APP_ID_P_RS, APP_ID_CHK_P_W, APP_ID_P_SW, APP_ID_P_K, APP_ID_P_KS
                blnHaveKS = True
                mnuSub = New ExToolStripMenuItem
                mnuSub.Text = "【校对版】(&C)"
                mnuSub.Value = frmOwner
                SetHelpMenuPara(mnuSub, APP_ID_CHK)
                mnuTop.DropDownItems.Add(mnuSub)
        End Select

        '当前网上帮助页面不区分 只有[核对版]所以此处的factyoulist和labelyou'AS, labelyou'AR为统一区分。
        '为了解决bug,在此处添加
        Select Case strProductID
            ' These IDs also appear in other blocks: APP_ID_P_AS also gets the check and Light Ｓ
            ' entries, and APP_ID_L_AR also gets Light Ｒ.
            Case APP_ID_P_AS, APP_ID_L_AR, APP_ID_L_AW
                blnHaveKS = True
                mnuSub = New ExToolStripMenuItem
                mnuSub.Text = "【Light Ａ】(&A)"
                mnuSub.Value = frmOwner
                SetHelpMenuPara(mnuSub, APP_ID_L_A)
                mnuTop.DropDownItems.Add(mnuSub)
        End Select

        Select Case strProductID
            Case APP_ID_L_BR
                blnHaveKS = True
                mnuSub = New ExToolStripMenuItem
                mnuSub.Text = "【Light Ｂ】(&B)"
                mnuSub.Value = frmOwner
                SetHelpMenuPara(mnuSub, APP_ID_L_B)
                mnuTop.DropDownItems.Add(mnuSub)
        End Select


        'Light Ｃ
        Select Case strProductID
            Case APP_ID_L_CG, APP_ID_L_CS, _
           APP_ID_L_CGS, APP_ID_L_CRS, _
           APP_ID_L_CT, APP_ID_L_CST, _
           APP_ID_L_CK, APP_ID_L_CKS
                blnHaveKS = True
                mnuSub = New ExToolStripMenuItem
                mnuSub.Text = "【Light Ｃ】(&C)"
                mnuSub.Value = frmOwner
                SetHelpMenuPara(mnuSub, APP_ID_L_C)
                mnuTop.DropDownItems.Add(mnuSub)
        End Select

        'Light Ｇ
        Select Case strProductID
            ' APP_ID_L_CG and APP_ID_L_CGS also match the Light Ｃ block, so they show Ｃ then Ｇ.
            ' APP_ID_L_CGS additionally gets Light Ｓ after them.
            Case APP_ID_L_CG, APP_ID_L_GS, _
           APP_ID_L_CGS
                blnHaveKS = True
                mnuSub = New ExToolStripMenuItem
                mnuSub.Text = "【Light Ｇ】(&G)"
                mnuSub.Value = frmOwner
                SetHelpMenuPara(mnuSub, APP_ID_L_G)
                mnuTop.DropDownItems.Add(mnuSub)
        End Select

        'Light Ｓ
        Select Case strProductID
            Case APP_ID_ACS, APP_ID_ACST, _
            APP_ID_ACRS, APP_ID_ACKRS, APP_ID_ACRST, APP_ID_ACKST, APP_ID_ACKRST, APP_ID_ACKRSTW, _
            APP_ID_L_ST, APP_ID_L_CS, APP_ID_L_GS, APP_ID_L_CGS, APP_ID_L_CRS, APP_ID_L_CST, APP_ID_L_CKS, APP_ID_P_S, APP_ID_P_ST, APP_ID_P_KST, APP_ID_P_AS, APP_ID_P_RS, APP_ID_P_SW, APP_ID_P_KS
                blnHaveKS = True
                mnuSub = New ExToolStripMenuItem
                mnuSub.Text = "【Light Ｓ】(&S)"
                mnuSub.Value = frmOwner
                SetHelpMenuPara(mnuSub, APP_ID_L_S)
                mnuTop.DropDownItems.Add(mnuSub)
        End Select


        'Light Ｔ
        Select Case strProductID
            Case APP_ID_ACT, APP_ID_ACST, _
            APP_ID_ACRT, APP_ID_ACRST, APP_ID_ACKST, APP_ID_ACKRST, APP_ID_ACKRSTW, _
            APP_ID_L_ST, APP_ID_P_T, APP_ID_P_ST, APP_ID_P_KST, APP_ID_L_CT, APP_ID_L_CST
                blnHaveKS = True
                mnuSub = New ExToolStripMenuItem
                mnuSub.Text = "【Light Ｔ】(&T)"
                mnuSub.Value = frmOwner
                SetHelpMenuPara(mnuSub, APP_ID_L_T)
                mnuTop.DropDownItems.Add(mnuSub)
        End Select


        'Light Ｒ
        Select Case strProductID
            Case APP_ID_ACR, APP_ID_ACRT, _
            APP_ID_ACRS, APP_ID_ACKRS, APP_ID_ACRST, APP_ID_ACKRST, APP_ID_ACKRSTW, _
            APP_ID_L_AR, APP_ID_L_BR, APP_ID_L_CRS, APP_ID_P_R, APP_ID_CHK_P_R, APP_ID_P_RS
                blnHaveKS = True
                mnuSub = New ExToolStripMenuItem
                mnuSub.Text = "【Light Ｒ】(&R)"
                mnuSub.Value = frmOwner
                SetHelpMenuPara(mnuSub, APP_ID_L_R)
                mnuTop.DropDownItems.Add(mnuSub)
        End Select

        'MUV
        If strProductID = APP_ID_L_MUV Then
            blnHaveKS = True

            mnuSub = New ExToolStripMenuItem
            mnuSub.Text = "【Light ＭＵ】(&M)"
            mnuSub.Value = frmOwner
            SetHelpMenuPara(mnuSub, APP_ID_L_MU)
            mnuTop.DropDownItems.Add(mnuSub)

            mnuSub = New ExToolStripMenuItem
            ' The doubled quote in the literal puts a single quote character into the menu text.
            mnuSub.Text = "【Light Ｋ""ライトＶ】(&V)"
            mnuSub.Value = frmOwner
            SetHelpMenuPara(mnuSub, APP_ID_L_V)
            mnuTop.DropDownItems.Add(mnuSub)

        End If

        ' With no group match, the top item itself gets the owner form and strProductID, so it
        ' acts as a single help entry rather than a parent with a drop-down.
        If blnHaveKS = False Then
            mnuTop.Value = frmOwner
            SetHelpMenuPara(mnuTop, strProductID)

        End If

        ' Tag is examined only after SetHelpMenuPara has run on mnuTop in the no-match case. When
        ' any group matched, blnHaveKS alone decides.
        If blnHaveKS OrElse mnuTop.Tag <> "" Then
            ' Insert at intInsertIdx throws if mnu has fewer drop-down items than that, so the
            ' caller must add them first. The top item is added only when a submenu exists or its
            ' Tag is non-empty.
            mnu.DropDownItems.Insert(intInsertIdx, mnuTop)
        End If

    End Sub

    ''' <summary>
    ''' ドキュメントの略名を取得する
    ''' </summary>
    ''' <param name="strDocID"></param>
    ''' <returns></returns>
    ''' <history>
    ''' 2016-02-11   START[Trac 0000062]
    ''' </history>
    Public Shared Function GetSimpleDocName(ByVal strDocID As String) As String
        ' Exact match on the document ID; any other value, including an empty string, returns an
        ' empty string. FIGURE uses the shared FIGURE_NAME constant instead of a literal.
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
        End Select
        Return ""
    End Function
    ''' <summary>
    ''' DocTitleIDよりDocIDを取得する
    ''' </summary>
    ''' <param name="strDocTitleID"></param>
    ''' <returns></returns>
    ''' <history>
    ''' 2016-02-11   START[Trac 0000062]
    ''' </history>
    Public Shared Function GetDocIDByDocTitleID(ByVal strDocTitleID As String) As String
        ' Strips the DOC_ prefix for the five known title IDs only, and the output suits
        ' GetSimpleDocName: DOC_CLAIM gives CLAIM, which gives 权利要求书. Unknown titles return an
        ' empty string.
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
        End Select
        Return ""
    End Function

    Public Shared Sub IHelpButtonControlForm_HeHelpButtonClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        ' Both casts run before the Try, so a sender that is not a Form implementing
        ' IHelpButtonControlForm throws to the event raiser instead of reaching ShowErr.
        Dim frm As Form = CType(sender, Form)
        Dim hf As clsPatStory_Common_CW_BL.IHelpButtonControlForm = CType(sender, clsPatStory_Common_CW_BL.IHelpButtonControlForm)

        Try
            'ヘルプを表示するためキャンセルさせる
            e.Cancel = True

            ' Cancel is set before this call, so the default help-button handling stays suppressed
            ' even when ShowHelp throws and the error goes to ShowErr.
            Call ShowHelp(frm, hf.HelpKey, hf.Hash)
        Catch ex As Exception
            'エラーメッセージの表示と終了
            Call PatStoryCW.clsPatStory_Msg_CW.ShowErr(frm, "clsPatStory_Common_BL.IHelpButtonControlForm_HeHelpButtonClicked", ex)
        End Try

    End Sub


#End Region

#Region "other"
    '図表等
    Public Shared Function GetTableEtcName(ByVal intID As Integer, Optional ByVal blnLongName As Boolean = False) As String
        ' An ID outside the four TABLE_ETC cases returns an empty string. Table and Math2 give the
        ' same names in both modes; only Chem and Math switch between single characters and the
        ' CHEM_NAME and MATH_NAME constants.
        Dim str As String = ""

        If blnLongName Then

            Select Case intID
                Case TABLE_ETC.Table
                    str = "表"
                Case TABLE_ETC.Chem
                    str = CHEM_NAME
                Case TABLE_ETC.Math
                    str = MATH_NAME
                Case TABLE_ETC.Math2
                    str = "公式"
            End Select

        Else

            Select Case intID
                Case TABLE_ETC.Table
                    str = "表"
                Case TABLE_ETC.Chem
                    str = "化"
                Case TABLE_ETC.Math
                    str = "数"
                Case TABLE_ETC.Math2
                    str = "公式"
            End Select

        End If

        Return str
    End Function

    Public Shared Function GetImageName(ByVal imgType As IMAGE_TYPE, Optional ByVal blnLongName As Boolean = False) As String
        ' Mirrors GetTableEtcName over IMAGE_TYPE and adds Figure, which is 图 in short mode and
        ' FIGURE_NAME in long mode. Unmatched values give an empty string.
        Dim str As String = ""

        If blnLongName Then
            Select Case imgType
                Case IMAGE_TYPE.Figure
                    str = FIGURE_NAME
                Case IMAGE_TYPE.Table
                    str = "表"
                Case IMAGE_TYPE.Chem
                    str = CHEM_NAME
                Case IMAGE_TYPE.Math
                    str = MATH_NAME
                Case IMAGE_TYPE.Math2
                    str = "公式"
            End Select
        Else
            Select Case imgType
                Case IMAGE_TYPE.Figure
                    str = "图"
                Case IMAGE_TYPE.Table
                    str = "表"
                Case IMAGE_TYPE.Chem
                    str = "化"
                Case IMAGE_TYPE.Math
                    str = "数"
                Case IMAGE_TYPE.Math2
                    str = "公式"
            End Select
        End If

        Return str
    End Function

    'INSERTのせいで無理がある
    Public Shared Function GetTableEtcNo(ByVal intID As Integer, ByVal strNo As String) As String
        ' Uses the short prefixes of GetTableEtcName and appends strNo unchanged: Chem with "3"
        ' gives 化3, and an unmatched ID returns strNo alone.
        Dim str As String = ""

        Select Case intID
            Case TABLE_ETC.Table
                str = "表"
            Case TABLE_ETC.Chem
                str = "化"
            Case TABLE_ETC.Math
                str = "数"
            Case TABLE_ETC.Math2
                str = "公式"
        End Select

        Return str & strNo
    End Function

    ''' <summary>
    ''' Chem, Math and Math2 map to their IMAGE_TYPE namesakes. Table and every other value fall
    ''' through to IMAGE_TYPE.Table, so the result is never Figure.
    ''' </summary>
    Public Shared Function ConvTableEtcToImageType(ByVal imgType As TABLE_ETC) As IMAGE_TYPE

        Select Case imgType
            Case TABLE_ETC.Chem
                Return IMAGE_TYPE.Chem
            Case TABLE_ETC.Math
                Return IMAGE_TYPE.Math
            Case TABLE_ETC.Math2
                Return IMAGE_TYPE.Math2
        End Select

        Return IMAGE_TYPE.Table

    End Function


    ''' <summary>
    ''' The Bitmap is opened only to check the pixel format and is disposed by Using before the
    ''' TempFile is returned.
    ''' </summary>
    Public Shared Function SaveTempImage(ByVal mem As System.IO.MemoryStream) As clsUtil_CW.TempFile
        Dim temp As New clsUtil_CW.TempFile("")

        Using img As New Bitmap(mem)

            ' A 1bpp indexed image is re-encoded through GDI+ as PNG at temp.FileName. Every other
            ' pixel format is written as the stream's original bytes.
            If img.PixelFormat = Imaging.PixelFormat.Format1bppIndexed Then
                '２色ビットマップの場合書式を変えずそのままファイル出力する
                img.Save(temp.FileName, Imaging.ImageFormat.Png)

            Else
                ' FileMode.Create overwrites any existing file at that path. WriteTo copies the
                ' whole MemoryStream buffer regardless of Position, which the Bitmap constructor
                ' may have moved, so no seek back to the start is needed.
                Using fs As New System.IO.FileStream(temp.FileName, IO.FileMode.Create)
                    mem.WriteTo(fs)
                End Using

            End If

        End Using

        Return temp

    End Function

#End Region

End Class

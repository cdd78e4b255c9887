Friend Class dlgAbout_CW

    Const LIMIT_NAME_TRIAL As String = "试用期限"
    Const LIMIT_NAME_YEARLY As String = "有效期限"
    Const DATE_FORMAT_FORM As String = "yyyy年M月d日"

    Private m_addIn As DRALARAAddin_BL.IIBRAddIn

    Public Sub New(ByVal addIn As DRALARAAddin_BL.IIBRAddIn)
        InitializeComponent()
        Me.m_addIn = addIn
        Dim usr As DRALARAAddin_BL.UserInfo
        Dim productInfo As ApplicationServices.AssemblyInfo
        usr = clsPatStoryCW_BL.AuthProduct(DRALARAAddin_BL.ParaInfo.REQ_TYPE.Status, Nothing)

        productInfo = My.Application.Info()
        Me.lblProductName.Text = productInfo.Title

        Dim AppTypeName As String = clsPatStoryCW_BL.GetPatStoryAppTypeName(usr.ProductID)
        ' A non-empty type name is wrapped in full-width parentheses, and an empty one stays
        ' empty, so no bare brackets are shown.
        If AppTypeName <> "" Then AppTypeName = "（" & AppTypeName & "）"
        lblAppTypeName.Text = AppTypeName

        ' The label's designer text serves as the format template, and its placeholder receives
        ' the assembly version.
        lblVersion.Text = System.String.Format(lblVersion.Text, productInfo.Version.ToString())

        lblCopyright.Text = productInfo.Copyright

        lblTrial.Text = ""
        If usr.Limit = "" Then
            lblLimitDate.Visible = False
            Me.Height -= lblLimitDate.Location.Y - lblCopyright.Location.Y
        Else
            ' CDate parses the limit string, and a string it cannot parse throws here.
            lblLimitDate.Text = "有效期限：" & CDate(usr.Limit).ToString(DATE_FORMAT_FORM)
        End If

        Dim maxLabelWidth As Integer
        Dim tmpWidth As Integer

        ' Each label's right edge (X plus width) is compared, and the largest one is kept.
        maxLabelWidth = tlpProductName.Location.X + tlpProductName.Width

        tmpWidth = lblAppTypeName.Location.X + lblAppTypeName.Width
        If tmpWidth > maxLabelWidth Then maxLabelWidth = tmpWidth

        tmpWidth = lblVersion.Location.X + lblVersion.Width
        If tmpWidth > maxLabelWidth Then maxLabelWidth = tmpWidth

        tmpWidth = lblCopyright.Location.X + lblCopyright.Width
        If tmpWidth > maxLabelWidth Then maxLabelWidth = tmpWidth

        tmpWidth = lblLimitDate.Location.X + lblLimitDate.Width
        If tmpWidth > maxLabelWidth Then maxLabelWidth = tmpWidth

        ' The form only ever grows. For example, with a widest edge of 300, a logo X of 12 and the
        ' OK button's right edge at 290, the width grows by 22.
        If cmdOK.Right < maxLabelWidth + picLogo.Location.X Then
            Me.Width += (maxLabelWidth + picLogo.Location.X) - cmdOK.Right
        End If

        cmdInputProductKey.Visible = True
    End Sub

    Private Sub cmdInputProductKey_Click(sender As Object, e As EventArgs) Handles cmdInputProductKey.Click
        Dim usr As DRALARAAddin_BL.UserInfo
        Dim btnBack As Boolean
        btnBack = False

        usr = clsPatStoryCW_BL.AuthProduct(DRALARAAddin_BL.ParaInfo.REQ_TYPE.Regist, Me)
        btnBack = m_addIn.SetFunctionAvailable(usr)

        If btnBack Then
            Me.Close()
        End If
    End Sub

End Class

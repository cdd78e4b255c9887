' Shows the example sentences of one spec item under one header as HTML in the editor `edt`, and
' pastes them back into the owner control's document. `SetForm` loads the sentence rows and builds
' `m_strBody`, marking the target sentences in cyan. The body is loaded only once the dialog is
' shown: the `Shown` handler loads it, and a later `SetForm` call reloads it through
' `BeginInvoke`. When the editor raises `BodyLoaded`, `SetBody` wraps figure references in
' clickable anchors and applies word highlighting. The Set button sends the selected or whole
' HTML, without anchor tags, to the owner's `PasteHtml`.
Imports System.Text
Imports System.Text.RegularExpressions
Imports PatStoryCW.AddInDB_BL_CW
Imports PatStoryCW.clsPatStoryCW_DB
Imports PatStoryCW.clsUtil_CW
Imports PatStoryCW.clsPatStory_Msg_CW
Imports PatStoryCW.clsPatStoryCW_BL
Imports PatStoryCW.clsPatStory_DocCommon_CW
Imports PatStoryCW.clsPatStory_Common_CW_BL
Imports PatStoryCW.clsPatStory_Common_CW_DB
Imports System.Web

Public Class dlgSpecDataCW
    ''' <summary>
    ''' Base title of the window and the title label; `SetForm` appends the form short name and the
    ''' document name in full-width parentheses.
    ''' </summary>
    Private Const SPEC_EXAMPLE_TITLE As String = "例文检索数据"
    Private Const TIP_SET_TEXT As String = _
                "把对象文本反应到本文"
    Private Const TABLE_SPEC_HEADER_ALIAS As String = "A"
    Private Const TABLE_SPECIFICATION_ALIAS As String = "B"
    ''' <summary>
    ''' Joins image numbers into an anchor's `value` attribute in `SetBody`, and splits that
    ''' attribute again in `anc_Click`.
    ''' </summary>
    Private Const IMAGE_NO_DELIMITER As String = ","

    ''' <summary>
    ''' Identifies one sentence by paragraph and sentence number; `SetForm` compares these pairs
    ''' with each row's `PARAGRAPH_NO` and `SENTENCE_NO` to decide which sentences get the cyan
    ''' background.
    ''' </summary>
    Structure TARGET_SENTENCE
        ''' <summary>
        ''' 指定段落号
        ''' </summary>
        Public Paragraph As Integer

        ''' <summary>
        ''' 指定文段号
        ''' </summary>
        Public Sentence As Integer

        ''' <summary>
        ''' 构造函数
        ''' </summary>
        ''' <param name="intParagraph">段落</param>
        ''' <param name="intSentence">文段</param>
        Public Sub New(ByVal intParagraph As Integer, ByVal intSentence As Integer)
            Paragraph = intParagraph
            Sentence = intSentence
        End Sub
    End Structure    'End Structure : TARGET_SENTENCE

    ''' <summary>
    ''' 窗体是否已经初始化
    ''' </summary>
    Private m_blnLoaded As Boolean = False

    ''' <summary>
    ''' 文档内容
    ''' </summary>
    Private m_strBody As String = ""

    ''' <summary>
    ''' 选择文本
    ''' </summary>
    Private m_strSelectedText As String = ""

    ''' <summary>
    ''' 头部ID
    ''' </summary>
    Private m_intHeaderID As Integer

    ''' <summary>
    ''' 高亮显示的附图编号
    ''' </summary>
    Private m_strHilightFigNo As String

    ''' <summary>
    ''' 附图锚点信息
    ''' </summary>
    Private m_lstFigAncInfo As List(Of KeyValuePair(Of String, String()))

    ''' <summary>
    ''' 对象例文
    ''' </summary>
    Private m_lstTgt As List(Of TARGET_SENTENCE)

    ''' <summary>
    ''' 高亮设置
    ''' </summary>
    Private m_ht As HilightTextColor

    ''' <summary>
    ''' 图编号列表
    ''' </summary>
    Private m_lstFigNo As List(Of String)

    ''' <summary>
    ''' 调用本窗体的控件
    ''' </summary>
    Private m_ctrOwner As ctrSearchSpecData_CW = Nothing

    ''' <summary>
    ''' 构造函数
    ''' </summary>
    ''' <param name="ctrOwner">调用本窗体的控件</param>
    Public Sub New(ctrOwner As ctrSearchSpecData_CW)
        ' 的调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。    
        m_ctrOwner = ctrOwner

        ' 初始化
        SetInit()
    End Sub    'New

    ''' <summary>
    ''' 设置窗体数据
    ''' </summary>
    ''' <param name="intHeaderID">所属ID</param>
    ''' <param name="strItemID">对象ID</param>
    ''' <param name="strFigNo">高亮显示的附图编号</param>
    ''' <remarks></remarks>
    Public Sub SetForm(intHeaderID As Integer, _
                       strItemID As String, _
                       ht As HilightTextColor, _
                       strFigNo As String, _
                       ParamArray atgt() As TARGET_SENTENCE)
        ' Declared outside the `Try` so the `Finally` block can still build the title after an
        ' early exit or an exception; it stays empty when no form row matches the item ID.
        Dim strFormName As String = ""
        Try
            ' `SetBody` reads these two values later, after the editor reports that the body has
            ' loaded.
            m_strHilightFigNo = strFigNo
            m_ht = ht

            ' 记录对象
            m_lstTgt = atgt.ToList()

            ' 记录所属ID
            m_intHeaderID = intHeaderID

            ' 清空内容
            m_strBody = ""

            ' 附图信息
            m_lstFigNo = m_ctrOwner.GetTargetDataImageInfoList(m_intHeaderID) _
                          .Select(Function(c) c.Key).ToList()

            ' 设置相关附图菜单
            cmiShowAllFigure.Enabled = m_lstFigNo.Count > 0

            ' 获得文件名称
            Dim fil() As DataRow = m_dtFormInfo.Select("ID " & ConvSQLChar_WhereEqual(strItemID, False))
            ' Only the first matching row of `m_dtFormInfo` is used; its `SHORT_NAME` plus a
            ' full-width colon becomes the title prefix.
            If fil.Length > 0 Then
                strFormName = "" & fil(0)("SHORT_NAME") & "："
            End If

            ' 取得例文
            Dim sbSQL As StringBuilder = New StringBuilder()
            ' The ORDER BY on paragraph and sentence number matters, because the loop below
            ' detects a new paragraph by comparing each row with the previous one.
            With sbSQL
                .Remove(0, .Length)
                .Append(" SELECT ")
                .Append(" A.HEADER_ID")
                .Append(",B.ITEM_ID")
                .Append(",B.PARAGRAPH_NO")
                .Append(",B.SENTENCE_NO")
                .Append(",B.EX_SENTENCE")
                .Append(" FROM T_SPEC_HEADER A")
                .Append(" INNER JOIN T_SPEC B")
                .Append(" ON A.HEADER_ID = B.HEADER_ID")
                ' The helper supplies the comparison text that follows the column name, for both
                ' the numeric header ID and the character item ID.
                .Append(" WHERE A.HEADER_ID " & ConvSQLNum_WhereEqual(m_intHeaderID, False))
                .Append(" AND B.ITEM_ID " & ConvSQLChar_WhereEqual(strItemID, False))
                .Append(" ORDER BY")
                .Append(" A.HEADER_ID")
                .Append(",B.ITEM_ID")
                .Append(",B.PARAGRAPH_NO")
                .Append(",B.SENTENCE_NO")

            End With

            ' The SQL goes out as a `SelectSQL` request; the rows come back in the result table
            ' named `DATA`.
            Dim pi As ParaInfo = New ParaInfo()
            pi.Type = REQ_TYPE.SelectSQL
            pi.AddPara("SQL", sbSQL.ToString())

            Dim dbRes As DBResult = GetDBResult(pi, Me)
            Dim dt As DataTable = dbRes.GetTable("DATA")

            ' 没有的话直接退出
            If dt.Rows.Count = 0 Then
                ' With no rows, `m_strBody` stays empty and the `Finally` block still sets the
                ' title, but no reload is posted here. An already shown editor therefore keeps its
                ' current content.
                Exit Sub
            End If

            ' The start value -1 is never compared, because the paragraph check below runs only
            ' when `i > 0`.
            Dim intParagraph As Integer = -1
            Dim dr As DataRow
            ' Cleared so that this call captures the text of its own first matching target
            ' sentence.
            m_strSelectedText = ""
            For i As Integer = 0 To dt.Rows.Count - 1
                Dim tgt As TARGET_SENTENCE = New TARGET_SENTENCE()
                dr = dt.Rows(i)
                ' The column values are converted implicitly to `Integer` on assignment.
                tgt.Paragraph = dr("PARAGRAPH_NO")
                tgt.Sentence = dr("SENTENCE_NO")

                ' 非首件，且段落不同于上一段，且对象为段落时执行
                If i > 0 AndAlso tgt.Paragraph <> intParagraph Then
                    ' Only CLAIM items get an empty paragraph between paragraphs. For example,
                    ' rows (1,1), (1,2), (2,1) put one blank `<p>` before the third sentence, and
                    ' none for other items.
                    If strItemID = "CLAIM" Then
                        m_strBody = m_strBody & "<p>&nbsp;</p>"
                    End If
                End If

                Dim strSentence As String = "" & dr("EX_SENTENCE") '取得文段
                ' Line feeds inside a sentence become `<br>`, so a multi-line sentence keeps its
                ' breaks within its single `<p>`.
                Dim strSentenceHtml As String = Replace(strSentence, vbLf, "<br>")
                Dim strST As String = ""
                Dim strEN As String = ""
                ' 取得例文
                If m_lstTgt.Exists(Function(c) c.Paragraph = tgt.Paragraph AndAlso c.Sentence = tgt.Sentence) Then
                    ' The span is added only when the row's paragraph and sentence pair equals one
                    ' of the pairs passed to this call.
                    strST = "<span style=""background-color:" & GetHtmlColorCode(Color.Cyan) & """>"
                    strEN = "</span>"

                    ' Only the first matching sentence is kept; `SetBody` later passes it to
                    ' `edt.SearchWord`.
                    If m_strSelectedText = "" Then
                        ' Tags are stripped, CRLF is normalised to LF, and then each LF becomes
                        ' CR. For example, "a\r\nb" becomes "a\nb" and then "a\rb".
                        m_strSelectedText = Replace(ConvCrLfToLf(RemoveTextTag(strSentence, False)), vbLf, vbCr)
                    End If
                End If
                ' Each sentence becomes its own `<p>`, led by a full-width space.
                m_strBody = m_strBody & "<p>　" & strST & strSentenceHtml & strEN & "</p>"

                ' 记录用文段
                intParagraph = tgt.Paragraph
            Next i

            '设置例文记录
            cboPasteTarget.SelectedValue = strItemID
            ' If the item ID is not among the combo's filtered rows, `SelectedIndex` is -1, and
            ' the first paste target is chosen instead.
            If cboPasteTarget.SelectedIndex < 0 Then
                cboPasteTarget.SelectedIndex = 0
            End If

            ' 加载例文
            If m_blnLoaded Then
                ' Before the `Shown` event the body is loaded by the `Shown` handler. After it,
                ' the reload is posted through `BeginInvoke`, so it runs once the current call has
                ' returned.
                edt.BeginInvoke(New Action(AddressOf LoadBody))
            End If

        Finally
            ' Runs on a normal end, an early exit or an exception. For example, short name X and
            ' document name D give the title 例文检索数据（X：D）.
            Dim strDocName As String = m_ctrOwner.GetDocSourceName(m_intHeaderID)
            Dim strTitle As String = _
                    SPEC_EXAMPLE_TITLE & "（" & strFormName & strDocName & "）"
            lblTitle.Text = strTitle
            Me.Text = strTitle
            ' Copies the owner's checkbox state. The resulting `CheckedChanged` writes back only
            ' when the two states differ, so the two boxes do not bounce.
            chkRemoveSign.Checked = m_ctrOwner.chkRemoveSign.Checked
        End Try
    End Sub

    ''' <summary>
    ''' 显示窗体时的处理
    ''' </summary>
    ''' <param name="sender">发送者</param>
    ''' <param name="e">E</param>
    ''' <remarks></remarks>
    Private Sub dlgSpecData_Shown(sender As Object, e As EventArgs) _
            Handles Me.Shown
        ' The flag is set before loading, so any later `SetForm` call reloads the editor through
        ' `BeginInvoke`.
        Try
            m_blnLoaded = True
            LoadBody()
        Catch ex As Exception
            ' Errors are reported with this handler's name rather than thrown out of the event.
            ShowErr(Me, "dlgSpecDataW.dlgSpecData_Shown", ex)
        End Try
    End Sub

    ''' <summary>
    ''' 关闭窗体时的处理
    ''' </summary>
    ''' <param name="sender">发送者</param>
    ''' <param name="e">e</param>
    ''' <remarks></remarks>
    Private Sub dlgSpecData_FormClosing(sender As Object, e As FormClosingEventArgs) _
            Handles Me.FormClosing
        ' 设置回到本文焦点
        m_ctrOwner.Focus()
    End Sub

    ''' <summary>
    ''' 例文显示完成时的处理
    ''' </summary>
    ''' <param name="sender">发送者</param>
    ''' <param name="e">e</param>
    ''' <remarks></remarks>
    Private Sub edt_BodyLoaded(sender As Object, e As System.EventArgs) _
            Handles edt.BodyLoaded
        ' `BodyLoaded` follows the `edt.LoadBody` call made in `LoadBody`. The document DOM is
        ' available only from this point, which is why `SetBody` runs here.
        Try
            SetBody()
        Catch ex As Exception
            ShowErr(Me, "dlgSpecDataW.edt_BodyLoaded", ex)
        End Try
    End Sub

    ''' <summary>
    ''' “反应到本文”按钮点击时处理
    ''' </summary>
    ''' <param name="sender">发送者</param>
    ''' <param name="e">e</param>
    ''' <remarks></remarks>
    Private Sub cmdSet_Click(sender As Object, e As EventArgs) _
            Handles cmdSet.Click
        ' Neither branch checks a paste target; the combo's selected value is used as it stands.
        Try
            Dim strHtml As String
            ' 获得并设置范围
            If rdoRegion_Selected.Checked Then
                ' In selected-region mode, a selection that trims to nothing pastes nothing.
                If TrimMultiLine(edt.GetSelectedText()) = "" Then
                    Exit Sub
                End If
                ' 取得Html
                strHtml = edt.GetSelectedHtml()
            Else
                ' Either way, the HTML then loses all opening and closing `a` tags while keeping
                ' their text, so the figure anchors added by `SetBody` are not pasted.
                strHtml = edt.Body(False)
            End If

            ' 去除a标签
            strHtml = Regex.Replace("" & strHtml, "</?a(\s+[^>]*)?>", _
                                    "", RegexOptions.IgnoreCase)

            ' 替换指定的Region内容
            Dim strPasteTarget As String = "" & cboPasteTarget.SelectedValue
            Dim strRgnText As String

            ' 重置字体
            clsPatStoryCW_BL.m_strFontName = ""
            ' 10 is only the starting size. If `GetFontInfo` returns a font name for the target
            ' region, that name and the size value after the call become the shared font settings
            ' in `clsPatStoryCW_BL`; otherwise the font name stays empty after the reset above.
            Dim sglFontSize As Single = 10
            strRgnText = clsPatStoryCW_BL.GetFontInfo(m_ctrOwner.m_oWin, _
                                                      strPasteTarget, _
                                                      sglFontSize)
            If strRgnText <> "" Then
                clsPatStoryCW_BL.m_strFontName = strRgnText
                clsPatStoryCW_BL.m_sglFonSize = sglFontSize
            End If

            ' The owner inserts the HTML at the last position or at the selection, depending on
            ' the radio button, into the chosen target region. The remove-sign flag controls
            ' whether figure marks and similar text are dropped.
            m_ctrOwner.PasteHtml(strHtml, _
                                 rdoSelect_Pos_Last.Checked, _
                                 strPasteTarget, _
                                 chkRemoveSign.Checked)
            ' 设置回到本文焦点
            txtDmy.Focus()
            ' Focus first moves to the dummy text box so that the dialog's controls let go of it;
            ' then the owner's target Word window is activated.
            WordHanleUtility.ActiveWordWindow(m_ctrOwner.TargetWindow)

        Catch ex As Exception
            ShowErr(Me, "dlgSpecDataW.cmdSet_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' “关闭”按钮点击时处理
    ''' </summary>
    ''' <param name="sender">发送者</param>
    ''' <param name="e">e</param>
    ''' <remarks></remarks>
    Private Sub cmdClose_Click(sender As Object, e As EventArgs) _
            Handles cmdClose.Click
        Try
            ' Closing raises `FormClosing`, which hands focus back to the owner control.
            Me.Close()
        Catch ex As Exception
            ShowErr(Me, "dlgSpecDataW.cmdClose_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' “复制”菜单点击时处理
    ''' </summary>
    ''' <param name="sender">发送者</param> 
    ''' <param name="e">e</param>
    ''' <remarks></remarks>
    Private Sub cmiCopy_Click(sender As Object, _
                              e As EventArgs) _
            Handles cmiCopy.Click
        Try
            edt.CopyText()
        Catch ex As Exception
            ShowErr(Me, "dlgSpecDataW.cmiCopy_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' “全选”菜单点击时处理
    ''' </summary>
    ''' <param name="sender">发送者</param>
    ''' <param name="e">e</param>
    ''' <remarks></remarks>
    Private Sub cmiSelectAll_Click(sender As Object, _
                                     e As EventArgs) _
            Handles cmiSelectAll.Click
        Try
            ' 全选文本 
            edt.SelectAllText()
        Catch ex As Exception
            ShowErr(Me, "dlgSpecDataW.cmiSelectAll_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' “显示全部附图”菜单点击时处理
    ''' </summary>
    ''' <param name="sender">发送者</param>
    ''' <param name="e">e</param>
    ''' <remarks></remarks>
    Private Sub cmiShowAllFigure_Click(sender As Object, _
                                       e As EventArgs) _
            Handles cmiShowAllFigure.Click
        Try
            ' The menu item is also disabled in `SetForm` when there are no figures; this check
            ' guards a direct call.
            If m_lstFigNo.Count > 0 Then
                m_ctrOwner.ShowImageData(m_intHeaderID, m_lstFigNo.ToArray())
            End If
        Catch ex As Exception
            ShowErr(Me, "dlgSpecDataW.cmiShowAllFigure_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' “粘贴除附图标记等文字以外的文本”选择状态改变时处理
    ''' </summary>
    ''' <param name="sender">发送者</param>
    ''' <param name="e">e</param>
    ''' <remarks></remarks>
    Private Sub chkRemoveSign_CheckedChanged(sender As Object, _
                                             e As EventArgs) _
            Handles chkRemoveSign.CheckedChanged
        ' A null owner is skipped, and the owner's box is written only when it differs, which
        ' keeps the two-way sync from looping.
        Try
            ' 和主窗口的选择状态保持一致
            If m_ctrOwner IsNot Nothing AndAlso _
                m_ctrOwner.chkRemoveSign.Checked <> chkRemoveSign.Checked Then
                m_ctrOwner.chkRemoveSign.Checked = chkRemoveSign.Checked
            End If
        Catch ex As Exception
            ShowErr(Me, "dlgSpecDataW.chkRemoveSign_CheckedChanged", ex)
        End Try
    End Sub

    ''' <summary>
    ''' 标题Paint事件处理
    ''' </summary>
    ''' <param name="sender">发送者</param>
    ''' <param name="e">E</param>
    ''' <remarks></remarks>
    Private Sub lblTitle_Paint(sender As Object,
                               e As PaintEventArgs) _
            Handles lblTitle.Paint
        Try
            ' 标题文字区域
            Dim rct As Rectangle = lblTitle.Bounds
            ' The text area is inset 3 pixels on each side of the label bounds.
            Dim rctTitle As Rectangle = New Rectangle(rct.X + 3, rct.Y + 3, _
                                                      rct.Width - 6, rct.Height - 6)

            Dim font As Font = lblTitle.Font
            ' Custom drawing happens only when the text is wider than the inset area; otherwise
            ' the label's normal painting is left as it is.
            Dim sizText As Size = TextRenderer.MeasureText(lblTitle.Text, font)
            ' 如果太长的场合，超出部分显示...
            If sizText.Width > rctTitle.Width Then
                Dim g As Graphics = e.Graphics
                Using sb As SolidBrush = New SolidBrush(lblTitle.BackColor)
                    g.FillRectangle(sb, rct)
                    ' `EndEllipsis` cuts the overflowing title and ends it with an ellipsis,
                    ' centred vertically.
                    TextRenderer.DrawText(g, _
                                          lblTitle.Text, _
                                          font, _
                                          rctTitle, _
                                          lblTitle.ForeColor, _
                                          TextFormatFlags.VerticalCenter Or _
                                              TextFormatFlags.EndEllipsis)
                End Using
            End If
        Catch ex As Exception
            ShowErr(Me, "dlgSpecDataW.lblTitle_Paint", ex)
        End Try
    End Sub

    ''' <summary>
    ''' 锚点Click事件的处理
    ''' </summary>
    ''' <param name="sender">发送者</param>
    ''' <param name="e">E</param>
    ''' <remarks></remarks>
    Private Sub anc_Click(sender As Object, e As EventArgs)
        Try
            ' The sender is the clicked anchor element. `SetBody` wrapped figure references in
            ' anchors whose `VALUE` attribute holds the image numbers joined by commas.
            Dim anc As HtmlElement = sender
            Dim strImgNo As String = "" & anc.GetAttribute("VALUE")
            ' Anchors without a value, such as links already present in the loaded text, do
            ' nothing.
            If strImgNo = "" Then
                Exit Sub
            End If

            ' For example, the value "1,2" yields the image numbers "1" and "2", which the owner
            ' shows for this header.
            Dim arrImageNo() As String = _
                    Split(strImgNo, IMAGE_NO_DELIMITER)
            m_ctrOwner.ShowImageData(m_intHeaderID, arrImageNo)

        Catch ex As Exception
            ShowErr(Me, "dlgSpecDataW.anc_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' 初始化窗体画面
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetInit()
        ' 设置提示
        tip.SetToolTip(cmdSet, TIP_SET_TEXT)
        tip.SetToolTip(cmdClose, "关闭该窗口。")

        ' The combo binds to a copy of the form table, so its view and filter are separate from
        ' the shared table.
        Dim dtTarget As DataTable = m_dtFormInfo.Copy()
        ' 只显示取得例文的部分
        Dim dvTarget As DataView = New DataView(dtTarget)
        ' Keeps only the forms whose `GET_EXAMPLE` equals the string that `ConvBlnToStr(True)`
        ' yields.
        dvTarget.RowFilter = "GET_EXAMPLE " & ConvSQLChar_WhereEqual(ConvBlnToStr(True), False)

        ' `ID` is the value, which `SetForm` selects by the item ID; `SHORT_NAME` is the text
        ' shown.
        cboPasteTarget.DataSource = dvTarget
        cboPasteTarget.DisplayMember = "SHORT_NAME"
        cboPasteTarget.ValueMember = "ID"

        Me.Text = SPEC_EXAMPLE_TITLE
        lblTitle.Text = SPEC_EXAMPLE_TITLE
    End Sub    'SetInit

    ''' <summary>
    ''' 加载正文
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadBody()
        ' The editor stays disabled until `SetBody` finishes its search and re-enables it in its
        ' `Finally` block.
        edt.Enabled = False
        ' The editor raises `BodyLoaded` after this load, and that event leads into `SetBody`.
        edt.LoadBody(m_strBody, True, "")
    End Sub

    ''' <summary>
    ''' 设置正文内容
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetBody()
        ' 取得正文的内容
        Dim br As AttrBrowser_CW = edt.EditorBrowser
        Dim elmBody As HtmlElement = br.Document.Body
        ' The plain text of the body is what the owner scans for figure references.
        Dim strText As String = elmBody.InnerText

        Dim blnSrcFigNoOnly As Boolean = False
        ' Figure-only mode applies when no target sentences were passed but a figure number is
        ' set; the colour history is then ignored in favour of gold marks on that figure's
        ' references.
        If m_lstTgt.Count = 0 AndAlso m_strHilightFigNo <> "" Then
            blnSrcFigNoOnly = True
        End If

        ' 取得附图锚点信息
        m_lstFigAncInfo = m_ctrOwner.GetImageAnchorInfo(m_intHeaderID, strText)

        ' 按照附图编号长度降序排列，以免先处理了短附图而导致后面的长附图被破坏
        m_lstFigAncInfo = m_lstFigAncInfo _
                          .Where(Function(c) c.Value.Count > 0) _
                          .OrderByDescending(Function(c) c.Key.Length) _
                          .ToList()

        ' 处理附图相关文本
        Dim lstSrcFigNo As List(Of String) = New List(Of String)()
        ' Keys whose image list contains the highlight number go to `lstSrcFigNo`. Keys that only
        ' match the pattern "图" plus that number go to `lstRltFigNo`. For example, with highlight
        ' number 3, a key mapped to ["3"] is a source key, while a key "图3A" mapped to other
        ' images is a related key.
        Dim lstRltFigNo As List(Of String) = New List(Of String)()
        For Each fig As KeyValuePair(Of String, String()) In m_lstFigAncInfo

            If blnSrcFigNoOnly Then
                Dim strFigNo As String = fig.Key
                Dim lstImgNo As List(Of String) = fig.Value.ToList()
                If lstImgNo.Contains(m_strHilightFigNo) Then
                    lstSrcFigNo.Add(strFigNo)
                ElseIf Regex.IsMatch("" & strFigNo, "图" & m_strHilightFigNo) Then
                    lstRltFigNo.Add(strFigNo)
                End If
            End If

            Dim strKey As String = fig.Key
            ' Encoded because the joined image numbers are written into an HTML attribute.
            Dim strValue As String = HttpUtility.HtmlEncode(Join(fig.Value, IMAGE_NO_DELIMITER))

            ' 循环处理（确保把所有相同的图编号都处理到）
            Dim obj As Object = br.Document.DomDocument
            Dim body As Object = obj.body
            Dim rct As Object = body.createTextRange

            ' Every occurrence is visited. Because longer keys come first, a short key such as
            ' "图1" found inside an existing "图12" anchor reaches the anchor check below and is
            ' left alone.
            While rct.findText(strKey, 1, 0)
                ' `htmlText` keeps any markup inside the match, so that markup ends up inside the
                ' new anchor.
                Dim strHtml As String = rct.htmlText
                Dim blnIsAddAtr As Boolean = False
                Dim parent As Object = rct.parentElement
                Dim intCounter As Integer = 0
                ' Walks up from the match to decide what to do. A paragraph element means wrap
                ' it. An anchor means it is already linked, so leave it. Climbing more than 10
                ' levels, or past the root, gives up without wrapping.
                While True
                    ' Both patterns are anchored at the start of `OuterHtml`, so only the
                    ' element's own opening tag counts, not tags nested inside it.
                    Dim strOuterHtml As String = parent.OuterHtml
                    ' 直接命中段落，则放在段落里
                    If Regex.IsMatch("" & strOuterHtml, "^\s*<p(\s+[^>]*)?>", RegexOptions.IgnoreCase) Then
                        blnIsAddAtr = True
                        Exit While
                    End If
                    ' 命中附图锚点，则不处理
                    If Regex.IsMatch("" & strOuterHtml, "^\s*<a(\s+[^>]*)?>", RegexOptions.IgnoreCase) Then
                        Exit While
                    End If

                    ' 循环10次还找不到就真的不放了
                    intCounter += 1
                    If intCounter > 10 Then
                        Exit While
                    End If

                    ' 到父级继续搜索
                    parent = parent.parentElement
                    If parent Is Nothing Then
                        Exit While
                    End If
                End While

                ' 直接命中段落，则放在段落里
                If blnIsAddAtr Then
                    ' The anchor neither navigates nor runs script on click. Its `value` attribute
                    ' carries the encoded image numbers that `anc_Click` reads back.
                    strHtml = _
                        GetStringFormat("<a href=""javascript:void(0)"" " + _
                                        "value=""{1}"" " + _
                                        "onclick=""return false;"">{0}</a>", _
                                        strHtml, strValue)
                    ' Replaces the matched text in place with the wrapped version.
                    rct.pasteHTML(strHtml)
                End If
                ' Collapsing to the end makes the next `findText` start after this match. Without
                ' it, the same occurrence would be found again and the loop would never end.
                rct.collapse(False)
            End While
        Next fig

        '禁止所有a标签,追加跳转事件 
        elmBody = br.Document.Body
        Dim ancList As IEnumerator = elmBody.GetElementsByTagName("A").GetEnumerator()
        While ancList.MoveNext()
            Dim anc As HtmlElement = ancList.Current
            anc.SetAttribute("href", "javascript:void(0)")
            ' Removing the handler before adding it keeps at most one `anc_Click` subscription on
            ' each element object, including links that were present in the original text.
            RemoveHandler anc.Click, AddressOf Me.anc_Click
            AddHandler anc.Click, AddressOf Me.anc_Click
        End While

        ' 设置高亮
        Dim lstHilightInfo As List(Of HilightWordColorInfo) = _
                New List(Of HilightWordColorInfo)()

        ' In figure-only mode only the source keys are marked, in gold. Otherwise each non-empty
        ' word from the owner's colour history keeps its own background colour.
        If blnSrcFigNoOnly Then
            For Each strKey As String In lstSrcFigNo
                lstHilightInfo.Add(New HilightWordColorInfo(strKey, Color.Gold, ""))
            Next
        Else
            For Each tcs As HilightTextColor.TEXT_COLOR In m_ht.ColorHistoryList
                Dim strWord As String = tcs.Text
                If strWord <> "" Then
                    lstHilightInfo.Add(New HilightWordColorInfo(strWord, tcs.BackColor, ""))
                End If
            Next
        End If

        ' The `Finally` block re-enables the editor even if the search throws.
        edt.Enabled = False
        Try
            ' 取得附图编号高亮情报
            Dim lstSearchWord As List(Of String) = m_lstFigAncInfo _
                                                .Where(Function(c) c.Value.ToList().Contains(m_strHilightFigNo)) _
                                                .OrderByDescending(Function(c) c.Key.Length) _
                                                .Select(Function(c) c.Key) _
                                                .Distinct() _
                                                .ToList()

            ' `lstSearchWord` holds the distinct keys whose image lists contain the highlight
            ' number, longest first. It is used only when a highlight number is set.
            If m_strHilightFigNo <> "" Then
                ' 取得附图默认色
                Dim clrBackColor As Color = Color.White
                Dim strFigWord As String = "图" & m_strHilightFigNo
                Dim hwci As HilightWordColorInfo
                ' If "图" plus the number already has a colour in the list, that colour is reused.
                ' Otherwise a new `HilightTextColor` is built from the colours already in use and
                ' asked for this word's colour.
                hwci = lstHilightInfo.Find(Function(c) c.Word = strFigWord)
                If hwci Is Nothing Then
                    Dim arrTextColor() As Color = lstHilightInfo.Select(Function(c) c.BackColor).Distinct().ToArray()
                    Dim ht As HilightTextColor = New HilightTextColor(arrTextColor)
                    Dim tcs As HilightTextColor.TEXT_COLOR = ht.GetTextColor(strFigWord)
                    clrBackColor = tcs.BackColor
                Else
                    clrBackColor = hwci.BackColor
                End If

                ' Every figure key of the highlighted image gets the same background colour.
                For Each strKey As String In lstSearchWord
                    lstHilightInfo.Add(New HilightWordColorInfo(strKey, clrBackColor, ""))
                Next strKey
            End If
            ' The related keys from the figure-only pass go into the search info beside the
            ' coloured words.
            Dim swi As WBEditor_CW.SearchWordInfo = _
                        New WBEditor_CW.SearchWordInfo(lstHilightInfo.ToArray(),
                                                       lstRltFigNo.ToArray(),
                                                       True)
            ' The first target sentence's text, captured in `SetForm`, goes along with the
            ' highlight words.
            edt.SearchWord(swi, False, m_strSelectedText)
        Finally
            edt.Enabled = True
        End Try
    End Sub    'SetBody

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrSearchSpecData_CW
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cboForm = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboSearchKey = New System.Windows.Forms.ComboBox()
        Me.lblSearchKey = New System.Windows.Forms.Label()
        Me.cboAndOr_KeyWord = New System.Windows.Forms.ComboBox()
        Me.chkRemoveSimilar = New System.Windows.Forms.CheckBox()
        Me.cmdSearch = New System.Windows.Forms.Button()
        Me.pnlSelect = New System.Windows.Forms.Panel()
        Me.pnlPasteTarget = New System.Windows.Forms.Panel()
        Me.cboPasteTarget = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.rdoSelect_Pos_Carret = New System.Windows.Forms.RadioButton()
        Me.rdoSelect_Pos_Last = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dgvParagraph = New System.Windows.Forms.DataGridView()
        Me.COL_ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_FORM_KEY = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_PARAGRAPH = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_SENTENCE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_DOC_NO = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.COL_ITEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmn = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmisepShowAllImage = New System.Windows.Forms.ToolStripSeparator()
        Me.cmiShowAllImage = New PatStoryCW.PatStoryCommon.ExToolStripMenuItem()
        Me.cmdShowAllImage = New System.Windows.Forms.Button()
        Me.lblCnt = New System.Windows.Forms.Label()
        Me.cmdImportSpecData = New System.Windows.Forms.Button()
        Me.tip = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblSearch = New System.Windows.Forms.Label()
        Me.chkRemoveSign = New System.Windows.Forms.CheckBox()
        Me.cboSeiriNo = New System.Windows.Forms.ComboBox()
        Me.cboAndOr_SeiriNo = New System.Windows.Forms.ComboBox()
        Me.lblSeiriNo = New System.Windows.Forms.Label()
        Me.cboIPC = New System.Windows.Forms.ComboBox()
        Me.cboInventor = New System.Windows.Forms.ComboBox()
        Me.cboApplicant = New System.Windows.Forms.ComboBox()
        Me.cboPatentName = New System.Windows.Forms.ComboBox()
        Me.txtTimeStamp_To = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtTimeStamp_From = New System.Windows.Forms.TextBox()
        Me.lblTimeStamp = New System.Windows.Forms.Label()
        Me.txtAppDate_To = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtAppDate_From = New System.Windows.Forms.TextBox()
        Me.lblAppDate = New System.Windows.Forms.Label()
        Me.cboAndOr_IPC = New System.Windows.Forms.ComboBox()
        Me.lblIPC = New System.Windows.Forms.Label()
        Me.cboAndOr_Inventor = New System.Windows.Forms.ComboBox()
        Me.lblInventor = New System.Windows.Forms.Label()
        Me.cboAndOr_Applicant = New System.Windows.Forms.ComboBox()
        Me.cboAndOr_PatentName = New System.Windows.Forms.ComboBox()
        Me.lblApplicant = New System.Windows.Forms.Label()
        Me.lblPatentName = New System.Windows.Forms.Label()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.wbWork = New System.Windows.Forms.WebBrowser()
        Me.DataGridViewNumericUpDownColumn1 = New PatStoryCW.DataGridViewNumericUpDownColumn()
        Me.pnlSelect.SuspendLayout()
        Me.pnlPasteTarget.SuspendLayout()
        CType(Me.dgvParagraph, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmn.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdClose.Location = New System.Drawing.Point(428, 596)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(70, 23)
        Me.cmdClose.TabIndex = 50
        Me.cmdClose.TabStop = False
        Me.cmdClose.Text = "关闭"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cboForm
        '
        Me.cboForm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboForm.FormattingEnabled = True
        Me.cboForm.Location = New System.Drawing.Point(82, 78)
        Me.cboForm.Name = "cboForm"
        Me.cboForm.Size = New System.Drawing.Size(94, 21)
        Me.cboForm.TabIndex = 27
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(3, 83)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(66, 13)
        Me.Label1.TabIndex = 26
        Me.Label1.Text = "目标项目："
        '
        'cboSearchKey
        '
        Me.cboSearchKey.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboSearchKey.FormattingEnabled = True
        Me.cboSearchKey.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.cboSearchKey.Location = New System.Drawing.Point(82, 4)
        Me.cboSearchKey.Name = "cboSearchKey"
        Me.cboSearchKey.Size = New System.Drawing.Size(358, 21)
        Me.cboSearchKey.TabIndex = 1
        '
        'lblSearchKey
        '
        Me.lblSearchKey.AutoSize = True
        Me.lblSearchKey.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSearchKey.Location = New System.Drawing.Point(3, 8)
        Me.lblSearchKey.Name = "lblSearchKey"
        Me.lblSearchKey.Size = New System.Drawing.Size(53, 13)
        Me.lblSearchKey.TabIndex = 0
        Me.lblSearchKey.Text = "关键字："
        '
        'cboAndOr_KeyWord
        '
        Me.cboAndOr_KeyWord.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAndOr_KeyWord.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAndOr_KeyWord.FormattingEnabled = True
        Me.cboAndOr_KeyWord.Location = New System.Drawing.Point(443, 4)
        Me.cboAndOr_KeyWord.Name = "cboAndOr_KeyWord"
        Me.cboAndOr_KeyWord.Size = New System.Drawing.Size(54, 21)
        Me.cboAndOr_KeyWord.TabIndex = 2
        '
        'chkRemoveSimilar
        '
        Me.chkRemoveSimilar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkRemoveSimilar.AutoSize = True
        Me.chkRemoveSimilar.Location = New System.Drawing.Point(309, 83)
        Me.chkRemoveSimilar.Name = "chkRemoveSimilar"
        Me.chkRemoveSimilar.Size = New System.Drawing.Size(130, 17)
        Me.chkRemoveSimilar.TabIndex = 28
        Me.chkRemoveSimilar.Text = "不显示类似的例文"
        Me.chkRemoveSimilar.UseVisualStyleBackColor = True
        Me.chkRemoveSimilar.Visible = False
        '
        'cmdSearch
        '
        Me.cmdSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSearch.Location = New System.Drawing.Point(442, 79)
        Me.cmdSearch.Name = "cmdSearch"
        Me.cmdSearch.Size = New System.Drawing.Size(56, 23)
        Me.cmdSearch.TabIndex = 29
        Me.cmdSearch.Text = "检索"
        Me.cmdSearch.UseVisualStyleBackColor = True
        '
        'pnlSelect
        '
        Me.pnlSelect.Controls.Add(Me.pnlPasteTarget)
        Me.pnlSelect.Controls.Add(Me.rdoSelect_Pos_Carret)
        Me.pnlSelect.Controls.Add(Me.rdoSelect_Pos_Last)
        Me.pnlSelect.Controls.Add(Me.Label2)
        Me.pnlSelect.Location = New System.Drawing.Point(3, 108)
        Me.pnlSelect.Name = "pnlSelect"
        Me.pnlSelect.Size = New System.Drawing.Size(496, 24)
        Me.pnlSelect.TabIndex = 30
        '
        'pnlPasteTarget
        '
        Me.pnlPasteTarget.Controls.Add(Me.cboPasteTarget)
        Me.pnlPasteTarget.Controls.Add(Me.Label3)
        Me.pnlPasteTarget.Location = New System.Drawing.Point(235, 1)
        Me.pnlPasteTarget.Name = "pnlPasteTarget"
        Me.pnlPasteTarget.Size = New System.Drawing.Size(143, 24)
        Me.pnlPasteTarget.TabIndex = 2
        '
        'cboPasteTarget
        '
        Me.cboPasteTarget.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPasteTarget.FormattingEnabled = True
        Me.cboPasteTarget.Location = New System.Drawing.Point(43, 2)
        Me.cboPasteTarget.Name = "cboPasteTarget"
        Me.cboPasteTarget.Size = New System.Drawing.Size(94, 21)
        Me.cboPasteTarget.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(2, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(40, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "对象："
        '
        'rdoSelect_Pos_Carret
        '
        Me.rdoSelect_Pos_Carret.AutoSize = True
        Me.rdoSelect_Pos_Carret.Location = New System.Drawing.Point(379, 4)
        Me.rdoSelect_Pos_Carret.Name = "rdoSelect_Pos_Carret"
        Me.rdoSelect_Pos_Carret.Size = New System.Drawing.Size(116, 17)
        Me.rdoSelect_Pos_Carret.TabIndex = 3
        Me.rdoSelect_Pos_Carret.Text = "插入到光标位置"
        Me.rdoSelect_Pos_Carret.UseVisualStyleBackColor = True
        '
        'rdoSelect_Pos_Last
        '
        Me.rdoSelect_Pos_Last.AutoSize = True
        Me.rdoSelect_Pos_Last.Checked = True
        Me.rdoSelect_Pos_Last.Location = New System.Drawing.Point(119, 4)
        Me.rdoSelect_Pos_Last.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
        Me.rdoSelect_Pos_Last.Name = "rdoSelect_Pos_Last"
        Me.rdoSelect_Pos_Last.Size = New System.Drawing.Size(116, 17)
        Me.rdoSelect_Pos_Last.TabIndex = 1
        Me.rdoSelect_Pos_Last.TabStop = True
        Me.rdoSelect_Pos_Last.Text = "追加到对象末尾"
        Me.rdoSelect_Pos_Last.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(4, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(118, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "对本文的反应方法："
        '
        'dgvParagraph
        '
        Me.dgvParagraph.AllowUserToAddRows = False
        Me.dgvParagraph.AllowUserToDeleteRows = False
        Me.dgvParagraph.AllowUserToResizeColumns = False
        Me.dgvParagraph.AllowUserToResizeRows = False
        Me.dgvParagraph.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvParagraph.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        Me.dgvParagraph.BackgroundColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvParagraph.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvParagraph.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvParagraph.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_ID, Me.COL_FORM_KEY, Me.COL_PARAGRAPH, Me.COL_SENTENCE, Me.COL_DOC_NO, Me.COL_ITEM})
        Me.dgvParagraph.ContextMenuStrip = Me.cmn
        Me.dgvParagraph.Location = New System.Drawing.Point(2, 160)
        Me.dgvParagraph.MultiSelect = False
        Me.dgvParagraph.Name = "dgvParagraph"
        Me.dgvParagraph.ReadOnly = True
        Me.dgvParagraph.RowHeadersVisible = False
        Me.dgvParagraph.RowTemplate.Height = 21
        Me.dgvParagraph.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvParagraph.Size = New System.Drawing.Size(495, 436)
        Me.dgvParagraph.TabIndex = 33
        Me.dgvParagraph.TabStop = False
        '
        'COL_ID
        '
        Me.COL_ID.HeaderText = "ID"
        Me.COL_ID.Name = "COL_ID"
        Me.COL_ID.ReadOnly = True
        Me.COL_ID.Visible = False
        '
        'COL_FORM_KEY
        '
        Me.COL_FORM_KEY.HeaderText = "FORM"
        Me.COL_FORM_KEY.Name = "COL_FORM_KEY"
        Me.COL_FORM_KEY.ReadOnly = True
        Me.COL_FORM_KEY.Visible = False
        '
        'COL_PARAGRAPH
        '
        Me.COL_PARAGRAPH.HeaderText = "段落"
        Me.COL_PARAGRAPH.Name = "COL_PARAGRAPH"
        Me.COL_PARAGRAPH.ReadOnly = True
        Me.COL_PARAGRAPH.Visible = False
        '
        'COL_SENTENCE
        '
        Me.COL_SENTENCE.HeaderText = "句子"
        Me.COL_SENTENCE.Name = "COL_SENTENCE"
        Me.COL_SENTENCE.ReadOnly = True
        Me.COL_SENTENCE.Visible = False
        '
        'COL_DOC_NO
        '
        Me.COL_DOC_NO.HeaderText = "公报号"
        Me.COL_DOC_NO.Name = "COL_DOC_NO"
        Me.COL_DOC_NO.ReadOnly = True
        Me.COL_DOC_NO.Width = 122
        '
        'COL_ITEM
        '
        DataGridViewCellStyle4.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!)
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.COL_ITEM.DefaultCellStyle = DataGridViewCellStyle4
        Me.COL_ITEM.HeaderText = "例文"
        Me.COL_ITEM.Name = "COL_ITEM"
        Me.COL_ITEM.ReadOnly = True
        Me.COL_ITEM.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.COL_ITEM.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_ITEM.Width = 350
        '
        'cmn
        '
        Me.cmn.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmisepShowAllImage, Me.cmiShowAllImage})
        Me.cmn.Name = "cmsMenu"
        Me.cmn.Size = New System.Drawing.Size(219, 32)
        '
        'cmisepShowAllImage
        '
        Me.cmisepShowAllImage.Name = "cmisepShowAllImage"
        Me.cmisepShowAllImage.Size = New System.Drawing.Size(215, 6)
        '
        'cmiShowAllImage
        '
        Me.cmiShowAllImage.Name = "cmiShowAllImage"
        Me.cmiShowAllImage.Size = New System.Drawing.Size(218, 22)
        Me.cmiShowAllImage.Text = "显示检索例文中的全部附图"
        Me.cmiShowAllImage.Value = Nothing
        '
        'cmdShowAllImage
        '
        Me.cmdShowAllImage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdShowAllImage.Location = New System.Drawing.Point(109, 596)
        Me.cmdShowAllImage.Name = "cmdShowAllImage"
        Me.cmdShowAllImage.Size = New System.Drawing.Size(217, 23)
        Me.cmdShowAllImage.TabIndex = 42
        Me.cmdShowAllImage.Text = "显示全部检索到的例文内的附图"
        Me.cmdShowAllImage.UseVisualStyleBackColor = True
        '
        'lblCnt
        '
        Me.lblCnt.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblCnt.AutoSize = True
        Me.lblCnt.Location = New System.Drawing.Point(4, 599)
        Me.lblCnt.Name = "lblCnt"
        Me.lblCnt.Size = New System.Drawing.Size(33, 13)
        Me.lblCnt.TabIndex = 40
        Me.lblCnt.Text = "{0}件"
        '
        'cmdImportSpecData
        '
        Me.cmdImportSpecData.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdImportSpecData.Location = New System.Drawing.Point(327, 596)
        Me.cmdImportSpecData.Name = "cmdImportSpecData"
        Me.cmdImportSpecData.Size = New System.Drawing.Size(90, 23)
        Me.cmdImportSpecData.TabIndex = 43
        Me.cmdImportSpecData.Text = "读入例文DB"
        Me.cmdImportSpecData.UseVisualStyleBackColor = True
        '
        'tip
        '
        Me.tip.ShowAlways = True
        '
        'lblSearch
        '
        Me.lblSearch.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblSearch.AutoSize = True
        Me.lblSearch.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSearch.Location = New System.Drawing.Point(185, 391)
        Me.lblSearch.Name = "lblSearch"
        Me.lblSearch.Size = New System.Drawing.Size(121, 21)
        Me.lblSearch.TabIndex = 32
        Me.lblSearch.Text = "检索中．．．"
        Me.lblSearch.Visible = False
        '
        'chkRemoveSign
        '
        Me.chkRemoveSign.AutoSize = True
        Me.chkRemoveSign.Checked = True
        Me.chkRemoveSign.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRemoveSign.Location = New System.Drawing.Point(10, 137)
        Me.chkRemoveSign.Name = "chkRemoveSign"
        Me.chkRemoveSign.Size = New System.Drawing.Size(221, 17)
        Me.chkRemoveSign.TabIndex = 31
        Me.chkRemoveSign.Text = "粘贴除附图标记等文字以外的文本"
        Me.chkRemoveSign.UseVisualStyleBackColor = True
        '
        'cboSeiriNo
        '
        Me.cboSeiriNo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboSeiriNo.FormattingEnabled = True
        Me.cboSeiriNo.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.cboSeiriNo.Location = New System.Drawing.Point(82, 96)
        Me.cboSeiriNo.Name = "cboSeiriNo"
        Me.cboSeiriNo.Size = New System.Drawing.Size(358, 21)
        Me.cboSeiriNo.TabIndex = 13
        Me.cboSeiriNo.Visible = False
        '
        'cboAndOr_SeiriNo
        '
        Me.cboAndOr_SeiriNo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAndOr_SeiriNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAndOr_SeiriNo.FormattingEnabled = True
        Me.cboAndOr_SeiriNo.Location = New System.Drawing.Point(443, 96)
        Me.cboAndOr_SeiriNo.Name = "cboAndOr_SeiriNo"
        Me.cboAndOr_SeiriNo.Size = New System.Drawing.Size(54, 21)
        Me.cboAndOr_SeiriNo.TabIndex = 14
        Me.cboAndOr_SeiriNo.Visible = False
        '
        'lblSeiriNo
        '
        Me.lblSeiriNo.AutoSize = True
        Me.lblSeiriNo.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSeiriNo.Location = New System.Drawing.Point(3, 100)
        Me.lblSeiriNo.Name = "lblSeiriNo"
        Me.lblSeiriNo.Size = New System.Drawing.Size(40, 13)
        Me.lblSeiriNo.TabIndex = 12
        Me.lblSeiriNo.Text = "案号："
        Me.lblSeiriNo.Visible = False
        '
        'cboIPC
        '
        Me.cboIPC.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboIPC.FormattingEnabled = True
        Me.cboIPC.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.cboIPC.Location = New System.Drawing.Point(82, 119)
        Me.cboIPC.Name = "cboIPC"
        Me.cboIPC.Size = New System.Drawing.Size(358, 21)
        Me.cboIPC.TabIndex = 16
        Me.cboIPC.Visible = False
        '
        'cboInventor
        '
        Me.cboInventor.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboInventor.FormattingEnabled = True
        Me.cboInventor.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.cboInventor.Location = New System.Drawing.Point(82, 73)
        Me.cboInventor.Name = "cboInventor"
        Me.cboInventor.Size = New System.Drawing.Size(358, 21)
        Me.cboInventor.TabIndex = 10
        Me.cboInventor.Visible = False
        '
        'cboApplicant
        '
        Me.cboApplicant.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboApplicant.FormattingEnabled = True
        Me.cboApplicant.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.cboApplicant.Location = New System.Drawing.Point(82, 50)
        Me.cboApplicant.Name = "cboApplicant"
        Me.cboApplicant.Size = New System.Drawing.Size(358, 21)
        Me.cboApplicant.TabIndex = 7
        Me.cboApplicant.Visible = False
        '
        'cboPatentName
        '
        Me.cboPatentName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboPatentName.FormattingEnabled = True
        Me.cboPatentName.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.cboPatentName.Location = New System.Drawing.Point(82, 27)
        Me.cboPatentName.Name = "cboPatentName"
        Me.cboPatentName.Size = New System.Drawing.Size(358, 21)
        Me.cboPatentName.TabIndex = 4
        '
        'txtTimeStamp_To
        '
        Me.txtTimeStamp_To.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTimeStamp_To.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtTimeStamp_To.Location = New System.Drawing.Point(431, 56)
        Me.txtTimeStamp_To.Name = "txtTimeStamp_To"
        Me.txtTimeStamp_To.Size = New System.Drawing.Size(66, 20)
        Me.txtTimeStamp_To.TabIndex = 25
        Me.txtTimeStamp_To.Visible = False
        '
        'Label10
        '
        Me.Label10.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10.Location = New System.Drawing.Point(410, 59)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(20, 13)
        Me.Label10.TabIndex = 24
        Me.Label10.Text = "～"
        Me.Label10.Visible = False
        '
        'txtTimeStamp_From
        '
        Me.txtTimeStamp_From.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTimeStamp_From.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtTimeStamp_From.Location = New System.Drawing.Point(341, 55)
        Me.txtTimeStamp_From.Name = "txtTimeStamp_From"
        Me.txtTimeStamp_From.Size = New System.Drawing.Size(66, 20)
        Me.txtTimeStamp_From.TabIndex = 23
        Me.txtTimeStamp_From.Visible = False
        '
        'lblTimeStamp
        '
        Me.lblTimeStamp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTimeStamp.AutoSize = True
        Me.lblTimeStamp.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTimeStamp.Location = New System.Drawing.Point(265, 58)
        Me.lblTimeStamp.Name = "lblTimeStamp"
        Me.lblTimeStamp.Size = New System.Drawing.Size(66, 13)
        Me.lblTimeStamp.TabIndex = 22
        Me.lblTimeStamp.Text = "文件日期："
        Me.lblTimeStamp.Visible = False
        '
        'txtAppDate_To
        '
        Me.txtAppDate_To.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtAppDate_To.Location = New System.Drawing.Point(171, 55)
        Me.txtAppDate_To.Name = "txtAppDate_To"
        Me.txtAppDate_To.Size = New System.Drawing.Size(66, 20)
        Me.txtAppDate_To.TabIndex = 21
        Me.txtAppDate_To.Visible = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label9.Location = New System.Drawing.Point(150, 58)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(20, 13)
        Me.Label9.TabIndex = 20
        Me.Label9.Text = "～"
        Me.Label9.Visible = False
        '
        'txtAppDate_From
        '
        Me.txtAppDate_From.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtAppDate_From.Location = New System.Drawing.Point(82, 54)
        Me.txtAppDate_From.Name = "txtAppDate_From"
        Me.txtAppDate_From.Size = New System.Drawing.Size(66, 20)
        Me.txtAppDate_From.TabIndex = 19
        Me.txtAppDate_From.Visible = False
        '
        'lblAppDate
        '
        Me.lblAppDate.AutoSize = True
        Me.lblAppDate.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblAppDate.Location = New System.Drawing.Point(3, 58)
        Me.lblAppDate.Name = "lblAppDate"
        Me.lblAppDate.Size = New System.Drawing.Size(53, 13)
        Me.lblAppDate.TabIndex = 18
        Me.lblAppDate.Text = "申请日："
        Me.lblAppDate.Visible = False
        '
        'cboAndOr_IPC
        '
        Me.cboAndOr_IPC.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAndOr_IPC.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAndOr_IPC.FormattingEnabled = True
        Me.cboAndOr_IPC.Location = New System.Drawing.Point(443, 119)
        Me.cboAndOr_IPC.Name = "cboAndOr_IPC"
        Me.cboAndOr_IPC.Size = New System.Drawing.Size(54, 21)
        Me.cboAndOr_IPC.TabIndex = 17
        Me.cboAndOr_IPC.Visible = False
        '
        'lblIPC
        '
        Me.lblIPC.AutoSize = True
        Me.lblIPC.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIPC.Location = New System.Drawing.Point(3, 123)
        Me.lblIPC.Name = "lblIPC"
        Me.lblIPC.Size = New System.Drawing.Size(34, 13)
        Me.lblIPC.TabIndex = 15
        Me.lblIPC.Text = "IPC："
        Me.lblIPC.Visible = False
        '
        'cboAndOr_Inventor
        '
        Me.cboAndOr_Inventor.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAndOr_Inventor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAndOr_Inventor.FormattingEnabled = True
        Me.cboAndOr_Inventor.Location = New System.Drawing.Point(443, 73)
        Me.cboAndOr_Inventor.Name = "cboAndOr_Inventor"
        Me.cboAndOr_Inventor.Size = New System.Drawing.Size(54, 21)
        Me.cboAndOr_Inventor.TabIndex = 11
        Me.cboAndOr_Inventor.Visible = False
        '
        'lblInventor
        '
        Me.lblInventor.AutoSize = True
        Me.lblInventor.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblInventor.Location = New System.Drawing.Point(3, 77)
        Me.lblInventor.Name = "lblInventor"
        Me.lblInventor.Size = New System.Drawing.Size(53, 13)
        Me.lblInventor.TabIndex = 9
        Me.lblInventor.Text = "发明人："
        Me.lblInventor.Visible = False
        '
        'cboAndOr_Applicant
        '
        Me.cboAndOr_Applicant.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAndOr_Applicant.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAndOr_Applicant.FormattingEnabled = True
        Me.cboAndOr_Applicant.Location = New System.Drawing.Point(443, 50)
        Me.cboAndOr_Applicant.Name = "cboAndOr_Applicant"
        Me.cboAndOr_Applicant.Size = New System.Drawing.Size(54, 21)
        Me.cboAndOr_Applicant.TabIndex = 8
        Me.cboAndOr_Applicant.Visible = False
        '
        'cboAndOr_PatentName
        '
        Me.cboAndOr_PatentName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAndOr_PatentName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAndOr_PatentName.FormattingEnabled = True
        Me.cboAndOr_PatentName.Location = New System.Drawing.Point(443, 27)
        Me.cboAndOr_PatentName.Name = "cboAndOr_PatentName"
        Me.cboAndOr_PatentName.Size = New System.Drawing.Size(54, 21)
        Me.cboAndOr_PatentName.TabIndex = 5
        '
        'lblApplicant
        '
        Me.lblApplicant.AutoSize = True
        Me.lblApplicant.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblApplicant.Location = New System.Drawing.Point(3, 54)
        Me.lblApplicant.Name = "lblApplicant"
        Me.lblApplicant.Size = New System.Drawing.Size(53, 13)
        Me.lblApplicant.TabIndex = 6
        Me.lblApplicant.Text = "申请人："
        Me.lblApplicant.Visible = False
        '
        'lblPatentName
        '
        Me.lblPatentName.AutoSize = True
        Me.lblPatentName.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPatentName.Location = New System.Drawing.Point(3, 31)
        Me.lblPatentName.Name = "lblPatentName"
        Me.lblPatentName.Size = New System.Drawing.Size(66, 13)
        Me.lblPatentName.TabIndex = 3
        Me.lblPatentName.Text = "发明名称："
        '
        'DataGridViewTextBoxColumn1
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DataGridViewTextBoxColumn1.DefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridViewTextBoxColumn1.HeaderText = "符号"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.DataGridViewTextBoxColumn1.Visible = False
        Me.DataGridViewTextBoxColumn1.Width = 70
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "名称"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.DataGridViewTextBoxColumn2.Visible = False
        Me.DataGridViewTextBoxColumn2.Width = 200
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "段落"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Visible = False
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "センテンス"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.Visible = False
        '
        'DataGridViewTextBoxColumn5
        '
        DataGridViewCellStyle3.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!)
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn5.DefaultCellStyle = DataGridViewCellStyle3
        Me.DataGridViewTextBoxColumn5.HeaderText = "例文"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn5.Width = 350
        '
        'wbWork
        '
        Me.wbWork.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.wbWork.Location = New System.Drawing.Point(52, 602)
        Me.wbWork.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wbWork.Name = "wbWork"
        Me.wbWork.Size = New System.Drawing.Size(37, 27)
        Me.wbWork.TabIndex = 41
        Me.wbWork.Visible = False
        '
        'DataGridViewNumericUpDownColumn1
        '
        Me.DataGridViewNumericUpDownColumn1.Name = "DataGridViewNumericUpDownColumn1"
        '
        'ctrSearchSpecData_CW
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.cboPatentName)
        Me.Controls.Add(Me.txtTimeStamp_To)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.txtTimeStamp_From)
        Me.Controls.Add(Me.lblTimeStamp)
        Me.Controls.Add(Me.txtAppDate_To)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.txtAppDate_From)
        Me.Controls.Add(Me.cboAndOr_PatentName)
        Me.Controls.Add(Me.lblPatentName)
        Me.Controls.Add(Me.chkRemoveSign)
        Me.Controls.Add(Me.wbWork)
        Me.Controls.Add(Me.lblSearch)
        Me.Controls.Add(Me.cmdShowAllImage)
        Me.Controls.Add(Me.lblCnt)
        Me.Controls.Add(Me.cmdImportSpecData)
        Me.Controls.Add(Me.dgvParagraph)
        Me.Controls.Add(Me.pnlSelect)
        Me.Controls.Add(Me.chkRemoveSimilar)
        Me.Controls.Add(Me.cmdSearch)
        Me.Controls.Add(Me.cboAndOr_KeyWord)
        Me.Controls.Add(Me.cboSearchKey)
        Me.Controls.Add(Me.lblSearchKey)
        Me.Controls.Add(Me.cboForm)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.lblAppDate)
        Me.Controls.Add(Me.cboApplicant)
        Me.Controls.Add(Me.lblApplicant)
        Me.Controls.Add(Me.cboAndOr_Applicant)
        Me.Controls.Add(Me.cboInventor)
        Me.Controls.Add(Me.cboAndOr_Inventor)
        Me.Controls.Add(Me.lblInventor)
        Me.Controls.Add(Me.cboSeiriNo)
        Me.Controls.Add(Me.cboAndOr_SeiriNo)
        Me.Controls.Add(Me.lblSeiriNo)
        Me.Controls.Add(Me.cboIPC)
        Me.Controls.Add(Me.cboAndOr_IPC)
        Me.Controls.Add(Me.lblIPC)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MinimumSize = New System.Drawing.Size(480, 400)
        Me.Name = "ctrSearchSpecData_CW"
        Me.Size = New System.Drawing.Size(500, 623)
        Me.pnlSelect.ResumeLayout(False)
        Me.pnlSelect.PerformLayout()
        Me.pnlPasteTarget.ResumeLayout(False)
        Me.pnlPasteTarget.PerformLayout()
        CType(Me.dgvParagraph, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmn.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewNumericUpDownColumn1 As PatStoryCW.DataGridViewNumericUpDownColumn
    Friend WithEvents cboForm As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboSearchKey As System.Windows.Forms.ComboBox
    Friend WithEvents lblSearchKey As System.Windows.Forms.Label
    Friend WithEvents cboAndOr_KeyWord As System.Windows.Forms.ComboBox
    Friend WithEvents chkRemoveSimilar As System.Windows.Forms.CheckBox
    Friend WithEvents cmdSearch As System.Windows.Forms.Button
    Friend WithEvents pnlSelect As System.Windows.Forms.Panel
    Friend WithEvents pnlPasteTarget As System.Windows.Forms.Panel
    Friend WithEvents cboPasteTarget As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents rdoSelect_Pos_Carret As System.Windows.Forms.RadioButton
    Friend WithEvents rdoSelect_Pos_Last As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents dgvParagraph As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cmdShowAllImage As System.Windows.Forms.Button
    Friend WithEvents lblCnt As System.Windows.Forms.Label
    Friend WithEvents cmdImportSpecData As System.Windows.Forms.Button
    Friend WithEvents tip As System.Windows.Forms.ToolTip
    Friend WithEvents cmn As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmisepShowAllImage As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmiShowAllImage As PatStoryCW.PatStoryCommon.ExToolStripMenuItem
    Friend WithEvents lblSearch As System.Windows.Forms.Label
    Friend WithEvents wbWork As System.Windows.Forms.WebBrowser
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents chkRemoveSign As System.Windows.Forms.CheckBox
    Friend WithEvents cboSeiriNo As System.Windows.Forms.ComboBox
    Friend WithEvents cboAndOr_SeiriNo As System.Windows.Forms.ComboBox
    Friend WithEvents lblSeiriNo As System.Windows.Forms.Label
    Friend WithEvents cboIPC As System.Windows.Forms.ComboBox
    Friend WithEvents cboInventor As System.Windows.Forms.ComboBox
    Friend WithEvents cboApplicant As System.Windows.Forms.ComboBox
    Friend WithEvents cboPatentName As System.Windows.Forms.ComboBox
    Friend WithEvents txtTimeStamp_To As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtTimeStamp_From As System.Windows.Forms.TextBox
    Friend WithEvents lblTimeStamp As System.Windows.Forms.Label
    Friend WithEvents txtAppDate_To As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtAppDate_From As System.Windows.Forms.TextBox
    Friend WithEvents lblAppDate As System.Windows.Forms.Label
    Friend WithEvents cboAndOr_IPC As System.Windows.Forms.ComboBox
    Friend WithEvents lblIPC As System.Windows.Forms.Label
    Friend WithEvents cboAndOr_Inventor As System.Windows.Forms.ComboBox
    Friend WithEvents lblInventor As System.Windows.Forms.Label
    Friend WithEvents cboAndOr_Applicant As System.Windows.Forms.ComboBox
    Friend WithEvents cboAndOr_PatentName As System.Windows.Forms.ComboBox
    Friend WithEvents lblApplicant As System.Windows.Forms.Label
    Friend WithEvents lblPatentName As System.Windows.Forms.Label
    Friend WithEvents COL_ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_FORM_KEY As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_PARAGRAPH As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_SENTENCE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_DOC_NO As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents COL_ITEM As System.Windows.Forms.DataGridViewTextBoxColumn

End Class

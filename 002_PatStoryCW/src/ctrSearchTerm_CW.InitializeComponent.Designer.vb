Partial Class ctrSearchTerm_CW
    Inherits System.Windows.Forms.UserControl

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle11 = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle12 = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle13 = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle14 = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle15 = New System.Windows.Forms.DataGridViewCellStyle()
        Me.tip = New System.Windows.Forms.ToolTip(Me.components)
        Me.tabSearch = New System.Windows.Forms.TabControl()
        Me.tpgSuperLow = New System.Windows.Forms.TabPage()
        Me.lblCntSuperLow = New System.Windows.Forms.Label()
        Me.cmdDel_SuperLow = New System.Windows.Forms.Button()
        Me.cmdEdit_SuperLow = New System.Windows.Forms.Button()
        Me.cmdAdd_SuperLow = New System.Windows.Forms.Button()
        Me.lblMsg_SuperLow = New System.Windows.Forms.Label()
        Me.gbxSuperLow = New System.Windows.Forms.GroupBox()
        Me.cboAndOr2_SuperLow = New System.Windows.Forms.ComboBox()
        Me.cboAndOr1_SuperLow = New System.Windows.Forms.ComboBox()
        Me.cmdSearch_SuperLow = New System.Windows.Forms.Button()
        Me.txtSearchKey2_SuperLow = New System.Windows.Forms.TextBox()
        Me.txtSearchKey1_SuperLow = New System.Windows.Forms.TextBox()
        Me.cboSearachItem2_SuperLow = New System.Windows.Forms.ComboBox()
        Me.cboSearachItem1_SuperLow = New System.Windows.Forms.ComboBox()
        Me.dgvSuperLow = New System.Windows.Forms.DataGridView()
        Me.tpgExample = New System.Windows.Forms.TabPage()
        Me.lblCntExample = New System.Windows.Forms.Label()
        Me.cmdDel_Example = New System.Windows.Forms.Button()
        Me.cmdEdit_Example = New System.Windows.Forms.Button()
        Me.cmdAdd_Example = New System.Windows.Forms.Button()
        Me.lblMsg_Example = New System.Windows.Forms.Label()
        Me.gbxExample = New System.Windows.Forms.GroupBox()
        Me.cboAndOr2_Example = New System.Windows.Forms.ComboBox()
        Me.cboAndOr1_Example = New System.Windows.Forms.ComboBox()
        Me.cmdSearch_Example = New System.Windows.Forms.Button()
        Me.txtSearchKey2_Example = New System.Windows.Forms.TextBox()
        Me.txtSearchKey1_Example = New System.Windows.Forms.TextBox()
        Me.cboSearachItem2_Example = New System.Windows.Forms.ComboBox()
        Me.cboSearachItem1_Example = New System.Windows.Forms.ComboBox()
        Me.dgvExample = New System.Windows.Forms.DataGridView()
        Me.tpgTerm = New System.Windows.Forms.TabPage()
        Me.lblCntTerm = New System.Windows.Forms.Label()
        Me.cmdDel_Term = New System.Windows.Forms.Button()
        Me.cmdEdit_Term = New System.Windows.Forms.Button()
        Me.cmdAdd_Term = New System.Windows.Forms.Button()
        Me.lblMsg_Term_Low = New System.Windows.Forms.Label()
        Me.lblMsg_Term = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.gbxTerm = New System.Windows.Forms.GroupBox()
        Me.cboAndOr3_Term = New System.Windows.Forms.ComboBox()
        Me.cboAndOr2_Term = New System.Windows.Forms.ComboBox()
        Me.cboAndOr1_Term = New System.Windows.Forms.ComboBox()
        Me.txtSearchKey3_Term = New System.Windows.Forms.TextBox()
        Me.cboSearachItem3_Term = New System.Windows.Forms.ComboBox()
        Me.cmdSearch_Term = New System.Windows.Forms.Button()
        Me.txtSearchKey2_Term = New System.Windows.Forms.TextBox()
        Me.txtSearchKey1_Term = New System.Windows.Forms.TextBox()
        Me.cboSearachItem2_Term = New System.Windows.Forms.ComboBox()
        Me.cboSearachItem1_Term = New System.Windows.Forms.ComboBox()
        Me.dgvTerm_Low = New System.Windows.Forms.DataGridView()
        Me.dgvTerm = New System.Windows.Forms.DataGridView()
        Me.pnlSelect = New System.Windows.Forms.Panel()
        Me.pnlPasteTarget = New System.Windows.Forms.Panel()
        Me.cboPasteTarget = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.rdoSelect_Pos_Carret = New System.Windows.Forms.RadioButton()
        Me.rdoSelect_Pos_Last = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmdSet = New System.Windows.Forms.Button()
        Me.cmdImportTermData = New System.Windows.Forms.Button()
        Me.cmdSelectDB = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.wbWork = New System.Windows.Forms.WebBrowser()
        Me.DataGridViewNumericUpDownColumn1 = New PatStoryCW.DataGridViewNumericUpDownColumn()
        Me.tim = New System.Windows.Forms.Timer(Me.components)
        Me.COL_SUPER = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_LOW = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_SUPER_DISP = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_LOW_DISP = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_NOTE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_METHOD = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_EXAMPLE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_ID_EXAMPLE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_TERM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_MEAN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_EXAMPLE_TERM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_ID_TERM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_TERM_LOW = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_TERM_NOTE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tabSearch.SuspendLayout()
        Me.tpgSuperLow.SuspendLayout()
        Me.gbxSuperLow.SuspendLayout()
        CType(Me.dgvSuperLow, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpgExample.SuspendLayout()
        Me.gbxExample.SuspendLayout()
        CType(Me.dgvExample, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpgTerm.SuspendLayout()
        Me.gbxTerm.SuspendLayout()
        CType(Me.dgvTerm_Low, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvTerm, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSelect.SuspendLayout()
        Me.pnlPasteTarget.SuspendLayout()
        Me.SuspendLayout()
        '
        'tip
        '
        Me.tip.ShowAlways = True
        '
        'tabSearch
        '
        Me.tabSearch.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabSearch.Controls.Add(Me.tpgSuperLow)
        Me.tabSearch.Controls.Add(Me.tpgExample)
        Me.tabSearch.Controls.Add(Me.tpgTerm)
        Me.tabSearch.Location = New System.Drawing.Point(4, 25)
        Me.tabSearch.Name = "tabSearch"
        Me.tabSearch.SelectedIndex = 0
        Me.tabSearch.Size = New System.Drawing.Size(493, 455)
        Me.tabSearch.TabIndex = 1
        '
        'tpgSuperLow
        '
        Me.tpgSuperLow.Controls.Add(Me.lblCntSuperLow)
        Me.tpgSuperLow.Controls.Add(Me.cmdDel_SuperLow)
        Me.tpgSuperLow.Controls.Add(Me.cmdEdit_SuperLow)
        Me.tpgSuperLow.Controls.Add(Me.cmdAdd_SuperLow)
        Me.tpgSuperLow.Controls.Add(Me.lblMsg_SuperLow)
        Me.tpgSuperLow.Controls.Add(Me.gbxSuperLow)
        Me.tpgSuperLow.Controls.Add(Me.dgvSuperLow)
        Me.tpgSuperLow.Location = New System.Drawing.Point(4, 23)
        Me.tpgSuperLow.Name = "tpgSuperLow"
        Me.tpgSuperLow.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgSuperLow.Size = New System.Drawing.Size(485, 428)
        Me.tpgSuperLow.TabIndex = 0
        Me.tpgSuperLow.Text = "上位／下位"
        '
        'lblCntSuperLow
        '
        Me.lblCntSuperLow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblCntSuperLow.AutoSize = True
        Me.lblCntSuperLow.Location = New System.Drawing.Point(6, 400)
        Me.lblCntSuperLow.Name = "lblCntSuperLow"
        Me.lblCntSuperLow.Size = New System.Drawing.Size(33, 13)
        Me.lblCntSuperLow.TabIndex = 40
        Me.lblCntSuperLow.Text = "{0}件"
        '
        'cmdDel_SuperLow
        '
        Me.cmdDel_SuperLow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDel_SuperLow.Enabled = False
        Me.cmdDel_SuperLow.Location = New System.Drawing.Point(420, 399)
        Me.cmdDel_SuperLow.Name = "cmdDel_SuperLow"
        Me.cmdDel_SuperLow.Size = New System.Drawing.Size(60, 23)
        Me.cmdDel_SuperLow.TabIndex = 21
        Me.cmdDel_SuperLow.TabStop = False
        Me.cmdDel_SuperLow.Text = "删除"
        '
        'cmdEdit_SuperLow
        '
        Me.cmdEdit_SuperLow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEdit_SuperLow.Enabled = False
        Me.cmdEdit_SuperLow.Location = New System.Drawing.Point(358, 399)
        Me.cmdEdit_SuperLow.Name = "cmdEdit_SuperLow"
        Me.cmdEdit_SuperLow.Size = New System.Drawing.Size(60, 23)
        Me.cmdEdit_SuperLow.TabIndex = 20
        Me.cmdEdit_SuperLow.Text = "编辑"
        '
        'cmdAdd_SuperLow
        '
        Me.cmdAdd_SuperLow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAdd_SuperLow.Location = New System.Drawing.Point(296, 399)
        Me.cmdAdd_SuperLow.Name = "cmdAdd_SuperLow"
        Me.cmdAdd_SuperLow.Size = New System.Drawing.Size(60, 23)
        Me.cmdAdd_SuperLow.TabIndex = 19
        Me.cmdAdd_SuperLow.Text = "追加"
        '
        'lblMsg_SuperLow
        '
        Me.lblMsg_SuperLow.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblMsg_SuperLow.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMsg_SuperLow.Location = New System.Drawing.Point(172, 136)
        Me.lblMsg_SuperLow.Name = "lblMsg_SuperLow"
        Me.lblMsg_SuperLow.Size = New System.Drawing.Size(146, 15)
        Me.lblMsg_SuperLow.TabIndex = 39
        Me.lblMsg_SuperLow.Text = "无对应的"
        Me.lblMsg_SuperLow.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblMsg_SuperLow.Visible = False
        '
        'gbxSuperLow
        '
        Me.gbxSuperLow.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbxSuperLow.Controls.Add(Me.cboAndOr2_SuperLow)
        Me.gbxSuperLow.Controls.Add(Me.cboAndOr1_SuperLow)
        Me.gbxSuperLow.Controls.Add(Me.cmdSearch_SuperLow)
        Me.gbxSuperLow.Controls.Add(Me.txtSearchKey2_SuperLow)
        Me.gbxSuperLow.Controls.Add(Me.txtSearchKey1_SuperLow)
        Me.gbxSuperLow.Controls.Add(Me.cboSearachItem2_SuperLow)
        Me.gbxSuperLow.Controls.Add(Me.cboSearachItem1_SuperLow)
        Me.gbxSuperLow.Location = New System.Drawing.Point(6, 10)
        Me.gbxSuperLow.Name = "gbxSuperLow"
        Me.gbxSuperLow.Size = New System.Drawing.Size(473, 76)
        Me.gbxSuperLow.TabIndex = 10
        Me.gbxSuperLow.TabStop = False
        Me.gbxSuperLow.Text = "检索条件"
        '
        'cboAndOr2_SuperLow
        '
        Me.cboAndOr2_SuperLow.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAndOr2_SuperLow.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAndOr2_SuperLow.FormattingEnabled = True
        Me.cboAndOr2_SuperLow.Location = New System.Drawing.Point(334, 43)
        Me.cboAndOr2_SuperLow.Name = "cboAndOr2_SuperLow"
        Me.cboAndOr2_SuperLow.Size = New System.Drawing.Size(48, 21)
        Me.cboAndOr2_SuperLow.TabIndex = 16
        '
        'cboAndOr1_SuperLow
        '
        Me.cboAndOr1_SuperLow.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAndOr1_SuperLow.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAndOr1_SuperLow.FormattingEnabled = True
        Me.cboAndOr1_SuperLow.Location = New System.Drawing.Point(334, 20)
        Me.cboAndOr1_SuperLow.Name = "cboAndOr1_SuperLow"
        Me.cboAndOr1_SuperLow.Size = New System.Drawing.Size(48, 21)
        Me.cboAndOr1_SuperLow.TabIndex = 13
        '
        'cmdSearch_SuperLow
        '
        Me.cmdSearch_SuperLow.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSearch_SuperLow.Location = New System.Drawing.Point(387, 40)
        Me.cmdSearch_SuperLow.Name = "cmdSearch_SuperLow"
        Me.cmdSearch_SuperLow.Size = New System.Drawing.Size(76, 25)
        Me.cmdSearch_SuperLow.TabIndex = 17
        Me.cmdSearch_SuperLow.Text = "检索"
        Me.cmdSearch_SuperLow.UseVisualStyleBackColor = True
        '
        'txtSearchKey2_SuperLow
        '
        Me.txtSearchKey2_SuperLow.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearchKey2_SuperLow.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtSearchKey2_SuperLow.Location = New System.Drawing.Point(115, 44)
        Me.txtSearchKey2_SuperLow.Name = "txtSearchKey2_SuperLow"
        Me.txtSearchKey2_SuperLow.Size = New System.Drawing.Size(218, 20)
        Me.txtSearchKey2_SuperLow.TabIndex = 15
        '
        'txtSearchKey1_SuperLow
        '
        Me.txtSearchKey1_SuperLow.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearchKey1_SuperLow.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtSearchKey1_SuperLow.Location = New System.Drawing.Point(115, 20)
        Me.txtSearchKey1_SuperLow.Name = "txtSearchKey1_SuperLow"
        Me.txtSearchKey1_SuperLow.Size = New System.Drawing.Size(218, 20)
        Me.txtSearchKey1_SuperLow.TabIndex = 12
        '
        'cboSearachItem2_SuperLow
        '
        Me.cboSearachItem2_SuperLow.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSearachItem2_SuperLow.FormattingEnabled = True
        Me.cboSearachItem2_SuperLow.Location = New System.Drawing.Point(12, 43)
        Me.cboSearachItem2_SuperLow.Name = "cboSearachItem2_SuperLow"
        Me.cboSearachItem2_SuperLow.Size = New System.Drawing.Size(100, 21)
        Me.cboSearachItem2_SuperLow.TabIndex = 14
        '
        'cboSearachItem1_SuperLow
        '
        Me.cboSearachItem1_SuperLow.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSearachItem1_SuperLow.FormattingEnabled = True
        Me.cboSearachItem1_SuperLow.Location = New System.Drawing.Point(12, 19)
        Me.cboSearachItem1_SuperLow.Name = "cboSearachItem1_SuperLow"
        Me.cboSearachItem1_SuperLow.Size = New System.Drawing.Size(100, 21)
        Me.cboSearachItem1_SuperLow.TabIndex = 11
        '
        'dgvSuperLow
        '
        Me.dgvSuperLow.AllowUserToAddRows = False
        Me.dgvSuperLow.AllowUserToDeleteRows = False
        Me.dgvSuperLow.AllowUserToResizeRows = False
        Me.dgvSuperLow.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvSuperLow.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        Me.dgvSuperLow.BackgroundColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvSuperLow.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvSuperLow.ColumnHeadersHeight = 25
        Me.dgvSuperLow.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvSuperLow.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_SUPER, Me.COL_LOW, Me.COL_SUPER_DISP, Me.COL_LOW_DISP, Me.COL_NOTE})
        Me.dgvSuperLow.Location = New System.Drawing.Point(6, 92)
        Me.dgvSuperLow.Name = "dgvSuperLow"
        Me.dgvSuperLow.ReadOnly = True
        Me.dgvSuperLow.RowHeadersVisible = False
        Me.dgvSuperLow.RowHeadersWidth = 20
        Me.dgvSuperLow.RowTemplate.Height = 21
        Me.dgvSuperLow.ShowCellToolTips = False
        Me.dgvSuperLow.Size = New System.Drawing.Size(473, 304)
        Me.dgvSuperLow.TabIndex = 18
        Me.dgvSuperLow.TabStop = False
        '
        'tpgExample
        '
        Me.tpgExample.Controls.Add(Me.lblCntExample)
        Me.tpgExample.Controls.Add(Me.cmdDel_Example)
        Me.tpgExample.Controls.Add(Me.cmdEdit_Example)
        Me.tpgExample.Controls.Add(Me.cmdAdd_Example)
        Me.tpgExample.Controls.Add(Me.lblMsg_Example)
        Me.tpgExample.Controls.Add(Me.gbxExample)
        Me.tpgExample.Controls.Add(Me.dgvExample)
        Me.tpgExample.Location = New System.Drawing.Point(4, 23)
        Me.tpgExample.Name = "tpgExample"
        Me.tpgExample.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgExample.Size = New System.Drawing.Size(485, 428)
        Me.tpgExample.TabIndex = 1
        Me.tpgExample.Text = "定型例文"
        '
        'lblCntExample
        '
        Me.lblCntExample.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblCntExample.AutoSize = True
        Me.lblCntExample.Location = New System.Drawing.Point(6, 403)
        Me.lblCntExample.Name = "lblCntExample"
        Me.lblCntExample.Size = New System.Drawing.Size(33, 13)
        Me.lblCntExample.TabIndex = 42
        Me.lblCntExample.Text = "{0}件"
        '
        'cmdDel_Example
        '
        Me.cmdDel_Example.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDel_Example.Enabled = False
        Me.cmdDel_Example.Location = New System.Drawing.Point(420, 402)
        Me.cmdDel_Example.Name = "cmdDel_Example"
        Me.cmdDel_Example.Size = New System.Drawing.Size(60, 23)
        Me.cmdDel_Example.TabIndex = 41
        Me.cmdDel_Example.TabStop = False
        Me.cmdDel_Example.Text = "删除"
        '
        'cmdEdit_Example
        '
        Me.cmdEdit_Example.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEdit_Example.Enabled = False
        Me.cmdEdit_Example.Location = New System.Drawing.Point(358, 402)
        Me.cmdEdit_Example.Name = "cmdEdit_Example"
        Me.cmdEdit_Example.Size = New System.Drawing.Size(60, 23)
        Me.cmdEdit_Example.TabIndex = 40
        Me.cmdEdit_Example.Text = "编辑"
        '
        'cmdAdd_Example
        '
        Me.cmdAdd_Example.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAdd_Example.Location = New System.Drawing.Point(296, 402)
        Me.cmdAdd_Example.Name = "cmdAdd_Example"
        Me.cmdAdd_Example.Size = New System.Drawing.Size(60, 23)
        Me.cmdAdd_Example.TabIndex = 39
        Me.cmdAdd_Example.Text = "追加"
        '
        'lblMsg_Example
        '
        Me.lblMsg_Example.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblMsg_Example.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMsg_Example.Location = New System.Drawing.Point(172, 136)
        Me.lblMsg_Example.Name = "lblMsg_Example"
        Me.lblMsg_Example.Size = New System.Drawing.Size(146, 15)
        Me.lblMsg_Example.TabIndex = 40
        Me.lblMsg_Example.Text = "无对应的"
        Me.lblMsg_Example.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblMsg_Example.Visible = False
        '
        'gbxExample
        '
        Me.gbxExample.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbxExample.Controls.Add(Me.cboAndOr2_Example)
        Me.gbxExample.Controls.Add(Me.cboAndOr1_Example)
        Me.gbxExample.Controls.Add(Me.cmdSearch_Example)
        Me.gbxExample.Controls.Add(Me.txtSearchKey2_Example)
        Me.gbxExample.Controls.Add(Me.txtSearchKey1_Example)
        Me.gbxExample.Controls.Add(Me.cboSearachItem2_Example)
        Me.gbxExample.Controls.Add(Me.cboSearachItem1_Example)
        Me.gbxExample.Location = New System.Drawing.Point(6, 10)
        Me.gbxExample.Name = "gbxExample"
        Me.gbxExample.Size = New System.Drawing.Size(473, 76)
        Me.gbxExample.TabIndex = 20
        Me.gbxExample.TabStop = False
        Me.gbxExample.Text = "检索条件"
        '
        'cboAndOr2_Example
        '
        Me.cboAndOr2_Example.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAndOr2_Example.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAndOr2_Example.FormattingEnabled = True
        Me.cboAndOr2_Example.Location = New System.Drawing.Point(334, 43)
        Me.cboAndOr2_Example.Name = "cboAndOr2_Example"
        Me.cboAndOr2_Example.Size = New System.Drawing.Size(48, 21)
        Me.cboAndOr2_Example.TabIndex = 36
        '
        'cboAndOr1_Example
        '
        Me.cboAndOr1_Example.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAndOr1_Example.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAndOr1_Example.FormattingEnabled = True
        Me.cboAndOr1_Example.Location = New System.Drawing.Point(334, 19)
        Me.cboAndOr1_Example.Name = "cboAndOr1_Example"
        Me.cboAndOr1_Example.Size = New System.Drawing.Size(48, 21)
        Me.cboAndOr1_Example.TabIndex = 33
        '
        'cmdSearch_Example
        '
        Me.cmdSearch_Example.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSearch_Example.Location = New System.Drawing.Point(387, 41)
        Me.cmdSearch_Example.Name = "cmdSearch_Example"
        Me.cmdSearch_Example.Size = New System.Drawing.Size(76, 25)
        Me.cmdSearch_Example.TabIndex = 37
        Me.cmdSearch_Example.Text = "检索"
        Me.cmdSearch_Example.UseVisualStyleBackColor = True
        '
        'txtSearchKey2_Example
        '
        Me.txtSearchKey2_Example.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearchKey2_Example.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtSearchKey2_Example.Location = New System.Drawing.Point(115, 44)
        Me.txtSearchKey2_Example.Name = "txtSearchKey2_Example"
        Me.txtSearchKey2_Example.Size = New System.Drawing.Size(218, 20)
        Me.txtSearchKey2_Example.TabIndex = 35
        '
        'txtSearchKey1_Example
        '
        Me.txtSearchKey1_Example.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearchKey1_Example.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtSearchKey1_Example.Location = New System.Drawing.Point(115, 20)
        Me.txtSearchKey1_Example.Name = "txtSearchKey1_Example"
        Me.txtSearchKey1_Example.Size = New System.Drawing.Size(218, 20)
        Me.txtSearchKey1_Example.TabIndex = 32
        '
        'cboSearachItem2_Example
        '
        Me.cboSearachItem2_Example.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSearachItem2_Example.FormattingEnabled = True
        Me.cboSearachItem2_Example.Location = New System.Drawing.Point(12, 43)
        Me.cboSearachItem2_Example.Name = "cboSearachItem2_Example"
        Me.cboSearachItem2_Example.Size = New System.Drawing.Size(100, 21)
        Me.cboSearachItem2_Example.TabIndex = 34
        '
        'cboSearachItem1_Example
        '
        Me.cboSearachItem1_Example.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSearachItem1_Example.FormattingEnabled = True
        Me.cboSearachItem1_Example.Location = New System.Drawing.Point(12, 19)
        Me.cboSearachItem1_Example.Name = "cboSearachItem1_Example"
        Me.cboSearachItem1_Example.Size = New System.Drawing.Size(100, 21)
        Me.cboSearachItem1_Example.TabIndex = 31
        '
        'dgvExample
        '
        Me.dgvExample.AllowUserToAddRows = False
        Me.dgvExample.AllowUserToDeleteRows = False
        Me.dgvExample.AllowUserToResizeRows = False
        Me.dgvExample.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvExample.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        Me.dgvExample.BackgroundColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvExample.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvExample.ColumnHeadersHeight = 25
        Me.dgvExample.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvExample.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_METHOD, Me.COL_EXAMPLE, Me.COL_ID_EXAMPLE})
        Me.dgvExample.Location = New System.Drawing.Point(6, 92)
        Me.dgvExample.Name = "dgvExample"
        Me.dgvExample.ReadOnly = True
        Me.dgvExample.RowHeadersVisible = False
        Me.dgvExample.RowHeadersWidth = 20
        Me.dgvExample.RowTemplate.Height = 21
        Me.dgvExample.ShowCellToolTips = False
        Me.dgvExample.Size = New System.Drawing.Size(473, 307)
        Me.dgvExample.TabIndex = 38
        Me.dgvExample.TabStop = False
        '
        'tpgTerm
        '
        Me.tpgTerm.Controls.Add(Me.lblCntTerm)
        Me.tpgTerm.Controls.Add(Me.cmdDel_Term)
        Me.tpgTerm.Controls.Add(Me.cmdEdit_Term)
        Me.tpgTerm.Controls.Add(Me.cmdAdd_Term)
        Me.tpgTerm.Controls.Add(Me.lblMsg_Term_Low)
        Me.tpgTerm.Controls.Add(Me.lblMsg_Term)
        Me.tpgTerm.Controls.Add(Me.Label1)
        Me.tpgTerm.Controls.Add(Me.gbxTerm)
        Me.tpgTerm.Controls.Add(Me.dgvTerm_Low)
        Me.tpgTerm.Controls.Add(Me.dgvTerm)
        Me.tpgTerm.Location = New System.Drawing.Point(4, 23)
        Me.tpgTerm.Name = "tpgTerm"
        Me.tpgTerm.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgTerm.Size = New System.Drawing.Size(485, 428)
        Me.tpgTerm.TabIndex = 2
        Me.tpgTerm.Text = "专利技术用语"
        '
        'lblCntTerm
        '
        Me.lblCntTerm.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblCntTerm.AutoSize = True
        Me.lblCntTerm.Location = New System.Drawing.Point(6, 270)
        Me.lblCntTerm.Name = "lblCntTerm"
        Me.lblCntTerm.Size = New System.Drawing.Size(33, 13)
        Me.lblCntTerm.TabIndex = 66
        Me.lblCntTerm.Text = "{0}件"
        '
        'cmdDel_Term
        '
        Me.cmdDel_Term.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDel_Term.Enabled = False
        Me.cmdDel_Term.Location = New System.Drawing.Point(420, 270)
        Me.cmdDel_Term.Name = "cmdDel_Term"
        Me.cmdDel_Term.Size = New System.Drawing.Size(60, 23)
        Me.cmdDel_Term.TabIndex = 64
        Me.cmdDel_Term.TabStop = False
        Me.cmdDel_Term.Text = "删除"
        '
        'cmdEdit_Term
        '
        Me.cmdEdit_Term.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEdit_Term.Enabled = False
        Me.cmdEdit_Term.Location = New System.Drawing.Point(358, 270)
        Me.cmdEdit_Term.Name = "cmdEdit_Term"
        Me.cmdEdit_Term.Size = New System.Drawing.Size(60, 23)
        Me.cmdEdit_Term.TabIndex = 63
        Me.cmdEdit_Term.Text = "编辑"
        '
        'cmdAdd_Term
        '
        Me.cmdAdd_Term.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAdd_Term.Location = New System.Drawing.Point(296, 270)
        Me.cmdAdd_Term.Name = "cmdAdd_Term"
        Me.cmdAdd_Term.Size = New System.Drawing.Size(60, 23)
        Me.cmdAdd_Term.TabIndex = 62
        Me.cmdAdd_Term.Text = "追加"
        '
        'lblMsg_Term_Low
        '
        Me.lblMsg_Term_Low.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.lblMsg_Term_Low.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMsg_Term_Low.Location = New System.Drawing.Point(172, 344)
        Me.lblMsg_Term_Low.Name = "lblMsg_Term_Low"
        Me.lblMsg_Term_Low.Size = New System.Drawing.Size(146, 15)
        Me.lblMsg_Term_Low.TabIndex = 42
        Me.lblMsg_Term_Low.Text = "无对应的"
        Me.lblMsg_Term_Low.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblMsg_Term_Low.Visible = False
        '
        'lblMsg_Term
        '
        Me.lblMsg_Term.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblMsg_Term.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMsg_Term.Location = New System.Drawing.Point(172, 156)
        Me.lblMsg_Term.Name = "lblMsg_Term"
        Me.lblMsg_Term.Size = New System.Drawing.Size(146, 15)
        Me.lblMsg_Term.TabIndex = 41
        Me.lblMsg_Term.Text = "无对应的"
        Me.lblMsg_Term.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblMsg_Term.Visible = False
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 288)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(137, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "已选择用语的下位概述"
        '
        'gbxTerm
        '
        Me.gbxTerm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbxTerm.Controls.Add(Me.cboAndOr3_Term)
        Me.gbxTerm.Controls.Add(Me.cboAndOr2_Term)
        Me.gbxTerm.Controls.Add(Me.cboAndOr1_Term)
        Me.gbxTerm.Controls.Add(Me.txtSearchKey3_Term)
        Me.gbxTerm.Controls.Add(Me.cboSearachItem3_Term)
        Me.gbxTerm.Controls.Add(Me.cmdSearch_Term)
        Me.gbxTerm.Controls.Add(Me.txtSearchKey2_Term)
        Me.gbxTerm.Controls.Add(Me.txtSearchKey1_Term)
        Me.gbxTerm.Controls.Add(Me.cboSearachItem2_Term)
        Me.gbxTerm.Controls.Add(Me.cboSearachItem1_Term)
        Me.gbxTerm.Location = New System.Drawing.Point(6, 10)
        Me.gbxTerm.Name = "gbxTerm"
        Me.gbxTerm.Size = New System.Drawing.Size(473, 98)
        Me.gbxTerm.TabIndex = 30
        Me.gbxTerm.TabStop = False
        Me.gbxTerm.Text = "检索条件"
        '
        'cboAndOr3_Term
        '
        Me.cboAndOr3_Term.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAndOr3_Term.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAndOr3_Term.FormattingEnabled = True
        Me.cboAndOr3_Term.Location = New System.Drawing.Point(335, 67)
        Me.cboAndOr3_Term.Name = "cboAndOr3_Term"
        Me.cboAndOr3_Term.Size = New System.Drawing.Size(48, 21)
        Me.cboAndOr3_Term.TabIndex = 59
        '
        'cboAndOr2_Term
        '
        Me.cboAndOr2_Term.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAndOr2_Term.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAndOr2_Term.FormattingEnabled = True
        Me.cboAndOr2_Term.Location = New System.Drawing.Point(335, 43)
        Me.cboAndOr2_Term.Name = "cboAndOr2_Term"
        Me.cboAndOr2_Term.Size = New System.Drawing.Size(48, 21)
        Me.cboAndOr2_Term.TabIndex = 57
        '
        'cboAndOr1_Term
        '
        Me.cboAndOr1_Term.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAndOr1_Term.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAndOr1_Term.FormattingEnabled = True
        Me.cboAndOr1_Term.Location = New System.Drawing.Point(335, 19)
        Me.cboAndOr1_Term.Name = "cboAndOr1_Term"
        Me.cboAndOr1_Term.Size = New System.Drawing.Size(48, 21)
        Me.cboAndOr1_Term.TabIndex = 53
        '
        'txtSearchKey3_Term
        '
        Me.txtSearchKey3_Term.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearchKey3_Term.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtSearchKey3_Term.Location = New System.Drawing.Point(115, 68)
        Me.txtSearchKey3_Term.Name = "txtSearchKey3_Term"
        Me.txtSearchKey3_Term.Size = New System.Drawing.Size(218, 20)
        Me.txtSearchKey3_Term.TabIndex = 58
        '
        'cboSearachItem3_Term
        '
        Me.cboSearachItem3_Term.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSearachItem3_Term.FormattingEnabled = True
        Me.cboSearachItem3_Term.Location = New System.Drawing.Point(12, 67)
        Me.cboSearachItem3_Term.Name = "cboSearachItem3_Term"
        Me.cboSearachItem3_Term.Size = New System.Drawing.Size(100, 21)
        Me.cboSearachItem3_Term.TabIndex = 57
        '
        'cmdSearch_Term
        '
        Me.cmdSearch_Term.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSearch_Term.Location = New System.Drawing.Point(387, 66)
        Me.cmdSearch_Term.Name = "cmdSearch_Term"
        Me.cmdSearch_Term.Size = New System.Drawing.Size(76, 25)
        Me.cmdSearch_Term.TabIndex = 60
        Me.cmdSearch_Term.Text = "检索"
        Me.cmdSearch_Term.UseVisualStyleBackColor = True
        '
        'txtSearchKey2_Term
        '
        Me.txtSearchKey2_Term.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearchKey2_Term.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtSearchKey2_Term.Location = New System.Drawing.Point(115, 44)
        Me.txtSearchKey2_Term.Name = "txtSearchKey2_Term"
        Me.txtSearchKey2_Term.Size = New System.Drawing.Size(218, 20)
        Me.txtSearchKey2_Term.TabIndex = 55
        '
        'txtSearchKey1_Term
        '
        Me.txtSearchKey1_Term.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearchKey1_Term.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtSearchKey1_Term.Location = New System.Drawing.Point(115, 20)
        Me.txtSearchKey1_Term.Name = "txtSearchKey1_Term"
        Me.txtSearchKey1_Term.Size = New System.Drawing.Size(218, 20)
        Me.txtSearchKey1_Term.TabIndex = 52
        '
        'cboSearachItem2_Term
        '
        Me.cboSearachItem2_Term.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSearachItem2_Term.FormattingEnabled = True
        Me.cboSearachItem2_Term.Location = New System.Drawing.Point(12, 43)
        Me.cboSearachItem2_Term.Name = "cboSearachItem2_Term"
        Me.cboSearachItem2_Term.Size = New System.Drawing.Size(100, 21)
        Me.cboSearachItem2_Term.TabIndex = 54
        '
        'cboSearachItem1_Term
        '
        Me.cboSearachItem1_Term.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSearachItem1_Term.FormattingEnabled = True
        Me.cboSearachItem1_Term.Location = New System.Drawing.Point(12, 19)
        Me.cboSearachItem1_Term.Name = "cboSearachItem1_Term"
        Me.cboSearachItem1_Term.Size = New System.Drawing.Size(100, 21)
        Me.cboSearachItem1_Term.TabIndex = 51
        '
        'dgvTerm_Low
        '
        Me.dgvTerm_Low.AllowUserToAddRows = False
        Me.dgvTerm_Low.AllowUserToDeleteRows = False
        Me.dgvTerm_Low.AllowUserToResizeRows = False
        Me.dgvTerm_Low.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvTerm_Low.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        Me.dgvTerm_Low.BackgroundColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvTerm_Low.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvTerm_Low.ColumnHeadersHeight = 25
        Me.dgvTerm_Low.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvTerm_Low.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_TERM_LOW, Me.COL_TERM_NOTE})
        Me.dgvTerm_Low.Location = New System.Drawing.Point(6, 306)
        Me.dgvTerm_Low.Name = "dgvTerm_Low"
        Me.dgvTerm_Low.ReadOnly = True
        Me.dgvTerm_Low.RowHeadersVisible = False
        Me.dgvTerm_Low.RowHeadersWidth = 20
        Me.dgvTerm_Low.RowTemplate.Height = 21
        Me.dgvTerm_Low.ShowCellToolTips = False
        Me.dgvTerm_Low.Size = New System.Drawing.Size(473, 120)
        Me.dgvTerm_Low.TabIndex = 65
        Me.dgvTerm_Low.TabStop = False
        '
        'dgvTerm
        '
        Me.dgvTerm.AllowUserToAddRows = False
        Me.dgvTerm.AllowUserToDeleteRows = False
        Me.dgvTerm.AllowUserToResizeRows = False
        Me.dgvTerm.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvTerm.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        Me.dgvTerm.BackgroundColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvTerm.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.dgvTerm.ColumnHeadersHeight = 25
        Me.dgvTerm.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvTerm.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_TERM, Me.DataGridViewTextBoxColumn6, Me.COL_MEAN, Me.COL_EXAMPLE_TERM, Me.COL_ID_TERM})
        Me.dgvTerm.Location = New System.Drawing.Point(6, 114)
        Me.dgvTerm.MultiSelect = False
        Me.dgvTerm.Name = "dgvTerm"
        Me.dgvTerm.ReadOnly = True
        Me.dgvTerm.RowHeadersVisible = False
        Me.dgvTerm.RowHeadersWidth = 20
        Me.dgvTerm.RowTemplate.Height = 21
        Me.dgvTerm.ShowCellToolTips = False
        Me.dgvTerm.Size = New System.Drawing.Size(473, 152)
        Me.dgvTerm.TabIndex = 61
        Me.dgvTerm.TabStop = False
        '
        'pnlSelect
        '
        Me.pnlSelect.Controls.Add(Me.pnlPasteTarget)
        Me.pnlSelect.Controls.Add(Me.rdoSelect_Pos_Carret)
        Me.pnlSelect.Controls.Add(Me.rdoSelect_Pos_Last)
        Me.pnlSelect.Controls.Add(Me.Label2)
        Me.pnlSelect.Location = New System.Drawing.Point(6, 2)
        Me.pnlSelect.Name = "pnlSelect"
        Me.pnlSelect.Size = New System.Drawing.Size(485, 24)
        Me.pnlSelect.TabIndex = 0
        '
        'pnlPasteTarget
        '
        Me.pnlPasteTarget.Controls.Add(Me.cboPasteTarget)
        Me.pnlPasteTarget.Controls.Add(Me.Label3)
        Me.pnlPasteTarget.Location = New System.Drawing.Point(196, 1)
        Me.pnlPasteTarget.Name = "pnlPasteTarget"
        Me.pnlPasteTarget.Size = New System.Drawing.Size(150, 24)
        Me.pnlPasteTarget.TabIndex = 2
        '
        'cboPasteTarget
        '
        Me.cboPasteTarget.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPasteTarget.FormattingEnabled = True
        Me.cboPasteTarget.Location = New System.Drawing.Point(46, 2)
        Me.cboPasteTarget.Name = "cboPasteTarget"
        Me.cboPasteTarget.Size = New System.Drawing.Size(94, 21)
        Me.cboPasteTarget.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(3, 5)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(40, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "对象："
        '
        'rdoSelect_Pos_Carret
        '
        Me.rdoSelect_Pos_Carret.AutoSize = True
        Me.rdoSelect_Pos_Carret.Location = New System.Drawing.Point(362, 4)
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
        Me.rdoSelect_Pos_Last.Location = New System.Drawing.Point(72, 4)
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
        Me.Label2.Size = New System.Drawing.Size(66, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "反应方法："
        '
        'cmdSet
        '
        Me.cmdSet.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdSet.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdSet.Location = New System.Drawing.Point(6, 482)
        Me.cmdSet.Name = "cmdSet"
        Me.cmdSet.Size = New System.Drawing.Size(70, 23)
        Me.cmdSet.TabIndex = 51
        Me.cmdSet.TabStop = False
        Me.cmdSet.Text = "粘贴"
        Me.cmdSet.UseVisualStyleBackColor = True
        '
        'cmdImportTermData
        '
        Me.cmdImportTermData.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdImportTermData.Location = New System.Drawing.Point(260, 482)
        Me.cmdImportTermData.Name = "cmdImportTermData"
        Me.cmdImportTermData.Size = New System.Drawing.Size(155, 23)
        Me.cmdImportTermData.TabIndex = 54
        Me.cmdImportTermData.Text = "说明书例文的DB的读入"
        Me.cmdImportTermData.UseVisualStyleBackColor = True
        '
        'cmdSelectDB
        '
        Me.cmdSelectDB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdSelectDB.Location = New System.Drawing.Point(99, 482)
        Me.cmdSelectDB.Name = "cmdSelectDB"
        Me.cmdSelectDB.Size = New System.Drawing.Size(155, 23)
        Me.cmdSelectDB.TabIndex = 53
        Me.cmdSelectDB.Text = "设定说明书例文和用语数据库"
        Me.cmdSelectDB.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdClose.Location = New System.Drawing.Point(423, 482)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(70, 23)
        Me.cmdClose.TabIndex = 70
        Me.cmdClose.TabStop = False
        Me.cmdClose.Text = "关闭"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'DataGridViewTextBoxColumn1
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DataGridViewTextBoxColumn1.DefaultCellStyle = DataGridViewCellStyle5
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
        Me.DataGridViewTextBoxColumn3.Width = 180
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "センテンス"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.Visible = False
        Me.DataGridViewTextBoxColumn4.Width = 180
        '
        'DataGridViewTextBoxColumn5
        '
        DataGridViewCellStyle6.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!)
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn5.DefaultCellStyle = DataGridViewCellStyle6
        Me.DataGridViewTextBoxColumn5.HeaderText = "例文"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn5.Width = 350
        '
        'DataGridViewTextBoxColumn7
        '
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn7.DefaultCellStyle = DataGridViewCellStyle7
        Me.DataGridViewTextBoxColumn7.HeaderText = "例文"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        Me.DataGridViewTextBoxColumn7.Width = 300
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = CBO_ID_KEY
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        Me.DataGridViewTextBoxColumn8.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn8.Visible = False
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.HeaderText = "下位概念"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.ReadOnly = True
        Me.DataGridViewTextBoxColumn9.Width = 200
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.HeaderText = "備考"
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.ReadOnly = True
        Me.DataGridViewTextBoxColumn10.Width = 250
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.HeaderText = "用語"
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.ReadOnly = True
        '
        'DataGridViewTextBoxColumn12
        '
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn12.DefaultCellStyle = DataGridViewCellStyle8
        Me.DataGridViewTextBoxColumn12.HeaderText = "読み"
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.ReadOnly = True
        Me.DataGridViewTextBoxColumn12.Visible = False
        Me.DataGridViewTextBoxColumn12.Width = 150
        '
        'DataGridViewTextBoxColumn13
        '
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn13.DefaultCellStyle = DataGridViewCellStyle9
        Me.DataGridViewTextBoxColumn13.HeaderText = "意味"
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.ReadOnly = True
        Me.DataGridViewTextBoxColumn13.Width = 250
        '
        'DataGridViewTextBoxColumn14
        '
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn14.DefaultCellStyle = DataGridViewCellStyle10
        Me.DataGridViewTextBoxColumn14.HeaderText = "例文"
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.ReadOnly = True
        Me.DataGridViewTextBoxColumn14.Width = 320
        '
        'DataGridViewTextBoxColumn15
        '
        Me.DataGridViewTextBoxColumn15.HeaderText = CBO_ID_KEY
        Me.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        Me.DataGridViewTextBoxColumn15.ReadOnly = True
        Me.DataGridViewTextBoxColumn15.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn15.Visible = False
        '
        'wbWork
        '
        Me.wbWork.Location = New System.Drawing.Point(79, 479)
        Me.wbWork.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wbWork.Name = "wbWork"
        Me.wbWork.Size = New System.Drawing.Size(35, 27)
        Me.wbWork.TabIndex = 52
        Me.wbWork.Visible = False
        '
        'DataGridViewNumericUpDownColumn1
        '
        Me.DataGridViewNumericUpDownColumn1.Name = "DataGridViewNumericUpDownColumn1"
        '
        'COL_SUPER
        '
        Me.COL_SUPER.HeaderText = "上位词（NET）"
        Me.COL_SUPER.Name = "COL_SUPER"
        Me.COL_SUPER.ReadOnly = True
        Me.COL_SUPER.Visible = False
        '
        'COL_LOW
        '
        Me.COL_LOW.HeaderText = "下位词（NET）"
        Me.COL_LOW.Name = "COL_LOW"
        Me.COL_LOW.ReadOnly = True
        Me.COL_LOW.Visible = False
        '
        'COL_SUPER_DISP
        '
        Me.COL_SUPER_DISP.HeaderText = "上位词"
        Me.COL_SUPER_DISP.Name = "COL_SUPER_DISP"
        Me.COL_SUPER_DISP.ReadOnly = True
        Me.COL_SUPER_DISP.Width = 180
        '
        'COL_LOW_DISP
        '
        Me.COL_LOW_DISP.HeaderText = "下位词"
        Me.COL_LOW_DISP.Name = "COL_LOW_DISP"
        Me.COL_LOW_DISP.ReadOnly = True
        Me.COL_LOW_DISP.Width = 180
        '
        'COL_NOTE
        '
        Me.COL_NOTE.HeaderText = NOTE_NAME
        Me.COL_NOTE.Name = "COL_NOTE"
        Me.COL_NOTE.ReadOnly = True
        Me.COL_NOTE.Width = 250
        '
        'COL_METHOD
        '
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.COL_METHOD.DefaultCellStyle = DataGridViewCellStyle11
        Me.COL_METHOD.HeaderText = METHOD_NAME
        Me.COL_METHOD.Name = "COL_METHOD"
        Me.COL_METHOD.ReadOnly = True
        Me.COL_METHOD.Width = 150
        '
        'COL_EXAMPLE
        '
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.COL_EXAMPLE.DefaultCellStyle = DataGridViewCellStyle12
        Me.COL_EXAMPLE.HeaderText = "例文"
        Me.COL_EXAMPLE.Name = "COL_EXAMPLE"
        Me.COL_EXAMPLE.ReadOnly = True
        Me.COL_EXAMPLE.Width = 300
        '
        'COL_ID_EXAMPLE
        '
        Me.COL_ID_EXAMPLE.HeaderText = CBO_ID_KEY
        Me.COL_ID_EXAMPLE.Name = "COL_ID_EXAMPLE"
        Me.COL_ID_EXAMPLE.ReadOnly = True
        Me.COL_ID_EXAMPLE.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_ID_EXAMPLE.Visible = False
        '
        'COL_TERM
        '
        Me.COL_TERM.HeaderText = "用语"
        Me.COL_TERM.Name = "COL_TERM"
        Me.COL_TERM.ReadOnly = True
        '
        'DataGridViewTextBoxColumn6
        '
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn6.DefaultCellStyle = DataGridViewCellStyle13
        Me.DataGridViewTextBoxColumn6.HeaderText = "读"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        '
        'COL_MEAN
        '
        DataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.COL_MEAN.DefaultCellStyle = DataGridViewCellStyle14
        Me.COL_MEAN.HeaderText = "意思"
        Me.COL_MEAN.Name = "COL_MEAN"
        Me.COL_MEAN.ReadOnly = True
        Me.COL_MEAN.Width = 250
        '
        'COL_EXAMPLE_TERM
        '
        DataGridViewCellStyle15.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.COL_EXAMPLE_TERM.DefaultCellStyle = DataGridViewCellStyle15
        Me.COL_EXAMPLE_TERM.HeaderText = "例文"
        Me.COL_EXAMPLE_TERM.Name = "COL_EXAMPLE_TERM"
        Me.COL_EXAMPLE_TERM.ReadOnly = True
        Me.COL_EXAMPLE_TERM.Width = 320
        '
        'COL_ID_TERM
        '
        Me.COL_ID_TERM.HeaderText = CBO_ID_KEY
        Me.COL_ID_TERM.Name = "COL_ID_TERM"
        Me.COL_ID_TERM.ReadOnly = True
        Me.COL_ID_TERM.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_ID_TERM.Visible = False
        '
        'COL_TERM_LOW
        '
        Me.COL_TERM_LOW.HeaderText = "下位概念"
        Me.COL_TERM_LOW.Name = "COL_TERM_LOW"
        Me.COL_TERM_LOW.ReadOnly = True
        Me.COL_TERM_LOW.Width = 200
        '
        'COL_TERM_NOTE
        '
        Me.COL_TERM_NOTE.HeaderText = NOTE_NAME
        Me.COL_TERM_NOTE.Name = "COL_TERM_NOTE"
        Me.COL_TERM_NOTE.ReadOnly = True
        Me.COL_TERM_NOTE.Width = 250
        '
        'ctrSearchTerm_CW
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdSet)
        Me.Controls.Add(Me.cmdImportTermData)
        Me.Controls.Add(Me.pnlSelect)
        Me.Controls.Add(Me.tabSearch)
        Me.Controls.Add(Me.cmdSelectDB)
        Me.Controls.Add(Me.wbWork)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Name = "ctrSearchTerm_CW"
        Me.Size = New System.Drawing.Size(500, 507)
        Me.tabSearch.ResumeLayout(False)
        Me.tpgSuperLow.ResumeLayout(False)
        Me.tpgSuperLow.PerformLayout()
        Me.gbxSuperLow.ResumeLayout(False)
        Me.gbxSuperLow.PerformLayout()
        CType(Me.dgvSuperLow, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpgExample.ResumeLayout(False)
        Me.tpgExample.PerformLayout()
        Me.gbxExample.ResumeLayout(False)
        Me.gbxExample.PerformLayout()
        CType(Me.dgvExample, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpgTerm.ResumeLayout(False)
        Me.tpgTerm.PerformLayout()
        Me.gbxTerm.ResumeLayout(False)
        Me.gbxTerm.PerformLayout()
        CType(Me.dgvTerm_Low, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvTerm, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSelect.ResumeLayout(False)
        Me.pnlSelect.PerformLayout()
        Me.pnlPasteTarget.ResumeLayout(False)
        Me.pnlPasteTarget.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class dlgSearchWordsInfoCW
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle5 = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle6 = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgSearchWordsInfoCW))
        Me.gbxAccept = New System.Windows.Forms.GroupBox()
        Me.cmdSampleE_Word = New System.Windows.Forms.Button()
        Me.cmdDelAcceptWord = New System.Windows.Forms.Button()
        Me.dgvAccept = New System.Windows.Forms.DataGridView()
        Me.COL_WORD_ACCEPT = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmdAddAcceptWord = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.tipDate = New System.Windows.Forms.ToolTip(Me.components)
        Me.tip = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdAddUnit = New System.Windows.Forms.Button()
        Me.dgvUnit = New System.Windows.Forms.DataGridView()
        Me.COL_UNIT = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmdDelUnit = New System.Windows.Forms.Button()
        Me.gbxUnit = New System.Windows.Forms.GroupBox()
        Me.cmdSampleUnit = New System.Windows.Forms.Button()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.gbxSuffix = New System.Windows.Forms.GroupBox()
        Me.cmdDelSuffix = New System.Windows.Forms.Button()
        Me.dgvSuffix = New System.Windows.Forms.DataGridView()
        Me.COL_USE_SUFFIX = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.COL_WORD_SUFFIX = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmdAddSuffix = New System.Windows.Forms.Button()
        Me.gbxExcept = New System.Windows.Forms.GroupBox()
        Me.pnlSearch = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdSearch = New System.Windows.Forms.Button()
        Me.txtSearchKey = New System.Windows.Forms.TextBox()
        Me.rdoSearch = New System.Windows.Forms.RadioButton()
        Me.rdoAll = New System.Windows.Forms.RadioButton()
        Me.cmdDelExceptWord = New System.Windows.Forms.Button()
        Me.cmdAddExceptWord = New System.Windows.Forms.Button()
        Me.dgvExcept = New System.Windows.Forms.DataGridView()
        Me.COL_USE = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.COL_WORD_EXCEPT = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_EXCEPT_TYPE = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.COL_ENABLE = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.gbxAccept.SuspendLayout()
        CType(Me.dgvAccept, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvUnit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbxUnit.SuspendLayout()
        Me.gbxSuffix.SuspendLayout()
        CType(Me.dgvSuffix, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbxExcept.SuspendLayout()
        Me.pnlSearch.SuspendLayout()
        CType(Me.dgvExcept, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gbxAccept
        '
        Me.gbxAccept.Controls.Add(Me.cmdSampleE_Word)
        Me.gbxAccept.Controls.Add(Me.cmdDelAcceptWord)
        Me.gbxAccept.Controls.Add(Me.dgvAccept)
        Me.gbxAccept.Controls.Add(Me.cmdAddAcceptWord)
        Me.gbxAccept.Location = New System.Drawing.Point(281, 199)
        Me.gbxAccept.Name = "gbxAccept"
        Me.gbxAccept.Size = New System.Drawing.Size(270, 171)
        Me.gbxAccept.TabIndex = 11
        Me.gbxAccept.TabStop = False
        Me.gbxAccept.Text = "作为语句识别的词语"
        '
        'cmdSampleE_Word
        '
        Me.cmdSampleE_Word.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdSampleE_Word.Location = New System.Drawing.Point(5, 144)
        Me.cmdSampleE_Word.Name = "cmdSampleE_Word"
        Me.cmdSampleE_Word.Size = New System.Drawing.Size(106, 23)
        Me.cmdSampleE_Word.TabIndex = 13
        Me.cmdSampleE_Word.Text = "英文略称的提取"
        Me.cmdSampleE_Word.UseVisualStyleBackColor = True
        '
        'cmdDelAcceptWord
        '
        Me.cmdDelAcceptWord.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDelAcceptWord.Location = New System.Drawing.Point(201, 144)
        Me.cmdDelAcceptWord.Name = "cmdDelAcceptWord"
        Me.cmdDelAcceptWord.Size = New System.Drawing.Size(64, 23)
        Me.cmdDelAcceptWord.TabIndex = 15
        Me.cmdDelAcceptWord.Text = "删除"
        Me.cmdDelAcceptWord.UseVisualStyleBackColor = True
        '
        'dgvAccept
        '
        Me.dgvAccept.AllowUserToAddRows = False
        Me.dgvAccept.AllowUserToDeleteRows = False
        Me.dgvAccept.AllowUserToResizeRows = False
        Me.dgvAccept.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvAccept.BackgroundColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvAccept.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvAccept.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvAccept.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_WORD_ACCEPT})
        Me.dgvAccept.Location = New System.Drawing.Point(6, 17)
        Me.dgvAccept.MultiSelect = False
        Me.dgvAccept.Name = "dgvAccept"
        Me.dgvAccept.RowHeadersVisible = False
        Me.dgvAccept.RowHeadersWidth = 20
        Me.dgvAccept.RowTemplate.Height = 21
        Me.dgvAccept.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvAccept.ShowCellToolTips = False
        Me.dgvAccept.Size = New System.Drawing.Size(258, 126)
        Me.dgvAccept.TabIndex = 12
        Me.dgvAccept.TabStop = False
        '
        'COL_WORD_ACCEPT
        '
        Me.COL_WORD_ACCEPT.HeaderText = "作为语句识别的词语"
        Me.COL_WORD_ACCEPT.Name = "COL_WORD_ACCEPT"
        Me.COL_WORD_ACCEPT.Width = 214
        '
        'cmdAddAcceptWord
        '
        Me.cmdAddAcceptWord.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAddAcceptWord.Location = New System.Drawing.Point(136, 144)
        Me.cmdAddAcceptWord.Name = "cmdAddAcceptWord"
        Me.cmdAddAcceptWord.Size = New System.Drawing.Size(64, 23)
        Me.cmdAddAcceptWord.TabIndex = 14
        Me.cmdAddAcceptWord.Text = "追加"
        Me.cmdAddAcceptWord.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(466, 553)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(79, 24)
        Me.cmdCancel.TabIndex = 42
        Me.cmdCancel.Text = "取消"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(381, 553)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(79, 24)
        Me.cmdOK.TabIndex = 41
        Me.cmdOK.Text = "OK"
        '
        'tipDate
        '
        Me.tipDate.AutomaticDelay = 250
        '
        'tip
        '
        Me.tip.ShowAlways = True
        '
        'cmdAddUnit
        '
        Me.cmdAddUnit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdAddUnit.Location = New System.Drawing.Point(136, 137)
        Me.cmdAddUnit.Name = "cmdAddUnit"
        Me.cmdAddUnit.Size = New System.Drawing.Size(64, 23)
        Me.cmdAddUnit.TabIndex = 34
        Me.cmdAddUnit.Text = "追加"
        Me.cmdAddUnit.UseVisualStyleBackColor = True
        '
        'dgvUnit
        '
        Me.dgvUnit.AllowUserToAddRows = False
        Me.dgvUnit.AllowUserToDeleteRows = False
        Me.dgvUnit.AllowUserToResizeRows = False
        Me.dgvUnit.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvUnit.BackgroundColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvUnit.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvUnit.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvUnit.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_UNIT})
        Me.dgvUnit.Location = New System.Drawing.Point(6, 17)
        Me.dgvUnit.MultiSelect = False
        Me.dgvUnit.Name = "dgvUnit"
        Me.dgvUnit.RowHeadersVisible = False
        Me.dgvUnit.RowHeadersWidth = 20
        Me.dgvUnit.RowTemplate.Height = 21
        Me.dgvUnit.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvUnit.ShowCellToolTips = False
        Me.dgvUnit.Size = New System.Drawing.Size(258, 119)
        Me.dgvUnit.TabIndex = 32
        Me.dgvUnit.TabStop = False
        '
        'COL_UNIT
        '
        Me.COL_UNIT.HeaderText = "数量単位"
        Me.COL_UNIT.Name = "COL_UNIT"
        Me.COL_UNIT.Width = 214
        '
        'cmdDelUnit
        '
        Me.cmdDelUnit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdDelUnit.Location = New System.Drawing.Point(201, 137)
        Me.cmdDelUnit.Name = "cmdDelUnit"
        Me.cmdDelUnit.Size = New System.Drawing.Size(64, 23)
        Me.cmdDelUnit.TabIndex = 35
        Me.cmdDelUnit.Text = "删除"
        Me.cmdDelUnit.UseVisualStyleBackColor = True
        '
        'gbxUnit
        '
        Me.gbxUnit.Controls.Add(Me.cmdSampleUnit)
        Me.gbxUnit.Controls.Add(Me.cmdDelUnit)
        Me.gbxUnit.Controls.Add(Me.dgvUnit)
        Me.gbxUnit.Controls.Add(Me.cmdAddUnit)
        Me.gbxUnit.Location = New System.Drawing.Point(281, 383)
        Me.gbxUnit.Name = "gbxUnit"
        Me.gbxUnit.Size = New System.Drawing.Size(270, 164)
        Me.gbxUnit.TabIndex = 31
        Me.gbxUnit.TabStop = False
        Me.gbxUnit.Text = "进行识别的数量单位"
        '
        'cmdSampleUnit
        '
        Me.cmdSampleUnit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdSampleUnit.Location = New System.Drawing.Point(5, 137)
        Me.cmdSampleUnit.Name = "cmdSampleUnit"
        Me.cmdSampleUnit.Size = New System.Drawing.Size(106, 23)
        Me.cmdSampleUnit.TabIndex = 33
        Me.cmdSampleUnit.Text = "数量单位的提取"
        Me.cmdSampleUnit.UseVisualStyleBackColor = True
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "語句から除外する語"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.Width = 214
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "語句として認識する語"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.Width = 214
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "化学記号"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.Width = 214
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "数量単位"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.Width = 214
        '
        'gbxSuffix
        '
        Me.gbxSuffix.Controls.Add(Me.cmdDelSuffix)
        Me.gbxSuffix.Controls.Add(Me.dgvSuffix)
        Me.gbxSuffix.Controls.Add(Me.cmdAddSuffix)
        Me.gbxSuffix.Font = New System.Drawing.Font("Microsoft YaHei", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.gbxSuffix.Location = New System.Drawing.Point(281, 12)
        Me.gbxSuffix.Name = "gbxSuffix"
        Me.gbxSuffix.Size = New System.Drawing.Size(270, 178)
        Me.gbxSuffix.TabIndex = 43
        Me.gbxSuffix.TabStop = False
        Me.gbxSuffix.Text = "排除接尾词"
        '
        'cmdDelSuffix
        '
        Me.cmdDelSuffix.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDelSuffix.Location = New System.Drawing.Point(201, 151)
        Me.cmdDelSuffix.Name = "cmdDelSuffix"
        Me.cmdDelSuffix.Size = New System.Drawing.Size(64, 23)
        Me.cmdDelSuffix.TabIndex = 15
        Me.cmdDelSuffix.Text = "删除"
        Me.cmdDelSuffix.UseVisualStyleBackColor = True
        '
        'dgvSuffix
        '
        Me.dgvSuffix.AllowUserToAddRows = False
        Me.dgvSuffix.AllowUserToDeleteRows = False
        Me.dgvSuffix.AllowUserToResizeRows = False
        Me.dgvSuffix.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvSuffix.BackgroundColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft YaHei", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvSuffix.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvSuffix.ColumnHeadersHeight = 25
        Me.dgvSuffix.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvSuffix.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_USE_SUFFIX, Me.COL_WORD_SUFFIX})
        Me.dgvSuffix.Location = New System.Drawing.Point(6, 17)
        Me.dgvSuffix.MultiSelect = False
        Me.dgvSuffix.Name = "dgvSuffix"
        Me.dgvSuffix.RowHeadersVisible = False
        Me.dgvSuffix.RowHeadersWidth = 20
        Me.dgvSuffix.RowTemplate.Height = 21
        Me.dgvSuffix.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvSuffix.ShowCellToolTips = False
        Me.dgvSuffix.Size = New System.Drawing.Size(258, 133)
        Me.dgvSuffix.TabIndex = 12
        Me.dgvSuffix.TabStop = False
        '
        'COL_USE_SUFFIX
        '
        Me.COL_USE_SUFFIX.HeaderText = "使用"
        Me.COL_USE_SUFFIX.Name = "COL_USE_SUFFIX"
        Me.COL_USE_SUFFIX.Width = 42
        '
        'COL_WORD_SUFFIX
        '
        Me.COL_WORD_SUFFIX.HeaderText = "排除接尾词"
        Me.COL_WORD_SUFFIX.Name = "COL_WORD_SUFFIX"
        Me.COL_WORD_SUFFIX.Width = 195
        '
        'cmdAddSuffix
        '
        Me.cmdAddSuffix.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAddSuffix.Location = New System.Drawing.Point(136, 151)
        Me.cmdAddSuffix.Name = "cmdAddSuffix"
        Me.cmdAddSuffix.Size = New System.Drawing.Size(64, 23)
        Me.cmdAddSuffix.TabIndex = 14
        Me.cmdAddSuffix.Text = "追加"
        Me.cmdAddSuffix.UseVisualStyleBackColor = True
        '
        'gbxExcept
        '
        Me.gbxExcept.Controls.Add(Me.pnlSearch)
        Me.gbxExcept.Controls.Add(Me.rdoSearch)
        Me.gbxExcept.Controls.Add(Me.rdoAll)
        Me.gbxExcept.Controls.Add(Me.cmdDelExceptWord)
        Me.gbxExcept.Controls.Add(Me.cmdAddExceptWord)
        Me.gbxExcept.Controls.Add(Me.dgvExcept)
        Me.gbxExcept.Enabled = False
        Me.gbxExcept.Font = New System.Drawing.Font("Microsoft YaHei", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.gbxExcept.Location = New System.Drawing.Point(6, 12)
        Me.gbxExcept.Name = "gbxExcept"
        Me.gbxExcept.Size = New System.Drawing.Size(270, 539)
        Me.gbxExcept.TabIndex = 44
        Me.gbxExcept.TabStop = False
        Me.gbxExcept.Text = "出现以下词语时不进行切词"
        '
        'pnlSearch
        '
        Me.pnlSearch.Controls.Add(Me.Label1)
        Me.pnlSearch.Controls.Add(Me.cmdSearch)
        Me.pnlSearch.Controls.Add(Me.txtSearchKey)
        Me.pnlSearch.Location = New System.Drawing.Point(6, 38)
        Me.pnlSearch.Name = "pnlSearch"
        Me.pnlSearch.Size = New System.Drawing.Size(260, 26)
        Me.pnlSearch.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(0, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "检索用语"
        '
        'cmdSearch
        '
        Me.cmdSearch.Location = New System.Drawing.Point(210, 0)
        Me.cmdSearch.Name = "cmdSearch"
        Me.cmdSearch.Size = New System.Drawing.Size(48, 23)
        Me.cmdSearch.TabIndex = 2
        Me.cmdSearch.Text = "检索"
        Me.cmdSearch.UseVisualStyleBackColor = True
        '
        'txtSearchKey
        '
        Me.txtSearchKey.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtSearchKey.Location = New System.Drawing.Point(55, 0)
        Me.txtSearchKey.Name = "txtSearchKey"
        Me.txtSearchKey.Size = New System.Drawing.Size(152, 23)
        Me.txtSearchKey.TabIndex = 1
        '
        'rdoSearch
        '
        Me.rdoSearch.AutoSize = True
        Me.rdoSearch.Location = New System.Drawing.Point(77, 16)
        Me.rdoSearch.Name = "rdoSearch"
        Me.rdoSearch.Size = New System.Drawing.Size(50, 21)
        Me.rdoSearch.TabIndex = 2
        Me.rdoSearch.Text = "筛选"
        Me.rdoSearch.UseVisualStyleBackColor = True
        '
        'rdoAll
        '
        Me.rdoAll.AutoSize = True
        Me.rdoAll.Checked = True
        Me.rdoAll.Location = New System.Drawing.Point(9, 16)
        Me.rdoAll.Name = "rdoAll"
        Me.rdoAll.Size = New System.Drawing.Size(62, 21)
        Me.rdoAll.TabIndex = 1
        Me.rdoAll.TabStop = True
        Me.rdoAll.Text = "全显示"
        Me.rdoAll.UseVisualStyleBackColor = True
        '
        'cmdDelExceptWord
        '
        Me.cmdDelExceptWord.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDelExceptWord.Location = New System.Drawing.Point(201, 512)
        Me.cmdDelExceptWord.Name = "cmdDelExceptWord"
        Me.cmdDelExceptWord.Size = New System.Drawing.Size(64, 23)
        Me.cmdDelExceptWord.TabIndex = 4
        Me.cmdDelExceptWord.Text = "删除"
        Me.cmdDelExceptWord.UseVisualStyleBackColor = True
        '
        'cmdAddExceptWord
        '
        Me.cmdAddExceptWord.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAddExceptWord.Location = New System.Drawing.Point(136, 512)
        Me.cmdAddExceptWord.Name = "cmdAddExceptWord"
        Me.cmdAddExceptWord.Size = New System.Drawing.Size(64, 23)
        Me.cmdAddExceptWord.TabIndex = 3
        Me.cmdAddExceptWord.Text = "追加"
        Me.cmdAddExceptWord.UseVisualStyleBackColor = True
        '
        'dgvExcept
        '
        Me.dgvExcept.AllowUserToAddRows = False
        Me.dgvExcept.AllowUserToDeleteRows = False
        Me.dgvExcept.AllowUserToResizeRows = False
        Me.dgvExcept.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvExcept.BackgroundColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft YaHei", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.LightGray
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvExcept.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.dgvExcept.ColumnHeadersHeight = 25
        Me.dgvExcept.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvExcept.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_USE, Me.COL_WORD_EXCEPT, Me.COL_EXCEPT_TYPE, Me.COL_ENABLE})
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft YaHei", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.Color.LightGray
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvExcept.DefaultCellStyle = DataGridViewCellStyle5
        Me.dgvExcept.Enabled = False
        Me.dgvExcept.Location = New System.Drawing.Point(6, 67)
        Me.dgvExcept.MultiSelect = False
        Me.dgvExcept.Name = "dgvExcept"
        Me.dgvExcept.RowHeadersVisible = False
        Me.dgvExcept.RowHeadersWidth = 20
        Me.dgvExcept.RowTemplate.Height = 21
        Me.dgvExcept.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvExcept.ShowCellToolTips = False
        Me.dgvExcept.Size = New System.Drawing.Size(258, 444)
        Me.dgvExcept.TabIndex = 4
        Me.dgvExcept.TabStop = False
        '
        'COL_USE
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle6.ForeColor = System.Drawing.Color.LightGray
        DataGridViewCellStyle6.NullValue = False
        Me.COL_USE.DefaultCellStyle = DataGridViewCellStyle6
        Me.COL_USE.HeaderText = "使用"
        Me.COL_USE.Name = "COL_USE"
        Me.COL_USE.Width = 42
        '
        'COL_WORD_EXCEPT
        '
        DataGridViewCellStyle7.ForeColor = System.Drawing.Color.LightGray
        Me.COL_WORD_EXCEPT.DefaultCellStyle = DataGridViewCellStyle7
        Me.COL_WORD_EXCEPT.HeaderText = "从语句中排除的词语"
        Me.COL_WORD_EXCEPT.Name = "COL_WORD_EXCEPT"
        Me.COL_WORD_EXCEPT.Width = 195
        '
        'COL_EXCEPT_TYPE
        '
        Me.COL_EXCEPT_TYPE.HeaderText = "この語を除外する条件"
        Me.COL_EXCEPT_TYPE.Name = "COL_EXCEPT_TYPE"
        Me.COL_EXCEPT_TYPE.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.COL_EXCEPT_TYPE.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.COL_EXCEPT_TYPE.Visible = False
        Me.COL_EXCEPT_TYPE.Width = 200
        '
        'COL_ENABLE
        '
        Me.COL_ENABLE.HeaderText = "ユーザ操作可"
        Me.COL_ENABLE.Name = "COL_ENABLE"
        Me.COL_ENABLE.Visible = False
        Me.COL_ENABLE.Width = 30
        '
        'dlgSearchWordsInfoCW
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(561, 586)
        Me.Controls.Add(Me.gbxExcept)
        Me.Controls.Add(Me.gbxSuffix)
        Me.Controls.Add(Me.gbxUnit)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.gbxAccept)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgSearchWordsInfoCW"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "设定切词规则"
        Me.gbxAccept.ResumeLayout(False)
        CType(Me.dgvAccept, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvUnit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbxUnit.ResumeLayout(False)
        Me.gbxSuffix.ResumeLayout(False)
        CType(Me.dgvSuffix, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbxExcept.ResumeLayout(False)
        Me.gbxExcept.PerformLayout()
        Me.pnlSearch.ResumeLayout(False)
        Me.pnlSearch.PerformLayout()
        CType(Me.dgvExcept, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gbxAccept As System.Windows.Forms.GroupBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdAddAcceptWord As System.Windows.Forms.Button
    Friend WithEvents dgvAccept As System.Windows.Forms.DataGridView
    Friend WithEvents tipDate As System.Windows.Forms.ToolTip
    Friend WithEvents tip As System.Windows.Forms.ToolTip
    Friend WithEvents cmdDelAcceptWord As System.Windows.Forms.Button
    Friend WithEvents cmdAddUnit As System.Windows.Forms.Button
    Friend WithEvents dgvUnit As System.Windows.Forms.DataGridView
    Friend WithEvents cmdDelUnit As System.Windows.Forms.Button
    Friend WithEvents gbxUnit As System.Windows.Forms.GroupBox
    Friend WithEvents COL_UNIT As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cmdSampleE_Word As System.Windows.Forms.Button
    Friend WithEvents cmdSampleUnit As System.Windows.Forms.Button
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_WORD_ACCEPT As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents gbxSuffix As System.Windows.Forms.GroupBox
    Friend WithEvents cmdDelSuffix As System.Windows.Forms.Button
    Friend WithEvents dgvSuffix As System.Windows.Forms.DataGridView
    Friend WithEvents COL_USE_SUFFIX As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents COL_WORD_SUFFIX As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cmdAddSuffix As System.Windows.Forms.Button
    Friend WithEvents gbxExcept As System.Windows.Forms.GroupBox
    Friend WithEvents pnlSearch As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdSearch As System.Windows.Forms.Button
    Friend WithEvents txtSearchKey As System.Windows.Forms.TextBox
    Friend WithEvents rdoSearch As System.Windows.Forms.RadioButton
    Friend WithEvents rdoAll As System.Windows.Forms.RadioButton
    Friend WithEvents cmdDelExceptWord As System.Windows.Forms.Button
    Friend WithEvents cmdAddExceptWord As System.Windows.Forms.Button
    Friend WithEvents dgvExcept As System.Windows.Forms.DataGridView
    Friend WithEvents COL_USE As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents COL_WORD_EXCEPT As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_EXCEPT_TYPE As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents COL_ENABLE As System.Windows.Forms.DataGridViewCheckBoxColumn
End Class

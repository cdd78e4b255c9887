Partial Class ctrRefWords_CW
    Inherits System.Windows.Forms.UserControl

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.cmdRefresh = New System.Windows.Forms.Button()
        Me.chkUseInsertWord = New System.Windows.Forms.CheckBox()
        Me.rdoInsEnter = New System.Windows.Forms.RadioButton()
        Me.rdoInsFixPeriod = New System.Windows.Forms.RadioButton()
        Me.chkSearchLastPartWord = New System.Windows.Forms.CheckBox()
        Me.rdoInsFixPunc = New System.Windows.Forms.RadioButton()
        Me.pnlInsertWord = New System.Windows.Forms.Panel()
        Me.chkListUpNewSignName = New System.Windows.Forms.CheckBox()
        Me.cmdMemoLog = New System.Windows.Forms.Button()
        Me.pnlInsTiming = New System.Windows.Forms.Panel()
        Me.chkInsSignName = New System.Windows.Forms.CheckBox()
        Me.timWait = New System.Windows.Forms.Timer(Me.components)
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdRead = New System.Windows.Forms.Button()
        Me.cmdDelWord = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmdClamWord = New System.Windows.Forms.Button()
        Me.cmdConfirm = New System.Windows.Forms.Button()
        Me.cmdInsert = New System.Windows.Forms.Button()
        Me.chkKeepGet = New System.Windows.Forms.CheckBox()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.cmdAllClear = New System.Windows.Forms.Button()
        Me.chkKeepHilight = New System.Windows.Forms.CheckBox()
        Me.chkFilter_Sign = New System.Windows.Forms.CheckBox()
        Me.cmdExcel = New System.Windows.Forms.Button()
        Me.cmdAllUnCheck_posi = New System.Windows.Forms.Button()
        Me.cmdAscending = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdAbbreviated = New System.Windows.Forms.Button()
        Me.cmdCharExclude = New System.Windows.Forms.Button()
        Me.dgvWord = New System.Windows.Forms.DataGridView()
        Me.COL_SIGN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_NAME = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_HILIGHT = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.COL_EDITED = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.COL_GROUP = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_BASE_SIGN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_BASE_NAME = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_DISPLAY = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmn = New PatStoryCW.DocContextMenuStrip()
        Me.cmiAddExceptWord = New PatStoryCW.PatStoryCommon.ExToolStripMenuItem()
        Me.cmiDeleteRow = New PatStoryCW.PatStoryCommon.ExToolStripMenuItem()
        Me.cmiPasteWord = New PatStoryCW.PatStoryCommon.ExToolStripMenuItem()
        Me.pnlInsertWord.SuspendLayout()
        Me.pnlInsTiming.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.dgvWord, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmn.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdRefresh
        '
        Me.cmdRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdRefresh.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdRefresh.Location = New System.Drawing.Point(1, 18)
        Me.cmdRefresh.Name = "cmdRefresh"
        Me.cmdRefresh.Size = New System.Drawing.Size(52, 23)
        Me.cmdRefresh.TabIndex = 3
        Me.cmdRefresh.TabStop = False
        Me.cmdRefresh.Text = "更新"
        Me.cmdRefresh.UseVisualStyleBackColor = True
        '
        'chkUseInsertWord
        '
        Me.chkUseInsertWord.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkUseInsertWord.AutoSize = True
        Me.chkUseInsertWord.Checked = True
        Me.chkUseInsertWord.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUseInsertWord.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkUseInsertWord.Location = New System.Drawing.Point(11, 420)
        Me.chkUseInsertWord.Name = "chkUseInsertWord"
        Me.chkUseInsertWord.Size = New System.Drawing.Size(130, 17)
        Me.chkUseInsertWord.TabIndex = 1
        Me.chkUseInsertWord.Text = "使用输入辅助功能"
        Me.chkUseInsertWord.UseVisualStyleBackColor = True
        '
        'rdoInsEnter
        '
        Me.rdoInsEnter.AutoSize = True
        Me.rdoInsEnter.Location = New System.Drawing.Point(4, 3)
        Me.rdoInsEnter.Name = "rdoInsEnter"
        Me.rdoInsEnter.Size = New System.Drawing.Size(90, 17)
        Me.rdoInsEnter.TabIndex = 1
        Me.rdoInsEnter.Text = "输入空格时"
        Me.rdoInsEnter.UseVisualStyleBackColor = True
        '
        'rdoInsFixPeriod
        '
        Me.rdoInsFixPeriod.AutoSize = True
        Me.rdoInsFixPeriod.Location = New System.Drawing.Point(4, 47)
        Me.rdoInsFixPeriod.Name = "rdoInsFixPeriod"
        Me.rdoInsFixPeriod.Size = New System.Drawing.Size(113, 17)
        Me.rdoInsFixPeriod.TabIndex = 3
        Me.rdoInsFixPeriod.Text = "句号""。""确定时"
        Me.rdoInsFixPeriod.UseVisualStyleBackColor = True
        '
        'chkSearchLastPartWord
        '
        Me.chkSearchLastPartWord.AutoSize = True
        Me.chkSearchLastPartWord.Checked = True
        Me.chkSearchLastPartWord.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSearchLastPartWord.Location = New System.Drawing.Point(30, 85)
        Me.chkSearchLastPartWord.Name = "chkSearchLastPartWord"
        Me.chkSearchLastPartWord.Size = New System.Drawing.Size(91, 17)
        Me.chkSearchLastPartWord.TabIndex = 2
        Me.chkSearchLastPartWord.Text = "输入首文字"
        Me.chkSearchLastPartWord.UseVisualStyleBackColor = True
        '
        'rdoInsFixPunc
        '
        Me.rdoInsFixPunc.AutoSize = True
        Me.rdoInsFixPunc.Checked = True
        Me.rdoInsFixPunc.Location = New System.Drawing.Point(4, 25)
        Me.rdoInsFixPunc.Name = "rdoInsFixPunc"
        Me.rdoInsFixPunc.Size = New System.Drawing.Size(122, 17)
        Me.rdoInsFixPunc.TabIndex = 2
        Me.rdoInsFixPunc.TabStop = True
        Me.rdoInsFixPunc.Text = "标点""。，""确定时"
        Me.rdoInsFixPunc.UseVisualStyleBackColor = True
        '
        'pnlInsertWord
        '
        Me.pnlInsertWord.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlInsertWord.Controls.Add(Me.chkListUpNewSignName)
        Me.pnlInsertWord.Controls.Add(Me.cmdMemoLog)
        Me.pnlInsertWord.Controls.Add(Me.pnlInsTiming)
        Me.pnlInsertWord.Controls.Add(Me.chkInsSignName)
        Me.pnlInsertWord.Controls.Add(Me.chkSearchLastPartWord)
        Me.pnlInsertWord.Location = New System.Drawing.Point(0, 438)
        Me.pnlInsertWord.Name = "pnlInsertWord"
        Me.pnlInsertWord.Size = New System.Drawing.Size(300, 130)
        Me.pnlInsertWord.TabIndex = 2
        '
        'chkListUpNewSignName
        '
        Me.chkListUpNewSignName.AutoSize = True
        Me.chkListUpNewSignName.Location = New System.Drawing.Point(30, 108)
        Me.chkListUpNewSignName.Name = "chkListUpNewSignName"
        Me.chkListUpNewSignName.Size = New System.Drawing.Size(169, 17)
        Me.chkListUpNewSignName.TabIndex = 3
        Me.chkListUpNewSignName.Text = "在列表中注册新输入名称"
        Me.chkListUpNewSignName.UseVisualStyleBackColor = True
        '
        'cmdMemoLog
        '
        Me.cmdMemoLog.Location = New System.Drawing.Point(25, 21)
        Me.cmdMemoLog.Name = "cmdMemoLog"
        Me.cmdMemoLog.Size = New System.Drawing.Size(111, 23)
        Me.cmdMemoLog.TabIndex = 4
        Me.cmdMemoLog.Text = "メモをログに記録"
        Me.cmdMemoLog.UseVisualStyleBackColor = True
        '
        'pnlInsTiming
        '
        Me.pnlInsTiming.Controls.Add(Me.rdoInsFixPunc)
        Me.pnlInsTiming.Controls.Add(Me.rdoInsFixPeriod)
        Me.pnlInsTiming.Controls.Add(Me.rdoInsEnter)
        Me.pnlInsTiming.Location = New System.Drawing.Point(138, 18)
        Me.pnlInsTiming.Name = "pnlInsTiming"
        Me.pnlInsTiming.Size = New System.Drawing.Size(152, 67)
        Me.pnlInsTiming.TabIndex = 1
        '
        'chkInsSignName
        '
        Me.chkInsSignName.AutoSize = True
        Me.chkInsSignName.Checked = True
        Me.chkInsSignName.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkInsSignName.Location = New System.Drawing.Point(30, 3)
        Me.chkInsSignName.Name = "chkInsSignName"
        Me.chkInsSignName.Size = New System.Drawing.Size(130, 17)
        Me.chkInsSignName.TabIndex = 0
        Me.chkInsSignName.Text = "插入附图标记名称"
        Me.chkInsSignName.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdSave.Location = New System.Drawing.Point(54, 43)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(52, 23)
        Me.cmdSave.TabIndex = 4
        Me.cmdSave.TabStop = False
        Me.cmdSave.Text = "保存"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdRead
        '
        Me.cmdRead.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdRead.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdRead.Location = New System.Drawing.Point(1, 43)
        Me.cmdRead.Name = "cmdRead"
        Me.cmdRead.Size = New System.Drawing.Size(52, 23)
        Me.cmdRead.TabIndex = 5
        Me.cmdRead.TabStop = False
        Me.cmdRead.Text = "读取"
        Me.cmdRead.UseVisualStyleBackColor = True
        '
        'cmdDelWord
        '
        Me.cmdDelWord.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdDelWord.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdDelWord.Location = New System.Drawing.Point(107, 43)
        Me.cmdDelWord.Name = "cmdDelWord"
        Me.cmdDelWord.Size = New System.Drawing.Size(105, 23)
        Me.cmdDelWord.TabIndex = 6
        Me.cmdDelWord.TabStop = False
        Me.cmdDelWord.Text = "排除语句一览"
        Me.cmdDelWord.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.cmdClamWord)
        Me.GroupBox1.Controls.Add(Me.cmdConfirm)
        Me.GroupBox1.Controls.Add(Me.cmdInsert)
        Me.GroupBox1.Controls.Add(Me.chkKeepGet)
        Me.GroupBox1.Controls.Add(Me.cmdAdd)
        Me.GroupBox1.Controls.Add(Me.cmdAllClear)
        Me.GroupBox1.Controls.Add(Me.chkKeepHilight)
        Me.GroupBox1.Controls.Add(Me.chkFilter_Sign)
        Me.GroupBox1.Controls.Add(Me.cmdRefresh)
        Me.GroupBox1.Controls.Add(Me.cmdDelWord)
        Me.GroupBox1.Controls.Add(Me.cmdRead)
        Me.GroupBox1.Controls.Add(Me.cmdSave)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 302)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(295, 112)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "列表"
        '
        'cmdClamWord
        '
        Me.cmdClamWord.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdClamWord.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdClamWord.Location = New System.Drawing.Point(196, 68)
        Me.cmdClamWord.Name = "cmdClamWord"
        Me.cmdClamWord.Size = New System.Drawing.Size(93, 23)
        Me.cmdClamWord.TabIndex = 49
        Me.cmdClamWord.TabStop = False
        Me.cmdClamWord.Text = "所述用語抽出"
        Me.cmdClamWord.UseVisualStyleBackColor = True
        Me.cmdClamWord.Visible = False
        '
        'cmdConfirm
        '
        Me.cmdConfirm.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdConfirm.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdConfirm.Location = New System.Drawing.Point(214, 18)
        Me.cmdConfirm.Name = "cmdConfirm"
        Me.cmdConfirm.Size = New System.Drawing.Size(75, 23)
        Me.cmdConfirm.TabIndex = 48
        Me.cmdConfirm.TabStop = False
        Me.cmdConfirm.Text = "短语识别"
        Me.ToolTip1.SetToolTip(Me.cmdConfirm, "将在关键词管理表中修改的单词识别为名称。")
        Me.cmdConfirm.UseVisualStyleBackColor = True
        '
        'cmdInsert
        '
        Me.cmdInsert.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdInsert.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdInsert.Location = New System.Drawing.Point(107, 18)
        Me.cmdInsert.Name = "cmdInsert"
        Me.cmdInsert.Size = New System.Drawing.Size(105, 23)
        Me.cmdInsert.TabIndex = 47
        Me.cmdInsert.TabStop = False
        Me.cmdInsert.Text = "体现到正文中"
        Me.ToolTip1.SetToolTip(Me.cmdInsert, "将在关键词管理表中修改的附图标记和名称修改到正文中。")
        Me.cmdInsert.UseVisualStyleBackColor = True
        '
        'chkKeepGet
        '
        Me.chkKeepGet.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkKeepGet.AutoSize = True
        Me.chkKeepGet.Location = New System.Drawing.Point(8, 72)
        Me.chkKeepGet.Name = "chkKeepGet"
        Me.chkKeepGet.Size = New System.Drawing.Size(191, 17)
        Me.chkKeepGet.TabIndex = 46
        Me.chkKeepGet.Text = "未显示包含表中单词的语句。"
        Me.chkKeepGet.UseVisualStyleBackColor = True
        '
        'cmdAdd
        '
        Me.cmdAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdAdd.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdAdd.Location = New System.Drawing.Point(54, 18)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(52, 23)
        Me.cmdAdd.TabIndex = 33
        Me.cmdAdd.TabStop = False
        Me.cmdAdd.Text = "追加"
        Me.cmdAdd.UseVisualStyleBackColor = True
        '
        'cmdAllClear
        '
        Me.cmdAllClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdAllClear.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdAllClear.Location = New System.Drawing.Point(214, 43)
        Me.cmdAllClear.Name = "cmdAllClear"
        Me.cmdAllClear.Size = New System.Drawing.Size(75, 23)
        Me.cmdAllClear.TabIndex = 8
        Me.cmdAllClear.TabStop = False
        Me.cmdAllClear.Text = "Clear"
        Me.cmdAllClear.UseVisualStyleBackColor = True
        '
        'chkKeepHilight
        '
        Me.chkKeepHilight.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkKeepHilight.AutoSize = True
        Me.chkKeepHilight.Location = New System.Drawing.Point(196, 91)
        Me.chkKeepHilight.Name = "chkKeepHilight"
        Me.chkKeepHilight.Size = New System.Drawing.Size(78, 17)
        Me.chkKeepHilight.TabIndex = 43
        Me.chkKeepHilight.Text = "高亮保存"
        Me.chkKeepHilight.UseVisualStyleBackColor = True
        '
        'chkFilter_Sign
        '
        Me.chkFilter_Sign.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkFilter_Sign.AutoSize = True
        Me.chkFilter_Sign.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkFilter_Sign.Location = New System.Drawing.Point(8, 91)
        Me.chkFilter_Sign.Name = "chkFilter_Sign"
        Me.chkFilter_Sign.Size = New System.Drawing.Size(91, 17)
        Me.chkFilter_Sign.TabIndex = 42
        Me.chkFilter_Sign.Text = "有附图标记"
        Me.chkFilter_Sign.UseVisualStyleBackColor = True
        '
        'cmdExcel
        '
        Me.cmdExcel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdExcel.Enabled = False
        Me.cmdExcel.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdExcel.Location = New System.Drawing.Point(186, 409)
        Me.cmdExcel.Name = "cmdExcel"
        Me.cmdExcel.Size = New System.Drawing.Size(100, 23)
        Me.cmdExcel.TabIndex = 7
        Me.cmdExcel.TabStop = False
        Me.cmdExcel.Text = "Excel Import "
        Me.cmdExcel.UseVisualStyleBackColor = True
        Me.cmdExcel.Visible = False
        '
        'cmdAllUnCheck_posi
        '
        Me.cmdAllUnCheck_posi.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAllUnCheck_posi.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdAllUnCheck_posi.Location = New System.Drawing.Point(232, 1)
        Me.cmdAllUnCheck_posi.Name = "cmdAllUnCheck_posi"
        Me.cmdAllUnCheck_posi.Size = New System.Drawing.Size(67, 23)
        Me.cmdAllUnCheck_posi.TabIndex = 32
        Me.cmdAllUnCheck_posi.Text = "全部解除"
        Me.cmdAllUnCheck_posi.UseVisualStyleBackColor = True
        '
        'cmdAscending
        '
        Me.cmdAscending.Enabled = False
        Me.cmdAscending.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdAscending.Location = New System.Drawing.Point(0, 1)
        Me.cmdAscending.Name = "cmdAscending"
        Me.cmdAscending.Size = New System.Drawing.Size(95, 23)
        Me.cmdAscending.TabIndex = 45
        Me.cmdAscending.TabStop = False
        Me.cmdAscending.Text = "按出现的顺序"
        Me.cmdAscending.UseVisualStyleBackColor = True
        '
        'cmdAbbreviated
        '
        Me.cmdAbbreviated.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdAbbreviated.Location = New System.Drawing.Point(96, 1)
        Me.cmdAbbreviated.Name = "cmdAbbreviated"
        Me.cmdAbbreviated.Size = New System.Drawing.Size(67, 23)
        Me.cmdAbbreviated.TabIndex = 46
        Me.cmdAbbreviated.TabStop = False
        Me.cmdAbbreviated.Text = "部分一致"
        Me.ToolTip1.SetToolTip(Me.cmdAbbreviated, "如果在提取出的词句中有匹配的部分，则整合到一个语句中进行显示。")
        Me.cmdAbbreviated.UseVisualStyleBackColor = True
        '
        'cmdCharExclude
        '
        Me.cmdCharExclude.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdCharExclude.Location = New System.Drawing.Point(164, 1)
        Me.cmdCharExclude.Name = "cmdCharExclude"
        Me.cmdCharExclude.Size = New System.Drawing.Size(67, 23)
        Me.cmdCharExclude.TabIndex = 47
        Me.cmdCharExclude.TabStop = False
        Me.cmdCharExclude.Text = "单字除外"
        Me.cmdCharExclude.UseVisualStyleBackColor = True
        '
        'dgvWord
        '
        Me.dgvWord.AllowUserToDeleteRows = False
        Me.dgvWord.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvWord.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvWord.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvWord.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_SIGN, Me.COL_NAME, Me.COL_HILIGHT, Me.COL_EDITED, Me.COL_GROUP, Me.COL_BASE_SIGN, Me.COL_BASE_NAME, Me.COL_DISPLAY})
        Me.dgvWord.ContextMenuStrip = Me.cmn
        Me.dgvWord.Location = New System.Drawing.Point(1, 25)
        Me.dgvWord.Name = "dgvWord"
        Me.dgvWord.RowHeadersVisible = False
        Me.dgvWord.RowTemplate.Height = 21
        Me.dgvWord.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvWord.Size = New System.Drawing.Size(298, 271)
        Me.dgvWord.TabIndex = 0
        '
        'COL_SIGN
        '
        Me.COL_SIGN.HeaderText = "符号"
        Me.COL_SIGN.Name = "COL_SIGN"
        Me.COL_SIGN.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.COL_SIGN.Width = 70
        '
        'COL_NAME
        '
        Me.COL_NAME.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.COL_NAME.HeaderText = "名称"
        Me.COL_NAME.Name = "COL_NAME"
        Me.COL_NAME.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        '
        'COL_HILIGHT
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.NullValue = False
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Window
        Me.COL_HILIGHT.DefaultCellStyle = DataGridViewCellStyle2
        Me.COL_HILIGHT.HeaderText = "位置"
        Me.COL_HILIGHT.Name = "COL_HILIGHT"
        Me.COL_HILIGHT.Width = 56
        '
        'COL_EDITED
        '
        Me.COL_EDITED.HeaderText = "ユーザ編集"
        Me.COL_EDITED.Name = "COL_EDITED"
        Me.COL_EDITED.ReadOnly = True
        Me.COL_EDITED.Visible = False
        '
        'COL_GROUP
        '
        Me.COL_GROUP.HeaderText = "種類"
        Me.COL_GROUP.Name = "COL_GROUP"
        Me.COL_GROUP.Visible = False
        '
        'COL_BASE_SIGN
        '
        Me.COL_BASE_SIGN.HeaderText = "元符号"
        Me.COL_BASE_SIGN.Name = "COL_BASE_SIGN"
        Me.COL_BASE_SIGN.Visible = False
        '
        'COL_BASE_NAME
        '
        Me.COL_BASE_NAME.HeaderText = "元名称"
        Me.COL_BASE_NAME.Name = "COL_BASE_NAME"
        Me.COL_BASE_NAME.Visible = False
        '
        'COL_DISPLAY
        '
        Me.COL_DISPLAY.HeaderText = "Index"
        Me.COL_DISPLAY.Name = "COL_DISPLAY"
        Me.COL_DISPLAY.Visible = False
        '
        'cmn
        '
        Me.cmn.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmiAddExceptWord, Me.cmiDeleteRow, Me.cmiPasteWord})
        Me.cmn.Name = "cmn"
        Me.cmn.Size = New System.Drawing.Size(203, 70)
        '
        'cmiAddExceptWord
        '
        Me.cmiAddExceptWord.Name = "cmiAddExceptWord"
        Me.cmiAddExceptWord.Size = New System.Drawing.Size(202, 22)
        Me.cmiAddExceptWord.Text = "除外登録(设定提取语句)"
        Me.cmiAddExceptWord.Value = Nothing
        '
        'cmiDeleteRow
        '
        Me.cmiDeleteRow.Name = "cmiDeleteRow"
        Me.cmiDeleteRow.Size = New System.Drawing.Size(202, 22)
        Me.cmiDeleteRow.Text = "删除选择行"
        Me.cmiDeleteRow.Value = Nothing
        '
        'cmiPasteWord
        '
        Me.cmiPasteWord.Name = "cmiPasteWord"
        Me.cmiPasteWord.Size = New System.Drawing.Size(202, 22)
        Me.cmiPasteWord.Text = "粘贴选择的名称"
        Me.cmiPasteWord.Value = Nothing
        Me.cmiPasteWord.Visible = False
        '
        'ctrRefWords_CW
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.cmdCharExclude)
        Me.Controls.Add(Me.cmdAbbreviated)
        Me.Controls.Add(Me.cmdAscending)
        Me.Controls.Add(Me.cmdAllUnCheck_posi)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.pnlInsertWord)
        Me.Controls.Add(Me.cmdExcel)
        Me.Controls.Add(Me.chkUseInsertWord)
        Me.Controls.Add(Me.dgvWord)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Name = "ctrRefWords_CW"
        Me.Size = New System.Drawing.Size(300, 570)
        Me.pnlInsertWord.ResumeLayout(False)
        Me.pnlInsertWord.PerformLayout()
        Me.pnlInsTiming.ResumeLayout(False)
        Me.pnlInsTiming.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.dgvWord, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmn.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class

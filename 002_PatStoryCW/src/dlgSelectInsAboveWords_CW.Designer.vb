<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgSelectInsAboveWords_CW
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgSelectInsAboveWords_CW))
        Me.tip = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdHighlight = New System.Windows.Forms.Button()
        Me.cmdHighlight2 = New System.Windows.Forms.Button()
        Me.dgvWords = New System.Windows.Forms.DataGridView()
        Me.COL_SEL = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.COL_WORD = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_GRY = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.COL_BASEWORD = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmdAllUnCheck = New System.Windows.Forms.Button()
        Me.cmdAllCheck = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdUnHighlight = New System.Windows.Forms.Button()
        Me.GrpIns = New System.Windows.Forms.GroupBox()
        Me.GrpSelect = New System.Windows.Forms.GroupBox()
        Me.dgvWords_choice = New System.Windows.Forms.DataGridView()
        Me.COL_SEL2 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.COL_WORD2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_GRY2 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.COL_BASEWORD2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SplitPnl1 = New System.Windows.Forms.SplitContainer()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cmdUnHighlight2 = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmdAllUnCheck2 = New System.Windows.Forms.Button()
        Me.cmdAllCheck2 = New System.Windows.Forms.Button()
        Me.chkHilightAboveKeyWord = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgvWords, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GrpIns.SuspendLayout()
        Me.GrpSelect.SuspendLayout()
        CType(Me.dgvWords_choice, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitPnl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitPnl1.Panel1.SuspendLayout()
        Me.SplitPnl1.Panel2.SuspendLayout()
        Me.SplitPnl1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tip
        '
        Me.tip.ShowAlways = True
        '
        'cmdHighlight
        '
        Me.cmdHighlight.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdHighlight.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdHighlight.Location = New System.Drawing.Point(4, 14)
        Me.cmdHighlight.Name = "cmdHighlight"
        Me.cmdHighlight.Size = New System.Drawing.Size(71, 23)
        Me.cmdHighlight.TabIndex = 14
        Me.cmdHighlight.Text = "高亮"
        Me.tip.SetToolTip(Me.cmdHighlight, "在所选择的语句中高亮显示被认为需要""所述""的位置")
        Me.cmdHighlight.UseVisualStyleBackColor = True
        '
        'cmdHighlight2
        '
        Me.cmdHighlight2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdHighlight2.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdHighlight2.Location = New System.Drawing.Point(4, 14)
        Me.cmdHighlight2.Name = "cmdHighlight2"
        Me.cmdHighlight2.Size = New System.Drawing.Size(71, 23)
        Me.cmdHighlight2.TabIndex = 14
        Me.cmdHighlight2.Text = "高亮"
        Me.tip.SetToolTip(Me.cmdHighlight2, "在所选择的语句中高亮显示被认为需要""任一项""的位置")
        Me.cmdHighlight2.UseVisualStyleBackColor = True
        '
        'dgvWords
        '
        Me.dgvWords.AllowUserToAddRows = False
        Me.dgvWords.AllowUserToDeleteRows = False
        Me.dgvWords.AllowUserToResizeRows = False
        Me.dgvWords.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvWords.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        Me.dgvWords.BackgroundColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvWords.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvWords.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvWords.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_SEL, Me.COL_WORD, Me.COL_GRY, Me.COL_BASEWORD})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvWords.DefaultCellStyle = DataGridViewCellStyle2
        Me.dgvWords.Location = New System.Drawing.Point(14, 25)
        Me.dgvWords.Name = "dgvWords"
        Me.dgvWords.RowHeadersVisible = False
        Me.dgvWords.RowTemplate.Height = 21
        Me.dgvWords.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvWords.Size = New System.Drawing.Size(313, 332)
        Me.dgvWords.TabIndex = 1
        '
        'COL_SEL
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.NullValue = False
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.White
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.ControlText
        Me.COL_SEL.DefaultCellStyle = DataGridViewCellStyle3
        Me.COL_SEL.Frozen = True
        Me.COL_SEL.HeaderText = "選択"
        Me.COL_SEL.Name = "COL_SEL"
        Me.COL_SEL.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.COL_SEL.Width = 56
        '
        'COL_WORD
        '
        Me.COL_WORD.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.COL_WORD.HeaderText = "対象語句"
        Me.COL_WORD.Name = "COL_WORD"
        Me.COL_WORD.ToolTipText = "能够编辑语句。"
        '
        'COL_GRY
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle4.NullValue = False
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.Color.White
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.Color.Black
        Me.COL_GRY.DefaultCellStyle = DataGridViewCellStyle4
        Me.COL_GRY.HeaderText = "位置"
        Me.COL_GRY.Name = "COL_GRY"
        Me.COL_GRY.Width = 56
        '
        'COL_BASEWORD
        '
        Me.COL_BASEWORD.HeaderText = "編集前語句"
        Me.COL_BASEWORD.Name = "COL_BASEWORD"
        Me.COL_BASEWORD.Visible = False
        '
        'cmdAllUnCheck
        '
        Me.cmdAllUnCheck.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdAllUnCheck.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdAllUnCheck.Location = New System.Drawing.Point(74, 14)
        Me.cmdAllUnCheck.Name = "cmdAllUnCheck"
        Me.cmdAllUnCheck.Size = New System.Drawing.Size(71, 23)
        Me.cmdAllUnCheck.TabIndex = 3
        Me.cmdAllUnCheck.Text = "全部解除"
        Me.cmdAllUnCheck.UseVisualStyleBackColor = True
        '
        'cmdAllCheck
        '
        Me.cmdAllCheck.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdAllCheck.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdAllCheck.Location = New System.Drawing.Point(3, 14)
        Me.cmdAllCheck.Name = "cmdAllCheck"
        Me.cmdAllCheck.Size = New System.Drawing.Size(71, 23)
        Me.cmdAllCheck.TabIndex = 2
        Me.cmdAllCheck.Text = "全部选择"
        Me.cmdAllCheck.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(264, 676)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(79, 24)
        Me.cmdCancel.TabIndex = 12
        Me.cmdCancel.Text = "取消"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(179, 676)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(79, 24)
        Me.cmdOK.TabIndex = 11
        Me.cmdOK.Text = "OK"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(34, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(229, 13)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "请选择要插入""所述""关键词的对象语句"
        '
        'cmdUnHighlight
        '
        Me.cmdUnHighlight.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdUnHighlight.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdUnHighlight.Location = New System.Drawing.Point(75, 14)
        Me.cmdUnHighlight.Name = "cmdUnHighlight"
        Me.cmdUnHighlight.Size = New System.Drawing.Size(71, 23)
        Me.cmdUnHighlight.TabIndex = 15
        Me.cmdUnHighlight.Text = "全部解除"
        Me.cmdUnHighlight.UseVisualStyleBackColor = True
        '
        'GrpIns
        '
        Me.GrpIns.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GrpIns.Controls.Add(Me.cmdUnHighlight)
        Me.GrpIns.Controls.Add(Me.cmdHighlight)
        Me.GrpIns.Location = New System.Drawing.Point(173, 363)
        Me.GrpIns.Name = "GrpIns"
        Me.GrpIns.Size = New System.Drawing.Size(153, 41)
        Me.GrpIns.TabIndex = 16
        Me.GrpIns.TabStop = False
        Me.GrpIns.Text = "■ 插入位置"
        Me.GrpIns.Visible = False
        '
        'GrpSelect
        '
        Me.GrpSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GrpSelect.Controls.Add(Me.cmdAllUnCheck)
        Me.GrpSelect.Controls.Add(Me.cmdAllCheck)
        Me.GrpSelect.Location = New System.Drawing.Point(14, 363)
        Me.GrpSelect.Name = "GrpSelect"
        Me.GrpSelect.Size = New System.Drawing.Size(147, 41)
        Me.GrpSelect.TabIndex = 17
        Me.GrpSelect.TabStop = False
        Me.GrpSelect.Text = "■ 選択"
        '
        'dgvWords_choice
        '
        Me.dgvWords_choice.AllowUserToAddRows = False
        Me.dgvWords_choice.AllowUserToDeleteRows = False
        Me.dgvWords_choice.AllowUserToResizeRows = False
        Me.dgvWords_choice.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvWords_choice.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        Me.dgvWords_choice.BackgroundColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvWords_choice.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.dgvWords_choice.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvWords_choice.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_SEL2, Me.COL_WORD2, Me.COL_GRY2, Me.COL_BASEWORD2})
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvWords_choice.DefaultCellStyle = DataGridViewCellStyle6
        Me.dgvWords_choice.Location = New System.Drawing.Point(13, 31)
        Me.dgvWords_choice.Name = "dgvWords_choice"
        Me.dgvWords_choice.RowHeadersVisible = False
        Me.dgvWords_choice.RowTemplate.Height = 21
        Me.dgvWords_choice.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvWords_choice.Size = New System.Drawing.Size(313, 124)
        Me.dgvWords_choice.TabIndex = 14
        '
        'COL_SEL2
        '
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle7.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle7.NullValue = False
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.Color.White
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.ControlText
        Me.COL_SEL2.DefaultCellStyle = DataGridViewCellStyle7
        Me.COL_SEL2.Frozen = True
        Me.COL_SEL2.HeaderText = "選択"
        Me.COL_SEL2.Name = "COL_SEL2"
        Me.COL_SEL2.Width = 56
        '
        'COL_WORD2
        '
        Me.COL_WORD2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.COL_WORD2.HeaderText = "対象語句"
        Me.COL_WORD2.Name = "COL_WORD2"
        Me.COL_WORD2.ReadOnly = True
        Me.COL_WORD2.ToolTipText = "无法编辑语句 "
        '
        'COL_GRY2
        '
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle8.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle8.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle8.NullValue = False
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.Color.White
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.Color.Black
        Me.COL_GRY2.DefaultCellStyle = DataGridViewCellStyle8
        Me.COL_GRY2.HeaderText = "位置"
        Me.COL_GRY2.Name = "COL_GRY2"
        Me.COL_GRY2.Visible = False
        Me.COL_GRY2.Width = 56
        '
        'COL_BASEWORD2
        '
        Me.COL_BASEWORD2.HeaderText = "編集前語句"
        Me.COL_BASEWORD2.Name = "COL_BASEWORD2"
        Me.COL_BASEWORD2.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(34, 11)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(229, 13)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "请选择要插入""任一""关键词的对象语句"
        '
        'SplitPnl1
        '
        Me.SplitPnl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitPnl1.Location = New System.Drawing.Point(2, 48)
        Me.SplitPnl1.Name = "SplitPnl1"
        Me.SplitPnl1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitPnl1.Panel1
        '
        Me.SplitPnl1.Panel1.Controls.Add(Me.Label3)
        Me.SplitPnl1.Panel1.Controls.Add(Me.dgvWords)
        Me.SplitPnl1.Panel1.Controls.Add(Me.GrpIns)
        Me.SplitPnl1.Panel1.Controls.Add(Me.GrpSelect)
        Me.SplitPnl1.Panel1.Controls.Add(Me.Label1)
        '
        'SplitPnl1.Panel2
        '
        Me.SplitPnl1.Panel2.Controls.Add(Me.Label4)
        Me.SplitPnl1.Panel2.Controls.Add(Me.GroupBox2)
        Me.SplitPnl1.Panel2.Controls.Add(Me.GroupBox1)
        Me.SplitPnl1.Panel2.Controls.Add(Me.dgvWords_choice)
        Me.SplitPnl1.Panel2.Controls.Add(Me.Label2)
        Me.SplitPnl1.Size = New System.Drawing.Size(341, 622)
        Me.SplitPnl1.SplitterDistance = 409
        Me.SplitPnl1.TabIndex = 19
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(12, 3)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(24, 16)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "◆"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(12, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(24, 16)
        Me.Label4.TabIndex = 19
        Me.Label4.Text = "◆"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.cmdUnHighlight2)
        Me.GroupBox2.Controls.Add(Me.cmdHighlight2)
        Me.GroupBox2.Location = New System.Drawing.Point(173, 161)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(153, 41)
        Me.GroupBox2.TabIndex = 17
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "■ 插入位置"
        Me.GroupBox2.Visible = False
        '
        'cmdUnHighlight2
        '
        Me.cmdUnHighlight2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdUnHighlight2.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdUnHighlight2.Location = New System.Drawing.Point(75, 14)
        Me.cmdUnHighlight2.Name = "cmdUnHighlight2"
        Me.cmdUnHighlight2.Size = New System.Drawing.Size(71, 23)
        Me.cmdUnHighlight2.TabIndex = 15
        Me.cmdUnHighlight2.Text = "全部解除"
        Me.cmdUnHighlight2.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.cmdAllUnCheck2)
        Me.GroupBox1.Controls.Add(Me.cmdAllCheck2)
        Me.GroupBox1.Location = New System.Drawing.Point(14, 161)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(147, 41)
        Me.GroupBox1.TabIndex = 18
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "■ 選択"
        '
        'cmdAllUnCheck2
        '
        Me.cmdAllUnCheck2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdAllUnCheck2.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdAllUnCheck2.Location = New System.Drawing.Point(74, 14)
        Me.cmdAllUnCheck2.Name = "cmdAllUnCheck2"
        Me.cmdAllUnCheck2.Size = New System.Drawing.Size(71, 23)
        Me.cmdAllUnCheck2.TabIndex = 3
        Me.cmdAllUnCheck2.Text = "全部解除"
        Me.cmdAllUnCheck2.UseVisualStyleBackColor = True
        '
        'cmdAllCheck2
        '
        Me.cmdAllCheck2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdAllCheck2.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdAllCheck2.Location = New System.Drawing.Point(3, 14)
        Me.cmdAllCheck2.Name = "cmdAllCheck2"
        Me.cmdAllCheck2.Size = New System.Drawing.Size(71, 23)
        Me.cmdAllCheck2.TabIndex = 2
        Me.cmdAllCheck2.Text = "全部选择"
        Me.cmdAllCheck2.UseVisualStyleBackColor = True
        '
        'chkHilightAboveKeyWord
        '
        Me.chkHilightAboveKeyWord.AutoSize = True
        Me.chkHilightAboveKeyWord.Font = New System.Drawing.Font("Microsoft YaHei", 9.75!)
        Me.chkHilightAboveKeyWord.Location = New System.Drawing.Point(16, 22)
        Me.chkHilightAboveKeyWord.Name = "chkHilightAboveKeyWord"
        Me.chkHilightAboveKeyWord.Size = New System.Drawing.Size(166, 23)
        Me.chkHilightAboveKeyWord.TabIndex = 21
        Me.chkHilightAboveKeyWord.Text = "高亮显示[所述]等关键字"
        Me.chkHilightAboveKeyWord.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("ＭＳ 明朝", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(18, 5)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(305, 12)
        Me.Label5.TabIndex = 22
        Me.Label5.Text = "* 根据不同的文章，有时可能无法正确提取出技术名词。"
        Me.Label5.Visible = False
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn1.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn1.ToolTipText = "語句を編集できます。"
        Me.DataGridViewTextBoxColumn1.Visible = False
        '
        'DataGridViewTextBoxColumn2
        '
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn2.DefaultCellStyle = DataGridViewCellStyle9
        Me.DataGridViewTextBoxColumn2.HeaderText = "ファイル名"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Visible = False
        Me.DataGridViewTextBoxColumn2.Width = 150
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn3.DefaultCellStyle = DataGridViewCellStyle10
        Me.DataGridViewTextBoxColumn3.HeaderText = "公報番号"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.ToolTipText = "无法编辑语句 "
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "発明／考案の名称"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.Visible = False
        Me.DataGridViewTextBoxColumn4.Width = 300
        '
        'dlgSelectInsAboveWords_CW
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(354, 703)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.chkHilightAboveKeyWord)
        Me.Controls.Add(Me.SplitPnl1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgSelectInsAboveWords_CW"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "选择定语（所述，任一项）的插入对象"
        CType(Me.dgvWords, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpIns.ResumeLayout(False)
        Me.GrpSelect.ResumeLayout(False)
        CType(Me.dgvWords_choice, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitPnl1.Panel1.ResumeLayout(False)
        Me.SplitPnl1.Panel1.PerformLayout()
        Me.SplitPnl1.Panel2.ResumeLayout(False)
        Me.SplitPnl1.Panel2.PerformLayout()
        CType(Me.SplitPnl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitPnl1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tip As System.Windows.Forms.ToolTip
    Friend WithEvents dgvWords As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cmdAllUnCheck As System.Windows.Forms.Button
    Friend WithEvents cmdAllCheck As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdHighlight As System.Windows.Forms.Button
    Friend WithEvents cmdUnHighlight As System.Windows.Forms.Button
    Friend WithEvents GrpIns As System.Windows.Forms.GroupBox
    Friend WithEvents GrpSelect As System.Windows.Forms.GroupBox
    Friend WithEvents dgvWords_choice As System.Windows.Forms.DataGridView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents SplitPnl1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdUnHighlight2 As System.Windows.Forms.Button
    Friend WithEvents cmdHighlight2 As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdAllUnCheck2 As System.Windows.Forms.Button
    Friend WithEvents cmdAllCheck2 As System.Windows.Forms.Button
    Friend WithEvents chkHilightAboveKeyWord As System.Windows.Forms.CheckBox
    Friend WithEvents COL_SEL As DataGridViewCheckBoxColumn
    Friend WithEvents COL_WORD As DataGridViewTextBoxColumn
    Friend WithEvents COL_GRY As DataGridViewCheckBoxColumn
    Friend WithEvents COL_BASEWORD As DataGridViewTextBoxColumn
    Friend WithEvents COL_SEL2 As DataGridViewCheckBoxColumn
    Friend WithEvents COL_WORD2 As DataGridViewTextBoxColumn
    Friend WithEvents COL_GRY2 As DataGridViewCheckBoxColumn
    Friend WithEvents COL_BASEWORD2 As DataGridViewTextBoxColumn
    Friend WithEvents Label5 As Label
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgSelectInsNameBySign_CW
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
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgSelectInsNameBySign_CW))
        Me.tip = New System.Windows.Forms.ToolTip(Me.components)
        Me.CheckB_posi = New System.Windows.Forms.CheckBox()
        Me.dgvWords = New System.Windows.Forms.DataGridView()
        Me.COL_SEL = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.COL_SIGN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_WORD = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_ORIGINAL_TEXT = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_POSITION = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.COL_OLDSIGN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_OLDWORD = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmdAllUnCheck = New System.Windows.Forms.Button()
        Me.cmdAllCheck = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.txtDmy = New System.Windows.Forms.TextBox()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Lbl_2a = New System.Windows.Forms.Label()
        Me.Lbl_2 = New System.Windows.Forms.Label()
        Me.Lbl_1a = New System.Windows.Forms.Label()
        Me.Lbl_1 = New System.Windows.Forms.Label()
        Me.cmdAllUnCheck_posi = New System.Windows.Forms.Button()
        Me.CheckB_Abbreviated = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        CType(Me.dgvWords, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tip
        '
        Me.tip.ShowAlways = True
        '
        'CheckB_posi
        '
        Me.CheckB_posi.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckB_posi.AutoSize = True
        Me.CheckB_posi.Location = New System.Drawing.Point(339, 450)
        Me.CheckB_posi.Name = "CheckB_posi"
        Me.CheckB_posi.Size = New System.Drawing.Size(72, 16)
        Me.CheckB_posi.TabIndex = 41
        Me.CheckB_posi.Text = "高亮保存"
        Me.tip.SetToolTip(Me.CheckB_posi, "終了時に、本文のハイライトを保持。")
        Me.CheckB_posi.UseVisualStyleBackColor = True
        '
        'dgvWords
        '
        Me.dgvWords.AllowUserToAddRows = False
        Me.dgvWords.AllowUserToDeleteRows = False
        Me.dgvWords.AllowUserToResizeRows = False
        Me.dgvWords.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvWords.BackgroundColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvWords.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.dgvWords.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvWords.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_SEL, Me.COL_SIGN, Me.COL_WORD, Me.COL_ORIGINAL_TEXT, Me.COL_POSITION, Me.COL_OLDSIGN, Me.COL_OLDWORD})
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle7.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvWords.DefaultCellStyle = DataGridViewCellStyle7
        Me.dgvWords.Location = New System.Drawing.Point(11, 28)
        Me.dgvWords.Name = "dgvWords"
        Me.dgvWords.RowHeadersVisible = False
        Me.dgvWords.RowTemplate.Height = 21
        Me.dgvWords.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvWords.Size = New System.Drawing.Size(440, 390)
        Me.dgvWords.TabIndex = 10
        '
        'COL_SEL
        '
        Me.COL_SEL.Frozen = True
        Me.COL_SEL.HeaderText = "对象"
        Me.COL_SEL.Name = "COL_SEL"
        Me.COL_SEL.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.COL_SEL.Width = 64
        '
        'COL_SIGN
        '
        Me.COL_SIGN.HeaderText = "符号"
        Me.COL_SIGN.Name = "COL_SIGN"
        '
        'COL_WORD
        '
        Me.COL_WORD.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.COL_WORD.HeaderText = "名称"
        Me.COL_WORD.Name = "COL_WORD"
        Me.COL_WORD.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'COL_ORIGINAL_TEXT
        '
        Me.COL_ORIGINAL_TEXT.HeaderText = "元のテキスト"
        Me.COL_ORIGINAL_TEXT.Name = "COL_ORIGINAL_TEXT"
        Me.COL_ORIGINAL_TEXT.ReadOnly = True
        Me.COL_ORIGINAL_TEXT.Visible = False
        '
        'COL_POSITION
        '
        Me.COL_POSITION.HeaderText = "位置"
        Me.COL_POSITION.Name = "COL_POSITION"
        Me.COL_POSITION.Width = 56
        '
        'COL_OLDSIGN
        '
        Me.COL_OLDSIGN.HeaderText = "元符号"
        Me.COL_OLDSIGN.Name = "COL_OLDSIGN"
        Me.COL_OLDSIGN.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.COL_OLDSIGN.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_OLDSIGN.Visible = False
        '
        'COL_OLDWORD
        '
        Me.COL_OLDWORD.HeaderText = "元名称"
        Me.COL_OLDWORD.Name = "COL_OLDWORD"
        Me.COL_OLDWORD.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.COL_OLDWORD.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_OLDWORD.Visible = False
        '
        'cmdAllUnCheck
        '
        Me.cmdAllUnCheck.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdAllUnCheck.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdAllUnCheck.Location = New System.Drawing.Point(82, 471)
        Me.cmdAllUnCheck.Name = "cmdAllUnCheck"
        Me.cmdAllUnCheck.Size = New System.Drawing.Size(71, 23)
        Me.cmdAllUnCheck.TabIndex = 12
        Me.cmdAllUnCheck.Text = "全部解除"
        Me.cmdAllUnCheck.UseVisualStyleBackColor = True
        '
        'cmdAllCheck
        '
        Me.cmdAllCheck.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdAllCheck.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdAllCheck.Location = New System.Drawing.Point(11, 471)
        Me.cmdAllCheck.Name = "cmdAllCheck"
        Me.cmdAllCheck.Size = New System.Drawing.Size(71, 23)
        Me.cmdAllCheck.TabIndex = 11
        Me.cmdAllCheck.Text = "全部选择"
        Me.cmdAllCheck.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(374, 471)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(79, 24)
        Me.cmdCancel.TabIndex = 21
        Me.cmdCancel.Text = "取消"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(289, 471)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(79, 24)
        Me.cmdOK.TabIndex = 20
        Me.cmdOK.Text = "OK"
        '
        'txtDmy
        '
        Me.txtDmy.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtDmy.Location = New System.Drawing.Point(212, 346)
        Me.txtDmy.Name = "txtDmy"
        Me.txtDmy.Size = New System.Drawing.Size(25, 19)
        Me.txtDmy.TabIndex = 23
        Me.txtDmy.Visible = False
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn1.Visible = False
        Me.DataGridViewTextBoxColumn1.Width = 250
        '
        'DataGridViewTextBoxColumn2
        '
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn2.DefaultCellStyle = DataGridViewCellStyle8
        Me.DataGridViewTextBoxColumn2.HeaderText = "ファイル名"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Visible = False
        Me.DataGridViewTextBoxColumn2.Width = 150
        '
        'DataGridViewTextBoxColumn3
        '
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn3.DefaultCellStyle = DataGridViewCellStyle9
        Me.DataGridViewTextBoxColumn3.HeaderText = "公報番号"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Visible = False
        Me.DataGridViewTextBoxColumn3.Width = 150
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "発明／考案の名称"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.Width = 300
        '
        'Lbl_2a
        '
        Me.Lbl_2a.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Lbl_2a.AutoSize = True
        Me.Lbl_2a.Location = New System.Drawing.Point(101, 437)
        Me.Lbl_2a.Name = "Lbl_2a"
        Me.Lbl_2a.Size = New System.Drawing.Size(137, 12)
        Me.Lbl_2a.TabIndex = 34
        Me.Lbl_2a.Text = "被认为是错误的标记名称"
        '
        'Lbl_2
        '
        Me.Lbl_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Lbl_2.AutoSize = True
        Me.Lbl_2.BackColor = System.Drawing.SystemColors.Control
        Me.Lbl_2.ForeColor = System.Drawing.Color.Red
        Me.Lbl_2.Location = New System.Drawing.Point(36, 437)
        Me.Lbl_2.Name = "Lbl_2"
        Me.Lbl_2.Size = New System.Drawing.Size(59, 12)
        Me.Lbl_2.TabIndex = 33
        Me.Lbl_2.Text = "红色数字 :"
        '
        'Lbl_1a
        '
        Me.Lbl_1a.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Lbl_1a.AutoSize = True
        Me.Lbl_1a.Location = New System.Drawing.Point(101, 422)
        Me.Lbl_1a.Name = "Lbl_1a"
        Me.Lbl_1a.Size = New System.Drawing.Size(101, 12)
        Me.Lbl_1a.TabIndex = 32
        Me.Lbl_1a.Text = "未附带名称的标记"
        '
        'Lbl_1
        '
        Me.Lbl_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Lbl_1.AutoSize = True
        Me.Lbl_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lbl_1.Location = New System.Drawing.Point(13, 422)
        Me.Lbl_1.Name = "Lbl_1"
        Me.Lbl_1.Size = New System.Drawing.Size(83, 12)
        Me.Lbl_1.TabIndex = 31
        Me.Lbl_1.Text = "浅黄色单元格 :"
        '
        'cmdAllUnCheck_posi
        '
        Me.cmdAllUnCheck_posi.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAllUnCheck_posi.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdAllUnCheck_posi.Location = New System.Drawing.Point(336, 422)
        Me.cmdAllUnCheck_posi.Name = "cmdAllUnCheck_posi"
        Me.cmdAllUnCheck_posi.Size = New System.Drawing.Size(115, 23)
        Me.cmdAllUnCheck_posi.TabIndex = 35
        Me.cmdAllUnCheck_posi.Text = "位置 : 全部解除"
        Me.cmdAllUnCheck_posi.UseVisualStyleBackColor = True
        '
        'CheckB_Abbreviated
        '
        Me.CheckB_Abbreviated.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckB_Abbreviated.AutoSize = True
        Me.CheckB_Abbreviated.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckB_Abbreviated.Location = New System.Drawing.Point(355, 5)
        Me.CheckB_Abbreviated.Name = "CheckB_Abbreviated"
        Me.CheckB_Abbreviated.Size = New System.Drawing.Size(86, 19)
        Me.CheckB_Abbreviated.TabIndex = 36
        Me.CheckB_Abbreviated.Text = "部分一致"
        Me.tip.SetToolTip(Me.CheckB_Abbreviated, "如果在提取出的词句中有匹配的部分，则整合到一个语句中进行显示。")
        Me.CheckB_Abbreviated.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(101, 452)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(137, 12)
        Me.Label2.TabIndex = 38
        Me.Label2.Text = "对一个名称赋予多个标记"
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(36, 452)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(63, 12)
        Me.Label1.TabIndex = 37
        Me.Label1.Text = "蓝色文字 : "
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("ＭＳ 明朝", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(13, 6)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(305, 12)
        Me.Label5.TabIndex = 39
        Me.Label5.Text = "* 根据不同的文章，有时可能无法正确提取出技术名词。"
        Me.Label5.Visible = False
        '
        'dlgSelectInsNameBySign_CW
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(464, 502)
        Me.Controls.Add(Me.CheckB_posi)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CheckB_Abbreviated)
        Me.Controls.Add(Me.cmdAllUnCheck_posi)
        Me.Controls.Add(Me.Lbl_2a)
        Me.Controls.Add(Me.Lbl_2)
        Me.Controls.Add(Me.Lbl_1a)
        Me.Controls.Add(Me.Lbl_1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdAllUnCheck)
        Me.Controls.Add(Me.cmdAllCheck)
        Me.Controls.Add(Me.dgvWords)
        Me.Controls.Add(Me.txtDmy)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "dlgSelectInsNameBySign_CW"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "附图标记名称插入设置"
        CType(Me.dgvWords, System.ComponentModel.ISupportInitialize).EndInit()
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
    Friend WithEvents txtDmy As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_2a As System.Windows.Forms.Label
    Friend WithEvents Lbl_2 As System.Windows.Forms.Label
    Friend WithEvents Lbl_1a As System.Windows.Forms.Label
    Friend WithEvents Lbl_1 As System.Windows.Forms.Label
    Friend WithEvents cmdAllUnCheck_posi As System.Windows.Forms.Button
    Friend WithEvents CheckB_Abbreviated As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents COL_SEL As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents COL_SIGN As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_WORD As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_ORIGINAL_TEXT As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_POSITION As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents COL_OLDSIGN As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_OLDWORD As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents CheckB_posi As System.Windows.Forms.CheckBox
End Class

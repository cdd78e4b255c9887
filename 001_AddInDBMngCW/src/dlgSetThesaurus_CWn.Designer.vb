<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgSetThesaurus_CWn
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
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgSetThesaurus_CWn))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdDelThesaurus = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.dgvThesaurus = New System.Windows.Forms.DataGridView()
        Me.COL_THS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.dgvRef = New System.Windows.Forms.DataGridView()
        Me.COL_REF = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboMethod = New System.Windows.Forms.ComboBox()
        Me.cmdSearch = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtSearchKey = New System.Windows.Forms.TextBox()
        Me.cmdAddThesaurus = New System.Windows.Forms.Button()
        Me.cmdAddOtherWord = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.picArrowLeft = New System.Windows.Forms.PictureBox()
        Me.lblWord = New System.Windows.Forms.Label()
        Me.tip = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        CType(Me.dgvThesaurus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.dgvRef, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picArrowLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(7, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(66, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "対象語句："
        '
        'cmdDelThesaurus
        '
        Me.cmdDelThesaurus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDelThesaurus.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdDelThesaurus.Location = New System.Drawing.Point(102, 249)
        Me.cmdDelThesaurus.Name = "cmdDelThesaurus"
        Me.cmdDelThesaurus.Size = New System.Drawing.Size(108, 23)
        Me.cmdDelThesaurus.TabIndex = 3
        Me.cmdDelThesaurus.TabStop = False
        Me.cmdDelThesaurus.Text = "登録リストより削除"
        Me.cmdDelThesaurus.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.dgvThesaurus)
        Me.GroupBox1.Controls.Add(Me.cmdDelThesaurus)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 32)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(220, 280)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "登録されている類義語"
        '
        'dgvThesaurus
        '
        Me.dgvThesaurus.AllowDrop = True
        Me.dgvThesaurus.AllowUserToAddRows = False
        Me.dgvThesaurus.AllowUserToDeleteRows = False
        Me.dgvThesaurus.AllowUserToResizeRows = False
        Me.dgvThesaurus.BackgroundColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvThesaurus.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvThesaurus.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvThesaurus.ColumnHeadersVisible = False
        Me.dgvThesaurus.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_THS})
        Me.dgvThesaurus.Location = New System.Drawing.Point(11, 24)
        Me.dgvThesaurus.Name = "dgvThesaurus"
        Me.dgvThesaurus.RowHeadersVisible = False
        Me.dgvThesaurus.RowHeadersWidth = 20
        Me.dgvThesaurus.RowTemplate.Height = 21
        Me.dgvThesaurus.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvThesaurus.Size = New System.Drawing.Size(198, 225)
        Me.dgvThesaurus.TabIndex = 2
        Me.dgvThesaurus.TabStop = False
        '
        'COL_THS
        '
        Me.COL_THS.HeaderText = "登録内容"
        Me.COL_THS.Name = "COL_THS"
        Me.COL_THS.Width = 178
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.dgvRef)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.cboMethod)
        Me.GroupBox2.Controls.Add(Me.cmdSearch)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.txtSearchKey)
        Me.GroupBox2.Controls.Add(Me.cmdAddThesaurus)
        Me.GroupBox2.Location = New System.Drawing.Point(260, 32)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(220, 280)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "引用文献内の語句"
        '
        'dgvRef
        '
        Me.dgvRef.AllowUserToAddRows = False
        Me.dgvRef.AllowUserToDeleteRows = False
        Me.dgvRef.AllowUserToResizeRows = False
        Me.dgvRef.BackgroundColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvRef.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.dgvRef.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvRef.ColumnHeadersVisible = False
        Me.dgvRef.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_REF})
        Me.dgvRef.Location = New System.Drawing.Point(11, 76)
        Me.dgvRef.Name = "dgvRef"
        Me.dgvRef.RowHeadersVisible = False
        Me.dgvRef.RowHeadersWidth = 20
        Me.dgvRef.RowTemplate.Height = 21
        Me.dgvRef.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvRef.ShowCellToolTips = False
        Me.dgvRef.Size = New System.Drawing.Size(198, 173)
        Me.dgvRef.TabIndex = 8
        Me.dgvRef.TabStop = False
        '
        'COL_REF
        '
        Me.COL_REF.HeaderText = "検索結果"
        Me.COL_REF.Name = "COL_REF"
        Me.COL_REF.ReadOnly = True
        Me.COL_REF.Width = 178
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(8, 53)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 12)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "検索方法"
        '
        'cboMethod
        '
        Me.cboMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMethod.FormattingEnabled = True
        Me.cboMethod.Location = New System.Drawing.Point(63, 49)
        Me.cboMethod.Name = "cboMethod"
        Me.cboMethod.Size = New System.Drawing.Size(110, 21)
        Me.cboMethod.TabIndex = 6
        '
        'cmdSearch
        '
        Me.cmdSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSearch.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdSearch.Location = New System.Drawing.Point(173, 48)
        Me.cmdSearch.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdSearch.Name = "cmdSearch"
        Me.cmdSearch.Size = New System.Drawing.Size(37, 23)
        Me.cmdSearch.TabIndex = 7
        Me.cmdSearch.TabStop = False
        Me.cmdSearch.Text = "検索"
        Me.cmdSearch.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 29)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(49, 12)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "検索キー"
        '
        'txtSearchKey
        '
        Me.txtSearchKey.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtSearchKey.Location = New System.Drawing.Point(62, 25)
        Me.txtSearchKey.Name = "txtSearchKey"
        Me.txtSearchKey.Size = New System.Drawing.Size(147, 20)
        Me.txtSearchKey.TabIndex = 5
        '
        'cmdAddThesaurus
        '
        Me.cmdAddThesaurus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAddThesaurus.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdAddThesaurus.Location = New System.Drawing.Point(102, 249)
        Me.cmdAddThesaurus.Name = "cmdAddThesaurus"
        Me.cmdAddThesaurus.Size = New System.Drawing.Size(108, 23)
        Me.cmdAddThesaurus.TabIndex = 9
        Me.cmdAddThesaurus.Text = "登録リストに追加"
        Me.cmdAddThesaurus.UseVisualStyleBackColor = True
        '
        'cmdAddOtherWord
        '
        Me.cmdAddOtherWord.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdAddOtherWord.Location = New System.Drawing.Point(10, 314)
        Me.cmdAddOtherWord.Name = "cmdAddOtherWord"
        Me.cmdAddOtherWord.Size = New System.Drawing.Size(138, 23)
        Me.cmdAddOtherWord.TabIndex = 20
        Me.cmdAddOtherWord.Text = "その他の語句の追加..."
        Me.cmdAddOtherWord.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(328, 314)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(77, 23)
        Me.cmdOK.TabIndex = 31
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(405, 314)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(77, 23)
        Me.cmdCancel.TabIndex = 32
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'picArrowLeft
        '
        Me.picArrowLeft.Image = My.Resources.Resources.arrow_left
        Me.picArrowLeft.Location = New System.Drawing.Point(229, 143)
        Me.picArrowLeft.Name = "picArrowLeft"
        Me.picArrowLeft.Size = New System.Drawing.Size(31, 31)
        Me.picArrowLeft.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picArrowLeft.TabIndex = 13
        Me.picArrowLeft.TabStop = False
        '
        'lblWord
        '
        Me.lblWord.AutoSize = True
        Me.lblWord.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblWord.Location = New System.Drawing.Point(73, 6)
        Me.lblWord.Name = "lblWord"
        Me.lblWord.Size = New System.Drawing.Size(39, 15)
        Me.lblWord.TabIndex = 14
        Me.lblWord.Text = "語句"
        '
        'tip
        '
        Me.tip.ShowAlways = True
        '
        'dlgSetThesaurus
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(491, 347)
        Me.Controls.Add(Me.lblWord)
        Me.Controls.Add(Me.picArrowLeft)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdAddOtherWord)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgSetThesaurus"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "同義語設定・編集"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.dgvThesaurus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.dgvRef, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picArrowLeft, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdDelThesaurus As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdAddThesaurus As System.Windows.Forms.Button
    Friend WithEvents cmdAddOtherWord As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents picArrowLeft As System.Windows.Forms.PictureBox
    Friend WithEvents lblWord As System.Windows.Forms.Label
    Friend WithEvents tip As System.Windows.Forms.ToolTip
    Friend WithEvents cmdSearch As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtSearchKey As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cboMethod As System.Windows.Forms.ComboBox
    Friend WithEvents dgvRef As System.Windows.Forms.DataGridView
    Friend WithEvents dgvThesaurus As System.Windows.Forms.DataGridView
    Friend WithEvents COL_REF As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_THS As System.Windows.Forms.DataGridViewTextBoxColumn
End Class

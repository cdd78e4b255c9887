<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgSelectInsSignByName_CW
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.dgvWords = New System.Windows.Forms.DataGridView()
        Me.COL_SEL = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.COL_WORD = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_SIGN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_ORIGINAL_TEXT = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmdAllCheck = New System.Windows.Forms.Button()
        Me.cmdAllUnCheck = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        CType(Me.dgvWords, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvWords
        '
        Me.dgvWords.AllowUserToAddRows = False
        Me.dgvWords.AllowUserToDeleteRows = False
        Me.dgvWords.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvWords.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_SEL, Me.COL_WORD, Me.COL_SIGN, Me.COL_ORIGINAL_TEXT})
        Me.dgvWords.Location = New System.Drawing.Point(12, 41)
        Me.dgvWords.Name = "dgvWords"
        Me.dgvWords.RowHeadersVisible = False
        Me.dgvWords.Size = New System.Drawing.Size(360, 260)
        Me.dgvWords.TabIndex = 2
        '
        'COL_SEL
        '
        Me.COL_SEL.HeaderText = "对象"
        Me.COL_SEL.Name = "COL_SEL"
        Me.COL_SEL.Width = 50
        '
        'COL_WORD
        '
        Me.COL_WORD.HeaderText = "名称"
        Me.COL_WORD.Name = "COL_WORD"
        Me.COL_WORD.ReadOnly = True
        Me.COL_WORD.Width = 180
        '
        'COL_SIGN
        '
        Me.COL_SIGN.HeaderText = "附图标记"
        Me.COL_SIGN.Name = "COL_SIGN"
        Me.COL_SIGN.Width = 100
        '
        'COL_ORIGINAL_TEXT
        '
        Me.COL_ORIGINAL_TEXT.HeaderText = "原文"
        Me.COL_ORIGINAL_TEXT.Name = "COL_ORIGINAL_TEXT"
        Me.COL_ORIGINAL_TEXT.Visible = False
        '
        'cmdAllCheck
        '
        Me.cmdAllCheck.Location = New System.Drawing.Point(12, 12)
        Me.cmdAllCheck.Name = "cmdAllCheck"
        Me.cmdAllCheck.Size = New System.Drawing.Size(79, 23)
        Me.cmdAllCheck.TabIndex = 0
        Me.cmdAllCheck.Text = "全选"
        '
        'cmdAllUnCheck
        '
        Me.cmdAllUnCheck.Location = New System.Drawing.Point(97, 12)
        Me.cmdAllUnCheck.Name = "cmdAllUnCheck"
        Me.cmdAllUnCheck.Size = New System.Drawing.Size(79, 23)
        Me.cmdAllUnCheck.TabIndex = 1
        Me.cmdAllUnCheck.Text = "全部取消"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(206, 309)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(81, 23)
        Me.cmdOK.TabIndex = 3
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Location = New System.Drawing.Point(293, 309)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(79, 23)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "取消"
        '
        'dlgSelectInsSignByName_CW
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(384, 341)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdAllUnCheck)
        Me.Controls.Add(Me.cmdAllCheck)
        Me.Controls.Add(Me.dgvWords)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgSelectInsSignByName_CW"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "编辑附图标记"
        CType(Me.dgvWords, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgvWords As System.Windows.Forms.DataGridView
    Friend WithEvents COL_SEL As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents COL_WORD As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_SIGN As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_ORIGINAL_TEXT As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cmdAllCheck As System.Windows.Forms.Button
    Friend WithEvents cmdAllUnCheck As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class

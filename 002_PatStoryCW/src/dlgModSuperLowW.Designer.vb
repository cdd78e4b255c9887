<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgModSuperLowW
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim dgvLow_DefaultCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgModSuperLowW))
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.lblSuper = New System.Windows.Forms.Label()
        Me.txtSuper = New System.Windows.Forms.TextBox()
        Me.dgvLow = New System.Windows.Forms.DataGridView()
        Me.tip = New System.Windows.Forms.ToolTip(Me.components)
        Me.COL_LOW = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_NOTE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgvLow, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(491, 274)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(79, 23)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "取消"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(406, 274)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(79, 23)
        Me.cmdOK.TabIndex = 3
        Me.cmdOK.Text = "更新"
        '
        'lblSuper
        '
        Me.lblSuper.AutoSize = True
        Me.lblSuper.Location = New System.Drawing.Point(12, 12)
        Me.lblSuper.Name = "lblSuper"
        Me.lblSuper.Size = New System.Drawing.Size(53, 13)
        Me.lblSuper.TabIndex = 25
        Me.lblSuper.Text = "上位词："
        '
        'txtSuper
        '
        Me.txtSuper.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtSuper.Location = New System.Drawing.Point(68, 9)
        Me.txtSuper.MaxLength = 255
        Me.txtSuper.Name = "txtSuper"
        Me.txtSuper.Size = New System.Drawing.Size(250, 20)
        Me.txtSuper.TabIndex = 1
        '
        'dgvLow
        '
        Me.dgvLow.AllowUserToResizeRows = False
        Me.dgvLow.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        Me.dgvLow.BackgroundColor = System.Drawing.SystemColors.Control
        dgvLow_DefaultCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        dgvLow_DefaultCellStyle1.BackColor = System.Drawing.SystemColors.Control
        dgvLow_DefaultCellStyle1.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        dgvLow_DefaultCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        dgvLow_DefaultCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        dgvLow_DefaultCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        dgvLow_DefaultCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvLow.ColumnHeadersDefaultCellStyle = dgvLow_DefaultCellStyle1
        Me.dgvLow.ColumnHeadersHeight = 25
        Me.dgvLow.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvLow.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_LOW, Me.COL_NOTE})
        Me.dgvLow.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.dgvLow.Location = New System.Drawing.Point(15, 35)
        Me.dgvLow.Name = "dgvLow"
        Me.dgvLow.RowHeadersWidth = 30
        Me.dgvLow.RowTemplate.Height = 21
        Me.dgvLow.ShowCellToolTips = False
        Me.dgvLow.Size = New System.Drawing.Size(552, 236)
        Me.dgvLow.TabIndex = 2
        '
        'tip
        '
        Me.tip.ShowAlways = True
        '
        'COL_LOW
        '
        Me.COL_LOW.HeaderText = "下位词"
        Me.COL_LOW.MaxInputLength = 255
        Me.COL_LOW.Name = "COL_LOW"
        Me.COL_LOW.Width = 250
        '
        'COL_NOTE
        '
        Me.COL_NOTE.HeaderText = "备注"
        Me.COL_NOTE.MaxInputLength = 255
        Me.COL_NOTE.Name = "COL_NOTE"
        Me.COL_NOTE.Width = 250
        '
        'dlgModSuperLowW
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(580, 308)
        Me.Controls.Add(Me.dgvLow)
        Me.Controls.Add(Me.txtSuper)
        Me.Controls.Add(Me.lblSuper)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgModSuperLowW"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "上位／下位词{0}"
        CType(Me.dgvLow, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents lblSuper As System.Windows.Forms.Label
    Friend WithEvents txtSuper As System.Windows.Forms.TextBox
    Friend WithEvents dgvLow As System.Windows.Forms.DataGridView
    Friend WithEvents tip As System.Windows.Forms.ToolTip
    Friend WithEvents COL_LOW As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_NOTE As System.Windows.Forms.DataGridViewTextBoxColumn
End Class

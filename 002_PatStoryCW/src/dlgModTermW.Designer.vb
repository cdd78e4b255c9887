<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgModTermW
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
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgModTermW))
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.lblTerm = New System.Windows.Forms.Label()
        Me.txtTerm = New System.Windows.Forms.TextBox()
        Me.dgvLow = New System.Windows.Forms.DataGridView()
        Me.txtKana = New System.Windows.Forms.TextBox()
        Me.lblKana = New System.Windows.Forms.Label()
        Me.txtExample = New System.Windows.Forms.TextBox()
        Me.lblExample = New System.Windows.Forms.Label()
        Me.txtMean = New System.Windows.Forms.TextBox()
        Me.lblMean = New System.Windows.Forms.Label()
        Me.tip = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlMean = New System.Windows.Forms.Panel()
        Me.pnlExample = New System.Windows.Forms.Panel()
        Me.COL_LOW = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_NOTE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgvLow, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMean.SuspendLayout()
        Me.pnlExample.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(491, 344)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(79, 23)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "取消"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(406, 344)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(79, 23)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "更新"
        '
        'lblTerm
        '
        Me.lblTerm.AutoSize = True
        Me.lblTerm.Location = New System.Drawing.Point(12, 12)
        Me.lblTerm.Name = "lblTerm"
        Me.lblTerm.Size = New System.Drawing.Size(40, 13)
        Me.lblTerm.TabIndex = 25
        Me.lblTerm.Text = "用语："
        '
        'txtTerm
        '
        Me.txtTerm.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtTerm.Location = New System.Drawing.Point(54, 9)
        Me.txtTerm.MaxLength = 255
        Me.txtTerm.Name = "txtTerm"
        Me.txtTerm.Size = New System.Drawing.Size(225, 20)
        Me.txtTerm.TabIndex = 1
        '
        'dgvLow
        '
        Me.dgvLow.AllowUserToResizeRows = False
        Me.dgvLow.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        Me.dgvLow.BackgroundColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvLow.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvLow.ColumnHeadersHeight = 25
        Me.dgvLow.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvLow.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_LOW, Me.COL_NOTE})
        Me.dgvLow.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.dgvLow.Location = New System.Drawing.Point(15, 201)
        Me.dgvLow.Name = "dgvLow"
        Me.dgvLow.RowHeadersWidth = 30
        Me.dgvLow.RowTemplate.Height = 21
        Me.dgvLow.ShowCellToolTips = False
        Me.dgvLow.Size = New System.Drawing.Size(553, 136)
        Me.dgvLow.TabIndex = 5
        '
        'txtKana
        '
        Me.txtKana.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtKana.Location = New System.Drawing.Point(54, 34)
        Me.txtKana.MaxLength = 255
        Me.txtKana.Name = "txtKana"
        Me.txtKana.Size = New System.Drawing.Size(225, 20)
        Me.txtKana.TabIndex = 2
        '
        'lblKana
        '
        Me.lblKana.AutoSize = True
        Me.lblKana.Location = New System.Drawing.Point(12, 37)
        Me.lblKana.Name = "lblKana"
        Me.lblKana.Size = New System.Drawing.Size(27, 13)
        Me.lblKana.TabIndex = 27
        Me.lblKana.Text = "读："
        '
        'txtExample
        '
        Me.txtExample.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtExample.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtExample.Location = New System.Drawing.Point(0, 0)
        Me.txtExample.Multiline = True
        Me.txtExample.Name = "txtExample"
        Me.txtExample.Size = New System.Drawing.Size(514, 84)
        Me.txtExample.TabIndex = 0
        '
        'lblExample
        '
        Me.lblExample.AutoSize = True
        Me.lblExample.Location = New System.Drawing.Point(12, 113)
        Me.lblExample.Name = "lblExample"
        Me.lblExample.Size = New System.Drawing.Size(40, 13)
        Me.lblExample.TabIndex = 29
        Me.lblExample.Text = "例文："
        '
        'txtMean
        '
        Me.txtMean.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtMean.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtMean.Location = New System.Drawing.Point(0, 0)
        Me.txtMean.Multiline = True
        Me.txtMean.Name = "txtMean"
        Me.txtMean.Size = New System.Drawing.Size(514, 45)
        Me.txtMean.TabIndex = 0
        '
        'lblMean
        '
        Me.lblMean.AutoSize = True
        Me.lblMean.Location = New System.Drawing.Point(12, 62)
        Me.lblMean.Name = "lblMean"
        Me.lblMean.Size = New System.Drawing.Size(40, 13)
        Me.lblMean.TabIndex = 31
        Me.lblMean.Text = "意思："
        '
        'tip
        '
        Me.tip.ShowAlways = True
        '
        'pnlMean
        '
        Me.pnlMean.Controls.Add(Me.txtMean)
        Me.pnlMean.Location = New System.Drawing.Point(54, 59)
        Me.pnlMean.Name = "pnlMean"
        Me.pnlMean.Size = New System.Drawing.Size(514, 45)
        Me.pnlMean.TabIndex = 3
        '
        'pnlExample
        '
        Me.pnlExample.Controls.Add(Me.txtExample)
        Me.pnlExample.Location = New System.Drawing.Point(54, 110)
        Me.pnlExample.Name = "pnlExample"
        Me.pnlExample.Size = New System.Drawing.Size(514, 84)
        Me.pnlExample.TabIndex = 4
        '
        'COL_LOW
        '
        Me.COL_LOW.HeaderText = "下位概念"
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
        'dlgModTermW
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(580, 378)
        Me.Controls.Add(Me.pnlExample)
        Me.Controls.Add(Me.pnlMean)
        Me.Controls.Add(Me.lblMean)
        Me.Controls.Add(Me.lblExample)
        Me.Controls.Add(Me.txtKana)
        Me.Controls.Add(Me.lblKana)
        Me.Controls.Add(Me.dgvLow)
        Me.Controls.Add(Me.txtTerm)
        Me.Controls.Add(Me.lblTerm)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgModTermW"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "专利技术用语{0}"
        CType(Me.dgvLow, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMean.ResumeLayout(False)
        Me.pnlMean.PerformLayout()
        Me.pnlExample.ResumeLayout(False)
        Me.pnlExample.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents lblTerm As System.Windows.Forms.Label
    Friend WithEvents txtTerm As System.Windows.Forms.TextBox
    Friend WithEvents dgvLow As System.Windows.Forms.DataGridView
    Friend WithEvents txtKana As System.Windows.Forms.TextBox
    Friend WithEvents lblKana As System.Windows.Forms.Label
    Friend WithEvents txtExample As System.Windows.Forms.TextBox
    Friend WithEvents lblExample As System.Windows.Forms.Label
    Friend WithEvents txtMean As System.Windows.Forms.TextBox
    Friend WithEvents lblMean As System.Windows.Forms.Label
    Friend WithEvents tip As System.Windows.Forms.ToolTip
    Friend WithEvents pnlMean As System.Windows.Forms.Panel
    Friend WithEvents pnlExample As System.Windows.Forms.Panel
    Friend WithEvents COL_LOW As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_NOTE As System.Windows.Forms.DataGridViewTextBoxColumn
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgShowImportErr_CW
	Inherits System.Windows.Forms.Form

	'フォームがコンポーネントの一覧をクリーンアップするために disposeをオーバーライドします。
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
		Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgShowImportErr_CW))
		Me.cmdClose = New System.Windows.Forms.Button()
		Me.dgvErrMsg = New System.Windows.Forms.DataGridView()
		Me.ROW_NO = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.ITEM_NAME = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.ITEM_NAME_EXCEL = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.ERR_MSG = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.tip = New System.Windows.Forms.ToolTip(Me.components)
		CType(Me.dgvErrMsg, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'cmdClose
		'
		Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdClose.Location = New System.Drawing.Point(573, 365)
		Me.cmdClose.Name = "cmdClose"
		Me.cmdClose.Size = New System.Drawing.Size(102, 25)
		Me.cmdClose.TabIndex = 8
		Me.cmdClose.Text = "关闭"
		'
		'dgvErrMsg
		'
		Me.dgvErrMsg.AllowUserToAddRows = False
		Me.dgvErrMsg.AllowUserToDeleteRows = False
		Me.dgvErrMsg.AllowUserToResizeRows = False
		Me.dgvErrMsg.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.dgvErrMsg.BackgroundColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
		DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle1.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
		DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
		DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
		DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.dgvErrMsg.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
		Me.dgvErrMsg.ColumnHeadersHeight = 25
		Me.dgvErrMsg.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
		Me.dgvErrMsg.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ROW_NO, Me.ITEM_NAME, Me.ITEM_NAME_EXCEL, Me.ERR_MSG})
		DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
		DataGridViewCellStyle2.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Window
		DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
		Me.dgvErrMsg.DefaultCellStyle = DataGridViewCellStyle2
		Me.dgvErrMsg.Location = New System.Drawing.Point(10, 25)
		Me.dgvErrMsg.Name = "dgvErrMsg"
		Me.dgvErrMsg.ReadOnly = True
		Me.dgvErrMsg.RowHeadersVisible = False
		Me.dgvErrMsg.RowHeadersWidth = 20
		Me.dgvErrMsg.RowTemplate.Height = 21
		Me.dgvErrMsg.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
		Me.dgvErrMsg.ShowCellToolTips = False
		Me.dgvErrMsg.Size = New System.Drawing.Size(664, 338)
		Me.dgvErrMsg.TabIndex = 6
		Me.dgvErrMsg.TabStop = False
		'
		'ROW_NO
		'
		DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
		Me.ROW_NO.DefaultCellStyle = DataGridViewCellStyle4
		Me.ROW_NO.HeaderText = "行"
		Me.ROW_NO.Name = "ROW_NO"
		Me.ROW_NO.ReadOnly = True
		Me.ROW_NO.Width = 40
		'
		'ITEM_NAME
		'
		Me.ITEM_NAME.HeaderText = "项目名"
		Me.ITEM_NAME.Name = "ITEM_NAME"
		Me.ITEM_NAME.ReadOnly = True
		Me.ITEM_NAME.Width = 150
		'
		'ITEM_NAME_EXCEL
		'
		Me.ITEM_NAME_EXCEL.HeaderText = "Excel的项目名"
		Me.ITEM_NAME_EXCEL.Name = "ITEM_NAME_EXCEL"
		Me.ITEM_NAME_EXCEL.ReadOnly = True
		Me.ITEM_NAME_EXCEL.Width = 150
		'
		'ERR_MSG
		'
		Me.ERR_MSG.HeaderText = "错误内容"
		Me.ERR_MSG.Name = "ERR_MSG"
		Me.ERR_MSG.ReadOnly = True
		Me.ERR_MSG.Width = 300
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Label1.Location = New System.Drawing.Point(8, 5)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(263, 15)
		Me.Label1.TabIndex = 12
		Me.Label1.Text = "因有不能读入的数据而停止批量读入"
		'
		'tip
		'
		Me.tip.ShowAlways = True
		'
		'dlgShowImportErr_CW
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.CancelButton = Me.cmdClose
		Me.ClientSize = New System.Drawing.Size(683, 398)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.cmdClose)
		Me.Controls.Add(Me.dgvErrMsg)
		Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.HelpButton = True
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "dlgShowImportErr_CW"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "读入数据错误一览"
		CType(Me.dgvErrMsg, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents cmdClose As System.Windows.Forms.Button
	Friend WithEvents dgvErrMsg As System.Windows.Forms.DataGridView
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents tip As System.Windows.Forms.ToolTip
	Friend WithEvents ROW_NO As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents ITEM_NAME As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents ITEM_NAME_EXCEL As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents ERR_MSG As System.Windows.Forms.DataGridViewTextBoxColumn
End Class

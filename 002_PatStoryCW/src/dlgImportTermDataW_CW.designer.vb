<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgImportTermDataW_CW
    Inherits System.Windows.Forms.Form

    'フォームがデータをクリーンアップするために dispose をオーバーライドします。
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
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgImportTermDataW_CW))
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdOpenExcelFile = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblExcelFile = New System.Windows.Forms.Label()
        Me.dgvTerm = New System.Windows.Forms.DataGridView()
        Me.FIELD_NAME = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.REQUIRED_ITEM = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.MIN_VALUE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MAX_VALUE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TEXT_LENGTH = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.IS_DATE = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ITEM_NAME = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ITEM_NAME_EXCEL = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.lblSheet = New System.Windows.Forms.Label()
        Me.cboSheet = New System.Windows.Forms.ComboBox()
        Me.cmdImport = New System.Windows.Forms.Button()
        Me.cboType = New System.Windows.Forms.ComboBox()
        Me.lblType = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.tip = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.dgvTerm, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Location = New System.Drawing.Point(443, 298)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(102, 25)
        Me.cmdClose.TabIndex = 9
        Me.cmdClose.Text = "关闭"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cmdOpenExcelFile
        '
        Me.cmdOpenExcelFile.Location = New System.Drawing.Point(11, 7)
        Me.cmdOpenExcelFile.Name = "cmdOpenExcelFile"
        Me.cmdOpenExcelFile.Size = New System.Drawing.Size(132, 25)
        Me.cmdOpenExcelFile.TabIndex = 1
        Me.cmdOpenExcelFile.Text = "打开Excel文件"
        Me.cmdOpenExcelFile.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 39)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 13)
        Me.Label1.TabIndex = 22
        Me.Label1.Text = "文件名："
        '
        'lblExcelFile
        '
        Me.lblExcelFile.AutoSize = True
        Me.lblExcelFile.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblExcelFile.Location = New System.Drawing.Point(70, 40)
        Me.lblExcelFile.Name = "lblExcelFile"
        Me.lblExcelFile.Size = New System.Drawing.Size(53, 12)
        Me.lblExcelFile.TabIndex = 23
        Me.lblExcelFile.Text = "（文件名）"
        '
        'dgvTerm
        '
        Me.dgvTerm.AllowUserToAddRows = False
        Me.dgvTerm.AllowUserToDeleteRows = False
        Me.dgvTerm.AllowUserToResizeRows = False
        Me.dgvTerm.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvTerm.BackgroundColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvTerm.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvTerm.ColumnHeadersHeight = 25
        Me.dgvTerm.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvTerm.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FIELD_NAME, Me.REQUIRED_ITEM, Me.MIN_VALUE, Me.MAX_VALUE, Me.TEXT_LENGTH, Me.IS_DATE, Me.ITEM_NAME, Me.ITEM_NAME_EXCEL})
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvTerm.DefaultCellStyle = DataGridViewCellStyle3
        Me.dgvTerm.Location = New System.Drawing.Point(11, 46)
        Me.dgvTerm.Name = "dgvTerm"
        Me.dgvTerm.RowHeadersVisible = False
        Me.dgvTerm.RowHeadersWidth = 20
        Me.dgvTerm.RowTemplate.Height = 21
        Me.dgvTerm.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvTerm.ShowCellErrors = False
        Me.dgvTerm.ShowCellToolTips = False
        Me.dgvTerm.Size = New System.Drawing.Size(513, 161)
        Me.dgvTerm.TabIndex = 5
        '
        'FIELD_NAME
        '
        Me.FIELD_NAME.HeaderText = "操作面名"
        Me.FIELD_NAME.Name = "FIELD_NAME"
        Me.FIELD_NAME.ReadOnly = True
        Me.FIELD_NAME.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.FIELD_NAME.Visible = False
        '
        'REQUIRED_ITEM
        '
        Me.REQUIRED_ITEM.HeaderText = "必须"
        Me.REQUIRED_ITEM.Name = "REQUIRED_ITEM"
        Me.REQUIRED_ITEM.ReadOnly = True
        Me.REQUIRED_ITEM.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.REQUIRED_ITEM.Visible = False
        '
        'MIN_VALUE
        '
        Me.MIN_VALUE.HeaderText = "最小值"
        Me.MIN_VALUE.Name = "MIN_VALUE"
        Me.MIN_VALUE.ReadOnly = True
        Me.MIN_VALUE.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.MIN_VALUE.Visible = False
        '
        'MAX_VALUE
        '
        Me.MAX_VALUE.HeaderText = "最大值"
        Me.MAX_VALUE.Name = "MAX_VALUE"
        Me.MAX_VALUE.ReadOnly = True
        Me.MAX_VALUE.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.MAX_VALUE.Visible = False
        '
        'TEXT_LENGTH
        '
        Me.TEXT_LENGTH.HeaderText = "句子长"
        Me.TEXT_LENGTH.Name = "TEXT_LENGTH"
        Me.TEXT_LENGTH.ReadOnly = True
        Me.TEXT_LENGTH.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.TEXT_LENGTH.Visible = False
        '
        'IS_DATE
        '
        Me.IS_DATE.HeaderText = "日付"
        Me.IS_DATE.Name = "IS_DATE"
        Me.IS_DATE.ReadOnly = True
        Me.IS_DATE.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.IS_DATE.Visible = False
        '
        'ITEM_NAME
        '
        Me.ITEM_NAME.HeaderText = "项目名"
        Me.ITEM_NAME.Name = "ITEM_NAME"
        Me.ITEM_NAME.ReadOnly = True
        Me.ITEM_NAME.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ITEM_NAME.Width = 245
        '
        'ITEM_NAME_EXCEL
        '
        Me.ITEM_NAME_EXCEL.HeaderText = "Excel的项目名"
        Me.ITEM_NAME_EXCEL.Name = "ITEM_NAME_EXCEL"
        Me.ITEM_NAME_EXCEL.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ITEM_NAME_EXCEL.Width = 250
        '
        'lblSheet
        '
        Me.lblSheet.AutoSize = True
        Me.lblSheet.Location = New System.Drawing.Point(9, 61)
        Me.lblSheet.Name = "lblSheet"
        Me.lblSheet.Size = New System.Drawing.Size(122, 13)
        Me.lblSheet.TabIndex = 33
        Me.lblSheet.Text = "Excel文件的页面名："
        '
        'cboSheet
        '
        Me.cboSheet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSheet.FormattingEnabled = True
        Me.cboSheet.Location = New System.Drawing.Point(148, 58)
        Me.cboSheet.Name = "cboSheet"
        Me.cboSheet.Size = New System.Drawing.Size(396, 21)
        Me.cboSheet.TabIndex = 2
        '
        'cmdImport
        '
        Me.cmdImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdImport.Location = New System.Drawing.Point(336, 298)
        Me.cmdImport.Name = "cmdImport"
        Me.cmdImport.Size = New System.Drawing.Size(102, 25)
        Me.cmdImport.TabIndex = 8
        Me.cmdImport.Text = "数据的读取"
        Me.cmdImport.UseVisualStyleBackColor = True
        '
        'cboType
        '
        Me.cboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboType.FormattingEnabled = True
        Me.cboType.Location = New System.Drawing.Point(84, 19)
        Me.cboType.Name = "cboType"
        Me.cboType.Size = New System.Drawing.Size(152, 21)
        Me.cboType.TabIndex = 4
        '
        'lblType
        '
        Me.lblType.AutoSize = True
        Me.lblType.Location = New System.Drawing.Point(8, 23)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(66, 13)
        Me.lblType.TabIndex = 35
        Me.lblType.Text = "对应数据："
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.dgvTerm)
        Me.GroupBox1.Controls.Add(Me.cboType)
        Me.GroupBox1.Controls.Add(Me.lblType)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 84)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(534, 213)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "抽出项目"
        '
        'tip
        '
        Me.tip.ShowAlways = True
        '
        'dlgImportTermDataW_CW
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(554, 331)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdImport)
        Me.Controls.Add(Me.cboSheet)
        Me.Controls.Add(Me.lblSheet)
        Me.Controls.Add(Me.lblExcelFile)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdOpenExcelFile)
        Me.Controls.Add(Me.cmdClose)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgImportTermDataW_CW"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "一次性读取用语例文数据"
        CType(Me.dgvTerm, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdOpenExcelFile As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblExcelFile As System.Windows.Forms.Label
    Friend WithEvents dgvTerm As System.Windows.Forms.DataGridView
    Friend WithEvents lblSheet As System.Windows.Forms.Label
    Friend WithEvents cboSheet As System.Windows.Forms.ComboBox
    Friend WithEvents cmdImport As System.Windows.Forms.Button
    Friend WithEvents cboType As System.Windows.Forms.ComboBox
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents tip As System.Windows.Forms.ToolTip
    Friend WithEvents FIELD_NAME As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents REQUIRED_ITEM As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents MIN_VALUE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MAX_VALUE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TEXT_LENGTH As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents IS_DATE As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ITEM_NAME As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ITEM_NAME_EXCEL As System.Windows.Forms.DataGridViewComboBoxColumn
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrResetClaimNo_CW
    Inherits System.Windows.Forms.UserControl

    'UserControl は dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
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
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.cmdExec = New System.Windows.Forms.Button()
        Me.dgvClaimNo = New System.Windows.Forms.DataGridView()
        Me.COL_NO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_NEW_NO = New PatStoryCW.DataGridViewNumericUpDownColumn()
        Me.COL_MOD_DEPEND = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewNumericUpDownColumn1 = New PatStoryCW.DataGridViewNumericUpDownColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgvClaimNo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdExec
        '
        Me.cmdExec.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExec.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdExec.Location = New System.Drawing.Point(19, 480)
        Me.cmdExec.Name = "cmdExec"
        Me.cmdExec.Size = New System.Drawing.Size(157, 23)
        Me.cmdExec.TabIndex = 3
        Me.cmdExec.TabStop = False
        Me.cmdExec.Text = "重新分配权利要求序号"
        Me.cmdExec.UseVisualStyleBackColor = True
        '
        'dgvClaimNo
        '
        Me.dgvClaimNo.AllowUserToAddRows = False
        Me.dgvClaimNo.AllowUserToDeleteRows = False
        Me.dgvClaimNo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvClaimNo.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvClaimNo.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvClaimNo.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_NO, Me.COL_NEW_NO, Me.COL_MOD_DEPEND})
        Me.dgvClaimNo.Location = New System.Drawing.Point(1, 3)
        Me.dgvClaimNo.MultiSelect = False
        Me.dgvClaimNo.Name = "dgvClaimNo"
        Me.dgvClaimNo.RowHeadersVisible = False
        Me.dgvClaimNo.RowTemplate.Height = 21
        Me.dgvClaimNo.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvClaimNo.Size = New System.Drawing.Size(257, 475)
        Me.dgvClaimNo.TabIndex = 0
        '
        'COL_NO
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.COL_NO.DefaultCellStyle = DataGridViewCellStyle3
        Me.COL_NO.HeaderText = "当前序号"
        Me.COL_NO.Name = "COL_NO"
        Me.COL_NO.ReadOnly = True
        Me.COL_NO.Width = 86
        '
        'COL_NEW_NO
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.COL_NEW_NO.DefaultCellStyle = DataGridViewCellStyle4
        Me.COL_NEW_NO.HeaderText = "改后序号"
        Me.COL_NEW_NO.Name = "COL_NEW_NO"
        Me.COL_NEW_NO.Width = 80
        '
        'COL_MOD_DEPEND
        '
        Me.COL_MOD_DEPEND.HeaderText = "无引用项  变更"
        Me.COL_MOD_DEPEND.Name = "COL_MOD_DEPEND"
        Me.COL_MOD_DEPEND.Width = 80
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdClose.Location = New System.Drawing.Point(184, 480)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(75, 23)
        Me.cmdClose.TabIndex = 4
        Me.cmdClose.TabStop = False
        Me.cmdClose.Text = "关闭"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'DataGridViewTextBoxColumn1
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DataGridViewTextBoxColumn1.DefaultCellStyle = DataGridViewCellStyle5
        Me.DataGridViewTextBoxColumn1.HeaderText = "符号"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.DataGridViewTextBoxColumn1.Width = 70
        '
        'DataGridViewNumericUpDownColumn1
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DataGridViewNumericUpDownColumn1.DefaultCellStyle = DataGridViewCellStyle6
        Me.DataGridViewNumericUpDownColumn1.HeaderText = "変更後の請求項番"
        Me.DataGridViewNumericUpDownColumn1.Name = "DataGridViewNumericUpDownColumn1"
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "名称"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.DataGridViewTextBoxColumn2.Width = 200
        '
        'ctrResetClaimNo_CW
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdExec)
        Me.Controls.Add(Me.dgvClaimNo)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Name = "ctrResetClaimNo_CW"
        Me.Size = New System.Drawing.Size(259, 507)
        CType(Me.dgvClaimNo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgvClaimNo As System.Windows.Forms.DataGridView
    Friend WithEvents cmdExec As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewNumericUpDownColumn1 As PatStoryCW.DataGridViewNumericUpDownColumn
    Friend WithEvents COL_NO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_NEW_NO As PatStoryCW.DataGridViewNumericUpDownColumn
    Friend WithEvents COL_MOD_DEPEND As System.Windows.Forms.DataGridViewCheckBoxColumn

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrEditTheme_CW
    Inherits System.Windows.Forms.UserControl

    'UserControl は Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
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
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.dgvParts = New System.Windows.Forms.DataGridView()
        Me.COL_PART = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_TYPE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmn = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmiAddComponent = New PatStoryCW.PatStoryCommon.ExToolStripMenuItem()
        Me.cmiAddName = New PatStoryCW.PatStoryCommon.ExToolStripMenuItem()
        Me.cmiAddRefNoDesc = New PatStoryCW.PatStoryCommon.ExToolStripMenuItem()
        Me.cmiAddFixedPhrase = New PatStoryCW.PatStoryCommon.ExToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmiDeletePart = New PatStoryCW.PatStoryCommon.ExToolStripMenuItem()
        Me.cmdDown = New System.Windows.Forms.Button()
        Me.cmdUp = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgvParts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmn.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvParts
        '
        Me.dgvParts.AllowUserToAddRows = False
        Me.dgvParts.AllowUserToDeleteRows = False
        Me.dgvParts.AllowUserToResizeColumns = False
        Me.dgvParts.AllowUserToResizeRows = False
        Me.dgvParts.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        Me.dgvParts.BackgroundColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvParts.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.dgvParts.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvParts.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_PART, Me.COL_TYPE})
        Me.dgvParts.ContextMenuStrip = Me.cmn
        Me.dgvParts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvParts.Location = New System.Drawing.Point(0, 0)
        Me.dgvParts.MultiSelect = False
        Me.dgvParts.Name = "dgvParts"
        Me.dgvParts.RowHeadersVisible = False
        Me.dgvParts.RowTemplate.Height = 21
        Me.dgvParts.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvParts.Size = New System.Drawing.Size(234, 234)
        Me.dgvParts.TabIndex = 15
        Me.dgvParts.TabStop = False
        '
        'COL_PART
        '
        DataGridViewCellStyle5.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!)
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.COL_PART.DefaultCellStyle = DataGridViewCellStyle5
        Me.COL_PART.HeaderText = "内容"
        Me.COL_PART.Name = "COL_PART"
        Me.COL_PART.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.COL_PART.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_PART.Width = 200
        '
        'COL_TYPE
        '
        Me.COL_TYPE.HeaderText = "タイプ"
        Me.COL_TYPE.Name = "COL_TYPE"
        Me.COL_TYPE.Visible = False
        '
        'cmn
        '
        Me.cmn.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmiAddComponent, Me.cmiAddName, Me.cmiAddRefNoDesc, Me.cmiAddFixedPhrase, Me.ToolStripSeparator1, Me.cmiDeletePart})
        Me.cmn.Name = "cmsMenu"
        Me.cmn.Size = New System.Drawing.Size(207, 142)
        '
        'cmiAddComponent
        '
        Me.cmiAddComponent.Name = "cmiAddComponent"
        Me.cmiAddComponent.Size = New System.Drawing.Size(206, 22)
        Me.cmiAddComponent.Text = "插入权利要求的构成文字"
        Me.cmiAddComponent.Value = Nothing
        '
        'cmiAddName
        '
        Me.cmiAddName.Name = "cmiAddName"
        Me.cmiAddName.Size = New System.Drawing.Size(206, 22)
        Me.cmiAddName.Text = "插入发明名称"
        Me.cmiAddName.Value = Nothing
        '
        'cmiAddRefNoDesc
        '
        Me.cmiAddRefNoDesc.Name = "cmiAddRefNoDesc"
        Me.cmiAddRefNoDesc.Size = New System.Drawing.Size(206, 22)
        Me.cmiAddRefNoDesc.Text = "插入引用的权利要求"
        Me.cmiAddRefNoDesc.Value = Nothing
        '
        'cmiAddFixedPhrase
        '
        Me.cmiAddFixedPhrase.Name = "cmiAddFixedPhrase"
        Me.cmiAddFixedPhrase.Size = New System.Drawing.Size(206, 22)
        Me.cmiAddFixedPhrase.Text = "插入固定文字"
        Me.cmiAddFixedPhrase.Value = Nothing
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(203, 6)
        '
        'cmiDeletePart
        '
        Me.cmiDeletePart.Name = "cmiDeletePart"
        Me.cmiDeletePart.Size = New System.Drawing.Size(206, 22)
        Me.cmiDeletePart.Text = "删除行"
        Me.cmiDeletePart.Value = Nothing
        '
        'cmdDown
        '
        Me.cmdDown.Location = New System.Drawing.Point(2, 79)
        Me.cmdDown.Name = "cmdDown"
        Me.cmdDown.Size = New System.Drawing.Size(26, 26)
        Me.cmdDown.TabIndex = 17
        Me.cmdDown.Text = "↓"
        Me.cmdDown.UseVisualStyleBackColor = True
        '
        'cmdUp
        '
        Me.cmdUp.Location = New System.Drawing.Point(2, 6)
        Me.cmdUp.Name = "cmdUp"
        Me.cmdUp.Size = New System.Drawing.Size(26, 26)
        Me.cmdUp.TabIndex = 16
        Me.cmdUp.Text = "↑"
        Me.cmdUp.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.dgvParts)
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(234, 234)
        Me.Panel1.TabIndex = 18
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(4, 31)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(25, 49)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "行" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "移" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "动"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel2
        '
        Me.Panel2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Controls.Add(Me.cmdUp)
        Me.Panel2.Controls.Add(Me.cmdDown)
        Me.Panel2.Location = New System.Drawing.Point(238, 51)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(30, 109)
        Me.Panel2.TabIndex = 20
        '
        'DataGridViewTextBoxColumn1
        '
        DataGridViewCellStyle6.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!)
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn1.DefaultCellStyle = DataGridViewCellStyle6
        Me.DataGridViewTextBoxColumn1.HeaderText = "内容"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn1.Width = 250
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "タイプ"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.Visible = False
        '
        'ctrEditTheme_CW
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Name = "ctrEditTheme_CW"
        Me.Size = New System.Drawing.Size(271, 236)
        CType(Me.dgvParts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmn.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgvParts As System.Windows.Forms.DataGridView
    Friend WithEvents cmn As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmiAddName As PatStoryCW.PatStoryCommon.ExToolStripMenuItem
    Friend WithEvents cmiAddComponent As PatStoryCW.PatStoryCommon.ExToolStripMenuItem
    Friend WithEvents cmiAddRefNoDesc As PatStoryCW.PatStoryCommon.ExToolStripMenuItem
    Friend WithEvents cmiAddFixedPhrase As PatStoryCW.PatStoryCommon.ExToolStripMenuItem
    Friend WithEvents cmdDown As System.Windows.Forms.Button
    Friend WithEvents cmdUp As System.Windows.Forms.Button
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_PART As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_TYPE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmiDeletePart As PatStoryCW.PatStoryCommon.ExToolStripMenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel

End Class

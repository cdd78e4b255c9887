<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgSpecDataCW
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgSpecDataCW))
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdSet = New System.Windows.Forms.Button()
        Me.tip = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmn = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmiCopy = New PatStoryCW.PatStoryCommon.ExToolStripMenuItem()
        Me.cmiSelectAll = New PatStoryCW.PatStoryCommon.ExToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmiShowAllFigure = New PatStoryCW.PatStoryCommon.ExToolStripMenuItem()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.pnlRegion = New System.Windows.Forms.Panel()
        Me.rdoRegion_Selected = New System.Windows.Forms.RadioButton()
        Me.rdoRegion_All = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pnlSelect = New System.Windows.Forms.Panel()
        Me.pnlPasteTarget = New System.Windows.Forms.Panel()
        Me.cboPasteTarget = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.rdoSelect_Pos_Carret = New System.Windows.Forms.RadioButton()
        Me.rdoSelect_Pos_Last = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.edt = New PatStoryCW.WBEditor_CW()
        Me.chkRemoveSign = New System.Windows.Forms.CheckBox()
        Me.txtDmy = New System.Windows.Forms.TextBox()
        Me.cmn.SuspendLayout()
        Me.pnlRegion.SuspendLayout()
        Me.pnlSelect.SuspendLayout()
        Me.pnlPasteTarget.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Location = New System.Drawing.Point(561, 584)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(64, 23)
        Me.cmdClose.TabIndex = 21
        Me.cmdClose.Text = "关闭"
        '
        'cmdSet
        '
        Me.cmdSet.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdSet.Location = New System.Drawing.Point(447, 584)
        Me.cmdSet.Name = "cmdSet"
        Me.cmdSet.Size = New System.Drawing.Size(80, 23)
        Me.cmdSet.TabIndex = 20
        Me.cmdSet.Text = "反应到本文"
        '
        'tip
        '
        Me.tip.ShowAlways = True
        '
        'cmn
        '
        Me.cmn.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmiCopy, Me.cmiSelectAll, Me.ToolStripSeparator1, Me.cmiShowAllFigure})
        Me.cmn.Name = "cmsMenu"
        Me.cmn.Size = New System.Drawing.Size(180, 76)
        '
        'cmiCopy
        '
        Me.cmiCopy.Name = "cmiCopy"
        Me.cmiCopy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.cmiCopy.Size = New System.Drawing.Size(179, 22)
        Me.cmiCopy.Text = "复制(&C)"
        Me.cmiCopy.Value = Nothing
        '
        'cmiSelectAll
        '
        Me.cmiSelectAll.Name = "cmiSelectAll"
        Me.cmiSelectAll.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.cmiSelectAll.Size = New System.Drawing.Size(179, 22)
        Me.cmiSelectAll.Text = "全部选择(&A)"
        Me.cmiSelectAll.Value = Nothing
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(176, 6)
        '
        'cmiShowAllFigure
        '
        Me.cmiShowAllFigure.Name = "cmiShowAllFigure"
        Me.cmiShowAllFigure.Size = New System.Drawing.Size(179, 22)
        Me.cmiShowAllFigure.Text = "显示全部附图"
        Me.cmiShowAllFigure.Value = Nothing
        '
        'lblTitle
        '
        Me.lblTitle.BackColor = System.Drawing.Color.Blue
        Me.lblTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblTitle.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(0, 0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(632, 36)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "标题"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlRegion
        '
        Me.pnlRegion.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlRegion.Controls.Add(Me.rdoRegion_Selected)
        Me.pnlRegion.Controls.Add(Me.rdoRegion_All)
        Me.pnlRegion.Controls.Add(Me.Label1)
        Me.pnlRegion.Location = New System.Drawing.Point(3, 560)
        Me.pnlRegion.Name = "pnlRegion"
        Me.pnlRegion.Size = New System.Drawing.Size(283, 24)
        Me.pnlRegion.TabIndex = 2
        '
        'rdoRegion_Selected
        '
        Me.rdoRegion_Selected.AutoSize = True
        Me.rdoRegion_Selected.Checked = True
        Me.rdoRegion_Selected.Location = New System.Drawing.Point(165, 4)
        Me.rdoRegion_Selected.Name = "rdoRegion_Selected"
        Me.rdoRegion_Selected.Size = New System.Drawing.Size(90, 17)
        Me.rdoRegion_Selected.TabIndex = 5
        Me.rdoRegion_Selected.TabStop = True
        Me.rdoRegion_Selected.Text = "选择的文本"
        Me.rdoRegion_Selected.UseVisualStyleBackColor = True
        '
        'rdoRegion_All
        '
        Me.rdoRegion_All.AutoSize = True
        Me.rdoRegion_All.Location = New System.Drawing.Point(70, 4)
        Me.rdoRegion_All.Name = "rdoRegion_All"
        Me.rdoRegion_All.Size = New System.Drawing.Size(77, 17)
        Me.rdoRegion_All.TabIndex = 4
        Me.rdoRegion_All.Text = "全部文本"
        Me.rdoRegion_All.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(66, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "对象范围："
        '
        'pnlSelect
        '
        Me.pnlSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlSelect.Controls.Add(Me.pnlPasteTarget)
        Me.pnlSelect.Controls.Add(Me.rdoSelect_Pos_Carret)
        Me.pnlSelect.Controls.Add(Me.rdoSelect_Pos_Last)
        Me.pnlSelect.Controls.Add(Me.Label2)
        Me.pnlSelect.Location = New System.Drawing.Point(3, 584)
        Me.pnlSelect.Name = "pnlSelect"
        Me.pnlSelect.Size = New System.Drawing.Size(444, 24)
        Me.pnlSelect.TabIndex = 4
        '
        'pnlPasteTarget
        '
        Me.pnlPasteTarget.Controls.Add(Me.cboPasteTarget)
        Me.pnlPasteTarget.Controls.Add(Me.Label3)
        Me.pnlPasteTarget.Location = New System.Drawing.Point(156, 1)
        Me.pnlPasteTarget.Name = "pnlPasteTarget"
        Me.pnlPasteTarget.Size = New System.Drawing.Size(151, 24)
        Me.pnlPasteTarget.TabIndex = 61
        '
        'cboPasteTarget
        '
        Me.cboPasteTarget.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPasteTarget.FormattingEnabled = True
        Me.cboPasteTarget.Location = New System.Drawing.Point(45, 2)
        Me.cboPasteTarget.Name = "cboPasteTarget"
        Me.cboPasteTarget.Size = New System.Drawing.Size(94, 21)
        Me.cboPasteTarget.TabIndex = 58
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(4, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(40, 13)
        Me.Label3.TabIndex = 59
        Me.Label3.Text = "对象："
        '
        'rdoSelect_Pos_Carret
        '
        Me.rdoSelect_Pos_Carret.AutoSize = True
        Me.rdoSelect_Pos_Carret.Location = New System.Drawing.Point(313, 4)
        Me.rdoSelect_Pos_Carret.Name = "rdoSelect_Pos_Carret"
        Me.rdoSelect_Pos_Carret.Size = New System.Drawing.Size(116, 17)
        Me.rdoSelect_Pos_Carret.TabIndex = 14
        Me.rdoSelect_Pos_Carret.Text = "插入到光标位置"
        Me.rdoSelect_Pos_Carret.UseVisualStyleBackColor = True
        '
        'rdoSelect_Pos_Last
        '
        Me.rdoSelect_Pos_Last.AutoSize = True
        Me.rdoSelect_Pos_Last.Checked = True
        Me.rdoSelect_Pos_Last.Location = New System.Drawing.Point(70, 4)
        Me.rdoSelect_Pos_Last.Name = "rdoSelect_Pos_Last"
        Me.rdoSelect_Pos_Last.Size = New System.Drawing.Size(90, 17)
        Me.rdoSelect_Pos_Last.TabIndex = 13
        Me.rdoSelect_Pos_Last.TabStop = True
        Me.rdoSelect_Pos_Last.Text = "追加到末尾"
        Me.rdoSelect_Pos_Last.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(4, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(66, 13)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "反应方法："
        '
        'edt
        '
        Me.edt.AllowHilightAboveKeyWord = False
        Me.edt.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.edt.ContextMenuStrip = Me.cmn
        Me.edt.HilightAboveKeyWord = False
        Me.edt.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.edt.IsWorkEditor = False
        Me.edt.Location = New System.Drawing.Point(5, 39)
        Me.edt.Name = "edt"
        Me.edt.NeedLoadBody = True
        Me.edt.ReadOnly = True
        Me.edt.Size = New System.Drawing.Size(621, 519)
        Me.edt.TabIndex = 22
        '
        'chkRemoveSign
        '
        Me.chkRemoveSign.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkRemoveSign.AutoSize = True
        Me.chkRemoveSign.Checked = True
        Me.chkRemoveSign.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRemoveSign.Location = New System.Drawing.Point(315, 565)
        Me.chkRemoveSign.Name = "chkRemoveSign"
        Me.chkRemoveSign.Size = New System.Drawing.Size(221, 17)
        Me.chkRemoveSign.TabIndex = 3
        Me.chkRemoveSign.Text = "粘贴除附图标记等文字以外的文本"
        Me.chkRemoveSign.UseVisualStyleBackColor = True
        '
        'txtDmy
        '
        Me.txtDmy.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtDmy.Location = New System.Drawing.Point(304, 296)
        Me.txtDmy.Name = "txtDmy"
        Me.txtDmy.Size = New System.Drawing.Size(25, 20)
        Me.txtDmy.TabIndex = 25
        '
        'dlgSpecDataCW
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(632, 613)
        Me.Controls.Add(Me.chkRemoveSign)
        Me.Controls.Add(Me.pnlSelect)
        Me.Controls.Add(Me.edt)
        Me.Controls.Add(Me.pnlRegion)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.cmdSet)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.txtDmy)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "dlgSpecDataCW"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "用语例文检索"
        Me.cmn.ResumeLayout(False)
        Me.pnlRegion.ResumeLayout(False)
        Me.pnlRegion.PerformLayout()
        Me.pnlSelect.ResumeLayout(False)
        Me.pnlSelect.PerformLayout()
        Me.pnlPasteTarget.ResumeLayout(False)
        Me.pnlPasteTarget.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdSet As System.Windows.Forms.Button
    Friend WithEvents tip As System.Windows.Forms.ToolTip
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents cmn As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmiCopy As PatStoryCommon.ExToolStripMenuItem
    Friend WithEvents cmiSelectAll As PatStoryCommon.ExToolStripMenuItem
    Friend WithEvents pnlRegion As System.Windows.Forms.Panel
    Friend WithEvents rdoRegion_Selected As System.Windows.Forms.RadioButton
    Friend WithEvents rdoRegion_All As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents edt As PatStoryCW.WBEditor_CW
    Friend WithEvents pnlSelect As System.Windows.Forms.Panel
    Friend WithEvents pnlPasteTarget As System.Windows.Forms.Panel
    Friend WithEvents cboPasteTarget As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents rdoSelect_Pos_Carret As System.Windows.Forms.RadioButton
    Friend WithEvents rdoSelect_Pos_Last As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmiShowAllFigure As PatStoryCommon.ExToolStripMenuItem
    Friend WithEvents chkRemoveSign As System.Windows.Forms.CheckBox
    Friend WithEvents txtDmy As System.Windows.Forms.TextBox
End Class

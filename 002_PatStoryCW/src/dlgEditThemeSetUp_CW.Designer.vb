<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgEditThemeSetUp_CW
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgEditThemeSetUp_CW))
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdSelectXML = New System.Windows.Forms.Button()
        Me.cmdDelTheme = New System.Windows.Forms.Button()
        Me.cmdAddTheme = New System.Windows.Forms.Button()
        Me.lbxTheme = New System.Windows.Forms.ListBox()
        Me.gbpTheme = New System.Windows.Forms.GroupBox()
        Me.txtTheme = New System.Windows.Forms.TextBox()
        Me.pnlTheme = New System.Windows.Forms.Panel()
        Me.gpxRefClaim = New System.Windows.Forms.GroupBox()
        Me.tabIRefClaim = New System.Windows.Forms.TabControl()
        Me.tpgSummary = New System.Windows.Forms.TabPage()
        Me.ctrSummary = New PatStoryCW.ctrEditTheme_CW()
        Me.tpgField = New System.Windows.Forms.TabPage()
        Me.ctrField = New PatStoryCW.ctrEditTheme_CW()
        Me.tpgBackground = New System.Windows.Forms.TabPage()
        Me.ctrBackground = New PatStoryCW.ctrEditTheme_CW()
        Me.tpgOutline = New System.Windows.Forms.TabPage()
        Me.pnlOutline_Dep = New System.Windows.Forms.Panel()
        Me.ctrOutline_Dep = New PatStoryCW.ctrEditTheme_CW()
        Me.pnlOutline_Indep = New System.Windows.Forms.Panel()
        Me.ctrOutline_Indep = New PatStoryCW.ctrEditTheme_CW()
        Me.lblOutline_Indep = New System.Windows.Forms.Label()
        Me.chkNeedDepend_Outline = New System.Windows.Forms.CheckBox()
        Me.tpgForm = New System.Windows.Forms.TabPage()
        Me.pnlForm_Dep = New System.Windows.Forms.Panel()
        Me.ctrForm_Dep = New PatStoryCW.ctrEditTheme_CW()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pnlForm_Indep = New System.Windows.Forms.Panel()
        Me.ctrForm_Indep = New PatStoryCW.ctrEditTheme_CW()
        Me.lblTheme = New System.Windows.Forms.Label()
        Me.cmdSaveAs = New System.Windows.Forms.Button()
        Me.gbpTheme.SuspendLayout()
        Me.pnlTheme.SuspendLayout()
        Me.gpxRefClaim.SuspendLayout()
        Me.tabIRefClaim.SuspendLayout()
        Me.tpgSummary.SuspendLayout()
        Me.tpgField.SuspendLayout()
        Me.tpgBackground.SuspendLayout()
        Me.tpgOutline.SuspendLayout()
        Me.pnlOutline_Dep.SuspendLayout()
        Me.pnlOutline_Indep.SuspendLayout()
        Me.tpgForm.SuspendLayout()
        Me.pnlForm_Dep.SuspendLayout()
        Me.pnlForm_Indep.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Location = New System.Drawing.Point(538, 496)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(79, 23)
        Me.cmdClose.TabIndex = 32
        Me.cmdClose.Text = "关闭"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(422, 496)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(110, 23)
        Me.cmdOK.TabIndex = 31
        Me.cmdOK.Text = "覆盖方式保存"
        '
        'cmdSelectXML
        '
        Me.cmdSelectXML.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdSelectXML.Location = New System.Drawing.Point(12, 495)
        Me.cmdSelectXML.Name = "cmdSelectXML"
        Me.cmdSelectXML.Size = New System.Drawing.Size(124, 23)
        Me.cmdSelectXML.TabIndex = 20
        Me.cmdSelectXML.Text = "选择DB文件"
        Me.cmdSelectXML.UseVisualStyleBackColor = True
        '
        'cmdDelTheme
        '
        Me.cmdDelTheme.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdDelTheme.Location = New System.Drawing.Point(69, 454)
        Me.cmdDelTheme.Name = "cmdDelTheme"
        Me.cmdDelTheme.Size = New System.Drawing.Size(56, 23)
        Me.cmdDelTheme.TabIndex = 2
        Me.cmdDelTheme.Text = "删除"
        Me.cmdDelTheme.UseVisualStyleBackColor = True
        '
        'cmdAddTheme
        '
        Me.cmdAddTheme.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdAddTheme.Location = New System.Drawing.Point(9, 454)
        Me.cmdAddTheme.Name = "cmdAddTheme"
        Me.cmdAddTheme.Size = New System.Drawing.Size(56, 23)
        Me.cmdAddTheme.TabIndex = 1
        Me.cmdAddTheme.Text = "追加"
        Me.cmdAddTheme.UseVisualStyleBackColor = True
        '
        'lbxTheme
        '
        Me.lbxTheme.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbxTheme.FormattingEnabled = True
        Me.lbxTheme.Location = New System.Drawing.Point(9, 19)
        Me.lbxTheme.Name = "lbxTheme"
        Me.lbxTheme.Size = New System.Drawing.Size(177, 433)
        Me.lbxTheme.TabIndex = 0
        '
        'gbpTheme
        '
        Me.gbpTheme.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.gbpTheme.Controls.Add(Me.lbxTheme)
        Me.gbpTheme.Controls.Add(Me.cmdAddTheme)
        Me.gbpTheme.Controls.Add(Me.cmdDelTheme)
        Me.gbpTheme.Location = New System.Drawing.Point(12, 10)
        Me.gbpTheme.Name = "gbpTheme"
        Me.gbpTheme.Size = New System.Drawing.Size(194, 481)
        Me.gbpTheme.TabIndex = 0
        Me.gbpTheme.TabStop = False
        Me.gbpTheme.Text = "主题"
        '
        'txtTheme
        '
        Me.txtTheme.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtTheme.Location = New System.Drawing.Point(79, 13)
        Me.txtTheme.MaxLength = 12
        Me.txtTheme.Name = "txtTheme"
        Me.txtTheme.Size = New System.Drawing.Size(161, 20)
        Me.txtTheme.TabIndex = 1
        '
        'pnlTheme
        '
        Me.pnlTheme.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlTheme.Controls.Add(Me.gpxRefClaim)
        Me.pnlTheme.Controls.Add(Me.lblTheme)
        Me.pnlTheme.Controls.Add(Me.txtTheme)
        Me.pnlTheme.Location = New System.Drawing.Point(212, 16)
        Me.pnlTheme.Name = "pnlTheme"
        Me.pnlTheme.Size = New System.Drawing.Size(406, 475)
        Me.pnlTheme.TabIndex = 10
        '
        'gpxRefClaim
        '
        Me.gpxRefClaim.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gpxRefClaim.Controls.Add(Me.tabIRefClaim)
        Me.gpxRefClaim.Location = New System.Drawing.Point(14, 39)
        Me.gpxRefClaim.Name = "gpxRefClaim"
        Me.gpxRefClaim.Size = New System.Drawing.Size(385, 436)
        Me.gpxRefClaim.TabIndex = 3
        Me.gpxRefClaim.TabStop = False
        Me.gpxRefClaim.Text = "引用权利要求的记载内容"
        '
        'tabIRefClaim
        '
        Me.tabIRefClaim.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabIRefClaim.Controls.Add(Me.tpgSummary)
        Me.tabIRefClaim.Controls.Add(Me.tpgField)
        Me.tabIRefClaim.Controls.Add(Me.tpgBackground)
        Me.tabIRefClaim.Controls.Add(Me.tpgOutline)
        Me.tabIRefClaim.Controls.Add(Me.tpgForm)
        Me.tabIRefClaim.Location = New System.Drawing.Point(6, 19)
        Me.tabIRefClaim.Name = "tabIRefClaim"
        Me.tabIRefClaim.SelectedIndex = 0
        Me.tabIRefClaim.Size = New System.Drawing.Size(373, 411)
        Me.tabIRefClaim.TabIndex = 2
        '
        'tpgSummary
        '
        Me.tpgSummary.Controls.Add(Me.ctrSummary)
        Me.tpgSummary.Location = New System.Drawing.Point(4, 23)
        Me.tpgSummary.Name = "tpgSummary"
        Me.tpgSummary.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgSummary.Size = New System.Drawing.Size(365, 384)
        Me.tpgSummary.TabIndex = 2
        Me.tpgSummary.Text = "摘 要"
        '
        'ctrSummary
        '
        Me.ctrSummary.AutoSize = True
        Me.ctrSummary.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctrSummary.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ctrSummary.Location = New System.Drawing.Point(3, 3)
        Me.ctrSummary.Margin = New System.Windows.Forms.Padding(0)
        Me.ctrSummary.Name = "ctrSummary"
        Me.ctrSummary.Size = New System.Drawing.Size(359, 378)
        Me.ctrSummary.TabIndex = 2
        '
        'tpgField
        '
        Me.tpgField.Controls.Add(Me.ctrField)
        Me.tpgField.Location = New System.Drawing.Point(4, 23)
        Me.tpgField.Name = "tpgField"
        Me.tpgField.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgField.Size = New System.Drawing.Size(365, 384)
        Me.tpgField.TabIndex = 4
        Me.tpgField.Text = "技术领域"
        '
        'ctrField
        '
        Me.ctrField.AutoSize = True
        Me.ctrField.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctrField.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ctrField.Location = New System.Drawing.Point(3, 3)
        Me.ctrField.Margin = New System.Windows.Forms.Padding(0)
        Me.ctrField.Name = "ctrField"
        Me.ctrField.Size = New System.Drawing.Size(359, 378)
        Me.ctrField.TabIndex = 3
        '
        'tpgBackground
        '
        Me.tpgBackground.BackColor = System.Drawing.SystemColors.Control
        Me.tpgBackground.Controls.Add(Me.ctrBackground)
        Me.tpgBackground.Location = New System.Drawing.Point(4, 23)
        Me.tpgBackground.Name = "tpgBackground"
        Me.tpgBackground.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgBackground.Size = New System.Drawing.Size(365, 384)
        Me.tpgBackground.TabIndex = 5
        Me.tpgBackground.Text = "背景技术"
        '
        'ctrBackground
        '
        Me.ctrBackground.AutoSize = True
        Me.ctrBackground.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctrBackground.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ctrBackground.Location = New System.Drawing.Point(3, 3)
        Me.ctrBackground.Margin = New System.Windows.Forms.Padding(0)
        Me.ctrBackground.Name = "ctrBackground"
        Me.ctrBackground.Size = New System.Drawing.Size(359, 378)
        Me.ctrBackground.TabIndex = 3
        '
        'tpgOutline
        '
        Me.tpgOutline.BackColor = System.Drawing.SystemColors.Control
        Me.tpgOutline.Controls.Add(Me.pnlOutline_Dep)
        Me.tpgOutline.Controls.Add(Me.pnlOutline_Indep)
        Me.tpgOutline.Controls.Add(Me.lblOutline_Indep)
        Me.tpgOutline.Controls.Add(Me.chkNeedDepend_Outline)
        Me.tpgOutline.Location = New System.Drawing.Point(4, 23)
        Me.tpgOutline.Name = "tpgOutline"
        Me.tpgOutline.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgOutline.Size = New System.Drawing.Size(365, 384)
        Me.tpgOutline.TabIndex = 3
        Me.tpgOutline.Text = "发明内容"
        '
        'pnlOutline_Dep
        '
        Me.pnlOutline_Dep.Controls.Add(Me.ctrOutline_Dep)
        Me.pnlOutline_Dep.Location = New System.Drawing.Point(11, 214)
        Me.pnlOutline_Dep.Name = "pnlOutline_Dep"
        Me.pnlOutline_Dep.Size = New System.Drawing.Size(351, 165)
        Me.pnlOutline_Dep.TabIndex = 14
        '
        'ctrOutline_Dep
        '
        Me.ctrOutline_Dep.AutoSize = True
        Me.ctrOutline_Dep.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctrOutline_Dep.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ctrOutline_Dep.Location = New System.Drawing.Point(0, 0)
        Me.ctrOutline_Dep.Margin = New System.Windows.Forms.Padding(0)
        Me.ctrOutline_Dep.Name = "ctrOutline_Dep"
        Me.ctrOutline_Dep.Size = New System.Drawing.Size(351, 165)
        Me.ctrOutline_Dep.TabIndex = 6
        '
        'pnlOutline_Indep
        '
        Me.pnlOutline_Indep.Controls.Add(Me.ctrOutline_Indep)
        Me.pnlOutline_Indep.Location = New System.Drawing.Point(11, 22)
        Me.pnlOutline_Indep.Name = "pnlOutline_Indep"
        Me.pnlOutline_Indep.Size = New System.Drawing.Size(351, 165)
        Me.pnlOutline_Indep.TabIndex = 13
        '
        'ctrOutline_Indep
        '
        Me.ctrOutline_Indep.AutoSize = True
        Me.ctrOutline_Indep.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctrOutline_Indep.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ctrOutline_Indep.Location = New System.Drawing.Point(0, 0)
        Me.ctrOutline_Indep.Margin = New System.Windows.Forms.Padding(0)
        Me.ctrOutline_Indep.Name = "ctrOutline_Indep"
        Me.ctrOutline_Indep.Size = New System.Drawing.Size(351, 165)
        Me.ctrOutline_Indep.TabIndex = 5
        '
        'lblOutline_Indep
        '
        Me.lblOutline_Indep.AutoSize = True
        Me.lblOutline_Indep.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblOutline_Indep.Location = New System.Drawing.Point(11, 8)
        Me.lblOutline_Indep.Name = "lblOutline_Indep"
        Me.lblOutline_Indep.Size = New System.Drawing.Size(124, 13)
        Me.lblOutline_Indep.TabIndex = 9
        Me.lblOutline_Indep.Text = "独立权利要求的内容"
        '
        'chkNeedDepend_Outline
        '
        Me.chkNeedDepend_Outline.AutoSize = True
        Me.chkNeedDepend_Outline.Location = New System.Drawing.Point(14, 197)
        Me.chkNeedDepend_Outline.Name = "chkNeedDepend_Outline"
        Me.chkNeedDepend_Outline.Size = New System.Drawing.Size(182, 17)
        Me.chkNeedDepend_Outline.TabIndex = 10
        Me.chkNeedDepend_Outline.Text = "也引用从属权利要求的内容"
        Me.chkNeedDepend_Outline.UseVisualStyleBackColor = True
        '
        'tpgForm
        '
        Me.tpgForm.Controls.Add(Me.pnlForm_Dep)
        Me.tpgForm.Controls.Add(Me.Label2)
        Me.tpgForm.Controls.Add(Me.Label1)
        Me.tpgForm.Controls.Add(Me.pnlForm_Indep)
        Me.tpgForm.Location = New System.Drawing.Point(4, 23)
        Me.tpgForm.Name = "tpgForm"
        Me.tpgForm.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgForm.Size = New System.Drawing.Size(365, 384)
        Me.tpgForm.TabIndex = 1
        Me.tpgForm.Text = "具体实施方式"
        '
        'pnlForm_Dep
        '
        Me.pnlForm_Dep.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlForm_Dep.Controls.Add(Me.ctrForm_Dep)
        Me.pnlForm_Dep.Location = New System.Drawing.Point(11, 214)
        Me.pnlForm_Dep.Name = "pnlForm_Dep"
        Me.pnlForm_Dep.Size = New System.Drawing.Size(351, 165)
        Me.pnlForm_Dep.TabIndex = 10
        '
        'ctrForm_Dep
        '
        Me.ctrForm_Dep.AutoSize = True
        Me.ctrForm_Dep.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctrForm_Dep.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ctrForm_Dep.Location = New System.Drawing.Point(0, 0)
        Me.ctrForm_Dep.Margin = New System.Windows.Forms.Padding(0)
        Me.ctrForm_Dep.Name = "ctrForm_Dep"
        Me.ctrForm_Dep.Size = New System.Drawing.Size(351, 165)
        Me.ctrForm_Dep.TabIndex = 8
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 198)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(59, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "其他内容"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(109, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "权利要求1 的内容"
        '
        'pnlForm_Indep
        '
        Me.pnlForm_Indep.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlForm_Indep.Controls.Add(Me.ctrForm_Indep)
        Me.pnlForm_Indep.Location = New System.Drawing.Point(11, 22)
        Me.pnlForm_Indep.Name = "pnlForm_Indep"
        Me.pnlForm_Indep.Size = New System.Drawing.Size(351, 165)
        Me.pnlForm_Indep.TabIndex = 5
        '
        'ctrForm_Indep
        '
        Me.ctrForm_Indep.AutoSize = True
        Me.ctrForm_Indep.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctrForm_Indep.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ctrForm_Indep.Location = New System.Drawing.Point(0, 0)
        Me.ctrForm_Indep.Margin = New System.Windows.Forms.Padding(0)
        Me.ctrForm_Indep.Name = "ctrForm_Indep"
        Me.ctrForm_Indep.Size = New System.Drawing.Size(351, 165)
        Me.ctrForm_Indep.TabIndex = 7
        '
        'lblTheme
        '
        Me.lblTheme.AutoSize = True
        Me.lblTheme.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTheme.Location = New System.Drawing.Point(11, 16)
        Me.lblTheme.Name = "lblTheme"
        Me.lblTheme.Size = New System.Drawing.Size(66, 13)
        Me.lblTheme.TabIndex = 0
        Me.lblTheme.Text = "主题名称："
        '
        'cmdSaveAs
        '
        Me.cmdSaveAs.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSaveAs.Location = New System.Drawing.Point(324, 496)
        Me.cmdSaveAs.Name = "cmdSaveAs"
        Me.cmdSaveAs.Size = New System.Drawing.Size(92, 23)
        Me.cmdSaveAs.TabIndex = 30
        Me.cmdSaveAs.Text = "另存为"
        '
        'dlgEditThemeSetUp_CW
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(630, 529)
        Me.Controls.Add(Me.cmdSaveAs)
        Me.Controls.Add(Me.pnlTheme)
        Me.Controls.Add(Me.gbpTheme)
        Me.Controls.Add(Me.cmdSelectXML)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdOK)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgEditThemeSetUp_CW"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "文档编辑设置"
        Me.gbpTheme.ResumeLayout(False)
        Me.pnlTheme.ResumeLayout(False)
        Me.pnlTheme.PerformLayout()
        Me.gpxRefClaim.ResumeLayout(False)
        Me.tabIRefClaim.ResumeLayout(False)
        Me.tpgSummary.ResumeLayout(False)
        Me.tpgSummary.PerformLayout()
        Me.tpgField.ResumeLayout(False)
        Me.tpgField.PerformLayout()
        Me.tpgBackground.ResumeLayout(False)
        Me.tpgBackground.PerformLayout()
        Me.tpgOutline.ResumeLayout(False)
        Me.tpgOutline.PerformLayout()
        Me.pnlOutline_Dep.ResumeLayout(False)
        Me.pnlOutline_Dep.PerformLayout()
        Me.pnlOutline_Indep.ResumeLayout(False)
        Me.pnlOutline_Indep.PerformLayout()
        Me.tpgForm.ResumeLayout(False)
        Me.tpgForm.PerformLayout()
        Me.pnlForm_Dep.ResumeLayout(False)
        Me.pnlForm_Dep.PerformLayout()
        Me.pnlForm_Indep.ResumeLayout(False)
        Me.pnlForm_Indep.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdSelectXML As System.Windows.Forms.Button
    Friend WithEvents cmdDelTheme As System.Windows.Forms.Button
    Friend WithEvents cmdAddTheme As System.Windows.Forms.Button
    Friend WithEvents lbxTheme As System.Windows.Forms.ListBox
    Friend WithEvents gbpTheme As System.Windows.Forms.GroupBox
    Friend WithEvents txtTheme As System.Windows.Forms.TextBox
    Friend WithEvents pnlTheme As System.Windows.Forms.Panel
    Friend WithEvents lblTheme As System.Windows.Forms.Label
    Friend WithEvents gpxRefClaim As System.Windows.Forms.GroupBox
    Friend WithEvents tabIRefClaim As System.Windows.Forms.TabControl
    Friend WithEvents tpgForm As System.Windows.Forms.TabPage
    Friend WithEvents tpgSummary As System.Windows.Forms.TabPage
    Friend WithEvents ctrForm_Indep As PatStoryCW.ctrEditTheme_CW
    Friend WithEvents ctrSummary As PatStoryCW.ctrEditTheme_CW
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pnlForm_Indep As System.Windows.Forms.Panel
    Friend WithEvents pnlForm_Dep As System.Windows.Forms.Panel
    Friend WithEvents ctrForm_Dep As PatStoryCW.ctrEditTheme_CW
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdSaveAs As System.Windows.Forms.Button
    Friend WithEvents tpgOutline As System.Windows.Forms.TabPage
    Friend WithEvents pnlOutline_Dep As System.Windows.Forms.Panel
    Friend WithEvents ctrOutline_Dep As PatStoryCW.ctrEditTheme_CW
    Friend WithEvents pnlOutline_Indep As System.Windows.Forms.Panel
    Friend WithEvents ctrOutline_Indep As PatStoryCW.ctrEditTheme_CW
    Friend WithEvents lblOutline_Indep As System.Windows.Forms.Label
    Friend WithEvents chkNeedDepend_Outline As System.Windows.Forms.CheckBox
    Friend WithEvents tpgField As System.Windows.Forms.TabPage
    Friend WithEvents ctrField As PatStoryCW.ctrEditTheme_CW
    Friend WithEvents tpgBackground As System.Windows.Forms.TabPage
    Friend WithEvents ctrBackground As PatStoryCW.ctrEditTheme_CW
End Class

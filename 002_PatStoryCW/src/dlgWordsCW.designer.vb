<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgWordsCW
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgWordsCW))
        Me.lblWords = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmn = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmiCut = New PatStoryCommon.ExToolStripMenuItem()
        Me.cmiCopy = New PatStoryCommon.ExToolStripMenuItem()
        Me.cmiPaste = New PatStoryCommon.ExToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmiSelectAll = New PatStoryCommon.ExToolStripMenuItem()
        Me.txtWords = New System.Windows.Forms.TextBox()
        Me.cmdPasteUnMatchWords = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmn.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblWords
        '
        Me.lblWords.AutoSize = True
        Me.lblWords.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblWords.Location = New System.Drawing.Point(7, 8)
        Me.lblWords.Name = "lblWords"
        Me.lblWords.Size = New System.Drawing.Size(190, 26)
        Me.lblWords.TabIndex = 72
        Me.lblWords.Text = "{0}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "（用空格或者换行分割之后输入）"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(300, 157)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(72, 23)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "取消"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(224, 157)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(72, 23)
        Me.cmdOK.TabIndex = 3
        Me.cmdOK.Text = "OK"
        '
        'cmn
        '
        Me.cmn.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmiCut, Me.cmiCopy, Me.cmiPaste, Me.ToolStripSeparator11, Me.cmiSelectAll})
        Me.cmn.Name = "cmsMenu"
        Me.cmn.Size = New System.Drawing.Size(153, 120)
        '
        'cmiCut
        '
        Me.cmiCut.Name = "cmiCut"
        Me.cmiCut.Size = New System.Drawing.Size(152, 22)
        Me.cmiCut.Text = "剪切(&T)"
        Me.cmiCut.Value = Nothing
        '
        'cmiCopy
        '
        Me.cmiCopy.Name = "cmiCopy"
        Me.cmiCopy.Size = New System.Drawing.Size(152, 22)
        Me.cmiCopy.Text = "复制(&C)"
        Me.cmiCopy.Value = Nothing
        '
        'cmiPaste
        '
        Me.cmiPaste.Name = "cmiPaste"
        Me.cmiPaste.Size = New System.Drawing.Size(152, 22)
        Me.cmiPaste.Text = "粘贴(&P)"
        Me.cmiPaste.Value = Nothing
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(149, 6)
        '
        'cmiSelectAll
        '
        Me.cmiSelectAll.Name = "cmiSelectAll"
        Me.cmiSelectAll.Size = New System.Drawing.Size(152, 22)
        Me.cmiSelectAll.Text = "全部选择(&A)"
        Me.cmiSelectAll.Value = Nothing
        '
        'txtWords
        '
        Me.txtWords.ContextMenuStrip = Me.cmn
        Me.txtWords.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtWords.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtWords.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtWords.Location = New System.Drawing.Point(0, 0)
        Me.txtWords.Multiline = True
        Me.txtWords.Name = "txtWords"
        Me.txtWords.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtWords.Size = New System.Drawing.Size(361, 118)
        Me.txtWords.TabIndex = 1
        '
        'cmdPasteUnMatchWords
        '
        Me.cmdPasteUnMatchWords.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPasteUnMatchWords.Location = New System.Drawing.Point(8, 157)
        Me.cmdPasteUnMatchWords.Name = "cmdPasteUnMatchWords"
        Me.cmdPasteUnMatchWords.Size = New System.Drawing.Size(191, 23)
        Me.cmdPasteUnMatchWords.TabIndex = 73
        Me.cmdPasteUnMatchWords.Text = "把不一致的语句粘贴到上方"
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.txtWords)
        Me.Panel1.Location = New System.Drawing.Point(9, 37)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(361, 118)
        Me.Panel1.TabIndex = 1
        '
        'dlgWordsCW
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(381, 189)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.cmdPasteUnMatchWords)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.lblWords)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgWordsCW"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "{0}"
        Me.cmn.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblWords As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmn As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmiCut As PatStoryCommon.ExToolStripMenuItem
    Friend WithEvents cmiCopy As PatStoryCommon.ExToolStripMenuItem
    Friend WithEvents cmiPaste As PatStoryCommon.ExToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmiSelectAll As PatStoryCommon.ExToolStripMenuItem
    Friend WithEvents txtWords As System.Windows.Forms.TextBox
    Friend WithEvents cmdPasteUnMatchWords As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class

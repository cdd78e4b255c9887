<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgSelectSpecFiles_CW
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgSelectSpecFiles_CW))
        Me.gbxSelect = New System.Windows.Forms.GroupBox()
        Me.rdoSelectFiles = New System.Windows.Forms.RadioButton()
        Me.pnlPath = New System.Windows.Forms.Panel()
        Me.chkSearchSubFolder = New System.Windows.Forms.CheckBox()
        Me.lblPath = New System.Windows.Forms.Label()
        Me.txtPath = New System.Windows.Forms.TextBox()
        Me.cmdRef = New System.Windows.Forms.Button()
        Me.rdoSelectFolder = New System.Windows.Forms.RadioButton()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.tip = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkImportImg = New System.Windows.Forms.CheckBox()
        Me.gbxSelect.SuspendLayout()
        Me.pnlPath.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbxSelect
        '
        Me.gbxSelect.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.gbxSelect.Controls.Add(Me.rdoSelectFiles)
        Me.gbxSelect.Controls.Add(Me.pnlPath)
        Me.gbxSelect.Controls.Add(Me.rdoSelectFolder)
        Me.gbxSelect.Location = New System.Drawing.Point(11, 16)
        Me.gbxSelect.Name = "gbxSelect"
        Me.gbxSelect.Size = New System.Drawing.Size(602, 135)
        Me.gbxSelect.TabIndex = 1
        Me.gbxSelect.TabStop = False
        Me.gbxSelect.Text = "说明书例文文件的选择方法"
        '
        'rdoSelectFiles
        '
        Me.rdoSelectFiles.AutoSize = True
        Me.rdoSelectFiles.Location = New System.Drawing.Point(18, 107)
        Me.rdoSelectFiles.Name = "rdoSelectFiles"
        Me.rdoSelectFiles.Size = New System.Drawing.Size(77, 17)
        Me.rdoSelectFiles.TabIndex = 3
        Me.rdoSelectFiles.Text = "指定文件"
        Me.rdoSelectFiles.UseVisualStyleBackColor = True
        '
        'pnlPath
        '
        Me.pnlPath.Controls.Add(Me.chkSearchSubFolder)
        Me.pnlPath.Controls.Add(Me.lblPath)
        Me.pnlPath.Controls.Add(Me.txtPath)
        Me.pnlPath.Controls.Add(Me.cmdRef)
        Me.pnlPath.Location = New System.Drawing.Point(24, 43)
        Me.pnlPath.Name = "pnlPath"
        Me.pnlPath.Size = New System.Drawing.Size(569, 56)
        Me.pnlPath.TabIndex = 2
        '
        'chkSearchSubFolder
        '
        Me.chkSearchSubFolder.AutoSize = True
        Me.chkSearchSubFolder.Checked = True
        Me.chkSearchSubFolder.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSearchSubFolder.Location = New System.Drawing.Point(12, 31)
        Me.chkSearchSubFolder.Name = "chkSearchSubFolder"
        Me.chkSearchSubFolder.Size = New System.Drawing.Size(104, 17)
        Me.chkSearchSubFolder.TabIndex = 8
        Me.chkSearchSubFolder.Text = "检索子文件夹"
        Me.chkSearchSubFolder.UseVisualStyleBackColor = True
        '
        'lblPath
        '
        Me.lblPath.AutoSize = True
        Me.lblPath.Location = New System.Drawing.Point(10, 7)
        Me.lblPath.Name = "lblPath"
        Me.lblPath.Size = New System.Drawing.Size(53, 13)
        Me.lblPath.TabIndex = 5
        Me.lblPath.Text = "文件夹："
        '
        'txtPath
        '
        Me.txtPath.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtPath.Location = New System.Drawing.Point(66, 4)
        Me.txtPath.MaxLength = 255
        Me.txtPath.Name = "txtPath"
        Me.txtPath.Size = New System.Drawing.Size(443, 20)
        Me.txtPath.TabIndex = 6
        '
        'cmdRef
        '
        Me.cmdRef.Location = New System.Drawing.Point(509, 2)
        Me.cmdRef.Name = "cmdRef"
        Me.cmdRef.Size = New System.Drawing.Size(54, 23)
        Me.cmdRef.TabIndex = 7
        Me.cmdRef.Text = "参考..."
        Me.cmdRef.UseVisualStyleBackColor = True
        '
        'rdoSelectFolder
        '
        Me.rdoSelectFolder.AutoSize = True
        Me.rdoSelectFolder.Checked = True
        Me.rdoSelectFolder.Location = New System.Drawing.Point(18, 23)
        Me.rdoSelectFolder.Name = "rdoSelectFolder"
        Me.rdoSelectFolder.Size = New System.Drawing.Size(116, 17)
        Me.rdoSelectFolder.TabIndex = 1
        Me.rdoSelectFolder.TabStop = True
        Me.rdoSelectFolder.Text = "指定每个文件夹"
        Me.rdoSelectFolder.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(536, 152)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(79, 23)
        Me.cmdCancel.TabIndex = 24
        Me.cmdCancel.Text = "取消"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(451, 152)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(79, 23)
        Me.cmdOK.TabIndex = 23
        Me.cmdOK.Text = "OK"
        '
        'tip
        '
        Me.tip.ShowAlways = True
        '
        'chkImportImg
        '
        Me.chkImportImg.AutoSize = True
        Me.chkImportImg.Checked = True
        Me.chkImportImg.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkImportImg.Location = New System.Drawing.Point(28, 158)
        Me.chkImportImg.Name = "chkImportImg"
        Me.chkImportImg.Size = New System.Drawing.Size(188, 17)
        Me.chkImportImg.TabIndex = 11
        Me.chkImportImg.Text = "図面等の画像データも取り込む"
        Me.chkImportImg.UseVisualStyleBackColor = True
        Me.chkImportImg.Visible = False
        '
        'dlgSelectSpecFiles_CW
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(625, 186)
        Me.Controls.Add(Me.chkImportImg)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.gbxSelect)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgSelectSpecFiles_CW"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "指定说明书例文文件的选择方法"
        Me.gbxSelect.ResumeLayout(False)
        Me.gbxSelect.PerformLayout()
        Me.pnlPath.ResumeLayout(False)
        Me.pnlPath.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gbxSelect As System.Windows.Forms.GroupBox
    Friend WithEvents lblPath As System.Windows.Forms.Label
    Friend WithEvents txtPath As System.Windows.Forms.TextBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdRef As System.Windows.Forms.Button
    Friend WithEvents tip As System.Windows.Forms.ToolTip
    Friend WithEvents rdoSelectFolder As System.Windows.Forms.RadioButton
    Friend WithEvents rdoSelectFiles As System.Windows.Forms.RadioButton
    Friend WithEvents pnlPath As System.Windows.Forms.Panel
    Friend WithEvents chkSearchSubFolder As System.Windows.Forms.CheckBox
    Friend WithEvents chkImportImg As System.Windows.Forms.CheckBox
End Class

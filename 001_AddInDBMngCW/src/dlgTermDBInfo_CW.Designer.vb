<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgTermDBInfo_CW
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgTermDBInfo_CW))
        Me.gbxTerm = New System.Windows.Forms.GroupBox()
        Me.cmdCreateNew = New System.Windows.Forms.Button()
        Me.cmdRef = New System.Windows.Forms.Button()
        Me.lblFileName = New System.Windows.Forms.Label()
        Me.txtFileName = New System.Windows.Forms.TextBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.tip = New System.Windows.Forms.ToolTip(Me.components)
        Me.gbxTerm.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbxTerm
        '
        Me.gbxTerm.Controls.Add(Me.cmdCreateNew)
        Me.gbxTerm.Controls.Add(Me.cmdRef)
        Me.gbxTerm.Controls.Add(Me.lblFileName)
        Me.gbxTerm.Controls.Add(Me.txtFileName)
        Me.gbxTerm.Location = New System.Drawing.Point(11, 16)
        Me.gbxTerm.Name = "gbxTerm"
        Me.gbxTerm.Size = New System.Drawing.Size(555, 85)
        Me.gbxTerm.TabIndex = 1
        Me.gbxTerm.TabStop = False
        Me.gbxTerm.Text = "选择数据库"
        '
        'cmdCreateNew
        '
        Me.cmdCreateNew.Location = New System.Drawing.Point(14, 23)
        Me.cmdCreateNew.Name = "cmdCreateNew"
        Me.cmdCreateNew.Size = New System.Drawing.Size(77, 23)
        Me.cmdCreateNew.TabIndex = 5
        Me.cmdCreateNew.Text = "新建"
        Me.cmdCreateNew.UseVisualStyleBackColor = True
        '
        'cmdRef
        '
        Me.cmdRef.Location = New System.Drawing.Point(485, 48)
        Me.cmdRef.Name = "cmdRef"
        Me.cmdRef.Size = New System.Drawing.Size(54, 23)
        Me.cmdRef.TabIndex = 7
        Me.cmdRef.Text = "参考..."
        Me.cmdRef.UseVisualStyleBackColor = True
        '
        'lblFileName
        '
        Me.lblFileName.AutoSize = True
        Me.lblFileName.Location = New System.Drawing.Point(24, 53)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.Size = New System.Drawing.Size(53, 13)
        Me.lblFileName.TabIndex = 72
        Me.lblFileName.Text = "文件名："
        '
        'txtFileName
        '
        Me.txtFileName.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtFileName.Location = New System.Drawing.Point(90, 50)
        Me.txtFileName.MaxLength = 255
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.Size = New System.Drawing.Size(395, 20)
        Me.txtFileName.TabIndex = 6
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(487, 104)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(79, 23)
        Me.cmdCancel.TabIndex = 24
        Me.cmdCancel.Text = "取消"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(402, 104)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(79, 23)
        Me.cmdOK.TabIndex = 23
        Me.cmdOK.Text = "OK"
        '
        'tip
        '
        Me.tip.ShowAlways = True
        '
        'dlgTermDBInfo_CW
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(576, 138)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.gbxTerm)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgTermDBInfo_CW"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "说明书例文和用语的数据库"
        Me.gbxTerm.ResumeLayout(False)
        Me.gbxTerm.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gbxTerm As System.Windows.Forms.GroupBox
    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdRef As System.Windows.Forms.Button
    Friend WithEvents cmdCreateNew As System.Windows.Forms.Button
    Friend WithEvents tip As System.Windows.Forms.ToolTip
End Class

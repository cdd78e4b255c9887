<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class dlgExMsgBox_CW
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgExMsgBox_CW))
        Me.chkRejectMsg = New System.Windows.Forms.CheckBox()
        Me.lblMsg = New System.Windows.Forms.Label()
        Me.pic = New System.Windows.Forms.PictureBox()
        Me.cmdButton3 = New System.Windows.Forms.Button()
        Me.cmdButton2 = New System.Windows.Forms.Button()
        Me.cmdButton1 = New System.Windows.Forms.Button()
        CType(Me.pic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chkRejectMsg
        '
        Me.chkRejectMsg.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkRejectMsg.AutoSize = True
        Me.chkRejectMsg.Location = New System.Drawing.Point(12, 173)
        Me.chkRejectMsg.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkRejectMsg.Name = "chkRejectMsg"
        Me.chkRejectMsg.Size = New System.Drawing.Size(159, 22)
        Me.chkRejectMsg.TabIndex = 3
        Me.chkRejectMsg.Text = "从下次开始不显示此信息"
        Me.chkRejectMsg.UseVisualStyleBackColor = True
        '
        'lblMsg
        '
        Me.lblMsg.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMsg.Location = New System.Drawing.Point(59, 12)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(456, 146)
        Me.lblMsg.TabIndex = 7
        Me.lblMsg.Text = "信息"
        '
        'pic
        '
        Me.pic.Location = New System.Drawing.Point(12, 12)
        Me.pic.Name = "pic"
        Me.pic.Size = New System.Drawing.Size(42, 42)
        Me.pic.TabIndex = 8
        Me.pic.TabStop = False
        '
        'cmdButton3
        '
        Me.cmdButton3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdButton3.Enabled = False
        Me.cmdButton3.Location = New System.Drawing.Point(436, 170)
        Me.cmdButton3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdButton3.Name = "cmdButton3"
        Me.cmdButton3.Size = New System.Drawing.Size(80, 25)
        Me.cmdButton3.TabIndex = 3
        Me.cmdButton3.Text = "取消"
        Me.cmdButton3.UseVisualStyleBackColor = True
        '
        'cmdButton2
        '
        Me.cmdButton2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdButton2.Enabled = False
        Me.cmdButton2.Location = New System.Drawing.Point(356, 170)
        Me.cmdButton2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdButton2.Name = "cmdButton2"
        Me.cmdButton2.Size = New System.Drawing.Size(80, 25)
        Me.cmdButton2.TabIndex = 2
        Me.cmdButton2.Text = "取消"
        Me.cmdButton2.UseVisualStyleBackColor = True
        '
        'cmdButton1
        '
        Me.cmdButton1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdButton1.Enabled = False
        Me.cmdButton1.Location = New System.Drawing.Point(276, 170)
        Me.cmdButton1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdButton1.Name = "cmdButton1"
        Me.cmdButton1.Size = New System.Drawing.Size(80, 25)
        Me.cmdButton1.TabIndex = 1
        Me.cmdButton1.Text = "OK"
        Me.cmdButton1.UseVisualStyleBackColor = True
        '
        'dlgExMsgBox_CW
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(528, 210)
        Me.Controls.Add(Me.pic)
        Me.Controls.Add(Me.lblMsg)
        Me.Controls.Add(Me.cmdButton3)
        Me.Controls.Add(Me.cmdButton2)
        Me.Controls.Add(Me.cmdButton1)
        Me.Controls.Add(Me.chkRejectMsg)
        Me.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgExMsgBox_CW"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "标题"
        CType(Me.pic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkRejectMsg As System.Windows.Forms.CheckBox
    Friend WithEvents cmdButton1 As System.Windows.Forms.Button
    Friend WithEvents cmdButton2 As System.Windows.Forms.Button
    Friend WithEvents cmdButton3 As System.Windows.Forms.Button
    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Friend WithEvents pic As System.Windows.Forms.PictureBox
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgSetPartialMatchPara_CW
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgSetPartialMatchPara_CW))
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.tip = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkReqUnmatchWordLength = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pnlReqUnmatchWordLength = New System.Windows.Forms.Panel()
        Me.numAllowUnmatchEndWordLength = New System.Windows.Forms.NumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.numAllowUnmatchTopWordLength = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.pnlReqUnmatchWordLength.SuspendLayout()
        CType(Me.numAllowUnmatchEndWordLength, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numAllowUnmatchTopWordLength, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(139, 94)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(79, 23)
        Me.cmdCancel.TabIndex = 33
        Me.cmdCancel.Text = "取消"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(52, 94)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(81, 23)
        Me.cmdOK.TabIndex = 32
        Me.cmdOK.Text = "OK"
        '
        'tip
        '
        Me.tip.ShowAlways = True
        '
        'chkReqUnmatchWordLength
        '
        Me.chkReqUnmatchWordLength.AutoSize = True
        Me.chkReqUnmatchWordLength.Location = New System.Drawing.Point(14, 12)
        Me.chkReqUnmatchWordLength.Name = "chkReqUnmatchWordLength"
        Me.chkReqUnmatchWordLength.Size = New System.Drawing.Size(185, 17)
        Me.chkReqUnmatchWordLength.TabIndex = 0
        Me.chkReqUnmatchWordLength.Text = "指定前后的允许文字数"
        Me.chkReqUnmatchWordLength.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(66, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "起头文字："
        '
        'pnlReqUnmatchWordLength
        '
        Me.pnlReqUnmatchWordLength.Controls.Add(Me.numAllowUnmatchEndWordLength)
        Me.pnlReqUnmatchWordLength.Controls.Add(Me.Label4)
        Me.pnlReqUnmatchWordLength.Controls.Add(Me.Label5)
        Me.pnlReqUnmatchWordLength.Controls.Add(Me.numAllowUnmatchTopWordLength)
        Me.pnlReqUnmatchWordLength.Controls.Add(Me.Label1)
        Me.pnlReqUnmatchWordLength.Controls.Add(Me.Label3)
        Me.pnlReqUnmatchWordLength.Location = New System.Drawing.Point(24, 36)
        Me.pnlReqUnmatchWordLength.Name = "pnlReqUnmatchWordLength"
        Me.pnlReqUnmatchWordLength.Size = New System.Drawing.Size(193, 55)
        Me.pnlReqUnmatchWordLength.TabIndex = 1
        '
        'numAllowUnmatchEndWordLength
        '
        Me.numAllowUnmatchEndWordLength.Location = New System.Drawing.Point(75, 28)
        Me.numAllowUnmatchEndWordLength.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numAllowUnmatchEndWordLength.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numAllowUnmatchEndWordLength.Name = "numAllowUnmatchEndWordLength"
        Me.numAllowUnmatchEndWordLength.Size = New System.Drawing.Size(50, 20)
        Me.numAllowUnmatchEndWordLength.TabIndex = 4
        Me.numAllowUnmatchEndWordLength.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numAllowUnmatchEndWordLength.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 31)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(66, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "末尾文字："
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(128, 31)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(59, 13)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "文字以内"
        '
        'numAllowUnmatchTopWordLength
        '
        Me.numAllowUnmatchTopWordLength.Location = New System.Drawing.Point(75, 3)
        Me.numAllowUnmatchTopWordLength.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numAllowUnmatchTopWordLength.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numAllowUnmatchTopWordLength.Name = "numAllowUnmatchTopWordLength"
        Me.numAllowUnmatchTopWordLength.Size = New System.Drawing.Size(50, 20)
        Me.numAllowUnmatchTopWordLength.TabIndex = 1
        Me.numAllowUnmatchTopWordLength.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numAllowUnmatchTopWordLength.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(128, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(59, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "文字以内"
        '
        'dlgSetPartialMatchPara_CW
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(228, 126)
        Me.Controls.Add(Me.pnlReqUnmatchWordLength)
        Me.Controls.Add(Me.chkReqUnmatchWordLength)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgSetPartialMatchPara"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "中间一致详细设定"
        Me.pnlReqUnmatchWordLength.ResumeLayout(False)
        Me.pnlReqUnmatchWordLength.PerformLayout()
        CType(Me.numAllowUnmatchEndWordLength, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numAllowUnmatchTopWordLength, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents tip As System.Windows.Forms.ToolTip
    Friend WithEvents chkReqUnmatchWordLength As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pnlReqUnmatchWordLength As System.Windows.Forms.Panel
    Friend WithEvents numAllowUnmatchEndWordLength As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents numAllowUnmatchTopWordLength As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class

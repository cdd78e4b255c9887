<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrPartialMatch_CW
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkPartialMatch = New System.Windows.Forms.CheckBox()
        Me.cmdSetPartialMatch = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'chkPartialMatch
        '
        Me.chkPartialMatch.AutoSize = True
        Me.chkPartialMatch.Font = New System.Drawing.Font("Microsoft YaHei", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPartialMatch.Location = New System.Drawing.Point(3, 3)
        Me.chkPartialMatch.Name = "chkPartialMatch"
        Me.chkPartialMatch.Size = New System.Drawing.Size(197, 23)
        Me.chkPartialMatch.TabIndex = 0
        Me.chkPartialMatch.Text = "以中间一致方式比较所述语句"
        Me.chkPartialMatch.UseVisualStyleBackColor = True
        '
        'cmdSetPartialMatch
        '
        Me.cmdSetPartialMatch.Font = New System.Drawing.Font("Microsoft YaHei", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSetPartialMatch.Location = New System.Drawing.Point(198, -1)
        Me.cmdSetPartialMatch.Name = "cmdSetPartialMatch"
        Me.cmdSetPartialMatch.Size = New System.Drawing.Size(78, 24)
        Me.cmdSetPartialMatch.TabIndex = 1
        Me.cmdSetPartialMatch.Text = "详细设定..."
        Me.cmdSetPartialMatch.UseVisualStyleBackColor = True
        '
        'ctrPartialMatch_CW
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.cmdSetPartialMatch)
        Me.Controls.Add(Me.chkPartialMatch)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Name = "ctrPartialMatch"
        Me.Size = New System.Drawing.Size(278, 23)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkPartialMatch As System.Windows.Forms.CheckBox
    Friend WithEvents cmdSetPartialMatch As System.Windows.Forms.Button

End Class

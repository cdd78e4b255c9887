<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmContext_CW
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
        Me.txtDmy = New System.Windows.Forms.TextBox()
        Me.components = New System.ComponentModel.Container()
        Me.cmn = New PatStoryCW.DocContextMenuStrip()
        Me.components.Add(Me.cmn)
        Me.SuspendLayout()
        '
        'txtDmy
        '
        Me.txtDmy.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtDmy.Location = New System.Drawing.Point(12, 2)
        Me.txtDmy.Name = "txtDmy"
        Me.txtDmy.Size = New System.Drawing.Size(100, 19)
        Me.txtDmy.TabIndex = 0
        '
        'cmn
        '
        Me.cmn.Name = "cmn"
        Me.cmn.Size = New System.Drawing.Size(61, 4)
        '
        'frmContext_CW
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(42, 20)
        Me.Controls.Add(Me.txtDmy)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmContext"
        Me.Opacity = 0.0R
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "menu"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmn As DocContextMenuStrip
    Friend WithEvents txtDmy As System.Windows.Forms.TextBox
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgCheckAbove_CW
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lvwWords = New System.Windows.Forms.ListView()
        Me.colWord = New System.Windows.Forms.ColumnHeader()
        Me.colType = New System.Windows.Forms.ColumnHeader()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lvwWords
        '
        Me.lvwWords.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwWords.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colWord, Me.colType})
        Me.lvwWords.FullRowSelect = True
        Me.lvwWords.Location = New System.Drawing.Point(12, 12)
        Me.lvwWords.Name = "lvwWords"
        Me.lvwWords.Size = New System.Drawing.Size(300, 260)
        Me.lvwWords.TabIndex = 0
        Me.lvwWords.View = System.Windows.Forms.View.Details
        '
        'colWord
        '
        Me.colWord.Text = "术语"
        Me.colWord.Width = 200
        '
        'colType
        '
        Me.colType.Text = "种类"
        Me.colType.Width = 80
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Location = New System.Drawing.Point(233, 280)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(79, 23)
        Me.cmdClose.TabIndex = 1
        Me.cmdClose.Text = "关闭"
        '
        'dlgCheckAbove_CW
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(324, 312)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.lvwWords)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgCheckAbove_CW"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "所述术语"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lvwWords As System.Windows.Forms.ListView
    Friend WithEvents colWord As System.Windows.Forms.ColumnHeader
    Friend WithEvents colType As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdClose As System.Windows.Forms.Button
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WBEditor_CW
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネント一覧に後処理を実行するために dispose をオーバーライドします。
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
        Me.components = New System.ComponentModel.Container()
        Me.wbMain = New PatStoryCW.AttrBrowser_CW()
        Me.wbWork = New System.Windows.Forms.WebBrowser()
        Me.timLoad = New System.Windows.Forms.Timer(Me.components)
        Me.timAltKeyDown = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'wbMain
        '
        Me.wbMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wbMain.IsWebBrowserContextMenuEnabled = False
        Me.wbMain.WebBrowserShortcutsEnabled = False
        Me.wbMain.Name = "wbMain"
        Me.wbMain.TabIndex = 0
        '
        'wbWork
        '
        Me.wbWork.Name = "wbWork"
        Me.wbWork.Size = New System.Drawing.Size(20, 20)
        Me.wbWork.Visible = False
        '
        'timLoad
        '
        Me.timLoad.Interval = 10
        '
        'WBEditor_CW
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.wbMain)
        Me.Controls.Add(Me.wbWork)
        Me.Name = "WBEditor_CW"
        Me.Size = New System.Drawing.Size(400, 300)
        Me.ResumeLayout(False)

    End Sub

End Class

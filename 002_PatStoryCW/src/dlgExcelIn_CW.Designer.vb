<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgExcelIn_CW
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgExcelIn_CW))
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.CB_strat = New System.Windows.Forms.ComboBox()
        Me.LB_s = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CB_Entry = New System.Windows.Forms.ComboBox()
        Me.LB_e = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RB_Overwrite = New System.Windows.Forms.RadioButton()
        Me.RB_Add = New System.Windows.Forms.RadioButton()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(166, 160)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(79, 23)
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Text = "キャンセル"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(84, 160)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(79, 23)
        Me.cmdOK.TabIndex = 5
        Me.cmdOK.Text = "OK"
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.CB_strat)
        Me.GroupBox3.Controls.Add(Me.LB_s)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.CB_Entry)
        Me.GroupBox3.Controls.Add(Me.LB_e)
        Me.GroupBox3.Location = New System.Drawing.Point(25, 12)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(220, 73)
        Me.GroupBox3.TabIndex = 10
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Excel設定 (語句語File)"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(151, 19)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(17, 12)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "行"
        '
        'CB_strat
        '
        Me.CB_strat.FormattingEnabled = True
        Me.CB_strat.Items.AddRange(New Object() {"1", "2", "3", "4", "5"})
        Me.CB_strat.Location = New System.Drawing.Point(104, 16)
        Me.CB_strat.Name = "CB_strat"
        Me.CB_strat.Size = New System.Drawing.Size(41, 20)
        Me.CB_strat.TabIndex = 1
        Me.CB_strat.Text = "1"
        '
        'LB_s
        '
        Me.LB_s.AutoSize = True
        Me.LB_s.Location = New System.Drawing.Point(54, 19)
        Me.LB_s.Name = "LB_s"
        Me.LB_s.Size = New System.Drawing.Size(47, 12)
        Me.LB_s.TabIndex = 7
        Me.LB_s.Text = "開始行："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(151, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(17, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "列"
        '
        'CB_Entry
        '
        Me.CB_Entry.FormattingEnabled = True
        Me.CB_Entry.Location = New System.Drawing.Point(104, 39)
        Me.CB_Entry.Name = "CB_Entry"
        Me.CB_Entry.Size = New System.Drawing.Size(41, 20)
        Me.CB_Entry.TabIndex = 2
        Me.CB_Entry.Text = "A"
        '
        'LB_e
        '
        Me.LB_e.AutoSize = True
        Me.LB_e.Location = New System.Drawing.Point(42, 42)
        Me.LB_e.Name = "LB_e"
        Me.LB_e.Size = New System.Drawing.Size(59, 12)
        Me.LB_e.TabIndex = 0
        Me.LB_e.Text = "登録語句："
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RB_Overwrite)
        Me.GroupBox1.Controls.Add(Me.RB_Add)
        Me.GroupBox1.Location = New System.Drawing.Point(29, 93)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(215, 57)
        Me.GroupBox1.TabIndex = 20
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "読み込みモード"
        '
        'RB_Overwrite
        '
        Me.RB_Overwrite.AutoSize = True
        Me.RB_Overwrite.Location = New System.Drawing.Point(106, 25)
        Me.RB_Overwrite.Name = "RB_Overwrite"
        Me.RB_Overwrite.Size = New System.Drawing.Size(56, 16)
        Me.RB_Overwrite.TabIndex = 4
        Me.RB_Overwrite.Text = "上書き"
        Me.RB_Overwrite.UseVisualStyleBackColor = True
        '
        'RB_Add
        '
        Me.RB_Add.AutoSize = True
        Me.RB_Add.Checked = True
        Me.RB_Add.Location = New System.Drawing.Point(40, 25)
        Me.RB_Add.Name = "RB_Add"
        Me.RB_Add.Size = New System.Drawing.Size(47, 16)
        Me.RB_Add.TabIndex = 3
        Me.RB_Add.TabStop = True
        Me.RB_Add.Text = "追加"
        Me.RB_Add.UseVisualStyleBackColor = True
        '
        'dlgExcelIn_CW
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(269, 195)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgExcelIn_CW"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "語句登録 ExcelImport"
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CB_Entry As System.Windows.Forms.ComboBox
    Friend WithEvents LB_e As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents CB_strat As System.Windows.Forms.ComboBox
    Friend WithEvents LB_s As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RB_Overwrite As System.Windows.Forms.RadioButton
    Friend WithEvents RB_Add As System.Windows.Forms.RadioButton
End Class

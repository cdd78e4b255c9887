<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrRefImagesCW
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
        Me.lblFigNo = New System.Windows.Forms.Label()
        Me.picImage = New System.Windows.Forms.PictureBox()
        Me.tip = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmn = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmiRotRight = New PatStoryCW.PatStoryCommon.ExToolStripMenuItem()
        Me.cmiRotLeft = New PatStoryCW.PatStoryCommon.ExToolStripMenuItem()
        Me.cmiRot180 = New PatStoryCW.PatStoryCommon.ExToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmiShowSpecData = New PatStoryCW.PatStoryCommon.ExToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmiExecPaint_Figure = New PatStoryCW.PatStoryCommon.ExToolStripMenuItem()
        Me.lblMsg = New System.Windows.Forms.Label()
        CType(Me.picImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmn.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblFigNo
        '
        Me.lblFigNo.AutoSize = True
        Me.lblFigNo.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblFigNo.Location = New System.Drawing.Point(0, 2)
        Me.lblFigNo.Name = "lblFigNo"
        Me.lblFigNo.Size = New System.Drawing.Size(88, 16)
        Me.lblFigNo.TabIndex = 1
        Me.lblFigNo.Text = "【附图１】"
        '
        'picImage
        '
        Me.picImage.Location = New System.Drawing.Point(0, 23)
        Me.picImage.Margin = New System.Windows.Forms.Padding(0)
        Me.picImage.MinimumSize = New System.Drawing.Size(640, 20)
        Me.picImage.Name = "picImage"
        Me.picImage.Size = New System.Drawing.Size(640, 20)
        Me.picImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picImage.TabIndex = 2
        Me.picImage.TabStop = False
        '
        'tip
        '
        Me.tip.ShowAlways = True
        '
        'cmn
        '
        Me.cmn.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmiRotRight, Me.cmiRotLeft, Me.cmiRot180, Me.ToolStripSeparator1, Me.cmiShowSpecData, Me.ToolStripSeparator2, Me.cmiExecPaint_Figure})
        Me.cmn.Name = "cmsMenu"
        Me.cmn.Size = New System.Drawing.Size(224, 148)
        '
        'cmiRotRight
        '
        Me.cmiRotRight.Name = "cmiRotRight"
        Me.cmiRotRight.Size = New System.Drawing.Size(223, 22)
        Me.cmiRotRight.Text = "右90度回転(&R)"
        Me.cmiRotRight.Value = Nothing
        '
        'cmiRotLeft
        '
        Me.cmiRotLeft.Name = "cmiRotLeft"
        Me.cmiRotLeft.Size = New System.Drawing.Size(223, 22)
        Me.cmiRotLeft.Text = "左90度回転(&L)"
        Me.cmiRotLeft.Value = Nothing
        '
        'cmiRot180
        '
        Me.cmiRot180.Name = "cmiRot180"
        Me.cmiRot180.Size = New System.Drawing.Size(223, 22)
        Me.cmiRot180.Text = "180度回転(&V)"
        Me.cmiRot180.Value = Nothing
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(220, 6)
        '
        'cmiShowSpecData
        '
        Me.cmiShowSpecData.Name = "cmiShowSpecData"
        Me.cmiShowSpecData.Size = New System.Drawing.Size(223, 22)
        Me.cmiShowSpecData.Text = "显示本文(&S)"
        Me.cmiShowSpecData.Value = Nothing
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(220, 6)
        '
        'cmiExecPaint_Figure
        '
        Me.cmiExecPaint_Figure.Name = "cmiExecPaint_Figure"
        Me.cmiExecPaint_Figure.Size = New System.Drawing.Size(223, 22)
        Me.cmiExecPaint_Figure.Text = "用画图软件打开附图图像(&O)"
        Me.cmiExecPaint_Figure.Value = Nothing
        '
        'lblMsg
        '
        Me.lblMsg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMsg.AutoEllipsis = True
        Me.lblMsg.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMsg.Location = New System.Drawing.Point(78, 2)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(562, 16)
        Me.lblMsg.TabIndex = 3
        Me.lblMsg.Text = "（图片不存在）"
        '
        'ctrRefImagesCW
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.lblMsg)
        Me.Controls.Add(Me.lblFigNo)
        Me.Controls.Add(Me.picImage)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "ctrRefImagesCW"
        Me.Size = New System.Drawing.Size(644, 60)
        CType(Me.picImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmn.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblFigNo As System.Windows.Forms.Label
    Friend WithEvents picImage As System.Windows.Forms.PictureBox
    Friend WithEvents tip As System.Windows.Forms.ToolTip
    Friend WithEvents cmn As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmiExecPaint_Figure As PatStoryCW.PatStoryCommon.ExToolStripMenuItem
    Friend WithEvents cmiRotRight As PatStoryCW.PatStoryCommon.ExToolStripMenuItem
    Friend WithEvents cmiRotLeft As PatStoryCW.PatStoryCommon.ExToolStripMenuItem
    Friend WithEvents cmiRot180 As PatStoryCW.PatStoryCommon.ExToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents lblMsg As Label
    Friend WithEvents cmiShowSpecData As PatStoryCW.PatStoryCommon.ExToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
End Class

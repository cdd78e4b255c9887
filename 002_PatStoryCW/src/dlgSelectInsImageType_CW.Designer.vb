<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgSelectInsImageType_CW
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgSelectInsImageType_CW))
        Me.rdoBlackWhite = New System.Windows.Forms.RadioButton()
        Me.rdoGrayScale = New System.Windows.Forms.RadioButton()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.tip = New System.Windows.Forms.ToolTip(Me.components)
        Me.picImage = New System.Windows.Forms.PictureBox()
        Me.cmn = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmiRotateImage = New PatStoryCW.PatStoryCommon.ExToolStripMenuItem()
        Me.cmiRotRight = New PatStoryCW.PatStoryCommon.ExToolStripMenuItem()
        Me.cmiRotLeft = New PatStoryCW.PatStoryCommon.ExToolStripMenuItem()
        Me.cmiRot180 = New PatStoryCW.PatStoryCommon.ExToolStripMenuItem()
        Me.cmiSetImageZoom = New PatStoryCW.PatStoryCommon.ExToolStripMenuItem()
        Me.cmisepTrimImage = New System.Windows.Forms.ToolStripSeparator()
        Me.cmiTrimImage = New PatStoryCW.PatStoryCommon.ExToolStripMenuItem()
        Me.cmiUndo = New PatStoryCW.PatStoryCommon.ExToolStripMenuItem()
        Me.trbLevel = New System.Windows.Forms.TrackBar()
        Me.lblLevel = New System.Windows.Forms.Label()
        Me.gbxBWOrGray = New System.Windows.Forms.GroupBox()
        Me.gbxLevel = New System.Windows.Forms.GroupBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cboZoom = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pnlImage = New System.Windows.Forms.Panel()
        Me.lblWait = New System.Windows.Forms.Label()
        Me.cmdTrimImage = New System.Windows.Forms.Button()
        Me.cmdUndo = New System.Windows.Forms.Button()
        Me.gbxRotate = New System.Windows.Forms.GroupBox()
        Me.cmdRot180 = New System.Windows.Forms.Button()
        Me.cmdRotLeft = New System.Windows.Forms.Button()
        Me.cmdRotRight = New System.Windows.Forms.Button()
        Me.gbxTrim = New System.Windows.Forms.GroupBox()
        Me.lblFileName = New System.Windows.Forms.Label()
        CType(Me.picImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmn.SuspendLayout()
        CType(Me.trbLevel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbxBWOrGray.SuspendLayout()
        Me.gbxLevel.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.pnlImage.SuspendLayout()
        Me.gbxRotate.SuspendLayout()
        Me.gbxTrim.SuspendLayout()
        Me.SuspendLayout()
        '
        'rdoBlackWhite
        '
        Me.rdoBlackWhite.AutoSize = True
        Me.rdoBlackWhite.Location = New System.Drawing.Point(11, 21)
        Me.rdoBlackWhite.Name = "rdoBlackWhite"
        Me.rdoBlackWhite.Size = New System.Drawing.Size(51, 17)
        Me.rdoBlackWhite.TabIndex = 1
        Me.rdoBlackWhite.Text = "黑白"
        Me.rdoBlackWhite.UseVisualStyleBackColor = True
        '
        'rdoGrayScale
        '
        Me.rdoGrayScale.AutoSize = True
        Me.rdoGrayScale.Checked = True
        Me.rdoGrayScale.Location = New System.Drawing.Point(11, 47)
        Me.rdoGrayScale.Name = "rdoGrayScale"
        Me.rdoGrayScale.Size = New System.Drawing.Size(51, 17)
        Me.rdoGrayScale.TabIndex = 2
        Me.rdoGrayScale.TabStop = True
        Me.rdoGrayScale.Text = "灰度"
        Me.rdoGrayScale.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(605, 501)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(79, 23)
        Me.cmdCancel.TabIndex = 21
        Me.cmdCancel.Text = "取消"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(520, 501)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(79, 23)
        Me.cmdOK.TabIndex = 20
        Me.cmdOK.Text = "OK"
        '
        'tip
        '
        Me.tip.ShowAlways = True
        '
        'picImage
        '
        Me.picImage.ContextMenuStrip = Me.cmn
        Me.picImage.Location = New System.Drawing.Point(0, 0)
        Me.picImage.Name = "picImage"
        Me.picImage.Size = New System.Drawing.Size(109, 134)
        Me.picImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picImage.TabIndex = 23
        Me.picImage.TabStop = False
        '
        'cmn
        '
        Me.cmn.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmiRotateImage, Me.cmiSetImageZoom, Me.cmisepTrimImage, Me.cmiTrimImage, Me.cmiUndo})
        Me.cmn.Name = "cmsMenu"
        Me.cmn.Size = New System.Drawing.Size(210, 120)
        '
        'cmiRotateImage
        '
        Me.cmiRotateImage.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmiRotRight, Me.cmiRotLeft, Me.cmiRot180})
        Me.cmiRotateImage.Name = "cmiRotateImage"
        Me.cmiRotateImage.Size = New System.Drawing.Size(209, 22)
        Me.cmiRotateImage.Text = "附图图像的旋转(&C)"
        Me.cmiRotateImage.Value = Nothing
        '
        'cmiRotRight
        '
        Me.cmiRotRight.Name = "cmiRotRight"
        Me.cmiRotRight.Size = New System.Drawing.Size(152, 22)
        Me.cmiRotRight.Text = "右90度(&R)"
        Me.cmiRotRight.Value = Nothing
        '
        'cmiRotLeft
        '
        Me.cmiRotLeft.Name = "cmiRotLeft"
        Me.cmiRotLeft.Size = New System.Drawing.Size(152, 22)
        Me.cmiRotLeft.Text = "左90度(&L)"
        Me.cmiRotLeft.Value = Nothing
        '
        'cmiRot180
        '
        Me.cmiRot180.Name = "cmiRot180"
        Me.cmiRot180.Size = New System.Drawing.Size(152, 22)
        Me.cmiRot180.Text = "180度(&V)"
        Me.cmiRot180.Value = Nothing
        '
        'cmiSetImageZoom
        '
        Me.cmiSetImageZoom.Name = "cmiSetImageZoom"
        Me.cmiSetImageZoom.Size = New System.Drawing.Size(209, 22)
        Me.cmiSetImageZoom.Text = "附图图像的显示扩大率(&Z)"
        Me.cmiSetImageZoom.Value = Nothing
        '
        'cmisepTrimImage
        '
        Me.cmisepTrimImage.Name = "cmisepTrimImage"
        Me.cmisepTrimImage.Size = New System.Drawing.Size(206, 6)
        '
        'cmiTrimImage
        '
        Me.cmiTrimImage.Name = "cmiTrimImage"
        Me.cmiTrimImage.Size = New System.Drawing.Size(209, 22)
        Me.cmiTrimImage.Text = "附图的剪切(&T)"
        Me.cmiTrimImage.Value = Nothing
        '
        'cmiUndo
        '
        Me.cmiUndo.Name = "cmiUndo"
        Me.cmiUndo.Size = New System.Drawing.Size(209, 22)
        Me.cmiUndo.Text = "返回(&U)"
        Me.cmiUndo.Value = Nothing
        '
        'trbLevel
        '
        Me.trbLevel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.trbLevel.LargeChange = 10
        Me.trbLevel.Location = New System.Drawing.Point(41, 15)
        Me.trbLevel.Maximum = 100
        Me.trbLevel.Name = "trbLevel"
        Me.trbLevel.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.trbLevel.Size = New System.Drawing.Size(45, 136)
        Me.trbLevel.SmallChange = 10
        Me.trbLevel.TabIndex = 1
        Me.trbLevel.TickFrequency = 10
        Me.trbLevel.TickStyle = System.Windows.Forms.TickStyle.Both
        Me.trbLevel.Value = 95
        '
        'lblLevel
        '
        Me.lblLevel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblLevel.Location = New System.Drawing.Point(27, 150)
        Me.lblLevel.Name = "lblLevel"
        Me.lblLevel.Size = New System.Drawing.Size(68, 16)
        Me.lblLevel.TabIndex = 2
        Me.lblLevel.Text = "95%"
        Me.lblLevel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gbxBWOrGray
        '
        Me.gbxBWOrGray.Controls.Add(Me.rdoBlackWhite)
        Me.gbxBWOrGray.Controls.Add(Me.rdoGrayScale)
        Me.gbxBWOrGray.Location = New System.Drawing.Point(12, 118)
        Me.gbxBWOrGray.Name = "gbxBWOrGray"
        Me.gbxBWOrGray.Size = New System.Drawing.Size(116, 78)
        Me.gbxBWOrGray.TabIndex = 2
        Me.gbxBWOrGray.TabStop = False
        Me.gbxBWOrGray.Text = "解调"
        '
        'gbxLevel
        '
        Me.gbxLevel.Controls.Add(Me.trbLevel)
        Me.gbxLevel.Controls.Add(Me.lblLevel)
        Me.gbxLevel.Location = New System.Drawing.Point(12, 207)
        Me.gbxLevel.Name = "gbxLevel"
        Me.gbxLevel.Size = New System.Drawing.Size(116, 175)
        Me.gbxLevel.TabIndex = 3
        Me.gbxLevel.TabStop = False
        Me.gbxLevel.Text = "水准"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.cboZoom)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.pnlImage)
        Me.GroupBox1.Location = New System.Drawing.Point(139, 27)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(545, 474)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "预览"
        '
        'cboZoom
        '
        Me.cboZoom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboZoom.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboZoom.FormattingEnabled = True
        Me.cboZoom.Location = New System.Drawing.Point(72, 14)
        Me.cboZoom.Name = "cboZoom"
        Me.cboZoom.Size = New System.Drawing.Size(89, 20)
        Me.cboZoom.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(2, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "显示扩大率"
        '
        'pnlImage
        '
        Me.pnlImage.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlImage.AutoScroll = True
        Me.pnlImage.ContextMenuStrip = Me.cmn
        Me.pnlImage.Controls.Add(Me.lblWait)
        Me.pnlImage.Controls.Add(Me.picImage)
        Me.pnlImage.Location = New System.Drawing.Point(3, 39)
        Me.pnlImage.Name = "pnlImage"
        Me.pnlImage.Size = New System.Drawing.Size(539, 432)
        Me.pnlImage.TabIndex = 8
        '
        'lblWait
        '
        Me.lblWait.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblWait.AutoSize = True
        Me.lblWait.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblWait.Location = New System.Drawing.Point(182, 221)
        Me.lblWait.Name = "lblWait"
        Me.lblWait.Size = New System.Drawing.Size(106, 21)
        Me.lblWait.TabIndex = 26
        Me.lblWait.Text = "请稍等．．"
        Me.lblWait.Visible = False
        '
        'cmdTrimImage
        '
        Me.cmdTrimImage.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdTrimImage.Location = New System.Drawing.Point(19, 19)
        Me.cmdTrimImage.Name = "cmdTrimImage"
        Me.cmdTrimImage.Size = New System.Drawing.Size(80, 23)
        Me.cmdTrimImage.TabIndex = 1
        Me.cmdTrimImage.TabStop = False
        Me.cmdTrimImage.Text = "指定范围"
        '
        'cmdUndo
        '
        Me.cmdUndo.Enabled = False
        Me.cmdUndo.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdUndo.Location = New System.Drawing.Point(19, 47)
        Me.cmdUndo.Name = "cmdUndo"
        Me.cmdUndo.Size = New System.Drawing.Size(80, 23)
        Me.cmdUndo.TabIndex = 2
        Me.cmdUndo.TabStop = False
        Me.cmdUndo.Text = "返回 "
        '
        'gbxRotate
        '
        Me.gbxRotate.Controls.Add(Me.cmdRot180)
        Me.gbxRotate.Controls.Add(Me.cmdRotLeft)
        Me.gbxRotate.Controls.Add(Me.cmdRotRight)
        Me.gbxRotate.Location = New System.Drawing.Point(12, 393)
        Me.gbxRotate.Name = "gbxRotate"
        Me.gbxRotate.Size = New System.Drawing.Size(116, 108)
        Me.gbxRotate.TabIndex = 4
        Me.gbxRotate.TabStop = False
        Me.gbxRotate.Text = "旋转图像"
        '
        'cmdRot180
        '
        Me.cmdRot180.Location = New System.Drawing.Point(19, 75)
        Me.cmdRot180.Name = "cmdRot180"
        Me.cmdRot180.Size = New System.Drawing.Size(80, 23)
        Me.cmdRot180.TabIndex = 3
        Me.cmdRot180.Text = "180度"
        '
        'cmdRotLeft
        '
        Me.cmdRotLeft.Location = New System.Drawing.Point(19, 47)
        Me.cmdRotLeft.Name = "cmdRotLeft"
        Me.cmdRotLeft.Size = New System.Drawing.Size(80, 23)
        Me.cmdRotLeft.TabIndex = 2
        Me.cmdRotLeft.Text = "左90度"
        '
        'cmdRotRight
        '
        Me.cmdRotRight.Location = New System.Drawing.Point(19, 19)
        Me.cmdRotRight.Name = "cmdRotRight"
        Me.cmdRotRight.Size = New System.Drawing.Size(80, 23)
        Me.cmdRotRight.TabIndex = 1
        Me.cmdRotRight.Text = "右90度"
        '
        'gbxTrim
        '
        Me.gbxTrim.Controls.Add(Me.cmdUndo)
        Me.gbxTrim.Controls.Add(Me.cmdTrimImage)
        Me.gbxTrim.Location = New System.Drawing.Point(12, 27)
        Me.gbxTrim.Name = "gbxTrim"
        Me.gbxTrim.Size = New System.Drawing.Size(116, 80)
        Me.gbxTrim.TabIndex = 1
        Me.gbxTrim.TabStop = False
        Me.gbxTrim.Text = "图像的剪切"
        '
        'lblFileName
        '
        Me.lblFileName.Location = New System.Drawing.Point(12, 5)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.Size = New System.Drawing.Size(672, 19)
        Me.lblFileName.TabIndex = 0
        Me.lblFileName.Text = "文件名"
        '
        'dlgSelectInsImageType_CW
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(694, 531)
        Me.Controls.Add(Me.lblFileName)
        Me.Controls.Add(Me.gbxRotate)
        Me.Controls.Add(Me.gbxTrim)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.gbxBWOrGray)
        Me.Controls.Add(Me.gbxLevel)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(710, 568)
        Me.Name = "dlgSelectInsImageType_CW"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "图像的设定"
        CType(Me.picImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmn.ResumeLayout(False)
        CType(Me.trbLevel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbxBWOrGray.ResumeLayout(False)
        Me.gbxBWOrGray.PerformLayout()
        Me.gbxLevel.ResumeLayout(False)
        Me.gbxLevel.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.pnlImage.ResumeLayout(False)
        Me.pnlImage.PerformLayout()
        Me.gbxRotate.ResumeLayout(False)
        Me.gbxTrim.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rdoBlackWhite As System.Windows.Forms.RadioButton
    Friend WithEvents rdoGrayScale As System.Windows.Forms.RadioButton
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents tip As System.Windows.Forms.ToolTip
    Friend WithEvents picImage As System.Windows.Forms.PictureBox
    Friend WithEvents trbLevel As System.Windows.Forms.TrackBar
    Friend WithEvents lblLevel As System.Windows.Forms.Label
    Friend WithEvents gbxBWOrGray As System.Windows.Forms.GroupBox
    Friend WithEvents gbxLevel As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents pnlImage As System.Windows.Forms.Panel
    Friend WithEvents cmn As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmiSetImageZoom As PatStoryCW.PatStoryCommon.ExToolStripMenuItem
    Friend WithEvents cmiRotateImage As PatStoryCW.PatStoryCommon.ExToolStripMenuItem
    Friend WithEvents cmiRotRight As PatStoryCW.PatStoryCommon.ExToolStripMenuItem
    Friend WithEvents cmiRotLeft As PatStoryCW.PatStoryCommon.ExToolStripMenuItem
    Friend WithEvents cmiRot180 As PatStoryCW.PatStoryCommon.ExToolStripMenuItem
    Friend WithEvents cmdTrimImage As System.Windows.Forms.Button
    Friend WithEvents cmdUndo As System.Windows.Forms.Button
    Friend WithEvents cboZoom As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmisepTrimImage As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmiTrimImage As PatStoryCW.PatStoryCommon.ExToolStripMenuItem
    Friend WithEvents gbxRotate As System.Windows.Forms.GroupBox
    Friend WithEvents cmdRot180 As System.Windows.Forms.Button
    Friend WithEvents cmdRotLeft As System.Windows.Forms.Button
    Friend WithEvents cmdRotRight As System.Windows.Forms.Button
    Friend WithEvents gbxTrim As System.Windows.Forms.GroupBox
    Friend WithEvents cmiUndo As PatStoryCW.PatStoryCommon.ExToolStripMenuItem
    Friend WithEvents lblWait As System.Windows.Forms.Label
    Friend WithEvents lblFileName As System.Windows.Forms.Label
End Class

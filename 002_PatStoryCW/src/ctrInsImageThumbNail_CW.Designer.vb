<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrInsImageThumbNail_CW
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
        Me.picImage = New System.Windows.Forms.PictureBox()
        Me.chkImport = New System.Windows.Forms.CheckBox()
        Me.lblFileName = New System.Windows.Forms.Label()
        Me.cmdRotate = New System.Windows.Forms.Button()
        Me.cmn = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmiRotRight = New PatStoryCW.PatStoryCommon.ExToolStripMenuItem()
        Me.cmiRotLeft = New PatStoryCW.PatStoryCommon.ExToolStripMenuItem()
        Me.cmiRot180 = New PatStoryCW.PatStoryCommon.ExToolStripMenuItem()
        Me.pnlImgNo = New System.Windows.Forms.Panel()
        Me.cboDocType = New System.Windows.Forms.ComboBox()
        Me.cboImageNo = New System.Windows.Forms.ComboBox()
        Me.cmdPreviewImage = New System.Windows.Forms.Button()
        Me.tip = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.picImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmn.SuspendLayout()
        Me.pnlImgNo.SuspendLayout()
        Me.SuspendLayout()
        '
        'picImage
        '
        Me.picImage.Dock = System.Windows.Forms.DockStyle.Top
        Me.picImage.Location = New System.Drawing.Point(0, 0)
        Me.picImage.Name = "picImage"
        Me.picImage.Size = New System.Drawing.Size(220, 186)
        Me.picImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picImage.TabIndex = 0
        Me.picImage.TabStop = False
        '
        'chkImport
        '
        Me.chkImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkImport.AutoSize = True
        Me.chkImport.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkImport.Location = New System.Drawing.Point(6, 210)
        Me.chkImport.Name = "chkImport"
        Me.chkImport.Size = New System.Drawing.Size(48, 16)
        Me.chkImport.TabIndex = 2
        Me.chkImport.Text = "读取"
        Me.chkImport.UseVisualStyleBackColor = True
        '
        'lblFileName
        '
        Me.lblFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblFileName.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblFileName.Location = New System.Drawing.Point(5, 189)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.Size = New System.Drawing.Size(212, 15)
        Me.lblFileName.TabIndex = 1
        Me.lblFileName.Text = "文件名"
        Me.lblFileName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdRotate
        '
        Me.cmdRotate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRotate.Location = New System.Drawing.Point(23, 230)
        Me.cmdRotate.Name = "cmdRotate"
        Me.cmdRotate.Size = New System.Drawing.Size(84, 22)
        Me.cmdRotate.TabIndex = 4
        Me.cmdRotate.TabStop = False
        Me.cmdRotate.Text = "旋转图像"
        Me.cmdRotate.UseVisualStyleBackColor = True
        '
        'cmn
        '
        Me.cmn.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmiRotRight, Me.cmiRotLeft, Me.cmiRot180})
        Me.cmn.Name = "cmsMenu"
        Me.cmn.Size = New System.Drawing.Size(126, 70)
        '
        'cmiRotRight
        '
        Me.cmiRotRight.Name = "cmiRotRight"
        Me.cmiRotRight.Size = New System.Drawing.Size(125, 22)
        Me.cmiRotRight.Text = "右90度(&R)"
        Me.cmiRotRight.Value = Nothing
        '
        'cmiRotLeft
        '
        Me.cmiRotLeft.Name = "cmiRotLeft"
        Me.cmiRotLeft.Size = New System.Drawing.Size(125, 22)
        Me.cmiRotLeft.Text = "左90度(&L)"
        Me.cmiRotLeft.Value = Nothing
        '
        'cmiRot180
        '
        Me.cmiRot180.Name = "cmiRot180"
        Me.cmiRot180.Size = New System.Drawing.Size(125, 22)
        Me.cmiRot180.Text = "180度(&V)"
        Me.cmiRot180.Value = Nothing
        '
        'pnlImgNo
        '
        Me.pnlImgNo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlImgNo.Controls.Add(Me.cboDocType)
        Me.pnlImgNo.Controls.Add(Me.cboImageNo)
        Me.pnlImgNo.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.pnlImgNo.Location = New System.Drawing.Point(55, 205)
        Me.pnlImgNo.Name = "pnlImgNo"
        Me.pnlImgNo.Size = New System.Drawing.Size(166, 25)
        Me.pnlImgNo.TabIndex = 3
        '
        'cboDocType
        '
        Me.cboDocType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDocType.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboDocType.FormattingEnabled = True
        Me.cboDocType.Location = New System.Drawing.Point(2, 2)
        Me.cboDocType.Name = "cboDocType"
        Me.cboDocType.Size = New System.Drawing.Size(84, 20)
        Me.cboDocType.TabIndex = 7
        '
        'cboImageNo
        '
        Me.cboImageNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboImageNo.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboImageNo.FormattingEnabled = True
        Me.cboImageNo.Location = New System.Drawing.Point(91, 2)
        Me.cboImageNo.Name = "cboImageNo"
        Me.cboImageNo.Size = New System.Drawing.Size(69, 20)
        Me.cboImageNo.TabIndex = 1
        '
        'cmdPreviewImage
        '
        Me.cmdPreviewImage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPreviewImage.Location = New System.Drawing.Point(107, 230)
        Me.cmdPreviewImage.Name = "cmdPreviewImage"
        Me.cmdPreviewImage.Size = New System.Drawing.Size(109, 22)
        Me.cmdPreviewImage.TabIndex = 5
        Me.cmdPreviewImage.Text = "图像的设定和剪切"
        Me.cmdPreviewImage.UseVisualStyleBackColor = True
        '
        'tip
        '
        Me.tip.ShowAlways = True
        '
        'ctrInsImageThumbNail_CW
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.cmdPreviewImage)
        Me.Controls.Add(Me.pnlImgNo)
        Me.Controls.Add(Me.lblFileName)
        Me.Controls.Add(Me.chkImport)
        Me.Controls.Add(Me.picImage)
        Me.Controls.Add(Me.cmdRotate)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "ctrInsImageThumbNail_CW"
        Me.Size = New System.Drawing.Size(220, 256)
        CType(Me.picImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmn.ResumeLayout(False)
        Me.pnlImgNo.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents picImage As PictureBox
    Friend WithEvents chkImport As CheckBox
    Friend WithEvents lblFileName As Label
    Friend WithEvents cmdRotate As Button
    Friend WithEvents cmn As ContextMenuStrip
    Friend WithEvents cmiRotRight As PatStoryCommon.ExToolStripMenuItem
    Friend WithEvents cmiRotLeft As PatStoryCommon.ExToolStripMenuItem
    Friend WithEvents cmiRot180 As PatStoryCommon.ExToolStripMenuItem
    Friend WithEvents pnlImgNo As Panel
    Friend WithEvents cmdPreviewImage As Button
    Friend WithEvents tip As ToolTip
    Friend WithEvents cboImageNo As ComboBox
    Friend WithEvents cboDocType As ComboBox
End Class

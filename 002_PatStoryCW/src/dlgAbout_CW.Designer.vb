<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgAbout_CW
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
    Friend WithEvents cmdOK As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgAbout_CW))
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.lblCopyright = New System.Windows.Forms.Label()
        Me.cmdInputProductKey = New System.Windows.Forms.Button()
        Me.lblLimitDate = New System.Windows.Forms.Label()
        Me.picLogo = New System.Windows.Forms.PictureBox()
        Me.lblAppTypeName = New System.Windows.Forms.Label()
        Me.tlpProductName = New System.Windows.Forms.TableLayoutPanel()
        Me.lblTrial = New System.Windows.Forms.Label()
        Me.lblProductName = New System.Windows.Forms.Label()
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tlpProductName.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdOK.Location = New System.Drawing.Point(177, 122)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(87, 23)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.Location = New System.Drawing.Point(82, 61)
        Me.lblVersion.Margin = New System.Windows.Forms.Padding(7, 0, 3, 0)
        Me.lblVersion.MaximumSize = New System.Drawing.Size(0, 17)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(67, 13)
        Me.lblVersion.TabIndex = 2
        Me.lblVersion.Text = "Version {0}"
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCopyright
        '
        Me.lblCopyright.AutoSize = True
        Me.lblCopyright.Location = New System.Drawing.Point(82, 79)
        Me.lblCopyright.Margin = New System.Windows.Forms.Padding(7, 0, 3, 0)
        Me.lblCopyright.MaximumSize = New System.Drawing.Size(0, 17)
        Me.lblCopyright.Name = "lblCopyright"
        Me.lblCopyright.Size = New System.Drawing.Size(61, 13)
        Me.lblCopyright.TabIndex = 3
        Me.lblCopyright.Text = "Copyright"
        Me.lblCopyright.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdInputProductKey
        '
        Me.cmdInputProductKey.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdInputProductKey.Location = New System.Drawing.Point(35, 122)
        Me.cmdInputProductKey.Name = "cmdInputProductKey"
        Me.cmdInputProductKey.Size = New System.Drawing.Size(136, 23)
        Me.cmdInputProductKey.TabIndex = 1
        Me.cmdInputProductKey.Text = "输入产品密钥"
        Me.cmdInputProductKey.Visible = False
        '
        'lblLimitDate
        '
        Me.lblLimitDate.AutoSize = True
        Me.lblLimitDate.Location = New System.Drawing.Point(82, 97)
        Me.lblLimitDate.Margin = New System.Windows.Forms.Padding(7, 0, 3, 0)
        Me.lblLimitDate.MaximumSize = New System.Drawing.Size(0, 17)
        Me.lblLimitDate.Name = "lblLimitDate"
        Me.lblLimitDate.Size = New System.Drawing.Size(66, 13)
        Me.lblLimitDate.TabIndex = 8
        Me.lblLimitDate.Text = "试用期限："
        Me.lblLimitDate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'picLogo
        '
        Me.picLogo.Image = CType(resources.GetObject("picLogo.Image"), System.Drawing.Image)
        Me.picLogo.Location = New System.Drawing.Point(19, 11)
        Me.picLogo.Name = "picLogo"
        Me.picLogo.Size = New System.Drawing.Size(48, 48)
        Me.picLogo.TabIndex = 0
        Me.picLogo.TabStop = False
        '
        'lblAppTypeName
        '
        Me.lblAppTypeName.AutoSize = True
        Me.lblAppTypeName.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblAppTypeName.Location = New System.Drawing.Point(80, 36)
        Me.lblAppTypeName.Margin = New System.Windows.Forms.Padding(7, 0, 3, 0)
        Me.lblAppTypeName.MaximumSize = New System.Drawing.Size(0, 17)
        Me.lblAppTypeName.Name = "lblAppTypeName"
        Me.lblAppTypeName.Size = New System.Drawing.Size(67, 15)
        Me.lblAppTypeName.TabIndex = 9
        Me.lblAppTypeName.Text = "产品名称"
        Me.lblAppTypeName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tlpProductName
        '
        Me.tlpProductName.AutoSize = True
        Me.tlpProductName.ColumnCount = 2
        Me.tlpProductName.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpProductName.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpProductName.Controls.Add(Me.lblTrial, 1, 0)
        Me.tlpProductName.Controls.Add(Me.lblProductName, 0, 0)
        Me.tlpProductName.Location = New System.Drawing.Point(73, 12)
        Me.tlpProductName.Name = "tlpProductName"
        Me.tlpProductName.RowCount = 1
        Me.tlpProductName.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpProductName.Size = New System.Drawing.Size(178, 21)
        Me.tlpProductName.TabIndex = 7
        '
        'lblTrial
        '
        Me.lblTrial.AutoSize = True
        Me.lblTrial.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTrial.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTrial.ForeColor = System.Drawing.Color.Red
        Me.lblTrial.Location = New System.Drawing.Point(88, 0)
        Me.lblTrial.Margin = New System.Windows.Forms.Padding(7, 0, 3, 0)
        Me.lblTrial.MaximumSize = New System.Drawing.Size(0, 17)
        Me.lblTrial.Name = "lblTrial"
        Me.lblTrial.Size = New System.Drawing.Size(87, 17)
        Me.lblTrial.TabIndex = 6
        Me.lblTrial.Text = "免费体验版"
        Me.lblTrial.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblProductName
        '
        Me.lblProductName.AutoSize = True
        Me.lblProductName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblProductName.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblProductName.Location = New System.Drawing.Point(7, 0)
        Me.lblProductName.Margin = New System.Windows.Forms.Padding(7, 0, 3, 0)
        Me.lblProductName.MaximumSize = New System.Drawing.Size(0, 17)
        Me.lblProductName.Name = "lblProductName"
        Me.lblProductName.Size = New System.Drawing.Size(71, 17)
        Me.lblProductName.TabIndex = 8
        Me.lblProductName.Text = "产品名称"
        Me.lblProductName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dlgAbout_CW
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdOK
        Me.ClientSize = New System.Drawing.Size(279, 157)
        Me.Controls.Add(Me.lblAppTypeName)
        Me.Controls.Add(Me.lblLimitDate)
        Me.Controls.Add(Me.tlpProductName)
        Me.Controls.Add(Me.cmdInputProductKey)
        Me.Controls.Add(Me.lblCopyright)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.picLogo)
        Me.Controls.Add(Me.cmdOK)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgAbout_CW"
        Me.Padding = New System.Windows.Forms.Padding(10, 9, 10, 9)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "版本信息"
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tlpProductName.ResumeLayout(False)
        Me.tlpProductName.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents picLogo As System.Windows.Forms.PictureBox
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents lblCopyright As System.Windows.Forms.Label
    Friend WithEvents cmdInputProductKey As System.Windows.Forms.Button
    Friend WithEvents lblLimitDate As System.Windows.Forms.Label
    Friend WithEvents lblAppTypeName As System.Windows.Forms.Label
    Friend WithEvents tlpProductName As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblTrial As System.Windows.Forms.Label
    Friend WithEvents lblProductName As System.Windows.Forms.Label

End Class

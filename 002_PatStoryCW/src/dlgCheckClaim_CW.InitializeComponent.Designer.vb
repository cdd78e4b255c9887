Partial Class dlgCheckClaim_CW
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle36 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle30 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle24 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle25 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle26 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle32 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle31 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle20 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgCheckClaim_CW))
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.tvwClaim = New System.Windows.Forms.TreeView()
        Me.cmdRefresh = New System.Windows.Forms.Button()
        Me.lblTreeMsg = New System.Windows.Forms.Label()
        Me.tip = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmnClaimMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmiShowClaim = New PatStoryCW.PatStoryCommon.ExToolStripMenuItem()
        Me.tabCheckClaim = New System.Windows.Forms.TabControl()
        Me.tpgClaimTree = New System.Windows.Forms.TabPage()
        Me.spcClaimPnl = New System.Windows.Forms.SplitContainer()
        Me.pnlClaimTree = New System.Windows.Forms.Panel()
        Me.chkGroupCategory = New System.Windows.Forms.CheckBox()
        Me.pnlErr_Title = New System.Windows.Forms.Panel()
        Me.lblErr2 = New System.Windows.Forms.Label()
        Me.lblErr = New System.Windows.Forms.Label()
        Me.cmdPrintTree = New System.Windows.Forms.Button()
        Me.pnlTree = New System.Windows.Forms.Panel()
        Me.dgvErr = New System.Windows.Forms.DataGridView()
        Me.COL_CLAIM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_MSG = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_KEYWORD = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmnErr = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmiShowClaim_Err = New PatStoryCW.PatStoryCommon.ExToolStripMenuItem()
        Me.tpgCheckClaimWordsEtc = New System.Windows.Forms.TabPage()
        Me.cboSort_Words = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cboForm_CheckClaimWordsEtc = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.tabCheckWordsEtc = New System.Windows.Forms.TabControl()
        Me.tpgWord = New System.Windows.Forms.TabPage()
        Me.cmdShowWordOnDoc = New System.Windows.Forms.Button()
        Me.lblMsg_Word = New System.Windows.Forms.Label()
        Me.dgvWords = New System.Windows.Forms.DataGridView()
        Me.COL_WORD = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_COUNT_WORD = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmnClaimWords_dgv = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmiShowWordsOnDoc_dgv = New PatStoryCW.PatStoryCommon.ExToolStripMenuItem()
        Me.cmiShowWordsOnClaim_dgv = New PatStoryCW.PatStoryCommon.ExToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmiCheckKeyWord_dgv = New PatStoryCW.PatStoryCommon.ExToolStripMenuItem()
        Me.lblWordsMsg = New System.Windows.Forms.Label()
        Me.tpgBatchCheck = New System.Windows.Forms.TabPage()
        Me.lblMsg_Batch = New System.Windows.Forms.Label()
        Me.dgvMsg = New System.Windows.Forms.DataGridView()
        Me.DGV_CHECK = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.COL_DOC_ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_ITEM_ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_DOC_NAME = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_ITEM_NAME = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_ITEM_MSG = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_PARA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_EXACT = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tpgRepeat = New System.Windows.Forms.TabPage()
        Me.cmdShowDoc_Rep = New System.Windows.Forms.Button()
        Me.cmdPasteSignNameOnDoc = New System.Windows.Forms.Button()
        Me.dgvRepeat = New System.Windows.Forms.DataGridView()
        Me.COL_SIGN_REP = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_NAME_REP = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_BASE_TEXT = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmnRep = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmiShowSelectedSignName = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiShowSameAsSelected = New System.Windows.Forms.ToolStripMenuItem()
        Me.tpgFluctuation = New System.Windows.Forms.TabPage()
        Me.dgvFluctuation = New System.Windows.Forms.DataGridView()
        Me.COL_BASE_WORD = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_SIMILAR_WORD = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.pnlUnmatchPart = New System.Windows.Forms.Panel()
        Me.rdoUnmatchLast = New System.Windows.Forms.RadioButton()
        Me.rdoUnmatchFirst = New System.Windows.Forms.RadioButton()
        Me.rdoUnmatchMiddle = New System.Windows.Forms.RadioButton()
        Me.chkUnmatchPart = New System.Windows.Forms.CheckBox()
        Me.pnlLengthDiff = New System.Windows.Forms.Panel()
        Me.lblLengthDiff_Num = New System.Windows.Forms.Label()
        Me.numFilterLengthDiff = New System.Windows.Forms.NumericUpDown()
        Me.chkIgnoreUnmatchSymbol = New System.Windows.Forms.CheckBox()
        Me.pnlFilterMinLength = New System.Windows.Forms.Panel()
        Me.numFilterMinLength = New System.Windows.Forms.NumericUpDown()
        Me.lblFilterMinLength = New System.Windows.Forms.Label()
        Me.lblFilterMinLength_Num = New System.Windows.Forms.Label()
        Me.cboSort_Fluctuation = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chkShowWordLengthDiff = New System.Windows.Forms.CheckBox()
        Me.chkOnlyHilight = New System.Windows.Forms.CheckBox()
        Me.pnlFilterMaxUnmatch = New System.Windows.Forms.Panel()
        Me.numFilterMaxUnmatch = New System.Windows.Forms.NumericUpDown()
        Me.lblFilterMaxUnmatch = New System.Windows.Forms.Label()
        Me.lblFilterMaxUnmatch_Num = New System.Windows.Forms.Label()
        Me.cmdSetUp = New System.Windows.Forms.Button()
        Me.cmnClaimWords = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmiShowWordsOnDoc = New PatStoryCW.PatStoryCommon.ExToolStripMenuItem()
        Me.cmiShowWordsOnClaim = New PatStoryCW.PatStoryCommon.ExToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmiCheckKeyWord = New PatStoryCW.PatStoryCommon.ExToolStripMenuItem()
        Me.pdcTree = New System.Drawing.Printing.PrintDocument()
        Me.chkAllAboveWord = New System.Windows.Forms.CheckBox()
        Me.cmdExportListCSV = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ctrPM = New PatStoryCW.ctrPartialMatch_CW()
        Me.DataGridViewTextBoxColumn17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmnClaimMenu.SuspendLayout()
        Me.tabCheckClaim.SuspendLayout()
        Me.tpgClaimTree.SuspendLayout()
        CType(Me.spcClaimPnl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spcClaimPnl.Panel1.SuspendLayout()
        Me.spcClaimPnl.Panel2.SuspendLayout()
        Me.spcClaimPnl.SuspendLayout()
        Me.pnlClaimTree.SuspendLayout()
        Me.pnlErr_Title.SuspendLayout()
        Me.pnlTree.SuspendLayout()
        CType(Me.dgvErr, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmnErr.SuspendLayout()
        Me.tpgCheckClaimWordsEtc.SuspendLayout()
        Me.tabCheckWordsEtc.SuspendLayout()
        Me.tpgWord.SuspendLayout()
        CType(Me.dgvWords, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmnClaimWords_dgv.SuspendLayout()
        Me.tpgBatchCheck.SuspendLayout()
        CType(Me.dgvMsg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpgRepeat.SuspendLayout()
        CType(Me.dgvRepeat, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmnRep.SuspendLayout()
        Me.tpgFluctuation.SuspendLayout()
        CType(Me.dgvFluctuation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.pnlUnmatchPart.SuspendLayout()
        Me.pnlLengthDiff.SuspendLayout()
        CType(Me.numFilterLengthDiff, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFilterMinLength.SuspendLayout()
        CType(Me.numFilterMinLength, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFilterMaxUnmatch.SuspendLayout()
        CType(Me.numFilterMaxUnmatch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmnClaimWords.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Location = New System.Drawing.Point(497, 519)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(72, 32)
        Me.cmdClose.TabIndex = 53
        Me.cmdClose.Text = "关闭"
        '
        'tvwClaim
        '
        Me.tvwClaim.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tvwClaim.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwClaim.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.tvwClaim.Indent = 64
        Me.tvwClaim.Location = New System.Drawing.Point(0, 0)
        Me.tvwClaim.Margin = New System.Windows.Forms.Padding(5)
        Me.tvwClaim.Name = "tvwClaim"
        Me.tvwClaim.ShowNodeToolTips = True
        Me.tvwClaim.Size = New System.Drawing.Size(556, 208)
        Me.tvwClaim.TabIndex = 1
        Me.tvwClaim.TabStop = False
        '
        'cmdRefresh
        '
        Me.cmdRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRefresh.Location = New System.Drawing.Point(425, 519)
        Me.cmdRefresh.Name = "cmdRefresh"
        Me.cmdRefresh.Size = New System.Drawing.Size(72, 32)
        Me.cmdRefresh.TabIndex = 52
        Me.cmdRefresh.Text = "再显示"
        '
        'lblTreeMsg
        '
        Me.lblTreeMsg.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblTreeMsg.Font = New System.Drawing.Font("Microsoft YaHei", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTreeMsg.Location = New System.Drawing.Point(136, 26)
        Me.lblTreeMsg.Name = "lblTreeMsg"
        Me.lblTreeMsg.Size = New System.Drawing.Size(320, 38)
        Me.lblTreeMsg.TabIndex = 12
        Me.lblTreeMsg.Text = "没有输入权利要求。"
        Me.lblTreeMsg.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblTreeMsg.Visible = False
        '
        'tip
        '
        Me.tip.ShowAlways = True
        '
        'cmnClaimMenu
        '
        Me.cmnClaimMenu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.cmnClaimMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmiShowClaim})
        Me.cmnClaimMenu.Name = "cmsMenu"
        Me.cmnClaimMenu.Size = New System.Drawing.Size(164, 26)
        '
        'cmiShowClaim
        '
        Me.cmiShowClaim.Font = New System.Drawing.Font("Microsoft YaHei", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmiShowClaim.Name = "cmiShowClaim"
        Me.cmiShowClaim.Size = New System.Drawing.Size(163, 22)
        Me.cmiShowClaim.Text = "显示权利要求(&C)"
        Me.cmiShowClaim.Value = Nothing
        '
        'tabCheckClaim
        '
        Me.tabCheckClaim.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabCheckClaim.Controls.Add(Me.tpgClaimTree)
        Me.tabCheckClaim.Controls.Add(Me.tpgCheckClaimWordsEtc)
        Me.tabCheckClaim.Controls.Add(Me.tpgBatchCheck)
        Me.tabCheckClaim.Controls.Add(Me.tpgRepeat)
        Me.tabCheckClaim.Controls.Add(Me.tpgFluctuation)
        Me.tabCheckClaim.Location = New System.Drawing.Point(3, 27)
        Me.tabCheckClaim.Name = "tabCheckClaim"
        Me.tabCheckClaim.SelectedIndex = 0
        Me.tabCheckClaim.Size = New System.Drawing.Size(568, 492)
        Me.tabCheckClaim.TabIndex = 2
        '
        'tpgClaimTree
        '
        Me.tpgClaimTree.Controls.Add(Me.lblTreeMsg)
        Me.tpgClaimTree.Controls.Add(Me.spcClaimPnl)
        Me.tpgClaimTree.Location = New System.Drawing.Point(4, 28)
        Me.tpgClaimTree.Name = "tpgClaimTree"
        Me.tpgClaimTree.Size = New System.Drawing.Size(560, 460)
        Me.tpgClaimTree.TabIndex = 0
        Me.tpgClaimTree.Text = "权利要求树"
        Me.tpgClaimTree.UseVisualStyleBackColor = True
        '
        'spcClaimPnl
        '
        Me.spcClaimPnl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.spcClaimPnl.Location = New System.Drawing.Point(-4, 3)
        Me.spcClaimPnl.Name = "spcClaimPnl"
        Me.spcClaimPnl.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spcClaimPnl.Panel1
        '
        Me.spcClaimPnl.Panel1.Controls.Add(Me.pnlClaimTree)
        '
        'spcClaimPnl.Panel2
        '
        Me.spcClaimPnl.Panel2.Controls.Add(Me.dgvErr)
        Me.spcClaimPnl.Size = New System.Drawing.Size(564, 454)
        Me.spcClaimPnl.SplitterDistance = 262
        Me.spcClaimPnl.TabIndex = 42
        '
        'pnlClaimTree
        '
        Me.pnlClaimTree.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlClaimTree.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.pnlClaimTree.BackColor = System.Drawing.SystemColors.Control
        Me.pnlClaimTree.Controls.Add(Me.chkGroupCategory)
        Me.pnlClaimTree.Controls.Add(Me.pnlErr_Title)
        Me.pnlClaimTree.Controls.Add(Me.cmdPrintTree)
        Me.pnlClaimTree.Controls.Add(Me.pnlTree)
        Me.pnlClaimTree.Location = New System.Drawing.Point(4, 0)
        Me.pnlClaimTree.Name = "pnlClaimTree"
        Me.pnlClaimTree.Size = New System.Drawing.Size(560, 259)
        Me.pnlClaimTree.TabIndex = 1
        Me.pnlClaimTree.TabStop = True
        '
        'chkGroupCategory
        '
        Me.chkGroupCategory.AutoSize = True
        Me.chkGroupCategory.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.chkGroupCategory.Location = New System.Drawing.Point(3, 1)
        Me.chkGroupCategory.Name = "chkGroupCategory"
        Me.chkGroupCategory.Size = New System.Drawing.Size(158, 23)
        Me.chkGroupCategory.TabIndex = 1
        Me.chkGroupCategory.Text = "权利要求树按类别分组"
        Me.chkGroupCategory.UseVisualStyleBackColor = True
        Me.chkGroupCategory.Visible = False
        '
        'pnlErr_Title
        '
        Me.pnlErr_Title.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlErr_Title.Controls.Add(Me.lblErr2)
        Me.pnlErr_Title.Controls.Add(Me.lblErr)
        Me.pnlErr_Title.Location = New System.Drawing.Point(3, 240)
        Me.pnlErr_Title.Name = "pnlErr_Title"
        Me.pnlErr_Title.Size = New System.Drawing.Size(266, 18)
        Me.pnlErr_Title.TabIndex = 2
        '
        'lblErr2
        '
        Me.lblErr2.AutoSize = True
        Me.lblErr2.Location = New System.Drawing.Point(42, 0)
        Me.lblErr2.Name = "lblErr2"
        Me.lblErr2.Size = New System.Drawing.Size(87, 19)
        Me.lblErr2.TabIndex = 41
        Me.lblErr2.Text = "表示警告信息"
        '
        'lblErr
        '
        Me.lblErr.BackColor = System.Drawing.Color.Red
        Me.lblErr.Font = New System.Drawing.Font("Microsoft YaHei", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblErr.ForeColor = System.Drawing.Color.White
        Me.lblErr.Location = New System.Drawing.Point(3, 0)
        Me.lblErr.Name = "lblErr"
        Me.lblErr.Size = New System.Drawing.Size(38, 20)
        Me.lblErr.TabIndex = 40
        Me.lblErr.Text = "红色"
        Me.lblErr.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdPrintTree
        '
        Me.cmdPrintTree.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPrintTree.Enabled = False
        Me.cmdPrintTree.Location = New System.Drawing.Point(441, 236)
        Me.cmdPrintTree.Name = "cmdPrintTree"
        Me.cmdPrintTree.Size = New System.Drawing.Size(120, 23)
        Me.cmdPrintTree.TabIndex = 3
        Me.cmdPrintTree.Text = "打印权利要求树"
        Me.cmdPrintTree.Visible = False
        '
        'pnlTree
        '
        Me.pnlTree.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlTree.BackColor = System.Drawing.SystemColors.Window
        Me.pnlTree.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlTree.Controls.Add(Me.tvwClaim)
        Me.pnlTree.Location = New System.Drawing.Point(1, 24)
        Me.pnlTree.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlTree.Name = "pnlTree"
        Me.pnlTree.Size = New System.Drawing.Size(560, 212)
        Me.pnlTree.TabIndex = 2
        '
        'dgvErr
        '
        Me.dgvErr.AllowUserToAddRows = False
        Me.dgvErr.AllowUserToDeleteRows = False
        Me.dgvErr.AllowUserToResizeRows = False
        Me.dgvErr.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvErr.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        Me.dgvErr.BackgroundColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft YaHei", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvErr.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvErr.ColumnHeadersHeight = 25
        Me.dgvErr.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvErr.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_CLAIM, Me.COL_MSG, Me.COL_KEYWORD})
        Me.dgvErr.ContextMenuStrip = Me.cmnErr
        Me.dgvErr.Location = New System.Drawing.Point(4, 3)
        Me.dgvErr.Name = "dgvErr"
        Me.dgvErr.ReadOnly = True
        Me.dgvErr.RowHeadersVisible = False
        Me.dgvErr.RowHeadersWidth = 20
        Me.dgvErr.RowTemplate.Height = 21
        Me.dgvErr.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvErr.ShowCellToolTips = False
        Me.dgvErr.Size = New System.Drawing.Size(557, 173)
        Me.dgvErr.TabIndex = 39
        Me.dgvErr.TabStop = False
        '
        'COL_CLAIM
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.COL_CLAIM.DefaultCellStyle = DataGridViewCellStyle2
        Me.COL_CLAIM.HeaderText = "权利要求"
        Me.COL_CLAIM.Name = "COL_CLAIM"
        Me.COL_CLAIM.ReadOnly = True
        Me.COL_CLAIM.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_CLAIM.Width = 80
        '
        'COL_MSG
        '
        Me.COL_MSG.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.COL_MSG.DefaultCellStyle = DataGridViewCellStyle6
        Me.COL_MSG.HeaderText = "警告信息"
        Me.COL_MSG.Name = "COL_MSG"
        Me.COL_MSG.ReadOnly = True
        Me.COL_MSG.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'COL_KEYWORD
        '
        Me.COL_KEYWORD.HeaderText = "关键字"
        Me.COL_KEYWORD.Name = "COL_KEYWORD"
        Me.COL_KEYWORD.ReadOnly = True
        Me.COL_KEYWORD.Visible = False
        '
        'cmnErr
        '
        Me.cmnErr.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.cmnErr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmiShowClaim_Err})
        Me.cmnErr.Name = "cmsMenu"
        Me.cmnErr.Size = New System.Drawing.Size(164, 26)
        '
        'cmiShowClaim_Err
        '
        Me.cmiShowClaim_Err.Font = New System.Drawing.Font("Microsoft YaHei", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmiShowClaim_Err.Name = "cmiShowClaim_Err"
        Me.cmiShowClaim_Err.Size = New System.Drawing.Size(163, 22)
        Me.cmiShowClaim_Err.Text = "显示权利要求(&C)"
        Me.cmiShowClaim_Err.Value = Nothing
        '
        'tpgCheckClaimWordsEtc
        '
        Me.tpgCheckClaimWordsEtc.BackColor = System.Drawing.SystemColors.Control
        Me.tpgCheckClaimWordsEtc.Controls.Add(Me.cboSort_Words)
        Me.tpgCheckClaimWordsEtc.Controls.Add(Me.Label6)
        Me.tpgCheckClaimWordsEtc.Controls.Add(Me.cboForm_CheckClaimWordsEtc)
        Me.tpgCheckClaimWordsEtc.Controls.Add(Me.Label5)
        Me.tpgCheckClaimWordsEtc.Controls.Add(Me.tabCheckWordsEtc)
        Me.tpgCheckClaimWordsEtc.Controls.Add(Me.lblWordsMsg)
        Me.tpgCheckClaimWordsEtc.Location = New System.Drawing.Point(4, 28)
        Me.tpgCheckClaimWordsEtc.Name = "tpgCheckClaimWordsEtc"
        Me.tpgCheckClaimWordsEtc.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgCheckClaimWordsEtc.Size = New System.Drawing.Size(560, 460)
        Me.tpgCheckClaimWordsEtc.TabIndex = 4
        Me.tpgCheckClaimWordsEtc.Text = "语句检查"
        '
        'cboSort_Words
        '
        Me.cboSort_Words.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSort_Words.FormattingEnabled = True
        Me.cboSort_Words.Location = New System.Drawing.Point(408, 3)
        Me.cboSort_Words.Name = "cboSort_Words"
        Me.cboSort_Words.Size = New System.Drawing.Size(116, 27)
        Me.cboSort_Words.TabIndex = 3
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft YaHei", 9.75!)
        Me.Label6.Location = New System.Drawing.Point(339, 7)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(74, 19)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "显示顺序："
        '
        'cboForm_CheckClaimWordsEtc
        '
        Me.cboForm_CheckClaimWordsEtc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboForm_CheckClaimWordsEtc.FormattingEnabled = True
        Me.cboForm_CheckClaimWordsEtc.Location = New System.Drawing.Point(214, 3)
        Me.cboForm_CheckClaimWordsEtc.Name = "cboForm_CheckClaimWordsEtc"
        Me.cboForm_CheckClaimWordsEtc.Size = New System.Drawing.Size(116, 27)
        Me.cboForm_CheckClaimWordsEtc.TabIndex = 1
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft YaHei", 9.75!)
        Me.Label5.Location = New System.Drawing.Point(173, 7)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(48, 19)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "对象："
        '
        'tabCheckWordsEtc
        '
        Me.tabCheckWordsEtc.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabCheckWordsEtc.Controls.Add(Me.tpgWord)
        Me.tabCheckWordsEtc.Location = New System.Drawing.Point(3, 7)
        Me.tabCheckWordsEtc.Name = "tabCheckWordsEtc"
        Me.tabCheckWordsEtc.SelectedIndex = 0
        Me.tabCheckWordsEtc.Size = New System.Drawing.Size(556, 442)
        Me.tabCheckWordsEtc.TabIndex = 4
        '
        'tpgWord
        '
        Me.tpgWord.Controls.Add(Me.cmdShowWordOnDoc)
        Me.tpgWord.Controls.Add(Me.lblMsg_Word)
        Me.tpgWord.Controls.Add(Me.dgvWords)
        Me.tpgWord.Location = New System.Drawing.Point(4, 28)
        Me.tpgWord.Name = "tpgWord"
        Me.tpgWord.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgWord.Size = New System.Drawing.Size(548, 410)
        Me.tpgWord.TabIndex = 0
        Me.tpgWord.Text = "语句"
        '
        'cmdShowWordOnDoc
        '
        Me.cmdShowWordOnDoc.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdShowWordOnDoc.Location = New System.Drawing.Point(353, 493)
        Me.cmdShowWordOnDoc.Name = "cmdShowWordOnDoc"
        Me.cmdShowWordOnDoc.Size = New System.Drawing.Size(192, 26)
        Me.cmdShowWordOnDoc.TabIndex = 1
        Me.cmdShowWordOnDoc.Text = "显示被选择语句的记载位置"
        '
        'lblMsg_Word
        '
        Me.lblMsg_Word.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblMsg_Word.AutoSize = True
        Me.lblMsg_Word.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMsg_Word.Location = New System.Drawing.Point(172, 246)
        Me.lblMsg_Word.Name = "lblMsg_Word"
        Me.lblMsg_Word.Size = New System.Drawing.Size(130, 15)
        Me.lblMsg_Word.TabIndex = 15
        Me.lblMsg_Word.Text = "未输入权利要求。"
        Me.lblMsg_Word.Visible = False
        '
        'dgvWords
        '
        Me.dgvWords.AllowUserToAddRows = False
        Me.dgvWords.AllowUserToDeleteRows = False
        Me.dgvWords.AllowUserToResizeRows = False
        Me.dgvWords.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvWords.BackgroundColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft YaHei", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvWords.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.dgvWords.ColumnHeadersHeight = 45
        Me.dgvWords.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvWords.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_WORD, Me.COL_COUNT_WORD})
        Me.dgvWords.ContextMenuStrip = Me.cmnClaimWords_dgv
        Me.dgvWords.Location = New System.Drawing.Point(3, 3)
        Me.dgvWords.Name = "dgvWords"
        Me.dgvWords.RowHeadersVisible = False
        Me.dgvWords.RowHeadersWidth = 20
        Me.dgvWords.RowTemplate.Height = 21
        Me.dgvWords.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvWords.ShowCellToolTips = False
        Me.dgvWords.Size = New System.Drawing.Size(542, 407)
        Me.dgvWords.TabIndex = 0
        Me.dgvWords.TabStop = False
        '
        'COL_WORD
        '
        Me.COL_WORD.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.COL_WORD.HeaderText = "权利要求内的语句"
        Me.COL_WORD.Name = "COL_WORD"
        Me.COL_WORD.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'COL_COUNT_WORD
        '
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle8.NullValue = Nothing
        Me.COL_COUNT_WORD.DefaultCellStyle = DataGridViewCellStyle8
        Me.COL_COUNT_WORD.HeaderText = "对象内" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "出现次数"
        Me.COL_COUNT_WORD.Name = "COL_COUNT_WORD"
        Me.COL_COUNT_WORD.ReadOnly = True
        Me.COL_COUNT_WORD.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'cmnClaimWords_dgv
        '
        Me.cmnClaimWords_dgv.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.cmnClaimWords_dgv.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmiShowWordsOnDoc_dgv, Me.cmiShowWordsOnClaim_dgv, Me.ToolStripSeparator1, Me.cmiCheckKeyWord_dgv})
        Me.cmnClaimWords_dgv.Name = "cmsMenu"
        Me.cmnClaimWords_dgv.Size = New System.Drawing.Size(248, 76)
        '
        'cmiShowWordsOnDoc_dgv
        '
        Me.cmiShowWordsOnDoc_dgv.Font = New System.Drawing.Font("Microsoft YaHei", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cmiShowWordsOnDoc_dgv.Name = "cmiShowWordsOnDoc_dgv"
        Me.cmiShowWordsOnDoc_dgv.Size = New System.Drawing.Size(247, 22)
        Me.cmiShowWordsOnDoc_dgv.Text = "显示说明书中的记载位置(&S)"
        Me.cmiShowWordsOnDoc_dgv.Value = Nothing
        '
        'cmiShowWordsOnClaim_dgv
        '
        Me.cmiShowWordsOnClaim_dgv.Font = New System.Drawing.Font("Microsoft YaHei", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cmiShowWordsOnClaim_dgv.Name = "cmiShowWordsOnClaim_dgv"
        Me.cmiShowWordsOnClaim_dgv.Size = New System.Drawing.Size(247, 22)
        Me.cmiShowWordsOnClaim_dgv.Text = "显示权利要求书中的记载位置(&C)"
        Me.cmiShowWordsOnClaim_dgv.Value = Nothing
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(244, 6)
        '
        'cmiCheckKeyWord_dgv
        '
        Me.cmiCheckKeyWord_dgv.Enabled = False
        Me.cmiCheckKeyWord_dgv.Font = New System.Drawing.Font("Microsoft YaHei", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cmiCheckKeyWord_dgv.Name = "cmiCheckKeyWord_dgv"
        Me.cmiCheckKeyWord_dgv.Size = New System.Drawing.Size(247, 22)
        Me.cmiCheckKeyWord_dgv.Text = "检查关键字(&K)"
        Me.cmiCheckKeyWord_dgv.Value = Nothing
        '
        'lblWordsMsg
        '
        Me.lblWordsMsg.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblWordsMsg.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblWordsMsg.Location = New System.Drawing.Point(121, 201)
        Me.lblWordsMsg.Name = "lblWordsMsg"
        Me.lblWordsMsg.Size = New System.Drawing.Size(320, 16)
        Me.lblWordsMsg.TabIndex = 13
        Me.lblWordsMsg.Text = "未输入权利要求。"
        Me.lblWordsMsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblWordsMsg.Visible = False
        '
        'tpgBatchCheck
        '
        Me.tpgBatchCheck.BackColor = System.Drawing.SystemColors.Control
        Me.tpgBatchCheck.Controls.Add(Me.lblMsg_Batch)
        Me.tpgBatchCheck.Controls.Add(Me.dgvMsg)
        Me.tpgBatchCheck.Location = New System.Drawing.Point(4, 28)
        Me.tpgBatchCheck.Name = "tpgBatchCheck"
        Me.tpgBatchCheck.Size = New System.Drawing.Size(560, 460)
        Me.tpgBatchCheck.TabIndex = 5
        Me.tpgBatchCheck.Text = "基本信息检查"
        '
        'lblMsg_Batch
        '
        Me.lblMsg_Batch.AutoSize = True
        Me.lblMsg_Batch.BackColor = System.Drawing.SystemColors.Control
        Me.lblMsg_Batch.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMsg_Batch.Location = New System.Drawing.Point(249, 211)
        Me.lblMsg_Batch.Name = "lblMsg_Batch"
        Me.lblMsg_Batch.Size = New System.Drawing.Size(49, 19)
        Me.lblMsg_Batch.TabIndex = 3
        Me.lblMsg_Batch.Text = "信息"
        Me.lblMsg_Batch.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblMsg_Batch.Visible = False
        '
        'dgvMsg
        '
        Me.dgvMsg.AllowUserToAddRows = False
        Me.dgvMsg.AllowUserToDeleteRows = False
        Me.dgvMsg.AllowUserToResizeRows = False
        Me.dgvMsg.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        Me.dgvMsg.BackgroundColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle30.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle30.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle30.Font = New System.Drawing.Font("Microsoft YaHei", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle30.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle30.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle30.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle30.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvMsg.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle30
        Me.dgvMsg.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvMsg.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DGV_CHECK, Me.COL_DOC_ID, Me.COL_ITEM_ID, Me.COL_DOC_NAME, Me.COL_ITEM_NAME, Me.COL_ITEM_MSG, Me.COL_PARA, Me.COL_EXACT})
        Me.dgvMsg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvMsg.Location = New System.Drawing.Point(0, 0)
        Me.dgvMsg.Name = "dgvMsg"
        Me.dgvMsg.RowHeadersVisible = False
        Me.dgvMsg.RowTemplate.Height = 21
        Me.dgvMsg.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvMsg.Size = New System.Drawing.Size(560, 460)
        Me.dgvMsg.TabIndex = 2
        '
        'DGV_CHECK
        '
        Me.DGV_CHECK.HeaderText = "输出对象"
        Me.DGV_CHECK.Name = "DGV_CHECK"
        Me.DGV_CHECK.Width = 50
        '
        'COL_DOC_ID
        '
        Me.COL_DOC_ID.FillWeight = 90.0!
        Me.COL_DOC_ID.HeaderText = "文件ID"
        Me.COL_DOC_ID.Name = "COL_DOC_ID"
        Me.COL_DOC_ID.ReadOnly = True
        Me.COL_DOC_ID.Visible = False
        Me.COL_DOC_ID.Width = 90
        '
        'COL_ITEM_ID
        '
        Me.COL_ITEM_ID.HeaderText = CBO_ID_KEY
        Me.COL_ITEM_ID.Name = "COL_ITEM_ID"
        Me.COL_ITEM_ID.ReadOnly = True
        Me.COL_ITEM_ID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_ITEM_ID.Visible = False
        '
        'COL_DOC_NAME
        '
        DataGridViewCellStyle17.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.COL_DOC_NAME.DefaultCellStyle = DataGridViewCellStyle17
        Me.COL_DOC_NAME.FillWeight = 84.0!
        Me.COL_DOC_NAME.HeaderText = "文件名"
        Me.COL_DOC_NAME.Name = "COL_DOC_NAME"
        Me.COL_DOC_NAME.ReadOnly = True
        Me.COL_DOC_NAME.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_DOC_NAME.Width = 84
        '
        'COL_ITEM_NAME
        '
        DataGridViewCellStyle16.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.COL_ITEM_NAME.DefaultCellStyle = DataGridViewCellStyle16
        Me.COL_ITEM_NAME.HeaderText = "项目"
        Me.COL_ITEM_NAME.Name = "COL_ITEM_NAME"
        Me.COL_ITEM_NAME.ReadOnly = True
        Me.COL_ITEM_NAME.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_ITEM_NAME.Width = 120
        '
        'COL_ITEM_MSG
        '
        Me.COL_ITEM_MSG.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle18.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.COL_ITEM_MSG.DefaultCellStyle = DataGridViewCellStyle18
        Me.COL_ITEM_MSG.HeaderText = "警告信息"
        Me.COL_ITEM_MSG.Name = "COL_ITEM_MSG"
        Me.COL_ITEM_MSG.ReadOnly = True
        Me.COL_ITEM_MSG.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.COL_ITEM_MSG.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'COL_PARA
        '
        Me.COL_PARA.HeaderText = "参数"
        Me.COL_PARA.Name = "COL_PARA"
        Me.COL_PARA.ReadOnly = True
        Me.COL_PARA.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_PARA.Visible = False
        '
        'COL_EXACT
        '
        Me.COL_EXACT.HeaderText = "完全一致"
        Me.COL_EXACT.Name = "COL_EXACT"
        Me.COL_EXACT.ReadOnly = True
        Me.COL_EXACT.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.COL_EXACT.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_EXACT.Visible = False
        '
        'tpgRepeat
        '
        Me.tpgRepeat.BackColor = System.Drawing.SystemColors.Control
        Me.tpgRepeat.Controls.Add(Me.cmdShowDoc_Rep)
        Me.tpgRepeat.Controls.Add(Me.cmdPasteSignNameOnDoc)
        Me.tpgRepeat.Controls.Add(Me.dgvRepeat)
        Me.tpgRepeat.Location = New System.Drawing.Point(4, 28)
        Me.tpgRepeat.Name = "tpgRepeat"
        Me.tpgRepeat.Size = New System.Drawing.Size(560, 460)
        Me.tpgRepeat.TabIndex = 6
        Me.tpgRepeat.Text = "正文中的符号和名称的重复检查"
        '
        'cmdShowDoc_Rep
        '
        Me.cmdShowDoc_Rep.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdShowDoc_Rep.Location = New System.Drawing.Point(406, 430)
        Me.cmdShowDoc_Rep.Name = "cmdShowDoc_Rep"
        Me.cmdShowDoc_Rep.Size = New System.Drawing.Size(150, 27)
        Me.cmdShowDoc_Rep.TabIndex = 5
        Me.cmdShowDoc_Rep.Text = "显示符号记载位置"
        Me.cmdShowDoc_Rep.UseVisualStyleBackColor = True
        '
        'cmdPasteSignNameOnDoc
        '
        Me.cmdPasteSignNameOnDoc.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdPasteSignNameOnDoc.Location = New System.Drawing.Point(5, 430)
        Me.cmdPasteSignNameOnDoc.Name = "cmdPasteSignNameOnDoc"
        Me.cmdPasteSignNameOnDoc.Size = New System.Drawing.Size(217, 27)
        Me.cmdPasteSignNameOnDoc.TabIndex = 4
        Me.cmdPasteSignNameOnDoc.Text = "将列表内容粘贴到【符号的说明】"
        Me.cmdPasteSignNameOnDoc.UseVisualStyleBackColor = True
        '
        'dgvRepeat
        '
        Me.dgvRepeat.AllowUserToAddRows = False
        Me.dgvRepeat.AllowUserToDeleteRows = False
        Me.dgvRepeat.AllowUserToResizeRows = False
        Me.dgvRepeat.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvRepeat.BackgroundColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft YaHei", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        Me.dgvRepeat.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvRepeat.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvRepeat.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_SIGN_REP, Me.COL_NAME_REP, Me.COL_BASE_TEXT})
        Me.dgvRepeat.ContextMenuStrip = Me.cmnRep
        Me.dgvRepeat.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.dgvRepeat.Location = New System.Drawing.Point(5, 3)
        Me.dgvRepeat.Name = "dgvRepeat"
        Me.dgvRepeat.RowHeadersVisible = False
        Me.dgvRepeat.RowTemplate.Height = 21
        Me.dgvRepeat.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvRepeat.Size = New System.Drawing.Size(551, 427)
        Me.dgvRepeat.TabIndex = 2
        '
        'COL_SIGN_REP
        '
        DataGridViewCellStyle11.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.COL_SIGN_REP.DefaultCellStyle = DataGridViewCellStyle11
        Me.COL_SIGN_REP.HeaderText = "符号"
        Me.COL_SIGN_REP.Name = "COL_SIGN_REP"
        Me.COL_SIGN_REP.ReadOnly = True
        Me.COL_SIGN_REP.ToolTipText = "点击的话按照符号顺序排列。"
        Me.COL_SIGN_REP.Width = 120
        '
        'COL_NAME_REP
        '
        Me.COL_NAME_REP.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle12.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.COL_NAME_REP.DefaultCellStyle = DataGridViewCellStyle12
        Me.COL_NAME_REP.HeaderText = "名称"
        Me.COL_NAME_REP.Name = "COL_NAME_REP"
        Me.COL_NAME_REP.ToolTipText = "点击的话按照名称顺序排列。"
        '
        'COL_BASE_TEXT
        '
        Me.COL_BASE_TEXT.HeaderText = "元名称符号"
        Me.COL_BASE_TEXT.Name = "COL_BASE_TEXT"
        Me.COL_BASE_TEXT.Visible = False
        '
        'cmnRep
        '
        Me.cmnRep.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.cmnRep.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmiShowSelectedSignName, Me.cmiShowSameAsSelected})
        Me.cmnRep.Name = "cmsMenu"
        Me.cmnRep.Size = New System.Drawing.Size(213, 48)
        '
        'cmiShowSelectedSignName
        '
        Me.cmiShowSelectedSignName.Name = "cmiShowSelectedSignName"
        Me.cmiShowSelectedSignName.Size = New System.Drawing.Size(212, 22)
        Me.cmiShowSelectedSignName.Text = "显示所选行位置(&S)"
        '
        'cmiShowSameAsSelected
        '
        Me.cmiShowSameAsSelected.Name = "cmiShowSameAsSelected"
        Me.cmiShowSameAsSelected.Size = New System.Drawing.Size(212, 22)
        Me.cmiShowSameAsSelected.Tag = "显示所选{0}的所有位置(&A)"
        Me.cmiShowSameAsSelected.Text = "显示所选{0}的所有位置(&A)"
        '
        'tpgFluctuation
        '
        Me.tpgFluctuation.Controls.Add(Me.dgvFluctuation)
        Me.tpgFluctuation.Controls.Add(Me.Label1)
        Me.tpgFluctuation.Controls.Add(Me.GroupBox1)
        Me.tpgFluctuation.Location = New System.Drawing.Point(4, 28)
        Me.tpgFluctuation.Name = "tpgFluctuation"
        Me.tpgFluctuation.Size = New System.Drawing.Size(560, 460)
        Me.tpgFluctuation.TabIndex = 7
        Me.tpgFluctuation.Text = "错误和混乱检查一览"
        '
        'dgvFluctuation
        '
        Me.dgvFluctuation.AllowUserToAddRows = False
        Me.dgvFluctuation.AllowUserToDeleteRows = False
        Me.dgvFluctuation.AllowUserToResizeRows = False
        Me.dgvFluctuation.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvFluctuation.BackgroundColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle13.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle13.Font = New System.Drawing.Font("Microsoft YaHei", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvFluctuation.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle13
        Me.dgvFluctuation.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvFluctuation.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_BASE_WORD, Me.COL_SIMILAR_WORD})
        Me.dgvFluctuation.Location = New System.Drawing.Point(5, 160)
        Me.dgvFluctuation.Name = "dgvFluctuation"
        Me.dgvFluctuation.RowHeadersVisible = False
        Me.dgvFluctuation.RowHeadersWidth = 20
        Me.dgvFluctuation.RowTemplate.Height = 21
        Me.dgvFluctuation.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvFluctuation.Size = New System.Drawing.Size(549, 297)
        Me.dgvFluctuation.TabIndex = 8
        Me.dgvFluctuation.TabStop = False
        '
        'COL_BASE_WORD
        '
        DataGridViewCellStyle36.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.COL_BASE_WORD.DefaultCellStyle = DataGridViewCellStyle36
        Me.COL_BASE_WORD.HeaderText = "对应语句"
        Me.COL_BASE_WORD.Name = "COL_BASE_WORD"
        Me.COL_BASE_WORD.ReadOnly = True
        Me.COL_BASE_WORD.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_BASE_WORD.Width = 258
        '
        'COL_SIMILAR_WORD
        '
        DataGridViewCellStyle14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle14.NullValue = Nothing
        Me.COL_SIMILAR_WORD.DefaultCellStyle = DataGridViewCellStyle14
        Me.COL_SIMILAR_WORD.HeaderText = "类似语句"
        Me.COL_SIMILAR_WORD.Name = "COL_SIMILAR_WORD"
        Me.COL_SIMILAR_WORD.ReadOnly = True
        Me.COL_SIMILAR_WORD.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_SIMILAR_WORD.Width = 258
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 138)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(283, 19)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "※对超过30字以上的语句不进行错误和混乱检查"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.pnlUnmatchPart)
        Me.GroupBox1.Controls.Add(Me.chkUnmatchPart)
        Me.GroupBox1.Controls.Add(Me.pnlLengthDiff)
        Me.GroupBox1.Controls.Add(Me.chkIgnoreUnmatchSymbol)
        Me.GroupBox1.Controls.Add(Me.pnlFilterMinLength)
        Me.GroupBox1.Controls.Add(Me.cboSort_Fluctuation)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.chkShowWordLengthDiff)
        Me.GroupBox1.Controls.Add(Me.chkOnlyHilight)
        Me.GroupBox1.Controls.Add(Me.pnlFilterMaxUnmatch)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft YaHei", 9.75!)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(549, 132)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "显示对象"
        '
        'pnlUnmatchPart
        '
        Me.pnlUnmatchPart.Controls.Add(Me.rdoUnmatchLast)
        Me.pnlUnmatchPart.Controls.Add(Me.rdoUnmatchFirst)
        Me.pnlUnmatchPart.Controls.Add(Me.rdoUnmatchMiddle)
        Me.pnlUnmatchPart.Location = New System.Drawing.Point(159, 13)
        Me.pnlUnmatchPart.Name = "pnlUnmatchPart"
        Me.pnlUnmatchPart.Size = New System.Drawing.Size(294, 22)
        Me.pnlUnmatchPart.TabIndex = 1
        '
        'rdoUnmatchLast
        '
        Me.rdoUnmatchLast.AutoSize = True
        Me.rdoUnmatchLast.Location = New System.Drawing.Point(197, 3)
        Me.rdoUnmatchLast.Name = "rdoUnmatchLast"
        Me.rdoUnmatchLast.Size = New System.Drawing.Size(92, 23)
        Me.rdoUnmatchLast.TabIndex = 2
        Me.rdoUnmatchLast.Text = "末尾不一致"
        Me.rdoUnmatchLast.UseVisualStyleBackColor = True
        '
        'rdoUnmatchFirst
        '
        Me.rdoUnmatchFirst.AutoSize = True
        Me.rdoUnmatchFirst.Checked = True
        Me.rdoUnmatchFirst.Location = New System.Drawing.Point(4, 3)
        Me.rdoUnmatchFirst.Name = "rdoUnmatchFirst"
        Me.rdoUnmatchFirst.Size = New System.Drawing.Size(92, 23)
        Me.rdoUnmatchFirst.TabIndex = 0
        Me.rdoUnmatchFirst.TabStop = True
        Me.rdoUnmatchFirst.Text = "起头不一致"
        Me.rdoUnmatchFirst.UseVisualStyleBackColor = True
        '
        'rdoUnmatchMiddle
        '
        Me.rdoUnmatchMiddle.AutoSize = True
        Me.rdoUnmatchMiddle.Location = New System.Drawing.Point(101, 3)
        Me.rdoUnmatchMiddle.Name = "rdoUnmatchMiddle"
        Me.rdoUnmatchMiddle.Size = New System.Drawing.Size(92, 23)
        Me.rdoUnmatchMiddle.TabIndex = 1
        Me.rdoUnmatchMiddle.Text = "中间不一致"
        Me.rdoUnmatchMiddle.UseVisualStyleBackColor = True
        '
        'chkUnmatchPart
        '
        Me.chkUnmatchPart.AutoSize = True
        Me.chkUnmatchPart.Location = New System.Drawing.Point(14, 17)
        Me.chkUnmatchPart.Name = "chkUnmatchPart"
        Me.chkUnmatchPart.Size = New System.Drawing.Size(119, 23)
        Me.chkUnmatchPart.TabIndex = 0
        Me.chkUnmatchPart.Text = "找出不一致位置"
        Me.chkUnmatchPart.UseVisualStyleBackColor = True
        '
        'pnlLengthDiff
        '
        Me.pnlLengthDiff.Controls.Add(Me.lblLengthDiff_Num)
        Me.pnlLengthDiff.Controls.Add(Me.numFilterLengthDiff)
        Me.pnlLengthDiff.Location = New System.Drawing.Point(203, 68)
        Me.pnlLengthDiff.Name = "pnlLengthDiff"
        Me.pnlLengthDiff.Size = New System.Drawing.Size(85, 25)
        Me.pnlLengthDiff.TabIndex = 4
        '
        'lblLengthDiff_Num
        '
        Me.lblLengthDiff_Num.AutoSize = True
        Me.lblLengthDiff_Num.Location = New System.Drawing.Point(46, 5)
        Me.lblLengthDiff_Num.Name = "lblLengthDiff_Num"
        Me.lblLengthDiff_Num.Size = New System.Drawing.Size(35, 19)
        Me.lblLengthDiff_Num.TabIndex = 1
        Me.lblLengthDiff_Num.Text = "文字"
        '
        'numFilterLengthDiff
        '
        Me.numFilterLengthDiff.Location = New System.Drawing.Point(3, 0)
        Me.numFilterLengthDiff.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numFilterLengthDiff.Name = "numFilterLengthDiff"
        Me.numFilterLengthDiff.Size = New System.Drawing.Size(40, 25)
        Me.numFilterLengthDiff.TabIndex = 0
        Me.numFilterLengthDiff.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chkIgnoreUnmatchSymbol
        '
        Me.chkIgnoreUnmatchSymbol.AutoSize = True
        Me.chkIgnoreUnmatchSymbol.Location = New System.Drawing.Point(14, 99)
        Me.chkIgnoreUnmatchSymbol.Name = "chkIgnoreUnmatchSymbol"
        Me.chkIgnoreUnmatchSymbol.Size = New System.Drawing.Size(223, 23)
        Me.chkIgnoreUnmatchSymbol.TabIndex = 8
        Me.chkIgnoreUnmatchSymbol.Text = "跳过英文数字和符号的不一致部分"
        Me.chkIgnoreUnmatchSymbol.UseVisualStyleBackColor = True
        '
        'pnlFilterMinLength
        '
        Me.pnlFilterMinLength.Controls.Add(Me.numFilterMinLength)
        Me.pnlFilterMinLength.Controls.Add(Me.lblFilterMinLength)
        Me.pnlFilterMinLength.Controls.Add(Me.lblFilterMinLength_Num)
        Me.pnlFilterMinLength.Location = New System.Drawing.Point(309, 40)
        Me.pnlFilterMinLength.Name = "pnlFilterMinLength"
        Me.pnlFilterMinLength.Size = New System.Drawing.Size(219, 25)
        Me.pnlFilterMinLength.TabIndex = 11
        '
        'numFilterMinLength
        '
        Me.numFilterMinLength.Location = New System.Drawing.Point(115, 0)
        Me.numFilterMinLength.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numFilterMinLength.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.numFilterMinLength.Name = "numFilterMinLength"
        Me.numFilterMinLength.Size = New System.Drawing.Size(40, 25)
        Me.numFilterMinLength.TabIndex = 5
        Me.numFilterMinLength.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numFilterMinLength.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'lblFilterMinLength
        '
        Me.lblFilterMinLength.AutoSize = True
        Me.lblFilterMinLength.Font = New System.Drawing.Font("Microsoft YaHei", 9.75!)
        Me.lblFilterMinLength.Location = New System.Drawing.Point(4, 5)
        Me.lblFilterMinLength.Name = "lblFilterMinLength"
        Me.lblFilterMinLength.Size = New System.Drawing.Size(113, 19)
        Me.lblFilterMinLength.TabIndex = 4
        Me.lblFilterMinLength.Text = "对象语句的文字数"
        '
        'lblFilterMinLength_Num
        '
        Me.lblFilterMinLength_Num.AutoSize = True
        Me.lblFilterMinLength_Num.Location = New System.Drawing.Point(158, 5)
        Me.lblFilterMinLength_Num.Name = "lblFilterMinLength_Num"
        Me.lblFilterMinLength_Num.Size = New System.Drawing.Size(61, 19)
        Me.lblFilterMinLength_Num.TabIndex = 6
        Me.lblFilterMinLength_Num.Text = "文字以上"
        '
        'cboSort_Fluctuation
        '
        Me.cboSort_Fluctuation.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboSort_Fluctuation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSort_Fluctuation.FormattingEnabled = True
        Me.cboSort_Fluctuation.Location = New System.Drawing.Point(390, 96)
        Me.cboSort_Fluctuation.Name = "cboSort_Fluctuation"
        Me.cboSort_Fluctuation.Size = New System.Drawing.Size(152, 27)
        Me.cboSort_Fluctuation.TabIndex = 14
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft YaHei", 9.75!)
        Me.Label4.Location = New System.Drawing.Point(325, 100)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(74, 19)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "显示顺序："
        '
        'chkShowWordLengthDiff
        '
        Me.chkShowWordLengthDiff.AutoSize = True
        Me.chkShowWordLengthDiff.Location = New System.Drawing.Point(14, 70)
        Me.chkShowWordLengthDiff.Name = "chkShowWordLengthDiff"
        Me.chkShowWordLengthDiff.Size = New System.Drawing.Size(184, 23)
        Me.chkShowWordLengthDiff.TabIndex = 3
        Me.chkShowWordLengthDiff.Text = "对象／类似语句的文字数差"
        Me.chkShowWordLengthDiff.UseVisualStyleBackColor = True
        '
        'chkOnlyHilight
        '
        Me.chkOnlyHilight.AutoSize = True
        Me.chkOnlyHilight.Location = New System.Drawing.Point(14, 42)
        Me.chkOnlyHilight.Name = "chkOnlyHilight"
        Me.chkOnlyHilight.Size = New System.Drawing.Size(197, 23)
        Me.chkOnlyHilight.TabIndex = 2
        Me.chkOnlyHilight.Text = "对应语句列的上下类似的语句"
        Me.chkOnlyHilight.UseVisualStyleBackColor = True
        '
        'pnlFilterMaxUnmatch
        '
        Me.pnlFilterMaxUnmatch.Controls.Add(Me.numFilterMaxUnmatch)
        Me.pnlFilterMaxUnmatch.Controls.Add(Me.lblFilterMaxUnmatch)
        Me.pnlFilterMaxUnmatch.Controls.Add(Me.lblFilterMaxUnmatch_Num)
        Me.pnlFilterMaxUnmatch.Location = New System.Drawing.Point(309, 68)
        Me.pnlFilterMaxUnmatch.Name = "pnlFilterMaxUnmatch"
        Me.pnlFilterMaxUnmatch.Size = New System.Drawing.Size(218, 25)
        Me.pnlFilterMaxUnmatch.TabIndex = 12
        '
        'numFilterMaxUnmatch
        '
        Me.numFilterMaxUnmatch.Location = New System.Drawing.Point(115, 0)
        Me.numFilterMaxUnmatch.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numFilterMaxUnmatch.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numFilterMaxUnmatch.Name = "numFilterMaxUnmatch"
        Me.numFilterMaxUnmatch.Size = New System.Drawing.Size(40, 25)
        Me.numFilterMaxUnmatch.TabIndex = 5
        Me.numFilterMaxUnmatch.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numFilterMaxUnmatch.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblFilterMaxUnmatch
        '
        Me.lblFilterMaxUnmatch.AutoSize = True
        Me.lblFilterMaxUnmatch.Font = New System.Drawing.Font("Microsoft YaHei", 9.75!)
        Me.lblFilterMaxUnmatch.Location = New System.Drawing.Point(4, 5)
        Me.lblFilterMaxUnmatch.Name = "lblFilterMaxUnmatch"
        Me.lblFilterMaxUnmatch.Size = New System.Drawing.Size(100, 19)
        Me.lblFilterMaxUnmatch.TabIndex = 4
        Me.lblFilterMaxUnmatch.Text = "类似语句不一致"
        '
        'lblFilterMaxUnmatch_Num
        '
        Me.lblFilterMaxUnmatch_Num.AutoSize = True
        Me.lblFilterMaxUnmatch_Num.Location = New System.Drawing.Point(158, 5)
        Me.lblFilterMaxUnmatch_Num.Name = "lblFilterMaxUnmatch_Num"
        Me.lblFilterMaxUnmatch_Num.Size = New System.Drawing.Size(48, 19)
        Me.lblFilterMaxUnmatch_Num.TabIndex = 6
        Me.lblFilterMaxUnmatch_Num.Text = "字以下"
        '
        'cmdSetUp
        '
        Me.cmdSetUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdSetUp.Location = New System.Drawing.Point(3, 519)
        Me.cmdSetUp.Name = "cmdSetUp"
        Me.cmdSetUp.Size = New System.Drawing.Size(109, 32)
        Me.cmdSetUp.TabIndex = 51
        Me.cmdSetUp.Text = "设定切词规则"
        '
        'cmnClaimWords
        '
        Me.cmnClaimWords.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.cmnClaimWords.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmiShowWordsOnDoc, Me.cmiShowWordsOnClaim, Me.ToolStripSeparator2, Me.cmiCheckKeyWord})
        Me.cmnClaimWords.Name = "cmsMenu"
        Me.cmnClaimWords.Size = New System.Drawing.Size(174, 76)
        '
        'cmiShowWordsOnDoc
        '
        Me.cmiShowWordsOnDoc.Name = "cmiShowWordsOnDoc"
        Me.cmiShowWordsOnDoc.Size = New System.Drawing.Size(173, 22)
        Me.cmiShowWordsOnDoc.Text = "显示说明书文本(&S)"
        Me.cmiShowWordsOnDoc.Value = Nothing
        '
        'cmiShowWordsOnClaim
        '
        Me.cmiShowWordsOnClaim.Name = "cmiShowWordsOnClaim"
        Me.cmiShowWordsOnClaim.Size = New System.Drawing.Size(173, 22)
        Me.cmiShowWordsOnClaim.Text = "显示权利要求书(&C)"
        Me.cmiShowWordsOnClaim.Value = Nothing
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(170, 6)
        '
        'cmiCheckKeyWord
        '
        Me.cmiCheckKeyWord.Name = "cmiCheckKeyWord"
        Me.cmiCheckKeyWord.Size = New System.Drawing.Size(173, 22)
        Me.cmiCheckKeyWord.Text = "关键字检查(&K)"
        Me.cmiCheckKeyWord.Value = Nothing
        '
        'chkAllAboveWord
        '
        Me.chkAllAboveWord.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkAllAboveWord.AutoSize = True
        Me.chkAllAboveWord.Location = New System.Drawing.Point(118, 525)
        Me.chkAllAboveWord.Name = "chkAllAboveWord"
        Me.chkAllAboveWord.Size = New System.Drawing.Size(80, 23)
        Me.chkAllAboveWord.TabIndex = 55
        Me.chkAllAboveWord.Text = "全部显示"
        Me.chkAllAboveWord.UseVisualStyleBackColor = True
        '
        'cmdExportListCSV
        '
        Me.cmdExportListCSV.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExportListCSV.Font = New System.Drawing.Font("Microsoft YaHei", 9.75!)
        Me.cmdExportListCSV.Location = New System.Drawing.Point(277, 519)
        Me.cmdExportListCSV.Name = "cmdExportListCSV"
        Me.cmdExportListCSV.Size = New System.Drawing.Size(147, 32)
        Me.cmdExportListCSV.TabIndex = 57
        Me.cmdExportListCSV.Text = "显示列表的CSV输出"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("ＭＳ 明朝", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(8, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(305, 12)
        Me.Label2.TabIndex = 58
        Me.Label2.Text = "* 根据不同的文章，有时可能无法正确提取出技术名词。"
        Me.Label2.Visible = False
        '
        'DataGridViewTextBoxColumn1
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn1.DefaultCellStyle = DataGridViewCellStyle4
        Me.DataGridViewTextBoxColumn1.HeaderText = "权利要求书"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn1.Width = 60
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn2.DefaultCellStyle = DataGridViewCellStyle5
        Me.DataGridViewTextBoxColumn2.HeaderText = "警告信息"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "关键字"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Visible = False
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn4.HeaderText = "权利要求内的语句"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn4.Visible = False
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle19.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle19.NullValue = Nothing
        Me.DataGridViewTextBoxColumn5.DefaultCellStyle = DataGridViewCellStyle19
        Me.DataGridViewTextBoxColumn5.HeaderText = "对象内" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "出现次数"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle20.NullValue = Nothing
        Me.DataGridViewTextBoxColumn6.DefaultCellStyle = DataGridViewCellStyle20
        Me.DataGridViewTextBoxColumn6.FillWeight = 90.0!
        Me.DataGridViewTextBoxColumn6.HeaderText = "权利要求中的数量"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        Me.DataGridViewTextBoxColumn6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn6.Visible = False
        '
        'DataGridViewTextBoxColumn7
        '
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle9.NullValue = Nothing
        Me.DataGridViewTextBoxColumn7.DefaultCellStyle = DataGridViewCellStyle9
        Me.DataGridViewTextBoxColumn7.FillWeight = 90.0!
        Me.DataGridViewTextBoxColumn7.HeaderText = "对象内" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "出现次数"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        Me.DataGridViewTextBoxColumn7.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn7.Visible = False
        Me.DataGridViewTextBoxColumn7.Width = 70
        '
        'DataGridViewTextBoxColumn8
        '
        DataGridViewCellStyle21.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle21.NullValue = Nothing
        Me.DataGridViewTextBoxColumn8.DefaultCellStyle = DataGridViewCellStyle21
        Me.DataGridViewTextBoxColumn8.FillWeight = 84.0!
        Me.DataGridViewTextBoxColumn8.HeaderText = "权利要求中的化学符号"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        Me.DataGridViewTextBoxColumn8.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn8.Visible = False
        Me.DataGridViewTextBoxColumn8.Width = 370
        '
        'DataGridViewTextBoxColumn9
        '
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle10.NullValue = Nothing
        Me.DataGridViewTextBoxColumn9.DefaultCellStyle = DataGridViewCellStyle10
        Me.DataGridViewTextBoxColumn9.FillWeight = 84.0!
        Me.DataGridViewTextBoxColumn9.HeaderText = "对象内" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "出现次数"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.ReadOnly = True
        Me.DataGridViewTextBoxColumn9.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn9.Visible = False
        Me.DataGridViewTextBoxColumn9.Width = 70
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle24.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle24.NullValue = Nothing
        Me.DataGridViewTextBoxColumn10.DefaultCellStyle = DataGridViewCellStyle24
        Me.DataGridViewTextBoxColumn10.HeaderText = "对象内" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "出现次数"
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.ReadOnly = True
        Me.DataGridViewTextBoxColumn10.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn10.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.HeaderText = "参数"
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.ReadOnly = True
        Me.DataGridViewTextBoxColumn11.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn11.Visible = False
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.HeaderText = "参数"
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.ReadOnly = True
        Me.DataGridViewTextBoxColumn12.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn12.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn12.Visible = False
        '
        'DataGridViewTextBoxColumn13
        '
        DataGridViewCellStyle25.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.DataGridViewTextBoxColumn13.DefaultCellStyle = DataGridViewCellStyle25
        Me.DataGridViewTextBoxColumn13.HeaderText = "完全一致"
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.ReadOnly = True
        Me.DataGridViewTextBoxColumn13.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn13.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn13.ToolTipText = "点击的话按照符号顺序排列。"
        Me.DataGridViewTextBoxColumn13.Visible = False
        Me.DataGridViewTextBoxColumn13.Width = 120
        '
        'DataGridViewTextBoxColumn14
        '
        Me.DataGridViewTextBoxColumn14.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle26.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.DataGridViewTextBoxColumn14.DefaultCellStyle = DataGridViewCellStyle26
        Me.DataGridViewTextBoxColumn14.HeaderText = "符号"
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.ReadOnly = True
        Me.DataGridViewTextBoxColumn14.ToolTipText = "点击的话按照符号顺序排列。"
        '
        'DataGridViewTextBoxColumn15
        '
        Me.DataGridViewTextBoxColumn15.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle32.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle32.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.DataGridViewTextBoxColumn15.DefaultCellStyle = DataGridViewCellStyle32
        Me.DataGridViewTextBoxColumn15.HeaderText = "名称"
        Me.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        Me.DataGridViewTextBoxColumn15.ReadOnly = True
        Me.DataGridViewTextBoxColumn15.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn15.ToolTipText = "点击的话按照名称顺序排列。"
        '
        'DataGridViewTextBoxColumn16
        '
        DataGridViewCellStyle31.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DataGridViewTextBoxColumn16.DefaultCellStyle = DataGridViewCellStyle31
        Me.DataGridViewTextBoxColumn16.HeaderText = "本文中に記載の符号表記"
        Me.DataGridViewTextBoxColumn16.Name = "DataGridViewTextBoxColumn16"
        Me.DataGridViewTextBoxColumn16.ReadOnly = True
        Me.DataGridViewTextBoxColumn16.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn16.Visible = False
        Me.DataGridViewTextBoxColumn16.Width = 258
        '
        'ctrPM
        '
        Me.ctrPM.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ctrPM.Location = New System.Drawing.Point(177, 3)
        Me.ctrPM.Margin = New System.Windows.Forms.Padding(4)
        Me.ctrPM.Name = "ctrPM"
        Me.ctrPM.Size = New System.Drawing.Size(286, 28)
        Me.ctrPM.TabIndex = 56
        Me.ctrPM.Visible = False
        '
        'DataGridViewTextBoxColumn17
        '
        DataGridViewCellStyle15.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle15.NullValue = Nothing
        Me.DataGridViewTextBoxColumn17.DefaultCellStyle = DataGridViewCellStyle15
        Me.DataGridViewTextBoxColumn17.HeaderText = "対象文書"
        Me.DataGridViewTextBoxColumn17.Name = "DataGridViewTextBoxColumn17"
        Me.DataGridViewTextBoxColumn17.ReadOnly = True
        Me.DataGridViewTextBoxColumn17.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn17.Visible = False
        Me.DataGridViewTextBoxColumn17.Width = 258
        '
        'dlgCheckClaim_CW
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(573, 553)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmdExportListCSV)
        Me.Controls.Add(Me.ctrPM)
        Me.Controls.Add(Me.chkAllAboveWord)
        Me.Controls.Add(Me.cmdSetUp)
        Me.Controls.Add(Me.cmdRefresh)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.tabCheckClaim)
        Me.Font = New System.Drawing.Font("Microsoft YaHei", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(499, 498)
        Me.Name = "dlgCheckClaim_CW"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "检查结果"
        Me.cmnClaimMenu.ResumeLayout(False)
        Me.tabCheckClaim.ResumeLayout(False)
        Me.tpgClaimTree.ResumeLayout(False)
        Me.spcClaimPnl.Panel1.ResumeLayout(False)
        Me.spcClaimPnl.Panel2.ResumeLayout(False)
        CType(Me.spcClaimPnl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spcClaimPnl.ResumeLayout(False)
        Me.pnlClaimTree.ResumeLayout(False)
        Me.pnlClaimTree.PerformLayout()
        Me.pnlErr_Title.ResumeLayout(False)
        Me.pnlErr_Title.PerformLayout()
        Me.pnlTree.ResumeLayout(False)
        CType(Me.dgvErr, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmnErr.ResumeLayout(False)
        Me.tpgCheckClaimWordsEtc.ResumeLayout(False)
        Me.tpgCheckClaimWordsEtc.PerformLayout()
        Me.tabCheckWordsEtc.ResumeLayout(False)
        Me.tpgWord.ResumeLayout(False)
        Me.tpgWord.PerformLayout()
        CType(Me.dgvWords, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmnClaimWords_dgv.ResumeLayout(False)
        Me.tpgBatchCheck.ResumeLayout(False)
        Me.tpgBatchCheck.PerformLayout()
        CType(Me.dgvMsg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpgRepeat.ResumeLayout(False)
        CType(Me.dgvRepeat, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmnRep.ResumeLayout(False)
        Me.tpgFluctuation.ResumeLayout(False)
        Me.tpgFluctuation.PerformLayout()
        CType(Me.dgvFluctuation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.pnlUnmatchPart.ResumeLayout(False)
        Me.pnlUnmatchPart.PerformLayout()
        Me.pnlLengthDiff.ResumeLayout(False)
        Me.pnlLengthDiff.PerformLayout()
        CType(Me.numFilterLengthDiff, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFilterMinLength.ResumeLayout(False)
        Me.pnlFilterMinLength.PerformLayout()
        CType(Me.numFilterMinLength, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFilterMaxUnmatch.ResumeLayout(False)
        Me.pnlFilterMaxUnmatch.PerformLayout()
        CType(Me.numFilterMaxUnmatch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmnClaimWords.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class

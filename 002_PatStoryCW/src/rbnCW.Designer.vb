Partial Class rbnCW
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    'NOTE: The following procedure is required by the Microsoft Office Tools Ribbon Designer
    'It can be modified using the Ribbon Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim RibbonDropDownItemImpl1 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl2 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl3 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(rbnCW))
        Me.Tab1 = Me.Factory.CreateRibbonTab
        Me.tabAppCW = Me.Factory.CreateRibbonTab
        Me.grpSpec = Me.Factory.CreateRibbonGroup
        Me.ddnEditTheme = Me.Factory.CreateRibbonDropDown
        Me.Separator1 = Me.Factory.CreateRibbonSeparator
        Me.Separator2 = Me.Factory.CreateRibbonSeparator
        Me.CkbRefSubject_ClaimToSummary = Me.Factory.CreateRibbonCheckBox
        Me.CkdRefClaimToTitleEtc = Me.Factory.CreateRibbonCheckBox
        Me.CkbRefOutlineToForm = Me.Factory.CreateRibbonCheckBox
        Me.Separator3 = Me.Factory.CreateRibbonSeparator
        Me.CkbRefFormToFig = Me.Factory.CreateRibbonCheckBox
        Me.CkbRefDocToSign = Me.Factory.CreateRibbonCheckBox
        Me.CkbRefClaimToForm = Me.Factory.CreateRibbonCheckBox
        Me.grpClaim = Me.Factory.CreateRibbonGroup
        Me.grpSupport = Me.Factory.CreateRibbonGroup
        Me.Separator4 = Me.Factory.CreateRibbonSeparator
        Me.Separator5 = Me.Factory.CreateRibbonSeparator
        Me.grpOther = Me.Factory.CreateRibbonGroup
        Me.grpCheck = Me.Factory.CreateRibbonGroup
        Me.grpInfo = Me.Factory.CreateRibbonGroup
        Me.tabCheckCW = Me.Factory.CreateRibbonTab
        Me.grpSupport_Chk = Me.Factory.CreateRibbonGroup
        Me.grpALL_Chk = Me.Factory.CreateRibbonGroup
        Me.grpEtc_Chk = Me.Factory.CreateRibbonGroup
        Me.grpFig_Chk = Me.Factory.CreateRibbonGroup
        Me.Group2 = Me.Factory.CreateRibbonGroup
        Me.Group1 = Me.Factory.CreateRibbonGroup
        Me.Group_test = Me.Factory.CreateRibbonGroup
        Me.cmdEditDocInfoSetUp = Me.Factory.CreateRibbonButton
        Me.cmdRefSubjectToEffect = Me.Factory.CreateRibbonButton
        Me.cmdAllExec = Me.Factory.CreateRibbonButton
        Me.cmdRefSubject_ClaimToSummary = Me.Factory.CreateRibbonButton
        Me.cmdRefClaimToTitleEtc = Me.Factory.CreateRibbonButton
        Me.cmdRefOutlineToForm = Me.Factory.CreateRibbonButton
        Me.cmdRefFormToFig = Me.Factory.CreateRibbonButton
        Me.cmdRefDocToSign = Me.Factory.CreateRibbonButton
        Me.cmdRefClaimToForm = Me.Factory.CreateRibbonButton
        Me.Btn_ItemGet = Me.Factory.CreateRibbonButton
        Me.cmdRefClaimToMethod = Me.Factory.CreateRibbonButton
        Me.mnuResetParagraphNo = Me.Factory.CreateRibbonMenu
        Me.cmdResetParagraphNo_Assigned = Me.Factory.CreateRibbonButton
        Me.cmdResetParagraphNo_Auto = Me.Factory.CreateRibbonButton
        Me.mnuInsertClaimNo = Me.Factory.CreateRibbonMenu
        Me.cmdInsertClaimNo_AfterInCaret = Me.Factory.CreateRibbonButton
        Me.cmdInsertClaimNo_Last = Me.Factory.CreateRibbonButton
        Me.cmdResetClaimNo = Me.Factory.CreateRibbonButton
        Me.cmdClaimSet = Me.Factory.CreateRibbonMenu
        Me.cmdClaimUp1 = Me.Factory.CreateRibbonButton
        Me.cmdClaimPaste = Me.Factory.CreateRibbonButton
        Me.cmdInsertAboveWord = Me.Factory.CreateRibbonButton
        Me.cmdInsertSignByName_SelectedRange = Me.Factory.CreateRibbonButton
        Me.cmdInsertNameBySign_SelectedRange = Me.Factory.CreateRibbonButton
        Me.cmdStartR = Me.Factory.CreateRibbonButton
        Me.cmdSetUpDB = Me.Factory.CreateRibbonButton
        Me.cmdImportSpecData = Me.Factory.CreateRibbonButton
        Me.cmdSearchSpecData = Me.Factory.CreateRibbonButton
        Me.cmdSearchTermEtc = Me.Factory.CreateRibbonButton
        Me.cmdConvToPCT = Me.Factory.CreateRibbonButton
        Me.cmdConfigSampleWord = Me.Factory.CreateRibbonButton
        Me.cmdInsertImage = Me.Factory.CreateRibbonButton
        Me.cmdSetShortCut = Me.Factory.CreateRibbonButton
        Me.cmdClearSet = Me.Factory.CreateRibbonButton
        Me.cmdSetAITest = Me.Factory.CreateRibbonButton
        Me.cmdAIEnd = Me.Factory.CreateRibbonButton
        Me.cmdClaimCheck = Me.Factory.CreateRibbonButton
        Me.cmdEtcCheck = Me.Factory.CreateRibbonButton
        Me.cmdAbout = Me.Factory.CreateRibbonButton
        Me.cmdHelp = Me.Factory.CreateRibbonButton
        Me.cmdStartR_sub = Me.Factory.CreateRibbonButton
        Me.cmdALLChk = Me.Factory.CreateRibbonButton
        Me.cmdAboveChk = Me.Factory.CreateRibbonButton
        Me.cmdClaimChk = Me.Factory.CreateRibbonButton
        Me.cmdSignChk = Me.Factory.CreateRibbonButton
        Me.cmdSpecWordChk = Me.Factory.CreateRibbonButton
        Me.cmdFigureChk = Me.Factory.CreateRibbonButton
        Me.Button1 = Me.Factory.CreateRibbonButton
        Me.cmdConfigSampleWord2 = Me.Factory.CreateRibbonButton
        Me.cmdInsertImage2 = Me.Factory.CreateRibbonButton
        Me.cmdSetShortCut2 = Me.Factory.CreateRibbonButton
        Me.cmdClearSet_chk = Me.Factory.CreateRibbonButton
        Me.cmdSetAITest2 = Me.Factory.CreateRibbonButton
        Me.cmdAIEnd2 = Me.Factory.CreateRibbonButton
        Me.cmdAbout2 = Me.Factory.CreateRibbonButton
        Me.cmdHelp2 = Me.Factory.CreateRibbonButton
        Me.Btn_test = Me.Factory.CreateRibbonButton
        Me.Btn_AI1 = Me.Factory.CreateRibbonButton
        Me.Tab1.SuspendLayout()
        Me.tabAppCW.SuspendLayout()
        Me.grpSpec.SuspendLayout()
        Me.grpClaim.SuspendLayout()
        Me.grpSupport.SuspendLayout()
        Me.grpOther.SuspendLayout()
        Me.grpCheck.SuspendLayout()
        Me.grpInfo.SuspendLayout()
        Me.tabCheckCW.SuspendLayout()
        Me.grpSupport_Chk.SuspendLayout()
        Me.grpALL_Chk.SuspendLayout()
        Me.grpEtc_Chk.SuspendLayout()
        Me.grpFig_Chk.SuspendLayout()
        Me.Group2.SuspendLayout()
        Me.Group1.SuspendLayout()
        Me.Group_test.SuspendLayout()
        '
        'Tab1
        '
        Me.Tab1.ControlId.ControlIdType = Microsoft.Office.Tools.Ribbon.RibbonControlIdType.Office
        Me.Tab1.Label = "TabAddIns"
        Me.Tab1.Name = "Tab1"
        '
        'tabAppCW
        '
        Me.tabAppCW.Groups.Add(Me.grpSpec)
        Me.tabAppCW.Groups.Add(Me.grpClaim)
        Me.tabAppCW.Groups.Add(Me.grpSupport)
        Me.tabAppCW.Groups.Add(Me.grpOther)
        Me.tabAppCW.Groups.Add(Me.grpCheck)
        Me.tabAppCW.Groups.Add(Me.grpInfo)
        Me.tabAppCW.Label = "撰写支援"
        Me.tabAppCW.Name = "tabAppCW"
        '
        'grpSpec
        '
        Me.grpSpec.Items.Add(Me.ddnEditTheme)
        Me.grpSpec.Items.Add(Me.cmdEditDocInfoSetUp)
        Me.grpSpec.Items.Add(Me.cmdRefSubjectToEffect)
        Me.grpSpec.Items.Add(Me.Separator1)
        Me.grpSpec.Items.Add(Me.cmdAllExec)
        Me.grpSpec.Items.Add(Me.Separator2)
        Me.grpSpec.Items.Add(Me.CkbRefSubject_ClaimToSummary)
        Me.grpSpec.Items.Add(Me.CkdRefClaimToTitleEtc)
        Me.grpSpec.Items.Add(Me.CkbRefOutlineToForm)
        Me.grpSpec.Items.Add(Me.cmdRefSubject_ClaimToSummary)
        Me.grpSpec.Items.Add(Me.cmdRefClaimToTitleEtc)
        Me.grpSpec.Items.Add(Me.cmdRefOutlineToForm)
        Me.grpSpec.Items.Add(Me.Separator3)
        Me.grpSpec.Items.Add(Me.CkbRefFormToFig)
        Me.grpSpec.Items.Add(Me.CkbRefDocToSign)
        Me.grpSpec.Items.Add(Me.CkbRefClaimToForm)
        Me.grpSpec.Items.Add(Me.cmdRefFormToFig)
        Me.grpSpec.Items.Add(Me.cmdRefDocToSign)
        Me.grpSpec.Items.Add(Me.cmdRefClaimToForm)
        Me.grpSpec.Items.Add(Me.Btn_ItemGet)
        Me.grpSpec.Items.Add(Me.cmdRefClaimToMethod)
        Me.grpSpec.Items.Add(Me.mnuResetParagraphNo)
        Me.grpSpec.Label = "-- 说明书・说明书摘要 --"
        Me.grpSpec.Name = "grpSpec"
        '
        'ddnEditTheme
        '
        RibbonDropDownItemImpl1.Label = "Item0"
        RibbonDropDownItemImpl2.Label = "Item1"
        RibbonDropDownItemImpl3.Label = "Item2"
        Me.ddnEditTheme.Items.Add(RibbonDropDownItemImpl1)
        Me.ddnEditTheme.Items.Add(RibbonDropDownItemImpl2)
        Me.ddnEditTheme.Items.Add(RibbonDropDownItemImpl3)
        Me.ddnEditTheme.Label = " テーマ"
        Me.ddnEditTheme.Name = "ddnEditTheme"
        Me.ddnEditTheme.ShowItemImage = False
        Me.ddnEditTheme.ShowLabel = False
        Me.ddnEditTheme.SizeString = "ＷＷＷＷＷＷＷＷ"
        '
        'Separator1
        '
        Me.Separator1.Name = "Separator1"
        '
        'Separator2
        '
        Me.Separator2.Name = "Separator2"
        '
        'CkbRefSubject_ClaimToSummary
        '
        Me.CkbRefSubject_ClaimToSummary.Checked = True
        Me.CkbRefSubject_ClaimToSummary.Label = ""
        Me.CkbRefSubject_ClaimToSummary.Name = "CkbRefSubject_ClaimToSummary"
        '
        'CkdRefClaimToTitleEtc
        '
        Me.CkdRefClaimToTitleEtc.Checked = True
        Me.CkdRefClaimToTitleEtc.Label = ""
        Me.CkdRefClaimToTitleEtc.Name = "CkdRefClaimToTitleEtc"
        '
        'CkbRefOutlineToForm
        '
        Me.CkbRefOutlineToForm.Checked = True
        Me.CkbRefOutlineToForm.Label = ""
        Me.CkbRefOutlineToForm.Name = "CkbRefOutlineToForm"
        '
        'Separator3
        '
        Me.Separator3.Name = "Separator3"
        '
        'CkbRefFormToFig
        '
        Me.CkbRefFormToFig.Label = ""
        Me.CkbRefFormToFig.Name = "CkbRefFormToFig"
        '
        'CkbRefDocToSign
        '
        Me.CkbRefDocToSign.Label = ""
        Me.CkbRefDocToSign.Name = "CkbRefDocToSign"
        '
        'CkbRefClaimToForm
        '
        Me.CkbRefClaimToForm.Checked = True
        Me.CkbRefClaimToForm.Label = ""
        Me.CkbRefClaimToForm.Name = "CkbRefClaimToForm"
        '
        'grpClaim
        '
        Me.grpClaim.Items.Add(Me.mnuInsertClaimNo)
        Me.grpClaim.Items.Add(Me.cmdResetClaimNo)
        Me.grpClaim.Items.Add(Me.cmdClaimSet)
        Me.grpClaim.Items.Add(Me.cmdInsertAboveWord)
        Me.grpClaim.Label = "-- 权利要求书 --"
        Me.grpClaim.Name = "grpClaim"
        '
        'grpSupport
        '
        Me.grpSupport.Items.Add(Me.cmdInsertSignByName_SelectedRange)
        Me.grpSupport.Items.Add(Me.cmdInsertNameBySign_SelectedRange)
        Me.grpSupport.Items.Add(Me.cmdStartR)
        Me.grpSupport.Items.Add(Me.Separator4)
        Me.grpSupport.Items.Add(Me.cmdSetUpDB)
        Me.grpSupport.Items.Add(Me.cmdImportSpecData)
        Me.grpSupport.Items.Add(Me.cmdSearchSpecData)
        Me.grpSupport.Items.Add(Me.Separator5)
        Me.grpSupport.Items.Add(Me.cmdSearchTermEtc)
        Me.grpSupport.Label = "-- 支持输入 --"
        Me.grpSupport.Name = "grpSupport"
        '
        'Separator4
        '
        Me.Separator4.Name = "Separator4"
        '
        'Separator5
        '
        Me.Separator5.Name = "Separator5"
        '
        'grpOther
        '
        Me.grpOther.Items.Add(Me.cmdConvToPCT)
        Me.grpOther.Items.Add(Me.cmdConfigSampleWord)
        Me.grpOther.Items.Add(Me.cmdInsertImage)
        Me.grpOther.Items.Add(Me.cmdSetShortCut)
        Me.grpOther.Items.Add(Me.cmdClearSet)
        Me.grpOther.Items.Add(Me.cmdSetAITest)
        Me.grpOther.Items.Add(Me.cmdAIEnd)
        Me.grpOther.Label = "-- 其他 --"
        Me.grpOther.Name = "grpOther"
        '
        'grpCheck
        '
        Me.grpCheck.Items.Add(Me.cmdClaimCheck)
        Me.grpCheck.Items.Add(Me.cmdEtcCheck)
        Me.grpCheck.Label = "-- 检查 --"
        Me.grpCheck.Name = "grpCheck"
        Me.grpCheck.Visible = False
        '
        'grpInfo
        '
        Me.grpInfo.Items.Add(Me.cmdAbout)
        Me.grpInfo.Items.Add(Me.cmdHelp)
        Me.grpInfo.Label = "-- 信息 --"
        Me.grpInfo.Name = "grpInfo"
        '
        'tabCheckCW
        '
        Me.tabCheckCW.Groups.Add(Me.grpSupport_Chk)
        Me.tabCheckCW.Groups.Add(Me.grpALL_Chk)
        Me.tabCheckCW.Groups.Add(Me.grpEtc_Chk)
        Me.tabCheckCW.Groups.Add(Me.grpFig_Chk)
        Me.tabCheckCW.Groups.Add(Me.Group2)
        Me.tabCheckCW.Groups.Add(Me.Group1)
        Me.tabCheckCW.Groups.Add(Me.Group_test)
        Me.tabCheckCW.Label = "  检查支援 "
        Me.tabCheckCW.Name = "tabCheckCW"
        '
        'grpSupport_Chk
        '
        Me.grpSupport_Chk.Items.Add(Me.cmdStartR_sub)
        Me.grpSupport_Chk.Label = "-- 支持输入 --"
        Me.grpSupport_Chk.Name = "grpSupport_Chk"
        '
        'grpALL_Chk
        '
        Me.grpALL_Chk.Items.Add(Me.cmdALLChk)
        Me.grpALL_Chk.Items.Add(Me.cmdAboveChk)
        Me.grpALL_Chk.Label = "-- 文件检查  --"
        Me.grpALL_Chk.Name = "grpALL_Chk"
        '
        'grpEtc_Chk
        '
        Me.grpEtc_Chk.Items.Add(Me.cmdClaimChk)
        Me.grpEtc_Chk.Items.Add(Me.cmdSignChk)
        Me.grpEtc_Chk.Items.Add(Me.cmdSpecWordChk)
        Me.grpEtc_Chk.Label = "-- 权利要求书・说明书 --"
        Me.grpEtc_Chk.Name = "grpEtc_Chk"
        Me.grpEtc_Chk.Visible = False
        '
        'grpFig_Chk
        '
        Me.grpFig_Chk.Items.Add(Me.cmdFigureChk)
        Me.grpFig_Chk.Label = "-- 附图检查--"
        Me.grpFig_Chk.Name = "grpFig_Chk"
        '
        'Group2
        '
        Me.Group2.Items.Add(Me.Button1)
        Me.Group2.Items.Add(Me.cmdConfigSampleWord2)
        Me.Group2.Items.Add(Me.cmdInsertImage2)
        Me.Group2.Items.Add(Me.cmdSetShortCut2)
        Me.Group2.Items.Add(Me.cmdClearSet_chk)
        Me.Group2.Items.Add(Me.cmdSetAITest2)
        Me.Group2.Items.Add(Me.cmdAIEnd2)
        Me.Group2.Label = "-- 其他 --"
        Me.Group2.Name = "Group2"
        '
        'Group1
        '
        Me.Group1.Items.Add(Me.cmdAbout2)
        Me.Group1.Items.Add(Me.cmdHelp2)
        Me.Group1.Label = "-- 信息 --"
        Me.Group1.Name = "Group1"
        '
        'Group_test
        '
        Me.Group_test.Items.Add(Me.Btn_test)
        Me.Group_test.Items.Add(Me.Btn_AI1)
        Me.Group_test.Label = "AI_GET"
        Me.Group_test.Name = "Group_test"
        Me.Group_test.Visible = False
        '
        'cmdEditDocInfoSetUp
        '
        Me.cmdEditDocInfoSetUp.Image = My.Resources.Resources.setup_navy
        Me.cmdEditDocInfoSetUp.Label = "窗体DB"
        Me.cmdEditDocInfoSetUp.Name = "cmdEditDocInfoSetUp"
        Me.cmdEditDocInfoSetUp.ShowImage = True
        '
        'cmdRefSubjectToEffect
        '
        Me.cmdRefSubjectToEffect.Enabled = False
        Me.cmdRefSubjectToEffect.Label = "t_効果"
        Me.cmdRefSubjectToEffect.Name = "cmdRefSubjectToEffect"
        Me.cmdRefSubjectToEffect.Visible = False
        '
        'cmdAllExec
        '
        Me.cmdAllExec.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.cmdAllExec.Image = CType(resources.GetObject("cmdAllExec.Image"), System.Drawing.Image)
        Me.cmdAllExec.Label = "统一执行"
        Me.cmdAllExec.Name = "cmdAllExec"
        Me.cmdAllExec.ShowImage = True
        '
        'cmdRefSubject_ClaimToSummary
        '
        Me.cmdRefSubject_ClaimToSummary.Label = "摘要"
        Me.cmdRefSubject_ClaimToSummary.Name = "cmdRefSubject_ClaimToSummary"
        '
        'cmdRefClaimToTitleEtc
        '
        Me.cmdRefClaimToTitleEtc.Label = "名称和背景"
        Me.cmdRefClaimToTitleEtc.Name = "cmdRefClaimToTitleEtc"
        '
        'cmdRefOutlineToForm
        '
        Me.cmdRefOutlineToForm.Enabled = False
        Me.cmdRefOutlineToForm.Label = "发明内容"
        Me.cmdRefOutlineToForm.Name = "cmdRefOutlineToForm"
        '
        'cmdRefFormToFig
        '
        Me.cmdRefFormToFig.Label = "附图说明"
        Me.cmdRefFormToFig.Name = "cmdRefFormToFig"
        '
        'cmdRefDocToSign
        '
        Me.cmdRefDocToSign.Label = "符号说明"
        Me.cmdRefDocToSign.Name = "cmdRefDocToSign"
        '
        'cmdRefClaimToForm
        '
        Me.cmdRefClaimToForm.Label = "实施方式"
        Me.cmdRefClaimToForm.Name = "cmdRefClaimToForm"
        '
        'Btn_ItemGet
        '
        Me.Btn_ItemGet.Label = "t_項目GET"
        Me.Btn_ItemGet.Name = "Btn_ItemGet"
        Me.Btn_ItemGet.Visible = False
        '
        'cmdRefClaimToMethod
        '
        Me.cmdRefClaimToMethod.Label = "t_解決手段"
        Me.cmdRefClaimToMethod.Name = "cmdRefClaimToMethod"
        Me.cmdRefClaimToMethod.Visible = False
        '
        'mnuResetParagraphNo
        '
        Me.mnuResetParagraphNo.Items.Add(Me.cmdResetParagraphNo_Assigned)
        Me.mnuResetParagraphNo.Items.Add(Me.cmdResetParagraphNo_Auto)
        Me.mnuResetParagraphNo.Label = "t_段落番号"
        Me.mnuResetParagraphNo.Name = "mnuResetParagraphNo"
        Me.mnuResetParagraphNo.Visible = False
        '
        'cmdResetParagraphNo_Assigned
        '
        Me.cmdResetParagraphNo_Assigned.Label = "入力済み段落番号のみ"
        Me.cmdResetParagraphNo_Assigned.Name = "cmdResetParagraphNo_Assigned"
        Me.cmdResetParagraphNo_Assigned.ShowImage = True
        '
        'cmdResetParagraphNo_Auto
        '
        Me.cmdResetParagraphNo_Auto.Label = "段落番号自動生成"
        Me.cmdResetParagraphNo_Auto.Name = "cmdResetParagraphNo_Auto"
        Me.cmdResetParagraphNo_Auto.ShowImage = True
        '
        'mnuInsertClaimNo
        '
        Me.mnuInsertClaimNo.Items.Add(Me.cmdInsertClaimNo_AfterInCaret)
        Me.mnuInsertClaimNo.Items.Add(Me.cmdInsertClaimNo_Last)
        Me.mnuInsertClaimNo.Label = "插入权利要求序号"
        Me.mnuInsertClaimNo.Name = "mnuInsertClaimNo"
        '
        'cmdInsertClaimNo_AfterInCaret
        '
        Me.cmdInsertClaimNo_AfterInCaret.Label = "光标位置的下一个权利要求"
        Me.cmdInsertClaimNo_AfterInCaret.Name = "cmdInsertClaimNo_AfterInCaret"
        Me.cmdInsertClaimNo_AfterInCaret.ShowImage = True
        '
        'cmdInsertClaimNo_Last
        '
        Me.cmdInsertClaimNo_Last.Label = "最后一个权利要求"
        Me.cmdInsertClaimNo_Last.Name = "cmdInsertClaimNo_Last"
        Me.cmdInsertClaimNo_Last.ShowImage = True
        '
        'cmdResetClaimNo
        '
        Me.cmdResetClaimNo.Label = "修改权利要求序号"
        Me.cmdResetClaimNo.Name = "cmdResetClaimNo"
        '
        'cmdClaimSet
        '
        Me.cmdClaimSet.Items.Add(Me.cmdClaimUp1)
        Me.cmdClaimSet.Items.Add(Me.cmdClaimPaste)
        Me.cmdClaimSet.Label = "CLAIM UP / 修改"
        Me.cmdClaimSet.Name = "cmdClaimSet"
        '
        'cmdClaimUp1
        '
        Me.cmdClaimUp1.Label = "CLAIM UP: 从实施方式到权利要求"
        Me.cmdClaimUp1.Name = "cmdClaimUp1"
        Me.cmdClaimUp1.ShowImage = True
        '
        'cmdClaimPaste
        '
        Me.cmdClaimPaste.Label = "修改: 将权利要求1的内容到独立权利要求"
        Me.cmdClaimPaste.Name = "cmdClaimPaste"
        Me.cmdClaimPaste.ShowImage = True
        '
        'cmdInsertAboveWord
        '
        Me.cmdInsertAboveWord.Label = "插入定语"
        Me.cmdInsertAboveWord.Name = "cmdInsertAboveWord"
        '
        'cmdInsertSignByName_SelectedRange
        '
        Me.cmdInsertSignByName_SelectedRange.Label = "编辑标记"
        Me.cmdInsertSignByName_SelectedRange.Name = "cmdInsertSignByName_SelectedRange"
        Me.cmdInsertSignByName_SelectedRange.ScreenTip = "插入和编辑附图标记"
        '
        'cmdInsertNameBySign_SelectedRange
        '
        Me.cmdInsertNameBySign_SelectedRange.Label = "编辑名称"
        Me.cmdInsertNameBySign_SelectedRange.Name = "cmdInsertNameBySign_SelectedRange"
        Me.cmdInsertNameBySign_SelectedRange.SuperTip = "插入和编辑名称"
        '
        'cmdStartR
        '
        Me.cmdStartR.Label = "提取输入"
        Me.cmdStartR.Name = "cmdStartR"
        '
        'cmdSetUpDB
        '
        Me.cmdSetUpDB.Image = My.Resources.Resources.setup_navy
        Me.cmdSetUpDB.Label = "文档DB"
        Me.cmdSetUpDB.Name = "cmdSetUpDB"
        Me.cmdSetUpDB.ShowImage = True
        '
        'cmdImportSpecData
        '
        Me.cmdImportSpecData.Label = "读取文档"
        Me.cmdImportSpecData.Name = "cmdImportSpecData"
        '
        'cmdSearchSpecData
        '
        Me.cmdSearchSpecData.Label = "搜索文档和附图"
        Me.cmdSearchSpecData.Name = "cmdSearchSpecData"
        '
        'cmdSearchTermEtc
        '
        Me.cmdSearchTermEtc.Label = "上位用语例句"
        Me.cmdSearchTermEtc.Name = "cmdSearchTermEtc"
        '
        'cmdConvToPCT
        '
        Me.cmdConvToPCT.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.cmdConvToPCT.Enabled = False
        Me.cmdConvToPCT.Image = My.Resources.Resources.edit
        Me.cmdConvToPCT.Label = "PCT格式"
        Me.cmdConvToPCT.Name = "cmdConvToPCT"
        Me.cmdConvToPCT.ShowImage = True
        Me.cmdConvToPCT.Visible = False
        '
        'cmdConfigSampleWord
        '
        Me.cmdConfigSampleWord.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.cmdConfigSampleWord.Image = CType(resources.GetObject("cmdConfigSampleWord.Image"), System.Drawing.Image)
        Me.cmdConfigSampleWord.Label = "设定提取语句"
        Me.cmdConfigSampleWord.Name = "cmdConfigSampleWord"
        Me.cmdConfigSampleWord.ShowImage = True
        '
        'cmdInsertImage
        '
        Me.cmdInsertImage.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.cmdInsertImage.Image = CType(resources.GetObject("cmdInsertImage.Image"), System.Drawing.Image)
        Me.cmdInsertImage.Label = "插入图像"
        Me.cmdInsertImage.Name = "cmdInsertImage"
        Me.cmdInsertImage.ShowImage = True
        '
        'cmdSetShortCut
        '
        Me.cmdSetShortCut.Enabled = False
        Me.cmdSetShortCut.Image = My.Resources.Resources.setup_navy
        Me.cmdSetShortCut.Label = "快捷键设置"
        Me.cmdSetShortCut.Name = "cmdSetShortCut"
        Me.cmdSetShortCut.ShowImage = True
        '
        'cmdClearSet
        '
        Me.cmdClearSet.Label = "取消隐藏设置"
        Me.cmdClearSet.Name = "cmdClearSet"
        '
        'cmdSetAITest
        '
        Me.cmdSetAITest.Label = "AI启动开始"
        Me.cmdSetAITest.Name = "cmdSetAITest"
        '
        'cmdAIEnd
        '
        Me.cmdAIEnd.Label = "AI结束"
        Me.cmdAIEnd.Name = "cmdAIEnd"
        '
        'cmdClaimCheck
        '
        Me.cmdClaimCheck.Enabled = False
        Me.cmdClaimCheck.Label = "一次性"
        Me.cmdClaimCheck.Name = "cmdClaimCheck"
        '
        'cmdEtcCheck
        '
        Me.cmdEtcCheck.Enabled = False
        Me.cmdEtcCheck.Label = "t_書式"
        Me.cmdEtcCheck.Name = "cmdEtcCheck"
        Me.cmdEtcCheck.Visible = False
        '
        'cmdAbout
        '
        Me.cmdAbout.Label = "　　版本信息"
        Me.cmdAbout.Name = "cmdAbout"
        '
        'cmdHelp
        '
        Me.cmdHelp.Image = CType(resources.GetObject("cmdHelp.Image"), System.Drawing.Image)
        Me.cmdHelp.Label = "WEB帮助"
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.ShowImage = True
        '
        'cmdStartR_sub
        '
        Me.cmdStartR_sub.Label = "提取输入"
        Me.cmdStartR_sub.Name = "cmdStartR_sub"
        '
        'cmdALLChk
        '
        Me.cmdALLChk.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.cmdALLChk.Image = CType(resources.GetObject("cmdALLChk.Image"), System.Drawing.Image)
        Me.cmdALLChk.Label = "一次性检查"
        Me.cmdALLChk.Name = "cmdALLChk"
        Me.cmdALLChk.ShowImage = True
        Me.cmdALLChk.SuperTip = " 权利要求书检查、符号和名称检查、全语句检查"
        '
        'cmdAboveChk
        '
        Me.cmdAboveChk.Enabled = False
        Me.cmdAboveChk.Label = "所述术语词语提取"
        Me.cmdAboveChk.Name = "cmdAboveChk"
        '
        'cmdClaimChk
        '
        Me.cmdClaimChk.Label = "权利要求书"
        Me.cmdClaimChk.Name = "cmdClaimChk"
        '
        'cmdSignChk
        '
        Me.cmdSignChk.Label = "符号和名称"
        Me.cmdSignChk.Name = "cmdSignChk"
        '
        'cmdSpecWordChk
        '
        Me.cmdSpecWordChk.Label = "全语句"
        Me.cmdSpecWordChk.Name = "cmdSpecWordChk"
        '
        'cmdFigureChk
        '
        Me.cmdFigureChk.Enabled = False
        Me.cmdFigureChk.Label = "附图和符号名称"
        Me.cmdFigureChk.Name = "cmdFigureChk"
        '
        'Button1
        '
        Me.Button1.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Button1.Enabled = False
        Me.Button1.Image = My.Resources.Resources.edit
        Me.Button1.Label = "PCT格式"
        Me.Button1.Name = "Button1"
        Me.Button1.ShowImage = True
        Me.Button1.Visible = False
        '
        'cmdConfigSampleWord2
        '
        Me.cmdConfigSampleWord2.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.cmdConfigSampleWord2.Image = CType(resources.GetObject("cmdConfigSampleWord2.Image"), System.Drawing.Image)
        Me.cmdConfigSampleWord2.Label = "设定提取语句"
        Me.cmdConfigSampleWord2.Name = "cmdConfigSampleWord2"
        Me.cmdConfigSampleWord2.ShowImage = True
        '
        'cmdInsertImage2
        '
        Me.cmdInsertImage2.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.cmdInsertImage2.Image = CType(resources.GetObject("cmdInsertImage2.Image"), System.Drawing.Image)
        Me.cmdInsertImage2.Label = "插入图像"
        Me.cmdInsertImage2.Name = "cmdInsertImage2"
        Me.cmdInsertImage2.ShowImage = True
        Me.cmdInsertImage2.Visible = False
        '
        'cmdSetShortCut2
        '
        Me.cmdSetShortCut2.Enabled = False
        Me.cmdSetShortCut2.Image = My.Resources.Resources.setup_navy
        Me.cmdSetShortCut2.Label = "快捷键设置"
        Me.cmdSetShortCut2.Name = "cmdSetShortCut2"
        Me.cmdSetShortCut2.ShowImage = True
        Me.cmdSetShortCut2.Visible = False
        '
        'cmdClearSet_chk
        '
        Me.cmdClearSet_chk.Label = "取消隐藏设置"
        Me.cmdClearSet_chk.Name = "cmdClearSet_chk"
        '
        'cmdSetAITest2
        '
        Me.cmdSetAITest2.Label = "AI启动开始"
        Me.cmdSetAITest2.Name = "cmdSetAITest2"
        '
        'cmdAIEnd2
        '
        Me.cmdAIEnd2.Label = "AI结束"
        Me.cmdAIEnd2.Name = "cmdAIEnd2"
        '
        'cmdAbout2
        '
        Me.cmdAbout2.Label = "　　版本信息"
        Me.cmdAbout2.Name = "cmdAbout2"
        '
        'cmdHelp2
        '
        Me.cmdHelp2.Image = CType(resources.GetObject("cmdHelp2.Image"), System.Drawing.Image)
        Me.cmdHelp2.Label = "WEB帮助"
        Me.cmdHelp2.Name = "cmdHelp2"
        Me.cmdHelp2.ShowImage = True
        '
        'Btn_test
        '
        Me.Btn_test.Enabled = False
        Me.Btn_test.Label = "AItest"
        Me.Btn_test.Name = "Btn_test"
        Me.Btn_test.Visible = False
        '
        'Btn_AI1
        '
        Me.Btn_AI1.Enabled = False
        Me.Btn_AI1.Label = "範囲出力"
        Me.Btn_AI1.Name = "Btn_AI1"
        Me.Btn_AI1.Visible = False
        '
        'rbnCW
        '
        Me.Name = "rbnCW"
        Me.RibbonType = "Microsoft.Word.Document"
        Me.Tabs.Add(Me.Tab1)
        Me.Tabs.Add(Me.tabAppCW)
        Me.Tabs.Add(Me.tabCheckCW)
        Me.Tab1.ResumeLayout(False)
        Me.Tab1.PerformLayout()
        Me.tabAppCW.ResumeLayout(False)
        Me.tabAppCW.PerformLayout()
        Me.grpSpec.ResumeLayout(False)
        Me.grpSpec.PerformLayout()
        Me.grpClaim.ResumeLayout(False)
        Me.grpClaim.PerformLayout()
        Me.grpSupport.ResumeLayout(False)
        Me.grpSupport.PerformLayout()
        Me.grpOther.ResumeLayout(False)
        Me.grpOther.PerformLayout()
        Me.grpCheck.ResumeLayout(False)
        Me.grpCheck.PerformLayout()
        Me.grpInfo.ResumeLayout(False)
        Me.grpInfo.PerformLayout()
        Me.tabCheckCW.ResumeLayout(False)
        Me.tabCheckCW.PerformLayout()
        Me.grpSupport_Chk.ResumeLayout(False)
        Me.grpSupport_Chk.PerformLayout()
        Me.grpALL_Chk.ResumeLayout(False)
        Me.grpALL_Chk.PerformLayout()
        Me.grpEtc_Chk.ResumeLayout(False)
        Me.grpEtc_Chk.PerformLayout()
        Me.grpFig_Chk.ResumeLayout(False)
        Me.grpFig_Chk.PerformLayout()
        Me.Group2.ResumeLayout(False)
        Me.Group2.PerformLayout()
        Me.Group1.ResumeLayout(False)
        Me.Group1.PerformLayout()
        Me.Group_test.ResumeLayout(False)
        Me.Group_test.PerformLayout()

    End Sub

End Class

' Ribbon handlers for database setup, example-text import, the specification and term search
' panes, the reference-sign list, the edit-theme drop-down and help pages. Each click handler
' wraps one worker method in Try/Catch and reports failures through ShowErr with its own name, so
' errors never reach the ribbon. Most workers start from the active window of the active Word
' document and return early when there is none. Several then refuse documents containing fields
' and clear heading formatting before acting. Shared state is m_dicDocBySignName, keyed by Word
' window, m_htParaUser, which persists the chosen theme ID, and m_dtDocKeyword, which is searched
' by the item lookup button.
Imports PatStoryCW
Imports Microsoft.Office.Tools.Ribbon
Imports Word = Microsoft.Office.Interop.Word

Imports PatStoryCW.clsPatStoryCW_BL
Imports PatStoryCW.clsPatStory_DocCommon_CW
Imports PatStoryCW.clsPatStory2BL_CW
Imports PatStoryCW.clsPatStory_Common_CW_BL
Imports PatStoryCW.clsPatStoryCW_DB

Partial Public Class rbnCW
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    ''' <summary>
    ''' Warning text shown before an example import or a specification search: superscript and
    ''' subscript formatting in the source document is not carried into the target DB.
    ''' </summary>
    Private Const MSG_REMOVE_SUPB_FORMAT As String = _
        "在现行的例句读取功能中，对象文档内的上标、下标文字等格式信息未被反映在取入目标DB中。请知晓。"

    ''' <summary>
    ''' 处理开始
    ''' </summary>
    ''' <param name="srType">处理类型</param>
    ''' <remarks></remarks>
    Private Sub StartR(ByVal srType As START_R_TYPE)

        '------------------------------------------------------------
        '附图标记组件初期化（Ctrパネルの操作を開始する）
        '------------------------------------------------------------

        '变量
        Dim p_tcp As Microsoft.Office.Tools.CustomTaskPane = Nothing

        'thisAddInオブジェクトを取得する。
        Dim TI As ThisAddIn_CW = Globals.ThisAddIn_CW

        '给出选择文字的范围，在对象图标记组件内检索文字列。
        Dim win As Word.Window = TI.Application.ActiveDocument.ActiveWindow

        ' Without a window there is no selection to read, so the whole command is silently
        ' skipped.
        If win Is Nothing Then
            Return
        End If

        Dim rngOrg As Word.Range = Nothing
        Dim sel As Word.Selection = win.Selection
        rngOrg = sel.Range

        ' A selection containing fields the add-in cannot handle stops the command; ExistFields
        ' has already shown the warning.
        If ExistFields(rngOrg) Then
            Return
        End If

        Dim cwInfo As New ClaimWordsInfo(True)

        Dim rngTarget As Word.Range
        Dim strPreMsg As String = ""

        ' 取得附图标记组件
        Dim p_ctr As ctrRefWords_CW = TI.GetRefWordsCtrl(p_tcp, False)

        ' The branch is chosen by whether p_tcp comes back non-Nothing from GetRefWordsCtrl. If it
        ' does, the existing pane is shown and its list refreshed; otherwise a new control is
        ' built for this window.
        If p_tcp Is Nothing = False Then

            '组件已经创建（コントロールが作成済である。） 
            If Not p_tcp.Visible Then
                p_tcp.Visible = True
            End If

            p_ctr = CType(p_tcp.Control, ctrRefWords_CW)

            ' Only non-StartR calls check for an empty sign list. intMsgType 0 means no message, 1
            ' prepends a notice to the next dialog, and 2 shows a warning and stops.
            If srType <> START_R_TYPE.StartR Then
                Dim intMsgType As Integer = 0
                Dim signInfo As SignNameInfo2 = Nothing

                ' Sign information is held per Word window, so each open window keeps its own
                ' extracted names.
                If m_dicDocBySignName.ContainsKey(win) Then
                    signInfo = m_dicDocBySignName(win)
                End If

                ' A window seen for the first time gets an empty SignNameInfo2 and no message.
                ' Example: an existing entry with zero names, the sign filter checked and
                ' ALLName_Filter_Count = 3 gives intMsgType 2, and the command stops after the
                ' warning.
                If signInfo Is Nothing Then
                    m_dicDocBySignName.Add(win, New SignNameInfo2)
                ElseIf signInfo.m_lstSignNameInfo.Count = 0 Then
                    intMsgType = 1
                    If p_ctr.chkFilter_Sign.Checked AndAlso p_ctr.ALLName_Filter_Count > 0 Then
                        intMsgType = 2
                    End If
                End If

                Select Case intMsgType
                    Case 1
                        strPreMsg = "在关键词管理表中没有提取出语句。" & vbCrLf
                    Case 2
                        clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.WAR, "确认", _
                            "在关键词管理表中没有提取出语句。" & vbCrLf & "请将" & _
                            Chr(33127) & "有附图标记" & Chr(33128) & _
                            "功能关闭，或者通过关键词管理表的" & _
                            Chr(33127) & "追加" & Chr(33128) & "或" & _
                            Chr(33127) & "更新" & Chr(33128) & _
                            "按钮再次提取出语句。")
                        Return
                End Select
            End If

            Dim intMode As Integer = -1

            ' For a StartR call on a window with no entry yet, nothing has been added above, so
            ' the command ends here without touching the list.
            If Not m_dicDocBySignName.ContainsKey(win) Then
                Return
            End If

            rngTarget = Nothing

            ' With no selection, or a collapsed one where Start equals End, rngTarget stays
            ' Nothing and the whole document is the target.
            If rngOrg Is Nothing OrElse sel.Start = sel.End Then
                '範囲が選択されていない（文章全体が対象）
                Select Case clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.QUERY_YNC, "确认", _
                        strPreMsg & "要从整个文章中再次提取附图标记名称并加入列表中吗？" & vbCrLf & _
                        "   是 ：将当前的附图标记名称加入列表" & vbCrLf & _
                        "   否 ：更新为提取出的全部附图标记名称。" & vbCrLf & _
                        "  取消：中断处理。")
                    ' Yes means add to the current list (intMode 1), No means replace the list
                    ' (intMode 0), and Cancel or any other result aborts.
                    Case DialogResult.Yes
                        intMode = 1
                    Case DialogResult.No
                        intMode = 0
                    Case Else
                        Return
                End Select
            Else
                '選択範囲が対象
                rngTarget = rngOrg.Duplicate
                Select Case clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.QUERY_YNC, "确认", _
                        strPreMsg & "要将所选范围内的附图标记名称加入到当前列表中吗？" & vbCrLf & _
                        "   是 ：将当前的附图标记名称加入列表。" & vbCrLf & _
                        "   否 ：更新为所选范围的附图标记名称。" & vbCrLf & _
                        "  取消：中断处理。")
                    Case DialogResult.Yes
                        intMode = 1
                    Case DialogResult.No
                        intMode = 0
                    Case Else
                        Return
                End Select
            End If

            If intMode = -1 Then
                Return
            End If

            ' intMode is turned into the add-versus-replace flag that RefreshList expects.
            Dim blnAdd As Boolean = False
            If intMode = 1 Then
                blnAdd = True
            End If

            ' The pane can outlive its control; calling into a disposed control would throw, so
            ' the refresh is skipped in that case.
            If Not p_ctr.IsDisposed Then
                p_ctr.RefreshList(srType, rngTarget, blnAdd)
            End If

        Else
            '组件未创建（コントロールは未だ作成されていない。） 

            'コントロールを作成する。
            Dim rngSel As Word.Range = Nothing

            ' Heading formatting is cleared before the new control reads the document.
            HeaderClearFormatting(win)  'add 20150219

            ' As above, a collapsed selection leaves rngSel as Nothing, and the new control then
            ' works on the whole document.
            If rngOrg Is Nothing OrElse sel.Start = sel.End Then
                '範囲は選択されていない。
            Else
                '範囲は有効である
                rngSel = rngOrg.Duplicate   'Windowを閉じた場合に対策（add 20150708)
            End If

            '检索附图标记名称（符号名称取得）
            m_dicDocBySignName.Add(win, New SignNameInfo2)

            '检索附图标记（符号検出）
            p_ctr = New ctrRefWords_CW(Me, win, srType, rngSel, Nothing)

        End If

    End Sub

    ''' <summary>
    ''' All button handlers follow this pattern: run the worker and show any exception with the
    ''' handler name as context.
    ''' </summary>
    Private Sub cmdSearchSpecData_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cmdSearchSpecData.Click
        Try
            ' 処理実行
            SearchSpecData()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.Parent, "rbnCW.cmdSearchSpecData_Click", ex)
        End Try
    End Sub

    Private Sub cmdSearchTermEtc_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cmdSearchTermEtc.Click
        Try
            ' 処理実行
            SearchTermEtc()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.Parent, "rbnCW.cmdSearchTermEtc_Click", ex)
        End Try
    End Sub

    Private Sub cmdSetUpDB_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cmdSetUpDB.Click
        Try
            ' 処理実行
            SetUpDB()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.Parent, "rbnCW.cmdSetUpDB_Click", ex)
        End Try
    End Sub

    Private Sub SetUpDB()

        'thisAddInオブジェクトを取得する。
        Dim TI As ThisAddIn_CW = Globals.ThisAddIn_CW

        '対象ウインドウを取得する。
        Dim win As Word.Window = TI.Application.ActiveDocument.ActiveWindow

        ' With no active window the DB setup dialog is not opened.
        If win Is Nothing Then
            Return
        End If

        ' clsPatStoryCW_DB.SetUpDB takes a WordWindow built from the window handle, not the
        ' Word.Window itself.
        Dim oWin As New WordWindow(WordHanleUtility.GetHandleByWordWindow(win))


        clsPatStoryCW_DB.SetUpDB(oWin)

    End Sub

    Private Sub cmdImportSpecData_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cmdImportSpecData.Click
        Try
            ' 処理実行
            ImportSpecData()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.Parent, "rbnCW.cmdImportSpecData_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Header formatting is cleared and the formatting-loss warning shown before
    ''' clsPatStoryCW_DB.ImportSpecData runs.
    ''' </summary>
    Private Sub ImportSpecData()

        Dim TI As ThisAddIn_CW = Globals.ThisAddIn_CW
        Dim win As Word.Window = TI.Application.ActiveDocument.ActiveWindow

        ' Import is skipped when no window is active, so neither the formatting step nor the
        ' warning runs.
        If win Is Nothing Then
            Return
        End If

        '见出し内の書式をクリアする
        HeaderClearFormatting(win)      'add 20150219

        ' The warning comes before the import so the user sees it ahead of the import itself.
        ShowWarningRemoveSupbFormat(win)        'add 20151205

        clsPatStoryCW_DB.ImportSpecData(win)

    End Sub

    ''' <summary>
    ''' 显示例句读取时，忽略上、下标信息的警告信息
    ''' </summary>
    ''' <param name="oWin"></param>
    ''' <remarks></remarks>
    Private Sub ShowWarningRemoveSupbFormat(ByVal oWin As Word.Window)

        '可RejectのMsgBoxを表示する。
        Dim oWin2 As New WordWindow(WordHanleUtility.GetHandleByWordWindow(oWin))

        ' The message is shown through ShowRejectableMsg under the key
        ' REJECT_IMPORT_DOC_TEXT_WARN, with the window built from the Word window's handle as
        ' owner.
        ShowRejectableMsg(oWin2, _
            "REJECT_IMPORT_DOC_TEXT_WARN", clsPatStory_Msg_CW.MSG_TYPE.WAR, "确认", _
            MSG_REMOVE_SUPB_FORMAT)

    End Sub

    ''' <summary>
    ''' 搜索说明文字内容（明細記載内容を検索）
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SearchSpecData()

        'thisAddInオブジェクトを取得する。
        Dim TI As ThisAddIn_CW = Globals.ThisAddIn_CW

        '如果没有对象窗口的情况下
        Dim win As Word.Window = TI.Application.ActiveDocument.ActiveWindow

        If win Is Nothing Then
            Return
        End If

        Dim doc As Word.Document = win.Document

        ' Documents containing fields the add-in cannot recognise are refused before any
        ' formatting is changed.
        If ExistUnavailableFields(doc) Then
            Return
        End If

        '见出し内の書式をクリアする
        HeaderClearFormatting(win)      'add 20150219

        '対応するウインドに対応する検索結果コントロールを取得する（取得对应窗口的检索结果控件）
        Dim p_ctr As ctrSearchSpecData_CW = Nothing

        ' The warning is shown before the pane search, so it appears even when an existing pane is
        ' reused.
        ShowWarningRemoveSupbFormat(win)        'add 20151205

        ' Search panes are kept one per window. A visible pane on this window with a live control
        ' is reused by returning, while hidden panes for this window are gathered for removal.
        Dim oldTCPlist As New List(Of Microsoft.Office.Tools.CustomTaskPane)
        For Each p_tcp In TI.CustomTaskPanes
            If TypeOf (p_tcp.Control) Is ctrSearchSpecData_CW Then
                If p_tcp.Window Is Nothing = False AndAlso _
                    p_tcp.Window.Equals(win) Then
                    If p_tcp.Visible Then
                        p_ctr = CType((p_tcp.Control), ctrSearchSpecData_CW)
                        ' A visible pane whose control is already disposed falls through, and a
                        ' new control is created below.
                        If p_ctr.IsDisposed = False Then
                            '有効なコントロールが存在する場合は、見つける
                            Return
                        End If
                    Else
                        oldTCPlist.Add(p_tcp)
                    End If
                End If
            End If
        Next p_tcp

        ' Removal waits until the loop ends so the pane collection is not changed while it is
        ' being enumerated.
        For Each tcp1 In oldTCPlist
            '非表示維持中のタスクバーを削除する
            TI.CustomTaskPanes.Remove(tcp1)
        Next tcp1

        ' The constructor receives the ribbon and the window; the local reference is not used
        ' afterwards.
        p_ctr = New ctrSearchSpecData_CW(Me, win)

    End Sub


    ''' <summary>
    ''' 搜索术语等（用語等検索）
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SearchTermEtc()

        'thisAddInオブジェクトを取得する。
        Dim TI As ThisAddIn_CW = Globals.ThisAddIn_CW

        Dim win As Word.Window = TI.Application.ActiveDocument.ActiveWindow

        If win Is Nothing Then
            Return
        End If

        Dim doc As Word.Document = win.Document

        ' Term search uses the same field check, heading clean-up and one-pane-per-window rule as
        ' the specification search, but it shows no formatting warning.
        If ExistUnavailableFields(doc) Then
            Return
        End If

        '見出し内の書式をクリアする
        HeaderClearFormatting(win)      'add 20150219

        Dim p_ctr As ctrSearchTerm_CW = Nothing

        Dim oldTCPlist As New List(Of Microsoft.Office.Tools.CustomTaskPane)
        For Each p_tcp In TI.CustomTaskPanes
            If TypeOf (p_tcp.Control) Is ctrSearchTerm_CW Then
                If p_tcp.Window Is Nothing = False AndAlso _
                    p_tcp.Window.Equals(win) Then
                    If p_tcp.Visible Then
                        p_ctr = CType((p_tcp.Control), ctrSearchTerm_CW)
                        If p_ctr.IsDisposed = False Then
                            '有効なコントロールが存在する場合は、見つける
                            Return
                        End If
                    Else
                        oldTCPlist.Add(p_tcp)
                    End If
                End If
            End If
        Next p_tcp

        For Each tcp1 In oldTCPlist
            '非表示維持中のタスクバーを削除する
            TI.CustomTaskPanes.Remove(tcp1)
        Next tcp1

        p_ctr = New ctrSearchTerm_CW(Me, win)

    End Sub

    ''' <summary>
    ''' 应用类型的设置（応用種別の設定）
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetUserType()

        'thisAddInオブジェクトを取得する。
        Dim TI As ThisAddIn_CW = Globals.ThisAddIn_CW

        ' Licence flags decide which ribbon groups and tabs can be used.
        Dim blnAllow_App As Boolean = TI.AllowUse_App
        Dim blnAllow_App_N As Boolean = TI.AllowUse_App_N
        ' Despite its name, this flag is an inclusive OR: it is true when either application flag
        ' is set, or both.
        Dim blnAllow_App_XorN As Boolean = (blnAllow_App OrElse blnAllow_App_N)
        Dim blnAllow_Chk As Boolean = TI.AllowUse_Chk


        ' The claim, specification, other and check groups all follow the full application flag
        ' alone.
        Me.SetEnabledGroupCtrl(Me.grpClaim, blnAllow_App)
        Me.SetEnabledGroupCtrl(Me.grpSpec, blnAllow_App)
        Me.SetEnabledGroupCtrl(Me.grpOther, blnAllow_App)

        Me.SetEnabledGroupCtrl(Me.grpCheck, blnAllow_App)

        For Each ctrl In Me.grpSupport.Items

            ' In the support group, DB setup and example import need only one of the two
            ' application flags; every other item there needs the full flag. Example: App=False,
            ' App_N=True leaves only these two buttons enabled.
            If ctrl.Equals(Me.cmdSetUpDB) OrElse _
                ctrl.Equals(Me.cmdImportSpecData) Then

                'DB設定・例文取込
                ctrl.Enabled = blnAllow_App_XorN

            Else
                ctrl.Enabled = blnAllow_App

            End If
        Next ctrl

        Me.SetEnabledGroupCtrl(Me.grpALL_Chk, blnAllow_Chk)
        '未対応
        Me.cmdAboveChk.Enabled = False

        ' Each tab is shown only when its licence allows it.
        Me.tabCheckCW.Visible = blnAllow_Chk
        Me.tabAppCW.Visible = blnAllow_App_XorN

        'どちらも使用できない場合
        If blnAllow_Chk = False AndAlso _
                blnAllow_App_XorN = False Then
            ' When no feature is licensed, the application tab is still shown, so the add-in's
            ' ribbon does not vanish entirely.
            Me.tabAppCW.Visible = True
        End If

        ' SetHook is called only after all enable and visibility settings above are applied.
        TI.SetHook()

    End Sub

    ''' <summary>
    ''' 设置组内控件的可用性
    ''' </summary>
    ''' <param name="grp"></param>
    ''' <param name="blnEnabled"></param>
    ''' <remarks></remarks>
    Private Sub SetEnabledGroupCtrl(ByVal grp As Microsoft.Office.Tools.Ribbon.RibbonGroup, ByVal blnEnabled As Boolean)

        ' Every item in the group gets the same state, with no per-item exceptions.
        For Each ctr As RibbonControl In grp.Items
            ctr.Enabled = blnEnabled
        Next ctr

    End Sub

    ''' <summary>
    ''' 检查的完整性（整合性チェックを行う）
    ''' </summary>
    ''' <remarks></remarks>
    Private Function ExistUnavailableFields(ByVal oDoc As Word.Document) As Boolean

        ' Wraps the business-layer check and warns the user when it finds fields. A True result
        ' means the caller must stop.
        Dim blnExist As Boolean = clsPatStoryCW_BL.ExistUnavailableFields(oDoc)

        If (blnExist) Then
            clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.WAR, _
                "中断", "包含有在插件侧无法识别的字段信息。")
        End If

        Return blnExist

    End Function

    Private Function ExistFields(ByVal rng As Word.Range) As Boolean

        ' Same pattern as ExistUnavailableFields, but it checks only the given range, such as the
        ' current selection in StartR.
        Dim blnExist As Boolean = clsPatStoryCW_BL.ExistFields(rng)

        If (blnExist) Then
            clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.WAR, _
                "中断", "对象范围内包含不能在插件侧处理的字段信息。")
        End If

        Return blnExist

    End Function

    Private Sub cmdEditDocInfoSetUp_ButtonClick(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cmdEditDocInfoSetUp.Click
        Try
            ' 処理実行
            EditDocInfoSetUp()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.Parent, "rbnCW.cmdEditDocInfoSetUp_Click", ex)
        End Try
    End Sub

    '編集主体設定処理実行
    Private Sub EditDocInfoSetUp()
        '編集主体の名前マスタの設定（明細書・請求の範囲）（编辑主体的名称设置）
        Using dlg As New dlgEditThemeSetUp_CW(Me)
            ' The dialog is modal, so the document update below runs only after it closes.
            dlg.ShowDialog(Me.Parent)
        End Using

        '文書への反映
        SelectWordDoc(Nothing)
    End Sub

    Private Sub ddnEditTheme_SelectionChanged(sender As Object, e As RibbonControlEventArgs) Handles ddnEditTheme.SelectionChanged
        Try
            '项目选择变更
            Dim item = Me.ddnEditTheme.SelectedItem
            ' Items without a Tag are ignored. The Tag holds the theme ID as set in
            ' SetEditThemeDropDown.
            If item Is Nothing = False AndAlso _
                item.Tag Is Nothing = False Then
                Dim intID = CInt(item.Tag)
                Me.ThemeSetting.CurrentID = intID

                ' The chosen ID is saved under EDIT_THEME_ID in the user parameters so the
                ' selection is kept.
                m_htParaUser("EDIT_THEME_ID") = intID
                clsUtil_CW.SaveAppUserPara(m_htParaUser)
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.Parent, "rbnCW.ddnEditTheme_SelectionChanged", ex)
        End Try
    End Sub

    Public Sub SetThemeID(ByVal intID As Integer)
        ' Finds the first drop-down item whose Tag equals the ID; with no match the item stays
        ' Nothing and the selection is left unchanged.
        Dim item = (From it In Me.ddnEditTheme.Items _
                        Where CInt(it.Tag) = intID).FirstOrDefault
        If item Is Nothing = False Then
            Me.ddnEditTheme.SelectedItem = item

            '为了实际的选择事件发生时，内部数据被更新
            Me.ThemeSetting.CurrentID = intID
        End If

        '和上述Event的処理記録している内容相同
        m_htParaUser("EDIT_THEME_ID") = intID
        ' The ID is saved even when no drop-down item matched it.
        clsUtil_CW.SaveAppUserPara(m_htParaUser)
    End Sub

    ''' <summary>
    ''' Rebuilds the drop-down from ThemeSetting.ThemeList. Each item's label is the theme name and
    ''' its Tag is the theme ID.
    ''' </summary>
    Public Sub SetEditThemeDropDown(Optional ByVal intDefaultID As Integer = 0)
        '编辑主题的设置
        Me.ddnEditTheme.Items.Clear()
        For Each theme In Me.ThemeSetting.ThemeList
            Dim item1 = Factory.CreateRibbonDropDownItem
            Dim strName = theme.Name
            item1.Label = strName
            Dim intID = theme.ID
            item1.Tag = intID

            Me.ddnEditTheme.Items.Add(item1)

        Next theme
        ' Selection and saving go through SetThemeID. With the default of 0 and no theme whose ID
        ' is 0, nothing is selected, yet 0 is still saved under EDIT_THEME_ID.
        Me.SetThemeID(intDefaultID)

    End Sub

    ''' <summary>
    ''' Public entry point that takes name/value pairs, hands them to RefDocToSign, and shows any
    ''' exception instead of passing it on to the caller.
    ''' </summary>
    Public Sub subRefDocToSign(ByVal lst As List(Of KeyValuePair(Of String, String)))
        '符号一覧取込用サブルーチン(从所选文档取入附图标记用的子程序)
        Try
            ' 処理実行
            RefDocToSign(lst)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.Parent, "rbnCW.subRefDocToSign", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the help page for the full application edition in the default browser.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cmdHelp.Click
        Try
            ' 処理実行
            System.Diagnostics.Process.Start("http://help.example/typec_all.html")
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.Parent, "rbnCW.cmdHelp_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the help page for the checking edition.
    ''' </summary>
    Private Sub cmdHelp2_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cmdHelp2.Click
        Try
            ' 処理実行
            System.Diagnostics.Process.Start("http://help.example/typec_pro.html")
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.Parent, "rbnCW.cmdHelp2_Click", ex)
        End Try
    End Sub

    Private Sub ShowHelp()

        Dim TI As ThisAddIn_CW = Globals.ThisAddIn_CW

        Dim blnAllow_App As Boolean = TI.AllowUse_App
        Dim blnAllow_Chk As Boolean = TI.AllowUse_Chk

        Dim u1 As String = ""


        ' The full application licence takes precedence. When only checking is allowed, the second
        ' page is chosen; when neither is, u1 stays empty and nothing is opened.
        If blnAllow_App Then     '应用版

            u1 = "http://help.example/typec_all.html"

        ElseIf blnAllow_Chk Then    'Pro版 

            u1 = "http://help.example/typec_pro.html"

        End If

        If u1.Length > 0 Then
            System.Diagnostics.Process.Start(u1)
        End If

    End Sub

    ''' <summary>
    ''' （AIエンジン使用の場合）Windowsファイヤフォール設定に関する警告。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowWarningWinFireWallMsg()

        ' The firewall reminder appears only when an AI install file path is set and that file
        ' exists on disk.
        If m_AI_InsFile <> "" AndAlso _
                System.IO.File.Exists(m_AI_InsFile) Then

            Const MSG3 = _
                vbCrLf & "设置Windows防火墙了吗？" & vbCrLf & _
                "请参照""QUATEVEX系列（AI引擎注意事项）.pdf""进行设置。"

            ' Shown through ShowRejectableMsg under the key AI_WIN_FIREWALL, with the ribbon's
            ' parent as owner.
            ShowRejectableMsg(Me.Parent, _
                "AI_WIN_FIREWALL", clsPatStory_Msg_CW.MSG_TYPE.WAR, "确认", _
                MSG3)

        End If

    End Sub


    Private Sub Btn_ItemGet_Click(sender As Object, e As RibbonControlEventArgs) Handles Btn_ItemGet.Click
        Try

        Dim TI As ThisAddIn_CW = Globals.ThisAddIn_CW

        '対象ウインドウを取得する。
        Dim win As Word.Window = TI.Application.ActiveDocument.ActiveWindow

        If win Is Nothing Then
            Return
        End If

        Dim doc As Word.Document = win.Document

        ' Documents with unrecognised fields are refused before the caret lookup.
        If ExistUnavailableFields(doc) Then
            Return
        End If

        Dim rngAll As Word.Range = doc.Range()

        Dim stItem As String
        Dim stDoc As String = doc.Content.Text

        ' GetItemIDByCarret returns the item at the caret position in this window; an empty string
        ' means nothing was detected.
        stItem = GetItemIDByCarret(win)

        If stItem = "" Then
            stItem = "検出NG"
            MessageBox.Show(stItem)
        Else
            ' Keyword rows whose SIGN_NAME matches the detected item are sorted with the longest
            ' KEYWORD first.
            Dim drsKey As DataRow() = (From r As DataRow In m_dtDocKeyword.Rows _
                                                Where stItem.Equals(CStr(r("SIGN_NAME"))) _
                                                Order By ("" & r("KEYWORD")).Length Descending).ToArray

            ' Column index 2 of the first, longest-keyword row replaces the detected item.
            ' Example: matching rows with keywords "A" and "AB" give the "AB" row. With no match,
            ' the detected item itself is shown.
            If drsKey.Length > 0 Then stItem = CStr(drsKey(0)(2))

            MessageBox.Show("現在：" + stItem)
        End If

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.Parent, "rbnCW.Btn_ItemGet_Click", ex)
        End Try
    End Sub

#Region "クラス"
    '''<summary>符号に関連する情報をまとめたクラス（用于汇总符号关联信息的类）</summary>
    Partial Public Class SignNameInfo2
        ''' <summary>
        ''' Each new instance starts with an empty list, so callers can add text without a Nothing
        ''' check.
        ''' </summary>
        Public m_lstDelUpText As New List(Of String)

    End Class
#End Region

End Class

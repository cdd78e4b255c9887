' Runs the claim-related ribbon commands of rbnCW against the active Word window. Each entry point
' resolves that window, stops when ExistUnavailableFields reports the document, clears header
' formatting, and parses the document into a clsPatStoryCW_BL.DocRange that supplies claim and
' specification data. subClaimPaste opens a claim-paste pane for the claims that ClaimCheck flags.
' subCheckClaim uses the per-window term list in m_dicDocBySignName to choose between rebuilding
' terms (subCheckAbove or StartR) and reusing them, then opens the claim-tree dialog.
' subCheckAbove merges dialog-derived words into the reference-word task pane, and the remaining
' helpers focus the window, test a document setting in its Open XML, and insert a picture under a
' named figure label.
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports System.Text.RegularExpressions

Partial Public Class rbnCW

    Inherits RibbonBase

    '********************************************************************
    '　機能：権利化用─請求項の主従関係の問題点チェック機能
    '********************************************************************
    Private Sub subClaimPaste()

        Dim oTI As ThisAddIn_CW = Globals.ThisAddIn_CW
        Dim oWin As Microsoft.Office.Interop.Word.Window = oTI.Application.ActiveDocument.ActiveWindow
        If oWin Is Nothing Then
            Exit Sub
        End If
        Dim oDoc As Microsoft.Office.Interop.Word.Document = oWin.Document
        ' The field check runs before any formatting call, so a rejected document is left
        ' unchanged.
        If ExistUnavailableFields(oDoc) Then
            Exit Sub
        End If
        clsPatStoryCW_BL.HeaderClearFormatting(oWin)
        ' Called before DocRange is constructed, so the parse sees the document as this call
        ' leaves it.
        clsPatStoryCW_BL.ReplaceAutoParFmtToText(oWin)

        Dim oDR As New clsPatStoryCW_BL.DocRange(oWin, False)
        Dim claim As clsPatStory_DocCommon_CW.ClaimData = oDR.ClaimDocData
        If claim Is Nothing Then
            Call clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.WAR, "中断", "无法从本申请中读取权利要求书")
            Exit Sub
        Else
            Dim oDoc_ClaimNo As clsPatStoryCW_BL.ItemRangeInfo '挿入先基点取得（クレームNo)
            ' Claim number 1 must be locatable; if the claim list has no claim numbered 1, the
            ' command stops with the same warning as for missing claim data.
            oDoc_ClaimNo = (From itmRngEx In oDR.ClaimNoRangeList Where itmRngEx.Number = 1).FirstOrDefault
            If oDoc_ClaimNo Is Nothing Then
                Call clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.WAR, "中断", "无法从本申请中读取权利要求书")
                Exit Sub
            End If
            Dim strSPC As String = vbCrLf
            Dim intGroup As Integer = -1
            ' ClaimCheck analyses the specification and claim data. Its dependency list is ordered
            ' by claim number and reduced to claims whose Injustice flag is True, so entries for
            ' claims 5, 2 and 3 with only 5 and 2 flagged yield [2, 5].
            Dim ClaimCk As clsPatStory2BL_CW.ClaimCheck = New clsPatStory2BL_CW.ClaimCheck(oDR.SpecificationDocData, oDR.ClaimDocData, False, Nothing, True, Nothing, True, oWin, Me, Nothing)
            Dim lstClaimDependInfo = From ClaimDepend In ClaimCk.ClaimDependInfoList Order By ClaimDepend.ClaimNo
            Dim lstClaimNoPaste As List(Of Integer) = (From lstClaimNo In lstClaimDependInfo Where lstClaimNo.Injustice = True Select lstClaimNo.ClaimNo).ToList
            ' When no claim is flagged, the warning is shown and no pane is opened.
            If lstClaimNoPaste Is Nothing OrElse lstClaimNoPaste.Count = 0 Then
                Call clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.WAR, "无检测数据", "无法从本申请中读取权利要求书")
                Exit Sub
            Else

                If claim.ClaimList.Count > 0 Then
                    Dim lstTaskPane As New List(Of Microsoft.Office.Tools.CustomTaskPane)
                    ' Only panes holding a ctrClaimPaste_CW for this same window are considered. A
                    ' visible one with a live control ends the command and leaves that pane as is.
                    ' Hidden ones are collected for removal.
                    For Each ctp As Microsoft.Office.Tools.CustomTaskPane In oTI.CustomTaskPanes
                        If (TypeOf ctp.Control Is ctrClaimPaste_CW AndAlso ctp.Window IsNot Nothing) AndAlso
                        ctp.Window.Equals(oWin) Then
                            If ctp.Visible Then
                                Dim ctrl As ctrClaimPaste_CW = ctp.Control
                                If ctrl.IsDisposed = False Then
                                    Exit Sub
                                End If
                            Else
                                lstTaskPane.Add(ctp)
                            End If
                        End If
                    Next ctp
                    ' Removal runs in a separate loop so CustomTaskPanes is not modified while it
                    ' is being enumerated.
                    For Each ctp In lstTaskPane
                        oTI.CustomTaskPanes.Remove(ctp)
                    Next ctp

                    ' The "CLAIM" item is located by name; without it the pane cannot be
                    ' positioned, so processing stops.
                    Dim oDoc_Claim As Microsoft.Office.Interop.Word.Range = oDR.GetDocRange("CLAIM", clsPatStoryCW_BL.ItemRangeInfo.RANGE_TYPE.Name, False, False, clsPatStory_DocCommon_CW.TOKU_JITSU_TYPE.None, Nothing)

                    If oDoc_Claim Is Nothing Then
                        Call clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.WAR, "中断", "因无法找到对应而数据处理被中断。")
                        Exit Sub
                    End If

                    ' Collapsing to the start leaves a caret at the top of the claims instead of
                    ' selecting the whole section. The view is scrolled there before the caret is
                    ' selected.
                    oDoc_Claim.Collapse(Word.WdCollapseDirection.wdCollapseStart)
                    oWin.ScrollIntoView(oDoc_Claim)
                    oDoc_Claim.Select()

                    ' Constructing the paste control is the final step; it receives the window,
                    ' the parsed DocRange and the sorted flagged claim numbers.
                    Dim ctrClaimPaste As New ctrClaimPaste_CW(oWin, oDR, lstClaimNoPaste)
                End If
            End If
        End If

    End Sub
    '********************************************************************
    '　機能：検査している処理の内容から、クレームツリーにて主従関係の検査をする
    '
    '　条件：現在に行を基準とする
    '********************************************************************
    Private Sub subCheckClaim()

        Dim oTI As ThisAddIn_CW = Globals.ThisAddIn_CW
        Dim oWin As Microsoft.Office.Interop.Word.Window = oTI.Application.ActiveDocument.ActiveWindow
        If oWin Is Nothing Then
            Exit Sub
        End If

        Dim oDoc As Microsoft.Office.Interop.Word.Document = oWin.Document
        If ExistUnavailableFields(oDoc) Then
            Exit Sub
        End If
        clsPatStoryCW_BL.HeaderClearFormatting(oWin)

        ' Unlike subClaimPaste, DocRange is constructed with True here.
        Dim oDR As New clsPatStoryCW_BL.DocRange(oWin, True)
        ' Processing continues when either claim or specification data was read; it stops only
        ' when both are missing.
        If oDR Is Nothing OrElse ((oDR.ClaimDocData Is Nothing) AndAlso (oDR.SpecificationDocData Is Nothing)) Then
            Call clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.WAR, "中断", "无法从本申请中读取权利要求书和说明书")
            Exit Sub
        End If

        '------------------------------------
        '　請求の範囲上部に出力する前提用語の一覧
        '------------------------------------
        Dim ClaimD As clsPatStory_DocCommon_CW.ClaimData
        ClaimD = oDR.ClaimDocData

        '------------------------------------
        '　検査の終了位置：カーソルの終段落(優先）、範囲選択している場合はその範囲の終位置
        '------------------------------------
        Dim oSel As Word.Selection = oWin.Selection
        ' A collapsed selection (Start = End) is treated the same as having no selection.
        Dim oRng As Word.Range = oSel.Range

        '======================================
        '　初回／以降で処理が異なる
        '======================================
        If m_dicDocBySignName.ContainsKey(oWin) = False OrElse
            (m_dicDocBySignName.ContainsKey(oWin) AndAlso m_dicDocBySignName(oWin).m_lstSignNameInfo.Count = 0) Then
            '------------------------------------
            '　選択範囲がない場合は全段落
            '　範囲選択がある場合は、その範囲を含む段落
            '------------------------------------
            If (oRng Is Nothing) OrElse oSel.Start = oSel.End Then
                ' First run for this window: the window has no entry, or an entry with an empty
                ' term list. With no selection and claim text containing 所述, premise terms are
                ' taken from the whole claims (rngTarget Nothing); otherwise StartR(Pro) builds
                ' terms.
                If (Not ClaimD Is Nothing) AndAlso (Not ClaimD.Text Is Nothing) AndAlso (ClaimD.Text.IndexOf("所述") > -1) Then
                    Call subCheckAbove(False, Nothing)
                Else
                    Call Me.StartR(START_R_TYPE.Pro)
                    ' If StartR still leaves the window's term list empty, the command ends before
                    ' the claim dialog is opened.
                    If Me.m_dicDocBySignName(oWin).m_lstSignNameInfo.Count = 0 Then
                        Exit Sub
                    End If
                End If
            Else
                ' With a selection, the caret's item decides: inside the claims, terms are taken
                ' from the selected range only; anywhere else, StartR(Pro) rebuilds them.
                Dim strItemID As String = clsPatStoryCW_BL.GetItemIDByCarret(oWin)
                If strItemID = "CLAIM" Then
                    Call subCheckAbove(False, oRng)
                Else
                    Me.StartR(START_R_TYPE.Pro)
                    If Me.m_dicDocBySignName(oWin).m_lstSignNameInfo.Count = 0 Then
                        Exit Sub
                    End If
                End If
            End If
        Else
            ' Terms already exist, so the existing pane is made visible first. Every rebuild below
            ' is gated by a Yes/No query, and answering No keeps the current terms and goes
            ' straight to the dialog.
            Call Me.StartR_VisibleON()
            '------------------------------------
            '　選択範囲がない場合は全段落
            '　範囲選択がある場合は、その範囲を含む段落
            '------------------------------------
            If (oRng Is Nothing) OrElse oSel.Start = oSel.End Then
                If (Not ClaimD Is Nothing) AndAlso (Not ClaimD.Text Is Nothing) AndAlso (ClaimD.Text.IndexOf("所述") > -1) Then
                    If clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.QUERY_YN, "确认", "该词语已存在于关键词管理表中。" & vbCrLf & "您想重新提取上述术语并进行一次性检查吗？" & vbCrLf & " （如果您想使用已经存在于关键词管理表中的词语进行一次性检查的话，请选择否。）") = System.Windows.Forms.DialogResult.Yes Then
                        Call subCheckAbove(False, Nothing)
                    End If
                End If
            Else
                Dim strItemID As String = clsPatStoryCW_BL.GetItemIDByCarret(oWin)
                If strItemID = "CLAIM" Then
                    If clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.QUERY_YN, "确认", "该词语已存在于关键词管理表中。" & vbCrLf & "您想重新提取上述术语并进行一次性检查吗？" & vbCrLf & " （如果您想使用已经存在于关键词管理表中的词语进行一次性检查的话，请选择否。）") = System.Windows.Forms.DialogResult.Yes Then
                        Call subCheckAbove(False, oRng)
                    End If
                Else
                    ' Selection outside the claims: No on this question falls back to offering a
                    ' whole-claims re-extraction, but only when 所述 occurs; Yes runs StartR(Pro)
                    ' instead.
                    If clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.QUERY_YN, "确认", "在关键词管理表中已经存在词语，但更新成指定范围的词语并进行一次性检查了吗？") = System.Windows.Forms.DialogResult.No Then
                        If (Not ClaimD Is Nothing) AndAlso (Not ClaimD.Text Is Nothing) AndAlso (ClaimD.Text.IndexOf("所述") > -1) Then
                            If clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.QUERY_YN, "确认", "该词语已存在于关键词管理表中。" & vbCrLf & "您想重新提取上述术语并进行一次性检查吗？" & vbCrLf & " （如果您想使用已经存在于关键词管理表中的词语进行一次性检查的话，请选择否。）") = System.Windows.Forms.DialogResult.Yes Then
                                Call subCheckAbove(False, Nothing)  '再度操作実行
                            End If
                        End If
                    Else
                        Me.StartR(START_R_TYPE.Pro)
                        If Me.m_dicDocBySignName(oWin).m_lstSignNameInfo.Count = 0 Then
                            Exit Sub
                        End If
                    End If
                End If
            End If
        End If

        '２）請求の範囲の検査（チェック）
        Dim oWW As New clsPatStoryCW_BL.WordWindow(WordHanleUtility.GetHandleByWordWindow(oWin))
        ' The dialog opens on the claim-tree page and is shown with the Word window's handle as
        ' owner, only when it reports Ready.
        Dim dlgCC As New dlgCheckClaim_CW(dlgCheckClaim_CW.SHOW_PAGE.ClaimTree, oWin, Me, oDR, ClaimD, 0)
        If dlgCC.Ready Then
            dlgCC.Show(oWW)
        End If

    End Sub

    ''' <summary>
    ''' With blnShow False, claim-derived words are merged into the premise-term list, and when
    ''' rngTarget is given both lists are filtered to words occurring in that range. With blnShow
    ''' True the dialog itself is shown. Both callers here pass False.
    ''' </summary>
    Private Sub subCheckAbove(ByVal blnShow As Boolean, ByVal rngTarget As Microsoft.Office.Interop.Word.Range)
        '------------------------------------
        '　請求の範囲上部に出力する前提用語の一覧
        '------------------------------------
        Dim oTI As ThisAddIn_CW = Globals.ThisAddIn_CW
        Dim oWin As Microsoft.Office.Interop.Word.Window = oTI.Application.ActiveDocument.ActiveWindow
        If oWin Is Nothing Then
            Exit Sub
        End If

        Dim oDoc As Microsoft.Office.Interop.Word.Document = oWin.Document
        If ExistUnavailableFields(oDoc) Then
            Exit Sub
        End If
        clsPatStoryCW_BL.HeaderClearFormatting(oWin)

        Dim useWord As New clsPatStory_Common_CW_BL.ClaimWordsInfo(True)
        Dim oDR As New clsPatStoryCW_BL.DocRange(oWin, True)
        If oDR Is Nothing OrElse oDR.ClaimDocData Is Nothing Then
            Call clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.WAR, "中断", "无法从本申请中读取权利要求书")
            Exit Sub
        End If

        '------------------------------------
        '　フィルター設定の引継ぎ（フィルターを残さない）
        '------------------------------------
        Dim filterSign As String = "" & m_htParaUser("FILTER_SIGN")    'フィルター設定の引継ぎ
        ' Concatenating with "" turns a missing FILTER_SIGN entry into an empty string. A true
        ' flag is reset to False and saved, so the filter setting does not carry over into this
        ' run.
        If filterSign <> "" AndAlso clsUtil_CW.ConvStrToBln(filterSign) Then
            m_htParaUser("FILTER_SIGN") = clsUtil_CW.ConvBlnToStr(False)
            clsUtil_CW.SaveAppUserPara(m_htParaUser)
        End If

        Dim ClaimD As clsPatStory_DocCommon_CW.ClaimData
        ClaimD = oDR.ClaimDocData
        '------------------------------------
        '　ユーザー辞書テーブルから、請求の範囲上部に出力する前提用語を読込
        '------------------------------------
        Dim dlg As New dlgCheckAbove_CW(oWin, Me, oDR, ClaimD, blnShow)
        ' The new list is replaced at once by the dialog's AboveWord list.
        Dim lstAboveWord As New List(Of String)
        lstAboveWord = dlg.AboveWord

        If Not blnShow Then
            'かかってくる請求項などを前提用語に含める
            Dim lstClaimEtcWord As List(Of String) = dlg.ClaimEtcWord
            Dim lstClaimEtcWord2 As New List(Of String)     'Claimに含まれる修飾語が登録されてしまう不具合の修正
            ' A copy is filtered so the loop over lstClaimEtcWord is not disturbed by the
            ' removals.
            lstClaimEtcWord2.AddRange(lstClaimEtcWord)

            ' Premise words deduplicated and ordered longest first for the prefix test below.
            Dim lstAboveWord2 As List(Of String) = (From uWordX In lstAboveWord Order By uWordX.Length Descending).Distinct.ToList

            For intNum As Integer = 0 To lstClaimEtcWord.Count - 1

                Dim strword1Pre As String = lstClaimEtcWord(intNum)
                Dim strFindPreKeyRe As String = ""
                ' A claim word that is a prefix of any premise word is dropped from the copy; for
                ' example, claim word "AB" is removed when premise word "ABC" exists.
                Dim friend_key = (From it In lstAboveWord2 Where it.StartsWith(strword1Pre)).Distinct.ToList
                If friend_key.Count > 0 Then
                    lstClaimEtcWord2.Remove(strword1Pre)
                End If
            Next intNum
            '------------------------------------
            '  dup word from Carater.
            If Not rngTarget Is Nothing Then
                Dim strNewText_Sel As String = ""
                ' Range text of length 0 or 1 leaves the search text empty, so every non-empty
                ' word then finds no match and is removed from both lists.
                If (Not rngTarget.Text Is Nothing) AndAlso rngTarget.Text.Length > 1 Then
                    strNewText_Sel = rngTarget.Text
                End If

                '　重複した場合、後者を消すため、先に処理
                '２）請求の範囲上部に出力する前提用語に追加
                Dim useAbove As New List(Of String)
                ' The loop runs over a longest-first copy because lstAboveWord is modified inside
                ' it. Words not found in the selected text are removed from the premise list.
                useAbove.AddRange((From iAbove In lstAboveWord Order By iAbove.Length Descending).ToList)
                For Each iAWord As String In useAbove
                    Dim matchSels As MatchCollection = Regex.Matches("" & strNewText_Sel, Regex.Escape(iAWord))
                    '－－－　キーワードが含まれていない場合
                    If matchSels.Count = 0 Then
                        lstAboveWord.Remove(iAWord)
                        Continue For
                    End If
                    ' Each occurrence is overwritten with full-width spaces of the same length.
                    ' Equal length keeps the other match indices valid. Left takes the m.Index
                    ' characters before the match, and the 1-based Mid resumes just after it; for
                    ' index 2 and length 3, Left keeps 2 characters and Mid starts at position 6.
                    ' Because longer words go first, text "XYZ" with words "XYZ" and "YZ" masks
                    ' "XYZ" and then drops "YZ".
                    For Each m As Match In matchSels
                        Dim intStart As Integer = m.Index
                        Dim intLength As Integer = m.Length
                        Dim strSpace As String = clsUtil_CW.RepeatString("　", intLength)
                        strNewText_Sel = Left(strNewText_Sel, intStart) & strSpace & Mid(strNewText_Sel, intStart + intLength + 1)
                    Next m
                Next iAWord
                '  重複語
                '　重複した場合、短い方を消すため、後に処理
                Dim useSelClaimAbove As New List(Of String)
                ' Claim words are matched after premise words, on text already masked by them. A
                ' claim word overlapping a premise-word occurrence therefore no longer matches and
                ' is dropped, so premise words win.
                useSelClaimAbove.AddRange((From iAbove In lstClaimEtcWord2 Order By iAbove.Length Descending).ToList)
                For Each iAWord As String In useSelClaimAbove
                    Dim matchSels As MatchCollection = Regex.Matches("" & strNewText_Sel, Regex.Escape(iAWord))
                    '－－－　キーワードが含まれていない場合
                    If matchSels.Count = 0 Then
                        lstClaimEtcWord2.Remove(iAWord)
                        Continue For
                    End If
                    For Each m As Match In matchSels
                        Dim intStart As Integer = m.Index
                        Dim intLength As Integer = m.Length
                        Dim strSpace As String = clsUtil_CW.RepeatString("　", intLength)
                        strNewText_Sel = Left(strNewText_Sel, intStart) & strSpace & Mid(strNewText_Sel, intStart + intLength + 1)
                    Next m
                Next iAWord
            End If
            '------------------------------------
            '　dup word from Carater'end
            '------------------------------------
            lstAboveWord.AddRange(lstClaimEtcWord2)
        End If

        ' An empty list becomes Nothing. A new pane then receives Nothing, and an existing pane is
        ' not refreshed.
        If lstAboveWord.Count = 0 Then
            lstAboveWord = Nothing
        End If
        Dim oSignNameInfoClass As Microsoft.Office.Tools.CustomTaskPane = Nothing
        ' GetRefWordsCtrl reports the pane through its ByRef argument. When no pane exists, a
        ' fresh SignNameInfo2 is registered for this window before the control is created, giving
        ' subCheckClaim's term-count checks an entry to read.
        Dim refctl As ctrRefWords_CW = oTI.GetRefWordsCtrl(oSignNameInfoClass, False)
        If oSignNameInfoClass Is Nothing Then
            '符号などを記録する初期化をしておく
            m_dicDocBySignName.Add(oWin, New SignNameInfo2())
            refctl = New ctrRefWords_CW(Me, oWin, START_R_TYPE.Pro, Nothing, lstAboveWord)
        Else
            If (Not refctl.IsDisposed) AndAlso (Not lstAboveWord Is Nothing) Then
                ' The pane's filter checkbox is cleared before refreshing, matching the
                ' FILTER_SIGN reset saved above.
                If refctl.chkFilter_Sign.Checked Then
                    refctl.chkFilter_Sign.Checked = False
                End If
                refctl.RefreshAbove(lstAboveWord)
            End If
        End If

        '２）請求の範囲の検査（チェック）
        Dim oWW As New clsPatStoryCW_BL.WordWindow(WordHanleUtility.GetHandleByWordWindow(oWin))
        ' When blnShow is False the dialog is used only as a source of word lists and is never
        ' displayed.
        If dlg.Ready Then
            If blnShow Then
                dlg.Show(oWW)
            End If
        End If

        ' Focus is returned to the document window after the pane work so editing can continue.
        SelectWordDoc(oWin)

    End Sub
    '********************************************************************
    '　機能：ワードでの作業ができるようにするために、ワードの画面を選択状態にする。
    '********************************************************************
    Private Sub SelectWordDoc(Optional ByVal oWin As Microsoft.Office.Interop.Word.Window = Nothing)
        '### *** カスタムタスクペイン（任意のオブジェクトへ切り替えようとすると失敗） ###
        If oWin Is Nothing Then
            Dim oTI As ThisAddIn_CW = Globals.ThisAddIn_CW
            ' Without an argument, the active document's window is used.
            oWin = oTI.Application.ActiveDocument.ActiveWindow
        End If
        If Not oWin Is Nothing Then
            oWin.SetFocus()
        End If

    End Sub
    '********************************************************************
    '　機能：doNotAutoCompressPicturesを確認するチェック
    '********************************************************************
    Private Function IsNotAutoCompressPictures(ByVal oWin As Word.Window) As Boolean
        Dim blnRet As Boolean = False

        Dim oDoc As Word.Document = oWin.Document

        ' WordOpenXML returns the content as a single flat-package XML string. Setting XmlResolver
        ' to Nothing keeps Load from resolving external resources.
        Dim strDocOpenXml As String = oDoc.Content.WordOpenXML
        Using strReader As New IO.StringReader(strDocOpenXml)
            Dim xmlDoc As New Xml.XmlDocument
            xmlDoc.XmlResolver = Nothing
            xmlDoc.Load(strReader)
            Dim nListPK As Xml.XmlNodeList = xmlDoc.GetElementsByTagName("pkg:package")
            If nListPK.Count > 0 Then
                Dim nodeRel As Xml.XmlElement = nListPK.Item(0)
                ' GetElementsByTagName matches the qualified name, so only the "w:" prefix is
                ' found. The result is True only when the element exists under the first
                ' pkg:package node.
                Dim nListDNAC As Xml.XmlNodeList = nodeRel.GetElementsByTagName("w:doNotAutoCompressPictures")
                blnRet = (nListDNAC.Count > 0)
            End If
        End Using

        ' Every False result also shows the warning, so callers need not report it themselves.
        If Not blnRet Then
            Call clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.WAR, "中断", "该文件中的图像被设置成进行压缩。" & vbCrLf & "请设置成不压缩文件内的图像。")
        End If

        Return blnRet

    End Function
    '********************************************************************
    '　機能：カーソル位置に図を挿入する。
    '********************************************************************
    Private Sub InsertImage(ByVal oWin As Word.Window, ByVal strImgName As String, ByVal strImgFile As String)

        '****************************
        '　図挿入のための選択範囲を作成する
        '****************************
        Dim oDoc As Word.Document = oWin.Document

        Dim oEndRng As Word.Range
        Dim oStrRng As Word.Range
        Dim strMainName As String

        oEndRng = oDoc.Range
        ' The whole document text is searched with a regex because the heading may contain
        ' whitespace between its characters.
        strMainName = oEndRng.Text

        '****************************
        '　見出し以降を検索範囲とする
        '****************************
        Dim strImgHead As String
        Dim matchs As Match
        ' The match's Value, including any surrounding whitespace, becomes the literal Find text
        ' used to locate the heading in the document. If the regex finds no heading, nothing is
        ' inserted.
        strImgHead = "\s*说\s*明\s*书\s*附\s*图\s*"
        matchs = Regex.Match("" & strMainName, strImgHead)
        If matchs.Success Then

            Dim strBefore As String = matchs.Value
            oStrRng = oEndRng.Duplicate

            With oStrRng.Find
                .Forward = True
                .Text = strBefore
                If .Execute = False Then
                    Exit Sub
                End If
            End With

            Dim oRng1 As Word.Range = oEndRng.Duplicate
            ' The image name is searched only after the heading, so earlier mentions in the text
            ' are ignored.
            oRng1.SetRange(oStrRng.End, oEndRng.End)
            With oRng1.Find
                .Forward = True
                .Text = strImgName
                If .Execute = False Then
                    Exit Sub
                End If
            End With

            Dim oRng1_End As Word.Range = oRng1.Duplicate
            ' The end of the image name is the anchor from which the insertion point is derived.
            oRng1_End.Collapse(Word.WdCollapseDirection.wdCollapseEnd)

            '****************************
            '　次の【の直前までが選択範囲となる
            '****************************
            Dim oRng3 As Word.Range = oEndRng.Duplicate
            ' The target region runs from the image name to the next "【", or to the document end
            ' when none follows.
            oRng3.SetRange(oRng1.End, oEndRng.End)

            Dim oRng4 As Word.Range = oRng3.Duplicate
            With oRng4.Find
                .Forward = True
                .Text = "【"
                If .Execute Then
                    oRng3.SetRange(oRng1.End, oRng4.Start)
                End If
            End With

            Dim oRng5 As Word.Range = oRng3.Duplicate
            With oRng5.Find
                .Forward = True
                ' "^g" is Word's Find code for graphics; it tells whether the region already holds
                ' a picture.
                .Text = "^g"
                If .Execute Then
                    '****************************
                    '　図が含まれている場合は削除
                    '****************************
                    For intShp As Integer = oRng3.InlineShapes.Count To 1 Step -1
                        oRng3.InlineShapes(intShp).Delete()
                    Next intShp
                Else
                    '5.　文末の場合、段落を追加する。
                    oRng1_End.InsertParagraphAfter()
                End If
            End With
            ' Moving the collapsed range one paragraph places it at the start of the following
            ' paragraph. AddPicture with LinkToFile False and SaveWithDocument True embeds the
            ' file there.
            oRng1_End.Move(Word.WdUnits.wdParagraph)
            oRng1_End.InlineShapes.AddPicture(strImgFile, False, True)
        End If

    End Sub
    Private Sub cmdStartR_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cmdStartR.Click
        Try

            ' Calls StartR directly, without the field check and header formatting that
            ' cmdStartR_sub_Click performs. Exceptions are reported with the handler's name.
            Call StartR(START_R_TYPE.StartR)
        Catch ex As Exception
            Call clsPatStory_Msg_CW.ShowErr(Me.Parent, "rbnCW.cmdStartR_Click", ex)
        End Try

    End Sub

    Private Sub cmdStartR_sub_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cmdStartR_sub.Click
        Try
            Dim oTI As ThisAddIn_CW = Globals.ThisAddIn_CW
            Dim oWin As Microsoft.Office.Interop.Word.Window = oTI.Application.ActiveDocument.ActiveWindow
            If oWin Is Nothing Then
                Exit Sub
            End If

            Dim oDoc As Microsoft.Office.Interop.Word.Document = oWin.Document
            If ExistUnavailableFields(oDoc) Then
                Exit Sub
            End If
            clsPatStoryCW_BL.HeaderClearFormatting(oWin)

            ' StartR runs in Pro mode only after the field check and header formatting succeed.
            Call StartR(START_R_TYPE.Pro)
        Catch ex As Exception
            Call clsPatStory_Msg_CW.ShowErr(Me.Parent, "rbnCW.cmdStartR_sub_Click", ex)
        End Try

    End Sub

    Private Sub StartR_VisibleON()
        Dim oTI As ThisAddIn_CW = Globals.ThisAddIn_CW
        Dim oWin As Microsoft.Office.Interop.Word.Window = oTI.Application.ActiveDocument.ActiveWindow
        If oWin Is Nothing Then
            Exit Sub
        End If

        Dim oSignNameInfoClass As Microsoft.Office.Tools.CustomTaskPane = Nothing
        ' The existing reference-word pane is only made visible; when none exists, nothing is
        ' created.
        Dim refctl As ctrRefWords_CW = oTI.GetRefWordsCtrl(oSignNameInfoClass, False)
        If oSignNameInfoClass Is Nothing Then
            Exit Sub
        End If

        If oSignNameInfoClass.Visible = False Then
            oSignNameInfoClass.Visible = True
        End If

    End Sub
End Class

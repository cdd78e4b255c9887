' Handles the ribbon buttons of a Word add-in that move text between parts of a patent document,
' such as claims, summary, outline, signs and names. Each click handler runs one worker inside
' Try/Catch and sends any exception to clsPatStory_Msg_CW.ShowErr, tagged with the handler's name.
' Most workers follow the same order: take the active document's window and stop if there is none,
' refuse documents for which ExistUnavailableFields is true, call HeaderClearFormatting, then
' build a DocRange or open a modeless dialog owned by the Word window. Shared per-window state
' lives in m_dicPaste, which alternates highlight colours, and m_dicDocBySignName, which holds the
' sign/name list that StartR fills. The summary reflection groups all of its edits into one custom
' undo record.
Imports WordTable = Microsoft.Office.Interop.Word.Table
Imports Word = Microsoft.Office.Interop.Word
Imports System.Linq
Imports PatStoryCW.clsPatStoryCW_BL

Partial Public Class rbnCW
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

#Region "メンバー変数"
#End Region
#Region "プロジェクト"
    ''' <summary>プロジェクト情報を開く</summary>
    Private Sub cmdAbout_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cmdAbout.Click, cmdAbout2.Click
        Try

            ShowAbout()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Parent, "rbnCW.cmdAbout_Click", ex)

        End Try
    End Sub
#End Region
    ''' <summary>
    ''' ShowDialog is modal, so SetUserType and SelectWordDoc(Nothing) run only after the about
    ''' dialog has closed and the Using block has disposed it. They therefore see anything the
    ''' dialog changed.
    ''' </summary>
    Private Sub ShowAbout()
        Using d As New dlgAbout_CW(Globals.ThisAddIn_CW)
            d.ShowDialog(Parent)
        End Using
        Me.SetUserType()
        SelectWordDoc(Nothing)
    End Sub
    ''' <summary>ショートカットキー設定</summary>
    Private Sub cmdSetShortCut_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cmdSetShortCut.Click, cmdSetShortCut2.Click
        Try
            SetShortCut()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Parent, "rbnCW.SetShortCut", ex)

        End Try
    End Sub

    Private Sub SetShortCut()
        ' The key-press handler is detached while the dialog is open, so keys pressed while
        ' editing shortcuts do not reach app_DocKeyPressed.
        RemoveHandler InterceptKeys.DocKeyPressed, AddressOf app_DocKeyPressed
        Try
            ' The dialog gets m_sk itself, so the key settings it edits are the ones read back in
            ' the Finally block.
            Using d As New dlgSetShortCutKeyCW(m_sk)
                d.ShowDialog(Parent)
            End Using
        Finally
            ' The Finally block runs even if the dialog throws. It reloads the target keys from
            ' m_sk and reattaches the handler, so the handler is removed and added exactly once
            ' per call.
            InterceptKeys.SetTargetKeys(m_sk.GetUserSetKeys)
            AddHandler InterceptKeys.DocKeyPressed, AddressOf app_DocKeyPressed
        End Try

    End Sub
    Private Sub cmdRefClaimToMethod_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cmdRefClaimToMethod.Click
        Try
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Parent, "rbnCW.cmdRefClaimToMethod_Click", ex)

        End Try
    End Sub
    Private Sub cmdRefClaimToForm_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cmdRefClaimToForm.Click
        Try
            RefClaimToForm()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Parent, "rbnCW.cmdRefClaimToForm_Click", ex)

        Finally

        End Try
    End Sub

    Private Sub cmdRefOutlineToForm_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cmdRefOutlineToForm.Click
        Try

            RefClaimToOutline()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Parent, "rbnCW.cmdRefOutlineToForm_Click", ex)

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Opens the subject picker for the OUTLINE item. Only an OK close leads on to
    ''' RefOutlineToForm(True), through the matching CloseForm handler.
    ''' </summary>
    Private Sub SelectOutlineToForm()
        SelectSubject("OUTLINE", AddressOf dlgSelectSubjectText_CloseForm_Outline)
    End Sub
    Private Sub cmdRefSubjectToEffect_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cmdRefSubjectToEffect.Click
        Try
            MessageBox.Show("未完成")
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Parent, "rbnCW.cmdRefSubjectToEffect_Click", ex)

        Finally

        End Try
    End Sub

    Private Sub SelectSubjectForEffect()
        SelectSubject("EFFECT", AddressOf dlgSelectSubjectText_CloseForm_Effect)
    End Sub

    Private Sub cmdRefSubject_ClaimToSummary_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cmdRefSubject_ClaimToSummary.Click
        Try

            SelectSubjectForSummary()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Parent, "rbnCW.cmdRefSubject_ClaimToSummary_Click", ex)

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Opens the subject picker for the SUMMARY item. Its close handler runs the summary reflection
    ''' whether or not the user pressed OK.
    ''' </summary>
    Private Sub SelectSubjectForSummary()
        SelectSubject("SUMMARY", AddressOf dlgSelectSubjectText_CloseForm_Summary)
    End Sub
    Private Sub cmdRefFormToFig_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cmdRefFormToFig.Click
        Try
            RefFormToFig()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Parent, "rbnCW.cmdRefFormToFig_Click", ex)

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Opens a modeless subject dialog for strTargetItemID. The caller's follow-up work goes in
    ''' evh, because Show returns at once and the real action only happens when the dialog raises
    ''' CloseForm. If dlg.Available is false, the dialog is neither subscribed nor shown, so evh
    ''' never runs.
    ''' </summary>
    Private Sub SelectSubject(strTargetItemID As String, evh As dlgSelectSubjectText_CW.CloseFormEventHandler)
        Dim wordWin As Word.Window
        Dim dlg As dlgSelectSubjectText_CW

        With Globals.ThisAddIn_CW
            wordWin = .Application.ActiveDocument.ActiveWindow
            ' With no active window there is nothing to attach the dialog to, so the call ends
            ' quietly.
            If wordWin Is Nothing Then Return
            HeaderClearFormatting(wordWin)
            ' Wraps the Word window's native handle so the dialog can be shown as owned by that
            ' window instead of by the ribbon.
            Dim w As New WordWindow(WordHanleUtility.GetHandleByWordWindow(wordWin))

            dlg = New dlgSelectSubjectText_CW(wordWin, strTargetItemID)
            If dlg.Available Then
                ' The handler is attached before Show so that the close event cannot fire before
                ' anything is listening.
                AddHandler dlg.CloseForm, evh
                dlg.Show(w)
            End If

        End With
    End Sub

    ''' <summary>
    ''' Acts only on an OK close; any other result discards the choice without touching the
    ''' document.
    ''' </summary>
    Private Sub dlgSelectSubjectText_CloseForm_Outline(sender As Object, e As dlgSelectSubjectText_CW.CloseFormEventArgs)
        If e.DialogResult = Windows.Forms.DialogResult.OK Then
            RefOutlineToForm(True)
        End If
    End Sub

    Private Sub dlgSelectSubjectText_CloseForm_Effect(sender As Object, e As dlgSelectSubjectText_CW.CloseFormEventArgs)
        If e.DialogResult = Windows.Forms.DialogResult.OK Then
            MessageBox.Show("未完成")
        End If
    End Sub
    ''' <summary>
    ''' Unlike the outline and claim handlers, this one always runs the reflection. The dialog
    ''' result only decides whether the current selection is copied in as well.
    ''' </summary>
    Private Sub dlgSelectSubjectText_CloseForm_Summary(sender As Object, e As dlgSelectSubjectText_CW.CloseFormEventArgs)
        Try


            Dim blnSelect As Boolean = False
            If e.DialogResult = Windows.Forms.DialogResult.OK Then
                blnSelect = True
            End If
            RefSubject_ClaimToSummary(blnSelect)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Parent, "rbnCW.dlgSelectSubjectText_CloseForm_Summary", ex)

        End Try
    End Sub

    ''' <summary>
    ''' Acts only on OK, and has its own Catch because it too runs from the dialog's close event.
    ''' </summary>
    Private Sub dlgSelectSubjectText_CloseForm_Claim(sender As Object, e As dlgSelectSubjectText_CW.CloseFormEventArgs)
        Try
            If e.DialogResult = Windows.Forms.DialogResult.OK Then
                RefSubject_ClaimUp()
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Parent, "rbnCW.dlgSelectSubjectText_CloseForm_Claim", ex)

        End Try
    End Sub

    ''' <summary>
    ''' Writes claim-derived text into a new paragraph under the SUMMARY heading and, when blnSelect
    ''' is True, also copies in the user's selection. The inserted span is then highlighted. The
    ''' document must have a claim-number list with at least one item; otherwise nothing is changed.
    ''' </summary>
    Private Sub RefSubject_ClaimToSummary(blnSelect As Boolean)
        With Globals.ThisAddIn_CW
            Dim wordWin As Word.Window
            Dim ary As SubjectTextList = Nothing
            Dim docRange As clsPatStoryCW_BL.DocRange
            Dim firstItem As clsPatStoryCW_BL.ItemRangeInfo
            wordWin = .Application.ActiveDocument.ActiveWindow
            If wordWin Is Nothing Then Return
            Dim doc As Word.Document = wordWin.Document

            If ExistUnavailableFields(doc) Then Return
            HeaderClearFormatting(wordWin)
            docRange = New clsPatStoryCW_BL.DocRange(wordWin, False)
            If docRange.ClaimNoRangeList Is Nothing Then Return
            ' Takes the claim item with the smallest start position, which is the first claim in
            ' document order. Only its presence is checked here.
            firstItem = (From itemInfo In docRange.ClaimNoRangeList Order By itemInfo.ItemRange.Start).FirstOrDefault
            If firstItem Is Nothing Then Return
            ' The selection is captured before any edits, because later Select calls move the
            ' selection to the insertion point.
            Dim selectRange As Word.Range = wordWin.Selection.Range

            With .Application.UndoRecord
                ' Every edit below is grouped into one undo step. The Finally block closes the
                ' record even on the early Return inside the Try.
                .StartCustomRecord("RefClaimToForm")

                Dim ALLDocRng As List(Of clsPatStoryCW_BL.ItemRangeInfo) = docRange.ALLDocRng

                Dim firstName As Word.Range = Nothing
                ' The loop stops after the first element, so firstName is the name range of the
                ' first entry in ALLDocRng, or Nothing if the list is empty. Duplicate gives an
                ' independent Range, so later moves do not shift the item's own range.
                For Each itemRng As clsPatStoryCW_BL.ItemRangeInfo In ALLDocRng
                    If firstName Is Nothing Then
                        firstName = itemRng.NameRange.Duplicate
                        Exit For
                    End If
                Next
                Try
                    Dim summaryEndIndex As Integer = 0
                    ' First looks for the SUMMARY heading with the flag and firstName set. If that
                    ' fails it retries without them. If both fail, nothing is inserted.
                    Dim summaryDocRange As Word.Range = docRange.GetDocRange("SUMMARY", clsPatStoryCW_BL.ItemRangeInfo.RANGE_TYPE.Name, True, False, clsPatStory_DocCommon_CW.TOKU_JITSU_TYPE.None, firstName)

                    If summaryDocRange Is Nothing Then
                        summaryDocRange = docRange.GetDocRange("SUMMARY", clsPatStoryCW_BL.ItemRangeInfo.RANGE_TYPE.Name, False, False, clsPatStory_DocCommon_CW.TOKU_JITSU_TYPE.None, Nothing)
                        If summaryDocRange Is Nothing Then Return
                    End If
                    ' Collapses to the end of the heading, adds a paragraph and moves into it.
                    ' summaryEndIndexBefore then marks where the inserted text starts, which is
                    ' the lower bound used for highlighting.
                    summaryDocRange.Collapse(Word.WdCollapseDirection.wdCollapseEnd)
                    summaryDocRange.InsertParagraphAfter()
                    summaryDocRange.Move(Word.WdUnits.wdParagraph)
                    Dim summaryEndIndexBefore As Integer = summaryDocRange.Start
                    summaryDocRange.Select()
                    ' Clears formatting on the new empty paragraph, so the inserted text does not
                    ' take on the heading's formatting.
                    wordWin.Selection.ClearFormatting()


                    Dim errInfo As String = ""
                    Dim claimRange As Word.Range

                    ' errInfo collects warnings from RefClaimText and is shown only after all
                    ' edits are done. The returned range is treated as the inserted claim text,
                    ' and Nothing means no claim text was placed.
                    claimRange = RefClaimText(wordWin, summaryDocRange, "SUMMARY", errInfo)

                    Dim claimText As String = ""
                    If claimRange IsNot Nothing Then
                        ' After subClaimWord_Del, the range is reset to the claim text. A period
                        ' is added only if that text is not blank. Collapsing to the end leaves
                        ' summaryEndIndex at the end of the inserted text and puts the insertion
                        ' point after it.
                        subClaimWord_Del(claimRange)
                        summaryDocRange.SetRange(claimRange.Start, claimRange.End)
                        claimText = summaryDocRange.Text
                        If claimText IsNot Nothing AndAlso claimText.Trim.Length > 0 Then AddJPeriod(summaryDocRange)
                        summaryDocRange.Collapse(Word.WdCollapseDirection.wdCollapseEnd)
                        summaryEndIndex = summaryDocRange.End
                        summaryDocRange.Select()
                    End If
                    ' Runs only when the dialog closed with OK and a non-blank selection was
                    ' captured earlier. The selection goes after any claim text, at the collapsed
                    ' insertion point.
                    If blnSelect AndAlso selectRange IsNot Nothing Then

                        Dim refText As String = ""
                        If selectRange.Text IsNot Nothing Then
                            refText = selectRange.Text.Trim
                        End If
                        If refText.Length > 0 Then

                            '選択テキストがあるとき
                            summaryDocRange.Select()
                            ' Assigning FormattedText copies the selected text together with its
                            ' formatting, rather than plain text.
                            wordWin.Selection.FormattedText = selectRange
                            ' The end is computed from the source length. For example, inserting
                            ' at 500 from a selection spanning 120 to 150 gives 500 + 30 = 530.
                            summaryEndIndex = summaryDocRange.Start + selectRange.End - selectRange.Start
                            summaryDocRange.SetRange(summaryDocRange.Start, summaryEndIndex)
                            claimText = ""
                            claimText = summaryDocRange.Text
                            If claimText IsNot Nothing AndAlso claimText.Trim.Length > 0 Then AddJPeriod(summaryDocRange)
                        End If
                    End If
                    ' summaryEndIndex stays 0 unless something was inserted, so this runs only
                    ' when at least one character was added. For example, before = 500 and end =
                    ' 530 highlights 500 to 530.
                    If summaryEndIndexBefore >= 0 AndAlso summaryEndIndex > summaryEndIndexBefore Then
                        Dim rngPaste As Word.Range
                        ' rngPaste is the same Range object as summaryDocRange, not a copy, so
                        ' SetRange moves both.
                        rngPaste = summaryDocRange
                        '貼り付けの場合は書式をつけて置き換え
                        rngPaste.SetRange(summaryEndIndexBefore, summaryEndIndex)

                        ' The colour comes from GetPasteColorIndex, so repeated runs in the same
                        ' window alternate blue and green.
                        clsPatStoryCW_BL.SetPasteRangeCond(rngPaste, GetPasteColorIndex(wordWin, "RefSubject_ClaimToSummary"))
                    End If


                    If errInfo <> "" Then
                        clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.WAR, "确认", errInfo)
                    End If
                Finally
                    .EndCustomRecord()
                End Try
            End With
        End With
    End Sub

    Private Sub cmdRefDocToSign_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cmdRefDocToSign.Click
        Try
            ' An empty list is passed in, so RefDocToSign starts with no entries in it.
            Dim lstAng As New List(Of KeyValuePair(Of String, String))
            RefDocToSign(lstAng)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Parent, "rbnCW.cmdRefDocToSign_Click", ex)

        Finally

        End Try
    End Sub
    Private Sub cmdRefClaimToTitleEtc_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cmdRefClaimToTitleEtc.Click
        Try
            RefClaimToTitleEtc()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Parent, "rbnCW.cmdRefClaimToTitleEtc_Click", ex)

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Returns the highlight colour for one paste operation and flips the stored flag for next
    ''' time. State is kept per Word window and per strID, with both dictionaries created on first
    ''' use. The first call for a given window and ID returns blue and stores False. The next call
    ''' returns green and stores True, so back-to-back pastes of the same kind differ in colour.
    ''' </summary>
    Private Function GetPasteColorIndex(ByVal oWin As Word.Window, strID As String) As Word.WdColorIndex
        Dim dicPasteWin As Dictionary(Of String, Boolean) = Nothing

        If m_dicPaste.ContainsKey(oWin) Then
            dicPasteWin = m_dicPaste(oWin)
        Else
            dicPasteWin = New Dictionary(Of String, Boolean)
            m_dicPaste.Add(oWin, dicPasteWin)
        End If
        Dim blnBlue As Boolean = True
        If dicPasteWin.ContainsKey(strID) Then
            blnBlue = dicPasteWin.Item(strID)
        Else
            dicPasteWin.Add(strID, blnBlue)
        End If
        Dim rtnColor As Word.WdColorIndex
        If blnBlue Then
            rtnColor = Word.WdColorIndex.wdBlue
        Else
            rtnColor = Word.WdColorIndex.wdGreen
        End If
        dicPasteWin.Item(strID) = Not blnBlue
        Return rtnColor
    End Function

    ''' <summary>符号抽出挿入処理選択中テキスト</summary>
    Private Sub cmdInsertSignByName_SelectedRange_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cmdInsertSignByName_SelectedRange.Click
        ' Any exception from InsertSignByName, including a failed dictionary lookup after StartR,
        ' is reported here.
        Try
            InsertSignByName()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Parent, "rbnCW.cmdInsertSignByName_SelectedRange_Click", ex)

        End Try
    End Sub

    ''' <summary>名称抽出挿入処理選択中テキスト</summary>
    Private Sub cmdInsertNameBySign_SelectedRange_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cmdInsertNameBySign_SelectedRange.Click
        Try
            InsertNameBySign()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Parent, "rbnCW.cmdInsertNameBySign_SelectedRange_Click", ex)

        End Try
    End Sub

    ''' <summary>符号抽出挿入</summary>
    Private Sub InsertSignByName()
        With Globals.ThisAddIn_CW
            Dim wordWin As Word.Window
            Dim signName As Word.Range = Nothing
            Dim dlg As dlgSelectInsSignByName_CW
            wordWin = .Application.ActiveDocument.ActiveWindow
            If wordWin Is Nothing Then Return
            Dim doc As Word.Document = wordWin.Document
            If ExistUnavailableFields(doc) Then Return
            HeaderClearFormatting(wordWin)
            Dim rngSel As Word.Range = Nothing
            With wordWin.Selection
                If .Start = .End OrElse clsUtil_CW.TrimMultiLine(.Text) = "" Then
                    '--基本的にありえない
                    clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.Abort, "中断",
                                           "无法抽取{0}。", "插入附图标记的对象")
                    Return
                End If
                rngSel = .Range
            End With
            If ExistFields(rngSel) Then Return
            wordWin.ScrollIntoView(rngSel)
            rngSel.Select()

            ' The sign/name list must exist and be non-empty for this window. Otherwise
            ' StartR(START_R_TYPE.Etc) builds it and the count is checked again. If the list is
            ' already filled, StartR_VisibleON runs instead.
            If Not m_dicDocBySignName.ContainsKey(wordWin) OrElse
                           (m_dicDocBySignName.ContainsKey(wordWin) AndAlso m_dicDocBySignName(wordWin).m_lstSignNameInfo.Count = 0) Then
                StartR(START_R_TYPE.Etc)
                ' This indexes the dictionary directly, so StartR must leave an entry for this
                ' window. If it does not, the lookup throws and the click handler's Catch reports
                ' it.
                If m_dicDocBySignName(wordWin).m_lstSignNameInfo.Count = 0 Then
                    clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.Abort, "中断",
                                           "无法抽取{0}。", "插入附图标记的对象")
                    Return
                End If
            Else
                StartR_VisibleON()
            End If
            Dim w As New WordWindow(WordHanleUtility.GetHandleByWordWindow(wordWin))
            dlg = New dlgSelectInsSignByName_CW(Me, wordWin, rngSel)
            ' The dialog is shown modelessly only if it reports Ready. Otherwise the abort message
            ' adds a second line with the reason.
            If dlg.Ready Then
                dlg.Show(w)
            Else
                clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.Abort, "中断",
                                           clsUtil_CW.GetStringFormat("无法抽取{0}。", "插入附图标记的对象") & vbCrLf & "在所选择的范围内有可能存在未显示在关键词管理表中的语句。")
            End If
        End With
    End Sub

    ''' <summary>名称抽出挿入</summary>
    Private Sub InsertNameBySign()
        With Globals.ThisAddIn_CW
            Dim wordWin As Word.Window
            Dim signName As Word.Range = Nothing
            Dim dlg As dlgSelectInsNameBySign_CW
            wordWin = .Application.ActiveDocument.ActiveWindow
            If wordWin Is Nothing Then Return
            Dim doc As Word.Document = wordWin.Document
            If ExistUnavailableFields(doc) Then Return
            HeaderClearFormatting(wordWin)
            Dim rngSel As Word.Range = Nothing
            With wordWin.Selection
                If .Start = .End OrElse clsUtil_CW.TrimMultiLine(.Text) = "" Then
                    '--基本的にありえない
                    clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.Abort, "中断",
                                           "无法抽取{0}。", "要插入名称的对象")
                    Return
                End If
                rngSel = .Range
            End With
            If ExistFields(rngSel) Then Return
            wordWin.ScrollIntoView(rngSel)
            rngSel.Select()

            ' Builds the sign/name list with StartR when it is missing or empty and aborts if it
            ' is still empty. Otherwise StartR_VisibleON runs.
            If Not m_dicDocBySignName.ContainsKey(wordWin) OrElse
                           (m_dicDocBySignName.ContainsKey(wordWin) AndAlso m_dicDocBySignName(wordWin).m_lstSignNameInfo.Count = 0) Then
                StartR(START_R_TYPE.Etc)
                If m_dicDocBySignName(wordWin).m_lstSignNameInfo.Count = 0 Then
                    clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.Abort, "中断",
                                           "无法抽取{0}。", "要插入名称的对象")
                    Return
                End If
            Else
                StartR_VisibleON()
            End If
            Dim w As New WordWindow(WordHanleUtility.GetHandleByWordWindow(wordWin))
            dlg = New dlgSelectInsNameBySign_CW(Me, wordWin, rngSel)
            ' When the dialog is not Ready, the message appended on a new line gives the reason
            ' shown to the user.
            If dlg.Ready Then
                dlg.Show(w)
            Else
                clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.Abort, "中断",
                                           clsUtil_CW.GetStringFormat("无法抽取{0}。", "要插入名称的对象") & vbCrLf & "没有记载符号和名称。")
            End If
        End With
    End Sub

    Private Sub cmdInsertAboveWord_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cmdInsertAboveWord.Click
        Try

            InsertAboveWord()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Parent, "rbnCW.cmdInsertAboveWord_Click", ex)

        End Try
    End Sub

    ''' <summary>
    ''' Needs the same sign/name list as the insertion commands, but does not need a selection. It
    ''' also needs claim data from a fresh DocRange, and the dialog receives both the claim and
    ''' specification data.
    ''' </summary>
    Private Sub InsertAboveWord()
        With Globals.ThisAddIn_CW
            Dim wordWin As Word.Window
            Dim claimData As clsPatStory_DocCommon_CW.ClaimData
            Dim dlg As dlgSelectInsAboveWords_CW
            Dim docRange As clsPatStoryCW_BL.DocRange
            wordWin = .Application.ActiveDocument.ActiveWindow
            If wordWin Is Nothing Then Return
            Dim doc As Word.Document = wordWin.Document
            If ExistUnavailableFields(doc) Then Return
            HeaderClearFormatting(wordWin)

            ' Ensures the per-window sign/name list exists, building it with StartR when it is
            ' missing or empty.
            If Not m_dicDocBySignName.ContainsKey(wordWin) OrElse
                            (m_dicDocBySignName.ContainsKey(wordWin) AndAlso m_dicDocBySignName(wordWin).m_lstSignNameInfo.Count = 0) Then
                StartR(START_R_TYPE.Etc)
                If m_dicDocBySignName(wordWin).m_lstSignNameInfo.Count = 0 Then
                    clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.Abort, "中断",
                                           "无法抽取{0}。", "名称的对象")
                    Return
                End If
            Else
                StartR_VisibleON()
            End If
            docRange = New clsPatStoryCW_BL.DocRange(wordWin, False)
            Dim specData As clsPatStory_DocCommon_CW.SpecificationData = docRange.SpecificationDocData
            claimData = docRange.ClaimDocData
            ' Without parsed claims the dialog has nothing to work on, so the command stops with a
            ' warning.
            If claimData Is Nothing Then
                clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.WAR, "中断", "无法从本申请中读取权利要求书")
                Return
            End If
            Dim w As New WordWindow(WordHanleUtility.GetHandleByWordWindow(wordWin))
            dlg = New dlgSelectInsAboveWords_CW(wordWin, docRange, claimData, specData, Me)
            If dlg.Ready Then
                dlg.Show(w)
            Else
                clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.Abort, "中断",
                                           "无法抽取{0}。", """所述"",""任一项""关键字插入对象")

            End If
            ' Show is modeless, so SelectWordDoc runs right after the dialog opens, or after the
            ' abort message, not when the dialog closes.
            SelectWordDoc(wordWin)
        End With
    End Sub

    Private Sub cmdResetClaimNo_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cmdResetClaimNo.Click
        Try
            '-----------------------------------------------------------------------------
            '   再設定
            '-----------------------------------------------------------------------------
            ResetClaimNo(True)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Parent, "rbnCW.cmdResetClaimNo_Click", ex)

        End Try
    End Sub

    ''' <summary>
    ''' The error tag names cmdClaimUp_Click, which is the text that appears in error reports for
    ''' this button.
    ''' </summary>
    Private Sub cmdClaimUp1_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cmdClaimUp1.Click
        Try

            subClaimUp()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Parent, "rbnCW.cmdClaimUp_Click", ex)

        End Try
    End Sub

    Private Sub cmdClaimPaste_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cmdClaimPaste.Click
        Try
            subClaimPaste()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Parent, "rbnCW.cmdClaimPaste_Click", ex)

        End Try
    End Sub

    Private Sub cmdResetParagraphNo_Assigned_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cmdResetParagraphNo_Assigned.Click
        Try

            ResetParagraphNo_Assigned()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Parent, "rbnCW.cmdResetParagraphNo_Assigned_Click", ex)

        End Try
    End Sub

    Private Sub cmdResetParagraphNo_Auto_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cmdResetParagraphNo_Auto.Click
        Try
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Parent, "rbnCW.cmdResetParagraphNo_Auto_Click", ex)

        End Try
    End Sub

    ''' <summary>
    ''' One handler serves both the claim-check button and cmdALLChk, so both run subCheckClaim.
    ''' </summary>
    Private Sub cmdClaimCheck_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cmdClaimCheck.Click, cmdALLChk.Click
        Try
            subCheckClaim()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Parent, "rbnCW.cmdClaimCheck_Click", ex)

        End Try
    End Sub

    Private Sub cmdAboveChk_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cmdAboveChk.Click
        Try
            ' True is passed with Nothing for the second argument when the check is started from
            ' the ribbon.
            subCheckAbove(True, Nothing)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Parent, "rbnCW.cmdAboveChk_Click", ex)

        End Try
    End Sub

    Private Sub cmdEtcCheck_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cmdEtcCheck.Click
        Try


        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Parent, "rbnCW.cmdEtcCheck_Click", ex)

        End Try
    End Sub

    Private Sub cmdAllExec_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cmdAllExec.Click
        Try
            ' Runs AllExec; any exception from it is reported through ShowErr with this handler's
            ' name.
            AllExec()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Parent, "rbnCW.cmdAllExec_Click", ex)
        Finally

        End Try
    End Sub
End Class

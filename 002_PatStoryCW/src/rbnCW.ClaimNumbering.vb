' Five ribbon actions work on the patent document in the active Word window: a figure-description
' paragraph built from the FORM text, insertion of the next claim number, claim renumbering
' through a task pane, sequential renumbering of 【NNNN】 paragraph numbers, and copying the
' selection into a newly added claim. Each method reads the document through a fresh
' clsPatStoryCW_BL.DocRange. Ranges from that parse do not include text written afterwards, so
' methods that edit and then read again build a new DocRange. Most edits are grouped into named
' UndoRecord custom records that are closed in Finally blocks. RefSubject_ClaimUp calls
' InsertClaimNo first, and InsertClaimNo calls ResetClaimNo when the numbers after an inserted
' claim no longer run on.
Imports Word = Microsoft.Office.Interop.Word
Imports Office = Microsoft.Office.Core
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Tools

Partial Public Class rbnCW
    Inherits RibbonBase

    ''' <summary>
    ''' 引用段落参照附图中各组件的参照符号的说明->参照附图
    ''' </summary>
    Private Sub RefFormToFig()

        '需要说明的组件
        Dim dicFigName As Dictionary(Of String, String)
        '组件的范围说明
        Dim dicFigNoRange As Dictionary(Of String, KeyValuePair(Of String, String))

        Dim objAddIn As ThisAddIn_CW = Globals.ThisAddIn_CW

        Dim objWin As Word.Window = objAddIn.Application.ActiveDocument.ActiveWindow
        If objWin Is Nothing Then
            Exit Sub
        End If

        Dim objTaisyoDoc As Word.Document = objWin.Document

        ' As in the other entry points here, the method returns without any message when there is
        ' no active window or when ExistUnavailableFields returns True.
        If ExistUnavailableFields(objTaisyoDoc) = True Then
            Exit Sub
        End If


        'word格式清除
        clsPatStoryCW_BL.HeaderClearFormatting(objWin)

        Dim patClsDocRge As New clsPatStoryCW_BL.DocRange(objWin, False)

        ' The specification body must be found before the FORM item is looked up. If either is
        ' missing, the document is left unchanged.
        Dim specRange As Word.Range = patClsDocRge.GetDocRange("SPECIFICATION", clsPatStoryCW_BL.ItemRangeInfo.RANGE_TYPE.Text, False, False, clsPatStory_DocCommon_CW.TOKU_JITSU_TYPE.None, Nothing)
        If specRange Is Nothing Then
            Exit Sub
        End If

        Dim formRange As Word.Range = patClsDocRge.GetSpecItemRange("FORM", clsPatStoryCW_BL.ItemRangeInfo.RANGE_TYPE.Text, False, Nothing)
        If formRange Is Nothing Then
            Exit Sub
        End If

        '定型或说明
        Dim strFormTypeText As String = formRange.Text


        ' dicFigName maps the first figure number of a match to its description. dicFigNoRange
        ' maps that number to a pair of the last number and the joining character when the match
        ' names a range or pair. lstFigNo holds every number already handled, in match order.
        dicFigName = New Dictionary(Of String, String)
        dicFigNoRange = New Dictionary(Of String, KeyValuePair(Of String, String))

        Dim lstFigNo As List(Of String) = New List(Of String)

        '正则表达式 注意运用框定示意图或附图的范围
        Dim regFig As String = "图(?<FIG_NO1>[\s\(（]*?[\d一二三四五六七八九十]+[\(（\-‐―－A-Za-zＡ-Ｚａ-ｚα-ω\)）]*)((?<GRP2>[和及至到～\-‐―－])图(?<FIG_NO2>[\s\(（]*?[\d一二三四五六七八九十]+[\(（\-‐―－A-Za-zＡ-Ｚａ-ｚα-ω\)）]*))*(?<GRP1>.*?[。｡])"

        ' The first pass uses this pattern. Its description part stops at 示意图 within one sentence,
        ' so a figure described as a schematic view takes that shorter text. The sentence pattern
        ' in regFig then covers figures this pass did not reach. Both patterns accept Arabic or
        ' Chinese numerals with bracket, dash or letter suffixes.
        Dim regFig_Next As String = "图(?<FIG_NO1>[\s\(（]*?[\d一二三四五六七八九十]+[\(（\-‐―－A-Za-zＡ-Ｚａ-ｚα-ω\)）]*)((?<GRP2>[和及至到～\-‐―－])图(?<FIG_NO2>[\s\(（]*?[\d一二三四五六七八九十]+[\(（\-‐―－A-Za-zＡ-Ｚａ-ｚα-ω\)）]*))*(?<GRP1>[^。｡]*?示意图)"
        ' Concatenating with an empty string turns a Nothing text into an empty string, so Regex
        ' never gets a null input. The same idiom is used for each regex call below.
        Dim matchesFig_Next As System.Text.RegularExpressions.MatchCollection = System.Text.RegularExpressions.Regex.Matches("" & strFormTypeText, regFig_Next)

        For Each mch As System.Text.RegularExpressions.Match In matchesFig_Next
            Dim strFigNo As String = mch.Groups("FIG_NO1").Value
            Dim strFormFigText As String = mch.Groups("GRP1").Value

            ' A number already seen, whether as a match start or as a member of an earlier range,
            ' is skipped. The first description found for a figure therefore wins.
            If lstFigNo.Contains(strFigNo) = True Then
                Continue For
            End If
            lstFigNo.Add(strFigNo)

            If dicFigName.ContainsKey(strFigNo) = False Then
                dicFigName.Add(strFigNo, strFormFigText)
            End If

            Dim strFigNo2 As String = mch.Groups("FIG_NO2").Value
            If strFigNo2.Length > 0 AndAlso dicFigNoRange.ContainsKey(strFigNo) = False Then
                Dim strGrp2 As String = mch.Groups("GRP2").Value
                dicFigNoRange.Add(strFigNo, New KeyValuePair(Of String, String)(strFigNo2, strGrp2))

                ' A range such as 图1至图3 is written as one line under its first number. The other
                ' numbers GetFigNos returns are marked as seen, so later matches for them are
                ' skipped. Having no entry in dicFigName, they get no line of their own. A pair
                ' joined by 和 or 及, such as 图6和图8, marks only its second number.
                Dim lstMidNos As List(Of String) = If(strGrp2 = "和" OrElse strGrp2 = "及", New List(Of String) From {strFigNo2}, clsPatStory_DocCommon_CW.GetFigNos(strFigNo & "～" & strFigNo2))
                lstMidNos.Remove(strFigNo)
                For Each strMid1 As String In lstMidNos
                    lstFigNo.Add(strMid1)
                Next
            End If
        Next

        ' The second pass ends each description at the sentence's full stop. Range handling is the
        ' same as in the first pass, but it is only applied to numbers that had no description
        ' yet.
        Dim matchesFig As System.Text.RegularExpressions.MatchCollection = System.Text.RegularExpressions.Regex.Matches("" & strFormTypeText, regFig)
        For Each mch As System.Text.RegularExpressions.Match In matchesFig
            Dim strFigNo As String = mch.Groups("FIG_NO1").Value
            If lstFigNo.Contains(strFigNo) = True Then
                Continue For
            End If
            lstFigNo.Add(strFigNo)

            If dicFigName.ContainsKey(strFigNo) = False Then
                Dim strFormFigText As String = mch.Groups("GRP1").Value
                dicFigName.Add(strFigNo, strFormFigText)

                Dim strFigNo2 As String = mch.Groups("FIG_NO2").Value
                If strFigNo2.Length > 0 AndAlso dicFigNoRange.ContainsKey(strFigNo) = False Then
                    Dim strGrp2 As String = mch.Groups("GRP2").Value
                    dicFigNoRange.Add(strFigNo, New KeyValuePair(Of String, String)(strFigNo2, strGrp2))

                    Dim lstMidNos As List(Of String) = If(strGrp2 = "和" OrElse strGrp2 = "及", New List(Of String) From {strFigNo2}, clsPatStory_DocCommon_CW.GetFigNos(strFigNo & "～" & strFigNo2))

                    lstMidNos.Remove(strFigNo)
                    For Each strMid1 As String In lstMidNos
                        lstFigNo.Add(strMid1)
                    Next
                End If
            End If
        Next

        ' When no figure reference is recognised, nothing is inserted and no undo record is
        ' opened.
        If dicFigName.Count = 0 Then
            Exit Sub
        End If

        '插入的Tr开始位置:前一个Tr的最后一个符号的前面，找不到的前一个Tr的开始位置
        Dim findRng As Word.Range = Nothing

        ' The anchor passed to the FIGURE lookup is the last character of the first specification
        ' item other than TITLE. It stays Nothing when no such item exists.
        Dim SpecItemRangeList As List(Of clsPatStoryCW_BL.ItemRangeInfo) = patClsDocRge.SpecItemRangeList
        For Each objItemInfo As clsPatStoryCW_BL.ItemRangeInfo In SpecItemRangeList
            If objItemInfo.ID = "TITLE" Then
                Continue For
            End If

            findRng = objItemInfo.ItemRange.Duplicate
            findRng.SetRange(findRng.End - 1, findRng.End)

            Exit For
        Next

        Dim rngPasteTBefore As Word.Range
        rngPasteTBefore = patClsDocRge.GetSpecItemRange("FIGURE", clsPatStoryCW_BL.ItemRangeInfo.RANGE_TYPE.All, True, findRng)
        If rngPasteTBefore Is Nothing Then
            ' If the first lookup fails, the document is parsed again and the FIGURE heading range
            ' is used. If that is missing too, nothing is written.
            patClsDocRge = New clsPatStoryCW_BL.DocRange(objWin, False)
            rngPasteTBefore = patClsDocRge.GetSpecItemRange("FIGURE", clsPatStoryCW_BL.ItemRangeInfo.RANGE_TYPE.Name, False, Nothing)
            If rngPasteTBefore Is Nothing Then
                Exit Sub
            End If
        End If

        ' SignNumSortKey sets the order instead of plain string comparison. Distinct removes a
        ' number added twice, for example 3 when 图3 starts its own match and is later a member of
        ' 图1至图3. Numbers that are only range members stay in the list but produce no line below.
        lstFigNo = lstFigNo.OrderBy(Function(x) New clsPatStory_Common_CW_BL.SignNumSortKey(x)).Distinct.ToList

        Dim iCnt As Integer = lstFigNo.Count - 1
        Dim strWrite As String = ""

        ' Each described figure gives one line. For a dicFigNoRange entry 2 → (4, 至), the line
        ' starts 图2至图4为; otherwise it starts 图N为. The stored description follows, then 。 when the
        ' text does not already end in a full stop, then a line break.
        For i As Integer = 0 To iCnt
            Dim strNowFigNo As String = lstFigNo(i)
            If dicFigName.ContainsKey(strNowFigNo) Then
                If dicFigNoRange.ContainsKey(strNowFigNo) Then
                    Dim pr As KeyValuePair(Of String, String) = dicFigNoRange(strNowFigNo)
                    strWrite &= "图" & strNowFigNo & pr.Value & "图" & pr.Key & "为"
                Else
                    strWrite &= "图" & strNowFigNo & "为"
                End If

                strWrite &= dicFigName(strNowFigNo)

                If System.Text.RegularExpressions.Regex.IsMatch("" & strWrite, "[。｡]$") = False Then
                    strWrite &= "。"
                End If

                strWrite &= vbCrLf
            End If
        Next

        '直接写入
        Dim undoRecord As Microsoft.Office.Interop.Word.UndoRecord = objAddIn.Application.UndoRecord
        ' Every edit below forms one undo step named RefFormToFig. EndCustomRecord runs in
        ' Finally, so the record is closed even when an edit throws.
        undoRecord.StartCustomRecord("RefFormToFig")

        Try
            '挿入要求符号的范围：必须规定为一个完整的段落
            rngPasteTBefore.Collapse(Microsoft.Office.Interop.Word.WdCollapseDirection.wdCollapseEnd)
            rngPasteTBefore.InsertParagraphAfter()
            rngPasteTBefore.Move(Microsoft.Office.Interop.Word.WdUnits.wdParagraph)

            ' The final line break is stripped, so no empty paragraph follows the last figure
            ' line.
            strWrite = System.Text.RegularExpressions.Regex.Replace("" & strWrite, "\s$", "")

            rngPasteTBefore.Text = strWrite

            AddJPeriod(rngPasteTBefore)

            ' The colour index comes from GetPasteColorIndex for the RefFormToFig action in this
            ' window.
            clsPatStoryCW_BL.SetPasteRangeCond( _
                rngPasteTBefore, _
                GetPasteColorIndex(objWin, "RefFormToFig") _
            )
        Finally
            undoRecord.EndCustomRecord()
        End Try

    End Sub

    ''' <summary>
    ''' 挿入权利要求项目
    ''' </summary>
    Private Sub InsertClaimNo(ByVal blnInsertAfterInCaret As Boolean)
        ' Adds the next claim paragraph. With no numbered claims it writes 1. into the CLAIM
        ' section; otherwise it copies a claim title with its number raised by one and places the
        ' new claim after that claim.
        Dim objAddIn As ThisAddIn_CW = Globals.ThisAddIn_CW

        Dim objWin As Word.Window = objAddIn.Application.ActiveDocument.ActiveWindow
        If objWin Is Nothing Then
            Exit Sub
        End If

        Dim objTaisyoDoc As Word.Document = objWin.Document

        If ExistUnavailableFields(objTaisyoDoc) = True Then
            Exit Sub
        End If

        'word格式清除
        clsPatStoryCW_BL.HeaderClearFormatting(objWin)

        Dim patClsDocRge As New clsPatStoryCW_BL.DocRange(objWin, False)

        ' A Nothing list leads to the CLAIM lookups and a new parse below. An empty list leads to
        ' writing claim 1.
        Dim lstClms As List(Of clsPatStoryCW_BL.ClaimNoRange) = patClsDocRge.GetClaimNoRangeList

        If lstClms Is Nothing Then
            Dim ALLDocRng As List(Of clsPatStoryCW_BL.ItemRangeInfo) = patClsDocRge.ALLDocRng
            Dim objAllDocPosi As Word.Range = Nothing
            For Each Info As clsPatStoryCW_BL.ItemRangeInfo In ALLDocRng
                If objAllDocPosi Is Nothing Then
                    objAllDocPosi = Info.NameRange.Duplicate
                    Exit For
                End If
            Next

            ' The first lookup passes True and the first item's heading as position. A plain
            ' lookup follows only if it finds nothing, and the warning appears only when both
            ' fail.
            Dim rngCasltCiaim As Word.Range = patClsDocRge.GetDocRange("CLAIM", clsPatStoryCW_BL.ItemRangeInfo.RANGE_TYPE.Name, True, False, clsPatStory_DocCommon_CW.TOKU_JITSU_TYPE.None, objAllDocPosi)
            If rngCasltCiaim Is Nothing Then
                rngCasltCiaim = patClsDocRge.GetDocRange("CLAIM", clsPatStoryCW_BL.ItemRangeInfo.RANGE_TYPE.Name, False, False, clsPatStory_DocCommon_CW.TOKU_JITSU_TYPE.None, Nothing)
                If rngCasltCiaim Is Nothing Then
                    clsPatStory_Msg_CW.ShowMsg( _
                        clsPatStory_Msg_CW.MSG_TYPE.WAR, _
                        "中断", _
                        "无法从本申请中读取权利要求书" _
                    )

                    Exit Sub
                End If
            End If
            ' After the lookups the document is parsed again, so the claim list comes from the
            ' current text. If it is still Nothing, the method ends with the same warning.
            patClsDocRge = New clsPatStoryCW_BL.DocRange(objWin, False)
            lstClms = patClsDocRge.GetClaimNoRangeList
            If lstClms Is Nothing Then
                clsPatStory_Msg_CW.ShowMsg( _
                    clsPatStory_Msg_CW.MSG_TYPE.WAR, _
                    "中断", _
                    "无法从本申请中读取权利要求书" _
                )

                Exit Sub
            End If
        End If

        Dim rngClaimInsertPos As Word.Range = Nothing

        ' With no numbered claim, claim 1 is written in a new paragraph after the text of the
        ' first CLAIM item. Without a CLAIM item, nothing happens.
        If lstClms.Count = 0 Then
            Dim ClaimRangeList As List(Of clsPatStoryCW_BL.ItemRangeInfo) = patClsDocRge.ALLDocRng

            For Each objItemInfo As clsPatStoryCW_BL.ItemRangeInfo In ClaimRangeList
                If objItemInfo.ID = "CLAIM" Then
                    rngClaimInsertPos = objItemInfo.TextRange.Duplicate
                    Exit For
                End If
            Next

            ' 新段落を挿入する範囲を設定
            If rngClaimInsertPos IsNot Nothing Then
                ' The added paragraph is selected and its formatting cleared, so the claim number
                ' does not take on the formatting of the text before it. Another paragraph is then
                ' opened at that point, and 1. is written there and marked blue.
                rngClaimInsertPos.Collapse(Microsoft.Office.Interop.Word.WdCollapseDirection.wdCollapseEnd)
                rngClaimInsertPos.InsertParagraphAfter()
                Dim Field_Claim_now As Integer = rngClaimInsertPos.Start

                ' ポジションを選択
                rngClaimInsertPos.Select()
                With objWin.Selection
                End With

                '書式解除
                With objWin.Selection
                    .ClearFormatting()
                End With

                ' 書式が解除された範囲を取得
                rngClaimInsertPos = objWin.Selection.Range
                ' 新しい段落を挿入する範囲を設定   
                rngClaimInsertPos.Collapse(Microsoft.Office.Interop.Word.WdCollapseDirection.wdCollapseStart)
                ' 新しい段落を挿入
                rngClaimInsertPos.InsertParagraphAfter()
                rngClaimInsertPos.Move(Microsoft.Office.Interop.Word.WdUnits.wdParagraph)
                rngClaimInsertPos.Text = "1."
                clsPatStoryCW_BL.SetPasteRangeCond( _
                    rngClaimInsertPos, _
                    Microsoft.Office.Interop.Word.WdColorIndex.wdBlue _
                )
            End If
        Else

            Dim nextClaimNo As Integer = 0

            Dim objCurClaimRange As clsPatStoryCW_BL.ClaimNoRange = Nothing

            ' In caret mode, the new claim follows the claim that holds the end of the selection.
            ' A caret at or before the start of the first claim's title leaves the document
            ' unchanged.
            If blnInsertAfterInCaret Then
                Dim intStartCaret As Integer
                With objWin.Selection
                    intStartCaret = .FormattedText.End
                End With

                Dim intCurClaimStart As Integer = lstClms(0).TitleRange.Start
                If Not intStartCaret > intCurClaimStart Then
                    Exit Sub
                End If
                ' A claim is matched on its title range when the title has text, and on its text
                ' range otherwise.
                objCurClaimRange = lstClms.Find(Function(x As clsPatStoryCW_BL.ClaimNoRange) As Boolean
                                                    Dim blnIsStartRange As Boolean = x.TitleRange.Text.Length > 0
                                                    If blnIsStartRange Then
                                                        Return x.TitleRange.ContainsRangePos(intStartCaret)
                                                    Else
                                                        Return x.TextRange.ContainsRangePos(intStartCaret)
                                                    End If
                                                End Function
                    )

            End If
            ' Outside caret mode, or when no claim holds the caret, the new claim follows the last
            ' claim in the list.
            If objCurClaimRange Is Nothing Then
                Dim intClaimCount As Integer = lstClms.Count
                objCurClaimRange = lstClms(intClaimCount - 1)
            End If

            nextClaimNo = objCurClaimRange.ClaimNo + 1

            ' The title is copied with its number replaced; for example, claim 3 titled 3. gives
            ' 4. The number string is used as the regex pattern, so every occurrence of those
            ' digits in the title is replaced.
            Dim strSetText As String = objCurClaimRange.TitleRange.Text
            strSetText = System.Text.RegularExpressions.Regex.Replace( _
                        "" & strSetText, _
                        objCurClaimRange.ClaimNo.ToString, _
                        nextClaimNo.ToString _
                    )

            ' 新段落を挿入する範囲を設定
            rngClaimInsertPos = objCurClaimRange.TextRange.Duplicate
            ' The same collapse, paragraph and move steps as above place the title at the start of
            ' a new paragraph. InsertAfter widens the collapsed range to the title, so only the
            ' title is marked blue.
            rngClaimInsertPos.Collapse(Microsoft.Office.Interop.Word.WdCollapseDirection.wdCollapseEnd)
            rngClaimInsertPos.InsertParagraphAfter()
            rngClaimInsertPos.Move(Microsoft.Office.Interop.Word.WdUnits.wdParagraph)
            rngClaimInsertPos.InsertAfter(strSetText)

            clsPatStoryCW_BL.SetPasteRangeCond(rngClaimInsertPos, Microsoft.Office.Interop.Word.WdColorIndex.wdBlue)

            ' lstClms was read before the insertion and does not hold the new claim. Later claims
            ' must carry nextClaimNo + 1, + 2 and so on. Example: in claims 1 to 4, inserting
            ' after claim 2 gives claim 3, and the next listed claim is 3, not 4, so renumbering
            ' runs. After the last claim the loop does nothing.
            If blnInsertAfterInCaret Then
                Dim blnResetClaimNo As Boolean = False
                Dim intCurIndex As Integer = lstClms.IndexOf(objCurClaimRange)
                If intCurIndex < 0 Then
                    blnResetClaimNo = True
                Else
                    Dim intFormerUsedNextNo As Integer = nextClaimNo
                    Dim intLastIndex As Integer = lstClms.Count - 1
                    Dim intNewIndex As Integer = intCurIndex + 1
                    For i As Integer = intNewIndex To intLastIndex
                        intFormerUsedNextNo += 1

                        Dim objCurCliam As clsPatStoryCW_BL.ClaimNoRange = lstClms(i)
                        If objCurCliam.ClaimNo <> intFormerUsedNextNo Then
                            blnResetClaimNo = True
                            Exit For
                        End If
                    Next
                End If
                If blnResetClaimNo Then
                    ' False keeps ResetClaimNo from scrolling to the claims heading.
                    ResetClaimNo(False)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' 权利要求编号重排
    ''' </summary>
    Private Sub ResetClaimNo(Optional ByVal blnScrollToClaim As Boolean = True)

        ' Reads the claims, checks that numbering starts at 1, allows only one visible renumbering
        ' pane per window, and hands the claim numbers to ctrResetClaimNo_CW.
        Dim objAddIn As ThisAddIn_CW = Globals.ThisAddIn_CW

        Dim objWin As Word.Window = objAddIn.Application.ActiveDocument.ActiveWindow
        If objWin Is Nothing Then
            Exit Sub
        End If

        Dim objTaisyoDoc As Word.Document = objWin.Document

        If ExistUnavailableFields(objTaisyoDoc) = True Then
            Exit Sub
        End If
        'word格式清除
        clsPatStoryCW_BL.HeaderClearFormatting(objWin)
        clsPatStoryCW_BL.ReplaceAutoParFmtToText(objWin)

        Dim clsPatDocRange As New clsPatStoryCW_BL.DocRange(objWin, False)

        Dim objParseClaimDoc As clsPatStory_DocCommon_CW.ClaimData
        objParseClaimDoc = clsPatDocRange.ClaimDocData

        If objParseClaimDoc Is Nothing Then
            clsPatStory_Msg_CW.ShowMsg( _
                clsPatStory_Msg_CW.MSG_TYPE.WAR, _
                "中断", _
                "无法从本申请中读取权利要求书" _
            )
            Exit Sub
        End If

        Dim strStartText As String = vbCrLf

        Dim intStartClaim As Integer = -1

        '构成要件
        Dim lstForClaim As List(Of Integer) = objParseClaimDoc.ClaimList.Where( _
                        Function(x) New clsPatStory_DocCommon_CW.ClmNoNum( _
                        x.ItemName, _
                        clsPatStory_DocCommon_CW.PS_Item_Type.PSCLM, _
                        0 _
                    ).IsCorrectNo _
            ).Select(Function(x) New clsPatStory_DocCommon_CW.ClmNoNum( _
                        x.ItemName, _
                        clsPatStory_DocCommon_CW.PS_Item_Type.PSCLM, _
                        0 _
                    ).num _
            ).ToList

        ' An empty number list ends the method without any message.
        If lstForClaim.Count > 0 Then
            intStartClaim = lstForClaim.Min

            ' A lowest number above 1 means claim 1 is missing; for example, [2, 3] shows the
            ' warning and stops.
            If intStartClaim > 1 Then
                clsPatStory_Msg_CW.ShowMsg( _
                    clsPatStory_Msg_CW.MSG_TYPE.WAR, _
                    "确认", _
                    "无法识别基本的" & ChrW(&H201C) & "权利要求1" & ChrW(&H201D) & "。" & vbCrLf & _
                    "请制作" & ChrW(&H201C) & "权利要求１" & ChrW(&H201D) & "。" _
                )
                Exit Sub
            End If

            '作成されるTaskPaneウインドウを検出
            Dim lstTP As New List(Of Microsoft.Office.Tools.CustomTaskPane)
            ' A visible, undisposed renumbering pane for this same window ends the method, so a
            ' second pane is not opened. Hidden panes for the window are collected and removed
            ' after the loop, because removing them inside the For Each would change the
            ' collection being enumerated.
            For Each objTP As Microsoft.Office.Tools.CustomTaskPane In objAddIn.CustomTaskPanes
                If TypeOf objTP.Control Is ctrResetClaimNo_CW AndAlso objTP.Window IsNot Nothing AndAlso objTP.Window.Equals(objWin) Then
                    If objTP.Visible Then
                        Dim ctrCtrlClaimNo As ctrResetClaimNo_CW = CType(objTP.Control, ctrResetClaimNo_CW)
                        If ctrCtrlClaimNo.IsDisposed = False Then
                            Exit Sub
                        End If
                    Else
                        lstTP.Add(objTP)
                    End If
                End If
            Next

            '不可视的TaskPane必须全部清除掉
            For Each objTP As Microsoft.Office.Tools.CustomTaskPane In lstTP
                objAddIn.CustomTaskPanes.Remove(objTP)
            Next


            ' When scrolling is requested, the selection moves to the start of the claims heading
            ' before the control is created. A missing heading stops everything.
            If blnScrollToClaim Then
                Dim rngCaslClaim As Word.Range = clsPatDocRange.GetDocRange("CLAIM", clsPatStoryCW_BL.ItemRangeInfo.RANGE_TYPE.Name, False, False, clsPatStory_DocCommon_CW.TOKU_JITSU_TYPE.None, Nothing)
                If rngCaslClaim Is Nothing Then
                    clsPatStory_Msg_CW.ShowMsg( _
                        clsPatStory_Msg_CW.MSG_TYPE.WAR, _
                        "中断", _
                        "因无法找到对应而数据处理被中断。" _
                    )
                    Exit Sub
                End If

                rngCaslClaim.Collapse(Word.WdCollapseDirection.wdCollapseStart)
                objWin.ScrollIntoView(rngCaslClaim)
                rngCaslClaim.Select()
            End If

            ' The renumbering is left to ctrResetClaimNo_CW, which receives the window and the
            ' number list. This method keeps no reference to it.
            Dim ctlCLAIM_CW As New ctrResetClaimNo_CW( _
                        objWin, _
                        lstForClaim _
                    )
        End If
    End Sub

    ''' <summary>
    ''' 段落符号自动重排
    ''' </summary>
    Private Sub ResetParagraphNo_Assigned()
        ' Rewrites every 【NNNN】 paragraph number in document order as 【0001】, 【0002】 and so on, as
        ' one undo step named ResetParagraphNo_Auto.
        Dim objAddIn As ThisAddIn_CW = Globals.ThisAddIn_CW

        Dim objWin As Word.Window = objAddIn.Application.ActiveDocument.ActiveWindow
        If objWin Is Nothing Then
            Exit Sub
        End If

        Dim objTaisyoDoc As Word.Document = objWin.Document

        If ExistUnavailableFields(objTaisyoDoc) = True Then
            Exit Sub
        End If

        Dim undoRecord As Microsoft.Office.Interop.Word.UndoRecord = objAddIn.Application.UndoRecord
        undoRecord.StartCustomRecord("ResetParagraphNo_Auto")
        Try
            '将所有带有表示段落会号的格式全部删除
            clsPatStoryCW_BL.ReplaceAutoParFmtToText(objWin)

            ' Only the token text is taken from Content.Text. Positions come from Word's Find
            ' below, so differences between string indexes and range positions do not matter.
            Dim objMainDocRange As Word.Range = objTaisyoDoc.Content
            Dim objMainDocText As String = objMainDocRange.Text
            Dim match As System.Text.RegularExpressions.MatchCollection = System.Text.RegularExpressions.Regex.Matches( _
                "" & objMainDocText, "【\d{4,}】" _
            )

            Dim lstOldParNo As New List(Of String)

            For Each mh As System.Text.RegularExpressions.Match In match
                lstOldParNo.Add(mh.Value)
            Next

            Dim paraNo As Integer = 1

            ' 搜索范围
            Dim objFindRange As Word.Range = objMainDocRange.Duplicate

            ' Each search runs from just after the previous replacement to the document end.
            ' Numbers already rewritten are never hit again, even when a new number such as 【0002】
            ' equals an old one further on. Duplicates are handled in turn: two 【0005】 tokens
            ' become 【0001】 and 【0002】.
            For Each strOldNo As String In lstOldParNo
                objFindRange.End = objMainDocRange.End
                Dim objFind As Word.Find = objFindRange.Find
                With objFind
                    .Forward = True
                    .Text = strOldNo

                    ' 置換するテキスト
                    With .Replacement
                        ' The format pads to four digits; from 10000 on the number has five
                        ' digits, which the 【\d{4,}】 pattern still matches on a later run.
                        Dim strNewNo As String = "【" & paraNo.ToString("0000") & "】"
                        .Text = strNewNo
                    End With

                    If .Execute( _
                            Replace:=Word.WdReplace.wdReplaceOne _
                        ) = True Then
                        objFindRange.Collapse(Word.WdCollapseDirection.wdCollapseEnd)
                        objFindRange.Select()
                    End If
                End With
                ' paraNo grows even when a token is not found, so each number follows the token's
                ' place in the list.
                paraNo += 1
            Next
        Finally
            undoRecord.EndCustomRecord()
        End Try

    End Sub

    Private Sub subClaimUp()
        SelectSubject("FORM", AddressOf dlgSelectSubjectText_CloseForm_Claim)
    End Sub

    ''' <summary>
    ''' 権利範囲の参照
    ''' </summary>
    Private Sub RefSubject_ClaimUp()

        ' Adds a new claim and appends the current selection's text, in the selection's font, to
        ' the end of the last claim.
        Dim objAddIn As ThisAddIn_CW = Globals.ThisAddIn_CW

        Dim objWin As Word.Window = objAddIn.Application.ActiveDocument.ActiveWindow
        If objWin Is Nothing Then
            Exit Sub
        End If

        Dim objTaisyoDoc As Word.Document = objWin.Document

        If ExistUnavailableFields(objTaisyoDoc) = True Then
            Exit Sub
        End If

        '選択範囲内容
        Dim strSelText As String
        '選択範囲フォント種類
        Dim strSelFontName As String
        '選択範囲フォントサイズ
        Dim sngSelFontSize As Single

        ' Text and font are read before InsertClaimNo runs, because writing claim 1 selects a new
        ' range and changes the selection.
        With objWin.Selection
            '選択内容取得
            strSelText = .Range.Text
            strSelFontName = .Font.Name
            sngSelFontSize = .Font.Size
        End With

        '权利要求符号自动挿入
        '必要あり
        InsertClaimNo(False)

        ' The document is parsed again so the claim just inserted is in the list. The claim item
        ' with the largest end is the last claim, normally the one just added.
        Dim patClsDocRge As New clsPatStoryCW_BL.DocRange(objWin, False)

        If patClsDocRge.ClaimNoRangeList Is Nothing Then
            Exit Sub
        End If

        '下一个权利要求
        Dim ClmCurRange As clsPatStoryCW_BL.ItemRangeInfo = patClsDocRge.ClaimNoRangeList _
                                            .OrderBy(Function(x) x.ItemRange.End) _
                                            .Last
        If ClmCurRange Is Nothing Then
            Exit Sub
        End If

        ' The claim insertion happened before this record starts, so it is a separate undo step
        ' from the pasted text.
        Dim undoRecord As Microsoft.Office.Interop.Word.UndoRecord = objAddIn.Application.UndoRecord
        undoRecord.StartCustomRecord("RefClaimUp")

        Try
            Dim rngPaste As Word.Range = ClmCurRange.TextRange.Duplicate

            '更改之前先取得插入位置
            Dim intIstS As Integer

            ' The start is taken before InsertAfter. For example, a start of 1200 and 15
            ' characters give the range 1200 to 1215, which gets the selection's font and blue
            ' marking. An empty selection leaves no range to format.
            rngPaste.Collapse(Word.WdCollapseDirection.wdCollapseEnd)
            intIstS = rngPaste.Start
            rngPaste.InsertAfter(strSelText)

            Dim intIstE As Integer = intIstS + strSelText.Length
            If intIstS >= 0 AndAlso intIstE > intIstS Then
                rngPaste.SetRange(intIstS, intIstE)
                rngPaste.Font.Name = strSelFontName
                rngPaste.Font.Size = sngSelFontSize
                clsPatStoryCW_BL.SetPasteRangeCond(rngPaste, Microsoft.Office.Interop.Word.WdColorIndex.wdBlue)
            End If
        Finally
            undoRecord.EndCustomRecord()
        End Try
    End Sub


End Class

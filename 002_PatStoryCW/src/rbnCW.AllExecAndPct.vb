' Ribbon handlers for a Word add-in that fills parts of a Chinese patent specification from its
' claims, plus buttons for starting and stopping the AI link, clearing saved warning choices and
' inserting claim numbers. The main path starts in RefClaimToTitleEtc, which joins the distinct
' claim categories into a title line and then calls RefSubjectDocItem for the FIELD and BACKGROUND
' items. RefSubjectDocItem finds the item heading and hands it to RefClaimText, which builds one
' sentence per qualifying claim from the current edit theme and inserts them after the heading.
' The caller then trims, formats and colours the returned range. A fresh DocRange is built at
' several points instead of one object being reused across the edits.
Imports Microsoft.Office.Interop.Word
Imports Word = Microsoft.Office.Interop.Word
Imports System.Text.RegularExpressions
Imports PatStoryCW.clsPatStory2BL_CW
Imports PatStoryCW.clsPatStoryCW_BL
Imports PatStoryCW.clsPatStory_DocCommon_CW
Imports PatStoryCW.clsPatStory_Msg_CW
Imports PatStoryCW.clsUtil_CW

Partial Public Class rbnCW
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    ''' <summary>
    ''' Bound to two ribbon buttons. Any exception is shown through ShowErr with the handler name
    ''' rather than reaching the ribbon.
    ''' </summary>
    Private Sub cmdSetAITest_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cmdSetAITest.Click, cmdSetAITest2.Click
        Try
            clsAILink.Service_start(Me.Parent, True)

        Catch ex As Exception
            ShowErr(Me.Parent, "rbnCW.cmdSetAITest_Click", ex)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Like the start handler, this serves two buttons and reports failures through ShowErr.
    ''' </summary>
    Private Sub cmdAIEnd_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cmdAIEnd.Click, cmdAIEnd2.Click
        Try

            clsAILink.Service_end(True)

        Catch ex As Exception
            ShowErr(Me.Parent, "rbnCW.cmdAIEnd_Click", ex)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Blanks the four stored "hide next time" choices and saves the user parameters, so the
    ''' warnings they suppressed can appear again.
    ''' </summary>
    Private Sub cmdClearSet_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cmdClearSet.Click, cmdClearSet_chk.Click
        Try
            '清除设置
            m_htParaUser("REJECT_IMPORT_DOC_TEXT_WARN") = ""
            m_htParaUser("REJECT_SIGN_NAME_WARN") = ""
            m_htParaUser("REJECT_SIGN_NO_WARN") = ""
            m_htParaUser("CHECK_SIGNNAME_MSG") = ""
            SaveAppUserPara(m_htParaUser)

            ShowMsg(MSG_TYPE.OK, "完成", "清除" + ChrW(&H201C) + "下次隐藏" + ChrW(&H201C) + "的设置。")
        Catch ex As Exception
            ShowErr(Me.Parent, "rbnCW.cmdClearSet_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs each batch step whose checkbox is ticked, in this fixed order. Steps that edit the
    ''' title and claim-derived text come before the form and figure steps.
    ''' </summary>
    Private Sub AllExec()
        If Me.CkdRefClaimToTitleEtc.Checked = True Then
            RefClaimToTitleEtc()
        End If
        If Me.CkbRefOutlineToForm.Checked = True Then
            RefClaimToOutline()
        End If
        If Me.CkbRefClaimToForm.Checked = True Then
            RefClaimToForm()
        End If
        If Me.CkbRefDocToSign.Checked = True Then
            ' A new, empty list is passed on each run and is not read afterwards, so any entries
            ' RefDocToSign collects are dropped here.
            Dim lstCheck As New List(Of KeyValuePair(Of String, String))
            RefDocToSign(lstCheck)
        End If
        If Me.CkbRefSubject_ClaimToSummary.Checked = True Then
            SelectSubjectForSummary()
        End If
        If Me.CkbRefFormToFig.Checked = True Then
            RefFormToFig()
        End If
    End Sub
    ''' <summary>
    ''' The Boolean picks where the claim number goes. True is the caret variant and False the
    ''' "last" variant, going by the two buttons that call it.
    ''' </summary>
    Private Sub cmdInsertClaimNo_AfterInCaret_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cmdInsertClaimNo_AfterInCaret.Click
        Try
            InsertClaimNo(True)
        Catch ex As Exception
            ShowErr(Me.Parent, "rbnCW.cmdInsertClaimNo_AfterInCaret_Click", ex)
        End Try
    End Sub

    Private Sub cmdInsertClaimNo_Last_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cmdInsertClaimNo_Last.Click
        Try
            InsertClaimNo(False)
        Catch ex As Exception
            ShowErr(Me.Parent, "rbnCW.cmdInsertClaimNo_Last_Click", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Errors from the conversion are routed to ShowErr like the other handlers.
    ''' </summary>
    Private Sub cmdConvToPCT_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cmdConvToPCT.Click
        Try
            ConvToPCT()
        Catch ex As Exception
            ShowErr(Me.Parent, "rbnCW.cmdConvToPCT_Click", ex)
        End Try
    End Sub
    Private Sub ConvToPCT()
        System.Windows.Forms.MessageBox.Show("未完成")
    End Sub

    Private Sub DeleteDomesticSummaryWord(ByVal rngBase As Word.Range, ByVal strDmst As String)
        Dim rngTarget As Word.Range = rngBase.Duplicate
        Dim oFind As Word.Find = rngTarget.Find
        oFind.Forward = True

        oFind.Text = strDmst
        With oFind.Replacement
            .Text = ""
        End With
        oFind.Execute(Replace:=Word.WdReplace.wdReplaceAll)

    End Sub

    Private Sub AddRangeList(ByVal lst As List(Of Word.Range), ByVal rng As Word.Range)
        If rng Is Nothing Then Exit Sub
        lst.Add(rng)
    End Sub
    Private Sub RefClaimToTitleEtc()
        ' Does nothing when the active document has no active window.
        If Not Globals.ThisAddIn_CW.Application.ActiveDocument.ActiveWindow Is Nothing Then

            HeaderClearFormatting(Globals.ThisAddIn_CW.Application.ActiveDocument.ActiveWindow)

            Dim Doc As Document = Globals.ThisAddIn_CW.Application.ActiveDocument.ActiveWindow.Document

            ' Stops before any undo record is opened if the document has fields that cannot be
            ' used.
            If ExistUnavailableFields(Doc) Then
                Exit Sub
            End If

            ' Groups every edit made below into one custom undo entry. The Finally block closes
            ' it, and that also happens on the early Exit Sub paths inside the Try.
            Dim u As Word.UndoRecord = Globals.ThisAddIn_CW.Application.UndoRecord
            u.StartCustomRecord("RefClaimToTitleEtc")
            Try
                Dim oDoc As New DocRange(Globals.ThisAddIn_CW.Application.ActiveDocument.ActiveWindow, False)

                If oDoc.ClaimDocData Is Nothing Then Exit Sub

                Dim oClaimCheck As New ClaimCheck(oDoc.SpecificationDocData, oDoc.ClaimDocData, False, Nothing, False, Nothing, True, Globals.ThisAddIn_CW.Application.ActiveDocument.ActiveWindow, Me, Nothing)

                Dim strFieldDef As String = ""
                Dim lstFieldCategory As New List(Of String)
                ' Ordering by claim number means each category keeps the position of its first
                ' claim. The loop below drops empty and duplicate categories.
                Dim lstFC0 = From item In oClaimCheck.ClaimDependInfoList
                                 Order By item.ClaimNo
                                 Select New With {.FC0 = item.Category}
                Dim FC As String
                For Each iz In lstFC0
                    FC = iz.FC0
                    If FC <> "" Then
                        If lstFieldCategory.Exists(Function(t) t = FC) = False Then
                            lstFieldCategory.Add(FC)
                        End If
                    End If

                Next

                ' Joins the categories with "、" and puts "及" before the last one. With 装置, 方法 and
                ' 系统 this gives "装置、方法及系统", with two categories "装置及方法", and with one just "装置".
                ' No categories leave an empty string.
                Dim cntFC As Integer = lstFieldCategory.Count
                Dim iC As Integer = 0
                For Each FC In lstFieldCategory
                    iC += 1
                    If strFieldDef <> "" Then
                        If iC = cntFC Then
                            strFieldDef += "及"
                        Else
                            strFieldDef += "、"
                        End If

                    End If
                    strFieldDef += FC
                Next
                Dim rngName As Word.Range = Nothing
                Dim lstItem As List(Of ItemRangeInfo) = oDoc.ALLDocRng
                ' Only the first item's name range is taken. It is used as the search anchor for
                ' the specification heading.
                For Each itm In lstItem
                    If rngName Is Nothing Then
                        rngName = itm.NameRange.Duplicate
                        Exit For
                    End If
                Next
                Dim rngTitle As Word.Range = oDoc.GetDocRange("SPECIFICATION", ItemRangeInfo.RANGE_TYPE.Name, True, False, TOKU_JITSU_TYPE.None, rngName)
                ' Exits, and still closes the undo record, when no specification heading is found.
                If rngTitle Is Nothing Then Exit Sub

                ' The item list is read again from a new DocRange before the claim section is
                ' located.
                oDoc = (New DocRange(Globals.ThisAddIn_CW.Application.ActiveDocument.ActiveWindow, False))
                lstItem = oDoc.ALLDocRng
                Dim rngClaim As Word.Range = Nothing
                For Each itm In lstItem
                    ' Keeps only the last character of the CLAIM item's text. Its font name and
                    ' size are copied onto the text inserted below.
                    If itm.ID = "CLAIM" Then
                        rngClaim = itm.TextRange.Duplicate
                        rngClaim.SetRange(rngClaim.End - 1, rngClaim.End)
                        Exit For
                    End If
                Next
                ' One paste colour is chosen here and passed to both the title insertion and the
                ' two RefSubjectDocItem calls.
                Dim idx As WdColorIndex = GetPasteColorIndex(Globals.ThisAddIn_CW.Application.ActiveDocument.ActiveWindow, "RefClaimToTitleEtc")
                Dim rngTitleName As Word.Range = oDoc.GetSpecItemRange("TITLE", ItemRangeInfo.RANGE_TYPE.Name, True, Nothing)
                If rngTitleName Is Nothing = False Then
                    Dim rngTitleText As Word.Range = oDoc.GetSpecItemRange("TITLE", ItemRangeInfo.RANGE_TYPE.Text, True, Nothing)
                    Dim TitleText As String = ""
                    If (rngTitleText Is Nothing = False) Then
                        TitleText = TrimMultiLine(rngTitleText.Text)
                    End If

                    ' A title paragraph is only inserted when the current title text differs from
                    ' the joined categories, with or without the inserted prefix.
                    If TitleText <> strFieldDef AndAlso TitleText <> "一种" + strFieldDef Then
                        ' The title heading is selected and collapsed to its end. A new paragraph
                        ' is added and the selection moves into it, and formatting is cleared
                        ' before the "一种" text is written, so the heading's style does not carry
                        ' over.
                        rngTitleName.Select()
                        With Globals.ThisAddIn_CW.Application.ActiveDocument.ActiveWindow.Selection
                            Dim Rng As Word.Range = .Range
                            Rng.Collapse(Word.WdCollapseDirection.wdCollapseEnd)
                            Rng.InsertParagraphAfter()
                            Rng.Move(Word.WdUnits.wdParagraph)
                            Rng.Select()
                            With Globals.ThisAddIn_CW.Application.ActiveDocument.ActiveWindow.Selection
                                .ClearFormatting()
                                Rng = .Range
                            End With
                            Rng.Text = "一种" + strFieldDef
                            Rng.Font.Name = rngClaim.Font.Name
                            Rng.Font.Size = rngClaim.Font.Size
                            SetPasteRangeCond(Rng, idx)
                        End With
                    End If
                End If
                ' FIELD and BACKGROUND run one after the other. Each builds its own DocRange, so
                ' the second sees the text the first inserted.
                RefSubjectDocItem(Globals.ThisAddIn_CW.Application.ActiveDocument.ActiveWindow, "FIELD", idx, rngClaim)
                RefSubjectDocItem(Globals.ThisAddIn_CW.Application.ActiveDocument.ActiveWindow, "BACKGROUND", idx, rngClaim)
            Finally
                u.EndCustomRecord()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Gets the item heading for strItemID and has RefClaimText insert claim-derived text after it.
    ''' It then strips trailing whitespace from that text and applies the claim font, a final period
    ''' and the paste colour.
    ''' </summary>
    Private Sub RefSubjectDocItem(ByVal oWin As Word.Window, ByVal strItemID As String, ByVal idx As WdColorIndex, ByVal rngClaim As Word.Range)
        Dim oDoc As New DocRange(oWin, False)

        ' Exits when the document has no claim-number ranges. oRange only serves as that check and
        ' is not used again.
        If oDoc.ClaimNoRangeList Is Nothing Then Exit Sub

        Dim oRange As ItemRangeInfo = (From item In oDoc.ClaimNoRangeList
                        Where True
                        Order By item.Number).FirstOrDefault
        If oRange Is Nothing Then Exit Sub

        Try

            ' The first lookup is anchored at the claim range. If that fails, the document ranges
            ' are rebuilt and the lookup is tried again without the anchor.
            Dim rngTarget As Word.Range = oDoc.GetSpecItemRange(strItemID, ItemRangeInfo.RANGE_TYPE.Name, True, rngClaim)
            If rngTarget Is Nothing Then
                oDoc = (New DocRange(oWin, False))

                rngTarget = oDoc.GetSpecItemRange(strItemID, ItemRangeInfo.RANGE_TYPE.Name, False, Nothing)
                If rngTarget Is Nothing Then
                    Exit Sub
                End If
            End If
            Dim lng2nd As Integer = 0
            ' Captured before the insertion, so lng1st to rngTarget.End covers the heading plus
            ' the inserted text. That whole span then receives the claim font, the period and the
            ' paste colour. When nothing is inserted the heading's end stays where it was, and the
            ' heading is left alone.
            Dim lng1st As Integer = rngTarget.Start
            Dim lngNameEnd As Integer = rngTarget.End
            Dim strMsg As String = ""
            Dim rngClaimText As Word.Range = RefClaimText(oWin, rngTarget, strItemID, strMsg)
            If rngClaimText IsNot Nothing Then
                ' When something was inserted, its trailing whitespace is measured with a regex so
                ' it can be cut. If the text were "一种装置\r", iLenSpace would be 1 and only the "\r"
                ' would be deleted. Nothing is deleted when the text is all whitespace, because
                ' rngEd - iLenSpace would not be greater than rngSt.
                subClaimWord_Del(rngClaimText)

                Dim rngSt As Integer = rngClaimText.Start
                Dim rngEd As Integer = rngClaimText.End
                Dim strText As String = "" + rngClaimText.Text

                Dim iLenSpace As Integer = 0
                Dim mth As Match

                mth = Regex.Match("" + strText, "\s+$")
                If mth.Success Then
                    iLenSpace = mth.Length
                End If

                If rngEd - iLenSpace > rngSt Then
                    Dim rngDel As Word.Range = rngClaimText.Duplicate
                    rngDel.SetRange(rngEd - iLenSpace, rngEd)
                    rngDel.Text = ""
                    rngClaimText.SetRange(rngSt, rngDel.End)
                End If

                ' Moves the caret to the end of the inserted text. lng2nd then reads that end
                ' instead of the heading's end.
                rngTarget.SetRange(rngClaimText.Start, rngClaimText.End)
                rngTarget.Collapse(Word.WdCollapseDirection.wdCollapseEnd)
                rngTarget.Select()
            End If

            lng2nd = rngTarget.End
            If lng1st >= 0 AndAlso lng2nd > lngNameEnd Then
                rngTarget.SetRange(lng1st, lng2nd)
                rngTarget.Font.Name = rngClaim.Font.Name
                rngTarget.Font.Size = rngClaim.Font.Size
                AddJPeriod(rngTarget)
                SetPasteRangeCond(rngTarget, idx)
            End If
            ' Any warning text RefClaimText built up is shown once, after the document edits.
            If strMsg <> "" Then
                ShowMsg(MSG_TYPE.WAR, "确认", strMsg)
            End If

        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Walks the claims in number order and adds one indented paragraph after rngTarget for each
    ''' claim that qualifies under the theme entry for strItemID. It returns a range from the first
    ''' insertion to the end of the last component output, or Nothing when no component text is
    ''' produced. Warnings are returned through strMsg.
    ''' </summary>
    Private Function RefClaimText(ByVal oWin As Word.Window, ByVal rngTarget As Word.Range, ByVal strItemID As String, ByRef strMsg As String) As Word.Range
        Dim lng1st As Integer = -1
        Dim lng2nd As Integer = 0


        Dim lstMsg As New List(Of String)

        Dim oDoc As New DocRange(oWin, False)

        ' The categories are collected and joined in the same way as in RefClaimToTitleEtc.
        ' strFieldDef is not used further in this function.
        Dim oClaimCheck As New ClaimCheck(oDoc.SpecificationDocData, oDoc.ClaimDocData, False, Nothing, True, Nothing, True, oWin, Me, Nothing)

        Dim strFieldDef As String = ""
        Dim lstFieldCategory As New List(Of String)
        Dim lstFC0 = From item In oClaimCheck.ClaimDependInfoList
                         Order By item.ClaimNo
                         Select New With {.FC0 = item.Category}
        Dim FC As String
        For Each iz In lstFC0
            FC = iz.FC0
            If FC <> "" Then
                If lstFieldCategory.Exists(Function(t) t = FC) = False Then
                    lstFieldCategory.Add(FC)
                End If
            End If

        Next

        Dim cntFC As Integer = lstFieldCategory.Count
        Dim iC As Integer = 0
        For Each FC In lstFieldCategory
            iC += 1
            If strFieldDef <> "" Then
                If iC = cntFC Then
                    strFieldDef += "及"
                Else
                    strFieldDef += "、"
                End If

            End If
            strFieldDef += FC
        Next

        Dim lstItem As List(Of ItemRangeInfo) = oDoc.ClaimNoRangeList
        Dim lstSorted = From oItem In lstItem
                        Where True
                        Order By oItem.Number

        ' Returns Nothing when there are no claim-number ranges.
        If lstSorted.Count = 0 Then Exit Function


        Dim rngResult As Word.Range = Nothing

        Dim oTheme As EditThemeSetting.EditTheme = ThemeSetting.GetCurrentTheme
        Dim oRefClaimInfo As EditThemeSetting.RefClaimInfo = oTheme(strItemID)
        ' The theme must have an entry for this item ID. If it has none, nothing is inserted.
        If oRefClaimInfo Is Nothing Then Exit Function

        For Each rngClaimTextInfo In lstSorted
            Dim rng As Word.Range
            Dim iNo As Integer = rngClaimTextInfo.Number
            Dim rngClaimText As Word.Range = rngClaimTextInfo.TextRange

            Dim bOutput As Boolean = False
            Dim strName As String = ""
            Dim strClaimNo As String = ""

            Dim strClaim As String = ""
            Dim strSufiix As String = ""
            Dim bIsComponent As Boolean = False

            Dim oDep As ClaimDependInfo = (From item In oClaimCheck.ClaimDependInfoList
                                          Where item.ClaimNo = iNo).FirstOrDefault

            If Not oDep Is Nothing Then

                ' Dependent claims are skipped unless the theme entry asks for them.
                If oDep.ParentList.Count > 0 AndAlso
                    oRefClaimInfo.NeedDependent = False Then
                    Continue For
                End If

                strName = oDep.Category
                Dim strParent As String = oDep.ParentNoText

                If strParent <> "" Then

                    Dim strText As String = "" + rngClaimText.Text
                    ' Captures the reference phrase that ends in "所述的". If ParentNoText were
                    ' "权利要求1", the text "根据权利要求1所述的装置" would give "根据权利要求1所述的". The RefNoDesc case
                    ' then removes "根据", leaving "权利要求1所述的".
                    Dim mth As Match = Regex.Match("" + strText, "(一种包括|包括|根据|如)*" + Regex.Escape("" + strParent) + "(任何一项|任一项|任意一项|任一)*所述的")
                    If mth.Success Then
                        strClaimNo = mth.Value
                    End If
                End If


                Dim lstPart As List(Of EditThemeSetting.SentencePart)
                ' Picks the sentence pattern. Independent claims use the independent parts when
                ' the item is OUTLINE or METHOD, or when the claim is number 1. Any other
                ' independent claim jumps to z0 and uses the dependent parts, as dependent claims
                ' do.
                If oDep.ParentList.Count = 0 Then
                    If strItemID = "OUTLINE" Or strItemID = "METHOD" Then

                    ElseIf iNo <> 1 Then
                        GoTo z0
                    End If

                    lstPart = oRefClaimInfo.IndepPartList
                Else
z0:
                    lstPart = oRefClaimInfo.DepPartList
                End If
                Dim bAddition As Boolean = False
                Dim prt As EditThemeSetting.SentencePart

                For cntPart As Integer = 0 To lstPart.Count - 1
                    prt = lstPart(cntPart)

                    Dim strText As String = ""
                    Select Case prt.PartType
                        ' Once a Component part is met, any later text parts go to strSufiix,
                        ' which is attached to the element text after InsertClaimElement. Parts
                        ' before it form the paragraph text.
                        Case EditThemeSetting.SentencePart.PART_TYPE.Component
                            bAddition = True
                            bIsComponent = True
                        Case EditThemeSetting.SentencePart.PART_TYPE.FixedPhrase
                            strText = prt.FixedPhrase
                        Case EditThemeSetting.SentencePart.PART_TYPE.Name
                            strText = strName
                        Case EditThemeSetting.SentencePart.PART_TYPE.RefNoDesc
                            '依存句の場合先頭の「一種爪、」、「包括爪的XXX、」を削除
                            strText = Regex.Replace("" + strClaimNo, "(一种包括|包括|根据|如)", "")
                            bIsComponent = True
                    End Select
                    If strText <> "" Then
                        If bAddition Then
                            strSufiix += strText
                        Else
                            Dim nextPart As EditThemeSetting.SentencePart = Nothing
                            If cntPart < lstPart.Count - 1 Then nextPart = lstPart(cntPart + 1)
                            strClaim += strText
                            ' When a fixed phrase ends in a full stop, optionally followed by
                            ' closing brackets and spaces, and the next part is also a fixed
                            ' phrase, a line break and an ideographic space start a new indented
                            ' line.
                            If prt.PartType = EditThemeSetting.SentencePart.PART_TYPE.FixedPhrase AndAlso
                                Regex.IsMatch("" + strText, "[。｡][\)）]*\s*$") AndAlso
                                Not nextPart Is Nothing AndAlso
                                nextPart.PartType = EditThemeSetting.SentencePart.PART_TYPE.FixedPhrase Then
                                strClaim += vbCrLf + "　"
                            End If
                        End If
                    End If
                Next

            End If
            ' With no component or reference part, a trailing break and indent left by the rule
            ' above is removed.
            If Not bIsComponent Then
                'サブクレームのみの場合（strClaimがすべて空白の場合）にサブクレームの主体の削除
                strClaim = Regex.Replace("" + strClaim, vbCrLf + "　" + "$", "")
            End If

            ' A component claim gets its paragraph even when strClaim is empty, because
            ' InsertClaimElement writes into it. lng1st is set only by the first paragraph
            ' inserted.
            If strClaim.Length > 0 OrElse (strClaim.Length = 0 AndAlso bIsComponent) Then

                rngTarget.Collapse(Word.WdCollapseDirection.wdCollapseEnd)
                rngTarget.InsertParagraphAfter()
                rngTarget.Move(Word.WdUnits.wdParagraph)
                rngTarget.Collapse(Word.WdCollapseDirection.wdCollapseEnd)

                If lng1st < 0 Then
                    lng1st = rngTarget.Start
                End If

                rngTarget.Text = "　" + strClaim
                rngTarget.Collapse(Word.WdCollapseDirection.wdCollapseEnd)
            End If
            If bIsComponent Then
                Dim bAddScript As Boolean = False
                Dim rngAddScript As Word.Range = Nothing

                ' InsertClaimElement receives the claim text, the current insertion range and the
                ' name and reference phrase. It returns the range to continue from, and it may add
                ' messages to lstMsg.
                rng = InsertClaimElement(rngClaimText, rngTarget, strName, strClaimNo, rngAddScript, bAddScript, lstMsg, iNo)

                If bOutput OrElse bAddScript = True Then
                    bOutput = True
                End If


                ' The suffix loses its own trailing punctuation first. If the element text does
                ' not end in "。", "｡", "、" or "､", the suffix is appended and a period is added.
                ' Otherwise it goes in front of that final mark, so "包括A、B。" with the suffix "等"
                ' becomes "包括A、B等。".
                If rngAddScript IsNot Nothing Then
                    strSufiix = Regex.Replace("" + strSufiix, "[。｡、､]\s*$", "")
                    Dim strTarget As String = "" + rng.Text
                    Dim mth As Match = Regex.Match("" + strTarget, "[。｡、､]\s*$")
                    If mth.Success = False Then
                        rng.InsertAfter(strSufiix)
                        AddJPeriod(rng)
                    Else
                        strTarget = strTarget.Insert(mth.Index, strSufiix)
                        rng.Text = strTarget
                    End If

                End If
                rngTarget = rng

                lng2nd = rngTarget.End
                ' strMsg is cleared after each component claim, so only the lstMsg block added
                ' below remains.
                strMsg = ""
                rngResult = rngTarget.Duplicate
                rngResult.SetRange(lng1st, lng2nd)
            End If
        Next

        If lstMsg.Count > 0 Then
            Dim strM As String = ""
            For Each strL In lstMsg
                If strM <> "" Then
                    strM += vbCrLf
                End If
                strM += strL
            Next
            strMsg += vbCrLf + "---" + vbCrLf + strM
        End If

        ' The whole result takes the font name and size of its last character.
        If Not rngResult Is Nothing AndAlso Not rngResult.Text Is Nothing Then
            Dim rngEnd As Word.Range = rngResult.Duplicate
            rngEnd.SetRange(rngResult.End - 1, rngResult.End)
            rngResult.Font.Name = rngEnd.Font.Name
            rngResult.Font.Size = rngEnd.Font.Size
        End If
        Return rngResult
    End Function


End Class

Imports System.Windows.Forms
Imports PatStoryCW

''' <summary>
''' The jobs of the ribbon's 权利要求书 group on a Chinese specification in the host, behind the licence gate;
''' then the rules they rest on: the next claim number at the caret, renumbering with its references.
''' </summary>
Public Class ClaimTests

    Private Shared Function Doc(ParamArray strClaims As String()) As String
        Return "说明书摘要" & vbLf & "本发明提供一种杯子。" & vbLf & "权利要求书" & vbLf & String.Join(vbLf, strClaims) & vbLf &
            "说明书" & vbLf & "杯子" & vbLf & "技术领域" & vbLf & "本发明涉及日用品。" & vbLf & "具体实施方式" & vbLf & "杯子包括杯体（1）、杯盖（2）和把手（3）。" & vbLf
    End Function

    Private Const CLAIM1 As String = "1. 一种杯子，其特征在于，包括杯体（1）和杯盖（2）。"
    Private Const CLAIM2 As String = "2. 根据权利要求1所述的杯子，其特征在于，所述杯体（1）设有把手（3）。"

    ''' <summary>The paragraphs between 权利要求书 and 说明书.</summary>
    Private Shared Function Claims(s As AddInSession) As String()
        Dim lst = s.Text.Split(ChrW(13)).ToList()
        Dim i = lst.IndexOf("权利要求书")
        Return lst.Skip(i + 1).Take(lst.IndexOf("说明书") - i - 1).ToArray()
    End Function

    Private Shared Function Pane(Of T As UserControl)(s As AddInSession) As T
        Return s.OnUI(Function() Globals.ThisAddIn_CW.CustomTaskPanes.Cast(Of Microsoft.Office.Tools.CustomTaskPane)().Select(Function(p) p.Control).OfType(Of T)().SingleOrDefault())
    End Function

    ''' <summary>The next claim number (最后一个权利要求): a paragraph "3." follows the last claim.</summary>
    <Fact>
    Public Sub InsertClaimNoAfterLastClaim()
        Using s As New AddInSession(Doc(CLAIM1, CLAIM2))
            s.Click("cmdInsertClaimNo_Last")
            Assert.Equal({CLAIM1, CLAIM2, "3."}, Claims(s))
        End Using
    End Sub

    ''' <summary>
    ''' Renumbering: claims 1, 2, 4, 5 become 1 to 4 in the pane; a reference to a moved claim follows it (also inside a
    ''' 任一项 range), a reference to a claim that keeps its number stays.
    ''' </summary>
    <Fact>
    Public Sub ResetClaimNoRenumbersClaimsAndReferences()
        Using s As New AddInSession(Doc(CLAIM1, CLAIM2,
            "4. 根据权利要求2所述的杯子，其特征在于，所述把手（3）为弧形。",
            "5. 根据权利要求1至4中任一项所述的杯子，其特征在于，所述杯盖（2）为圆形。"))
            s.Click("cmdResetClaimNo")
            Dim ctl = Pane(Of ctrResetClaimNo_CW)(s)
            s.OnUI(Sub() ctl.cmdExec.PerformClick())
            Assert.Equal({CLAIM1, CLAIM2,
                "3. 根据权利要求2所述的杯子，其特征在于，所述把手（3）为弧形。",
                "4. 根据权利要求1至3中任一项所述的杯子，其特征在于，所述杯盖（2）为圆形。"}, Claims(s))
        End Using
    End Sub

    ''' <summary>Renumbering: new numbers with a gap (1, 2, 4) ask 权利要求序号不连续…可以吗？; OK goes on and renumbers claim 3 to 4.</summary>
    <Fact>
    Public Sub ResetClaimNoWithGapConfirmedRenumbers()
        Using s As New AddInSession(Doc(CLAIM1, CLAIM2, "3. 根据权利要求1所述的杯子，其特征在于，所述杯盖（2）为圆形。"))
            s.Click("cmdResetClaimNo")
            Dim ctl = Pane(Of ctrResetClaimNo_CW)(s)
            s.OnUI(Sub() ctl.dgvClaimNo(ctl.COL_NEW_NO.Index, 2).Value = 4)
            KeywordTableTests.ClickLater(s, ctl.cmdExec)
            Assert.Contains("不连续", KeywordTableTests.Answer(s, "确认", DialogResult.OK))
            Dim astrWant = {CLAIM1, CLAIM2, "4. 根据权利要求1所述的杯子，其特征在于，所述杯盖（2）为圆形。"}
            WaitUntil(Function() Claims(s).SequenceEqual(astrWant), 10)
            Assert.Equal(astrWant, Claims(s))
        End Using
    End Sub

    ''' <summary>CLAIM UP: text selected in the embodiment becomes the text of a new last claim.</summary>
    <Fact>
    Public Sub ClaimUpMakesSelectionTheNewLastClaim()
        Using s As New AddInSession(Doc(CLAIM1, CLAIM2))
            s.OnUI(Sub()
                       Dim i = s.Document.Content.Text.IndexOf("杯体（1）、")
                       s.Document.Range(i, i + 11).Select()
                   End Sub)
            s.Click("cmdClaimUp1")
            Dim dlg = s.WaitForm(Of dlgSelectSubjectText_CW)()
            s.OnUI(Sub() dlg.cmdOK.PerformClick())
            Assert.Equal({CLAIM1, CLAIM2, "3.杯体（1）、杯盖（2）"}, Claims(s))
        End Using
    End Sub

    ''' <summary>CLAIM UP with a bare caret before text: the picker shows nothing and OK does nothing; no character after the caret becomes a claim.</summary>
    <Fact>
    Public Sub ClaimUpWithBareCaretCopiesNothing()
        Using s As New AddInSession(Doc(CLAIM1, CLAIM2))
            s.OnUI(Sub()
                       Dim i = s.Document.Content.Text.IndexOf("杯体（1）、")
                       s.Document.Range(i, i).Select()
                   End Sub)
            s.Click("cmdClaimUp1")
            Dim dlg = s.WaitForm(Of dlgSelectSubjectText_CW)()
            s.OnUI(Sub() dlg.cmdOK.PerformClick())
            Assert.Equal({CLAIM1, CLAIM2}, Claims(s))
        End Using
    End Sub

    ''' <summary>Copying claim 1: the pane offers the independent claim 3; 插入 puts claim 1's text at its start.</summary>
    <Fact>
    Public Sub ClaimPasteCopiesClaim1IntoIndependentClaim()
        Using s As New AddInSession(Doc(CLAIM1, CLAIM2, "3. 一种杯盖，其特征在于，所述杯盖（2）为圆形。"))
            s.Click("cmdClaimPaste")
            Dim ctl = Pane(Of ctrClaimPaste_CW)(s)
            Assert.Equal({3}, s.OnUI(Function() ctl.dgvClaimNo.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CInt(r.Cells(0).Value)).ToArray()))
            s.OnUI(Sub() ctl.cmdExec.PerformClick())
            Assert.Equal({CLAIM1, CLAIM2, "3. 一种杯子，其特征在于，包括杯体（1）和杯盖（2）。", "一种杯盖，其特征在于，所述杯盖（2）为圆形。"}, Claims(s))
        End Using
    End Sub

    ''' <summary>Inserting 所述/任一项: 所述 goes before a term its parent claim names, 任一项 after a range of references.</summary>
    <Fact>
    Public Sub InsertAboveWordsAddsSuoshuAndRenyixiang()
        Using s As New AddInSession(Doc(CLAIM1,
            "2. 根据权利要求1所述的杯子，其特征在于，杯体（1）设有把手（3）。",
            "3. 根据权利要求1至2所述的杯子，其特征在于，所述把手（3）为弧形。"))
            s.Click("cmdInsertAboveWord")
            Dim dlg = s.WaitForm(Of dlgSelectInsAboveWords_CW)()
            s.OnUI(Sub()
                       Dim row = dlg.dgvWords.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells(1).Value) = "杯体")
                       Assert.Equal("权利要求1至2", dlg.dgvWords_choice.Rows(0).Cells(1).Value)
                       row.Cells(0).Value = True
                       dlg.dgvWords_choice.Rows(0).Cells(0).Value = True
                       dlg.cmdOK.PerformClick()
                   End Sub)
            Assert.Equal({CLAIM1, CLAIM2, "3. 根据权利要求1至2任一项所述的杯子，其特征在于，所述把手（3）为弧形。"}, Claims(s))
        End Using
    End Sub

    ''' <summary>Inserting the cited claims' terms: 任一项 goes only after a range of references whose row is ticked; an unticked one stays.</summary>
    <Fact>
    Public Sub InsertAboveWordsLeavesUntickedReference()
        Dim strClaim3 = "3. 根据权利要求1至2所述的杯子，其特征在于，所述把手（3）为弧形。"
        Dim strClaim4 = "4. 根据权利要求2至3所述的杯子，其特征在于，所述杯盖（2）为圆形。"
        Using s As New AddInSession(Doc(CLAIM1, CLAIM2, strClaim3, strClaim4))
            s.Click("cmdInsertAboveWord")
            Dim dlg = s.WaitForm(Of dlgSelectInsAboveWords_CW)()
            s.OnUI(Sub()
                       Assert.Equal({"权利要求1至2", "权利要求2至3"}, dlg.dgvWords_choice.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(1).Value)).ToArray())
                       dlg.dgvWords_choice.Rows(0).Cells(0).Value = True
                       dlg.cmdOK.PerformClick()
                   End Sub)
            Assert.Equal({CLAIM1, CLAIM2, "3. 根据权利要求1至2任一项所述的杯子，其特征在于，所述把手（3）为弧形。", strClaim4}, Claims(s))
        End Using
    End Sub

    ''' <summary>
    ''' The next claim number (光标位置的下一个权利要求): with the caret in claim 1's text the new claim is "2." after it; the later claims
    ''' then need new numbers, so the renumbering pane opens, and its run moves old claim 2 to 3.
    ''' </summary>
    <Fact>
    Public Sub InsertClaimNoAtCaretRenumbersLaterClaims()
        Using s As New AddInSession(Doc(CLAIM1, CLAIM2))
            s.OnUI(Sub()
                       Dim i = s.Document.Content.Text.IndexOf("包括杯体")
                       s.Document.Range(i, i).Select()
                   End Sub)
            s.Click("cmdInsertClaimNo_AfterInCaret")
            Assert.Equal({CLAIM1, "2.", CLAIM2}, Claims(s))
            Dim ctl = Pane(Of ctrResetClaimNo_CW)(s)
            s.OnUI(Sub() ctl.cmdExec.PerformClick())
            Assert.Equal({CLAIM1, "2.", "3. 根据权利要求1所述的杯子，其特征在于，所述杯体（1）设有把手（3）。"}, Claims(s))
        End Using
    End Sub

    ''' <summary>Renumbering rests on a claim 1: claims starting at 2 get a warning (Mono's message box) and no pane.</summary>
    <Fact>
    Public Sub ResetClaimNoWithoutClaim1Warns()
        Using s As New AddInSession(Doc("2. 一种杯子，其特征在于，包括杯体（1）。", "3. 根据权利要求2所述的杯子。"))
            s.ClickAsync("cmdResetClaimNo")
            Dim msg = s.WaitForm(Of Form)(Function(f) f.Text = "确认")
            s.OnUI(Sub() msg.Close())
            Assert.Null(Pane(Of ctrResetClaimNo_CW)(s))
        End Using
    End Sub

End Class

Imports System.Windows.Forms
Imports PatStoryCW

''' <summary>
''' Signs after names, names before signs, the keyword table and the one-shot check in the
''' host, behind the licence gate, on a Chinese specification whose parts carry signs like 杯体（1）. The names come from
''' the phrase engine (server.exe) the session registers.
''' </summary>
Public Class ChecksTests

    Private Const CLAIM2 As String = "2. 根据权利要求1所述的杯子，其特征在于，"

    Friend Shared Function Doc(strClaim2 As String) As String
        Return String.Join(vbLf, "说明书摘要", "本发明提供一种杯子，包括杯体（1）和杯盖（2），杯盖（2）设置在杯体（1）的上端。", "权利要求书",
            "1. 一种杯子，其特征在于，包括杯体（1）和杯盖（2），所述杯盖（2）设置在所述杯体（1）的上端。", CLAIM2 & strClaim2,
            "说明书", "杯子", "技术领域", "本发明涉及日用品技术领域，特别涉及一种杯子。", "背景技术", "现有的杯子没有杯盖，灰尘容易落入杯中。",
            "发明内容", "本发明的目的在于提供一种带杯盖的杯子。", "附图说明", "图1是本发明的杯子的立体图。", "具体实施方式",
            "如图1所示，杯子包括杯体（1）、杯盖（2）和把手（3）。") & vbLf
    End Function

    ''' <summary>Selects claim 2's text after its number (the paragraph without its mark).</summary>
    Private Shared Sub SelectClaim2(s As AddInSession)
        s.OnUI(Sub()
                   Dim t = s.Document.Content.Text
                   Dim i = t.IndexOf(CLAIM2) + 3
                   s.Document.Range(i, t.IndexOf(vbCr, i)).Select()
               End Sub)
    End Sub

    ''' <summary>The grid's rows as "cell|cell|..." of the given columns.</summary>
    Friend Shared Function Rows(s As AddInSession, g As DataGridView, ParamArray aintCol() As Integer) As List(Of String)
        Return s.OnUI(Function() g.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).Select(
                          Function(r) String.Join("|", aintCol.Select(Function(c) "" & r.Cells(c).Value))).ToList())
    End Function

    Friend Shared Function Pane(s As AddInSession) As ctrRefWords_CW
        Return s.OnUI(Function() Globals.ThisAddIn_CW.CustomTaskPanes.Cast(Of Microsoft.Office.Tools.CustomTaskPane)().Select(
                          Function(p) p.Control).OfType(Of ctrRefWords_CW)().FirstOrDefault())
    End Function

    ''' <summary>The keyword table: 提取输入 lists each sign with the name the text gives it.</summary>
    <Fact>
    Public Sub KeywordTableListsSignsAndNames()
        Using s As New AddInSession(Doc("所述杯体（1）的侧面设有杯盖（2）。"))
            s.Click("cmdStartR")
            Dim ctr = Pane(s)
            Dim lst = Rows(s, ctr.dgvWord, ctr.COL_SIGN.Index, ctr.COL_NAME.Index)
            Assert.Contains("1|杯体", lst)
            Assert.Contains("2|杯盖", lst)
        End Using
    End Sub

    ''' <summary>
    ''' Signs after names: 编辑标记 on a selection adds the table's sign (written as the text writes it, 杯体（1）) after a bare name,
    ''' corrects a wrong one, and leaves a right one alone.
    ''' </summary>
    <Fact>
    Public Sub SignsAfterNamesAddedAndCorrected()
        Using s As New AddInSession(Doc("所述杯体的侧面设有杯盖（3）和杯盖以及杯体（1）。"))
            SelectClaim2(s)
            s.ClickAsync("cmdInsertSignByName_SelectedRange")
            Dim dlg = s.WaitForm(Of dlgSelectInsSignByName_CW)()
            Assert.Equal({"杯体|（1）|杯体", "杯盖|（2）|杯盖", "杯盖|（2）|杯盖（3）"},
                         Rows(s, dlg.dgvWords, dlg.COL_WORD.Index, dlg.COL_SIGN.Index, dlg.COL_ORIGINAL_TEXT.Index).OrderBy(Function(x) x))
            s.OnUI(Sub() dlg.cmdOK.PerformClick())
            ' The signs go in once the dialog's modal loop has ended.
            Dim strSigned = CLAIM2 & "所述杯体（1）的侧面设有杯盖（2）和杯盖（2）以及杯体（1）。" & vbCr
            ExampleTests.WaitUntil(s, Function() s.Document.Content.Text.Contains(strSigned))
        End Using
    End Sub

    ''' <summary>
    ''' Names before signs: 编辑名称 lists the signs of the selection with the names written before them; a sign written with two
    ''' names is marked red; the corrected name goes into the text.
    ''' </summary>
    <Fact>
    Public Sub NamesBeforeSignsCorrected()
        Using s As New AddInSession(Doc("所述杯体（1）的侧面设有盖子（2）。"))
            s.OnUI(Sub() m_htParaUser("REJECT_ABBREVIATED") = "1")
            SelectClaim2(s)
            s.ClickAsync("cmdInsertNameBySign_SelectedRange")
            Dim dlg = s.WaitForm(Of dlgSelectInsNameBySign_CW)()
            Dim lst = Rows(s, dlg.dgvWords, dlg.COL_SIGN.Index, dlg.COL_WORD.Index)
            Assert.Equal({"（1）|杯体", "（2）|盖子"}, lst)
            s.OnUI(Sub()
                       dlg.dgvWords(dlg.COL_WORD.Index, 1).Value = "杯盖"
                       dlg.cmdOK.PerformClick()
                   End Sub)
            Assert.Contains(CLAIM2 & "所述杯体（1）的侧面设有杯盖（2）。" & vbCr, s.Text)
        End Using
    End Sub

    ''' <summary>
    ''' The one-shot check: 一次性检查 shows the claim tree (claim 2 under claim 1), which prints (rendered to preview pages, no
    ''' printer), and the signs with their names in the text.
    ''' </summary>
    <Fact>
    Public Sub OneShotCheckTreeRepeatAndPrint()
        Using s As New AddInSession(Doc("所述杯体（1）的侧面设有杯盖（2）。"))
            s.ClickAsync("cmdALLChk")
            Dim dlg = s.WaitForm(Of dlgCheckClaim_CW)()
            Assert.Equal("权利要求1>权利要求2", s.OnUI(Function() dlg.tvwClaim.Nodes(0).Text & ">" & dlg.tvwClaim.Nodes(0).Nodes(0).Text))
            Assert.Equal({"1|杯体", "2|杯盖"}, Rows(s, dlg.dgvRepeat, dlg.COL_SIGN_REP.Index, dlg.COL_NAME_REP.Index))
            ' Mono's PrintDocument.Print needs an installed printer, whatever the controller: the page is drawn by
            ' raising the print handlers on a bitmap.
            Dim intInk = s.OnUI(Function()
                                    Dim bmp As New Drawing.Bitmap(850, 1100)
                                    Using g = Drawing.Graphics.FromImage(bmp)
                                        g.Clear(Drawing.Color.White)
                                        Dim flg = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
                                        GetType(dlgCheckClaim_CW).GetMethod("pdcTree_BeginPrint", flg).Invoke(dlg, {dlg.pdcTree, New Drawing.Printing.PrintEventArgs()})
                                        Dim e As New Drawing.Printing.PrintPageEventArgs(g, New Drawing.Rectangle(50, 50, 750, 1000), New Drawing.Rectangle(0, 0, 850, 1100), New Drawing.Printing.PageSettings())
                                        GetType(dlgCheckClaim_CW).GetMethod("pdcTree_PrintPage", flg).Invoke(dlg, {dlg.pdcTree, e})
                                    End Using
                                    Return Enumerable.Range(0, 1100).Sum(Function(y) Enumerable.Range(0, 850).Count(Function(x) bmp.GetPixel(x, y).R < 128))
                                End Function)
            Assert.True(intInk > 100, "ink " & intInk)
        End Using
    End Sub

    ''' <summary>The one-shot check: a sign written with two names in the text is shown red in the duplicate check.</summary>
    <Fact>
    Public Sub SignWithTwoNamesMarkedRed()
        Using s As New AddInSession(Doc("所述杯体（1）的侧面设有盖子（2）。"))
            s.ClickAsync("cmdALLChk")
            Dim dlg = s.WaitForm(Of dlgCheckClaim_CW)()
            Dim lst = s.OnUI(Function() dlg.dgvRepeat.Rows.Cast(Of DataGridViewRow)().Select(
                                 Function(r) r.Cells(dlg.COL_SIGN_REP.Index).Value & "|" & r.Cells(dlg.COL_NAME_REP.Index).Value & "|" &
                                             r.Cells(dlg.COL_SIGN_REP.Index).Style.ForeColor.Name).ToList())
            Assert.Equal({"1|杯体|Black", "2|杯盖|Red", "2|盖子|Red"}, lst.OrderBy(Function(x) x))
        End Using
    End Sub

    ''' <summary>
    ''' The one-shot check: a word of the NG list checked in the specification (国际领先) is warned in 基本信息检查; the ticked
    ''' warnings go to a CSV file under the document's name.
    ''' </summary>
    <Fact>
    Public Sub NgWordWarnedAndExportedToCsv()
        Dim strCsv = Path.Combine(NewTempDir(), "warn.csv")
        Using s As New AddInSession(Doc("所述杯体（1）的侧面设有杯盖（2）。").Replace("提供一种带", "提供一种国际领先的带"))
            s.ClickAsync("cmdALLChk")
            Dim dlg = s.WaitForm(Of dlgCheckClaim_CW)()
            Dim intRow = Rows(s, dlg.dgvMsg, dlg.COL_ITEM_NAME.Index, dlg.COL_ITEM_MSG.Index).IndexOf("发明内容|在本文中使用了被设定为禁止语句的""国际领先""。")
            Assert.True(intRow >= 0)
            s.OnUI(Sub()
                       dlg.tabCheckClaim.SelectedTab = dlg.tpgBatchCheck
                       dlg.dgvMsg(dlg.DGV_CHECK.Index, intRow).Value = True
                   End Sub)
            s.Host.BeginInvoke(New Action(Sub() dlg.cmdExportListCSV.PerformClick()))
            KeywordTableTests.ChooseFile(s, strCsv)
            Assert.Equal("输出警告信息列表。", KeywordTableTests.Answer(s, "完成", DialogResult.OK))
        End Using
        Assert.Equal({"""文件名：doc.txt""", """文件名"",""项目"",""警告信息""", """说明书"",""发明内容"",""在本文中使用了被设定为禁止语句的""""国际领先""""。"""},
                     File.ReadAllLines(strCsv))
    End Sub

    ''' <summary>
    ''' The one-shot check: 基本信息检查 warns "尚未描述" only for a required item the specification lacks (背景技术 left out),
    ''' none for a complete one (the title under its heading 发明名称).
    ''' </summary>
    <Fact>
    Public Sub BasicInfoWarnsOnlyMissingItems()
        Dim strDoc = Doc("所述杯体（1）的侧面设有杯盖（2）。").Replace(vbLf & "杯子" & vbLf, vbLf & "发明名称" & vbLf & "杯子" & vbLf)
        For Each strCut In {"", "背景技术" & vbLf & "现有的杯子没有杯盖，灰尘容易落入杯中。" & vbLf}
            Using s As New AddInSession(If(strCut = "", strDoc, strDoc.Replace(strCut, "")))
                s.ClickAsync("cmdALLChk")
                Dim dlg = s.WaitForm(Of dlgCheckClaim_CW)()
                Assert.Equal(If(strCut = "", {}, {"项""背景技术""尚未描述。"}),
                             Rows(s, dlg.dgvMsg, dlg.COL_ITEM_MSG.Index).Where(Function(m) m.Contains("尚未描述")))
            End Using
        Next
    End Sub

    ''' <summary>
    ''' The one-shot check with 所述 in the claims: the keyword table is filled from dlgCheckAbove_CW's terms, those after 所述 and
    ''' the subject of a claim referred to (杯子, written without 所述).
    ''' </summary>
    <Fact>
    Public Sub AboveTermsFillKeywordTable()
        Using s As New AddInSession(Doc("所述杯体（1）的侧面设有杯盖（2）。").Replace("所述的杯子", "的杯子"))
            s.ClickAsync("cmdALLChk")
            s.WaitForm(Of dlgCheckClaim_CW)()
            Dim ctr = Pane(s)
            Assert.Equal({"|杯体", "|杯子", "|杯盖"}, Rows(s, ctr.dgvWord, ctr.COL_SIGN.Index, ctr.COL_NAME.Index).OrderBy(Function(x) x))
        End Using
    End Sub

End Class

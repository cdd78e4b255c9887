Imports System.Windows.Forms
Imports PatStoryCW
Imports Word = Microsoft.Office.Interop.Word

''' <summary>
''' The keyword table (pane ctrRefWords_CW) past its extraction (ChecksTests): renaming back into the text,
''' highlighting, the XML list, excluded words, Excel import and the grid's cell checks. The one-shot check: CSV
''' export, NG words, inconsistent wording and the 所述 check. Signs are written bare (杯盖2), as the rename finds them.
''' </summary>
Public Class KeywordTableTests

    Private Const DOC As String = "权利要求书" & vbLf & "1. 一种杯子，包括杯体1和杯盖2，所述杯盖2设置在所述杯体1的上端。" & vbLf &
        "具体实施方式" & vbLf & "如图1所示，杯子包括杯体1和杯盖2，杯盖2设置在杯体1的上端，灰尘不会落入杯体1。" & vbLf

    Private Const FLG As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic

    ''' <summary>Starts a control's click on the UI thread without waiting (it opens a modal dialog).</summary>
    Friend Shared Sub ClickLater(s As AddInSession, btn As Button)
        s.Host.BeginInvoke(New Action(Sub() btn.PerformClick()))
    End Sub

    ''' <summary>Answers Mono's open/save file dialog (CommonDialog+DialogForm) with a file.</summary>
    Friend Shared Sub ChooseFile(s As AddInSession, strFile As String)
        Dim frm = s.WaitForm(Of Form)(Function(f) f.GetType().Name = "DialogForm")
        s.OnUI(Sub()
                   Dim dlg = frm.GetType().GetField("owner", FLG).GetValue(frm)
                   Dim tFile = GetType(FileDialog)
                   DirectCast(tFile.GetField("fileNameComboBox", FLG).GetValue(dlg), ComboBox).Text = strFile
                   DirectCast(tFile.GetField("openSaveButton", FLG).GetValue(dlg), Button).PerformClick()
               End Sub)
    End Sub

    ''' <summary>Answers Mono's message box (MessageBox+MessageBoxForm) with that caption; returns its text.</summary>
    Friend Shared Function Answer(s As AddInSession, strCaption As String, res As DialogResult) As String
        Dim frm = s.WaitForm(Of Form)(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Text = strCaption)
        Return s.OnUI(Function()
                          Dim str = CStr(frm.GetType().GetField("msgbox_text", FLG).GetValue(frm))
                          frm.DialogResult = res
                          frm.Close()
                          Return str
                      End Function)
    End Function

    Private Shared Function RowOf(s As AddInSession, ctr As ctrRefWords_CW, strSign As String, strName As String) As Integer
        Return s.OnUI(Function() ctr.dgvWord.Rows.Cast(Of DataGridViewRow)().First(
                          Function(r) "" & r.Cells(ctr.COL_SIGN.Index).Value = strSign AndAlso "" & r.Cells(ctr.COL_NAME.Index).Value = strName).Index)
    End Function

    ''' <summary>Types a name into the row's name cell and leaves the cell; returns its name and edited mark.</summary>
    Private Shared Function EditName(s As AddInSession, ctr As ctrRefWords_CW, intRow As Integer, strText As String) As String
        Return s.OnUI(Function()
                          Dim g = ctr.dgvWord
                          g.CurrentCell = g(ctr.COL_NAME.Index, intRow)
                          g.BeginEdit(True)
                          g.EditingControl.Text = strText
                          g.CurrentCell = g(ctr.COL_SIGN.Index, intRow)
                          Return g(ctr.COL_NAME.Index, intRow).Value & "|" & g(ctr.COL_EDITED.Index, intRow).Value
                      End Function)
    End Function

    ''' <summary>Starts the pane's Excel import without waiting: its button is hidden and disabled in the pane's design, so its handler is raised directly.</summary>
    Private Shared Sub StartExcelImport(s As AddInSession, ctr As ctrRefWords_CW)
        s.Host.BeginInvoke(New Action(Sub() GetType(ctrRefWords_CW).GetMethod("cmdExcel_Click", FLG).Invoke(ctr, {ctr.cmdExcel, EventArgs.Empty})))
    End Sub

    ''' <summary>
    ''' A name renamed in the grid goes into the text with 体现到正文中; a ticked row is highlighted where its
    ''' name and sign stand; the list saved as XML comes back after clearing (as names, signs taken from the text).
    ''' </summary>
    <Fact>
    Public Sub RenameIntoTextHighlightAndXmlRoundTrip()
        Dim strXml = Path.Combine(NewTempDir(), "words.xml")
        Using s As New AddInSession(DOC)
            s.Click("cmdStartR")
            Dim ctr = ChecksTests.Pane(s)
            Dim intRow = RowOf(s, ctr, "2", "杯盖")
            s.OnUI(Sub() ctr.dgvWord(ctr.COL_NAME.Index, intRow).Value = "盖子")
            ClickLater(s, ctr.cmdInsert)
            Dim dlg = s.WaitForm(Of dlgSelectDel_WordsCW)()
            Assert.Contains("True||杯盖2|盖子2", ChecksTests.Rows(s, dlg.dgvWords, 0, 1, 2, 3))
            s.OnUI(Sub() dlg.cmdOK.PerformClick())
            ' The rename runs once the dialog's modal loop has ended.
            Dim strRenamed = DOC.Replace("杯盖2", "盖子2").Replace(vbLf, vbCr)
            WaitUntil(Function() s.Text = strRenamed)
            Assert.Equal(strRenamed, s.Text)

            intRow = RowOf(s, ctr, "1", "杯体")
            s.OnUI(Sub() ctr.dgvWord(ctr.COL_HILIGHT.Index, intRow).Value = True)
            s.Settle()
            Dim lstShade = s.OnUI(Function()
                                      Dim t = s.Document.Content.Text
                                      Return Enumerable.Range(0, t.Length).Where(Function(i) s.Document.Range(i, i + 1).Shading.BackgroundPatternColor <> Word.WdColor.wdColorAutomatic).Select(Function(i) t(i)).ToArray()
                                  End Function)
            Assert.Equal(String.Concat(Enumerable.Repeat("杯体1", 5)), New String(lstShade))

            ClickLater(s, ctr.cmdSave)
            ChooseFile(s, strXml)
            Assert.True(WaitUntil(Function() File.Exists(strXml)))
            Dim xd = XDocument.Load(strXml)
            Assert.Contains(xd.Root.Elements(), Function(e) e.Attribute("Key")?.Value = "2" AndAlso e.Value.StartsWith("盖子"))

            s.OnUI(Sub() ctr.cmdAllClear.PerformClick())
            Assert.Empty(ChecksTests.Rows(s, ctr.dgvWord, 0))
            ClickLater(s, ctr.cmdRead)
            ChooseFile(s, strXml)
            Answer(s, "确认", DialogResult.No)
            Dim lst As List(Of String) = Nothing
            WaitUntil(Function()
                          lst = ChecksTests.Rows(s, ctr.dgvWord, ctr.COL_SIGN.Index, ctr.COL_NAME.Index)
                          Return lst.Count > 0
                      End Function)
            Assert.Contains("|盖子", lst)
            Assert.Contains("|杯体", lst)
        End Using
    End Sub

    Private Shared Function MakeWorkbook() As String
        Return WriteWorkbook(Path.Combine(NewTempDir(), "words.xlsx"), "S", String.Concat(
            {"名称", "把手", "", "底座"}.Select(Function(w, i) "<row r=""" & (i + 1) & """><c r=""A" & (i + 1) & """ t=""inlineStr""><is><t>" & w & "</t></is></c><c r=""B" & (i + 1) & """><v>" & i & "</v></c></row>")))
    End Function

    ''' <summary>
    ''' 除外登録 takes a name off the table and keeps it out of the next extraction; Excel import (through the
    ''' Excel.Application stand-in) adds column A's names from the chosen row on, up to two empty rows.
    ''' </summary>
    <Fact>
    Public Sub ExcludedWordAndExcelImport()
        Using s As New AddInSession(DOC)
            s.Click("cmdStartR")
            Dim ctr = ChecksTests.Pane(s)
            Dim intRow = RowOf(s, ctr, "", "灰尘")
            s.OnUI(Sub()
                       ctr.dgvWord.ClearSelection()
                       ctr.dgvWord(ctr.COL_NAME.Index, intRow).Selected = True
                       ctr.cmiAddExceptWord.PerformClick()
                   End Sub)
            Assert.DoesNotContain("|灰尘", ChecksTests.Rows(s, ctr.dgvWord, ctr.COL_SIGN.Index, ctr.COL_NAME.Index))
            s.OnUI(Sub() ctr.cmdRefresh.PerformClick())
            Dim lst = ChecksTests.Rows(s, ctr.dgvWord, ctr.COL_SIGN.Index, ctr.COL_NAME.Index)
            Assert.Contains("1|杯体", lst)
            Assert.DoesNotContain("|灰尘", lst)

            StartExcelImport(s, ctr)
            Dim dlg = s.WaitForm(Of dlgExcelIn_CW)()
            s.OnUI(Sub()
                       dlg.CB_strat.SelectedIndex = 1
                       dlg.cmdOK.PerformClick()
                   End Sub)
            ChooseFile(s, MakeWorkbook())
            WaitUntil(Function()
                          lst = ChecksTests.Rows(s, ctr.dgvWord, ctr.COL_SIGN.Index, ctr.COL_NAME.Index, ctr.COL_GROUP.Index)
                          Return lst.Exists(Function(r) r.Contains("把手"))
                      End Function)
            Assert.Contains("|把手|3", lst)
            Assert.Contains("|底座|3", lst)
            Assert.DoesNotContain(lst, Function(r) r.Contains("名称"))
            Assert.Contains("1|杯体|1", lst)
        End Using
    End Sub

    ''' <summary>The keyword table: a start row typed into the Excel dialog (6, beyond its listed 1–5) is the row the import starts at.</summary>
    <Fact>
    Public Sub ExcelImportFromTypedStartRow()
        Dim strBook = WriteWorkbook(Path.Combine(NewTempDir(), "words.xlsx"), "S", String.Concat(
            {"名称", "盖板", "底盘", "支架", "提手", "把手", "底座"}.Select(Function(w, i) "<row r=""" & (i + 1) & """><c r=""A" & (i + 1) & """ t=""inlineStr""><is><t>" & w & "</t></is></c></row>")))
        Using s As New AddInSession(DOC)
            s.Click("cmdStartR")
            Dim ctr = ChecksTests.Pane(s)
            StartExcelImport(s, ctr)
            Dim dlg = s.WaitForm(Of dlgExcelIn_CW)()
            s.OnUI(Sub()
                       ' Text typed into the box selects no item (SelectedIndex -1, as typing does on Windows).
                       dlg.CB_strat.SelectedIndex = -1
                       dlg.CB_strat.Text = "6"
                       dlg.cmdOK.PerformClick()
                   End Sub)
            ChooseFile(s, strBook)
            Dim lst As List(Of String) = Nothing
            WaitUntil(Function()
                          lst = ChecksTests.Rows(s, ctr.dgvWord, ctr.COL_NAME.Index)
                          Return lst.Contains("把手")
                      End Function)
            Assert.Contains("把手", lst)
            Assert.Contains("底座", lst)
            Assert.DoesNotContain("提手", lst)
        End Using
    End Sub

    ''' <summary>
    ''' Excel import reads a merged area as one name, also when it spans three rows or another merged area follows
    ''' it directly; the words after them are still read.
    ''' </summary>
    <Fact>
    Public Sub ExcelImportReadsMergedAreas()
        Dim strXls = WriteWorkbook(Path.Combine(NewTempDir(), "merged.xlsx"), "S", String.Concat(
            {"名称", "把手", "", "", "底座", "", "杯垫"}.Select(Function(w, i) "<row r=""" & (i + 1) & """>" &
                If(w = "", "", "<c r=""A" & (i + 1) & """ t=""inlineStr""><is><t>" & w & "</t></is></c>") & "</row>")), "A2:A4", "A5:A6")
        Using s As New AddInSession(DOC)
            s.Click("cmdStartR")
            Dim ctr = ChecksTests.Pane(s)
            StartExcelImport(s, ctr)
            Dim dlg = s.WaitForm(Of dlgExcelIn_CW)()
            s.OnUI(Sub()
                       dlg.CB_strat.SelectedIndex = 1
                       dlg.cmdOK.PerformClick()
                   End Sub)
            ChooseFile(s, strXls)
            Dim lst As List(Of String) = Nothing
            WaitUntil(Function()
                          lst = ChecksTests.Rows(s, ctr.dgvWord, ctr.COL_SIGN.Index, ctr.COL_NAME.Index, ctr.COL_GROUP.Index)
                          Return lst.Exists(Function(r) r.Contains("把手"))
                      End Function)
            Assert.Contains("|把手|3", lst)
            Assert.Contains("|底座|3", lst)
            Assert.Contains("|杯垫|3", lst)
        End Using
    End Sub

    ''' <summary>
    ''' The grid's cell check (dgvWord_CellValidating): emptying a name in the grid undoes the edit; a changed name marks the row
    ''' edited.
    ''' </summary>
    <Fact>
    Public Sub GridEditEmptyNameUndoneChangedNameMarked()
        Using s As New AddInSession(DOC)
            s.Click("cmdStartR")
            Dim ctr = ChecksTests.Pane(s)
            Dim intRow = RowOf(s, ctr, "2", "杯盖")
            Assert.Equal("杯盖|False", EditName(s, ctr, intRow, ""))
            Assert.Equal("盖子|True", EditName(s, ctr, intRow, "盖子"))
        End Using
    End Sub

    ''' <summary>
    ''' An Excel import cancelled at its dialog, or refused for a file that is no workbook (文件格式不正确), leaves the
    ''' pane working: the cell check undoes an emptied name, a renamed one is marked and 体现到正文中 writes it into the text.
    ''' </summary>
    <Fact>
    Public Sub PaneWorksAfterCancelledOrRefusedExcelImport()
        Dim strTxt = Path.Combine(NewTempDir(), "words.txt")
        File.WriteAllText(strTxt, "把手")
        Using s As New AddInSession(DOC)
            s.Click("cmdStartR")
            Dim ctr = ChecksTests.Pane(s)
            StartExcelImport(s, ctr)
            Dim dlg = s.WaitForm(Of dlgExcelIn_CW)()
            s.OnUI(Sub() dlg.cmdCancel.PerformClick())
            StartExcelImport(s, ctr)
            Dim dlg2 = s.WaitForm(Of dlgExcelIn_CW)(Function(f) f IsNot dlg)
            s.OnUI(Sub() dlg2.cmdOK.PerformClick())
            ChooseFile(s, strTxt)
            Answer(s, "文件格式不正确", DialogResult.OK)

            Dim intRow = RowOf(s, ctr, "2", "杯盖")
            Assert.Equal("杯盖|False", EditName(s, ctr, intRow, ""))
            Assert.Equal("盖子|True", EditName(s, ctr, intRow, "盖子"))
            ClickLater(s, ctr.cmdInsert)
            Dim dlgWords = s.WaitForm(Of dlgSelectDel_WordsCW)()
            s.OnUI(Sub() dlgWords.cmdOK.PerformClick())
            Dim strRenamed = DOC.Replace("杯盖2", "盖子2").Replace(vbLf, vbCr)
            WaitUntil(Function() s.Text = strRenamed)
            Assert.Equal(strRenamed, s.Text)
        End Using
    End Sub

    ''' <summary>
    ''' The keyword table's re-extraction: a renamed name written with ASCII brackets, 杯体(A) → 杯身, is found literally in the
    ''' text, so the sign is listed under the new name.
    ''' </summary>
    <Fact>
    Public Sub RenamedNameWithBracketsFollowsItsReplacement()
        Dim info As New rbnCW.SignNameInfo2
        info.m_lstReplaceWord.Add(New KeyValuePair(Of String, String)("杯体(A)", "杯身"))
        Dim lst As New List(Of KeyValuePair(Of String, String)) From {New KeyValuePair(Of String, String)("1", "杯体(A)")}
        info.subSignNameDel(lst, "杯身1和杯体(A)", "")
        Assert.Equal({New KeyValuePair(Of String, String)("1", "杯身")}, lst)
    End Sub

End Class

Imports System.Windows.Forms
Imports PatStoryCW
Imports PatStoryCW.clsPatStory_Common_CW_BL

''' <summary>
''' The term-extraction rules (dlgSearchWordsInfoCW) past the typed accept words (TypingTests): English abbreviations
''' picked from the text (dlgSelectE_WordsCW) with the excluded words kept, units picked from the text
''' (dlgSelectUnitsCW); each saved rule read back (ClaimWordsInfo) and seen in the next extraction.
''' </summary>
Public Class ExtractionRuleTests

    Private Const DOC As String = "权利要求书" & vbLf & "1. 一种电路板，包括PCB板1和LED灯2。" & vbLf &
        "具体实施方式" & vbLf & "如图1所示，电路板包括PCB板1和LED灯2，LED灯2与PCB板1的间距为5mm左右，LED灯2的直径3cm以下，外壳厚度2cm。" & vbLf

    ''' <summary>Each test starts from no saved rules (the class's tests share one HOME).</summary>
    Public Sub New()
        File.Delete(Path.Combine(clsUtil_CW.GetAppUserPath("PatStoryCW"), XML_CLAIM_WORDS_INFO))
    End Sub

    Private Shared Function OpenRules(s As AddInSession) As dlgSearchWordsInfoCW
        s.ClickAsync("cmdConfigSampleWord")
        Return s.WaitForm(Of dlgSearchWordsInfoCW)()
    End Function

    ''' <summary>Presses the rules dialog's button and waits until the ribbon handler has let the dialog go.</summary>
    Private Shared Sub CloseRules(s As AddInSession, dlg As dlgSearchWordsInfoCW, btn As Button)
        KeywordTableTests.ClickLater(s, btn)
        Assert.True(WaitUntil(Function() s.OnUI(Function() dlg.IsDisposed)))
    End Sub

    Private Shared Function Words(dt As DataTable) As String()
        Return (From r As DataRow In dt.Rows Select CStr("" & r("WORD"))).ToArray()
    End Function

    ''' <summary>
    ''' The abbreviation picker leaves out an excluded word and offers the text's other abbreviation, which, ticked,
    ''' is saved as an accept word beside the kept excluded word; the next keyword table joins the accepted
    ''' abbreviation to its term and breaks the other term at the excluded word.
    ''' </summary>
    <Fact>
    Public Sub ExcludedWordAndPickedAbbreviationShapeTheNextExtraction()
        Dim strDict = Path.Combine(OutDir, "dict", "user_dict.txt")
        Dim strOrg = File.ReadAllText(strDict)
        Try
            Using s As New AddInSession(DOC)
                ' An excluded word (the dialog's excluded-word group is disabled in its design: set as the keyword
                ' table's 除外登録 sets one).
                Dim ciw As New ClaimWordsInfo(True)
                ciw.AddExceptWord("LED", CLAIM_EXCEPT_TYPE.ExceptWord, True)
                ciw.SaveClaimWordsInfo()

                Dim dlg = OpenRules(s)
                Assert.Contains("True|LED", ChecksTests.Rows(s, dlg.dgvExcept, 0, 1))
                KeywordTableTests.ClickLater(s, dlg.cmdSampleE_Word)
                Dim dlgE = s.WaitForm(Of dlgSelectE_WordsCW)()
                Assert.Equal({"False|PCB"}, ChecksTests.Rows(s, dlgE.dgvWords, 0, 1))
                s.OnUI(Sub()
                           dlgE.dgvWords(0, 0).Value = True
                           dlgE.cmdOK.PerformClick()
                       End Sub)
                Assert.True(WaitUntil(Function() ChecksTests.Rows(s, dlg.dgvAccept, 0).Contains("PCB")))
                Dim aintPid = Process.GetProcessesByName("server").Select(Function(p) p.Id).ToArray()
                CloseRules(s, dlg, dlg.cmdOK)
                ciw = New ClaimWordsInfo(True)
                Assert.Equal({"PCB"}, Words(ciw.Item(True)))
                Assert.Contains("LED", Words(ciw.dtExcept))
                ' The engine restarts with the new dictionary.
                Assert.True(WaitUntil(Function() Not Process.GetProcessesByName("server").Any(Function(p) aintPid.Contains(p.Id))))
                AddInSession.WaitEngine(True)

                s.Click("cmdStartR")
                Dim ctr = ChecksTests.Pane(s)
                Dim lst = ChecksTests.Rows(s, ctr.dgvWord, ctr.COL_SIGN.Index, ctr.COL_NAME.Index)
                Assert.Contains("1|PCB板", lst)
                Assert.Contains("2|灯", lst)
                Assert.DoesNotContain("2|LED灯", lst)
            End Using
        Finally
            File.WriteAllText(strDict, strOrg)
        End Try
    End Sub

    ''' <summary>
    ''' The unit picker offers the text's units with a sample; the ticked one is saved, listed when the dialog opens
    ''' again and no longer offered; the next word extraction counts the values in that unit.
    ''' </summary>
    <Fact>
    Public Sub PickedUnitIsSavedNotOfferedAgainAndItsValuesCounted()
        Using s As New AddInSession(DOC)
            Dim dlg = OpenRules(s)
            KeywordTableTests.ClickLater(s, dlg.cmdSampleUnit)
            Dim dlgU = s.WaitForm(Of dlgSelectUnitsCW)()
            Assert.Equal({"False|cm|3cm以下", "False|mm|5mm左右"}, ChecksTests.Rows(s, dlgU.dgvUnits, 0, 1, 2))
            s.OnUI(Sub()
                       dlgU.dgvUnits(0, 0).Value = True
                       dlgU.cmdOK.PerformClick()
                   End Sub)
            Assert.True(WaitUntil(Function() ChecksTests.Rows(s, dlg.dgvUnit, 0).Contains("cm")))
            CloseRules(s, dlg, dlg.cmdOK)
            Assert.Equal({"cm"}, Words(New ClaimWordsInfo(True).dtUnit))

            dlg = OpenRules(s)
            Assert.Equal({"cm"}, ChecksTests.Rows(s, dlg.dgvUnit, 0))
            KeywordTableTests.ClickLater(s, dlg.cmdSampleUnit)
            dlgU = s.WaitForm(Of dlgSelectUnitsCW)(Function(f) Not f.IsDisposed AndAlso f.Visible)
            Assert.Equal({"False|mm|5mm左右"}, ChecksTests.Rows(s, dlgU.dgvUnits, 0, 1, 2))
            s.OnUI(Sub() dlgU.cmdCancel.PerformClick())
            CloseRules(s, dlg, dlg.cmdCancel)

            Dim twl = s.OnUI(Function() clsPatStory_DocCommon_CW.GetTextWordList("LED灯2的直径3cm以下，外壳厚度2cm。", True))
            Assert.Equal({"3cm", "2cm"}, twl.NumUnitList)
        End Using
    End Sub

    ''' <summary>
    ''' A saved words file the program cannot read (no version table) is reported when the rules dialog is asked for,
    ''' and the user's file is left as it was.
    ''' </summary>
    <Fact>
    Public Sub UnreadableSavedWordsAreReportedAndKept()
        Dim strFile = Path.Combine(clsUtil_CW.GetAppUserPath("PatStoryCW"), XML_CLAIM_WORDS_INFO)
        Const XML As String = "<CLAIM_WORDS_INFO><EXCEPT_WORDS><USE>True</USE><WORD>LED</WORD></EXCEPT_WORDS></CLAIM_WORDS_INFO>"
        File.WriteAllText(strFile, XML)
        Using s As New AddInSession(DOC)
            s.ClickAsync("cmdConfigSampleWord")
            KeywordTableTests.Answer(s, clsPatStory_Msg_CW.TITLE_E9999, DialogResult.OK)
        End Using
        Assert.Equal(XML, File.ReadAllText(strFile))
    End Sub

End Class

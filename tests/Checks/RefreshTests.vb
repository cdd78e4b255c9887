Imports PatStoryCW

''' <summary>The keyword table refreshed in add mode adds only the rows it lacks.</summary>
Public Class RefreshTests

    ''' <summary>
    ''' OK on the term-extraction rules dialog (cmdConfigSampleWord) refreshes the open table in add mode: a name
    ''' new in the text (手柄) is added and no row stands twice.
    ''' </summary>
    <Fact>
    Public Sub RulesSavedRefreshAddsNewNamesOnlyOnce()
        Using s As New AddInSession("权利要求书" & vbLf & "1. 一种杯子，包括杯体1和杯盖2，所述杯盖2设置在所述杯体1的上端。" & vbLf &
                                    "具体实施方式" & vbLf & "如图1所示，杯子包括杯体1和杯盖2，灰尘不会落入杯体1。" & vbLf)
            s.Click("cmdStartR")
            Dim ctr = ChecksTests.Pane(s)
            s.OnUI(Sub()
                       Dim i = s.Document.Content.Text.IndexOf("灰尘")
                       s.Document.Range(i, i).InsertBefore("杯体1上有手柄，")
                   End Sub)
            s.ClickAsync("cmdConfigSampleWord")
            Dim dlg = s.WaitForm(Of dlgSearchWordsInfoCW)()
            KeywordTableTests.ClickLater(s, dlg.cmdOK)
            Dim lst As List(Of String) = Nothing
            WaitUntil(Function()
                          lst = ChecksTests.Rows(s, ctr.dgvWord, ctr.COL_SIGN.Index, ctr.COL_NAME.Index)
                          Return lst.Count > 4
                      End Function)
            Assert.Equal({"1|杯体", "2|杯盖", "|手柄", "|杯子", "|灰尘"}, lst.OrderBy(Function(x) x, StringComparer.Ordinal))
        End Using
    End Sub

    ''' <summary>
    ''' The pane's refresh (cmdRefresh) on a document left with no claim and no embodiment text finds nothing and
    ''' empties the table, whose rows from before no longer stand in the text.
    ''' </summary>
    <Fact>
    Public Sub RefreshFindingNothingEmptiesTable()
        Using s As New AddInSession("权利要求书" & vbLf & "1. 一种杯子，包括杯体1和杯盖2，所述杯盖2设置在所述杯体1的上端。" & vbLf &
                                    "具体实施方式" & vbLf & "如图1所示，杯子包括杯体1和杯盖2。" & vbLf)
            s.Click("cmdStartR")
            Dim ctr = ChecksTests.Pane(s)
            Assert.NotEmpty(ChecksTests.Rows(s, ctr.dgvWord, ctr.COL_SIGN.Index, ctr.COL_NAME.Index))
            s.OnUI(Sub()
                       Dim t = s.Document.Content.Text
                       Dim i = t.IndexOf("具体实施方式")
                       s.Document.Range(i + 6, t.Length - 1).Delete()
                       s.Document.Range(6, i).Delete()
                       s.Document.Range(0, 0).Select()
                       ctr.cmdRefresh.PerformClick()
                   End Sub)
            Assert.Equal("权利要求书" & vbCr & "具体实施方式" & vbCr, s.Text)
            Assert.Empty(ChecksTests.Rows(s, ctr.dgvWord, ctr.COL_SIGN.Index, ctr.COL_NAME.Index))
        End Using
    End Sub

End Class

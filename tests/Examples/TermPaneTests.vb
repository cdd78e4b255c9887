Imports System.Windows.Forms
Imports PatStoryCW
Imports E = Tests.ExampleTests

''' <summary>The other two tabs of the pane 上位用语例句 (ctrSearchTerm_CW): set phrases and upper/lower terms.</summary>
Public Class TermPaneTests

    ' 定型例文: a phrase is added (dlgModExampleW_CW), found, set as a paragraph at the end of the first target item
    ' (技术领域; its lines indented), edited in place (a user's row keeps no history) and deleted.
    <Fact>
    Public Sub SetPhrases_AddFindSetEditDelete()
        E.NewExampleDB()
        Dim strLive = "SELECT EX_TITLE, EX_SENTENCE FROM T_EXAMPLE WHERE DELETE_FLG = '0'"
        Using s As New AddInSession(E.SAMPLE)
            s.Click("cmdSearchTermEtc")
            Dim pane = E.Find(Of ctrSearchTerm_CW)(s)
            s.OnUI(Sub() pane.tabSearch.SelectedTab = pane.tpgExample)

            E.Press(s, pane.cmdAdd_Example)
            Dim dlg = s.WaitForm(Of dlgModExampleW_CW)()
            s.OnUI(Sub()
                       dlg.txtMethod.Text = "连接"
                       dlg.txtExample.Text = "所述阀芯与阀杆固定连接。" & vbCrLf & "  所述阀体设有进口。"
                   End Sub)
            E.Press(s, dlg.cmdOK)
            E.Answer(s, "完成")
            s.OnUI(Sub() dlg.cmdCancel.PerformClick())
            Assert.Equal({"连接|所述阀芯与阀杆固定连接。" & vbCrLf & "  所述阀体设有进口。"}, E.SelectRows(s, strLive))

            s.OnUI(Sub()
                       pane.txtSearchKey1_Example.Text = "连接"
                       pane.cmdSearch_Example.PerformClick()
                   End Sub)
            s.OnUI(Sub() pane.dgvExample.CurrentCell = pane.dgvExample.Rows(0).Cells(pane.COL_EXAMPLE.Index))
            E.Press(s, pane.cmdSet)
            E.WaitUntil(s, Function() s.Document.Content.Text.Contains("所述阀体设有进口"))
            Assert.Contains("一种杯子。" & vbCr & "　所述阀芯与阀杆固定连接。 　所述阀体设有进口。" & vbCr & "背景技术", s.Text)

            E.Press(s, pane.cmdEdit_Example)
            dlg = s.WaitForm(Of dlgModExampleW_CW)(Function(f) f.txtMethod.Text = "连接")
            s.OnUI(Sub() dlg.txtExample.Text = "所述阀芯与阀杆一体成型。")
            E.Press(s, dlg.cmdOK)
            E.Answer(s, "确认")
            E.Answer(s, "完成")
            E.WaitUntil(s, Function() dlg.IsDisposed)
            Assert.Equal({"1|连接|所述阀芯与阀杆一体成型。|0"}, E.SelectRows(s, "SELECT USER_DIV, EX_TITLE, EX_SENTENCE, DELETE_FLG FROM T_EXAMPLE"))

            s.OnUI(Sub() pane.cmdSearch_Example.PerformClick())
            E.Press(s, pane.cmdDel_Example)
            E.Answer(s, "确认")
            E.Answer(s, "完成")
            Assert.Empty(E.SelectRows(s, strLive))
            Assert.Equal(0, s.OnUI(Function() pane.dgvExample.Rows.Count))
        End Using
    End Sub

    ' 定型例文 rule: when the database refuses the new phrase (its table is gone), nothing is saved and the typed category
    ' and phrase stay in the dialog (they were cleared as if saved).
    <Fact>
    Public Sub SetPhrases_FailedAddKeepsTypedText()
        E.NewExampleDB()
        Using s As New AddInSession(E.SAMPLE)
            s.Click("cmdSearchTermEtc")
            Dim pane = E.Find(Of ctrSearchTerm_CW)(s)
            s.OnUI(Sub() pane.tabSearch.SelectedTab = pane.tpgExample)
            E.Press(s, pane.cmdAdd_Example)
            Dim dlg = s.WaitForm(Of dlgModExampleW_CW)()
            Dim pi As New AddInDB_BL_CW.ParaInfo With {.Type = AddInDB_BL_CW.REQ_TYPE.ExecuteSQL}
            pi.AddExecuteSQL("DROP TABLE T_EXAMPLE", AddInDB_BL_CW.TransactSQLInfo.TRANSACT_SQL_TYPE.Execute)
            Assert.NotNull(s.OnUI(Function() clsPatStoryCW_DB.GetDBResult(pi, s.Host)))
            Dim blnDone = False
            s.OnUI(Sub()
                       dlg.txtMethod.Text = "连接"
                       dlg.txtExample.Text = "所述阀芯与阀杆固定连接。"
                       AddHandler dlg.cmdOK.Click, Sub() blnDone = True
                   End Sub)
            E.Press(s, dlg.cmdOK)
            E.WaitUntil(s, Function() blnDone)
            Assert.Equal("连接|所述阀芯与阀杆固定连接。", s.OnUI(Function() dlg.txtMethod.Text & "|" & dlg.txtExample.Text))
            s.OnUI(Sub() dlg.cmdCancel.PerformClick())
        End Using
    End Sub

    ' 上位／下位: pairs are added per upper term (dlgModSuperLowW); the search lists each lower term also under the
    ' upper term of its upper term; editing rewrites the upper term's pairs; deleting a listed row removes its own link.
    <Fact>
    Public Sub UpperLowerTerms_AddFindEditDelete()
        E.NewExampleDB()
        Dim strLive = "SELECT WORD_SUPER, WORD_LOW, WORD_NOTE FROM T_SUPER_LOW WHERE DELETE_FLG = '0' ORDER BY WORD_SUPER, WORD_LOW"
        Using s As New AddInSession(E.SAMPLE)
            s.Click("cmdSearchTermEtc")
            Dim pane = E.Find(Of ctrSearchTerm_CW)(s)
            s.OnUI(Sub() pane.tabSearch.SelectedTab = pane.tpgSuperLow)
            Dim grid = Function() s.OnUI(Function() pane.dgvSuperLow.Rows.Cast(Of DataGridViewRow).
                                             Select(Function(r) r.Cells(pane.COL_SUPER_DISP.Index).Value & "|" & r.Cells(pane.COL_LOW_DISP.Index).Value).ToList())

            E.Press(s, pane.cmdAdd_SuperLow)
            Dim dlg = s.WaitForm(Of dlgModSuperLowW)()
            For Each pair In {({"泵", "离心泵", "叶轮式"}), ({"泵", "轴流泵", ""}), ({"离心泵", "单级离心泵", ""})}
                s.OnUI(Sub()
                           dlg.txtSuper.Text = pair(0)
                           dlg.dgvLow.Rows.Add(pair(1), pair(2))
                       End Sub)
                E.Press(s, dlg.cmdOK)
                E.Answer(s, "完成")
                E.WaitUntil(s, Function() dlg.txtSuper.Text = "")
            Next
            s.OnUI(Sub() dlg.cmdCancel.PerformClick())
            Assert.Equal({"泵|离心泵|叶轮式", "泵|轴流泵|", "离心泵|单级离心泵|"}, E.SelectRows(s, strLive))

            s.OnUI(Sub()
                       pane.txtSearchKey1_SuperLow.Text = "泵"
                       pane.cmdSearch_SuperLow.PerformClick()
                   End Sub)
            Assert.Equal({"泵|单级离心泵", "泵|离心泵", "泵|轴流泵", "离心泵|单级离心泵"}, grid())

            ' Row 1 (泵 → 离心泵): the dialog holds 泵's pairs; 轴流泵 is renamed.
            s.OnUI(Sub()
                       pane.dgvSuperLow.ClearSelection()
                       pane.dgvSuperLow.Rows(1).Cells(pane.COL_SUPER_DISP.Index).Selected = True
                   End Sub)
            E.Press(s, pane.cmdEdit_SuperLow)
            dlg = s.WaitForm(Of dlgModSuperLowW)(Function(f) f.txtSuper.Text = "泵")
            s.OnUI(Sub() dlg.dgvLow.Rows(1).Cells(dlg.COL_LOW.Index).Value = "混流泵")
            E.Press(s, dlg.cmdOK)
            E.Answer(s, "确认")
            E.Answer(s, "完成")
            E.WaitUntil(s, Function() dlg.IsDisposed)
            Assert.Equal({"泵|混流泵|", "泵|离心泵|叶轮式", "离心泵|单级离心泵|"}, E.SelectRows(s, strLive))

            ' Row 0 shows 单级离心泵 under 泵; deleting it removes its link from 离心泵.
            s.OnUI(Sub() pane.cmdSearch_SuperLow.PerformClick())
            E.Press(s, pane.cmdDel_SuperLow)
            E.Answer(s, "确认")
            E.Answer(s, "完成")
            Assert.Equal({"泵|混流泵|", "泵|离心泵|叶轮式"}, E.SelectRows(s, strLive))
            s.OnUI(Sub() pane.cmdSearch_SuperLow.PerformClick())
            Assert.Equal({"泵|混流泵", "泵|离心泵"}, grid())
        End Using
    End Sub

    ' 上位／下位: 更新 in dlgModSuperLowW while the database is in use by another user (a fresh lock file of another
    ' name): the exe reports it, and the dialog stays open with the edit; once the database is free, 更新 saves it.
    <Fact>
    Public Sub UpperLowerTerms_EditWhileDBInUseKeepsDialog()
        Dim strDB = E.NewExampleDB()
        Dim strLive = "SELECT WORD_SUPER, WORD_LOW FROM T_SUPER_LOW WHERE DELETE_FLG = '0' ORDER BY WORD_LOW"
        Using s As New AddInSession(E.SAMPLE)
            s.Click("cmdSearchTermEtc")
            Dim pane = E.Find(Of ctrSearchTerm_CW)(s)
            s.OnUI(Sub() pane.tabSearch.SelectedTab = pane.tpgSuperLow)
            E.Press(s, pane.cmdAdd_SuperLow)
            Dim dlg = s.WaitForm(Of dlgModSuperLowW)()
            s.OnUI(Sub()
                       dlg.txtSuper.Text = "泵"
                       dlg.dgvLow.Rows.Add("轴流泵", "")
                   End Sub)
            E.Press(s, dlg.cmdOK)
            E.Answer(s, "完成")
            E.WaitUntil(s, Function() dlg.txtSuper.Text = "")
            s.OnUI(Sub() dlg.cmdCancel.PerformClick())

            s.OnUI(Sub()
                       pane.txtSearchKey1_SuperLow.Text = "泵"
                       pane.cmdSearch_SuperLow.PerformClick()
                       pane.dgvSuperLow.ClearSelection()
                       pane.dgvSuperLow.Rows(0).Cells(pane.COL_SUPER_DISP.Index).Selected = True
                   End Sub)
            E.Press(s, pane.cmdEdit_SuperLow)
            dlg = s.WaitForm(Of dlgModSuperLowW)(Function(f) f.txtSuper.Text = "泵")
            s.OnUI(Sub() dlg.dgvLow.Rows(0).Cells(dlg.COL_LOW.Index).Value = "混流泵")
            File.WriteAllText(strDB & ".loc", "other@OTHER-PC")
            E.Press(s, dlg.cmdOK)
            E.Answer(s, "确认")
            E.XAnswer("使用中的文件")
            E.WaitUntil(s, Function() Not Application.OpenForms.OfType(Of dlgDBExecute_CW)().Any())
            Assert.False(s.OnUI(Function() dlg.IsDisposed))
            Assert.Equal("混流泵", s.OnUI(Function() CStr(dlg.dgvLow.Rows(0).Cells(dlg.COL_LOW.Index).Value)))

            File.Delete(strDB & ".loc")
            E.Press(s, dlg.cmdOK)
            E.Answer(s, "确认")
            E.Answer(s, "完成")
            E.WaitUntil(s, Function() dlg.IsDisposed)
            Assert.Equal({"泵|混流泵"}, E.SelectRows(s, strLive))
        End Using
    End Sub

End Class

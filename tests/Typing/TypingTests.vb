Imports System.Diagnostics
Imports System.Windows.Forms
Imports PatStoryCW

''' <summary>
''' Typing assistance and shortcut keys (real X key events into the host's document window, through InterceptKeys'
''' message filter), term-extraction rules (the engine's user dictionary), starting/stopping the phrase engine.
''' </summary>
Public Class TypingTests

    Private Const DOC As String = "权利要求书" & vbLf & "1. 一种杯子，包括杯体1和杯盖2。" & vbLf &
        "具体实施方式" & vbLf & "如图1所示，杯子包括杯体1和杯盖2，杯盖2设置在杯体1的上端。" & vbLf

    ''' <summary>Keys and focus through xdotool on the test's X display (Xvfb has no window manager: focus is set).</summary>
    Private Shared Sub Xdo(ParamArray args() As String)
        Using p = Process.Start(New ProcessStartInfo("xdotool", String.Join(" ", args)) With {.UseShellExecute = False})
            p.WaitForExit()
        End Using
    End Sub

    ''' <summary>Waits for Mono's message box (MessageBox+MessageBoxForm) with that caption, closes it, returns its text.</summary>
    Private Shared Function CloseMessage(s As AddInSession, strCaption As String) As String
        Dim frm = s.WaitForm(Of Form)(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Text = strCaption)
        Return s.OnUI(Function()
                          Dim str = CStr(frm.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frm))
                          frm.Close()
                          Return str
                      End Function)
    End Function

    Private Shared Function OpenForms(s As AddInSession) As String
        Return s.OnUI(Function() String.Join(" | ", Application.OpenForms.OfType(Of Form)().Select(Function(f) f.Text & ":" & CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(f)))))
    End Function

    Private Shared Function EngineAnswer(strText As String) As String
        Dim strRes As String = ""
        WaitUntil(Function()
                      strRes = clsAILink.PostText(strText)
                      Return strRes.IndexOf(clsAILink.ERR_AI) <> 0
                  End Function)
        Return strRes
    End Function

    <Fact>
    Public Sub ShortcutKeyOpensTheKeywordTableAndTypingASignThenSpaceInsertsItsName()
        Using s As New AddInSession(DOC)
            ' Behind the licence gate (the stand-in refuses): the key functions and the typing assistance check this flag.
            s.OnUI(Sub() Globals.ThisAddIn_CW.AllowUse_App = True)
            Dim rtb = s.OnUI(Function() s.Host.Controls.OfType(Of RichTextBox)().First())
            Dim focusDoc = Sub()
                               s.OnUI(Sub()
                                          rtb.Focus()
                                          rtb.Select(rtb.Text.IndexOf("上端。") + 3, 0)
                                      End Sub)
                               Xdo("windowfocus", "--sync", s.OnUI(Function() rtb.Handle).ToString())
                           End Sub
            focusDoc()
            ' Ctrl+Alt+R: StartR (提取输入) in PSW_SKInfo.tmp
            Xdo("key", "ctrl+alt+r")
            Dim ctr As ctrRefWords_CW = Nothing
            Assert.True(WaitUntil(Function()
                                      ctr = s.OnUI(Function() Globals.ThisAddIn_CW.GetRefWordsCtrl(Nothing, False))
                                      Return ctr IsNot Nothing
                                  End Function), OpenForms(s))
            s.Settle()
            ' The keyword table's pairs (sign, name) as it lists them; insert names at the space.
            s.OnUI(Sub()
                       Dim lst = DirectCast(GetType(ctrRefWords_CW).GetField("m_lstSignNamePair", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(ctr), List(Of KeyValuePair(Of String, String)))
                       lst.Clear()
                       lst.Add(New KeyValuePair(Of String, String)("1", "杯体"))
                       lst.Add(New KeyValuePair(Of String, String)("2", "杯盖"))
                       ctr.chkUseInsertWord.Checked = True
                       ctr.chkInsSignName.Checked = True
                       ctr.rdoInsEnter.Checked = True
                   End Sub)
            focusDoc()
            Xdo("type", "--delay", "150", "'1 '")
            ' The candidate list (frmContext_CW) offers the name with its sign; Return takes it.
            Dim frmList = s.WaitForm(Of frmContext_CW)(intSeconds:=20)
            Assert.Equal({"杯体1"}, s.OnUI(Function() frmList.cmn.Items.Cast(Of ToolStripItem)().Select(Function(i) i.Text).ToArray()))
            Xdo("key", "Return")
            Assert.True(WaitUntil(Function() s.Text.Contains("上端。杯体1" & vbCr), 10), s.Text & OpenForms(s))
        End Using
    End Sub

    <Fact>
    Public Sub RibbonStopsAndStartsThePhraseEngine()
        Using s As New AddInSession(DOC)
            s.ClickAsync("cmdAIEnd")
            Assert.Contains("AI has ended.", CloseMessage(s, "通知"))
            Assert.True(WaitUntil(Function() Process.GetProcessesByName("server").Length = 0, 10))
            Assert.StartsWith(clsAILink.ERR_AI, clsAILink.PostText("杯子包括杯体。"))

            s.ClickAsync("cmdSetAITest")
            Assert.Equal("Start the AI.", CloseMessage(s, "通知"))
            Assert.Contains("杯体", EngineAnswer("杯子包括杯体。"))
        End Using
    End Sub

    <Fact>
    Public Sub TermRulesRewriteTheUserDictionaryAndRestartTheEngine()
        Dim strDict = Path.Combine(OutDir, "dict", "user_dict.txt")
        Dim strOrg = File.ReadAllText(strDict)
        Try
            Using s As New AddInSession(DOC)
                Assert.DoesNotContain("旋转驱动", EngineAnswer("电机的旋转驱动。"))
                Dim aintPid = Process.GetProcessesByName("server").Select(Function(p) p.Id).ToArray()

                s.ClickAsync("cmdConfigSampleWord")
                Dim dlg = s.WaitForm(Of dlgSearchWordsInfoCW)()
                s.Host.BeginInvoke(New Action(Sub() dlg.cmdAddAcceptWord.PerformClick()))
                Dim dlgW = s.WaitForm(Of dlgWordsCW)()
                s.OnUI(Sub()
                           dlgW.txtWords.Text = "旋转驱动"
                           dlgW.cmdOK.PerformClick()
                       End Sub)
                ' The word goes into the list once the word dialog's modal loop has ended.
                WaitUntil(Function() s.OnUI(Function() dlg.dgvAccept.Rows.Cast(Of DataGridViewRow).Any(Function(r) r.Cells.Cast(Of DataGridViewCell).Any(Function(c) "" & c.Value = "旋转驱动"))))
                s.Host.BeginInvoke(New Action(Sub() dlg.cmdOK.PerformClick()))
                Assert.True(WaitUntil(Function() s.OnUI(Function() Not dlg.Visible)))

                ' The dictionary is written and the engine restarted once the dialog's modal loop has ended.
                WaitUntil(Function() File.ReadAllLines(strDict).Length > 1)
                Assert.Equal({clsAILink.ACCEPT1, "旋转驱动"}, File.ReadAllLines(strDict))
                Assert.True(WaitUntil(Function() Not Process.GetProcessesByName("server").Any(Function(p) aintPid.Contains(p.Id))))
                Assert.Contains("旋转驱动", EngineAnswer("电机的旋转驱动。"))
            End Using
        Finally
            File.WriteAllText(strDict, strOrg)
        End Try
    End Sub

End Class

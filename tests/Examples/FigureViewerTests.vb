Imports System.Data
Imports System.Drawing
Imports System.Windows.Forms

''' <summary>The example search's figures: an imported example's figure shown from the search pane (dlgSpecImageDataCW), turned, and handed to Paint.</summary>
Public Class FigureViewerTests

    ' A specification whose 图1 (a red PNG) the import stored in <DB>.images → found in the pane → right-click 图1显示 → the
    ' figure, turned right; its 显示明细 selects the citing sentence in dlgSpecDataCW, whose 图1 link opens the figure again; 用画图打开
    ' saves it and starts MsPaint.exe with the saved file.
    <Fact>
    Public Sub Figures_ShowAndOpenInPaint()
        ExampleTests.NewExampleDB()
        Dim strDir = NewTempDir()
        Using bmp As New Bitmap(6, 4)
            Using g = Graphics.FromImage(bmp)
                g.Clear(Color.Red)
            End Using
            bmp.Save(Path.Combine(strDir, "fig1.png"), Imaging.ImageFormat.Png)
        End Using
        File.WriteAllText(Path.Combine(strDir, "valve.html"), "<html><head><meta charset=""utf-8""></head><body>" &
            String.Concat({"权利要求书", "1. 一种阀，包括阀芯。", "说明书", "阀门", "附图说明", "图1是阀门的剖视图。", "具体实施方式", "阀芯设置在阀体内。",
                           "说明书附图", "<img src=""fig1.png"">", "图1"}.Select(Function(t) "<p>" & t & "</p>")) & "</body></html>")
        Dim strSave = Path.Combine(strDir, "saved.png")

        Using s As New AddInSession(ExampleTests.SAMPLE)
            ExampleTests.ImportExamples(s, "1", Path.Combine(strDir, "valve.html"))

            s.OnUI(Sub() PatStoryCW.modPatStoryCW.m_htParaUser("REJECT_IMPORT_DOC_TEXT_WARN") = "1")
            s.Click("cmdSearchSpecData")
            Dim pane = s.OnUI(Function() ExampleTests.All(s.Host).OfType(Of PatStoryCW.ctrSearchSpecData_CW)().Single())
            Dim mnu = s.OnUI(Function()
                                 pane.cboSearchKey.Text = "剖视图"
                                 pane.cmdSearch.PerformClick()
                                 GetType(DataGridView).GetMethod("OnCellMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
                                     .Invoke(pane.dgvParagraph, {New DataGridViewCellMouseEventArgs(5, 0, 1, 1, New MouseEventArgs(MouseButtons.Right, 1, 1, 1, 0))})
                                 Return pane.cmn.Items.Cast(Of ToolStripItem).First()
                             End Function)
            Assert.Equal("图1显示", mnu.Text)
            s.OnUI(Sub() mnu.PerformClick())

            ' The viewer shows the stored figure under its number and source file.
            Dim dlg = s.WaitForm(Of PatStoryCW.dlgSpecImageDataCW)()
            ExampleTests.WaitUntil(s, Function() dlg.flp.Controls.OfType(Of PatStoryCW.ctrRefImagesCW).Any())
            Dim fig = s.OnUI(Function() dlg.flp.Controls.OfType(Of PatStoryCW.ctrRefImagesCW).Single())
            Assert.Equal("图1 valve.html " & Color.Red.ToArgb(),
                         s.OnUI(Function() fig.lblFigNo.Text & " " & fig.lblMsg.Text & " " & CType(fig.picImage.Image, Bitmap).GetPixel(2, 2).ToArgb()))
            ' 向右旋转 turns the 6x4 figure upright.
            s.OnUI(Sub() fig.cmiRotRight.PerformClick())
            Assert.Equal(New Size(4, 6), s.OnUI(Function() fig.picImage.Image.Size))

            ' 显示明细: the document at the sentence citing 图1; its 图1 link brings the (closed) figure viewer back.
            s.OnUI(Sub() fig.cmiShowSpecData.PerformClick())
            Dim spec = s.WaitForm(Of PatStoryCW.dlgSpecDataCW)()
            Dim edt = s.OnUI(Function() spec.Controls.Find("edt", True).OfType(Of PatStoryCW.WBEditor_CW).Single())
            ExampleTests.WaitUntil(s, Function() edt.GetSelectedText() <> "")
            Assert.Equal("图1是阀门的剖视图。", s.OnUI(Function() edt.GetSelectedText()))
            s.OnUI(Sub()
                       dlg.cmdClose.PerformClick()
                       Dim anc As Object = edt.EditorBrowser.Document.GetElementsByTagName("a")(0)
                       anc.GetType().GetMethod("RaiseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(anc, Nothing)
                   End Sub)
            Dim dlg2 = s.WaitForm(Of PatStoryCW.dlgSpecImageDataCW)(Function(f) f IsNot dlg)
            ExampleTests.WaitUntil(s, Function() dlg2.flp.Controls.OfType(Of PatStoryCW.ctrRefImagesCW).Any(Function(c) c.lblFigNo.Text = "图1"))

            ' 用画图打开: saved where the Save dialog says, then MsPaint.exe runs with that file.
            fig = s.OnUI(Function() dlg2.flp.Controls.OfType(Of PatStoryCW.ctrRefImagesCW).Single())
            s.Host.BeginInvoke(New Action(Sub() fig.cmiExecPaint_Figure.PerformClick()))
            KeywordTableTests.ChooseFile(s, strSave)
            Dim strPid = ""
            ExampleTests.WaitUntil(s, Function()
                                          strPid = ExampleTests.Run("pgrep", "-f ""MsPaint.exe " & strSave & """").Trim()
                                          Return strPid <> ""
                                      End Function)
            Process.GetProcessById(CInt(strPid)).Kill()
            Using b As New Bitmap(strSave)
                Assert.Equal(Imaging.ImageFormat.Png.Guid, b.RawFormat.Guid)
                Assert.Equal(Color.Red.ToArgb(), b.GetPixel(2, 2).ToArgb())
            End Using
        End Using
    End Sub

End Class

Imports System.Windows.Forms
Imports Microsoft.Office.Tools
Imports Microsoft.VisualStudio.Tools.Applications.Runtime
Imports Word = Microsoft.Office.Interop.Word
Imports REQ = PatStoryCW.AddInDB_BL_CW.REQ_TYPE

''' <summary>
''' W22/W23: the example pane finds a sentence, its document opens in dlgSpecDataCW (a WebBrowser), and
''' "反应到本文" pastes it into the document through the hidden WebBrowser, the clipboard and PasteAndFormat.
''' </summary>
Public Class WebBrowserTests

    <Fact>
    Public Sub W22_ExampleShownInViewerAndPastedAtCaret()
        Dim strHome As String = NewTempDir()
        Dim strHomeOld As String = Environment.GetEnvironmentVariable("HOME")
        ' AddInDBMng_CW.exe (started by the add-in) finds the example database in this HOME's registry,
        ' under the add-in's series (the name of the program it runs in).
        Dim strDB As String = Path.Combine(strHome, "ExampleDB.dbf")
        File.Copy(Path.Combine(OutDir, "PatStory.tmp"), strDB)
        Dim strKey = Path.Combine(strHome, ".mono", "registry", "CurrentUser", "software", "tornetix",
                                  LCase(If(Reflection.Assembly.GetEntryAssembly(), GetType(PatStoryCW.rbnCW).Assembly).GetName().Name))
        Directory.CreateDirectory(strKey)
        File.WriteAllText(Path.Combine(strKey, "values.xml"), "<values><value name=""TermDB"" type=""string"">" & Security.SecurityElement.Escape(strDB) & "</value></values>")
        Environment.SetEnvironmentVariable("HOME", strHome)

        ' The add-in, loaded the way VSTO does, in a host window with a document.
        Dim app As New Word.Application
        Dim doc As Word.Document = app.Documents.Open(Path.Combine(OutDir, "..", "stubs", "Host", "sample.txt"))
        Dim win As Word.Window = doc.ActiveWindow
        Dim addIn As New PatStoryCW.ThisAddIn_CW(New Microsoft.Office.Tools.Word.ApplicationFactory(app), Nothing)
        Dim ep As IEntryPoint = addIn
        ep.Initialize(Nothing)
        ep.InitializeDataBindings()
        Dim rbn As PatStoryCW.rbnCW = AddInBase.CreateRibbons(addIn).Ribbons.OfType(Of PatStoryCW.rbnCW).First()
        ep.FinishInitialization()
        Using frm As New Form With {.Width = 800, .Height = 700}
            frm.Show()
            win.HostForm = frm
            Try
                Dim pi As New PatStoryCW.AddInDB_BL_CW.ParaInfo With {.Type = REQ.ExecuteSQL}
                pi.AddExecuteSQL("INSERT INTO T_SPEC_HEADER (HEADER_ID,SRC_FILE,DOC_NO,PATENT_NAME) VALUES (1,'a.docx','CN1','泵')", PatStoryCW.AddInDB_BL_CW.TransactSQLInfo.TRANSACT_SQL_TYPE.Execute)
                pi.AddExecuteSQL("INSERT INTO T_SPEC (HEADER_ID,ITEM_ID,PARAGRAPH_NO,SENTENCE_NO,EX_SENTENCE) VALUES (1,'CLAIM',1,1,'1. 一种泵，包括叶轮。')", PatStoryCW.AddInDB_BL_CW.TransactSQLInfo.TRANSACT_SQL_TYPE.Execute)
                pi.AddExecuteSQL("INSERT INTO T_SPEC (HEADER_ID,ITEM_ID,PARAGRAPH_NO,SENTENCE_NO,EX_SENTENCE) VALUES (1,'CLAIM',2,1,'2. 根据权利要求1所述的泵，所述叶轮如图1所示。')", PatStoryCW.AddInDB_BL_CW.TransactSQLInfo.TRANSACT_SQL_TYPE.Execute)
                Assert.NotNull(PatStoryCW.clsPatStoryCW_DB.GetDBResult(pi, frm))

                ' Search, then click the document number of the second sentence.
                Dim pane As New PatStoryCW.ctrSearchSpecData_CW(rbn, win) With {.Dock = DockStyle.Fill}
                frm.Controls.Add(pane)
                CType(pane.Controls.Find("cboSearchKey", True)(0), ComboBox).Text = "叶轮"
                CType(pane.Controls.Find("cmdSearch", True)(0), Button).PerformClick()
                Dim dgv = CType(pane.Controls.Find("dgvParagraph", True)(0), DataGridView)
                Dim row = dgv.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(5).Value).StartsWith("2."))
                GetType(DataGridView).GetMethod("OnCellContentClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
                    .Invoke(dgv, {New DataGridViewCellEventArgs(4, row.Index)})
                For i = 1 To 40
                    Application.DoEvents()
                    Threading.Thread.Sleep(25)
                Next

                ' The viewer shows the example: both sentences, the searched word highlighted, the target selected.
                Dim dlg = Application.OpenForms.OfType(Of PatStoryCW.dlgSpecDataCW).Single()
                Dim edt = dlg.Controls.Find("edt", True).OfType(Of PatStoryCW.WBEditor_CW).Single()
                Dim body = edt.EditorBrowser.Document.Body
                Assert.Equal("　1. 一种泵，包括叶轮。" & vbCrLf & " " & vbCrLf & "　2. 根据权利要求1所述的泵，所述叶轮如图1所示。", Replace(body.InnerText, ChrW(160), " "))
                Assert.Matches("<font [^>]*background-color[^>]*>叶轮</font>", body.InnerHtml)
                Assert.Equal("2. 根据权利要求1所述的泵，所述叶轮如图1所示。", edt.GetSelectedText())

                ' 反应到本文: the selected sentence goes in at the caret, after claim 2.
                CType(dlg.Controls.Find("chkRemoveSign", True)(0), CheckBox).Checked = False
                CType(dlg.Controls.Find("rdoSelect_Pos_Carret", True)(0), RadioButton).Checked = True
                Dim intPos As Integer = doc.Content.Text.IndexOf("把手（3）。") + 6
                win.Selection.SetRange(intPos, intPos)
                CType(dlg.Controls.Find("cmdSet", True)(0), Button).PerformClick()
                Assert.Contains("把手（3）。2. 根据权利要求1所述的泵，所述叶轮如图1所示。" & vbCr & "说明书", doc.Content.Text)
                dlg.Close()
            Finally
                Environment.SetEnvironmentVariable("HOME", strHomeOld)
            End Try
        End Using
    End Sub

End Class

Imports System.Threading
Imports System.Windows.Forms
Imports AddInDBMng_CW
Imports REQ = AddInDBMng_CW.AddInDB_BL_CW.REQ_TYPE

''' <summary>SetUpDB's and ThesaurusAction's dialogs: Main serves the request in this process on a UI thread, and the test answers the dialog.</summary>
Public Class AddInDBDialogTests

    ''' <summary>
    ''' Each test instance gets its own temporary folder, so its database copies, request.xml and
    ''' result.xml never meet another test's files.
    ''' </summary>
    Private ReadOnly m_strDir As String = NewTempDir()

    ''' <summary>
    ''' Copies the template database from the output folder under a new name and returns the copy's
    ''' path; File.Copy throws if the name already exists, so each name is used once per test.
    ''' </summary>
    Private Function NewDB(strName As String) As String
        Dim strDB = Path.Combine(m_strDir, strName)
        File.Copy(Path.Combine(OutDir, "PatStory.tmp"), strDB)
        Return strDB
    End Function

    ''' <summary>
    ''' Reads and writes the TermDB value under the current user's registry key for the series; the
    ''' ?. gives Nothing when the key is absent. These tests write the real CurrentUser registry.
    ''' </summary>
    Private Shared Property RegisteredDB As String
        Get
            Using key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SoftWare\TorneTix\PatStoryCW")
                Return CStr(key?.GetValue("TermDB"))
            End Using
        End Get
        Set(value As String)
            Using key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("SoftWare\TorneTix\PatStoryCW")
                key.SetValue("TermDB", value)
            End Using
        End Set
    End Property

    ' Serves the request through Main; answer (on the dialog's thread) fills in and closes the dialog of type T.
    Private Function Serve(Of T As Form)(typ As REQ, answer As Action(Of T), ParamArray kv() As String) As AddInDB_BL_CW.DBResult
        ' Parameters come as name/value pairs (kv(0) is a name, kv(1) its value, and so on), so an
        ' odd count would index past the end.
        Dim pi As New AddInDB_BL_CW.ParaInfo With {.Series = "PatStoryCW", .Type = typ, .ResultPath = Path.Combine(m_strDir, "result.xml")}
        For i = 0 To kv.Length - 1 Step 2
            pi.AddPara(kv(i), kv(i + 1))
        Next
        Return Serve(pi, answer)
    End Function

    Private Function Serve(Of T As Form)(pi As AddInDB_BL_CW.ParaInfo, answer As Action(Of T)) As AddInDB_BL_CW.DBResult
        Dim strReq = Path.Combine(m_strDir, "request.xml")
        pi.SaveXml(strReq)
        Dim intRet As Integer = -1
        ' Main is served in this process on its own STA thread, because WinForms dialogs need a
        ' single-threaded apartment; intRet stays -1 unless Main returns.
        Dim th As New Thread(Sub() intRet = modAddInDBMng_StartUpCW.Main(strReq))
        th.SetApartmentState(ApartmentState.STA)
        th.Start()
        ' With answer Nothing, no dialog is awaited and the request just runs to its end; T is
        ' then unused.
        If answer IsNot Nothing Then
            Dim frm As T = Nothing
            ' Polls every 200 ms for up to 60 s for a visible form of type T whose handle exists;
            ' Invoke needs that handle, so a form still being built is skipped.
            Dim dtEnd = Now.AddSeconds(60)
            Do While frm Is Nothing AndAlso Now < dtEnd
                Thread.Sleep(200)
                frm = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.IsHandleCreated AndAlso f.Visible)
            Loop
            Assert.NotNull(frm)
            ' The answer runs on the dialog's own thread through Invoke, since controls may only
            ' be touched there; Invoke blocks until the answer returns.
            frm.Invoke(Sub() answer(frm))
        End If
        ' The timeout on Join makes a dialog that never closes fail the test instead of hanging
        ' it.
        Assert.True(th.Join(60000), "Main did not return")
        Assert.Equal(0, intRet)
        Return New AddInDB_BL_CW.DBResult(pi.ResultPath)
    End Function

    <Fact>
    Public Sub SetUpDB_ChoosesADatabase()
        Dim strDB = NewDB("Chosen.dbf")
        Dim res = Serve(Of dlgTermDBInfo_CW)(REQ.SetUpDB, Sub(f)
                                                             f.txtFileName.Text = strDB
                                                             f.cmdOK.PerformClick()
                                                         End Sub)
        Assert.True(res.Available)
        Assert.Equal(strDB, res.DBPath)
        ' Choosing a database in the dialog also registers it, so the registry reads back the
        ' chosen path.
        Assert.Equal(strDB, RegisteredDB)
    End Sub

    ' _Edit links a word of the document to the edited word; _Copy takes the thesaurus of another database.
    <Fact>
    Public Sub ThesaurusEditAndCopy()
        RegisteredDB = NewDB("Old.dbf")
        Dim res = Serve(Of dlgSetThesaurus_CWn)(REQ.ThesaurusAction,
            Sub(f)
                ' Clearing first leaves exactly one selected row, the one whose first cell is 转子;
                ' Single throws if that word is listed zero times or twice.
                f.dgvRef.ClearSelection()
                f.dgvRef.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells(0).Value) = "转子").Selected = True
                f.cmdAddThesaurus.PerformClick()
                f.cmdOK.PerformClick()
            End Sub, "NEX_THS_MODE", "3", "NEX_KEYWORDS1", "叶轮", "NEX_KEYWORDS2", "转子 外壳")
        Assert.Equal("OK", res.Message)

        ' Old.dbf holds the thesaurus just edited; New.dbf becomes registered, so mode 5's dialog
        ' copies from Old.dbf into it.
        Dim strOld = RegisteredDB
        RegisteredDB = NewDB("New.dbf")
        res = Serve(Of dlgThesaurusDBCopy_CWn)(REQ.ThesaurusAction, Sub(f)
                                                                        f.txtFileName1.Text = strOld
                                                                        f.OK_Button.PerformClick()
                                                                    End Sub, "NEX_THS_MODE", "5", "NEX_KEYWORDS1", "", "NEX_KEYWORDS2", "")
        Assert.Equal("OK", res.Message)
        Serve(Of Form)(REQ.ThesaurusAction, Nothing, "NEX_THS_MODE", "0", "NEX_KEYWORDS1", "", "NEX_KEYWORDS2", "")
        ' The file is written under the Personal folder. 转子 arrived through the copy, while 外壳,
        ' though passed in, was never selected and so never linked.
        Dim strXml = File.ReadAllText(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "TorneTix", "PatStoryCW", "NEXThesaurus.xml"))
        Assert.Contains("转子", strXml)
        Assert.DoesNotContain("外壳", strXml)
    End Sub

    ' ImportDocData with no database registered: the notice (owned by the add-in's window, another program's) comes first, then the
    ' database dialog; the chosen database takes the import.
    <Fact>
    Public Sub ImportDocData_NoDatabaseRegistered_NoticeThenChosenDatabaseImports()
        ' With an empty registration ImportDocData has no database, which brings up the notice and
        ' then the database dialog.
        RegisteredDB = ""
        Dim strDB = NewDB("First.dbf")
        File.WriteAllLines(Path.Combine(m_strDir, "a.txt"), {"权利要求书", "1. 一种泵，包括叶轮。", "说明书", "水泵", "具体实施方式", "叶轮安装在壳体内。"})
        Dim pi As New AddInDB_BL_CW.ParaInfo With {.Series = "PatStoryCW", .Type = REQ.ImportDocData, .ResultPath = Path.Combine(m_strDir, "result.xml"), .OwnerHandle = New IntPtr(77777)}
        Dim dt As New DataTable
        dt.Columns.Add("ORG_FILE") : dt.Columns.Add("CONV_FILE")
        dt.Rows.Add(Path.Combine(m_strDir, "a.txt"), "")
        pi.AddTable(dt, "IMPORT_DOC")
        pi.AddPara("REQ_IMAGE", "0")
        ' Serve waits only for dlgTermDBInfo_CW, and the notice shows before it, so a separate
        ' thread finds the message box by its type name MessageBoxForm. Its loop has no timeout;
        ' IsBackground keeps it from holding the process open.
        Dim strNotice As String = Nothing
        Dim th As New Thread(Sub()
                                 Dim frm As Form = Nothing
                                 Do While frm Is Nothing
                                     Thread.Sleep(200)
                                     frm = Application.OpenForms.OfType(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Visible)
                                 Loop
                                 ' The title is read and the box closed on the box's own thread,
                                 ' which lets Main go on to the database dialog.
                                 frm.Invoke(Sub()
                                                strNotice = frm.Text
                                                frm.Close()
                                            End Sub)
                             End Sub) With {.IsBackground = True}
        th.Start()
        Dim res = Serve(Of dlgTermDBInfo_CW)(pi, Sub(f)
                                                     f.txtFileName.Text = strDB
                                                     f.cmdOK.PerformClick()
                                                 End Sub)
        Assert.Equal("数据库未注册", strNotice)
        Assert.True(res.Available, res.Message)
        Assert.Equal(strDB, res.DBPath)
    End Sub

End Class

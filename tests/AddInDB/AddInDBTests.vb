Imports System.IO.Compression
Imports System.Data
Imports AddInDBMng_CW
Imports REQ = AddInDBMng_CW.AddInDB_BL_CW.REQ_TYPE
Imports SQLT = AddInDBMng_CW.AddInDB_BL_CW.TransactSQLInfo.TRANSACT_SQL_TYPE

''' <summary>The database requests: AddInDBMng_CW.exe serves one request file through Main and writes its result file.</summary>
Public Class AddInDBTests

    ''' <summary>
    ''' Each test's HOME folder holds the database, the registry files the program reads, the
    ''' request and result files, and the user folders that MakeDBClone and the thesaurus write
    ''' into.
    ''' </summary>
    Private ReadOnly m_strHome As String = NewTempDir()
    Private ReadOnly m_strDB As String

    ' A database made from the template, registered for the series in the HOME's registry.
    Public Sub New()
        ' xUnit builds a new instance for each test, so every test starts from a fresh template
        ' copy that is already registered.
        m_strDB = Path.Combine(m_strHome, "ExampleDB.dbf")
        File.Copy(Path.Combine(OutDir, "PatStory.tmp"), m_strDB)
        RegisterDB(m_strDB)
    End Sub

    Private Sub RegisterDB(strDB As String)
        ' Mono keeps the CurrentUser registry as files under HOME/.mono/registry, with lower-case
        ' key folders and a values.xml per key. Writing that file registers the database for any
        ' process run with this HOME. The path is escaped so characters such as & stay valid XML.
        Dim strKey = Path.Combine(m_strHome, ".mono", "registry", "CurrentUser", "software", "tornetix", "patstorycw")
        Directory.CreateDirectory(strKey)
        File.WriteAllText(Path.Combine(strKey, "values.xml"), "<values><value name=""TermDB"" type=""string"">" & Security.SecurityElement.Escape(strDB) & "</value></values>")
    End Sub

    Private Function NewPara(typ As REQ, ParamArray kv() As String) As AddInDB_BL_CW.ParaInfo
        ' Parameters come as name/value pairs, as in the dialog tests; the result file always goes
        ' to HOME/result.xml.
        Dim pi As New AddInDB_BL_CW.ParaInfo With {.Series = "PatStoryCW", .Type = typ, .ResultPath = Path.Combine(m_strHome, "result.xml")}
        For i = 0 To kv.Length - 1 Step 2
            pi.AddPara(kv(i), kv(i + 1))
        Next
        Return pi
    End Function

    ' Runs the program with the request; returns the result (Nothing when no result file was written).
    Private Function Run(pi As AddInDB_BL_CW.ParaInfo, Optional intExpect As Integer = 0) As AddInDB_BL_CW.DBResult
        Dim strReq = Path.Combine(m_strHome, "request.xml")
        ' Deleting an earlier result first lets Run return Nothing for a request that wrote none,
        ' instead of reading a stale file.
        If File.Exists(pi.ResultPath) Then File.Delete(pi.ResultPath)
        pi.SaveXml(strReq)
        Dim strOut As String = ""
        ' The program runs as a separate mono process with HOME set to this folder, so it reads
        ' the registry files above; strOut carries its output into the failure message.
        Dim ret = RunMono(Path.Combine(OutDir, "AddInDBMng_CW.exe"), m_strHome, strOut, strReq)
        ' intExpect lets a test expect a failing exit code, as the rollback test does with 1.
        Assert.True(ret = intExpect, "exit " & ret & ": " & strOut)
        Return If(File.Exists(pi.ResultPath), New AddInDB_BL_CW.DBResult(pi.ResultPath), Nothing)
    End Function

    ''' <summary>
    ''' All statements go into one ExecuteSQL request, each as a plain Execute step.
    ''' </summary>
    Private Function Exec(ParamArray sqls() As String) As AddInDB_BL_CW.DBResult
        Dim pi = NewPara(REQ.ExecuteSQL)
        For Each s In sqls
            pi.AddExecuteSQL(s, SQLT.Execute)
        Next
        Return Run(pi)
    End Function

    Private Function SelectRows(strSQL As String) As DataTable
        ' The selected rows come back as the result's DATA table.
        Return Run(NewPara(REQ.SelectSQL, "SQL", strSQL)).GetTable("DATA")
    End Function

    <Fact>
    Public Sub AvailableDB_OpensTheRegisteredDatabase()
        Dim res = Run(NewPara(REQ.AvailableDB))
        Assert.True(res.Available)
        Assert.Equal(m_strDB, res.DBPath)
    End Sub

    ' A missing file is not a usable database (the check dlgTermDBInfo_CW makes before it accepts a path).
    <Fact>
    Public Sub MissingDatabase_IsNotAvailable()
        Assert.False(clsPatStory_DBCommon_CW.IsAvailableTermDataBase(Path.Combine(m_strHome, "none.dbf"), Nothing, True))
    End Sub

    <Fact>
    Public Sub SelectSQL_JetLikeEscapeAndTextCompare()
        ' A_1% holds a literal _ and %; AB1x has neither.
        Exec("INSERT INTO T_TERM (USER_DIV,TERM_WORD,DELETE_FLG) VALUES ('1','A_1%','0')",
             "INSERT INTO T_TERM (USER_DIV,TERM_WORD,DELETE_FLG) VALUES ('1','AB1x','0')")
        ' ConvSQLAddEscape_MDB escapes the searched text so its _ and % are meant literally; the
        ' second condition compares with a double-quoted, lower-case string. Both rows must come
        ' back, in ID order.
        Dim dt = SelectRows("SELECT TERM_WORD FROM T_TERM WHERE TERM_WORD LIKE '%" & clsUtil_CW.ConvSQLAddEscape_MDB("_1%") & "%' OR TERM_WORD = ""ab1x"" ORDER BY ID")
        Assert.Equal({"A_1%", "AB1x"}, dt.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToArray())
    End Sub

    <Fact>
    Public Sub SelectSQL_OverLimit_ReturnsMessageWithoutData()
        Dim pi = NewPara(REQ.ExecuteSQL)
        pi.AddExecuteSQL("INSERT INTO T_THESAURUS (TH_GROUP, TH_WORD) VALUES (1, 'w')", SQLT.Execute)
        ' One seed row, then ten self-copies, each doubling the table: 1, 2, 4, … 2^10 = 1024
        ' rows, which is over the 1000 limit.
        For i = 1 To 10
            pi.AddExecuteSQL("INSERT INTO T_THESAURUS (TH_GROUP, TH_WORD) SELECT TH_GROUP, TH_WORD FROM T_THESAURUS", SQLT.Execute)
        Next
        Run(pi)
        ' CHECK_LIMIT 1 makes an oversized select return Available False, a message naming 1000
        ' and no DATA table; without it, all 1024 rows come back.
        Dim res = Run(NewPara(REQ.SelectSQL, "SQL", "SELECT * FROM T_THESAURUS", "CHECK_LIMIT", "1"))
        Assert.False(res.Available)
        Assert.Contains("1000", res.Message)
        Assert.Null(res.GetTable("DATA"))
        Assert.Equal(1024, Run(NewPara(REQ.SelectSQL, "SQL", "SELECT * FROM T_THESAURUS")).GetTable("DATA").Rows.Count)
    End Sub

    ' The upsert sequence the add-in sends: update, count, update if found, insert if not.
    <Fact>
    Public Sub ExecuteSQL_ConditionalUpsert()
        ' The same request runs twice. The UPDATE with WHERE 1=0 changes nothing. The NoData COUNT
        ' decides which conditional step runs: on the first pass 'w' is absent and only the insert
        ' takes effect; on the second it exists and only the update does. Single proves no second
        ' row was inserted.
        For Each strMean In {"first", "second"}
            Dim pi = NewPara(REQ.ExecuteSQL)
            pi.AddExecuteSQL("UPDATE T_TERM SET DELETE_FLG = '0' WHERE 1=0", SQLT.Execute)
            pi.AddExecuteSQL("SELECT COUNT(*) AS CNT FROM T_TERM WHERE TERM_WORD = 'w'", SQLT.NoData)
            pi.AddExecuteSQL("UPDATE T_TERM SET TERM_MEAN = '" & strMean & "' WHERE TERM_WORD = 'w'", SQLT.ExecCondNot)
            pi.AddExecuteSQL("INSERT INTO T_TERM (USER_DIV,TERM_WORD,TERM_MEAN,DELETE_FLG) VALUES ('1','w','" & strMean & "','0')", SQLT.ExecCond)
            Assert.True(Run(pi).Available)
        Next
        Dim dt = SelectRows("SELECT TERM_MEAN FROM T_TERM")
        Assert.Equal("second", CStr(dt.Rows.Cast(Of DataRow).Single()(0)))
    End Sub

    <Fact>
    Public Sub ExecuteSQL_BadStatement_RollsBackAll()
        ' The first insert is valid and the second names a missing table. The request exits with 1
        ' and writes no result file, and the empty T_TERM shows the first insert was rolled back
        ' too.
        Dim pi = NewPara(REQ.ExecuteSQL)
        pi.AddExecuteSQL("INSERT INTO T_TERM (USER_DIV,TERM_WORD,DELETE_FLG) VALUES ('1','kept?','0')", SQLT.Execute)
        pi.AddExecuteSQL("INSERT INTO NO_SUCH_TABLE VALUES (1)", SQLT.Execute)
        Assert.Null(Run(pi, 1))
        Assert.Equal(0, SelectRows("SELECT * FROM T_TERM").Rows.Count)
    End Sub

    <Fact>
    Public Sub GetSpecData_KeywordAndApplicantFilters()
        ' Both headers have 叶轮 in a claim, but only header 2 has an applicant (东方公司, id 7 through
        ' M_APPLICANT) and an image row.
        Exec("INSERT INTO T_SPEC_HEADER (HEADER_ID,SRC_FILE,DOC_NO,PATENT_NAME) VALUES (1,'a.docx','CN1','泵')",
             "INSERT INTO T_SPEC_HEADER (HEADER_ID,SRC_FILE,DOC_NO,PATENT_NAME) VALUES (2,'b.docx','CN2','阀')",
             "INSERT INTO T_SPEC (HEADER_ID,ITEM_ID,PARAGRAPH_NO,SENTENCE_NO,EX_SENTENCE) VALUES (1,'CLAIM',1,1,'一种泵，包括叶轮。')",
             "INSERT INTO T_SPEC (HEADER_ID,ITEM_ID,PARAGRAPH_NO,SENTENCE_NO,EX_SENTENCE) VALUES (2,'CLAIM',1,1,'一种阀，包括叶轮。')",
             "INSERT INTO T_SPEC_IMAGE (HEADER_ID,IMG_TYPE,DOC_ID,IMG_NO,IMG_FILE_NAME) VALUES (2,0,0,'1','0_0_1.png')",
             "INSERT INTO M_APPLICANT (APPLICANT_ID,APPLICANT_NAME) VALUES (7,'东方公司')",
             "INSERT INTO T_APPLICANT (HEADER_ID,APPLICANT_ID) VALUES (2,7)")
        ' The date and time-stamp bounds are empty, and CN2, whose header has no dates, still
        ' comes back.
        Dim pi = NewPara(REQ.GetSpecData, "ALL_ITEM_SQL", "'CLAIM'", "TARGET_ITEM_ID", "",
                         "SEARCH_APP_DATE_FROM", "", "SEARCH_APP_DATE_TO", "", "SEARCH_FILE_TIME_STAMP_FROM", "", "SEARCH_FILE_TIME_STAMP_TO", "")
        Dim dtPara As New DataTable
        dtPara.Columns.Add("PARA_ITEM") : dtPara.Columns.Add("PARA_TEXT") : dtPara.Columns.Add("AND_OR_TYPE")
        ' The keyword 叶轮 matches both headers; the applicant text 东方 matches part of 东方公司. With
        ' AND, only CN2 passes.
        dtPara.Rows.Add("SEARCH_KEYWORDS", "叶轮", "AND")
        dtPara.Rows.Add("SEARCH_APPLICANT", "东方", "AND")
        pi.AddTable(dtPara, "SEARCH_PARA")
        Dim res = Run(pi)
        Assert.True(res.Available)
        Assert.Equal("CN2", CStr(res.GetTable("SPEC_DATA").Rows.Cast(Of DataRow).Single()("DOC_NO")))
        Assert.Equal("0_0_1.png", CStr(res.GetTable("SPEC_IMAGE").Rows(0)("IMG_FILE_NAME")))
    End Sub

    ' Imports the files of the HOME folder (ImportDocData), storing their figures when strImage is "1".
    Private Function Import(strImage As String, ParamArray files() As String) As AddInDB_BL_CW.DBResult
        ' Each file is passed as a full ORG_FILE path with an empty CONV_FILE.
        Dim dtDoc As New DataTable
        dtDoc.Columns.Add("ORG_FILE") : dtDoc.Columns.Add("CONV_FILE")
        For Each f In files
            dtDoc.Rows.Add(Path.Combine(m_strHome, f), "")
        Next
        Dim pi = NewPara(REQ.ImportDocData, "REQ_IMAGE", strImage)
        pi.AddTable(dtDoc, "IMPORT_DOC")
        Return Run(pi)
    End Function

    ' Two specification files, a Word document (read through Word) and an HTML file with a figure
    ' image, are split into their items and stored; the figure goes into the database's image folder.
    <Fact>
    Public Sub ImportDocData_DocxAndHtmlWithFigure()
        ' A hand-built .docx holding only word/document.xml, with one paragraph per string;
        ' headings such as 技术领域 and 具体实施方式 mark the items.
        Using zip = ZipFile.Open(Path.Combine(m_strHome, "spec1.docx"), ZipArchiveMode.Create)
            Using w As New StreamWriter(zip.CreateEntry("word/document.xml").Open())
                w.Write("<w:document xmlns:w=""http://schemas.openxmlformats.org/wordprocessingml/2006/main""><w:body>" &
                    String.Concat({"权利要求书", "1. 一种泵，包括叶轮。", "说明书", "水泵", "技术领域", "本发明涉及一种水泵。", "具体实施方式", "叶轮安装在壳体内。"}.
                                  Select(Function(s) "<w:p><w:r><w:t>" & s & "</w:t></w:r></w:p>")) & "</w:body></w:document>")
            End Using
        End Using
        ' A BMP: libgdiplus reads no dpi from it.
        Using bmp As New Drawing.Bitmap(8, 8)
            ' The bitmap is saved beside the HTML file, which refers to it by the relative src
            ' fig1.bmp.
            bmp.Save(Path.Combine(m_strHome, "fig1.bmp"), Drawing.Imaging.ImageFormat.Bmp)
        End Using
        File.WriteAllText(Path.Combine(m_strHome, "spec2.html"), "<html><head><meta charset=""utf-8""></head><body>" &
            String.Concat({"权利要求书", "1. 一种阀，包括阀芯。", "说明书", "阀门", "附图说明", "图1是阀门的剖视图。", "具体实施方式", "阀芯设置在阀体内。",
                           "说明书附图", "<img src=""fig1.bmp"">", "图1"}.Select(Function(s) "<p>" & s & "</p>")) & "</body></html>")
        ' REQ_IMAGE "1" makes the import store figures.
        Dim res = Import("1", "spec1.docx", "spec2.html")
        Assert.True(res.Available, res.Message)
        Dim dt = SelectRows("SELECT H.SRC_FILE, S.ITEM_ID, S.EX_SENTENCE FROM T_SPEC_HEADER H INNER JOIN T_SPEC S ON H.HEADER_ID = S.HEADER_ID")
        Dim lst = dt.Rows.Cast(Of DataRow).Select(Function(r) r(0) & "|" & r(1) & "|" & r(2)).ToList()
        ' Per the assertions, text under 技术领域 is stored as FIELD, under 附图说明 as FIGURE, and under
        ' 具体实施方式 as FORM.
        Assert.Contains("spec1.docx|FIELD|本发明涉及一种水泵。", lst)
        Assert.Contains("spec2.html|FIGURE|图1是阀门的剖视图。", lst)
        Assert.Contains("spec2.html|FORM|阀芯设置在阀体内。", lst)
        ' Single requires exactly one image row, the HTML figure. Its file lies in the folder
        ' named after the database plus .images, under the HEADER_ID.
        Dim drImg = SelectRows("SELECT HEADER_ID, IMG_FILE_NAME FROM T_SPEC_IMAGE").Rows.Cast(Of DataRow).Single()
        Assert.True(File.Exists(Path.Combine(m_strHome, "ExampleDB.images", CStr(drImg(0)), CStr(drImg(1)))))
    End Sub

    ' A heading met a second time in the middle of the text: the item before it keeps its last character.
    <Fact>
    Public Sub ImportDocData_RepeatedHeadingKeepsTheTextBeforeIt()
        ' 具体实施方式 appears twice, so the text before the second heading must end its item intact.
        File.WriteAllText(Path.Combine(m_strHome, "spec4.txt"), String.Join(vbLf, {"权利要求书", "1. 一种泵，包括叶轮。", "说明书", "水泵",
            "技术领域", "本发明涉及一种水泵。", "具体实施方式", "叶轮安装在壳体内。", "具体实施方式", "壳体由铸铁制成。"}))
        Assert.True(Import("0", "spec4.txt").Available)
        Dim lst = SelectRows("SELECT ITEM_ID, EX_SENTENCE FROM T_SPEC").Rows.Cast(Of DataRow).Select(Function(r) r(0) & "|" & r(1)).ToList()
        Assert.Contains("FIELD|本发明涉及一种水泵。", lst)
        Assert.Contains("FORM|叶轮安装在壳体内。", lst)
        Assert.Contains("FORM|壳体由铸铁制成。", lst)
    End Sub

    ' A Word document whose drawing figures are two inline pictures: Word saves them beside its HTML,
    ' and both are stored in the database's image folder.
    <Fact>
    Public Sub ImportDocData_DocxWithTwoPictures()
        ' {0} is filled with 1 and 2, so each picture's r:embed points to rId1 or rId2, which the
        ' relationships part maps to media/image1.png and media/image2.png.
        Dim strPic = "<w:r><w:drawing><wp:inline><a:graphic><a:graphicData><pic:pic><pic:blipFill><a:blip r:embed=""rId{0}""/></pic:blipFill></pic:pic></a:graphicData></a:graphic></wp:inline></w:drawing></w:r>"
        Dim strDoc = Path.Combine(m_strHome, "spec3.docx")
        Using zip = ZipFile.Open(strDoc, ZipArchiveMode.Create)
            Using w As New StreamWriter(zip.CreateEntry("word/document.xml").Open())
                w.Write("<w:document xmlns:w=""http://schemas.openxmlformats.org/wordprocessingml/2006/main"" xmlns:wp=""http://schemas.openxmlformats.org/drawingml/2006/wordprocessingDrawing"" xmlns:a=""http://schemas.openxmlformats.org/drawingml/2006/main"" xmlns:pic=""http://schemas.openxmlformats.org/drawingml/2006/picture"" xmlns:r=""http://schemas.openxmlformats.org/officeDocument/2006/relationships""><w:body>" &
                    String.Concat({"权利要求书", "1. 一种泵，包括叶轮。", "说明书", "水泵", "附图说明", "图1是泵的主视图。", "图2是叶轮的俯视图。", "具体实施方式", "叶轮安装在壳体内。", "说明书附图"}.
                                  Select(Function(s) "<w:r><w:t>" & s & "</w:t></w:r>").Concat({String.Format(strPic, 1), "<w:r><w:t>图1</w:t></w:r>", String.Format(strPic, 2), "<w:r><w:t>图2</w:t></w:r>"}).
                                  Select(Function(s) "<w:p>" & s & "</w:p>")) & "</w:body></w:document>")
            End Using
            Using w As New StreamWriter(zip.CreateEntry("word/_rels/document.xml.rels").Open())
                w.Write("<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""><Relationship Id=""rId1"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/image"" Target=""media/image1.png""/><Relationship Id=""rId2"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/image"" Target=""media/image2.png""/></Relationships>")
            End Using
            ' Two small PNG images kept as Base64 strings, written into the package as
            ' word/media/image1.png and image2.png.
            Dim pngs = {"iVBORw0KGgoAAAANSUhEUgAAAAIAAAACCAIAAAD91JpzAAAAEElEQVR42mP4z8AARAwQCgAf7gP9Y167WwAAAABJRU5ErkJggg==", "iVBORw0KGgoAAAANSUhEUgAAAAIAAAACCAIAAAD91JpzAAAAD0lEQVR42mNgYPgPRmAKABf2A/3HkIu0AAAAAElFTkSuQmCC"}
            For i = 0 To 1
                Using st = zip.CreateEntry("word/media/image" & (i + 1) & ".png").Open()
                    Dim png = Convert.FromBase64String(pngs(i))
                    st.Write(png, 0, png.Length)
                End Using
            Next
        End Using
        ' No result check beyond Available; the images are checked through the rows below.
        Assert.True(Import("1", "spec3.docx").Available)
        ' IMG_NO is read as text, so the expected order is "1" then "2", one row per picture.
        Dim rows = SelectRows("SELECT HEADER_ID, IMG_NO, IMG_FILE_NAME FROM T_SPEC_IMAGE ORDER BY IMG_NO").Rows.Cast(Of DataRow).ToList()
        Assert.Equal({"1", "2"}, rows.Select(Function(r) CStr(r(1))).ToArray())
        Assert.All(rows, Sub(r) Assert.True(File.Exists(Path.Combine(m_strHome, "ExampleDB.images", CStr(r(0)), CStr(r(2))))))
    End Sub

    ' An XML specification with a bookmark anchor (an <a> without href) is read like any other: the
    ' anchor is no image link and is left alone.
    <Fact>
    Public Sub ImportDocData_XmlWithBookmarkAnchor()
        ' The anchor sits inside the 具体实施方式 div, directly before the sentence that must still be
        ' stored.
        File.WriteAllText(Path.Combine(m_strHome, "spec5.xml"), "<html><head><meta charset=""utf-8""></head><body>" &
            String.Concat({"权利要求书", "1. 一种阀，包括阀芯。", "说明书", "阀门", "具体实施方式", "<a name=""p1""></a>阀芯设置在阀体内。"}.
                          Select(Function(s) "<div>" & s & "</div>")) & "</body></html>")
        Assert.True(Import("0", "spec5.xml").Available)
        Dim lst = SelectRows("SELECT H.SRC_FILE, S.ITEM_ID, S.EX_SENTENCE FROM T_SPEC_HEADER H INNER JOIN T_SPEC S ON H.HEADER_ID = S.HEADER_ID").Rows.Cast(Of DataRow).Select(Function(r) r(0) & "|" & r(1) & "|" & r(2)).ToList()
        Assert.Contains("spec5.xml|FORM|阀芯设置在阀体内。", lst)
    End Sub

    ' A paragraph wrapped at a fixed width (lines of 30 full-width characters, as in text copied from a PDF) is joined
    ' again and stored as the one sentence it is.
    <Fact>
    Public Sub ImportDocData_FixedWidthLinesJoined()
        ' The 16-character phrase repeated 12 times gives 192 characters; Substring(0, 179) plus 。
        ' gives 180 characters, exactly six lines of 30.
        Dim strSentence = String.Concat(Enumerable.Repeat("叶轮安装在壳体内并由电机驱动旋转", 12)).Substring(0, 179) & "。"
        ' The lines are cut at 0, 30, … 150 and joined with <br>; only the last ends in 。.
        Dim lines = Enumerable.Range(0, 6).Select(Function(i) strSentence.Substring(i * 30, 30))
        File.WriteAllText(Path.Combine(m_strHome, "spec4.html"), "<html><head><meta charset=""utf-8""></head><body>" &
            String.Concat({"权利要求书", "1. 一种泵，包括叶轮。", "说明书", "水泵", "具体实施方式"}.Select(Function(s) "<p>" & s & "</p>")) &
            "<p>" & String.Join("<br>", lines) & "</p></body></html>")
        Assert.True(Import("0", "spec4.html").Available)
        Dim lst = SelectRows("SELECT ITEM_ID, EX_SENTENCE FROM T_SPEC").Rows.Cast(Of DataRow).Select(Function(r) r(0) & "|" & r(1)).ToList()
        Assert.Contains("FORM|" & strSentence, lst)
    End Sub

    ' A workbook with one sheet "词" (header row + two rows), written as a minimal .xlsx.
    Private Function MakeWorkbook() As String
        ' Row 1 holds the headers; B2 is a number cell (12); row 3 has no B cell at all.
        Return WriteWorkbook(Path.Combine(m_strHome, "terms.xlsx"), "词",
            "<row r=""1""><c r=""A1"" t=""inlineStr""><is><t>用语</t></is></c><c r=""B1"" t=""inlineStr""><is><t>解释</t></is></c></row>" &
            "<row r=""2""><c r=""A2"" t=""inlineStr""><is><t>叶轮</t></is></c><c r=""B2""><v>12</v></c></row>" &
            "<row r=""3""><c r=""A3"" t=""inlineStr""><is><t>泵</t></is></c></row>")
    End Function

    <Fact>
    Public Sub ExcelSchemaAndSelect()
        Dim strXls = MakeWorkbook()
        ' The schema lists the sheet as 词$, with the trailing $, and the select then uses that
        ' name.
        Dim dtSchema = Run(NewPara(REQ.ExcelSchema, "EXCEL_FILE", strXls)).GetTable("DATA")
        Assert.Equal("词$", CStr(dtSchema.Select("TABLE_TYPE = 'TABLE'").Single()("TABLE_NAME")))
        Dim dt = Run(NewPara(REQ.SelectSQL_Excel, "EXCEL_FILE", strXls, "SQL", "SELECT [用语] AS [TERM_WORD],[解释] AS [TERM_MEAN] FROM [词$]")).GetTable("DATA")
        Assert.Equal(2, dt.Rows.Count)
        ' The number cell comes back as the text "12", and the missing cell as an empty string.
        Assert.Equal("12", dt.Rows(0)("TERM_MEAN"))
        Assert.Equal("", dt.Rows(1)("TERM_MEAN"))
    End Sub

    ' NexC ranks the claim-1 sentences by the words they share; NexD scans the chosen item.
    <Fact>
    Public Sub NexClaimAndDisplay()
        ' A single header with one claim sentence and one EMBODIMENT sentence.
        Exec("INSERT INTO T_SPEC_HEADER (HEADER_ID,SRC_FILE,DOC_NO,PATENT_NAME) VALUES (1,'a.docx','CN1','泵')",
             "INSERT INTO T_SPEC (HEADER_ID,ITEM_ID,PARAGRAPH_NO,SENTENCE_NO,EX_SENTENCE) VALUES (1,'CLAIM',1,1,'一种泵，包括叶轮和壳体。')",
             "INSERT INTO T_SPEC (HEADER_ID,ITEM_ID,PARAGRAPH_NO,SENTENCE_NO,EX_SENTENCE) VALUES (1,'EMBODIMENT',1,1,'叶轮安装在壳体内。')")
        Dim res = Run(NewPara(REQ.SelectSQL_NexC, "NEX_KEYWORDS1", "泵,叶轮 壳体", "NEX_ACCEPTLIST", ""))
        Assert.True(res.GetTable("DATA").Rows.Count = 1, res.Message)
        Assert.Equal(1, CInt(res.GetTable("DATA").Rows(0)("HEADER_ID")))
        ' The item that exists answers Available with a no-match message; an item with no rows
        ' (NONE) gives a different message.
        res = Run(NewPara(REQ.SelectSQL_NexD, "TARGET_ITEM_ID", "EMBODIMENT", "NEX_KEYWORDS1", "泵,叶轮 壳体", "NEX_KEYWORDS2", "", "NEX_ACCEPTLIST", ""))
        Assert.True(res.Available)
        Assert.Equal("類似 1 件検索中 該当なし", res.Message)
        res = Run(NewPara(REQ.SelectSQL_NexD, "TARGET_ITEM_ID", "NONE", "NEX_KEYWORDS1", "泵,叶轮 壳体", "NEX_KEYWORDS2", "", "NEX_ACCEPTLIST", ""))
        Assert.Equal("対象項目データなし", res.Message)
    End Sub

    ' A sentence stored over two rows (the first without "。") is scored whole, also as the first sentence of its header.
    <Fact>
    Public Sub NexDisplay_SentenceOverTwoRows()
        ' The two rows make one sentence only when joined, because the first lacks 。.
        Exec("INSERT INTO T_SPEC_HEADER (HEADER_ID,SRC_FILE,DOC_NO,PATENT_NAME) VALUES (1,'a.docx','CN1','泵')",
             "INSERT INTO T_SPEC (HEADER_ID,ITEM_ID,PARAGRAPH_NO,SENTENCE_NO,EX_SENTENCE) VALUES (1,'EMBODIMENT',1,1,'叶轮安装在')",
             "INSERT INTO T_SPEC (HEADER_ID,ITEM_ID,PARAGRAPH_NO,SENTENCE_NO,EX_SENTENCE) VALUES (1,'EMBODIMENT',1,2,'壳体内。')")
        Dim res = Run(NewPara(REQ.SelectSQL_NexD, "TARGET_ITEM_ID", "EMBODIMENT", "NEX_KEYWORDS1", "泵,叶轮 壳体 转子", "NEX_KEYWORDS2", "", "NEX_ACCEPTLIST", ""))
        Assert.Equal("類似 1 件検索中 該当なし", res.Message)
    End Sub

    ' MakeDBClone copies the database into the user folder (its path ends in "\NEXCloneDB.dbf"); NexC then searches the clone
    ' and answers as over the database.
    <Fact>
    Public Sub NexClaimOverTheClone()
        File.WriteAllText(Path.Combine(m_strHome, "spec.txt"), String.Join(vbLf, {"权利要求书", "1. 一种泵，包括叶轮和壳体。", "说明书", "水泵", "具体实施方式", "叶轮安装在壳体内。"}))
        Assert.True(Import("0", "spec.txt").Available)
        ' Joins NexC's message and HEADER_IDs, so the results before and after the clone compare
        ' as one string.
        Dim fnNexC = Function()
                         Dim r = Run(NewPara(REQ.SelectSQL_NexC, "NEX_KEYWORDS1", "泵,叶轮 壳体", "NEX_ACCEPTLIST", ""))
                         Return r.Message & ":" & String.Join(",", r.GetTable("DATA").Rows.Cast(Of DataRow).Select(Function(dr) dr("HEADER_ID")))
                     End Function
        Dim strMain = fnNexC()
        Assert.EndsWith(":1", strMain)
        ' The user folder under HOME is created first, since MakeDBClone copies into it.
        Directory.CreateDirectory(Path.Combine(m_strHome, "TorneTix", "PatStoryCW"))
        Dim res = Run(NewPara(REQ.MakeDBClone))
        Assert.True(res.Available)
        ' The clone is a byte-for-byte copy of the registered database.
        Assert.Equal(File.ReadAllBytes(m_strDB), File.ReadAllBytes(res.DBPath))
        Assert.EndsWith("\NEXCloneDB.dbf", res.DBPath)
        ' NexC must answer exactly as before the clone existed.
        Assert.Equal(strMain, fnNexC())
    End Sub

    ' _Set links words into groups, _Get writes the thesaurus file, _Del unlinks two words.
    <Fact>
    Public Sub Thesaurus_SetGetDel()
        ' Mode 2 links 叶轮 with 转子 and 壳体 with 外壳; mode 4 unlinks 壳体 and 外壳, and its message is not
        ' checked; mode 0 writes the thesaurus file checked below.
        Dim res = Run(NewPara(REQ.ThesaurusAction, "NEX_THS_MODE", "2", "NEX_KEYWORDS1", "叶轮 转子,壳体 外壳", "NEX_KEYWORDS2", ""))
        Assert.Equal("OK", res.Message)
        Run(NewPara(REQ.ThesaurusAction, "NEX_THS_MODE", "4", "NEX_KEYWORDS1", "壳体 外壳", "NEX_KEYWORDS2", ""))
        Assert.Equal("OK", Run(NewPara(REQ.ThesaurusAction, "NEX_THS_MODE", "0", "NEX_KEYWORDS1", "", "NEX_KEYWORDS2", "")).Message)
        Dim strXml = File.ReadAllText(Path.Combine(m_strHome, "TorneTix", "PatStoryCW", "NEXThesaurus.xml"))
        Assert.Contains("转子", strXml)
        Assert.DoesNotContain("外壳", strXml)
    End Sub

End Class

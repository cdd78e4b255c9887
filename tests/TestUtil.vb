Imports System.Diagnostics

''' <summary>Runs the programs the way a user starts them, under mono, with a HOME of its own.</summary>
Public Module TestUtil

    ''' <summary>The build's shared output folder (programs, add-in, data files, stand-ins).</summary>
    Public ReadOnly Property OutDir As String
        Get
            ' The folder the running test assembly was loaded from, so programs and data files are
            ' found next to the tests.
            Return AppDomain.CurrentDomain.BaseDirectory
        End Get
    End Property

    Public Function NewTempDir() As String
        ' The GUID's "N" format is 32 hex digits without hyphens, so each call gets a fresh, empty
        ' folder; nothing here deletes it afterwards.
        Dim strDir = Path.Combine(Path.GetTempPath(), "pscwtest_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strDir)
        Return strDir
    End Function

    ''' <summary>Polls fn until it holds; False when it still doesn't after intSeconds.</summary>
    Public Function WaitUntil(fn As Func(Of Boolean), Optional intSeconds As Integer = 30) As Boolean
        ' The deadline is fixed once. fn is checked before the clock, so a condition already true
        ' returns True even with intSeconds 0, and fn gets one last check after the deadline
        ' passes.
        Dim dtEnd = Now.AddSeconds(intSeconds)
        Do Until fn()
            If Now > dtEnd Then Return False
            Threading.Thread.Sleep(300)
        Loop
        Return True
    End Function

    ''' <summary>Writes a minimal .xlsx with one sheet strSheet whose sheetData is strRowsXml (and strMergeRefs, e.g. "A2:A4", as merged cells); returns strFile.</summary>
    Public Function WriteWorkbook(strFile As String, strSheet As String, strRowsXml As String, ParamArray strMergeRefs As String()) As String
        ' The relationship template: {0} is the relationship type's last segment and {1} the
        ' target; it serves both the package root and the workbook.
        Dim strRel = "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""><Relationship Id=""rId1"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/{0}"" Target=""{1}""/></Relationships>"
        ' The sheet name and row XML go in unescaped, so callers must pass well-formed XML. With
        ' no merge refs the mergeCells element is left out; "A2:A4" gives <mergeCells><mergeCell
        ' ref="A2:A4"/></mergeCells>.
        Dim parts As New Dictionary(Of String, String) From {
            {"[Content_Types].xml", "<Types xmlns=""http://schemas.openxmlformats.org/package/2006/content-types""><Default Extension=""rels"" ContentType=""application/vnd.openxmlformats-package.relationships+xml""/><Default Extension=""xml"" ContentType=""application/xml""/><Override PartName=""/xl/workbook.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.sheet.main+xml""/><Override PartName=""/xl/worksheets/sheet1.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.worksheet+xml""/></Types>"},
            {"_rels/.rels", String.Format(strRel, "officeDocument", "xl/workbook.xml")},
            {"xl/workbook.xml", "<workbook xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main"" xmlns:r=""http://schemas.openxmlformats.org/officeDocument/2006/relationships""><sheets><sheet name=""" & strSheet & """ sheetId=""1"" r:id=""rId1""/></sheets></workbook>"},
            {"xl/_rels/workbook.xml.rels", String.Format(strRel, "worksheet", "worksheets/sheet1.xml")},
            {"xl/worksheets/sheet1.xml", "<worksheet xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main""><sheetData>" & strRowsXml & "</sheetData>" &
                If(strMergeRefs.Length = 0, "", "<mergeCells>" & String.Concat(strMergeRefs.Select(Function(r) "<mergeCell ref=""" & r & """/>")) & "</mergeCells>") & "</worksheet>"}}
        Using zip = IO.Compression.ZipFile.Open(strFile, IO.Compression.ZipArchiveMode.Create)
            For Each kv In parts
                ' In Create mode only one entry may be open at a time, so each writer is disposed
                ' before the next CreateEntry.
                Using w As New StreamWriter(zip.CreateEntry(kv.Key).Open())
                    w.Write(kv.Value)
                End Using
            Next
        End Using
        Return strFile
    End Function

    ''' <summary>Runs exe under mono with HOME set to home; returns the exit code and the output.</summary>
    Public Function RunMono(exe As String, home As String, ByRef output As String, ParamArray args() As String) As Integer
        ' Each argument is wrapped in double quotes so spaces survive; quotes inside an argument
        ' are not escaped.
        Dim psi As New ProcessStartInfo("mono", """" & exe & """ " & String.Join(" ", args.Select(Function(a) """" & a & """")))
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        psi.RedirectStandardError = True
        psi.WorkingDirectory = Path.GetDirectoryName(exe)
        ' A separate HOME per run keeps the program's per-user files apart from the real user's.
        psi.EnvironmentVariables("HOME") = home
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p = Process.Start(psi)
            ' Stderr is drained asynchronously while stdout is read, so neither pipe fills up and
            ' stalls the child.
            Dim errTask = p.StandardError.ReadToEndAsync()
            output = p.StandardOutput.ReadToEnd()
            ' 300000 ms is five minutes; a program still running then is killed.
            If Not p.WaitForExit(300000) Then p.Kill()
            ' Stderr is appended after all of stdout, not interleaved in time order.
            output &= errTask.Result
            Return p.ExitCode
        End Using
    End Function

End Module

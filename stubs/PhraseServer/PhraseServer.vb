' Stand-in for the noun-phrase extraction engine server.exe, which can't be had here.
' It answers POST http://127.0.0.1:46145/nounphrase/service {"text":...} with
' {"status":0,"phrases":"<phrase> <phrase> ..."} (the phrases of the text in order, separated by spaces).
' Noun phrases are runs of nouns from jieba.NET's segmentation and parts of speech; the words of
' dict\user_dict.txt beside the program are read at start and kept whole as nouns.
' It runs until its process is ended. The add-in finds and ends it by its process name "server";
' under Mono every managed program is named after the runtime, so there it first restarts itself
' through a copy of the runtime named server (runtime/server beside the program) and waits for it.
Imports System.IO
Imports System.Net
Imports System.Text
Imports JiebaNet.Segmenter
Imports JiebaNet.Segmenter.PosSeg
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Module PhraseServer
    Private Const PREFIX As String = "http://127.0.0.1:46145/"
    Private Const SERVICE_PATH As String = "/nounphrase/service"
    Private Const USER_DICT As String = "dict/user_dict.txt"
    Private Const PROCESS_NAME As String = "server"

    Private m_objPosSeg As PosSegmenter

    Function Main() As Integer
        If RestartAsServer() Then Return 0

        '先に待ち受けを始める（辞書の読み込み中に来た要求は読み込み後に応える）
        Dim objListener As New HttpListener()
        objListener.Prefixes.Add(PREFIX)
        objListener.Start()

        Dim objSeg As New JiebaSegmenter()
        Dim intUserWords As Integer = LoadUserDict(objSeg, Path.Combine(AppDomain.CurrentDomain.BaseDirectory, USER_DICT))
        m_objPosSeg = New PosSegmenter(objSeg)
        Console.WriteLine("Noun phrase server on " & PREFIX & " (" & intUserWords & " user words).")

        Do
            Dim ctx As HttpListenerContext = objListener.GetContext()
            Try
                HandleRequest(ctx)
            Catch ex As Exception
                Console.WriteLine(ex.Message)
            Finally
                ctx.Response.Close()
            End Try
        Loop
    End Function

    ''' <summary>
    ''' プロセス名が server でなければ（Mono上）、server という名のランタイムの複製でこのプログラムを起動し直し、
    ''' その終了を待つ。起動し直したときは True を返す。
    ''' </summary>
    Private Function RestartAsServer() As Boolean
        Dim objCur As Process = Process.GetCurrentProcess()
        '（自プロセスの ProcessName はMono上でもアセンブリ名なので、実行ファイル名で見る）
        Dim strCurFile As String = objCur.MainModule.FileName
        If String.Equals(Path.GetFileNameWithoutExtension(strCurFile), PROCESS_NAME, StringComparison.OrdinalIgnoreCase) Then Return False

        Dim strExe As String = Reflection.Assembly.GetEntryAssembly().Location
        Dim strRuntime As String = Path.Combine(Path.GetDirectoryName(strExe), "runtime", PROCESS_NAME)
        If Not File.Exists(strRuntime) Then
            Directory.CreateDirectory(Path.GetDirectoryName(strRuntime))
            File.Copy(strCurFile, strRuntime)
        End If
        Dim sti As New ProcessStartInfo(strRuntime, """" & strExe & """")
        sti.UseShellExecute = False
        '終了まで待つ（終了したプロセスをこのプロセスが片付ける）
        Process.Start(sti).WaitForExit()
        Return True
    End Function

    ''' <summary>ユーザー辞書を読み込む（先頭が#の行と空行は除く）。1行1語句、名詞として登録する。</summary>
    Private Function LoadUserDict(objSeg As JiebaSegmenter, strFile As String) As Integer
        Dim intCnt As Integer = 0
        If Not File.Exists(strFile) Then Return 0
        For Each strLine As String In File.ReadAllLines(strFile, Encoding.UTF8)
            Dim strWord As String = strLine.Trim()
            If strWord = "" OrElse strWord.StartsWith("#") Then Continue For
            objSeg.AddWord(strWord, 0, "n")
            intCnt += 1
        Next
        Return intCnt
    End Function

    Private Sub HandleRequest(ctx As HttpListenerContext)
        Dim objRes As New JObject()
        If ctx.Request.HttpMethod <> "POST" OrElse ctx.Request.Url.AbsolutePath <> SERVICE_PATH Then
            ctx.Response.StatusCode = 404
            Exit Sub
        End If

        Try
            Dim strBody As String
            Using sr As New StreamReader(ctx.Request.InputStream, Encoding.UTF8)
                strBody = sr.ReadToEnd()
            End Using
            Dim objReq As JObject = JObject.Parse(strBody)
            objRes("status") = 0
            objRes("phrases") = String.Join(" ", GetNounPhrases(CStr(objReq("text"))))
        Catch ex As Exception
            objRes("status") = 1
            objRes("message") = ex.Message
        End Try

        Dim bytData As Byte() = Encoding.UTF8.GetBytes(objRes.ToString(Formatting.None))
        ctx.Response.ContentType = "application/json; charset=utf-8"
        ctx.Response.ContentLength64 = bytData.Length
        ctx.Response.OutputStream.Write(bytData, 0, bytData.Length)
    End Sub

    ''' <summary>
    ''' 名詞句を出現順に返す。名詞（品詞n～）の連なりを1語句とし、直前の形容詞（a）、
    ''' 1文字の名詞の直前の動詞（v, vn：支撑/板 → 支撑板）は修飾語として含める。
    ''' </summary>
    Private Function GetNounPhrases(strText As String) As List(Of String)
        Dim lstPhrase As New List(Of String)
        Dim lstPair As List(Of Pair) = m_objPosSeg.Cut("" & strText).ToList()
        Dim sbPhrase As New StringBuilder()
        Dim blnNoun As Boolean = False

        For i As Integer = 0 To lstPair.Count - 1
            Dim strFlag As String = lstPair(i).Flag
            Dim strNext As String = ""
            Dim strNextFlag As String = ""
            If i + 1 < lstPair.Count Then
                strNext = lstPair(i + 1).Word
                strNextFlag = lstPair(i + 1).Flag
            End If

            If strFlag.StartsWith("n") Then
                sbPhrase.Append(lstPair(i).Word)
                blnNoun = True
            ElseIf strNextFlag.StartsWith("n") AndAlso
                (strFlag = "a" OrElse ((strFlag = "v" OrElse strFlag = "vn") AndAlso strNext.Length = 1)) Then
                '修飾語
                If blnNoun Then AddPhrase(lstPhrase, sbPhrase, blnNoun)
                sbPhrase.Append(lstPair(i).Word)
            Else
                AddPhrase(lstPhrase, sbPhrase, blnNoun)
            End If
        Next
        AddPhrase(lstPhrase, sbPhrase, blnNoun)

        Return lstPhrase
    End Function

    Private Sub AddPhrase(lstPhrase As List(Of String), sbPhrase As StringBuilder, ByRef blnNoun As Boolean)
        If blnNoun Then lstPhrase.Add(sbPhrase.ToString())
        sbPhrase.Clear()
        blnNoun = False
    End Sub
End Module

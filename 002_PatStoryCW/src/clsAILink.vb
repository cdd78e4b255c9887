' Manages a local noun-phrase extraction engine that runs as a separate process, and talks to it
' over HTTP. PostText sends one piece of text as JSON and returns either the extracted phrases or
' a string starting with ERR_AI. AI_Post calls PostText once per input line to build a cleaned
' output list. AI_InstallCheck locates the engine executable through the registry and caches its
' path in the shared m_AI_InsFile. Service_start, Service_end, AI_PreCheck and AIAccept_write all
' read that cache, so AI_InstallCheck has to run first. The shared m_AI_Err holds the last engine
' failure code, 0 when there is none, and several methods show a message only while it is still 0.
Imports System.IO
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Text
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class clsAILink
    ''' <summary>
    ''' Marker placed at the very start of every failure string PostText returns, followed by a
    ''' two-digit code (01 or 02). Callers test for IndexOf(ERR_AI) = 0.
    ''' </summary>
    Public Const ERR_AI As String = "##err##"
    ''' <summary>
    ''' File name of the engine executable. Its name without the extension is also used to find
    ''' running engine processes.
    ''' </summary>
    Public Const EXE_NAME As String = "server.exe"
    Public Const ACCEPT1 As String = "# Please add the specified noun phrases one by one following like this:"

    '//---------------------------------------------------------------------
    '// 関数説明：AIに単語抽出要求の通信をする
    '//---------------------------------------------------------------------
    '// 返り値　：AIの抽出語句
    '//---------------------------------------------------------------------
    '// 機能説明：AIに単語抽出要求の通信をする
    '//---------------------------------------------------------------------
    '// 引数　　：String text：
    '//---------------------------------------------------------------------
    '// 備考　　：
    '//---------------------------------------------------------------------
    '//     例）　PostText(text)
    '//---------------------------------------------------------------------
    Public Shared Function PostText(ByRef text As String) As String
        ' Fixed loopback endpoint of the extraction service. The engine process must already be
        ' running for a request to succeed.
        Dim url As String = "http://127.0.0.1:46145/nounphrase/service"
        PostText = ""

        Try
            ' Post parameters
            Dim dict As New System.Collections.Generic.Dictionary(Of String, String)()
            dict.Add("text", text)
            ' The request body is a JSON object with a single "text" property holding the input,
            ' sent as UTF-8.
            Dim serialized As String = JsonConvert.SerializeObject(dict)

            ' Send request
            Dim data = New ByteArrayContent(Encoding.UTF8.GetBytes(serialized))
            data.Headers.ContentType = New MediaTypeHeaderValue("application/json")

            ' Send request and receive response
            Using client As New HttpClient()
            ' Result blocks the calling thread until the response arrives, so the caller waits for
            ' the whole round trip.
            Using response = client.PostAsync(url, data).Result
                If response.IsSuccessStatusCode Then
                    Dim responseData = response.Content.ReadAsStringAsync().Result

                    ' deserialize the response
                    Dim jsonModel As JObject = DirectCast(JsonConvert.DeserializeObject(responseData), JObject)
                    ' The reply must be a JSON object with an integer status, where 0 means
                    ' success, and a phrases field. A reply that is not a JSON object makes
                    ' DirectCast throw, which ends in the 02 error below.
                    Dim status As Integer = CInt(jsonModel("status"))
                    'エラーが発生していなければ
                    If status = 0 Then
                        Dim result As String = CStr(jsonModel("phrases"))
                        PostText = result
                        Exit Function
                    End If
                End If
                ' Reached on a non-success HTTP status or a nonzero status field, giving ERR_AI,
                ' then 01, then a message.
                PostText = ERR_AI & "01" + vbCrLf + "Fail to request noun phrase extractor sevrer."
                Exit Function
            End Using
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            ' Any exception, including a refused connection when the engine is not running, yields
            ' ERR_AI, then 02, a line break and the exception text.
            PostText = ERR_AI & "02" + vbCrLf + ex.Message.ToString + vbCrLf & "(Noun phrase extraction server processing failed.)"
        End Try
    End Function

    '//---------------------------------------------------------------------
    '// 関数説明：抽出語句事後処理
    '//---------------------------------------------------------------------
    '// 返り値　：
    '//---------------------------------------------------------------------
    '// 機能説明：
    '//---------------------------------------------------------------------
    '// 引数　　：String[]  strText：
    '//         ：List(String) lstOut
    '//---------------------------------------------------------------------
    '// 備考　　：
    '//---------------------------------------------------------------------
    '//     例）　Call AI_Post();
    '//---------------------------------------------------------------------
    Public Shared Function AI_Post(ByVal strAryALL() As String,
                                  lstOut As List(Of String)) As Integer

        Dim strText As String
        Dim strdata As String
        Dim strTgt As String
        Dim intRtn As Integer = 0

        ' Adds one lstOut entry per input line, in order, with empty strings for blank lines.
        ' Output positions therefore match input positions until an error stops the loop. The
        ' return value is 0 when every line was processed and 1 after an engine failure.
        For Each strText In strAryALL
            strdata = strText.Trim
            ' Whitespace-only lines skip the engine call entirely but still keep their slot as an
            ' empty string.
            If strdata.Length = 0 Then
                lstOut.Add("")
                Continue For
            End If

            If Not String.IsNullOrWhiteSpace(strdata) Then

                strTgt = clsAILink.PostText(strdata)
                ' A failure is recognized only by ERR_AI at position 0. A reply that merely
                ' contains the marker further in is treated as normal output.
                If strTgt.IndexOf(clsAILink.ERR_AI) = 0 Then
                    intRtn = 1
                    ' Records the failure in the shared m_AI_Err, logs the raw error string and
                    ' shows it to the user together with installation advice.
                    m_AI_Err = 100
                    clsLog_CW.WriteLog("clsAILink.AI_Post", clsLog_CW.ERR_LEVEL.ERR, strTgt)
                    clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.ERR, "中断",
                        "AI引擎的通信失败。无法正确提取语句。" & vbCrLf & vbCrLf &
                        "请确认AI引擎是否已安装并已启动。" & vbCrLf &
                        "如果可能的话，请将所操作的内容、界面截图以及数据发送给如下邮件，以便能早日解决。" & vbCrLf &
                        "Sample Works株式会社" & vbCrLf &
                        "e-mail:" & "support@sampleworks.example" & vbCrLf & vbCrLf & strTgt)

                    ' Stops at the first failure, so lstOut holds entries only for the lines
                    ' before the failed one.
                    Exit For
                End If
                Dim strBuf As String
                ' Each run of control characters (U+0001 to U+001F, U+007F and U+0081 to U+009F)
                ' becomes one space. The "" prefix turns a Nothing result into an empty string.
                strBuf = System.Text.RegularExpressions.Regex.Replace("" + strTgt, "[\u0001-\u001F\u007F\u0081-\u009F]+", " ")
                ' Every whitespace run then collapses to one space. A reply of "a" CR LF "b  c"
                ' becomes "a b  c" after the previous step and "a b c" after this one and the
                ' Trim.
                strBuf = System.Text.RegularExpressions.Regex.Replace("" + strBuf, "\s+", " ")
                strBuf = strBuf.Trim()

                ' A reply made only of control characters or spaces still keeps its slot, as an
                ' empty string.
                If strBuf.Length = 0 Then
                    lstOut.Add("")
                    Continue For
                End If

                lstOut.Add(strBuf)
            End If
        Next

        Return intRtn
    End Function

    '//---------------------------------------------------------------------
    '// 関数説明：AIサービスの開始
    '//---------------------------------------------------------------------
    '// 返り値　：なし
    '//---------------------------------------------------------------------
    '// 機能説明：AIサービスが起動していない場合起動させる
    '//---------------------------------------------------------------------
    '// 引数　　：Window                    oWain    ：Window情報
    '//　　　　：Boolean                   blnTestStart： 
    '//---------------------------------------------------------------------
    '// 備考　　：
    '//---------------------------------------------------------------------
    '//     例）　Call Service_start(oWin, False);
    '//---------------------------------------------------------------------
    Public Shared Sub Service_start(oWin As System.Windows.Forms.IWin32Window, blnTestStart As Boolean)
        ' The engine counts as running when any process matches EXE_NAME without its extension,
        ' wherever that process was launched from.
        Dim processes As Process() = Process.GetProcessesByName(IO.Path.GetFileNameWithoutExtension(clsAILink.EXE_NAME))
        If processes.Length = 0 Then
            Dim strExeFullName As String

            strExeFullName = m_AI_InsFile

            ' Needs m_AI_InsFile set by AI_InstallCheck. An empty or missing path takes the
            ' not-installed branch and sets m_AI_Err to 3.
            If strExeFullName <> "" AndAlso IO.File.Exists(strExeFullName) Then
                ' Process.Start returns without waiting for startup, so the branches below poll
                ' for the process with Service_wait.
                Process.Start(strExeFullName)

                ' With blnTestStart the outcome is always reported: success as a notice, failure
                ' with m_AI_Err 2. Otherwise a message appears only on failure.
                If blnTestStart Then
                    If Service_wait() Then
                        clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.INF, "通知", "Start the AI.")
                    Else
                        m_AI_Err = 2
                        clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.ERR, "中断", "It may not have started properly(AI).")
                    End If
                Else
                    ' Without an owner window the wait is silent. With one, a wait form is shown
                    ' over it during Service_wait, and a failure there sets m_AI_Err to 1 instead
                    ' of 2.
                    If oWin Is Nothing Then
                        If Not Service_wait() Then
                            m_AI_Err = 2
                            clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.ERR, "中断", "It may not have started properly(AI).")
                        End If
                    Else
                        Dim fw As frmWait_CW = Nothing
                        fw = New frmWait_CW(oWin)
                        fw.ShowMsg("AI:处理中．．．", False)
                        fw.Update()
                        If Not Service_wait() Then
                            m_AI_Err = 1
                            clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.ERR, "中断", "It may not have started properly(AI).")
                        End If
                        ' Closed after the wait whether or not the process appeared.
                        fw.Close()
                    End If
                End If
            Else
                m_AI_Err = 3
                clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.ERR, "中断",
                    "AI engine does not exist." & vbCrLf &
                    "Please install the AI engine.")
            End If
        Else
            ' When the engine is already running nothing is started, and only a test start reports
            ' that.
            If blnTestStart Then
                clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.INF, "通知", "AI is starting.")
            End If
        End If
    End Sub

    '//---------------------------------------------------------------------
    '// 関数説明：AIサービスの起動確認
    '//---------------------------------------------------------------------
    '// 返り値　：BOOL
    '//---------------------------------------------------------------------
    '// 機能説明：AIサービスの起動確認
    '//---------------------------------------------------------------------
    '// 引数　　：なし
    '//---------------------------------------------------------------------
    '// 備考　　：
    '//---------------------------------------------------------------------
    '//     例）　Call Service_wait().
    '//---------------------------------------------------------------------
    Public Shared Function Service_wait() As Boolean

        Dim blnRtn As Boolean = False

        ' Checks up to seven times, sleeping one second after each miss. It returns True as soon
        ' as a matching process exists and False after about seven seconds. It confirms only that
        ' the process exists, not that its HTTP endpoint answers.
        For i As Integer = 0 To 6
            Dim processes As Process() = Process.GetProcessesByName(IO.Path.GetFileNameWithoutExtension(clsAILink.EXE_NAME))

            If processes.Length = 0 Then
                System.Threading.Thread.Sleep(1000)
            Else
                blnRtn = True
                Exit For '処理を抜ける
            End If
        Next i

        Return blnRtn

    End Function

    '//---------------------------------------------------------------------
    '// 関数説明：AIサービスの終了
    '//---------------------------------------------------------------------
    '// 返り値　：
    '//---------------------------------------------------------------------
    '// 機能説明：AIサービスの停止
    '//---------------------------------------------------------------------
    '// 引数　　：blnMsgON:
    '//---------------------------------------------------------------------
    '// 備考　　：
    '//---------------------------------------------------------------------
    '//     例）　 Service_end(True);
    '//---------------------------------------------------------------------
    Public Shared Sub Service_end(blnMsgON As Boolean)
        ' Does nothing unless AI_InstallCheck has found the engine path and the file still exists
        ' there.
        If m_AI_InsFile = "" Then Exit Sub

        If System.IO.File.Exists(m_AI_InsFile) Then
            Dim processes As Process() = Process.GetProcessesByName(IO.Path.GetFileNameWithoutExtension(clsAILink.EXE_NAME))
            Dim intCntr As Integer

            intCntr = 0
            ' Kills every process with the engine's name, not only the one started from
            ' m_AI_InsFile, and counts them. The count is 0 when none were running.
            For Each tgtProcess As Process In processes
                tgtProcess.Kill()
                intCntr += 1
            Next
            If blnMsgON Then
                clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.INF, "通知", (intCntr.ToString() & ": " + "AI has ended."))
            End If

            ' Clearing m_AI_Err lets AI_PreCheck and later starts report new failures again.
            m_AI_Err = 0

            Exit Sub
        End If
    End Sub

    '//---------------------------------------------------------------------
    '// 関数説明：AI関連の事前チェック
    '//---------------------------------------------------------------------
    '// 返り値　：なし
    '//---------------------------------------------------------------------
    '// 機能説明：AI関連の事前チェック
    '//---------------------------------------------------------------------
    '// 引数　　：
    '//---------------------------------------------------------------------
    '// 備考　　：
    '//---------------------------------------------------------------------
    '//     例）　Call AI_InstallCheck();
    '//---------------------------------------------------------------------
    Public Shared Sub AI_InstallCheck()

        Dim strInstallPath As String
        Dim strProgramFiles As String
        Dim strProgramFilesX86 As String
        Dim strExceptMsg As String

        strExceptMsg = "请指定可读写的文件夹作为AI引擎安装位置的文件夹。" & vbCrLf &
                "在系统文件夹（ " & ChrW(&H201C) & "C:\Program Files2" & ChrW(&H201D) & "、 " & ChrW(&H201C) & "C:\Program Files（x86）" & ChrW(&H201D) & "）中安装时，无法正常运行。"

        ' Each check starts from no recorded error.
        m_AI_Err = 0

        '   - AIアプリ位置が未設定なら
        If m_AI_InsFile = "" Then
            ' Opens the 64-bit registry view of HKEY_LOCAL_MACHINE, so the same key is found
            ' whether this process runs as 32-bit or 64-bit. A cached, non-empty m_AI_InsFile
            ' skips this lookup.
            Using key32base As Microsoft.Win32.RegistryKey = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry64)
                Dim LocalMachineKey As Microsoft.Win32.RegistryKey = key32base.OpenSubKey("SOFTWARE\TorneTix\PATSTORY_AI")
                If LocalMachineKey Is Nothing Then
                    clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.ERR, "中断",
                                        "AI engine does not exist." & vbCrLf &
                                        "Please install the AI engine.")
                    m_AI_InsFile = ""
                    Exit Sub
                End If

                ' The install folder comes from the key's Path value, and EXE_NAME is appended to
                ' form the full executable path.
                strInstallPath = LocalMachineKey.GetValue("Path")
                m_AI_InsFile = System.IO.Path.Combine(strInstallPath, clsAILink.EXE_NAME)
                LocalMachineKey.Close()
            End Using
        End If

        '   -- AIアプリがあるか
        If Not System.IO.File.Exists(m_AI_InsFile) Then
            clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.ERR, "中断",
                                "AI engine does not exist." & vbCrLf &
                                "Please install the AI engine.")
            m_AI_InsFile = ""
            Exit Sub
        Else
            '   - インストールドフォルダーを取得
            strProgramFiles = System.Environment.GetEnvironmentVariable("ProgramW6432")
            ' ProgramW6432 gives the 64-bit Program Files folder even to a 32-bit process. Where
            ' it is unset, the special folder is used instead.
            If String.IsNullOrEmpty(strProgramFiles) Then strProgramFiles = System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
            strProgramFilesX86 = System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86)

            ' An engine path containing either Program Files folder is rejected and the cached
            ' path is cleared, with a message asking for a writable folder. The match is a
            ' case-sensitive substring test.
            If strProgramFiles <> "" AndAlso m_AI_InsFile.IndexOf(strProgramFiles) > -1 Then
                clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.ERR, "中断", strExceptMsg)
                m_AI_InsFile = ""
                Exit Sub
            ElseIf strProgramFilesX86 <> "" AndAlso m_AI_InsFile.IndexOf(strProgramFilesX86) > -1 Then
                clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.ERR, "中断", strExceptMsg)
                m_AI_InsFile = ""
                Exit Sub
            Else
                '   -- いずれでもない
            End If
        End If


    End Sub

    '//---------------------------------------------------------------------
    '// 関数説明：AI関連の事前チェック
    '//---------------------------------------------------------------------
    '// 返り値　：なし
    '//---------------------------------------------------------------------
    '// 機能説明：AI関連の事前チェック
    '//---------------------------------------------------------------------
    '// 引数　　：
    '//---------------------------------------------------------------------
    '// 備考　　：
    '//---------------------------------------------------------------------
    '//     例）　AI_PreCheck
    '//---------------------------------------------------------------------
    Public Shared Function AI_PreCheck() As Boolean

        Dim blnRtn As Boolean = True
        Dim processes As Process()

        ' m_AI_Err doubles as a reported-already flag. Each problem is shown only while it is 0
        ' and is then set to a code, so repeated calls do not repeat the message.
        If m_AI_InsFile = "" Then
            If m_AI_Err = 0 Then
                clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.ERR, "中断",
                                        "AI engine does not exist." & vbCrLf &
                                        "Please install the AI engine.")
                m_AI_Err = 3
            End If
        Else
            If System.IO.File.Exists(m_AI_InsFile) Then
                processes = Process.GetProcessesByName(IO.Path.GetFileNameWithoutExtension(clsAILink.EXE_NAME))
                ' Returns False only when the executable exists, a matching process is running and
                ' no error is recorded. Every other case returns True.
                If processes.Length > 0 Then
                    If m_AI_Err = 0 Then blnRtn = False
                Else
                    If m_AI_Err = 0 Then
                        clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.WAR, "中断", "可能未正常启动(AI引擎)。")
                        m_AI_Err = 2
                    End If
                End If
            Else
                If m_AI_Err = 0 Then
                    clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.ERR, "中断",
                                            "AI engine does not exist." & vbCrLf &
                                            "Please install the AI engine.")
                    m_AI_Err = 3
                End If
            End If
        End If

        Return blnRtn

    End Function

    '//---------------------------------------------------------------------
    '// 関数説明：AIの単語設定追加
    '//---------------------------------------------------------------------
    '// 返り値　：なし
    '//---------------------------------------------------------------------
    '// 機能説明：AIの単語設定追加へ書き込み
    '//---------------------------------------------------------------------
    '// 引数　　：
    '//---------------------------------------------------------------------
    '// 備考　　：
    '//---------------------------------------------------------------------
    '//     例）　AIAccept_write
    '//---------------------------------------------------------------------
    Public Shared Sub AIAccept_write(oWin As Microsoft.Office.Interop.Word.Window, lstAIAccept As List(Of String))

        Dim wexe As String
        Dim intRtn As Integer
        Dim aryText() As String
        Dim lstAIAcceptRead As List(Of String)
        Dim blnWrite As Boolean
        Dim writebuf As String
        Dim item As String
        Dim item2 As String
        Dim ex As Exception
        Dim i As Integer

        If m_AI_InsFile <> "" Then
            If System.IO.File.Exists(m_AI_InsFile) Then

                blnWrite = False
                Try
                    ' The user dictionary is expected in a dict folder next to the executable.
                    ' That folder is found by deleting EXE_NAME from the cached path.
                    wexe = System.Text.RegularExpressions.Regex.Replace("" + m_AI_InsFile, clsAILink.EXE_NAME, "")
                    wexe = System.IO.Path.Combine(wexe, "dict\user_dict.txt")
                    If System.IO.File.Exists(wexe) Then
                        aryText = System.IO.File.ReadAllLines(wexe, System.Text.Encoding.GetEncoding("UTF-8"))
                        lstAIAcceptRead = New List(Of String)
                        For i = 1 To (aryText.Length - 1)
                            If Not lstAIAccept.Contains(aryText(i)) Then
                                blnWrite = True
                                Exit For
                            Else
                                lstAIAcceptRead.Add(aryText(i))
                            End If
                        Next

                        ' The reverse check catches new entries, so a rewrite happens only when
                        ' the two sets differ, ignoring order and duplicates. For example, file
                        ' lines A, B against a list A, B, C finds C and rewrites the file.
                        If Not blnWrite Then
                            For Each item In lstAIAccept
                                If Not lstAIAcceptRead.Contains(item) Then
                                    blnWrite = True
                                    Exit For
                                End If
                            Next
                        End If
                    Else
                        blnWrite = True
                    End If

                    If blnWrite Then
                        writebuf = clsAILink.ACCEPT1 & vbCrLf

                        For Each item2 In lstAIAccept
                            writebuf += item2 & vbCrLf
                        Next

                        ' Rewrites the whole file as the header plus one entry per line, then
                        ' stops and restarts the engine with one-second pauses. Passing Nothing as
                        ' the owner makes the restart wait without a wait form.
                        System.IO.File.WriteAllText(wexe, writebuf, System.Text.Encoding.GetEncoding("UTF-8"))
                        Service_end(False)
                        System.Threading.Thread.Sleep(1000)
                        Service_start(Nothing, False)
                        System.Threading.Thread.Sleep(1000)
                    End If
                Catch ex
                    clsLog_CW.WriteLog("clsAILink.AIAccept_write", clsLog_CW.ERR_LEVEL.ERR, ex.ToString())
                    clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.ERR, "中断", "File write error.")
                End Try
                intRtn = 1
            End If
        End If

    End Sub
End Class

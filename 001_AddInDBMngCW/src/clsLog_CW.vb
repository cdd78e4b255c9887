' Appends timestamped, tab-separated lines to per-day log files and prunes old dated logs.
' WriteLog and WriteAILog build the same line format and differ only in the file name suffix. Both
' resolve their folder through clsUtil_CW.GetAppUserPath with the shared ProductName. The first
' write in a process triggers ClearnLogFile, and the shared m_blnCleanedOldLog flag keeps later
' writes from repeating the sweep.
Imports System.IO
Imports System.Runtime.InteropServices.Marshal
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Windows.Forms


Public Class clsLog_CW
    Private Const LOG_EXT As String = ".log"
    ''' <summary>
    ''' Set only after a sweep finishes. Both writers call ClearnLogFile outside their Try, so if it
    ''' throws, the flag stays False, the exception reaches that caller, and the next write tries
    ''' again.
    ''' </summary>
    Private Shared m_blnCleanedOldLog As Boolean = False
    Public Enum ERR_LEVEL
        DBG
        INF
        WAR
        ERR
    End Enum
    ''' <summary>
    ''' Read on every write to pick the log folder, so set it before the first log call.
    ''' </summary>
    Public Shared Property ProductName As String = ""
    ''' <summary>
    ''' ログを取り込み。
    ''' </summary>
    ''' <param name="strFuncName">関数の名前</param>
    ''' <param name="errLvl">ログのレベル</param>
    ''' <param name="strMsg">ログのメッセージ</param>
    ''' <remarks></remarks>
    Public Shared Function WriteLog(ByVal strFuncName As String, ByVal errLvl As ERR_LEVEL, ByVal strMsg As String) As String
        Dim strLogFilePath As String
        Dim strToWrite As New StringBuilder()

        If m_blnCleanedOldLog = False Then
            Call ClearnLogFile()
        End If

        Try
            Dim StrAppUserPathName As String = clsUtil_CW.GetAppUserPath(ProductName)

            ' One file per calendar day, named yyyyMMdd.log. Opening the StreamWriter in append
            ' mode keeps the day's earlier lines, and the first write on a new day creates a new
            ' file.
            strLogFilePath = Path.Combine(StrAppUserPathName, Today.ToString("yyyyMMdd") & LOG_EXT)
            '1つのログファイル = 当日分のログ(ver1.2.1)
            Using sw As New StreamWriter(strLogFilePath, True, System.Text.Encoding.GetEncoding("UTF-8"))
                strToWrite.Remove(0, strToWrite.Length)

                strToWrite.Append(Now.ToString("yyyy/MM/dd HH:mm:ss") & vbTab)
                strToWrite.Append(strFuncName & vbTab)
                ' A line looks like timestamp<TAB>function<TAB>[W]<TAB>message. A level outside
                ' the four members adds no tag, which leaves two tabs in a row.
                Select Case errLvl
                    Case ERR_LEVEL.INF
                        strToWrite.Append("[I]")
                    Case ERR_LEVEL.WAR
                        strToWrite.Append("[W]")
                    Case ERR_LEVEL.ERR
                        strToWrite.Append("[E]")
                    Case ERR_LEVEL.DBG
                        strToWrite.Append("[D]")
                End Select
                strToWrite.Append(vbTab & strMsg)

                sw.WriteLine(strToWrite.ToString)
            End Using
            Return strLogFilePath
        Catch ex As Exception
            ' Any failure, such as a locked file or a failed path lookup, shows a message box
            ' instead of throwing, and the empty return marks a line that was not written.
            MessageBox.Show("不能输入记录。", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return ""
        End Try
    End Function
    Public Shared Function WriteAILog(ByVal strFuncName As String, ByVal errLvl As ERR_LEVEL, ByVal strMsg As String) As String
        Dim strLogFilePath As String
        Dim strToWrite As New StringBuilder()

        If m_blnCleanedOldLog = False Then
            Call ClearnLogFile()
        End If

        Try
            Dim StrAppUserPathName As String = clsUtil_CW.GetAppUserPath(ProductName)

            ' Same daily naming with an _AI suffix. ClearnLogFile's eight-digit name check never
            ' matches these names, so they are not pruned.
            strLogFilePath = Path.Combine(StrAppUserPathName, Today.ToString("yyyyMMdd") & "_AI.log")
            '1つのログファイル = 当日分のログ(ver1.2.1)
            Using sw As New StreamWriter(strLogFilePath, True, System.Text.Encoding.GetEncoding("UTF-8"))
                strToWrite.Remove(0, strToWrite.Length)

                strToWrite.Append(Now.ToString("yyyy/MM/dd HH:mm:ss") & vbTab)
                strToWrite.Append(strFuncName & vbTab)
                Select Case errLvl
                    Case ERR_LEVEL.INF
                        strToWrite.Append("[I]")
                    Case ERR_LEVEL.WAR
                        strToWrite.Append("[W]")
                    Case ERR_LEVEL.ERR
                        strToWrite.Append("[E]")
                    Case ERR_LEVEL.DBG
                        strToWrite.Append("[D]")
                End Select
                strToWrite.Append(vbTab & strMsg)

                sw.WriteLine(strToWrite.ToString)
            End Using
            Return strLogFilePath
        Catch ex As Exception
            MessageBox.Show("不能输入记录。", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return ""
        End Try
    End Function

    Private Shared Sub ClearnLogFile()
        ' The cutoff is today minus 30 days. The comparison below is strict, so a file dated
        ' exactly 30 days ago survives and only older ones are deleted.
        Dim strToDeleteDate As String = DateAdd(DateInterval.Day, -30, Today()).ToString("yyyyMMdd")
        '[30]以前の日付
        '　　　　文字列の比較のため、[yyyyMMdd]になります。
        Dim strAllLogFilePathInOneUser As String()
        Dim strLogFilePath As String
        Dim strLogFileNameWithoutExt As String
        Dim strAppUserPathName As String

        strAppUserPathName = clsUtil_CW.GetAppUserPath("") '全てのログファイルを削除するのでユーザーフォルダーは必要ない。

        ' Only *.log files at the top level of that folder are considered.
        strAllLogFilePathInOneUser = clsUtil_CW.GetFilesInDir(strAppUserPathName, "*" & LOG_EXT, SearchOption.TopDirectoryOnly)
        With strAllLogFilePathInOneUser
            For Each strLogFilePath In strAllLogFilePathInOneUser
                strLogFileNameWithoutExt = Path.GetFileNameWithoutExtension(strLogFilePath)
                ' Concatenating with "" guards against Nothing. Names that are not exactly eight
                ' digits, such as yyyyMMdd_AI, are skipped.
                If Regex.IsMatch("" & strLogFileNameWithoutExt, "^\d{8}$") = True Then
                    ' Fixed-width digit strings compare left to right, year then month then day,
                    ' in the same order as the dates they spell. For example, a name with month 09
                    ' sorts below one with month 10 in the same year.
                    If strLogFileNameWithoutExt < strToDeleteDate Then
                        Try
                            ' Every exception is swallowed, so one file that cannot be deleted
                            ' does not stop the sweep.
                            Call clsUtil_CW.DeleteFile(strLogFilePath, True)
                        Catch EX As Exception
                            '[30]を以前の日付ログファイルが存在しない場合がある。
                        End Try
                    End If
                End If
            Next strLogFilePath
        End With
        m_blnCleanedOldLog = True

    End Sub

End Class

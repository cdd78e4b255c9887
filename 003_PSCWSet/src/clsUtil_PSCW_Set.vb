Imports System.Text
Imports System.IO

Public Class clsUtil_PSCW_Set

#Region "定数宣言"
    ''' <summary>
    ''' Appended to the yyyyMMdd date string to name one file per day, so every call on the same day
    ''' appends to the same file.
    ''' </summary>
    Private Const LOG_EXT As String = ".log"
    ''' <summary>
    ''' Encoding name passed to Encoding.GetEncoding on every write, so all lines in a day's file
    ''' share one encoding.
    ''' </summary>
    Private Const TEXT_ENCODE As String = "Shift_JIS"
#End Region

#Region "列挙型定義"
    'ログのレベル
    Public Enum ERR_LEVEL
        DBG
        INF
        WAR
        ERR
    End Enum
#End Region

#Region "パブリック関数"
    ''' <summary>
    ''' Returns the log file path, or "" when writing failed.
    ''' </summary>
    Public Shared Function WriteLog(ByVal strLogDir As String, ByVal strFuncName As String, _
       ByVal errLvl As ERR_LEVEL, ByVal strMsg As String) As String
        Dim strLogFile As String                                '出力ログファイル
        Dim sbMsg As New StringBuilder

        Try

            '日付別にファイルを作成
            strLogFile = System.IO.Path.Combine(strLogDir, Today.ToString("yyyyMMdd") & LOG_EXT)
            '追記モードで書き込み
            Using objStreamWriter As New StreamWriter(strLogFile, True, System.Text.Encoding.GetEncoding(TEXT_ENCODE))
                ' Clears the builder so the written line holds only this entry's fields.
                sbMsg.Remove(0, sbMsg.Length)
                ' Each line is timestamp, function name, level tag and message, separated by tabs.
                sbMsg.Append(Now.ToString("yyyy/MM/dd HH:mm:ss") & vbTab)
                sbMsg.Append(strFuncName & vbTab)
                ' A value outside the four defined levels matches no case, so the tag field stays
                ' empty between its two tabs.
                Select Case errLvl
                    Case ERR_LEVEL.INF
                        sbMsg.Append("[I]")
                    Case ERR_LEVEL.WAR
                        sbMsg.Append("[W]")
                    Case ERR_LEVEL.ERR
                        sbMsg.Append("[E]")
                    Case ERR_LEVEL.DBG
                        sbMsg.Append("[D]")
                End Select
                sbMsg.Append(vbTab & strMsg)
                objStreamWriter.WriteLine(sbMsg.ToString)
            End Using
            ' Set only after the Using block has closed the writer without error, so a non-empty
            ' return means the line was written.
            WriteLog = strLogFile
        Catch ex As Exception
            'ログ書き込み失敗
            Console.WriteLine(strMsg)
            Console.WriteLine("ログを書き込むことができません。")
            WriteLog = ""
        End Try

    End Function

#End Region

#Region "プライベート関数"

#End Region
End Class

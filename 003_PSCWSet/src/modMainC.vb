' Console installer for a Word add-in. It unpacks the zip archive shipped beside the executable
' into an AddIn folder under the user's Documents, enables the add-in in the current user's
' registry, then runs the extracted setup.exe and returns its exit code. Any exception is logged
' under the same Documents folder and becomes exit code 1.
Imports System.IO
Imports System.IO.Compression
Imports Microsoft.Win32
Imports System.Diagnostics.Process
Imports System.Diagnostics

Module modMainC

#Region "定数定義"
    ' データファイル名
    Private Const DATA_FILE As String = "PSCW.dat"

    ' 会社名
    Private Const GRP_NAME As String = "PatStoryCW"

    ' アプリケーション名
    Private Const APP_NAME As String = "PatStoryCW"

    Private Const REG_KEY_ADD_IN As String = "SoftWare\Microsoft\Office\Word\Addins\PatStoryCW"
    Private Const REG_LOAD_BHV As String = "LoadBehavior"
    Private Const ADDIN_FOLDER As String = "AddIn"
    Private Const SET_UP_EXE As String = "setup.exe"

    '戻り値
    Private Const STAT_ERR As Integer = 1
    Private Const STAT_OK As Integer = 0

#End Region

#Region "メイン処理"
    Function Main(ParamArray arg() As String) As Integer
        Dim strLogDir As String = ""
        Try
            Console.WriteLine("We are preparing to install the add-in.")

            Dim strDataFile As String = System.IO.Path.Combine( _
            System.AppDomain.CurrentDomain.BaseDirectory, DATA_FILE)

            ' Log出力のために個人フォルダを使う 
            strLogDir = System.IO.Path.Combine( _
                Environment.GetFolderPath(Environment.SpecialFolder.Personal), My.Application.Info.CompanyName)
            ' The resulting folder is Documents\<company name>\PatStoryCW, which the Catch block
            ' also uses as the log location.
            strLogDir = Path.Combine(strLogDir, APP_NAME)

            ' アドインのディレクトリを作成
            Dim strDestDir As String
            strDestDir = System.IO.Path.Combine(strLogDir, ADDIN_FOLDER)

            System.IO.Directory.CreateDirectory(strDestDir)

            '初期化ファイル iniの登録
            Call SetCorpPKeyC.SetCorporatePKey(APP_NAME)
            '''''''''''''
            '   Zip解凍
            '''''''''''''
            Dim aryFiles As String() = Directory.GetFiles(strDestDir, "*.*", SearchOption.AllDirectories)
            Dim strFile As String
            For Each strFile In aryFiles
                Try
                    ' Read-only flags left by an earlier install are cleared so the overwriting
                    ' copy below can replace those files. A file whose attributes cannot be
                    ' changed is skipped.
                    File.SetAttributes(strFile, File.GetAttributes(strFile) And Not FileAttributes.ReadOnly)
                Catch ex As Exception

                End Try
            Next

            '一時フォルダ作成
            Using objTempFolder As New TempFolder
                Dim strTemp As String
                ' ExtractToDirectory does not overwrite existing files. The archive is therefore
                ' extracted into this fresh temp folder and then copied over the destination with
                ' overwrite on. The temp folder is deleted when the Using block ends.
                strTemp = objTempFolder.CurrentPath

                'A. 一時フォルダに一旦解凍
                ZipFile.ExtractToDirectory(strDataFile, strTemp)

                'B. 一時フォルダから移動
                My.Computer.FileSystem.CopyDirectory(strTemp, strDestDir, True)
            End Using

            'アドインの登録
            Using regCurrentUser As RegistryKey = Registry.CurrentUser.OpenSubKey(REG_KEY_ADD_IN, True)

                ' OpenSubKey returns Nothing when the key is absent; no value is written then, and
                ' installation continues.
                If Not regCurrentUser Is Nothing Then
                    '起動時に読み込むよう設定する
                    regCurrentUser.SetValue(REG_LOAD_BHV, 3)
                    regCurrentUser.Close()
                End If
            End Using

            Console.WriteLine("Launch the add-in installer.")

            '登録ツール（setup.exe)を実行する
            Dim strCmd As String
            strCmd = System.IO.Path.Combine(strDestDir, SET_UP_EXE)

            Dim objProcess As Process = System.Diagnostics.Process.Start(strCmd)
            ' Main blocks until setup.exe finishes, and that process's exit code becomes this
            ' program's exit code.
            objProcess.WaitForExit()
            Dim ret = objProcess.ExitCode
            Return ret

        Catch ex As Exception
            clsUtil_PSCW_Set.WriteLog(strLogDir, "modMain.Main", clsUtil_PSCW_Set.ERR_LEVEL.ERR, ex.ToString)
            Console.WriteLine("A system error has occurred. Cancel the installation.")
            Return STAT_ERR
        End Try
    End Function
#End Region

End Module

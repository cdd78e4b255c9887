' Creates a uniquely named working directory under the system temp folder and deletes it on
' disposal. GetTempFolder first creates a dummy temp file to reserve a unique name, then makes the
' directory beside it. CurrentPath and ID call GetTempFolder lazily when nothing exists yet, and
' CopyFile goes through CurrentPath. RemoveTempFolder removes the dummy file and the directory
' together.
Imports System.IO

Public Class TempFolder
    Implements IDisposable

    Private m_strPath As String = ""        '自作フォルダ名
    Private m_strDummyFile As String = ""   'フォルダのキー作成用ダミーファイル
    Private m_blnDisposed As Boolean = False

    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not m_blnDisposed Then
            If disposing Then
            End If
            RemoveTempFolder()
            m_blnDisposed = True
        End If
    End Sub

    ''' <summary>
    ''' 現在のフォルダパス
    ''' </summary>
    Public ReadOnly Property CurrentPath() As String
        Get
            ' Reading this property on a fresh instance creates the directory on disk.
            If m_strPath = "" Then
                CurrentPath = GetTempFolder()
            Else
                CurrentPath = m_strPath
            End If
        End Get
    End Property

    ''' <summary>
    ''' フォルダの識別ID
    ''' </summary>
    Public ReadOnly Property ID() As String
        Get
            '初期化チェック
            If m_strDummyFile = "" Then GetTempFolder()

            ' The ID is the dummy file's name without its extension, the same stem the folder name
            ' begins with.
            Return Path.GetFileNameWithoutExtension(m_strDummyFile)
        End Get
    End Property

    ''' <summary>
    ''' 一時フォルダの取得
    ''' </summary>
    Public Function GetTempFolder() As String
        Call RemoveTempFolder()

        m_strDummyFile = Path.GetTempFileName()
        ' The dummy file already occupies its own path, so the folder name appends the current
        ' time. For example, at 14:30:05 the suffix is "143005".
        m_strPath = m_strDummyFile & Now.ToString("HHmmss")
        Directory.CreateDirectory(m_strPath)

        Return m_strPath
    End Function

    ''' <summary>
    ''' ファイルのコピー
    ''' </summary>
    ''' <returns>コピーされたファイル</returns>
    Public Function CopyFile(ByVal strSrcFile As String, Optional ByVal strSaveFileName As String = "") As String
        If strSaveFileName = "" Then strSaveFileName = Path.GetFileName(strSrcFile)

        Dim strDist As String = Path.Combine(CurrentPath, strSaveFileName)
        ' A file of the same name already in the folder is overwritten.
        File.Copy(strSrcFile, strDist, True)

        Return strDist
    End Function

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(ByVal disposing As Boolean) に記述します。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' テンポラリフォルダの削除
    ''' </summary>
    Private Sub RemoveTempFolder()
        Try
            If m_strDummyFile <> "" AndAlso File.Exists(m_strDummyFile) Then File.Delete(m_strDummyFile)
        Catch ex As Exception
        End Try

        Try
            If m_strPath <> "" AndAlso Directory.Exists(m_strPath) Then Directory.Delete(m_strPath, True)
        Catch ex As Exception
        End Try
    End Sub
End Class

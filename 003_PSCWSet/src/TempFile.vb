' Owns one temporary file for the lifetime of an instance. Construction creates an empty file in
' the system temp folder and can fill it by copying or moving an existing file, and disposal
' deletes it. GetTempFile and DeleteTempFile share m_strFileName, so requesting a new file always
' removes the previous one first.
Imports System.IO

Public Class TempFile
    Implements IDisposable

    Private m_strFileName As String = ""
    Private m_blnDisposed As Boolean = False

    ''' <summary>
    ''' Deletion runs whether or not disposing is True, and the flag turns any second Dispose call
    ''' into a no-op.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not m_blnDisposed Then
            If disposing Then
            End If
            DeleteTempFile()
            m_blnDisposed = True
        End If
    End Sub

    Public ReadOnly Property FileName() As String
        Get
            Return m_strFileName
        End Get
    End Property

    Public Sub New(Optional ByVal strFile As String = "", Optional ByVal blnMove As Boolean = False)
        '初期化
        Call GetTempFile()

        '任意のファイル名が指定されている場合、そのファイルを一時ファイルにコピーする
        If strFile <> "" AndAlso File.Exists(strFile) Then
            If blnMove Then
                '既存ファイルの移動
                File.Delete(m_strFileName)
                ' File.Move fails when the destination exists, which is why the empty file just
                ' created by GetTempFile was deleted first; afterwards the source file no longer
                ' exists.
                File.Move(strFile, m_strFileName)
            Else
                '既存ファイルのコピー
                File.Copy(strFile, m_strFileName, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' テンポラリファイル名の取得
    ''' </summary>
    Public Function GetTempFile() As String
        Call DeleteTempFile()

        m_strFileName = Path.GetTempFileName()
        Return m_strFileName
    End Function

    ''' <summary>
    ''' テンポラリファイルの存在チェック
    ''' </summary>
    Public Function ExistTempFile() As Boolean
        Return m_strFileName <> "" AndAlso File.Exists(m_strFileName)
    End Function

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(ByVal disposing As Boolean) に記述します。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' テンポラリファイルの削除
    ''' </summary>
    Private Sub DeleteTempFile()
        ' Any exception from deleting is caught and ignored, so Dispose does not throw from here.
        Try
            If m_strFileName <> "" AndAlso File.Exists(m_strFileName) Then
                File.Delete(m_strFileName)
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class

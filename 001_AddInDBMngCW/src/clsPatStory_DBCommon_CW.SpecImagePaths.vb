''' <summary>
''' 明細書例文の図のフォルダ（001 の取込と 002 の表示が同じ場所を使う。002 にもリンクする）
''' </summary>
Partial Public Class clsPatStory_DBCommon_CW

    '-----------------------------------------------------------------------------
    '   明細書例文格納用PICフォルダ folder/headerID/
    '-----------------------------------------------------------------------------

    Public Shared Function GetSpecImgPath(strBasePath As String,
                                           intHeaderID As Integer,
                                           strFileName As String,
                                           Optional blnCreateSubDir As Boolean = False) As String

        Dim subFolder As String = CStr(GetSpecImgSubFolder(strBasePath, intHeaderID))

        If blnCreateSubDir Then

            clsUtil_CW.CreateDir(subFolder)

        End If

        Return IO.Path.Combine(subFolder, strFileName)

    End Function
    Public Shared Function GetSpecImgSubFolder(strBasePath As String,
                                           intHeaderID As Integer) As Object

        Return IO.Path.Combine(strBasePath, intHeaderID.ToString)

    End Function

    '-----------------------------------------------------------------------------
    '   明細書例文格納用PICディレクトリ
    '   （明細書例分データベース名 + ".images"）
    '-----------------------------------------------------------------------------

    ''' <summary>
    ''' The image folder sits beside the database and has the database's name without its extension,
    ''' plus ".images". For example, dir\spec.dbf gives dir\spec.images. A bare file name has an
    ''' empty directory part, so the result is relative to the current directory.
    ''' </summary>
    Public Shared Function GetSpecImgBasePath(strMDBFile As String) As String

        Return IO.Path.Combine(IO.Path.GetDirectoryName(strMDBFile),
                               IO.Path.GetFileNameWithoutExtension(strMDBFile) & ".images")

    End Function

End Class

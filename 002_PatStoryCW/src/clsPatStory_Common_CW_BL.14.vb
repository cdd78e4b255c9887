Option Strict Off
Option Explicit On

Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Partial Public Class clsPatStory_Common_CW_BL

    ''' <summary>
    ''' 語句抽出の除外語の種類（除外語一覧と末尾語一覧）
    ''' </summary>
    Public Enum CLAIM_EXCEPT_TYPE As Integer
        ExceptWord = ClaimWordsInfo.EXCEPT_TYPE.Include     '語句に含まれる除外語
        SUFFIX = ClaimWordsInfo.EXCEPT_TYPE.Finish          '語句の末尾の除外語
    End Enum

    Partial Public Class ClaimWordsInfo

        ''' <summary>
        ''' 除外語の語彙の種類
        ''' </summary>
        Public Enum WORD_TYPE
            関連要注意語彙
        End Enum

        ''' <summary>
        ''' システム除外語の分類
        ''' </summary>
        Private Enum pintWordClass As Integer
            wordClassOther = EXCEPT_TYPE.Include    '語句に含まれる語
            wordClassTwo = EXCEPT_TYPE.Finish       '方位詞など語句の末尾の語
        End Enum

        ''' <summary>
        ''' 用語（受容語）テーブル
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal blnAddProgrammedWord As Boolean) As DataTable
            Get
                Return dtAccept(blnAddProgrammedWord)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' 白黒画像（ほぼ黒か白の値だけでできている）かどうか
    ''' </summary>
    Public Shared Function IsBlackWhite(bmpOrg As Bitmap) As Boolean
        Dim blnResult As Boolean
        Using bmpWork As Bitmap = CType(bmpOrg.Clone(), Bitmap)
            Dim bmpData As BitmapData
            Dim bytData() As Byte
            Dim intCount, intHeight, intTotal, intStride As Integer
            Dim intWidth As Integer = bmpWork.Width
            intHeight = bmpWork.Height
            Dim ptr As IntPtr
            Dim rect As New Rectangle(0, 0, intWidth, intHeight)
            bmpData = bmpWork.LockBits(rect, ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb)
            intStride = bmpData.Stride
            ReDim bytData(intStride * intHeight - 1)
            ptr = bmpData.Scan0
            Marshal.Copy(ptr, bytData, 0, intStride * intHeight)
            bmpWork.UnlockBits(bmpData)
            intTotal = bytData.Length
            intCount = bytData.Where(New Func(Of Byte, Boolean)(AddressOf cz)).Count()
            blnResult = intCount / intTotal > 0.85
        End Using
        Return blnResult
    End Function

    ''' <summary>
    ''' 黒または白に近い値か
    ''' </summary>
    Private Shared Function cz(ByVal bytValue As Byte) As Boolean
        Return bytValue < &H20 OrElse bytValue > &HDF
    End Function

End Class

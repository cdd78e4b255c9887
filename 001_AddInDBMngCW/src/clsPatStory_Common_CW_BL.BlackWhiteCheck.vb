Option Strict Off
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Partial Public Class clsPatStory_Common_CW_BL

    Partial Public Class ClaimWordsInfo
        ''' <summary>
        ''' システム除外語の分類（除外語の種類の値で登録する）
        ''' </summary>
        Private Enum pintWordClass As Integer
            wordClassOther = EXCEPT_TYPE.Include    '語句に含まれる語
            wordClassTwo = EXCEPT_TYPE.Finish       '方位詞など語句の末尾の語
        End Enum
    End Class

    ''' <summary>
    ''' Returns True when more than 85% of the locked bytes are near black or white. The count includes every
    ''' colour channel and the row padding. The work is done on a clone so that the caller's bitmap
    ''' is never locked.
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
            intCount = bytData.Where(New Func(Of Byte, Boolean)(AddressOf IsNearBlackOrWhite)).Count()
            blnResult = intCount / intTotal > 0.85
        End Using
        Return blnResult
    End Function

    ''' <summary>
    ''' 黒または白に近い値か
    ''' </summary>
    Private Shared Function IsNearBlackOrWhite(ByVal bytValue As Byte) As Boolean
        Return bytValue < &H20 OrElse bytValue > &HDF
    End Function

End Class

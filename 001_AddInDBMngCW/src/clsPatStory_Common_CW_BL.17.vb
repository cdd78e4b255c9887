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

    Partial Public Class SignNumSortKey
        ''' <summary>
        ''' 生成元の符号の文字列（図番号などの表示用）
        ''' </summary>
        Public Function GetNumText() As String
            Return m_strBaseSignNum
        End Function
    End Class

    Partial Public Class PatentDocImage
        ''' <summary>図の番号（符号を図と対応付ける）</summary>
        Public Property FigIndex As Integer
        ''' <summary>符号のフォントスタイル</summary>
        Public Property FontStyle As FontStyle
    End Class

    ''' <summary>
    ''' 黒または白に近い値か
    ''' </summary>
    Private Shared Function cz(ByVal bytValue As Byte) As Boolean
        Return bytValue < &H20 OrElse bytValue > &HDF
    End Function

End Class

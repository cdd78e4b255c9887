Partial Public Class clsPatStory_Common_CW_BL

    Partial Public Class SignNumSortKey
        ''' <summary>
        ''' 生成元の符号の文字列（図番号などの表示用）
        ''' </summary>
        Public Function GetNumText() As String
            ' The field is returned unchanged, without trimming or splitting it into the numeric
            ' and alphabetic parts that CompareTo uses for ordering.
            Return m_strBaseSignNum
        End Function
    End Class

    Partial Public Class PatentDocImage
        ''' <summary>図の番号（符号を図と対応付ける）</summary>
        Public Property FigIndex As Integer
        ''' <summary>符号のフォントスタイル</summary>
        Public Property FontStyle As FontStyle
    End Class

End Class

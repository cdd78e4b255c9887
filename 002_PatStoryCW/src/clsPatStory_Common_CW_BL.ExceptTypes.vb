Option Strict Off
Option Explicit On

Partial Public Class clsPatStory_Common_CW_BL

    ''' <summary>
    ''' 語句抽出の除外語の種類（除外語一覧と末尾語一覧）
    ''' </summary>
    Public Enum CLAIM_EXCEPT_TYPE As Integer
        ''' <summary>
        ''' Each value comes from ClaimWordsInfo.EXCEPT_TYPE, so a cast between the two enums keeps
        ''' its meaning: ExceptWord is Include and SUFFIX is Finish.
        ''' </summary>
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
        ''' 用語（受容語）テーブル
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal blnAddProgrammedWord As Boolean) As DataTable
            Get
                ' As the default property, this lets an instance be indexed directly, as
                ' info(True), and the flag is passed straight to dtAccept.
                Return dtAccept(blnAddProgrammedWord)
            End Get
        End Property

    End Class

End Class

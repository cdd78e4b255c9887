Option Strict Off
Option Explicit On

Partial Public Class clsPatStory_DocCommon_CW

    ''' <summary>空白文字（正規表現の文字クラス内で使う）</summary>
    Private Const ELEMENT_BLANK As String = "\s　"

    '出願書類の項目ID・書類名
    Private Const ITEM_NAME_APPLICATION_DOC As String = "DOC_LIST"
    Private Const ITEM_NAME_APPLICATION_QUOTED_DEF As String = "QUOTED_DEF"
    Private Const ITEM_NAME_APPLICATION_SEIRI_NO_PRIORITY As String = "PRIORITY"
    Private Const ITEM_NAME_APPLICATION_NAYBE_BOT As String = "NAYBE_BOT"
    Private Const ITEM_NAME_APPLICATION_FEE As String = "FEE"
    Private Const ITEM_NAME_APPLICATION_PAYMENT_YEAR As String = "PAYMENT_YEAR"
    Private Const DOC_NAME_APPLICATION As String = "申请书"

    Partial Public Class DocData

        '書類ID
        Private Const DOC_ID_APPLICATION As String = "APPLICATION"
        ''' <summary>
        ''' LoadData passes these IDs to SetDocBody for gazette text, and GetDocText reads each
        ''' part's body by them.
        ''' </summary>
        Private Const DOC_ID_SPECIFICATION As String = "SPECIFICATION"
        Private Const DOC_ID_CLAIM As String = "CLAIM"
        Private Const DOC_ID_SUMMARY As String = "SUMMARY"

        '保存データの列名（SaveData が書く列）
        Private Const COL_ID As String = "ID"
        ''' <summary>
        ''' LoadData also reads ID and TEXT from body and memo rows, and MAJOR and MINOR from the
        ''' first version row to build the version that picks the loading path.
        ''' </summary>
        Private Const COL_TEXT As String = "TEXT"
        Private Const COL_IDX As String = "IDX"
        Private Const COL_DOC_ID As String = "DOC_ID"
        Private Const COL_MAJOR As String = "MAJOR"
        Private Const COL_MINOR As String = "MINOR"

        ''' <summary>
        ''' 表等のテキスト範囲の種類（表等のIDと同じ値）
        ''' </summary>
        Private Enum ENM_TBL_ETC_AREA_TYPE As Integer
            ''' <summary>
            ''' LoadData compares a text-area row's ID with these values, so a row attaches only to
            ''' an image whose ID equals its type; any other ID is skipped.
            ''' </summary>
            Exponent = clsPatStory_Common_CW_BL.TABLE_ETC.Table     '表の数値（指数・単位）
            SignArea = clsPatStory_Common_CW_BL.TABLE_ETC.Chem      '化学式などの符号
        End Enum

        ''' <summary>
        ''' 図として数える画像（画像ファイルがあるもの）
        ''' </summary>
        Private Shared Function RequiredImage(ByVal img As DocDataImage) As Boolean
            ' A Nothing image returns False rather than throwing.
            Return img IsNot Nothing AndAlso img.ExistImage
        End Function

    End Class

    Partial Public Class ImageInfo

        '画像の解像度（4.8より前のデータには無いことがある）
        Friend m_resolutionX As Single? = Nothing
        ''' <summary>
        ''' For data below version 4.8, LoadData drops any figure or table image whose X or Y
        ''' resolution is Nothing.
        ''' </summary>
        Friend m_resolutionY As Single? = Nothing

    End Class

End Class

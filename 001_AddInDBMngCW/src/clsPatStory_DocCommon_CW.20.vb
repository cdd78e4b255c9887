Option Strict Off
Option Explicit On

Imports System.Drawing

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

    ''' <summary>
    ''' 項目区切りの1回目の対象：他の項目とキーワードを共有していないキーワード行
    ''' </summary>
    Private Shared Function AdrRangeKeyWordWhereFn1(ByVal drKeyWord As DataRow) As Boolean
        Return Not AdrRangeKeyWordWhereFn2(drKeyWord)
    End Function

    ''' <summary>
    ''' 項目区切りの2回目の対象：他の項目とキーワードを共有している（SAME_ITEM_IDで参照されている）キーワード行
    ''' </summary>
    Private Shared Function AdrRangeKeyWordWhereFn2(ByVal drKeyWord As DataRow) As Boolean
        Dim strID As String = "" & drKeyWord("ID")
        Return m_dtDocKeyword.Rows.Cast(Of DataRow)().Any(Function(r) "" & r("SAME_ITEM_ID") = strID)
    End Function

    ''' <summary>
    ''' 項目IDとして有効なもの（空でないもの）
    ''' </summary>
    Private Shared Function LstParentItemIdWhereFn(ByVal strID As String) As Boolean
        Return strID <> ""
    End Function

    ''' <summary>
    ''' 区切りタグの項目ID（strg）を含む項目として登録されたキーワード共有項目の検索条件
    ''' </summary>
    Private Class AnonymousClass_strd
        Public strg As String

        Public Function SameItemIdPreFn(ByVal item As SameItemID) As Boolean
            Return item.IncludeOtherID = strg
        End Function
    End Class

    Partial Public Class DocData

        '文書の先頭行キーワード種別
        Public Const KEYTYPE_FIRSTLINE As String = "FIRSTLINE"

        '書類ID
        Private Const DOC_ID_APPLICATION As String = "APPLICATION"
        Private Const DOC_ID_SPECIFICATION As String = "SPECIFICATION"
        Private Const DOC_ID_CLAIM As String = "CLAIM"
        Private Const DOC_ID_SUMMARY As String = "SUMMARY"

        '保存データの列名（SaveData が書く列）
        Private Const COL_ID As String = "ID"
        Private Const COL_TEXT As String = "TEXT"
        Private Const COL_IDX As String = "IDX"
        Private Const COL_DOC_ID As String = "DOC_ID"
        Private Const COL_MAJOR As String = "MAJOR"
        Private Const COL_MINOR As String = "MINOR"

        ''' <summary>
        ''' 表等のテキスト範囲の種類（表等のIDと同じ値）
        ''' </summary>
        Private Enum ENM_TBL_ETC_AREA_TYPE As Integer
            Exponent = clsPatStory_Common_CW_BL.TABLE_ETC.Table     '表の数値（指数・単位）
            SignArea = clsPatStory_Common_CW_BL.TABLE_ETC.Chem      '化学式などの符号
        End Enum

        ''' <summary>
        ''' 共通文書データ行の画像種別を取得する
        ''' </summary>
        Private Function GetImageType(ByVal dr As DataRow) As clsPatStory_Common_CW_BL.IMAGE_TYPE
            Select Case "" & dr("ID")
                Case "FIGURE"
                    Return clsPatStory_Common_CW_BL.IMAGE_TYPE.Figure
                Case "TABLE"
                    Return clsPatStory_Common_CW_BL.IMAGE_TYPE.Table
                Case "CHEM"
                    Return clsPatStory_Common_CW_BL.IMAGE_TYPE.Chem
                Case "MATH"
                    Return clsPatStory_Common_CW_BL.IMAGE_TYPE.Math
            End Select
            Return clsPatStory_Common_CW_BL.IMAGE_TYPE.OtherDoc
        End Function

        ''' <summary>
        ''' 図として数える画像（画像ファイルがあるもの）
        ''' </summary>
        Private Shared Function RequiredImage(ByVal img As DocDataImage) As Boolean
            Return img IsNot Nothing AndAlso img.ExistImage
        End Function

    End Class

    Partial Public Class ImageInfo

        '画像の解像度（4.8より前のデータには無いことがある）
        Friend m_resolutionX As Single? = Nothing
        Friend m_resolutionY As Single? = Nothing

        Public Sub New(ByVal imgType As clsPatStory_Common_CW_BL.IMAGE_TYPE, ByVal strFile As String, ByVal fmt As IMAGE_FORMAT_TYPE, ByVal intCutOffPercent As Integer, ByVal blnConvImageFormat As Boolean)
            InitLists()
            SetInit(imgType, strFile, fmt, intCutOffPercent, blnConvImageFormat)
        End Sub

        Public Sub New(ByVal imgType As clsPatStory_Common_CW_BL.IMAGE_TYPE, ByVal tmpFile As clsUtil_CW.TempFile, ByVal fmt As IMAGE_FORMAT_TYPE, ByVal intCutOffPercent As Integer, ByVal blnConvImageFormat As Boolean)
            InitLists()
            SetInit(imgType, tmpFile, fmt, intCutOffPercent, blnConvImageFormat)
        End Sub

        Private Sub InitLists()
            m_lstFigureSignAreas = New List(Of clsPatStory_Common_CW_BL.FigureSignAreas)
            m_lstTextColor = New List(Of clsPatStory_Common_CW_BL.HilightTextColor.TEXT_COLOR)
            m_intShowRatio = SHOW_RATIO_DEFAULT
            m_blnAllowCheckSign = True
        End Sub

        ''' <summary>
        ''' 表示用画像を作成する（符号領域の色付け、表等の数値の強調、指定範囲の枠）
        ''' </summary>
        Private Function GetDisplayImage(ByVal htc As clsPatStory_Common_CW_BL.HilightTextColor, ByVal blnHilightTableNum As Boolean, ByVal arec() As Rectangle) As Bitmap
            If Not Me.ExistImage Then
                Return Nothing
            End If

            Dim bmp As Bitmap
            ' ファイルをロックしないように複写する
            Using bmpFile As New Bitmap(If(m_tmpDispFile, m_tmpOrgFile).FileName)
                bmp = New Bitmap(bmpFile)
            End Using

            Using g As Graphics = Graphics.FromImage(bmp)
                m_lstTextColor.Clear()
                For Each fsa As clsPatStory_Common_CW_BL.FigureSignAreas In m_lstFigureSignAreas
                    Dim clr As Color = Color.Empty
                    If htc IsNot Nothing Then
                        Dim tc As clsPatStory_Common_CW_BL.HilightTextColor.TEXT_COLOR = htc.GetTextColor(fsa.Sign)
                        m_lstTextColor.Add(tc)
                        clr = tc.BackColor
                    ElseIf blnHilightTableNum AndAlso (fsa.Exponent <> "" OrElse fsa.Unit <> "") Then
                        clr = Color.Yellow
                    End If
                    If clr <> Color.Empty Then
                        Using br As New SolidBrush(Color.FromArgb(128, clr))
                            For Each rec As Rectangle In fsa.SignAreaList
                                g.FillRectangle(br, rec)
                            Next
                        End Using
                    End If
                Next

                If arec IsNot Nothing Then
                    Using pen As New Pen(Color.Red, 2)
                        For Each rec As Rectangle In arec
                            g.DrawRectangle(pen, rec)
                        Next
                    End Using
                End If
            End Using

            clsPatStory_Common_CW_BL.RotateImage(bmp, clsPatStory_Common_CW_BL.AngleToRotationFrom0(m_angDisplay))
            Return bmp
        End Function

    End Class

End Class

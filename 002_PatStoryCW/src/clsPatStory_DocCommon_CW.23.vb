Option Strict Off
Option Explicit On

Imports System.Text.RegularExpressions

Partial Public Class clsPatStory_DocCommon_CW

    '共通の項目ID
    '願書の項目ID
    Public Const ID_APPLICATION As String = "DOC_APPLICATION"
    '文献情報の項目ID
    Public Const ID_BIBLIOGRAPHY As String = "BIBLIOGRAPHY"
    '具体实施方式の項目ID
    Public Const ITEM_FORM As String = "FORM"

    ''' <summary>
    ''' 明細書項目のブロック種別（符号の説明を持つ項目）
    ''' </summary>
    Public Enum BlockType_Spec As Integer
        OTHER
        EXPLANATION_OF_SIGN
        REFERENCE_SIGNS_LIST
        TECHNICAL_TERMS
    End Enum

    ''' <summary>
    ''' 要約書項目のブロック種別（符号の説明を持つ項目）
    ''' </summary>
    Public Enum BlockType_Sum As Integer
        OTHER
        EXPLANATION_OF_SIGN
        REFERENCE_SIGNS_LIST
        TECHNICAL_TERMS
    End Enum

    ''' <summary>
    ''' 項目番号の種類
    ''' </summary>
    Public Enum PS_Item_Type As Integer
        PSCLM       '請求項
    End Enum

    ''' <summary>
    ''' 項目IDからブロック種別を取得する（明細書・要約書共通の値）
    ''' </summary>
    Friend Shared Function GetBlockType(ByVal strID As String) As Integer
        Select Case strID
            Case "SIGN"
                Return BlockType_Spec.EXPLANATION_OF_SIGN
            Case "REFERENCE_SIGNS_LIST"
                Return BlockType_Spec.REFERENCE_SIGNS_LIST
            Case "TECHNICAL_TERMS"
                Return BlockType_Spec.TECHNICAL_TERMS
        End Select
        Return BlockType_Spec.OTHER
    End Function

    ''' <summary>
    ''' NULL・Nothingを空文字に変換する
    ''' </summary>
    Public Shared Function NZ(ByVal objValue As Object) As String
        If objValue Is Nothing OrElse IsDBNull(objValue) Then
            Return ""
        End If
        Return CStr(objValue)
    End Function

    ''' <summary>
    ''' 一致した文字列を取り除く（Regex.Replace用）
    ''' </summary>
    Private Shared Function RemoveMatchString(ByVal m As Match) As String
        Return ""
    End Function

    ''' <summary>
    ''' 他の項目にキーワードを共有されていない（SAME_ITEM_IDで参照されていない）キーワード行
    ''' </summary>
    Private Shared Function FuncHeydKeyWord(ByVal drKeyWord As DataRow) As Boolean
        Return Not FuncNoHeydKeyWord(drKeyWord)
    End Function

    ''' <summary>
    ''' 他の項目とキーワードを共有している（SAME_ITEM_IDで参照されている）キーワード行
    ''' </summary>
    Private Shared Function FuncNoHeydKeyWord(ByVal drKeyWord As DataRow) As Boolean
        Dim strID As String = "" & drKeyWord("ID")
        Return m_dtDocKeyword.Rows.Cast(Of DataRow)().Any(Function(r) "" & r("SAME_ITEM_ID") = strID)
    End Function

    ''' <summary>
    ''' 項目IDとして有効なもの（空でないもの）
    ''' </summary>
    Private Shared Function FuncNumericOrNoNumeric(ByVal strID As String) As Boolean
        Return strID <> ""
    End Function

    ''' <summary>
    ''' 本文チェックの対象項目（子項目を持たない本文ありの項目）
    ''' </summary>
    Private Shared Function IsTextCheckItem(ByVal itm As PSItemData) As Boolean
        Return itm.ChildItemList.Count = 0 AndAlso itm.Text <> ""
    End Function

    ''' <summary>
    ''' 項目名から項目番号を取得する
    ''' </summary>
    Public Class ClmNoNum
        Private m_intNum As Integer
        Private m_blnIsCorrectNo As Boolean = False

        ''' <param name="strItemName">項目名（"1."等）</param>
        ''' <param name="typ">項目番号の種類</param>
        ''' <param name="intDefault">番号が取れない場合の値</param>
        Public Sub New(ByVal strItemName As String, ByVal typ As PS_Item_Type, ByVal intDefault As Integer)
            m_intNum = intDefault
            Dim mtc As Match = Nothing
            Select Case typ
                Case PS_Item_Type.PSCLM
                    mtc = Regex.Match(clsUtil_CW.ConvNarrowChar("" & strItemName), "^\s*(\d+)[\.,､、]?\s*$")
            End Select
            If mtc IsNot Nothing AndAlso mtc.Success Then
                Dim intNo As Integer
                If Integer.TryParse(mtc.Groups(1).Value, intNo) AndAlso intNo > 0 Then
                    m_intNum = intNo
                    m_blnIsCorrectNo = True
                End If
            End If
        End Sub

        Public ReadOnly Property num As Integer
            Get
                Return m_intNum
            End Get
        End Property

        Public ReadOnly Property IsCorrectNo As Boolean
            Get
                Return m_blnIsCorrectNo
            End Get
        End Property
    End Class

    ''' <summary>
    ''' 文書データ読込時の図面・表等の検索条件
    ''' </summary>
    Private Class DocData_BackCalcLink
        Public DocData As DocData
        Public FigImageNo As String
        Public TableEtcDocID As String
        Public TableEtcID As Integer
        Public TableEtcImageNo As String

        '符号領域の図面（IDX）
        Public Function FindImg(ByVal d As DocDataImage) As Boolean
            Return d.ImageNo = DocData.m_strDocID
        End Function

        '符号領域の表等（文書ID・ID・IDX）
        Public Function FindImgTableEtc(ByVal d As DocDataImage) As Boolean
            Return d.DocID = DocData.m_strTableEtcDocID AndAlso d.ID = DocData.m_intTableEtcDocType AndAlso d.ImageNo = DocData.m_strDocID
        End Function

        Public Function FindFigKey(ByVal f As clsPatStory_Common_CW_BL.FigureSignAreas) As Boolean
            Return f.Sign = DocData.m_strFigKey
        End Function

        Public Function FindTableEtcKey(ByVal f As clsPatStory_Common_CW_BL.FigureSignAreas) As Boolean
            Return f.Sign = DocData.m_strTableEtcTextAreaKey
        End Function

        Public Function FindFigImg(ByVal d As DocDataImage) As Boolean
            Return d.ImageNo = FigImageNo
        End Function

        Public Function FindTableEtcImg(ByVal d As DocDataImage) As Boolean
            Return d.DocID = TableEtcDocID AndAlso d.ID = TableEtcID AndAlso d.ImageNo = TableEtcImageNo
        End Function
    End Class

    ''' <summary>
    ''' 特許・実用キーワード（CONVERT_FLAG=2）の検索条件
    ''' </summary>
    Private Class OkuriKeyWord
        Public DocID As String
        Public IsTokkyo As Boolean

        Public Function FuncOkuriKeyWord(ByVal dr As DataRow) As Boolean
            Return "" & dr("DOC_ID") = DocID AndAlso
                   clsUtil_CW.ConvStrToBln("" & dr("IS_TOKKYO")) = IsTokkyo AndAlso
                   "" & dr("CONVERT_FLAG") = "2"
        End Function
    End Class

    ''' <summary>
    ''' 文書名キーワードの検索条件
    ''' </summary>
    Private Class GetDocTitle_
        Public DOCID As String

        Public Function FuncDocTitle(ByVal dr As DataRow) As Boolean
            Return "" & dr("DOC_ID") = DOCID AndAlso clsUtil_CW.ConvStrToBln("" & dr("IS_DOC_TITLE"))
        End Function
    End Class

    ''' <summary>
    ''' キーワードを共有する項目（SAME_ITEM_ID）の検索条件
    ''' </summary>
    Private Class EachKeyWord
        Public KeyWordID As String
        Public KeyWord As String

        Public Function FuncSelectItemKeyWord(ByVal dr As DataRow) As Boolean
            Return "" & dr("SAME_ITEM_ID") = KeyWordID
        End Function
    End Class

    ''' <summary>
    ''' 項目（ID）の検索条件
    ''' </summary>
    Private Class EachItemKeyWord
        Public ItemID As String

        Public Function FuncSelectItem(ByVal dr As DataRow) As Boolean
            Return "" & dr("ID") = ItemID
        End Function
    End Class

    ''' <summary>
    ''' キーワードを共有する項目を含む項目（IncludeOtherID）の検索条件
    ''' </summary>
    Private Class SameIDItem
        Public ItemID As String

        Public Function FuncItem(ByVal item As SameItemID) As Boolean
            Return item.IncludeOtherID = ItemID
        End Function
    End Class

    Partial Public Class DocData

        '文書の先頭行キーワード種別
        Public Const KEYTYPE_FIRSTLINE As String = "FIRSTLINE"

        '読込時の検索キー（DocData_BackCalcLinkが参照する）
        Friend m_strDocID As String = ""
        Friend m_strFigKey As String = ""
        Friend m_strTableEtcDocID As String = ""
        Friend m_intTableEtcDocType As Integer = 0
        Friend m_strTableEtcTextAreaKey As String = ""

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

    End Class

    Partial Public Class ImageInfo

        ''' <summary>
        ''' 画像ファイルから図面情報を作成する
        ''' </summary>
        ''' <param name="imgType">図の種類</param>
        ''' <param name="strFile">画像ファイル（空なら画像なし）</param>
        ''' <param name="fmt">図の格納形式</param>
        ''' <param name="intCutOffPercent">2値化の時の白黒境界域(%)</param>
        ''' <param name="blnConvImageFormat">画像の形式変換を通すか</param>
        Public Sub New(ByVal imgType As clsPatStory_Common_CW_BL.IMAGE_TYPE, ByVal strFile As String, ByVal fmt As IMAGE_FORMAT_TYPE, ByVal intCutOffPercent As Integer, ByVal blnConvImageFormat As Boolean)
            InitLists()
            SetInit(imgType, strFile, fmt, intCutOffPercent, blnConvImageFormat)
        End Sub

        ''' <summary>
        ''' 一時ファイルから図面情報を作成する
        ''' </summary>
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
        ''' <param name="htc">符号ごとの色（Nothingなら色付けしない）</param>
        ''' <param name="blnHilightTableNum">表等の数値（指数・単位のある領域）を強調するか</param>
        ''' <param name="arec">枠で囲む範囲</param>
        Private Function GetDisplayImage(ByVal htc As clsPatStory_Common_CW_BL.HilightTextColor, ByVal blnHilightTableNum As Boolean, ByVal arec() As Rectangle) As Bitmap
            If Not Me.ExistImage Then
                Return Nothing
            End If

            Dim tmp As clsUtil_CW.TempFile = If(m_tmpDispFile, m_tmpOrgFile)
            Dim bmp As Bitmap
            ' ファイルをロックしないように複写する
            Using bmpFile As New Bitmap(tmp.FileName)
                bmp = New Bitmap(bmpFile.Width, bmpFile.Height, Imaging.PixelFormat.Format24bppRgb)
                bmp.SetResolution(bmpFile.HorizontalResolution, bmpFile.VerticalResolution)
                Using g As Graphics = Graphics.FromImage(bmp)
                    g.Clear(Color.White)
                    g.DrawImage(bmpFile, 0, 0, bmpFile.Width, bmpFile.Height)
                End Using
            End Using

            Using g As Graphics = Graphics.FromImage(bmp)
                If htc IsNot Nothing Then
                    m_lstTextColor.Clear()
                    For Each fsa As clsPatStory_Common_CW_BL.FigureSignAreas In m_lstFigureSignAreas
                        Dim tc As clsPatStory_Common_CW_BL.HilightTextColor.TEXT_COLOR = htc.GetTextColor(fsa.Sign)
                        m_lstTextColor.Add(tc)
                        Using br As New SolidBrush(Color.FromArgb(128, tc.BackColor))
                            For Each rec As Rectangle In fsa.SignAreaList
                                g.FillRectangle(br, rec)
                            Next
                        End Using
                    Next
                End If

                If blnHilightTableNum Then
                    Using br As New SolidBrush(Color.FromArgb(128, Color.Yellow))
                        For Each fsa As clsPatStory_Common_CW_BL.FigureSignAreas In m_lstFigureSignAreas
                            If fsa.Exponent <> "" OrElse fsa.Unit <> "" Then
                                For Each rec As Rectangle In fsa.SignAreaList
                                    g.FillRectangle(br, rec)
                                Next
                            End If
                        Next
                    End Using
                End If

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

    Partial Public Class DataCheck

        '図面（請求項の図面を除く）
        Public Shared Function FilterImgFig(ByVal d As DocDataImage) As Boolean
            Return d.DocID <> "CLAIM"
        End Function

        '表等（請求項の表を除く）
        Public Shared Function FilterImgClaimTbl(ByVal d As DocDataImage) As Boolean
            Return d.DocID <> "CLAIM"
        End Function

    End Class

End Class

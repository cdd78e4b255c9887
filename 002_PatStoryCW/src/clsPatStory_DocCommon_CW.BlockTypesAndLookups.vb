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
        ''' <summary>
        ''' Both block enums list the same members in the same order, so each member has the same
        ''' implicit value (OTHER = 0 up to TECHNICAL_TERMS = 3), and GetBlockType's integer result
        ''' can be read as either enum.
        ''' </summary>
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
        ''' <summary>
        ''' The only member, with value 0. ClmNoNum parses a number only for this type.
        ''' </summary>
        PSCLM       '請求項
    End Enum

    ''' <summary>
    ''' 項目IDからブロック種別を取得する（明細書・要約書共通の値）
    ''' </summary>
    Friend Shared Function GetBlockType(ByVal strID As String) As Integer
        ' Only these three IDs map to a special block. Any other ID, including an empty string,
        ' falls through to OTHER.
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
        ' Both Nothing and DBNull become "". Any other value goes through CStr, so a number 5
        ' becomes "5".
        If objValue Is Nothing OrElse IsDBNull(objValue) Then
            Return ""
        End If
        Return CStr(objValue)
    End Function

    ''' <summary>
    ''' 一致した文字列を取り除く（Regex.Replace用）
    ''' </summary>
    Private Shared Function RemoveMatchString(ByVal m As Match) As String
        ' Used as a MatchEvaluator, it returns "" for every match, so Regex.Replace deletes each
        ' match.
        Return ""
    End Function

    ''' <summary>
    ''' 本文チェックの対象項目（子項目を持たない本文ありの項目）
    ''' </summary>
    Private Shared Function IsTextCheckItem(ByVal itm As PSItemData) As Boolean
        ' Items that have children, or that have no text of their own, are left out of the text
        ' check.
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
            ' The default is set first, so any failed parse leaves num = intDefault and
            ' IsCorrectNo = False.
            m_intNum = intDefault
            Dim mtc As Match = Nothing
            Select Case typ
                Case PS_Item_Type.PSCLM
                    ' The name is narrowed with ConvNarrowChar before matching. The pattern allows
                    ' surrounding whitespace, digits and at most one trailing separator. For
                    ' example "12." gives 12, while "1.2" or "a1" does not match.
                    mtc = Regex.Match(clsUtil_CW.ConvNarrowChar("" & strItemName), "^\s*(\d+)[\.,､、]?\s*$")
            End Select
            If mtc IsNot Nothing AndAlso mtc.Success Then
                Dim intNo As Integer
                ' TryParse fails when the digits overflow Integer, and 0 is rejected, so both
                ' cases keep the default.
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
        ''' <summary>
        ''' The DocData-based finders read the search keys from this field, so it must be set before
        ''' FindImg, FindImgTableEtc, FindFigKey or FindTableEtcKey is used.
        ''' </summary>
        Public DocData As DocData
        Public FigImageNo As String
        Public TableEtcDocID As String
        Public TableEtcID As Integer
        Public TableEtcImageNo As String

        '符号領域の図面（IDX）
        Public Function FindImg(ByVal d As DocDataImage) As Boolean
            ' An image matches when its ImageNo equals the DocData's m_strDocID.
            Return d.ImageNo = DocData.m_strDocID
        End Function

        '符号領域の表等（文書ID・ID・IDX）
        Public Function FindImgTableEtc(ByVal d As DocDataImage) As Boolean
            ' All three parts must match: the document ID, the numeric ID against
            ' m_intTableEtcDocType, and ImageNo against m_strDocID.
            Return d.DocID = DocData.m_strTableEtcDocID AndAlso d.ID = DocData.m_intTableEtcDocType AndAlso d.ImageNo = DocData.m_strDocID
        End Function

        Public Function FindFigKey(ByVal f As clsPatStory_Common_CW_BL.FigureSignAreas) As Boolean
            Return f.Sign = DocData.m_strFigKey
        End Function

        Public Function FindTableEtcKey(ByVal f As clsPatStory_Common_CW_BL.FigureSignAreas) As Boolean
            Return f.Sign = DocData.m_strTableEtcTextAreaKey
        End Function

        ''' <summary>
        ''' This finder and FindTableEtcImg use this class's own fields rather than DocData, so they
        ''' work without DocData being set.
        ''' </summary>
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
            ' Concatenating with "" turns null columns into "", so a null DOC_ID or CONVERT_FLAG
            ' never matches. CONVERT_FLAG is compared as the text "2".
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
            ' A row must belong to DOCID and have IS_DOC_TITLE read as true.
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
            ' Every row whose SAME_ITEM_ID equals KeyWordID matches. KeyWord is not used by this
            ' test.
            Return "" & dr("SAME_ITEM_ID") = KeyWordID
        End Function
    End Class

    ''' <summary>
    ''' 項目（ID）の検索条件
    ''' </summary>
    Private Class EachItemKeyWord
        Public ItemID As String

        Public Function FuncSelectItem(ByVal dr As DataRow) As Boolean
            ' A null ID becomes "", so it matches only when ItemID is also "".
            Return "" & dr("ID") = ItemID
        End Function
    End Class

    Partial Public Class DocData

        '読込時の検索キー（DocData_BackCalcLinkが参照する）
        Friend m_strDocID As String = ""
        ''' <summary>
        ''' These keys start as "" or 0, so the finders can compare against them before anything is
        ''' loaded.
        ''' </summary>
        Friend m_strFigKey As String = ""
        Friend m_strTableEtcDocID As String = ""
        Friend m_intTableEtcDocType As Integer = 0
        Friend m_strTableEtcTextAreaKey As String = ""

    End Class

    Partial Public Class DataCheck

        '図面（請求項の図面を除く）
        Public Shared Function FilterImgFig(ByVal d As DocDataImage) As Boolean
            ' Every image whose DocID is anything other than "CLAIM" passes, including an empty
            ' DocID.
            Return d.DocID <> "CLAIM"
        End Function

        '表等（請求項の表を除く）
        Public Shared Function FilterImgClaimTbl(ByVal d As DocDataImage) As Boolean
            ' The test is the same as in FilterImgFig: every DocID except "CLAIM" passes.
            Return d.DocID <> "CLAIM"
        End Function

    End Class

End Class

Option Strict Off
Option Explicit On

Imports System.Text.RegularExpressions

Partial Public Class clsPatStoryCW_BL

    ''' <summary>
    ''' 文書範囲で扱う項目ID
    ''' </summary>
    Public Class clsDocRangeControler
        '明細書の符号の説明の項目ID
        Public Const PAT_APPLCONST As String = "SIGN"
    End Class

    ''' <summary>
    ''' 符号の定義書きを探す明細書の項目（具体实施方式・附图标记说明）
    ''' </summary>
    Private Shared Function CheckCpDefine2(ByVal itm As clsPatStory_DocCommon_CW.PSItemData) As Boolean
        ' True only for an item whose ID is "FORM" or the sign-description ID "SIGN". Every other
        ' item is left out of the search for sign definitions.
        Return itm.ID = "FORM" OrElse itm.ID = clsDocRangeControler.PAT_APPLCONST
    End Function

    ''' <summary>
    ''' 符号の定義書きを探す要約書の項目（代表図以外）
    ''' </summary>
    Private Shared Function CheckCpDefine3(ByVal itm As clsPatStory_DocCommon_CW.PSItemData) As Boolean
        ' Every item passes except the one with ID "SELECT_FIGURE".
        Return itm.ID <> "SELECT_FIGURE"
    End Function

    ''' <summary>
    ''' 先頭で処理する項目（符号の説明）
    ''' </summary>
    Private Shared Function CheckCpItemData3(ByVal itm As clsPatStory_DocCommon_CW.PSItemData) As Boolean
        ' Matches only the "SIGN" item, the same constant that CheckCpDefine2 accepts.
        Return itm.ID = clsDocRangeControler.PAT_APPLCONST
    End Function

    ''' <summary>
    ''' 符号の先頭文字（英数字）で始まるか
    ''' </summary>
    Private Shared Function lambdaFirstIs(ByVal strSign As String) As Boolean
        ' Prefixing "" turns Nothing into an empty string, which gives False instead of an error.
        ' Only the first character is tested against half-width and full-width digits and Latin
        ' letters, e.g. "１０a" gives True and "支架" gives False.
        Return Regex.IsMatch("" & strSign, "^[0-9A-Za-z０-９Ａ-Ｚａ-ｚ]")
    End Function

    ''' <summary>
    ''' 符号の先頭文字で始まらない語句（名称の候補）
    ''' </summary>
    Private Shared Function lambdaFirstIsNot(ByVal strWord As String) As Boolean
        ' This is the exact negation, so Nothing or empty text gives True.
        Return Not lambdaFirstIs(strWord)
    End Function

End Class

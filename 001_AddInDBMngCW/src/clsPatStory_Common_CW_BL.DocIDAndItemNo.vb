' Parses a typed patent or utility-model document number into the keys used to show and search for
' it, and wraps a numbered item label for display and numeric use. GetDocID normalises the input
' and matches it against either a bare number of six or more digits or DOC_NO_PATTERN. It picks
' one of three branches by which regex groups were captured. Only at its end does it write the
' kind code, display ID, DocID, search key, prefix name and country into the instance fields.
' IsKouhyou separately classifies a number by the value after its last hyphen, and DocItemNo
' parses an item number once in its constructor and exposes the results read-only.
Option Strict Off
Option Explicit On

Imports System.Text.RegularExpressions
Imports System.Web

Partial Public Class clsPatStory_Common_CW_BL
    ''' <summary>
    ''' IDコードの取得（公報）用クラス
    ''' </summary>
    Partial Public Class PatentDocID
        '!--------------------------------------------------------------------------------------------------------------------
        '!  機能       : DocID（文献番号の数値部）を取得する
        '!--------------------------------------------------------------------------------------------------------------------
        Private Sub GetDocID(ByVal strPatentNo As String, ByVal blnIsTokkyo As Boolean, ByVal blnExact As Boolean)
            Dim intItemCode As Integer
            Dim lngItemCode As Long
            Dim objMatch As Match

            Dim strAssort As String = ""        '摘要区分（内部用）
            Dim strID As String = ""            'ID
            Dim strDocID As String = ""         'DocID
            Dim strRegExpPtn As String         '正規表現パターン
            Dim strPtn_SerialYear As String    '出願番号内通番/数字前の年区切り
            Dim strCountry As String = DOC_COUNTRY_JP_KEY    '国コード（キー）
            Dim strCode As String               '公開/特許/実登/意匠(数値部)
            Dim strDocNo As String              '文献番号(数値部)
            Dim strPrefix As String             '文献番号の先頭部分（存在すれば）
            Dim strPrefix2 As String = ""       '文書種類の名称
            Dim strSearchKey As String = ""     '検索キー
            Dim strInputNo As String

            '半角、大文字へ変換し、空白等を削除
            strInputNo = HttpUtility.HtmlDecode(strPatentNo)
            ' Full-width and spaced forms of the same number reach the regex identically; the era
            ' characters 昭 and 平 become S and H so the pattern sees letters.
            strInputNo = UCase(clsUtil_CW.ConvNarrowChar(strInputNo))
            strInputNo = clsUtil_CW.ConvHyphen(strInputNo)
            strInputNo = Regex.Replace("" & strInputNo, "\s+", "")
            strInputNo = Regex.Replace("" & strInputNo, "(号(说明书)?|第)", "")
            strInputNo = Replace(strInputNo, "昭", "S")
            strInputNo = Replace(strInputNo, "平", "H")

            ' 文献番号より文献の摘要区分と番号(数値部)を抽出
            If blnExact Then
                ' 完全一致モードの場合
                strRegExpPtn = "^\s*(?<11>\d{6,})\s*$"
            Else
                ' 完全一致モードでない場合
                strRegExpPtn = DOC_NO_PATTERN
            End If

            ' Exact mode accepts only a bare run of six or more digits, captured in a group named
            ' 11 so the code below reads it as it does with DOC_NO_PATTERN; every other group is
            ' then empty, which sends it to the registration branch.
            objMatch = Regex.Match("" & strInputNo, strRegExpPtn)
            If objMatch.Success = False Then
                ' Every early exit leaves the six result fields holding their previous values,
                ' because they are assigned only at the end.
                Exit Sub
            End If

            strCode = "" & objMatch.Groups(11).Value            '数値部（連続するすべての数字）
            ' Group 11 holds the whole number part; a value too long for a Long ends the parse.
            If Long.TryParse(strCode, lngItemCode) = False Then
                Exit Sub
            End If

            strPrefix = "" & objMatch.Groups(2).Value & objMatch.Groups(3).Value
            ' Groups 2 and 3 together form the application-style prefix name, which must equal one
            ' of the eight names below or the parse ends.
            If strPrefix <> "" Then
                ' 出願番号形式の場合
                strPtn_SerialYear = "" & objMatch.Groups(4).Value
                strDocNo = "" & objMatch.Groups(5).Value

                ' Without a serial-year part the number is padded to four digits, so 5 gives
                ' "0005-"; with one, the year text Y is kept and the number is padded to two
                ' digits, so 3 gives Y followed by "03-".
                If strPtn_SerialYear = "" Then
                    If Integer.TryParse(strDocNo, intItemCode) = False Then Exit Sub
                    strID = Format(intItemCode, "0000") & "-"
                Else
                    If Integer.TryParse(strDocNo, intItemCode) = False Then Exit Sub
                    strID = strPtn_SerialYear & Format(intItemCode, "00") & "-"
                End If

                Select Case strPrefix
                    Case DOC_TYPE_TOKKYO_SHUTSUGAN_NAME
                        strAssort = DOC_TYPE_TOKKYO_SHUTSUGAN_KEY
                    Case DOC_TYPE_TOKKYO_KOUKAI_NAME
                        strAssort = "A"
                    Case DOC_TYPE_TOKKYO_KOUKOKU_NAME
                        strAssort = "B"
                    Case DOC_TYPE_TOKKYO_KOUHYOU_NAME
                        strAssort = "A"
                    Case DOC_TYPE_JITSUYOU_SHUTSUGAN_NAME
                        strAssort = DOC_TYPE_JITSUYOU_SHUTSUGAN_KEY
                    Case DOC_TYPE_JITSUYOU_KOUKAI_NAME
                        strAssort = "U"
                    Case DOC_TYPE_JITSUYOU_KOUKOKU_NAME
                        strAssort = "Y"
                    Case DOC_TYPE_JITSUYOU_KOUHYOU_NAME
                        strAssort = "U"
                    Case Else
                        Exit Sub
                End Select

                strPrefix2 = strPrefix
                strSearchKey = strID
                strDocID = strID
                ' The number part is padded to six digits and appended to this ID for all three
                ' keys, e.g. ID "0005-" and number 123 give "0005-000123".
                strDocNo = Format(lngItemCode, "000000")
            Else
                ' 公表，国際公開のどちらか／両者混在の場合
                strCode = "" & objMatch.Groups(6).Value
                ' Group 6 holds an international or foreign publication code; the first Select
                ' sets the kind, prefix name and country from it.
                If strCode <> "" Then
                    Select Case strCode
                        Case DOC_TYPE_TOKKYO_SAIKOUHYOU_NAME, "WO", DOC_TYPE_TOKKYO_WO2_NAME
                            strPrefix2 = DOC_TYPE_TOKKYO_SAIKOUHYOU_NAME
                            strAssort = "A1"
                        Case DOC_TYPE_F_WO_A1_NAME
                            m_blnIsForeign = True
                            strAssort = "A"
                            strCountry = "WO"
                        Case DOC_TYPE_F_US_A1_NAME
                            m_blnIsForeign = True
                            strAssort = "A1"
                            strCountry = DOC_COUNTRY_US_KEY
                    End Select

                    strDocNo = "" & objMatch.Groups(7).Value
                    If Integer.TryParse(strDocNo, intItemCode) = False Then Exit Sub

                    Dim strFormat As String
                    ' When group 7 has more than two digits it is kept in four-digit form with no
                    ' DocID prefix; one or two digits are padded to two and the DocID is prefixed
                    ' with WO.
                    If Len(strDocNo) > 2 Then
                        strFormat = "0000"
                        strDocID = ""
                    Else
                        strFormat = "00"
                        strDocID = "WO"
                    End If

                    strID = Format(intItemCode, strFormat)

                    Select Case strCode
                        Case DOC_TYPE_F_WO_A1_NAME, DOC_TYPE_F_US_A1_NAME
                            strPrefix2 = strCode
                            strDocID = strID
                        Case Else
                            ' For WO-style codes the DocID ends in a hyphen and the display ID in
                            ' a slash, while the foreign WO and US codes use the padded number
                            ' directly.
                            strDocID = strDocID & strID & "-"
                            strID = strID & "/"
                    End Select

                    Select Case strCode
                        Case DOC_TYPE_TOKKYO_SAIKOUHYOU_NAME, "WO", DOC_TYPE_TOKKYO_WO2_NAME, DOC_TYPE_F_WO_A1_NAME
                            ' The search key uses group 7 as typed, before padding: group 7 "2005"
                            ' with number 123 gives search key "WO2005/000123", display ID
                            ' "2005/000123" and DocID "2005-000123". Other codes pad the number to
                            ' seven digits.
                            strSearchKey = "WO" & strDocNo & "/"
                            strDocNo = Format(lngItemCode, "000000")
                        Case Else
                            strDocNo = Format(lngItemCode, "0000000")
                    End Select
                Else
                    ' 特許・実登の場合
                    strCode = "" & objMatch.Groups(9).Value
                    ' A number with no type code counts as a patent registration when blnIsTokkyo
                    ' is set.
                    If strCode = "" Then
                        If blnIsTokkyo Then
                            strCode = DOC_TYPE_TOKKYO_TOROKU_NAME
                        End If
                    End If

                    strPrefix2 = strCode
                    ' Assumed foreign until the Select finds a domestic registration.
                    m_blnIsForeign = True
                    strDocNo = Format(lngItemCode, "0000000")

                    Select Case strCode
                        Case DOC_TYPE_TOKKYO_TOROKU_NAME
                            m_blnIsForeign = False
                            strAssort = "B"
                        Case DOC_TYPE_F_US_B_NAME
                            strAssort = DOC_TYPE_F_US_AB_KEY
                            strCountry = DOC_COUNTRY_US_KEY
                        Case DOC_TYPE_F_EP_A1_NAME
                            strAssort = "A"
                            strCountry = DOC_COUNTRY_EP_KEY
                        Case DOC_TYPE_F_EP_B1_NAME
                            strAssort = "B"
                            strCountry = DOC_COUNTRY_EP_KEY
                        Case DOC_TYPE_F_GB_A_NAME, DOC_TYPE_F_GB_B_NAME
                            strAssort = "A"
                            strCountry = DOC_COUNTRY_GB_KEY
                        Case DOC_TYPE_F_DE_A1_NAME, DOC_TYPE_F_DE_A2_NAME
                            strAssort = "A"
                            strCountry = DOC_COUNTRY_DE_KEY
                        Case DOC_TYPE_F_DE_B1_NAME
                            strAssort = "B"
                            strCountry = DOC_COUNTRY_DE_KEY
                        Case DOC_TYPE_F_DE_B3_NAME, DOC_TYPE_F_DE_C1_NAME
                            strAssort = "C"
                            strCountry = DOC_COUNTRY_DE_KEY
                        Case DOC_TYPE_F_FR_A_NAME, DOC_TYPE_F_FR_A1_NAME, DOC_TYPE_F_FR_A2_NAME, _
                             DOC_TYPE_F_FR_A3_NAME, DOC_TYPE_F_FR_A4_NAME, DOC_TYPE_F_FR_A6_NAME, _
                             DOC_TYPE_F_FR_A7_NAME, DOC_TYPE_F_FR_A8_NAME
                            strAssort = "A"
                            strCountry = DOC_COUNTRY_FR_KEY
                        Case Else
                            m_blnIsForeign = False
                            strPrefix2 = DOC_TYPE_JITSUYOU_TOROKU_NAME
                            ' An unrecognised or missing code is treated as a domestic
                            ' utility-model registration, with the kind chosen by number. In exact
                            ' mode with blnIsTokkyo False, "1234567" is below 3000001 and gets Y,
                            ' and all three keys equal "1234567"; 3000001 and above get U.
                            If lngItemCode < 3000001 Then
                                strAssort = "Y"
                            Else
                                strAssort = "U"
                            End If
                    End Select

                End If
            End If

            Dim strDisplayKey As String

            ' The display ID keeps the branch's ID text, while the search key and DocID each add
            ' their own prefix to the same padded number.
            strDisplayKey = strID & strDocNo

            strSearchKey = strSearchKey & strDocNo
            strDocID = strDocID & strDocNo

            m_strAssort = strAssort
            m_strID = strDisplayKey
            m_strDocID = strDocID
            m_strSearchKey = strSearchKey
            m_strPrefix = strPrefix2
            m_strCountry = strCountry
        End Sub

        '!--------------------------------------------------------------------------------------------------------------------
        '!  機能       : 当該公報番号のうち、公開形式のものかを返す
        '!--------------------------------------------------------------------------------------------------------------------
        Private Function IsKouhyou(ByVal strDocNo As String) As Boolean
            Dim objMatch As Match       '当該公報の番号
            Dim intDocNo As Int32       '番号部の数値

            Dim strInput As String = clsUtil_CW.ConvHyphen(strDocNo)

            ' Only the digits after a hyphen at the very end count, and a value above 500000
            ' returns True. So "-500001" gives True, while "-500000", no trailing hyphen-number,
            ' or a value too large for Int32 give False.
            objMatch = Regex.Match("" & strInput, "-(\d+)$")
            If objMatch.Success Then
                Dim strDocValue As String = objMatch.Groups(1).Value
                If Int32.TryParse(strDocValue, intDocNo) Then
                    If intDocNo > 500000 Then
                        Return True
                    End If
                End If
            End If
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Item label made of an ID word and an item number, parsed once in the constructor; every
    ''' property is a read-only view of those results.
    ''' </summary>
    Public Class DocItemNo
        Private m_strIDWord As String = ""
        Private m_strItemNo As String = ""
        Private m_strDisplayNo As String = ""
        Private m_intItemNum As Integer = 0
        Private m_blnIsNumeric As Boolean

        Public Sub New(ByVal strIDWord As String, ByVal strItemNo As String)
            Dim strInputNo As String
            Dim objMatch As Match

            m_strIDWord = strIDWord
            m_strItemNo = strItemNo

            ' ItemNo の数値部の取り出しのため半角化します。
            strInputNo = "" & clsUtil_CW.ConvNarrowChar(Me.m_strItemNo)

            ' IsNumeric requires the whole narrowed text to be digits, while ItemNumPart takes
            ' only the leading digits: "12A" gives False and 12, "A1" gives False and 0, and a
            ' digit run too large for Int32 also gives 0.
            Me.m_blnIsNumeric = Regex.IsMatch("" & strInputNo, "^\d+$")
            objMatch = Regex.Match("" & strInputNo, "^\d+")
            If objMatch.Success = False OrElse Int32.TryParse(objMatch.Value, Me.m_intItemNum) = False Then
                Me.m_intItemNum = 0
            End If

            ' The display form uses the original, un-narrowed ID word and item number inside 【】
            ' brackets.
            Me.m_strDisplayNo = "【" & Me.m_strIDWord & Me.m_strItemNo & "】"
        End Sub

        Public ReadOnly Property IDWord() As String
            Get
                Return Me.m_strIDWord
            End Get
        End Property

        Public ReadOnly Property ItemNo() As String
            Get
                Return Me.m_strItemNo
            End Get
        End Property

        Public ReadOnly Property DisplayNo() As String
            Get
                Return Me.m_strDisplayNo
            End Get
        End Property

        Public ReadOnly Property ItemNumPart() As Integer
            Get
                Return Me.m_intItemNum
            End Get
        End Property

        Public ReadOnly Property IsNumeric() As Boolean
            Get
                Return Me.m_blnIsNumeric
            End Get
        End Property
    End Class
End Class

' Defines the display names, type codes and country codes used to classify patent documents. It
' also defines PatentDocID, which turns a publication type code and a document number into one
' patent-number string (a type-name prefix followed by the number) and passes that string to
' GetDocID with the utility-versus-patent flag and the exact flag. The read-only properties then
' expose the stored fields. DocumentNo rebuilds a display number from the stored ID by
' zero-padding its trailing digits and rewriting a leading era letter.
Option Strict Off

Imports System.Text.RegularExpressions


Partial Public Class clsPatStory_Common_CW_BL
    Partial Public Class PatentDocID

        ' 特許庁種別名
        Public Const DOC_TYPE_TOKKYO_SHUTSUGAN_NAME As String = "特愿"
        Public Const DOC_TYPE_TOKKYO_KOUKAI_NAME As String = "特开"
        Public Const DOC_TYPE_TOKKYO_KOUKOKU_NAME As String = "特公"
        Public Const DOC_TYPE_TOKKYO_KOUHYOU_NAME As String = "特表"
        Public Const DOC_TYPE_TOKKYO_SAIKOUHYOU_NAME As String = "再表"
        Public Const DOC_TYPE_TOKKYO_TOROKU_NAME As String = "专利"

        Public Const DOC_TYPE_JITSUYOU_SHUTSUGAN_NAME As String = "实愿"
        Public Const DOC_TYPE_JITSUYOU_KOUKAI_NAME As String = "实开"
        Public Const DOC_TYPE_JITSUYOU_KOUKOKU_NAME As String = "实公"
        Public Const DOC_TYPE_JITSUYOU_KOUHYOU_NAME As String = "实示"
        Public Const DOC_TYPE_JITSUYOU_TOROKU_NAME As String = "实登"

        Public Const DOC_TYPE_TOKKYO_WO1_NAME As String = "WO"
        Public Const DOC_TYPE_TOKKYO_WO2_NAME As String = "专利WO"

        '外国番号種別名
        Public Const DOC_TYPE_F_US_A1_NAME As String = "美国专利申请公开"
        Public Const DOC_TYPE_F_US_B_NAME As String = "美国专利"

        Public Const DOC_TYPE_F_WO_A1_NAME As String = "国际公开"
        Public Const DOC_TYPE_F_EP_A1_NAME As String = "欧州专利申请公开 "
        Public Const DOC_TYPE_F_EP_B1_NAME As String = "欧州专利"

        Public Const DOC_TYPE_F_GB_A_NAME As String = "英国专利申请公开"
        Public Const DOC_TYPE_F_GB_B_NAME As String = "英国专利"

        Public Const DOC_TYPE_F_DE_A1_NAME As String = "德国专利申请公开"
        Public Const DOC_TYPE_F_DE_A2_NAME As String = "西德国专利申请公开"
        Public Const DOC_TYPE_F_DE_B3_NAME As String = "独国特許発明"
        Public Const DOC_TYPE_F_DE_B1_NAME As String = "西德国专利申请公告"
        Public Const DOC_TYPE_F_DE_C1_NAME As String = "西独国特許"

        Public Const DOC_TYPE_F_FR_A_NAME As String = "法国专利发明"
        Public Const DOC_TYPE_F_FR_A1_NAME As String = "法国专利申请公开"
        Public Const DOC_TYPE_F_FR_A2_NAME As String = "法国追加专利公开"
        Public Const DOC_TYPE_F_FR_A3_NAME As String = "法国实用新型证公开"
        Public Const DOC_TYPE_F_FR_A4_NAME As String = "法国追加实用新型公开"
        Public Const DOC_TYPE_F_FR_A6_NAME As String = "法国追加专利发明"
        Public Const DOC_TYPE_F_FR_A7_NAME As String = "法国实用新型证专利发明"
        Public Const DOC_TYPE_F_FR_A8_NAME As String = "法国追加实用新型证专利"

        ' 特許庁種別コード
        Public Const DOC_TYPE_TOKKYO_SHUTSUGAN_KEY As String = "BX"
        ''' <summary>
        ''' Several codes share one value: "A" is both the KOUKAI and KOUHYOU key, and "B" is both
        ''' the KOUKOKU and TOROKU key. A key alone therefore does not identify a type, which is why
        ''' the constructor below also inspects the document number.
        ''' </summary>
        Public Const DOC_TYPE_TOKKYO_KOUKAI_KEY As String = "A"
        Public Const DOC_TYPE_TOKKYO_KOUKOKU_KEY As String = "B"
        Public Const DOC_TYPE_TOKKYO_KOUHYOU_KEY As String = "A"
        Public Const DOC_TYPE_TOKKYO_SAIKOUHYOU_KEY As String = "A1"
        Public Const DOC_TYPE_TOKKYO_TOROKU_KEY As String = "B"

        Public Const DOC_TYPE_JITSUYOU_SHUTSUGAN_KEY As String = "UX"
        Public Const DOC_TYPE_JITSUYOU_ZENBUN_KEY As String = "U1"
        Public Const DOC_TYPE_JITSUYOU_KOUKAI_KEY As String = "U"
        Public Const DOC_TYPE_JITSUYOU_KOUKOKU_KEY As String = "Y"
        Public Const DOC_TYPE_JITSUYOU_KOUHYOU_KEY As String = "U"
        Public Const DOC_TYPE_JITSUYOU_TOROKU_KEY As String = "Y"


        Public Const DOC_TYPE_TOROKU_JITSUYOU_KEY As String = "U"

        '外国番号種別コード
        Public Const DOC_TYPE_F_US_A1_KEY As String = "A1"
        Public Const DOC_TYPE_F_US_AB_KEY As String = "A/B"   ' 米国の番号記載が「A」で出てくるときは取得できない。
        Public Const DOC_TYPE_F_WO_A_KEY As String = "A"
        Public Const DOC_TYPE_F_EP_A_KEY As String = "A"
        Public Const DOC_TYPE_F_EP_B_KEY As String = "B"
        Public Const DOC_TYPE_F_GB_A_KEY As String = "A"

        Public Const DOC_TYPE_F_DE_A_KEY As String = "A"

        Public Const DOC_TYPE_F_DE_B_KEY As String = "B"
        Public Const DOC_TYPE_F_DE_C_KEY As String = "C"

        Public Const DOC_TYPE_F_FR_A_KEY As String = "A"

        '国コード
        Public Const DOC_COUNTRY_JP_KEY As String = "JP"
        Public Const DOC_COUNTRY_US_KEY As String = "US"
        Public Const DOC_COUNTRY_EP_KEY As String = "EP"
        Public Const DOC_COUNTRY_WO_KEY As String = "WO"
        Public Const DOC_COUNTRY_CN_KEY As String = "CN"
        Public Const DOC_COUNTRY_KR_KEY As String = "KR"
        Public Const DOC_COUNTRY_GB_KEY As String = "GB"
        Public Const DOC_COUNTRY_DE_KEY As String = "DE"
        Public Const DOC_COUNTRY_FR_KEY As String = "FR"
        Public Const DOC_COUNTRY_CH_KEY As String = "CH"
        Public Const DOC_COUNTRY_CA_KEY As String = "CA"

        ''' <summary>
        ''' Matches any run of six or more digits, anywhere in the text, since the pattern has no
        ''' anchors.
        ''' </summary>
        Private Const DOC_NO_PATTERN As String = "\d{6,}"

        ''' <summary>
        ''' Every field starts as an empty string. If nothing assigns them, for example when the
        ''' type-code constructor leaves early on an unknown code, the properties return empty text
        ''' and IsForeign returns True.
        ''' </summary>
        Private m_strAssort As String = ""
        Private m_strID As String = ""
        Private m_strDocID As String = ""
        Private m_strSearchKey As String = ""
        Private m_strPrefix As String = ""
        Private m_blnIsForeign As Boolean = False
        Private m_strCountry As String = ""

        Public Sub New(
            ByVal strPatentNo As String,
            Optional ByVal blnIsTokkyo As Boolean = True,
            Optional ByVal blnExact As Boolean = False
        )
            ' Forwards the text unchanged. blnIsTokkyo defaults to True, so a caller that omits it
            ' is treated as passing a patent rather than a utility model.
            GetDocID(strPatentNo, blnIsTokkyo, blnExact)
        End Sub

        ''' <summary>
        ''' 特許公報種別と種別別文献番号（外国文献は文字列）から特許庁種別、ID、検索キー等を生成する。
        ''' </summary>
        ''' <param name="strAssort">特許公報種別</param>
        ''' <param name="strDocNo">バックリフレッシュのID（DB文献番号から左5文字を削った文字列）</param>
        ''' <param name="blnExact"></param>
        ''' <remarks></remarks>
        Public Sub New(
            ByVal strAssort As String,
            ByVal strDocNo As String,
            Optional ByVal blnExact As Boolean = False
        )

            Dim blnIsTokkyo As Boolean
            ' Starts empty so the "A1" branch, which assigns no name, passes the bare document
            ' number on.
            Dim strPatentNo As String = ""

            ' 前後のトリム
            strAssort = Trim(strAssort)
            strDocNo = Trim(strDocNo)

            Select Case strAssort
                ' A number made only of digits gets the registration name, and anything else gets
                ' the examined-publication name. For example, "1234567" becomes the TOROKU name
                ' followed by "1234567", while "H05-012345" or an empty number gets the KOUKOKU
                ' name.
                Case "B"
                    blnIsTokkyo = True
                    ' 特許公報（9桁）
                    If Regex.IsMatch("" & strDocNo, "^\d+$") Then
                        ' 特許登録番号（端的に言えば、数字が付与されているのは特許）
                        strPatentNo = DOC_TYPE_TOKKYO_TOROKU_NAME
                    Else
                        ' 特許公告番号
                        strPatentNo = DOC_TYPE_TOKKYO_KOUKOKU_NAME
                    End If
                Case "Y"
                    blnIsTokkyo = False
                    ' 実用新案公報（9桁）
                    If Regex.IsMatch("" & strDocNo, "^\d+$") Then
                        ' 実用新案登録番号
                        strPatentNo = DOC_TYPE_JITSUYOU_TOROKU_NAME
                    Else
                        ' 実用新案公告番号
                        strPatentNo = DOC_TYPE_JITSUYOU_KOUKOKU_NAME
                    End If
                ' The choice between the KOUHYOU and KOUKAI names rests entirely on IsKouhyou. No
                ' digits-only test is made here, unlike the "B", "Y" and "U" branches.
                Case "A"
                    blnIsTokkyo = True
                    ' 特許公開公報（9桁）
                    If IsKouhyou(strDocNo) Then
                        strPatentNo = DOC_TYPE_TOKKYO_KOUHYOU_NAME
                    Else
                        strPatentNo = DOC_TYPE_TOKKYO_KOUKAI_NAME
                    End If
                ' Digits only means a registration. Otherwise IsKouhyou picks between the KOUHYOU
                ' and KOUKAI utility names, so the "U" code covers three of the name constants.
                Case "U"
                    blnIsTokkyo = False
                    ' 実用新案公報（9桁）
                    If Regex.IsMatch("" & strDocNo, "^\d+$") Then
                        ' 実用新案登録番号
                        strPatentNo = DOC_TYPE_JITSUYOU_TOROKU_NAME
                    Else
                        If IsKouhyou(strDocNo) Then
                            ' 実用新案実表
                            strPatentNo = DOC_TYPE_JITSUYOU_KOUHYOU_NAME
                        Else
                            ' 実用新案公開
                            strPatentNo = DOC_TYPE_JITSUYOU_KOUKAI_NAME
                        End If
                    End If
                ' Sets the patent flag but adds no name, so GetDocID receives just the trimmed
                ' document number.
                Case "A1"
                    blnIsTokkyo = True
                ' Unknown or empty codes return before GetDocID runs, leaving every field at its
                ' initial empty value.
                Case Else
                    Exit Sub
            End Select
            ' Name and number are joined with no separator, for example the KOUKAI name followed
            ' by "2001-123456".
            strPatentNo &= strDocNo

            GetDocID(strPatentNo, blnIsTokkyo, blnExact)

        End Sub

        ''' <summary>
        ''' The only writable property. Its setter changes m_strAssort alone and does not recompute
        ''' any other field.
        ''' </summary>
        Public Property Assort() As String
            Get
                Return m_strAssort
            End Get
            Set(ByVal value As String)
                m_strAssort = value
            End Set
        End Property

        ''' <summary>公文番号フル</summary>
        Public ReadOnly Property DocID() As String
            Get
                Return m_strDocID
            End Get
        End Property

        ''' <summary>検索キー用の文字列（数字部がLIKE対応）</summary>
        Public ReadOnly Property SearchKey() As String
            Get
                Return m_strSearchKey
            End Get
        End Property

        ''' <summary>外国文献であるか否か</summary>
        ''' <remarks></remarks>
        Public ReadOnly Property IsForeign() As Boolean
            Get
                ' Derived from m_strCountry rather than m_blnIsForeign. Any value other than
                ' exactly "JP", including an empty country, reads as foreign.
                Return m_strCountry <> DOC_COUNTRY_JP_KEY
            End Get
        End Property

        ''' <summary>来歴上の国コード</summary>
        ''' <remarks></remarks>
        Public ReadOnly Property Country() As String
            Get
                Return m_strCountry
            End Get
        End Property

        ''' <summary>文献番号（種別部のみ）</summary>
        Public ReadOnly Property DocumentNo() As String
            Get
                ' All-digit IDs are padded to seven digits and all other IDs to six. Numbers
                ' already longer than the pattern keep every digit, because Format does not
                ' truncate.
                Const ZEN_ZERO_9 As String = "0000000"
                Const ZEN_ZERO_6 As String = "000000"

                Dim id As String = m_strID
                Dim mtc As Match
                Dim strNumber As String, strFormat As String
                Dim intNumber As Integer

                If Regex.IsMatch("" & id, "^\d+$") Then
                    strFormat = ZEN_ZERO_9
                Else
                    strFormat = ZEN_ZERO_6
                End If

                ' Only the digit run at the very end is padded. Worked trace: ID "H05-123" is not
                ' all digits, so the six-zero format applies; "123" becomes "000123", the ID
                ' becomes "H05-000123", and after the era step it reads "平05-000123".
                mtc = Regex.Match("" & id, "\d+$")
                If mtc.Success Then
                    strNumber = mtc.Value
                    ' If the digit run exceeds the Integer range (more than 2147483647), TryParse
                    ' fails and the ID is returned without padding.
                    If Integer.TryParse(strNumber, intNumber) Then
                        strNumber = Format(intNumber, strFormat)
                        id = Regex.Replace("" & id, "\d+$", strNumber)
                    End If
                End If

                ' Only a leading uppercase H or S is rewritten, and the H step runs first. After
                ' it, the first character is no longer S, so at most one substitution happens.
                id = Regex.Replace("" & id, "^H", "平")
                id = Regex.Replace("" & id, "^S", "昭")
                ' The stored prefix goes in front of the rewritten ID, so DocumentNo is empty only
                ' when both are empty.
                Return m_strPrefix & id
            End Get
        End Property

    End Class
End Class

' Turns the claims and abstract text of a patent document into lists of item objects, and holds
' the drawing files for a figure. ClaimData and SummaryData do all their work in their
' constructors: each strips tags, decodes HTML entities, finds the patent or utility type and a
' title, and only when checking is requested creates a DataCheck that collects warnings. ClaimData
' splits the text at claim numbers and checks their order. SummaryData reads the subject, method
' and representative figure and checks the abstract length. PSItemData stores one item and notes
' heading words and fragments that look like broken brackets. ImageInfo keeps an original, a
' display and a working temp image and rebuilds the display PNG from the original.
Option Explicit On

Imports System.Linq
Imports System.Text
Imports System.Web
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop.Word
Imports PatStoryCW.clsPatStory_DocCommon_CW.DataCheckWarn


Partial Public Class clsPatStory_DocCommon_CW

#Region "SpecificationData - 明細書データ構造体"

    Partial Public Class SpecificationData

    End Class

#End Region

#Region "ClaimData - 請求項データ構造"

    ''' <summary>
    ''' Claims section parsed once at construction; every public member afterwards only reads the
    ''' fields filled by GetClaimItemData.
    ''' </summary>
    Public Class ClaimData

        ''' <summary>
        ''' When blnChkDoc is False no DataCheck is created, so CheckResult stays Nothing and no
        ''' order or format warnings are recorded.
        ''' </summary>
        Public Sub New(strText As String, Optional blnChkDoc As Boolean = False, Optional lstNGWords As List(Of String) = Nothing)
            GetClaimItemData(strText, blnChkDoc, lstNGWords)
        End Sub

        '特許分類
        Public ReadOnly Property TokuJitsuType As TOKU_JITSU_TYPE
            Get
                Return m_typTokuJitsu
            End Get
        End Property

        '請求項リスト
        Public ReadOnly Property ClaimList As List(Of PSItemData)
            Get
                Return m_lstItemData
            End Get
        End Property

        '文献タイトル
        Public ReadOnly Property Title As String
            Get
                Return m_strDocTitle
            End Get
        End Property

        '文献タイトル（一時）
        Public ReadOnly Property TitleTmp As String
            Get
                ' Holds the generic document name only when no title was found in the text;
                ' otherwise it stays "" while Title carries whatever GetDocTitle produced.
                Return m_strDocTitleTMP
            End Get
        End Property

        'チェック結果
        Public ReadOnly Property CheckResult As DataCheck
            Get
                Return m_dtc
            End Get
        End Property

        '文献の内容
        Public ReadOnly Property Text As String
            Get
                Return m_strText
            End Get
        End Property


        ''' <summary>
        ''' Cleans the text, detects the type and title, finds claim numbers at line starts,
        ''' optionally checks their sequence, then cuts the text between consecutive number matches
        ''' into one PSItemData per claim.
        ''' </summary>
        Private Sub GetClaimItemData(strText As String, blnChkDoc As Boolean, lstNGWords As List(Of String))

            Dim lst As New List(Of String)
            Dim MC As MatchCollection
            Dim MC2 As MatchCollection
            Dim M1 As Match
            Dim M2 As Match
            Dim iClaimIndex As Integer
            Dim iClaimLength As Integer
            Dim strDocTitle As String = ""
            Dim colHtItemName As Hashtable = Nothing
            Dim strItemName As String
            Dim strClaim As String
            Dim strMatch As String
            Dim strClaimNo As String
            Dim iClaimNo As Integer
            Dim iNo As Integer
            Dim lstClaimData As New List(Of PSItemData)
            Dim pTmp As PSItemData = Nothing

            ' Tags are removed before entities are decoded, so characters produced by HtmlDecode
            ' are never seen by the tag removal.
            strText = clsUtil_CW.RemoveTextTag(strText, True)
            strText = HttpUtility.HtmlDecode(clsUtil_CW.TrimMultiLine(strText))

            ' Text exposes this cleaned version, not the raw input.
            m_strText = strText

            '特許、実用判定
            m_typTokuJitsu = CheckTokuJitsuKeyWord("CLAIM", strText)

            Dim blnFIsTokkyo As Boolean
            blnFIsTokkyo = clsPatStory_DocCommon_CW.IsTokkyoType(m_typTokuJitsu)

            '文献タイトル
            strDocTitle = GetDocTitle("CLAIM", strText, m_strDocTitle)
            ' Falls back to a generic name so the item lookup below always receives a title, and
            ' records it separately in TitleTmp.
            If strDocTitle = "" Then
                strDocTitle = clsPatStory_Common_CW_BL.GetSimpleDocName("CLAIM")
                m_strDocTitleTMP = strDocTitle
            End If

            If blnChkDoc Then
                m_dtc = New DataCheck(blnFIsTokkyo)
                colHtItemName = ItemNameHash(blnFIsTokkyo)
            End If

            Dim strPattern As String
            ' A claim number is digits after a line feed and optional whitespace, followed by a
            ' half- or full-width period, comma or ideographic comma; "\n  2．" captures CLAIM_NO
            ' "2". A number on the very first line, with no line feed before it, is not matched.
            strPattern = "\n\s*(?<CLAIM_NO>\d+)[\.．,，､、]"

            'すべての請求項を取得
            MC = Regex.Matches("" & strText, strPattern)
            ' With no matches the split loop below runs zero times, so ClaimList ends up as an
            ' empty list rather than Nothing.
            If MC.Count = 0 Then
                If blnChkDoc Then
                    m_dtc.AddWarn("CLAIM", "CLAIM", "权利要求的编号", CHECK_TYPE.Format, MEDIUM_TYPE.Both, WARN_TYPE.Others, "没有记载权利要求号。", Nothing, Nothing, False)
                End If
            ElseIf blnChkDoc Then

                ' iNo counts accepted numbers, so the first must be 1 and each next one previous
                ' plus one.
                iNo = 0

                '順番のチェック
                For Each M1 In MC
                    strClaimNo = M1.Groups("CLAIM_NO").Value
                    strMatch = M1.Value.Trim

                    ' Example: numbers 1, 2, 2 give a duplicate message on the third, because "2."
                    ' is already in lst; numbers 1, 3 give an order message on "3.". lst holds the
                    ' trimmed matched text with its punctuation, so "2." followed by "2，" is
                    ' reported as an order error, not a duplicate. Checking stops at the first
                    ' problem.
                    If Not Integer.TryParse(strClaimNo, iClaimNo) OrElse iClaimNo <> iNo + 1 Then
                        Dim s As String
                        If lst.Contains(strMatch) Then
                            s = clsUtil_CW.GetStringFormat("""{0}""被输入为多数。", strMatch)
                        Else
                            s = clsUtil_CW.GetStringFormat("{0}的顺序不正确。", strMatch)
                        End If

                        s = clsUtil_CW.GetStringFormat("{0}" & vbCrLf & "（中断以后的顺序检查。）", s)
                        m_dtc.AddWarn("CLAIM", "CLAIM" & vbTab & strClaimNo, strMatch, CHECK_TYPE.Format, MEDIUM_TYPE.Both, WARN_TYPE.Others, s, Nothing, Nothing, False)
                        Exit For
                    End If

                    lst.Add(strMatch)
                    iNo = iNo + 1
                Next

            End If

            '請求項本項の取得
            Call clsPatStory_DocCommon_CW.GetItemData("CLAIM", "DOC_CLAIM", strDocTitle, strText, m_dtc, lstNGWords)


            '請求項単位に切り分け

            Dim strChg As String
            ' Regex alternation of CRLF, CR and LF, used to strip line breaks from the matched
            ' number text; "\n  3、" becomes "  3、", with its leading spaces kept.
            strChg = vbCrLf & "|" & vbCr & "|" & vbLf

            For Each M1 In MC

                strItemName = M1.Value
                strItemName = System.Text.RegularExpressions.Regex.Replace("" & strItemName, strChg, "")

                strClaimNo = M1.Groups("CLAIM_NO").Value
                ' Mid is 1-based, so +1 turns the 0-based position just after the match into Mid's
                ' start. For a match at index 10 of length 3, the body starts at 0-based 13, which
                ' is Mid position 14.
                iClaimIndex = M1.Index + M1.Length + 1

                '次の請求項があれば次の請求項の手前まで
                If M1.NextMatch.Success Then
                    ' Counts the characters between the end of this match and the start of the
                    ' next one. With this match at index 10, length 3, and the next at index 40,
                    ' the length is 27, covering 0-based 13 to 39. The next claim's leading line
                    ' feed is therefore not part of this body.
                    iClaimLength = M1.NextMatch.Index - M1.Index - M1.Length
                    strClaim = Mid("" & strText, iClaimIndex, iClaimLength)
                Else
                    ' The last claim runs to the end of the text.
                    strClaim = Mid("" & strText, iClaimIndex)
                End If

                ' Finds trailing marker lines made of the claim keyword, "#" and a number,
                ' optionally followed by the dependent-claim word, so the body can be cut before
                ' them.
                strPattern = "[\s\n　]+(权利要求)\s+\#\s+\d+(\s+附属项)*"
                MC2 = System.Text.RegularExpressions.Regex.Matches("" & strClaim, strPattern)
                If MC2.Count > 0 Then
                    ' MC2 was computed on the uncut body, and Left returns the whole string when
                    ' the index exceeds its length. The matches come in ascending order, so the
                    ' net effect is a cut at the first marker.
                    For Each M2 In MC2
                        strClaim = Left("" & strClaim, M2.Index)
                    Next
                End If

                ' The claim number goes into No, whose setter also fills Number (-1 when it is not
                ' an integer).
                pTmp = New PSItemData("CLAIM", "DOC_CLAIM", strItemName, strClaim, strClaimNo)
                lstClaimData.Add(pTmp)

            Next

            ' The list is replaced as a whole, so a ClaimData never exposes a partly built list.
            m_lstItemData = lstClaimData

        End Sub

        '請求項データ
        Private m_lstItemData As List(Of PSItemData)

        '文献タイトル
        Private m_strDocTitle As String = ""

        '文献タイトル（一時）
        Private m_strDocTitleTMP As String = ""

        '特許、実用度
        Private m_typTokuJitsu As TOKU_JITSU_TYPE = TOKU_JITSU_TYPE.None

        '文書データチェック結果
        Private m_dtc As DataCheck = Nothing

        '文献の内容
        Private m_strText As String = ""

    End Class

#End Region

#Region "要約データ構造体"

    ''' <summary>
    ''' Abstract section parsed once at construction into subject, method, representative figure and
    ''' a flag for the format without subject and method headings.
    ''' </summary>
    Public Class SummaryData

        ''' <summary>
        ''' As with ClaimData, CheckResult is Nothing unless blnChkDoc is True.
        ''' </summary>
        Public Sub New(strText As String, Optional blnChkDoc As Boolean = False, Optional lstNGWords As List(Of String) = Nothing)
            Call GetSummaryItemData(strText, blnChkDoc, lstNGWords)
        End Sub

        ''' <summary>
        ''' True only when neither a SUBJECT nor a METHOD item was found; Subject then holds the
        ''' whole cleaned abstract and Method stays "".
        ''' </summary>
        Public ReadOnly Property IsPCTFormat As Boolean
            Get
                Return m_blnIsPCTFormat
            End Get
        End Property

        '文献タイトル
        Public ReadOnly Property Title As String
            Get
                Return m_strDocTitle
            End Get
        End Property

        '文献タイトル（一時）
        Public ReadOnly Property TitleTmp As String
            Get
                Return m_strDocTitleTMP
            End Get
        End Property

        '特許実用タイプ
        Public ReadOnly Property TokuJitsuType As TOKU_JITSU_TYPE
            Get
                Return m_typTokuJitsu
            End Get
        End Property

        '課題
        Public ReadOnly Property Subject As String
            Get
                Return m_strSubject
            End Get
        End Property

        '解決手段
        Public ReadOnly Property Method As String
            Get
                Return m_strMethod
            End Get
        End Property

        '代表図
        Public ReadOnly Property SelectFigNo As String
            Get
                Return m_strSelectFigNo
            End Get
        End Property

        '要約リスト
        Public ReadOnly Property SummaryList As List(Of PSItemData)
            Get
                Return m_lstItemData
            End Get
        End Property

        'チェック結果
        Public ReadOnly Property CheckResult As DataCheck
            Get
                Return m_dtc
            End Get
        End Property

        '要約項目データの取得
        Private Sub GetSummaryItemData(strText As String, blnChkDoc As Boolean, lstNGWords As List(Of String))

            ' Unlike the claims, the items here come straight from GetItemData. Each is then
            ' cleaned or parsed according to its ID, and finally the combined subject and method
            ' length is checked when checking is on.
            Dim blnExistSubject As Boolean = False
            Dim blnExistMethod As Boolean = False
            Dim blnFIsTokkyo As Boolean
            Dim strDocTitle As String = ""
            Dim colHtItemName As Hashtable = Nothing
            Dim strTmp As String
            Dim MC As Match
            Dim strClaim As String

            strText = clsUtil_CW.RemoveTextTag(strText, True)
            strText = HttpUtility.HtmlDecode(clsUtil_CW.TrimMultiLine(strText))

            '特許、実用判定
            m_typTokuJitsu = CheckTokuJitsuKeyWord("SUMMARY", strText)
            blnFIsTokkyo = clsPatStory_DocCommon_CW.IsTokkyoType(m_typTokuJitsu)

            '文献タイトル

            strDocTitle = GetDocTitle("SUMMARY", strText, m_strDocTitle)
            If strDocTitle = "" Then
                strDocTitle = clsPatStory_Common_CW_BL.GetSimpleDocName("SUMMARY")
                m_strDocTitleTMP = strDocTitle
            End If

            If blnChkDoc Then
                m_dtc = New DataCheck(blnFIsTokkyo)
                colHtItemName = ItemNameHash(blnFIsTokkyo)
            End If

            '要約項目データの取得
            m_lstItemData = GetItemData("SUMMARY", "DOC_SUMMARY", strDocTitle, strText, m_dtc, lstNGWords)

            Dim iLen As Single
            Dim strSelectFigNo As String
            Dim eCheck As IMAGE_NO_CHECK_LEVEL

            For Each pItemData As PSItemData In m_lstItemData

                strClaim = pItemData.Text

                Select Case pItemData.ID
                    Case "SUBJECT", "METHOD"
                        ' Line breaks, bracket-only lines and general text preparation are applied
                        ' in this order. If the same ID appears twice, the later item overwrites
                        ' the earlier value.
                        strClaim = RemoveUnnecessaryNewLine(strClaim, False)
                        strClaim = RemovUunnecessaryBracketLine("SUMMARY", "SUMMARY", strClaim)
                        strClaim = PrepareText(strClaim, False)

                        If pItemData.ID = "SUBJECT" Then
                            m_strSubject = strClaim
                            blnExistSubject = True
                        Else
                            m_strMethod = strClaim
                            blnExistMethod = True
                        End If
                    Case "SELECT_FIGURE"
                        strTmp = ""

                        '【代表図】 図番号
                        strClaim = Trim(strClaim)
                        If Not Regex.IsMatch("" & strClaim, "^" & Regex.Escape("无") & "$") Then
                            MC = Regex.Match("" & strClaim, "^" & Regex.Escape("图") & "(.+)$")
                            If MC.Success Then
                                strSelectFigNo = MC.Groups(1).Value
                                ' strTmp is handed to CheckImageNo, and any text it holds
                                ' afterwards becomes the warning below. The number is stored
                                ' whenever the level is not Err, so a merely warned figure number
                                ' is still kept.
                                eCheck = clsPatStory_DocCommon_CW.CheckImageNo(strSelectFigNo, strTmp, "図番号")

                                If eCheck <> IMAGE_NO_CHECK_LEVEL.Err Then
                                    m_strSelectFigNo = strSelectFigNo
                                End If

                            Else
                                '"【代表図】 図番号"の形式でない
                                strTmp = "请输入附图符号。"
                            End If
                        End If


                        ' A single warning per figure item, keyed by the item's ID and name.
                        If blnChkDoc AndAlso strTmp <> "" Then
                            m_dtc.AddWarn("SUMMARY", pItemData.ID, pItemData.ItemName, CHECK_TYPE.Format, MEDIUM_TYPE.Both, WARN_TYPE.Others, strTmp, Nothing, Nothing, False)
                        End If

                End Select

            Next

            '2016/02/09 要約をPCT形式で作成していた場合の対処
            'PCT形式の場合には課題、解決手段がない。
            If Not blnExistSubject AndAlso Not blnExistMethod Then
                ' Uses the whole cleaned text, minus the title found in it, as the subject, with
                ' the same three cleanup steps as the item branch above.
                m_blnIsPCTFormat = True
                strTmp = Replace(strText, m_strDocTitle, "")
                strTmp = clsPatStory_DocCommon_CW.RemoveUnnecessaryNewLine(strTmp, False)
                strTmp = clsPatStory_DocCommon_CW.RemovUunnecessaryBracketLine("SUMMARY", "SUMMARY", strTmp)
                strTmp = clsPatStory_DocCommon_CW.PrepareText(strTmp, False)
                m_strSubject = strTmp
            End If

            If blnChkDoc Then
                ' The counted length excludes sup/sub tags (their inner text stays) and all line
                ' breaks, but counts spaces. 50 to 300 characters inclusive pass; for example, 320
                ' produces a warning showing 320.
                strTmp = clsUtil_CW.TrimMultiLine(m_strSubject & m_strMethod)
                strTmp = System.Text.RegularExpressions.Regex.Replace("" & strTmp, "</?su[pb](\s+[^>]*)?>", "", RegexOptions.IgnoreCase)
                strTmp = clsUtil_CW.ConvCrLfToLf(strTmp)
                strTmp = Replace(strTmp, vbLf, "")
                iLen = strTmp.Length

                If iLen < 50 OrElse iLen > 300 Then
                    m_dtc.AddWarn("SUMMARY", "SUMMARY", "摘要", 0, 2, 4, clsUtil_CW.GetStringFormat("摘要，需要在{0}〜{1}个字符范围中制作。" & vbCrLf & "（{2}字符）", 50, 300, iLen), Nothing, Nothing, False)
                End If

            End If

        End Sub

        Private m_lstItemData As List(Of PSItemData)

        '文献タイトル
        Private m_strDocTitle As String = ""

        '文献タイトル（一時）
        Private m_strDocTitleTMP As String = ""

        '特許実用タイプ
        Private m_typTokuJitsu As TOKU_JITSU_TYPE = TOKU_JITSU_TYPE.None

        'チェック結果
        Private m_dtc As DataCheck = Nothing

        'PCT形式の場合True
        Private m_blnIsPCTFormat As Boolean = False

        '課題
        Private m_strSubject As String = ""

        '解決手段
        Private m_strMethod As String = ""

        '代表図
        Private m_strSelectFigNo As String = ""

    End Class

#End Region

#Region "PSItemData - 各項目モデル"

    'クラス
    Public Class PSItemData

        ''' <summary>
        ''' One document item. The text is trimmed, and two lists are derived: heading words matched
        ''' by ITEM_PATTERN, starting with the item's own name, and leftover fragments that contain
        ''' a lone 【 or 】.
        ''' </summary>
        Public Sub New(strDocID As String, strID As String, strItemName As String, strText As String, Optional strNo As String = "")

            m_strDocID = strDocID
            m_strID = strID
            m_strItemName = strItemName
            m_strText = clsUtil_CW.TrimMultiLine(strText)

            ' Assigned through the property so m_intNo is parsed at the same time.
            Me.No = strNo

            '山括弧項目を先に入れておく。
            m_lstClosedBracketWord.Add(m_strItemName)

            ' Each heading match is recorded and then replaced by a line feed. Only unpaired
            ' brackets are left for the next pattern, and the line feed, being whitespace, keeps
            ' text on either side of a removed heading from joining into one fragment.
            Dim strTmp = m_strText
            Dim mc As MatchCollection
            mc = Regex.Matches("" & strTmp, ITEM_PATTERN)
            Dim m As Match
            For Each m In mc
                m_lstClosedBracketWord.Add(m.Value)
            Next
            m_lstClosedBracketWord = m_lstClosedBracketWord.Distinct.ToList

            '山括弧項目部分を改行に置き換える。
            strTmp = System.Text.RegularExpressions.Regex.Replace("" & strTmp, ITEM_PATTERN, vbLf)

            Dim strPattern As String
            ' Matches a 【 followed by a run without separators, or a run ending in 】; in "装置【0001"
            ' the fragment "【0001" is recorded.
            strPattern = "(【[^,，、。\s]*|[^,，、。\s]*】)" '閉じ括弧がない可能性


            Dim mc2 As MatchCollection
            mc2 = Regex.Matches("" & strTmp, strPattern)
            Dim m2 As Match
            For Each m2 In mc2
                m_lstWrongBracketWord.Add(m2.Value)
            Next
            m_lstWrongBracketWord = m_lstWrongBracketWord.Distinct.ToList

        End Sub

        'ドキュメントID
        Public ReadOnly Property DocID As String
            Get
                Return m_strDocID
            End Get
        End Property
        'ドキュメントID
        Private m_strDocID As String

        'ID
        Public ReadOnly Property ID As String
            Get
                Return m_strID
            End Get
        End Property
        Private m_strID As String

        '項目名
        Public Property ItemName As String
            Get
                Return m_strItemName
            End Get
            Set(value As String)
                m_strItemName = value
            End Set
        End Property
        Private m_strItemName As String

        'テキスト
        Public Property Text As String
            Get
                Return m_strText
            End Get
            Set(value As String)
                m_strText = value
            End Set
        End Property
        Private m_strText As String

        '項目番号
        Public Property No As String
            Get
                Return m_strNo
            End Get
            Set(value As String)
                m_strNo = value

                ' "12" gives 12, "A" gives -1, and "0" gives 0, which IsNumericNo still treats as
                ' not numeric.
                If Not Integer.TryParse(m_strNo, m_intNo) Then
                    m_intNo = -1
                End If

            End Set
        End Property
        Private m_strNo As String

        '項目番号数値
        Public ReadOnly Property Number As Integer
            Get
                Return m_intNo
            End Get
        End Property
        Private m_intNo As Integer = -1


        '開き括弧または閉じ括弧の数が異常な可能性
        Public ReadOnly Property ExistWrongBracket As Boolean
            Get
                Return (m_lstWrongBracketWord.Count > 0)
            End Get
        End Property

        Public ReadOnly Property ClosedBracketWordList As List(Of String)
            Get
                Return m_lstClosedBracketWord
            End Get
        End Property
        Private m_lstClosedBracketWord As New List(Of String)

        '開き括弧または閉じ括弧の数が異常な可能性
        Public ReadOnly Property WrongBracketWordList As List(Of String)
            Get
                Return m_lstWrongBracketWord
            End Get
        End Property
        Private m_lstWrongBracketWord As New List(Of String)

        '子要素
        Public ReadOnly Property ChildItemList As List(Of PSItemData)
            Get
                Return m_lstChildItem
            End Get
        End Property
        Private m_lstChildItem As New List(Of PSItemData)


        '項目番号が数値なのかどうか
        Public ReadOnly Property IsNumericNo As Boolean
            Get
                ' Only positive numbers count, so both "0" and non-numeric numbers give False.
                Return (m_intNo > 0)
            End Get
        End Property

        '項目番号との完全一致チェック
        ''' <summary>項目番号との完全一致チェック</summary>
        Public Function EqualNo(ByVal strNo As String) As Boolean
            ' Plain string comparison, so "01" does not equal "1" even though both have Number 1.
            Return (strNo = m_strNo)
        End Function

        '子要素に括弧の異常があるか
        Public Function ExistWrongBracketInChild() As Boolean
            ' Depth-first search through all descendants, returning at the first item with a
            ' broken bracket.
            For Each pItem As PSItemData In m_lstChildItem

                If pItem.ExistWrongBracket OrElse pItem.ExistWrongBracketInChild = True Then
                    Return True
                End If
            Next
            Return False
        End Function

        'ブロック種別（符号の説明の項目か）
        Public ReadOnly Property BlockType As Integer
            Get
                Return clsPatStory_DocCommon_CW.GetBlockType(m_strID)
            End Get
        End Property

        '項目名が見出し（【】）かどうか
        Public ReadOnly Property IsTitle As Boolean
            Get
                ' True only when the whole item name, apart from surrounding whitespace, is a
                ' single ITEM_PATTERN heading.
                Return Regex.IsMatch("" & m_strItemName, "^\s*" & ITEM_PATTERN & "\s*$")
            End Get
        End Property

        '同じ親の中の行の順番
        Public Property ItemRowSeq As Integer = 0

    End Class

#End Region

#Region "ImageInfo - 図面情報"

    ''' <summary>
    ''' 図面情報
    ''' </summary>
    Partial Public Class ImageInfo

        Implements IDisposable

        ''' <summary>デフォルト表示率</summary>
        Public Const SHOW_RATIO_DEFAULT As Integer = 0
        ''' <summary>デフォルトの明暗しきい値</summary>
        Public Const DEFAULT_LUMINANCE_CUT_OFF As Integer = 70

#Region "変数"

        '図の種類
        Private m_imgType As clsPatStory_Common_CW_BL.IMAGE_TYPE
        '図の文字列
        Private m_strText As String
        '表示角度
        Private m_angDisplay As clsPatStory_Common_CW_BL.IMAGE_ANGLE
        '文書上での図の角度
        Private m_angDoc As clsPatStory_Common_CW_BL.IMAGE_ANGLE
        '図中符号文字列情報リスト
        Private m_lstFigureSignAreas As List(Of clsPatStory_Common_CW_BL.FigureSignAreas)
        '図中符号チェックを行うか否か
        Private m_blnAllowCheckSign As Boolean
        '図情報（デフォルト）
        Private m_tmpOrgFile As clsUtil_CW.TempFile
        '図情報（表示形式）
        Private m_tmpDispFile As clsUtil_CW.TempFile
        '図情報（表示）
        Private m_tmpCurImg As clsUtil_CW.TempFile
        '表示率(30〜60で指定、0なら自動)
        Private m_intShowRatio As Integer
        '位置
        Private m_pos As Point
        '図画像ファイルのサイズ
        Private m_sizImage As Size
        '番号連動での文字色
        Private m_lstTextColor As List(Of clsPatStory_Common_CW_BL.HilightTextColor.TEXT_COLOR)
        '図の格納形式
        Private m_fmtType As IMAGE_FORMAT_TYPE
        '2値化の時の白黒境域
        Private m_intCutOff As Integer
        'Disposeしたかどうか
        Private m_blnDisposed As Boolean

        '画像の形式変換を通すか否か
        Private m_blnConvImageFormat As Boolean

#End Region

#Region "関数"

        ''' <summary>
        ''' リソースを破棄する。
        ''' </summary>
        ''' <param name="disposing"></param>
        ''' <remarks></remarks>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' The flag makes repeated calls harmless. The three temp files are released only on
            ' the disposing path, and any ImageInfo sharing them through Copy(True) loses them as
            ' well.
            If Not Me.m_blnDisposed Then
                If (disposing) Then
                    DisposeTempFile(Me.m_tmpOrgFile)
                    DisposeTempFile(Me.m_tmpDispFile)
                    DisposeTempFile(Me.m_tmpCurImg)
                End If
                m_blnDisposed = True
            End If
        End Sub

#End Region

#Region "プロパティ"

        ''' <summary>
        ''' 図の種類
        ''' </summary>
        Public Property ImageType As clsPatStory_Common_CW_BL.IMAGE_TYPE
            Get
                Return m_imgType
            End Get
            Set(value As clsPatStory_Common_CW_BL.IMAGE_TYPE)
                m_imgType = value
            End Set
        End Property


        ''' <summary>
        ''' 図の文字列
        ''' </summary>
        Public Property Text As String
            Get
                Return m_strText
            End Get
            Set(value As String)
                m_strText = value
            End Set
        End Property


        ''' <summary>
        ''' 図中符号情報リスト
        ''' </summary>
        Public ReadOnly Property FigureSignAreaList As List(Of clsPatStory_Common_CW_BL.FigureSignAreas)
            Get
                Return m_lstFigureSignAreas
            End Get
        End Property


        Public Property FormatType As IMAGE_FORMAT_TYPE
            Get
                Return m_fmtType
            End Get
            Set(value As IMAGE_FORMAT_TYPE)
                m_fmtType = value
            End Set
        End Property

        '2値化の時の白黒境界域(%)
        Public Property CutOff As Integer
            Get
                Return m_intCutOff
            End Get
            Set(value As Integer)
                m_intCutOff = value
            End Set
        End Property

        ''' <summary>
        ''' 表示角度
        ''' </summary>
        Public Property DisplayAngle As clsPatStory_Common_CW_BL.IMAGE_ANGLE
            Get
                Return m_angDisplay
            End Get
            Set(value As clsPatStory_Common_CW_BL.IMAGE_ANGLE)
                m_angDisplay = value
            End Set
        End Property


        ''' <summary>
        ''' 文書上での図の角度
        ''' </summary>
        Public Property DocumentAngle As clsPatStory_Common_CW_BL.IMAGE_ANGLE
            Get
                Return m_angDoc
            End Get
            Set(value As clsPatStory_Common_CW_BL.IMAGE_ANGLE)
                m_angDoc = value
            End Set
        End Property


        ''' <summary>
        ''' 図中符号チェックを行うか否か
        ''' </summary>
        Public Property AllowCheckSign As Boolean
            Get
                Return m_blnAllowCheckSign
            End Get
            Set(value As Boolean)
                m_blnAllowCheckSign = value
            End Set
        End Property


        ''' <summary>
        ''' 図情報が設定されているか？
        ''' </summary>
        Public ReadOnly Property ExistImage As Boolean
            Get
                ' True only when an original temp file object is set and its file exists.
                Return (Not Me.m_tmpOrgFile Is Nothing AndAlso Me.m_tmpOrgFile.ExistTempFile)
            End Get
        End Property


        ''' <summary>
        ''' 図情報（ファイルパス）
        ''' </summary>
        Public Property TempFile As clsUtil_CW.TempFile
            Get
                Return m_tmpOrgFile
            End Get
            Set(value As clsUtil_CW.TempFile)
                ' Clears the cached size so ImageSize reloads it. When the conversion flag is set,
                ' the display and working images are rebuilt from the new original right away.
                m_tmpOrgFile = value
                m_sizImage = Size.Empty
                If Me.m_blnConvImageFormat Then
                    SetImageFormat()
                End If
            End Set
        End Property


        ''' <summary>
        ''' 図画像ファイルを設定する
        ''' </summary>
        ''' <param name="tmpOrgFile">オリジナル画像</param>
        ''' <param name="tmpDispFile">表示用画像</param>
        ''' <param name="tmpCurImg">表示用の画像で2値化していた場合は2値化前の画像、それ以外の場合は作業領域を指定</param>
        ''' <param name="sizImage">画像寸法</param>
        Friend Sub SetImageTemp(tmpOrgFile As clsUtil_CW.TempFile,
                             tmpDispFile As clsUtil_CW.TempFile,
                             tmpCurImg As clsUtil_CW.TempFile,
                             sizImage As Size)

            ' Attaches the given temp files as they are, without conversion; the caller supplies a
            ' size that matches them.
            Me.m_tmpOrgFile = tmpOrgFile
            Me.m_tmpDispFile = tmpDispFile
            Me.m_tmpCurImg = tmpCurImg
            Me.m_sizImage = sizImage

        End Sub


        ''' <summary>
        ''' 自動設定の図設定ではない、その他を選択した時にデフォルトの画像内容を整える
        ''' </summary>
        Public Sub SetImageFormat()

            ' With no original there is nothing to render, so the display and working references
            ' and the size are cleared.
            If Me.m_tmpOrgFile Is Nothing Then
                Me.m_tmpDispFile = Nothing
                Me.m_tmpCurImg = Nothing
                Me.m_sizImage = Size.Empty

            Else

                Try
                    ' The previous display file is released before a new temp file takes its
                    ' place, so each call leaves exactly one display file.
                    Using bmp As New Bitmap(Me.m_tmpOrgFile.FileName)
                        DisposeTempFile(Me.m_tmpDispFile)
                        Me.m_tmpDispFile = New clsUtil_CW.TempFile("", False)

                        ' Auto is resolved once into Binary or GrayScale by IsBlackWhite.
                        ' FormatType then reports the resolved value, and later calls do not
                        ' detect again.
                        If Me.m_fmtType = IMAGE_FORMAT_TYPE.Auto Then
                            If clsPatStory_Common_CW_BL.IsBlackWhite(bmp) Then
                                Me.m_fmtType = IMAGE_FORMAT_TYPE.Binary
                            Else
                                Me.m_fmtType = IMAGE_FORMAT_TYPE.GrayScale
                            End If
                        End If

                        ' The 24bpp canvas has the original's pixel size and resolution, so the
                        ' saved PNG keeps the same dimensions and DPI.
                        Using bmpDisp As New Bitmap(bmp.Width, bmp.Height, Imaging.PixelFormat.Format24bppRgb)

                            bmpDisp.SetResolution(bmp.HorizontalResolution, bmp.VerticalResolution)

                            Me.m_sizImage = bmpDisp.Size

                            Using g As Graphics = Graphics.FromImage(bmpDisp)
                                ' The white fill makes any transparent area of the source appear
                                ' white in the display image.
                                g.Clear(Color.White)

                                ' Original draws the source unchanged. Other formats draw the
                                ' converted image, which is also kept as the working image, onto
                                ' the 24bpp canvas.
                                If Me.m_fmtType = IMAGE_FORMAT_TYPE.Original Then

                                    g.DrawImage(bmp, 0, 0, bmp.Width, bmp.Height)
                                Else

                                    Using msTmp As MemoryStream = GetImageStream(bmp)
                                        DisposeTempFile(Me.m_tmpCurImg)
                                        Me.m_tmpCurImg = clsPatStory_Common_CW_BL.SaveTempImage(msTmp)
                                        Using bmpTmp As New Bitmap(msTmp)
                                            g.DrawImage(bmpTmp, 0, 0, bmp.Width, bmp.Height)
                                        End Using
                                    End Using

                                End If
                            End Using
                            ' Always written as PNG, whatever the temp file's name.
                            bmpDisp.Save(Me.m_tmpDispFile.FileName, Imaging.ImageFormat.Png)
                        End Using

                    End Using
                Catch ex As Exception
                    ' On any failure, such as an unreadable image, all three temp files are
                    ' released and cleared, so ExistImage becomes False and the original is
                    ' dropped too.
                    DisposeTempFile(Me.m_tmpOrgFile)
                    DisposeTempFile(Me.m_tmpDispFile)
                    DisposeTempFile(Me.m_tmpCurImg)
                    Me.m_tmpOrgFile = Nothing
                    Me.m_tmpDispFile = Nothing
                    Me.m_tmpCurImg = Nothing
                End Try

            End If

        End Sub


        ''' <summary>
        ''' Reached only for non-Original formats after Auto has been resolved. GrayScale uses the
        ''' library's default level, and every other format gets 1bpp conversion with the cut-off as
        ''' a fraction: 70 becomes 0.7.
        ''' </summary>
        Private Function GetImageStream(bmp As Bitmap) As MemoryStream
            Dim ms As MemoryStream = Nothing
            If Me.m_fmtType = IMAGE_FORMAT_TYPE.GrayScale Then
                ms = clsPatStory_Common_CW_BL.ConvImageToGrayScale(bmp, clsPatStory_Common_CW_BL.IMAGE_DEFAULT_LEVEL_GRAYSCALE, bmp.HorizontalResolution, bmp.VerticalResolution)
            Else
                ms = clsPatStory_Common_CW_BL.ConvImageTo1bbpIndexed(bmp, Me.m_intCutOff / 100)
            End If

            Return ms
        End Function


        ''' <summary>
        ''' Stored as given; the setter does no range check.
        ''' </summary>
        Public Property ShowRatio As Integer
            Get
                Return m_intShowRatio
            End Get
            Set(value As Integer)
                m_intShowRatio = value
            End Set
        End Property

        Public Property Position As Point
            Get
                Return m_pos
            End Get
            Set(value As Point)
                m_pos = value
            End Set
        End Property

        ''' <summary>
        ''' Read lazily from the original file when no size is cached; SetImageFormat instead sets
        ''' it from the display bitmap, which has the same dimensions.
        ''' </summary>
        Public ReadOnly Property ImageSize As Size
            Get
                If m_sizImage = Size.Empty AndAlso Me.ExistImage Then
                    Using bmp As New Bitmap(m_tmpOrgFile.FileName)
                        m_sizImage = bmp.Size
                    End Using
                End If
                Return m_sizImage
            End Get
        End Property

        ''' <summary>
        ''' 文字色リスト
        ''' </summary>
        Public ReadOnly Property TextColorList As List(Of clsPatStory_Common_CW_BL.HilightTextColor.TEXT_COLOR)
            Get
                Return m_lstTextColor
            End Get
        End Property

#End Region

#Region "コピー処理"

        ''' <summary>コピーを行う</summary>
        Public Function Copy(Optional blnShareTempInstance As Boolean = False) As ImageInfo

            Dim strImageName As String = ""
            Dim img As ImageInfo

            ' Shared mode hands the same temp file objects to the copy, so disposing either
            ' instance releases files the other still refers to. FormatType and CutOff are set
            ' after construction, overriding the Auto and default values passed in.
            If blnShareTempInstance Then
                '同じインスタンスを渡す
                img = New ImageInfo(Me.m_imgType, "", IMAGE_FORMAT_TYPE.Auto, ImageInfo.DEFAULT_LUMINANCE_CUT_OFF, True)
                img.FormatType = Me.m_fmtType
                img.CutOff = Me.m_intCutOff
                img.SetImageTemp(Me.m_tmpOrgFile, Me.m_tmpDispFile, Me.m_tmpCurImg, Me.m_sizImage)
            Else
                If Not Me.m_tmpOrgFile Is Nothing Then
                    strImageName = Me.m_tmpOrgFile.FileName
                End If
                ' Independent mode builds a new instance from the original's file name, with this
                ' instance's format and cut-off.
                img = New ImageInfo(Me.m_imgType, strImageName, Me.m_fmtType, Me.m_intCutOff, True)
            End If


            ' Text, both angles and the sign-check flag are copied; ShowRatio, Position and the
            ' text color list are not.
            img.Text = Me.Text
            img.DisplayAngle = Me.DisplayAngle
            img.DocumentAngle = Me.DocumentAngle
            img.AllowCheckSign = Me.AllowCheckSign
            ' Each sign area is copied through its own Copy, so the lists are not shared; this
            ' loop expects the source's list to exist.
            For Each fig As clsPatStory_Common_CW_BL.FigureSignAreas In m_lstFigureSignAreas
                img.FigureSignAreaList.Add(fig.Copy())
            Next

            Return img

        End Function

#End Region

    End Class

#End Region


End Class

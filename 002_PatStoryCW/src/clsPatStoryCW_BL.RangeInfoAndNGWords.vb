' Holds the data types the business-logic class uses to describe Word document ranges, to turn
' pasted application-item text into formatted per-item text blocks, and to keep a per-user list of
' flagged words on disk. ItemRangeInfo splits a Word range into a name part and a trimmed text
' part, and shrinks the caller's range to match. AppItemInfo parses bracket-labelled lines through
' AppItemRow and uses AppSubItemInfo to check that each item's sub-labels repeat in one fixed
' order. It then builds one padded text block per item ID and reports failure through ErrMsg
' instead of throwing. NGWords loads NGWords.xml from the user folder, merges entries from an
' embedded resource when the file is missing or older than the current version, and writes the
' list back through Save.
Imports Word = Microsoft.Office.Interop.Word
Imports Microsoft.Office.Tools.Word
Imports System.Text.RegularExpressions
Imports System.IO
Imports PatStoryCW.clsPatStory_DocCommon_CW
Imports PatStoryCW.clsUtil_CW
Imports System.Xml

Partial Public Class clsPatStoryCW_BL

    ''' <summary>
    ''' 処理対象の文書の範囲情報
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class DocRange

        ''' <summary>
        ''' Two targets, one for the specification body and one for the claims, matching the two
        ''' check flags kept per word in NG_WORD_PARA.
        ''' </summary>
        Private Enum NG_WORD_TARGET_TYPE
            Specification
            Claim
        End Enum


    End Class

    ''' <summary>
    ''' 請求項番号の範囲
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ClaimNoRange

        ''' <summary>
        ''' 請求項の項目番号
        ''' </summary>
        ''' <remarks></remarks>
        Private m_intClaimNo As Integer
        ''' <summary>
        ''' 請求項名称の範囲
        ''' </summary>
        ''' <remarks></remarks>
        Private m_rngTitle As Word.Range
        ''' <summary>
        ''' 請求項条文の範囲
        ''' </summary>
        ''' <remarks></remarks>
        Private m_rngText As Word.Range

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="intClaimNo"></param>
        ''' <param name="rngTitle"></param>
        ''' <param name="rngText"></param>
        ''' <remarks></remarks>
        Public Sub New(intClaimNo As Integer, rngTitle As Word.Range, rngText As Word.Range)
            ' Stores the ranges as passed, with no Duplicate, so TitleRange and TextRange are the
            ' caller's own Word.Range objects and reflect any later SetRange made on them.
            m_intClaimNo = intClaimNo
            m_rngTitle = rngTitle
            m_rngText = rngText
        End Sub

        ''' <summary>
        ''' 請求項の項目番号
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ClaimNo() As Integer
            Get
                Return m_intClaimNo
            End Get
        End Property

        ''' <summary>
        ''' 請求項名称の範囲
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property TitleRange() As Word.Range
            Get
                Return m_rngTitle
            End Get
        End Property

        ''' <summary>
        ''' 請求項条文の範囲
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property TextRange() As Word.Range
            Get
                Return m_rngText
            End Get
        End Property

    End Class

    ''' <summary>
    ''' 項目インデックス情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ItemIndexInfo

        ''' <summary>
        ''' ID
        ''' </summary>
        ''' <remarks></remarks>
        Private m_strID As String
        ''' <summary>
        ''' 項目名
        ''' </summary>
        ''' <remarks></remarks>
        Private m_strItemName As String
        ''' <summary>
        ''' 範囲インデックス
        ''' </summary>
        ''' <remarks></remarks>
        Private m_intIdx As Integer
        ''' <summary>
        ''' 番号
        ''' </summary>
        ''' <remarks></remarks>
        Private m_intNumber As Integer
        ''' <summary>
        ''' 項目ヘッダー（名称の前の【】を含む文字列の範囲）かどうか
        ''' </summary>
        ''' <remarks></remarks>
        Private m_blnItemHeader As Boolean

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="strID">ID</param>
        ''' <param name="strItemName">項目名</param>
        ''' <param name="intIdx">範囲インデックス</param>
        ''' <remarks></remarks>
        Public Sub New(strID As String, strItemName As String, intIdx As Integer, Optional intNumber As Integer = -1, Optional blnItemHeader As Boolean = False)
            ' All five values are set only here and exposed read-only, so an instance never
            ' changes after construction; Number defaults to -1 and Header to False when omitted,
            ' and RangeIndex is kept as given with no bounds check.
            m_strID = strID
            m_strItemName = strItemName
            m_intIdx = intIdx
            m_intNumber = intNumber
            m_blnItemHeader = blnItemHeader
        End Sub

        ''' <summary>
        ''' ID
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ID() As String
            Get
                Return m_strID
            End Get
        End Property

        ''' <summary>
        ''' 項目名
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ItemName() As String
            Get
                Return m_strItemName
            End Get
        End Property

        ''' <summary>
        ''' 範囲インデックス
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property RangeIndex() As Integer
            Get
                Return m_intIdx
            End Get
        End Property

        ''' <summary>
        ''' 番号
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Number() As Integer
            Get
                Return m_intNumber
            End Get
        End Property

        ''' <summary>
        ''' 項目ヘッダー（名称の前の【】を含む文字列の範囲）かどうか
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Header() As Boolean
            Get
                Return m_blnItemHeader
            End Get
        End Property

    End Class

    ''' <summary>
    ''' 項目範囲情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ItemRangeInfo

        ''' <summary>
        ''' 範囲の種別
        ''' </summary>
        ''' <remarks></remarks>
        Enum RANGE_TYPE
            ''' <summary>
            ''' 全体
            ''' </summary>
            ''' <remarks></remarks>
            All
            ''' <summary>
            ''' 名称
            ''' </summary>
            ''' <remarks></remarks>
            Name
            ''' <summary>
            ''' 本文
            ''' </summary>
            ''' <remarks></remarks>
            Text
        End Enum

        ''' <summary>
        ''' ID
        ''' </summary>
        ''' <remarks></remarks>
        Private m_strID As String
        ''' <summary>
        ''' 項目名
        ''' </summary>
        ''' <remarks></remarks>
        Private m_strItemName As String
        ''' <summary>
        ''' 項目番号
        ''' </summary>
        ''' <remarks></remarks>
        Private m_intNumber As Integer
        ''' <summary>
        ''' 項目範囲
        ''' </summary>
        ''' <remarks></remarks>
        Private m_rngItem As Word.Range
        ''' <summary>
        ''' 名称の範囲
        ''' </summary>
        ''' <remarks></remarks>
        Private m_rngName As Word.Range = Nothing
        ''' <summary>
        ''' 本文の範囲
        ''' </summary>
        ''' <remarks></remarks>
        Private m_rngText As Word.Range = Nothing
        ''' <summary>
        ''' 項目ヘッダー（名称の前の【】を含む文字列の範囲）かどうか
        ''' </summary>
        ''' <remarks></remarks>
        Private m_blnItemHeader As Boolean = False

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="strID">ID</param>
        ''' <param name="strItemName">項目名</param>
        ''' <param name="rngItem">項目範囲</param>
        ''' <remarks></remarks>
        Public Sub New(strID As String, strItemName As String, rngItem As Word.Range, Optional intNumber As Integer = -1, Optional blnItemHeader As Boolean = False)

            ' Three layouts are built, chosen by strID and blnItemHeader; NameRange and TextRange
            ' are Duplicates, so moving them later never disturbs the caller's range, but in both
            ' non-empty-ID layouts ItemRangeTextSet moves rngItem itself.
            m_strID = strID
            m_strItemName = strItemName

            ' An empty ID marks the title: ItemRange and NameRange stay Nothing, TextRange is an
            ' untrimmed copy of the whole range, and Number stays 0 and Header False because
            ' neither optional argument is read on this path.
            If m_strID = "" Then
                '---------------------------------------------------------------------------
                ' 表題の場合
                '---------------------------------------------------------------------------
                m_rngName = Nothing
                m_rngItem = Nothing
                m_rngText = rngItem.Duplicate
            Else

                ' Keeps the caller's object rather than a copy, so the end adjustment
                ' ItemRangeTextSet makes to rngItem is also seen through ItemRange.
                m_rngItem = rngItem
                m_blnItemHeader = blnItemHeader

                If m_blnItemHeader Then
                    '---------------------------------------------------------------------------
                    ' 項目ヘッダーの範囲の場合
                    '---------------------------------------------------------------------------
                    Dim rngName As Word.Range = m_rngItem.Duplicate
                    ' The name is collapsed to an empty range at the item start, so NameRange
                    ' exists but covers no text, while TextRange starts as the whole header range
                    ' and is then trimmed.
                    Dim intAnchorPos As Integer = rngName.Start
                    rngName.SetRange(intAnchorPos, intAnchorPos)
                    m_rngName = rngName
                    m_rngText = m_rngItem.Duplicate
                    ' Number is not assigned on this path and stays 0, not the -1 default of the
                    ' constructor argument.
                    ItemRangeTextSet(rngItem)

                Else
                    '---------------------------------------------------------------------------
                    ' 一般の項目名称の場合
                    '---------------------------------------------------------------------------
                    m_intNumber = intNumber

                    ' Starts from a copy of the whole item; if its text already equals the item
                    ' name the Find is skipped and the name range stays the whole item, which
                    ' leaves TextRange empty at the item end.
                    m_rngName = m_rngItem.Duplicate
                    With m_rngName.Find
                        .Forward = True
                        .Text = m_strItemName
                        If m_rngName.Text <> m_strItemName Then
                            ' On success Execute narrows m_rngName to the first match of the item
                            ' name inside the item; on failure NameRange becomes Nothing,
                            ' TextRange stays Nothing and no trimming runs, so callers must check
                            ' NameRange before using TextRange.
                            If Not .Execute() Then
                                m_rngName = Nothing
                                Exit Sub
                            End If
                        End If

                        m_rngText = m_rngItem.Duplicate                                    ' 項目条文の範囲を取得
                        ' The text runs from just after the found name to the item end; e.g. an
                        ' item spanning 100 to 160 whose name sits at 100 to 106 gives a text
                        ' range of 106 to 160 before trimming.
                        m_rngText.SetRange(m_rngName.End, m_rngItem.End)

                        ItemRangeTextSet(rngItem)

                    End With

                End If

            End If

        End Sub

        ''' <summary>
        ''' ID
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ID() As String
            Get
                Return m_strID
            End Get
        End Property

        ''' <summary>
        ''' 項目名
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ItemName() As String
            Get
                Return m_strItemName
            End Get
        End Property

        ''' <summary>
        ''' 項目番号
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Number() As Integer
            Get
                Return m_intNumber
            End Get
        End Property

        ''' <summary>
        ''' 項目範囲
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ItemRange() As Word.Range
            Get
                Return m_rngItem
            End Get
        End Property

        ''' <summary>
        ''' 名称の範囲
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property NameRange() As Word.Range
            Get
                Return m_rngName
            End Get
        End Property

        ''' <summary>
        ''' 本文の範囲
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property TextRange() As Word.Range
            Get
                Return m_rngText
            End Get
        End Property

        ''' <summary>
        ''' 項目ヘッダー（名称の前の【】を含む文字列の範囲）かどうか
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Header() As Boolean
            Get
                Return m_blnItemHeader
            End Get
        End Property

        ''' <summary>
        ''' 範囲テキストのセット
        ''' </summary>
        ''' <param name="rngItem"></param>
        ''' <remarks></remarks>
        Private Sub ItemRangeTextSet(rngItem As Word.Range)

            ' Trims whitespace off both ends of m_rngText by measuring regex matches on a copy of
            ' its text and applying the matched lengths as character offsets to the range start
            ' and end.
            Dim strRangeText As String = m_rngText.Text

            ' 項目条文の直前、直後のスペースは含まないようにする
            strRangeText = Regex.Replace("" & strRangeText, "　([^\s])", "＠＄＃＆％＃＆％＄＃＠$1")
            ' The replace above swaps each full-width space that directly precedes a non-space
            ' character for a marker, so that space is not counted as leading whitespace; e.g. a
            ' CR, two full-width spaces and 'abc' gives a head match of 2 and the range keeps the
            ' second space.
            Dim mtchHead As Match = Regex.Match("" & strRangeText, "^\s+")
            If mtchHead.Success Then
                Dim intSpcLen As Integer = mtchHead.Length
                ' 検索結果の範囲を設定
                m_rngText.SetRange(m_rngText.Start + intSpcLen, m_rngText.End)
            End If
            ' Puts those full-width spaces back before the tail is measured; the head length is
            ' unaffected because the head match stops before the first marker.
            strRangeText = Replace(strRangeText, "＠＄＃＆％＃＆％＄＃＠", "　")

            ' Any trailing whitespace, full-width spaces and paragraph marks included, is cut from
            ' the end; e.g. text ending in 'abc' plus CR and LF pulls the range end back by 2.
            Dim mtchTail As Match = Regex.Match("" & strRangeText, "\s+$")
            If mtchTail.Success Then
                Dim intSpcLen As Integer = mtchTail.Length
                ' 検索結果の範囲を設定
                m_rngText.SetRange(m_rngText.Start, m_rngText.End - intSpcLen)

                ' Also pulls the end of the caller's range, and so ItemRange, back to the trimmed
                ' text end; this happens only when trailing whitespace was found, and rngItem's
                ' start is never moved.
                rngItem.SetRange(rngItem.Start, m_rngText.End)

            End If

        End Sub

    End Class

    ''' <summary>
    ''' 出願項目情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Class AppItemInfo

        ''' <summary>
        ''' 項目文字列群
        ''' </summary>
        ''' <remarks>Key:ID、Value:文字列</remarks>
        Private m_dicItemText As New Dictionary(Of String, String)

        ''' <summary>
        ''' エラーメッセージ
        ''' </summary>
        ''' <remarks></remarks>
        Private m_strErrMsg As String = ""

        ''' <summary>
        ''' 項目順序リスト
        ''' </summary>
        ''' <remarks></remarks>
        Private m_lstItemOrder As New List(Of String)

        ''' <summary>
        ''' 特実区分
        ''' </summary>
        ''' <remarks></remarks>
        Private m_typTJ As clsPatStory_DocCommon_CW.TOKU_JITSU_TYPE = TOKU_JITSU_TYPE.None

        ''' <summary>
        ''' 特実区分
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property TokuJitsuType() As clsPatStory_DocCommon_CW.TOKU_JITSU_TYPE
            Get
                Return m_typTJ
            End Get
            Set(value As clsPatStory_DocCommon_CW.TOKU_JITSU_TYPE)
                ' Settable from outside, so a caller can replace the value merged from the rows
                ' during parsing.
                m_typTJ = value
            End Set
        End Property

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="strDataText"></param>
        ''' <remarks></remarks>
        Public Sub New(strDataText As String)

            ' Parsing runs in two passes: the first validates lines and groups them by item ID,
            ' the second builds the text for each group; any bad line sets ErrMsg and returns
            ' before the second pass, leaving ItemTextDic and ItemOrderList empty.
            Dim strInfoText As String = clsUtil_CW.TrimMultiLine(strDataText)
            ' When the text lacks that label anywhere (a plain substring search), a fixed line
            ' carrying it is appended so the parse also yields that row.
            If InStr(strInfoText, "收件人") = 0 Then strInfoText &= vbCrLf & "收件人 专利局局长" & vbCrLf

            ' Cr, LfをLfに変換（同じくCr, LfをVbCrLfに変換する場合は、VbLfをVbCrLfに置換すればいい）
            strInfoText = clsUtil_CW.ConvCrLfToLf(strInfoText)

            Dim lstInfoLine() As String = Split(strInfoText, vbLf)
            ' Maps each item ID to its rows in input order; rows of one ID need not be adjacent in
            ' the input.
            Dim dicContents As New Dictionary(Of String, List(Of AppItemRow))
            ' One AppSubItemInfo per item ID records the sub-labels seen for that ID in first-seen
            ' order.
            Dim lstSubItem As New List(Of AppSubItemInfo)

            ' Together with intLineCount this tracks the position in the expected sub-label cycle;
            ' the count resets to 0 whenever the ID changes, so rows of an ID that resume after
            ' another ID must start again from its first sub-label.
            Dim strPreGrpID As String = ""              ' 一行ごとの項目を処理するため、直前の行の項目IDのグループを保持する
            Dim intLineCount As Integer = 0             ' 一行ごとの項目を処理するため、直前の行の項目IDのグループに含まれる行数を保持する

            For Each strInfoLine As String In lstInfoLine

                Dim strWork As String = Trim(strInfoLine)

                ' Blank lines are skipped and do not reset the ID tracking.
                If strWork = "" Then Continue For

                ' 行データを取得
                Dim row As New AppItemRow(strWork)

                ' A line is usable only if it has the bracket-label shape and its label is found
                ' in the keyword table; anything else ends parsing with the raw, untrimmed line
                ' quoted in ErrMsg.
                If row.Available Then

                    Dim strGrpID As String = row.ID
                    Dim strSubName As String = row.SubName

                    If strGrpID <> strPreGrpID Then
                        intLineCount = 0
                    End If

                    ' 記載済みの枝項目をサーチ
                    Dim infSubItem As AppSubItemInfo = lstSubItem.Find(Function(x) x.ID = strGrpID)

                    If infSubItem Is Nothing Then

                        ' 枝項目がまだ未登録だった場合

                        ' 新規に枝項目情報を作成
                        infSubItem = New AppSubItemInfo(strGrpID)
                        lstSubItem.Add(infSubItem)

                    End If

                    ' 枝項目リストをセット
                    Dim lstSubItemWork As List(Of String) = infSubItem.SubItemList

                    ' Sub-labels are learned until the cycle closes: the list grows with each new
                    ' sub-label and Fill is set when one repeats or when a row has no sub-label;
                    ' e.g. rows with sub-labels A, B, A give the list [A, B] with Fill set on the
                    ' third row.
                    If infSubItem.Fill Then

                        ' 枝項目の項目が揃っている状態だったら

                        If Not lstSubItemWork.Contains(strSubName) Then
                            ' 不正データだった場合

                            ' エラーメッセージをセット
                            m_strErrMsg = GetStringFormat("有非法数据。" & vbCrLf & "{0}", New String() {strInfoLine})

                            ' Once Fill is set, a sub-label not in the learned list is invalid and
                            ' stops the parse.
                            Exit Sub

                        End If

                    Else

                        ' 枝項目の項目が揃っていない状態だったら

                        If lstSubItemWork.Contains(strSubName) Then

                            ' 既に一度出てきた項目だった（項目はすべて出揃った）場合

                            ' フラグを立てる
                            infSubItem.Fill = True

                        Else

                            ' まだ一度も出てきていない項目だった場合

                            ' データを追加
                            lstSubItemWork.Add(strSubName)

                            ' An empty sub-label closes the list at once, so an ID whose first row
                            ' has no sub-label requires every later row of that ID to have none
                            ' either.
                            If strSubName = "" Then

                                ' 枝項目で完結している場合

                                ' フラグを立てる
                                infSubItem.Fill = True

                            End If

                        End If

                    End If

                    ' Once Fill is set, including on the row that set it, rows must follow the
                    ' learned order and wrap at the end; for A, B, A, B, A the count is still 0
                    ' when the third row sets Fill, so that row matches index 0, the fourth index
                    ' 1, and the fifth wraps to 0, while A, B, B fails on the third row.
                    If infSubItem.Fill Then

                        ' 枝項目の項目が揃っている状態（すでに一度出てきた項目）の場合は

                        If intLineCount >= lstSubItemWork.Count Then
                            intLineCount = 0
                        End If

                        ' 今回の行の項目名が、現在の行数に対応する項目名と一致していない場合は
                        If strSubName <> lstSubItemWork.Item(intLineCount) Then

                            ' エラーメッセージをセット
                            m_strErrMsg = GetStringFormat("有非法数据。" & vbCrLf & "{0}", New String() {strInfoLine})
                            Exit Sub

                        End If

                        intLineCount += 1

                    End If

                    ' Every usable row is stored, including those read while the sub-label list
                    ' was still being learned.
                    Dim lstItems As List(Of AppItemRow)

                    ' “項目IDに対応する条文リスト”格納DICから、項目IDに対応する条文リストを取得
                    If dicContents.ContainsKey(row.ID) Then
                        lstItems = dicContents.Item(row.ID)
                    Else
                        lstItems = New List(Of AppItemRow)
                        ' 新規項目をDICに追加
                        dicContents.Add(row.ID, lstItems)
                    End If

                    ' 条文リストに、行データを追加
                    lstItems.Add(row)

                    ' 特実区分をまとめる
                    m_typTJ = MargeTokuJitsuType(m_typTJ, row.TokuJitsuType)

                    ' The type merge above runs on every usable row; the ID remembered here drives
                    ' the count reset for the next row.
                    strPreGrpID = row.ID

                Else

                    ' エラーメッセージをセット
                    m_strErrMsg = GetStringFormat("有非法数据。" & vbCrLf & "{0}", New String() {strInfoLine})
                    Exit Sub

                End If

            Next

            ' “項目IDに対応する条文リスト”格納DICから条文リストの格納されたDICを作成
            For Each strGroupID In dicContents.Keys

                ' Rows of each ID are emitted in chunks the size of its sub-label list, one chunk
                ' per record; e.g. with the list [A, B] and four rows, rows 1 and 2 form the first
                ' chunk and rows 3 and 4 the second.
                Dim rows As List(Of AppItemRow) = dicContents.Item(strGroupID)

                ' Always found, because every ID placed in dicContents was given an AppSubItemInfo
                ' in the first pass.
                Dim infSubItem As AppSubItemInfo = lstSubItem.Find(Function(x) x.ID = strGroupID)
                Dim lstSubItemWork As List(Of String) = infSubItem.SubItemList

                ' A list of n sub-labels gives a maximum index of n-1, so a chunk closes after n
                ' rows; rows left over after the last full chunk never reach strItemTextAll.
                Dim intSubItemMaxIndex As Integer = lstSubItemWork.Count - 1

                Dim strItemTextAll As String = ""
                Dim strItemText As String = ""
                ' Becomes True once any row of the current chunk has a non-empty raw value; chunks
                ' whose values are all empty are dropped from the output.
                Dim blnCont As Boolean = False
                Dim intIdx As Integer = 0

                ' 条文リストから条文リストを作成
                For Each row As AppItemRow In rows

                    Dim strName As String = row.Name
                    Dim strSubName As String = row.SubName

                    ' The item name is written once per chunk, followed by a line break when the
                    ' rows carry sub-labels so that each sub-label starts its own line.
                    If intIdx = 0 Then

                        ' 先頭の行の場合（グループ毎の項目を一度だけ出力する）

                        ' IDがLETTER_NOの場合
                        If strGroupID = "LETTER_NO" Then
                            ' LETTER_NO alone gets a leading full-width space before its name.
                            strItemText &= "　"
                        End If

                        strItemText &= strName

                        ' 枝項目が設定されていた場合
                        If row.SubName <> "" Then

                            ' 改行する
                            strItemText &= vbCrLf
                        End If

                    End If

                    Dim strText As String = row.Value
                    ' The test uses the raw value, before any date formatting below.
                    If blnCont OrElse strText <> "" Then
                        blnCont = True
                    Else
                        blnCont = False
                    End If

                    ' The label checked for a date is the sub-label when present, otherwise the
                    ' item name.
                    Dim strWork As String = strName
                    If strSubName <> "" Then
                        strItemText &= "　" & strSubName
                        strWork = strSubName
                    End If

                    ' Labels ending in the two characters 日】 have their value reformatted as a
                    ' date, with the era-based pattern by default and a four-digit western year
                    ' for PRIORITY_PARIS only.
                    If Right(strWork, 2) = "日】" Then
                        Dim strDateFormat As String = "ggy年M月d日"
                        Dim blnGengo As Boolean = True

                        If strGroupID = "PRIORITY_PARIS" Then
                            strDateFormat = "yyyy年M月d日"
                            blnGengo = False
                        End If
                        strText = GetFormatDate(strText, strDateFormat, True, blnGengo)
                    End If

                    ' 余白を設定
                    Dim mtch As Match = Regex.Match("" & strItemText, ".+$")
                    ' Pads the last line of the built text with full-width spaces up to 12
                    ' characters so that values line up; without Multiline '.+$' matches the text
                    ' after the last LF, e.g. a last line of 5 characters gets 7 spaces and one of
                    ' 12 or more gets none.
                    If mtch.Success Then
                        Dim intSpace As Integer = 12 - mtch.Length
                        If intSpace > 0 Then
                            strItemText &= RepeatString("　", intSpace)
                        End If
                    End If

                    ' Each row ends with CRLF, so each value ends its own line, after its padded
                    ' label.
                    strItemText &= strText & vbCrLf

                    intIdx += 1

                    ' At the end of a chunk its text is kept only if blnCont was set, and the
                    ' chunk state is then reset for the next record.
                    If intIdx > intSubItemMaxIndex Then
                        ' 次の行へ移る場合は

                        If blnCont Then
                            strItemTextAll &= strItemText
                        End If
                        strItemText = ""
                        blnCont = False
                        intIdx = 0
                    End If
                Next

                ' Trailing whitespace, including the final CRLF, is removed; an ID whose chunks
                ' were all dropped still gets an entry with an empty string.
                m_dicItemText.Add(strGroupID, Regex.Replace("" & strItemTextAll, "\s+$", ""))

            Next

            ' The order list is fixed and independent of the input: it names these fourteen IDs
            ' whether or not ItemTextDic holds them, and it is filled only after a successful
            ' parse because the error paths return earlier.
            m_lstItemOrder.Add("SEIRI_NO")
            m_lstItemOrder.Add("SPECIAL_NOTE")
            m_lstItemOrder.Add("SUBMIT_DATE")
            m_lstItemOrder.Add("SUBMIT_ADDESSEE")
            m_lstItemOrder.Add("ORIGINAL_APPLICATION")
            m_lstItemOrder.Add("IPC")
            m_lstItemOrder.Add("INVENTOR")
            m_lstItemOrder.Add("APPLICANT")
            m_lstItemOrder.Add("AGENT")
            m_lstItemOrder.Add("AGENT_APPOINT")
            m_lstItemOrder.Add("PRIORITY")
            m_lstItemOrder.Add("PRIORITY_PARIS")
            m_lstItemOrder.Add("FEE_PAYMENT")
            m_lstItemOrder.Add("DOC_LIST")


        End Sub

        ''' <summary>
        ''' 項目文字列群
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks>Key:ID、Value:文字列</remarks>
        Public ReadOnly Property ItemTextDic() As Dictionary(Of String, String)
            Get
                ' Returns the live dictionary, so changes made by a caller are seen by every other
                ' holder of this instance.
                Return m_dicItemText
            End Get
        End Property

        ''' <summary>
        ''' エラーメッセージ
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ErrMsg() As String
            Get
                ' Empty after a successful parse; check it before using ItemTextDic or
                ' ItemOrderList.
                Return m_strErrMsg
            End Get
        End Property

        ''' <summary>
        ''' 項目順序リスト
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ItemOrderList() As List(Of String)
            Get
                Return m_lstItemOrder
            End Get
        End Property

    End Class

    ''' <summary>
    ''' 出願項目行
    ''' </summary>
    ''' <remarks></remarks>
    Private Class AppItemRow

        ''' <summary>
        ''' ID
        ''' </summary>
        ''' <remarks></remarks>
        Private m_strID As String = ""
        ''' <summary>
        ''' 項目名
        ''' </summary>
        ''' <remarks></remarks>
        Private m_strName As String = ""
        ''' <summary>
        ''' 枝項目名
        ''' </summary>
        ''' <remarks></remarks>
        Private m_strSubName As String = ""
        ''' <summary>
        ''' テキスト
        ''' </summary>
        ''' <remarks></remarks>
        Private m_strValue As String = ""
        ''' <summary>
        ''' 利用できる行かどうか
        ''' </summary>
        ''' <remarks></remarks>
        Private m_blnAvailable As Boolean = False
        ''' <summary>
        ''' 特実区分
        ''' </summary>
        ''' <remarks></remarks>
        Private m_typTJ As TOKU_JITSU_TYPE = TOKU_JITSU_TYPE.None

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="strLine">行テキスト</param>
        ''' <remarks></remarks>
        Public Sub New(strLine As String)

            ' NAME takes the first bracketed label, SUBNAME an optional second label right after
            ' it, and VALUE the rest; SUBNAME is greedy, so '【A】【B】x】y' gives SUBNAME '【B】x】' and
            ' VALUE 'y', while '【A】x【B】' leaves SUBNAME empty and VALUE 'x【B】'.
            Dim mtch As Match = Regex.Match("" & Trim(strLine), "^(?<NAME>【[^】]+】)(?<SUBNAME>【.+】)?(?<VALUE>.*)$")

            ' When the pattern matches but the lookup below finds no row, Name, SubName and Value
            ' are still filled while Available stays False.
            If mtch.Success Then

                m_strName = "" & mtch.Groups("NAME").Value
                m_strSubName = "" & mtch.Groups("SUBNAME").Value
                m_strValue = "" & mtch.Groups("VALUE").Value

                ' DB00_キーワード情報テーブルから行データを取得
                Dim drKeyword As DataRow = m_dtDocKeyword.AsEnumerable.Where(Function(r) r("DOC_ID") = "APPLICATION" AndAlso r("KEYWORD") = m_strName AndAlso r("APP_ITEM") = "1").FirstOrDefault

                ' The lookup requires DOC_ID APPLICATION, APP_ITEM '1' and an exact match on the
                ' whole bracketed name; the first matching row supplies the ID.
                If drKeyword IsNot Nothing Then

                    m_strID = drKeyword("ID")
                    m_blnAvailable = True

                    ' An IS_TOKKYO value other than '0' or '1', an empty one included, leaves the
                    ' type as None.
                    Select Case "" & drKeyword("IS_TOKKYO")
                        Case "0"
                            ' “実”でヒットした場合
                            m_typTJ = TOKU_JITSU_TYPE.JitsuyoOnly

                        Case "1"
                            ' “特”でヒットした場合
                            m_typTJ = TOKU_JITSU_TYPE.TokkyoOnly

                    End Select

                End If

            End If

        End Sub

        ''' <summary>
        ''' 利用できる行かどうか
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Available() As Boolean
            Get
                Return m_blnAvailable
            End Get
        End Property

        ''' <summary>
        ''' ID
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ID() As String
            Get
                Return m_strID
            End Get
        End Property

        ''' <summary>
        ''' 項目名
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Name() As String
            Get
                Return m_strName
            End Get
        End Property

        ''' <summary>
        ''' 枝項目名
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property SubName() As String
            Get
                Return m_strSubName
            End Get
        End Property

        ''' <summary>
        ''' テキスト
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Value() As String
            Get
                Return m_strValue
            End Get
        End Property

        ''' <summary>
        ''' 特実区分
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property TokuJitsuType() As TOKU_JITSU_TYPE
            Get
                Return m_typTJ
            End Get
        End Property

    End Class

    ''' <summary>
    ''' 出願項目枝項目情報
    ''' </summary>
    ''' <remarks></remarks>
    Private Class AppSubItemInfo

        ''' <summary>
        ''' ID
        ''' </summary>
        ''' <remarks></remarks>
        Private m_strID As String
        ''' <summary>
        ''' 枝項目リスト
        ''' </summary>
        ''' <remarks></remarks>
        Private m_lstSubItem As New List(Of String)

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="strID">ID</param>
        ''' <remarks></remarks>
        Public Sub New(strID As String)
            ' This class applies no rule itself: AppItemInfo sets Fill and appends to the live
            ' list that SubItemList returns.
            m_strID = strID
        End Sub

        ''' <summary>
        ''' ID
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ID() As String
            Get
                Return m_strID
            End Get
        End Property

        ''' <summary>
        ''' 枝項目リスト
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property SubItemList() As List(Of String)
            Get
                Return m_lstSubItem
            End Get
        End Property

        ''' <summary>
        ''' 枝項目の項目が揃っているかどうか
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Fill As Boolean = False

    End Class

    ''' <summary>
    ''' ウィンドウハンドルラッパークラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class WordWindow : Implements IWin32Window

        ''' <summary>
        ''' ウィンドウハンドル
        ''' </summary>
        ''' <remarks></remarks>
        Private m_hWnd As IntPtr

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="hWnd"></param>
        ''' <remarks></remarks>
        Public Sub New(hWnd As IntPtr)
            ' Wraps a raw window handle so it can be passed wherever WinForms expects an
            ' IWin32Window owner; the handle is stored as given, without any check.
            m_hWnd = hWnd
        End Sub

        ''' <summary>
        ''' ウィンドウのハンドルを返します。
        ''' </summary>
        ''' <value></value>
        ''' <returns>ウィンドウのハンドル。</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Handle() As IntPtr Implements System.Windows.Forms.IWin32Window.Handle
            Get
                Return m_hWnd
            End Get
        End Property

    End Class
    ''' <summary>
    ''' 要注意語句クラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class NGWords

        ''' <summary>
        ''' 要注意語句
        ''' </summary>
        ''' <remarks></remarks>
        Public Structure NG_WORD_PARA

            ''' <summary>
            ''' 単語を取得します
            ''' </summary>
            ''' <remarks></remarks>
            Public Word As String

            ''' <summary>
            ''' 【明細書】の語句を要注意語句として適用するかを取得します
            ''' </summary>
            ''' <remarks></remarks>
            Public CheckSpcification As Boolean

            ''' <summary>
            ''' 【特許請求の範囲】の語句を要注意語句として適用するかを取得します
            ''' </summary>
            ''' <remarks></remarks>
            Public CheckClaim As Boolean

            ''' <summary>
            ''' コンストラクタ
            ''' </summary>
            ''' <param name="strWord">単語</param>
            ''' <param name="blnCheckSpcification">【明細書】の語句を要注意語句として適用するかどうか</param>
            ''' <param name="blnCheckClaim">【特許請求の範囲】の語句を要注意語句として適用するかどうか</param>
            ''' <remarks></remarks>
            Public Sub New(strWord As String, blnCheckSpcification As Boolean, blnCheckClaim As Boolean)
                ' NG_WORD_PARA is a structure, so entries read from NGWordsList are copies;
                ' changing an entry means assigning a new value back into the list.
                Me.Word = strWord
                Me.CheckSpcification = blnCheckSpcification
                Me.CheckClaim = blnCheckClaim
            End Sub
        End Structure

        ''' <summary>
        ''' 0.9.2.0からの追記事項（NG_WORDS）　のバージョン
        ''' </summary>
        ''' <remarks></remarks>
        Private Const NG_WORDS_CURRENT_VERSION_MAJOR = 4
        ''' <summary>
        ''' 0.9.2.0からの追記事項（NG_WORDS）　のバージョン
        ''' </summary>
        ''' <remarks></remarks>
        Private Const NG_WORDS_CURRENT_VERSION_MINOR = 1
        ''' <summary>
        ''' データセット
        ''' </summary>
        ''' <remarks></remarks>
        Private Const DATASET_NG_WORDS As String = "NG_WORDS"
        ''' <summary>
        ''' テーブル
        ''' </summary>
        ''' <remarks></remarks>
        Private Const TABLE_NG_WORDS As String = "NG_WORDS"
        ''' <summary>
        ''' 認識キー
        ''' </summary>
        ''' <remarks></remarks>
        Private Const KEY_WORD As String = "WORD"
        ''' <summary>
        ''' 認識キー
        ''' </summary>
        ''' <remarks></remarks>
        Private Const KEY_CHECK_SPEC As String = "CHECK_SPEC"
        ''' <summary>
        ''' 認識キー
        ''' </summary>
        ''' <remarks></remarks>
        Private Const KEY_CHECK_CLAIM As String = "CHECK_CLAIM"

        ''' <summary>
        ''' 要注意語句リスト
        ''' </summary>
        ''' <remarks></remarks>
        Private m_lstNgWords As New List(Of NG_WORD_PARA)

        ''' <summary>
        ''' ファイルパス
        ''' </summary>
        ''' <remarks></remarks>
        Private m_strXML As String

        ''' <summary>
        ''' バージョン
        ''' </summary>
        ''' <remarks></remarks>
        Private m_verCurrent As Version

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            ' The list is loaded and merged in the constructor and is ready on return; nothing is
            ' written to disk until Save.
            SetInit()
        End Sub

        ''' <summary>
        ''' 要注意語句リスト
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property NGWordsList() As List(Of NG_WORD_PARA)
            Get
                ' Returns the live list, so additions and removals made by callers are exactly
                ' what Save writes.
                Return m_lstNgWords
            End Get
        End Property

        ''' <summary>
        ''' 保存します
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Save()

            ' Rebuilds the whole file each time: a VERSION table for the current version plus an
            ' NG_WORDS table whose three columns are stored as strings, written with its schema so
            ' SetInit can read it back with ReadSchema.
            Dim dsOutXml As New DataSet
            Dim dtNGWords As New DataTable

            With dtNGWords

                ' The column names are the same keys SetInit and AddNgWordsTableData read back.
                .TableName = TABLE_NG_WORDS
                .Columns.Add(KEY_WORD, GetType(String))
                .Columns.Add(KEY_CHECK_SPEC, GetType(String))
                .Columns.Add(KEY_CHECK_CLAIM, GetType(String))

                .AcceptChanges()

                ' Rows keep list order; the flags are turned into strings with ConvBlnToStr and
                ' read back with ConvStrToBln.
                For i As Integer = 0 To m_lstNgWords.Count - 1
                    Dim infNgWord As NG_WORD_PARA = m_lstNgWords.Item(i)
                    Dim row As DataRow = dtNGWords.NewRow
                    row.Item(KEY_WORD) = infNgWord.Word
                    row.Item(KEY_CHECK_SPEC) = clsUtil_CW.ConvBlnToStr(infNgWord.CheckSpcification)
                    row.Item(KEY_CHECK_CLAIM) = clsUtil_CW.ConvBlnToStr(infNgWord.CheckClaim)
                    .Rows.Add(row)
                Next

                .AcceptChanges()

            End With

            With dsOutXml

                .DataSetName = DATASET_NG_WORDS

                ' Stamping the current version means the next load finds a file that is not older
                ' and skips the resource merge.
                Dim dtVer As DataTable = clsPatStory_Common_CW_BL.GetdtVersion(m_verCurrent)
                .Merge(dtVer)

                .Merge(dtNGWords)

                ' Overwrites any existing file at the user path; exceptions from writing are not
                ' caught here.
                .WriteXml(m_strXML, XmlWriteMode.WriteSchema)

            End With


        End Sub

        ''' <summary>
        ''' 情報を構成します
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub SetInit()

            ' ファイルがXMLか
            Dim blnXML As Boolean
            Dim dtVer As DataTable
            Dim drVer As DataRow
            Dim dtNgWords As DataTable
            Dim drNgWords As DataRow
            Dim dsInXml As New DataSet
            Dim verResource As System.Version

            ' Starts True so that a missing file leads to loading the resource list alone.
            blnXML = True

            ' バージョンの設定
            m_verCurrent = New System.Version(NG_WORDS_CURRENT_VERSION_MAJOR, NG_WORDS_CURRENT_VERSION_MINOR)

            ' The file lives in the per-user application folder returned by GetAppUserPath.
            m_strXML = Path.Combine(clsUtil_CW.GetAppUserPath(""), "NGWords.xml")

            ' 既存のファイルの中からバージョンを取得する
            If File.Exists(m_strXML) Then

                ' The file must hold a VERSION table with MAJOR and MINOR in its first row and an
                ' NG_WORDS table; a file without them raises an exception here, and SetInit does
                ' not catch it.
                dsInXml.ReadXml(m_strXML, XmlReadMode.ReadSchema)
                dtVer = dsInXml.Tables.Item("VERSION")
                drVer = dtVer.Rows.Item(0)
                verResource = New System.Version(drVer("MAJOR"), drVer("MINOR"))

                ' バージョンチェック
                '以降の処理で今回の追記事項が適応されていない（今回より前のバージョンである）ことをチェック
                blnXML = verResource < New System.Version(NG_WORDS_CURRENT_VERSION_MAJOR, NG_WORDS_CURRENT_VERSION_MINOR)

                ' 既存のファイルからの読込み
                dtNgWords = dsInXml.Tables.Item("NG_WORDS")
                ' Words from the file are loaded first, so the user's flags win over the resource
                ' for any word present in both.
                For i As Integer = 0 To dtNgWords.Rows.Count - 1
                    drNgWords = dtNgWords.Rows.Item(i)
                    m_lstNgWords.Add(New NG_WORD_PARA("" & drNgWords(KEY_WORD), clsUtil_CW.ConvStrToBln("" & drNgWords(KEY_CHECK_SPEC)), clsUtil_CW.ConvStrToBln("" & drNgWords(KEY_CHECK_CLAIM))))
                Next

            End If

            ' The current version is built from the constants as 4.1; e.g. a file stamped 4.0 is
            ' older and triggers the merge, while a file at 4.1 or later is taken as is.
            If blnXML Then
                ' The merge result is not saved here, so an old or missing file triggers the same
                ' merge on every load until Save runs; the word check keeps duplicates out.
                AddNgWordsFromXmlResource(My.Resources.v4_1NGWords)
            End If

        End Sub

        ''' <summary>
        ''' リソースから物件の追記
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub AddNgWordsFromXmlResource(strXmlText As String)

            ' Parses the resource XML text with its schema and hands its NG_WORDS table to
            ' AddNgWordsTableData.
            Using sr As StringReader = New StringReader(strXmlText)

                Using dsCountryNations As DataSet = New DataSet

                    dsCountryNations.ReadXml(sr, XmlReadMode.ReadSchema)

                    AddNgWordsTableData(dsCountryNations.Tables(TABLE_NG_WORDS))

                End Using

            End Using

        End Sub

        ''' <summary>
        ''' 要注意語句の追加
        ''' </summary>
        ''' <param name="dtNGWord"></param>
        ''' <remarks></remarks>
        Private Sub AddNgWordsTableData(dtNGWord As DataTable)
            ' Adds only words not already in the list, comparing the Word text exactly; a word
            ' repeated inside the resource table is added once, because the check also sees rows
            ' added earlier in this loop.
            For Each drNGWord As DataRow In dtNGWord.Rows
                Dim strWord As String = "" & drNGWord(KEY_WORD)
                ' すでに存在していた場合（処理をスキップ）
                If m_lstNgWords.Exists(Function(x) x.Word = strWord) Then
                Else
                    m_lstNgWords.Add(New NG_WORD_PARA("" & drNGWord(KEY_WORD), clsUtil_CW.ConvStrToBln("" & drNGWord(KEY_CHECK_SPEC)), clsUtil_CW.ConvStrToBln("" & drNGWord(KEY_CHECK_CLAIM))))
                End If
            Next
        End Sub

    End Class

End Class

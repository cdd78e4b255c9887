' Holds the data types used by the document checks and highlighting: warning records, a filter
' that drops highlight-mode warnings unless they are mixed, text segments with back colours,
' merged word-count lists, and a parser for the sign-explanation section of a document.
' CheckMixedType prunes the DataCheck warning list after DataCheckWarn entries have been added to
' it. SequentialWordColors builds one text from segments and records a colour for each segment.
' TextWordList merges count lists keyed by word. SignExplainInfo parses its text once in the
' constructor and builds its sign/name pairs only when they are first requested, rebuilding them
' after a separator changes.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Word
Imports System.Text.RegularExpressions

Imports PatStoryCW.PatStoryDataSet_CW
Imports Newtonsoft.Json

Partial Public Class clsPatStory_DocCommon_CW
    Partial Public Class DataCheck

        Public Enum EXIST_DOMESTIC_PCT_WORD
            None
            DomesticOnly
            PCTOnly
            Mixed
        End Enum

        Public Enum EXIST_TOKKYO_JITSUYO_WORD
            None
            TokkyoOnly
            JitsuyoOnly
            Mixed
        End Enum

        ''' <summary>
        ''' Keeps the IsTokkyo and IsPCT warnings only when they disagree. Each group is checked
        ''' separately, and a group is removed from m_lstWarn when every entry has the same
        ''' IsTokkyo_PCT flag. For example, IsTokkyo warnings flagged True, True, False give a count
        ''' of 1 and stay. If all of them are True, the count is 0 and they are all removed.
        ''' </summary>
        Public Sub CheckMixedType()
            Dim lst As List(Of DataCheckWarn)
            'ハイライト方式PCT混在
            lst = Me.m_lstWarn.FindAll(Function(x) x.WarnType = DataCheckWarn.WARN_TYPE.IsTokkyo)
            If lst.Count > 0 Then
                ' cnt is the first warning's flag. Xor is True only for entries whose flag differs
                ' from it, so cntx counts the entries that disagree with the first one.
                Dim cnt As Boolean = lst(0).IsTokkyo_PCT
                Dim cntx As Integer = lst.Where(Function(c) c.IsTokkyo_PCT Xor cnt).Count
                If cntx = 0 Then
                    ' FindAll returns a separate list, so removing from m_lstWarn while
                    ' enumerating lst does not invalidate the loop.
                    For Each r In lst
                        Me.m_lstWarn.Remove(r)
                    Next
                End If
            End If
            'ハイライト方式 総実混在
            lst = Me.m_lstWarn.FindAll(Function(x) x.WarnType = DataCheckWarn.WARN_TYPE.IsPCT)
            ' This is the same test as the block above, applied to the IsPCT warnings. It also
            ' compares the IsTokkyo_PCT flag.
            If lst.Count > 0 Then
                Dim cnt As Boolean = lst(0).IsTokkyo_PCT
                Dim cntx As Integer = lst.Where(Function(c) c.IsTokkyo_PCT Xor cnt).Count
                If cntx = 0 Then
                    For Each r In lst
                        Me.m_lstWarn.Remove(r)
                    Next
                End If
            End If
        End Sub
    End Class

    ''' <summary>
    ''' An immutable record of one check result, except for ItemName and Enabled, which can be
    ''' changed later. Err and IsTokkyo_PCT let callers separate data-missing errors from
    ''' highlight-mode results.
    ''' </summary>
    Public Class DataCheckWarn
        'Format一致チェック結果
        'Others：その他チェック
        Public Enum CHECK_TYPE
            Format
            Others
            _01共通
            _02禁則語
            记号種類
            NO_ITEM
            Warn
            NoData
        End Enum
        'Doc：ワード出願書類,Html：明細書(html)のみに関するチェック,Both：両方に関するチェック
        Public Enum MEDIUM_TYPE
            Doc
            Html
            Both
            _02入力位置
            下書き
            Low
            ''' <summary>
            ''' MEDIUM_BOTH has the same underlying value as Both, so the two compare as equal.
            ''' </summary>
            MEDIUM_BOTH = Both
        End Enum
        'NoData：データなし
        'NotSupported：書誌情報が取得できない
        'IsTokkyo：ハイライト方式:特許 チェックOK時は存在する場合のみ
        'IsPCT：ハイライト方式:PCT チェックOK時は存在する場合のみ
        'Others：その他
        Public Enum WARN_TYPE
            NoData
            NotSupported
            IsTokkyo
            IsPCT
            Others
            _00小
            _04中
            Hollow
            NotMatch
            IllegalNotice
            Inappropriate
            NotInNewClaim
            DEFAULT_VALUE
            連用禁止
        End Enum

        Private m_strDocID As String
        Private m_strItemID As String
        Private m_strItemName As String
        Private m_cht As CHECK_TYPE
        Private m_wot As WARN_TYPE
        Private m_mdt As MEDIUM_TYPE
        Private m_strMsg As String
        Private m_objPara As Object
        Private m_astrExceptHilightWords As String() = Nothing

        ''' <summary>
        ''' Enabled starts as True and is not a constructor argument. Only the property setter
        ''' changes it.
        ''' </summary>
        Private m_blnEnabled As Boolean = True
        Private m_blnIsTokkyo_PCT As Boolean = False
        ''' <summary>
        ''' 　エラーがフォーマット一致の場合のみ有効
        ''' 　ハイライト方式
        ''' </summary>
        ''' <param name="strDocID">文書ID(DOC_ID)</param>
        ''' <param name="strItemID">項目ID(ITM_ID)：項目IDがない場合,DOC_IDと同様</param>
        ''' <param name="strItemName">項目名</param>
        ''' <param name="cht">0:Format,1:その他</param>
        ''' <param name="mdt">0:doc,1:html,2:両方</param>
        ''' <param name="wot">0:NoData,1:NotSupported,2:IsTokkyo,3:IsPCT,4:Others</param>
        ''' <param name="strMsg">内容</param>
        ''' <param name="objPara">項目名; WarnTypeがNoData,NotSupportedの時)</param>
        ''' <param name="blnIsTokkyo_PCT">CheckType=Both, WarnType=IsTokkyo/IsPCT時, True:特許方式 False:PCT方式</param>
        Public Sub New(strDocID As String, strItemID As String, strItemName As String, _
                        cht As CHECK_TYPE, mdt As MEDIUM_TYPE, wot As WARN_TYPE, _
                        strMsg As String, objPara As Object, astrExceptHilightWords As String(), blnIsTokkyo_PCT As Boolean)
            ' The arguments are stored without checks. The array is a reference type, so later
            ' changes the caller makes to it show through ExceptHilightWords.
            Me.m_strDocID = strDocID
            Me.m_strItemID = strItemID
            Me.m_strItemName = strItemName
            Me.m_cht = cht
            Me.m_mdt = mdt
            Me.m_wot = wot
            Me.m_strMsg = strMsg
            Me.m_objPara = objPara
            Me.m_astrExceptHilightWords = astrExceptHilightWords
            Me.m_blnIsTokkyo_PCT = blnIsTokkyo_PCT
        End Sub


        Public ReadOnly Property DocID() As String
            Get
                Return Me.m_strDocID
            End Get
        End Property

        Public ReadOnly Property ItemID() As String
            Get
                Return Me.m_strItemID
            End Get
        End Property

        Public ReadOnly Property DocName() As String
            Get
                ' The name is derived from DocID on every read rather than stored. A change in
                ' GetSimpleDocName's result is therefore reflected immediately.
                Return clsPatStory_Common_CW_BL.GetSimpleDocName(Me.m_strDocID)
            End Get
        End Property

        Public Property ItemName() As String
            Get
                Return Me.m_strItemName
            End Get
            Set(value As String)
                Me.m_strItemName = value
            End Set
        End Property

        Public ReadOnly Property CheckType() As CHECK_TYPE
            Get
                Return Me.m_cht
            End Get
        End Property

        Public ReadOnly Property MediumType() As MEDIUM_TYPE
            Get
                Return Me.m_mdt
            End Get
        End Property

        Public ReadOnly Property WarnType() As WARN_TYPE
            Get
                Return Me.m_wot
            End Get
        End Property

        ''' <summary>
        ''' 　Warningのテキスト
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Message() As String
            Get
                Return Me.m_strMsg
            End Get
        End Property

        ''' <summary>
        ''' 　項目名; WarnID=1のときテキスト)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Para() As Object
            Get
                Return Me.m_objPara
            End Get
        End Property

        Public ReadOnly Property ExceptHilightWords() As String()
            Get
                Return Me.m_astrExceptHilightWords
            End Get
        End Property

        Public Property Enabled() As Boolean
            Get
                Return Me.m_blnEnabled
            End Get
            Set(value As Boolean)
                Me.m_blnEnabled = value
            End Set
        End Property

        ''' <summary>
        ''' 　WarnTypeがIsTokkyo, IsPCT場合のみ有効
        ''' </summary>
        ''' <value></value>
        ''' <returns>True:特許, False:PCT</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property IsTokkyo_PCT() As Boolean
            Get
                Return Me.m_blnIsTokkyo_PCT
            End Get
        End Property

        ''' <summary>
        ''' 　データなし・書誌情報が取得できないエラーかどうか
        ''' </summary>
        Public ReadOnly Property Err() As Boolean
            Get
                ' True only for NoData and NotSupported. Every other warning type, including
                ' IsTokkyo and IsPCT, counts as a non-error result.
                Return Me.m_wot = WARN_TYPE.NoData OrElse Me.m_wot = WARN_TYPE.NotSupported
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Pairs a word with a back colour. RangeText is empty unless the caller supplies it.
    ''' </summary>
    Public Class HilightWordColorInfo
        Private m_strWord As String
        Private m_clr As Color
        Private m_strRangeText As String

        Public Sub New(strWord As String, clr As Color, Optional strRangeText As String = "")
            Me.m_strWord = strWord
            Me.m_clr = clr
            Me.m_strRangeText = strRangeText
        End Sub

        Public ReadOnly Property Word
            Get
                Return Me.m_strWord
            End Get
        End Property

        Public ReadOnly Property BackColor() As Color
            Get
                Return Me.m_clr
            End Get
        End Property

        Public ReadOnly Property RangeText() As String
            Get
                Return Me.m_strRangeText
            End Get
        End Property


    End Class

    ''' <summary>
    ''' Accumulates a text one segment at a time and records each segment with its colour in
    ''' WordPartColorList. The Word values of the list, joined in order, always equal Text.
    ''' </summary>
    Public Class SequentialWordColors
        Private m_htc As clsPatStory_Common_CW_BL.HilightTextColor
        Private m_lstWordColor As New List(Of HilightWordColorInfo)
        Private m_strText As String = ""
        Private m_clrBaseBack As Color

        Public Sub New(clrBaseBack As Color)
            Me.m_strText = ""
            Me.m_clrBaseBack = clrBaseBack
            ' The colour source is created once per instance, so every coloured segment appended
            ' to this object draws from the same HilightTextColor.
            Me.m_htc = New clsPatStory_Common_CW_BL.HilightTextColor({Me.m_clrBaseBack})
        End Sub

        Public ReadOnly Property Text() As String
            Get
                Return Me.m_strText
            End Get
        End Property

        Public ReadOnly Property WordPartColorList As List(Of HilightWordColorInfo)
            Get
                Return Me.m_lstWordColor
            End Get
        End Property

        Public ReadOnly Property BaseBackColor() As Color
            Get
                Return Me.m_clrBaseBack
            End Get
        End Property

        Public Sub AppendText(strText As String, blnSetColor As Boolean)
            ' Empty segments are ignored. This keeps zero-length entries out of the colour list
            ' and leaves the Text/list correspondence intact.
            If strText = "" Then Exit Sub
            Me.m_strText &= strText
            Dim clr As Color
            If blnSetColor Then
                ' With blnSetColor the colour comes from the shared HilightTextColor for this
                ' segment's text. Otherwise the segment gets the base back colour. For example,
                ' AppendText("A", False) then AppendText("B", True) gives Text "AB" and two
                ' entries, the first in the base colour.
                clr = Me.m_htc.GetTextColor(strText).BackColor
            Else
                clr = Me.m_clrBaseBack
            End If
            Me.m_lstWordColor.Add(New HilightWordColorInfo(strText, clr, ""))
        End Sub
    End Class

    ''' <summary>
    ''' Pairs a piece of searched text with the word to highlight in it. Both values are fixed at
    ''' construction.
    ''' </summary>
    Public Class SearchTargetArea
        Private m_strTargetAreaText As String
        Private m_strHilightWord As String

        Public Sub New(strTargetAreaText As String, strHilightWord As String)
            Me.m_strTargetAreaText = strTargetAreaText
            Me.m_strHilightWord = strHilightWord
        End Sub

        Public ReadOnly Property TargetAreaText As String
            Get
                Return Me.m_strTargetAreaText
            End Get
        End Property

        Public ReadOnly Property HilightWord As String
            Get
                Return Me.m_strHilightWord
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Holds three optional WordCountInfo lists: words, NumUnit and ChemSign. Each *List property
    ''' returns the distinct words, or Nothing when its list has never been set.
    ''' </summary>
    Public Class TextWordList
        Private m_lstWord As List(Of clsPatStory_Common_CW_BL.WordCountInfo) = Nothing
        Private m_lstNumUnit As List(Of clsPatStory_Common_CW_BL.WordCountInfo) = Nothing
        Private m_lstChemSign As List(Of clsPatStory_Common_CW_BL.WordCountInfo) = Nothing

        Public Sub New(lstWord As List(Of clsPatStory_Common_CW_BL.WordCountInfo), _
                            lstNumUnit As List(Of clsPatStory_Common_CW_BL.WordCountInfo), _
                            lstChemSign As List(Of clsPatStory_Common_CW_BL.WordCountInfo))
            m_lstWord = lstWord
            m_lstNumUnit = lstNumUnit
            m_lstChemSign = lstChemSign
        End Sub

        ''' <summary>
        ''' Leaves all three lists as Nothing. Merge creates each list on first use.
        ''' </summary>
        Public Sub New()

        End Sub

        Public ReadOnly Property WordList() As List(Of String)
            Get
                If Me.m_lstWord Is Nothing Then Return Nothing
                ' Distinct removes repeated Word values. The counts are not returned here; use
                ' WordCountList for them.
                Return (From c In Me.m_lstWord Select c.Word).Distinct.ToList
            End Get
        End Property

        Public ReadOnly Property NumUnitList() As List(Of String)
            Get
                If Me.m_lstNumUnit Is Nothing Then Return Nothing
                Return (From c In Me.m_lstNumUnit Select c.Word).Distinct.ToList
            End Get
        End Property

        Public ReadOnly Property ChemSignList() As List(Of String)
            Get
                If Me.m_lstChemSign Is Nothing Then Return Nothing
                Return (From c In Me.m_lstChemSign Select c.Word).Distinct.ToList
            End Get
        End Property

        Public ReadOnly Property WordCountList() As List(Of clsPatStory_Common_CW_BL.WordCountInfo)
            Get
                Return Me.m_lstWord
            End Get
        End Property

        Public ReadOnly Property NumUnitCountList() As List(Of clsPatStory_Common_CW_BL.WordCountInfo)
            Get
                Return Me.m_lstNumUnit
            End Get
        End Property

        Public ReadOnly Property ChemSignCountList() As List(Of clsPatStory_Common_CW_BL.WordCountInfo)
            Get
                Return Me.m_lstChemSign
            End Get
        End Property

        ''' <summary>
        ''' Builds a new instance by merging this one into an empty TextWordList. The new object
        ''' gets its own lists, and entries are combined by word.
        ''' </summary>
        Public Function Copy() As TextWordList
            Dim twl As New TextWordList
            twl.Merge(Me)
            Return twl
        End Function

        ''' <summary>
        ''' twl must not be Nothing, because its properties are read directly. Lists that are
        ''' Nothing on either side are handled in MergeList.
        ''' </summary>
        Public Sub Merge(twl As TextWordList)
            MergeList(Me.m_lstWord, twl.WordCountList)
            MergeList(Me.m_lstChemSign, twl.ChemSignCountList)
            MergeList(Me.m_lstNumUnit, twl.NumUnitCountList)
        End Sub

        ''' <summary>
        ''' lstDest is ByRef so that a list created for a Nothing field is assigned back to that
        ''' field of this object. A Nothing source leaves the destination untouched, even if the
        ''' destination is Nothing.
        ''' </summary>
        Private Sub MergeList(ByRef lstDest As List(Of clsPatStory_Common_CW_BL.WordCountInfo), _
                              lstSrc As List(Of clsPatStory_Common_CW_BL.WordCountInfo))
            If lstSrc Is Nothing Then Exit Sub
            If lstDest Is Nothing Then lstDest = New List(Of clsPatStory_Common_CW_BL.WordCountInfo)
            For Each wi In lstSrc
                Dim strKey As String = wi.Word
                Dim cnt As Integer = wi.Count
                Dim lst As List(Of String) = wi.OriginalTextList
                ' The lookup is a linear search by exact Word, so merging costs roughly
                ' destination size times source size.
                Dim i As Integer = lstDest.FindIndex(Function(x) x.Word = strKey)
                If i < 0 Then
                    ' An unseen word is added as a new WordCountInfo with the source count and
                    ' original-text list.
                    lstDest.Add(New clsPatStory_Common_CW_BL.WordCountInfo(strKey, cnt, lst, ""))
                Else
                    '既存の場合,カウント数を追加
                    Dim x = lstDest(i)
                    ' For a word that already exists, the counts are added and new original texts
                    ' are appended without duplicates. For example, "x" with count 2 and {"a"}
                    ' merged with "x" with count 3 and {"a","b"} gives count 5 and {"a","b"}.
                    x.Count += cnt
                    Dim lstx As List(Of String) = x.OriginalTextList
                    For Each s In lst
                        If Not lstx.Contains(s) Then
                            lstx.Add(s)
                        End If
                    Next
                End If
            Next
        End Sub

    End Class

    Partial Public Class SignExplainInfo
        ''' <summary>
        ''' OrgText is the trimmed section body. SignExpText is that body after spacing and
        ''' punctuation are normalised, and it is the input to ListSignData.
        ''' </summary>
        Private m_strOrgText As String = ""
        Private m_strSignExpText As String = ""
        Private m_strEachSignsSeparator As String = ""
        Private m_strSignNameSeparator As String = ""
        ''' <summary>
        ''' Collects every distinct detected delimiter except a line feed and the ideographic space,
        ''' in the order first seen. The empty delimiter from a match at the start or end of the
        ''' text is also collected.
        ''' </summary>
        Private m_lstSeparator As New List(Of String)

        'DataDocKeyword_CW.PDM_DOC_KEYWORD.KEYWORDをキー
        'DataDocKeyword_CW.PDM_DOC_KEYWORD.IDをキー
        Private m_lstSignName_Org As New List(Of KeyValuePair(Of String, String))
        Private m_lstSignName_Separate As New List(Of KeyValuePair(Of String, String))

        ''' <summary>
        ''' False means the two sign-name lists are stale. GetSignNameList rebuilds them before
        ''' returning.
        ''' </summary>
        Private m_blnReady As Boolean = False

        ''' <summary>
        ''' All parsing runs here. If no SIGN keyword or section is found, every text and separator
        ''' stays at its empty initial value.
        ''' </summary>
        Public Sub New(strText As String, Optional blnConvertToWideChar As Boolean = True)
            SetInit(strText, blnConvertToWideChar)
        End Sub

        Public Property EachSignsSeparator As String
            Get
                Return Me.m_strEachSignsSeparator
            End Get
            Set(value As String)
                ' Only a real change marks the lists stale. Assigning the current value again
                ' keeps the cached result.
                If m_strEachSignsSeparator <> value Then
                    m_blnReady = False
                End If
                m_strEachSignsSeparator = value
            End Set
        End Property
        Public Property SignNameSeparator As String
            Get
                Return Me.m_strSignNameSeparator
            End Get
            Set(value As String)
                If m_strSignNameSeparator <> value Then
                    m_blnReady = False
                End If
                m_strSignNameSeparator = value
            End Set
        End Property

        Public ReadOnly Property SeparatorList() As List(Of String)
            Get
                Return Me.m_lstSeparator
            End Get
        End Property

        ''' <summary>
        ''' 符号説明文範囲のオリジナルテキスト
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property OriginalText() As String
            Get
                Return Me.m_strOrgText
            End Get
        End Property
        ''' <summary>
        ''' 符号説明文範囲のオリジナルテキストを変換修正したテキスト
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property SignExpText() As String
            Get
                Return Me.m_strSignExpText
            End Get
        End Property

        ''' <summary>
        ''' Builds the lists lazily with the current separators. blnReqOriginal selects
        ''' ListSignData's original list instead of the filtered and sorted pairs.
        ''' </summary>
        Public Function GetSignNameList(Optional blnReqOriginal As Boolean = False) As List(Of KeyValuePair(Of String, String))
            If Me.m_blnReady = False Then
                SetSignNameList()
            End If
            If blnReqOriginal Then
                Return Me.m_lstSignName_Org
            Else
                Return Me.m_lstSignName_Separate
            End If
        End Function

        ''' <summary>
        ''' The separators are set through the properties, so the lists are rebuilt only when either
        ''' value actually differs. The new separators then stay in effect for later calls.
        ''' </summary>
        Public Function GetSignNameList(strEachSignsSeparator As String, strSignNameSeparator As String, blnReqOriginal As Boolean) As List(Of KeyValuePair(Of String, String))
            Me.EachSignsSeparator = strEachSignsSeparator
            Me.SignNameSeparator = strSignNameSeparator
            Return GetSignNameList(blnReqOriginal)
        End Function

        ''' <summary>
        ''' 符号・符号説明文の解析をする
        ''' </summary>
        ''' <param name="strText"></param>
        ''' <remarks></remarks>
        Private Sub SetInit(strText As String, blnConvertToWideChar As Boolean)
            ' These dictionaries count how often each delimiter appears before and after a sign
            ' token. The most frequent entries become the default separators.
            Dim dicLeftDeli As New Dictionary(Of String, Integer)
            Dim dicRightDeli As New Dictionary(Of String, Integer)

            ' Markup tags and bracketed paragraph numbers are removed first, so they cannot be
            ' taken for section boundaries or delimiters.
            Dim strx As String = Regex.Replace("" & strText, "<[^>]+>", "")
            strx = Regex.Replace("" & strx, Regex.Escape("【") & "\d+" & Regex.Escape("】"), "")


            '符号キーワード取得
            Dim drs As DataRow() = m_dtDocKeyword.Select("ID " & clsUtil_CW.ConvSQLChar_WhereEqual("SIGN", False))
            Dim strSignText As String = ""
            For Each dr As DataRow In drs
                If strSignText <> "" Then strSignText &= "|"
                strSignText &= dr("KEYWORD")
            Next
            ' Without any SIGN keyword there is nothing to locate, and the object stays empty.
            If strSignText = "" Then Exit Sub

            '符号説明文部分の取得
            Dim mx As Match
            ' The section body is everything after the first keyword match, up to the next opening
            ' lenticular bracket or the end of the text. The lazy match stops at the nearest
            ' bracket.
            Dim strPattern As String = "(" & strSignText & ")([\s\S]*?)(" & _
                            Regex.Escape("【") & "|$)"
            mx = Regex.Match("" & strx, strPattern)
            If mx.Success Then
                strx = mx.Groups(2).Value
            Else
                Exit Sub
            End If
            strx = clsUtil_CW.TrimMultiLine(strx)
            If strx = "" Then Exit Sub
            ' The original text is recorded only when the trimmed section body is non-empty.
            Me.m_strOrgText = strx


            ' A line break after a comma joins the next line to the current one, so items listed
            ' across lines stay together.
            strx = Regex.Replace("" & strx, "([､、,，])\n+", "$1")
            strx = Regex.Replace("" & strx, "\n+", vbLf)
            ' Runs of the ideographic space are collapsed to one. Those at the start of a line are
            ' then removed.
            strx = Regex.Replace("" & strx, Regex.Escape(ChrW(&H3000)) & "+", ChrW(&H3000))
            strx = Regex.Replace("" & strx, "(^|\n)" & Regex.Escape(ChrW(&H3000)) & "+", "$1")
            ' Spaces on either side of list punctuation and colon-like marks are removed, so these
            ' marks can serve as exact single-character delimiters.
            strx = Regex.Replace("" & strx, "[ " & ChrW(&H3000) & "]+([,、，・～]|[…])", "$1")
            strx = Regex.Replace("" & strx, "([,、，・～]|[…])[ " & ChrW(&H3000) & "]+", "$1")
            strx = Regex.Replace("" & strx, "[ " & ChrW(&H3000) & "]+([・;；:：…])", "$1")
            strx = Regex.Replace("" & strx, "([・;；:：…])[ " & ChrW(&H3000) & "]+", "$1")
            ' A trailing full stop is dropped, so the last name in the list does not carry it.
            strx = Regex.Replace("" & strx, "[。｡]+\s*$", "")
            Me.m_strSignExpText = strx

            ' Ordinal prefixes such as 第1 or 第一 are removed only in this working copy used for
            ' delimiter detection. SignExpText keeps them.
            strx = Regex.Replace("" & strx, "第(\d+|[一二三四五六七八九十])的?", "")

            '区切り文字,符号の取得
            strPattern = "(?<LEFT_DELI>" & _
                         "^|(" & _
                            "(?<LEFT_CHAR>([^A-Za-zＡ-Ｚａ-ｚ\d\(（\)）\-‐―－ー_＿\p{IsHiragana}\p{IsKatakana}\p{IsCJKUnifiedIdeographs}]|[・;；:：…]))\k<LEFT_CHAR>*|" &
                            "\s))" & _
                        "[\(（]?[ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω\d]+[ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω\d\-－_＿'’]*" & _
                        "(([\(（,，､、・～]|乃至|以及|或者|或是|[或到从和与及至到])[ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω\d]+[ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω\d\-－_＿'’]*)*[\)）]?" & _
                        "(?<RIGHT_DELI>" & _
                            "((?<RIGHT_CHAR>([^A-Za-zＡ-Ｚａ-ｚ\d\(（\)）\-‐―－ー_＿\p{IsHiragana}\p{IsKatakana}\p{IsCJKUnifiedIdeographs}]|[・;；:：…]))\k<RIGHT_CHAR>*|" & _
                            "\s)" & _
                            "|$" & _
                        ")"
            ' Each match is one sign token, possibly several joined by a comma, range or
            ' connective word. Around it are LEFT_DELI and RIGHT_DELI, each being the start or end
            ' of the text, whitespace, or a run of one repeated non-word character. For
            ' "1：電極\n2：基板" the left delimiters are "" and the line feed, and the right delimiter
            ' is "：" twice.
            Dim mc As MatchCollection = Regex.Matches("" & strx, strPattern)
            For Each mx In mc
                Dim strLeftDeli As String = "" & mx.Groups("LEFT_DELI").Value
                Dim strRightDeli As String = "" & mx.Groups("RIGHT_DELI").Value
                AddSeparator(dicLeftDeli, strLeftDeli)
                AddSeparator(dicRightDeli, strRightDeli)
            Next

            ' With no matches the separators keep their previous values. In the constructor those
            ' are empty strings.
            If dicLeftDeli.Count > 0 Then
                m_strEachSignsSeparator = (From c In dicLeftDeli Where c.Key <> "" _
                                                Order By c.Value Descending _
                                                Select c.Key).FirstOrDefault
                ' The most frequent right delimiter is chosen; in the example above that is "：".
                ' The empty left delimiter is excluded, so the example gives a line feed as
                ' EachSignsSeparator.
                m_strSignNameSeparator = (From c In dicRightDeli Order By c.Value Descending Select c.Key).FirstOrDefault
                ' If the only left delimiter was empty, FirstOrDefault returns Nothing, and VB
                ' treats Nothing as equal to "". The line feed then becomes the default.
                If m_strEachSignsSeparator = "" Then
                    m_strEachSignsSeparator = vbLf
                End If
                ' A line feed cannot separate a sign from its name here, so it is replaced by the
                ' ideographic space.
                If m_strSignNameSeparator = vbLf Then
                    m_strSignNameSeparator = ChrW(&H3000)
                End If
            End If

        End Sub

        ''' <summary>
        ''' ListSignData splits SignExpText using the current separators. Its original list is kept
        ''' as is. The separated list drops entries with an empty SignNum, sorts by SortKey and
        ''' pairs SignNum with SignName.
        ''' </summary>
        Private Sub SetSignNameList()
            Dim objSign As New ListSignData(Me.m_strSignExpText, Me.m_strEachSignsSeparator, Me.m_strSignNameSeparator, True)

            Me.m_lstSignName_Org = objSign.OriginalSignNameList

            Me.m_lstSignName_Separate = (From c In objSign.List _
                                   Where c.SignNum <> "" _
                                   Order By c.SortKey _
                                   Select New KeyValuePair(Of String, String)(c.SignNum, c.SignName)).ToList

            ' The ready flag is set only after both lists are assigned. An exception in
            ' ListSignData therefore leaves the lists marked stale, and they are rebuilt on the
            ' next request.
            Me.m_blnReady = True
        End Sub

        ''' <summary>
        ''' Counts one occurrence of the delimiter. It also records the delimiter in SeparatorList
        ''' unless it is a line feed or the ideographic space, keeping each delimiter only once.
        ''' </summary>
        Private Sub AddSeparator(dic As Dictionary(Of String, Integer), strDeli As String)
            If dic.ContainsKey(strDeli) Then
                dic(strDeli) += 1
            Else
                dic.Add(strDeli, 1)
            End If
            If strDeli <> vbLf AndAlso strDeli <> ChrW(&H3000) Then
                If Not m_lstSeparator.Contains(strDeli) Then
                    m_lstSeparator.Add(strDeli)
                End If
            End If
        End Sub
    End Class

End Class

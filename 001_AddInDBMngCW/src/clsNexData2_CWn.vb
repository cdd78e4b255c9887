' Scores how closely one list of keywords matches a list of reference words, and supplies the text
' helpers that this scoring and the related searches use. SearchResultData widens the reference
' words with Conv_Zen and then runs exact, thesaurus and partial matching in both directions to
' get character-based ratios. The partial step uses GetCombinePattern, which relies on
' ConvCharSeparate. ConvCharSeparate also feeds GetWordPattern2 and GetLikeSQL_MDB3, where it adds
' alphanumeric and katakana fragments as alternatives. GetTextWordListY pulls candidate words out
' of free text, GetThesauruWord and GetThesauruList build synonym data from the T_THESAURUS table,
' and NexSample saves SampleData lists to an XML file that ReadXml reads once and then deletes.
Option Strict Off
Option Explicit On

Imports System.Text.RegularExpressions

''' <summary>
''' Holds no state of its own; it only contains the nested data classes and Shared helpers, so every
''' helper here can be called without an instance.
''' </summary>
Public Class clsNexData2_CWn

    '*****************************************************************************************
    '* Name:clsNexData2_CWn
    '* Content:定義クラス
    '*****************************************************************************************
#Region "文書情報格納クラス"
    ''' <summary>
    ''' Stores one sentence's location and the match ratios for up to two word pairs. All ratios are
    ''' computed once in the constructor and are read-only afterwards.
    ''' </summary>
    Public Class SearchResultData
        '定数
        Private m_intHeaderID As Integer
        Private m_strItemID As String '項目識別コード
        Private m_intParagraph As Integer
        Private m_intSentence As Integer
        ''' <summary>
        ''' Ratios for the first word pair, each between 0 and 1. m_dblRatio is the product of
        ''' m_dblRefRatio and m_dblSrcRatio.
        ''' </summary>
        Private m_dblRatio As Double
        Private m_dblSrcRatio As Double
        Private m_dblRefRatio As Double
        ''' <summary>
        ''' The same three ratios for the second word pair. They stay 0 when SetPara is not run for
        ''' that pair.
        ''' </summary>
        Private m_dblRatio2 As Double
        Private m_dblSrcRatio2 As Double
        Private m_dblRefRatio2 As Double
        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="intHeaderID"></param>
        ''' <param name="strItemID"></param>
        ''' <param name="intParagraph"></param>
        ''' <param name="intSencence"></param>
        ''' <param name="lstInWord"></param>
        ''' <param name="lstRefWord"></param>
        ''' <param name="lstInWord2"></param>
        ''' <param name="lstRefWord2"></param>
        ''' <param name="pThesaurus"></param>
        ''' <remarks></remarks>
        Public Sub New _
        (ByVal intHeaderID As Integer, _
         ByVal strItemID As String, _
         ByVal intParagraph As Integer, _
         ByVal intSencence As Integer, _
         ByVal lstInWord As List(Of String), _
         ByVal lstRefWord As List(Of String), _
         ByVal lstInWord2 As List(Of String), _
         ByVal lstRefWord2 As List(Of String), _
         ByVal pThesaurus As Generic.SortedDictionary(Of String, Generic.List(Of String))
        )
            ' All ratios are reset first because the second-pair SetPara call may be skipped, and
            ' those fields must then read 0.
            m_dblRatio = 0
            m_dblSrcRatio = 0
            m_dblRefRatio = 0
            m_dblRatio2 = 0
            m_dblSrcRatio2 = 0
            m_dblRefRatio2 = 0

            m_intHeaderID = intHeaderID
            m_strItemID = strItemID
            m_intParagraph = intParagraph
            m_intSentence = intSencence
            ' The first pair is always scored. If either of its lists is empty, no characters
            ' match and all three of its ratios come out 0.
            Call SetPara(lstInWord, lstRefWord, pThesaurus, 1)

            ' The second pair is scored only when both of its lists have at least one entry.
            If lstInWord2.Count > 0 AndAlso lstRefWord2.Count > 0 Then
                Call SetPara(lstInWord2, lstRefWord2, pThesaurus, 2)
            End If
        End Sub
        ''' <summary>
        ''' 文書ID
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property HeaderID() As Integer
            Get
                Return m_intHeaderID
            End Get
        End Property
        ''' <summary>
        ''' 項目識別コード
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ItemID() As String
            Get
                Return m_strItemID
            End Get
        End Property
        ''' <summary>
        ''' 段落番号
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Paragraph() As Integer
            Get
                Return m_intParagraph
            End Get
        End Property
        ''' <summary>
        ''' 文番号
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Sencence() As Integer
            Get
                Return m_intSentence
            End Get
        End Property
        ''' <summary>
        ''' 一致率
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Ratio() As Double
            Get
                ' Overall first-pair score, RefRatio × SrcRatio, for example 0.6 × 1.0 = 0.6. It
                ' is 0 whenever RefRatio is 0.
                Return m_dblRatio
            End Get
        End Property
        ''' <summary>
        ''' 対象一致率
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property SrcRatio() As Double
            Get
                ' Share of the reference words' characters that are covered by keywords, taken
                ' from the second GetRatio call in SetPara. It stays 0 when RefRatio is 0, because
                ' that call is then skipped.
                Return m_dblSrcRatio
            End Get
        End Property
        ''' <summary>
        ''' 参照一致率
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property RefRatio() As Double
            Get
                ' Share of the keywords' characters that are covered by reference words, taken
                ' from the first GetRatio call in SetPara.
                Return m_dblRefRatio
            End Get
        End Property
        ''' <summary>
        ''' 一致率（他動詞）
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Ratio2() As Double
            Get
                ' Second-pair counterpart of Ratio. It is 0 when either second list was empty.
                Return m_dblRatio2
            End Get
        End Property
        ''' <summary>
        ''' 対象一致率（他動詞）
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property SrcRatio2() As Double
            Get
                ' Second-pair counterpart of SrcRatio.
                Return m_dblSrcRatio2
            End Get
        End Property
        ''' <summary>
        ''' 参照一致率（他動詞）
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property RefRatio2() As Double
            Get
                ' Second-pair counterpart of RefRatio.
                Return m_dblRefRatio2
            End Get
        End Property
        ''' <summary>
        ''' パラメータセット・一致率計算
        ''' </summary>
        ''' <param name="lstKeyWord"></param>
        ''' <param name="lstRefWord"></param>
        ''' <param name="dicThesaurus"></param>
        ''' <param name="intflg"></param>
        ''' <remarks></remarks>
        Private Sub SetPara _
        (ByVal lstKeyWord As List(Of String), _
         ByVal lstRefWord As List(Of String), _
         ByVal dicThesaurus As Generic.SortedDictionary(Of String, Generic.List(Of String)), _
         ByVal intflg As Integer)

            ' Each direction gets its own NG working copies so that the blanks written by the
            ' first GetRatio call cannot affect the second. The OK copies are the untouched lists
            ' that the second call consumes.
            Dim strSrcWord1 As New List(Of String) '元
            Dim strSrcWord1OK As New List(Of String) '元一致部分
            Dim strSrcWord1NG As New List(Of String) '元差分部分

            Dim strRefWord1 As New List(Of String) '参照
            Dim strRefWord1OK As New List(Of String) '参照一致部分
            Dim strRefWord1NG As New List(Of String) '参照差分部分

            Dim dblRat As Double = 0 '全体一致率
            Dim dblRat2 As Double = 0 '参照一致率
            Dim dblRat3 As Double = 0 '対象一致率

            Dim intI As Integer

            ' Converts the caller's reference list in place. The caller therefore sees wide-form
            ' words in that list after construction, while the keywords are left as they are.
            For intI = 0 To lstRefWord.Count - 1
                lstRefWord(intI) = clsNexData2_CWn.Conv_Zen(lstRefWord(intI))
            Next intI
            strSrcWord1.AddRange(lstKeyWord)
            strSrcWord1OK.AddRange(lstKeyWord)
            strSrcWord1NG.AddRange(lstKeyWord)
            strRefWord1.AddRange(lstRefWord)
            strRefWord1OK.AddRange(lstRefWord)
            strRefWord1NG.AddRange(lstRefWord)

            ' First direction: how many keyword characters are covered by reference words.
            ' Example: keywords of 3 and 2 characters, where only the 3-character one appears
            ' among the references, give 3 / 5 = 0.6.
            dblRat2 = GetRatio(strRefWord1, strRefWord1NG, strSrcWord1, strSrcWord1NG, dicThesaurus)

            ' When no keyword character is covered, the reverse pass is skipped and all three
            ' ratios for this pair remain 0.
            If dblRat2 > 0 Then

                ' Reverse direction over the fresh OK copies: how many reference characters are
                ' covered by keywords. In the example the single 3-character reference word is
                ' fully matched, giving 1.0, so the overall ratio is 0.6 × 1.0 = 0.6.
                dblRat3 = GetRatio(strSrcWord1, strSrcWord1OK, strRefWord1, strRefWord1OK, dicThesaurus)

                dblRat = dblRat2 * dblRat3

            End If

            ' An intflg of 1 writes the first-pair fields; any other value writes the second-pair
            ' fields.
            If intflg = 1 Then
                m_dblRatio = dblRat
                m_dblRefRatio = dblRat2
                m_dblSrcRatio = dblRat3
            Else
                m_dblRatio2 = dblRat
                m_dblRefRatio2 = dblRat2
                m_dblSrcRatio2 = dblRat3
            End If
        End Sub
        ''' <summary>
        ''' 一致率と差分を生成
        ''' </summary>
        ''' <param name="lstWd1"></param>
        ''' <param name="lstWd1NG"></param>
        ''' <param name="lstWd2"></param>
        ''' <param name="lstWd2NG"></param>
        ''' <param name="dicThesaurus"></param>
        ''' <remarks></remarks>
        Private Function GetRatio _
        (ByVal lstWd1 As List(Of String), _
         ByVal lstWd1NG As List(Of String), _
         ByVal lstWd2 As List(Of String), _
         ByVal lstWd2NG As List(Of String), _
         ByVal dicThesaurus As Generic.SortedDictionary(Of String, Generic.List(Of String)) _
        ) As Double

            ' Returns the fraction of lstWd2's total character count that the three passes mark as
            ' matched. The passes blank or shorten entries in lstWd1NG and lstWd2NG, so those
            ' lists must start as index-parallel copies of lstWd1 and lstWd2.
            Dim dblRat As Double = 0
            Dim intKeyLength As Integer = 0
            Dim intMatchCunt As Integer = 0
            Dim strWd As String

            For Each strWd In lstWd2
                intKeyLength = intKeyLength + strWd.Length
            Next

            'セットリスト（完全一致）
            Call GetOKCount_Perfect(lstWd1, lstWd1NG, lstWd2, lstWd2NG)

            'シソーラス
            If dicThesaurus.Count > 0 Then
                ' The thesaurus pass only sees words the exact pass left unmatched, because every
                ' pass skips entries already blanked. The pass is skipped entirely when the
                ' dictionary is empty.
                Call GetOKCount_Thesaurus(lstWd1, lstWd1NG, lstWd2, lstWd2NG, dicThesaurus)
            End If

            '一部一致キーワードの特別処理
            Call GetOKCount_part(lstWd1, lstWd1NG, lstWd2, lstWd2NG)

            ' The text left in lstWd2NG is the unmatched part. Blanked entries add 0, and
            ' partially matched entries add only their leftover characters.
            For Each strWd In lstWd2NG
                intMatchCunt = intMatchCunt + strWd.Length
            Next

            ' Matched length is the total minus the leftover, for example 5 − 2 = 3, giving 3 / 5.
            ' A zero total or no match at all returns 0, so the division never runs with a zero
            ' divisor.
            intMatchCunt = intKeyLength - intMatchCunt
            If intMatchCunt > 0 Then
                If lstWd2.Count > 0 Then
                    dblRat = intMatchCunt / intKeyLength
                End If
            End If

            Return dblRat
        End Function
        ''' <summary>
        ''' 一致チェック
        ''' </summary>
        ''' <param name="lstWd1"></param>
        ''' <param name="lstWd1NG"></param>
        ''' <param name="lstWd2"></param>
        ''' <param name="lstWd2NG"></param>
        ''' <remarks></remarks>
        Private Sub GetOKCount_Perfect _
        (ByVal lstWd1 As List(Of String), _
         ByVal lstWd1NG As List(Of String), _
         ByVal lstWd2 As List(Of String), _
         ByVal lstWd2NG As List(Of String) _
        )

            ' Pairs words one-to-one. Each unmatched lstWd1 word claims the first still-free
            ' lstWd2 entry with equal text, and both entries are blanked so neither can pair
            ' again. A duplicated word therefore matches only as many times as it occurs on both
            ' sides.
            Dim intI As Integer
            Dim intJ As Integer
            Dim strWd1 As String

            For intI = 0 To lstWd1.Count - 1
                ' An empty NG entry means the word is already matched, so an empty input word
                ' counts as matched from the start and never takes part in pairing.
                If lstWd1NG(intI) <> "" Then
                    strWd1 = lstWd1(intI)
                    For intJ = 0 To lstWd2NG.Count - 1
                        If lstWd2NG(intJ) <> "" Then
                            ' The comparison uses the original word; the NG copy only records
                            ' whether the entry is still free.
                            If strWd1 = lstWd2(intJ) Then
                                lstWd1NG(intI) = ""
                                lstWd2NG(intJ) = ""
                                Exit For
                            End If
                        End If
                    Next
                End If
            Next
        End Sub
        ''' <summary>
        ''' シソーラス一致チェック
        ''' </summary>
        ''' <param name="lstWd1"></param>
        ''' <param name="lstWd1NG"></param>
        ''' <param name="lstWd2"></param>
        ''' <param name="lstWd2NG"></param>
        ''' <param name="dicThesaurus"></param>
        ''' <remarks></remarks>
        Private Sub GetOKCount_Thesaurus _
        (ByVal lstWd1 As List(Of String), _
         ByVal lstWd1NG As List(Of String), _
         ByVal lstWd2 As List(Of String), _
         ByVal lstWd2NG As List(Of String), _
         ByVal dicThesaurus As Generic.SortedDictionary(Of String, Generic.List(Of String))
         )
            ' For each unmatched lstWd1 word that is a dictionary key, tries its synonyms in list
            ' order and stops at the first one equal to a free lstWd2 entry, blanking both. A word
            ' with no key, or with no free synonym, stays unmatched and goes on to the partial
            ' pass.
            Dim intI As Integer
            Dim intJ As Integer
            Dim strWd1 As String
            Dim strWd2 As String
            Dim blnBreak As Boolean
            Dim lstThesaurus As Generic.List(Of String)
            For intI = 0 To lstWd1.Count - 1

                If lstWd1NG(intI) <> "" Then

                    strWd1 = lstWd1(intI)
                    blnBreak = False

                    If dicThesaurus.ContainsKey(strWd1) Then
                        lstThesaurus = dicThesaurus.Item(strWd1)

                        For Each strWd2 In lstThesaurus
                            For intJ = 0 To lstWd2NG.Count - 1
                                If lstWd2NG(intJ) <> "" Then

                                    If strWd2 = lstWd2(intJ) Then
                                        lstWd1NG(intI) = ""
                                        lstWd2NG(intJ) = ""
                                        blnBreak = True
                                        Exit For
                                    End If
                                End If
                            Next
                            ' blnBreak carries the hit out of the inner loop so the synonym loop
                            ' also ends. This keeps the pairing one-to-one.
                            If blnBreak Then
                                Exit For
                            End If
                        Next
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' 一部一致
        ''' </summary>
        ''' <param name="lstWd1"></param>
        ''' <param name="lstWd1NG"></param>
        ''' <param name="lstWd2"></param>
        ''' <param name="lstWd2NG"></param>
        ''' <remarks></remarks>
        Private Sub GetOKCount_part _
        (ByVal lstWd1 As List(Of String), _
         ByVal lstWd1NG As List(Of String), _
         ByVal lstWd2 As List(Of String), _
         ByVal lstWd2NG As List(Of String) _
        )
            '例：常圧　一部一致キーワードの特別処理
            Dim intI As Integer
            ' Looks for each unmatched lstWd1 word, or one of its fragments, inside free lstWd2
            ' entries, ignoring case. A hit blanks the lstWd1 word but removes only the matched
            ' span from the lstWd2 entry, so only the matched characters count toward the ratio.
            Dim intJ As Integer
            Dim strType1 As String
            Dim strWd1 As String
            Dim strBefore As String
            Dim intAfter As Integer
            Dim strAfter As String
            '一部一致
            Dim objmat As Match

            For intI = 0 To lstWd1.Count - 1

                If lstWd1NG(intI) <> "" Then

                    strWd1 = lstWd1(intI)
                    ' The word is escaped so its characters match literally, and GetCombinePattern
                    ' then adds fragment alternatives. For example, 'ABC用DEF' becomes
                    ' '(ABC用DEF|ABC|DEF)'.
                    strType1 = Regex.Escape(strWd1)
                    strType1 = GetCombinePattern(strType1)
                    For intJ = 0 To lstWd2NG.Count - 1
                        If lstWd2NG(intJ) <> "" Then
                            ' The search runs on the original text. If an entry already shortened
                            ' by an earlier hit is matched again, its remainder is recomputed from
                            ' the full word and replaces the earlier remainder.
                            objmat = Regex.Match("" & lstWd2(intJ), strType1, RegexOptions.IgnoreCase)
                            If objmat.Success Then
                                ' Mid is 1-based while Match.Index is 0-based. For a 5-character
                                ' entry with a 2-character match at index 1: intAfter = 5 − 3 = 2,
                                ' strBefore is the first character, and strAfter starts at
                                ' position 4, leaving 3 characters unmatched.
                                intAfter = lstWd2(intJ).Length - (objmat.Index + objmat.Value.Length)
                                strBefore = Mid(lstWd2(intJ), 1, objmat.Index)
                                strAfter = Mid(lstWd2(intJ), objmat.Index + objmat.Value.Length + 1, intAfter)

                                lstWd1NG(intI) = ""
                                ' A match that covers the whole entry leaves an empty remainder,
                                ' which later checks treat as fully matched.
                                lstWd2NG(intJ) = strBefore & strAfter
                                Exit For
                            End If
                        End If
                    Next
                End If
            Next
        End Sub
    End Class
#End Region

#Region "文書情報格納クラス（検索ヒット時用）"
    ''' <summary>
    ''' Read-only record of a search hit: its location, hit level, hit count and the four word lists
    ''' it was found with. The lists are kept as references, so later changes made by the caller
    ''' show through the list properties.
    ''' </summary>
    Public Class SearchHoldtData
        '定数
        Private m_intHeaderID As Integer
        Private m_strItemID As String '項目識別コード
        Private m_intParagraph As Integer
        Private m_intSentence As Integer
        Private m_intLevel As Integer
        Private m_intHitCunt As Integer
        Private m_lstInWord As List(Of String)
        Private m_lstRefWord As List(Of String)
        Private m_lstInWord2 As List(Of String)
        Private m_lstRefWord2 As List(Of String)

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="intHeaderID"></param>
        ''' <param name="strItemID"></param>
        ''' <param name="intParagraph"></param>
        ''' <param name="intSencence"></param>
        ''' <param name="lstInWord"></param>
        ''' <param name="lstRefWord"></param>
        ''' <param name="lstInWord2"></param>
        ''' <param name="lstRefWord2"></param>
        ''' <param name="intLevel"></param>
        ''' <param name="intHitCunt"></param>
        ''' <remarks></remarks>
        Public Sub New _
        (ByVal intHeaderID As Integer, _
         ByVal strItemID As String, _
         ByVal intParagraph As Integer, _
         ByVal intSencence As Integer, _
         ByVal lstInWord As List(Of String), _
         ByVal lstRefWord As List(Of String), _
         ByVal lstInWord2 As List(Of String), _
         ByVal lstRefWord2 As List(Of String), _
         ByVal intLevel As Integer, _
         ByVal intHitCunt As Integer
        )
            m_intHeaderID = intHeaderID
            m_strItemID = strItemID
            m_intParagraph = intParagraph
            m_intSentence = intSencence
            m_lstInWord = lstInWord
            m_lstRefWord = lstRefWord
            m_lstInWord2 = lstInWord2
            m_lstRefWord2 = lstRefWord2
            m_intLevel = intLevel
            m_intHitCunt = intHitCunt
        End Sub
        ''' <summary>
        ''' 文書ID
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property HeaderID() As Integer
            Get
                Return m_intHeaderID
            End Get
        End Property
        ''' <summary>
        ''' 項目識別コード
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ItemID() As String
            Get
                Return m_strItemID
            End Get
        End Property
        ''' <summary>
        ''' 段落番号
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Paragraph() As Integer
            Get
                Return m_intParagraph
            End Get
        End Property
        ''' <summary>
        ''' 文番号
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Sencence() As Integer
            Get
                Return m_intSentence
            End Get
        End Property
        ''' <summary>
        ''' ヒットレベル
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Level() As Integer
            Get
                Return m_intLevel
            End Get
        End Property
        ''' <summary>
        ''' ヒットしたキーワードの数
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property HitCunt() As Integer
            Get
                Return m_intHitCunt
            End Get
        End Property
        ''' <summary>
        ''' 検索ワードリスト1
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property lstInWord1() As List(Of String)
            Get
                Return m_lstInWord
            End Get
        End Property
        ''' <summary>
        ''' 検索ワードリスト2
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property lstRefWord1() As List(Of String)
            Get
                Return m_lstRefWord
            End Get
        End Property
        ''' <summary>
        ''' 検索ワードリスト3
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property lstInWord2() As List(Of String)
            Get
                Return m_lstInWord2
            End Get
        End Property
        ''' <summary>
        ''' 検索ワードリスト4
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property lstRefWord2() As List(Of String)
            Get
                Return m_lstRefWord2
            End Get
        End Property
    End Class
#End Region

#Region "文書情報格納クラス（サンプル用）"
    ''' <summary>
    ''' Mutable sample record with public fields, which NexSample writes to XML and rebuilds from
    ''' XML.
    ''' </summary>
    Public Class SampleData
        Public m_lstTxt As List(Of String)
        Public m_strAll As String
        Public m_intHitIndex As Integer = 0
        Public m_strDoc As String
        ''' <summary>
        ''' Declared as String although the constructor takes an Integer. With Option Strict Off the
        ''' ID is stored in its text form, and SaveXml writes that text back out.
        ''' </summary>
        Public m_intHeader_ID As String

        Public Sub New(ByVal lstTxt As List(Of String), _
                       ByVal strAll As String, _
                       ByVal intIndex As Integer, _
                       ByVal Header_ID As Integer, _
                       ByVal strDoc As String)
            m_lstTxt = lstTxt
            m_strAll = strAll
            m_intHitIndex = intIndex
            m_strDoc = strDoc

            m_intHeader_ID = Header_ID
        End Sub
    End Class
#End Region
    ''' <summary>
    ''' Saves a list of SampleData to a fixed-name XML file in the per-product application user
    ''' folder and loads it back once. ReadXml deletes the file after reading, so each save is
    ''' consumed by the next read.
    ''' </summary>
    Public Class NexSample

        Public Const FileName As String = "NexSample.xml"
        Private Const TG_LST As String = "ListDT"
        Private Const TG_STR As String = "StrWD"
        Private Const TG_STR_ALL As String = "StrALL"
        Private Const TG_HIT As String = "IntHIT"
        Private Const TG_DOC As String = "StrDOC"
        Private Const TG_ID As String = "IntID"

        ''' <summary>
        ''' Writes one ListDT element per sample, holding one StrWD child per text line, then
        ''' StrALL, IntHIT, StrDOC and IntID, and overwrites any earlier file. The tag names must
        ''' stay in step with ReadXml, which finds the children by name.
        ''' </summary>
        Public Sub SaveXml(ByVal lstObj As List(Of SampleData), _
                       ByVal ProductName As String)

            Dim xdoc As New System.Xml.XmlDocument
            Dim root As System.Xml.XmlElement = xdoc.CreateElement("root")
            xdoc.AppendChild(root)

            For Each objData In lstObj
                Dim elem1 As System.Xml.XmlElement = xdoc.CreateElement(TG_LST)
                root.AppendChild(elem1)
                Dim lst As List(Of String) = objData.m_lstTxt
                For Each str As String In lst
                    Dim elemLst1 As System.Xml.XmlElement = xdoc.CreateElement(TG_STR)
                    elem1.AppendChild(elemLst1)

                    ' Values go into explicit text nodes, so XmlDocument escapes any markup
                    ' characters they contain when it saves.
                    Dim node As System.Xml.XmlNode = xdoc.CreateNode(Xml.XmlNodeType.Text, "", "")
                    node.Value = str
                    elemLst1.AppendChild(node)
                Next

                Dim elemStrAll1 As System.Xml.XmlElement = xdoc.CreateElement(TG_STR_ALL)
                elem1.AppendChild(elemStrAll1)

                Dim nodeStrAll As System.Xml.XmlNode = xdoc.CreateNode(Xml.XmlNodeType.Text, "", "")
                nodeStrAll.Value = objData.m_strAll
                elemStrAll1.AppendChild(nodeStrAll)

                Dim elemHit1 As System.Xml.XmlElement = xdoc.CreateElement(TG_HIT)
                elem1.AppendChild(elemHit1)

                Dim nodeHit As System.Xml.XmlNode = xdoc.CreateNode(Xml.XmlNodeType.Text, "", "")
                nodeHit.Value = objData.m_intHitIndex.ToString()
                elemHit1.AppendChild(nodeHit)

                Dim elemDoc1 As System.Xml.XmlElement = xdoc.CreateElement(TG_DOC)
                elem1.AppendChild(elemDoc1)

                Dim nodeDoc As System.Xml.XmlNode = xdoc.CreateNode(Xml.XmlNodeType.Text, "", "")
                nodeDoc.Value = objData.m_strDoc
                elemDoc1.AppendChild(nodeDoc)


                Dim eleInt1 As System.Xml.XmlElement = xdoc.CreateElement(TG_ID)
                elem1.AppendChild(eleInt1)

                Dim nodeInt As System.Xml.XmlNode = xdoc.CreateNode(Xml.XmlNodeType.Text, "", "")
                nodeInt.Value = objData.m_intHeader_ID.ToString()
                eleInt1.AppendChild(nodeInt)
            Next

            ' The folder comes from clsUtil_CW.GetAppUserPath for the given product name. ReadXml
            ' must be called with the same name to find this file.
            Dim AppFolder As String = clsUtil_CW.GetAppUserPath(ProductName)
            Dim strFileName As String
            strFileName = AppFolder & "\" & FileName
            xdoc.Save(strFileName)
        End Sub

        ''' <summary>
        ''' Appends the saved samples to the caller's list instead of replacing its contents, and
        ''' does nothing when the file does not exist.
        ''' </summary>
        Public Sub ReadXml(ByVal lstObj As List(Of SampleData), _
                  ByVal ProductName As String)

            Dim AppFolder As String = clsUtil_CW.GetAppUserPath(ProductName)
            Dim strFileName As String
            strFileName = AppFolder & "\" & FileName
            If IO.File.Exists(strFileName) Then

                Dim xdoc As New System.Xml.XmlDocument
                xdoc.Load(strFileName)
                Dim root As System.Xml.XmlElement = xdoc.DocumentElement

                Dim lstList As System.Xml.XmlNodeList = root.GetElementsByTagName(TG_LST)
                Dim objSamp As SampleData
                For Each elem As System.Xml.XmlElement In lstList
                    Dim lstDT As New List(Of String)
                    Dim strAll As String = ""
                    Dim strDoc As String = ""
                    Dim intHitIndex As Integer = 0
                    Dim intHeader_ID As Integer = 0

                    ' GetElementsByTagName searches every descendant of this ListDT, and the StrWD
                    ' lines come back in document order.
                    Dim lstWD As System.Xml.XmlNodeList = elem.GetElementsByTagName(TG_STR)
                    For Each elem2 As System.Xml.XmlElement In lstWD
                        Dim strTxt As String = elem2.InnerText

                        lstDT.Add(strTxt)
                    Next

                    Dim lstStrAll As System.Xml.XmlNodeList = elem.GetElementsByTagName(TG_STR_ALL)
                    If lstStrAll.Count > 0 Then
                        ' A missing tag leaves the default: empty text for StrALL and StrDOC, and
                        ' 0 for the two numbers.
                        strAll = lstStrAll(0).InnerText
                    End If

                    Dim lstHit As System.Xml.XmlNodeList = elem.GetElementsByTagName(TG_HIT)
                    If lstHit.Count > 0 Then

                        ' TryParse leaves 0 for a non-numeric value instead of throwing, and the
                        ' empty-string prefix turns a missing value into text before parsing.
                        Integer.TryParse("" & lstHit(0).InnerText, intHitIndex)

                    End If

                    Dim lstDoc As System.Xml.XmlNodeList = elem.GetElementsByTagName(TG_DOC)
                    If lstDoc.Count > 0 Then
                        strDoc = lstDoc(0).InnerText
                    End If

                    Dim lstID As System.Xml.XmlNodeList = elem.GetElementsByTagName(TG_ID)
                    If lstID.Count > 0 Then
                        Integer.TryParse("" & lstID(0).InnerText, intHeader_ID)
                    End If

                    ' Mind the constructor's argument order: the hit index comes before the header
                    ' ID, and the document text comes last.
                    objSamp = New SampleData(lstDT, strAll, intHitIndex, intHeader_ID, strDoc)
                    lstObj.Add(objSamp)
                Next

                ' The file is deleted only after it has loaded, so a second ReadXml without a new
                ' SaveXml adds nothing. If Load throws, the file is left in place.
                IO.File.Delete(strFileName)
            End If
        End Sub

    End Class

#Region "クラス定数"
    '-------------------------------------------------------------------------------
    '   定数宣言
    '-------------------------------------------------------------------------------
#End Region

#Region "クラス変数"
    '-------------------------------------------------------------------------------
    '   変数宣言
    '-------------------------------------------------------------------------------
#End Region

#Region "クラスメソッド（一般）"
    '-------------------------------------------------------------------------------
    '   メソッド
    '-------------------------------------------------------------------------------
    ''' <summary>
    ''' 正規表現用組み合わせ文字列変換
    ''' </summary>
    ''' <param name="strWd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetCombinePattern _
    (ByVal strWd As String) As String

        ' Returns strWd unchanged when it yields no new fragment. Otherwise it returns a group
        ' holding strWd plus each distinct ConvCharSeparate fragment as alternatives. The
        ' fragments are added unescaped; they contain only letters, digits, dashes and katakana,
        ' none of which has a special meaning outside a character class.
        Dim retWd As String = strWd
        Dim strPattern As String = ""
        Dim lstUsePat As New List(Of String)
        Dim lstPat As List(Of String) = ConvCharSeparate(strWd)
        Dim strPat As String

        'パターンを予め追加（同じパターンを出力しないため）
        lstUsePat.Add(strWd)
        If lstPat.Count > 0 Then
            For Each strPat In lstPat
                ' Because lstUsePat is seeded with the word itself, a fragment equal to the whole
                ' word, such as 'ABC', is not repeated as '(ABC|ABC)'.
                If lstUsePat.Contains(strPat) = False Then
                    If strPattern <> "" Then
                        strPattern = strPattern & "|"
                    End If
                    strPattern = strPattern & strPat
                    lstUsePat.Add(strPat)
                End If
            Next
            If strPattern <> "" Then
                retWd = "(" & retWd & "|" & strPattern & ")"
            End If
        End If


        Return retWd

    End Function
    ''' <summary>
    ''' SQL文を生成
    ''' </summary>
    ''' <param name="strField"></param>
    ''' <param name="lstVal"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetLikeSQL_MDB3 _
    (ByVal strField As String, _
     ByVal lstVal As List(Of String), _
     Optional ByVal strAndOr As String = "OR" _
    ) As String

        ' Builds a condition in which each non-empty value adds iif(condition,1,0), and the sum
        ' must reach about a third of lstVal.Count. For two values X and Y on field F the result
        ' is '((iif(F LIKE '%X%',1,0) + iif(F LIKE '%Y%',1,0)) >= 1)'.
        Dim strRetVal As String = ""
        Dim strChk As String
        Dim strSub As String
        Dim strValTmp As String
        Dim lstValTmp As List(Of String)
        Dim intI As Integer
        Dim lstWhere3 As New List(Of String)
        Dim intBase As Integer = 0
        Dim lstValT As List(Of String)
        Dim strValT As String
        Dim intORCount As Integer

        For intI = 0 To lstVal.Count - 1
            strSub = ""
            strValTmp = lstVal(intI)
            ' Empty or Nothing values are skipped here but are still counted in lstVal.Count for
            ' the threshold below.
            If "" & strValTmp <> "" Then
                lstValTmp = New List(Of String) '値格納リスト
                ' The whole value is passed through clsUtil_CW.ConvSQLAddEscape_MDB and wrapped in
                ' % on both sides. lstValTmp starts with the raw value, so a fragment equal to it
                ' is not added again.
                strSub = strSub & "'"
                strSub = strSub & "%"
                strSub = strSub & clsUtil_CW.ConvSQLAddEscape_MDB(strValTmp)
                lstValTmp.Add(strValTmp)
                strSub = strSub & "%"
                strSub = strSub & "'"

                ' The fragments are joined with AND, so this alternative matches a field that
                ' contains every fragment in any order. For example, 'ABC用DEF' also matches a
                ' field holding ABC and DEF apart.
                lstValT = clsNexData2_CWn.ConvCharSeparate(strValTmp)
                strValT = ""
                If lstValT.Count > 0 Then
                    For Each strVal As String In lstValT
                        If lstValTmp.Contains(strVal) = False Then
                            If strValT <> "" Then
                                strValT = strValT & " AND "
                            End If
                            strValT = strValT & strField & " LIKE '%" & strVal & "%'"
                            lstValTmp.Add(strVal)
                        End If
                    Next
                    If strValT <> "" Then
                        strSub = strSub & " OR (" & strValT & ")"
                    End If
                End If

                ' When fragments were added, the LIKE and its OR are wrapped in parentheses so the
                ' whole condition stays a single operand inside iif.
                If strValT <> "" Then
                    lstWhere3.Add(" (" & strField & " LIKE " & strSub & ")")
                Else
                    lstWhere3.Add("" & strField & " LIKE " & strSub)
                End If
            End If
        Next intI

        '文書にあるキーワードを3単語毎に１個以上含む場合
        For intI = intBase To lstWhere3.Count - 1
            ' Each condition becomes iif(cond,1,0), joined with +, so the sum is the number of
            ' values found. intBase is 0, so every condition is included.
            strChk = "" & lstWhere3(intI)
            If strChk <> "" Then
                If strRetVal = "" Then
                    strRetVal = strRetVal & "((" '括弧開始
                Else
                    strRetVal = strRetVal & " + "
                End If
                strRetVal = strRetVal & "iif(" & lstWhere3(intI).Trim & ",1,0)"
            End If
        Next intI

        ' Count / 3 is a Double and is rounded when assigned to the Integer. 4 values give 1.33 →
        ' 1, 5 give 1.67 → 2, and 1 value gives 0.33 → 0, which is raised to 1 so at least one
        ' value must match.
        intORCount = lstVal.Count / 3
        If intORCount = 0 Then
            intORCount = 1
        End If

        ' When every value was empty, nothing is appended and the caller gets an empty string
        ' instead of a condition.
        If strRetVal <> "" Then
            strRetVal = strRetVal & ") >= " & intORCount.ToString & ")" '括弧閉じ
        End If

        Return strRetVal
    End Function
    ''' <summary>
    ''' 検索ワードを分解
    ''' </summary>
    ''' <param name="wd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ConvCharSeparate(ByVal wd As String) As List(Of String)

        ' Splits wd at ・, 用, 式, 型 or 乃至, then collects from the pieces each run of two or more
        ' alphanumerics or dashes, or two or more katakana, in order and without duplicates. For
        ' example, 'ABC用DEF' gives ABC and DEF. Kanji and hiragana never appear in the result, and
        ' a word with no such run gives an empty list.
        Dim retList As New List(Of String)
        Dim strBuf As String
        Dim strPattern2 As String
        Dim strPattern3 As String
        Dim strPattern4 As String
        Dim intI As Integer
        Dim lstSplit As String()

        strPattern2 = "([\p{IsKatakana}]|[\-‐―－\dA-Za-zＡ-Ｚａ-ｚ]){2,}(・|用|式|型|乃至)([\p{IsKatakana}]|[\-‐―－\dA-Za-zＡ-Ｚａ-ｚ]){2,}"
        strPattern3 = "[^\p{IsHiragana}\p{IsCJKUnifiedIdeographs}々]{2,}" '熟語以外
        strPattern4 = "(?<ALP>[\-‐―－\dA-Za-zＡ-Ｚａ-ｚ]{2,})|(?<KANA>[\p{IsKatakana}]{2,})"


        ' The split is needed because ・ lies in the Unicode Katakana block. Without it, two
        ' katakana runs on either side of ・ would be taken as a single run.
        If Regex.IsMatch(wd, "・|用|式|型|乃至") Then
            lstSplit = Regex.Split(wd, "・|用|式|型|乃至")
        Else
            ReDim lstSplit(0)
            lstSplit(0) = wd
        End If
        For intI = 0 To lstSplit.Count - 1
            Dim objIns As Regex = New Regex(strPattern4)
            Dim objma1 As Match = objIns.Match(wd)
            ' Matching runs on each piece. The ALP and KANA groups are alternatives, so each match
            ' fills only one of them.
            Dim objmac2 As MatchCollection = Regex.Matches("" & lstSplit(intI), strPattern4)
            For Each objmaTmp As Match In objmac2
                Dim strAL1 As String = objmaTmp.Groups("ALP").Value
                Dim strKN1 As String = objmaTmp.Groups("KANA").Value
                If strAL1 = "" And strKN1 = "" Then
                    Continue For
                End If
                If strAL1.Length > 1 Then
                    If retList.Contains(strAL1) = False Then
                        retList.Add(strAL1)
                    End If
                End If
                If strKN1.Length > 1 Then
                    If retList.Contains(strKN1) = False Then
                        retList.Add(strKN1)
                    End If
                End If
            Next
        Next intI


        Return retList
    End Function
    ''' <summary>
    ''' 昨日用正規表現パターンに変換
    ''' </summary>
    ''' <param name="strWd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetWordPattern2 _
    (ByVal strWd As List(Of String)) As String

        ' Builds one regex alternation from a word list. Each non-empty word contributes its
        ' escaped text and, when it has new fragments, an alternative that requires those
        ' fragments in order with anything between them.
        Dim retWd As String = ""
        Dim lstWord2 As New List(Of String)

        Dim intI As Integer
        Dim strWd2 As String
        Dim strChar As String
        Dim lstChar As List(Of String)
        Dim lstUsePat As List(Of String)
        Dim strCharTmp As String
        Dim strWord2 As String

        For intI = 0 To strWd.Count - 1

            strWd2 = ""

            strChar = strWd(intI)

            If "" & strChar <> "" Then
                lstUsePat = New List(Of String)
                strWd2 = strWd2 & Regex.Escape(strChar)
                lstUsePat.Add(strChar)

                ' For 'ABC用DEF' the fragments ABC and DEF give '(ABC用DEF|(ABC.*DEF))'. A word with
                ' a single new fragment, such as 'ABC用', gives 'ABC用|ABC' with no outer
                ' parentheses.
                lstChar = clsNexData2_CWn.ConvCharSeparate(strChar)

                strCharTmp = ""
                If lstChar.Count >= 1 Then
                    For Each strTmp In lstChar
                        If lstUsePat.Contains(strTmp) = False Then
                            If strCharTmp <> "" Then
                                strCharTmp = strCharTmp & ".*"
                            End If
                            strCharTmp = strCharTmp & Regex.Escape(strTmp)
                            lstUsePat.Add(strTmp)
                        End If
                    Next
                    If strCharTmp <> "" Then
                        ' Because the fragments are joined with .*, their order matters: text with
                        ' DEF before ABC does not match the grouped alternative.
                        If lstChar.Count > 1 Then
                            strWd2 = strWd2 & "|(" & strCharTmp & ")"
                        Else
                            strWd2 = strWd2 & "|" & strCharTmp
                            ' Clearing strCharTmp here is what selects the unparenthesized form in
                            ' the check below.
                            strCharTmp = ""
                        End If
                    End If

                End If
                If strCharTmp <> "" Then
                    lstWord2.Add("(" & strWd2 & ")")
                Else
                    lstWord2.Add("" & strWd2)
                End If
            End If
        Next intI

        ' Words are joined with |, so the result matches any one of them. An empty list, or one
        ' holding only empty words, returns an empty string.
        For intI = 0 To lstWord2.Count - 1
            strWord2 = "" & lstWord2(intI)
            If "" & strWord2 <> "" Then
                If retWd = "" Then
                Else
                    retWd = retWd & "|"
                End If
                retWd = retWd & lstWord2(intI).Trim
            End If
        Next intI

        Return retWd

    End Function
    ''' <summary>
    ''' 全角変換
    ''' </summary>
    ''' <param name="strWord"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Conv_Zen(ByVal strWord As String) As String
        ' StrConv with VbStrConv.Wide turns narrow characters into their wide forms, using the
        ' locale ID passed as the third argument. SetPara applies this to every reference word.
        Dim strRetWord As String
        strRetWord = StrConv(strWord, VbStrConv.Wide, &H411)

        Return strRetWord
    End Function
    ''' <summary>
    ''' テキストデータから単語を抽出（ベータ版）
    ''' </summary>
    ''' <param name="strData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetTextWordListY _
    (ByVal strData As String, _
     Optional ByVal strAcceptWord As String = "" _
     ) As List(Of String)

        ' Returns the accepted-pattern matches first and then the word runs extracted from the
        ' remaining text, each group in text order, with duplicates kept.
        Dim objMat As MatchCollection
        Dim strWordLine As String = ""
        Dim strPattern As String = "(?<ITEMNAME>(@%#USER_PTN#%@[\-‐―－\dA-Za-zＡ-Ｚａ-ｚ\p{IsKatakana}\p{IsCJKUnifiedIdeographs}々])+)"
        Dim lstRet As New List(Of String)

        ' With the placeholder replaced by nothing, the pattern matches runs of alphanumerics,
        ' dashes, katakana, kanji and 々. Hiragana and punctuation end a run.
        strPattern = Replace(strPattern, "@%#USER_PTN#%@", "")

        '不要文字除去
        strData = Regex.Replace("" & strData, "(実用新案|請求項|特徴|記載|乃至|発明|一項|付記|特許|場合|本発明|本明細|実施|形態|複数)", ChrW(&H3000))
        ' The stock terms above were replaced with ChrW(&H3000), which the word pattern does not
        ' match, so a term such as 特許 splits the surrounding run instead of being extracted.
        ' strAcceptWord is itself a regex; each of its matches is returned whole and then blanked
        ' so the general pattern cannot extract it again in pieces.
        If "" & strAcceptWord <> "" Then
            Dim strDataTmp As String
            Dim objMatchAcceptWord As MatchCollection
            Dim intLen As Integer
            Dim strSSepa As String
            Dim strES As String
            Dim intES As Integer
            Dim intESLen As Integer
            Dim strAWTmp As String
            Dim strSpace As String

            strDataTmp = strData
            ' Matches are found once, on the original text. Each blanking keeps the text length,
            ' so their Index values stay valid against the working copy.
            objMatchAcceptWord = Regex.Matches("" & strData, strAcceptWord)
            intLen = strData.Length
            For Each objmat2 As Match In objMatchAcceptWord
                strAWTmp = objmat2.Value
                intES = objmat2.Index + objmat2.Length
                lstRet.Add(strAWTmp)
                '分割後前後文字処理
                strSSepa = strDataTmp.Substring(0, objmat2.Index)
                intESLen = intLen - intES
                strES = strDataTmp.Substring(intES, intESLen)
                '前後分割文字列繋ぎ直し
                strSpace = ""
                ' One space per matched character keeps the length unchanged. For example, a
                ' 4-character match at index 10 in a 30-character text leaves 30 characters with
                ' positions 10 to 13 blank.
                For intI As Integer = 0 To objmat2.Length - 1
                    strSpace = strSpace & " "
                Next
                strDataTmp = strSSepa & strSpace & strES
            Next
            strData = strDataTmp
        End If

        objMat = Regex.Matches("" & strData, strPattern)
        For Each objItmp As Match In objMat
            ' Each run is trimmed in a fixed order: one trailing connective character, then
            ' trailing full-width digits, then one leading prefix such as 前記. For example,
            ' '前記ポンプ又' (cut off by the following は) becomes 'ポンプ'.
            Dim strITMPa As String = objItmp.Groups("ITEMNAME").Value
            strITMPa = Regex.Replace("" & strITMPa, "(又|及|並|或|若|・|等|以)$", "") '「XXXYYY又は」などの「又は」を排除
            ' Only the full-width digits ０ to ９ are stripped; half-width digits at the end of a
            ' run stay.
            strITMPa = Regex.Replace("" & strITMPa, "[０-９]+$", "")

            '頭の「前記」「上記」などの語末を置換（排除）
            strITMPa = Regex.Replace("" & strITMPa, "^(前記|上記|前述|上述|当該|該|各種|各)", "")

            ' The two-character minimum is checked before a trailing ー is removed, so a
            ' two-character run ending in ー is returned as one character.
            If strITMPa.Length >= 2 Then
                strITMPa = Regex.Replace("" & strITMPa, "(ー$)", "")
                lstRet.Add(strITMPa)
            End If
        Next

        Return lstRet

    End Function
    ''' <summary>
    ''' シソーラスワード格納（Key:シソーラスID,score:ワードリスト）
    ''' </summary>
    ''' <param name="strPath"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetThesauruWord _
    (ByVal strPath As String) As Generic.SortedDictionary(Of String, Generic.List(Of String))

        ' Maps each thesaurus word to the other words linked to it through T_THESAURUS groups. A
        ' failed connection returns an empty dictionary, an error while reading is logged and the
        ' dictionary built so far is returned, and Finally disconnects on every path.
        Dim dicRet As New Generic.SortedDictionary(Of String, Generic.List(Of String))
        Dim intI As Integer
        Dim intJ As Integer

        Dim DB As clsDB_MDB_CW = clsPatStory_DBCommon_CW.DBConnect(strPath, New AddInDBMng_BL_CW.WordWindow(modAddInDBMng_StartUpCW.m_hWndZ), True, False, True)
        If DB Is Nothing Then
            Return dicRet
        End If

        Try
            Dim strSb As New System.Text.StringBuilder
            strSb.Remove(0, strSb.Length)
            strSb.Append(" SELECT TH_GROUP ,TH_WORD")
            strSb.Append(" FROM T_THESAURUS")
            strSb.Append(" ORDER BY TH_GROUP")
            ' The whole table is read once. Each row then scans it twice more: once for the groups
            ' that contain the row's word, and once for the words of each of those groups.
            Dim dtTable = DB.GetDataTable(strSb.ToString)

            For intI = 0 To dtTable.Rows.Count - 1

                ' lstTmp collects, without duplicates, every word in every group that contains
                ' this row's word, including the word itself.
                Dim strTmp1 As String = dtTable.Rows(intI)("TH_WORD")
                Dim lstDR As DataRow() = dtTable.AsEnumerable.Where(Function(r) "" & strTmp1 = r("TH_WORD")).ToArray

                Dim lstTmp As New List(Of String)
                For Each drTmp As DataRow In lstDR '行リスト
                    Dim strTmp2 As String = drTmp("TH_GROUP")
                    Dim lstDRL2 As DataRow() = dtTable.AsEnumerable.Where(Function(r) "" & strTmp2 = r("TH_GROUP")).ToArray

                    For intJ = 0 To lstDRL2.Count - 1
                        Dim strWord As String = lstDRL2(intJ)("TH_WORD")

                        If lstTmp.Contains(strWord) = False Then
                            lstTmp.Add(strWord)
                        End If
                    Next

                Next
                Dim lstTmp2 As List(Of String)
                Dim strTmp3 As String
                ' Every collected word gets all the others added to its entry, so links reach
                ' across groups through a shared word. With group 1 {A,B} and group 2 {B,C}, the
                ' row for B gives A the entry {B,C} even though A and C share no group.
                For intJ = 0 To lstTmp.Count - 1

                    strTmp3 = lstTmp(intJ)
                    lstTmp2 = Nothing
                    If dicRet.ContainsKey(strTmp3) = True Then
                        lstTmp2 = dicRet(strTmp3)
                    Else
                        lstTmp2 = New List(Of String)
                        dicRet.Add(strTmp3, lstTmp2)
                    End If
                    Dim intK As Integer
                    Dim strTmp4 As String
                    For intK = 0 To lstTmp.Count - 1
                        ' Skipping intJ = intK keeps a word out of its own list.
                        If intJ <> intK Then
                            strTmp4 = lstTmp(intK)
                            If lstTmp2.Contains(strTmp4) = False Then
                                lstTmp2.Add(strTmp4)
                            End If
                        End If
                    Next
                Next
            Next

            Return dicRet

        Catch ex As Exception
            clsLog_CW.WriteLog("clsNexData_Wn.GetThesauruWord", clsLog_CW.ERR_LEVEL.ERR, ex.ToString)

            Return dicRet
        Finally
            If DB IsNot Nothing Then
                DB.DBDisConnect()
            End If
        End Try

    End Function
    ''' <summary>
    ''' シソーラス格納
    ''' </summary>
    ''' <param name="strPath"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetThesauruList _
    (ByVal strPath As String) As List(Of Generic.List(Of String))

        ' Uses the same per-row collection as GetThesauruWord but returns one list per table row.
        ' A word that sits in several rows, or several words of the same group, therefore produce
        ' repeated lists.
        Dim lstRet As New List(Of Generic.List(Of String))
        Dim intI As Integer
        Dim intJ As Integer

        Dim DB As clsDB_MDB_CW = clsPatStory_DBCommon_CW.DBConnect(strPath, New AddInDBMng_BL_CW.WordWindow(modAddInDBMng_StartUpCW.m_hWndZ), True, False, True)
        If DB Is Nothing Then
            Return lstRet
        End If

        Try
            Dim strSb As New System.Text.StringBuilder
            strSb.Remove(0, strSb.Length)
            strSb.Append(" SELECT TH_GROUP ,TH_WORD")
            strSb.Append(" FROM T_THESAURUS")
            strSb.Append(" ORDER BY TH_GROUP")
            Dim dtTable = DB.GetDataTable(strSb.ToString)

            For intI = 0 To dtTable.Rows.Count - 1

                Dim strTmp1 As String = dtTable.Rows(intI)("TH_WORD")
                Dim lstDR As DataRow() = dtTable.AsEnumerable.Where(Function(r) "" & strTmp1 = r("TH_WORD")).ToArray

                Dim lstTmp As New List(Of String)
                For Each drTmp As DataRow In lstDR '行リスト
                    Dim strTmp2 As String = drTmp("TH_GROUP")
                    Dim lstDRL2 As DataRow() = dtTable.AsEnumerable.Where(Function(r) "" & strTmp2 = r("TH_GROUP")).ToArray

                    For intJ = 0 To lstDRL2.Count - 1
                        Dim strWord As String = lstDRL2(intJ)("TH_WORD")

                        If lstTmp.Contains(strWord) = False Then
                            lstTmp.Add(strWord)
                        End If
                    Next

                Next
                ' Lists are added in table row order, and the query sorts the rows by TH_GROUP.
                lstRet.Add(lstTmp)
            Next

            Return lstRet

        Catch ex As Exception
            ' On error the lists gathered so far are returned after logging, and Finally still
            ' closes the connection.
            clsLog_CW.WriteLog("clsNexData_Wn.GetThesauruList", clsLog_CW.ERR_LEVEL.ERR, ex.ToString)

            Return lstRet
        Finally
            If DB IsNot Nothing Then
                DB.DBDisConnect()
            End If
        End Try

    End Function

#End Region

End Class

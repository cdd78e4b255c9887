' Records warnings raised by data checks and defines the helper types they carry: highlight color
' runs, search areas, word-count lists and sign explanations. DataCheck.AddWarn builds each
' DataCheckWarn and appends it to the shared m_lstWarn list. A string payload first goes through a
' duplicate test and a highlight-exception word filter; SequentialWordColors or SearchTargetArea
' payloads skip both. CheckMixedType prunes IsTokkyo and IsPCT entries from that same list, so it
' only sees warnings added before it runs. TextWordList folds word-count lists together by word,
' and SignExplainInfo caches sign/name pairs that are rebuilt lazily after a separator changes.
Option Strict On

Imports System.Drawing

Imports System.Text.RegularExpressions
Imports Ionic.Zip

Partial Public Class clsPatStory_DocCommon_CW
    'データチェック
    Partial Public Class DataCheck


        '---------------------------
        ' 国内優先権に関する語句が存在する場合の該当アイテムが持つ状況
        '---------------------------
        Public Enum EXIST_DOMESTIC_PCT_WORD
            ''' <summary>
            ''' Mixed is numerically the bitwise Or of the two single-kind values (1 Or 2 = 3), and
            ''' None is 0.
            ''' </summary>
            None = 0            ' なし
            DomesticOnly = 1    ' 国内優先権関係の語句のみ
            PCTOnly = 2         ' 国際関係の語句のみ
            Mixed = 3           ' 両方とも存在する
        End Enum

        '---------------------------
        ' 特許・実用に関する語句が存在する場合の該当アイテムが持つ状況
        '---------------------------
        Public Enum EXIST_TOKKYO_JITSUYO_WORD
            ''' <summary>
            ''' Mixed equals TokkyoOnly Or JitsuyoOnly (1 Or 2 = 3), so the numbers line up with the
            ''' domestic/PCT enum above.
            ''' </summary>
            None = 0            ' 存在しない
            TokkyoOnly = 1      ' 特許関連語句のみ
            JitsuyoOnly = 2     ' 実用関連語句のみ
            Mixed = 3           ' 両方とも存在する
        End Enum

        '---------------------------
        ' メンバー変数
        '---------------------------

        '---------------------------
        ' 警告を追加する
        '---------------------------
        '   strDocID：文献ID
        '   strItemID：アイテムID
        '   strItemName：アイテム名
        '   cht：チェックタイプ
        '   wot：語句が存在する場合の状況
        '   mdt：対象媒体
        '   strMsg：メッセージ
        '   objPara：追加パラメータ（String、SequentialWordColors、SearchTargetArea）
        '---------------------------
        Public Sub AddWarn(ByVal strDocID As String, ByVal strItemID As String, ByVal strItemName As String,
                           ByVal cht As DataCheckWarn.CHECK_TYPE, ByVal mdt As DataCheckWarn.MEDIUM_TYPE, ByVal wot As DataCheckWarn.WARN_TYPE,
                           ByVal strMsg As String, Optional ByVal objPara As Object = Nothing,
                           Optional ByVal astrExceptHilightWords() As String = Nothing, Optional ByVal blnIsTokkyo_PCT As Boolean = False)
            ' wrn stays Nothing when objPara is of any other type (not Nothing, not String and
            ' neither payload class), so such a call adds no warning.
            Dim wrn As DataCheckWarn = Nothing

            ' Structured payloads are stored as given, with no duplicate test, and
            ' astrExceptHilightWords is ignored (Nothing is passed instead).
            If TypeOf objPara Is SequentialWordColors OrElse TypeOf objPara Is SearchTargetArea Then
                '---------------------------
                ' SequentialWordColors、SearchTargetArea
                '---------------------------
                wrn = New DataCheckWarn(strDocID, strItemID, strItemName, cht, mdt, wot, strMsg, objPara, Nothing, blnIsTokkyo_PCT)

            ElseIf (objPara Is Nothing OrElse TypeOf objPara Is String) Then
                '-----------------------------------------
                ' objParaが文字列の場合，同じ警告が既に存在すれば追加しない
                '-----------------------------------------
                Dim q2 = New With {.strPara = ""}
                ' A Nothing payload is treated as the empty string, so both the duplicate
                ' comparison and the stored Para use "" rather than Nothing.
                If objPara IsNot Nothing Then
                    q2.strPara = DirectCast(objPara, String)
                End If


                ' An existing warning counts as a duplicate only when DocID, ItemID, CheckType,
                ' WarnType and the string Para all match. Because of the NoData test, only NoData
                ' warnings can ever be found, so identical warnings of any other type are added
                ' again.
                Dim fndWrnIdx As Integer = m_lstWarn.FindIndex(Function(x As DataCheckWarn) As Boolean
                                                                   If x.DocID <> strDocID Then Return False
                                                                   If x.ItemID <> strItemID Then Return False
                                                                   If x.CheckType <> cht Then Return False
                                                                   If x.WarnType <> wot Then Return False
                                                                   If x.WarnType <> DataCheckWarn.WARN_TYPE.NoData Then Return False
                                                                   If Not TypeOf x.Para Is String Then Return False
                                                                   If DirectCast(x.Para, String) <> q2.strPara Then Return False

                                                                   Return True
                                                               End Function)
                ' A duplicate leaves wrn as Nothing, so the final step skips the add.
                If fndWrnIdx >= 0 Then
                    wrn = Nothing
                Else
                    Dim astrHilight() As String = Nothing
                    ' Exception words are only computed for a non-empty Para with a word array
                    ' given; otherwise the warning gets Nothing for its highlight list.
                    If q2.strPara <> "" AndAlso astrExceptHilightWords IsNot Nothing Then
                        Dim q3 = New With {.strExceptWord = ""}

                        Dim lstExceptHilight As New List(Of String)
                        Dim lstTotal As List(Of String)
                        ' Line feeds are turned into tabs so one Split breaks Para on both
                        ' separators, e.g. "A" & Lf & "B" & Tab & "C" gives the entries A, B and
                        ' C.
                        Dim strCheckText As String = Replace(q2.strPara, ControlChars.Lf, ControlChars.Tab)
                        lstTotal = Split(strCheckText, ControlChars.Tab).ToList()
                        ' A word is kept only if it is new to the result, is not itself one of the
                        ' entries, and contains some entry as a substring. Example: with entries
                        ' {"電池"} and words {"電池", "二次電池", "モータ"}, only "二次電池" is kept. An empty
                        ' entry (Para ending in a tab) escapes to an empty pattern that matches
                        ' any word.
                        For Each strExceptWord In astrExceptHilightWords
                            q3.strExceptWord = strExceptWord
                            If lstExceptHilight.Contains(q3.strExceptWord) Then Continue For
                            If lstTotal.Contains(q3.strExceptWord) Then Continue For
                            ' Regex.Escape makes each entry a literal pattern, and the "" & prefix
                            ' turns a Nothing word into "" so IsMatch gets a non-null input.
                            If Not lstTotal.Exists(Function(x As String) Regex.IsMatch("" & q3.strExceptWord, Regex.Escape(x))) Then Continue For

                            lstExceptHilight.Add(q3.strExceptWord)
                        Next

                        ' An empty result stays Nothing rather than becoming a zero-length array.
                        If lstExceptHilight.Count > 0 Then
                            astrHilight = lstExceptHilight.ToArray()
                        End If
                    End If

                    ' The normalized string, never Nothing, is what the new warning stores as
                    ' Para.
                    wrn = New DataCheckWarn(strDocID, strItemID, strItemName, cht,
                                            mdt, wot, strMsg,
                                            q2.strPara, astrHilight, blnIsTokkyo_PCT)
                End If
            End If

            If wrn IsNot Nothing Then
                m_lstWarn.Add(wrn)
            End If
        End Sub

        '---------------------------
        ' 同じアイテムにおいて特許関連・実用関連用語が混在しているかをチェックする
        '   混在している場合は警告アイテムを削除する
        '---------------------------
        Public Sub CheckMixedType()
            ' Collects IsTokkyo warnings from the whole list, not per document or item. If every
            ' one has the same IsTokkyo_PCT value as the first (the Xor is False for all), all of
            ' them are removed; if the flags differ, all are kept. Example: flags True, True are
            ' removed, while True, False are both kept.
            Dim lstTokkyo = m_lstWarn.FindAll(Function(x As DataCheckWarn) x.WarnType = DataCheckWarn.WARN_TYPE.IsTokkyo)
            If lstTokkyo.Count > 0 Then
                Dim q = New With {.blnTargetTokkyoPCT = lstTokkyo(0).IsTokkyo_PCT}
                If lstTokkyo.Where(Function(c As DataCheckWarn) c.IsTokkyo_PCT Xor q.blnTargetTokkyoPCT).Count() = 0 Then
                    For Each wrn In lstTokkyo
                        m_lstWarn.Remove(wrn)
                    Next
                End If
            End If

            ' The same rule is applied separately to IsPCT warnings, so the outcome for one type
            ' does not affect the other.
            Dim lstPCT = m_lstWarn.FindAll(Function(x As DataCheckWarn) x.WarnType = DataCheckWarn.WARN_TYPE.IsPCT)
            If lstPCT.Count > 0 Then
                Dim q = New With {.blnTargetTokkyoPCT = lstPCT(0).IsTokkyo_PCT}
                If lstPCT.Where(Function(c As DataCheckWarn) c.IsTokkyo_PCT Xor q.blnTargetTokkyoPCT).Count() = 0 Then
                    For Each wrn In lstPCT
                        m_lstWarn.Remove(wrn)
                    Next
                End If
            End If
        End Sub

    End Class

    '---------------------------
    ' 警告データクラス
    '---------------------------
    Public Class DataCheckWarn
        '---------------------------
        ' メンバー変数
        '---------------------------
        Private m_strDocID As String                    'ドキュメントID
        Private m_strItemID As String                'アイテムID
        Private m_strItemName As String                    '項目名
        Private m_cht As DataCheckWarn.CHECK_TYPE        '警告対象
        Private m_wot As DataCheckWarn.WARN_TYPE        '警告種別
        Private m_mdt As DataCheckWarn.MEDIUM_TYPE      '警告媒体
        Private m_strMsg As String                  'メッセージ
        Private m_objPara As Object                 '追加パラメータ
        ''' <summary>
        ''' Holds the exception words AddWarn derived for string payloads; it is Nothing for
        ''' structured payloads and when no word qualified.
        ''' </summary>
        Private m_astrExceptHilightWords() As String = Nothing
        Private m_blnEnabled As Boolean = True              '実行対象とするかどうか（特にその他カスタムチェックで使う）
        ''' <summary>
        ''' The flag CheckMixedType compares among warnings of one WarnType to decide whether to
        ''' remove them.
        ''' </summary>
        Private m_blnIsTokkyo_PCT As Boolean = False


        '---------------------------
        ' コンストラクタ
        '---------------------------
        Public Sub New(ByVal strDocID As String, ByVal strItemID As String, ByVal strItemName As String, _
                       ByVal cht As DataCheckWarn.CHECK_TYPE, ByVal mdt As DataCheckWarn.MEDIUM_TYPE, ByVal wot As DataCheckWarn.WARN_TYPE, _
                       ByVal strMsg As String, ByVal objPara As Object, _
                       ByVal astrExceptHilightWords() As String, ByVal blnIsTokkyo_PCT As Boolean)  'TextEditorではSequentialWordColorsのほかstringも使用可能
            m_strDocID = strDocID
            m_strItemID = strItemID
            m_strItemName = strItemName
            m_cht = cht
            m_mdt = mdt
            m_wot = wot
            m_strMsg = strMsg
            m_objPara = objPara
            m_astrExceptHilightWords = astrExceptHilightWords

            m_blnIsTokkyo_PCT = blnIsTokkyo_PCT
        End Sub

        '---------------------------
        ' プロパティ（読み取り専用）
        '---------------------------
        Public ReadOnly Property DocID As String
            Get
                Return m_strDocID
            End Get
        End Property
        Public ReadOnly Property ItemID As String
            Get
                Return m_strItemID
            End Get
        End Property
        ''' <summary>
        ''' Recomputed from the document ID on every read rather than stored.
        ''' </summary>
        Public ReadOnly Property DocName As String
            Get
                Return clsPatStory_Common_CW_BL.GetSimpleDocName(m_strDocID)
            End Get
        End Property
        ''' <summary>
        ''' ItemName is the only settable descriptive field and also backs Key, so assigning it
        ''' changes the warning's key.
        ''' </summary>
        Public Property ItemName As String
            Get
                Return m_strItemName
            End Get
            Set(value As String)
                m_strItemName = value
            End Set
        End Property
        Public ReadOnly Property CheckType As DataCheckWarn.CHECK_TYPE
            Get
                Return m_cht
            End Get
        End Property
        Public ReadOnly Property MediumType As DataCheckWarn.MEDIUM_TYPE
            Get
                Return m_mdt
            End Get
        End Property
        Public ReadOnly Property WarnType As DataCheckWarn.WARN_TYPE
            Get
                Return m_wot
            End Get
        End Property
        Public ReadOnly Property Message As String
            Get
                Return m_strMsg
            End Get
        End Property
        Public ReadOnly Property Para As Object
            Get
                Return m_objPara
            End Get
        End Property
        Public ReadOnly Property ExceptHilightWords As String()
            Get
                Return m_astrExceptHilightWords
            End Get
        End Property
        Public Property Enabled As Boolean
            Get
                Return m_blnEnabled
            End Get
            Set(value As Boolean)
                m_blnEnabled = value
            End Set
        End Property
        Public ReadOnly Property IsTokkyo_PCT As Boolean
            Get
                Return m_blnIsTokkyo_PCT
            End Get
        End Property
        ''' <summary>
        ''' 同じ警告を一つにまとめるキー（項目名）
        ''' </summary>
        Public ReadOnly Property Key As String
            Get
                ' Same value as ItemName, so warnings with equal item names share a key whatever
                ' their DocID or ItemID.
                Return m_strItemName
            End Get
        End Property
        ''' <summary>
        ''' 特許・実用（国内・PCT）関連語句の警告か
        ''' </summary>
        Public ReadOnly Property Warn As Boolean
            Get
                ' True for exactly the two warning types that CheckMixedType may remove.
                Return m_wot = WARN_TYPE.IsTokkyo OrElse m_wot = WARN_TYPE.IsPCT
            End Get
        End Property
        ''' <summary>
        ''' 警告の出たチェックファイル
        ''' </summary>
        Public Property FileName As String = ""

        '---------------------------
        ' 警告（チェック）タイプ
        '---------------------------
        Public Enum CHECK_TYPE
            Format
            Others
            NGWORD          '禁則語
            REDUNDANCY      '重複
            STORY           '必須項目
            Usage           '用法
            NoData          'データなし
        End Enum

        '---------------------------
        ' 対象媒体
        '---------------------------
        Public Enum MEDIUM_TYPE
            Doc     'Wordのみ
            Html    'HTMLのみ
            Both    '両方
            NECESSARY               '必須
            VCHECK_WARN_MEDIUM5     '項目
            Warn                    '警告
        End Enum

        '---------------------------
        ' 警告種別
        '---------------------------
        '   NoData      : 語句が存在する場合
        '   IsTokkyo    : 特許関連・実用関連語句が存在する場合
        '   Others      : その他の場合
        '---------------------------
        Public Enum WARN_TYPE
            ''' <summary>
            ''' NoData is the only type AddWarn checks for duplicates before adding.
            ''' </summary>
            NoData
            NotSupported
            IsTokkyo
            IsPCT
            Others
            [Error]                 'エラー
            SILENT                  '通知のみ
            Mixed                   '特許・実用の混在
            NotWrite                '未記載
            VCHECK_WARN_REQUIRED    '必須項目の未記載
            Warning                 '警告
        End Enum

    End Class

    '---------------------------
    ' 文字（色付け）変換情報
    '---------------------------
    '   文字列、背景色、範囲テキスト
    '---------------------------
    Public Class HilightWordColorInfo
        Private m_strWord As String
        Private m_clr As Color
        Private m_strRangeText As String

        'コンストラクタ
        Public Sub New(ByVal strWord As String, ByVal clr As Color, Optional ByVal strRangeText As String = "")
            m_strWord = strWord
            m_clr = clr
            ' The range text defaults to ""; SequentialWordColors.AppendText never passes one.
            m_strRangeText = strRangeText
        End Sub
        'プロパティ（読み取り専用）
        Public ReadOnly Property Word As Object
            Get
                ' Typed Object although it always returns the string given to the constructor, so
                ' callers must cast it to use string members.
                Return m_strWord
            End Get
        End Property
        Public ReadOnly Property BackColor As Color
            Get
                Return m_clr
            End Get
        End Property
        Public ReadOnly Property RangeText As String
            Get
                Return m_strRangeText
            End Get
        End Property


    End Class

    '---------------------------
    ' 連続文字列色付け情報
    '---------------------------
    Public Class SequentialWordColors
        Private m_htc As clsPatStory_Common_CW_BL.HilightTextColor
        Private m_lstWordColor As New List(Of HilightWordColorInfo)
        Private m_strText As String = ""
        Private m_clrBaseBack As Color

        'コンストラクタ
        Public Sub New(ByVal clrBaseBack As Color)
            m_strText = ""


            m_clrBaseBack = clrBaseBack
            ' The color source is seeded with only the base background color; the colors it hands
            ' out for appended text come from GetTextColor.
            m_htc = New clsPatStory_Common_CW_BL.HilightTextColor(New Color() {m_clrBaseBack})
        End Sub
        'プロパティ（読み取り専用）
        Public ReadOnly Property Text As String
            Get
                Return m_strText
            End Get
        End Property
        Public ReadOnly Property WordPartColorList As List(Of HilightWordColorInfo)
            Get
                Return m_lstWordColor
            End Get
        End Property
        Public ReadOnly Property BaseBackColor As Color
            Get
                Return m_clrBaseBack
            End Get
        End Property

        'メソッド
        Public Sub AppendText(ByVal strText As String, ByVal blnSetColor As Boolean)
            ' Empty pieces are ignored, so no zero-length entry ever enters the color list.
            If strText = "" Then Return

            '================================================================
            'ここで、文字列を追加し、文字列のタイプに応じて、文字色を設定する。(文字色を取得するとともに内部リストに情報を格納する)
            '================================================================

            m_strText = m_strText & strText

            Dim clrBack As Color
            ' Colored pieces take the background GetTextColor returns for that piece; plain pieces
            ' reuse the base color. Example: AppendText("AB", False) then AppendText("CD", True)
            ' gives Text "ABCD" and entries ("AB", base) and ("CD", color for "CD").
            If blnSetColor Then
                clrBack = (m_htc.GetTextColor(strText)).BackColor
            Else
                clrBack = m_clrBaseBack
            End If
            ' Entries are stored in append order, so summing the preceding entries' word lengths
            ' gives each piece's start offset within Text.
            m_lstWordColor.Add(New HilightWordColorInfo(strText, clrBack))

        End Sub
    End Class

    '---------------------------
    ' 検索対象領域・ハイライト文字情報
    '---------------------------
    Public Class SearchTargetArea
        Private m_strTargetAreaText As String
        Private m_strHilightWord As String

        'コンストラクタ
        Public Sub New(ByVal strTargetAreaText As String, ByVal strHilightWord As String)
            ' Stores both strings as given, with no check that the highlight word occurs in the
            ' area text.
            m_strTargetAreaText = strTargetAreaText
            m_strHilightWord = strHilightWord
        End Sub
        Public ReadOnly Property TargetAreaText() As String
            Get
                Return m_strTargetAreaText
            End Get
        End Property
        Public ReadOnly Property HilightWord() As String
            Get
                Return m_strHilightWord
            End Get
        End Property

    End Class

    '---------------------------
    ' 文字単語リスト（英語・数単位・化学式記号）
    '---------------------------
    Public Class TextWordList
        ''' <summary>
        ''' Any of the three lists may be Nothing; the parameterless constructor leaves all three
        ''' Nothing until Merge fills them.
        ''' </summary>
        Private m_lstWord As List(Of clsPatStory_Common_CW_BL.WordCountInfo) = Nothing '英語のみリスト
        Private m_lstNumUnit As List(Of clsPatStory_Common_CW_BL.WordCountInfo) = Nothing '数の単位のみリスト
        Private m_lstChemSign As List(Of clsPatStory_Common_CW_BL.WordCountInfo) = Nothing '化学式の符号のみリスト
        Public Sub New(ByVal lstWord As List(Of clsPatStory_Common_CW_BL.WordCountInfo), ByVal lstNumUnit As List(Of clsPatStory_Common_CW_BL.WordCountInfo), ByVal lstChemSign As List(Of clsPatStory_Common_CW_BL.WordCountInfo))
            m_lstWord = lstWord
            m_lstNumUnit = lstNumUnit
            m_lstChemSign = lstChemSign
        End Sub

        'コンストラクタ
        Public Sub New()
        End Sub
        'プロパティ（読み取り専用）
        Public ReadOnly Property WordList As List(Of String)
            Get
                ' A Nothing list gives Nothing, not an empty list, so callers must check for
                ' Nothing; Distinct drops repeated words.
                If m_lstWord Is Nothing Then Return Nothing

                Return (From c In m_lstWord Select c.Word).Distinct().ToList()
            End Get
        End Property
        Public ReadOnly Property NumUnitList As List(Of String)
            Get
                If m_lstNumUnit Is Nothing Then Return Nothing

                Return (From c In m_lstNumUnit Select c.Word).Distinct().ToList()
            End Get
        End Property
        Public ReadOnly Property ChemSignList As List(Of String)
            Get
                If m_lstChemSign Is Nothing Then Return Nothing

                Return (From c In m_lstChemSign Select c.Word).Distinct().ToList()
            End Get
        End Property
        Public ReadOnly Property WordCountList As List(Of clsPatStory_Common_CW_BL.WordCountInfo)
            Get
                ' Returns the internal list itself, so a caller's changes to it change this
                ' object.
                Return m_lstWord
            End Get
        End Property
        Public ReadOnly Property NumUnitCountList As List(Of clsPatStory_Common_CW_BL.WordCountInfo)
            Get
                Return m_lstNumUnit
            End Get
        End Property
        Public ReadOnly Property ChemSignCountList As List(Of clsPatStory_Common_CW_BL.WordCountInfo)
            Get
                Return m_lstChemSign
            End Get
        End Property

        'メソッド
        '   自身のコピーを取得する
        Public Function Copy() As clsPatStory_DocCommon_CW.TextWordList
            ' Built by merging into an empty instance, so source entries that share a word
            ' collapse into one entry whose Count is their sum.
            Dim twl = New clsPatStory_DocCommon_CW.TextWordList()
            twl.Merge(Me)
            Return twl
        End Function
        '   外部データをマージする
        Public Sub Merge(ByVal twl As clsPatStory_DocCommon_CW.TextWordList)
            ' Each category is merged independently, so a Nothing source list leaves that category
            ' of this object untouched.
            MergeList(m_lstWord, twl.WordCountList)
            MergeList(m_lstChemSign, twl.ChemSignCountList)
            MergeList(m_lstNumUnit, twl.NumUnitCountList)
        End Sub
        ''' <summary>
        ''' lstDest is ByRef so that a Nothing field passed in is replaced by the new list and the
        ''' field itself is updated.
        ''' </summary>
        Private Sub MergeList(ByRef lstDest As List(Of clsPatStory_Common_CW_BL.WordCountInfo), ByVal lstSrc As List(Of clsPatStory_Common_CW_BL.WordCountInfo))
            If lstSrc Is Nothing Then Return

            If lstDest Is Nothing Then
                lstDest = New List(Of clsPatStory_Common_CW_BL.WordCountInfo)
            End If

            Dim q = New With {.strTargetWord = ""}

            For Each wcStory In lstSrc
                q.strTargetWord = wcStory.Word
                Dim intCount As Integer = wcStory.Count

                Dim lstOrgText As List(Of String) = wcStory.OriginalTextList
                ' Matching is exact on Word with a linear search for each source entry, so merge
                ' time grows with the product of the two list sizes.
                Dim idxDst As Integer = lstDest.FindIndex(Function(x As clsPatStory_Common_CW_BL.WordCountInfo) As Boolean
                                                              Return x.Word = q.strTargetWord
                                                          End Function)
                If idxDst < 0 Then
                    ' Unmatched words are added with the source count and the source
                    ' OriginalTextList, and "" for the constructor's fourth argument.
                    lstDest.Add(New clsPatStory_Common_CW_BL.WordCountInfo(q.strTargetWord, intCount, lstOrgText, ""))
                Else
                    Dim wc = lstDest(idxDst)
                    With wc
                        ' Counts add, and original texts are appended only when absent. Example:
                        ' destination "mm" with count 2 and texts {"mm"} merged with source "mm"
                        ' with count 3 and texts {"mm", "ｍｍ"} ends with count 5 and texts {"mm",
                        ' "ｍｍ"}.
                        .Count += intCount

                        Dim lstOrgText2 As List(Of String) = wc.OriginalTextList
                        For Each strWord In lstOrgText
                            If lstOrgText2.Contains(strWord) Then Continue For
                            lstOrgText2.Add(strWord)
                        Next
                    End With
                End If
            Next
        End Sub

    End Class


    '------------------------------------------
    ' 符号説明情報
    '------------------------------------------
    Partial Public Class SignExplainInfo

        Private m_strOrgText As String = ""  'The string to be examined. This property is set when SetInit method is called.
        Private m_strSignExpText As String = ""

        Private m_strEachSignsSeparator As String = ""
        Private m_strSignNameSeparator As String = ""
        Private m_lstSeparator As New List(Of String)
        Private m_lstSignName_Org As New List(Of KeyValuePair(Of String, String))
        Private m_lstSignName_Separate As New List(Of KeyValuePair(Of String, String))

        ''' <summary>
        ''' False means the cached pair lists do not reflect the current separators; both separator
        ''' setters clear it, and GetSignNameList rebuilds when it is False.
        ''' </summary>
        Private m_blnReady As Boolean = False

        ''' <summary>
        ''' Constructor
        ''' </summary>
        ''' <param name="strText">符号説明が含まれている関連語テキスト</param>
        ''' <param name="blnConvertToWideChar">符号説明を全角に統一するかどうか</param>
        Public Sub New(ByVal strText As String, Optional ByVal blnConvertToWideChar As Boolean = True)
            ' All parsing state is set up by SetInit, including whether text is unified to
            ' full-width characters.
            SetInit(strText, blnConvertToWideChar)
        End Sub

        ''' <summary>
        ''' 各符号説明間の区切り文字を設定する
        ''' </summary>
        Public Property EachSignsSeparator As String
            Get
                Return m_strEachSignsSeparator
            End Get
            Set(ByVal value As String)
                ' Only an actual change clears the ready flag, so assigning the same separator
                ' again keeps the cached lists.
                If m_strEachSignsSeparator <> value Then m_blnReady = False
                m_strEachSignsSeparator = value
            End Set
        End Property


        ''' <summary>
        ''' 符号とその説明の間の区切り文字を設定する
        ''' </summary>
        Public Property SignNameSeparator As String
            Get
                Return m_strSignNameSeparator
            End Get
            Set(ByVal value As String)
                ' Works like EachSignsSeparator: a changed value forces a rebuild on the next
                ' GetSignNameList call.
                If m_strSignNameSeparator <> value Then m_blnReady = False
                m_strSignNameSeparator = value
            End Set
        End Property


        ''' <summary>
        ''' 分割用区切り文字リストを取得する
        ''' </summary>
        Public ReadOnly Property SeparatorList As List(Of String)
            Get
                Return m_lstSeparator
            End Get
        End Property


        ''' <summary>
        ''' 符号説明を取得する
        ''' </summary>
        Public ReadOnly Property OriginalText As String
            Get
                Return m_strOrgText
            End Get
        End Property


        ''' <summary>
        ''' 符号説明（フォーマット後）を取得する
        ''' </summary>
        Public ReadOnly Property SignExpText As String
            Get
                Return m_strSignExpText
            End Get
        End Property


        ''' <summary>
        ''' 記号一覧と意味一覧を取得する（図の説明追加リクエスト専用）
        ''' </summary>
        ''' <param name="blnReqOriginal"> True: each order name list will be respected. / False: each order name list will be separated by EachSignsSeparator </param>
        Public Function GetSignNameList(Optional ByVal blnReqOriginal As Boolean = False) As List(Of KeyValuePair(Of String, String))
            ' Rebuilds lazily, only after construction or a separator change, so repeated calls
            ' reuse the cached lists.
            If m_blnReady = False Then SetSignNameList()

            If blnReqOriginal Then
                ' Returns the cached internal lists directly, so changes made by the caller
                ' persist until the next rebuild.
                Return m_lstSignName_Org
            Else
                Return m_lstSignName_Separate
            End If
        End Function
        Public Function GetSignNameList(ByVal strEachSignsSeparator As String,
                                        ByVal strSignNameSeparator As String,
                                        blnReqOriginal As Boolean
                                        ) As List(Of KeyValuePair(Of String, String))
            ' The values go through the property setters, so the cache is invalidated only when a
            ' separator really differs from the current one.
            Me.EachSignsSeparator = strEachSignsSeparator
            Me.SignNameSeparator = strSignNameSeparator

            Return GetSignNameList(blnReqOriginal)
        End Function

    End Class

End Class

' Checks the dependency structure of numbered claims written in Chinese, and provides helpers for
' restoring Word highlight and underline formatting and for sorting word-list grid rows.
' ClaimCheck does all its work in its constructor. It builds one ClaimDependInfo per numbered
' claim, and each of these parses its own citations, period marks and category from the claim
' text. ClaimCheck then collects claim words, samples prefixed words, pushes them up to cited
' claims and adds the cross-claim errors. Errors gather in ClaimDependErr lists that ExistErr
' filters per claim, while GetParentList and GetChildList read the parsed dependency lists;
' dgvWordsComparer orders DataGridView rows by word, reversed word, length or count.
Imports Microsoft.Office.Interop.Word
Imports Word = Microsoft.Office.Interop.Word

Public Class clsPatStory2BL_CW

    ''' <summary>
    ''' Sort keys for dgvWordsComparer. Word and Reverse order by the word text alone. Length puts
    ''' longer words first and Count orders by the count column ascending, and both fall back to
    ''' word order on ties.
    ''' </summary>
    Public Enum SORT_TYPE
        Word
        Reverse
        Length
        Count
    End Enum

#Region "静的関数群"
    '========================================================================================
    ' 機能      : 請求項の番号を抽出する
    '           : 
    ' 返り値    : 請求項の番号（数値）
    '           : 
    ' 機能説明  : 
    '           : 
    ' 備考      : 
    '========================================================================================
    Public Shared Function GetClaimNo(ByVal strClaimNo As String) As Integer
        ' Takes only the digits at the very end of the text. So "请求项12" gives 12, "12a" gives 0,
        ' and text with no trailing digits gives 0. A digit run too long for Integer also makes
        ' TryParse fail and yields 0. Prefixing with "" turns a Nothing argument into an empty
        ' string, so Regex.Match never receives Nothing.
        Dim intNo As Integer = 0
        Dim strNo As String = System.Text.RegularExpressions.Regex.Match("" & strClaimNo, "\d+$").Value
        If Integer.TryParse(strNo, intNo) Then
            Return intNo
        Else
            Return 0
        End If
    End Function
    '========================================================================================
    ' 機能      : ハイライトを消す
    '           : 
    ' 返り値    : なし
    '           : 
    ' 機能説明  : 
    '           : 
    ' 備考      : 
    '========================================================================================
    Public Shared Sub subDelHighlight(ByVal dicOldHighlight As Dictionary(Of Microsoft.Office.Interop.Word.Range, WdColorIndex))
        ' Restores every recorded range to its saved highlight colour and resets its shading
        ' background to automatic. It then empties the dictionary so the same ranges are not
        ' restored twice. A stored value of 9999999 is written back as wdAuto rather than used as
        ' a colour index. A COMException from Word ends the loop silently, and then the dictionary
        ' is not cleared.
        Try
            For Each Key As Microsoft.Office.Interop.Word.Range In dicOldHighlight.Keys

                If dicOldHighlight(Key) = 9999999 Then
                    Key.HighlightColorIndex = WdColorIndex.wdAuto
                Else
                    Key.HighlightColorIndex = dicOldHighlight(Key)
                End If
                Key.Shading.BackgroundPatternColor = WdColor.wdColorAutomatic

            Next

            dicOldHighlight.Clear()
        Catch ex As System.Runtime.InteropServices.COMException
        End Try
    End Sub
    '========================================================================================
    ' 機能      : ハイライトを消す
    '           : 
    ' 返り値    : なし
    '           : 
    ' 機能説明  : 
    '           : 
    ' 備考      : 
    '========================================================================================
    Public Shared Sub subDelHighlight(ByVal dicOldHighlight As Dictionary(Of Microsoft.Office.Interop.Word.Range, WdColorIndex), ByVal strWord As String)
        ' Does the same restore as the other overload, but filtered. An empty strWord restores
        ' every entry; otherwise only ranges whose current text equals strWord exactly are
        ' restored. Matched ranges are gathered in lstDel and removed after the loop, because
        ' removing keys from a Dictionary while enumerating its Keys throws
        ' InvalidOperationException. COM errors are not caught in this overload.
        Dim lstDel As New List(Of Microsoft.Office.Interop.Word.Range)

        For Each rng As Microsoft.Office.Interop.Word.Range In dicOldHighlight.Keys

            If strWord = "" OrElse rng.Text = strWord Then
                If dicOldHighlight(rng) = 9999999 Then
                    rng.HighlightColorIndex = WdColorIndex.wdAuto
                Else
                    rng.HighlightColorIndex = dicOldHighlight(rng)
                End If

                lstDel.Add(rng)
                rng.Shading.BackgroundPatternColor = WdColor.wdColorAutomatic
            End If
        Next

        For Each rng As Microsoft.Office.Interop.Word.Range In lstDel
            dicOldHighlight.Remove(rng)
        Next
    End Sub
    '========================================================================================
    ' 機能      : 下線を消す
    '           : 
    ' 返り値    : なし
    '           : 
    ' 機能説明  : 
    '           : 
    ' 備考      : 
    '========================================================================================
    Public Shared Sub subDelUnderline(ByVal dicOldUnderline As Dictionary(Of Microsoft.Office.Interop.Word.Range, WdUnderline), ByVal strWord As String)
        ' Undoes recorded underlines with the same filtering as subDelHighlight: an empty strWord
        ' means all entries, otherwise an exact text match is required. The saved style is put
        ' back, with 9999999 written as wdUnderlineNone. The underline colour is then set to the
        ' range's font colour. Matched keys are removed only after the enumeration ends, for the
        ' same dictionary reason as above.
        Dim lstDel As New List(Of Microsoft.Office.Interop.Word.Range)

        For Each rng As Microsoft.Office.Interop.Word.Range In dicOldUnderline.Keys

            If strWord = "" OrElse rng.Text = strWord Then

                If dicOldUnderline(rng) = 9999999 Then
                    rng.Underline = WdUnderline.wdUnderlineNone
                Else
                    rng.Underline = dicOldUnderline(rng)
                End If

                rng.Font.UnderlineColor = rng.Font.Color

                lstDel.Add(rng)

            End If
        Next


        For Each rng As Microsoft.Office.Interop.Word.Range In lstDel
            dicOldUnderline.Remove(rng)
        Next
    End Sub
    ' ********************************************************************************
    ' 機能  : WordのcolorIDからColorオブジェクトを取得する
    ' 引数  : wdColor : WdColor
    ' 戻り値: Color
    ' 備考  :
    ' ********************************************************************************
    Public Shared Function GetColorValue(wdColor As WdColor) As System.Drawing.Color
        ' Converts a Word colour number into a System.Drawing.Color. It splits the number into its
        ' three bytes and rebuilds them with the lowest byte as the leading HTML pair. Example:
        ' 255 gives red1=255, red2=0 and bule=0, so red = 255*65536 = 16711680, formatted
        ' "#ff0000"; 65280 gives red2=255 and "#00ff00". Int is needed because / on these values
        ' produces a Double in VB, and the fraction must be dropped before Mod.
        Dim red1 As Integer
        Dim red2 As Integer
        Dim bule As Integer

        red1 = CType(wdColor Mod 256, Integer)
        red2 = CType(Int(wdColor / 256) Mod 256, Integer)
        bule = CType(Int(wdColor / 256 / 256), Integer)
        red1 = red1 * 256 * 256
        red2 = red2 * 256
        bule = bule
        Dim red As Integer = bule + red2 + red1
        ' x6 pads to six hex digits, so a rebuilt value of 255 becomes "#0000ff" rather than
        ' "#ff", which FromHtml would read differently.
        Dim htmlColor As String = "#" & red.ToString("x6")

        Return System.Drawing.ColorTranslator.FromHtml(htmlColor)

    End Function
    ''' <summary>
    ''' Finds every occurrence of each lstPair word inside rngSel and returns the earliest one, or
    ''' Nothing when no hit survives. Hits are appended to the caller's dicGetRng under their word,
    ''' and that dictionary is not cleared first. A hit is dropped if it intersects the range
    ''' returned for the "SIGN" item, or any hit of an lstEtcPair word that contains it. So with
    ''' lstPair {"A"} and lstEtcPair {"AB"}, an "A" inside "AB" is not collected. lstEtcPair words
    ''' that also appear in lstPair are never used as blockers.
    ''' </summary>
    Public Shared Function GetRngBatch(oWin As Microsoft.Office.Interop.Word.Window, rngSel As Word.Range, lstPair As List(Of String),
                                        lstEtcPair As List(Of String), dicGetRng As Dictionary(Of String, List(Of Word.Range))) As Word.Range
        Dim dicSameTypeRng As New Dictionary(Of String, List(Of Word.Range))
        Dim rngRet As Word.Range = Nothing
        ' The DocRange is only used here to fetch the range of the "SIGN" item, which is excluded
        ' from every word's hits.
        Dim docRng As New clsPatStoryCW_BL.DocRange(oWin, False)
        Dim rngSpecItemRange As Word.Range
        Dim rngSign As Word.Range = docRng.GetSpecItemRange("SIGN",
                                                          clsPatStoryCW_BL.ItemRangeInfo.RANGE_TYPE.All,
                                                          False,
                                                          Nothing)

        ' First pass: records every hit of the blocking words, keyed by word, so the second pass
        ' can test its hits for overlap against them.
        For Each strOpsite As String In lstEtcPair
            If Not lstPair.Exists(Function(x) x = strOpsite) Then
                rngSpecItemRange = rngSel.Duplicate
                With rngSpecItemRange.Find
                    .Text = strOpsite
                    .Wrap = WdFindWrap.wdFindStop
                    .Forward = True

                    ' Execute moves rngSpecItemRange onto each hit, and the next search continues
                    ' after it. The loop therefore ends itself once a hit starts at or beyond
                    ' rngSel.End. Duplicate stores a separate copy because the search range keeps
                    ' moving.
                    Do While .Execute
                        If rngSpecItemRange.Start >= rngSel.End Then
                            Exit Do
                        End If

                        Dim lstTmp As New List(Of Word.Range)
                        If dicSameTypeRng.ContainsKey(strOpsite) Then
                            lstTmp = dicSameTypeRng(strOpsite)
                        Else
                            dicSameTypeRng.Add(strOpsite, lstTmp)
                        End If
                        lstTmp.Add(rngSpecItemRange.Duplicate)
                    Loop
                End With
            End If
        Next

        For Each strWord As String In lstPair
            Dim rngFind As Word.Range = rngSel.Duplicate
            With rngFind.Find
                Dim lstRngRet As New List(Of Word.Range)
                ' Each word gets its own exclusion list: the SIGN range plus the hits of every
                ' blocking word that contains this word as a substring (InStr > 0).
                lstRngRet.Add(rngSign)
                For Each strKey As String In dicSameTypeRng.Keys
                    If InStr(strKey, strWord) > 0 Then
                        lstRngRet.AddRange(dicSameTypeRng(strKey))
                    End If
                Next
                .Text = strWord
                .Wrap = WdFindWrap.wdFindStop
                .Forward = True

                Do While .Execute
                    If rngFind.Start >= rngSel.End Then
                        Exit Do
                    End If
                    ' Only non-overlapping hits count. The earliest of them by Start is kept
                    ' across all words, so the returned range may belong to any word in lstPair.
                    If Not lstRngRet.Exists(Function(c) clsPatStoryCW_BL.IntersectRange(c, rngFind)) Then
                        Dim lstTmp As New List(Of Word.Range)
                        If dicGetRng.ContainsKey(strWord) Then
                            lstTmp = dicGetRng(strWord)
                        Else
                            dicGetRng.Add(strWord, lstTmp)
                        End If
                        lstTmp.Add(rngFind.Duplicate)

                        If rngRet Is Nothing Then
                            rngRet = rngFind.Duplicate
                        Else
                            If rngRet.Start > rngFind.Start Then
                                rngRet = rngFind.Duplicate
                            End If
                        End If
                    End If
                Loop
            End With
        Next

        Return rngRet

    End Function
#End Region

#Region "請求項の関係をチェックする"
    ''' <summary>
    ''' Runs the whole cross-claim analysis once, inside the constructor, and afterwards only
    ''' exposes its results; the same instance cannot re-run it. The error list holds both the
    ''' per-claim parse errors copied from each ClaimDependInfo and the cross-claim errors added
    ''' during the analysis.
    ''' </summary>
    Public Class ClaimCheck
        ''' <summary>
        ''' IDs passed through to GetClaimWords when the claim words are collected.
        ''' </summary>
        Private m_astrID() As String
        ''' <summary>
        ''' Matching parameters that ExistErr uses to decide whether a parent claim states a word.
        ''' </summary>
        Private m_pmp As clsPatStory_Common_CW_BL.PartialMatchPara
        Private m_lstClaimWords As List(Of clsPatStory_Common_CW_BL.ClaimWords)
        Private m_lstClaimDependInfo As New List(Of ClaimDependInfo)
        Private m_lstErr As New List(Of ClaimDependErr)
        ''' <summary>
        ''' Becomes True only after the tree walk at the end of GetClaimDependInfo finishes within
        ''' 8192 entries.
        ''' </summary>
        Private m_blnAllowShowClaimTree As Boolean = False
        ''' <summary>
        ''' Optional map passed on unchanged to GetClaimWords.
        ''' </summary>
        Private m_dicSuperLow As Dictionary(Of String, List(Of String)) = Nothing
        ''' <summary>
        ''' When True, the antecedent check compares the whole word. Otherwise it compares only the
        ''' first two characters, or everything up to an ordinal plus two characters.
        ''' </summary>
        Private m_blnAllAboveWord As Boolean = False

#Region "コンストラクタ"
        ''' <summary>
        ''' Stores the options before calling GetClaimDependInfo, because that method reads
        ''' m_astrID, m_dicSuperLow and m_blnAllAboveWord. Assigning them after the call would run
        ''' the analysis without them.
        ''' </summary>
        Public Sub New(ByVal spe As clsPatStory_DocCommon_CW.SpecificationData, ByVal clm As clsPatStory_DocCommon_CW.ClaimData, ByVal blnCheckMultiMulti As Boolean, ByVal pmp As clsPatStory_Common_CW_BL.PartialMatchPara, chkAllAboveWord As Boolean, ByVal astrID() As String, ByVal blnGetFlg As Boolean, ByVal oWin As Word.Window, ByVal rbn As rbnCW, Optional ByVal dicSuperLow As Dictionary(Of String, List(Of String)) = Nothing)
            Me.m_pmp = pmp
            Me.m_astrID = astrID
            Me.m_blnAllAboveWord = chkAllAboveWord
            Me.m_dicSuperLow = dicSuperLow
            GetClaimDependInfo(spe, clm, blnCheckMultiMulti, blnGetFlg, oWin, rbn)
        End Sub
#End Region

#Region "プロパティ"
        '========================================================================================
        ' プロパティ名      : ClaimDependInfoList
        ' 機能              : 
        ' Getの戻り値(型)   : List(Of ClaimDependInfo)
        ' 機能説明          : 
        ' 備考              : 
        '========================================================================================
        Public ReadOnly Property ClaimDependInfoList() As List(Of ClaimDependInfo)
            Get
                Return m_lstClaimDependInfo
            End Get
        End Property
        '========================================================================================
        ' プロパティ名      : ClaimWordsList
        ' 機能              : 
        ' Getの戻り値(型)   : List(Of clsPatStory_Common_CW_BL.ClaimWords)
        ' 機能説明          : 
        ' 備考              : 
        '========================================================================================
        Public ReadOnly Property ClaimWordsList() As List(Of clsPatStory_Common_CW_BL.ClaimWords)
            Get
                Return m_lstClaimWords
            End Get
        End Property
        '========================================================================================
        ' プロパティ名      : ErrorList
        ' 機能              : 
        ' Getの戻り値(型)   : List(Of ClaimDependErr)
        ' 機能説明          : 
        ' 備考              : 
        '========================================================================================
        Public ReadOnly Property ErrorList() As List(Of ClaimDependErr)
            Get
                Return m_lstErr
            End Get
        End Property
        '========================================================================================
        ' プロパティ名      : AllowShowClaimTree
        ' 機能              : 
        ' Getの戻り値(型)   : Boolean
        ' 機能説明          : 
        ' 備考              : 
        '========================================================================================
        Public ReadOnly Property AllowShowClaimTree() As Boolean
            Get
                Return m_blnAllowShowClaimTree
            End Get
        End Property
        '========================================================================================
        ' プロパティ名      : PartialMatchPara
        ' 機能              : 
        ' Getの戻り値(型)   : clsPatStory_Common_CW_BL.PartialMatchPara
        ' 機能説明          : 
        ' 備考              : 
        '========================================================================================
        Public ReadOnly Property PartialMatchPara() As clsPatStory_Common_CW_BL.PartialMatchPara
            Get
                Return m_pmp
            End Get
        End Property
#End Region

#Region "メソッド"
        '========================================================================================
        ' メソッド名    : ExistErr
        ' 機能          : エラーの有無
        ' 返り値        : エラーの有無（True/False）
        ' 機能説明      :
        ' 備考          :
        '========================================================================================
        Public Function ExistErr(ByVal intClaimNo As Integer,
                                 ByVal blnCheckNoAbovePrefix As Boolean,
                                 Optional ByVal lstParent As List(Of Integer) = Nothing) As Boolean
            ' Decides whether a claim counts as erroneous, given the parents it is being shown
            ' under. Errors of type NoData, IllegalDepend, UnUniqueExpression or NoPeriodChar
            ' always count. A NoAboveWord error counts when lstParent minus the claim itself is
            ' empty, or when none of those parents has a claim word that IsMatchWord matches to
            ' the error word. Example: claim 3 with NoAboveWord "X" and lstParent {1, 3} checks
            ' only claim 1, and is cleared for "X" if claim 1 states it. UnMatchCategory always
            ' counts; NoAbovePrefix counts only when blnCheckNoAbovePrefix is set.
            Dim lstParentCheck As New List(Of Integer)

            Dim lstClaimDependErr As List(Of ClaimDependErr) = Me.m_lstErr.FindAll(Function(x) x.ClaimNo = intClaimNo)

            If lstClaimDependErr.Exists(Function(x) x.ErrType = ClaimDependErr.CLAIM_DEPEND_ERR_TYPE.NoData OrElse
                                                    x.ErrType = ClaimDependErr.CLAIM_DEPEND_ERR_TYPE.IllegalDepend OrElse
                                                    x.ErrType = ClaimDependErr.CLAIM_DEPEND_ERR_TYPE.UnUniqueExpression OrElse
                                                    x.ErrType = ClaimDependErr.CLAIM_DEPEND_ERR_TYPE.NoPeriodChar) Then

                Return True
            End If

            If lstParent IsNot Nothing Then
                lstParentCheck.AddRange(lstParent)
            End If
            ' The claim itself is removed so that it can never supply its own missing antecedent.
            lstParentCheck.Remove(intClaimNo)

            If lstClaimDependErr.Exists(Function(x) x.ErrType = ClaimDependErr.CLAIM_DEPEND_ERR_TYPE.NoAboveWord AndAlso
                                                    lstParentCheck.Count = 0) Then
                Return True
            End If
            Dim lstErrWord As List(Of String) = (From c In lstClaimDependErr Where c.ErrType = ClaimDependErr.CLAIM_DEPEND_ERR_TYPE.NoAboveWord Select c.Word).ToList

            For Each strWord As String In lstErrWord
                Dim blnDenied As Boolean = True
                For inti As Integer = 0 To lstParentCheck.Count - 1
                    Dim intParent As Integer = lstParentCheck(inti)
                    If m_lstClaimDependInfo.Exists(Function(x) x.ClaimNo = intParent AndAlso
                                                  x.ClaimWordList.Exists(Function(x2) clsPatStory_Common_CW_BL.IsMatchWord(x2, strWord, Me.m_pmp))) Then
                        blnDenied = False
                        Exit For
                    End If
                Next
                If blnDenied Then
                    Return True
                End If
            Next

            Dim blnExist As Boolean = lstClaimDependErr.Exists(Function(x) x.ErrType = ClaimDependErr.CLAIM_DEPEND_ERR_TYPE.UnMatchCategory)
            If blnExist Then
                Return blnExist
            End If

            ' A NoAbovePrefix error with an empty ErrParentList counts for any parent set.
            ' Otherwise it counts only if one of its listed parents is among the given parents.
            If blnCheckNoAbovePrefix Then
                Return lstClaimDependErr.Exists(Function(x1) x1.ErrType = ClaimDependErr.CLAIM_DEPEND_ERR_TYPE.NoAbovePrefix AndAlso
                                                                             (x1.ErrParentList.Count = 0 OrElse
                                                                              x1.ErrParentList.Exists(Function(x2) lstParentCheck.Contains(x2))))
            End If


            Return False

        End Function
        '========================================================================================
        ' メソッド名    : GetParentList
        ' 機能          : 引用している請求項の番号を取得する
        ' 返り値        : 請求項の番号のリスト
        ' 機能説明      :
        ' 備考          :
        '========================================================================================
        Public Function GetParentList(ByVal intClaimNo As Integer,
                                      Optional blnRequireAllAncestry As Boolean = False) As List(Of Integer)
            ' Returns the cited claim numbers in ascending order, or an empty list when the claim
            ' number is unknown. By default only direct citations are returned;
            ' blnRequireAllAncestry also includes entries marked IsDirectOwner False.
            Dim cdi As ClaimDependInfo = m_lstClaimDependInfo.Find(Function(x) x.ClaimNo = intClaimNo)
            If cdi Is Nothing Then
                Return New List(Of Integer)
            End If
            Return (From c In cdi.ParentList Where blnRequireAllAncestry OrElse c.IsDirectOwner Select c.ClaimNo).OrderBy(Function(x) x).ToList
        End Function
        '========================================================================================
        ' メソッド名    : GetChildList
        ' 機能          : 引用を受けている請求項の番号を取得する
        ' 返り値        : 請求項の番号のリスト
        ' 機能説明      :
        ' 備考          :
        '========================================================================================
        Public Function GetChildList(ByVal intClaimNo As Integer) As List(Of Integer)
            ' Scans every claim for a direct citation of intClaimNo, so the cost grows with the
            ' number of claims. The result is de-duplicated and ascending.
            Dim lstRet As List(Of Integer) = (From c In m_lstClaimDependInfo Where c.ParentList.Exists(Function(x) x.ClaimNo = intClaimNo AndAlso
                                                                                                             x.IsDirectOwner) Select c.ClaimNo).Distinct.OrderBy(Function(x) x).ToList
            Return lstRet
        End Function
#End Region

#Region "請求項の依存性を解析する"
        ''' <summary>
        ''' Builds all claim data in a fixed order. The steps are: per-claim parsing, category and
        ''' claim-word collection, prefixed-word sampling and propagation, the antecedent-basis
        ''' check, the category and multiple-dependency checks, marking category heads, and finally
        ''' the tree-size check. Claim words must be attached before SampleAboveWord and
        ''' CheckAboveWord read them, and categories must be parsed before they are compared. Only
        ''' claims with numeric numbers are analysed, sorted by number.
        ''' </summary>
        Private Sub GetClaimDependInfo(ByVal spe As clsPatStory_DocCommon_CW.SpecificationData, ByVal clm As clsPatStory_DocCommon_CW.ClaimData, ByVal blnCheckMultiMulti As Boolean, ByVal blnGetFlg As Boolean, ByVal oWin As Word.Window, ByVal rbn As rbnCW)
            Dim lstRootClaimDependInfo As New List(Of ClaimDependInfo)
            Dim cdi As ClaimDependInfo
            Dim strCategory As String
            Dim blnSkip As Boolean
            Dim dicSameLevel As Dictionary(Of String, Dictionary(Of Integer, Boolean))
            Dim intSelfClaimNo As Integer
            Dim inti As Integer
            Dim lstPSI As List(Of clsPatStory_DocCommon_CW.PSItemData)
            Dim lstUseCategory As List(Of String)
            Dim lstTmp As List(Of ClaimDependInfo)
            Dim lstAboveWord As New List(Of AboveWord)

            lstPSI = (From x In clm.ClaimList
                      Where x.IsNumericNo
                      Order By x.Number).ToList
            Dim lstClaimAll As List(Of clsPatStory_Common_CW_BL.ClaimWords)
            Dim lstProcessedClaimNo As List(Of Integer)
            Dim lstEngWord As List(Of clsPatStory_DocCommon_CW.SampledWord)
            Dim lstTargetWordsWithAbove As List(Of String)
            Dim lstSortedCDI As List(Of ClaimDependInfo)
            Dim lstCDI As List(Of ClaimDependInfo)
            Dim mth As System.Text.RegularExpressions.Match
            Dim objCWInfo As New clsPatStory_Common_CW_BL.ClaimWordsInfo(True)
            Dim strMotCategory As String
            Dim cw As clsPatStory_Common_CW_BL.ClaimWords

            ' Each ClaimDependInfo parses citations, periods and category in its constructor. Its
            ' own errors are copied into the shared error list here, so the later checks add to
            ' the same list.
            For Each psi As clsPatStory_DocCommon_CW.PSItemData In lstPSI
                cdi = New ClaimDependInfo(psi.Number, psi.Text, objCWInfo, False)
                m_lstClaimDependInfo.Add(cdi)
                m_lstErr.AddRange(cdi.ErrorList)
            Next

            m_lstClaimDependInfo = (From c In m_lstClaimDependInfo
                                    Order By c.ClaimNo).ToList

            '...請求項別の請求項単語を取得
            lstUseCategory = New List(Of String)
            ' Categories are collected without suffix duplicates: a category is skipped when an
            ' already collected one ends with it. Example: after "控制装置", a later "装置" is skipped;
            ' but "装置" first and then "控制装置" keeps both. Claim order therefore affects this list.
            If m_lstClaimDependInfo IsNot Nothing Then
                For Each cdiCat As ClaimDependInfo In m_lstClaimDependInfo
                    Dim strCat As String = cdiCat.Category
                    If strCat <> "" AndAlso Not lstUseCategory.Exists(Function(x) System.Text.RegularExpressions.Regex.IsMatch("" & x, System.Text.RegularExpressions.Regex.Escape("" & strCat) & "$")) Then
                        lstUseCategory.Add(strCat)
                    End If
                Next
            End If

            Me.m_lstClaimWords = clsPatStory_DocCommon_CW.GetClaimWords(spe, clm, blnGetFlg, oWin, rbn, lstUseCategory, m_astrID, Me.m_dicSuperLow)

            ' Only the claim-word sets with ID "ALL" are used below, one per claim number. The
            ' next two calls do two things. The first collects every word of the claim text, which
            ' the per-claim check later passes as its word pool. The second adds to the accepted
            ' categories every prefixed word that contains a Latin letter.
            lstClaimAll = (From c In m_lstClaimWords Where c.ID = "ALL" Order By c.ClaimNo).ToList

            ' 請求項にある単語リストを取得する
            lstEngWord = clsPatStory_DocCommon_CW.GetWordsFromDocText(clm.Text, objCWInfo, clsPatStory_DocCommon_CW.WORD_TYPE.AllWord, True, oWin, rbn, Nothing, lstUseCategory)

            '...請求項中の上位語でもカテゴリは想定内とする
            lstUseCategory.AddRange((From c In clsPatStory_DocCommon_CW.GetWordsFromDocText(clm.Text, objCWInfo, clsPatStory_DocCommon_CW.WORD_TYPE.WithAboveWordOnly, True, oWin, rbn, Nothing, lstUseCategory)
                                     Where System.Text.RegularExpressions.Regex.IsMatch("" & c.Word, "[A-Za-z]")
                                     Select c.Word).ToList)

            lstSortedCDI = (From c In m_lstClaimDependInfo Order By c.ClaimNo).ToList
            ' Walks the claims from the highest number down. Each claim gets its claim words and
            ' samples its prefixed words. It then pushes its own list, including whatever its own
            ' dependants pushed into it earlier, to every claim it cites directly. Going downward
            ' makes this chain: claim 5 citing 3 fills claim 3 before claim 3 is visited, and
            ' claim 3 then passes everything on to claim 1. Copies are added, and entries with an
            ' already present target claim and prefixed word are skipped.
            For inti = m_lstClaimDependInfo.Count - 1 To 0 Step -1
                cdi = m_lstClaimDependInfo(inti)
                '...請求項の情報に請求項上の単語を扱う
                cw = lstClaimAll.Find(Function(x) x.ClaimNo = cdi.ClaimNo)
                ' cw is the ALL entry for this claim. Claim words must be attached before
                ' SampleAboveWord runs, because it searches the claim text for exactly these
                ' words.
                cdi.AddClaimWord((From c In cw.WordsList Select c.Word).ToArray)

                '...その請求項の請求項上の単語をもとに上位語を抽出する
                Dim lstAboveWord2 As List(Of AboveWord) = cdi.SampleAboveWord

                lstAboveWord.AddRange(lstAboveWord2)

                ' SampleAboveWord already appended its result to AboveWordList, so this list holds
                ' those entries twice, plus anything propagated earlier. The Exists check below
                ' keeps the owner's list free of repeats.
                lstAboveWord2.AddRange(cdi.AboveWordList)

                '...その請求項の上位語を引用を受けている請求項の上位語として格上げ登録する
                For Each pci As ClaimDependInfo.PARENT_CLAIM_INFO In (From c In cdi.ParentList Where c.IsDirectOwner)
                    Dim intTmp As Integer = pci.ClaimNo
                    Dim cdiOwner As ClaimDependInfo = m_lstClaimDependInfo.Find(Function(x) x.ClaimNo = intTmp)
                    If cdiOwner IsNot Nothing Then
                        For Each aw As AboveWord In lstAboveWord2
                            If Not cdiOwner.AboveWordList.Exists(Function(x) x.TargetClaimNo = aw.TargetClaimNo AndAlso
                                                                             x.TargetWordWithAbove = aw.TargetWordWithAbove) Then
                                cdiOwner.AboveWordList.Add(aw.Copy)
                            End If
                        Next
                    End If
                Next

            Next

            lstTargetWordsWithAbove = (From s In lstAboveWord Order By s.TargetWord Select s.TargetWord).Distinct.ToList

            lstCDI = lstSortedCDI
            dicSameLevel = New Dictionary(Of String, Dictionary(Of Integer, Boolean))

            '...上位語の引用基礎をチェック
            For inti = 0 To m_lstClaimDependInfo.Count - 1

                cdi = m_lstClaimDependInfo(inti)
                intSelfClaimNo = cdi.ClaimNo

                Dim lstAbove As List(Of Integer) = (From c In cdi.ParentList Where c.IsDirectOwner Select c.ClaimNo).ToList
                strMotCategory = cdi.Text
                Dim lstParent As List(Of String) = (From x In cdi.ClaimWordList Order By x.Length Descending, x).Distinct.ToList
                ' Includes indirect entries. Only whether this list is empty matters below; the
                ' parent search itself goes through CheckAboveWord.
                Dim lstParentClaimNo As List(Of Integer) = GetParentList(cdi.ClaimNo, True)

                '...引用元に記載されている単語を取得する
                Dim lstRefWordEngBan As List(Of clsPatStory_DocCommon_CW.SampledWord) = clsPatStory_DocCommon_CW.GetWordsFromDocText(strMotCategory, objCWInfo, clsPatStory_DocCommon_CW.WORD_TYPE.WithAboveWordOnly, True, oWin, rbn, lstEngWord, lstUseCategory)

                ' Gathers every original text of every prefixed word in this claim. It is used
                ' below to find longer phrases that contain the current word's text.
                Dim lstParentStr As New List(Of String)
                For Each sw As clsPatStory_DocCommon_CW.SampledWord In lstRefWordEngBan
                    For Each sot As clsPatStory_DocCommon_CW.SampledOriginalText In sw.OriginalTextList
                        lstParentStr.Add(sot.Text)
                    Next
                Next

                For Each swRef As clsPatStory_DocCommon_CW.SampledWord In lstRefWordEngBan
                    Dim strWord As String = swRef.Word
                    Dim intWordLen As Integer = strWord.Length
                    Dim strCheckWord As String

                    ' strCheckWord is the part of the word that must be found earlier. Without
                    ' m_blnAllAboveWord it is the first two characters, or, when an ordinal 第… is
                    ' present, everything through the ordinal plus two characters. So "第一电极层"
                    ' gives index 0 + length 2 + 2 = 4 characters, "第一电极"; "电极层" gives "电极".
                    If m_blnAllAboveWord Then
                        strCheckWord = strWord
                    Else
                        Dim intSelfWord As Integer = 2
                        Dim match1 As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match("" & strWord, "第([一二三四五六七八九十]+|\d+)的?")
                        If match1.Success Then
                            intSelfWord = match1.Index + match1.Length + 2
                        End If
                        strCheckWord = Left(strWord, intSelfWord)
                    End If

                    Dim blnIsIDOK As Boolean = False
                    Dim blnHasSuper As Boolean = False

                    Dim lstOriginalText As List(Of String) = (From c In swRef.OriginalTextList Order By c.Text.Length Descending
                                                              Select c.Text).ToList

                    Dim strPattern As String = ""
                    For Each strOrg As String In lstOriginalText
                        If strPattern <> "" Then strPattern = strPattern & "|"
                        strPattern = strPattern & System.Text.RegularExpressions.Regex.Escape(strOrg)
                    Next
                    ' The original texts are joined longest first, so the alternation prefers the
                    ' longest spelling at a given position.
                    strPattern = "(" & strPattern & ")"

                    ' 他の単語に含まれる記載は対象外とする
                    Dim lstOtherText As List(Of String) = (From c In lstParentStr
                                                           Where Not lstOriginalText.Contains(c) AndAlso System.Text.RegularExpressions.Regex.IsMatch("" & c, strPattern)
                                                           Order By c.Length Descending).ToList
                    ' Other phrases that contain this word's text are overwritten with the same
                    ' number of "@" characters. The search therefore cannot land inside a longer
                    ' phrase, while every index still lines up with strMotCategory.
                    Dim strCheckText As String = strMotCategory
                    For Each strOther As String In lstOtherText
                        strCheckText = Replace(strCheckText, strOther, clsUtil_CW.RepeatString("@", strOther.Length))
                    Next

                    Dim strExistWord1 As String = ""
                    Dim match2 As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match("" & strCheckText, strPattern)
                    If match2.Success Then
                        strExistWord1 = match2.Value
                        Dim intIndexTmp As Integer = match2.Index

                        ' この請求項の前方の記載もチェック対象に加える
                        Dim strLeftText As String = Left(strMotCategory, intIndexTmp)
                        ' Only the text before the first remaining occurrence is scanned. If any
                        ' word there contains strCheckWord, the antecedent is in the claim itself,
                        ' and Continue For moves to the next prefixed word with no error.
                        Dim lstRef2 As List(Of clsPatStory_DocCommon_CW.SampledWord) = clsPatStory_DocCommon_CW.GetWordsFromDocText(strLeftText, objCWInfo, clsPatStory_DocCommon_CW.WORD_TYPE.AllWord, True, oWin, rbn, Nothing, lstUseCategory)
                        If lstRef2.Exists(Function(x) System.Text.RegularExpressions.Regex.IsMatch("" & x.Word, System.Text.RegularExpressions.Regex.Escape(strCheckWord))) Then
                            blnIsIDOK = True
                            Continue For
                        End If

                        ' 引用元の請求項をチェックする
                        If lstParentClaimNo.Count > 0 Then
                            ' The parent check runs only when an occurrence was found and the
                            ' claim cites something; a success skips the error for this word.
                            blnHasSuper = True
                            If CheckAboveWord(strCheckWord, cdi.ClaimNo, dicSameLevel, False) Then
                                Continue For
                            End If
                        End If

                    End If

                    ' Reached when no antecedent was found. If the pattern found no occurrence
                    ' after masking, blnHasSuper stays False, and the no-basis message is used
                    ' with an empty strExistWord1.
                    If blnHasSuper Then

                        Dim strParentClaimNoList As String = ""

                        ' The message names only the parents whose cached result for strCheckWord
                        ' is False. Those entries were stored by CheckAboveWord during its
                        ' recursion.
                        Dim dic As Dictionary(Of Integer, Boolean) = dicSameLevel(strCheckWord)

                        For intj As Integer = 0 To lstParentClaimNo.Count - 1
                            Dim intParent As Integer = lstParentClaimNo(intj)
                            If dic.ContainsKey(intParent) AndAlso Not dic(intParent) Then
                                If strParentClaimNoList <> "" Then
                                    strParentClaimNoList = strParentClaimNoList & ","
                                End If
                                strParentClaimNoList = strParentClaimNoList & intParent.ToString
                            End If
                        Next

                        m_lstErr.Add(New ClaimDependErr(ClaimDependErr.CLAIM_DEPEND_ERR_TYPE.NoAboveWord, cdi.ClaimNo, clsUtil_CW.GetStringFormat("权利要求中记载的「{0}」的「{1}」，未在该权利要求及在前权利要求{2}中记载过。", strExistWord1, strWord, strParentClaimNoList), strExistWord1, strWord))

                    Else
                        m_lstErr.Add(New ClaimDependErr(ClaimDependErr.CLAIM_DEPEND_ERR_TYPE.NoAboveWord, cdi.ClaimNo, clsUtil_CW.GetStringFormat("权利要求中记载的「{0}」的「{1}」，缺乏引用基础。", strExistWord1, strWord), strExistWord1, strWord))
                    End If
                Next
            Next

            '...請求項間の依存関係と種類の依存関係をチェック
            lstCDI = lstSortedCDI
            blnSkip = False
            strCategory = ""

            ' Category and multiple-dependency checks, over the claims in number order; only
            ' claims that cite something get the category part.
            For Each cdi In lstSortedCDI

                If cdi.ParentList.Count > 0 Then
                    blnSkip = False
                    ' Captures the candidate category: the text after the first linking word (所述,
                    ' 的, 该 and the others listed) that follows 权利要求 and any numbers, up to the
                    ' first space or punctuation mark. When the link was a bare 的, a 所述 inside the
                    ' captured text is taken as the real link, and only what follows it is kept.
                    ' Example: "根据权利要求1所述的装置，" yields OF "所述的" and CAT "装置".
                    mth = System.Text.RegularExpressions.Regex.Match("" & cdi.Text, "权利要求?书?[ 　]*(?<NUMS>\(?\d+((乃至|[，,、､和的或与至到及～‐－―\-])(权利要求?书?[ 　]*)?\d+)*\)?)?.*?(?<OF>所述的?|的|前記|上記|前述|上述|当該|该|該)(?<CAT>[^\s\.｡,:;･．。、，：；・]+)")

                    If mth.Success Then
                        strCategory = mth.Groups("CAT").Value
                        If mth.Groups("OF").Value = "的" Then
                            Dim match1 As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match("" & strCategory, "所述的?(.+)$")
                            If match1.Success Then
                                strCategory = match1.Groups(1).Value
                            End If
                        End If
                        ' The candidate is split into known words. The first word found in it,
                        ' longest at that position, becomes the category. The category is then
                        ' replaced by the longest claim word it begins with, if there is one.
                        Dim lstCategory As List(Of String) = (From sw In clsPatStory_DocCommon_CW.GetWordsFromDocText(strCategory, objCWInfo, clsPatStory_DocCommon_CW.WORD_TYPE.AllWord, True, oWin, rbn, Nothing, Nothing)
                                                              Order By sw.Word.Length Descending
                                                              Select sw.Word).ToList
                        If lstCategory.Count > 0 Then

                            Dim strCatPattern As String = ""
                            For Each strCatWord As String In lstCategory
                                If strCatPattern <> "" Then
                                    strCatPattern = strCatPattern & "|"
                                End If
                                strCatPattern = strCatPattern & System.Text.RegularExpressions.Regex.Escape(strCatWord)
                            Next
                            strCatPattern = "(" & strCatPattern & ")"

                            Dim match2 As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match("" & strCategory, strCatPattern)
                            If match2.Success Then
                                strCategory = match2.Value
                                blnSkip = True

                                Dim strTmp As String = (From c In cdi.ClaimWordList
                                                        Where System.Text.RegularExpressions.Regex.IsMatch("" & strCategory, "^" & System.Text.RegularExpressions.Regex.Escape(c))
                                                        Order By c.Length Descending).FirstOrDefault
                                If strTmp IsNot Nothing Then
                                    strCategory = strTmp
                                End If

                            End If

                        End If
                    End If


                    ' The check also passes when the claim's own parsed Category appears in its
                    ' text. A claim that fails both tests gets an UnMatchCategory error and skips
                    ' the parent-category and multiple-dependency checks.
                    If cdi.Category.Length > 0 AndAlso
                       System.Text.RegularExpressions.Regex.IsMatch("" & cdi.Text, System.Text.RegularExpressions.Regex.Escape(cdi.Category)) Then
                        blnSkip = True
                    End If

                    If Not blnSkip Then
                        m_lstErr.Add(New ClaimDependErr(ClaimDependErr.CLAIM_DEPEND_ERR_TYPE.UnMatchCategory,
                                                        cdi.ClaimNo,
                                                        clsUtil_CW.GetStringFormat("没有记载种类", CStr(cdi.ClaimNo)),
                                                        cdi.Category))
                        Continue For
                    End If

                    ' Each direct parent must have a non-empty category that contains strCategory.
                    ' Parents whose category does not contain it are collected, sorted and
                    ' de-duplicated, and reported in one UnMatchCategory error.
                    blnSkip = False
                    ' 引用先の請求項と、この請求項のカテゴリが同じであること
                    Dim lstWk As New List(Of Integer)
                    Dim intWk As Integer
                    For intInt As Integer = 0 To cdi.ParentList.Count - 1
                        If cdi.ParentList(intInt).IsDirectOwner Then
                            For intInt2 As Integer = 0 To lstCDI.Count - 1
                                intWk = lstCDI(intInt2).ClaimNo
                                If intWk = cdi.ParentList(intInt).ClaimNo Then
                                    blnSkip = True
                                    If lstCDI(intInt2).Category = "" Then
                                        m_lstErr.Add(New ClaimDependErr(ClaimDependErr.CLAIM_DEPEND_ERR_TYPE.UnMatchCategory,
                                                                        cdi.ClaimNo,
                                                                        clsUtil_CW.GetStringFormat("没有记载种类", CStr(cdi.ClaimNo)),
                                                                        cdi.Category))
                                    Else
                                        If System.Text.RegularExpressions.Regex.IsMatch("" & lstCDI(intInt2).Category, System.Text.RegularExpressions.Regex.Escape(strCategory)) Then
                                            ' OK
                                        Else
                                            lstWk.Add(intWk)
                                        End If
                                    End If
                                    Exit For
                                End If
                            Next
                        End If
                    Next
                    If lstWk.Count > 0 Then
                        Dim strParentClaimNoList As String = ""
                        lstWk = (From c In lstWk Order By c).Distinct.ToList
                        For Each intNo As Integer In lstWk
                            If strParentClaimNoList <> "" Then strParentClaimNoList = strParentClaimNoList & ","
                            strParentClaimNoList = strParentClaimNoList & intNo.ToString
                        Next
                        m_lstErr.Add(New ClaimDependErr(ClaimDependErr.CLAIM_DEPEND_ERR_TYPE.UnMatchCategory,
                                     cdi.ClaimNo,
                                     clsUtil_CW.GetStringFormat("种类「{0}」跟被引用的权利要求中{1}的种类不同。", strCategory, strParentClaimNoList),
                                     strCategory))
                    End If

                End If

                ' Multiple-dependency check. A claim citing more than one claim directly is in
                ' error when a claim it cites also cites more than one directly, unless either
                ' claim is ExceptMulti. Such a cited claim is listed when this claim has no
                ' CategoryForMM, or when the cited claim's text contains it. Example: claim 4
                ' cites 2 or 3, claim 3 cites 1 or 2, and claim 4 has no CategoryForMM; this gives
                ' an IllegalDepend error naming 3.
                If Not cdi.ExceptMulti Then

                    Dim lstParentClaimNo As List(Of ClaimDependInfo.PARENT_CLAIM_INFO) = (From c In cdi.ParentList Where c.IsDirectOwner Order By c.ClaimNo).ToList
                    If lstParentClaimNo.Count > 1 Then
                        Dim lstIDOKParent As IEnumerable(Of Integer) = (From c1 In m_lstClaimDependInfo
                                                                        Where cdi.ParentList.Exists(Function(x) x.ClaimNo = c1.ClaimNo) AndAlso
                                                                              Not c1.ExceptMulti AndAlso
                                                                              (From c2 In c1.ParentList Where c2.IsDirectOwner).Count > 1
                                                                        Order By c1.ClaimNo
                                                                        Distinct
                                                                        Select c1.ClaimNo)
                        If lstIDOKParent.Count > 0 Then
                            Dim intClaimNo As Integer = cdi.ClaimNo
                            Dim strIDNO As String = ""
                            For Each intID As Integer In lstIDOKParent
                                Dim blnDenied As Boolean = False
                                If cdi.CategoryForMM = "" Then
                                    blnDenied = True
                                Else
                                    Dim cdiTmp As ClaimDependInfo = lstSortedCDI.Find(Function(x) x.ClaimNo = intID)
                                    If cdiTmp Is Nothing OrElse
                                            InStr(cdiTmp.Text, cdi.CategoryForMM) > 0 Then
                                        blnDenied = True
                                    End If
                                End If
                                If blnDenied Then
                                    If strIDNO <> "" Then
                                        strIDNO = strIDNO & ","
                                    End If
                                    strIDNO = strIDNO & intID.ToString
                                End If
                            Next
                            If strIDNO <> "" Then
                                m_lstErr.Add(New ClaimDependErr(ClaimDependErr.CLAIM_DEPEND_ERR_TYPE.IllegalDepend, intClaimNo,
                                                      clsUtil_CW.GetStringFormat("本权利要求和被引用的权利要求{0}是引用多项的权利要求，因此本权利要求是多项引用多项的权利要求。", strIDNO), cdi.ParentNoText))
                            End If
                        End If
                    End If
                End If

            Next

            '...カテゴリの先頭となる請求項を取得する
            lstTmp = (From c In m_lstClaimDependInfo
                      Where Not lstRootClaimDependInfo.Exists(Function(x) x.Category = c.Category)
                      Order By c.ClaimNo).ToList
            ' lstRootClaimDependInfo is still empty when lstTmp is built, so every claim is
            ' examined. A claim becomes a category head when it cites nothing, or when it directly
            ' cites a claim whose category does not end with its own, as IsSameCategory tests.
            For Each cdi In lstTmp
                If cdi.ParentList.Count = 0 OrElse
                   cdi.ParentList.Exists(Function(x1) x1.IsDirectOwner AndAlso
                                                      m_lstClaimDependInfo.Exists(Function(x2) x2.ClaimNo = x1.ClaimNo AndAlso Not cdi.IsSameCategory(x2))) Then
                    lstRootClaimDependInfo.Add(cdi)
                End If
            Next

            For Each cdi In lstRootClaimDependInfo
                cdi.CategoryHead = True
            Next

            '...請求項のツリーが表示可能かをチェックする
            lstProcessedClaimNo = (From c In m_lstClaimDependInfo Where c.ParentList.Count = 0 Select c.ClaimNo).ToList
            inti = 0
            m_blnAllowShowClaimTree = False
            ' Breadth-first walk from the independent claims that appends each claim's direct
            ' dependants. A claim reachable along several paths is appended once per path, so the
            ' list can grow far beyond the claim count. Past 8192 entries the method returns
            ' early, and m_blnAllowShowClaimTree stays False. Parents added by AddParentClaimNo
            ' always have lower numbers, so the walk itself ends.
            Do While inti < lstProcessedClaimNo.Count
                lstProcessedClaimNo.AddRange(GetChildList(lstProcessedClaimNo(inti)))
                If lstProcessedClaimNo.Count > 8192 Then Exit Sub
                inti += 1
            Loop
            m_blnAllowShowClaimTree = True
        End Sub

        ''' <summary>
        ''' Returns True when strWord is stated in the claim words of each direct parent, or
        ''' recursively of each of that parent's own parents. The top-level call (blnCheckMySelf
        ''' False) skips the claim itself and stores nothing. Recursive calls first check the
        ''' claim's own words by substring match, then cache their result in dic under the word and
        ''' claim number. Example: claim 3 cites 1 and 2, and the word appears only in claim 1; the
        ''' result is False, and dic(word) holds {1: True, 2: False}. A claim with no parents that
        ''' lacks the word yields False.
        ''' </summary>
        Private Function CheckAboveWord(ByVal strWord As String, ByVal intClaimNo As Integer, ByVal dic As Dictionary(Of String, Dictionary(Of Integer, Boolean)), Optional ByVal blnCheckMySelf As Boolean = False) As Boolean
            Dim dicTmp As Dictionary(Of Integer, Boolean) = Nothing

            ' The cache lookup happens before Try, so a cached hit returns without reaching
            ' Finally. A miss creates the word's entry, which Finally later fills in.
            If blnCheckMySelf Then
                If dic.ContainsKey(strWord) Then
                    dicTmp = dic(strWord)
                    If dicTmp.ContainsKey(intClaimNo) Then
                        Return dicTmp(intClaimNo)
                    End If
                Else
                    dicTmp = New Dictionary(Of Integer, Boolean)
                    dic.Add(strWord, dicTmp)
                End If
            End If

            Dim blnFound As Boolean = False

            Try
                If blnCheckMySelf Then
                    ' 自分自身の請求項上の単語にワードが明示されているかチェックする 
                    Dim cdi As ClaimDependInfo = m_lstClaimDependInfo.Find(Function(x) x.ClaimNo = intClaimNo)
                    If cdi IsNot Nothing AndAlso
                       cdi.ClaimWordList.Exists(Function(x) System.Text.RegularExpressions.Regex.IsMatch("" & x, System.Text.RegularExpressions.Regex.Escape(strWord))) Then
                        blnFound = True
                    End If
                End If

                If Not blnFound Then
                    ' 呼び元の親をチェックする
                    Dim lstParentList As List(Of Integer) = GetParentList(intClaimNo, False)
                    If lstParentList.Count > 0 Then
                        ' Starts True and is cleared if any parent fails, so all parents must
                        ' succeed. Every parent is still visited, which fills the cache for each
                        ' of them.
                        blnFound = True
                        For Each intParent As Integer In lstParentList
                            If Not CheckAboveWord(strWord, intParent, dic, True) Then
                                blnFound = False
                            End If
                        Next
                    End If
                End If
                Return blnFound
            Finally
                ' Finally records the result even on the Return path. dicTmp is only set for
                ' self-checking calls, so the top-level result is never cached.
                If dicTmp IsNot Nothing Then
                    dicTmp.Add(intClaimNo, blnFound)
                End If
            End Try
        End Function
#End Region


    End Class
#End Region

#Region "請求項に関するエラ－クラス"
    ''' <summary>
    ''' Holds one finding for one claim: its type, claim number, display message, and the offending
    ''' text and word. The constructor keeps a passed parent list only for UnMatchCategory and
    ''' NoAbovePrefix. Only NoAboveWord errors accept parents later, through AddAboveWordErrParent.
    ''' </summary>
    Public Class ClaimDependErr
        ''' <summary>
        ''' ExistErr treats NoData, IllegalDepend, UnUniqueExpression and NoPeriodChar as errors
        ''' unconditionally. Whether the other types count depends on the parents and flags passed
        ''' to it.
        ''' </summary>
        Public Enum CLAIM_DEPEND_ERR_TYPE
            NoData
            IllegalDepend
            NoAboveWord
            NoAbovePrefix
            UnUniqueExpression
            UnMatchCategory
            NoPeriodChar

        End Enum

        Private m_errType As CLAIM_DEPEND_ERR_TYPE
        Private m_intClaimNo As Integer
        Private m_strMessage As String
        Private m_strErrText As String
        Private m_strWord As String
        Private m_lstErrParent As New List(Of Integer)

        Public Sub New(ByVal eType As CLAIM_DEPEND_ERR_TYPE,
                       ByVal intClaimNo As Integer,
                       ByVal strMsg As String,
                       Optional ByVal strErrText As String = "",
                       Optional ByVal strWord As String = "",
                       Optional ByVal lstErrParent As List(Of Integer) = Nothing)
            m_errType = eType
            m_intClaimNo = intClaimNo
            m_strMessage = strMsg
            m_strErrText = strErrText
            m_strWord = strWord
            If m_errType = CLAIM_DEPEND_ERR_TYPE.UnMatchCategory OrElse m_errType = CLAIM_DEPEND_ERR_TYPE.NoAbovePrefix Then
                If lstErrParent IsNot Nothing Then
                    m_lstErrParent.AddRange(lstErrParent)
                End If
            End If
        End Sub

        Public ReadOnly Property ErrType() As CLAIM_DEPEND_ERR_TYPE
            Get
                Return m_errType
            End Get
        End Property
        Public ReadOnly Property ClaimNo() As Integer
            Get
                Return m_intClaimNo
            End Get
        End Property
        Public ReadOnly Property Message() As String
            Get
                Return m_strMessage
            End Get
        End Property
        Public ReadOnly Property ErrText() As String
            Get
                Return m_strErrText
            End Get
        End Property
        Public ReadOnly Property Word() As String
            Get
                Return m_strWord
            End Get
        End Property
        Public ReadOnly Property ErrParentList() As List(Of Integer)
            Get
                Return m_lstErrParent
            End Get
        End Property
        ''' <summary>
        ''' Adds parents not already listed and rebuilds the message with the sorted list. Other
        ''' error types ignore the call and keep their message and list unchanged.
        ''' </summary>
        Public Sub AddAboveWordErrParent(ByVal ParamArray aintParent() As Integer)
            If m_errType <> CLAIM_DEPEND_ERR_TYPE.NoAboveWord Then Exit Sub
            For Each intParent As Integer In aintParent
                If Not m_lstErrParent.Contains(intParent) Then
                    m_lstErrParent.Add(intParent)
                End If
            Next
            m_strMessage = clsUtil_CW.GetStringFormat("权利要求中记载的「{0}」的「{1}」，未在该权利要求及在前权利要求{2}中记载过。", m_strErrText, m_strWord, GetAboveClaimNoText())
        End Sub

        ''' <summary>
        ''' Joins the parents in ascending order with "・". Parents added as 3 and then 1 give "1・3";
        ''' an empty list gives an empty string.
        ''' </summary>
        Public Function GetAboveClaimNoText() As String
            Dim lstAboveClaimNo As String = ""
            Dim lstParent As List(Of Integer) = (From c In m_lstErrParent Order By c).ToList
            For inti As Integer = 0 To lstParent.Count - 1
                If lstAboveClaimNo <> "" Then lstAboveClaimNo = lstAboveClaimNo & "・"
                lstAboveClaimNo = lstAboveClaimNo & lstParent(inti).ToString
            Next
            Return lstAboveClaimNo
        End Function
    End Class
#End Region

#Region "請求項の依存性クラス"
    ''' <summary>
    ''' Parses one claim's text in the constructor: period marks, citation numbers and wording, the
    ''' multiple-dependency exemption, and the category. Problems are recorded in the claim's own
    ''' ErrorList. ClaimCheck later adds claim words to it, samples prefixed words through it, and
    ''' marks category heads.
    ''' </summary>
    Public Class ClaimDependInfo
        ''' <summary>
        ''' IsDirectOwner is True for numbers cited in this claim's text, and False for numbers
        ''' copied from another claim by AddParentNo.
        ''' </summary>
        Public Structure PARENT_CLAIM_INFO
            Public ClaimNo As Integer
            Public IsDirectOwner As Boolean
            Public Sub New(ByVal intClaimNo As Integer, ByVal blnIsDirectOwner As Boolean)
                Me.ClaimNo = intClaimNo
                Me.IsDirectOwner = blnIsDirectOwner
            End Sub
        End Structure
        Public Const CLAIM_PARENT_GRP As String = "PARENT"
        Public Const CLAIM_RANGE_GRP As String = "RANGE"
        Public Const CLAIM_NO_PTN_SELECT As String = "权利要求\d+或"

        Private m_strText As String
        Private m_intClaimNo As Integer
        Private m_lstParent As New List(Of PARENT_CLAIM_INFO)
        Private m_lstClaimWord As New List(Of String)
        Private m_lstErr As New List(Of ClaimDependErr)
        Private m_strCategory As String = ""
        Private m_strSubCategory As String = ""
        Private m_blnCategoryHead As Boolean = False
        ''' <summary>
        ''' Prefixed words sampled from this claim, plus copies pushed up from the claims that cite
        ''' it.
        ''' </summary>
        Private m_lstAboveWord As New List(Of AboveWord)
        ''' <summary>
        ''' Starts True; only GetCategory sets it to False.
        ''' </summary>
        Private m_blnCategoryFixed As Boolean = True
        Private m_objCWInfo As clsPatStory_Common_CW_BL.ClaimWordsInfo

        ''' <summary>
        ''' The matched citation text, such as "权利要求1-3", or just the keyword when no number follows
        ''' it; stays empty when the claim cites nothing.
        ''' </summary>
        Private m_strParentNoText As String = ""
        Private m_lstWords As List(Of clsPatStory_DocCommon_CW.SampledWord)
        Private m_strMultiClaimNo As String
        Private m_strMultiParNo_From As String
        Private m_strMultiParNo_Fo As String

        ''' <summary>
        ''' True when a comma followed by 其特征, 其包括 or 其中 comes before the citation. Such claims are
        ''' left out of the multiple-dependency check.
        ''' </summary>
        Private m_blnExceptMulti As Boolean = False
        ''' <summary>
        ''' The text between 的 and the next comma in the part after the citation. It serves as a
        ''' category fallback and in the multiple-dependency check.
        ''' </summary>
        Private m_strCategoryForMM As String = ""

#Region "コンストラクタ"
        '========================================================================================
        ' メンバ名      : クラスコンストラクタ
        ' 機能          : パラメータの初期化
        ' 返り値        : なし
        ' 機能説明      :
        ' 備考          :
        '========================================================================================
        Public Sub New(ByVal intClaimNo As Integer, ByVal strText As String, ByVal objCWInfo As clsPatStory_Common_CW_BL.ClaimWordsInfo, Optional ByVal blnCheckDependOnly As Boolean = False)
            ' Runs the whole per-claim parse. blnCheckDependOnly suppresses the empty-text and
            ' missing-category errors, but period and citation errors are still recorded. The
            ' order matters: m_strParentNoText must be known before ExceptMulti, CategoryForMM and
            ' the category are derived. CategoryForMM must be set before it is used as the
            ' category fallback.
            Me.m_intClaimNo = intClaimNo
            Me.m_strText = strText
            Me.m_objCWInfo = objCWInfo

            Dim blnCheckAll As Boolean = Not blnCheckDependOnly
            Dim intFrom As Integer

            Dim lstParent As List(Of Integer)

            Dim match2 As System.Text.RegularExpressions.Match
            Dim mthWK As System.Text.RegularExpressions.Match
            Dim match3 As System.Text.RegularExpressions.Match
            Dim mthDupStop As System.Text.RegularExpressions.Match
            Dim mthRangePart As System.Text.RegularExpressions.Match
            Dim strText2 As String = clsUtil_CW.TrimMultiLine(strText)
            ' Removes tags such as "<b>" so they cannot split numbers or words for the patterns
            ' below.
            strText2 = System.Text.RegularExpressions.Regex.Replace("" & strText2, "<[^>]+>", "")
            Dim strCatLeft As String
            Dim strReplaced As String
            Dim strCatTmp As String
            Dim strValue As String
            Dim mths As System.Text.RegularExpressions.MatchCollection
            Dim strTmp1 As String
            Dim blnErr As Boolean
            Dim mthsMulti As System.Text.RegularExpressions.MatchCollection
            Dim strNums As String
            Dim strParentNoText As String
            Dim mthTmp As System.Text.RegularExpressions.Match
            Dim blnCheckedRangeDeli As Boolean
            Dim intLeft As Integer
            Dim intRight As Integer
            Dim strDeli As String
            Dim strKey As String
            Dim strLeft As String
            Dim strRight As String
            Dim intNum As Integer
            Dim strParentNoTextClaim As String
            Dim mthNonOrule As System.Text.RegularExpressions.Match
            Dim intNonORuleIndex As Integer
            Dim mthCategoryMM As System.Text.RegularExpressions.Match
            Dim strTmp As String

            ' With empty text nothing else is parsed, so the claim ends up with no parents and an
            ' empty category.
            If strText2 = "" AndAlso blnCheckAll Then
                m_lstErr.Add(New ClaimDependErr(ClaimDependErr.CLAIM_DEPEND_ERR_TYPE.NoData, m_intClaimNo, clsUtil_CW.GetStringFormat("未输入[权利要求{0}]。", CStr(m_intClaimNo))))
                Exit Sub
            End If
            '... 重句点

            mthDupStop = System.Text.RegularExpressions.Regex.Match("" & strText2, "[。｡]{2,}")
            ' Two or more periods in a row give one error. Otherwise, no period at all gives a
            ' missing-period error, and more than one period anywhere gives a repeated-period
            ' error reporting the first. Exactly one period passes.
            If mthDupStop.Success Then
                m_lstErr.Add(New ClaimDependErr(ClaimDependErr.CLAIM_DEPEND_ERR_TYPE.NoPeriodChar, m_intClaimNo, "重复记载了句号（。）", mthDupStop.Value, mthDupStop.Value))
            Else
                mths = System.Text.RegularExpressions.Regex.Matches("" & strText2, "[。｡]")
                If mths.Count = 0 Then
                    m_lstErr.Add(New ClaimDependErr(ClaimDependErr.CLAIM_DEPEND_ERR_TYPE.NoPeriodChar, m_intClaimNo, "权利要求中不存在标点符号（。）。", ""))
                ElseIf mths.Count > 1 Then
                    m_lstErr.Add(New ClaimDependErr(ClaimDependErr.CLAIM_DEPEND_ERR_TYPE.NoPeriodChar, m_intClaimNo, "重复记载了句号（。）", mths(0).Value, mths(0).Value))
                End If
            End If

            ' 番号のない引用の記載
            strCatTmp = "(?<RANGE>权利要求)(?!书?[ 　]*\d)"
            ' Catches 权利要求 not followed by a number. Parsing continues afterwards: when no
            ' numbered citation exists, the branch further down still treats such text as citing
            ' every earlier claim.
            mthRangePart = System.Text.RegularExpressions.Regex.Match("" & strText2, strCatTmp)
            If mthRangePart.Success Then
                strTmp1 = mthRangePart.Groups(CLAIM_RANGE_GRP).Value
                m_lstErr.Add(New ClaimDependErr(ClaimDependErr.CLAIM_DEPEND_ERR_TYPE.IllegalDepend, m_intClaimNo, clsUtil_CW.GetStringFormat("从属权利要求的范围不正确。" & vbCrLf & "「{0}」", strTmp1), strTmp1))
            End If

            lstParent = New List(Of Integer)

            intFrom = -1
            ' Finds the first numbered citation. intFrom records where it starts, for the
            ' ExceptMulti and CategoryForMM steps. The NUMS group holds the number list, for
            ' example "1-3或5".
            mthWK = System.Text.RegularExpressions.Regex.Match("" & strText2, "权利要求?书?[ 　]*(?<NUMS>\(?\d+((乃至|[，,、､和的或与至到及～‐－―\-])(权利要求?书?[ 　]*)?\d+)*\)?)")
            If mthWK.Success Then
                intFrom = mthWK.Index
                strParentNoText = mthWK.Value
                m_strParentNoText = strParentNoText

                strNums = mthWK.Groups("NUMS").Value
                blnErr = False
                ' Consumes NUMS pair by pair, leaving the right-hand number in place for the next
                ' round. Trace for "1-3或5": 1 is added; "-" marks a range, so 2 and 3 are added;
                ' "1-" is removed. Then "3或5" adds 3 again, which is ignored, and "3或" is removed.
                ' Finally "5" matches no pair and is parsed alone. Result: 1, 2, 3, 5. A range
                ' whose right end is not above its left, such as "3-1", or a remainder that is not
                ' a plain number, ends the loop with an error.
                Do
                    mthTmp = System.Text.RegularExpressions.Regex.Match("" & strNums, "^(?<LEFT>\d+)(?<DELI>(乃至|[，,、､和的或与至到及～‐－―\-]))(?<KEY>权利要求?书?[ 　]*)?(?<RIGHT>\d+)")
                    If mthTmp.Success Then
                        strLeft = mthTmp.Groups("LEFT").Value
                        strDeli = mthTmp.Groups("DELI").Value
                        strKey = mthTmp.Groups("KEY").Value
                        strRight = mthTmp.Groups("RIGHT").Value

                        If Not Integer.TryParse(strLeft, intLeft) OrElse
                           Not Integer.TryParse(strRight, intRight) Then
                            blnErr = True
                            Exit Do
                        Else

                            AddParentClaimNo(intLeft, strParentNoText, lstParent)
                            blnCheckedRangeDeli = True
                            ' Only 乃至, -, ～, 至 and 到 form a range. Other delimiters, such as 或, 、
                            ' and the full-width dashes, only list the next number.
                            If System.Text.RegularExpressions.Regex.IsMatch("" & strDeli, "^(乃至|[\-～至到])$") Then

                                If intRight <= intLeft Then
                                    blnErr = True
                                    Exit Do
                                Else
                                    For inti As Integer = intLeft + 1 To intRight
                                        AddParentClaimNo(inti, strParentNoText, lstParent)
                                    Next
                                End If
                            End If
                            ' Regex.Escape keeps delimiters such as "-" literal when the consumed
                            ' prefix is stripped.
                            strNums = System.Text.RegularExpressions.Regex.Replace("" & strNums, "^" & System.Text.RegularExpressions.Regex.Escape(strLeft & strDeli & strKey), "")

                        End If
                    Else
                        If Not Integer.TryParse(strNums, intNum) Then
                            blnErr = True
                        Else
                            AddParentClaimNo(intNum, strParentNoText, lstParent)
                        End If
                        Exit Do
                    End If
                Loop

                If blnErr Then
                    ' strNums here is the unparsed remainder, so the message shows where parsing
                    ' stopped.
                    m_lstErr.Add(New ClaimDependErr(ClaimDependErr.CLAIM_DEPEND_ERR_TYPE.IllegalDepend, m_intClaimNo, clsUtil_CW.GetStringFormat("从属权利要求的范围不正确。" & vbCrLf & "「{0}」", strNums), strParentNoText))
                End If

                ' Only the first 任一项-style phrase is used, and only for the message below.
                mthsMulti = System.Text.RegularExpressions.Regex.Matches("" & strText2, "(任何一项|任一项|任意一项|任一)")
                If mthsMulti.Count = 0 Then
                    strValue = ""
                Else
                    strValue = mthsMulti(0).Value
                End If

                ' Counts only the valid parents in m_lstParent, so numbers rejected by
                ' AddParentClaimNo do not make a claim multiple.
                If m_lstParent.Count > 1 Then
                    If strValue = "" Then
                        ' CLAIM_NO_PTN_SELECT needs a claim number between 权利要求 and 或, e.g.
                        ' "权利要求1或2". Several parents with neither that form nor a 任一项-style phrase
                        ' give 未择一引用.
                        If Not System.Text.RegularExpressions.Regex.IsMatch("" & strText2, CLAIM_NO_PTN_SELECT) Then
                            m_lstErr.Add(New ClaimDependErr(ClaimDependErr.CLAIM_DEPEND_ERR_TYPE.UnUniqueExpression, m_intClaimNo, clsUtil_CW.GetStringFormat("权利要求未择一引用。" & vbCrLf & "「{0}」", strParentNoText), strParentNoText))
                        End If
                    ElseIf System.Text.RegularExpressions.Regex.IsMatch("" & strText2, CLAIM_NO_PTN_SELECT) Then
                        ' Having both a 权利要求N或 form and a 任一项-style phrase is reported as
                        ' redundant wording.
                        m_lstErr.Add(New ClaimDependErr(ClaimDependErr.CLAIM_DEPEND_ERR_TYPE.UnUniqueExpression, m_intClaimNo,
                                                        clsUtil_CW.GetStringFormat(" ""或"" 和 ""{0}"" 只记载一个即可，不需要重复使用。", strValue), strParentNoText))
                    End If
                End If
            Else
                ' 番号の記載がない場合は、前の全ての請求項を引用するとみなす
                mthWK = System.Text.RegularExpressions.Regex.Match("" & strText2, "权利要求?书?[ 　]*")
                If mthWK.Success Then
                    intFrom = mthWK.Index
                    strParentNoTextClaim = mthWK.Value
                    m_strParentNoText = strParentNoTextClaim
                    ' With no number, the citation text is just the matched keyword, and every
                    ' claim from 1 up to the previous number becomes a direct parent. For claim 1
                    ' the loop adds nothing.
                    For inti As Integer = 1 To m_intClaimNo - 1
                        AddParentClaimNo(inti, strParentNoTextClaim, lstParent)
                    Next
                End If
            End If

            ' 引用の記載より前に「其特征…」があればマルチマルチの対象外とする
            If intFrom >= 0 Then
                ' Only the first comma followed by 其特征, 其包括 or 其中 is compared against intFrom; a
                ' later one is not considered.
                mthNonOrule = System.Text.RegularExpressions.Regex.Match("" & strText2, "[,、,，]\s*其(特征|包括|中)")

                If mthNonOrule.Success Then
                    intNonORuleIndex = mthNonOrule.Index
                    m_blnExceptMulti = (intNonORuleIndex < intFrom)
                End If

                If Not m_blnExceptMulti Then

                    ' Mid is 1-based, so this substring starts at the last character of the
                    ' citation text. Example: in "根据权利要求1所述的装置，…", intFrom is 2 and the citation
                    ' is "权利要求1". Mid from 7 gives "1所述的装置，…", and the pattern captures "装置" as
                    ' CategoryForMM. Without a comma after the word, nothing is captured.
                    strTmp = Mid("" & strText2, intFrom + m_strParentNoText.Length)

                    mthCategoryMM = System.Text.RegularExpressions.Regex.Match("" & strTmp, "^[^,，､、]+的([^,，､、]+)[,，､、]")
                    If mthCategoryMM.Success Then
                        m_strCategoryForMM = mthCategoryMM.Groups(1).Value
                    End If

                End If
            End If


            m_lstParent = (From c In m_lstParent Order By c.ClaimNo).ToList

            ' 最初の区切りまでの記載からカテゴリを取得する
            strReplaced = Replace(strText2, Me.m_strParentNoText, "#$%#$%$%&_&%$&%$&%$#")
            match3 = System.Text.RegularExpressions.Regex.Match("" & strReplaced, "[,，､、]")
            If match3.Success Then
                strCatLeft = Replace(Left("" & strReplaced, match3.Index), "#$%#$%$%&_&%$&%$&%$#", Me.m_strParentNoText)
                strCatTmp = "(所述)的?"
                match2 = System.Text.RegularExpressions.Regex.Match("" & strCatLeft, strCatTmp)
                ' Mid starts one past the end of 所述 or 所述的, so the category is everything after it
                ' up to the comma: "根据权利要求1所述的装置" gives "装置". Without 所述, CategoryForMM is
                ' preferred. Otherwise the whole part before the comma is used, such as "一种装置" for
                ' an independent claim.
                If match2.Success Then
                    Me.m_strCategory = Mid(strCatLeft, match2.Index + match2.Length + 1)
                Else
                    If Me.m_strCategoryForMM.Length > 0 Then
                        Me.m_strCategory = Me.m_strCategoryForMM
                    Else
                        Me.m_strCategory = strCatLeft
                    End If
                End If
            End If

            ' カテゴリ：　"一种"
            If Me.m_strCategory Is Nothing Then Me.m_strCategory = ""
            ' Removes 一种 wherever it appears, so "一种装置" becomes "装置". Text with no comma at all
            ' leaves the category empty, which is reported just below.
            If Me.m_strCategory.Length > 0 Then Me.m_strCategory = System.Text.RegularExpressions.Regex.Replace("" & Me.m_strCategory, "一种", "")

            If blnCheckAll AndAlso Me.m_strCategory = "" Then
                m_lstErr.Add(New ClaimDependErr(ClaimDependErr.CLAIM_DEPEND_ERR_TYPE.UnMatchCategory, Me.m_intClaimNo, "无法检测出类别。"))
            End If

            m_lstParent = (From c In m_lstParent Order By c.ClaimNo).ToList

        End Sub
#End Region

#Region "プロパティ"
        '========================================================================================
        ' プロパティ名      : ClaimNo
        ' 機能              : 
        ' Getの戻り値(型)   : Integer
        ' 機能説明          : 
        ' 備考              : 
        '========================================================================================
        Public ReadOnly Property ClaimNo() As Integer
            Get
                Return m_intClaimNo
            End Get
        End Property
        '========================================================================================
        ' プロパティ名      : Text
        ' 機能              : 
        ' Getの戻り値(型)   : String
        ' 機能説明          : 
        ' 備考              : 
        '========================================================================================
        Public ReadOnly Property Text() As String
            Get
                Return m_strText
            End Get
        End Property
        '========================================================================================
        ' プロパティ名      : AboveWordList
        ' 機能              : 
        ' Getの戻り値(型)   : List(Of AboveWord)
        ' 機能説明          : 
        ' 備考              : 
        '========================================================================================
        Public ReadOnly Property AboveWordList() As List(Of AboveWord)
            Get
                Return m_lstAboveWord
            End Get
        End Property
        '========================================================================================
        ' プロパティ名      : ErrorList
        ' 機能              : 
        ' Getの戻り値(型)   : List(Of ClaimDependErr)
        ' 機能説明          : 
        ' 備考              : 
        '========================================================================================
        Public ReadOnly Property ErrorList() As List(Of ClaimDependErr)
            Get
                Return m_lstErr
            End Get
        End Property
        '========================================================================================
        ' プロパティ名      : ParentList
        ' 機能              : 
        ' Getの戻り値(型)   : List(Of PARENT_CLAIM_INFO)
        ' 機能説明          : 
        ' 備考              : 
        '========================================================================================
        Public ReadOnly Property ParentList() As List(Of PARENT_CLAIM_INFO)
            Get
                Return m_lstParent
            End Get
        End Property
        '========================================================================================
        ' プロパティ名      : ClaimWordList
        ' 機能              : 
        ' Getの戻り値(型)   : List(Of String)
        ' 機能説明          : 
        ' 備考              : 
        '========================================================================================
        Public ReadOnly Property ClaimWordList() As List(Of String)
            Get
                Return m_lstClaimWord
            End Get
        End Property
        '========================================================================================
        ' プロパティ名      : Category
        ' 機能              : 
        ' Getの戻り値(型)   : String
        ' 機能説明          : 
        ' 備考              : 
        '========================================================================================
        Public Property Category() As String
            Set(ByVal strCategory As String)
                m_strCategory = strCategory
            End Set
            Get
                Return m_strCategory
            End Get
        End Property
        '========================================================================================
        ' プロパティ名      : SubCategory
        ' 機能              : 
        ' Getの戻り値(型)   : String
        ' 機能説明          : 
        ' 備考              : 
        '========================================================================================
        Public Property SubCategory() As String
            Set(ByVal strSubCategory As String)
                m_strSubCategory = strSubCategory
            End Set
            Get
                Return m_strSubCategory
            End Get
        End Property
        '========================================================================================
        ' プロパティ名      : CategoryHead
        ' 機能              : 
        ' Getの戻り値(型)   : Boolean
        ' 機能説明          : 
        ' 備考              : 
        '========================================================================================
        Public Property CategoryHead() As Boolean
            Set(ByVal blnCategoryHead As Boolean)
                m_blnCategoryHead = blnCategoryHead
            End Set
            Get
                Return m_blnCategoryHead
            End Get
        End Property
        '========================================================================================
        ' プロパティ名      : CategryFixed
        ' 機能              : 
        ' Getの戻り値(型)   : Boolean
        ' 機能説明          : 
        ' 備考              : 
        '========================================================================================
        Public ReadOnly Property CategryFixed() As Boolean
            Get
                Return m_blnCategoryFixed
            End Get
        End Property
        '========================================================================================
        ' プロパティ名    : ParentNoText
        ' 機能            : 従属する項の番号
        ' Getの戻り値(型) : String
        ' 機能説明        : 
        ' 備考            : 
        '========================================================================================
        Public ReadOnly Property ParentNoText As String
            Get
                Return m_strParentNoText
            End Get
        End Property
        '========================================================================================
        ' プロパティ名    : ExceptMulti
        ' 機能            : 
        ' Getの戻り値(型) : Boolean
        ' 機能説明        : 
        ' 備考            : 
        '========================================================================================
        Public ReadOnly Property ExceptMulti As Boolean
            Get
                Return m_blnExceptMulti
            End Get
        End Property
        '========================================================================================
        ' プロパティ名    : Injustice
        ' 機能            : 請求項1以外の独立請求項（請求項1の内容を貼り付ける対象）
        ' Getの戻り値(型) : Boolean
        '========================================================================================
        Public ReadOnly Property Injustice As Boolean
            Get
                ' True for any claim after the first that cites nothing.
                Return m_intClaimNo > 1 AndAlso m_lstParent.Count = 0
            End Get
        End Property
        '========================================================================================
        ' プロパティ名    : DependClaimNo
        ' 機能            : 直接引用する請求項の番号（最初のもの、独立請求項は0）
        ' Getの戻り値(型) : Integer
        '========================================================================================
        Public ReadOnly Property DependClaimNo As Integer
            Get
                ' m_lstParent is kept sorted, so this is the lowest direct parent. FirstOrDefault
                ' gives 0 when there is none.
                Return (From c In m_lstParent Where c.IsDirectOwner Select c.ClaimNo).FirstOrDefault
            End Get
        End Property
        '========================================================================================
        ' プロパティ名    : SearchWords
        ' 機能            : 引用先の請求項で探す語句（引用する記載のカテゴリ）
        ' Getの戻り値(型) : String
        '========================================================================================
        Public ReadOnly Property SearchWords As String
            Get
                ' Returns the same value as Category.
                Return m_strCategory
            End Get
        End Property
        '========================================================================================
        ' プロパティ名    : CategoryForMM
        ' 機能            : 
        ' Getの戻り値(型) : String
        ' 機能説明        : 
        ' 備考            : 
        '========================================================================================
        Public ReadOnly Property CategoryForMM As String
            Get
                Return m_strCategoryForMM
            End Get
        End Property

#End Region

#Region "メソッド"
        '========================================================================================
        ' メソッド名    : AddParentNo
        ' 機能          : 親項の追加
        ' 返り値        : なし
        ' 機能説明      :
        ' 備考          :
        '========================================================================================
        Public Sub AddParentNo(ByVal cdiParent As ClaimDependInfo)
            ' Copies the other claim's parents into this one as indirect entries. Numbers already
            ' present keep their existing entry, so a direct citation is never turned into an
            ' indirect one.
            For Each c As PARENT_CLAIM_INFO In cdiParent.ParentList
                AddParentNo(c.ClaimNo, False)
            Next
        End Sub
        '========================================================================================
        ' メソッド名    : AddParentNo
        ' 機能          : オーバーロード
        ' 返り値        : なし
        ' 機能説明      :
        ' 備考          :
        '========================================================================================
        Private Sub AddParentNo(ByVal intParentNo As Integer,
                                ByVal blnIsDirectOwner As Boolean)
            If Not m_lstParent.Exists(Function(x) x.ClaimNo = intParentNo) Then
                m_lstParent.Add(New PARENT_CLAIM_INFO(intParentNo, blnIsDirectOwner))
            End If
        End Sub

        '========================================================================================
        ' メソッド名    : AddClaimWord
        ' 機能          : 請求項単語の追加
        ' 返り値        : なし
        ' 機能説明      :
        ' 備考          :
        '========================================================================================
        Public Sub AddClaimWord(ByVal ParamArray astrWord() As String)
            ' Keeps the words unique, in first-seen order. SampleAboveWord and CheckAboveWord read
            ' this list.
            For Each strWord As String In astrWord

                If Not m_lstClaimWord.Contains(strWord) Then
                    m_lstClaimWord.Add(strWord)
                End If

            Next
        End Sub


        '========================================================================================
        ' メソッド名    : SampleAboveWord
        ' 機能          : 上位語を抽出する
        ' 返り値        : 
        ' 機能説明      :
        ' 備考          :
        '========================================================================================
        Public Function SampleAboveWord() As List(Of AboveWord)
            ' Finds each claim word written after a reference prefix, and records it once as an
            ' AboveWord with the prefix and word joined. The prefixes are 所述, 所述的, 前述, 该 and the
            ' others in the pattern, optionally followed by the PrefixPtn text or 的. Words are
            ' tried longest first, and a plain-form hit is masked with ＠ so a shorter word cannot
            ' match inside it again. Results are both returned and appended to AboveWordList, on
            ' every call.
            Dim strFound As String
            Dim lstAboveWord As New List(Of AboveWord)
            Dim lst As List(Of String) = (From a In m_lstClaimWord Order By a.Length Descending).ToList
            Dim mth2 As System.Text.RegularExpressions.Match
            Dim mths As System.Text.RegularExpressions.MatchCollection
            Dim strPattern1 As String
            Dim strNum As String
            Dim strAbovePrefix As String
            Dim strTextTmp As String
            Dim strWord As String
            Dim strWord2 As String

            Dim strText2 As String = m_strText
            strAbovePrefix = m_objCWInfo.PrefixPtn


            If strAbovePrefix <> "" Then strAbovePrefix = strAbovePrefix & "|"
            ' With an empty PrefixPtn, the optional part is just "(的)?".
            strAbovePrefix = "(" & strAbovePrefix & "的)?"
            strPattern1 = "(?<ABOVE_PREFIX>(所述的|所述|前記|上記|前述|上述|当該|该|該)" & strAbovePrefix & ")"

            For inti As Integer = 0 To lst.Count - 1


                strWord = lst(inti)

                strWord2 = System.Text.RegularExpressions.Regex.Escape(strWord)

                strTextTmp = strPattern1

                ' A word with an ordinal, such as "第一电极", also matches forms that join its ordinal
                ' with another ordinal by 和, 或, a comma and the like before the rest of the word.
                ' Those forms are built from the NUM part through GetWideNarrowPattern, and the
                ' plain word remains as the last alternative.
                mth2 = System.Text.RegularExpressions.Regex.Match("" & strWord, "^(?<NUM>第(\d+|[一二三四五六七八九十])的?)(?<WORD>.+)$")

                If mth2.Success Then
                    strNum = mth2.Groups("NUM").Value
                    If Right(strNum, 1) = "的" Then
                        strNum = Left(strNum, strNum.Length - 1)
                    End If
                    strTextTmp = strTextTmp &
                                 "((" &
                                    clsUtil_CW.GetWideNarrowPattern(strNum, True) &
                                    "([,，､、]|以及|或者|或是|或|到|从|和|与)第(\d+|[一二三四五六七八九十])的?" &
                                        "|" &
                                    "第(\d+|[一二三四五六七八九十])的?([,，､、]|以及|或者|或是|或|到|从|和|与)" &
                                        clsUtil_CW.GetWideNarrowPattern(mth2.Groups("NUM").Value, True) &
                                    ")" & System.Text.RegularExpressions.Regex.Escape(mth2.Groups("WORD").Value) &
                                     "|" & strWord2 & ")"
                Else
                    strTextTmp = strTextTmp & strWord2
                End If


                mths = System.Text.RegularExpressions.Regex.Matches("" & strText2, strTextTmp)
                For Each mth2 In mths

                    ' The recorded text is always the prefix plus the full claim word, even when
                    ' the hit was a joined-ordinal form. Masking only happens when the hit equals
                    ' that text, and Replace then masks every occurrence in the working copy.
                    strFound = mth2.Groups("ABOVE_PREFIX").Value & strWord
                    If Not lstAboveWord.Exists(Function(x) x.TargetWordWithAbove = strFound) Then
                        lstAboveWord.Add(New AboveWord(m_intClaimNo, strFound, strWord))
                        If mth2.Value = strFound Then strText2 = Replace(strText2, strFound, clsUtil_CW.RepeatString("＠", Len(strFound)))
                    End If

                Next

            Next

            m_lstAboveWord.AddRange(lstAboveWord)
            Return lstAboveWord

        End Function

        Public Function IsSameCategory(ByVal cdiParent As ClaimDependInfo) As Boolean
            Return IsSameCategory(cdiParent.Category, Me.Category)
        End Function

        ''' <summary>
        ''' True when both are non-empty and strCatRef ends with strCat: ("控制装置", "装置") gives True,
        ''' the reverse gives False. The instance overload passes the other claim's category as
        ''' strCatRef.
        ''' </summary>
        Public Shared Function IsSameCategory(ByVal strCatRef As String, ByVal strCat As String) As Boolean
            Return (strCatRef <> "" AndAlso strCat <> "" AndAlso System.Text.RegularExpressions.Regex.IsMatch("" & strCatRef, System.Text.RegularExpressions.Regex.Escape("" & strCat) & "$"))
        End Function

        ''' <summary>
        ''' Equal SubCategory and parent category match at once, including when both are empty.
        ''' Otherwise a prefix of SubCategory must equal a suffix of the parent category of the same
        ''' length. Lengths start at two characters, or one for a one-character parent category. For
        ''' example, SubCategory "装置部件" against "控制装置" matches on "装置" at length 2.
        ''' </summary>
        Public Function IsSameSubCategory(ByVal cdiParent As ClaimDependInfo) As Boolean
            If Me.SubCategory = cdiParent.Category Then Return True
            Dim intParentLen As Integer = cdiParent.Category.Length
            If intParentLen = 0 Then Return False
            Dim intStartLen As Integer = 2
            If intParentLen = 1 Then intStartLen = 1
            Dim strParentCat As String = cdiParent.Category
            Dim intLen As Integer = Math.Min(Me.m_strSubCategory.Length, cdiParent.Category.Length)
            For inti As Integer = intStartLen To intLen
                Dim strLeft As String = Left(Me.m_strSubCategory, inti)
                Dim strRight As String = Right(strParentCat, inti)
                If strLeft = strRight Then Return True
            Next
            Return False
        End Function
        ''' <summary>
        ''' Returns the text from the first run of Katakana or CJK characters (or AcceptPtn text) up
        ''' to the first following period, excluding the period. When blnTerminateByPeriod is False,
        ''' the text runs to the end instead. No such run, or no period when one is required, gives
        ''' an empty string.
        ''' </summary>
        Public Shared Function GetSubstituteCategory(ByVal strText As String, ByVal objCWInfo As clsPatStory_Common_CW_BL.ClaimWordsInfo, Optional ByVal blnTerminateByPeriod As Boolean = False) As String
            Dim strCat As String
            Dim mthCat As System.Text.RegularExpressions.Match

            strCat = "(?<CATEGORY>(" & objCWInfo.AcceptPtn & "|[\p{IsKatakana}\p{IsCJKUnifiedIdeographs}]+)+[\S\s]*?)"
            If blnTerminateByPeriod Then
                strCat = strCat & "[。｡]"
            Else
                strCat = strCat & "$"
            End If

            mthCat = System.Text.RegularExpressions.Regex.Match("" & strText, strCat)
            If mthCat.Success Then
                Return mthCat.Groups("CATEGORY").Value
            End If

            Return ""
        End Function
#End Region

#Region "内部専用メソッド"
        '========================================================================================
        ' 機能      : 参照している請求項の番号を追加する
        '           : 
        ' 返り値    : なし
        '           : 
        ' 機能説明  : 自分より前の番号でなければエラーとする
        '           : 
        ' 備考      : 
        '========================================================================================
        Private Sub AddParentClaimNo(ByVal intParentNo As Integer, ByVal strText As String, ByVal lstSampledNo As List(Of Integer))
            ' lstSampledNo records every number seen, valid or not, so a repeated number is
            ' handled only once. Only numbers below this claim's own become direct parents. Any
            ' other number, including the claim's own, gives an IllegalDepend error carrying the
            ' citation text.
            If lstSampledNo.Contains(intParentNo) Then Exit Sub

            lstSampledNo.Add(intParentNo)

            If m_intClaimNo > intParentNo Then
                AddParentNo(intParentNo, True)
            Else
                m_lstErr.Add(New ClaimDependErr(ClaimDependErr.CLAIM_DEPEND_ERR_TYPE.IllegalDepend, m_intClaimNo, clsUtil_CW.GetStringFormat("不能从属于权利要求{0}。", intParentNo.ToString), strText))
            End If

        End Sub
        '========================================================================================
        ' 機能      : カテゴリを取得する
        ' 返り値    : カテゴリ
        ' 機能説明  :
        ' 備考      :
        '========================================================================================
        Private Function GetCategory(ByVal strText As String) As String
            Dim lstCat As List(Of String)
            Dim mthCat As System.Text.RegularExpressions.Match
            Dim strText2 As String

            ' A period directly before a closing bracket becomes a full-width space so that it
            ' does not end the text. Everything after a period that is followed later by a 【化
            ' block is dropped.
            strText2 = System.Text.RegularExpressions.Regex.Replace("" & strText, "[。｡](\s*[\)）\]］}｝])", "　$1")
            strText2 = System.Text.RegularExpressions.Regex.Replace("" & strText2, "([。｡])[\s\S]*?【化\d[\S\s]*$", "$1")

            lstCat = New List(Of String)

            mthCat = System.Text.RegularExpressions.Regex.Match("" & strText2, "权利要求?书?[ 　]*(?<NUMS>\(?\d+((乃至|[，,、､和的或与至到及～‐－―\-])(权利要求?书?[ 　]*)?\d+)*\)?)?.*?(?<OF>所述的?|的|前記|上記|前述|上述|当該|该|該)(?<CAT>[^\s\.｡,:;･．。、，：；・]+)")
            If mthCat.Success Then
                Dim strCat As String = mthCat.Groups("CAT").Value
                If mthCat.Groups("OF").Value = "的" Then
                    Dim mth2 As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match("" & strCat, "所述的?(.+)$")
                    If mth2.Success Then
                        strCat = mth2.Groups(1).Value
                        lstCat.Insert(0, strCat)
                    End If
                End If
            End If
            ' Sets m_blnCategoryFixed to False whatever the outcome. A category is taken from the
            ' citation only when the link word is a bare 的 with 所述 inside the captured text.
            ' Otherwise GetSubstituteCategory runs on the original strText, not on the cleaned
            ' copy.
            m_blnCategoryFixed = False
            If lstCat.Count = 0 Then
                Return GetSubstituteCategory(strText, Me.m_objCWInfo, True)
            Else
                Return lstCat(0)
            End If
        End Function
#End Region

    End Class
#End Region

#Region "上位語クラス"
    '========================================================================================
    ' クラス名      : AboveWord
    ' 機能          : 
    ' 備考          :
    '========================================================================================
    Public Class AboveWord
        ''' <summary>
        ''' Stores the claim the prefixed word was sampled from, the prefixed text that serves as
        ''' its identity in de-duplication, and the bare word. Found is carried over by Copy.
        ''' </summary>
        Private m_intTargetClaimNo As Integer
        Private m_strTargetWordWithAbove As String
        Private m_strTargetWord As String
        Private m_blnFound As Boolean = False

#Region "コンストラクタ"
        Public Sub New(ByVal intTargetClaimNo As Integer,
                       ByVal strTargetWordWithAbove As String,
                       ByVal strTargetWord As String)
            Me.m_intTargetClaimNo = intTargetClaimNo
            Me.m_strTargetWordWithAbove = strTargetWordWithAbove
            Me.m_strTargetWord = strTargetWord

        End Sub
#End Region

#Region "プロパティ"
        '========================================================================================
        ' プロパティ名      : TargetClaimNo
        ' 機能              : 
        ' Getの戻り値(型)   : Integer
        ' 機能説明          : 
        ' 備考              : 
        '========================================================================================
        Public ReadOnly Property TargetClaimNo() As Integer
            Get
                Return m_intTargetClaimNo
            End Get
        End Property
        '========================================================================================
        ' プロパティ名      : TargetWordWithAbove
        ' 機能              : 
        ' Getの戻り値(型)   : String
        ' 機能説明          : 
        ' 備考              : 
        '========================================================================================
        Public ReadOnly Property TargetWordWithAbove() As String
            Get
                Return m_strTargetWordWithAbove
            End Get
        End Property
        '========================================================================================
        ' プロパティ名      : TargetWord
        ' 機能              : 
        ' Getの戻り値(型)   : String
        ' 機能説明          : 
        ' 備考              : 
        '========================================================================================
        Public ReadOnly Property TargetWord() As String
            Get
                Return m_strTargetWord
            End Get
        End Property
        '========================================================================================
        ' プロパティ名      : Found
        ' 機能              : 
        ' Getの戻り値(型)   : Boolean
        ' 機能説明          : 
        ' 備考              : 
        '========================================================================================
        Public Property Found() As Boolean
            Set(ByVal blnFound As Boolean)
                m_blnFound = blnFound
            End Set
            Get
                Return m_blnFound
            End Get
        End Property
#End Region

#Region "メソッド"
        ''' <summary>
        ''' Propagation in GetClaimDependInfo adds copies, so each claim's list holds its own
        ''' objects, and setting Found on one of them leaves the others unchanged.
        ''' </summary>
        Public Function Copy() As AboveWord
            Dim _aw As New AboveWord(Me.m_intTargetClaimNo, Me.m_strTargetWordWithAbove, Me.m_strTargetWord)
            _aw.Found = Me.m_blnFound
            Return _aw
        End Function
#End Region

    End Class
#End Region

#Region "For DataGridView Comaprer Class"
    ''' <summary>
    ''' IComparer for DataGridView row sorting. Cell 0 holds the word and cell 1 a count, which is
    ''' converted to Integer.
    ''' </summary>
    Public Class dgvWordsComparer
        Implements System.Collections.IComparer

        Private m_comp As System.Collections.Comparer
        Private m_typSort As SORT_TYPE

        '========================================================================================
        ' メンバ名      : クラスコンストラクタ
        ' 機能          : パラメータの初期化
        ' 返り値        : なし
        ' 機能説明      :
        ' 備考          :
        '========================================================================================
        Public Sub New(ByVal typSort As SORT_TYPE)
            m_comp = New System.Collections.Comparer(System.Globalization.CultureInfo.CurrentCulture)
            m_typSort = typSort
        End Sub
        '========================================================================================
        ' メソッド名    : Compare
        ' 機能          : 行を比較する
        ' 返り値        : 比較結果
        ' 機能説明      :
        ' 備考          :
        '========================================================================================
        Public Function Compare(ByVal r1 As Object, ByVal r2 As Object) As Integer Implements System.Collections.IComparer.Compare
            ' Builds a word order first. Both words are stripped of their ordinal by
            ' GetWordWithoutOrdinal, with strOrd1 and strOrd2 passed along. For Reverse they are
            ' then passed through GetReverseString, and finally compared as strings. Equal words
            ' are ordered by ConvOrdinalToNumber of the ordinals, then by the ordinal strings
            ' themselves. Length and Count override this order and fall back to it only on ties.
            Dim intCount1 As Integer
            Dim intCount2 As Integer
            Dim intOrder As Integer = 0
            Dim intRet As Integer = 0
            Dim intLenOrder As Integer = 0
            Dim intCompareOrder As Integer = 0
            Dim rw1, rw2 As System.Windows.Forms.DataGridViewRow
            Dim strOrd1 As String = ""
            Dim strOrd2 As String = ""
            Dim intOrdinal1 As Integer
            Dim intOrdinal2 As Integer

            rw1 = CType(r1, System.Windows.Forms.DataGridViewRow)
            rw2 = CType(r2, System.Windows.Forms.DataGridViewRow)
            Dim strWord1 As String = CStr("" & rw1.Cells(0).Value)
            Dim strWord2 As String = CStr("" & rw2.Cells(0).Value)

            intCount1 = CType("" & rw1.Cells(1).Value, Integer)
            intCount2 = CType("" & rw2.Cells(1).Value, Integer)

            ' Length and count differences are taken before the ordinal is removed, so Length
            ' sorting uses the full cell text.
            intLenOrder = strWord1.Length - strWord2.Length
            intCompareOrder = intCount1 - intCount2

            strWord1 = clsPatStory_Common_CW_BL.GetWordWithoutOrdinal(strWord1, strOrd1)
            strWord2 = clsPatStory_Common_CW_BL.GetWordWithoutOrdinal(strWord2, strOrd2)

            If Me.m_typSort = SORT_TYPE.Reverse Then
                strWord1 = clsUtil_CW.GetReverseString(strWord1)
                strWord2 = clsUtil_CW.GetReverseString(strWord2)
            End If
            If strWord1 > strWord2 Then
                intRet = 1
            ElseIf strWord1 < strWord2 Then
                intRet = -1
            Else
                intOrdinal1 = ConvOrdinalToNumber(strOrd1)
                intOrdinal2 = ConvOrdinalToNumber(strOrd2)
                If intOrdinal1 > intOrdinal2 Then
                    intRet = 1
                ElseIf intOrdinal1 < intOrdinal2 Then
                    intRet = -1
                Else
                    If strOrd1 > strOrd2 Then
                        intRet = 1
                    ElseIf strOrd1 < strOrd2 Then
                        intRet = -1
                    End If
                End If
            End If

            Select Case Me.m_typSort
                Case SORT_TYPE.Length
                    ' Negated so that longer words come first: lengths 3 and 2 give 1, negated to
                    ' -1, which places the 3-character word first. Count keeps its ascending
                    ' order.
                    intOrder = 0 - intLenOrder
                Case SORT_TYPE.Count
                    intOrder = intCompareOrder
            End Select

            If intOrder = 0 Then
                intOrder = intRet
            End If

            Return intOrder
        End Function

        ''' <summary>
        ''' Maps an ordinal to a sort number. Empty gives 0, so among equal words those without an
        ''' ordinal come first. Otherwise the first digit run gives its value, or Integer.MaxValue
        ''' if it does not fit in an Integer. Failing that, the first of 一 to 十 gives 1 to 10, so
        ''' "第十二" gives 10 and "第二十" gives 2. Anything else gives Integer.MaxValue.
        ''' </summary>
        Private Function ConvOrdinalToNumber(ByVal strOrdinal) As Integer
            Dim intRet As Integer = 0
            If strOrdinal = "" Then Return 0
            Dim match1 As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match("" & strOrdinal, "\d+")
            If match1.Success Then
                If Integer.TryParse(match1.Value, intRet) Then Return intRet
                Return Integer.MaxValue
            End If
            match1 = System.Text.RegularExpressions.Regex.Match("" & strOrdinal, "[一二三四五六七八九十]")
            If match1.Success Then
                Dim strWk As String = "" & match1.Value
                If strWk = "一" Then
                    intRet = 1
                ElseIf strWk = "二" Then
                    intRet = 2
                ElseIf strWk = "三" Then
                    intRet = 3
                ElseIf strWk = "四" Then
                    intRet = 4
                ElseIf strWk = "五" Then
                    intRet = 5
                ElseIf strWk = "六" Then
                    intRet = 6
                ElseIf strWk = "七" Then
                    intRet = 7
                ElseIf strWk = "八" Then
                    intRet = 8
                ElseIf strWk = "九" Then
                    intRet = 9
                ElseIf strWk = "十" Then
                    intRet = 10
                Else
                    intRet = Integer.MaxValue
                End If
                Return intRet
            Else
                Return Integer.MaxValue
            End If
        End Function
    End Class
#End Region

End Class

' Parses the claims and summary text of a patent document into PSItemData items and can also
' record format warnings in a DataCheck. ClaimData and SummaryData do all their work in their
' constructors. First they strip tags, trim and HTML-decode the text, then classify it with
' CheckTokuJitsuKeyWord, resolve a document title, and split the text into items. ClaimData splits
' at numbered lines such as "1." and, when checking, verifies that the numbers run 1, 2, 3 in
' order. SummaryData extracts the subject, the method and the selected figure, and checks the
' overall length. PSItemData stores one item, normalises its number and collects bracket words for
' later bracket checks.
Option Strict On
Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports System.Web

Partial Public Class clsPatStory_DocCommon_CW
    Partial Public Class SpecificationData
    End Class

    ''' <summary>
    ''' Parsed claims section; every result is fixed by the constructor and exposed only through
    ''' read-only properties.
    ''' </summary>
    Public Class ClaimData
        Private m_strDocTitle As String = ""
        ''' <summary>
        ''' Set to the simple CLAIM document name only when no title item name is found; otherwise
        ''' it stays "".
        ''' </summary>
        Private m_strDocTitleTMP As String = ""
        Private m_lstItemData As List(Of PSItemData)
        Private m_typTokuJitsu As TOKU_JITSU_TYPE = TOKU_JITSU_TYPE.None
        ''' <summary>
        ''' Stays Nothing unless the constructor is called with blnChkDoc True, so CheckResult is
        ''' Nothing otherwise.
        ''' </summary>
        Private m_dtc As DataCheck = Nothing
        ''' <summary>
        ''' Cleaned text after tag removal and decoding; all match offsets below refer to this
        ''' string.
        ''' </summary>
        Private m_strText As String = ""

        Public Sub New(strText As String, Optional blnChkDoc As Boolean = False,
                       Optional lstNGWords As List(Of String) = Nothing)
            GetClaimItemData(strText, blnChkDoc, lstNGWords)
        End Sub

        Public ReadOnly Property TokuJitsuType() As TOKU_JITSU_TYPE
            Get
                Return m_typTokuJitsu
            End Get
        End Property

        Public ReadOnly Property ClaimList() As List(Of PSItemData)
            Get
                Return m_lstItemData
            End Get
        End Property

        Public ReadOnly Property Title() As String
            Get
                Return m_strDocTitle
            End Get
        End Property

        Public ReadOnly Property TitleTmp() As String
            Get
                Return m_strDocTitleTMP
            End Get
        End Property

        Public ReadOnly Property CheckResult() As DataCheck
            Get
                Return m_dtc
            End Get
        End Property

        Public ReadOnly Property Text() As String
            Get
                Return m_strText
            End Get
        End Property

        ''' <summary>
        ''' Fills every ClaimData field from the raw text; the sequence check only writes warnings,
        ''' while the claim list is always built from every number match.
        ''' </summary>
        Private Sub GetClaimItemData(strText As String, blnChkDoc As Boolean,
                                     lstNGWords As List(Of String))
            Const CLAIM_NO As String = "CLAIM_NO"
            Dim mat As Match
            Dim matches As MatchCollection
            Dim lstCompNo As New List(Of String)
            Dim strClaimNo As String
            Dim strOK As String
            Dim htNames As Hashtable = Nothing
            Dim blnIsTokkyo As Boolean
            Dim strEndText As String
            Dim intIndex As Integer
            Dim strItemName As String = ""
            Dim intNo As Integer
            Dim intCurClaimNo As Integer
            Dim strCurClaimNo As String
            Dim strNewLinePattern As String

            Dim closedPattern As String
            Dim mattchs As MatchCollection
            Dim mat1 As Match

            Dim lstClaim As New List(Of PSItemData)
            Dim psi As PSItemData = Nothing
            Dim intClaimIndex As Integer

            ' Decoding runs after tag removal, so an entity such as &lt; turns into a literal
            ' character only once tags are already gone.
            strText = clsUtil_CW.RemoveTextTag(strText, True)
            strText = HttpUtility.HtmlDecode(clsUtil_CW.TrimMultiLine(strText))
            m_strText = strText

            '特許/実用判定
            m_typTokuJitsu = CheckTokuJitsuKeyWord("CLAIM", strText)
            ' Selects the patent or utility-model variant of DataCheck and of the item-name table.
            blnIsTokkyo = IsTokkyoType(m_typTokuJitsu)

            '書類名
            strItemName = GetDocTitle("CLAIM", strText, m_strDocTitle)
            ' When no item name comes back, the generic CLAIM name is used for item checking and
            ' is also kept as TitleTmp.
            If strItemName = "" Then
                strItemName = clsPatStory_Common_CW_BL.GetSimpleDocName("CLAIM")
                m_strDocTitleTMP = strItemName
            End If

            If blnChkDoc Then
                m_dtc = New DataCheck(blnIsTokkyo)
                htNames = ItemNameHash(blnIsTokkyo)
            End If

            ' A claim starts after a newline, optional whitespace, digits and an ASCII or
            ' full-width period, comma or ideographic comma; "\n2．" captures "2". A number on the
            ' very first line has no preceding newline and is not matched. Prefixing "" turns a
            ' Nothing text into an empty string.
            strNewLinePattern = "\n\s*(?<CLAIM_NO>\d+)[\.．,，､、]"
            matches = Regex.Matches("" & strText, strNewLinePattern)

            ' With no numbered lines, a single warning is recorded and ClaimList ends up empty.
            If matches.Count = 0 Then
                If blnChkDoc Then
                    m_dtc.AddWarn("CLAIM", "CLAIM", "权利要求的编号",
                           DataCheckWarn.CHECK_TYPE.Format, DataCheckWarn.MEDIUM_TYPE.Both,
                           DataCheckWarn.WARN_TYPE.Others,
                           "没有记载权利要求号。")
                End If
            Else
                ' Numbers must run 1, 2, 3 in order. The first break produces one warning and
                ' stops the check: "1." "2." "2." reports a duplicate because "2." is already
                ' stored, while "1." "3." reports a wrong order.
                If blnChkDoc Then
                    '開始は「1.」で始まる
                    intCurClaimNo = 0
                    For Each mat In matches
                        strClaimNo = mat.Groups(CLAIM_NO).Value
                        strCurClaimNo = mat.Value.Trim
                        If Not Integer.TryParse(strClaimNo, intNo) OrElse intNo <> intCurClaimNo + 1 Then
                            ' lstCompNo stores the trimmed heading with its punctuation, so "2."
                            ' and "2，" do not count as duplicates.
                            If lstCompNo.Contains(strCurClaimNo) Then
                                strOK = clsUtil_CW.GetStringFormat("""{0}""被输入为多数。", strCurClaimNo)
                            Else
                                strOK = clsUtil_CW.GetStringFormat("{0}的顺序不正确。", strCurClaimNo)
                            End If
                            strOK = clsUtil_CW.GetStringFormat("{0}" & vbCrLf & "（中断以后的顺序检查。）", strOK)
                            ' The warning key joins CLAIM and the claim number with a tab.
                            m_dtc.AddWarn("CLAIM", "CLAIM" & vbTab & strClaimNo, strCurClaimNo,
                                          DataCheckWarn.CHECK_TYPE.Format,
                                          DataCheckWarn.MEDIUM_TYPE.Both,
                                          DataCheckWarn.WARN_TYPE.Others,
                                          strOK)
                            Exit For
                        Else
                            lstCompNo.Add(strCurClaimNo)
                            intCurClaimNo = intCurClaimNo + 1
                        End If
                    Next
                End If
            End If

            '項目をチェックする
            GetItemData("CLAIM", "DOC_CLAIM", strItemName,
                                    strText, m_dtc, lstNGWords)

            '項目内容を取り出す
            '改行をパターンから除く
            Const NEW_LINE_PATTERN As String = "\r\n|\r|\n"
            ' Runs whether or not checking is on and after any check break, so each match becomes
            ' one claim.
            For Each mat In matches
                'マーチしたテキストをbufer
                strOK = mat.Value
                ' Line breaks are dropped from the heading, so "\n3．" is stored as the item name
                ' "3．".
                strOK = Regex.Replace("" & strOK, NEW_LINE_PATTERN, "")

                strClaimNo = mat.Groups(CLAIM_NO).Value
                ' Mid is 1-based, so Index + Length + 1 is the first character after the heading;
                ' a match at index 10 with length 3 starts the body at Mid position 14.
                intClaimIndex = mat.Index + mat.Length + 1

                '次の請求項の直前まで（最終項目の場合は、終端まで）
                If mat.NextMatch.Success Then
                    ' The body runs up to the next match, which begins with its own newline; with
                    ' the next match at 40, 40 - 10 - 3 = 27 characters are taken.
                    intIndex = mat.NextMatch.Index - mat.Index - mat.Length
                    strEndText = Mid("" & strText, intClaimIndex, intIndex)
                Else
                    ' The last claim runs to the end of the text.
                    strEndText = Mid("" & strText, intClaimIndex)
                End If
                ' A trailing marker such as "权利要求 # 2" with an optional "附属项" is cut off. Left
                ' with a length past the end returns the whole string, so after the first cut the
                ' later matches change nothing and the body ends at the earliest marker.
                closedPattern = "[\s\n　]+(权利要求)\s+\#\s+\d+(\s+附属项)*"
                mattchs = Regex.Matches("" & strEndText, closedPattern)

                If mattchs.Count > 0 Then
                    For Each mat1 In mattchs
                        strEndText = Left("" & strEndText, mat1.Index)
                    Next
                End If

                ' Item name is the heading text and the number is the captured digits.
                psi = New PSItemData("CLAIM", "DOC_CLAIM", strOK, strEndText, strClaimNo)
                lstClaim.Add(psi)
            Next
            m_lstItemData = lstClaim
        End Sub
    End Class

    ''' <summary>
    ''' Parsed summary section; as with ClaimData, the constructor does all the work and only
    ''' read-only properties expose it.
    ''' </summary>
    Public Class SummaryData
        Private m_lstItemData As List(Of PSItemData)
        Private m_strDocTitle As String = ""
        Private m_strDocTitleTMP As String = ""
        Private m_typTokuJitsu As TOKU_JITSU_TYPE = TOKU_JITSU_TYPE.None
        Private m_dtc As DataCheck = Nothing
        ''' <summary>
        ''' Set when neither a SUBJECT nor a METHOD item is found, in which case the whole text
        ''' becomes the subject.
        ''' </summary>
        Private m_blnIsPCTFormat As Boolean = False
        Private m_strSubject As String = ""
        Private m_strMethod As String = ""
        ''' <summary>
        ''' Figure number text that follows "图" in the SELECT_FIGURE item.
        ''' </summary>
        Private m_strSelectFigNo As String = ""

        Public Sub New(strText As String, Optional blnChkDoc As Boolean = False,
                       Optional lstNGWords As List(Of String) = Nothing)
            GetSummaryItemData(strText, blnChkDoc, lstNGWords)
        End Sub

        Public ReadOnly Property IsPCTFormat() As Boolean
            Get
                Return m_blnIsPCTFormat
            End Get
        End Property

        Public ReadOnly Property Title() As String
            Get
                Return m_strDocTitle
            End Get
        End Property

        Public ReadOnly Property TitleTmp() As String
            Get
                Return m_strDocTitleTMP
            End Get
        End Property

        Public ReadOnly Property TokuJitsuType() As TOKU_JITSU_TYPE
            Get
                Return m_typTokuJitsu
            End Get
        End Property

        Public ReadOnly Property Subject() As String
            Get
                Return m_strSubject
            End Get
        End Property

        Public ReadOnly Property Method() As String
            Get
                Return m_strMethod
            End Get
        End Property

        Public ReadOnly Property SelectFigNo() As String
            Get
                Return m_strSelectFigNo
            End Get
        End Property

        Public ReadOnly Property SummaryList() As List(Of PSItemData)
            Get
                Return m_lstItemData
            End Get
        End Property

        Public ReadOnly Property CheckResult() As DataCheck
            Get
                Return m_dtc
            End Get
        End Property

        Private Sub GetSummaryItemData(strText As String, blnChkDoc As Boolean,
                                       lstNGWords As List(Of String))
            Dim blnTokkyo As Boolean
            Dim blnExist As Boolean = False
            Dim blnExist1 As Boolean = False
            Dim htName As Hashtable = Nothing
            Dim strItemName As String = ""
            Dim imgNoCheck As IMAGE_NO_CHECK_LEVEL
            Dim sngLength As Single
            Dim objmatch As Match
            Dim strMethodText As String
            Dim strFigNo As String

            strText = clsUtil_CW.RemoveTextTag(strText, True)
            strText = HttpUtility.HtmlDecode(clsUtil_CW.TrimMultiLine(strText))

            m_typTokuJitsu = CheckTokuJitsuKeyWord("SUMMARY", strText)
            blnTokkyo = IsTokkyoType(m_typTokuJitsu)

            strItemName = GetDocTitle("SUMMARY", strText, m_strDocTitle)
            If strItemName = "" Then
                strItemName = clsPatStory_Common_CW_BL.GetSimpleDocName("SUMMARY")
                m_strDocTitleTMP = strItemName
            End If

            If blnChkDoc Then
                m_dtc = New DataCheck(blnTokkyo)
                htName = ItemNameHash(blnTokkyo)
            End If

            ' Items come from GetItemData, which receives m_dtc even when it is Nothing because
            ' checking is off.
            m_lstItemData = GetItemData("SUMMARY", "DOC_SUMMARY", strItemName,
                                        strText, m_dtc, lstNGWords)
            Dim psiData As PSItemData

            For Each psiData In m_lstItemData
                strMethodText = psiData.Text
                Select Case psiData.ID
                    ' Subject and method text go through the same three cleaning passes; if an ID
                    ' appears twice, the later item wins.
                    Case "SUBJECT", "METHOD"
                        strMethodText = RemoveUnnecessaryNewLine(strMethodText, False)
                        strMethodText = RemovUunnecessaryBracketLine("SUMMARY", "SUMMARY", strMethodText)
                        strMethodText = PrepareText(strMethodText, False)
                        If psiData.ID = "SUBJECT" Then
                            m_strSubject = strMethodText
                            blnExist = True
                        Else
                            m_strMethod = strMethodText
                            blnExist1 = True
                        End If
                    ' strItemName is reused here to hold the warning message, and any non-empty
                    ' value left after this branch becomes a warning. An exact "无" means no figure
                    ' and gives no warning; "图3" yields figure number "3", and text without the
                    ' "图" prefix gets the entry-missing message.
                    Case "SELECT_FIGURE"
                        strItemName = ""
                        strMethodText = Trim(strMethodText)
                        If Not Regex.IsMatch("" & strMethodText, "^" & Regex.Escape("无") & "$") Then
                            objmatch = Regex.Match("" & strMethodText, "^" & Regex.Escape("图") & "(.+)$")
                            If objmatch.Success Then
                                strFigNo = objmatch.Groups(1).Value
                                imgNoCheck = CheckImageNo(strFigNo, strItemName, "図番号")
                                ' The figure number is kept unless CheckImageNo reports Err.
                                If imgNoCheck <> IMAGE_NO_CHECK_LEVEL.Err Then
                                    m_strSelectFigNo = strFigNo
                                End If
                            Else
                                strItemName = "请输入附图符号。"
                            End If
                        End If
                        If blnChkDoc Then
                            If strItemName <> "" Then
                                m_dtc.AddWarn("SUMMARY", psiData.ID, psiData.ItemName,
                                       DataCheckWarn.CHECK_TYPE.Format, DataCheckWarn.MEDIUM_TYPE.Both,
                                   DataCheckWarn.WARN_TYPE.Others, strItemName)
                            End If
                        End If
                End Select
            Next
            ' Fallback: the full text with the title removed, cleaned the same way, becomes the
            ' subject.
            If Not blnExist AndAlso Not blnExist1 Then
                m_blnIsPCTFormat = True
                strMethodText = Replace(strText, m_strDocTitle, "")
                strMethodText = RemoveUnnecessaryNewLine(strMethodText, False)
                strMethodText = RemovUunnecessaryBracketLine("SUMMARY", "SUMMARY", strMethodText)
                strMethodText = PrepareText(strMethodText, False)
                m_strSubject = strMethodText
            End If

            If blnChkDoc Then
                ' The length check counts subject plus method after sup/sub tags and line breaks
                ' are removed, so markup and line breaks do not count.
                strMethodText = clsUtil_CW.TrimMultiLine(m_strSubject & m_strMethod)
                strMethodText = Regex.Replace("" & strMethodText, "</?su[pb](\s+[^>]*)?>", "", RegexOptions.IgnoreCase)
                strMethodText = Replace(clsUtil_CW.ConvCrLfToLf(strMethodText), vbLf, "")
                sngLength = strMethodText.Length
                ' Must be 50 to 300 characters inclusive; a 320-character text gives a warning
                ' that quotes 320.
                If sngLength < 50 OrElse sngLength > 300 Then
                    m_dtc.AddWarn("SUMMARY", "SUMMARY", "摘要",
                                  DataCheckWarn.CHECK_TYPE.Format,
                                  DataCheckWarn.MEDIUM_TYPE.Both,
                                  DataCheckWarn.WARN_TYPE.Others,
                                  clsUtil_CW.GetStringFormat("摘要，需要在{0}〜{1}个字符范围中制作。" & vbCrLf & "（{2}字符）",
                                        CStr(50), CStr(300), CStr(sngLength)))
                End If
            End If   'blnChkDoc
        End Sub
    End Class

    ''' <summary>
    ''' One claim or summary item, with its number and the bracket words found in its text.
    ''' </summary>
    Public Class PSItemData
        Private m_strDocID As String
        Private m_strID As String
        Private m_strItemName As String
        Private m_strText As String
        Private m_strNo As String
        ''' <summary>
        ''' -1 whenever No is not an integer string.
        ''' </summary>
        Private m_intNo As Integer = -1
        ''' <summary>
        ''' Starts empty; ExistWrongBracketInChild walks it recursively.
        ''' </summary>
        Private m_lstChildItem As New List(Of PSItemData)
        Private m_lstWrongBracketWord As New List(Of String)
        Private m_lstClosedBracketWord As New List(Of String)

        Public Sub New(strDocID As String, strID As String, strItemName As String, strText As String,
                       Optional strNo As String = "")
            m_strDocID = strDocID
            m_strID = strID
            m_strItemName = strItemName
            ' Bracket scanning below works on this trimmed text, not on the raw argument.
            m_strText = clsUtil_CW.TrimMultiLine(strText)
            ' Assigning through the property also sets m_intNo.
            No = strNo
            ' The item name is the first entry in the closed-bracket list.
            m_lstClosedBracketWord.Add(m_strItemName)

            Dim matItems As MatchCollection
            Dim matWrongs As MatchCollection
            Dim strWork As String = m_strText
            ' Each ITEM_PATTERN match counts as a properly closed bracket word.
            matItems = Regex.Matches("" & strWork, ITEM_PATTERN)
            Dim strPattern As String
            Dim matItem As Match
            Dim matWrong As Match

            For Each matItem In matItems
                m_lstClosedBracketWord.Add(matItem.Value)
            Next
            m_lstClosedBracketWord = m_lstClosedBracketWord.Distinct().ToList()

            ' Closed words are replaced with line feeds so only stray brackets remain. A 【 or 】
            ' together with its neighbouring run up to a comma, ideographic comma, full stop or
            ' whitespace is recorded, so "见【图1" yields "【图1".
            strWork = Regex.Replace("" & strWork, ITEM_PATTERN, vbLf)
            strPattern = "(【[^,，、。\s]*|[^,，、。\s]*】)"
            matWrongs = Regex.Matches("" & strWork, strPattern)
            For Each matWrong In matWrongs
                m_lstWrongBracketWord.Add(matWrong.Value)
            Next
            m_lstWrongBracketWord = m_lstWrongBracketWord.Distinct().ToList()
        End Sub

        Public ReadOnly Property DocID() As String
            Get
                Return m_strDocID
            End Get
        End Property

        Public ReadOnly Property ID() As String
            Get
                Return m_strID
            End Get
        End Property

        Public Property ItemName() As String
            Get
                Return m_strItemName
            End Get
            Set(ByVal Value As String)
                m_strItemName = Value
            End Set
        End Property

        Public Property Text() As String
            Get
                Return m_strText
            End Get
            Set(ByVal Value As String)
                m_strText = Value
            End Set
        End Property

        Public Property No() As String
            Get
                Return m_strNo
            End Get
            Set(ByVal Value As String)
                m_strNo = Value
                ' "03" gives 3; "" or "a" gives -1.
                If Not Integer.TryParse(m_strNo, m_intNo) Then
                    m_intNo = -1
                End If
            End Set
        End Property

        Public ReadOnly Property Number() As Integer
            Get
                Return m_intNo
            End Get
        End Property

        Public ReadOnly Property ExistWrongBracket() As Boolean
            Get
                Return m_lstWrongBracketWord.Count > 0
            End Get
        End Property

        Public ReadOnly Property ClosedBracketWordList() As List(Of String)
            Get
                Return m_lstClosedBracketWord
            End Get
        End Property

        Public ReadOnly Property WrongBracketWordList() As List(Of String)
            Get
                Return m_lstWrongBracketWord
            End Get
        End Property

        Public ReadOnly Property ChildItemList() As List(Of PSItemData)
            Get
                Return m_lstChildItem
            End Get
        End Property

        Public ReadOnly Property IsNumericNo() As Boolean
            Get
                ' True only for positive numbers, so "0" and "-2" also count as non-numeric.
                Return m_intNo > 0
            End Get
        End Property

        ''' <summary>
        ''' Plain string comparison, so "03" and "3" do not match.
        ''' </summary>
        Public Function EqualNo(strNo As String) As Boolean
            Return strNo = m_strNo
        End Function

        ''' <summary>
        ''' Depth-first search that stops at the first descendant with a stray bracket.
        ''' </summary>
        Public Function ExistWrongBracketInChild() As Boolean
            For Each psiChild As PSItemData In m_lstChildItem
                If psiChild.ExistWrongBracket OrElse psiChild.ExistWrongBracketInChild() Then
                    Return True
                End If
            Next
            Return False
        End Function
    End Class

End Class

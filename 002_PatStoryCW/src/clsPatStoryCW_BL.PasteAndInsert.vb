' Works on Word documents through Office interop: it pastes HTML into item positions, inserts
' application data, records sign/name pairs, finds which item holds the caret, and reads or cleans
' section headers. For HTML, PasteHtml can first strip sign text that follows known words. It then
' loads the HTML into a WebBrowser body and, on that control's thread, SetHtmlToClipBoard copies
' it to the clipboard. PasteClipBoardHtml places the caret, pastes, colours the result blue
' through SetPasteRangeCond, and applies m_strFontName/m_sglFonSize once before clearing the name.
' The paste steps are grouped into one custom undo record.
Option Strict Off

Imports Microsoft.Office.Interop
Imports System.Text.RegularExpressions
Imports System.Windows.Forms


Partial Public Class clsPatStoryCW_BL

    ''' <summary>
    ''' 署名者情報を追加
    ''' </summary>
    ''' <param name="lstSignNameInfo">SignNameInfoのリスト</param>
    ''' <param name="strDocID">対象のID</param>
    ''' <param name="strSign">署名</param>
    ''' <param name="strName">作成者・発明者名</param>
    ''' <param name="strOriginalSignText">元の作成者・発明者テキスト</param>
    ''' <remarks></remarks>
    Public Shared Sub AddSignName(ByVal lstSignNameInfo As List(Of SignNameInfo), _
                                  ByVal strDocID As String, _
                                  ByVal strSign As String, _
                                  ByVal strName As String, _
                                  ByVal strOriginalSignText As String)

        Dim strKeySign As String = strSign
        Dim strKeyName As String = strName
        Dim siTarget As SignNameInfo = Nothing
        ' The stored original text is the name followed by the original sign text, e.g. name "ボルト"
        ' and text "10" give "ボルト10".
        Dim strOriginalSignName As String = strName & strOriginalSignText

        ' Both sign and name must match exactly. A new entry is added only when this lookup
        ' misses, so calls through this method never create two entries for the same sign and
        ' name.
        siTarget = lstSignNameInfo.Find(Function(x) x.Sign = strKeySign And _
                                                    x.Name = strKeyName)

        '署名者情報がまだ登録されていない場合
        If siTarget Is Nothing Then
            lstSignNameInfo.Add(New SignNameInfo(strKeySign, _
                                                 strKeyName, _
                                                 strOriginalSignName, _
                                                 strDocID))
            ' Returning here keeps a freshly created entry from also going through the merge calls
            ' below.
            Exit Sub
        End If

        '署名者情報が登録されている場合
        siTarget.AddOriginalSignName(strOriginalSignName)
        siTarget.AddTargetDocID(strDocID)
    End Sub

    ''' <summary>
    ''' The range passed in is changed: it is coloured, then collapsed to its end and selected, so
    ''' the caret ends up right after the pasted text and the caller's range is left empty.
    ''' </summary>
    Public Shared Sub SetPasteRangeCond(ByVal rng As Word.Range, _
                               Optional ByVal clr As Word.WdColorIndex = Word.WdColorIndex.wdBlue)

        With rng
            ' Colour is applied before Collapse, because after collapsing the range has no
            ' characters left to colour.
            .Font.ColorIndex = clr

            .Collapse(Word.WdCollapseDirection.wdCollapseEnd)
            .Select()
        End With
    End Sub

    ''' <summary>
    ''' Scans every field in the document and stops at the first AUTONUM-type field, leaving it
    ''' selected so the user can see it. Other field types are ignored, and a document with no
    ''' fields returns False.
    ''' </summary>
    Public Shared Function ExistUnavailableFields(ByVal oDoc As Word.Document) As Boolean

        Dim ofd As Word.Field

        For Each ofd In oDoc.Fields
            Select Case ofd.Type
                Case Word.WdFieldType.wdFieldAutoNum, _
                     Word.WdFieldType.wdFieldAutoNumLegal, _
                     Word.WdFieldType.wdFieldAutoNumOutline
                    '通常条番号を表す「AUTONUM」フィールドを選択
                    '（段落番号を表す「LISTNUM」フィールドは選択される場合とされないケースあり）
                    ofd.Select()
                    Return True
            End Select
        Next

        Return False
    End Function

    ''' <summary>
    ''' Returns True as soon as the range contains any field at all, selecting that first field.
    ''' Returns False only when rng.Fields is empty.
    ''' </summary>
    Public Shared Function ExistFields(ByVal rng As Word.Range) As Boolean

        Dim ofd As Word.Field

        For Each ofd In rng.Fields
            ofd.Select()
            Return True
        Next

        Return False
    End Function

    ''' <summary>
    ''' Resolves the item under the caret from the selection's start position. The claim range is
    ''' checked first, then each specification item in list order. Returns "" when the caret lies in
    ''' none of them.
    ''' </summary>
    Public Shared Function GetItemIDByCarret(ByVal oWin As Word.Window) As String

        Dim strItemID As String = ""
        Dim oDocRng As New clsPatStoryCW_BL.DocRange(oWin, False)
        Dim orngTarget As Word.Range
        Dim oSel As Word.Selection
        Dim orng As Word.Range
        Dim lngStart_Ori As Integer

        oSel = oWin.Selection
        orng = oSel.Range
        ' Only the selection start counts, so a selection that spans two items is attributed to
        ' the item where it begins.
        lngStart_Ori = orng.Start

        '請求の範囲
        orngTarget = oDocRng.GetDocRange("CLAIM", _
                                         ItemRangeInfo.RANGE_TYPE.All, _
                                         False, _
                                         False, _
                                         clsPatStory_DocCommon_CW.TOKU_JITSU_TYPE.None, _
                                         Nothing)

        If Not orngTarget Is Nothing Then
            If IsCarretInItem(orngTarget, lngStart_Ori) = True Then
                strItemID = "CLAIM"
            End If
        End If

        If strItemID = "" Then

            '請求の範囲の後のセクション
            Dim oSpecItmInfo As ItemRangeInfo = oDocRng.SpecItemRangeList.Find( _
                Function(x As ItemRangeInfo) IsCarretInItem(x.ItemRange, lngStart_Ori) = True)

            If Not oSpecItmInfo Is Nothing Then
                strItemID = oSpecItmInfo.ID
            End If

        End If

        Return strItemID
    End Function

    ''' <summary>
    ''' Htmlを貼り付け
    ''' </summary>
    ''' <param name="oWin">Word.Winow</param>
    ''' <param name="wbWork">HTML化に使用したWebBrowser</param>
    ''' <param name="strHtml">HTML</param>
    ''' <param name="blnAddTargetItem">貼り付け対象項目を追加する場合、true</param>
    ''' <remarks></remarks>
    Public Shared Sub PasteHtml(ByVal oWin As Word.Window, _
                                ByVal wbWork As WebBrowser, _
                                ByVal strHtml As String, _
                                ByVal blnAddTargetItem As Boolean, _
                                ByVal rbn As rbnCW, _
                                Optional ByVal strTargetID As String = "", _
                                Optional ByVal blnRemoveSign As Boolean = False)


        'Wordの段落テキストがHTMLの場合
        'wbWork.Document.Write(strHtml)を実行しても<p>タグは自動的に除去される

        'HtmlElementでHTMLを設定
        Dim OBJ_HTML_BODY As HtmlElement

        ' When signs are removed, the HTML is stripped of tags to get plain text, sign words are
        ' found in that text, and each word+sign occurrence in the HTML is replaced by the word
        ' alone, even when tags fall between its characters.
        If blnRemoveSign Then
            ' Concatenating with "" turns a Nothing HTML string into an empty string before the
            ' regex runs.
            Dim strOutText As String = Regex.Replace(("" & strHtml), TAG_PTN, "")
            Dim claimWords = New clsPatStory_Common_CW_BL.ClaimWordsInfo(True)
            Dim signWordList As List(Of clsPatStory_Common_CW_BL.SignWord)

            signWordList = clsPatStory_DocCommon_CW.GetSignListFromDocTextC(strOutText, claimWords, True, oWin, rbn, Nothing)

            Dim dicSignText As IEnumerable(Of KeyValuePair(Of String, String)) _
                = signWordList.Select(Function(x) New KeyValuePair(Of String, String)(x.Word, x.Sign)).Distinct
            ' Longest words go first, so a long word such as "第1ボルト"+"10" is replaced before the
            ' shorter "ボルト"+"10" could match inside it.
            dicSignText = dicSignText.OrderByDescending(Function(x) x.Key.Length)

            For Each item In dicSignText
                Dim keyTextPtn As String = item.Key
                Dim valueText As String = item.Value
                Dim keyTextWithTagPtn As String = GetWordPtnIncludeTag(keyTextPtn & valueText)
                ' The whole match, including any tags between the characters, is replaced by the
                ' bare word. For "ボ<b>ルト</b>10" this leaves "ボルト" and drops the tags inside the
                ' match.
                strHtml = Regex.Replace(("" & strHtml), keyTextWithTagPtn, keyTextPtn)
            Next
        End If

        'HTMLを設定
        OBJ_HTML_BODY = wbWork.Document.Body
        OBJ_HTML_BODY.InnerHtml = strHtml

        ' Control.Invoke runs the copy and paste synchronously on the thread that owns the
        ' WebBrowser, where its ExecCommand calls are made.
        wbWork.Invoke(New Action(Of Word.Window, WebBrowser, Boolean, String)( _
                                 AddressOf SetHtmlToClipBoard), _
                                 oWin, wbWork, blnAddTargetItem, strTargetID)

    End Sub

    ''' <summary>
    ''' Strict overlap test: ranges that only touch do not intersect. For example, rng1 0–5 and rng2
    ''' 5–9 give 5 &gt; 5, which is False. A Nothing argument also returns False.
    ''' </summary>
    Public Shared Function IntersectRange(ByVal rng1 As Word.Range, _
                                          ByVal rng2 As Word.Range) As Boolean
        If rng1 Is Nothing OrElse rng2 Is Nothing Then Return False

        Return rng1.End > rng2.Start AndAlso rng2.End > rng1.Start
    End Function

    ''' <summary>
    ''' Returns the overlap as a copy of rng1, so neither input is changed. For example, 10–30 and
    ''' 20–40 give 20–30. Returns Nothing when IntersectRange is False.
    ''' </summary>
    Public Shared Function GetIntersectRange(ByVal rng1 As Word.Range, _
                                             ByVal rng2 As Word.Range) As Word.Range
        If IntersectRange(rng1, rng2) Then
            Dim rng As Word.Range = rng1.Duplicate
            Dim intStart As Integer = Math.Max(rng1.Start, rng2.Start)
            Dim intEnd As Integer = Math.Min(rng1.End, rng2.End)

            rng.SetRange(intStart, intEnd)
            Return rng
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Builds a regex that matches the text even when tags appear after any character. Each
    ''' character is escaped and followed by "(TAG_PTN)*", so "AB" becomes "A(TAG_PTN)*B(TAG_PTN)*"
    ''' and tags after the last character are consumed too.
    ''' </summary>
    Private Shared Function GetWordPtnIncludeTag(ByVal strText As String) As String

        Dim strRes As String = ""
        Dim i As Integer

        ' Mid is 1-based, so i runs from 1 to the length and takes one character at a time.
        For i = 1 To strText.Length

            'その文字パターン（正規表現用にEscape）を追加
            strRes &= Regex.Escape(Mid(strText, i, 1))

            '0回以上のタグパターンを追加
            strRes &= "(" & TAG_PTN & ")*"

        Next i

        Return strRes
    End Function


    ''' <summary>
    ''' SelectAll must come before Copy so the entire body reaches the clipboard; the Word paste
    ''' then relies on that clipboard content. This replaces whatever the clipboard held before.
    ''' </summary>
    Private Shared Sub SetHtmlToClipBoard(ByVal oWin As Word.Window, _
                                       ByVal wbWork As WebBrowser, _
                                       ByVal blnAddTargetItem As Boolean, _
                                       ByVal strTargetID As String)

        'HtmlElementを全選択
        wbWork.Document.ExecCommand("SelectAll", False, Nothing)

        'HtmlElementをクリップボードにコピー
        wbWork.Document.ExecCommand("Copy", False, Nothing)

        'Wordにクリップボードの内容を貼り付け
        PasteClipBoardHtml(oWin, blnAddTargetItem, strTargetID)

    End Sub

    Private Shared Sub PasteClipBoardHtml(ByVal oWin As Word.Window, _
                                  ByVal blnAddTargetItem As Boolean, _
                                  Optional ByVal strTargetID As String = "")

        Dim oURec As Word.UndoRecord = oWin.Application.UndoRecord
        ' Everything up to EndCustomRecord becomes one undo step. The Finally block also closes
        ' the record when an early Exit Sub leaves the Try.
        oURec.StartCustomRecord("clsPatStoryW_BL.PasteClipBoardHtml")

        Try

            Dim lngStart, lngEnd As Integer
            Dim orng, OWorkRng As Word.Range
            Dim oSel, oSel2 As Word.Selection

            ' When True, the caret is first moved to a new paragraph at the end of the target
            ' item. When False, the paste happens at the current selection.
            If blnAddTargetItem Then

                '貼り付け対象項目を追加

                Dim oDocRng As New DocRange(oWin, False)
                Dim strItemID As String = strTargetID
                Dim oStepRng As Word.Range

                Select Case strItemID
                    Case ""
                        'ヒットなし
                        Exit Sub
                    Case "CLAIM"

                        '請求の範囲の最終段落

                        '通常のテキスト段落の範囲
                        Dim rngBase As Word.Range = Nothing
                        Dim lstAllItem As List(Of ItemRangeInfo) = oDocRng.ALLDocRng

                        ' Only the first item's NameRange is used as the base. An empty ALLDocRng
                        ' leaves rngBase as Nothing.
                        For Each aii As ItemRangeInfo In lstAllItem
                            If rngBase Is Nothing Then
                                rngBase = aii.NameRange.Duplicate
                                Exit For
                            End If
                        Next

                        oStepRng = oDocRng.GetDocRange("CLAIM", _
                                                       ItemRangeInfo.RANGE_TYPE.All, _
                                                       True, _
                                                       False, _
                                                       clsPatStory_DocCommon_CW.TOKU_JITSU_TYPE.None, _
                                                       rngBase)

                        ' Without an anchor range for the claim item nothing is pasted; the undo
                        ' record is still closed.
                        If oStepRng Is Nothing Then
                            Exit Sub
                        End If

                        '請求の範囲名のみの場合は貼付位置にパラグラフを挿入
                        oDocRng = New DocRange(oWin, False)

                        Dim oClaimNameRng As Word.Range = oDocRng.GetDocRange("CLAIM", _
                                                                              ItemRangeInfo.RANGE_TYPE.Text, _
                                                                              False, _
                                                                              False, _
                                                                              clsPatStory_DocCommon_CW.TOKU_JITSU_TYPE.None, _
                                                                              Nothing)

                        If Not oClaimNameRng Is Nothing Then

                            '請求の範囲テキストが存在する場合

                            Dim strClaimText As String = "" & oClaimNameRng.Text
                            Dim ptnParaEnd As String = "\r+$"

                            ' A new paragraph is added only when the claim text does not already
                            ' end in carriage returns. Otherwise the paste goes at the end of
                            ' oStepRng as it is.
                            If Not Regex.IsMatch(strClaimText, ptnParaEnd) Then

                                oStepRng.InsertParagraphAfter()
                                ' Move by one paragraph collapses the range and steps it into the
                                ' paragraph just inserted.
                                oStepRng.Move(Word.WdUnits.wdParagraph)

                            End If


                        End If

                    Case Else
                        '明細書(発明の説明・特許請求の範囲を除いたアイテム)の最終段落

                        Dim rngBase As Word.Range = Nothing
                        Dim lstAllItem As List(Of ItemRangeInfo) = oDocRng.ALLDocRng

                        For Each aii As ItemRangeInfo In lstAllItem
                            If rngBase Is Nothing Then
                                rngBase = aii.NameRange.Duplicate
                                Exit For
                            End If
                        Next

                        '発明の説明ベース
                        Dim rngSpecText As Word.Range = oDocRng.GetDocRange("SPECIFICATION", _
                                                                            ItemRangeInfo.RANGE_TYPE.All, _
                                                                            True, _
                                                                            False, _
                                                                            clsPatStory_DocCommon_CW.TOKU_JITSU_TYPE.None, _
                                                                            rngBase)

                        ' The specification base range must exist; when it is Nothing the paste is
                        ' abandoned.
                        If rngSpecText Is Nothing Then
                            Exit Sub
                        End If

                        oDocRng = New DocRange(oWin, False)

                        oStepRng = oDocRng.GetSpecItemRange(strTargetID, _
                                                            ItemRangeInfo.RANGE_TYPE.All, _
                                                            True, _
                                                            Nothing)

                        If oStepRng Is Nothing Then

                            'セクションの前にセクションが存在しない場合

                            oDocRng = New DocRange(oWin, False)

                            ' Fallback lookup with the third argument False. If both lookups
                            ' return Nothing, nothing is pasted.
                            oStepRng = oDocRng.GetSpecItemRange(strTargetID, _
                                                    ItemRangeInfo.RANGE_TYPE.All, _
                                                    False, Nothing)

                            If oStepRng Is Nothing Then
                                Exit Sub
                            End If

                        End If

                        'パラグラフの挿入

                        oStepRng.InsertParagraphAfter()
                        oStepRng.Move(Word.WdUnits.wdParagraph)

                End Select

                ' The collapsed copy is selected so the code below, which reads only
                ' oWin.Selection, pastes at the end of the step range.
                OWorkRng = oStepRng.Duplicate
                OWorkRng.Collapse(Word.WdCollapseDirection.wdCollapseEnd)
                OWorkRng.Select()

            End If

            oSel = oWin.Selection
            orng = oSel.Range
            Dim oParagraphs As Word.Paragraphs = oSel.Paragraphs

            Dim blnExistPara As Boolean = False

            ' Looks only at the first paragraph of the selection, trimmed to end at the caret. For
            ' example, a paragraph starting at 100 with the caret at 100 yields empty text, so
            ' blnExistPara stays False.
            For Each opara As Word.Paragraph In oParagraphs
                Dim ordjg As Word.Range = opara.Range
                ordjg.End = orng.Start
                If ordjg.Text <> "" Then
                    blnExistPara = True
                End If
                Exit For '先頭の段落だけ調べれば良い
            Next

            ' When the caret is at the very start of its paragraph, a full-width space is inserted
            ' and the caret is put after it, so the paste follows that character.
            If Not blnExistPara Then
                orng.Text = "　"
                orng.Collapse(Word.WdCollapseDirection.wdCollapseEnd)
                orng.Select()
            End If


            oSel2 = oWin.Selection
            ' lngStart is taken after the optional space, and lngEnd is the caret position after
            ' the paste, so lngStart–lngEnd covers exactly the pasted content.
            lngStart = oSel2.Start
            ' The pasted content takes on the surrounding formatting while keeping emphasis such
            ' as bold and italic.
            oSel2.PasteAndFormat(Word.WdRecoveryType.wdFormatSurroundingFormattingWithEmphasis)
            oSel = oWin.Selection
            lngEnd = oSel.Start

            OWorkRng = oSel.Range
            OWorkRng.SetRange(lngStart, lngEnd)
            SetPasteRangeCond(OWorkRng, Word.WdColorIndex.wdBlue)

            ' SetPasteRangeCond collapsed OWorkRng, so the range is set again before the font is
            ' changed. Clearing the name makes the override apply to this paste only; the size
            ' field is not reset.
            If m_strFontName <> "" Then
                OWorkRng.SetRange(lngStart, lngEnd)

                OWorkRng.Font.Name = m_strFontName
                OWorkRng.Font.Size = m_sglFonSize
                m_strFontName = ""
            End If

            lngEnd = OWorkRng.End
        Finally
            oURec.EndCustomRecord()
        End Try


    End Sub

    ''' <summary>
    ''' Treats a caret just past an item's visible text as still inside it. The end is pushed
    ''' forward one character at a time while TrimMultiLine of the widened text still equals that of
    ''' the original. The result is Start &lt;= caret &lt; widened end.
    ''' </summary>
    Private Shared Function IsCarretInItem(ByVal rngTarget As Word.Range, _
                                           ByVal intStart As Integer) As Boolean
        If rngTarget Is Nothing Then Return False

        '段落無視のレンジによる対象取得
        Dim strTextWk As String = clsUtil_CW.TrimMultiLine(rngTarget.Text)
        Dim rngWork As Word.Range = rngTarget.Duplicate
        Dim intEnd As Integer = rngWork.End

        Do
            ' Word clamps End at the end of the story. The End >= intEnd + 1 check therefore stops
            ' the loop there instead of repeating forever.
            rngWork.End = intEnd + 1
            If clsUtil_CW.TrimMultiLine(rngWork.Text) = strTextWk _
            AndAlso rngWork.End >= intEnd + 1 Then

                intEnd += 1
            Else
                Exit Do
            End If
        Loop

        Return rngTarget.Start <= intStart AndAlso intEnd > intStart
    End Function

    ''' <summary>
    ''' Writes one item's text from aii.ItemTextDic into the application part of the document and
    ''' colours it blue. It does nothing when the key is missing or its text is blank after
    ''' TrimMultiLine.
    ''' </summary>
    Private Shared Sub InsertAppData(ByVal oWin As Word.Window, ByVal aii As AppItemInfo, ByVal strItemID As String)

        Dim oDocRng As DocRange
        Dim lstItemRng As List(Of ItemRangeInfo)
        Dim rngItem As ItemRangeInfo

        Dim strSubItemID As String

        Dim dicText As Dictionary(Of String, String)

        dicText = aii.ItemTextDic
        If dicText.ContainsKey(strItemID) = False Then Exit Sub


        '貼付け対象としている情報の取得

        Dim strTarget As String = dicText(strItemID)

        If clsUtil_CW.TrimMultiLine(strTarget) = "" Then Exit Sub

        strSubItemID = strItemID
        '項目ID(LETTER_NO)ならサブ項目名をつける
        If strItemID = "LETTER_NO" Then strSubItemID = "DOC_LIST"

        '貼付位置補正用データ
        Dim lstOrder As List(Of String) = aii.ItemOrderList

        '貼付先情報
        oDocRng = New DocRange(oWin, False)
        lstItemRng = oDocRng.AppItemRangeList
        rngItem = lstItemRng.Find(Function(x As ItemRangeInfo) x.ID = strSubItemID)

        Dim strPutData As String = strTarget
        Dim rngPoint As Word.Range = Nothing

        If rngItem Is Nothing Then

            Dim idxT As Integer
            Dim rngBase As Word.Range = Nothing

            ' When the item has no range, the search walks the order list backwards from the
            ' item's own position. For example, with order [A, B, C, DOC_LIST], if DOC_LIST and C
            ' are absent but B exists, the text goes after B. An ID not in the list gives -1 and
            ' skips the search.
            idxT = lstOrder.FindIndex(Function(x As String) x = strSubItemID)
            If idxT >= 0 Then
                For i As Integer = idxT To 0 Step -1

                    Dim keyItemID As String = lstOrder(i)
                    Dim rngItemWk As ItemRangeInfo

                    rngItemWk = lstItemRng.Find(Function(x As ItemRangeInfo) x.ID = keyItemID)
                    If Not rngItemWk Is Nothing Then
                        rngBase = rngItemWk.ItemRange
                        Exit For
                    End If

                Next
            End If

            ' When no earlier item exists, the name range of the APPLICATION item is used as the
            ' anchor.
            If rngBase Is Nothing Then
                rngBase = oDocRng.GetDocRange("APPLICATION", _
                                              ItemRangeInfo.RANGE_TYPE.Name, _
                                              False, False, _
                                              clsPatStory_DocCommon_CW.TOKU_JITSU_TYPE.None, _
                                              Nothing)
            End If

            '出願等の案内情報(LETTER_NO)挿入の場合
            If strItemID = "LETTER_NO" Then

                'ドキュメントリストの上部の情報も補う
                Dim strWk As String = oDocRng.GetDocTemplete("APPLICATION", False, aii.TokuJitsuType, Nothing)
                ' Takes the template from the "提交物件目录" heading to the end. Trailing whitespace is
                ' trimmed and the result is joined to the data with a CRLF. Without a match,
                ' nothing is inserted.
                Dim mth As Match = Regex.Match("" & strWk, "提交物件目录[\S\s]+$")

                If mth.Success Then
                    strPutData = Regex.Replace("" & mth.Value, "\s+$", "") & vbCrLf & strPutData
                Else
                    'テンプレートの全文取得に失敗した場合は何もしない
                    Exit Sub
                End If

            End If

            ' A new paragraph is inserted after the base range, and the collapsed range is moved
            ' into it.
            rngPoint = rngBase.Duplicate
            rngPoint.InsertParagraphAfter()
            rngPoint.Move(Word.WdUnits.wdParagraph)

        Else
            '項目が存在する場合

            If strItemID = "SUBMIT_ADDESSEE" Then
                Exit Sub
            Else

                If strItemID = "LETTER_NO" Then
                    rngPoint = rngItem.ItemRange.Duplicate
                    rngPoint.InsertParagraphAfter()
                    rngPoint.Move(Word.WdUnits.wdParagraph)
                Else
                    '基本項目の場合、値のみ上書き。

                    Dim oDockItem As DataRow = m_dtDocItem.AsEnumerable.Where( _
                        Function(x) x.Item("DOC_ID") = "APPLICATION" AndAlso x.Item("DATA_KEY") = strItemID).FirstOrDefault
                    If oDockItem Is Nothing Then Exit Sub

                    Dim strAlig As String = oDockItem.Item("DATA_ALIGN")
                    rngPoint = rngItem.NameRange.Duplicate

                    ' An alignment of 2 puts the value right after the name on the same line and
                    ' removes a leading 【…】 label from the data, e.g. "【X】123" becomes "123".
                    If strAlig = 2 Then
                        rngPoint.Collapse(Word.WdCollapseDirection.wdCollapseEnd)

                        strPutData = Regex.Replace("" & strPutData, "^【[^】]+】", "")
                    Else
                        ' Any other alignment inserts a paragraph before the name range and moves
                        ' the collapsed range back into that new paragraph.
                        rngPoint.InsertParagraphBefore()
                        rngPoint.Move(Word.WdUnits.wdParagraph, -1)

                    End If

                End If

            End If

        End If

        ' Assigning Text makes the range span the new text, so SetPasteRangeCond colours exactly
        ' what was inserted.
        rngPoint.Text = strPutData

        '貼付箇所条件設定
        SetPasteRangeCond(rngPoint, Word.WdColorIndex.wdBlue)
    End Sub

    ''' <summary>
    ''' Builds the plain text of the document section by section. Each section contributes its
    ''' non-empty trimmed header texts and then its body text, each followed by a line feed.
    ''' </summary>
    Public Shared Function GetDocTextData(ByVal oWin As Word.Window) As String

        Dim strRes As String = ""

        Dim oDoc As Word.Document = oWin.Document
        Dim rng As Word.Range = oDoc.Range
        Dim objHeadRange As Object
        Dim strHeadTextOld As String = ""
        Dim intType As Integer = 0
        Dim strBody As String
        Dim rngSection As Word.Range

        For Each sctn In oDoc.Sections

            For Each objHeader In sctn.Headers

                objHeadRange = Nothing

                ' ヘッダーレンジを取得する
                objHeadRange = objHeader.Range

                intType = objHeadRange.Information(3)   '// wdActiveEndPageNumber = 3

                '' ヘッダーテキストを取得
                strBody = (objHeader.Range.Text()).Trim()

                '' 空白以外は格納する
                If strBody.Length > 0 Then
                    ' A header is added only when it differs from the last one added, even across
                    ' sections. Two sections whose headers both read "A" therefore output "A"
                    ' once.
                    If strHeadTextOld <> strBody Then

                        strRes &= strBody & Chr(10)
                        strHeadTextOld = strBody
                    End If
                End If

            Next objHeader

            rngSection = sctn.Range
            strRes &= rngSection.Text & Chr(10)

        Next sctn

        Return strRes

    End Function

    ''' <summary>
    ''' Switches the pane to header view so header ranges can be selected. In each section it clears
    ''' the formatting of the first header with no text. It then returns to print view and the main
    ''' document.
    ''' </summary>
    Public Shared Sub HeaderClearFormatting(ByVal oWin As Word.Window)
        'ヘッダーの範囲の書式を全て解除

        Dim strHeadText As String = ""
        Dim doc As Word.Document
        Dim rng As Word.Range

        oWin.ActivePane.View.SeekView = Word.WdSeekView.wdSeekCurrentPageHeader

        doc = oWin.Document
        rng = doc.Range
        For Each sctn As Word.Section In rng.Sections
            For Each objHeader As Word.HeaderFooter In sctn.Headers
                Dim rngWork As Word.Range = Nothing

                ' ヘッダーレンジを取得する
                rngWork = objHeader.Range

                'ヘッダーの中にテキストが無いことを確認
                If clsUtil_CW.TrimMultiLine(objHeader.Range.Text) = "" Then

                    '書式解除
                    rngWork.Select()
                    Dim osel As Word.Selection = oWin.Selection
                    osel.ClearFormatting()

                    ' Exit For leaves only the header loop, so every section still gets its own
                    ' first empty header cleared.
                    Exit For
                End If

            Next objHeader
        Next sctn

        oWin.ActivePane.View.Type = Word.WdViewType.wdPrintView
        oWin.ActivePane.View.SeekView = Word.WdSeekView.wdSeekMainDocument

    End Sub

    ''' <summary>
    ''' Adds to dicWord, keyed by section start position, each section whose trimmed header text
    ''' equals strTitle. Existing keys are left unchanged, and an empty title never matches because
    ''' of the length check.
    ''' </summary>
    Public Shared Sub HeaderSearch_Title(ByVal rng As Word.Range, ByVal strTitle As String, ByVal dicWord As Dictionary(Of Integer, String))
        'ヘッダーからタイトルを検索し、セクションの開始位置を格納
        Dim strHeadTextOld As String = ""
        Dim strBody As String
        Dim intType As Integer = 0
        Dim rngWork As Object
        Dim lngStart As Integer
        Dim rngSection As Word.Range

        For Each sctn In rng.Sections

            For Each objHeader In sctn.Headers

                rngWork = Nothing

                ' ヘッダーレンジを取得する
                rngWork = objHeader.Range

                intType = rngWork.Information(3)   '// wdActiveEndPageNumber = 3

                '' ヘッダーテキストを取得
                strBody = (objHeader.Range.Text()).Trim()


                If strBody = strTitle AndAlso strBody.Length > 0 AndAlso strHeadTextOld <> strBody Then
                    '戻り位置の取得
                    rngSection = sctn.Range
                    lngStart = rngSection.Start
                    If Not dicWord.ContainsKey(lngStart) Then
                        dicWord.Add(lngStart, strBody)
                        strHeadTextOld = strBody
                    End If
                End If


            Next objHeader

        Next sctn

    End Sub

    ''' <summary>
    ''' Collects every match of strPtn in strText paired with a copy stripped of 【, 】, [ and ]; for
    ''' example "【1】" is paired with "1". Empty text adds nothing.
    ''' </summary>
    Public Shared Sub SampleImageNo(ByVal strDocID As String, _
                               ByVal strText As String, _
                               ByVal strPtn As String, _
                               ByVal dicDocImageNo As Dictionary(Of String, _
                                                              List(Of KeyValuePair(Of String, String))))
        Dim lstImageNo As List(Of KeyValuePair(Of String, String))
        Dim mcColl As MatchCollection
        Dim strNoVsOrg As String
        Dim strNo As String

        If strText = "" Then Exit Sub

        lstImageNo = New List(Of KeyValuePair(Of String, String))
        mcColl = Regex.Matches("" & strText, strPtn)

        For Each mch As Match In mcColl
            strNoVsOrg = mch.Value
            strNo = Regex.Replace("" & strNoVsOrg, "[【\[】\]]", "")

            lstImageNo.Add(New KeyValuePair(Of String, String)(strNoVsOrg, strNo))

        Next mch

        ' Dictionary.Add throws if strDocID is already a key. A list is stored even when there
        ' were no matches.
        dicDocImageNo.Add(strDocID, lstImageNo)

    End Sub


End Class

' Finds where each patent document section sits in the Word window's document (application,
' summary, specification, claim, figures and summary figure) and can insert a missing section from
' a default template. The constructor parses the document text and builds a data object per
' section. It merges their patent/utility type into m_typTJ and passes each heading title to
' AddIndexList or AddIndexList2, then AddRangeList turns the collected indexes into m_lstDocRng.
' GetDocRange answers lookups from that list through GetItemRange. When asked, it inserts a new
' section at the document start or after the latest preceding section, using text from
' GetDocTemplete, and re-sorts the list by start position. The constructor must run first, because
' the other methods read m_lstDocRng, m_typTJ and m_oWin.
Option Explicit On
Option Strict On

Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Word
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.IO.Compression
Imports Ionic.Zip
Imports Newtonsoft.Json
Imports System.Runtime.InteropServices

Imports WordOut = Microsoft.Office.Interop.Word

Imports PatStoryCW.clsPatStory_Table_CW


Partial Public Class clsPatStoryCW_BL
    Partial Public Class DocRange

        ''' <summary>図面タイトル</summary>
        Private m_strFigureTitle As String = ""
        ''' <summary>要約図面タイトル</summary>
        Private m_strSummaryFigTitle As String = ""

        ''' <summary>
        ''' Located sections of the document, filled by AddRangeList in the constructor. GetDocRange
        ''' appends entries to it and re-sorts it by ItemRange.Start, and GetItemRange searches it
        ''' by ID, taking the first match in list order.
        ''' </summary>
        Private m_lstDocRng As New List(Of ItemRangeInfo)

        ''' <summary>特許の場合特開か否か</summary>
        Private m_typTJ As clsPatStory_DocCommon_CW.TOKU_JITSU_TYPE = clsPatStory_DocCommon_CW.TOKU_JITSU_TYPE.None

        ''' <summary>
        ''' Keys of the specification's detail paragraph items, added by the constructor in a fixed
        ''' order from PATENT_NAME through FORM.
        ''' </summary>
        Private m_lstSpecItems As New List(Of String)

        ''' <summary>
        ''' Each section is built the same way: empty text means the section is absent and skipped.
        ''' blnChkDoc switches on NG word checking inside the section data objects.
        ''' </summary>
        Public Sub New(ByVal oWin As Window, Optional ByVal blnChkDoc As Boolean = False)

            ' Stored before anything else, because GetDocRange later uses this window's Document
            ' for insertion and its Selection for copying formats.
            m_oWin = oWin

            Dim oDoc As Document = m_oWin.Document
            Dim oDocIN As Document = oDoc
            Dim rngDoc As Range = oDocIN.Range
            ' The whole document text is read once and parsed below; headings are then located
            ' back in rngDoc by their title text.
            Dim strDoc As String = GetDocTextData(oWin)

            ''詳細設定段落項目定義
            With Me.m_lstSpecItems
                .Add("PATENT_NAME")
                .Add("FIELD")
                .Add("BACKGROUND")
                .Add("BIBLIOGRAPHY")
                .Add("PATENT_DOC")
                .Add("NOT_PATENT_DOC")
                .Add("OUTLINE")
                .Add("SUBJECT")
                .Add("METHOD")
                .Add("EFFECT")
                .Add("FIGURE")
                .Add("SIGN")
                .Add("FORM")
            End With

            Dim lstIndex As New List(Of ItemIndexInfo)
            ' vbCrLf is listed before vbCr and vbLf so that a CR LF pair is split as one
            ' separator. RemoveEmptyEntries also drops blank lines, so index 0 is the first
            ' non-empty line.
            Dim strCRLF() As String = {vbCrLf, vbCr, vbLf}

            Dim lstNGWord_Spec As List(Of String) = Nothing
            Dim lstNGWord_Claim As List(Of String) = Nothing
            ' NG word lists are loaded only in check mode; otherwise Nothing is passed on. The
            ' specification list serves both the summary and the specification, while claims get
            ' their own list.
            If blnChkDoc = True Then
                Dim setNGWords As New clsPatStoryCW_BL.NGWords()
                lstNGWord_Spec = Me.GetNGWordsList(setNGWords, NG_WORD_TARGET_TYPE.Specification)
                lstNGWord_Claim = Me.GetNGWordsList(setNGWords, NG_WORD_TARGET_TYPE.Claim)
            End If

            ''旧パテストデータは考慮しない
            Using tmpDocData As New clsDocText_CW(False)
                ' The parser splits the text into per-section strings, which the properties below
                ' return. Using disposes it once all sections and indexes are built.
                tmpDocData.GetDocDataFromText(strDoc)

                Dim str As String = ""
                Dim strTmp As String = ""

                ''①APPLICATION
                str = tmpDocData.ApplicationText(True)
                ' MargeTokuJitsuType folds each section's type into m_typTJ, so after the last
                ' section it reflects every section found. GetDocTemplete falls back to that
                ' value.
                If str <> "" Then
                    m_app = New clsPatStory_DocCommon_CW.ApplicationData(str, True)
                    m_typTJ = clsPatStory_DocCommon_CW.MargeTokuJitsuType(Me.m_typTJ, m_app.TokuJitsuType)
                    ' When the normal title is empty but a provisional TitleTmp exists,
                    ' AddIndexList2 is used and also receives the section text. Otherwise the
                    ' normal title is indexed, even when it is empty.
                    If m_app.Title = "" AndAlso m_app.TitleTmp <> "" Then
                        Me.AddIndexList2("APPLICATION", m_app.TitleTmp, rngDoc, lstIndex, str)
                    Else
                        Me.AddIndexList("APPLICATION", m_app.Title, rngDoc, lstIndex)
                    End If
                End If

                ''②SUMMARY
                str = tmpDocData.SummaryText(True)
                If str <> "" Then
                    ' The summary is checked against the specification NG word list, not the claim
                    ' list.
                    m_smr = New clsPatStory_DocCommon_CW.SummaryData(str, blnChkDoc, lstNGWord_Spec)
                    m_typTJ = clsPatStory_DocCommon_CW.MargeTokuJitsuType(Me.m_typTJ, m_smr.TokuJitsuType)
                    If m_smr.Title = "" AndAlso m_smr.TitleTmp <> "" Then
                        Me.AddIndexList2("SUMMARY", m_smr.TitleTmp, rngDoc, lstIndex, str)
                    Else
                        Me.AddIndexList("SUMMARY", m_smr.Title, rngDoc, lstIndex)
                    End If
                End If

                ''SPECIFICATIONオブジェクト作成
                str = tmpDocData.SpecificationText(True)
                If str <> "" Then
                    ' Same pattern as the application and summary, with the specification NG word
                    ' list.
                    m_spe = New clsPatStory_DocCommon_CW.SpecificationData(str, False, blnChkDoc, lstNGWord_Spec)
                    m_typTJ = clsPatStory_DocCommon_CW.MargeTokuJitsuType(Me.m_typTJ, m_spe.TokuJitsuType)
                    If m_spe.Title = "" AndAlso m_spe.TitleTmp <> "" Then
                        Me.AddIndexList2("SPECIFICATION", m_spe.TitleTmp, rngDoc, lstIndex, str)
                    Else
                        Me.AddIndexList("SPECIFICATION", m_spe.Title, rngDoc, lstIndex)
                    End If
                End If

                ''CLAIMオブジェクト作成
                str = tmpDocData.ClaimText(True)
                If str <> "" Then
                    ' Claims are the only section checked against the claim NG word list.
                    m_clm = New clsPatStory_DocCommon_CW.ClaimData(str, blnChkDoc, lstNGWord_Claim)
                    m_typTJ = clsPatStory_DocCommon_CW.MargeTokuJitsuType(Me.m_typTJ, m_clm.TokuJitsuType)
                    If m_clm.Title = "" AndAlso m_clm.TitleTmp <> "" Then
                        Me.AddIndexList2("CLAIM", m_clm.TitleTmp, rngDoc, lstIndex, str)
                    Else
                        Me.AddIndexList("CLAIM", m_clm.Title, rngDoc, lstIndex)
                    End If
                End If

                ''FIGUREタイトル
                strTmp = tmpDocData.FigureText.Trim()
                ' Only the first non-empty line is used as the figure title. For example,
                ' "Fig\r\n\r\nBody" yields "Fig". When the result is empty, no FIGURE index is
                ' added and m_strFigureTitle stays "".
                If strTmp <> "" Then
                    Dim aryTmp() As String = strTmp.Split(strCRLF, StringSplitOptions.RemoveEmptyEntries)
                    If aryTmp.Count > 0 Then
                        strTmp = aryTmp(0)
                    End If
                End If
                m_strFigureTitle = clsUtil_CW.TrimMultiLine(strTmp)
                If m_strFigureTitle <> "" Then
                    Me.AddIndexList("FIGURE", m_strFigureTitle, rngDoc, lstIndex)
                End If

                ''要約図面タイトル
                strTmp = tmpDocData.SummaryFigText.Trim()
                ' Same first-line rule as the figure title, indexed under the ID SUMMARYFIG, which
                ' GetDocRange also uses.
                If strTmp <> "" Then
                    Dim aryTmp() As String = strTmp.Split(strCRLF, StringSplitOptions.RemoveEmptyEntries)
                    If aryTmp.Count > 0 Then
                        strTmp = aryTmp(0)
                    End If
                End If
                m_strSummaryFigTitle = clsUtil_CW.TrimMultiLine(strTmp)
                If m_strSummaryFigTitle <> "" Then
                    Me.AddIndexList("SUMMARYFIG", m_strSummaryFigTitle, rngDoc, lstIndex)
                End If

                ' Runs only after every index has been collected, so AddRangeList sees all
                ' headings at once when it fills m_lstDocRng from the whole document range.
                Me.AddRangeList(lstIndex, oDoc.Range, Me.m_lstDocRng)
            End Using

        End Sub

        ''' <summary>
        ''' ドキュメント範囲取得
        ''' </summary>
        ''' <param name="strDocID">ドキュメントID</param>
        ''' <param name="typ">範囲タイプ（.Item,.Text,.Name）</param>
        ''' <param name="blnAddNewRange">範囲がない場合、新規作成するか否か</param>
        ''' <param name="blnAppTitleOnly">Application範囲新規作成時本体を含めるか否か</param>
        ''' <param name="typTJ">範囲新規作成時のテンプレートの特許/実用新案タイプ</param>
        ''' <param name="rngDoc">新規作成ドキュメント範囲
        ''' (ドキュメントテンプレートコピー後の範囲のフォントをコピー＆適用)</param>
        ''' <returns>ドキュメント範囲</returns>
        ''' <remarks>存在しない場合、nothingを返す</remarks>
        Public Function GetDocRange(ByVal strDocID As String, ByVal typ As clsPatStoryCW_BL.ItemRangeInfo.RANGE_TYPE, Optional ByVal blnAddNewRange As Boolean = False, Optional ByVal blnAppTitleOnly As Boolean = False, Optional ByVal typTJ As clsPatStory_DocCommon_CW.TOKU_JITSU_TYPE = clsPatStory_DocCommon_CW.TOKU_JITSU_TYPE.None, Optional ByVal rngDoc As Range = Nothing) As Range
            ' An existing section is returned at once. Creation happens only when it is missing
            ' and blnAddNewRange is True.
            Dim rng As Range = Me.GetItemRange(Me.m_lstDocRng, strDocID, typ)
            If rng Is Nothing = False Then
                Return rng
            End If

            Try
                If blnAddNewRange = False Then
                    ''追加しない場合、Nothingを返す
                    Return Nothing
                Else
                    ''直前の文書クラス
                    Dim strBefore As String = Nothing

                    ''直前に位置し得る文書クラス
                    Dim ary As New List(Of String)
                    ' The sections that may come before the requested one, in the order
                    ' APPLICATION, SUMMARY, SUMMARYFIG, CLAIM, SPECIFICATION, FIGURE. APPLICATION
                    ' and any unknown ID leave the list empty, so strBefore stays Nothing and the
                    ' new section goes to the front.
                    Select Case strDocID
                        Case "APPLICATION"
                        Case "SUMMARY"
                            ary.Add("APPLICATION")
                        Case "SUMMARYFIG"
                            ary.AddRange(New String() {"APPLICATION", "SUMMARY"})
                        Case "CLAIM"
                            ary.AddRange(New String() {"APPLICATION", "SUMMARY", "SUMMARYFIG"})
                        Case "SPECIFICATION"
                            ary.AddRange(New String() {"APPLICATION", "SUMMARY", "SUMMARYFIG", "CLAIM"})
                        Case "FIGURE"
                            ary.AddRange(New String() {"APPLICATION", "SUMMARY", "SUMMARYFIG", "CLAIM", "SPECIFICATION"})
                    End Select

                    ' Of the existing predecessors, the one whose range ends latest wins. For
                    ' example, when creating CLAIM with APPLICATION ending at 500 and SUMMARY
                    ' ending at 1200, strBefore becomes SUMMARY's ItemName. It holds an ItemName,
                    ' not an ID, and later searches compare ItemName.
                    If ary.Count > 0 Then
                        ''文書範囲情報リスト(Me.m_lstDocRng)からaryに該当し、範囲終了位置が最後である項目名を取得する
                        strBefore = (From inf In Me.m_lstDocRng Where ary.Contains(inf.ID) Order By inf.ItemRange.End Descending Select inf.ItemName).FirstOrDefault()
                    End If

                    ''ドキュメントテンプレート取得
                    Dim strDocTemp As String = Me.GetDocTemplete(strDocID, blnAppTitleOnly, typTJ)

                    ''タイトル名（テンプレート１行目）
                    Dim strTitleName As String = ""
                    ' The first template line, trimmed, becomes the item name in both non-header
                    ' branches. Split always yields at least one element.
                    Dim ary2() As String = Split(strDocTemp, vbCrLf)
                    If ary2.Length > 0 Then
                        strTitleName = Trim(ary2(0))
                    End If

                    Dim itemApp As ItemRangeInfo = Nothing

                    ' Header mode is decided only by the first list entry. In that mode each
                    ' section gets its own Word section, named in its primary header.
                    If Me.m_lstDocRng.Count > 0 AndAlso Me.m_lstDocRng(0).Header = True Then
                        ''ヘッダー付きの場合

                        ''変数初期化
                        Dim isApp As Boolean = False
                        Dim wDocItem As ItemRangeInfo = Nothing
                        Dim oDoc As Document = Me.m_oWin.Document
                        Dim wrngTitleName As Range = Nothing
                        ' With no predecessor, a section break is inserted at the document start.
                        ' Moving back one section then places wrngTitleName in the new first
                        ' section.
                        If strBefore Is Nothing Then
                            ''先頭に挿入
                            wrngTitleName = oDoc.Range.Duplicate()
                            isApp = True
                            wrngTitleName.Collapse(Word.WdCollapseDirection.wdCollapseStart)
                            ''改セクション文字挿入
                            wrngTitleName.InsertBreak(Word.WdBreakType.wdSectionBreakNextPage)
                            ''範囲先頭を移動
                            wrngTitleName.Move(Word.WdUnits.wdSection, -1)
                        Else
                            ''直前の文書の後に挿入
                            wDocItem = Me.m_lstDocRng.Find(Function(rng2 As ItemRangeInfo) rng2.ItemName = strBefore)

                            ' If the predecessor's name is not found, the last list entry is used
                            ' as the anchor.
                            If wDocItem Is Nothing Then
                                ''見つからない場合、最後の項目
                                wDocItem = Me.m_lstDocRng(Me.m_lstDocRng.Count - 1)
                            End If

                            ''タイトル範囲コピー
                            wrngTitleName = wDocItem.ItemRange.Duplicate()
                            ''タイトル範囲を分割
                            wrngTitleName.Collapse(Word.WdCollapseDirection.wdCollapseEnd)
                            ''改セクション文字挿入
                            wrngTitleName.InsertBreak(Word.WdBreakType.wdSectionBreakNextPage)
                        End If
                        ''ドキュメント範囲複製
                        Dim rngSecAll As Word.Range = oDoc.Range.Duplicate
                        ' One-based section counter, so that section 1 can be treated as the new
                        ' section when inserting at the front.
                        Dim iSecIdx As Integer = 1
                        Dim wrngHeader As Range = Nothing
                        Dim wrngHeaderBefore As Range = Nothing
                        Dim hfooters As HeadersFooters

                        ''各セクションのヘッダー確認
                        For Each sec As Section In rngSecAll.Sections
                            ''セクションのヘッダー取得
                            hfooters = sec.Headers
                            ' Every section's primary header is unlinked, so rewriting one header
                            ' does not change the others. The loop does not stop at a match, so
                            ' the last section whose header equals the predecessor's name supplies
                            ' wrngHeader.
                            If hfooters IsNot Nothing Then
                                ''ヘッダー件数０より大きい場合
                                If hfooters.Count > 0 Then
                                    ''前セクションとのリンク解除
                                    hfooters(WdHeaderFooterIndex.wdHeaderFooterPrimary).LinkToPrevious = False
                                    ''変数を設定
                                    If isApp = True And iSecIdx = 1 Then
                                        ''isApp　True場合は１番目のセクションは新規作成として扱う
                                        ''即ち一番最初にSECTIONを設定する
                                        wrngHeader = hfooters(WdHeaderFooterIndex.wdHeaderFooterPrimary).Range.Duplicate
                                    Else
                                        If wDocItem IsNot Nothing Then
                                            ''一般処理
                                            Dim str As String = hfooters(WdHeaderFooterIndex.wdHeaderFooterPrimary).Range.Text

                                            ' Header text is compared after Trim, so trailing
                                            ' paragraph marks do not prevent the match.
                                            If str.Trim() = wDocItem.ItemName Then
                                                ''直前文書のヘッダー範囲を取得
                                                wrngHeader = hfooters(WdHeaderFooterIndex.wdHeaderFooterPrimary).Range.Duplicate
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            iSecIdx += 1
                        Next

                        ''ヘッダー範囲が空の場合
                        If wrngHeader Is Nothing = True Then
                            ' When no header matched, a collapsed range at the document end is
                            ' used instead.
                            wrngHeader = rngSecAll.Duplicate()
                            wrngHeader.Collapse(Word.WdCollapseDirection.wdCollapseEnd)
                        End If

                        If wrngHeader Is Nothing = False Then
                            ' Prefixing "" turns Nothing into an empty string before Regex sees
                            ' it. The pattern strips trailing whitespace so the template and the
                            ' old header text match cleanly.
                            strDocTemp = Regex.Replace("" + strDocTemp, "\s$", "")
                            Dim strHeader As String = wrngHeader.Text
                            strHeader = Regex.Replace("" + strHeader, "\s$", "")
                            Dim rngTitleNameStart As Range = wrngHeader.Duplicate()
                            rngTitleNameStart.Collapse(Word.WdCollapseDirection.wdCollapseStart)
                            ' The template text is written at the start of the header. Then every
                            ' occurrence of the old header text inside that header range is
                            ' replaced with nothing, so the template takes the old name's place.
                            rngTitleNameStart.Text = strDocTemp
                            Dim rngHeaderLast As Range = wrngHeader.Duplicate()
                            Dim rngHeaderLastFind As Find = rngHeaderLast.Find
                            rngHeaderLastFind.Forward = True
                            rngHeaderLastFind.Text = strHeader
                            Dim rngHeaderLastFind_Replacement As Replacement = rngHeaderLastFind.Replacement
                            rngHeaderLastFind_Replacement.Text = ""
                            rngHeaderLastFind.Execute( _
                                                       Replace:=WdReplace.wdReplaceAll)
                            ''文書範囲情報作成
                            itemApp = New ItemRangeInfo(strDocID, strDocTemp, wrngTitleName, -1, True)
                        Else
                            Return Nothing
                        End If

                    ElseIf strBefore Is Nothing Then
                        ''直前の文書がない場合、先頭に挿入

                        Dim wrngLast As Range = Nothing
                        ' No predecessor and no header: the text goes before the first listed
                        ' item, or at the document start when the list is empty.
                        Dim wDocItem As ItemRangeInfo = Nothing

                        ''文書範囲情報が存在するかの判定
                        If Me.m_lstDocRng.Count > 0 Then

                            wrngLast = Nothing
                            wDocItem = Me.m_lstDocRng(0)
                            wrngLast = wDocItem.ItemRange.Duplicate()

                        Else

                            Dim rngDocTemp As Document = Me.m_oWin.Document

                            wrngLast = rngDocTemp.Range
                        End If

                        ''直前先頭
                        wrngLast.Collapse(Word.WdCollapseDirection.wdCollapseStart)
                        ''ドキュメント範囲情報が存在するかの判定
                        Dim wItemLen As Integer = 0
                        ' The first item's lengths are saved because Word may widen its ranges
                        ' over text inserted at their start. After insertion, SetRange from End
                        ' minus the saved length restores the original span. For example, an
                        ' 800-character item that ends at 921 afterwards is reset to 121–921.
                        Dim wNameLen As Integer = 0
                        If wDocItem Is Nothing = False Then
                            ''wDocItem.ItemRange長さを保持
                            wItemLen = wDocItem.ItemRange.End - wDocItem.ItemRange.Start
                            ''ドキュメント見出し長さを保持
                            wNameLen = wDocItem.NameRange.End - wDocItem.NameRange.Start
                        End If

                        ' Assigning Text to the collapsed range makes wrngLast cover exactly the
                        ' inserted template.
                        wrngLast.Text = strDocTemp
                        ' Formatting is copied from rngDoc through the window Selection, so the
                        ' user's selection ends on the new text.
                        If rngDoc Is Nothing = False Then
                            Dim rngTmp As Range = rngDoc.Duplicate
                            rngTmp.Select()

                            ' コピー  
                            Me.m_oWin.Selection.CopyFormat()
                            wrngLast.Select()
                            ' 貼り付け  
                            Me.m_oWin.Selection.PasteFormat()
                        End If

                        ''文書範囲情報作成、後ろに改ページ挿入
                        itemApp = New ItemRangeInfo(strDocID, strTitleName, wrngLast, -1, False)
                        ' The page break is placed after the new text by collapsing a copy to its
                        ' end, so the break falls outside the new item's range.
                        Dim wrngEmpty As Range = wrngLast.Duplicate()
                        wrngEmpty.Collapse(Word.WdCollapseDirection.wdCollapseEnd)
                        wrngEmpty.InsertBreak(Word.WdBreakType.wdPageBreak)
                        If wDocItem Is Nothing = False Then
                            ''挿入前の長さで範囲を再設定
                            wDocItem.ItemRange.SetRange(wDocItem.ItemRange.End - wItemLen, wDocItem.ItemRange.End)
                            wDocItem.NameRange.SetRange(wDocItem.NameRange.End - wNameLen, wDocItem.NameRange.End)
                        End If

                    Else
                        ''直前の文書がある場合

                        Dim wrngLast As Range
                        ' Before the insertion, the predecessor's end positions are saved, because
                        ' text inserted at its end can stretch its ranges. They are put back
                        ' afterwards.
                        Dim wrngTitleNameStart As Range
                        Dim itemWork As ItemRangeInfo = Nothing
                        Dim wstartIndex As Integer = 0
                        Dim wNameEnd As Integer = 0
                        Dim wTextEnd As Integer = 0

                        ''ドキュメント範囲情報が存在するかの判定
                        If Me.m_lstDocRng.Count > 0 Then
                            ''直前の項目
                            itemWork = Me.m_lstDocRng.Find(Function(rng2 As ItemRangeInfo) rng2.ItemName = strBefore)
                            ''検索結果がない場合
                            If itemWork Is Nothing Then
                                ''ドキュメント範囲情報の最後の項目
                                itemWork = Me.m_lstDocRng(Me.m_lstDocRng.Count - 1)
                            End If

                            ''ドキュメント全体Range
                            wrngLast = itemWork.ItemRange.Duplicate()
                            ''ドキュメント全体終了位置
                            wstartIndex = itemWork.ItemRange.End
                            ''ドキュメント見出し終了位置
                            wNameEnd = itemWork.NameRange.End
                            ''ドキュメント内容終了位置
                            wTextEnd = itemWork.TextRange.End

                        Else
                            ''ドキュメント範囲情報がない場合
                            Dim rngTemp As Document = Me.m_oWin.Document
                            ' With an empty list, collapsing the whole document range to its end
                            ' makes the new section append at the end.
                            wrngLast = rngTemp.Range
                        End If

                        ''直前の末尾へ
                        wrngLast.Collapse(Word.WdCollapseDirection.wdCollapseEnd)
                        ''改ページ挿入
                        wrngLast.InsertBreak(Word.WdBreakType.wdPageBreak)
                        ''前段の操作範囲を移動
                        wrngLast.Collapse(Word.WdCollapseDirection.wdCollapseEnd)

                        ''直前のデータの存在の判断
                        If itemWork Is Nothing = False Then
                            wrngTitleNameStart = wrngLast.Duplicate()
                            wrngTitleNameStart.Move(Word.WdUnits.wdParagraph)
                            ''終了範囲を除く範囲を設定
                            itemWork.ItemRange.SetRange(itemWork.ItemRange.Start, wstartIndex)
                            itemWork.NameRange.SetRange(itemWork.NameRange.Start, wNameEnd)
                            itemWork.TextRange.SetRange(itemWork.TextRange.Start, wTextEnd)

                        End If

                        ''本体設定
                        ''前段改ページ挿入した最後の直前範囲
                        wrngLast.Text = strDocTemp
                        If rngDoc Is Nothing = False Then
                            Dim rngTmp As Range = rngDoc.Duplicate()
                            rngTmp.Select()

                            ' コピー  
                            Me.m_oWin.Selection.CopyFormat()
                            wrngLast.Select()
                            ' 貼り付け  
                            Me.m_oWin.Selection.PasteFormat()
                        End If

                        ' The new item's name is the first template line, and its range is the
                        ' inserted text.
                        itemApp = New ItemRangeInfo(strDocID, strTitleName, wrngLast, -1, False)

                    End If

                    ''文書範囲情報リストに追加
                    Me.m_lstDocRng.Add(itemApp)

                    ''文頭により並び替える
                    Me.m_lstDocRng = Me.m_lstDocRng.OrderBy(Function(inf As ItemRangeInfo) inf.ItemRange.Start).ToList()
                    ' Re-sorting keeps list order matching document order. The result is then
                    ' fetched through GetItemRange, so typ selects the name, text or whole range
                    ' just as it does for existing items.
                    Return Me.GetItemRange(Me.m_lstDocRng, strDocID, typ)

                End If
            Catch ex As Exception
                ' Errors are shown to the user and not rethrown. Execution then reaches the final
                ' Return with rng, which is Nothing here because the early return was not taken.
                Call clsPatStory_Msg_CW.ShowErr(Nothing, "GetDocRange", ex)
            End Try

            Return rng
        End Function

        ''' <summary>
        ''' ドキュメント範囲情報リストから範囲を取得する
        ''' </summary>
        ''' <param name="lst">リスト項目</param>
        ''' <param name="strID">ドキュメントID</param>
        ''' <param name="typ">取得範囲（Name or Text or Item）</param>
        ''' <returns>見つからない場合はNothing</returns>
        Private Function GetItemRange(ByVal lst As List(Of ItemRangeInfo), ByVal strID As String, ByVal typ As clsPatStoryCW_BL.ItemRangeInfo.RANGE_TYPE, Optional ByVal intLastEnd As Integer = -1) As Range
            ''ドキュメント範囲情報から見出しにより範囲リストを検索する
            Dim item As ItemRangeInfo = lst.Find(Function(rng As ItemRangeInfo) rng.ID = strID AndAlso (intLastEnd = -1 OrElse rng.ItemRange.Start >= intLastEnd))
            ''見つからない場合Nothing,存在する場合
            If item Is Nothing Then Return Nothing
            ''typ=0ー＞name,typ=1ー＞text,その他ーｒangeを返す
            Select Case typ
                ' Name returns the heading range and Text returns the body range of the first
                ' matching entry.
                Case clsPatStoryCW_BL.ItemRangeInfo.RANGE_TYPE.Name
                    Return item.NameRange
                Case clsPatStoryCW_BL.ItemRangeInfo.RANGE_TYPE.Text
                    Return item.TextRange
                Case Else
                    ' Any RANGE_TYPE other than Name or Text gives the whole item range. When
                    ' intLastEnd is -1, the first item with the ID is used. Otherwise the item
                    ' must also start at or after that position.
                    Return item.ItemRange
            End Select

        End Function

        ''' <summary>
        ''' ドキュメントテンプレートを取得する
        ''' </summary>
        ''' <param name="strDocID">ドキュメントID</param>
        ''' <param name="blnAppTitleOnly">ApplicationのTItleのみを取得するか否か</param>
        ''' <param name="typTJ">特開/特許データタイプ(Noneの場合このオブジェクトのタイプを採用)</param>
        ''' <returns>ドキュメントテンプレート</returns>
        Public Function GetDocTemplete(ByVal strDocID As String, Optional ByVal blnAppTitleOnly As Boolean = False, Optional ByVal typTJ As clsPatStory_DocCommon_CW.TOKU_JITSU_TYPE = clsPatStory_DocCommon_CW.TOKU_JITSU_TYPE.None, Optional ByVal lstExceptionID As List(Of String) = Nothing) As String
            ' A None type falls back to the type the constructor merged from all sections. Only
            ' JitsuyoOnly selects the utility wording; every other value selects patent wording.
            If typTJ = clsPatStory_DocCommon_CW.TOKU_JITSU_TYPE.None Then
                typTJ = Me.m_typTJ
            End If

            '特許・特開フラグ
            Dim blnTOKU = If(typTJ = clsPatStory_DocCommon_CW.TOKU_JITSU_TYPE.JitsuyoOnly, False, True)

            ''ドキュメントデフォルト
            Dim doc As New clsPatStory_DocCommon_CW.DocData("", True, True, True, False, False, False)
            'ドキュメントの「特開・特許」
            doc.ReplaceTokuJitsuKeyWord(blnTOKU)

            ' The default HTML body is decoded, then its own line breaks are removed, so only <p>
            ' and <br> tags produce line breaks. The remaining tags are stripped with TAG_PTN. For
            ' example, "<p>A</p>\r\n<p>B</p>" becomes "\r\nA\r\nB" before TrimMultiLine.
            Dim str As String = Web.HttpUtility.HtmlDecode(doc.GetDefaultDocBody(strDocID, lstExceptionID))
            ''改行削除
            str = Regex.Replace("" + str, "[\r\n]", "")

            ''<p>タグを改行に変換
            str = Regex.Replace("" + str, "<p(\s+[^>]*)?>", vbCrLf, RegexOptions.IgnoreCase)

            ''<br>タグを改行に変換
            str = Regex.Replace("" + str, "<br(\s+[^>]*)?>", vbCrLf, RegexOptions.IgnoreCase)
            ''タグ削除
            str = Regex.Replace("" + str, TAG_PTN, "")
            ''空行削除
            str = clsUtil_CW.TrimMultiLine(str)


            ' The body is trimmed per section. Sections not listed here are returned as cleaned
            ' above.
            Select Case strDocID
                Case "APPLICATION"
                    If blnAppTitleOnly Then
                        ''Titleのみ取得の場合
                        Dim m As System.Text.RegularExpressions.Match = Regex.Match("" + str, "文件名.+")
                        If m.Success Then
                            str = Regex.Replace("" + m.Value, "文件名\s+", "文件名" + clsUtil_CW.RepeatString("　", 7))
                        End If
                    End If
                Case "FIGURE"
                    ''文件名の後に「附图」を付加
                    Dim m As System.Text.RegularExpressions.Match = Regex.Match("" + str, "文件名\s+")
                    If m.Success Then
                        str = m.Value
                    Else
                        str = "文件名" + "　"
                    End If
                    str += "附图"
                Case "CLAIM", "SUMMARY"
                    ''タイトルのみ取得
                    Dim ary() As String = Split(str, vbCrLf)
                    If ary.Length > 0 Then
                        str = ary(0) + vbCrLf
                    Else
                        str = " "
                    End If
                Case "SPECIFICATION"
                    ' Removes non-breaking spaces, turns a full-width space before line breaks
                    ' into one CRLF, and collapses runs of CR/LF into a single CRLF, so blank
                    ' lines disappear.
                    str = Regex.Replace("" + str, "\u00A0", "")
                    str = Regex.Replace("" + str, "\u3000[\r\n]+", vbCrLf)
                    str = Regex.Replace("" + str, "[\r\n]+", vbCrLf)
            End Select

            Return str

        End Function

    End Class
End Class

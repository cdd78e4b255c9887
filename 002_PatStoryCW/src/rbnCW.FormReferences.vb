' Copies claim text, the current selection, or sign-and-word pairs from a patent document into
' other sections (outline, form, sign) of the active Word document. Each action sub checks for
' unusable fields and builds a DocRange. It then looks up its target item, using the last
' character of the first non-TITLE spec item as a hint, and if that fails retries with a freshly
' built DocRange and no hint. All edits run inside one custom UndoRecord, and the inserted text is
' marked with SetPasteRangeCond. InsertClaimElement, subClaimWord_Del and AddJPeriod shape and
' tidy the inserted text.
Imports System.Drawing
Imports System.Windows.Forms
Imports Microsoft.Office.Interop.Word
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.VisualBasic.Strings
Imports Microsoft.Office.Core
Imports System.Text.RegularExpressions
Imports PatStoryCW.clsPatStoryCW_BL

Partial Public Class rbnCW
    Inherits RibbonBase

#Region " 内部用関数 "

    ''' <summary>
    ''' 権利要求の構成要件挿入
    ''' </summary>
    ''' <remarks></remarks>
    Private Function InsertClaimElement(rngClaim As Range, rngInsert As Range,
                                        strName As String, strParentClaimDesc As String,
                                        ByRef rngElementLast As Range, ByRef blnErr As Boolean,
                                        lstErrWord As List(Of String), intClaimNo As Integer) As Range
        ' blnErr and lstErrWord together carry errors back to the caller; lstErrWord is appended
        ' to, never cleared, so messages from earlier claims are kept.
        blnErr = False
        Dim intStart As Integer
        Dim intEnd As Integer
        Dim wnd As Window
        ' The window is needed because pasting with formatting goes through its Selection rather
        ' than through a Range.
        wnd = rngClaim.Document.ActiveWindow
        intStart = rngInsert.Start
        intEnd = intStart
        Dim rngInsertFF As Range
        Dim strStartWord As String
        Dim strEndWord As String
        strStartWord = ""
        strEndWord = ""
        ' rngInsertFF is the moving insertion cursor; rngInsert itself is not moved, so intStart
        ' still marks where the inserted block begins.
        rngInsertFF = rngInsert.Duplicate
        Dim lstRng As List(Of Range) = New List(Of Range)
        Dim paras As Paragraphs = rngClaim.Paragraphs
        Dim blnFirst As Boolean = False

        For Each paraInsert As Paragraph In paras
            Dim rngInfo As Range
            rngInfo = paraInsert.Range
            ' A paragraph that starts before the claim range is skipped if it ends before the
            ' claim too; otherwise its start is clipped to the claim start, and it is skipped if
            ' only blank text remains.
            If rngInfo.Start < rngClaim.Start Then
                If rngInfo.End < rngClaim.Start Then
                    Continue For
                End If
                rngInfo.Start = rngClaim.Start
                If clsUtil_CW.TrimMultiLine(rngInfo.Text) = "" Then
                    Continue For
                End If
            End If
            Dim strText As String
            strText = "" & rngInfo.Text
            Dim intNonSpaceNum As Integer
            intNonSpaceNum = 0
            ' Trailing whitespace, such as the paragraph mark, is not counted when testing the
            ' end. For example, a paragraph ending at 120 with one trailing mark gives 119; if the
            ' claim ends at 118, the end is clipped to 118.
            Dim Ma As Match = Regex.Match("" & strText, "\s+$")
            If Ma.Success() Then
                intNonSpaceNum = Ma.Length
            End If
            If rngInfo.End - intNonSpaceNum > rngClaim.End Then
                rngInfo.End = rngClaim.End
            End If
            Dim strInsertText As String
            strInsertText = rngInfo.Text
            If clsUtil_CW.TrimMultiLine(strInsertText) = "" Then
                Continue For
            End If
            Dim rng As Range
            rng = rngInfo.Duplicate
            ' Leading whitespace is never copied, so indentation in the claim is dropped from the
            ' inserted text.
            Dim mMatch As Match = Regex.Match("" & strInsertText, "^\s+")
            If mMatch.Success Then
                rng.SetRange(rng.Start + mMatch.Length, rng.End)
            End If
            ' Trailing whitespace is also trimmed for every paragraph up to and including the one
            ' where the name is first found; paragraphs after that keep their trailing marks, so
            ' line breaks between them survive the paste.
            If Not blnFirst Then
                Dim matche As Match = Regex.Match("" & strInsertText, "\s+$")
                If matche.Success Then
                    rng.SetRange(rng.Start, rng.End - matche.Length)
                End If

                ' With no name, no paragraph can match, so strStartWord stays empty and the check
                ' after the loop also reports an error.
                If strName = "" Then
                    lstErrWord.Add("没有记载种类(权利要求" + intClaimNo.ToString & ")")
                    blnErr = True
                Else
                    ' Group 1 is the escaped name plus a run of full- or half-width comma,
                    ' enumeration comma, period, colon or semicolon, and group 2 is the
                    ' punctuation alone. For example, name "装置" and text "一种装置，包括" give group 1
                    ' "装置，" and group 2 "，".
                    Dim mainEat As Match = Regex.Match("" & strInsertText, "(" & Regex.Escape(strName) & "([，,、､。｡:：;；]+))")
                    '種別を読み込み
                    If mainEat.Success Then
                        blnFirst = True
                        strEndWord = mainEat.Groups(2).Value
                        strStartWord = mainEat.Groups(1).Value
                    End If
                End If
            End If
            ' Every non-blank paragraph is kept, whether or not it contains the name.
            lstRng.Add(rng)
        Next
        ' An empty start word means no paragraph had the name followed by punctuation.
        If strStartWord = "" Then
            lstErrWord.Add("权利要求中不存在标点符号（。）。(权利要求" + intClaimNo.ToString & ")")
            blnErr = True
        End If

        ' Each kept range is pasted with its formatting at the cursor, which then moves past it.
        ' For example, cursor 500 and source range 100–130 give intEnd 530, and the next paste
        ' starts at 530.
        For Each rng As Range In lstRng
            rngInsertFF.Select()
            Dim objSelection As Selection = wnd.Selection
            objSelection.FormattedText = rng
            intEnd = rngInsertFF.Start + rng.End - rng.Start
            rngInsertFF.SetRange(rngInsertFF.Start, intEnd)
            rngInsertFF.Collapse(WdCollapseDirection.wdCollapseEnd)
        Next

        '上位概念を置換
        Dim rngRet As Range
        ' rngRet spans the whole pasted block; if nothing was kept, intEnd still equals intStart
        ' and the range is empty.
        rngRet = rngInsertFF.Duplicate
        rngRet.SetRange(intStart, intEnd)
        ' On error the pasted text is returned unedited and rngElementLast is cleared, so callers
        ' must not rely on it.
        If blnErr Then
            rngElementLast = Nothing
            Return rngRet
        End If
        ' Every occurrence of the parent claim wording inside the pasted block is deleted; the
        ' Find is bound to a duplicate, so rngRet keeps its span.
        If strParentClaimDesc <> "" Then
            Dim rngFind2 As Range
            rngFind2 = rngRet.Duplicate
            Dim find2 As Find = rngFind2.Find
            find2.Forward = True
            find2.Text = strParentClaimDesc
            Dim repFind2 As Replacement = find2.Replacement
            repFind2.Text = ""
            find2.Execute(Replace:=WdReplace.wdReplaceAll)
        End If
        ' The first occurrence of name plus punctuation is found, and only the name is deleted.
        ' For example, "装置，" at 600–603 is shortened by the 1-character punctuation to 600–602 and
        ' deleted, leaving "，" and rngElementLast collapsed at 600.
        If strStartWord <> "" Then
            Dim rngFindLast As Range
            rngFindLast = rngRet.Duplicate
            Dim findLast As Find = rngFindLast.Find
            findLast.Forward = True
            findLast.Text = strStartWord
            If findLast.Execute() Then
                ' A match found past the pasted block is ignored, so text outside the insertion is
                ' never deleted.
                If rngFindLast.End <= rngRet.End Then
                    rngElementLast = rngFindLast.Duplicate
                    rngElementLast.MoveEnd(WdUnits.wdCharacter, -1 * strEndWord.Length)
                    rngElementLast.Text = ""
                End If
            End If
        End If

        Return rngRet
    End Function

    ''' <summary>
    '''  要約、請求の範囲、書類の変更→形式へ参照
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RefOutlineToForm(blnSelect As Boolean)
        ' When blnSelect is True, the selection captured before any edits is copied into the
        ' outline after a fixed lead-in phrase; otherwise only the lead-in is written.
        Dim thisAddIn As ThisAddIn_CW = Globals.ThisAddIn_CW
        Dim wnd As Window = thisAddIn.Application.ActiveDocument.ActiveWindow

        If wnd Is Nothing Then
            Return
        End If
        Dim doc As Document = wnd.Document
        If ExistUnavailableFields(doc) Then
            Return
        End If
        Dim rng As Range = wnd.Selection.Range
        Dim docRngInfo As DocRange = New DocRange(wnd, False)
        Dim lstItemSpec As List(Of ItemRangeInfo) = docRngInfo.SpecItemRangeList
        Dim rngTitle As Range = Nothing
        For Each iRI As ItemRangeInfo In lstItemSpec
            If iRI.ID <> "TITLE" Then
                rngTitle = iRI.ItemRange.Duplicate
                rngTitle.SetRange(rngTitle.End - 1, rngTitle.End)
                Exit For
            End If
        Next

        ' The first lookup passes True and the hint range; only if that finds nothing is a new
        ' DocRange built and the lookup retried with False and no hint.
        Dim rngOutline As Range = docRngInfo.GetSpecItemRange("OUTLINE", ItemRangeInfo.RANGE_TYPE.Name, True, rngTitle)
        If rngOutline Is Nothing Then
            '要約取得
            docRngInfo = New DocRange(wnd, False)
            rngOutline = docRngInfo.GetSpecItemRange("OUTLINE", ItemRangeInfo.RANGE_TYPE.Name, False, Nothing)
            If rngOutline Is Nothing Then
                Return
            End If
        End If
        Dim myUndoRecord As UndoRecord
        myUndoRecord = thisAddIn.Application.UndoRecord
        ' The custom undo record makes the whole insertion one undo step; Finally closes it even
        ' if an edit throws.
        myUndoRecord.StartCustomRecord("RefOutlineToForm")
        Try
            ' A new paragraph is added after the outline item, and the range moves into it, so the
            ' original outline text is not overwritten.
            rngOutline.Collapse(WdCollapseDirection.wdCollapseEnd)
            rngOutline.InsertParagraphAfter()

            rngOutline.Move(WdUnits.wdParagraph)
            Dim intStart As Integer
            intStart = rngOutline.Start
            ' A full-width space starts the new paragraph, and the lead-in phrase follows it.
            rngOutline.Text = "　"
            rngOutline.Collapse(WdCollapseDirection.wdCollapseEnd)
            rngOutline.Select()
            rngOutline.InsertAfter("本发明的目的在于提供")
            rngOutline.Collapse(WdCollapseDirection.wdCollapseEnd)
            rngOutline.Select()
            If blnSelect Then
                Dim objSelection As Selection = wnd.Selection
                objSelection.FormattedText = rng
                Dim intEnd As Integer
                ' The end counts the space, the pasted selection and the lead-in. For example,
                ' start 1000, a 40-character selection and a 10-character phrase give 1000 + 40 +
                ' 1 + 10 = 1051.
                intEnd = intStart + rng.End - rng.Start + 1 + Len("本发明的目的在于提供")
                rngOutline.SetRange(intStart, intEnd)
            End If
            ' When blnSelect is False, the range passed here is collapsed at the end of the
            ' lead-in.
            clsPatStoryCW_BL.SetPasteRangeCond(rngOutline, GetPasteColorIndex(wnd, "RefOutlineToForm"))
        Finally
            myUndoRecord.EndCustomRecord()
        End Try
    End Sub

    ''' <summary>
    ''' 段落末尾に句読点を追加
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AddJPeriod(rng As Range)
        ' The text passes if it ends with a full- or half-width period or comma, optionally
        ' followed by closing parentheses and whitespace; otherwise "。" is appended. For example,
        ' "装置。）" passes, while "装置）" gets "。".
        Dim strPar As String = rng.Text
        If Regex.IsMatch("" & strPar, "[。、｡､][\)）]*\s*$") Then
        Else
            rng.InsertAfter("。")
        End If
    End Sub

    ''' <summary>
    ''' 権利要求→様式4へ反映
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RefClaimToForm()
        Dim thisAddIn As ThisAddIn_CW = Globals.ThisAddIn_CW
        Dim wnd As Window = thisAddIn.Application.ActiveDocument.ActiveWindow

        If wnd Is Nothing Then
            Return
        End If
        Dim doc As Document = wnd.Document
        If ExistUnavailableFields(doc) Then
            Return
        End If
        ' The claims are copied into the form item, cleaned with subClaimWord_Del, marked, and any
        ' warning from RefClaimText is shown.
        HeaderClearFormatting(wnd)
        Dim docRngInfo As DocRange = New DocRange(wnd, False)
        If docRngInfo.ClaimNoRangeList Is Nothing Then
            Return
        End If
        Dim lstItem As List(Of ItemRangeInfo) = docRngInfo.ALLDocRng
        Dim rngItemName As Range = Nothing
        For Each iRI As ItemRangeInfo In lstItem
            If rngItemName Is Nothing Then
                rngItemName = iRI.NameRange.Duplicate
                Exit For
            End If
        Next
        ' This lookup only acts as a gate: if it finds nothing, the command stops before any edit.
        Dim rngParentClaim As Range = docRngInfo.GetDocRange("SPECIFICATION", ItemRangeInfo.RANGE_TYPE.Name, True, False, clsPatStory_DocCommon_CW.TOKU_JITSU_TYPE.None, rngItemName)
        If rngParentClaim Is Nothing Then
            Return
        End If
        docRngInfo = New DocRange(wnd, False)
        Dim rngClaimEnd As Range = Nothing

        Dim lstIRI As IOrderedEnumerable(Of ItemRangeInfo)
        ' Claims are taken in ascending Number order, so rngClaimEnd holds the text range of the
        ' lowest-numbered claim that has one.
        lstIRI = docRngInfo.ClaimNoRangeList.OrderBy(Function(o) o.Number)
        Dim lstRng As List(Of Range) = New List(Of Range)
        For Each IRI As ItemRangeInfo In lstIRI
            Dim rng As Range = IRI.TextRange

            If rng IsNot Nothing Then
                lstRng.Add(rng)
                If rngClaimEnd Is Nothing Then
                    rngClaimEnd = rng.Duplicate
                End If
            End If
        Next

        ' lstRng is only used to confirm that at least one claim has a text range.
        If lstRng.Count = 0 Then
            Return
        End If
        Dim lstItemClaim As List(Of ItemRangeInfo) = docRngInfo.SpecItemRangeList
        Dim rngTitle As Range = Nothing
        For Each iRI As ItemRangeInfo In lstItemClaim
            If iRI.ID <> "TITLE" Then
                rngTitle = iRI.ItemRange.Duplicate
                rngTitle.SetRange(rngTitle.End - 1, rngTitle.End)
                Exit For
            End If
        Next
        ' If no non-TITLE spec item exists, the last character of that claim serves as the lookup
        ' hint instead.
        If rngTitle Is Nothing AndAlso rngClaimEnd IsNot Nothing Then
            'サブ画面項目名称(要約)の取得に失敗
            rngTitle = rngClaimEnd.Duplicate
            rngTitle.SetRange(rngClaimEnd.End - 1, rngClaimEnd.End)
        End If

        ' The first attempt uses the whole item (RANGE_TYPE.All) with the hint; the fallback uses
        ' only its name and no hint.
        Dim rngFORM As Range = docRngInfo.GetSpecItemRange("FORM", ItemRangeInfo.RANGE_TYPE.All, True, rngTitle)

        If rngFORM Is Nothing Then
            '様式を取得
            docRngInfo = New DocRange(wnd, False)
            rngFORM = docRngInfo.GetSpecItemRange("FORM", ItemRangeInfo.RANGE_TYPE.Name, False, Nothing)
            If rngFORM Is Nothing Then
                Return
            End If
        End If
        Dim myUndoRecord As UndoRecord
        myUndoRecord = thisAddIn.Application.UndoRecord
        myUndoRecord.StartCustomRecord("RefClaimToForm")
        Try
            Dim msgWar As String = ""
            Dim rngRet As Range = RefClaimText(wnd, rngFORM, "FORM", msgWar)
            If rngRet IsNot Nothing Then
                subClaimWord_Del(rngRet)

                SetPasteRangeCond(rngRet, GetPasteColorIndex(wnd, "RefClaimToForm"))

                ' The warning is shown only if msgWar is non-empty after RefClaimText returns.
                If msgWar <> "" Then
                    clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.WAR, "确认", msgWar)
                End If
            End If
        Finally
            myUndoRecord.EndCustomRecord()
        End Try

    End Sub

    Private Sub subClaimWord_Del(rngRet As Range)
        ' A list is used instead of a dictionary so the replacements run in a fixed order; each
        ' entry replaces all matches in rngRet with its value.
        Dim lstdic As List(Of KeyValuePair(Of String, String)) = New List(Of KeyValuePair(Of String, String))
        lstdic.Add(New KeyValuePair(Of String, String)("前記", ""))
        lstdic.Add(New KeyValuePair(Of String, String)("上記", ""))
        lstdic.Add(New KeyValuePair(Of String, String)("前述", ""))
        lstdic.Add(New KeyValuePair(Of String, String)("上述", ""))
        lstdic.Add(New KeyValuePair(Of String, String)("当该", ""))
        lstdic.Add(New KeyValuePair(Of String, String)("所述", ""))
        ' The single-character entry runs after the longer entries, so it only affects text they
        ' did not already remove.
        lstdic.Add(New KeyValuePair(Of String, String)("该", ""))

        lstdic.Add(New KeyValuePair(Of String, String)("其特征在于，", ""))
        lstdic.Add(New KeyValuePair(Of String, String)("其特征在于：", ""))

        ' This handles the text left after InsertClaimElement deletes the name and keeps its
        ' punctuation, reducing it to the punctuation alone.
        lstdic.Add(New KeyValuePair(Of String, String)("一种，", "，"))

        lstdic.Add(New KeyValuePair(Of String, String)("　，", "　"))

        ' This merges two adjacent commas that the earlier deletions can leave behind.
        lstdic.Add(New KeyValuePair(Of String, String)("，，", "，"))

        For Each lstKey As KeyValuePair(Of String, String) In lstdic
            ' Each pass uses a fresh duplicate so every Find searches the whole of rngRet.
            Dim rngNew As Range = rngRet.Duplicate
            Dim ffind As Find = rngNew.Find
            ffind.Forward = True
            ffind.Text = lstKey.Key
            Dim fflocks As Replacement = ffind.Replacement
            fflocks.Text = lstKey.Value
            ffind.Execute(Replace:=WdReplace.wdReplaceAll)
        Next
    End Sub

    ''' <summary>
    '''  権利要求→要約へ反映
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RefClaimToOutline()
        ' Same flow as RefClaimToForm, except the target is the outline item and the result is
        ' closed with a period.
        Dim thisAddIn As ThisAddIn_CW = Globals.ThisAddIn_CW
        Dim wnd As Window = thisAddIn.Application.ActiveDocument.ActiveWindow

        If wnd Is Nothing Then
            Return
        End If
        Dim doc As Document = wnd.Document
        If ExistUnavailableFields(doc) Then
            Return
        End If
        HeaderClearFormatting(wnd)
        Dim docRngInfo As DocRange = New DocRange(wnd, False)
        If docRngInfo.ClaimNoRangeList Is Nothing Then
            Return
        End If

        Dim lstItem As List(Of ItemRangeInfo) = docRngInfo.ALLDocRng
        Dim rngItemName As Range = Nothing
        For Each iRI As ItemRangeInfo In lstItem
            If rngItemName Is Nothing Then
                rngItemName = iRI.NameRange.Duplicate
                Exit For
            End If
        Next
        Dim rngParentClaim As Range = docRngInfo.GetDocRange("SPECIFICATION", ItemRangeInfo.RANGE_TYPE.Name, True, False, clsPatStory_DocCommon_CW.TOKU_JITSU_TYPE.None, rngItemName)
        If rngParentClaim Is Nothing Then
            Return
        End If
        docRngInfo = New DocRange(wnd, False)
        Dim rngClaimEnd As Range = Nothing

        Dim lstIRI As IOrderedEnumerable(Of ItemRangeInfo)
        lstIRI = docRngInfo.ClaimNoRangeList.OrderBy(Function(o) o.Number)
        Dim lstRng As List(Of Range) = New List(Of Range)
        For Each IRI As ItemRangeInfo In lstIRI
            Dim rng As Range = IRI.TextRange

            If rng IsNot Nothing Then
                lstRng.Add(rng)
                If rngClaimEnd Is Nothing Then
                    rngClaimEnd = rng.Duplicate
                End If
            End If
        Next

        If lstRng.Count = 0 Then
            Return
        End If

        Dim lstItemClaim As List(Of ItemRangeInfo) = docRngInfo.SpecItemRangeList
        Dim rngTitle As Range = Nothing
        For Each iRI As ItemRangeInfo In lstItemClaim
            If iRI.ID <> "TITLE" Then
                rngTitle = iRI.ItemRange.Duplicate
                rngTitle.SetRange(rngTitle.End - 1, rngTitle.End)
                Exit For
            End If
        Next
        If rngTitle Is Nothing AndAlso rngClaimEnd IsNot Nothing Then
            'サブ画面項目名称(要約)の取得に失敗
            rngTitle = rngClaimEnd.Duplicate
            rngTitle.SetRange(rngClaimEnd.End - 1, rngClaimEnd.End)
        End If

        Dim rngOutline As Range = docRngInfo.GetSpecItemRange("OUTLINE", ItemRangeInfo.RANGE_TYPE.All, True, rngTitle)

        If rngOutline Is Nothing Then
            '要約を取得
            docRngInfo = New DocRange(wnd, False)
            rngOutline = docRngInfo.GetSpecItemRange("OUTLINE", ItemRangeInfo.RANGE_TYPE.Name, False, Nothing)
            If rngOutline Is Nothing Then
                Return
            End If
        End If
        Dim myUndoRecord As UndoRecord
        myUndoRecord = thisAddIn.Application.UndoRecord
        myUndoRecord.StartCustomRecord("RefClaimToOutline")
        Try
            Dim msgWar As String = ""
            Dim rngRet As Range = RefClaimText(wnd, rngOutline, "OUTLINE", msgWar)
            If rngRet IsNot Nothing Then
                subClaimWord_Del(rngRet)
                ' The outline range is reset to the inserted text so AddJPeriod checks the end of
                ' the new text, not the old outline.
                rngOutline.SetRange(rngRet.Start, rngRet.End)
                rngOutline.Select()
                AddJPeriod(rngOutline)
                SetPasteRangeCond(rngRet, GetPasteColorIndex(wnd, "RefClaimToOutline"))
                If msgWar <> "" Then
                    clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.WAR, "确认", msgWar)
                End If
            End If
        Finally
            myUndoRecord.EndCustomRecord()
        End Try
    End Sub

    ''' <summary>
    '''  書類→署名へ反映
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RefDocToSign(lst As List(Of KeyValuePair(Of String, String)))
        ' lst holds sign-and-word pairs; when it is empty it is filled here, and because Add
        ' changes the list that was passed in, the caller sees the added pairs.
        Dim thisAddIn As ThisAddIn_CW = Globals.ThisAddIn_CW
        Dim wnd As Window = thisAddIn.Application.ActiveDocument.ActiveWindow

        If wnd Is Nothing Then
            Return
        End If
        Dim doc As Document = wnd.Document
        If ExistUnavailableFields(doc) Then
            Return
        End If
        HeaderClearFormatting(wnd)
        Dim docRngInfo As DocRange = New DocRange(wnd, False)
        Dim lstItemSpec As List(Of ItemRangeInfo) = docRngInfo.SpecItemRangeList
        Dim rngTitle As Range = Nothing
        For Each iRI As ItemRangeInfo In lstItemSpec
            If iRI.ID <> "TITLE" Then
                rngTitle = iRI.ItemRange.Duplicate
                rngTitle.SetRange(rngTitle.End - 1, rngTitle.End)
                Exit For
            End If
        Next

        ' Unlike the claim commands, the sign lookup uses only the name range in both attempts.
        Dim rngSign As Range = docRngInfo.GetSpecItemRange("SIGN", ItemRangeInfo.RANGE_TYPE.Name, True, rngTitle)
        If rngSign Is Nothing Then
            docRngInfo = New DocRange(wnd, False)
            rngSign = docRngInfo.GetSpecItemRange("SIGN", ItemRangeInfo.RANGE_TYPE.Name, False, Nothing)
            If rngSign Is Nothing Then
                Return
            End If
        End If
        Dim myUndoRecord As UndoRecord
        myUndoRecord = thisAddIn.Application.UndoRecord
        myUndoRecord.StartCustomRecord("RefDocToSign")
        Try
            ' docRngInfo may be the rebuilt fallback instance, so this data is read from whichever
            ' DocRange located the sign item.
            Dim spec As clsPatStory_DocCommon_CW.SpecificationData = docRngInfo.SpecificationDocData
            Dim cl As clsPatStory_DocCommon_CW.ClaimData = docRngInfo.ClaimDocData
            Dim ab As clsPatStory_DocCommon_CW.SummaryData = docRngInfo.SummaryDocData
            Dim strEndWord As String = "　"
            Dim strEndString As String = vbCrLf
            Dim blnErr As Boolean = True
            Dim lstDocWordData As List(Of DocWordData)
            lstDocWordData = GetSignNameData(spec, cl, ab, blnErr, wnd, Me, Nothing, strEndWord, strEndString)
            Dim strHasa As String = ""
            If cl IsNot Nothing Then
                strHasa = cl.Text
            End If
            If lst.Count = 0 Then
                ' With no claim text, every word is kept; otherwise only words found in the claim
                ' text are kept.
                Dim blnNotHasa As Boolean = (strHasa = "")
                For Each DocWord As DocWordData In lstDocWordData
                    Dim strword As String = DocWord.Word
                    If blnNotHasa OrElse InStr(strHasa, strword) > 0 Then
                        lst.Add(New KeyValuePair(Of String, String)(DocWord.Sign, strword))
                    End If
                Next
            End If

            Dim strValue As String = ""
            ' lst is reassigned to a sorted copy, so the caller's list keeps its original order.
            lst = lst.OrderBy(Function(lvl2 As KeyValuePair(Of String, String)) New clsPatStory_Common_CW_BL.SignNumSortKey(lvl2.Key)).ToList()
            Dim intCnt As Integer = lst.Count - 1
            ' Pairs are joined as "key value" separated by ";". For example, keys "1" and "2" with
            ' words "frame" and "shaft" give "1 frame;2 shaft".
            For intNo As Integer = 0 To intCnt
                Dim item As KeyValuePair(Of String, String) = lst(intNo)
                strValue &= item.Key & " " & item.Value
                If intNo < intCnt Then
                    strValue &= ";"
                End If
            Next
            rngSign.Collapse(WdCollapseDirection.wdCollapseEnd)
            rngSign.InsertParagraphAfter()

            ' The text goes into a new paragraph after the sign item, replacing nothing already
            ' there.
            rngSign.Move(WdUnits.wdParagraph)
            rngSign.Text = strValue
            ' An empty result leaves an empty paragraph, with no period and no marking.
            If strValue.Length > 0 Then
                AddJPeriod(rngSign)
                SetPasteRangeCond(rngSign, GetPasteColorIndex(wnd, "RefDocToSign"))
            End If
        Finally
            myUndoRecord.EndCustomRecord()
        End Try

    End Sub

#End Region


End Class

' Finds the part of an MSHTML document that belongs to the heading around the caret, in a
' WebBrowser-based editor whose text is divided by bracket headings such as 【...】. GetTargetRange
' moves the caret to the end of the range FindText finds for the given text. It then hands off to
' the whole-document overload or to GetTargetRange1. Both helpers return a text range through a
' ByRef argument, plus a Boolean that is False when the caret or selection touches a heading. That
' range runs from the governing heading or target text to just before the next heading, or to the
' end of the body. The event handlers keep the browser's visibility and context menu in step with
' the user control, and focus it on the first idle after it is enabled.
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices
Imports System.ComponentModel.Design

Partial Public Class WBEditor_CW
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Returns False without moving the caret when FindText reports no match; otherwise rngTarget
    ''' and the result come from one of the two helpers.
    ''' </summary>
    Public Function GetTargetRange(ByVal strTarget As String, ByRef rngTarget As Object) As Boolean

        Dim mshtmlBody As Object
        Dim rngFound As Object
        Dim mshtmlDoc As Object

        '指定範囲にカーソルを移動
        mshtmlDoc = wbMain.Document.DomDocument
        mshtmlBody = mshtmlDoc.body
        rngFound = mshtmlBody.createTextRange

        If FindText(rngFound, strTarget, True, False) = False Then Return False
        ' Collapsing to the end before select() leaves an empty selection just after the found
        ' text, which both helpers read back through document.selection as the caret.
        rngFound.collapse(False)
        rngFound.select()

        ' An empty target selects the overload that builds the heading list from the document
        ' itself instead of using a named heading.
        If strTarget = "" Then
            '全文の場合
            Return GetTargetRange(rngTarget)
        Else
            Return GetTargetRange1(strTarget, rngTarget)

        End If

    End Function

    ''' <summary>
    ''' Works in two phases. It first builds a list of headings from the body's plain text, then
    ''' uses MSHTML text ranges to locate the heading at or before the caret and the heading after
    ''' it.
    ''' </summary>
    Private Function GetTargetRange(ByRef rngTarget As Object) As Boolean
        Dim Ret As Boolean = True
        rngTarget = Nothing

        '範囲指定前のカーソル範囲のテキスト取得
        Dim sL As List(Of String) = New List(Of String)

        Dim e As HtmlElement = wbMain.Document.Body
        If e Is Nothing Then Return False

        Dim body As String = e.InnerText
        Dim mc As MatchCollection = Regex.Matches("" & body, "【[^】]+】")
        For Each m As Match In mc
            sL.Add(m.Value)
        Next
        ' Every bracketed token in the body, one per line with a trailing line feed, forms the
        ' text given to the claim or specification parser.
        Dim strFind As String = Join(sL.ToArray, vbLf) & vbLf

        Dim sTitle As List(Of clsPatStory_DocCommon_CW.PSItemData)
        ' A 【請求項N】 token means claims text, and every ClaimList item counts as a heading;
        ' otherwise only specification items flagged IsTitle count. 【書類名】 is then put first.
        If Regex.IsMatch("" & strFind, "【請求項\d+】") Then
            Dim oC As New clsPatStory_DocCommon_CW.ClaimData(strFind, False, Nothing)
            sTitle = oC.ClaimList
        Else
            Dim oS As New clsPatStory_DocCommon_CW.SpecificationData(strFind, False, False, Nothing)
            sTitle = oS.SpecificationItemList.FindAll(
                Function(x)
                    Return x.IsTitle
                End Function
                )

        End If

        sL = (From x In sTitle Select x.ItemName).ToList
        sL.Insert(0, "【書類名】")

        Dim mshtmlDoc = wbMain.Document.DomDocument
        Dim mshtmlBody = mshtmlDoc.body
        Dim rngBodyStart = mshtmlBody.createTextRange

        If sL.Count = 0 Then
            rngTarget = rngBodyStart
            Return True
        End If

        '現在カーソル位置の確認
        Dim oSel = mshtmlDoc.selection.createRange
        Dim selText As String = "" & oSel.text

        '先頭に戻っているかを確認
        Ret = Regex.IsMatch("" & selText, "[【】]") = False

        '開始位置の設定
        'カーソルが 【】の場合にカッコの前にカーソルが移動しているため、その場合は【】までカーソルを移動する
        Dim rngS = oSel.duplicate
        rngS.collapse(True)
        ' rngS now spans from the body start to the selection start; text ending in an unclosed 【
        ' means the caret sits inside a heading.
        rngS.setEndPoint("StartToStart", rngBodyStart)
        Dim selTextS As String = "" & rngS.text
        Ret = Ret AndAlso Regex.IsMatch("" & selTextS, "【[^】]*$") = False

        '終了位置の設定
        Dim rngE = oSel.duplicate
        rngE.collapse(False)
        ' rngE spans from the selection end to the body end; text that reaches a 】 before any 【
        ' means the selection ends inside a heading.
        rngE.setEndPoint("EndToEnd", rngBodyStart)
        Dim selTextE As String = "" & rngE.text

        '終了位置が前に戻っていれば始点も終点も　【 を含まないことがある
        Ret = Ret AndAlso Regex.IsMatch("" & selTextE, "^[^【]*】") = False

        ' The three pieces together give the body text, so match indexes below are offsets from
        ' the body start.
        Dim allText As String = selTextS & selText & selTextE

        '検索したいテキストをreplace用にしておく
        sL = (From x In sL Order By x.Length Descending, x Distinct).ToList

        Dim replaceStr As String = ""
        For Each s As String In sL
            If replaceStr <> "" Then replaceStr &= "|"
            replaceStr &= Regex.Escape(s)
        Next

        '選択範囲より前にある見出しの開始位置を探す
        Dim StartText As String = ""
        Dim lastStartText As String = ""

        Dim posMaxBefore As Integer
        posMaxBefore = selTextS.Length

        '先頭に戻っていれば0とすべき
        If selText.Length = 0 Then
            ' With an empty selection the limit drops by one, so a heading starting exactly at the
            ' caret becomes the next heading, not the current one. For example, 10 characters
            ' before the caret give a limit of 9, and a match at index 10 ends the loop.
            posMaxBefore -= 1      '2017/1/30
        End If

        '検索を繰り返してposMaxBefore を超える最初の一致を探す
        Dim findS As Boolean = False
        ' Afterwards StartText is the first heading past the limit, or the last heading if none
        ' passes it, and lastStartText is the one before; if the first match already passes,
        ' lastStartText stays empty.
        Dim ms As MatchCollection = Regex.Matches("" & allText, replaceStr)
        For Each m As Match In ms
            lastStartText = StartText
            StartText = m.Value

            If m.Index > posMaxBefore Then
                '選択範囲開始位　を超えた場合loopを抜ける
                findS = True
                Exit For

            End If
        Next
        '選択範囲内の見出し
        Dim sTextM As String = ""

        '選択範囲内にある見出しの開始（そもそも見出しが含まれているかはわからない点に注意
        Dim sText As String

        If findS = True Then
            '範囲内に見出しを含む場合
            sText = lastStartText   '範囲内にある見出し
            sTextM = StartText      '見出しを含む
        Else
            '範囲内に見出しはない場合
            sText = StartText
        End If

        Dim rngStart = Nothing
        If sText <> "" Then
            '検索開始位置を設定する値があれば
            Dim rngFind = mshtmlBody.createTextRange

            ' Every occurrence of the heading text is visited in order, and the last one starting
            ' at or before the selection start wins, because the same heading can recur later.
            Do Until FindText(rngFind, sText, True, False) = False
                If rngFind.compareEndPoints("StartToStart", oSel) <= 0 Then
                    '確定できればその位置をテキストの範囲の開始にする 2017/01/30 変更
                    rngStart = rngFind.duplicate
                End If
                ' Collapsing to the end of each hit makes the next FindText call search after it.
                rngFind.collapse(False)     '発見されたテキストの終了点へ移動してループ 2017/01/30 終了後へ変更
            Loop
        End If

        If rngStart Is Nothing Then
            ' With no heading found before the caret, the section starts at the body start.
            rngStart = rngBodyStart.duplicate
        End If

        Dim isTitle As Boolean = True
        Dim rngEnd = Nothing
        If sTextM <> "" Then
            '選択範囲内の見出しでExit Forしていれば終了となる場所を検索する

            Dim rngFind = oSel.duplicate
            rngFind.collapse(True)      '2017/01/30

            ' From the selection start this moves forward to the next 【, then looks for the
            ' following heading's text, so rngEnd covers that heading.
            If rngFind.findText("【", 1, 0) Then
                rngFind.collapse(True)
                If FindText(rngFind, sTextM, True, False) Then
                    rngEnd = rngFind
                End If
            End If
        End If

        If rngEnd Is Nothing Then
            '終了側の範囲決定ができなかった場合は本文の終端を設定する
            isTitle = False
            rngEnd = rngBodyStart.duplicate
        End If

        ' A fresh body range takes its start from rngStart and its end from rngEnd, so at first it
        ' includes the following heading.
        rngTarget = mshtmlBody.createTextRange
        rngTarget.setEndPoint("StartToStart", rngStart)

        rngTarget.setEndPoint("EndToEnd", rngEnd)

        If isTitle Then
            '見出しで終了している場合は、見出しの前を終端にしないと項目の終端が見出しになってしまう
            Dim ts As String = Replace(rngTarget.text, vbCr, "")
            Dim m As Match = Regex.Match("" & ts, "(\s*)" & Regex.Escape(sTextM) & "$")
            If m.Success Then
                ' Example: trailing text "  \n" plus a 6-character heading gives a 9-character
                ' match, and the part up to the first line feed is 3 long. The end therefore moves
                ' back -9 + 2 = -7, cutting the line feed and heading and keeping the two spaces.
                Dim posAcsend As Integer = -m.Length
                Dim laststr As String = "" & m.Groups(1).Value
                Dim mm As Match = Regex.Match("" & laststr, "^[^\n]*?\n") '2017/01/30 英数文字としないとダメ
                If mm.Success Then
                    posAcsend += mm.Length - 1
                End If

                rngTarget.moveEnd("character", posAcsend)
            End If

        End If

        ' True only when none of the three bracket checks found the caret or selection on a
        ' heading.
        Return Ret
    End Function

    ''' <summary>
    ''' Same shape as the other overload, but the start is the last occurrence of strTarget at or
    ''' before the selection start, and the end is the first heading of any kind after the selection
    ''' start.
    ''' </summary>
    Private Function GetTargetRange1(ByVal strTarget As String, ByRef rngTarget As Object) As Boolean
        Dim Ret As Boolean = True
        rngTarget = Nothing
        '指定範囲にカーソルを移動

        Dim sL As List(Of String) = New List(Of String)
        Dim Sargt As String = ""

        Dim e As HtmlElement = wbMain.Document.Body
        If e Is Nothing Then Return False

        'カーソル範囲
        Dim sargType As String = strTarget

        Dim posAcsend As Integer

        Dim CurMojiretuSearch As Boolean

        Dim FdTextE As String
        Dim RngEnd As Object

        Dim RngFinde As Object

        Dim rngFind As Object

        '範囲の開始をセットする
        Dim mshtmlDoc = wbMain.Document.DomDocument
        Dim mshtmlBody = mshtmlDoc.body
        Dim rngStartBody = mshtmlBody.createTextRange

        Dim oSel As Object

        ' An empty target yields the whole body range and True.
        If sargType = "" Then
            '全文の場合の開始位置設定
            rngTarget = rngStartBody
            Return True
        End If

        'カーソル位置の選択範囲
        oSel = mshtmlDoc.selection.createRange
        Dim curText As String = "" & oSel.text

        '見出しの検索用テキストを作成
        For Each m As Match In Regex.Matches("" & e.InnerText, "【[^】]+】")
            sL.Add(m.Value)
        Next
        ' Longest first, for the same prefix reason as in the other overload.
        sL = (From x In sL Order By x.Length Descending, x Distinct).ToList

        Dim FindText_H As String = ""
        For Each s As String In sL
            If FindText_H <> "" Then FindText_H &= "|"
            FindText_H &= Regex.Escape(s)
        Next

        'カーソルがテキスト内か？
        Ret = Regex.IsMatch("" & curText, FindText_H) = False

        '見出しを順に検索してカーソル範囲内に見出しがないかを探す
        ' The first heading from the selection start on ends the section.
        Dim rngAfter = oSel.duplicate
        ' rngAfter keeps the selection start and extends to the body end; the first heading in its
        ' text becomes the end marker.
        rngAfter.setEndPoint("EndToEnd", rngStartBody)
        FdTextE = Regex.Match("" & rngAfter.text, FindText_H).Value

        Dim FoundRng As Object = Nothing

        If sargType <> "" Then
            rngFind = mshtmlBody.createTextRange

            ' The native findText with count 1 searches forward; collapsing to each hit's end
            ' continues the scan, and the last hit at or before the selection start is kept.
            While rngFind.findText(sargType, 1, 0)

                If rngFind.compareEndPoints("StartToStart", oSel) <= 0 Then
                    '現在の選択範囲開始より前にある見出し 2017/01/30 この条件を追加
                    FoundRng = rngFind.duplicate
                End If

                rngFind.collapse(False)
            End While
        End If


        ' If the target text does not occur before the caret, the range starts at the body start.
        If FoundRng Is Nothing Then FoundRng = rngStartBody.duplicate

        '範囲の終了位置を設定する
        'カーソルの範囲内に見出しがある場合、その見出し


        CurMojiretuSearch = True
        RngEnd = Nothing

        '選択の範囲より後にある見出し

        If FdTextE <> "" Then
            RngFinde = oSel.duplicate
            RngFinde.collapse(True)

            ' Searches forward from the selection start for that heading; the hit becomes the end,
            ' so the range at first includes the heading.
            If RngFinde.findText(FdTextE, 1, 0) Then
                RngEnd = RngFinde
            End If

        End If


        If RngEnd Is Nothing Then
            CurMojiretuSearch = False
            RngEnd = rngStartBody.duplicate
        End If

        rngTarget = mshtmlBody.createTextRange
        rngTarget.setEndPoint("StartToStart", FoundRng)
        rngTarget.setEndPoint("EndToEnd", RngEnd)


        If CurMojiretuSearch = True Then
            '見出しがあれば終了点を調整
            Dim ts As String = Replace(rngTarget.text, vbCr, "")
            Dim m As Match = Regex.Match("" & ts, "(\s*)" & Regex.Escape(FdTextE) & "$")
            If m.Success Then
                posAcsend = -m.Length
                Dim laststr As String = "" & m.Groups(1).Value
                Dim mm As Match = Regex.Match("" & laststr, "^[^\n]*?\n") '2017/01/30　漢字の改行がJIS("\n")にならないxぼ修正
                If mm.Success Then
                    posAcsend += mm.Length - 1
                End If

                rngTarget.moveEnd("character", posAcsend)

            End If
        End If

        Return Ret
    End Function

    Private Sub App_Idle(sender As Object, e As EventArgs)
        ' Detaching first makes this run once per registration, so focus moves to the browser only
        ' on the first idle after enabling.
        RemoveHandler Application.Idle, AddressOf App_Idle
        wbMain.Select()
    End Sub

    Private Sub WBEditor_ContextMenuStripChanged(sender As Object, e As EventArgs)
        Try
            ' The browser shows the control's own context menu; any failure is reported through
            ' ShowErr, tagged with the handler's name.
            wbMain.ContextMenuStrip = Me.ContextMenuStrip

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.ParentForm, "WBEditor.WBEditor_ContextMenuStripChanged", ex)
        End Try

    End Sub

    Private Sub WBEditor_EnabledChanged(sender As Object, e As EventArgs)
        Try
            ' The browser is hidden while the control is disabled; enabling queues App_Idle so
            ' focus is given after pending messages are processed.
            wbMain.Visible = Me.Enabled

            If Me.Enabled Then
                AddHandler Application.Idle, AddressOf App_Idle
            End If

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.ParentForm, "WBEditor.WBEditor_EnabledChanged", ex)
        End Try

    End Sub

End Class

' Edits the HTML document in the wbMain browser control, using both HtmlElement wrappers and the
' late-bound DOM, whose selection and text ranges drive most operations. Spans with class Attr
' carry a value attribute holding a word, and several methods list these spans, unwrap them or
' compare that value with the span's visible text. GetSelectedTargetText, GetSelectedTargetHtml
' and AddHtmlToEndOfCurrentItem first call RemoveContentEditableAttr and keep its result. They
' pass that result to SetAttrSpanMouseEvent in a Finally block, so that call still runs when the
' range lookup returns early or throws. SplitParagraph and AddHtmlToEndOfCurrentItem raise
' EditorOperated after changing content.
Imports System.Text.RegularExpressions

Partial Public Class WBEditor_CW
    Inherits System.Windows.Forms.UserControl

    Public Const ATTRIBUTED_CLASS_NAME As String = "Attr"
    ''' <summary>
    ''' The pattern is matched against raw tag text, with quotes optional. It has no end anchor, so
    ''' any class value that begins with Attr also matches.
    ''' </summary>
    Public Const ATTR_PTN As String = "class=[""']?" & ATTRIBUTED_CLASS_NAME

    ''' <summary>
    ''' Returns True only in edition mode with an empty ("none") selection. In all other cases it
    ''' returns False, though outside edition mode it also skips the span pass.
    ''' </summary>
    Public Function RemoveContentEditableAttr() As Boolean
        If Not m_blnEdition_R Then Return False

        Dim blnRtn As Boolean

        Dim objSelection As Object = Nothing
        Dim vntDocument As Object = wbMain.Document.DomDocument

        Select Case LCase(vntDocument.selection.type)
            Case "none"
                blnRtn = True
                ' The caret or text range is saved before the spans are touched and re-selected
                ' afterwards. A control selection saves nothing, so nothing is re-selected.
                objSelection = vntDocument.selection.createRange
            Case "control"
                blnRtn = False
                '何もしない 2017/03/13
            Case Else
                blnRtn = False
                objSelection = vntDocument.selection.createRange
        End Select

        Dim body = wbMain.Document.Body
        Dim lst = (From elm As HtmlElement In body.GetElementsByTagName("span")
                   Select elm
                   Where Me.IsAttrSpan(elm)
                  ).ToList
        With lst
            For Each elm In lst
                ' Each span that IsAttrSpan accepts is passed to SetContentEditable with True.
                SetContentEditable(elm, True)
            Next
        End With
        If objSelection IsNot Nothing Then
            objSelection.select
        End If

        Return blnRtn
    End Function

    ''' <summary>
    ''' Spans are matched by exact className equality. With blnEditedOnly, a span whose visible text
    ''' still equals its value is skipped. Example: spans valued "Tom" showing "Tommy" and "Tim"
    ''' give one pair ("Tom", "Tommy"), since only the first span per value is kept.
    ''' </summary>
    Public Function GetAttributedItems(Optional blnEditedOnly As Boolean = False) As NameAttPair()
        Dim lstRtn = New List(Of NameAttPair)
        Dim objBody = wbMain.Document.Body
        For Each elm As HtmlElement In objBody.GetElementsByTagName("span")
            If "" & elm.GetAttribute("className") = ATTRIBUTED_CLASS_NAME Then
                Dim key = elm.GetAttribute("value")
                Dim strInnerText As String = elm.InnerText
                If blnEditedOnly AndAlso key = strInnerText Then
                Else
                    If Not lstRtn.Exists(New Predicate(Of NameAttPair)(Function(obj As NameAttPair) obj.OriginalName = key)) Then

                        lstRtn.Add(New NameAttPair(key, strInnerText))
                    End If
                End If
            End If
        Next

        Return lstRtn.ToArray
    End Function

    ''' <summary>
    ''' Widens the selection to a whole paragraph and turns each br in it into a paragraph break.
    ''' </summary>
    Public Sub SplitParagraph()
        Dim objSelection As Object
        Dim objParentElement As Object
        Dim objRange As Object
        Dim vntDocument As Object = wbMain.Document.DomDocument

        ' Only a control selection is refused; an empty caret still yields a range to widen.
        Select Case LCase(vntDocument.selection.type)
            Case "control"
                Exit Sub
            Case Else
                objSelection = vntDocument.selection.createRange
        End Select

        Dim strHtml As String = ""
        Dim intTryCnt As Integer = 0
        Do
            ' Each pass collapses a copy to the selection start, takes that point's parent element
            ' and stretches the selection over that element's text. A nested inline parent
            ' therefore widens the range outward on the next pass.
            Dim objDuplicate = objSelection.duplicate

            objDuplicate.collapse(True)
            objParentElement = objDuplicate.parentElement
            objRange = vntDocument.body.createTextRange
            objRange.moveToElementText(objParentElement)
            objSelection.setEndPoint("StartToStart", objRange)
            objSelection.setEndPoint("EndToEnd", objRange)

            strHtml = objSelection.htmlText

            ' The loop stops once the widened HTML opens with a p tag.
            If Regex.IsMatch("" & strHtml, "\s*<p(\s+[^>]*)?>", RegexOptions.IgnoreCase) Then
                Exit Do
            End If
            intTryCnt += 1
            ' After eleven passes without reaching a p tag, the method leaves the document
            ' unchanged.
            If intTryCnt > 10 Then Exit Sub
        Loop

        ' Example: "<P>a<BR>b</P>" becomes "<P>a</p><p>b</P>", splitting one paragraph into two.
        strHtml = Regex.Replace("" & strHtml, "<br(\s*[^>]*)?/?>", "</p><p>", RegexOptions.IgnoreCase)
        Try
            objSelection.select()
            objSelection.pasteHTML(strHtml)

            ' The event is raised only when select and pasteHTML both succeed; an exception skips
            ' it silently.
            RaiseEvent EditorOperated(Me, New System.EventArgs())
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Nothing happens for empty or control selections, or when the selection contains a br or p
    ''' tag.
    ''' </summary>
    Public Sub SetSuffix(typSet As SUFFIX_TYPE)
        Dim vntRange As Object
        Dim objRange As Object
        Dim objTextRange As Object
        Dim objStartRange As Object
        Dim strRangeHtmlText As String
        Dim strTextRangeHtmlText As String
        Dim objDuplicate As Object
        Dim strDuplicateHTML As String
        Dim blnIsStartPos As Boolean
        Dim blnIsEndPos As Boolean
        Dim blnStartFromStart As Boolean
        Dim objParentElement_Pos As Object
        Dim objParentElement_Text As Object

        Dim objBody As Object
        Dim vntDocument As Object = wbMain.Document.DomDocument

        Select Case LCase(vntDocument.selection.type)
            Case "none", "control"
            Case Else
                objRange = vntDocument.selection.createRange
                strRangeHtmlText = objRange.htmlText

                If Regex.IsMatch("" & strRangeHtmlText, "<br(\s*[^>]*)?/?>|<p(\s+[^>]*)?>", RegexOptions.IgnoreCase) Then Exit Sub
                objStartRange = objRange.duplicate
                objStartRange.collapse(True)
                objParentElement_Pos = objStartRange.parentElement
                objDuplicate = objRange.duplicate
                objDuplicate.collapse(False)
                objParentElement_Text = objDuplicate.parentElement
                objBody = vntDocument.body
                objStartRange = objBody.createTextRange
                objStartRange.moveToElementText(objParentElement_Pos)
                objTextRange = objRange.duplicate
                ' objTextRange runs from the start of the element holding the selection start to
                ' the selection end. blnIsEndPos tests whether the selection's HTML is the tail of
                ' that text.
                objTextRange.setEndPoint("StartToStart", objStartRange)
                strTextRangeHtmlText = objTextRange.htmlText

                blnIsEndPos = Regex.IsMatch("" & strTextRangeHtmlText, Regex.Escape(strRangeHtmlText) & "$")

                objStartRange = objBody.createTextRange
                objStartRange.moveToElementText(objParentElement_Text)
                objDuplicate = objRange.duplicate
                ' objDuplicate runs from the selection start to the end of the element holding the
                ' selection end. blnIsStartPos tests whether the selection's HTML is its head.
                objDuplicate.setEndPoint("EndToEnd", objStartRange)
                strDuplicateHTML = objDuplicate.htmlText

                blnIsStartPos = Regex.IsMatch("" & strDuplicateHTML, "^" & Regex.Escape(strRangeHtmlText))
                blnStartFromStart = True
                ' When both tests hold, a widened range whose HTML equals the selection is
                ' preferred over the selection itself.
                If blnIsEndPos AndAlso blnIsStartPos Then
                    If strRangeHtmlText = strTextRangeHtmlText Then
                        vntRange = objTextRange
                    ElseIf strRangeHtmlText = strDuplicateHTML Then
                        vntRange = objDuplicate
                    Else
                        vntRange = objRange
                    End If
                ElseIf Not (blnIsEndPos = blnIsStartPos) Then
                    If blnIsEndPos Then
                        vntRange = objDuplicate
                    Else
                        vntRange = objTextRange
                        blnStartFromStart = False
                    End If
                Else
                    Exit Sub
                End If


                SetSuffixSub(vntRange, strRangeHtmlText, typSet, blnStartFromStart)
        End Select

    End Sub


    Public Function GetSelectedTargetText() As String
        Dim blnIsEditionMode As Boolean = RemoveContentEditableAttr()
        Try
            Dim objRange As Object = Nothing

            GetTargetRange(objRange)
            If objRange Is Nothing Then Return ""

            ' Returns "" when GetTargetRange leaves the range Nothing.
            Return objRange.text
        Finally
            SetAttrSpanMouseEvent(blnIsEditionMode)
        End Try
    End Function

    Public Function GetSelectedTargetHtml(Optional blnReSelect As Boolean = False) As String
        Dim blnIsEditionMode As Boolean = RemoveContentEditableAttr()
        Dim objRange As Object = Nothing



        Try
            GetTargetRange(objRange)

            If objRange Is Nothing Then Return ""

            Return objRange.htmlText
        Finally
            SetAttrSpanMouseEvent(blnIsEditionMode)
            ' Re-selection runs after the mouse events are restored and only when a range was
            ' found. The return value has already been taken before Finally runs.
            If blnReSelect AndAlso objRange IsNot Nothing Then objRange.select
        End Try
    End Function

    ''' <summary>
    ''' An empty strTarget uses GetTargetRange; any other value is looked up through
    ''' GetTargetRange1.
    ''' </summary>
    Public Sub AddHtmlToEndOfCurrentItem(strHtml As String, blnAddAsNewParagraph As Boolean, strTarget As String, Optional blnRaiseEditedEvent As Boolean = True)
        Dim blnIsEditionMode As Boolean = RemoveContentEditableAttr()
        Try
            Dim objRange As Object = Nothing
            If strTarget = "" Then
                GetTargetRange(objRange)
            Else
                GetTargetRange1(strTarget, objRange)
            End If

            If objRange Is Nothing Then Exit Sub

            Dim strHomeText As String = objRange.htmlText

            ' p tags are stripped first. If blnAddAsNewParagraph is False, "<p>x</p>" is appended
            ' inline as "x".
            Dim strAddHTML As String = Regex.Replace("" & strHtml, "</?p(\s+[^>]*)?>", "", RegexOptions.IgnoreCase)
            If blnAddAsNewParagraph Then
                ' For a new paragraph, HTML that holds its own paragraphs is added as it is; other
                ' HTML is wrapped in a paragraph.
                strAddHTML = If(strAddHTML <> strHtml, strHtml, "<p>" & strHtml & "</p>")
            End If
            strHomeText = strHomeText & strAddHTML
            ' The range's own HTML is rebuilt with the addition, so its content is deleted and
            ' pasted back with the new HTML after it. The caret is then collapsed to the end and
            ' scrolled into view.
            objRange.ExecCommand("Delete", False, Nothing)
            objRange.pasteHTML(strHomeText)
            objRange.collapse(False)
            objRange.scrollIntoView(True)

            Dim objBody = wbMain.Document.Body
            For Each objSpanElm As HtmlElement In objBody.GetElementsByTagName("SPAN")
                Dim m = Regex.Match("" & objSpanElm.OuterHtml,
                                    "^\s*<span(\s+[^>]*)?>",
                                    RegexOptions.IgnoreCase
                                    )
                If m.Success Then
                    Dim strSpanTag = m.Value
                    If Regex.IsMatch("" & strSpanTag, ATTR_PTN, RegexOptions.IgnoreCase) Then
                        ' After the paste, every Attr span in the body whose visible text no
                        ' longer equals its value is unwrapped, keeping its inner HTML.
                        If objSpanElm.InnerText <> "" & objSpanElm.GetAttribute("value") Then
                            objSpanElm.OuterHtml = objSpanElm.InnerHtml
                        End If
                    End If
                End If
            Next

            If blnRaiseEditedEvent Then
                RaiseEvent EditorOperated(Me, New System.EventArgs())
            End If
        Finally
            ' Mouse events are restored according to the mode captured on entry.
            SetAttrSpanMouseEvent(blnIsEditionMode)
        End Try

    End Sub

    ''' <summary>
    ''' Unwraps every font element that the filter accepts; KeepCurrentHilight is handed to the
    ''' filter unchanged.
    ''' </summary>
    Public Sub RemoveHilight(Optional blnKeepCurrentHilight As Boolean = False)
        Dim arg As New HilightSpanFilterArg()
        arg.KeepCurrentHilight = blnKeepCurrentHilight
        Dim body = wbMain.Document.Body

        While True
            ' The list is rebuilt each pass because setting OuterHtml re-creates child nodes,
            ' which can leave nested matches in the old list detached. The loop ends on the first
            ' pass that finds none.
            Dim lst = (From elm As HtmlElement In body.GetElementsByTagName("font")
                 Select elm
                 Where arg.FilterForHilight(elm)
                ).ToList

            If lst.Count = 0 Then Exit While
            For Each elm In lst
                elm.OuterHtml = elm.InnerHtml
            Next
        End While
    End Sub

    ''' <summary>
    ''' An empty strWord unwraps every Attr span; otherwise only spans whose value equals strWord
    ''' are unwrapped. Their inner HTML is kept in place.
    ''' </summary>
    Public Sub RemoveAttribute(Optional strWord As String = "")
        Dim body = wbMain.Document.Body
        For Each objSpanElm As HtmlElement In body.GetElementsByTagName("span")
            If "" & objSpanElm.GetAttribute("className") = ATTRIBUTED_CLASS_NAME AndAlso (strWord = "" OrElse "" & objSpanElm.GetAttribute("value") = strWord) Then
                objSpanElm.OuterHtml = objSpanElm.InnerHtml
            End If
        Next
    End Sub



End Class

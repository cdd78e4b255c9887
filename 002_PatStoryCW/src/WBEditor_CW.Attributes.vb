' Wraps keywords in the editor's web browser document in attributed span elements, replaces or
' renames them, and strips them out again. The instance methods work on the live document through
' text ranges found by FindText, advancing each range with collapse(False) so every search resumes
' after the previous hit, while RemoveAttributeInBody works on raw HTML text with regular
' expressions. ReplaceWithAttribute and IntersectAttr share one scheme: collect ranges for accept
' words, drop those matched by except words, collect ranges of existing attributed spans, then
' test each keyword hit against both lists. When m_blnIsWorkEditor is False, each of those two
' methods calls RemoveContentEditableAttr first and SetAttrSpanMouseEvent(False) in its Finally
' block.
Imports System.Text.RegularExpressions
Imports System.Web

Partial Public Class WBEditor_CW
    Inherits UserControl

    ''' <summary>
    ''' {0} is filled once with the HTML-encoded word, so it appears both as the value attribute and
    ''' as the visible text; for a&amp;b the markup reads value="a&amp;amp;b" and the text
    ''' a&amp;amp;b.
    ''' </summary>
    Public Const TAG_SPAN_ATTR_PTN As String = "<span class=""" & ATTRIBUTED_CLASS_NAME & """ value=""{0}"">{0}</span>"
    Public Const SPAN_TAG_GRP As String = "SPAN_GRP"
    ''' <summary>
    ''' The lazy .*? ends each match at the first &lt;/span&gt; after the opening tag, and without
    ''' RegexOptions.Singleline a match cannot cross a line break. SPAN_TAG_GRP captures only the
    ''' opening tag so callers can test its attributes on their own.
    ''' </summary>
    Public Const INNER_SPAN_PTN As String = "(?<" & SPAN_TAG_GRP & "><span(\s+[^>]*)?>).*?</span>"
    ''' <summary>
    ''' When False, ReplaceWithAttribute and IntersectAttr bracket their work with
    ''' RemoveContentEditableAttr and SetAttrSpanMouseEvent(False).
    ''' </summary>
    Dim m_blnIsWorkEditor As Boolean

    ''' <summary>
    ''' Raised by CheckEditedAttributedItem, only when GetAttributedItems(True) returns at least one
    ''' pair.
    ''' </summary>
    Public Event AttributeItemEdited As AttributeItemEditedEventHandler

    ''' <summary>
    ''' Works on HTML text, not the live document. An empty strWord unwraps every span whose opening
    ''' tag matches ATTR_PTN; otherwise only those spans whose decoded inner text equals strWord
    ''' exactly are unwrapped.
    ''' </summary>
    Public Shared Function RemoveAttributeInBody(ByVal strBody As String, Optional ByVal strWord As String = "") As String
        Dim strResult As String = strBody
        Dim alstItem As New List(Of KeyValuePair(Of String, String))
        ' Prefixing with "" turns a Nothing body into an empty string, so Regex.Matches gets no
        ' null argument and finds no matches.
        Dim mtches As MatchCollection = Regex.Matches("" & strResult, INNER_SPAN_PTN, RegexOptions.IgnoreCase)
        For Each mtch As Match In mtches
            Dim strSpanTag As String = "" & mtch.Groups(SPAN_TAG_GRP).Value
            If Regex.IsMatch("" & strSpanTag, ATTR_PTN, RegexOptions.IgnoreCase) Then
                Dim strWholeTag As String = "" & mtch.Value
                ' Stripping every tag leaves the still-encoded inner text, which becomes the
                ' replacement so the result stays valid HTML; decoding is used only for the
                ' comparison, so strWord a&b matches inner text a&amp;b.
                Dim strInner As String = Regex.Replace("" & strWholeTag, "<[^>]+>", "")
                If strWord = "" OrElse HttpUtility.HtmlDecode(strInner) = strWord Then
                    ' Identical span markup is recorded once, because the VB Replace below already
                    ' substitutes every occurrence of it.
                    If Not alstItem.Exists(Function(prItem) prItem.Key = strWholeTag) Then
                        alstItem.Add(New KeyValuePair(Of String, String)(strWholeTag, strInner))
                    End If
                End If
            End If
        Next
        For Each pr As KeyValuePair(Of String, String) In alstItem
            strResult = Replace(strResult, pr.Key, pr.Value)
        Next
        Return strResult
    End Function

    ''' <summary>
    ''' Wraps each keyword hit that sits under a &lt;p&gt; element in an attributed span and returns
    ''' how many were wrapped. Sorting longest first matters: once "New York" is wrapped, a later
    ''' search for "York" finds it inside an attributed span, the ancestor walk stops there, and it
    ''' is left alone.
    ''' </summary>
    Public Function SetAttr(ByVal astrKeyWord() As String) As Integer
        Dim intSuccess As Integer = 0
        Dim alstKeyWord As List(Of String) = astrKeyWord.OrderByDescending(Function(strS) strS.Length).ToList
        For Each strBase As String In alstKeyWord
            Dim strKeyWord As String = strBase
            Dim objDom As Object = wbMain.Document.DomDocument
            Dim objBody As Object = objDom.body
            Dim strEncOrg As String = strKeyWord
            Dim strEnc As String
            ' The span markup is built once per keyword and pasted at every qualifying hit.
            strEnc = clsUtil_CW.GetStringFormat(TAG_SPAN_ATTR_PTN, HttpUtility.HtmlEncode(strEncOrg))
            Dim objTR As Object = objBody.createTextRange()
            While FindText(objTR, strBase, True, False)
                Dim blnIsBlock As Boolean = False
                Dim pr As Object = objTR.parentElement
                Dim intPar As Integer = 0
                ' Walks upward from the hit's parent, testing each element's own opening tag. A
                ' <p> makes the hit eligible; an attributed span ends the walk without it; after
                ' eleven elements have been checked with neither, or when the walk passes the
                ' root, the hit is left ineligible.
                While True
                    Dim strOuterHTML As String = ""
                    strOuterHTML = pr.OuterHtml
                    If Regex.IsMatch("" & strOuterHTML, "^\s*<p(\s+[^>]*)?>", RegexOptions.IgnoreCase) Then
                        blnIsBlock = True
                        Exit While
                    End If
                    Dim mtch As Match = Regex.Match("" & strOuterHTML, "^\s*<span(\s+[^>]*)?>", RegexOptions.IgnoreCase)
                    If mtch.Success Then
                        Dim strInnerSpanTag As String = mtch.Value
                        If Regex.IsMatch("" & strInnerSpanTag, ATTR_PTN, RegexOptions.IgnoreCase) Then
                            Exit While
                        End If
                    End If
                    intPar += 1
                    If intPar > 10 Then
                        Exit While
                    End If
                    pr = pr.parentElement
                    If pr Is Nothing Then
                        Exit While
                    End If
                End While
                If blnIsBlock Then
                    objTR.pasteHTML(strEnc)
                    intSuccess += 1
                End If
                ' Collapsing to the end, whether or not anything was pasted, lets FindText resume
                ' after this hit so the loop does not revisit it.
                objTR.collapse(False)
            End While
        Next
        Return intSuccess
    End Function
    ''' <summary>
    ''' Replaces keyword hits with strReplWord, optionally wrapped as an attributed span, and
    ''' returns the count. A hit is replaced only when some accept-word range passes IsSameAt with
    ''' it and no attributed span range passes IsInside, so an empty accept list replaces nothing;
    ''' an empty keyword returns 0 at once.
    ''' </summary>
    Public Function ReplaceWithAttribute(ByVal strKeyWord As String, ByVal strReplWord As String, ByVal astrAcceptWord() As String, ByVal astrExceptWord() As String, ByVal blnSetAttribute As Boolean) As Integer
        Dim intSuccess As Integer = 0

        If strKeyWord = "" Then
            Return intSuccess
        End If

        If Not m_blnIsWorkEditor Then
            RemoveContentEditableAttr()
        End If
        Try
            Dim objCtrl As New ReplaceWithAttrLocals
            Dim alstAccept As List(Of String) = astrAcceptWord.OrderByDescending(Function(strS) strS.Length).ToList
            Dim alstExcept As List(Of String) = astrExceptWord.OrderByDescending(Function(strS) strS.Length).ToList
            Dim objDom As Object = wbMain.Document.DomDocument
            Dim objBody As Object = objDom.body

            Dim alstObjTRAccept As New List(Of Object)
            For Each strWord As String In alstAccept
                Dim objTRWord As Object = objBody.createTextRange()
                Do While FindText(objTRWord, strWord, True, False)
                    alstObjTRAccept.Add(objTRWord.duplicate)
                    objTRWord.collapse(False)
                Loop
            Next

            Dim alstObjTRExcept As New List(Of Object)
            For Each strWord As String In alstExcept
                Dim objTRWord As Object = objBody.createTextRange()
                Do While FindText(objTRWord, strWord, True, False)
                    alstObjTRExcept.Add(objTRWord.duplicate)
                    objTRWord.collapse(False)
                Loop
            Next

            Dim alstObjTRError As New List(Of Object)
            ' Accepted ranges that IsSame pairs with an except range are gathered first and
            ' removed after the loop, since removing inside this index loop would shift the
            ' remaining indices.
            For intI As Integer = 0 To alstObjTRAccept.Count - 1
                Dim objCtrl1 As New ReplaceWithAttrLocals With {.objTR = alstObjTRAccept(intI)}
                If alstObjTRExcept.Exists(AddressOf objCtrl1.IsSame) Then
                    alstObjTRError.Add(objCtrl1.objTR)
                End If
            Next
            For Each objError As Object In alstObjTRError
                alstObjTRAccept.Remove(objError)
            Next

            Dim objElBody As HtmlElement = wbMain.Document.Body
            Dim alstObjTRAttr As New List(Of Object)
            For Each objElSpan As HtmlElement In objElBody.GetElementsByTagName("span")
                Dim strClass As String = "" & objElSpan.GetAttribute("className")
                If strClass = ATTRIBUTED_CLASS_NAME Then
                    Dim objRangeSpanBody As Object = objElSpan.DomElement
                    Dim objTRAttr As Object = objBody.createTextRange()
                    objTRAttr.moveToElementText(objRangeSpanBody)
                    alstObjTRAttr.Add(objTRAttr.duplicate)
                End If
            Next

            Dim objTRWBody As Object = objBody.createTextRange()
            Dim alstObjTRWBody As New List(Of Object)
            Do While FindText(objTRWBody, strKeyWord, True, False)
                alstObjTRWBody.Add(objTRWBody.duplicate)
                objTRWBody.collapse(False)
            Loop
            ' This early return still runs the Finally block. The collected ranges serve only this
            ' count; the loop below searches the body again with objCtrl.objTR so IsSameAt and
            ' IsInside can read the current hit.
            If alstObjTRWBody.Count = 0 Then
                Return intSuccess
            End If

            objCtrl.objTR = objBody.createTextRange()
            ' Encoding makes markup characters in the new word appear as text, so "<b>" pastes as
            ' "&lt;b&gt;".
            Dim strEncRepl As String = HttpUtility.HtmlEncode(strReplWord)
            Dim strRepl As String
            If blnSetAttribute Then
                strRepl = clsUtil_CW.GetStringFormat(TAG_SPAN_ATTR_PTN, strEncRepl)
            Else
                strRepl = strEncRepl
            End If

            Do While FindText(objCtrl.objTR, strKeyWord, True, False)
                If alstObjTRAccept.Exists(AddressOf objCtrl.IsSameAt) AndAlso Not alstObjTRAttr.Exists(AddressOf objCtrl.IsInside) Then
                    ' The found text is deleted before the replacement is pasted in its place, and
                    ' collapse(False) then moves the search start to the end of the current range.
                    objCtrl.objTR.ExecCommand("Delete", False, Nothing)
                    objCtrl.objTR.pasteHTML(strRepl)
                    intSuccess += 1
                End If
                objCtrl.objTR.collapse(False)
            Loop
            RaiseEvent EditorOperated(Me, New EventArgs)
            Return intSuccess
        Finally
            If Not m_blnIsWorkEditor Then
                SetAttrSpanMouseEvent(False)
            End If
            ' Re-enabled on every exit path, including the early return and any exception.
            Enabled = True
        End Try

    End Function

    ''' <summary>
    ''' Reports whether some keyword hit both passes HasSameAt with a remaining accept range and
    ''' lies in an existing attributed span per IsInside; it returns True on the first such hit and
    ''' False when none is found.
    ''' </summary>
    Public Function IntersectAttr(ByVal strKeyWord As String, ByVal astrAcceptWord() As String, ByVal astrExceptWord() As String) As Boolean
        Dim alstAccept As List(Of String) = astrAcceptWord.OrderByDescending(Function(strS) strS.Length).ToList
        Dim alstExcept As List(Of String) = astrExceptWord.OrderByDescending(Function(strS) strS.Length).ToList
        If Not m_blnIsWorkEditor Then
            RemoveContentEditableAttr()
        End If
        Try
            Dim objCtrl As New IntersectAttrLocals
            Dim objDom As Object = wbMain.Document.DomDocument
            Dim objBody As Object = objDom.body

            Dim alstObjTRAccept As New List(Of Object)
            For Each strWord As String In alstAccept
                Dim objTRWord As Object = objBody.createTextRange()
                Do While FindText(objTRWord, strWord, True, False)
                    alstObjTRAccept.Add(objTRWord.duplicate)
                    objTRWord.collapse(False)
                Loop
            Next

            Dim alstObjTRExcept As New List(Of Object)
            For Each strWord As String In alstExcept
                Dim objTRWord As Object = objBody.createTextRange()
                Do While FindText(objTRWord, strWord, True, False)
                    alstObjTRExcept.Add(objTRWord.duplicate)
                    objTRWord.collapse(False)
                Loop
            Next

            Dim alstObjTRError As New List(Of Object)
            For intI As Integer = 0 To alstObjTRAccept.Count - 1
                Dim objCtrl1 As New IntersectAttrLocals With {.objTR = alstObjTRAccept(intI)}
                If alstObjTRExcept.Exists(AddressOf objCtrl1.IsSame) Then
                    alstObjTRError.Add(objCtrl1.objTR)
                End If
            Next
            For Each objError As Object In alstObjTRError
                alstObjTRAccept.Remove(objError)
            Next

            objCtrl.objTR = objBody.createTextRange()
            Dim strEnc As String = HttpUtility.HtmlEncode(strKeyWord)

            Dim objElBody As HtmlElement = wbMain.Document.Body
            Dim alstObjTRAttr As New List(Of Object)
            For Each objElSpan As HtmlElement In objElBody.GetElementsByTagName("span")
                Dim strClass As String = "" & objElSpan.GetAttribute("className")
                If strClass = ATTRIBUTED_CLASS_NAME Then
                    Dim objRangeSpanBody As Object = objElSpan.DomElement
                    Dim objTRAttr As Object = objBody.createTextRange()
                    objTRAttr.moveToElementText(objRangeSpanBody)
                    alstObjTRAttr.Add(objTRAttr.duplicate)
                End If
            Next

            Do While FindText(objCtrl.objTR, strKeyWord, True, False)
                If alstObjTRAccept.Exists(AddressOf objCtrl.HasSameAt) AndAlso alstObjTRAttr.Exists(AddressOf objCtrl.IsInside) Then
                    Return True
                End If
                objCtrl.objTR.collapse(False)
            Loop
            Return False
        Finally
            If Not m_blnIsWorkEditor Then
                SetAttrSpanMouseEvent(False)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Renames attributed spans: each span whose value attribute equals a pair's OriginalName gets
    ''' NewName as both value and text. Spans are grouped by their original value before any is
    ''' changed, so a swap of A to B and B to A gives each span exactly one rename instead of
    ''' chaining.
    ''' </summary>
    Public Sub ReplaceAttributedItem(ByVal anap() As NameAttPair)

        Dim dic As New Dictionary(Of String, List(Of HtmlElement))
        Dim alstAnap = anap.ToList
        For Each nap As NameAttPair In alstAnap
           ' Dictionary.Add throws ArgumentException if two pairs share an OriginalName, so those
           ' names must be distinct.
           dic.Add(nap.OriginalName, New List(Of HtmlElement))
        Next

        Dim objElBody As HtmlElement = wbMain.Document.Body
        For Each objEl As HtmlElement In objElBody.GetElementsByTagName("span")
            If objEl.GetAttribute("className") = ATTRIBUTED_CLASS_NAME Then
                ' Attributed spans with blank or whitespace-only text are deleted outright rather
                ' than renamed; spans whose value matches no pair are left untouched.
                If Trim("" & objEl.InnerText) = "" Then
                    objEl.SetAttribute("className", "")
                    objEl.OuterHtml = ""
                Else
                    Dim strKey As String = objEl.GetAttribute("value")
                    If dic.ContainsKey(strKey) Then
                        Dim list As List(Of HtmlElement) = dic(strKey)
                        list.Add(objEl)
                    End If
                End If
            End If
        Next

        For Each nap As NameAttPair In alstAnap
            Dim strKey As String = nap.OriginalName
            Dim strVal As String = nap.NewName
            Dim list As List(Of HtmlElement) = dic(strKey)
            For Each objEl As HtmlElement In list
                objEl.SetAttribute("value", strVal)
                ' Setting InnerText writes plain text, so NewName needs no HTML encoding here.
                objEl.InnerText = strVal
            Next
        Next
        RaiseEvent EditorOperated(Me, New EventArgs)
    End Sub

    Public Sub CheckEditedAttributedItem()
        ' Does nothing unless both m_blnEdition_R and m_blnReady are True.
        If Not m_blnEdition_R OrElse Not m_blnReady Then
            Return
        End If
        Dim anap() As NameAttPair = GetAttributedItems(True)
        If anap.Length > 0 Then
            RaiseEvent AttributeItemEdited(Me, New AttributeItemEditedEventArgs(anap))
        End If
    End Sub

End Class

' Provides the editor control's selection helpers and the small value and event-argument classes
' it passes around. The selection helpers drive the browser control's MSHTML document through
' late-bound calls. GetSelectedParagraphRange widens the current text selection to whole
' paragraphs and can step past paragraphs holding only 【】 item names. IsEditableSelectedRange
' walks up from the selection to decide whether it may be edited, and SetContentEditable toggles
' one element's editability. The nested classes only carry data: highlight search settings parsed
' from word lists, rename pairs and key-down details.
Imports System.Text.RegularExpressions
Imports PatStoryCW.clsPatStory_Common_CW_BL
Imports PatStoryCW.clsSTNXCS
Imports PatStoryCW.clsPatStory_DocCommon_CW

Partial Public Class WBEditor_CW
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Returns the selection widened to paragraph boundaries as an MSHTML text range, or Nothing
    ''' when there is no text selection or when item-name skipping lands back on the paragraph
    ''' already skipped.
    ''' </summary>
    Private Function GetSelectedParagraphRange(Optional blnReSelect As Boolean = False, Optional blnExceptItemName As Boolean = False)

        Dim objHtmlDocument = wbMain.Document.DomDocument
        Dim typSelection = LCase(objHtmlDocument.selection.type)

        ' A "none" selection has no range to widen, and a "control" selection's createRange gives
        ' a control range that lacks the text-range calls used below.
        If typSelection = "none" OrElse
            typSelection = "control" Then
            Return Nothing
        End If

        Dim rngSelection As Object = objHtmlDocument.selection.createRange()
        Dim intLoopCnt As Integer = 0
        Dim rngAfter As Object = Nothing

        ' Each pass stretches the range out to cover the full text of the elements that hold its
        ' start and its end, until the stretched HTML holds a paragraph tag.
        Do
            Dim rng1 As Object = rngSelection.duplicate()
            rng1.collapse(True)
            Dim elm1 As Object = rng1.parentElement

            Dim rng2 As Object = rngSelection.duplicate()
            rng2.collapse(False)
            Dim elm2 As Object = rng2.parentElement

            Dim objBody As Object = objHtmlDocument.body
            Dim rngWhole As Object = objBody.createTextRange

            ' Setting endpoints from a range placed over the whole element text widens the
            ' selection start to that element's start, and likewise widens the end to its
            ' element's end.
            rngWhole.moveToElementText(elm1)
            rngSelection.setEndPoint("StartToStart", rngWhole)

            rngWhole.moveToElementText(elm2)
            rngSelection.setEndPoint("EndToEnd", rngWhole)

            Dim strTmp As String = rngSelection.htmlText
            ' The pattern is not anchored, so a <p tag anywhere in the range's HTML counts as
            ' having reached paragraph level.
            If Regex.IsMatch("" & strTmp, "\s*<p(\s+[^>]*)?>", RegexOptions.IgnoreCase) Then
                Dim strText As String = rngSelection.text
                ' Text made only of bracketed names, such as "【名称】" or "【名称】【符号】", matches;
                ' "【名称】本文" does not, so that paragraph is kept.
                If blnExceptItemName AndAlso Regex.IsMatch("" & strText, "^(\s*【[^】]+】)+\s*$") Then
                    If rngAfter IsNot Nothing Then

                        ' 直前の項目名部分と直後の選択範囲の結合判定
                        If rngSelection.compareEndPoints("StartToStart", rngAfter) = 0 Then

                            ' 結合範囲が１行の【】項目名だけの場合は、
                            ' 前行の【】項目名部分との結合を行わない
                            Return Nothing

                        End If
                    End If
                    ' rngAfter keeps the item-name paragraph so the next pass can tell whether it
                    ' expanded back onto it.
                    rngAfter = rngSelection.duplicate()
                    ' Collapsing to the end and moving both endpoints one character forward leaves
                    ' an empty range just past the item-name paragraph, which the next pass
                    ' expands to its own paragraph.
                    rngSelection.collapse(False)
                    rngSelection.moveEnd("character", 1)
                    rngSelection.moveStart("character", 1)
                    ' The pass limit restarts for each skipped item-name paragraph, so long runs
                    ' of them are not cut short.
                    intLoopCnt = 0
                Else
                    Exit Do
                End If
            End If

            intLoopCnt += 1
            ' After eleven passes without finding a paragraph tag the loop gives up, and the
            ' partly widened range is still returned.
            If intLoopCnt > 10 Then
                Exit Do
            End If
        Loop
        ' Without reselecting, the returned range is widened but the visible selection in the
        ' browser stays as the user made it.
        If blnReSelect Then
            rngSelection.select()
        End If
        Return rngSelection

    End Function
    ''' <summary>
    ''' Returns True when the selection is not plain text, or when the nearest qualifying ancestor
    ''' is a paragraph; False when a span whose opening tag matches ATTR_PTN is met first or no
    ''' paragraph is found within eleven levels.
    ''' </summary>
    Private Function IsEditableSelectedRange() As Boolean

        Dim objHtmlDocument = wbMain.Document.DomDocument
        Dim typSelection As String = LCase(objHtmlDocument.selection.type)

        If typSelection <> "text" Then Return True

        Dim rng As Object = objHtmlDocument.selection.createRange()
        Dim objPE As Object = rng.parentElement
        Dim intLoopCnt As Integer = 0

        Do
            Dim strBackup As String = objPE.OuterHtml
            ' The paragraph test is unanchored against the whole outer HTML, so an element
            ' containing a <p tag anywhere also returns True.
            If Regex.IsMatch("" & strBackup, "\s*<p(\s+[^>]*)?>", RegexOptions.IgnoreCase) Then
                Return True
            Else
                ' Only the opening span tag is matched, so attributes on nested elements do not
                ' affect the ATTR_PTN check.
                Dim m = Regex.Match("" & strBackup, "^\s*<span(\s+[^>]*)?>", RegexOptions.IgnoreCase)
                If m.Success Then
                    Dim strElm As String = m.Value
                    If Regex.IsMatch("" & strElm, ATTR_PTN, RegexOptions.IgnoreCase) Then
                        Return False
                    End If
                End If
            End If
            intLoopCnt += 1
            If intLoopCnt > 10 Then Return False
            objPE = objPE.parentElement
        Loop

    End Function

    ''' <summary>
    ''' Makes an element editable by removing its contentEditable attribute from its markup, so it
    ''' again follows its parent's editability, or locks it by setting the attribute to "false".
    ''' </summary>
    Private Sub SetContentEditable(he As HtmlElement, blnEditable As Boolean)
        If blnEditable Then
            ' For example, <span contentEditable=false class=x> becomes <span class=x>. Assigning
            ' OuterHtml makes the browser re-parse the element from this markup.
            Dim strHtml As String = Regex.Replace("" & he.OuterHtml, "contentEditable=[^\s>]+\s*?", "")
            he.OuterHtml = strHtml
        Else
            he.SetAttribute("contentEditable", "false")
        End If
    End Sub

    ''' <summary>
    ''' Holds a piece of text with its position and suffix type; only the type can change after
    ''' construction.
    ''' </summary>
    Private Class SuffixPosInfo

        Private m_strText As String = ""
        Private m_intPos As Integer = 0
        Private m_typ As SUFFIX_TYPE = SUFFIX_TYPE.None

        Public Sub New(Optional strText As String = "", Optional intPos As Integer = 0, Optional typ As SUFFIX_TYPE = SUFFIX_TYPE.None)
            m_strText = strText
            m_intPos = intPos
            m_typ = typ
        End Sub
        Public ReadOnly Property Text As String
            Get
                Return m_strText
            End Get
        End Property
        Public ReadOnly Property Index As Integer
            Get
                Return m_intPos
            End Get
        End Property
        Public Property Type As SUFFIX_TYPE
            Get
                Return m_typ
            End Get
            Set(value As SUFFIX_TYPE)
                m_typ = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Carries highlight-search settings: coloured words, words to exclude, an optional target and
    ''' flags, or a SequentialWordColors set instead of a word list.
    ''' </summary>
    Public Class SearchWordInfo

        Private m_aHilightWordColors As HilightWordColorInfo() = Nothing
        Private m_astrExceptHilightWords As String() = Nothing
        Private m_strTarget As String = ""
        Private m_strTargetAreaText As String = ""
        Private m_blnHilightOutOfTargetArea As Boolean = False
        Private m_blnKeepCurrentHilight As Boolean = False
        Private m_seqWordColors As SequentialWordColors = Nothing
        Private m_blnMatchWideNarrow As Boolean = False

        Public Sub New(strHilightWords As String)
            SetInit(strHilightWords, Nothing, "", False)
        End Sub
        Public Sub New(strHilightWords As String, astrExceptHilightWords As String(), Optional strTarget As String = "")
            SetInit(strHilightWords, astrExceptHilightWords, strTarget, False)
        End Sub
        ''' <summary>
        ''' Colour arrays are stored as given, and Target stays an empty string with these
        ''' constructors.
        ''' </summary>
        Public Sub New(aHilightWordColors As HilightWordColorInfo(), astrExceptHilightWords As String(), Optional blnKeepCurrentHilight As Boolean = False)
            m_aHilightWordColors = aHilightWordColors
            m_astrExceptHilightWords = astrExceptHilightWords
            m_blnKeepCurrentHilight = blnKeepCurrentHilight
        End Sub
        Public Sub New(aHilightWordColors As HilightWordColorInfo(), Optional blnKeepCurrentHilight As Boolean = False)
            m_aHilightWordColors = aHilightWordColors
            m_astrExceptHilightWords = Nothing
            m_blnKeepCurrentHilight = blnKeepCurrentHilight
        End Sub
        ''' <summary>
        ''' This form sets no highlight words, so ExistHilightWord is False and callers see the
        ''' settings only through WordPartColors.
        ''' </summary>
        Public Sub New(seqWordColors As SequentialWordColors, Optional strTarget As String = "")
            m_seqWordColors = seqWordColors
            m_strTarget = strTarget
        End Sub
        Public ReadOnly Property HilightWordColors As HilightWordColorInfo()
            Get
                Return m_aHilightWordColors
            End Get
        End Property
        Public ReadOnly Property ExceptHilightWords As String()
            Get
                Return m_astrExceptHilightWords
            End Get
        End Property
        Public Property Target As String
            Get
                Return m_strTarget
            End Get
            Set(value As String)
                m_strTarget = value
            End Set
        End Property
        Public Property TargetAreaText As String
            Get
                Return m_strTargetAreaText
            End Get
            Set(value As String)
                m_strTargetAreaText = value
            End Set
        End Property
        Public Property HilightOutOfTargetArea As Boolean
            Get
                Return m_blnHilightOutOfTargetArea
            End Get
            Set(value As Boolean)
                m_blnHilightOutOfTargetArea = value
            End Set
        End Property
        Public ReadOnly Property ExistHilightWord As Boolean
            Get
                ' The colour array stays Nothing after the SequentialWordColors constructor,
                ' which counts as no hilight word.
                Return m_aHilightWordColors IsNot Nothing AndAlso m_aHilightWordColors.Length > 0
            End Get
        End Property
        Public ReadOnly Property KeepCurrentHilight As Boolean
            Get
                Return m_blnKeepCurrentHilight
            End Get
        End Property
        Public ReadOnly Property WordPartColors As SequentialWordColors
            Get
                Return m_seqWordColors
            End Get
        End Property
        Public Property MatchWideNarrow As Boolean
            Get
                Return m_blnMatchWideNarrow
            End Get
            Set(value As Boolean)
                m_blnMatchWideNarrow = value
            End Set
        End Property
        ''' <summary>
        ''' Builds the coloured word list from multi-line text: each line is one group, and its
        ''' words are separated by tabs.
        ''' </summary>
        Private Sub SetInit(strHilightWords As String, astrExceptHilightWords As String(), strTarget As String, blnKeepCurrentHilight As Boolean)

            Dim hws As New List(Of HilightWordColorInfo)
            Dim hlc As New HilightTextColor(New Color() {})
            Dim strTemp As String = clsUtil_CW.TrimMultiLine(strHilightWords)

            ' Empty input still leaves an empty array rather than Nothing.
            If strTemp <> "" Then
                Dim astrLine As String()
                Dim astrWord As String()
                Dim strLine As String
                Dim typColor As HilightTextColor.TEXT_COLOR
                Dim strWord As String

                astrLine = Split(strTemp, vbLf)

                For Each strLine In astrLine

                    ' The colour is chosen once per line from the whole line text, so every word
                    ' on that line shares it.
                    typColor = hlc.GetTextColor(strLine)

                    astrWord = Split(Trim(strLine), vbTab)

                    For Each strWord In astrWord
                        If strWord <> "" Then
                            ' For "A<tab>B" on line one and "C" on line two, A and B get line
                            ' one's background colour and C gets line two's.
                            hws.Add(New HilightWordColorInfo(Trim(strWord), typColor.BackColor, ""))
                        End If
                    Next
                Next
            End If
            m_aHilightWordColors = hws.ToArray
            m_astrExceptHilightWords = astrExceptHilightWords
            m_strTarget = strTarget
            ' Every SetInit caller passes False here, so string-based settings never keep the
            ' current highlight.
            m_blnKeepCurrentHilight = blnKeepCurrentHilight

        End Sub
    End Class
    ''' <summary>
    ''' Pairs an attribute item's original name with its new name.
    ''' </summary>
    Public Class NameAttPair
        Private m_strOrgName As String
        Private m_strNewName As String
        Public Sub New(strOrgName As String, Optional strNewName As String = "")
            m_strOrgName = strOrgName
            ' When no new name is given the pair starts as unchanged; VB's string comparison
            ' treats Nothing like "" here, so Nothing also falls back to the original name.
            If strNewName = "" Then strNewName = strOrgName
            m_strNewName = strNewName
        End Sub
        Public ReadOnly Property OriginalName As String
            Get
                Return m_strOrgName
            End Get
        End Property
        Public Property NewName As String
            Get
                Return m_strNewName
            End Get
            Set(ByVal value As String)
                m_strNewName = value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Event data listing the name pairs affected by an attribute-item edit.
    ''' </summary>
    Public Class AttributeItemEditedEventArgs
        Inherits EventArgs
        Private m_naps As NameAttPair()
        Public Sub New(naps As NameAttPair())
            ' The array reference is stored as passed, so later changes by the caller show through
            ' NameAttributes.
            m_naps = naps
        End Sub
        Public ReadOnly Property NameAttributes As NameAttPair()
            Get
                Return m_naps
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Event data for a key pressed in the editor, with the key and its modifier keys kept apart.
    ''' </summary>
    Public Class EditorKeyDownEventArgs
        Inherits EventArgs

        Private m_keyCode As Keys
        Private m_keyModifiers As Keys

        ''' <summary>
        ''' Modifiers defaults to Keys.None for plain key presses.
        ''' </summary>
        Public Sub New(keyCode As Keys, Optional keyModifiers As Keys = Keys.None)
            m_keyCode = keyCode
            m_keyModifiers = keyModifiers
        End Sub
        Public ReadOnly Property KeyCode As Keys
            Get
                Return m_keyCode
            End Get
        End Property
        Public ReadOnly Property Modifiers As Keys
            Get
                Return m_keyModifiers
            End Get
        End Property
    End Class
End Class

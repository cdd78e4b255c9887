' Shared helpers for a document viewer and its keyword features. They map rectangles through image
' rotation and zoom, parse numbers written with a "×10" exponent, and rejoin hard-wrapped text
' lines. They also match words and keywords, pull ordinal-prefixed Latin words and value-unit
' pairs out of text, fit images into a WebBrowser, and scale grids by DPI. GetZoomedArea builds on
' GetRotatedArea, RemoveIntervalNewLine measures lines through GetTextWithoutTag, and SetImageSize
' calls GetImageSizeFitInWB for each image. IsMatchKeyWord reads its search mode from a combo that
' SetThesaurusSearchMethodCombo must have bound first. No state is shared between calls.
Option Explicit On

Imports Ionic.Zip
Imports System.IO
Imports System.Xml.Serialization

Imports System.Text.RegularExpressions
Imports AddInDBMng_CW.clsUtil_CW
Partial Public Class clsPatStory_Common_CW_BL

    ''' <summary>
    ''' Maps a rectangle given in an image of size sizBase onto the same image turned by rot. For
    ''' quarter turns, width and height swap. Example: base 100x50 and area (10,5,20,8) give
    ''' (37,10,8,20) at Angle90 and (70,37,20,8) at Angle180.
    ''' </summary>
    Public Shared Function GetRotatedArea(
       ByVal sizBase As Size _
       , ByVal recArea As Rectangle _
       , ByVal rot As IMAGE_ROTATION _
       , Optional ByVal blnReverse As Boolean = False _
       ) As Rectangle

        Dim angle As IMAGE_ANGLE = IMAGE_ANGLE.Angle0

        ' The inverse of a 90 or 270 turn is the other quarter turn, so a half turn is combined in
        ' first; 0 and 180 are their own inverses and skip it. This relies on GetRotatedAngle
        ' composing turns.
        If blnReverse Then
            Select Case rot
                Case IMAGE_ROTATION.Rotate90, IMAGE_ROTATION.Rotate270
                Case Else
                    GoTo Rotated
            End Select
            angle = GetRotatedAngle(angle, IMAGE_ROTATION.Rotate180)
        End If
Rotated:


        angle = GetRotatedAngle(angle, rot)

        Dim x As Integer
        Dim y As Integer
        Dim wid As Integer
        Dim hei As Integer
        ' sizBase is the unrotated size, so for quarter turns the offsets are taken from the axis
        ' that becomes the new one: Height for x at 90, Width for y at 270.
        Select Case angle
            Case IMAGE_ANGLE.Angle270
                x = recArea.Y
                y = sizBase.Width - recArea.X - recArea.Width
                wid = recArea.Height
                hei = recArea.Width
            Case IMAGE_ANGLE.Angle180
                x = sizBase.Width - recArea.X - recArea.Width
                y = sizBase.Height - recArea.Y - recArea.Height
                wid = recArea.Width
                hei = recArea.Height
            Case IMAGE_ANGLE.Angle90
                x = sizBase.Height - recArea.Y - recArea.Height
                y = recArea.X
                wid = recArea.Height
                hei = recArea.Width
            Case Else
                x = recArea.X
                y = recArea.Y
                wid = recArea.Width
                hei = recArea.Height
        End Select
        Dim recRet As New Rectangle(x, y, wid, hei)
        Return recRet
    End Function
    ''' <summary>
    ''' Rotates first and then scales by dblRatio. Each component is rounded up, so a ratio of 1.5
    ''' turns (37,10,8,20) into (56,15,12,30).
    ''' </summary>
    Public Shared Function GetZoomedArea( _
       ByVal sizBase As Size _
       , ByVal recArea As Rectangle _
       , ByVal dblRatio As Double _
       , ByVal rot As IMAGE_ROTATION _
       , Optional ByVal blnReverse As Boolean = False _
    ) As Rectangle

        Dim recBase As Rectangle = GetRotatedArea(sizBase, recArea, rot, blnReverse)

        GetZoomedArea = New Rectangle( _
            Math.Ceiling(recBase.X * dblRatio) _
            , Math.Ceiling(recBase.Y * dblRatio) _
            , Math.Ceiling(recBase.Width * dblRatio) _
            , Math.Ceiling(recBase.Height * dblRatio) _
        )
    End Function
    ''' <summary>
    ''' Accepts a plain number or a mantissa with a "×10" exponent, e.g.
    ''' "1.5×10&lt;sup&gt;3&lt;/sup&gt;" gives 1500. On any failure it returns False with decRet
    ''' reset to zero.
    ''' </summary>
    Public Shared Function TryParseNumber(ByVal strNum As String, ByRef decRet As Decimal) As Boolean
        Dim decNum As Decimal = 0
        Dim intE As Integer = 0
        decRet = Nothing

        Try
            ' The text is narrowed before splitting, and the split limit of 2 keeps anything after
            ' a second "×10" inside the exponent part, where the integer check rejects it.
            Dim strSetter = Split(ConvNarrowChar(strNum), "×10", 2)
            If strSetter.Length = 0 Then
                Return False
            ElseIf strSetter.Length > 0 Then
                Dim strTo As String = Trim(strSetter(0))
                ' The mantissa must begin with a digit after an optional minus, and only digits,
                ' dots and commas may follow. The final value still comes from Decimal.TryParse,
                ' so separators follow the current culture.
                If Regex.IsMatch("" & strTo, "^\-?\d[\.,\d]*?\d?$") Then
                    If Not Decimal.TryParse(strTo, decNum) Then Return False
                Else
                    Return False
                End If
            End If
            If strSetter.Length > 1 Then
                ' The exponent may be wrapped in sup or sub tags, which are stripped; what remains
                ' must be a signed integer.
                Dim strTo As String = Regex.Replace("" & Trim(strSetter(1)), "</?su[pb]>", "", RegexOptions.IgnoreCase)
                If Regex.IsMatch("" & strTo, "^\-?\d+$") Then
                    intE = Integer.Parse(strTo)
                Else
                    Return False
                End If
            End If

            decRet = decNum
            ' 10 ^ intE is a Double, so the product goes through Double before landing back in
            ' decRet. An exponent too large for Decimal throws and ends up as False in the Catch.
            If intE <> 0 Then
                decRet = decRet * 10 ^ intE
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Strips markup for length measuring. Each img tag becomes one full-width letter, so an inline
    ''' image still counts toward a line's length instead of vanishing.
    ''' </summary>
    Private Shared Function GetTextWithoutTag(ByVal strText As String) As String
        Dim strTo As String = strText
        strTo = Regex.Replace("" & strTo, "<img\s+[^>]*>", "Ａ", RegexOptions.IgnoreCase)
        strTo = Regex.Replace("" & strTo, "<[^>]*>", "")
        Return strTo
    End Function

    ''' <summary>
    ''' Rejoins text that was hard-wrapped at a fixed width and keeps real line breaks. It works
    ''' only when most lines share one width. Otherwise, and whenever the dominant width is outside
    ''' 50..90, the input is returned as given.
    ''' </summary>
    Public Shared Function RemoveIntervalNewLine(ByVal strText As String, Optional ByVal blnIsClaim As Boolean = False) As String
        Dim intDominantLen As Integer
        Dim strAry() As String
        Dim blnExistSymbol As Boolean
        Dim blnExistNewSen As Boolean
        Dim blnIsPrevNewSen As Boolean

        Dim dicLen As Dictionary(Of Integer, Integer)
        Dim i As Integer
        Dim intLen As Integer
        Dim intLen2 As Integer
        Dim kvp As KeyValuePair(Of Integer, Integer)
        Dim m As Match
        Dim strNewText As New Text.StringBuilder
        Dim strText1, strTextWOTag1, strTextWOTag2 As String
        Dim strText2 As String

        dicLen = New Dictionary(Of Integer, Integer)

        blnIsPrevNewSen = True
        ' Line ends are normalized first, and bracketed headings separated only by spaces are put
        ' on their own lines so each can be judged separately.
        strAry = Split(Regex.Replace("" & ConvCrLfToLf(strText), "】( |　)*【", "】" & vbLf & "【"), vbLf)
        For i = 0 To strAry.Length - 1
            intLen = LenB(GetTextWithoutTag(strAry(i)))
            If dicLen.ContainsKey(intLen) Then
                dicLen(intLen) += 1
            Else
                dicLen.Add(intLen, 1)
            End If
        Next

        ' The dominant width is the most frequent tag-free line length, with ties going to the
        ' longer length.
        kvp = (From kv In dicLen Order By kv.Value Descending, kv.Key Descending).FirstOrDefault()
        intDominantLen = kvp.Key

        If intDominantLen < 50 OrElse intDominantLen > 90 Then Return strText

        ' Lines of dominant-1 to dominant+3 count as wrapped. Example: 10 lines with 6 at width 80
        ' give 12 > 10, so joining goes ahead; with 5 such lines it would not.
        intLen = (From kvp2 In dicLen Where kvp2.Key >= intDominantLen - 1 AndAlso kvp2.Key <= intDominantLen + 3 Select kvp2.Value).Sum()
        If intLen * 2 <= strAry.Length Then Return strText

        blnExistSymbol = False
        For i = 0 To strAry.Length - 1
            strText1 = strAry(i)
            strTextWOTag1 = strText1
            ' When the text built so far ends in kana or a CJK ideograph, the next line is trimmed
            ' so wrapping spaces don't appear inside Japanese text. A line after a kept break
            ' follows a line feed and is not trimmed.
            If strNewText.Length > 0 Then
                If Regex.IsMatch("" & strNewText.Chars(strNewText.Length - 1).ToString(), "[\p{IsKatakana}\p{IsHiragana}\p{IsCJKUnifiedIdeographs}]$") Then
                    strTextWOTag1 = Trim(strTextWOTag1)
                End If
            End If
            strNewText.Append(strTextWOTag1)

            strTextWOTag1 = GetTextWithoutTag(strText1)
            ' A sequence-listing heading switches to a mode where every line keeps its break. Any
            ' other heading not starting with a digit ends that mode and counts as a sentence end,
            ' while numbered paragraph headings leave the mode unchanged.
            If Regex.IsMatch("" & strTextWOTag1, "【排列表】") Then
                blnExistSymbol = True
            ElseIf Regex.IsMatch("" & strTextWOTag1, "【[^\d].*?】") Then
                If blnExistSymbol Then blnIsPrevNewSen = True
                blnExistSymbol = False
            End If

            If Not blnExistSymbol Then
                If i < strAry.Length - 1 Then
                    strText2 = strAry(i + 1)
                    strTextWOTag2 = GetTextWithoutTag(strText2)
                    intLen = LenB(strTextWOTag1)
                    intLen2 = LenB(strTextWOTag2)
                    ' The break is kept by default; only the branches below may clear it. Lines of
                    ' dominant+3 or longer, and lines followed by a heading line, always keep it.
                    blnExistNewSen = True

                    If Not Regex.IsMatch("" & strTextWOTag2, "^\s*【") Then
                        If intLen < intDominantLen - 1 Then
                            If Regex.IsMatch("" & strTextWOTag1, "[、､，,]\s*$") AndAlso blnIsClaim Then
                                blnExistNewSen = True
                            ElseIf Not Regex.IsMatch("" & strTextWOTag1, "[。｡．\.]$") Then
                                ' A short line without a final period is joined when the next line
                                ' opens with a short marker, such as "1)", "(a)" or "A.", that
                                ' would fill it to the wrap width. Example with dominant 80: a
                                ' 77-long line plus a 2-long marker reaches 79 and is joined.
                                m = Regex.Match("" & strTextWOTag2, "^(.[\)）\]］」』]|[\(（\[［「『]+((?<VAL>.{1,3})[\)）\]］」』])?|[^\d][．\.]|.[。｡、､，,])")
                                If m.Success AndAlso (("" & m.Groups("VAL").Value = "" OrElse LenB(m.Groups("VAL").Value) <= 3)) AndAlso (intLen + LenB("" & m.Value)) >= intDominantLen - 1 Then
                                    blnExistNewSen = False
                                ElseIf intLen >= intDominantLen - 3 Then
                                    If Regex.IsMatch("" & strTextWOTag1, "[A-Za-zＡ-Ｚａ-ｚ]$") AndAlso Regex.IsMatch("" & strTextWOTag2, "^[A-Za-zＡ-Ｚａ-ｚ]") Then
                                        strNewText.Append("　")
                                        blnExistNewSen = False
                                    ElseIf Regex.IsMatch("" & strText2, "^<su[pb]>", RegexOptions.IgnoreCase) Then
                                        blnExistNewSen = False
                                    ElseIf Not blnIsPrevNewSen Then
                                        blnExistNewSen = False
                                    End If
                                End If
                            End If
                        ElseIf intLen < intDominantLen + 3 Then
                            If Regex.IsMatch("" & strTextWOTag1, "^\s") AndAlso Not Regex.IsMatch("" & strTextWOTag2, "^\s") Then
                                If intLen2 >= intDominantLen - 5 OrElse (Regex.IsMatch("" & strTextWOTag2, "[。｡]\s*$")) Then
                                    blnExistNewSen = False
                                    GoTo Continue_
                                End If
                            End If
                            If Regex.IsMatch("" & strTextWOTag2, "^\s") AndAlso Regex.IsMatch("" & strTextWOTag1, "[A-Za-zＡ-Ｚａ-ｚ\d]$") Then
                                blnExistNewSen = False
                            Else
                                ' Otherwise a near-full line keeps its break only after a full
                                ' stop. After a comma it keeps it only for claims or when the next
                                ' line starts with a space.
                                blnExistNewSen = Regex.IsMatch("" & strTextWOTag1, "[。｡]\s*$") OrElse (Regex.IsMatch("" & strTextWOTag1, "[、､，,]\s*$") AndAlso (blnIsClaim OrElse Regex.IsMatch("" & strTextWOTag2, "^( |　)")))
                            End If
                        End If
                    End If
Continue_:
                    ' The last line never gets a line feed, and the decision here becomes the
                    ' "previous line ended a sentence" state for the next line.
                    If blnExistNewSen Then strNewText.Append(vbLf)
                    blnIsPrevNewSen = blnExistNewSen
                End If
            Else
                strNewText.Append(vbLf)
            End If
        Next


        Return strNewText.ToString()

    End Function
    ''' <summary>
    ''' Binds the four thesaurus search modes (exact, prefix, suffix and infix match) to the combo
    ''' with the enum as value. IsMatchKeyWord reads SelectedValue back as that enum.
    ''' </summary>
    Public Shared Sub SetThesaurusSearchMethodCombo(ByVal cbo As ComboBox, Optional ByVal srcType As THESAURUS_SEARCH_TYPE = THESAURUS_SEARCH_TYPE.Exact)
        Dim dt As New DataTable
        dt = New DataTable
        dt.Columns.Add("ID", GetType(Integer))
        dt.Columns.Add("TEXT", GetType(String))
        dt.Rows.Add(THESAURUS_SEARCH_TYPE.Exact, "完全一致")
        dt.Rows.Add(THESAURUS_SEARCH_TYPE.First, "前面一致")
        dt.Rows.Add(THESAURUS_SEARCH_TYPE.Last, "后面一致")
        dt.Rows.Add(THESAURUS_SEARCH_TYPE.Include, "中间一致")
        dt.AcceptChanges()
        cbo.DataSource = dt
        cbo.ValueMember = "ID"
        cbo.DisplayMember = "TEXT"
        cbo.SelectedValue = srcType
    End Sub
    ''' <summary>
    ''' Every case-insensitive occurrence of the keyword is replaced by a marker, and the mode only
    ''' decides where the marker must sit. Example: "ABCabc" with "abc" becomes two markers, so
    ''' First, Last and Include match but Exact does not.
    ''' </summary>
    Public Shared Function IsMatchThesaurusKeyWord(ByVal strWord As String, ByVal strKeyWord As String, Optional ByVal srcType As THESAURUS_SEARCH_TYPE = THESAURUS_SEARCH_TYPE.Exact) As Boolean
        Dim strSpRep As String = Regex.Escape("＠＃＠＃＠＃＠＃")
        Dim strPtn As String
        Dim strWordP As String = Replace(strWord, strKeyWord, "＠＃＠＃＠＃＠＃", 1, -1, CompareMethod.Text)
        Select Case srcType
            Case THESAURUS_SEARCH_TYPE.Exact
                strPtn = "^" & strSpRep & "$"
            Case THESAURUS_SEARCH_TYPE.First
                strPtn = "^" & strSpRep
            Case THESAURUS_SEARCH_TYPE.Last
                strPtn = strSpRep & "$"
            Case Else
                strPtn = strSpRep
        End Select

        Return Regex.IsMatch("" & strWordP, strPtn)
    End Function
    ''' <summary>
    ''' Returns True at the first non-empty keyword matching under the combo's mode. An empty word
    ''' never matches.
    ''' </summary>
    Public Shared Function IsMatchKeyWord(ByVal cbo As ComboBox, ByVal strWord As String, ByVal astrKeyWord() As String) As Boolean
        If strWord = "" Then Return False

        Dim srcType As THESAURUS_SEARCH_TYPE = cbo.SelectedValue
        For Each strKeyWord As String In astrKeyWord
            If strKeyWord <> "" Then
                If IsMatchThesaurusKeyWord(strWord, strKeyWord, srcType) Then Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Collects Latin words that follow an ordinal such as "第2" or "第一的", together with any CJK or
    ''' katakana text right after them. Example: "第一的ABC装置" gives "ＡＢＣ装置" when widening is on and
    ''' "装置" is not a word-end except word.
    ''' </summary>
    Public Shared Function GetEWordsAfterOrdinalNo(ByVal strText As String, ByVal objCWInfo As ClaimWordsInfo, Optional ByVal blnConvWide As Boolean = True) As List(Of String)
        Dim lstEWithOrdinal = New List(Of String)
        Dim mc As MatchCollection = Regex.Matches("" & strText, "(第(\d+|[一二三四五六七八九十])的?)(?<E_WORD>[Ａ-Ｚａ-ｚA-Za-z]+[\dＡ-Ｚａ-ｚA-Za-z]*)(?<K_CJK>[\p{IsCJKUnifiedIdeographs}\p{IsKatakana}]*)")
        If mc.Count > 0 Then
            ' The except words of the word-end type, longest first, so a longer word is stripped
            ' before a shorter one it ends with.
            Dim lstKey As List(Of String) = (From r As DataRow In objCWInfo.dtExcept.Rows Where r.Field(Of String)(KEY_EXCEPT_TYPE) = CStr(ClaimWordsInfo.EXCEPT_TYPE.Finish) Order By Len(r.Field(Of String)(KEY_WORD)) Descending Select r.Field(Of String)(KEY_WORD)).ToList
            Dim strPtn As String = ""
            For Each strKey As String In lstKey
                If strPtn <> "" Then strPtn &= "|"
                strPtn &= GetWideNarrowPattern(strKey, True)
            Next
            If strPtn <> "" Then strPtn = "(" & strPtn & ")$"

            For Each m As Match In mc
                Dim strHit As String = m.Groups("E_WORD").Value
                ' Words already present in the accept words are skipped. The same word can still be
                ' added more than once.
                If (From dr As DataRow In objCWInfo.dtAccept(True).Rows Where dr.Field(Of String)(KEY_WORD) = strHit).Count <= 0 Then
                    Dim blnExistClaimWord As Boolean = True
                    ' Trailing digits with an optional letter are cut, e.g. "X12b" becomes "X".
                    ' Such a word is treated as a numbered reference and gets no CJK suffix.
                    Dim strHit3 As String = Regex.Replace("" & strHit, "\d+[Ａ-Ｚａ-ｚA-Za-z]?$", "")
                    If strHit3 <> "" Then
                        blnExistClaimWord = strHit = strHit3
                        strHit = strHit3
                    End If
                    If blnConvWide Then strHit = StrConv(strHit, VbStrConv.Wide, clsUtil_CW.LCID_JP)
                    If blnExistClaimWord Then
                        Dim strHit2 As String = m.Groups("K_CJK").Value
                        ' A suffix opening with a conjunction or a middle dot is left off.
                        ' Otherwise the longest matching word-end except word is removed from its
                        ' end before it is appended.
                        If strHit2 <> "" AndAlso Not Regex.IsMatch("" & strHit2, "^(乃至|又|及|若|或|・)") Then
                            If strPtn <> "" Then strHit2 = Regex.Replace("" & strHit2, strPtn, "")
                            strHit &= strHit2
                        End If
                    End If
                    lstEWithOrdinal.Add(strHit)
                End If
            Next
        End If
        Return lstEWithOrdinal
    End Function

    ''' <summary>
    ''' Removes every sign whose FigIndex belongs to an image with a non-zero FontStyle; images with
    ''' style 0 leave their signs in place.
    ''' </summary>
    Public Shared Sub CleanSignList(ByVal lstSign As List(Of PatentDocSign), ByVal lstImg As List(Of PatentDocImage))
        Dim lstInvalidSign As List(Of PatentDocSign) = lstSign.FindAll(Function(v) lstImg.Exists(Function(a) a.FigIndex = v.FigIndex And a.FontStyle <> 0))
        For Each psSign As PatentDocSign In lstInvalidSign
            lstSign.Remove(psSign)
        Next
    End Sub

    ''' <summary>
    ''' Finds numbers followed by a Latin or percent unit and then CJK text. Pairs with the same
    ''' unit and value are kept once, with the first match text.
    ''' </summary>
    Public Shared Function GetUnitInDoc(ByVal strText As String) As List(Of UnitTextInfo)
        Dim lstRet As New List(Of UnitTextInfo)
        ' Sub tags are turned into escape brackets so they survive the removal of all other
        ' markup.
        strText = Regex.Replace("" & strText, "<(/?sub)>", BRACKET_ESCAPE_START & "$1" & BRACKET_ESCAPE_END, RegexOptions.IgnoreCase)
        strText = Regex.Replace("" & strText, "<[^>]*>", "")
        Dim lsUnitEsc As New List(Of String)

        Dim strDoc As String = "" & strText

        ' Runs of letters or digits carrying sub tags, such as a chemical formula, are collected
        ' longest first. This way a shorter run inside a longer one does not spoil the longer
        ' one's replacement.
        For Each m As Match In Regex.Matches(strDoc, "([\dA-Za-z]+" & Regex.Escape(BRACKET_ESCAPE_START) & "(/?sub)" & Regex.Escape(BRACKET_ESCAPE_END) & ")+", RegexOptions.IgnoreCase)
            lsUnitEsc.Add(m.Value)
        Next
        lsUnitEsc = (From l In lsUnitEsc Order By Len("" & l) Descending).Distinct().ToList()
        For Each strBefore As String In lsUnitEsc
            ' Each such run is rewritten with every character wrapped in escape brackets, so its
            ' letters can no longer be read as a unit below.
            Dim strAfter As String = Regex.Replace("" & strBefore, Regex.Escape(BRACKET_ESCAPE_START) & "(/?sub)" & Regex.Escape(BRACKET_ESCAPE_END), "", RegexOptions.IgnoreCase)
            Dim strAter2 As String = ""
            For i As Integer = 1 To strAfter.Length
                strAter2 &= BRACKET_ESCAPE_START & Mid(strAfter, i, 1) & BRACKET_ESCAPE_END
            Next
            strText = Replace(strText, strBefore, strAter2)
        Next
        ' Example: "5mg以下" gives value "5", unit "mg" and the whole match as text. "1,000.5%程度"
        ' gives value "1,000.5" and unit "%".
        Dim matches As MatchCollection = Regex.Matches("" & strText, "(?<VALUE>\-?\d+(,\d{3})*(\.\d+)*)(?<UNIT>[%A-Za-z]+(/[A-Za-z]+)*)\p{IsCJKUnifiedIdeographs}+")

        For Each m As Match In matches
            Dim strValue As String = m.Groups("VALUE").Value
            Dim strUnit As String = m.Groups(TABLE_UNIT).Value
            If Not lstRet.Exists(Function(x) x.Unit = strUnit AndAlso x.Value = strValue) Then
                lstRet.Add(New UnitTextInfo(strUnit, strValue, m.Value))
            End If
        Next

        Return lstRet
    End Function
    ''' <summary>
    ''' Resizes every IMG in the browser document to fit its width. Afterwards blnExistImage tells
    ''' whether any image exists and blnShrink whether any was reduced.
    ''' </summary>
    Public Shared Sub SetImageSize(ByVal wb_ As WebBrowser, ByRef blnExistImage As Boolean, ByRef blnShrink As Boolean)
        Dim blnSr As Boolean = False
        blnExistImage = False
        blnShrink = False
        With wb_
            For Each el As HtmlElement In .Document.Body.GetElementsByTagName("IMG")
                blnExistImage = True
                ' The src is read as an absolute URI and converted to a file path, so only images
                ' backed by local files can be measured.
                Dim strImgFile As String = New Uri(el.GetAttribute("src")).LocalPath
                Dim sizNew As Size = GetImageSizeFitInWB(.Width, strImgFile, blnSr)
                ' When the file is missing, Size.Empty comes back and the element keeps its
                ' original size.
                If sizNew <> Size.Empty Then
                    blnShrink = blnShrink Or blnSr
                    el.SetAttribute("width", sizNew.Width)
                    el.SetAttribute("height", sizNew.Height)
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Scales an image file down to fit the browser's usable width and keeps its aspect ratio. It
    ''' returns Size.Empty without touching blnShrink when the file is absent.
    ''' </summary>
    Public Shared Function GetImageSizeFitInWB(ByVal intWbWidth As Integer, ByVal strImgFile As String, ByRef blnShrink As Boolean) As Size
        Dim intW As Integer
        Dim intH As Integer
        Dim dblRate As Double
        ' Example: a 600-wide browser with a 17-pixel scrollbar allows 581, so a 1162x800 image
        ' becomes 581x400.
        Dim intMaxWidth As Integer = intWbWidth - 2 - SystemInformation.VerticalScrollBarWidth
        If strImgFile <> "" AndAlso IO.File.Exists(strImgFile) Then
            Using img As Image = Image.FromFile(strImgFile)
                If img.Width > intMaxWidth Then
                    blnShrink = True
                    dblRate = intMaxWidth / img.Width
                Else
                    blnShrink = False
                    dblRate = 1
                End If
                intW = img.Width * dblRate
                intH = img.Height * dblRate
            End Using
            Return New Size(intW, intH)
        End If
        Return Size.Empty
    End Function
    ''' <summary>
    ''' Compares two words exactly, or, when pmp is given and the lengths differ, looks for the
    ''' shorter word inside the longer one.
    ''' </summary>
    Public Shared Function IsMatchWord(ByVal strWord As String, ByVal strWordRef As String, ByVal pmp As PartialMatchPara) As Boolean
        If pmp Is Nothing OrElse strWord.Length = strWordRef.Length Then
            Return strWord = strWordRef
        End If
        Dim strWordShort As String
        Dim strWordLong As String
        ' Despite their names, strWordShort ends up holding the longer word and strWordLong the
        ' shorter one, whose pattern is searched for.
        If strWord.Length > strWordRef.Length Then
            strWordShort = strWord
            strWordLong = strWordRef
        Else
            strWordShort = strWordRef
            strWordLong = strWord
        End If
        If strWordLong = "" Then Return False

        Dim strPattern As String = GetWideNarrowPattern(strWordLong, True)
        ' With a required limit, only the allowed number of extra characters may surround the
        ' match. Example: "ABC" in "xABCyy" matches with limits 1 and 2 but not with 0 and 2.
        If pmp.ReqUnmatchWordLength Then
            Dim sbLftPattern As String = "^"
            If pmp.AllowUnmatchTopWordLength > 0 Then
                sbLftPattern &= ".{0," & pmp.AllowUnmatchTopWordLength.ToString() & "}?"
            End If
            Dim sbRgtPattern As String = "$"
            If pmp.AllowUnmatchEndWordLength > 0 Then
                sbRgtPattern = ".{0," & pmp.AllowUnmatchEndWordLength.ToString() & "}" & sbRgtPattern
            End If
            strPattern = sbLftPattern & strPattern & sbRgtPattern
        End If
        Return Regex.IsMatch("" & strWordShort, strPattern)
    End Function

    ''' <summary>
    ''' Scales header height, row height and column widths by the DPI factor. Each call multiplies
    ''' again, so it must run once per grid.
    ''' </summary>
    Public Shared Sub SetGridElementSizeByDpi(ByVal dgv As DataGridView)
        Dim dpi As Double
        Using g As Graphics = dgv.CreateGraphics()
            ' Example: at 144 DPI the factor is 1.5, and a 23-pixel header becomes 35 after
            ' rounding up.
            dpi = g.DpiX / 96
        End Using
        dgv.ColumnHeadersHeight = Math.Ceiling(dgv.ColumnHeadersHeight * dpi)
        dgv.RowTemplate.Height = Math.Ceiling(dgv.RowTemplate.Height * dpi)
        For Each dgvCol As DataGridViewColumn In dgv.Columns
            dgvCol.Width = Math.Ceiling(dgvCol.Width * dpi)
        Next
    End Sub

    ''' <summary>
    ''' Splits a leading ordinal such as "第3" or "第三的" from a word. Without one, the word comes back
    ''' unchanged and strOrdinal is empty.
    ''' </summary>
    Public Shared Function GetWordWithoutOrdinal(ByVal strWord As String, ByRef strOrdinal As String) As String
        Dim strWordRet As String = strWord
        strOrdinal = ""

        ' At least one character must follow the ordinal, so a bare ordinal is returned unchanged.
        Dim m As Match = Regex.Match("" & strWord, "^(?<ORDINAL>第(\d+|[一二三四五六七八九十])的?)(?<WORD>.+)$")
        If m.Success Then
            strOrdinal = m.Groups("ORDINAL").Value
            strWordRet = m.Groups(KEY_WORD).Value
        End If
        Return strWordRet
    End Function
End Class

' Shared helpers for a patent-document workflow: they map rectangles through rotation and zoom,
' parse numbers written with a ×10 exponent, rejoin hard-wrapped text lines, match words against
' keywords and ordinals, pick units and reference signs out of text, and size images and grid
' elements for display. The methods keep no shared state and work only on their arguments and the
' controls passed to them. GetZoomedArea rotates through GetRotatedArea before it scales.
' RemoveIntervalNewLine measures lines after GetTextWithoutTag strips their markup, and
' SetImageSize asks GetImageSizeFitInWB for each picture. IsMatchKeyWord reads its match mode from
' a combo box bound with search-type IDs, as SetThesaurusSearchMethodCombo binds it, and passes
' each keyword to IsMatchThesaurusKeyWord.
Option Explicit On

Imports System.Text.RegularExpressions

Partial Public Class clsPatStory_Common_CW_BL

#Region "CONST DEFINE"
#End Region

    ''' <summary>
    ''' 回転後の領域を取得します
    ''' </summary>
    ''' <param name="sizBase">原稿の大きさ</param>
    ''' <param name="recArea">原稿の大きさに対し回転する前の領域</param>
    ''' <param name="rot">原稿の大きさに対する回転の大きさ</param>
    ''' <param name="blnReverse">処理の逆転を行う(回転の反対方向へ回す)場合True（既定値：False）</param>
    ''' <returns>回転後の領域</returns>
    Public Shared Function GetRotatedArea(sizBase As Size, recArea As Rectangle,
                                          rot As IMAGE_ROTATION, Optional ByVal blnReverse As Boolean = False) As Rectangle
        ' The area is mapped to the quarter turn reached from Angle0 by rot. For 90 and 270 the
        ' width and height swap, and the new origin is measured from the far edge of sizBase,
        ' which is the unrotated size. Example with base 100x200 and area (10,20,30,40): Angle90
        ' gives (140,10,40,30), Angle180 gives (60,140,30,40) and Angle270 gives (20,60,40,30).
        Dim iaStart As IMAGE_ANGLE = IMAGE_ANGLE.Angle0
        Dim iaEnd As IMAGE_ANGLE
        Dim x As Integer
        Dim y As Integer
        Dim wid As Integer
        Dim hgt As Integer
        ' In reverse mode the start angle is first turned by Rotate180 before rot is applied, but
        ' only for quarter turns. Rotate180 and no rotation are their own inverses, so they need
        ' no change.
        If blnReverse Then
            Select Case rot
                Case IMAGE_ROTATION.Rotate90, IMAGE_ROTATION.Rotate270
                    iaStart = GetRotatedAngle(iaStart, IMAGE_ROTATION.Rotate180)
            End Select
        End If
        iaEnd = GetRotatedAngle(iaStart, rot)
        Select Case iaEnd
            Case IMAGE_ANGLE.Angle270
                x = recArea.Y
                y = sizBase.Width - recArea.X - recArea.Width
                wid = recArea.Height
                hgt = recArea.Width
            Case IMAGE_ANGLE.Angle180
                x = sizBase.Width - recArea.X - recArea.Width
                y = sizBase.Height - recArea.Y - recArea.Height
                wid = recArea.Width
                hgt = recArea.Height
            Case IMAGE_ANGLE.Angle90
                x = sizBase.Height - recArea.Y - recArea.Height
                y = recArea.X
                wid = recArea.Height
                hgt = recArea.Width
            ' Angle0, and any other value, leaves the area unchanged.
            Case Else
                x = recArea.X
                y = recArea.Y
                wid = recArea.Width
                hgt = recArea.Height
        End Select
        Return New Rectangle(x, y, wid, hgt)
    End Function

    ''' <summary>
    ''' ズーム後の領域を取得します
    ''' /// (画像の回転状態を考慮する) ///
    ''' </summary>
    ''' <param name="sizBase">原稿の大きさ</param>
    ''' <param name="recArea">原稿の大きさに対し回転する前の領域</param>
    ''' <param name="dblRatio">原稿の大きさから表示される大きさへのズーム倍率</param>
    ''' <param name="rot">原稿の大きさに対する回転の大きさ</param>
    ''' <param name="blnReverse">処理の逆転を行う(回転の反対方向へ回す)場合True（既定値：False）</param>
    ''' <returns>ズーム後の領域</returns>
    Public Shared Function GetZoomedArea(sizBase As Size, recArea As Rectangle,
                                         dblRatio As Double,
                                         rot As IMAGE_ROTATION,
                                         Optional ByVal blnReverse As Boolean = False) As Rectangle
        Dim recRot As Rectangle
        ' Rotation is done on unscaled coordinates. Then x, y, width and height are each scaled
        ' and rounded up on their own, e.g. (5,7,3,3) at ratio 0.5 gives (3,4,2,2).
        recRot = GetRotatedArea(sizBase, recArea, rot, blnReverse)
        Return New Rectangle(CInt(Math.Ceiling(recRot.X * dblRatio)),
                            CInt(Math.Ceiling(recRot.Y * dblRatio)),
                            CInt(Math.Ceiling(recRot.Width * dblRatio)),
                            CInt(Math.Ceiling(recRot.Height * dblRatio)))
    End Function

    ''' <summary>
    ''' 文字列を数値にパースできるか試みます
    ''' </summary>
    ''' <param name="strNum">パース対象の文字列</param>
    ''' <param name="decRet">パース対象の文字列が数値に変換できる場合、参照渡しで設定されます</param>
    ''' <returns>パース対象が数値化きた場合：True、それ以外：False</returns>
    Public Shared Function TryParseNumber(strNum As String, ByRef decRet As Decimal) As Boolean
        ' decRet starts at zero (Nothing for a Decimal) and receives the mantissa only after both
        ' parts have passed their checks.
        Dim decTmp As Decimal = 0
        Dim intDigit As Integer = 0
        decRet = Nothing

        Try
            Dim strParts() As String
            Dim strTmp As String
            ' After narrow-character conversion the text is split at the first "×10" into a
            ' mantissa and an optional exponent. For example, "1.5×10<sup>3</sup>" gives "1.5" and
            ' "<sup>3</sup>", which yields 1500.
            strParts = Split(clsUtil_CW.ConvNarrowChar(strNum), "×10", 2)

            If strParts.Length = 0 Then
                Return False
            End If

            If strParts.Length > 0 Then
                strTmp = Trim(strParts(0))
                ' The mantissa must start with an optional minus and a digit and contain only
                ' digits, dots and commas, so ".5" and "1e3" are rejected. Decimal.TryParse then
                ' applies the current culture.
                If Not Regex.IsMatch("" & strTmp, "^\-?\d[\.,\d]*?\d?$") _
                    OrElse Not Decimal.TryParse(strTmp, decTmp) Then
                    Return False
                End If
            End If
            If strParts.Length > 1 Then
                ' Superscript and subscript tags around the exponent are dropped. What remains
                ' must be a signed integer, or the whole parse fails.
                strTmp = Regex.Replace("" & Trim(strParts(1)), "</?su[pb]>", "", RegexOptions.IgnoreCase)
                If Regex.IsMatch("" & strTmp, "^\-?\d+$") Then
                    intDigit = Integer.Parse(strTmp)
                Else
                    Return False
                End If
            End If
            decRet = decTmp
            If intDigit <> 0 Then
                ' The power is computed as a Double and converted back to Decimal. A result beyond
                ' Decimal's range throws and is caught as a failed parse.
                decRet = CDec(decRet * 10 ^ intDigit)
            End If

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' タグを除いた文字列を取得します
    ''' </summary>
    ''' <param name="strText">パース対象の文字列</param>
    ''' <returns>タグを除いた文字列</returns>
    ''' <remarks>パース対象にしか含まれない文字列をパース対象に含まれるように変換します</remarks>
    Private Shared Function GetTextWithoutTag(strText As String) As String
        ' Each img tag becomes a single full-width "Ａ" so that an inline image still counts toward
        ' line length. This must run before the general tag removal, which would otherwise delete
        ' images without a trace.
        GetTextWithoutTag = strText
        GetTextWithoutTag = Regex.Replace("" & GetTextWithoutTag, "<img\s+[^>]*>", "Ａ", RegexOptions.IgnoreCase)
        GetTextWithoutTag = Regex.Replace("" & GetTextWithoutTag, "<[^>]*>", "")
    End Function

    ''' <summary>
    ''' 適度な改行のみを残し、それ以外を削除します
    ''' </summary>
    ''' <param name="strText">文字列</param>
    ''' <param name="blnIsClaim">処理の対象が請求項本文の場合True</param>
    ''' <returns>解析後の文字列</returns>
    Public Shared Function RemoveIntervalNewLine(strText As String, Optional ByVal blnIsClaim As Boolean = False) As String
        Dim sb As New System.Text.StringBuilder
        '適度な改行となる1行あたりの文字数
        Dim intAutoLen As Integer
        Dim lstText() As String
        Dim currText As String
        Dim blnHAlign As Boolean
        Dim blnBak_NeedNL As Boolean
        Dim blnNeedNL As Boolean
        Dim dicWidthCount As New Dictionary(Of Integer, Integer)
        Dim lenNow As Integer
        Dim lenNext As Integer
        Dim intCount As Integer
        Dim strNext As String
        Dim strNextRemTag As String
        Dim strCurrRemTag As String

        ' blnBak_NeedNL remembers whether the previous line kept its newline. It starts True so
        ' the first lines are not joined just because a predecessor was joined.
        blnBak_NeedNL = True
        ' Line endings are unified to Lf, and 【】 headings that sit side by side on one line are
        ' split apart, so each heading is measured and handled as its own line.
        lstText = Split(
                Regex.Replace("" & clsUtil_CW.ConvCrLfToLf(strText), "】( |　)*【", "】" & ControlChars.Lf & "【"),
                ControlChars.Lf)
        ' A histogram of tag-free line lengths in LenB units is built. Its most frequent length,
        ' with ties going to the longer length, is taken as the wrap width of the source text.
        For Each strLine As String In lstText
            lenNow = clsUtil_CW.LenB(GetTextWithoutTag(strLine))
            If dicWidthCount.ContainsKey(lenNow) Then
                dicWidthCount(lenNow) += 1
            Else
                dicWidthCount.Add(lenNow, 1)
            End If
        Next
        Dim tgtInfo As KeyValuePair(Of Integer, Integer)
        tgtInfo = dicWidthCount.OrderByDescending(Function(p) p.Value).ThenByDescending(Function(p) p.Key).FirstOrDefault
        intAutoLen = tgtInfo.Key

        ' A wrap width outside 50 to 90 means the text is not treated as hard-wrapped, and it is
        ' returned with its original line endings.
        If 50 > intAutoLen OrElse intAutoLen > 90 Then
            Return strText
        End If

        '適度な改行となる行数をカウントし全体に対し過半数存在しないならr無変換
        intCount = dicWidthCount.Where(Function(p) intAutoLen - 1 <= p.Key AndAlso p.Key <= intAutoLen + 3).Select(Function(p) p.Value).Sum
        ' Lines from one below to three above the width are counted. For example, with width 70
        ' and 10 lines, six lines of length 69 to 73 let processing go on, while five do not.
        If intCount * 2 <= lstText.Length Then
            Return strText
        End If

        blnHAlign = False
        For i As Integer = 0 To lstText.Length - 1
            currText = lstText(i)
            Dim strAppend As String
            strAppend = currText
            ' When the text built so far ends in kana or a CJK ideograph, the incoming line is
            ' trimmed, because Japanese joined across a wrap needs no space.
            If sb.Length > 0 AndAlso Regex.IsMatch("" & sb(sb.Length - 1).ToString, "[\p{IsKatakana}\p{IsHiragana}\p{IsCJKUnifiedIdeographs}]$") Then
                strAppend = Trim(strAppend)
            End If

            sb.Append(strAppend)
            strCurrRemTag = GetTextWithoutTag(currText)
            ' The 【排列表】 heading starts a block in which every line keeps its newline. Any later
            ' 【...】 heading that does not start with a digit ends the block and marks the previous
            ' line as broken, so the next line is not joined merely because the one before it was.
            If Regex.IsMatch("" & strCurrRemTag, "【排列表】") Then
                blnHAlign = True
            ElseIf Regex.IsMatch("" & strCurrRemTag, "【[^\d].*?】") Then
                If blnHAlign Then
                    blnBak_NeedNL = True
                End If
                blnHAlign = False
            End If
            If blnHAlign Then
                sb.Append(ControlChars.Lf)
            ElseIf i < lstText.Length - 1 Then
                'XMLタグを除去し、行末と改行要否を判定する
                strNext = lstText(i + 1)
                strNextRemTag = GetTextWithoutTag(strNext)
                lenNow = clsUtil_CW.LenB(strCurrRemTag)
                lenNext = clsUtil_CW.LenB(strNextRemTag)
                ' A newline is kept by default and dropped only where a case below shows the break
                ' to be a wrap. The last line never gets one.
                blnNeedNL = True
                ' A next line that opens with a 【 heading always keeps the break.
                If Not Regex.IsMatch("" & strNextRemTag, "^\s*【") Then
                    ' A line shorter than width−1 ended early. In claims, a trailing comma keeps
                    ' the break, and a line ending in a full stop also keeps it.
                    If lenNow < intAutoLen - 1 Then
                        If Regex.IsMatch("" & strCurrRemTag, "[、､，,]\s*$") AndAlso blnIsClaim Then
                            blnNeedNL = True
                        ElseIf Not Regex.IsMatch("" & strCurrRemTag, "[。｡．\.]$") Then
                            ' The next line may begin with one character and a closing bracket,
                            ' opening brackets with up to three characters and a close, a
                            ' non-digit and a period, or one character and punctuation.
                            Dim mtc As Match
                            '符号付き文字列
                            mtc = Regex.Match("" & strNextRemTag, "^(.[\)）\]］」』]|[\(（\[［「『]+((?<VAL>.{1,3})[\)）\]］」』])?|[^\d][．\.]|.[。｡、､，,])")
                            ' If that lead is short enough and adding its length to the current
                            ' line reaches width−1, the line was wrapped just before it, so the
                            ' two are joined. For example, with width 70 and a current line of 67,
                            ' any matched lead of LenB length 2 or more joins.
                            If mtc.Success AndAlso
                               (("" & mtc.Groups("VAL").Value = "" OrElse clsUtil_CW.LenB(mtc.Groups("VAL").Value) <= 3) AndAlso
                                lenNow + clsUtil_CW.LenB("" & mtc.Value) >= intAutoLen - 1) Then
                                '符号付き文字列で改行の必要がない場合
                                blnNeedNL = False
                            ElseIf lenNow >= intAutoLen - 3 Then
                                ' A nearly full line (width−3 or more) is joined in three cases: a
                                ' Latin word runs across the break, and a full-width space is
                                ' inserted; the next raw line opens with a sup or sub tag; or the
                                ' previous line was itself joined.
                                If Regex.IsMatch("" & strCurrRemTag, "[A-Za-zＡ-Ｚａ-ｚ]$") AndAlso Regex.IsMatch("" & strNextRemTag, "^[A-Za-zＡ-Ｚａ-ｚ]") Then
                                    sb.Append("　")
                                    blnNeedNL = False
                                ElseIf Regex.IsMatch("" & strNext, "^<su[pb]>",
                                                     RegexOptions.IgnoreCase) Then
                                    blnNeedNL = False
                                ElseIf Not blnBak_NeedNL Then
                                    blnNeedNL = False
                                End If
                            End If
                        End If
                    ElseIf lenNow < intAutoLen + 3 Then
                        ' Lines from width−1 to width+2 are full. An indented line is joined to an
                        ' unindented next line that is long (width−5 or more) or ends in 。, and a
                        ' line ending in an alphanumeric is joined to an indented next line. A 。
                        ' ending keeps the break, and so does a comma ending in claims or before a
                        ' space-led line. Anything else is joined. Lines of width+3 or more keep
                        ' their break.
                        If Regex.IsMatch("" & strCurrRemTag, "^\s") AndAlso
                           Not Regex.IsMatch("" & strNextRemTag, "^\s") AndAlso
                           (lenNext >= intAutoLen - 5 OrElse Regex.IsMatch("" & strNextRemTag, "[。｡]\s*$")) Then
                            blnNeedNL = False
                        ElseIf Regex.IsMatch("" & strNextRemTag, "^\s") AndAlso
                           Regex.IsMatch("" & strCurrRemTag, "[A-Za-zＡ-Ｚａ-ｚ\d]$") Then
                            blnNeedNL = False
                        ElseIf Regex.IsMatch("" & strCurrRemTag, "[。｡]\s*$") _
                            OrElse (Regex.IsMatch("" & strCurrRemTag, "[、､，,]\s*$") _
                            AndAlso (blnIsClaim _
                                OrElse Regex.IsMatch("" & strNextRemTag, "^( |　)"))) Then
                            blnNeedNL = True
                        Else
                            blnNeedNL = False
                        End If
                    End If
                End If
                If blnNeedNL Then
                    sb.Append(ControlChars.Lf)
                End If
                ' The decision is recorded for the next line's test of whether the previous line
                ' was joined.
                blnBak_NeedNL = blnNeedNL
            End If
        Next

        Return sb.ToString
    End Function

    ''' <summary>
    ''' シソーラス検索方法についてのコンボボックスを設定します
    ''' </summary>
    ''' <param name="cbo">設定するコンボボックス</param>
    ''' <param name="srcType">既定の検索方法（既定値：完全一致）</param>
    Public Shared Sub SetThesaurusSearchMethodCombo(cbo As ComboBox,
                                             Optional ByVal srcType As THESAURUS_SEARCH_TYPE = THESAURUS_SEARCH_TYPE.Exact)
        ' Each row pairs a THESAURUS_SEARCH_TYPE with its label. DataSource is bound before
        ' ValueMember and DisplayMember, and SelectedValue is set last so it resolves against the
        ' bound ID column.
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
    ''' キーワードによる単語の一致方式についてチェックします
    ''' </summary>
    ''' <param name="strWord">検証対象の単語</param>
    ''' <param name="strKeyWord">キーワード</param>
    ''' <param name="srcType">検索方法（既定値：完全一致）</param>
    ''' <returns>検証対象の単語がキーワードと一致するならTrue</returns>
    Public Shared Function IsMatchThesaurusKeyWord(strWord As String,
                                            strKeyWord As String, Optional ByVal srcType As THESAURUS_SEARCH_TYPE = THESAURUS_SEARCH_TYPE.Exact) As Boolean
        Dim strPreg As String
        Dim strPregKey As String
        Dim strReplace As String
        ' Every occurrence of the keyword, compared case-insensitively through CompareMethod.Text,
        ' becomes a marker, and the mode is tested by anchoring that marker. For example, the word
        ' "ABCabc" with keyword "abc" becomes two markers, so Exact fails while First, Last and
        ' Include succeed.
        strReplace = Regex.Escape("＠＃＠＃＠＃＠＃")
        strPreg = Replace(strWord, strKeyWord, "＠＃＠＃＠＃＠＃", 1, -1, CompareMethod.Text)

        Select Case srcType
            Case THESAURUS_SEARCH_TYPE.Exact
                strPregKey = "^" & strReplace & "$"
            Case THESAURUS_SEARCH_TYPE.First
                strPregKey = "^" & strReplace
            Case THESAURUS_SEARCH_TYPE.Last
                strPregKey = strReplace & "$"
            ' Include, and any other value, matches the marker anywhere in the word.
            Case Else
                strPregKey = strReplace
        End Select

        Return Regex.IsMatch("" & strPreg, strPregKey)
    End Function
    ''' <summary>
    ''' 一致方式を選択したキーワードとしてチェックします
    ''' </summary>
    ''' <param name="cbo">一致方式を表すコンボボックス</param>
    ''' <param name="strWord">検証対象の単語</param>
    ''' <param name="astrKeyWord">キーワードの配列</param>
    ''' <returns>検証対象の単語に該当するキーワードが存在するならTrue</returns>
    Public Shared Function IsMatchKeyWord(cbo As ComboBox, strWord As String, astrKeyWord() As String) As Boolean
        Dim searchType As THESAURUS_SEARCH_TYPE
        Dim strKeyWord As String
        ' An empty word never matches, empty keywords are skipped, and the first matching keyword
        ' ends the search. The mode is read from the combo's SelectedValue.
        If strWord = "" Then
            Return False
        End If
        searchType = CInt(cbo.SelectedValue)
        For iCnt As Integer = 0 To astrKeyWord.Length - 1
            strKeyWord = astrKeyWord(iCnt)
            If strKeyWord <> "" Then
                If IsMatchThesaurusKeyWord(strWord, strKeyWord, searchType) Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' 文章中から序数の後に続く構成用単語を取得します
    ''' </summary>
    ''' <param name="strText">検索対象の文章</param>
    ''' <param name="objCWInfo">請求項字句分解結果</param>
    ''' <param name="blnConvWide">全角に変換後の単語に対し序数やカタカナ以降の単語を除く場合True（既定値：True）</param>
    Public Shared Function GetEWordsAfterOrdinalNo(strText As String, objCWInfo As ClaimWordsInfo,
                                                   Optional ByVal blnConvWide As Boolean = True) As List(Of String)
        GetEWordsAfterOrdinalNo = New List(Of String)
        Dim mtcs As MatchCollection
        ' Each match is "第" with Arabic digits or one kanji numeral and an optional "の". Next
        ' comes E_WORD, a Latin word that may continue with digits, and then K_CJK, the run of
        ' ideographs and katakana after it. For example, "第1のA部材" gives E_WORD "A" and K_CJK "部材".
        mtcs = Regex.Matches("" & strText, "(第(\d+|[一二三四五六七八九十])の?)(?<E_WORD>[Ａ-Ｚａ-ｚA-Za-z]+[\dＡ-Ｚａ-ｚA-Za-z]*)(?<K_CJK>[\p{IsCJKUnifiedIdeographs}\p{IsKatakana}]*)")
        If mtcs.Count > 0 Then
            ' Level-1 rows of dtExcept, in pos order and without duplicates, supply the words to
            ' strip from the end of K_CJK. They are joined into one alternation, anchored at the
            ' end, with each word built through GetWideNarrowPattern.
            Dim lstExcept As List(Of String) =
                    (From row As DataRow In objCWInfo.dtExcept.Rows
                    Where CInt(row("level")) = 1
                    Order By CInt(row("pos"))
                    Select CStr(row("w"))
                    Distinct).ToList

            '単語内式減額
            Dim strExcept As String = ""
            Dim kari As String
            For Each str As String In lstExcept
                If strExcept <> "" Then
                    strExcept = strExcept & "|"
                End If
                strExcept = strExcept & clsUtil_CW.GetWideNarrowPattern(str, True)
            Next
            If strExcept <> "" Then
                strExcept = "(" & strExcept & ")$"
            End If
            '序数の後の単語を抽出しカッコよりEWordのみに変換
            For Each mtc As Match In mtcs
                Dim strEWord As String
                strEWord = mtc.Groups("E_WORD").Value
                '括弧付き単語は単語構成単語になりえないためスキップ
                If (From rowE As DataRow In objCWInfo(True).Rows
                    Where CStr(rowE("WORD")) = strEWord).Count > 0 Then
                    Continue For
                End If
                Dim blnValid As Boolean
                blnValid = True
                '順序数字以降の文字列を単語として確保する
                kari = Regex.Replace("" & strEWord, "\d+[Ａ-Ｚａ-ｚA-Za-z]?$", "")
                ' A trailing number with an optional letter is cut off. A word that had one, such
                ' as "A1" becoming "A", is marked invalid and not returned.
                If kari <> "" Then
                    blnValid = (strEWord = kari)
                    strEWord = kari
                End If
                ' Wide conversion uses the Japanese LCID, so narrow Latin letters become
                ' full-width, e.g. "A" becomes "Ａ".
                If blnConvWide Then
                    strEWord = StrConv(strEWord, VbStrConv.Wide, clsUtil_CW.LCID_JP)
                End If
                If blnValid Then
                    ' The CJK tail is appended unless it opens with 乃至, 又, 及, 若, 或 or "・", and any
                    ' excluded word at its end is removed first. So "第1のA部材" yields "Ａ部材", or "Ａ"
                    ' if 部材 is excluded.
                    kari = mtc.Groups("K_CJK").Value
                    If kari <> "" Then
                        If Not Regex.IsMatch("" & kari, "^(乃至|又|及|若|或|・)") Then
                            If strExcept <> "" Then
                                '単語内式の除外
                                kari = Regex.Replace("" & kari, strExcept, "")
                            End If
                            strEWord = strEWord & kari
                        End If
                    End If
                    GetEWordsAfterOrdinalNo.Add(strEWord)
                End If
            Next
        End If

    End Function

    ''' <summary>
    ''' 請求項字句検出の対象範囲外にある符号情報すなわち組み合わせ不能な符号情報を
    '''  符号情報リストから削除します
    ''' </summary>
    ''' <param name="lstSign">符号情報リスト（処理の結果削除される可能性があります）</param>
    ''' <param name="lstImg">請求項字句検出の対象とする図面ID一覧</param>
    Public Shared Sub CleanSignList(lstSign As List(Of PatentDocSign), lstImg As List(Of PatentDocImage))
        ' Each sign whose ImageID matches no image FileID is dropped, so an empty image list
        ' removes every sign. The doomed signs are gathered first and removed afterwards, because
        ' removing from lstSign while enumerating it would throw.
        Dim lstImgID As List(Of String) = (From rowImg As PatentDocImage In lstImg Select rowImg.FileID).ToList
        Dim lstWillRemove As List(Of PatentDocSign)
        lstWillRemove = lstSign.FindAll(Function(s) Not lstImgID.Exists(Function(i) i = s.ImageID))
        For Each rowWillRemove As PatentDocSign In lstWillRemove
            lstSign.Remove(rowWillRemove)
        Next
    End Sub

    ''' <summary>
    ''' 文章中から単位を取得します
    ''' </summary>
    ''' <param name="strText">検索対象</param>
    ''' <returns>単位一覧</returns>
    Public Shared Function GetUnitInDoc(strText As String) As List(Of UnitTextInfo)
        GetUnitInDoc = New List(Of UnitTextInfo)

        '上付き小文字、下付き小文字の場合に一律に「      」にするため、
        '後で差分を埋められるように長さを保つ
        strText = Regex.Replace("" & strText, "<(/?sub)>", "{{$1}}", RegexOptions.IgnoreCase)
        ' Only the sub markers survive this step; sup tags and all other tags are deleted.
        strText = Regex.Replace("" & strText, "<[^>]*>", "")

        Dim lstUnit As New List(Of String)
        Dim mtcs As MatchCollection
        Dim mtc As Match
        Dim strUnit As String
        Dim strTmp As String
        Dim strRep As String
        Dim intTmp As Integer
        ' Alphanumeric runs followed by a sub marker wrapped in BRACKET_ESCAPE_START and
        ' BRACKET_ESCAPE_END are gathered as subscripted pieces.
        mtcs = Regex.Matches("" & strText,
                            "([\dA-Za-z]+" &
                            Regex.Escape(BRACKET_ESCAPE_START) & "(/?sub)" &
                            Regex.Escape(BRACKET_ESCAPE_END) & ")+", RegexOptions.IgnoreCase)
        For Each mtc In mtcs
            lstUnit.Add(mtc.Value)
        Next
        ' Longer pieces are rewritten first, so a piece contained in a longer one cannot spoil the
        ' longer one's replacement. Each piece loses its sub markers, and every remaining
        ' character is wrapped on its own in the escape markers.
        lstUnit = lstUnit.OrderByDescending(Function(str) str.Length).Distinct.ToList
        For Each strUnit In lstUnit
            strTmp = Regex.Replace("" & strUnit,
                                   Regex.Escape(BRACKET_ESCAPE_START) & "(/?sub)" & Regex.Escape(BRACKET_ESCAPE_END),
                                   "", RegexOptions.IgnoreCase)
            strRep = ""
            For intTmp = 1 To strTmp.Length
                strRep = strRep & BRACKET_ESCAPE_START & Mid(strTmp, intTmp, 1) & BRACKET_ESCAPE_END
            Next
            strText = Replace(strText, strUnit, strRep)
        Next

        ' One hit is a value with optional thousands groups and decimals, then a unit of letters
        ' or % with optional "/letters", then at least one ideograph; the unit group is named by
        ' TABLE_UNIT. For example, "25%以上" gives value "25", unit "%" and text "25%以上".
        mtcs = Regex.Matches("" & strText, "(?<VALUE>\-?\d+(,\d{3})*(\.\d+)*)(?<" & clsPatStory_Common_CW_BL.TABLE_UNIT & ">[%A-Za-z]+(/[A-Za-z]+)*)\p{IsCJKUnifiedIdeographs}+")
        For Each mtc In mtcs
            Dim strValue As String
            Dim strUnitName As String
            strValue = mtc.Groups("VALUE").Value
            strUnitName = mtc.Groups(clsPatStory_Common_CW_BL.TABLE_UNIT).Value
            ' Only the first hit for each unit name is kept.
            If Not GetUnitInDoc.Exists(Function(uwinf) uwinf.UNIT = strUnitName) Then
                GetUnitInDoc.Add(New UnitTextInfo(strUnitName, strValue, mtc.Value))
            End If
        Next
    End Function

    ''' <summary>
    ''' BODYのimgタグにサイズ指定を入れます
    ''' </summary>
    ''' <param name="wb_">対象のWebBrowser</param>
    ''' <param name="blnExistImage">imgタグが存在する場合にTrueが設定されます</param>
    ''' <param name="blnShrink">imgタグにサイズ指定した場合（縮小された）にTrueが設定されます</param>
    Public Shared Sub SetImageSize(wb_ As WebBrowser, ByRef blnExistImage As Boolean, ByRef blnShrink As Boolean)
        ' Both outputs are reset, then set True when any IMG exists or when any image was scaled
        ' down. Sizes come from the local file path of each src, and images whose file is missing
        ' get no size attributes.
        Dim blnIsShrink As Boolean = False
        blnExistImage = False
        blnShrink = False
        For Each htmlImg As HtmlElement In wb_.Document.Body.GetElementsByTagName("IMG")
            blnExistImage = True
            Dim sizSet As Size = GetImageSizeFitInWB(wb_.Width,
                                                    New Uri(htmlImg.GetAttribute("src")).LocalPath,
                                                    blnIsShrink)
            If sizSet <> Size.Empty Then
                blnShrink = blnShrink Or blnIsShrink
                htmlImg.SetAttribute("width", sizSet.Width)
                htmlImg.SetAttribute("height", sizSet.Height)
            End If
        Next
    End Sub

    ''' <summary>
    ''' WebBrowser内に収まる画像サイズを取得します
    ''' </summary>
    ''' <param name="intWbWidth">WebBrowserの横幅（ピクセル）</param>
    ''' <param name="strImgFile">画像ファイル</param>
    ''' <param name="blnShrink">WebBrowserの横幅に適応させるために縮小された場合にTrue</param>
    ''' <returns>適応した画像サイズ</returns>
    Public Shared Function GetImageSizeFitInWB(intWbWidth As Integer,
                                               strImgFile As String, ByRef blnShrink As Boolean) As Size
        Dim dblZoom As Double
        Dim intHeight As Integer
        Dim intWidth As Integer
        ' The usable width is the browser width minus two pixels and a vertical scrollbar. For
        ' example, an 800-pixel browser with a 17-pixel scrollbar allows 781, so a 1562×1000 image
        ' becomes 781×500, while narrower images keep their own size.
        Dim sizeMax As Integer = intWbWidth - 2 -
            SystemInformation.VerticalScrollBarWidth
        ' A missing or empty path returns Size.Empty and leaves blnShrink unchanged. The Using
        ' block disposes the image so the file is not held open.
        If strImgFile <> "" AndAlso IO.File.Exists(strImgFile) Then
            Using img As Image = Image.FromFile(strImgFile)
                If img.Width > sizeMax Then
                    blnShrink = True
                    dblZoom = sizeMax / img.Width
                Else
                    blnShrink = False
                    dblZoom = 1.0
                End If
                intWidth = CInt(dblZoom * img.Width)
                intHeight = CInt(dblZoom * img.Height)
            End Using
            Return New Size(intWidth, intHeight)
        Else
            Return Size.Empty
        End If
    End Function

    ''' <summary>
    ''' 単語の比較用文字列が一致チェックに対し一致するか否かをチェック
    ''' </summary>
    ''' <param name="strWord">比較対象の文字列</param>
    ''' <param name="strWordRef">比較用文字列</param>
    ''' <param name="pmp">部分一致の許容を含む一致条件についてのパラメータ</param>
    ''' <returns>一致ならTrue、不一致ならFalse</returns>
    Public Shared Function IsMatchWord(strWord As String, strWordRef As String, pmp As PartialMatchPara) As Boolean
        ' With no partial-match parameters, or when the lengths are equal, only exact ordinal
        ' equality counts.
        If pmp Is Nothing OrElse strWord.Length = strWordRef.Length Then
            Return strWord = strWordRef
        End If

        '文字数を比較
        Dim strLong As String
        Dim strShort As String
        ' The shorter string becomes the pattern searched for in the longer one, and an empty
        ' shorter string never matches.
        If strWord.Length > strWordRef.Length Then
            strLong = strWord
            strShort = strWordRef
        Else
            strLong = strWordRef
            strShort = strWord
        End If
        If strShort = "" Then
            Return False
        End If

        '先頭一致・末尾一致の考慮を行う
        Dim strRegPtn As String
        strRegPtn = clsUtil_CW.GetWideNarrowPattern(strShort, True)

        ' Without ReqUnmatchWordLength the pattern may sit anywhere in the longer string. With it,
        ' the longer string may have at most AllowUnmatchTopWordLength extra characters before the
        ' pattern and at most AllowUnmatchEndWordLength after it. For example, "部材" against
        ' "第1部材A" with limits 2 and 1 matches, but with an end limit of 0 it fails.
        If pmp.ReqUnmatchWordLength Then
            Dim strTop As String
            Dim strEnd As String

            strTop = "^"
            If pmp.AllowUnmatchTopWordLength > 0 Then
                strTop &= ".{0," & pmp.AllowUnmatchTopWordLength.ToString() & "}?"
            End If
            strEnd = "$"
            If pmp.AllowUnmatchEndWordLength > 0 Then
                strEnd = ".{0," & pmp.AllowUnmatchEndWordLength.ToString() & "}" & strEnd
            End If
            strRegPtn = strTop & strRegPtn & strEnd

        End If

        Return Regex.IsMatch("" & strLong, strRegPtn)
    End Function

    ''' <summary>
    ''' DataGridView の各要素の寸法をDPIサイズに合わせて調整します
    ''' </summary>
    ''' <param name="dgv">対象のグリッドビュー</param>
    Public Shared Sub SetGridElementSizeByDpi(dgv As DataGridView)
        Dim dblScale As Double

        'DPIを取得
        Using gra As Graphics = dgv.CreateGraphics
            ' DpiX divided by the 96-DPI baseline gives the scale, e.g. 1.5 at 144 DPI, which
            ' turns a 23-pixel header into 35. Sizes are multiplied in place and rounded up, so
            ' each further call scales them again.
            dblScale = gra.DpiX / 96
        End Using

        'Gridのサイズをユーザー設定のdpiに応じたサイズにする
        dgv.ColumnHeadersHeight = CInt(Math.Ceiling(dgv.ColumnHeadersHeight * dblScale))
        dgv.RowTemplate.Height = CInt(Math.Ceiling(dgv.RowTemplate.Height * dblScale))
        For Each col As DataGridViewColumn In dgv.Columns()
            col.Width = CInt(Math.Ceiling(col.Width * dblScale))
        Next
    End Sub

    ''' <summary>
    ''' 単語内の序数以前を除去します
    ''' </summary>
    ''' <param name="strWord">調査対象単語</param>
    ''' <param name="strOrdinal">序数以前が発見された場合、序数のパターンがセットされます</param>
    ''' <returns>単語内の序数以前を除いた単語</returns>
    Public Shared Function GetWordWithoutOrdinal(strWord As String, ByRef strOrdinal As String) As String
        Dim mtc As Match
        GetWordWithoutOrdinal = strWord

        strOrdinal = ""

        ' The ordinal is "第" with Arabic digits or one kanji numeral and an optional "的", and the
        ' rest must not be empty. So "第3部品" splits into "第3" and "部品", while "第12" splits into
        ' "第1" and "2". The result is read from the group named by KEY_WORD, and when nothing
        ' matches the word comes back whole with strOrdinal empty.
        mtc = Regex.Match("" & strWord, "^(?<ORDINAL>第(\d+|[一二三四五六七八九十])的?)(?<WORD>.+)$")
        If mtc.Success Then
            strOrdinal = mtc.Groups("ORDINAL").Value
            GetWordWithoutOrdinal = mtc.Groups(clsPatStory_Common_CW_BL.KEY_WORD).Value
        End If
    End Function

    ''' <summary>
    ''' 考慮すべき参照符号一覧を取得します
    ''' </summary>
    ''' <param name="lstRefSign">参照符号の一覧</param>
    ''' <param name="tfcSample">符号の最初の一字にどのような種類の文字を想定するか（既定値：数字のみ）</param>
    ''' <returns>考慮すべき参照符号のリスト</returns>
    Public Shared Function GetNetRefSignListForOCR(lstRefSign As List(Of String),
                                                   Optional ByVal tfcSample As SIGN_SAMPLE_TARGET_FIRST_CHAR =
                                                   SIGN_SAMPLE_TARGET_FIRST_CHAR.NumberOnly) As Object
        ' A sign is kept when its first character fits the chosen class: digits, upper-case
        ' letters in narrow or full width, or either. For example, "12", "A3" and "あ" give "12"
        ' under NumberOnly and "12" and "A3" under NumberOrUpper. An unlisted option leaves an
        ' empty pattern that keeps every sign, and the List(Of String) is returned as Object.
        Dim strPtnTFC As String = ""
        Select Case tfcSample
            Case SIGN_SAMPLE_TARGET_FIRST_CHAR.NumberOnly
                strPtnTFC = "^\d"
            Case SIGN_SAMPLE_TARGET_FIRST_CHAR.UpperOnly
                strPtnTFC = "^[A-ZＡ-Ｚ]"
            Case SIGN_SAMPLE_TARGET_FIRST_CHAR.NumberOrUpper
                strPtnTFC = "^[\dA-ZＡ-Ｚ]"
        End Select

        Return lstRefSign.Where(Function(s) Regex.IsMatch("" & s, strPtnTFC)).Select(Function(s) s).ToList
    End Function

End Class

' Finds words that are spelling variants of reference words and lists them in the dgvFluctuation
' grid, with custom painting for its cells. GetNearestMatrix, GetCompressedPos and IsFluctuated
' work on LCS match positions, which are 1-based character indexes, to judge whether two words are
' variants. SetdgvFluctuation fills the grid with one row per base word and SimilarWord pair, and
' rebuilds m_dicSimBaseWordInfo. PaintWordCell reads that dictionary to colour chained base words.
' PaintSimilarWordCell draws each variant aligned to its reference word, and
' ShowFluctuationLocation passes the words in chosen grid rows to the location view.
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.DataGridView
Partial Public Class dlgCheckClaim_CW
    Inherits System.Windows.Forms.Form

#Region "フィールド"

#End Region

#Region "LCSを使ったゆれ表現チェック"

    ''' <summary>
    ''' 指定されたマトリックスを中心に近隣のマトリックス検索
    ''' </summary>
    ''' <param name="lstMtx"></param>
    ''' <param name="intCurVal"></param>
    ''' <param name="pParent"></param>
    ''' <returns></returns>
    Private Function GetNearestMatrix(lstMtx As List(Of LCSMatrix), intCurVal As Integer, pParent As LCSPos) As List(Of LCSPos)

        ' Collects a chain of matching cells. Starting from pParent, it finds the matching cells
        ' whose Value is greater than intCurVal and sorts them by distance from pParent. It then
        ' recurses from each cell at the shortest distance.
        Dim lstNearestMtx As List(Of LCSMatrix)                 '近い順に並べ替えられたマトリックス一覧
        Dim intMinDistance As Integer                           '最短距離
        Dim pCurPos As LCSPos                                   '今のマトリックス

        Dim lstPos As New List(Of LCSPos)
        lstPos.Add(pParent)

        '最も近いマトリックスリストを生成
        lstNearestMtx = (From mtx In lstMtx
                       Where mtx.Value > intCurVal _
                         And mtx.IsMatch = True
                       Order By mtx.GetDistance(pParent.Pos)).ToList

        '最短距離を求める

        intMinDistance = 0
        ' Only the cells tied at the shortest distance are followed, so ties branch into several
        ' paths. The loop stops at the first cell that is farther away, which the sort puts after
        ' all the tied cells.
        For ii As Integer = 0 To lstNearestMtx.Count - 1
            Dim cell As LCSMatrix = lstNearestMtx(ii)

            If ii = 0 Then
                intMinDistance = cell.GetDistance(pParent.Pos)
            ElseIf cell.GetDistance(pParent.Pos) > intMinDistance Then
                Exit For
            End If

            pCurPos = New LCSPos(cell.Pos, pParent)
            ' The recursion ends because each level needs a Value greater than that of the cell it
            ' came from. A level with no such cell returns only its own parent.
            lstPos.AddRange(GetNearestMatrix(lstMtx, cell.Value, pCurPos))
        Next

        ' The list is in pre-order: the parent comes first, then each branch's subtree in the
        ' order of the sorted cells.
        Return lstPos

    End Function

    ''' <summary>
    ''' 位置情報の圧縮（「口口口@@口」の「口口口@@口」、「口口@@@口」の「口@口」をそれぞれ一つの表記揺れと見なす）
    ''' </summary>
    ''' <param name="aintPos"></param>
    ''' <returns></returns>
    Private Function GetCompressedPos(achr() As Char, aintPos() As Integer) As Integer()

        ' Moves a set of matched positions to the most compact occurrence of the same characters.
        ' A regex of those characters joined by lazy gaps is matched again and again, each time
        ' starting one character after the previous match start. The last match found gives the
        ' result.
        Dim intGap As Integer
        Dim mat As Match
        Dim matPrv As Match = Nothing
        Dim strBase As String
        Dim strTarget As String
        Dim strPattern As String = ""
        Dim lstPos As List(Of Integer)

        strBase = New String(achr)
        intGap = 0

        ' aintPos is 1-based, hence intPos - 1. Each character becomes its own capture group so
        ' that its index can be read back later.
        For Each intPos As Integer In aintPos
            If strPattern <> "" Then
                strPattern &= ".*?"
            End If
            strPattern &= "(" & Regex.Escape(achr(intPos - 1)) & ")"
        Next

        strTarget = strBase
        ' Mid with mat.Index + 2 drops every character up to and including the match start. The
        ' search ends when the pattern no longer matches the remaining text.
        Do
            mat = Regex.Match("" & strTarget, strPattern)
            If mat.Success = True Then
                strTarget = Mid(strTarget, mat.Index + 1 + 1)
                If matPrv IsNot Nothing Then
                    ' intGap adds up the characters dropped before the current target. This turns
                    ' a group index in the shortened string back into an index in strBase.
                    intGap += matPrv.Index + 1
                End If
                matPrv = mat
            Else
                Exit Do
            End If
        Loop

        ' If the pattern never matches, the positions are returned unchanged.
        If matPrv Is Nothing Then
            Return aintPos
        Else
            lstPos = New List(Of Integer)
            ' Example: "ABAB" with positions {1,2} gives the pattern "(A).*?(B)". It matches
            ' "ABAB" and then "BAB" at index 1, with intGap 1. So the result is {1+1+1, 2+1+1} =
            ' {3,4}, as 1-based positions of the last occurrence.
            For ii As Integer = 1 To matPrv.Groups.Count - 1
                lstPos.Add(matPrv.Groups(ii).Index + intGap + 1)
            Next
            Return lstPos.ToArray
        End If

    End Function

    ''' <summary>
    ''' ゆれ表現になっているかどうか
    ''' </summary>
    ''' <param name="achr1"></param>
    ''' <param name="achr2"></param>
    ''' <param name="aintPos1"></param>
    ''' <param name="aintPos2"></param>
    ''' <returns></returns>
    Private Function IsFluctuated(achr1() As Char, achr2() As Char, aintPos1() As Integer, aintPos2() As Integer) As Boolean

        '「ABC」と「AxBCD」はゆれではない
        '「ABC」と「xABxCD」はゆれではない
        If (achr1.Length > 2) AndAlso (achr1.Length - aintPos1.Length) > 1 AndAlso _
         aintPos1.Length < (achr1.Length * 0.5 + 1) Then
            ' Rejects word 1 when it is longer than two characters, has at least two unmatched
            ' characters, and has fewer matches than half its length plus one. Example: length 5
            ' with 3 matches gives 2 > 1 and 3 < 3.5, so the result is False.
            Return False
        ElseIf (achr2.Length > 2) AndAlso (achr2.Length - aintPos2.Length) > 1 AndAlso _
                aintPos2.Length < (achr2.Length * 0.5 + 1) Then
            ' The same rule, applied to word 2.
            Return False

            '２文字の場合はどちらかの文字が一致している必要がある
        ElseIf achr1.Length = 2 AndAlso achr2.Length = 2 Then
            ' Two two-character words are variants only if their first characters or their second
            ' characters are equal.
            Return (achr1(0) = achr2(0) OrElse _
                    achr1(1) = achr2(1))
        Else

            ' intMinDismatchRange is the larger number of unmatched characters in the two words.
            ' intSmallestLength is the smaller distance from the first match to the last match, so
            ' both position arrays must be non-empty and ascending.
            Dim intMinDismatchRange As Integer
            Dim intSmallestLength As Integer
            intMinDismatchRange = Math.Max(achr1.Length - aintPos1.Length, achr2.Length - aintPos2.Length)
            intSmallestLength = Math.Min(aintPos1(aintPos1.Length - 1) - aintPos1(0), aintPos2(aintPos2.Length - 1) - aintPos2(0)) + 1
            ' Two or more unmatched characters around a match that spans at most two characters is
            ' not treated as a variant.
            If (intMinDismatchRange >= 2) AndAlso (intSmallestLength <= 2) Then
                Return False
            Else
                ' Both words must pass the clustering test, measured against the same shorter
                ' span.
                Return (IsFluctuatedSub(aintPos1, intSmallestLength) AndAlso IsFluctuatedSub(aintPos2, intSmallestLength))

            End If

        End If
    End Function

    ''' <summary>
    ''' Splits the ascending positions into runs wherever two neighbours are more than
    ''' intMinPatChrNum apart. Only the positions in runs of at least two count toward the
    ''' thresholds. aintPos must not be empty.
    ''' </summary>
    Private Function IsFluctuatedSub(aintPos() As Integer, intLength As Integer) As Boolean
        Dim lstPatNum As List(Of List(Of Integer))
        Dim lstTemp As List(Of Integer)
        Dim intMinPatChrNum As Integer
        lstPatNum = New List(Of List(Of Integer))
        lstTemp = New List(Of Integer)
        lstPatNum.Add(lstTemp)
        lstTemp.Add(aintPos(0))

        ' CInt uses banker's rounding. For example, intLength 5 gives 2.5, which rounds to 2.
        ' Positions {1,2,5,6} then split into {1,2} and {5,6}.
        intMinPatChrNum = CInt((intLength * 0.3 + 1))
        For ii As Integer = 1 To aintPos.Length - 1
            If (aintPos(ii) - aintPos(ii - 1)) > intMinPatChrNum Then
                lstTemp = New List(Of Integer)
                lstPatNum.Add(lstTemp)
            End If
            lstTemp.Add(aintPos(ii))
        Next
        ' A lone matched character between gaps does not count as part of a pattern.
        lstPatNum = (From pattern In lstPatNum
                    Where pattern.Count >= 2).ToList

        ' The clustered positions must cover at least half the span and at least 70% of all
        ' matches. In the {1,2,5,6} example, 4 ≥ 2.5 and 4 ≥ 2.8, so the result is True.
        Return (lstPatNum.Select(Function(pat) pat.Count).Sum >= intLength * 0.5 AndAlso _
                lstPatNum.Select(Function(pat) pat.Count).Sum >= aintPos.Length * 0.7)
    End Function

    ''' <summary>
    ''' ゆれ一覧を表示
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetdgvFluctuation()
        ' Rebuilds the variant list. It filters and sorts the candidate words, groups each base
        ' word with its qualifying variants, marks chains of neighbouring linked words, and then
        ' refills dgvFluctuation.
        Dim blnIsContinuous As Boolean
        Dim blnCountForward As Boolean
        Dim blnIsAll As Boolean
        Dim lstWordGroup As List(Of KeyValuePair(Of String, List(Of SimilarWord)))
        Dim strKey As String                        '基準単語
        Dim lstWord As List(Of SimilarWord)
        Dim lstTmpSimWord As List(Of SimilarWordInfo)
        Dim intMinWordLen As Integer
        Dim strChrExceptSymbol As String

        ' When the checkbox is ticked, only base words that belong to a chain are shown.
        blnIsAll = Not chkOnlyHilight.Checked
        lstWordGroup = New List(Of KeyValuePair(Of String, List(Of SimilarWord)))
        intMinWordLen = CInt(numFilterMinLength.Value)
        ' Base words may contain only CJK ideographs and Katakana. Any Hiragana, digit or symbol
        ' excludes the word.
        strChrExceptSymbol = "\p{IsCJKUnifiedIdeographs}\p{IsKatakana}"

        '記号を除いた文字の正規表現を設定
        strChrExceptSymbol = clsUtil_CW.GetStringFormat("^[{0}]+$", strChrExceptSymbol)

        ' The sort key depends on the selected sort type. This order decides which words are
        ' neighbours when the chains are built below.
        lstTmpSimWord = (From SimilarWordInfo In m_lstSimilarWord
                         Where similarwordinfo.Word.Length >= intMinWordLen _
                                AndAlso SimilarWordInfo.SimilarWordList.Count > 0 _
                                AndAlso Regex.IsMatch(SimilarWordInfo.Word, strChrExceptSymbol) _
                         Order By New FluctuationWordSortKey(SimilarWordInfo.Word, cboSort_Fluctuation.SelectedValue)).ToList

        For ii As Integer = 0 To lstTmpSimWord.Count - 1

            Dim wordinfo As SimilarWordInfo = lstTmpSimWord(ii)
            Dim lstSimilarWord As List(Of SimilarWord)

            '参照に含まれている単語でない場合、無視（場所指定の時に意味のない単語が現れることを防ぐため）
            If m_lstRefName.Contains(wordinfo.Word) = False Then
                ' Only words that appear as reference names are listed.
                Continue For
            End If

            ' Keeps variants that have match positions, differ from their reference, and differ
            ' only in symbol characters. Their count must also be greater than one. They are
            ' sorted by length, then by text.
            lstSimilarWord = (From smw As SimilarWord In wordinfo.SimilarWordList
                             Where smw.PosList.Count > 0 _
                             AndAlso smw.ToString <> smw.RefWord _
                             AndAlso SameWithoutSymbol(smw) _
                             AndAlso smw.count > 1 _
                             Order By smw.ToString.Length, smw.ToString).ToList

            If lstSimilarWord.Count > 0 Then
                lstWordGroup.Add(New KeyValuePair(Of String, List(Of SimilarWord))(wordinfo.Word, lstSimilarWord))
            End If

        Next

        '隣り合う単語同士がゆれ語で繋がっているものを同じグループにする
        blnIsContinuous = False
        blnCountForward = False
        m_dicSimBaseWordInfo.Clear()
        ' Two neighbouring entries are linked when the first one's variants include the next
        ' entry's word. Example: if A→B and B→C are linked but C→D is not, then A, B and C share
        ' one flag and D gets no entry.
        For ii As Integer = 0 To lstWordGroup.Count - 2
            Dim wordinfoStart As KeyValuePair(Of String, List(Of SimilarWord)) = lstWordGroup(ii)
            Dim wordinfoEnd As KeyValuePair(Of String, List(Of SimilarWord))
            Dim lstSimWordEnd As List(Of SimilarWord)
            Dim strStartWord As String
            Dim strEndWord As String
            lstSimWordEnd = wordinfoStart.Value
            strStartWord = wordinfoStart.Key
            wordinfoEnd = lstWordGroup(ii + 1)
            strEndWord = wordinfoEnd.Key

            If lstSimWordEnd.Exists(Function(smw) smw.ToString = strEndWord) Then

                If Not blnIsContinuous Then
                    ' The flag flips at the start of each new chain, so neighbouring chains get
                    ' the alternating colours in PaintWordCell.
                    blnCountForward = Not blnCountForward
                    m_dicSimBaseWordInfo.Add(strStartWord, blnCountForward)
                    blnIsContinuous = True
                End If

                ' Dictionary.Add throws on a duplicate key. A word is added as a start only when
                ' the previous pair was not linked, so it was not added as an end before.
                m_dicSimBaseWordInfo.Add(strEndWord, blnCountForward)
            Else
                blnIsContinuous = False
            End If
        Next

        ' The rows of one base word are added one after another. PaintWordCell relies on this to
        ' draw them as one merged cell.
        dgvFluctuation.Rows.Clear()

        For ii As Integer = 0 To lstWordGroup.Count - 1
            Dim wordinfoStart As KeyValuePair(Of String, List(Of SimilarWord)) = lstWordGroup(ii)
            Dim lstSimWordStart As List(Of SimilarWord)
            Dim strStartWord As String
            strStartWord = wordinfoStart.Key
            'ハイライトのみ表示する場合、グループに属さない単語は無視
            If blnIsAll = False AndAlso m_dicSimBaseWordInfo.ContainsKey(strStartWord) = False Then
                ' Only base words that are in m_dicSimBaseWordInfo (those in a chain) are kept
                ' when highlight-only is set.
                Continue For
            End If
            lstSimWordStart = wordinfoStart.Value

            For jj As Integer = 0 To lstSimWordStart.Count - 1
                dgvFluctuation.Rows.Add(strStartWord, lstSimWordStart(jj))
            Next
        Next

        ' Selects the first cell only when rows exist, because indexing (0, 0) on an empty grid
        ' would fail.
        If dgvFluctuation.Rows.Count > 0 Then
            dgvFluctuation.ClearSelection()
            dgvFluctuation(0, 0).Selected = True
        End If

    End Sub

    ''' <summary>
    ''' True when the variant has the same length as its reference, all its match points are
    ''' 1-based, and each reference column without a match point holds a symbol in both words.
    ''' </summary>
    Private Function SameWithoutSymbol(smw As SimilarWord) As Boolean
        Dim strText As String
        Dim strRef As String
        Dim lstPos As List(Of Point)
        strText = smw.ToString
        strRef = smw.RefWord
        lstPos = smw.PosList
        If strText.Length <> strRef.Length Then
            Return False
        End If

        ' A zero coordinate would not fit the 1-based Mid indexing used below.
        If lstPos.Exists(Function(pos) pos.X = 0 OrElse pos.Y = 0) Then
            Return False
        End If

        ' Columns are checked by X. Because the lengths are equal, the same index is valid in both
        ' strings.
        For ii As Integer = 1 To strText.Length
            If lstPos.Exists(Function(pos) pos.X = ii) = False Then
                If IsSymbol(Mid(strText, ii, 1)) = False OrElse IsSymbol(Mid(strRef, ii, 1)) = False Then
                    Return False
                End If
            End If
        Next
        Return True

    End Function
    Private Function IsSymbol(strChr As String) As Boolean
        ' A character counts as a symbol when it is outside the Hiragana, Katakana and CJK Unified
        ' Ideographs blocks. An empty string gives False because the pattern needs at least one
        ' character.
        Return Regex.IsMatch("" & strChr, "^[^\p{IsHiragana}\p{IsKatakana}\p{IsCJKUnifiedIdeographs}]+$")
    End Function

    ''' <summary>
    ''' Paints a base-word cell so that the consecutive rows of one word look like a single merged
    ''' cell. Each row fills its own background, and the word is drawn once, centred across the
    ''' whole block.
    ''' </summary>
    Private Sub PaintWordCell(e As DataGridViewCellPaintingEventArgs)

        Dim intCol As Integer
        Dim intRow As Integer
        Dim dgvCell As DataGridViewCell
        Dim upperCel As String
        Dim lowerCel As String
        Dim blnIsMatch As Boolean
        Dim backclr As Color
        Dim foreclr As Color
        Dim format As TextFormatFlags
        Dim strCel As String
        Dim lstCel As List(Of DataGridViewCell)
        Dim intSelCelIndex As Integer

        intCol = e.ColumnIndex
        intRow = e.RowIndex

        upperCel = ""
        lowerCel = ""
        blnIsMatch = False

        dgvCell = dgvFluctuation(intCol, intRow)
        format = TextFormatFlags.Default

        strCel = dgvCell.Value
        ' Collects this word's cells in row order. The cell's position in that list decides which
        ' slice of the centred text this row draws.
        lstCel = (From dgvrow As DataGridViewRow In
                             (From dgvrow As DataGridViewRow In dgvFluctuation.Rows
                              Where dgvrow.Cells(0).Value = strCel)
                  Order By dgvrow.Index
                  Select dgvrow.Cells(intCol)).ToList

        intSelCelIndex = lstCel.FindIndex(Function(cell) cell Is dgvCell)

        If intRow > 0 Then
            upperCel = dgvFluctuation(intCol, intRow - 1).Value
        End If

        If intRow < dgvFluctuation.Rows.Count - 1 Then
            lowerCel = dgvFluctuation(intCol, intRow + 1).Value
        End If

        '同じセルは下のボーダーラインを抑制する
        If strCel = lowerCel Then
            ' Removing the bottom border between equal neighbours makes the rows appear merged.
            e.AdvancedBorderStyle.Bottom = DataGridViewAdvancedCellBorderStyle.None
        End If

        If m_cel.Contains(dgvFluctuation(intCol, intRow).Value) Then
            blnIsMatch = True
        End If

        ' Highlighted words take the selection colours. Chained words are LightCyan or
        ' LightGoldenrodYellow depending on their chain flag, and all other cells keep the normal
        ' style.
        If blnIsMatch = True Then
            backclr = e.CellStyle.SelectionBackColor
            foreclr = e.CellStyle.SelectionForeColor
        ElseIf m_dicSimBaseWordInfo.ContainsKey(strCel) Then
            If m_dicSimBaseWordInfo.Item(strCel) = True Then
                backclr = Color.LightCyan
            Else
                backclr = Color.LightGoldenrodYellow
            End If
            foreclr = e.CellStyle.ForeColor
        Else
            backclr = e.CellStyle.BackColor
            foreclr = e.CellStyle.ForeColor
        End If

        Using b As New SolidBrush(backclr)
            e.Graphics.FillRectangle(b, e.CellBounds)
        End Using

        Dim marginTop As Integer
        Dim drwAreaRect As Rectangle

        With e.CellBounds
            ' Example: a row height of 22, 3 rows and a font height of 12 give ceil((66 − 12) / 2)
            ' = 27. The second row then draws at Y + 27 − 22 = Y + 5, so the slices line up into
            ' one centred word.
            marginTop = CInt(Math.Ceiling((.Height * lstCel.Count - e.CellStyle.Font.Height) / 2))
            drwAreaRect = New Rectangle(.X, .Y + marginTop - intSelCelIndex * .Height, .Width, .Height)
        End With

        If cboSort_Fluctuation.SelectedValue = clsPatStory2BL_CW.SORT_TYPE.Reverse Then
            format = TextFormatFlags.Right
        End If

        'セルのテキストを描画
        TextRenderer.DrawText(e.Graphics, strCel, e.CellStyle.Font, drwAreaRect, foreclr,
                               TextFormatFlags.EndEllipsis Or format)

        'ボーダーの描画
        Dim locate As DataGridViewPaintParts = e.PaintParts And DataGridViewPaintParts.Border
        ' Only the border is painted by the grid, because the background and text are already
        ' drawn.
        e.Paint(e.ClipBounds, locate)

        ' Handled stops the grid from painting the cell again over this drawing.
        e.Handled = True

    End Sub

    ''' <summary>
    ''' Draws a variant with its characters aligned to the columns of its reference word. Matched
    ''' characters get a cyan box, others a yellow box, and gaps are shown as silver frames. The
    ''' plain text is then drawn over these boxes.
    ''' </summary>
    Private Sub PaintSimilarWordCell(e As DataGridViewCellPaintingEventArgs)
        If (e.PaintParts And DataGridViewPaintParts.ContentForeground) = DataGridViewPaintParts.ContentForeground Then

            Dim locate As DataGridViewPaintParts
            ' All parts except the text are painted first, so the boxes and text below appear on
            ' top of the normal background.
            locate = e.PaintParts And (Not DataGridViewPaintParts.ContentForeground)

            e.Paint(e.ClipBounds, locate)

            Dim hightClr As Color
            Dim basePos As Point
            Dim posOffset As Integer
            Dim intPos As Integer
            Dim lstChars As List(Of KeyValuePair(Of String, Boolean))
            Dim lstHightCharPos As List(Of Point)
            Dim intCellY As Integer
            Dim smwdSimilarWord As SimilarWord
            Dim strSimilarWord As String
            Dim strRefWord As String

            ' The ellipsis width is measured once and cached. It is the width difference between
            ' the six-character sample with EndEllipsis and the five-character sample.
            If m_intEllipsisWidth = 0 Then
                'まず、省略記号の幅を求める
                Dim sizEndBetween As Size
                Dim sizBetween As Size = TextRenderer.MeasureText(e.Graphics, "亚亚亚亚亚", e.CellStyle.Font, New Size(1000, e.CellBounds.Height), TextFormatFlags.Default)
                sizEndBetween = TextRenderer.MeasureText(e.Graphics, "亚亚亚亚亚亚", e.CellStyle.Font, New Size(1000, e.CellBounds.Height), TextFormatFlags.Default)
                sizEndBetween = New Size(CInt(sizEndBetween.Width + (sizEndBetween.Width - sizBetween.Width) / 2), sizEndBetween.Height)
                sizEndBetween = TextRenderer.MeasureText(e.Graphics, "亚亚亚亚亚亚", e.CellStyle.Font, New Size(1000, e.CellBounds.Height), TextFormatFlags.EndEllipsis)
                m_intEllipsisWidth = sizEndBetween.Width - sizBetween.Width
            End If

            ' 前景色を取得
            Dim clr As Color = e.CellStyle.ForeColor

            smwdSimilarWord = DirectCast(e.Value, SimilarWord)

            strSimilarWord = smwdSimilarWord.ToString
            strRefWord = smwdSimilarWord.RefWord
            lstChars = New List(Of KeyValuePair(Of String, Boolean))
            lstHightCharPos = smwdSimilarWord.PosList

            ' In a PosList point, X is the 1-based index in the reference word and Y is the
            ' 1-based index in the variant. The characters before the first match are padded with
            ' full-width spaces so that the first match lines up at column X.
            If lstHightCharPos.Count > 0 Then
                basePos = lstHightCharPos(0)
                posOffset = basePos.X - basePos.Y
                If posOffset < 0 Then
                    posOffset = 0
                End If
                For ii As Integer = 1 To posOffset
                    lstChars.Add(New KeyValuePair(Of String, Boolean)("　", False))
                Next
                For ii As Integer = 1 To basePos.Y - 1
                    lstChars.Add(New KeyValuePair(Of String, Boolean)(Mid(strSimilarWord, ii, 1), False))
                Next
            End If

            For ii As Integer = 1 To lstHightCharPos.Count - 1
                Dim curPos As Point
                Dim prvPos As Point
                Dim intYOffset As Integer
                Dim intMaxCount As Integer
                curPos = lstHightCharPos(ii)
                prvPos = lstHightCharPos(ii - 1)
                intYOffset = curPos.Y - prvPos.Y
                intMaxCount = Math.Max(curPos.X - prvPos.X, intYOffset)
                For jj As Integer = 1 To intMaxCount
                    If jj > intYOffset Then
                        lstChars.Add(New KeyValuePair(Of String, Boolean)("　", False))
                    Else
                        intPos = prvPos.Y + jj - 1
                        lstChars.Add(New KeyValuePair(Of String, Boolean)(Mid(strSimilarWord, intPos, 1), jj = 1))
                    End If
                Next
            Next

            If lstHightCharPos.Count > 0 Then
                Dim lastPos As Point
                lastPos = lstHightCharPos(lstHightCharPos.Count - 1)

                ' The tail of the variant starts at the last match, which is flagged as matched.
                For ii As Integer = lastPos.Y To strSimilarWord.Length
                    lstChars.Add(New KeyValuePair(Of String, Boolean)(Mid(strSimilarWord, ii, 1), ii = lastPos.Y))
                Next

                ' Trailing padding extends the row to the reference length. Example: 4 − 4 − (3 −
                ' 3) = 0, so no padding is added.
                posOffset = strRefWord.Length - lastPos.X - (strSimilarWord.Length - lastPos.Y)
                If posOffset < 0 Then
                    posOffset = 0
                End If
                For ii As Integer = 1 To posOffset
                    lstChars.Add(New KeyValuePair(Of String, Boolean)("　", False))
                Next
            End If

            Dim strBuf As String

            strBuf = Join((From kv As KeyValuePair(Of String, Boolean) In lstChars
                          Select kv.Key).ToArray, "")

            Dim sizTotalChars As Size
            sizTotalChars = TextRenderer.MeasureText(e.Graphics, strBuf, e.CellStyle.Font, e.CellBounds.Size, TextFormatFlags.EndEllipsis)

            ' Centres the text vertically, using the height measured with EndEllipsis.
            intCellY = CInt(e.CellBounds.Y + Math.Ceiling((e.CellBounds.Height - sizTotalChars.Height) / 2))

            Dim sizDrw As Size
            Dim sizFinal As Size

            sizDrw = TextRenderer.MeasureText(e.Graphics, strBuf, e.CellStyle.Font, e.CellBounds.Size, TextFormatFlags.Default)
            sizFinal = TextRenderer.MeasureText(e.Graphics, strBuf, e.CellStyle.Font, e.CellBounds.Size, TextFormatFlags.EndEllipsis)

            ' If the width with EndEllipsis differs from the width without it, the text will be
            ' cut off with an ellipsis.
            Dim blnIsOmitted As Boolean = sizDrw.Width <> sizFinal.Width    'TextFormatFlags.EndEllipsisで省略されるかどうか
            Dim blnIsOver As Boolean = False                                'EndEllipsisありの前回幅を超えてしまった場合のフラグ
            Dim sizCur As Size = Size.Empty                                 'EndEllipsisありの前回幅
            Dim strBufCur As String = ""                                    '今回分の文字（省略記号は「啊」になってしまう）

            For ii As Integer = 1 To strBuf.Length
                Dim chrNext As String
                Dim sizTmp As Size
                Dim sizChr As Size
                Dim rectChr As Rectangle
                Dim strDrw As String
                Dim drwClr As Color

                If blnIsOver Then
                    'TextFormatFlags.EndEllipsisをする場合
                    chrNext = "啊"
                Else
                    chrNext = Mid(strBuf, ii, 1)
                End If

                strBufCur &= chrNext
                'EndEllipsisなし
                sizTmp = TextRenderer.MeasureText(e.Graphics, strBufCur, e.CellStyle.Font, e.CellBounds.Size, TextFormatFlags.Default)
                If lstChars(ii - 1).Value Then
                    hightClr = Color.Cyan
                Else
                    hightClr = Color.Yellow
                End If
                sizChr = TextRenderer.MeasureText(e.Graphics, chrNext, e.CellStyle.Font, e.CellBounds.Size, TextFormatFlags.Default)
                ' The width of the text so far minus the width of this character gives the
                ' character's left edge.
                rectChr = New Rectangle(e.CellBounds.X + sizTmp.Width - sizChr.Width, intCellY, e.CellBounds.Width, sizTotalChars.Height)

                ' A full-width padding character has no glyph, so a silver frame makes the gap
                ' visible.
                If chrNext = "　" Then
                    '全角スペースは枠を表示
                    strDrw = "□"
                    drwClr = Color.Silver
                Else
                    strDrw = chrNext
                    drwClr = hightClr
                End If
                TextRenderer.DrawText(e.Graphics, strDrw, e.CellStyle.Font, rectChr, drwClr, hightClr, TextFormatFlags.Default)

                If blnIsOver Then
                    Exit For
                Else
                    'EndEllipsisをする必要があるかどうか
                    If blnIsOmitted AndAlso (sizTmp.Width + m_intEllipsisWidth >= sizFinal.Width) Then
                        ' The flag is set when the text so far plus the ellipsis reaches the
                        ' truncated width, so the next box is drawn under the ellipsis.
                        blnIsOver = True
                    End If

                    sizCur = sizTmp
                End If
            Next

            'EndEllipsisありの文字列
            TextRenderer.DrawText(e.Graphics, strBuf, e.CellStyle.Font, New Rectangle(e.CellBounds.X, intCellY, e.CellBounds.Width, sizTotalChars.Height),
                                  clr, TextFormatFlags.EndEllipsis)


            ' The EndEllipsis text drawn last, without a background, sits over the boxes. Matched
            ' boxes were drawn cyan on cyan, so only this text shows on them.
            e.Handled = True

        End If


    End Sub

    ''' <summary>
    ''' Gathers the distinct base-word and variant texts from the given grid rows and passes them to
    ''' ShowWordLocationSub.
    ''' </summary>
    Private Sub ShowFluctuationLocation(lstRIndex As List(Of Integer), intCol As Integer, Optional blnMatchExact As Boolean = True)

        Dim strWord As String
        Dim lstWords As List(Of String)

        If lstRIndex.Count < 0 Then
            Exit Sub
        End If

        'exactmatch用のリストを作成
        lstWords = New List(Of String)
        For ii As Integer = 0 To lstRIndex.Count - 1
            '基準単語と表記ゆれ単語の両方を載せる
            For jj As Integer = 0 To 1
                ' Column 0 holds the base word. Column 1 holds the SimilarWord, whose ToString
                ' gives the variant text.
                strWord = dgvFluctuation(jj, lstRIndex(ii)).Value.ToString
                '重複してない場合リストに追加
                If lstWords.Contains(strWord) = False Then
                    lstWords.Add(strWord)
                End If
            Next
        Next

        'ゆれ語とその単語をもった表記ゆれをリストにして渡す
        ShowWordLocationSub(lstWords, blnMatchExact, False, True)

    End Sub

#End Region

End Class

' Private helper types for the claim-check dialog cover three jobs: colouring and tracking claim
' tree nodes, grouping them for printing, and recording word comparisons. Each ClaimNode is built
' from its parent, so it copies the parent's chain of claim numbers and adds its own, and it takes
' a colour from a NodeColor palette by tree depth. WordGridData and FluctuationWordSortKey hold
' words for listing and set their sort order. LCSMatrix cells and LCSPos trees hold intermediate
' results of longest-common-subsequence matching. A matched path becomes a list of 1-based
' position pairs in a SimilarWord, where X indexes the reference word and Y the similar word;
' SimilarWordInfo collects these per reference word.
Imports System.Windows.Forms
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop

Partial Public Class dlgCheckClaim_CW
    Inherits System.Windows.Forms.Form

#Region "私用類別"
#Region "ClaimNode"
    ''' <summary>
    ''' 權利要求檢查用樹狀節點
    ''' </summary>
    ''' <remarks></remarks>
    Private Class ClaimNode
        ''' <summary>
        ''' The tree node this object colours, labels and exposes; the constructor writes to it
        ''' directly.
        ''' </summary>
        Private m_tnd As TreeNode
        Private m_intClaimNo As Integer
        ''' <summary>
        ''' Claim numbers from the top of the dependency chain down to this claim; the last entry is
        ''' always this node's own number.
        ''' </summary>
        Private m_lstDependRoot As New List(Of Integer)
        ''' <summary>
        ''' 權利要求檢查用樹狀節點
        ''' </summary>
        ''' <param name="tnd"></param>
        ''' <param name="intClaimNo"></param>
        ''' <param name="blnErr"></param>
        ''' <param name="lstNodeColor"></param>
        ''' <param name="nodParent"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal tnd As TreeNode, _
                       ByVal intClaimNo As Integer, _
                       ByVal blnErr As Boolean, _
                       ByVal lstNodeColor As List(Of NodeColor), _
                       Optional ByVal nodParent As ClaimNode = Nothing)
            m_tnd = tnd
            m_intClaimNo = intClaimNo

            ' Cycles through the palette by depth, e.g. level 5 with 3 colours gives index 2.
            ' lstNodeColor must not be empty, because Integer Mod by zero throws.
            Dim intIdx As Integer = m_tnd.Level Mod lstNodeColor.Count

            ' Copy the parent's chain first so this node's own number lands at the end, e.g.
            ' parent [1, 3] plus claim 5 gives [1, 3, 5].
            If Not nodParent Is Nothing Then
                m_lstDependRoot.AddRange(nodParent.DependRootList)
            End If
            m_lstDependRoot.Add(intClaimNo)

            ' The error styling replaces the palette colours entirely. It reads
            ' m_tnd.TreeView.Font, so on this path the node must already belong to a TreeView.
            If blnErr Then
                m_tnd.BackColor = Color.Red
                m_tnd.ForeColor = Color.White
                m_tnd.NodeFont = New Font(m_tnd.TreeView.Font, FontStyle.Bold)
            Else
                m_tnd.BackColor = lstNodeColor(intIdx).BackColor
                m_tnd.ForeColor = lstNodeColor(intIdx).ForeColor
            End If

            ' The label is built from the claim number alone, e.g. claim 3 becomes "权利要求3", and
            ' any earlier text is overwritten.
            m_tnd.Text = "权利要求" & intClaimNo.ToString
            m_tnd.ToolTipText = clsUtil_CW.GetStringFormat("{0}的检查。", m_tnd.Text)
        End Sub

        ''' <summary>
        ''' 權利要求編號
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ClaimNo() As Integer
            Get
                Return m_intClaimNo
            End Get
        End Property

        ''' <summary>
        ''' 沿父權利要求回溯
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property DependRootList() As List(Of Integer)
            Get
                ' Returns the live internal list, so a caller that changes it also changes this
                ' node's record and the chain its children will copy.
                Return m_lstDependRoot
            End Get
        End Property

        ''' <summary>
        ''' 權利要求對應的樹狀結構的節點
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Node() As TreeNode
            Get
                Return m_tnd
            End Get
        End Property

        ''' <summary>
        ''' 取得子權利要求的父節點清單
        ''' </summary>
        ''' <param name="intChild"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetChildRootList(ByVal intChild As Integer) As List(Of Integer)
            ' Works on a copy, so the node's own chain is left unchanged.
            Dim lstRoot As New List(Of Integer)

            lstRoot.AddRange(m_lstDependRoot)
            ' The list always ends with this node's number, so the count check passes for any
            ' constructed node. The child is appended unless it is already last: [1, 3] with child
            ' 5 gives [1, 3, 5], but with child 3 it stays [1, 3].
            If lstRoot.Count > 0 Then
                If lstRoot.Item(lstRoot.Count - 1) <> intChild Then
                    lstRoot.Add(intChild)
                End If
            End If
            Return lstRoot
        End Function

    End Class
#End Region

#Region "NodeColor"
    ''' <summary>
    '''權利要求書樹狀結構的樹節點顏色
    ''' </summary>
    ''' <remarks></remarks>
    Private Class NodeColor
        ''' <summary>
        ''' Immutable background/foreground pair; ClaimNode picks one by tree level.
        ''' </summary>
        Private m_clrBack As Color
        Private m_clrFore As Color

        ''' <summary>
        '''權利要求書樹狀結構的樹節點顏色
        ''' </summary>
        ''' <param name="clrBack"></param>
        ''' <param name="clrFore"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal clrBack As Color, ByVal clrFore As Color)
            m_clrBack = clrBack
            m_clrFore = clrFore
        End Sub

        ''' <summary>
        ''' 背景顏色
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property BackColor() As Color
            Get
                Return m_clrBack
            End Get
        End Property

        ''' <summary>
        ''' 前景顏色
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ForeColor() As Color
            Get
                Return m_clrFore
            End Get
        End Property

    End Class
#End Region

#Region "TreePrintPageInfo"
    ''' <summary>
    ''' 樹狀圖進行列印時，以每一頁為單位所對應的節點清單、以及對應的一頁列印範圍
    ''' </summary>
    ''' <remarks></remarks>
    Private Class TreePrintPageInfo
        ''' <summary>
        ''' Page offsets are mutable so a layout pass can shift a page's origin after creating it.
        ''' </summary>
        Private m_intOffSet_X As Integer
        Private m_intOffSet_Y As Integer
        Private m_lstNode As New List(Of ClaimNode)

        ''' <summary>
        ''' 樹狀圖進行列印時，以每一頁為單位所對應的節點清單、以及對應的一頁列印範圍
        ''' </summary>
        ''' <param name="intOffSet_X"></param>
        ''' <param name="intOffSet_Y"></param>
        ''' <param name="lstNode"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal intOffSet_X As Integer, _
                       ByVal intOffSet_Y As Integer, _
                       Optional ByVal lstNode As List(Of ClaimNode) = Nothing)
            m_intOffSet_X = intOffSet_X
            m_intOffSet_Y = intOffSet_Y
            ' A list passed in is kept as the same reference, not copied, so later additions by
            ' the caller show up here. Without one, the page starts with its own empty list.
            If Not lstNode Is Nothing Then
                m_lstNode = lstNode
            End If
        End Sub

        ''' <summary>
        ''' 列印範圍原點 X
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property OffSetX() As Integer
            Get
                Return m_intOffSet_X
            End Get
            Set(ByVal value As Integer)
                m_intOffSet_X = value
            End Set
        End Property

        ''' <summary>
        ''' 列印範圍原點 Y
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property OffSetY() As Integer
            Get
                Return m_intOffSet_Y
            End Get
            Set(ByVal value As Integer)
                m_intOffSet_Y = value
            End Set
        End Property

        ''' <summary>
        ''' 列印的節點清單
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property NodeList() As List(Of ClaimNode)
            Get
                ' Callers fill the page by adding to this returned internal list.
                Return m_lstNode
            End Get
        End Property

    End Class
#End Region

#Region "WordGridData"
    ''' <summary>
    ''' 詞語清單用資料
    ''' </summary>
    ''' <remarks></remarks>
    Private Class WordGridData
        ''' <summary>
        ''' Starts as "" so Word never returns Nothing when the default is left in place.
        ''' </summary>
        Private m_strWord As String = ""
        Private m_strWordWithoutOrdinal As String '「第(序數 或 阿拉伯數字)」(結尾可接「的」)所形成構詞刪除之後的詞語
        Private m_intCnt As Integer = 0

        ''' <summary>
        ''' 詞語清單用資料
        ''' </summary>
        ''' <param name="strWord"></param>
        ''' <param name="intCnt"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal strWord As String, ByVal intCnt As Integer, Optional ByVal intType As Integer = 0)
            m_intType = intType
            m_strWord = strWord
            ' Concatenating with "" turns a Nothing word into "" before the regex runs. The
            ' pattern removes a leading 第 followed by digits or a single listed numeral, plus an
            ' optional 的. For example "第二的螺栓" becomes "螺栓" and "第12螺栓" becomes "螺栓", but "第十一螺栓"
            ' only loses "第十" and becomes "一螺栓".
            m_strWordWithoutOrdinal = Regex.Replace("" & m_strWord, "^第(\d+|[一二三四五六七八九十])的?", "")
            m_intCnt = intCnt
        End Sub

        ''' <summary>
        ''' 詞語
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Word() As String
            Get
                Return m_strWord
            End Get
        End Property

        ''' <summary>
        ''' 「第(序數 或 阿拉伯數字)」(結尾可接「的」)所形成構詞刪除之後的詞語
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property WordWithoutOrdinal() As String
            Get
                Return m_strWordWithoutOrdinal
            End Get
        End Property

        ''' <summary>
        ''' 詞語出現次數
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property WordCount() As Integer
            Get
                Return m_intCnt
            End Get
        End Property

        ''' <summary>
        ''' 詞語的種類
        ''' </summary>
        Public ReadOnly Property Type() As Integer
            Get
                Return m_intType
            End Get
        End Property
        ''' <summary>
        ''' Backing field for Type; field order within a class does not affect initialisation.
        ''' </summary>
        Private m_intType As Integer

    End Class
#End Region ' WordGridData

#Region "FluctuationWordSortKey"
    ''' <summary>
    ''' 用IComparable定義排序的程式
    ''' </summary>
    ''' <remarks></remarks>
    Private Class FluctuationWordSortKey
        Implements IComparable
        Private m_strWord As String
        ''' <summary>
        ''' Chooses plain or reversed comparison in CompareTo.
        ''' </summary>
        Private m_typSort As clsPatStory2BL_CW.SORT_TYPE

        ''' <summary>
        ''' 用IComparable定義排序的程式
        ''' </summary>
        ''' <param name="strWord"></param>
        ''' <param name="typSort"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal strWord As String, ByVal typSort As clsPatStory2BL_CW.SORT_TYPE)
            m_strWord = strWord
            m_typSort = typSort
        End Sub

        Private ReadOnly Property Word() As String
            Get
                Return m_strWord
            End Get
        End Property

        ''' <summary>
        ''' obj must be a FluctuationWordSortKey, since CType is applied without a check. Only this
        ''' instance's sort type is consulted, so every key in one sort should share the same mode.
        ''' </summary>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            Dim intRtn As Integer = 0
            Dim other As FluctuationWordSortKey = CType(obj, FluctuationWordSortKey)
            Dim strThisWord As String = m_strWord
            Dim strOtherWord As String = other.Word
            ' In Reverse mode both words pass through clsUtil_CW.GetReverseString before
            ' comparison, so the ordering is decided on the transformed strings.
            If m_typSort = clsPatStory2BL_CW.SORT_TYPE.Reverse Then
                strThisWord = clsUtil_CW.GetReverseString(strThisWord)
                strOtherWord = clsUtil_CW.GetReverseString(strOtherWord)
            End If

            ' VB's string operators follow the project's Option Compare setting. Equal strings
            ' fall through and return 0.
            If strThisWord > strOtherWord Then
                intRtn = 1
            ElseIf strThisWord < strOtherWord Then
                intRtn = -1
            End If
            Return intRtn
        End Function

    End Class
#End Region

#Region "SimilarWordInfo"
    ''' <summary>
    ''' 查找相近詞過程記錄
    ''' </summary>
    ''' <remarks></remarks>
    Private Class SimilarWordInfo
        Private m_strWord As String
        Private m_intCnt As Integer
        ''' <summary>
        ''' One entry per distinct similar word for this reference word; AddSimilarWord enforces the
        ''' uniqueness.
        ''' </summary>
        Private m_lstSmw As New List(Of SimilarWord)

        ''' <summary>
        ''' 查找相近詞過程記錄
        ''' </summary>
        ''' <param name="strWord"></param>
        ''' <param name="intCnt"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal strWord As String, ByVal intCnt As Integer)
            m_strWord = strWord
            m_intCnt = intCnt
        End Sub

        Public ReadOnly Property Word() As String
            Get
                Return m_strWord
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return m_intCnt
            End Get
        End Property

        Public ReadOnly Property SimilarWordList() As List(Of SimilarWord)
            Get
                Return m_lstSmw
            End Get
        End Property

        Public Sub AddSimilarWord(ByVal strSimilarWord As String, _
                                  ByVal intCnt As Integer, _
                                  ByVal lstPos As List(Of Point))
            ' The duplicate check compares SimilarWord.ToString, which is the similar word's text.
            ' The first entry wins, and later calls with the same text drop their count and
            ' positions. Every entry gets this object's word as its reference word.
            If Not m_lstSmw.Exists(Function(x) x.ToString = strSimilarWord) Then
                m_lstSmw.Add(New SimilarWord(m_strWord, strSimilarWord, intCnt, lstPos))
            End If
        End Sub

    End Class
#End Region ' SimilarWordInfo

#Region "SimilarWord"
    ''' <summary>
    ''' 相近詞
    ''' </summary>
    ''' <remarks></remarks>
    Private Class SimilarWord
        Private m_strRefWord As String
        Private m_strSimilarWord As String
        Private m_intCnt As Integer
        ''' <summary>
        ''' Matched character pairs as 1-based (X = index in the reference word, Y = index in the
        ''' similar word), in increasing order. Every flag below is derived from this list.
        ''' </summary>
        Private m_lstPos As List(Of Point)

        ''' <summary>
        ''' 相近詞
        ''' </summary>
        ''' <param name="strRefWord"></param>
        ''' <param name="strSimilarWord"></param>
        ''' <param name="intCnt"></param>
        ''' <param name="lstPos"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal strRefWord As String, _
                       ByVal strSimilarWord As String, _
                       ByVal intCnt As Integer, _
                       ByVal lstPos As List(Of Point))
            m_strRefWord = strRefWord
            m_strSimilarWord = strSimilarWord
            m_intCnt = intCnt
            m_lstPos = lstPos
        End Sub

        Public ReadOnly Property RefWord() As String
            Get
                Return m_strRefWord
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return m_intCnt
            End Get
        End Property

        Public ReadOnly Property PosList() As List(Of Point)
            Get
                Return m_lstPos
            End Get
        End Property

        ''' <summary>
        ''' 第一個相同字的前面還有未相同的字
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property MissingFirst() As Boolean
            Get
                ' With no matched pairs, all four First/Last flags report a mismatch, while both
                ' Middle checks return False.
                If m_lstPos.Count = 0 Then
                    Return True
                Else
                    Dim pt As Point = m_lstPos.Item(0)
                    ' True when the similar word's first character matches a later reference
                    ' character, e.g. reference "XABC" and similar "ABC" give first pair (2,1).
                    Return (pt.Y = 1 AndAlso pt.X > 1)
                End If
            End Get
        End Property

        ''' <summary>
        ''' 最後一個相同字的後面還有未相同的字
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property MissingLast() As Boolean
            Get
                If m_lstPos.Count = 0 Then
                    Return True
                Else
                    Dim pt As Point = m_lstPos.Item(m_lstPos.Count - 1)
                    ' True when the similar word is matched up to its end but the reference still
                    ' has characters left, e.g. reference "ABCX" and similar "ABC" end at (3,3).
                    Return (pt.Y = m_strSimilarWord.Length AndAlso pt.X < m_strRefWord.Length)
                End If
            End Get
        End Property

        ''' <summary>
        ''' 相同字與相同字之間有未相同的字而漏字了
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property MissingMiddle() As Boolean
            Get
                For intIdx As Integer = 1 To m_lstPos.Count - 1
                    Dim pt As Point = m_lstPos.Item(intIdx)
                    Dim ptPre As Point = m_lstPos.Item(intIdx - 1)
                    ' Flags a gap in the reference that is not mirrored by an equal gap in the
                    ' similar word. For reference "ABCD" and similar "ABD", pairs (2,2) then (4,3)
                    ' give an X gap of 2 against a Y gap of 1, so the result is True.
                    If pt.X > ptPre.X + 1 AndAlso pt.X - ptPre.X <> pt.Y - ptPre.Y Then
                        Return True
                    End If
                Next
                Return False
            End Get
        End Property

        ''' <summary>
        ''' 第一個相同字的前面還有未相同的字
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property UnmatchFirst() As Boolean
            Get
                If m_lstPos.Count = 0 Then
                    Return True
                Else
                    Dim pt As Point = m_lstPos.Item(0)
                    ' Looser than MissingFirst: leftover leading characters on either side count.
                    Return (pt.Y > 1 OrElse pt.X > 1)
                End If
            End Get
        End Property

        ''' <summary>
        ''' 最後一個相同字的後面還有未相同的字
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property UnmatchLast() As Boolean
            Get
                If m_lstPos.Count = 0 Then
                    Return True
                Else
                    Dim pt As Point = m_lstPos.Item(m_lstPos.Count - 1)
                    ' Looser than MissingLast: leftover trailing characters on either side count.
                    Return (pt.Y < m_strSimilarWord.Length OrElse pt.X < m_strRefWord.Length)
                End If
            End Get
        End Property

        ''' <summary>
        ''' 相同字與相同字之間有未相同的字
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property UnmatchMiddle() As Boolean
            Get
                For intIdx As Integer = 1 To m_lstPos.Count - 1
                    Dim pt As Point = m_lstPos.Item(intIdx)
                    Dim ptPre As Point = m_lstPos.Item(intIdx - 1)
                    ' Any skipped character between consecutive pairs, on either side, counts as a
                    ' middle mismatch.
                    If pt.X > ptPre.X + 1 OrElse pt.Y > ptPre.Y + 1 Then
                        Return True
                    End If
                Next
                Return False
            End Get
        End Property

        ''' <summary>
        ''' 相近詞與參考詞字數差異值
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property WordLengthDiff() As Integer
            Get
                Return Math.Abs(m_strRefWord.Length - m_strSimilarWord.Length)
            End Get
        End Property

        ''' <summary>
        ''' Returns the similar word itself; SimilarWordInfo relies on this for its duplicate check.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return m_strSimilarWord
        End Function

        ''' <summary>
        ''' 不相同字的字數
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function UnMatchCount() As Integer
            ' Delegates to the shared counter with this object's reference word as str1, so X
            ' belongs to the reference word.
            Return GetUnMatchCount(m_strRefWord, m_strSimilarWord, m_lstPos)
        End Function

        ''' <summary>
        ''' 計算位置清單裡所記錄的不相同字的字數
        ''' </summary>
        ''' <param name="str1"></param>
        ''' <param name="str2"></param>
        ''' <param name="lstPos"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetUnMatchCount(ByVal str1 As String, ByVal str2 As String, ByVal lstPos As List(Of Point)) As Integer
            ' Each gap is counted at the larger of its two sides, so a substituted character plus
            ' an extra one still costs two.
            Dim intRtn As Integer = 0
            ' An empty position list returns 0 here, even though the flags above report mismatches
            ' for the same case.
            If lstPos.Count = 0 Then
                Return 0
            End If

            Dim pt As Point = lstPos.Item(0)
            '第一個位置之前的字
            intRtn += Math.Max(pt.X, pt.Y) - 1

            ' Characters after the last pair. For reference "ABCD" and similar "ABD" the last pair
            ' (4,3) gives max(0, 0) = 0.
            pt = lstPos.Item(lstPos.Count - 1)
            ' 最後一個位置之後的字
            intRtn += Math.Max(str1.Length - pt.X, str2.Length - pt.Y)

            ' Gaps between neighbouring pairs. For the same example, (1,1)->(2,2) adds 0 and
            ' (2,2)->(4,3) adds max(2,1)-1 = 1, so the total is 1.
            For intIdx As Integer = 1 To lstPos.Count - 1
                pt = lstPos.Item(intIdx)
                Dim ptPre As Point = lstPos.Item(intIdx - 1)
                intRtn += Math.Max(pt.X - ptPre.X, pt.Y - ptPre.Y) - 1
            Next
            Return intRtn
        End Function

    End Class
#End Region ' SimilarWord

#Region "LCSMatrix"
    ''' <summary>
    ''' 最長共同子串序列計算的矩陣中間計算結果用資料
    ''' </summary>
    ''' <remarks></remarks>
    Private Class LCSMatrix
        Private m_pos As Point
        ''' <summary>
        ''' The cell's score in the matching matrix; the value passed in is stored as given.
        ''' </summary>
        Private m_intVal As Integer

        ''' <summary>
        ''' 最長共同子串序列計算的矩陣中間計算結果用資料
        ''' </summary>
        ''' <param name="intX"></param>
        ''' <param name="intY"></param>
        ''' <param name="intVal"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal intX As Integer, _
                       ByVal intY As Integer, _
                       ByVal intVal As Integer, _
                       Optional ByVal blnIsMatch As Boolean = False)
            ' IsMatch is set after SetInit. The Point overload below never sets it, so those cells
            ' keep IsMatch False.
            SetInit(New Point(intX, intY), intVal)
            m_blnIsMatch = blnIsMatch
        End Sub

        ''' <summary>
        ''' 該位置的兩個字相同
        ''' </summary>
        Public ReadOnly Property IsMatch() As Boolean
            Get
                Return m_blnIsMatch
            End Get
        End Property
        Private m_blnIsMatch As Boolean

        Public Sub New(ByVal pos As Point, ByVal intVal As Integer)
            SetInit(pos, intVal)
        End Sub

        Public ReadOnly Property Pos() As Point
            Get
                Return m_pos
            End Get
        End Property

        Public ReadOnly Property Value() As Integer
            Get
                Return m_intVal
            End Get
        End Property

        ''' <summary>
        ''' Manhattan distance to another position, e.g. (2,3) against (5,1) gives 3 + 2 = 5.
        ''' </summary>
        Public Function GetDistance(ByVal posRef As Point) As Integer
            Return Math.Abs(m_pos.X - posRef.X) + Math.Abs(m_pos.Y - posRef.Y)
        End Function

        Private Sub SetInit(ByVal pos As Point, ByVal intVal As Integer)
            m_pos = pos
            m_intVal = intVal
        End Sub

    End Class
#End Region ' LCSMatrix

#Region "LCSPos"
    ''' <summary>
    ''' 求最長共同子串序列結果用類別
    ''' </summary>
    ''' <remarks></remarks>
    Private Class LCSPos
        ''' <summary>
        ''' Links each position to the one it was reached from, so a path can be walked back up
        ''' through Parent.
        ''' </summary>
        Private m_pParent As LCSPos = Nothing
        Private m_pos As Point
        Private m_lstChild As New List(Of LCSPos)

        ''' <summary>
        ''' 求最長共同子串序列結果用類別
        ''' </summary>
        ''' <param name="pParent"></param>
        ''' <remarks></remarks>
        Public Sub New(Optional ByVal pParent As LCSPos = Nothing)
            ' With no coordinates given, the position is (0,0).
            SetInit(New Point(0, 0), pParent)
        End Sub

        ''' <summary>
        ''' 求最長共同子串序列結果用類別
        ''' </summary>
        ''' <param name="intX"></param>
        ''' <param name="intY"></param>
        ''' <param name="pParent"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal intX As Integer, ByVal intY As Integer, Optional ByVal pParent As LCSPos = Nothing)
            SetInit(New Point(intX, intY), pParent)
        End Sub

        ''' <summary>
        ''' 求最長共同子串序列結果用類別
        ''' </summary>
        ''' <param name="pos"></param>
        ''' <param name="pParent"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal pos As Point, Optional ByVal pParent As LCSPos = Nothing)
            SetInit(pos, pParent)
        End Sub

        Public ReadOnly Property Pos() As Point
            Get
                Return m_pos
            End Get
        End Property

        ''' <summary>
        ''' 父結點
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Parent() As LCSPos
            Get
                Return m_pParent
            End Get
        End Property

        ''' <summary>
        ''' 子節點
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ChildList() As List(Of LCSPos)
            Get
                Return m_lstChild
            End Get
        End Property

        ''' <summary>
        ''' 初始設定
        ''' </summary>
        ''' <param name="pos"></param>
        ''' <param name="pParent"></param>
        ''' <remarks></remarks>
        Private Sub SetInit(ByVal pos As Point, ByVal pParent As LCSPos)
            ' Registering with the parent here means building a child also adds it to the parent's
            ' ChildList, so callers must not add it again or it will be listed twice.
            m_pos = pos
            m_pParent = pParent
            If Not pParent Is Nothing Then
                pParent.ChildList.Add(Me)
            End If
        End Sub

    End Class
#End Region ' LCSPos

#End Region ' 私用類別

End Class

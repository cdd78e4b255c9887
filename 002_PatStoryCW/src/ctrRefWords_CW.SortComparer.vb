' Orders the rows of a reference-keyword DataGridView through an IComparer, so it can be passed to
' the grid's Sort(IComparer). The constructor fixes the primary sort type and the word, count and
' sign column indexes. Compare reads those cells from both rows and chains private helpers, moving
' to the next key only on a tie. Without a sign column, word order can rank longer words first;
' with one, signs are ordered by a sort key and empty signs go last. A small sign/name/checked
' record class sits alongside.
Option Explicit On

Imports Microsoft.Office.Tools.Word

Partial Public Class ctrRefWords_CW
    Inherits UserControl

#Region "Class"
    ''' <summary>
    ''' クラス名：参照キーワードDataGridViewの並べ替えクラス
    ''' </summary>
    Public Class RefDocWordsDgvSortComparer
        Implements IComparer
        ''' <summary>
        ''' Culture-aware comparer bound to the current culture when the sorter is built.
        ''' </summary>
        Private m_comp As New Comparer(Globalization.CultureInfo.CurrentCulture)

        '並び替えの種類
        Public Enum SORT_TYPE
            ''' <summary>
            ''' Display is not handled in Compare, so under it every pair compares as 0.
            ''' </summary>
            Word    'キーワード（優先）
            Sign    '記号
            Count   '出現数
            Display '表示込み
        End Enum

        ''' <summary>
        ''' Primary key. Which keys follow it depends also on whether a sign column index was given.
        ''' </summary>
        Private m_typSort As SORT_TYPE
        ''' <summary>
        ''' Read only in word mode without a sign column. True ranks longer words first, with ties
        ''' ordered by text.
        ''' </summary>
        Private m_blnSortWordAsLength As Boolean
        ''' <summary>
        ''' Column positions in the row; -1 marks the count or sign column as absent.
        ''' </summary>
        Private m_intColWordIdx As Integer, m_intColCntIdx As Integer, m_intColSignIdx As Integer

        ''' <summary>
        ''' The count and sign indexes default to -1, which makes Compare skip those columns.
        ''' </summary>
        Public Sub New(ByVal typSort As SORT_TYPE, ByVal blnSortWordAsLength As Boolean, ByVal intColWordIdx As Integer, Optional intColCntIdx As Integer = -1, Optional intColSignIdx As Integer = -1)
            m_typSort = typSort
            m_blnSortWordAsLength = blnSortWordAsLength
            m_intColWordIdx = intColWordIdx
            m_intColCntIdx = intColCntIdx
            m_intColSignIdx = intColSignIdx
        End Sub

        Public Function Compare(r1 As Object, r2 As Object) As Integer Implements IComparer.Compare
            Dim rowX As DataGridViewRow = DirectCast(r1, DataGridViewRow)
            Dim rowY As DataGridViewRow = DirectCast(r2, DataGridViewRow)

            ' Concatenating with "" turns a Nothing cell value into an empty string, so the string
            ' helpers never see Nothing.
            Dim strWord1 As String = "" & rowX.Cells(m_intColWordIdx).Value
            Dim strWord2 As String = "" & rowY.Cells(m_intColWordIdx).Value

            Dim intCnt1 As Integer = 0
            Dim intCnt2 As Integer = 0
            ' With no count column both counts stay 0, so every CompareCount call ties and the
            ' next key decides.
            If (m_intColCntIdx >= 0) Then
                intCnt1 = clsUtil_CW.NullToZero(rowX.Cells(m_intColCntIdx).Value)
                intCnt2 = clsUtil_CW.NullToZero(rowY.Cells(m_intColCntIdx).Value)
            End If

            Dim intResult As Integer = 0
            ' No sign column: only Word and Count give a result; any other type leaves it at 0.
            If (m_intColSignIdx < 0) Then
                Select Case (m_typSort)
                    Case SORT_TYPE.Word
                        If (m_blnSortWordAsLength) Then
                            intResult = CompareWordLength(strWord1, strWord2)
                        Else
                            intResult = CompareWord(strWord1, strWord2)
                        End If
                        ' Equal words fall back to count ascending, e.g. "ab" with counts 5 and 2
                        ' puts the count-2 row first.
                        If (intResult = 0) Then
                            intResult = CompareCount(intCnt1, intCnt2)
                        End If
                    ' Counts ascend; equal counts put the longer word first, e.g. "abc" before
                    ' "ab".
                    Case SORT_TYPE.Count
                        intResult = CompareCount(intCnt1, intCnt2)
                        If (intResult = 0) Then
                            intResult = CompareWordLength(strWord1, strWord2)
                        End If
                End Select
            Else
                Dim strMark1 As String = "" & rowX.Cells(m_intColSignIdx).Value
                Dim strMark2 As String = "" & rowY.Cells(m_intColSignIdx).Value

                ' Each mode compares its primary key first, then uses the other two keys in a
                ' fixed order to break ties.
                Select Case (m_typSort)
                    Case SORT_TYPE.Sign
                        intResult = CompareSign(strMark1, strMark2)
                        If (intResult = 0) Then
                            intResult = CompareWord(strWord1, strWord2)
                            If (intResult = 0) Then
                                intResult = CompareCount(intCnt1, intCnt2)
                            End If
                        End If
                    Case SORT_TYPE.Word
                        intResult = CompareWord(strWord1, strWord2)
                        If (intResult = 0) Then
                            intResult = CompareSign(strMark1, strMark2)
                            If (intResult = 0) Then
                                intResult = CompareCount(intCnt1, intCnt2)
                            End If
                        End If
                    Case SORT_TYPE.Count
                        intResult = CompareCount(intCnt1, intCnt2)
                        If (intResult = 0) Then
                            intResult = CompareSign(strMark1, strMark2)
                            If (intResult = 0) Then
                                intResult = CompareWord(strWord1, strWord2)
                            End If
                        End If
                End Select
            End If

            Return (intResult)
        End Function

        ''' <summary>
        ''' 2つの「記号」を、キーを使って比較する
        ''' </summary>
        Private Function CompareSign(ByVal strSign1 As String, ByVal strSign2 As String) As Integer
            ' Empty signs sort after non-empty ones: "" against "A" returns 1, moving the empty
            ' row down.
            If (strSign1 = strSign2) Then
                '完全に一致している場合
                Return (0)
            ElseIf (strSign1 = "") Then
                'x が "" の場合、"" でないyを優先するため y<-xとする(yをxの値が来る位置へ)
                Return (1)
            ElseIf (strSign2 = "") Then
                'y が "" の場合、"" でないxを優先するため x<-yとする(xをyの値が来る位置へ)
                Return (-1)
            End If

            ' Two non-empty, different signs are ordered by the sort key built from each sign's
            ' text.
            Dim sortkey1 As clsPatStory_Common_CW_BL.SignNumSortKey = New clsPatStory_Common_CW_BL.SignNumSortKey(strSign1)
            Dim sortkey2 As clsPatStory_Common_CW_BL.SignNumSortKey = New clsPatStory_Common_CW_BL.SignNumSortKey(strSign2)

            Return (sortkey1.CompareTo(sortkey2))
        End Function

        ''' <summary>
        ''' 出現数を比較する
        ''' </summary>
        Private Function CompareCount(ByVal intCnt1 As Integer, ByVal intCnt2 As Integer) As Integer
            If (intCnt1 = intCnt2) Then
                '完全に一致している場合
                Return (0)
            End If

            Dim intResult As Integer = 0
            ' Ascending count: 3 against 5 returns -1, so the row with 3 comes first.
            If (intCnt1 > intCnt2) Then
                intResult = 1
            ElseIf (intCnt1 < intCnt2) Then
                intResult = -1
            End If

            Return (intResult)
        End Function

        ''' <summary>
        ''' 2つの「キーワード」を、長さで比較する
        ''' </summary>
        Private Function CompareWordLength(ByVal strWord1 As String, ByVal strWord2 As String) As Integer
            Dim len1 As Integer = strWord1.Length
            Dim len2 As Integer = strWord2.Length
            ' Longer words come first: "abc" against "ab" returns -1.
            If (len1 > len2) Then
                '長い方を優先するため x<-yとする(xをyの値が来る位置へ)
                Return (-1)
            ElseIf (len1 < len2) Then
                Return (1)
            End If

            ' Equal lengths fall through to text order, so words of the same length still get a
            ' stable rank.
            Return (CompareWord(strWord1, strWord2))
        End Function

        ''' <summary>
        ''' 2つの「キーワード」を比較する
        ''' </summary>
        Private Function CompareWord(ByVal strWord1 As String, ByVal strWord2 As String) As Integer
            ' Uses VB's string relational operators, so the order follows the project's Option
            ' Compare setting.
            If (strWord1 > strWord2) Then
                Return (1)
            ElseIf (strWord1 < strWord2) Then
                Return (-1)
            End If

            'キーの値を使うため，比較の必要なし
            Return (0)
        End Function
    End Class

    ''' <summary>
    ''' 記号と名称の組
    ''' </summary>
    Public Class SignPair
        ''' <summary>
        ''' Sign text, its name and a checked flag held together as one record.
        ''' </summary>
        Public Property m_strSign As String = ""
        Public Property m_strName As String = ""
        Public Property m_blnChk As Boolean = False

        ''' <summary>
        ''' Chk is optional and defaults to unchecked.
        ''' </summary>
        Public Sub New(ByVal Sign As String, ByVal Name As String, Optional ByVal Chk As Boolean = False)
            m_strSign = Sign
            m_strName = Name
            m_blnChk = Chk
        End Sub
    End Class
#End Region
End Class

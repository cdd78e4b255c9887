Option Strict Off
Option Explicit On

Partial Public Class WBEditor_CW

    ''' <summary>
    ''' ハイライト解除の対象となる font 要素の条件
    ''' </summary>
    Private Class HilightSpanFilterArg
        ''' <summary>現在位置のハイライト（シアン）を残すか</summary>
        Public KeepCurrentHilight As Boolean = False

        ''' <summary>
        ''' 背景色の付いた（ハイライトの）font 要素か
        ''' </summary>
        Public Function FilterForHilight(ByVal elm As HtmlElement) As Boolean
            ' Concatenating with "" turns a missing style into an empty string, and lowercasing
            ' makes the checks below case-insensitive, so an element without a background colour
            ' in its style never counts as a highlight.
            Dim strStyle As String = LCase("" & elm.Style)
            If Not strStyle.Contains("background-color") Then
                Return False
            End If
            ' The cyan code is lowercased to match the lowercased style, so a cyan highlight is
            ' left in place only while KeepCurrentHilight is set.
            If KeepCurrentHilight AndAlso strStyle.Contains(LCase(clsUtil_CW.GetHtmlColorCode(Color.Cyan))) Then
                Return False
            End If
            Return True
        End Function
    End Class

    ''' <summary>
    ''' 属性付き置換で使うテキスト範囲（IHTMLTxtRange）の比較
    ''' </summary>
    Private Class ReplaceWithAttrLocals
        ''' <summary>比較元のテキスト範囲</summary>
        Public objTR As Object

        ''' <summary>範囲が重なるか（除外語の中の受容語）</summary>
        Public Function IsSame(ByVal objTR2 As Object) As Boolean
            ' Both ranges must overlap by at least one character. With objTR at [2,5) and objTR2
            ' at [5,8), the end of objTR is not past the start of objTR2, so the result is False.
            Return objTR.compareEndPoints("StartToEnd", objTR2) < 0 AndAlso objTR.compareEndPoints("EndToStart", objTR2) > 0
        End Function

        ''' <summary>受容語の出現位置の中にあるか</summary>
        Public Function IsSameAt(ByVal objTR2 As Object) As Boolean
            ' True when objTR lies wholly within objTR2, including when the two are equal.
            Return CBool(objTR2.inRange(objTR))
        End Function

        ''' <summary>属性付きの範囲の中にあるか</summary>
        Public Function IsInside(ByVal objTR2 As Object) As Boolean
            ' This is the same containment test as IsSameAt.
            Return CBool(objTR2.inRange(objTR))
        End Function
    End Class

    ''' <summary>
    ''' 属性付きの範囲との重なりを調べるテキスト範囲（IHTMLTxtRange）の比較
    ''' </summary>
    Private Class IntersectAttrLocals
        ''' <summary>比較元のテキスト範囲</summary>
        Public objTR As Object

        ''' <summary>範囲が重なるか（除外語の中の受容語）</summary>
        Public Function IsSame(ByVal objTR2 As Object) As Boolean
            ' This is the same overlap test as ReplaceWithAttrLocals.IsSame, so ranges that only
            ' touch do not count.
            Return objTR.compareEndPoints("StartToEnd", objTR2) < 0 AndAlso objTR.compareEndPoints("EndToStart", objTR2) > 0
        End Function

        ''' <summary>受容語の出現位置の中にあるか</summary>
        Public Function HasSameAt(ByVal objTR2 As Object) As Boolean
            ' True when objTR lies within objTR2.
            Return CBool(objTR2.inRange(objTR))
        End Function

        ''' <summary>属性付きの範囲の中にあるか</summary>
        Public Function IsInside(ByVal objTR2 As Object) As Boolean
            ' This has the same containment test as HasSameAt.
            Return CBool(objTR2.inRange(objTR))
        End Function
    End Class

End Class

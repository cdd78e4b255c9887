Imports System.Runtime.CompilerServices
Imports Word = Microsoft.Office.Interop.Word

''' <summary>
''' Word ウィンドウのハンドル・アクティブ化・Range 位置判定
''' </summary>
Public Module WordHanleUtility

    ''' <summary>
    ''' Word ウィンドウのハンドル（ダイアログ・メッセージのオーナー用）
    ''' </summary>
    Public Function GetHandleByWordWindow(win As Word.Window) As IntPtr
        Return New IntPtr(win.Hwnd)
    End Function

    ''' <summary>
    ''' 作業ウィンドウ・ダイアログの操作後、文書ウィンドウに入力を戻す
    ''' </summary>
    Public Sub ActiveWordWindow(win As Word.Window)
        win.Activate()
        win.SetFocus()
    End Sub

    ''' <summary>
    ''' 位置が Range のある段落（先頭の段落の先頭～最後の段落の末尾、両端を含む）の中か
    ''' （請求項の見出し「1.」の範囲なら、同じ行の条文のどこにカーソルがあっても含む）
    ''' </summary>
    <Extension()>
    Public Function ContainsRangePos(rng As Word.Range, intPos As Integer) As Boolean
        Return rng.Paragraphs.First.Range.Start <= intPos AndAlso intPos <= rng.Paragraphs.Last.Range.End
    End Function

End Module

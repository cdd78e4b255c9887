Imports Microsoft.Win32
Imports System.Net.Http
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports Newtonsoft.Json
Imports System.Web
Imports System.Security.Permissions

Partial Public Class WBEditor_CW
    Inherits UserControl

    Friend WithEvents wbMain As AttrBrowser_CW

    Public Event EditorOperated As EditorOperatedEventHandler
    ''' <summary>
    ''' 获取当前选中区域的文本
    ''' </summary>
    ''' <remarks>仅支持没有增删全屏，扩展正文的情况，支持前提是网页正文已进行readonly处理</remarks>
    Public Function GetSelectedText() As String
        Dim selection As Object
        Dim curRange As Object
        selection = wbMain.Document.DomDocument
        ' "none" and "control" selections have no text range to read, so an empty string is
        ' returned.
        Select Case LCase(selection.selection.type)
            Case "none", "control"
                Return ""
            Case Else
                curRange = selection.selection.createRange
                Return curRange.text
        End Select
    End Function
    ''' <summary>
    ''' 获取当前选中区域的HTML
    ''' </summary>
    ''' <remarks>仅支持没有增删全屏，扩展正文的情况，支持前提是网页正文已进行readonly处理</remarks>
    Public Function GetSelectedHtml() As String
        Dim selection As Object
        Dim curRange As Object
        selection = wbMain.Document.DomDocument
        Select Case LCase(selection.selection.type)
            Case "none", "control"
                Return ""
            Case Else
                curRange = selection.selection.createRange
                Return curRange.htmlText
        End Select
    End Function

    Public Sub Undo()

    End Sub

    Public Sub Redo()

    End Sub

    Public Sub ReplaceWord(ByVal strFind As String, ByVal strRepl As String)
        Dim oDoc As Object
        Dim oBody As Object
        Dim rngDoc As Object

        oDoc = wbMain.Document.DomDocument
        oBody = oDoc.body
        rngDoc = oBody.createTextRange
        Dim bRemoveAttr As Boolean
        bRemoveAttr = RemoveContentEditableAttr()
        Try
            Dim rngFound As Object

            While FindText(rngDoc, strFind, True, False)
                rngFound = rngDoc.duplicate
                ' Collapsing to the end of the match makes the next search start after it, so the
                ' same match is not found again. The copy taken just before keeps the matched span
                ' for pasting.
                rngDoc.collapse(False)
                rngFound.pasteHtml(strRepl)
            End While
            ' Raised once after the loop, even when no occurrence was found.
            RaiseEvent EditorOperated(Me, New EventArgs)
        Finally
            ' Runs even if a paste throws, and receives the flag returned by
            ' RemoveContentEditableAttr.
            SetAttrSpanMouseEvent(bRemoveAttr)
        End Try

    End Sub

End Class

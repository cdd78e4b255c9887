Imports Microsoft.Win32
Imports System.Net.Http
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports Newtonsoft.Json
Imports System.Web
Imports System.Security.Permissions

Partial Public Class WBEditor_CW
    Inherits UserControl

    ''' <summary>
    ''' The hosted browser whose DomDocument every method here reads or edits; its events are wired
    ''' in the constructor rather than through Handles clauses.
    ''' </summary>
    Friend WithEvents wbMain As AttrBrowser_CW

    ''' <summary>
    ''' Raised after operations that can change the body: ReplaceWord, CutText, PasteText and an
    ''' unforced DeleteText. CopyText and SelectAllText never raise it.
    ''' </summary>
    Public Event EditorOperated As EditorOperatedEventHandler
    ''' <summary>
    ''' 获取当前选中区域的文本
    ''' </summary>
    ''' <remarks>仅支持没有增删全屏，扩展正文的情况，支持前提是网页正文已进行readonly处理</remarks>
    Public Function GetSelectedText() As String
        ' The DOM document is held as Object so that selection.type, createRange and text resolve
        ' late-bound at run time, and LCase makes the type match case-insensitive.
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
        ' Same path as GetSelectedText, but returns htmlText, so the markup inside the selected
        ' range is kept.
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

        ' rngDoc starts as a text range over the whole body, and each FindText call in the loop
        ' searches it for strFind.
        oDoc = wbMain.Document.DomDocument
        oBody = oDoc.body
        rngDoc = oBody.createTextRange
        Dim bRemoveAttr As Boolean
        ' The flag returned here is kept so the Finally block can hand it on whether the loop ends
        ' normally or a paste throws.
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


    ''' <summary>
    ''' Defaults to True, so a new editor reports that it loads its body when shown unless a caller
    ''' sets NeedLoadBody to False.
    ''' </summary>
    Private m_blnNeedLoadBody As Boolean = True

    ''' <summary>
    ''' The handlers are added after InitializeComponent because wbMain, timLoad and timAltKeyDown
    ''' must already exist. Design mode starts as "On", so the editor is editable by default.
    ''' </summary>
    Public Sub New()
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()
        m_strDesignMode = "On"
        AddHandler Me.Load, AddressOf WBEditor_Load
        AddHandler Me.EnabledChanged, AddressOf WBEditor_EnabledChanged
        AddHandler Me.ContextMenuStripChanged, AddressOf WBEditor_ContextMenuStripChanged
        AddHandler wbMain.DocumentCompleted, AddressOf wbMain_DocumentCompleted
        AddHandler wbMain.GotFocus, AddressOf wbMain_GotFocus
        AddHandler wbMain.Navigating, AddressOf wbMain_Navigating
        AddHandler wbMain.PreviewKeyDown, AddressOf wbMain_PreviewKeyDown
        AddHandler timLoad.Tick, AddressOf timLoad_Tick
        AddHandler timAltKeyDown.Tick, AddressOf timAltKeyDown_Tick
    End Sub

    ''' <summary>編集用のブラウザ</summary>
    Public ReadOnly Property EditorBrowser As AttrBrowser_CW
        Get
            Return wbMain
        End Get
    End Property

    ''' <summary>読取専用（デザインモードにしない）</summary>
    Public Property [ReadOnly] As Boolean
        Get
            ' Only the exact value "Off" reads as read-only; any other string in m_strDesignMode
            ' reads as editable.
            Return m_strDesignMode = "Off"
        End Get
        Set(value As Boolean)
            m_strDesignMode = If(value, "Off", "On")
        End Set
    End Property

    ''' <summary>作業用エディタ（属性付き項目の編集制限をしない）</summary>
    Public Property IsWorkEditor As Boolean
        Get
            Return m_blnIsWorkEditor
        End Get
        Set(value As Boolean)
            m_blnIsWorkEditor = value
        End Set
    End Property

    ''' <summary>表示時に本文を読み込む</summary>
    Public Property NeedLoadBody As Boolean
        Get
            Return m_blnNeedLoadBody
        End Get
        Set(value As Boolean)
            m_blnNeedLoadBody = value
        End Set
    End Property

    ''' <summary>「所述」「上述」の強調表示を許可</summary>
    Public Property AllowHilightAboveKeyWord As Boolean
        Get
            Return m_blnAllowHilightAboveWord
        End Get
        Set(value As Boolean)
            m_blnAllowHilightAboveWord = value
        End Set
    End Property

    ''' <summary>「所述」「上述」の強調表示（解除時は次の表示で色を戻す）</summary>
    Public Property HilightAboveKeyWord As Boolean
        Get
            Return m_blnHilightAboveWord
        End Get
        Set(value As Boolean)
            ' The clear flag is set only on a True-to-False change; setting False when it is
            ' already False leaves the flag untouched. When m_blnReady is False, the new value is
            ' only stored.
            If m_blnHilightAboveWord AndAlso Not value Then m_blnClearHilightAboveWord = True
            m_blnHilightAboveWord = value
            If m_blnReady Then SetHilightAboveKeyWord(value)
        End Set
    End Property

    ''' <summary>
    ''' 本文を読み込む（読込完了まで timLoad で再試行）
    ''' </summary>
    ''' <param name="strBody">本文の HTML</param>
    ''' <param name="blnRaiseEvent">読込後に BodyLoaded / EditorOperated を発生させる</param>
    ''' <param name="strBookMark">読込後のカーソル位置（ブックマーク）。空の場合は先頭</param>
    Public Sub LoadBody(strBody As String, blnRaiseEvent As Boolean, strBookMark As String)
        ' Nothing is loaded here. The arguments go into fields and timLoad is restarted, so calls
        ' that arrive before a tick overwrite the fields and only the last call's body, event flag
        ' and bookmark remain. Clearing m_blnReady keeps HilightAboveKeyWord from touching the old
        ' document in the meantime.
        m_blnReady = False
        m_strHtmlBuf = strBody
        m_blnRaiseEditorOperatedEvent = blnRaiseEvent
        m_strBookMark = strBookMark
        timLoad.Stop()
        timLoad.Start()
    End Sub

    ''' <summary>
    ''' 本文の HTML
    ''' </summary>
    ''' <param name="blnWithAttribute">False の場合は属性付き項目の span を外す</param>
    Public Function Body(blnWithAttribute As Boolean) As String
        ' Read live from the document on each call. For example, Body(True) returns the InnerHtml
        ' unchanged, while Body(False) returns the result of passing it through
        ' RemoveAttributeInBody.
        Dim strBody As String = wbMain.Document.Body.InnerHtml
        If blnWithAttribute Then Return strBody
        Return RemoveAttributeInBody(strBody)
    End Function

    Public Sub CutText()
        ' When the selection is not editable, the cut is skipped and no event is raised.
        If IsEditableSelectedRange() Then
            wbMain.Document.ExecCommand("Cut", False, Nothing)
            RaiseEvent EditorOperated(Me, New EventArgs)
        End If
    End Sub

    Public Sub CopyText()
        ' Copying does not change the body, so it needs no editability check and raises no event.
        wbMain.Document.ExecCommand("Copy", False, Nothing)
    End Sub

    Public Sub PasteText()
        If IsEditableSelectedRange() Then
            wbMain.Document.ExecCommand("Paste", False, Nothing)
            RaiseEvent EditorOperated(Me, New EventArgs)
        End If
    End Sub

    ''' <summary>
    ''' 選択範囲の削除
    ''' </summary>
    ''' <param name="blnForce">True: 属性付き項目も削除する（本文の入替え）</param>
    Public Sub DeleteText(blnForce As Boolean)
        ' blnForce skips the editability check and also suppresses the event, because a forced
        ' delete is part of replacing the body rather than a user edit.
        If blnForce OrElse IsEditableSelectedRange() Then
            wbMain.Document.ExecCommand("Delete", False, Nothing)
            If Not blnForce Then RaiseEvent EditorOperated(Me, New EventArgs)
        End If
    End Sub

    Public Sub SelectAllText()
        ' Only the selection changes, so no EditorOperated event follows.
        wbMain.Document.ExecCommand("SelectAll", False, Nothing)
    End Sub

    Public Sub FocusEditor()
        wbMain.Focus()
    End Sub

    ''' <summary>属性付き項目の span か</summary>
    Private Function IsAttrSpan(elm As HtmlElement) As Boolean
        ' Concatenating with "" ensures a string comparison even when no class attribute is set.
        ' "className" is the name the IE DOM uses for the class attribute.
        Return "" & elm.GetAttribute("className") = ATTRIBUTED_CLASS_NAME
    End Function

End Class

' Hosts two browser controls as an HTML editor: it loads a template page in design mode, fills the
' main browser's body from a buffered HTML string and wires element events. On load a timer calls
' SetBody, retrying until the document is ready. SetBody then sets the ready flag, restores the
' caret, hooks body and span handlers and can raise BodyLoaded and EditorOperated. Key handling
' maps Ctrl shortcuts to editing commands and turns other keys into EditorKeyDown events. A shared
' flag stops EditorOperated during IME composition.
Imports System.Collections.Specialized

Partial Public Class WBEditor_CW
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Code 229 is the key code that browser key events report while an IME is composing text.
    ''' </summary>
    Private Const IME_CONV_KEY_VALUE As Int32 = 229
    Private Const ENTER_KEY_VALUE As Int32 = 13

    ''' <summary>
    ''' Assigned to the DOM document's designMode by InitBrowser and, on newer browser versions,
    ''' again after each load.
    ''' </summary>
    Private m_strDesignMode As String
    ''' <summary>
    ''' HTML that SetBody pastes into the main body after clearing it.
    ''' </summary>
    Private m_strHtmlBuf As String

    Private m_blnReady As Boolean
    Private m_blnRaiseEditorOperatedEvent As Boolean
    Private m_blnIMEConverting As Boolean
    ''' <summary>
    ''' Caret bookmark that SetBody restores after pasting; an empty value puts the caret at the
    ''' start of the body instead.
    ''' </summary>
    Private m_strBookMark As String
    ''' <summary>
    ''' Last key pressed with Alt, used with timAltKeyDown to drop repeats that arrive within 500
    ''' ms.
    ''' </summary>
    Private m_keyWithAlt As Keys
    Private m_blnAllowHilightAboveWord As Boolean
    Private m_blnHilightAboveWord As Boolean
    ''' <summary>
    ''' Lets SetHilightAboveKeyWord run a clearing pass even when highlighting is off; that method
    ''' resets it after every full pass.
    ''' </summary>
    Private m_blnClearHilightAboveWord As Boolean

    Public Event BodyLoaded As BodyLoadedEventHandler
    Public Event ElementMouseRightButtonDown As ElementMouseRightButtonDownEventHandler
    Public Event EditorKeyDown As EditorKeyDownEventHandler
    Public Event AttributeItemDoubleClick As AttributeItemDoubleClickEventHandler

    Friend WithEvents timLoad As System.Windows.Forms.Timer
    Friend WithEvents timAltKeyDown As System.Windows.Forms.Timer

    ''' <summary>
    ''' Both browsers get the template first, so SetBody has a document to fill when the timer
    ''' fires. If the parent form is still hidden, focus is deferred to its Shown event.
    ''' </summary>
    Private Sub WBEditor_Load(sender As Object, e As EventArgs)

        Try
            InitBrowser(wbMain)
            InitBrowser(wbWork)
            If m_blnNeedLoadBody Then timLoad.Start()
            Dim objForm As Form = ParentForm
            If objForm IsNot Nothing Then
                If Not objForm.Visible Then
                    AddHandler objForm.Shown, AddressOf frmOwner_Shown
                End If
            End If

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(ParentForm, "WBEditor.WBEditor_Load", ex)

        End Try

    End Sub

    Private Sub frmOwner_Shown(sender As Object, e As EventArgs)

        Try
            Focus()
            Dim objForm As Form = CType(sender, Form)
            ' The handler unhooks itself, so focus is taken only on the first showing.
            RemoveHandler objForm.Shown, AddressOf frmOwner_Shown
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(ParentForm, "WBEditor.frmOwner_Shown", ex)
        End Try

    End Sub

    Private Sub wbMain_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs)

        Try
            Dim objDocument As Object

            ' On browser version 9 or later the loaded text is written back and designMode set
            ' again, so the document stays editable.
            If wbMain.Version.Major >= 9 Then
                wbMain.Document.Write(wbMain.DocumentText)
                objDocument = wbMain.Document.DomDocument
                objDocument.designMode = m_strDesignMode
            End If

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(ParentForm, "WBEditor.wbMain_DocumentCompleted", ex)

        End Try

    End Sub

    Private Sub wbMain_GotFocus(sender As Object, e As EventArgs)

        Try
            If m_blnReady Then
                ' Focus moves on to the body only after SetBody has set the ready flag; before
                ' that the document may not exist, and errors here are ignored.
                wbMain.Document.Body.Focus()
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub wbMain_Navigating(sender As Object, e As WebBrowserNavigatingEventArgs)

        Try
            ' A file URL usually comes from a file dropped onto the browser. Navigation is
            ' cancelled so the page is never replaced, and the path is passed on as a DragDrop on
            ' this control.
            If e.Url.IsFile Then
                e.Cancel = True
                ' Forcing control to handle it.
                If AllowDrop Then
                    Dim objData As DataObject = New DataObject
                    Dim objList As StringCollection = New StringCollection
                    objList.Add(e.Url.LocalPath)
                    objData.SetFileDropList(objList)
                    ' A one-item file list with zero key state and zero coordinates, offering and
                    ' allowing Copy.
                    Dim e_DragDrop As DragEventArgs = New DragEventArgs(objData, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)
                    OnDragDrop(e_DragDrop)
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub wbMain_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs)

        Try
            ' Masking with Keys.KeyCode strips modifier bits, so Ctrl+C yields plain C.
            Dim key As Keys = e.KeyCode And Keys.KeyCode
            ' Shift is masked out, so Ctrl+Shift+V takes the Ctrl branch. Ctrl and Alt together
            ' match no branch and the key is ignored.
            Dim mod_key As Keys = Control.ModifierKeys And (Keys.Control Or Keys.Alt)

            If mod_key = Keys.Control Then
                Select Case key
                    Case Keys.X
                        CutText()

                    Case Keys.C
                        CopyText()

                    Case Keys.V
                        PasteText()

                    Case Keys.A
                        SelectAllText()

                    ' Ctrl+F is swallowed: no command runs and no event is raised.
                    Case Keys.F

                    Case Else
                        RaiseEvent EditorKeyDown(Me, New EditorKeyDownEventArgs(key, Keys.Control))

                End Select
            ElseIf mod_key = Keys.Alt Then
                ' The same key with Alt inside 500 ms of the last one is dropped as a repeat. A
                ' different key restarts the window.
                If timAltKeyDown.Enabled Then
                    If e.KeyCode = m_keyWithAlt Then
                        Exit Sub
                    End If
                End If

                timAltKeyDown.Stop()
                m_keyWithAlt = e.KeyCode

                timAltKeyDown.Interval = 500
                timAltKeyDown.Start()

                RaiseEvent EditorKeyDown(Me, New EditorKeyDownEventArgs(key, Keys.Alt))

            ElseIf mod_key = Keys.None Then
                Select Case e.KeyCode
                    Case Keys.Delete
                        ' Delete with no modifier is handled here and not reported through
                        ' EditorKeyDown.
                        DeleteText(False)

                    Case Else
                        RaiseEvent EditorKeyDown(Me, New EditorKeyDownEventArgs(key, Keys.None))

                End Select

            End If

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(ParentForm, "WBEditor.wbMain_PreviewKeyDown", ex)

        End Try

    End Sub

    Private Sub timLoad_Tick(sender As Object, e As EventArgs)

        Try
            timLoad.Stop()

            Try
                ' SetBody throws while the document is not ready. Each failure restarts the timer
                ' at 200 ms, so loading retries until it succeeds.
                SetBody()

            Catch ex As Exception
                timLoad.Interval = 200
                timLoad.Start()

            End Try

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(ParentForm, "WBEditor.timLoad_Tick", ex)

        End Try

    End Sub

    Private Sub timAltKeyDown_Tick(sender As Object, e As EventArgs)

        Try
            timAltKeyDown.Stop()
            ' Clearing the key ends the repeat-suppression window started in
            ' wbMain_PreviewKeyDown.
            m_keyWithAlt = Keys.None

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(ParentForm, "WBEditor.timAltKeyDown_Tick", ex)

        End Try

    End Sub

    Private Sub span_MouseDown(sender As Object, e As HtmlElementEventArgs)

        Try
            If e.MouseButtonsPressed = System.Windows.Forms.MouseButtons.Right Then
                ' The sender passed on is the span element itself, so handlers can read its
                ' attributes.
                RaiseEvent ElementMouseRightButtonDown(sender, New EventArgs)
            End If

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(ParentForm, "WBEditor.span_MouseDown", ex)

        End Try
    End Sub

    Private Sub span_DoubleClick(sender As Object, e As HtmlElementEventArgs)

        Try
            RaiseEvent AttributeItemDoubleClick(sender, New EventArgs)

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(ParentForm, "WBEditor.span_DoubleClick", ex)

        End Try
    End Sub

    Private Sub body_KeyDown(sender As Object, e As HtmlElementEventArgs)

        Try
            ' Any key other than 229 clears the composing flag. Editor changes are reported only
            ' for keys outside composition.
            m_blnIMEConverting = (e.KeyPressedCode = IME_CONV_KEY_VALUE)
            If Not m_blnIMEConverting Then
                RaiseEvent EditorOperated(Me, New EventArgs)
            End If

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(ParentForm, "WBEditor.body_KeyDown", ex)

        End Try

    End Sub

    Private Sub body_KeyUp(sender As Object, e As HtmlElementEventArgs)

        Try
            ' Enter released during composition commits the IME text, so composition ends and the
            ' change is reported.
            If m_blnIMEConverting AndAlso _
                  e.KeyPressedCode = ENTER_KEY_VALUE Then
                m_blnIMEConverting = False
                RaiseEvent EditorOperated(Me, New EventArgs)
            End If

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(ParentForm, "WBEditor.body_KeyUp", ex)

        End Try

    End Sub

    Private Sub body_MouseUp(sender As Object, e As HtmlElementEventArgs)

        Try
            If Not m_blnIMEConverting Then
                RaiseEvent EditorOperated(Me, New EventArgs)
            End If

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(ParentForm, "WBEditor.body_MouseUp", ex)

        End Try

    End Sub

    ''' <summary>
    ''' designMode is set on the document from the first template load, then the template is
    ''' assigned again.
    ''' </summary>
    Private Sub InitBrowser(ByVal wb As WebBrowser)
        Dim objDocument As Object

        ' 先加载一个空白页，要不 wb.Document为空（nothing）
        wb.DocumentText = My.Resources.edtmp
        objDocument = wb.Document.DomDocument
        objDocument.designMode = m_strDesignMode
        wb.DocumentText = My.Resources.edtmp

    End Sub

    Private Sub SetBody()

        ' Step counter: if an exception escapes, the Finally block logs the last step reached. It
        ' is zeroed only on success, so a normal run logs nothing.
        Dim nStpNum As Int32 = 1

        Try
            Dim body As Object
            Dim refRange As Object

            body = wbMain.Document.DomDocument
            nStpNum = 2
            body = body.body
            nStpNum = 3
            refRange = body.createTextRange()

            nStpNum = 4
            ' The whole body is selected so DeleteText clears it before the buffer is pasted.
            refRange.select()

            nStpNum = 5
            DeleteText(True)
            nStpNum = 6
            refRange.pasteHTML(m_strHtmlBuf)
            nStpNum = 7
            ' A fresh range over the new body; collapsing it to the start puts the caret at the
            ' top when there is no bookmark.
            refRange = body.createTextRange()
            If m_strBookMark = "" Then
                nStpNum = 8
                refRange.collapse(True)
                nStpNum = 9
                refRange.select()

            Else
                nStpNum = 10
                refRange.moveToBookmark(m_strBookMark)
                nStpNum = 11
                refRange.select()
                nStpNum = 12
                Try
                    ' Scroll failures are ignored so a restored bookmark never stops the load.
                    refRange.scrollIntoView(True)
                Catch ex As Exception
                    ' nothing to do
                End Try
                nStpNum = ENTER_KEY_VALUE

            End If

            ' From here wbMain_GotFocus forwards focus to the body.
            m_blnReady = True
            FocusEditor()
            nStpNum = 14

            Dim objBody As HtmlElement = wbMain.Document.Body

            nStpNum = 15
            ' Each handler is removed before it is added, so repeated loads never attach it twice.
            RemoveHandler objBody.KeyDown, AddressOf body_KeyDown
            nStpNum = 16
            AddHandler objBody.KeyDown, AddressOf body_KeyDown
            nStpNum = 17
            RemoveHandler objBody.KeyUp, AddressOf body_KeyUp
            nStpNum = 18
            AddHandler objBody.KeyUp, AddressOf body_KeyUp
            nStpNum = 19
            RemoveHandler objBody.MouseUp, AddressOf body_MouseUp
            nStpNum = 20
            AddHandler objBody.MouseUp, AddressOf body_MouseUp

            ' The work editor gets its contenteditable attributes removed. The main editor gets
            ' span handlers without releasing the selection.
            If m_blnIsWorkEditor Then
                nStpNum = 21
                RemoveContentEditableAttr()
            Else
                nStpNum = 22
                SetAttrSpanMouseEvent(False)
            End If

            If m_blnRaiseEditorOperatedEvent Then
                nStpNum = 23
                RaiseEvent BodyLoaded(Me, New EventArgs)
                nStpNum = 24
                RaiseEvent EditorOperated(Me, New EventArgs)
            End If

            nStpNum = 0

        Finally
            If nStpNum > 0 Then
                clsLog_CW.WriteLog("WBEditor.SetBody", clsLog_CW.ERR_LEVEL.ERR, nStpNum.ToString)
            End If

        End Try

    End Sub

    Private Sub SetHilightAboveKeyWord(ByVal blnSet As Boolean)

        If Not m_blnAllowHilightAboveWord Then Exit Sub
        ' Runs only when highlighting is allowed and is either on or has a pending clear request.
        If Not m_blnHilightAboveWord AndAlso Not m_blnClearHilightAboveWord Then Exit Sub

        Dim objDocument As Object = wbMain.Document.DomDocument
        Dim objBody As Object = objDocument.body

        Dim clrHilightColor As Color = Color.Pink
        Dim strHexColor As String = clsUtil_CW.GetHtmlColorCode(clrHilightColor)
        Dim strHexColor_F As String = clsUtil_CW.GetHtmlColorCode(clsPatStory_Common_CW_BL.GetForeColorByBackColor(clrHilightColor))

        Dim oranges() As String = {"所述", "上述"}
        Dim orange As String
        Dim objRange As Object

        For Each orange In oranges
            objRange = objBody.createTextRange
            ' The arguments ask for a forward search. Collapsing to the end of each match moves
            ' the next search past it; without this the loop would find the same text forever.
            Do While objRange.findText(orange, 1, 0)
                If blnSet Then
                    ' The foreground color comes from the pink background, so the text stays
                    ' readable.
                    objRange.execCommand("ForeColor", False, strHexColor_F)
                    objRange.execCommand("BackColor", False, strHexColor)
                Else
                    objRange.execCommand("BackColor", False, "")
                End If

                objRange.collapse(False)

            Loop
        Next

        m_blnClearHilightAboveWord = False

    End Sub

    Public Sub SetAttrSpanMouseEvent(ByVal blnReleaseSelection As Boolean)
        If Not modPatStoryCW.m_blnEdition_R Then Exit Sub

        Dim objBody As HtmlElement = wbMain.Document.Body
        Dim strHTML As String = objBody.InnerHtml

        For Each objSpan As HtmlElement In objBody.GetElementsByTagName("span")

            ' Concatenating with an empty string turns a missing attribute into a comparable
            ' string.
            If "" & objSpan.GetAttribute("className") = ATTRIBUTED_CLASS_NAME Then
                ' Removed before added so repeated calls never attach a handler twice; each
                ' matching span is also made non-editable.
                RemoveHandler objSpan.MouseDown, AddressOf span_MouseDown
                AddHandler objSpan.MouseDown, AddressOf span_MouseDown

                RemoveHandler objSpan.DoubleClick, AddressOf span_DoubleClick
                AddHandler objSpan.DoubleClick, AddressOf span_DoubleClick

                SetContentEditable(objSpan, False)

            End If

        Next

        If blnReleaseSelection Then

            Dim objDocument As Object = wbMain.Document.DomDocument

            ' Unless a control is selected, the text selection is collapsed to its end, which
            ' deselects it and leaves the caret after it.
            If LCase(objDocument.selection.type) <> "control" Then
                Dim objRange As Object
                objRange = objDocument.selection.createRange
                objRange.collapse(False)
                objRange.select()
            End If

        End If

    End Sub

End Class

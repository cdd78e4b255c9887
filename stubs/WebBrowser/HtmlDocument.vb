' 代替部品（スタンドイン）: WebBrowser の HTML 文書
'   System.Windows.Forms.HtmlDocument / HtmlElement / HtmlElementCollection と、
'   Document.DomDocument から遅延バインディングで呼ばれる MSHTML の文書・要素・テキスト範囲・選択
'   （IHTMLDocument2 / IHTMLElement / IHTMLTxtRange / IHTMLSelectionObject）の、本コードが呼ぶメンバーだけ。
'   Mono の WebBrowser には描画エンジンがなく Document が Nothing のままのため、HTML の文字列を
'   簡単な DOM（要素とテキストのノード）に読み、本文のテキスト（段落・<br> は vbCrLf）の位置で範囲を扱う。
'   描画はしない（WebBrowser.vb が本文のテキストを表示する）。スクリプトとスタイルは読まない。
Imports System.Text
Imports System.Text.RegularExpressions

Namespace Global.System.Windows.Forms

    ''' <summary>
    ''' HTML 文書（DomDocument も同じオブジェクトを返す）
    ''' </summary>
    Public NotInheritable Class HtmlDocument

        ''' <summary>文書ノード（#document）</summary>
        Friend ReadOnly m_elmRoot As HtmlElement
        ''' <summary>表示する WebBrowser</summary>
        Friend ReadOnly m_wb As WebBrowser
        ''' <summary>本文テキストの対応表（変更で作り直す）</summary>
        Private m_map As TextMap
        Private m_intSelStart As Integer
        Private m_intSelEnd As Integer
        Private ReadOnly m_lstRange As New List(Of WeakReference(Of TextRange))
        Private ReadOnly m_sel As SelectionObject

        ''' <summary>designMode（"On"/"Off"）</summary>
        Public Property designMode As String = "Off"

        ''' <summary>文書の文字コード名</summary>
        Public ReadOnly Property Encoding As String

        Friend Sub New(wb As WebBrowser, strHtml As String, strEncoding As String)
            m_wb = wb
            Encoding = strEncoding
            m_elmRoot = New HtmlElement("#document")
            m_elmRoot.m_doc = Me
            m_sel = New SelectionObject(Me)
            Load(strHtml)
        End Sub

        Private Sub Load(strHtml As String)
            m_elmRoot.m_lstChild.Clear()
            HtmlElement.Parse(strHtml, m_elmRoot)

            ' body がない場合は html と body を補う（head 以外は body へ）
            If FindFirst(m_elmRoot, "body") Is Nothing Then
                Dim elmHtml As HtmlElement = FindFirst(m_elmRoot, "html")
                If elmHtml Is Nothing Then
                    elmHtml = New HtmlElement("html")
                    For Each elm As HtmlElement In m_elmRoot.m_lstChild.ToArray()
                        elm.Detach()
                        elmHtml.InsertChild(elmHtml.m_lstChild.Count, elm)
                    Next
                    m_elmRoot.InsertChild(0, elmHtml)
                End If
                Dim elmBody As New HtmlElement("body")
                For Each elm As HtmlElement In elmHtml.m_lstChild.ToArray()
                    If elm.m_strTag <> "head" Then
                        elm.Detach()
                        elmBody.InsertChild(elmBody.m_lstChild.Count, elm)
                    End If
                Next
                elmHtml.InsertChild(elmHtml.m_lstChild.Count, elmBody)
            End If
            m_intSelStart = 0
            m_intSelEnd = 0
            Invalidate()
        End Sub

        Private Shared Function FindFirst(elm As HtmlElement, strTag As String) As HtmlElement
            For Each elmChild As HtmlElement In elm.m_lstChild
                If elmChild.m_strTag = strTag Then Return elmChild
                Dim elmFound As HtmlElement = FindFirst(elmChild, strTag)
                If elmFound IsNot Nothing Then Return elmFound
            Next
            Return Nothing
        End Function

        Public ReadOnly Property Body As HtmlElement
            Get
                Return FindFirst(m_elmRoot, "body")
            End Get
        End Property

        ''' <summary>MSHTML の文書（このオブジェクト自身）</summary>
        Public ReadOnly Property DomDocument As Object
            Get
                ' DomDocument returns this same object, so MSHTML-style members such as selection
                ' and ExecCommand are called on the HtmlDocument itself. In WinForms it gives a
                ' separate MSHTML COM document object.
                Return Me
            End Get
        End Property

        ''' <summary>選択（IHTMLSelectionObject）</summary>
        Public ReadOnly Property selection As SelectionObject
            Get
                Return m_sel
            End Get
        End Property

        Public Function GetElementsByTagName(tagName As String) As HtmlElementCollection
            Return m_elmRoot.GetElementsByTagName(tagName)
        End Function

        ''' <summary>文書を書き換える</summary>
        Public Sub Write(text As String)
            Load(text)
        End Sub

        ''' <summary>
        ''' 文書へのコマンド。SelectAll と Unselect 以外は選択範囲に対して行う。
        ''' </summary>
        Public Function ExecCommand(command As String, showUI As Boolean, value As Object) As Boolean
            ' Only SelectAll and Unselect are handled here, and every other command goes to
            ' TextRange.execCommand. Commands that MSHTML supports, such as Bold or Italic,
            ' therefore change nothing and return False. The WinForms ExecCommand is a Sub that
            ' returns no result.
            Select Case LCase(command)
                Case "selectall"
                    SetSelection(0, Map.Length)
                    Return True
                Case "unselect"
                    SetSelection(m_intSelStart, m_intSelStart)
                    Return True
                Case Else
                    Dim rng As TextRange = m_sel.createRange()
                    Dim blnRes As Boolean = rng.execCommand(command, showUI, value)
                    SetSelection(rng.m_intStart, rng.m_intEnd)
                    Return blnRes
            End Select
        End Function

        ''' <summary>HTML 文書全体</summary>
        Friend Function GetHtml() As String
            Dim sb As New StringBuilder()
            For Each elm As HtmlElement In m_elmRoot.m_lstChild
                elm.WriteHtml(sb, True)
            Next
            Return sb.ToString()
        End Function

#Region "本文テキストと範囲"

        ''' <summary>本文テキストの対応表</summary>
        Friend ReadOnly Property Map As TextMap
            Get
                If m_map Is Nothing Then
                    m_map = New TextMap(Body, True)
                End If
                Return m_map
            End Get
        End Property

        ''' <summary>内容が変わった（対応表を捨て、表示を更新する）</summary>
        Friend Sub Invalidate()
            m_map = Nothing
            If m_wb IsNot Nothing Then m_wb.RefreshView()
        End Sub

        Friend Sub GetSelection(ByRef intStart As Integer, ByRef intEnd As Integer)
            Dim intLen As Integer = Map.Length
            intStart = Math.Min(Math.Max(m_intSelStart, 0), intLen)
            intEnd = Math.Min(Math.Max(m_intSelEnd, intStart), intLen)
        End Sub

        ''' <summary>選択を設定し、表示にも反映する</summary>
        Friend Sub SetSelection(intStart As Integer, intEnd As Integer)
            TakeSelection(intStart, intEnd)
            If m_wb IsNot Nothing Then m_wb.ShowSelection(intStart, intEnd)
        End Sub

        ''' <summary>利用者が表示で選んだ範囲を受け取る</summary>
        Friend Sub TakeSelection(intStart As Integer, intEnd As Integer)
            m_intSelStart = intStart
            m_intSelEnd = intEnd
        End Sub

        Friend Sub AddRange(rng As TextRange)
            If m_lstRange.Count > 256 Then
                m_lstRange.RemoveAll(Function(wr)
                                         Dim r As TextRange = Nothing
                                         Return Not wr.TryGetTarget(r)
                                     End Function)
            End If
            m_lstRange.Add(New WeakReference(Of TextRange)(rng))
        End Sub

        ''' <summary>
        ''' [intStart, intEnd) を HTML で置き換え、入った本文テキストの文字数を返す。
        ''' 他の範囲と選択は、置き換えより後ろの位置を文字数の差だけずらす。
        ''' </summary>
        Friend Function ReplaceRange(intStart As Integer, intEnd As Integer, strHtml As String) As Integer
            Dim mapOld As TextMap = Map
            Dim intOldLen As Integer = mapOld.Length
            Dim elmParent As HtmlElement = Nothing
            Dim intIdx As Integer

            If intStart <= 0 AndAlso intEnd >= intOldLen Then
                ' 本文全体
                elmParent = Body
                elmParent.DetachChildren()
                intIdx = 0
            Else
                If intEnd > intStart Then
                    DeleteContent(Body, intStart, intEnd)
                    m_map = Nothing
                End If
                GetInsertPoint(Map, intStart, elmParent, intIdx)
            End If

            If strHtml <> "" Then elmParent.InsertHtml(intIdx, strHtml)

            Invalidate()
            Dim intLen As Integer = Map.Length - (intOldLen - (intEnd - intStart))
            Dim intDiff As Integer = intLen - (intEnd - intStart)
            Dim fnMove As Func(Of Integer, Integer) =
                Function(p As Integer)
                    If p >= intEnd Then Return p + intDiff
                    If p > intStart Then Return Math.Min(p, intStart + intLen)
                    Return p
                End Function
            For Each wr As WeakReference(Of TextRange) In m_lstRange
                Dim rng As TextRange = Nothing
                If wr.TryGetTarget(rng) Then
                    rng.m_intStart = fnMove(rng.m_intStart)
                    rng.m_intEnd = fnMove(rng.m_intEnd)
                End If
            Next
            m_intSelStart = fnMove(m_intSelStart)
            m_intSelEnd = fnMove(m_intSelEnd)
            Return intLen
        End Function

        ''' <summary>範囲に収まるノードは取り除き、一部だけ重なるテキストはその文字を取り除く</summary>
        Private Shared Sub DeleteContent(elm As HtmlElement, intStart As Integer, intEnd As Integer)
            For Each elmChild As HtmlElement In elm.m_lstChild.ToArray()
                If elmChild.IsText Then
                    Dim intA As Integer = Math.Max(intStart, elmChild.m_intS)
                    Dim intB As Integer = Math.Min(intEnd, elmChild.m_intE)
                    If intA <= elmChild.m_intS AndAlso intB >= elmChild.m_intE AndAlso elmChild.m_intE > elmChild.m_intS Then
                        elmChild.Detach()
                    ElseIf intA < intB Then
                        elmChild.m_strText = elmChild.m_strText.Remove(intA - elmChild.m_intS, intB - intA)
                    End If
                ElseIf elmChild.m_intS >= intStart AndAlso elmChild.m_intE <= intEnd AndAlso
                       (elmChild.m_intE > elmChild.m_intS OrElse (elmChild.m_intS > intStart AndAlso elmChild.m_intS < intEnd)) Then
                    elmChild.Detach()
                ElseIf elmChild.m_intS < intEnd AndAlso elmChild.m_intE > intStart Then
                    DeleteContent(elmChild, intStart, intEnd)
                End If
            Next
        End Sub

        ''' <summary>本文テキストの位置 intPos に入れる場所（前の文字の直後を優先）</summary>
        Private Sub GetInsertPoint(map As TextMap, intPos As Integer, ByRef elmParent As HtmlElement, ByRef intIdx As Integer)
            If intPos > 0 AndAlso map.IsText(intPos - 1) Then
                Dim elmText As HtmlElement = map.Node(intPos - 1)
                elmText.SplitText(map.Offset(intPos - 1) + 1)
                elmParent = elmText.m_elmParent
                intIdx = elmParent.m_lstChild.IndexOf(elmText) + 1
            ElseIf intPos < map.Length AndAlso map.IsText(intPos) Then
                Dim elmText As HtmlElement = map.Node(intPos)
                Dim intOff As Integer = map.Offset(intPos)
                elmText.SplitText(intOff)
                elmParent = elmText.m_elmParent
                intIdx = elmParent.m_lstChild.IndexOf(elmText) + If(intOff > 0, 1, 0)
            ElseIf intPos < map.Length Then
                ' 改行の前：その改行を置いた要素の前
                Dim elmBreak As HtmlElement = map.Node(intPos)
                elmParent = elmBreak.m_elmParent
                intIdx = elmParent.m_lstChild.IndexOf(elmBreak)
            Else
                elmParent = Body
                intIdx = elmParent.m_lstChild.Count
            End If
        End Sub

        ''' <summary>[intStart, intEnd) の文字を font 要素で囲み、属性（または style の項目）を設定する</summary>
        Friend Sub SetFont(intStart As Integer, intEnd As Integer, strAttr As String, strStyle As String, strValue As String)
            Dim map As TextMap = Me.Map
            Dim lstPart As New List(Of Integer())
            Dim lstNode As New List(Of HtmlElement)
            For i As Integer = intStart To intEnd - 1
                If map.IsText(i) Then
                    Dim elmText As HtmlElement = map.Node(i)
                    If lstNode.Count > 0 AndAlso lstNode(lstNode.Count - 1) Is elmText Then
                        lstPart(lstPart.Count - 1)(1) = map.Offset(i) + 1
                    Else
                        lstNode.Add(elmText)
                        lstPart.Add(New Integer() {map.Offset(i), map.Offset(i) + 1})
                    End If
                End If
            Next

            For i As Integer = 0 To lstNode.Count - 1
                Dim elmText As HtmlElement = lstNode(i)
                elmText.SplitText(lstPart(i)(1))
                If lstPart(i)(0) > 0 Then
                    elmText.SplitText(lstPart(i)(0))
                    elmText = elmText.m_elmParent.m_lstChild(elmText.m_elmParent.m_lstChild.IndexOf(elmText) + 1)
                End If
                Dim elmFont As HtmlElement = elmText.m_elmParent
                If elmFont.m_strTag <> "font" OrElse elmFont.m_lstChild.Count <> 1 Then
                    elmFont = New HtmlElement("font")
                    Dim elmParent As HtmlElement = elmText.m_elmParent
                    Dim intIdx As Integer = elmParent.m_lstChild.IndexOf(elmText)
                    elmText.Detach()
                    elmParent.InsertChild(intIdx, elmFont)
                    elmFont.InsertChild(0, elmText)
                End If
                If strAttr <> "" Then
                    elmFont.SetAttr(strAttr, strValue)
                Else
                    elmFont.SetStyle(strStyle, strValue)
                End If
            Next
            Invalidate()
        End Sub

        ''' <summary>[intStart, intEnd) の HTML（範囲を含む最も内側の要素の中だけ。一部だけ重なる要素はタグごと）</summary>
        Friend Function GetRangeHtml(elmCommon As HtmlElement, intStart As Integer, intEnd As Integer) As String
            Dim sb As New StringBuilder()
            WriteRange(elmCommon, intStart, intEnd, sb)
            Return sb.ToString()
        End Function

        Private Shared Sub WriteRange(elm As HtmlElement, intStart As Integer, intEnd As Integer, sb As StringBuilder)
            For Each elmChild As HtmlElement In elm.m_lstChild
                If elmChild.IsText Then
                    Dim intA As Integer = Math.Max(intStart, elmChild.m_intS)
                    Dim intB As Integer = Math.Min(intEnd, elmChild.m_intE)
                    If intA < intB Then
                        sb.Append(HtmlElement.Encode(elmChild.m_strText.Substring(intA - elmChild.m_intS, intB - intA), False))
                    End If
                ElseIf Not TextMap.IsHidden(elmChild.m_strTag) AndAlso
                       ((elmChild.m_intS < intEnd AndAlso elmChild.m_intE > intStart) OrElse
                        (elmChild.m_intS = elmChild.m_intE AndAlso elmChild.m_intS > intStart AndAlso elmChild.m_intS < intEnd)) Then
                    elmChild.WriteTag(sb, False)
                    If Not HtmlElement.IsVoid(elmChild.m_strTag) Then
                        WriteRange(elmChild, intStart, intEnd, sb)
                        elmChild.WriteTag(sb, True)
                    End If
                End If
            Next
        End Sub

        ''' <summary>範囲を含む最も内側の要素</summary>
        Friend Function GetCommonElement(intStart As Integer, intEnd As Integer) As HtmlElement
            Dim map As TextMap = Me.Map
            If map.Length = 0 Then Return Body
            Dim i1, i2 As Integer
            If intStart < intEnd Then
                i1 = intStart
                i2 = intEnd - 1
            ElseIf intStart > 0 AndAlso (map.IsText(intStart - 1) OrElse intStart >= map.Length) Then
                i1 = intStart - 1
                i2 = i1
            Else
                i1 = intStart
                i2 = i1
            End If
            Dim elm1 As HtmlElement = map.Node(i1).m_elmParent
            Dim elm2 As HtmlElement = map.Node(i2).m_elmParent
            Dim lstUp As New List(Of HtmlElement)
            Dim elm As HtmlElement = elm1
            While elm IsNot Nothing
                lstUp.Add(elm)
                elm = elm.m_elmParent
            End While
            elm = elm2
            While elm IsNot Nothing AndAlso Not lstUp.Contains(elm)
                elm = elm.m_elmParent
            End While
            Return If(elm Is Nothing OrElse elm Is m_elmRoot, Body, elm)
        End Function

#End Region

#Region "クリップボード"

        Private Const FRAGMENT_START As String = "<!--StartFragment-->"
        Private Const FRAGMENT_END As String = "<!--EndFragment-->"

        ''' <summary>HTML（CF_HTML 形式）とテキストをクリップボードへ</summary>
        Friend Shared Sub SetClipboard(strHtml As String, strText As String)
            Dim strPre As String = "<html><body>" & vbCrLf & FRAGMENT_START
            Dim strPost As String = FRAGMENT_END & vbCrLf & "</body></html>"
            Dim strHeader As String = "Version:0.9" & vbCrLf &
                                      "StartHTML:{0:D10}" & vbCrLf & "EndHTML:{1:D10}" & vbCrLf &
                                      "StartFragment:{2:D10}" & vbCrLf & "EndFragment:{3:D10}" & vbCrLf
            Dim enc As Text.Encoding = Text.Encoding.UTF8
            Dim intHead As Integer = String.Format(strHeader, 0, 0, 0, 0).Length
            Dim intFragStart As Integer = intHead + enc.GetByteCount(strPre)
            Dim intFragEnd As Integer = intFragStart + enc.GetByteCount(strHtml)
            Dim intEnd As Integer = intFragEnd + enc.GetByteCount(strPost)

            Dim dob As New DataObject()
            dob.SetData(DataFormats.Html, String.Format(strHeader, intHead, intEnd, intFragStart, intFragEnd) & strPre & strHtml & strPost)
            dob.SetData(DataFormats.UnicodeText, strText)
            Clipboard.SetDataObject(dob, True)
        End Sub

        ''' <summary>クリップボードの HTML 断片（テキストだけのときは HTML にする）</summary>
        Friend Shared Function GetClipboardHtml() As String
            If Clipboard.ContainsData(DataFormats.Html) Then
                Dim strCf As String = "" & CStr(Clipboard.GetData(DataFormats.Html))
                Dim intS As Integer = strCf.IndexOf(FRAGMENT_START)
                Dim intE As Integer = strCf.IndexOf(FRAGMENT_END)
                If intS >= 0 AndAlso intE > intS Then
                    Return strCf.Substring(intS + FRAGMENT_START.Length, intE - intS - FRAGMENT_START.Length)
                End If
            End If
            If Clipboard.ContainsText() Then
                Return Regex.Replace(HtmlElement.Encode(Clipboard.GetText(), False), "\r\n|\r|\n", "<br>")
            End If
            Return ""
        End Function

#End Region

        ''' <summary>選択（IHTMLSelectionObject）</summary>
        Public NotInheritable Class SelectionObject
            Private ReadOnly m_doc As HtmlDocument

            Friend Sub New(doc As HtmlDocument)
                m_doc = doc
            End Sub

            ''' <summary>"None"（キャレットだけ）または "Text"</summary>
            Public ReadOnly Property type As String
                Get
                    Dim intStart, intEnd As Integer
                    m_doc.GetSelection(intStart, intEnd)
                    ' The type is only ever "None" or "Text". MSHTML can also report "Control"
                    ' when a control is selected, and this document has no control selection.
                    Return If(intStart = intEnd, "None", "Text")
                End Get
            End Property

            Public Function createRange() As TextRange
                Dim intStart, intEnd As Integer
                m_doc.GetSelection(intStart, intEnd)
                Return New TextRange(m_doc, intStart, intEnd)
            End Function

            Public Sub empty()
                Dim intStart, intEnd As Integer
                m_doc.GetSelection(intStart, intEnd)
                m_doc.SetSelection(intStart, intStart)
            End Sub
        End Class

        ''' <summary>
        ''' テキスト範囲（IHTMLTxtRange）: 本文テキスト上の [開始, 終了)
        ''' </summary>
        Public NotInheritable Class TextRange
            Private ReadOnly m_doc As HtmlDocument
            Friend m_intStart As Integer
            Friend m_intEnd As Integer
            ''' <summary>moveToElementText で合わせた要素（範囲を動かすと消える）</summary>
            Private m_elmHint As HtmlElement

            Friend Sub New(doc As HtmlDocument, intStart As Integer, intEnd As Integer)
                m_doc = doc
                m_intStart = intStart
                m_intEnd = intEnd
                doc.AddRange(Me)
            End Sub

            ''' <summary>位置を文書の長さに収める</summary>
            Private Sub Fix()
                Dim intLen As Integer = m_doc.Map.Length
                m_intStart = Math.Min(Math.Max(m_intStart, 0), intLen)
                m_intEnd = Math.Min(Math.Max(m_intEnd, m_intStart), intLen)
            End Sub

            Public ReadOnly Property text As String
                Get
                    Fix()
                    Return m_doc.Map.Text.Substring(m_intStart, m_intEnd - m_intStart)
                End Get
            End Property

            Public ReadOnly Property htmlText As String
                Get
                    Fix()
                    If m_elmHint IsNot Nothing Then Return m_elmHint.OuterHtml
                    If m_intStart = m_intEnd Then Return ""
                    Return m_doc.GetRangeHtml(m_doc.GetCommonElement(m_intStart, m_intEnd), m_intStart, m_intEnd)
                End Get
            End Property

            Public Function duplicate() As TextRange
                Dim rng As New TextRange(m_doc, m_intStart, m_intEnd)
                rng.m_elmHint = m_elmHint
                Return rng
            End Function

            Public Sub collapse(Optional start As Boolean = True)
                Fix()
                If start Then
                    m_intEnd = m_intStart
                Else
                    m_intStart = m_intEnd
                End If
                m_elmHint = Nothing
            End Sub

            Public Sub [select]()
                Fix()
                m_doc.SetSelection(m_intStart, m_intEnd)
            End Sub

            ''' <summary>
            ''' 文字列を探して範囲をそこへ移す。範囲が空なら文書の終わりまで、そうでなければ範囲の中を探す。
            ''' flags に 4 がなければ大文字小文字を区別しない。
            ''' </summary>
            Public Function findText(str As String, Optional count As Integer = 1, Optional flags As Integer = 0) As Boolean
                Fix()
                If String.IsNullOrEmpty(str) Then Return False
                Dim strText As String = m_doc.Map.Text
                Dim intTo As Integer = If(m_intStart = m_intEnd, strText.Length, m_intEnd)
                ' Only flag 4 (match case) is read, so MSHTML's flag 2 (whole word) has no effect.
                ' The count argument is ignored too: in MSHTML it sets how many characters to
                ' search, and a negative value searches backward, while here every search runs
                ' forward from the range start.
                Dim cmp As StringComparison = If((flags And 4) <> 0, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
                Dim intIdx As Integer = strText.IndexOf(str, m_intStart, intTo - m_intStart, cmp)
                If intIdx < 0 Then Return False
                m_intStart = intIdx
                m_intEnd = intIdx + str.Length
                m_elmHint = Nothing
                Return True
            End Function

            Public Function parentElement() As HtmlElement
                Fix()
                If m_elmHint IsNot Nothing Then Return m_elmHint
                Return m_doc.GetCommonElement(m_intStart, m_intEnd)
            End Function

            ''' <summary>範囲を HTML で置き換え、範囲は入れた内容の後ろへ</summary>
            Public Sub pasteHTML(html As String)
                Fix()
                Dim intStart As Integer = m_intStart
                Dim intLen As Integer = m_doc.ReplaceRange(m_intStart, m_intEnd, "" & html)
                m_intStart = intStart + intLen
                m_intEnd = m_intStart
                m_elmHint = Nothing
            End Sub

            ''' <summary>ForeColor / BackColor / Delete / Copy / Cut / Paste</summary>
            Public Function execCommand(cmdID As String, Optional showUI As Boolean = False, Optional value As Object = Nothing) As Boolean
                Fix()
                Select Case LCase(cmdID)
                    Case "forecolor"
                        m_doc.SetFont(m_intStart, m_intEnd, "color", "", "" & value)
                    Case "backcolor"
                        m_doc.SetFont(m_intStart, m_intEnd, "", "background-color", "" & value)
                    Case "delete"
                        If m_intStart = m_intEnd AndAlso m_intEnd < m_doc.Map.Length Then
                            ' キャレットなら次の 1 文字（改行は 2 文字）
                            m_intEnd += If(m_doc.Map.IsText(m_intEnd), 1, 2)
                        End If
                        pasteHTML("")
                    Case "copy"
                        SetClipboard(htmlText, text)
                    Case "cut"
                        SetClipboard(htmlText, text)
                        pasteHTML("")
                    Case "paste"
                        pasteHTML(GetClipboardHtml())
                    Case Else
                        ' Any other command returns False and leaves the range and document
                        ' unchanged, including commands MSHTML carries out, such as Bold or
                        ' Italic.
                        Return False
                End Select
                Return True
            End Function

            Private Function GetPoint(strWhich As String) As Integer
                Fix()
                Return If(strWhich = "start", m_intStart, m_intEnd)
            End Function

            ''' <summary>"StartToEnd" なら、この範囲の開始と rng の終了を比べる（-1/0/1）</summary>
            Public Function compareEndPoints(how As String, rng As TextRange) As Integer
                Dim astr() As String = LCase(how).Split(New String() {"to"}, StringSplitOptions.None)
                Return Math.Sign(GetPoint(astr(0)) - rng.GetPoint(astr(1)))
            End Function

            ''' <summary>"StartToEnd" なら、この範囲の開始を rng の終了へ</summary>
            Public Sub setEndPoint(how As String, rng As TextRange)
                Dim astr() As String = LCase(how).Split(New String() {"to"}, StringSplitOptions.None)
                SetPoint(astr(0), rng.GetPoint(astr(1)))
            End Sub

            ''' <summary>開始（"start"）または終了を intPos へ（もう一方の端を越えれば、それも動かす）</summary>
            Private Sub SetPoint(strWhich As String, intPos As Integer)
                If strWhich = "start" Then
                    m_intStart = intPos
                    If m_intEnd < m_intStart Then m_intEnd = m_intStart
                Else
                    m_intEnd = intPos
                    If m_intStart > m_intEnd Then m_intStart = m_intEnd
                End If
                m_elmHint = Nothing
            End Sub

            Public Sub moveToElementText(element As HtmlElement)
                Dim map As TextMap = m_doc.Map
                m_intStart = element.m_intS
                m_intEnd = element.m_intE
                m_elmHint = element
            End Sub

            ''' <summary>開始を文字単位で動かす（動いた文字数を返す）</summary>
            Public Function moveStart(unit As String, Optional count As Integer = 1) As Integer
                ' The unit argument is ignored and every move is by characters, whereas MSHTML can
                ' also move by "word", "sentence" or "textedit". For example, a count of 3 from
                ' start 5 in a 6-character body is clamped to 6 and returns 1.
                Return MovePoint("start", count)
            End Function

            ''' <summary>終了を文字単位で動かす（動いた文字数を返す）</summary>
            Public Function moveEnd(unit As String, Optional count As Integer = 1) As Integer
                ' Like moveStart, the unit is ignored, so "word" or "sentence" moves the end by
                ' count characters, clamped to 0 and the body length.
                Return MovePoint("end", count)
            End Function

            Private Function MovePoint(strWhich As String, count As Integer) As Integer
                Dim intOld As Integer = GetPoint(strWhich)
                Dim intNew As Integer = Math.Min(Math.Max(intOld + count, 0), m_doc.Map.Length)
                SetPoint(strWhich, intNew)
                Return intNew - intOld
            End Function

            Public Function getBookmark() As String
                Fix()
                ' The bookmark is readable "start,end" text such as "3,7", and moveToBookmark
                ' parses only that pattern, so any other text gives False there. MSHTML bookmarks
                ' are opaque strings.
                Return m_intStart & "," & m_intEnd
            End Function

            Public Function moveToBookmark(bookmark As String) As Boolean
                Dim m As Match = Regex.Match("" & bookmark, "^(\d+),(\d+)$")
                If Not m.Success Then Return False
                m_intStart = CInt(m.Groups(1).Value)
                m_intEnd = CInt(m.Groups(2).Value)
                m_elmHint = Nothing
                Fix()
                Return True
            End Function

            ''' <summary>表示は select で選択位置へ動くので、ここでは何もしない</summary>
            Public Sub scrollIntoView(Optional start As Boolean = True)
            End Sub

            Public Function inRange(rng As TextRange) As Boolean
                Return GetPoint("start") <= rng.GetPoint("start") AndAlso rng.GetPoint("end") <= GetPoint("end")
            End Function

            Public Function isEqual(rng As TextRange) As Boolean
                Return GetPoint("start") = rng.GetPoint("start") AndAlso GetPoint("end") = rng.GetPoint("end")
            End Function
        End Class

        ''' <summary>
        ''' 本文テキストの対応表：文字ごとにテキストノードとその中の位置（改行は、改行を置いた要素と -1）。
        ''' ブロック要素の前後と &lt;br&gt; が vbCrLf。記録するときは各ノードの本文上の範囲も残す。
        ''' </summary>
        Friend NotInheritable Class TextMap
            Private Shared ReadOnly s_hsBlock As New HashSet(Of String)(
                    {"html", "body", "p", "div", "h1", "h2", "h3", "h4", "h5", "h6", "ul", "ol", "li", "table", "thead",
                     "tbody", "tfoot", "tr", "td", "th", "blockquote", "pre", "center", "dl", "dt", "dd", "form", "hr", "address"})
            Private Shared ReadOnly s_hsHidden As New HashSet(Of String)(
                    {"head", "title", "script", "style", "meta", "link"})

            Private ReadOnly m_sb As New StringBuilder()
            Private ReadOnly m_lstNode As New List(Of HtmlElement)
            Private ReadOnly m_lstOff As New List(Of Integer)
            Private ReadOnly m_blnRecord As Boolean
            Private m_blnPending As Boolean
            Private m_strText As String

            Friend Sub New(elm As HtmlElement, blnRecord As Boolean)
                m_blnRecord = blnRecord
                If elm IsNot Nothing Then Walk(elm)
                m_strText = m_sb.ToString()
            End Sub

            Friend Shared Function IsBlock(strTag As String) As Boolean
                Return s_hsBlock.Contains(strTag)
            End Function

            Friend Shared Function IsHidden(strTag As String) As Boolean
                Return s_hsHidden.Contains(strTag)
            End Function

            Friend ReadOnly Property Text As String
                Get
                    Return m_strText
                End Get
            End Property

            Friend ReadOnly Property Length As Integer
                Get
                    Return m_strText.Length
                End Get
            End Property

            Friend Function IsText(intPos As Integer) As Boolean
                Return m_lstOff(intPos) >= 0
            End Function

            Friend Function Node(intPos As Integer) As HtmlElement
                Return m_lstNode(intPos)
            End Function

            Friend Function Offset(intPos As Integer) As Integer
                Return m_lstOff(intPos)
            End Function

            Private Sub AddBreak(elm As HtmlElement)
                For Each ch As Char In vbCrLf
                    m_sb.Append(ch)
                    m_lstNode.Add(elm)
                    m_lstOff.Add(-1)
                Next
            End Sub

            Private Function EndsWithBreak() As Boolean
                Return m_sb.Length = 0 OrElse m_sb(m_sb.Length - 1) = vbLf
            End Function

            Private Sub Flush(elm As HtmlElement)
                If m_blnPending AndAlso Not EndsWithBreak() Then AddBreak(elm)
                m_blnPending = False
            End Sub

            Private Sub Walk(elm As HtmlElement)
                If elm.IsText Then
                    If elm.m_strText.Length > 0 Then Flush(elm)
                    If m_blnRecord Then elm.m_intS = m_sb.Length
                    For i As Integer = 0 To elm.m_strText.Length - 1
                        m_sb.Append(elm.m_strText(i))
                        m_lstNode.Add(elm)
                        m_lstOff.Add(i)
                    Next
                ElseIf IsHidden(elm.m_strTag) Then
                    If m_blnRecord Then elm.m_intS = m_sb.Length
                ElseIf elm.m_strTag = "br" Then
                    Flush(elm)
                    If m_blnRecord Then elm.m_intS = m_sb.Length
                    AddBreak(elm)
                ElseIf IsBlock(elm.m_strTag) Then
                    If Not EndsWithBreak() Then AddBreak(elm)
                    m_blnPending = False
                    If m_blnRecord Then elm.m_intS = m_sb.Length
                    For Each elmChild As HtmlElement In elm.m_lstChild
                        Walk(elmChild)
                    Next
                    If m_blnRecord Then elm.m_intE = m_sb.Length
                    m_blnPending = True
                    Return
                Else
                    If elm.m_lstChild.Count > 0 Then Flush(elm)
                    If m_blnRecord Then elm.m_intS = m_sb.Length
                    For Each elmChild As HtmlElement In elm.m_lstChild
                        Walk(elmChild)
                    Next
                End If
                If m_blnRecord Then elm.m_intE = m_sb.Length
            End Sub
        End Class

    End Class

    ''' <summary>
    ''' HTML の要素（テキストノードも同じクラスで持つが、要素の一覧や親としては出さない）。
    ''' DomElement も同じオブジェクトを返す。
    ''' </summary>
    Public NotInheritable Class HtmlElement
        Private Shared ReadOnly s_hsVoid As New HashSet(Of String)(
                {"br", "img", "hr", "meta", "link", "input", "col", "area", "base", "param", "wbr"})
        Private Shared ReadOnly s_hsNoSpace As New HashSet(Of String)(
                {"#document", "#frag", "html", "head", "body", "table", "thead", "tbody", "tfoot", "tr", "ul", "ol", "dl"})

        ''' <summary>小文字のタグ名（テキストは #text、文書は #document）</summary>
        Friend ReadOnly m_strTag As String
        Friend m_strText As String = ""
        ''' <summary>属性（名前は書かれたとおり、比べるときは大文字小文字を区別しない）</summary>
        Friend ReadOnly m_lstAttr As New List(Of String())
        Friend ReadOnly m_lstChild As New List(Of HtmlElement)
        Friend m_elmParent As HtmlElement
        ''' <summary>文書ノードだけが持つ</summary>
        Friend m_doc As HtmlDocument
        ''' <summary>本文テキスト上の範囲（HtmlDocument.Map を作るときに設定）</summary>
        Friend m_intS As Integer
        Friend m_intE As Integer

        Public Event Click As HtmlElementEventHandler
        ''' <summary>
        ''' DoubleClick, MouseDown, MouseUp, KeyDown and KeyUp are declared, but nothing here raises
        ''' them, so their handlers never run. WinForms raises them from user input in the page.
        ''' Only Click is raised, through RaiseClick.
        ''' </summary>
        Public Event DoubleClick As HtmlElementEventHandler
        Public Event MouseDown As HtmlElementEventHandler
        Public Event MouseUp As HtmlElementEventHandler
        Public Event KeyDown As HtmlElementEventHandler
        Public Event KeyUp As HtmlElementEventHandler

        Friend Sub New(strTag As String)
            m_strTag = strTag
        End Sub

        Friend ReadOnly Property IsText As Boolean
            Get
                Return m_strTag = "#text"
            End Get
        End Property

        Friend Shared Function IsVoid(strTag As String) As Boolean
            Return s_hsVoid.Contains(strTag)
        End Function

        Public ReadOnly Property TagName As String
            Get
                Return m_strTag.ToUpperInvariant()
            End Get
        End Property

        ''' <summary>この要素を含む文書</summary>
        Public ReadOnly Property Document As HtmlDocument
            Get
                Dim elm As HtmlElement = Me
                While elm.m_elmParent IsNot Nothing
                    elm = elm.m_elmParent
                End While
                Return elm.m_doc
            End Get
        End Property

        Public ReadOnly Property DomElement As Object
            Get
                ' DomElement is this same object, so MSHTML-style calls such as createTextRange or
                ' parentElement land on HtmlElement itself. In WinForms it is the underlying
                ' MSHTML COM element.
                Return Me
            End Get
        End Property

        ''' <summary>親要素（html の親は Nothing）</summary>
        Public ReadOnly Property Parent As HtmlElement
            Get
                If m_elmParent Is Nothing OrElse m_elmParent.m_strTag.StartsWith("#") Then Return Nothing
                Return m_elmParent
            End Get
        End Property

        Public ReadOnly Property parentElement As HtmlElement
            Get
                Return Parent
            End Get
        End Property

        Public Property InnerHtml As String
            Get
                Dim sb As New StringBuilder()
                For Each elm As HtmlElement In m_lstChild
                    elm.WriteHtml(sb, True)
                Next
                Return sb.ToString()
            End Get
            Set(value As String)
                DetachChildren()
                Parse("" & value, Me)
                Changed()
            End Set
        End Property

        Public Property OuterHtml As String
            Get
                Dim sb As New StringBuilder()
                WriteHtml(sb, True)
                Return sb.ToString()
            End Get
            Set(value As String)
                If m_elmParent Is Nothing Then Return
                Dim elmParent As HtmlElement = m_elmParent
                Dim intIdx As Integer = elmParent.m_lstChild.IndexOf(Me)
                Detach()
                elmParent.InsertHtml(intIdx, "" & value)
                elmParent.Changed()
            End Set
        End Property

        ''' <summary>表示されるテキスト（段落と改行は vbCrLf）。設定すると改行は &lt;br&gt; になる</summary>
        Public Property InnerText As String
            Get
                Return New HtmlDocument.TextMap(Me, False).Text
            End Get
            Set(value As String)
                DetachChildren()
                Dim astrLine() As String = Regex.Split("" & value, "\r\n|\r|\n")
                For i As Integer = 0 To astrLine.Length - 1
                    If i > 0 Then InsertChild(m_lstChild.Count, New HtmlElement("br"))
                    If astrLine(i) <> "" Then InsertChild(m_lstChild.Count, NewText(astrLine(i)))
                Next
                Changed()
            End Set
        End Property

        ''' <summary>属性値。src・href は MSHTML と同じく文書の位置から解決した URL を返す</summary>
        Public Function GetAttribute(attributeName As String) As String
            Dim astr() As String = FindAttr(attributeName)
            Dim strValue As String = If(astr Is Nothing, "", astr(1))
            Dim doc As HtmlDocument = Document
            Dim uri As Uri = Nothing
            If (LCase(attributeName) = "src" OrElse LCase(attributeName) = "href") AndAlso strValue <> "" AndAlso
                    doc IsNot Nothing AndAlso doc.m_wb IsNot Nothing AndAlso doc.m_wb.Url IsNot Nothing AndAlso
                    Uri.TryCreate(doc.m_wb.Url, strValue, uri) Then
                strValue = uri.AbsoluteUri
            End If
            Return strValue
        End Function

        Public Sub SetAttribute(attributeName As String, value As String)
            SetAttr(attributeName, value)
            Changed()
        End Sub

        ''' <summary>style 属性</summary>
        Public Property Style As String
            Get
                Return GetAttribute("style")
            End Get
            Set(value As String)
                SetAttribute("style", value)
            End Set
        End Property

        Public ReadOnly Property Children As HtmlElementCollection
            Get
                Return New HtmlElementCollection(m_lstChild.Where(Function(elm) Not elm.IsText).ToList())
            End Get
        End Property

        Public Function GetElementsByTagName(tagName As String) As HtmlElementCollection
            Dim lst As New List(Of HtmlElement)
            CollectTag(LCase(tagName), lst)
            Return New HtmlElementCollection(lst)
        End Function

        Private Sub CollectTag(strTag As String, lst As List(Of HtmlElement))
            For Each elm As HtmlElement In m_lstChild
                If elm.m_strTag = strTag Then lst.Add(elm)
                elm.CollectTag(strTag, lst)
            Next
        End Sub

        ''' <summary>表示の入力位置をこの要素の先頭へ</summary>
        Public Sub Focus()
            Dim doc As HtmlDocument = Document
            If doc IsNot Nothing AndAlso doc.m_wb IsNot Nothing Then doc.m_wb.FocusView()
        End Sub

        ''' <summary>要素の範囲のテキスト範囲（body なら本文全体）</summary>
        Public Function createTextRange() As HtmlDocument.TextRange
            Dim doc As HtmlDocument = Document
            If doc Is Nothing Then Return Nothing
            Dim map As HtmlDocument.TextMap = doc.Map
            Return New HtmlDocument.TextRange(doc, m_intS, m_intE)
        End Function

        ''' <summary>表示でクリックされた</summary>
        Friend Sub RaiseClick()
            ' Handlers receive Nothing instead of an HtmlElementEventArgs, unlike WinForms, which
            ' passes an args object carrying the mouse position and key state. A handler that
            ' reads e.MousePosition or sets e.ReturnValue throws a NullReferenceException here.
            RaiseEvent Click(Me, Nothing)
        End Sub

#Region "内部"

        Friend Shared Function NewText(strText As String) As HtmlElement
            Dim elm As New HtmlElement("#text")
            elm.m_strText = strText
            Return elm
        End Function

        Private Function FindAttr(strName As String) As String()
            Dim strKey As String = LCase(strName)
            If strKey = "classname" Then strKey = "class"
            If strKey = "htmlfor" Then strKey = "for"
            Return m_lstAttr.Find(Function(a) LCase(a(0)) = strKey)
        End Function

        Friend Sub SetAttr(strName As String, strValue As String)
            Dim astr() As String = FindAttr(strName)
            If astr Is Nothing Then
                Dim strKey As String = strName
                If LCase(strKey) = "classname" Then strKey = "class"
                m_lstAttr.Add(New String() {strKey, "" & strValue})
            Else
                astr(1) = "" & strValue
            End If
        End Sub

        ''' <summary>style の 1 項目を設定する（値が空なら取り除く）</summary>
        Friend Sub SetStyle(strProp As String, strValue As String)
            Dim lst As New List(Of String)
            For Each strItem As String In GetAttribute("style").Split(";"c)
                Dim intColon As Integer = strItem.IndexOf(":"c)
                If intColon > 0 AndAlso LCase(strItem.Substring(0, intColon).Trim()) <> strProp Then
                    lst.Add(strItem.Trim())
                End If
            Next
            If strValue <> "" Then lst.Add(strProp & ": " & strValue)
            SetAttr("style", String.Join("; ", lst))
        End Sub

        Friend Sub InsertChild(intIdx As Integer, elm As HtmlElement)
            m_lstChild.Insert(intIdx, elm)
            elm.m_elmParent = Me
        End Sub

        Friend Sub Detach()
            If m_elmParent IsNot Nothing Then
                m_elmParent.m_lstChild.Remove(Me)
                m_elmParent = Nothing
            End If
        End Sub

        Friend Sub DetachChildren()
            For Each elm As HtmlElement In m_lstChild.ToArray()
                elm.Detach()
            Next
        End Sub

        ''' <summary>HTML を読んで intIdx の位置に子として入れる</summary>
        Friend Sub InsertHtml(intIdx As Integer, strHtml As String)
            Dim elmFrag As New HtmlElement("#frag")
            Parse(strHtml, elmFrag)
            For Each elm As HtmlElement In elmFrag.m_lstChild.ToArray()
                elm.Detach()
                InsertChild(intIdx, elm)
                intIdx += 1
            Next
        End Sub

        ''' <summary>テキストノードを intOff で二つに分ける（後ろは直後の兄弟になる）</summary>
        Friend Sub SplitText(intOff As Integer)
            If intOff <= 0 OrElse intOff >= m_strText.Length Then Return
            Dim elmTail As HtmlElement = NewText(m_strText.Substring(intOff))
            m_strText = m_strText.Substring(0, intOff)
            m_elmParent.InsertChild(m_elmParent.m_lstChild.IndexOf(Me) + 1, elmTail)
        End Sub

        Private Sub Changed()
            Dim doc As HtmlDocument = Document
            If doc IsNot Nothing Then doc.Invalidate()
        End Sub

        Friend Shared Function Encode(strText As String, blnAttr As Boolean) As String
            Dim sb As New StringBuilder(strText.Length)
            For Each ch As Char In strText
                Select Case ch
                    Case "&"c : sb.Append("&amp;")
                    Case "<"c : sb.Append("&lt;")
                    Case ">"c : sb.Append(If(blnAttr, ">", "&gt;"))
                    Case """"c : sb.Append(If(blnAttr, "&quot;", """"))
                    Case ChrW(160) : sb.Append("&nbsp;")
                    Case Else : sb.Append(ch)
                End Select
            Next
            Return sb.ToString()
        End Function

        Friend Sub WriteTag(sb As StringBuilder, blnClose As Boolean)
            If blnClose Then
                sb.Append("</").Append(m_strTag).Append(">")
            Else
                sb.Append("<").Append(m_strTag)
                For Each astr As String() In m_lstAttr
                    sb.Append(" ").Append(astr(0)).Append("=""").Append(Encode(astr(1), True)).Append("""")
                Next
                sb.Append(">")
            End If
        End Sub

        Friend Sub WriteHtml(sb As StringBuilder, blnOuter As Boolean)
            If IsText Then
                sb.Append(Encode(m_strText, False))
                Return
            End If
            If blnOuter Then WriteTag(sb, False)
            If IsVoid(m_strTag) Then Return
            For Each elm As HtmlElement In m_lstChild
                elm.WriteHtml(sb, True)
            Next
            If blnOuter Then WriteTag(sb, True)
        End Sub

        Private Shared ReadOnly s_rxToken As New Regex(
                "<!--.*?-->|<![^>]*>|<\?[^>]*>|<(/?)([A-Za-z][A-Za-z0-9:_-]*)((?:[^>""']|""[^""]*""|'[^']*')*)>",
                RegexOptions.Singleline)
        Private Shared ReadOnly s_rxAttr As New Regex("([^\s=/>""']+)(?:\s*=\s*(""[^""]*""|'[^']*'|[^\s>]+))?")

        ''' <summary>HTML を読んで elmTarget の子として加える（閉じ忘れは寛容に扱う）</summary>
        Friend Shared Sub Parse(strHtml As String, elmTarget As HtmlElement)
            ' Script and style elements are removed together with their contents before parsing.
            ' As a result, GetElementsByTagName("script") finds none, and InnerHtml and OuterHtml
            ' no longer contain them. MSHTML keeps them as elements in the DOM.
            strHtml = Regex.Replace(strHtml, "<(script|style)\b[^>]*>.*?</\1\s*>", "", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim lstStack As New List(Of HtmlElement) From {elmTarget}
            Dim intPos As Integer = 0
            For Each m As Match In s_rxToken.Matches(strHtml)
                AddText(strHtml.Substring(intPos, m.Index - intPos), lstStack)
                intPos = m.Index + m.Length
                If Not m.Groups(2).Success Then Continue For

                Dim strTag As String = m.Groups(2).Value.ToLowerInvariant()
                Dim elmTop As HtmlElement = lstStack(lstStack.Count - 1)
                If m.Groups(1).Value = "/" Then
                    For i As Integer = lstStack.Count - 1 To 1 Step -1
                        If lstStack(i).m_strTag = strTag Then
                            lstStack.RemoveRange(i, lstStack.Count - i)
                            Exit For
                        End If
                    Next
                Else
                    ' 段落の中でブロックが始まれば段落を閉じる。li の中の li も同じ。
                    If lstStack.Count > 1 AndAlso
                       ((elmTop.m_strTag = "p" AndAlso HtmlDocument.TextMap.IsBlock(strTag)) OrElse
                        (elmTop.m_strTag = "li" AndAlso strTag = "li")) Then
                        lstStack.RemoveAt(lstStack.Count - 1)
                        elmTop = lstStack(lstStack.Count - 1)
                    End If
                    Dim elm As New HtmlElement(strTag)
                    For Each ma As Match In s_rxAttr.Matches(m.Groups(3).Value)
                        Dim strValue As String = ma.Groups(2).Value
                        If strValue.Length >= 2 AndAlso (strValue(0) = """"c OrElse strValue(0) = "'"c) Then
                            strValue = strValue.Substring(1, strValue.Length - 2)
                        End If
                        elm.m_lstAttr.Add(New String() {ma.Groups(1).Value, Net.WebUtility.HtmlDecode(strValue)})
                    Next
                    elmTop.InsertChild(elmTop.m_lstChild.Count, elm)
                    If Not IsVoid(strTag) AndAlso Not m.Groups(3).Value.EndsWith("/") Then lstStack.Add(elm)
                End If
            Next
            AddText(strHtml.Substring(intPos), lstStack)
        End Sub

        Private Shared Sub AddText(strSrc As String, lstStack As List(Of HtmlElement))
            If strSrc = "" Then Return
            Dim elmParent As HtmlElement = lstStack(lstStack.Count - 1)
            Dim blnPre As Boolean = lstStack.Exists(Function(e) e.m_strTag = "pre")
            Dim strText As String = Net.WebUtility.HtmlDecode(If(blnPre, strSrc, Regex.Replace(strSrc, "[ \t\r\n\f]+", " ")))
            Dim elmLast As HtmlElement = If(elmParent.m_lstChild.Count > 0, elmParent.m_lstChild(elmParent.m_lstChild.Count - 1), Nothing)
            If strText.Trim(" "c) = "" AndAlso Not blnPre AndAlso
               (s_hsNoSpace.Contains(elmParent.m_strTag) OrElse elmLast Is Nothing OrElse
                (Not elmLast.IsText AndAlso HtmlDocument.TextMap.IsBlock(elmLast.m_strTag))) Then
                Return
            End If
            If elmLast IsNot Nothing AndAlso elmLast.IsText Then
                elmLast.m_strText &= strText
            Else
                elmParent.InsertChild(elmParent.m_lstChild.Count, NewText(strText))
            End If
        End Sub

#End Region
    End Class

    ''' <summary>
    ''' Only the positional indexing of ReadOnlyCollection is offered. The WinForms collection can
    ''' also be indexed by an element's id or name string and has GetElementsByName, and neither
    ''' exists here.
    ''' </summary>
    Public NotInheritable Class HtmlElementCollection
        Inherits ObjectModel.ReadOnlyCollection(Of HtmlElement)

        Friend Sub New(lst As IList(Of HtmlElement))
            MyBase.New(lst)
        End Sub
    End Class

End Namespace

' Stand-in for the Word object model (Microsoft.Office.Interop.Word), which can't be had here.
' Only the members the add-in and AddInDBMng_CW call, over a plain in-memory document:
' text with vbCr paragraph marks, per-character font/highlight/shading, ranges that follow edits.
Imports System.Runtime.InteropServices
Imports System.Text

Namespace Microsoft.Office.Interop.Word

    ''' <summary>Word アプリケーション（CreateObject("Word.Application") でも作られる）</summary>
    <ComVisible(True), ProgId("Word.Application")>
    Public Class Application
        Private m_docs As Documents
        Private m_undo As UndoRecord

        Public Sub New()
            m_docs = New Documents(Me)
            m_undo = New UndoRecord
        End Sub

        Public ReadOnly Property Documents As Documents
            Get
                Return m_docs
            End Get
        End Property

        Public ReadOnly Property ActiveDocument As Document
            Get
                ' The active document is simply the last one in the list, and only Add, Open and
                ' Window.Activate change that order. In Word, the active document follows the
                ' window that has focus.
                If m_docs.Count = 0 Then Throw New COMException("No document is open.")
                Return m_docs.m_lst(m_docs.m_lst.Count - 1)
            End Get
        End Property

        Public ReadOnly Property ActiveWindow As Window
            Get
                Return ActiveDocument.ActiveWindow
            End Get
        End Property

        Public ReadOnly Property Selection As Selection
            Get
                Return ActiveWindow.Selection
            End Get
        End Property

        Public ReadOnly Property UndoRecord As UndoRecord
            Get
                Return m_undo
            End Get
        End Property

        Public Property DisplayAlerts As WdAlertLevel = WdAlertLevel.wdAlertsAll
        Public Property Visible As Boolean = True
        Public Property WindowState As Integer = 0
        Public ReadOnly Property Options As New Options
        ''' <summary>
        ''' This is a fixed string here, while Word reports the number of the copy that is running.
        ''' </summary>
        Public ReadOnly Property Version As String = "16.0"

        ''' <summary>文書を全て閉じて終了する</summary>
        Public Sub Quit(Optional SaveChanges As Object = Nothing)
            ' SaveChanges is ignored. Every open document is closed without saving or prompting,
            ' and this Application stays usable afterwards. Word instead saves or asks according
            ' to SaveChanges and then exits.
            For Each doc As Document In m_docs.m_lst.ToArray()
                doc.Close()
            Next
        End Sub

        ''' <summary>Copy/Paste の間で書式付きテキストを保持する</summary>
        Friend Shared m_clip As Story
    End Class

    Public Class Options
        Public Property Overtype As Boolean = False
    End Class

    Public Class UndoRecord
        ''' <summary>
        ''' Both methods are empty here, so edits are neither grouped into one undo entry as Word
        ''' does nor recorded for undo at all.
        ''' </summary>
        Public Sub StartCustomRecord(Optional Name As String = "")
        End Sub
        Public Sub EndCustomRecord()
        End Sub
    End Class

    Public Class Documents
        Implements IEnumerable
        Private ReadOnly m_app As Application
        Friend ReadOnly m_lst As New List(Of Document)

        Friend Sub New(app As Application)
            m_app = app
        End Sub

        Public Function Add(Optional Template As Object = Nothing, Optional NewTemplate As Object = Nothing,
                            Optional DocumentType As Object = Nothing, Optional Visible As Object = Nothing) As Document
            ' Template, NewTemplate, DocumentType and Visible are ignored, and every new document
            ' starts as a single empty paragraph. Word builds the new document from the template
            ' instead.
            Dim doc As New Document(m_app, "文档" & (m_lst.Count + 1).ToString(), "")
            m_lst.Add(doc)
            Return doc
        End Function

        ''' <summary>UTF-8 テキストファイルを文書として開く</summary>
        Public Function Open(FileName As Object) As Document
            Dim strFile As String = CStr(FileName)
            Dim doc As New Document(m_app, IO.Path.GetFileName(strFile), strFile)
            ' ReadText is called without a picture list, so a .docx opens as its paragraph text
            ' only. Its inline pictures and all of its formatting are dropped, while Word keeps
            ' them.
            doc.m_main.Replace(0, 0, Story.ReadText(strFile))
            m_lst.Add(doc)
            Return doc
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return m_lst.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As Document
            Get
                ' A name that matches no document makes First throw InvalidOperationException
                ' here, where Word raises a COM error.
                If TypeOf Index Is String Then Return m_lst.First(Function(d) d.Name = CStr(Index))
                Return m_lst(CInt(Index) - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_lst.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class Document
        Friend ReadOnly m_app As Application
        Friend ReadOnly m_main As Story
        Private ReadOnly m_win As Window
        Private ReadOnly m_sec As Section
        Private m_strName As String
        Private m_strFullName As String

        ''' <summary>文書が閉じられた（Tools.Word.Document.Shutdown とホストへ）</summary>
        Public Event Closed As EventHandler
        ''' <summary>文字列か書式が変わった（ホストの表示更新用）</summary>
        Public Event ContentChanged As EventHandler

        Friend Sub OnChanged()
            RaiseEvent ContentChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>ホスト用：本文の文字ごとの表示色（Key＝背景：蛍光ペンか網掛け、Value＝文字色）。既定は Color.Empty</summary>
        Public Function GetCharColors() As KeyValuePair(Of Drawing.Color, Drawing.Color)()
            Return m_main.m_fmt.Select(Function(f) New KeyValuePair(Of Drawing.Color, Drawing.Color)(
                If(f.Highlight <> WdColorIndex.wdNoHighlight, IndexColor(f.Highlight),
                   If(f.Shading <> WdColor.wdColorAutomatic, Drawing.Color.FromArgb(f.Shading And &HFF, (f.Shading >> 8) And &HFF, (f.Shading >> 16) And &HFF), Drawing.Color.Empty)),
                If(f.ColorIndex <> WdColorIndex.wdAuto, IndexColor(f.ColorIndex), Drawing.Color.Empty))).ToArray()
        End Function

        Friend Shared Function IndexColor(idx As WdColorIndex) As Drawing.Color
            Dim a As Drawing.Color() = {Drawing.Color.Empty, Drawing.Color.Black, Drawing.Color.Blue, Drawing.Color.Cyan, Drawing.Color.Lime,
                Drawing.Color.Magenta, Drawing.Color.Red, Drawing.Color.Yellow, Drawing.Color.White, Drawing.Color.Navy, Drawing.Color.Teal,
                Drawing.Color.Green, Drawing.Color.Purple, Drawing.Color.Maroon, Drawing.Color.Olive, Drawing.Color.Gray, Drawing.Color.Silver}
            Return If(idx > 0 AndAlso idx <= 16, a(idx), Drawing.Color.Empty)
        End Function

        Friend Sub New(app As Application, strName As String, strFullName As String)
            m_app = app
            m_strName = strName
            m_strFullName = strFullName
            m_main = New Story(Me)
            m_main.Replace(0, 0, vbCr)
            m_win = New Window(Me)
            m_sec = New Section(Me)
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Return m_app
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return m_strName
            End Get
        End Property

        Public ReadOnly Property FullName As String
            Get
                Return If(m_strFullName = "", m_strName, m_strFullName)
            End Get
        End Property

        Public ReadOnly Property ActiveWindow As Window
            Get
                Return m_win
            End Get
        End Property

        Public ReadOnly Property Content As Range
            Get
                Return New Range(m_main, 0, m_main.Length)
            End Get
        End Property

        Public Function Range(Optional Start As Object = Nothing, Optional [End] As Object = Nothing) As Range
            Dim intStart As Integer = If(Start Is Nothing, 0, CInt(Start))
            Dim intEnd As Integer = If([End] Is Nothing, m_main.Length, CInt([End]))
            Return New Range(m_main, intStart, intEnd)
        End Function

        Public ReadOnly Property Paragraphs As Paragraphs
            Get
                Return Content.Paragraphs
            End Get
        End Property

        Public ReadOnly Property Fields As Fields
            Get
                Return New Fields
            End Get
        End Property

        Public ReadOnly Property Sections As Sections
            Get
                Return New Sections(m_sec)
            End Get
        End Property

        Public ReadOnly Property InlineShapes As InlineShapes
            Get
                Return Content.InlineShapes
            End Get
        End Property

        ''' <summary>文書の設定 w:doNotAutoCompressPictures（ファイル内の画像を圧縮しない）。新しい文書と同じく既定は圧縮する</summary>
        Public Property DoNotAutoCompressPictures As Boolean

        ''' <summary>文書を保存する（wdFormatHTML は HTML、それ以外は UTF-8 テキスト）</summary>
        Public Sub SaveAs(Optional FileName As Object = Nothing, Optional FileFormat As Object = Nothing)
            Dim strFile As String = If(FileName Is Nothing, FullName, CStr(FileName))
            Dim strText As String = m_main.Text.Replace(vbCr, vbCrLf).Replace(ChrW(11), vbLf)
            If FileFormat IsNot Nothing AndAlso CInt(FileFormat) = WdSaveFormat.wdFormatHTML Then
                Dim sb As New StringBuilder("<html><head><meta charset=""utf-8""></head><body>" & vbCrLf & "<p>")
                ' 図は <名前>_files/imageNNN.<拡張子> に書き出して <img> で指す
                Dim strDir As String = IO.Path.GetFileNameWithoutExtension(strFile) & "_files"
                Dim strFolder As String = IO.Path.GetDirectoryName(IO.Path.GetFullPath(strFile))
                Dim intImg As Integer = 0
                Dim strBody As String = m_main.Text.TrimEnd(ChrW(13))
                For i As Integer = 0 To strBody.Length - 1
                    Select Case strBody(i)
                        Case ChrW(13) : sb.Append("</p>" & vbCrLf & "<p>")
                        Case ChrW(11) : sb.Append("<br>")
                        Case "&"c : sb.Append("&amp;")
                        Case "<"c : sb.Append("&lt;")
                        Case ">"c : sb.Append("&gt;")
                        Case Else
                            Dim shp As InlineShape = m_main.m_shapes.Find(Function(s) s.m_rng.m_start = i)
                            If shp Is Nothing Then
                                sb.Append(strBody(i))
                            Else
                                intImg += 1
                                Dim strImg As String = strDir & "/image" & intImg.ToString("000") & IO.Path.GetExtension(shp.FileName)
                                IO.Directory.CreateDirectory(IO.Path.Combine(strFolder, strDir))
                                IO.File.WriteAllBytes(IO.Path.Combine(strFolder, strImg), shp.m_data)
                                sb.Append("<img src=""").Append(strImg).Append(""">")
                            End If
                    End Select
                Next
                sb.Append("</p>" & vbCrLf & "</body></html>")
                strText = sb.ToString()
            End If
            IO.File.WriteAllText(strFile, strText, New UTF8Encoding(False))
            m_strFullName = strFile
            m_strName = IO.Path.GetFileName(strFile)
        End Sub

        Public Sub Close(Optional SaveChanges As Object = Nothing, Optional OriginalFormat As Object = Nothing, Optional RouteDocument As Object = Nothing)
            ' SaveChanges, OriginalFormat and RouteDocument are ignored. The document is only
            ' removed from Documents, never saved or prompted for, whereas Word saves or asks
            ' according to SaveChanges.
            If m_app.Documents.m_lst.Remove(Me) Then RaiseEvent Closed(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>文書のウィンドウ（文書一つにつき一つ）</summary>
    Public Class Window
        Private ReadOnly m_doc As Document
        Private ReadOnly m_sel As Selection
        Private ReadOnly m_pane As Pane

        ''' <summary>ホストのウィンドウ（Hwnd・Caption 用）</summary>
        Public Property HostForm As Windows.Forms.Form

        Public ReadOnly Property Hwnd As Integer
            Get
                ' Without a HostForm this returns 0, where Word always gives the handle of a real
                ' window.
                Return If(HostForm Is Nothing, 0, HostForm.Handle.ToInt32())
            End Get
        End Property

        Public ReadOnly Property Caption As String
            Get
                Return If(HostForm Is Nothing, m_doc.Name, HostForm.Text)
            End Get
        End Property

        ''' <summary>ホストが画面上の位置を返す（GetPoint 用）</summary>
        Public Property PointProvider As Func(Of Integer, Drawing.Rectangle)
        ''' <summary>ScrollIntoView/SetFocus をホストへ知らせる</summary>
        Public Event ScrollRequested(rng As Range)
        Public Event FocusRequested As EventHandler

        Friend Sub New(doc As Document)
            m_doc = doc
            m_sel = New Selection(Me, doc.m_main)
            m_pane = New Pane
        End Sub

        Public ReadOnly Property Document As Document
            Get
                Return m_doc
            End Get
        End Property

        Public ReadOnly Property Application As Application
            Get
                Return m_doc.m_app
            End Get
        End Property

        Public ReadOnly Property Selection As Selection
            Get
                Return m_sel
            End Get
        End Property

        Public ReadOnly Property ActivePane As Pane
            Get
                Return m_pane
            End Get
        End Property

        Public ReadOnly Property View As View
            Get
                Return m_pane.View
            End Get
        End Property

        Public ReadOnly Property Active As Boolean
            Get
                Return m_doc.m_app.Documents.m_lst.LastOrDefault() Is m_doc
            End Get
        End Property

        Public Sub ScrollIntoView(obj As Object, Optional Start As Object = Nothing)
            RaiseEvent ScrollRequested(TryCast(obj, Range))
        End Sub

        Public Sub SetFocus()
            RaiseEvent FocusRequested(Me, EventArgs.Empty)
        End Sub

        Public Sub Activate()
            Dim lst As List(Of Document) = m_doc.m_app.Documents.m_lst
            If lst.Remove(m_doc) Then lst.Add(m_doc)
        End Sub

        ''' <summary>範囲の画面上の位置（スクリーン座標）</summary>
        Public Sub GetPoint(ByRef ScreenPixelsLeft As Integer, ByRef ScreenPixelsTop As Integer,
                            ByRef ScreenPixelsWidth As Integer, ByRef ScreenPixelsHeight As Integer, obj As Object)
            Dim rc As Drawing.Rectangle = Drawing.Rectangle.Empty
            Dim rng As Range = TryCast(obj, Range)
            If PointProvider IsNot Nothing AndAlso rng IsNot Nothing Then rc = PointProvider(rng.Start)
            ScreenPixelsLeft = rc.Left
            ScreenPixelsTop = rc.Top
            ScreenPixelsWidth = rc.Width
            ScreenPixelsHeight = rc.Height
        End Sub
    End Class

    Public Class Pane
        Public ReadOnly Property View As New View
    End Class

    Public Class View
        Public Property Type As WdViewType = WdViewType.wdPrintView
        Public Property SeekView As WdSeekView = WdSeekView.wdSeekMainDocument
        Public Property SplitSpecial As WdSpecialPane = WdSpecialPane.wdPaneNone
    End Class

    ''' <summary>一文字分の書式</summary>
    Friend Structure CharFmt
        Public Name As String
        Public Size As Single
        Public ColorIndex As WdColorIndex
        Public Highlight As WdColorIndex
        Public Shading As WdColor
        Public Underline As WdUnderline
        Public UnderlineColor As WdColor
        Public Position As Integer

        Public Shared ReadOnly [Default] As New CharFmt With {.Name = "SimSun", .Size = 10.5, .ColorIndex = WdColorIndex.wdAuto,
            .Highlight = WdColorIndex.wdNoHighlight, .Shading = WdColor.wdColorAutomatic, .Underline = WdUnderline.wdUnderlineNone,
            .UnderlineColor = WdColor.wdColorAutomatic}
    End Structure

    ''' <summary>文字列・書式・その上の範囲（本文やヘッダーの一つ）</summary>
    Friend Class Story
        Friend ReadOnly m_doc As Document
        Private ReadOnly m_sb As New StringBuilder
        Friend ReadOnly m_fmt As New List(Of CharFmt)
        Private ReadOnly m_ranges As New List(Of WeakReference(Of Range))
        Friend ReadOnly m_shapes As New List(Of InlineShape)

        Friend Sub New(doc As Document)
            m_doc = doc
        End Sub

        Friend ReadOnly Property Length As Integer
            Get
                Return m_sb.Length
            End Get
        End Property

        Friend ReadOnly Property Text As String
            Get
                Return m_sb.ToString()
            End Get
        End Property

        Friend Function Substring(intStart As Integer, intEnd As Integer) As String
            Return m_sb.ToString(intStart, intEnd - intStart)
        End Function

        Friend Sub Track(rng As Range)
            If m_ranges.Count > 200 Then m_ranges.RemoveAll(Function(w) Not w.TryGetTarget(Nothing))
            m_ranges.Add(New WeakReference(Of Range)(rng))
        End Sub

        ''' <summary>[intStart, intEnd) を strNew に置き換え、他の範囲の位置をずらす</summary>
        Friend Sub Replace(intStart As Integer, intEnd As Integer, strNew As String, Optional fmts As IList(Of CharFmt) = Nothing)
            m_shapes.RemoveAll(Function(s) s.m_rng.m_start >= intStart AndAlso s.m_rng.m_start < intEnd)
            Dim fmt As CharFmt = If(intStart > 0, m_fmt(intStart - 1), If(m_fmt.Count > 0, m_fmt(0), CharFmt.Default))
            If intEnd > intStart AndAlso intStart < m_fmt.Count Then fmt = m_fmt(intStart)
            m_sb.Remove(intStart, intEnd - intStart)
            m_fmt.RemoveRange(intStart, intEnd - intStart)
            m_sb.Insert(intStart, strNew)
            If fmts Is Nothing Then
                m_fmt.InsertRange(intStart, Enumerable.Repeat(fmt, strNew.Length))
            Else
                m_fmt.InsertRange(intStart, fmts)
            End If
            Dim intDelta As Integer = strNew.Length - (intEnd - intStart)
            Dim intNewEnd As Integer = intStart + strNew.Length
            For Each w As WeakReference(Of Range) In m_ranges
                Dim rng As Range = Nothing
                If w.TryGetTarget(rng) Then
                    rng.m_start = Shift(rng.m_start, intStart, intEnd, intNewEnd, intDelta)
                    rng.m_end = Math.Max(rng.m_start, Shift(rng.m_end, intStart, intEnd, intNewEnd, intDelta))
                End If
            Next
            m_doc.OnChanged()
        End Sub

        Private Shared Function Shift(intPos As Integer, intStart As Integer, intEnd As Integer, intNewEnd As Integer, intDelta As Integer) As Integer
            If intPos >= intEnd AndAlso intPos > intStart Then Return intPos + intDelta
            If intPos > intStart Then Return Math.Min(intPos, intNewEnd)
            Return intPos
        End Function

        Friend Sub SetFmt(intStart As Integer, intEnd As Integer, act As Action(Of CharFmt()))
            Dim a(0) As CharFmt
            For i As Integer = intStart To intEnd - 1
                a(0) = m_fmt(i)
                act(a)
                m_fmt(i) = a(0)
            Next
            If intEnd > intStart Then m_doc.OnChanged()
        End Sub

        ''' <summary>範囲の書式値（揃っていなければ wdUndefined）</summary>
        Friend Function GetFmt(Of T)(intStart As Integer, intEnd As Integer, fn As Func(Of CharFmt, T), undef As T) As T
            If m_fmt.Count = 0 Then Return fn(CharFmt.Default)
            If intEnd <= intStart Then Return fn(m_fmt(Math.Min(intStart, m_fmt.Count - 1)))
            Dim v As T = fn(m_fmt(intStart))
            For i As Integer = intStart + 1 To intEnd - 1
                If Not Object.Equals(fn(m_fmt(i)), v) Then Return undef
            Next
            Return v
        End Function

        ''' <summary>pos の後の段落の先頭</summary>
        Friend Function NextPara(intPos As Integer) As Integer
            Dim i As Integer = Text.IndexOf(vbCr, Math.Min(intPos, Length))
            Return If(i < 0, Length, i + 1)
        End Function

        ''' <summary>pos の前の段落の先頭（pos が段落の先頭なら前の段落の先頭）</summary>
        Friend Function PrevPara(intPos As Integer) As Integer
            If intPos <= 1 Then Return 0
            Return Text.LastIndexOf(vbCr, intPos - 2) + 1
        End Function

        ''' <summary>ファイルの文字列（.docx は本文の段落、他は UTF-8 テキスト）を vbCr 段落で読む。
        ''' lstPics があれば .docx の行内の図を一文字 ChrW(1) とし、その位置・部品名・中身を加える</summary>
        Friend Shared Function ReadText(strFile As String, Optional lstPics As List(Of Tuple(Of Integer, String, Byte())) = Nothing) As String
            Dim strText As String
            If IO.Path.GetExtension(strFile).ToLower() = ".docx" Then
                Using zip As IO.Compression.ZipArchive = IO.Compression.ZipFile.OpenRead(strFile)
                    Dim xd As Xml.Linq.XDocument
                    Using st As IO.Stream = zip.GetEntry("word/document.xml").Open()
                        xd = Xml.Linq.XDocument.Load(st)
                    End Using
                    Dim sb As New StringBuilder
                    For Each p As Xml.Linq.XElement In xd.Descendants().Where(Function(e) e.Name.LocalName = "p")
                        For Each e As Xml.Linq.XElement In p.Descendants()
                            Select Case e.Name.LocalName
                                Case "t" : sb.Append(e.Value)
                                Case "tab" : sb.Append(vbTab)
                                Case "br", "cr" : sb.Append(ChrW(11))
                                Case "drawing"
                                    ' wp:inline の a:blip r:embed → word/_rels/document.xml.rels → 画像の部品
                                    Dim blip As Xml.Linq.XElement = e.Descendants().FirstOrDefault(Function(x) x.Name.LocalName = "blip")
                                    If lstPics Is Nothing OrElse blip Is Nothing OrElse Not e.Elements().Any(Function(x) x.Name.LocalName = "inline") Then Continue For
                                    Dim strId As String = blip.Attributes().First(Function(a) a.Name.LocalName = "embed").Value
                                    Dim strPart As String
                                    Using st As IO.Stream = zip.GetEntry("word/_rels/document.xml.rels").Open()
                                        strPart = "word/" & Xml.Linq.XDocument.Load(st).Root.Elements().First(Function(r) r.Attribute("Id").Value = strId).Attribute("Target").Value
                                    End Using
                                    Using st As IO.Stream = zip.GetEntry(strPart).Open(), ms As New IO.MemoryStream
                                        st.CopyTo(ms)
                                        lstPics.Add(Tuple.Create(sb.Length, strPart, ms.ToArray()))
                                    End Using
                                    sb.Append(ChrW(1))
                            End Select
                        Next
                        sb.Append(vbCr)
                    Next
                    strText = sb.ToString()
                End Using
            Else
                strText = IO.File.ReadAllText(strFile, Encoding.UTF8).Replace(vbCrLf, vbCr).Replace(vbLf, vbCr)
            End If
            If Not strText.EndsWith(vbCr) Then strText &= vbCr
            Return strText.Substring(0, strText.Length - 1)
        End Function
    End Class

    ''' <summary>文書の一続きの範囲。文書が編集されると位置が追従する</summary>
    Public Class Range
        Friend ReadOnly m_story As Story
        Friend m_start As Integer
        Friend m_end As Integer
        Private m_find As Find

        Friend Sub New(story As Story, intStart As Integer, intEnd As Integer)
            m_story = story
            SetRange(intStart, intEnd)
            story.Track(Me)
        End Sub

        Public ReadOnly Property Document As Document
            Get
                Return m_story.m_doc
            End Get
        End Property

        Public ReadOnly Property Application As Application
            Get
                Return m_story.m_doc.m_app
            End Get
        End Property

        Public Property Start As Integer
            Get
                Return m_start
            End Get
            Set(value As Integer)
                m_start = Clamp(value)
                If m_end < m_start Then m_end = m_start
            End Set
        End Property

        Public Property [End] As Integer
            Get
                Return m_end
            End Get
            Set(value As Integer)
                m_end = Clamp(value)
                If m_start > m_end Then m_start = m_end
            End Set
        End Property

        Private Function Clamp(intPos As Integer) As Integer
            Return Math.Max(0, Math.Min(intPos, m_story.Length))
        End Function

        Public Sub SetRange(Start As Integer, [End] As Integer)
            m_start = Clamp(Math.Min(Start, [End]))
            m_end = Clamp(Math.Max(Start, [End]))
        End Sub

        Public Overridable Property Text As String
            Get
                Return m_story.Substring(m_start, m_end)
            End Get
            Set(value As String)
                ' Word は CR LF を一つの段落記号にする
                value = If(value, "").Replace(vbCrLf, vbCr)
                Dim intStart As Integer = m_start
                m_story.Replace(m_start, m_end, If(value, ""))
                SetRange(intStart, intStart + If(value, "").Length)
            End Set
        End Property

        Public Function Duplicate() As Range
            Return New Range(m_story, m_start, m_end)
        End Function

        Public ReadOnly Property Find As Find
            Get
                If m_find Is Nothing Then m_find = New Find(Me)
                Return m_find
            End Get
        End Property

        ''' <summary>本文の範囲を選択する。ヘッダーの範囲の選択は本文の選択を動かさない（本文に戻ると元の選択のまま）。</summary>
        Public Overridable Sub [Select]()
            Dim sel As Selection = m_story.m_doc.ActiveWindow.Selection
            If sel.m_story Is m_story Then sel.SetRange(m_start, m_end)
        End Sub

        Public Sub Collapse(Optional Direction As Object = Nothing)
            If Direction IsNot Nothing AndAlso CInt(Direction) = WdCollapseDirection.wdCollapseEnd Then
                m_start = m_end
            Else
                m_end = m_start
            End If
        End Sub

        Public Sub InsertBefore(Text As String)
            InsertAt(m_start, Text)
        End Sub

        Public Sub InsertAfter(Text As String)
            InsertAt(m_end, Text)
        End Sub

        Private Sub InsertAt(intPos As Integer, Text As String)
            Text = Text.Replace(vbCrLf, vbCr)
            Dim intStart As Integer = m_start
            Dim intEnd As Integer = m_end
            m_story.Replace(intPos, intPos, Text)
            SetRange(intStart, intEnd + Text.Length)
        End Sub

        Public Sub InsertParagraphAfter()
            InsertAfter(vbCr)
        End Sub

        Public Sub InsertParagraphBefore()
            InsertBefore(vbCr)
        End Sub

        Public Sub InsertParagraph()
            Text = vbCr
        End Sub

        ''' <summary>改ページ・セクション区切り（プレーン文書では段落区切り）</summary>
        Public Sub InsertBreak(Optional Type As Object = Nothing)
            Text = vbCr
            Collapse(WdCollapseDirection.wdCollapseEnd)
        End Sub

        Public Sub Delete(Optional Unit As Object = Nothing, Optional Count As Object = Nothing)
            ' Unit and Count are ignored. A collapsed range removes the one character after it,
            ' and any other range removes its own text. Word instead deletes Count units of the
            ' given Unit.
            If m_end = m_start AndAlso m_end < m_story.Length Then m_end += 1
            Text = ""
        End Sub

        ''' <summary>単位一つ分、先（負なら前）の位置</summary>
        Private Function StepPos(intPos As Integer, unit As Integer, blnForward As Boolean) As Integer
            Select Case unit
                Case WdUnits.wdParagraph
                    Return If(blnForward, m_story.NextPara(intPos), m_story.PrevPara(intPos))
                Case WdUnits.wdStory, WdUnits.wdSection
                    Return If(blnForward, m_story.Length, 0)
                Case Else
                    ' Every other unit, including wdWord, wdSentence and wdLine, steps by a single
                    ' character here, whereas Word moves by whole words, sentences or lines.
                    Return Clamp(intPos + If(blnForward, 1, -1))
            End Select
        End Function

        Private Function MovePos(ByRef intPos As Integer, Unit As Object, Count As Object) As Integer
            Dim intUnit As Integer = If(Unit Is Nothing, WdUnits.wdCharacter, CInt(Unit))
            Dim intCount As Integer = If(Count Is Nothing, 1, CInt(Count))
            Dim intMoved As Integer = 0
            For i As Integer = 1 To Math.Abs(intCount)
                Dim intNew As Integer = StepPos(intPos, intUnit, intCount > 0)
                If intNew = intPos Then Exit For
                intPos = intNew
                intMoved += 1
            Next
            Return If(intCount < 0, -intMoved, intMoved)
        End Function

        ''' <summary>
        ''' 端へ折り畳んで単位数だけ動かす。折り畳まれていない範囲の端が単位の境目にあれば、折り畳むことが一単位の移動になる。
        ''' </summary>
        Public Function Move(Optional Unit As Object = Nothing, Optional Count As Object = Nothing) As Integer
            Dim intCount As Integer = If(Count Is Nothing, 1, CInt(Count))
            Dim intPos As Integer = If(intCount < 0, m_start, m_end)
            Dim intRet As Integer = 0
            If m_start <> m_end AndAlso intCount <> 0 AndAlso
                (If(Unit Is Nothing, WdUnits.wdCharacter, CInt(Unit)) <> WdUnits.wdParagraph OrElse intPos = 0 OrElse m_story.Text(intPos - 1) = vbCr) Then
                intRet = Math.Sign(intCount)
                intCount -= intRet
            End If
            intRet += MovePos(intPos, Unit, intCount)
            SetRange(intPos, intPos)
            Return intRet
        End Function

        Public Function MoveStart(Optional Unit As Object = Nothing, Optional Count As Object = Nothing) As Integer
            Dim intPos As Integer = m_start
            Dim intRet As Integer = MovePos(intPos, Unit, Count)
            Start = intPos
            Return intRet
        End Function

        Public Function MoveEnd(Optional Unit As Object = Nothing, Optional Count As Object = Nothing) As Integer
            Dim intPos As Integer = m_end
            Dim intRet As Integer = MovePos(intPos, Unit, Count)
            [End] = intPos
            Return intRet
        End Function

        Public Function InRange(Range As Range) As Boolean
            Return Range IsNot Nothing AndAlso Range.m_story Is m_story AndAlso m_start >= Range.m_start AndAlso m_end <= Range.m_end
        End Function

        Public Function IsEqual(Range As Range) As Boolean
            Return Range IsNot Nothing AndAlso Range.m_story Is m_story AndAlso m_start = Range.m_start AndAlso m_end = Range.m_end
        End Function

        Public ReadOnly Property Font As Font
            Get
                Return New Font(Me)
            End Get
        End Property

        Public ReadOnly Property Shading As Shading
            Get
                Return New Shading(Me)
            End Get
        End Property

        Public Property HighlightColorIndex As WdColorIndex
            Get
                Return m_story.GetFmt(m_start, m_end, Function(f) f.Highlight, WdColorIndex.wdUndefined)
            End Get
            Set(value As WdColorIndex)
                m_story.SetFmt(m_start, m_end, Sub(a) a(0).Highlight = value)
            End Set
        End Property

        Public Property Underline As WdUnderline
            Get
                Return m_story.GetFmt(m_start, m_end, Function(f) f.Underline, CType(WdConstants.wdUndefined, WdUnderline))
            End Get
            Set(value As WdUnderline)
                m_story.SetFmt(m_start, m_end, Sub(a) a(0).Underline = value)
            End Set
        End Property

        ''' <summary>書式付きテキスト（設定するとこの範囲を置き換える）</summary>
        Public Property FormattedText As Range
            Get
                Return Duplicate()
            End Get
            Set(value As Range)
                Dim intStart As Integer = m_start
                Dim strNew As String = value.Text
                m_story.Replace(m_start, m_end, strNew, value.m_story.m_fmt.GetRange(value.m_start, strNew.Length).ToArray())
                SetRange(intStart, intStart + strNew.Length)
            End Set
        End Property

        Public ReadOnly Property Paragraphs As Paragraphs
            Get
                Return New Paragraphs(Me)
            End Get
        End Property

        ''' <summary>
        ''' Each Range object holds its own ParagraphFormat that is not tied to the text. Setting
        ''' LineSpacingRule therefore changes nothing in the document, and a new Range over the same
        ''' paragraph reads the default again. In Word, the setting applies to the paragraphs in the
        ''' range.
        ''' </summary>
        Public ReadOnly Property ParagraphFormat As New ParagraphFormat

        Public ReadOnly Property ListFormat As New ListFormat

        Public ReadOnly Property Fields As Fields
            Get
                Return New Fields
            End Get
        End Property

        Public ReadOnly Property Sections As Sections
            Get
                Return m_story.m_doc.Sections
            End Get
        End Property

        Public ReadOnly Property InlineShapes As InlineShapes
            Get
                Return New InlineShapes(Me)
            End Get
        End Property

        ''' <summary>wdActiveEndPageNumber(3) などの情報（ページのない文書では 1 ページ目）</summary>
        Public ReadOnly Property Information(Type As Integer) As Object
            Get
                Return If(Type = 1 OrElse Type = 3, 1, 0)
            End Get
        End Property

        ''' <summary>範囲の WordprocessingML（段落とテキストと図、文書の設定）</summary>
        Public ReadOnly Property WordOpenXML As String
            Get
                ' Only paragraph text, line breaks, inline picture runs and the
                ' picture-compression setting are written. Character formatting such as font,
                ' colour, highlight, shading and underline is left out, unlike Word's WordOpenXML,
                ' which also carries run properties, styles and relationships.
                Dim sb As New StringBuilder("<?xml version=""1.0"" standalone=""yes""?><pkg:package xmlns:pkg=""http://schemas.microsoft.com/office/2006/xmlPackage""><pkg:part pkg:name=""/word/document.xml""><pkg:xmlData><w:document xmlns:w=""http://schemas.openxmlformats.org/wordprocessingml/2006/main"" xmlns:wp=""http://schemas.openxmlformats.org/drawingml/2006/wordprocessingDrawing"" xmlns:a=""http://schemas.openxmlformats.org/drawingml/2006/main"" xmlns:pic=""http://schemas.openxmlformats.org/drawingml/2006/picture""><w:body>")
                Dim intPos As Integer = m_start
                For Each strPara As String In Text.TrimEnd(ChrW(13)).Split(ChrW(13))
                    sb.Append("<w:p><w:r>")
                    Dim parts As String() = strPara.Split(ChrW(11))
                    For i As Integer = 0 To parts.Length - 1
                        If i > 0 Then sb.Append("<w:br/>")
                        ' 図の文字 ChrW(1) は Word と同じく図の run（w:drawing）にする
                        Dim texts As String() = parts(i).Split(ChrW(1))
                        For j As Integer = 0 To texts.Length - 1
                            If j > 0 Then sb.Append("</w:r>").Append(DrawingXml(intPos - 1)).Append("<w:r>")
                            sb.Append("<w:t xml:space=""preserve"">").Append(Security.SecurityElement.Escape(texts(j))).Append("</w:t>")
                            intPos += texts(j).Length + 1
                        Next
                    Next
                    sb.Append("</w:r></w:p>")
                Next
                sb.Append("</w:body></w:document></pkg:xmlData></pkg:part>")
                ' 文書の設定（settings.xml）の部分
                sb.Append("<pkg:part pkg:name=""/word/settings.xml""><pkg:xmlData><w:settings xmlns:w=""http://schemas.openxmlformats.org/wordprocessingml/2006/main"">")
                If m_story.m_doc.DoNotAutoCompressPictures Then sb.Append("<w:doNotAutoCompressPictures/>")
                sb.Append("</w:settings></pkg:xmlData></pkg:part></pkg:package>")
                Return sb.ToString()
            End Get
        End Property

        ''' <summary>
        ''' 位置 intPos の図の run（w:drawing の wp:inline、大きさは EMU で 1pt = 12700）。図のデータは含めないので
        ''' a:blip は部分を指さない。図のない位置には何も書かない。
        ''' </summary>
        Private Function DrawingXml(intPos As Integer) As String
            Dim shp As InlineShape = m_story.m_shapes.FirstOrDefault(Function(s) s.m_rng.m_start = intPos)
            If shp Is Nothing Then Return ""
            Dim strExt As String = String.Format("cx=""{0}"" cy=""{1}""", CLng(shp.Width * 12700), CLng(shp.Height * 12700))
            Return String.Format("<w:r><w:drawing><wp:inline distT=""0"" distB=""0"" distL=""0"" distR=""0""><wp:extent {0}/><wp:docPr id=""{1}"" name=""图片 {1}""/>" &
                "<a:graphic><a:graphicData uri=""http://schemas.openxmlformats.org/drawingml/2006/picture""><pic:pic><pic:nvPicPr><pic:cNvPr id=""0"" name=""{2}""/><pic:cNvPicPr/></pic:nvPicPr>" &
                "<pic:blipFill><a:blip/><a:stretch><a:fillRect/></a:stretch></pic:blipFill><pic:spPr><a:xfrm><a:off x=""0"" y=""0""/><a:ext {0}/></a:xfrm><a:prstGeom prst=""rect""><a:avLst/></a:prstGeom></pic:spPr>" &
                "</pic:pic></a:graphicData></a:graphic></wp:inline></w:drawing></w:r>", strExt, m_story.m_shapes.IndexOf(shp) + 1, Security.SecurityElement.Escape(IO.Path.GetFileName(shp.FileName)))
        End Function

        Public Sub Copy()
            ' The copy goes to a shared field of Application rather than to the Windows clipboard
            ' as in Word, so only Paste in this process can see it.
            Dim clip As New Story(m_story.m_doc)
            clip.Replace(0, 0, Text, m_story.m_fmt.GetRange(m_start, m_end - m_start).ToArray())
            Application.m_clip = clip
        End Sub

        Public Sub Paste()
            If Application.m_clip Is Nothing Then Return
            FormattedText = New Range(Application.m_clip, 0, Application.m_clip.Length)
            Collapse(WdCollapseDirection.wdCollapseEnd)
        End Sub

        Public Sub WholeStory()
            SetRange(0, m_story.Length)
        End Sub
    End Class

    ''' <summary>ウィンドウの選択範囲</summary>
    Public Class Selection
        Inherits Range
        Private ReadOnly m_win As Window

        ''' <summary>選択範囲が動いた（Tools.Word.Document.SelectionChange へ）</summary>
        Public Event Changed As EventHandler

        Friend Sub New(win As Window, story As Story)
            MyBase.New(story, 0, 0)
            m_win = win
        End Sub

        Public ReadOnly Property Range As Range
            Get
                Return Duplicate()
            End Get
        End Property

        Public Overrides Sub [Select]()
        End Sub

        ''' <summary>
        ''' As in Word: with nothing selected, Selection.Text is the character after the insertion point ("" at the
        ''' end of the story); Range.Text of a collapsed range stays "". Setting it is Range's.
        ''' </summary>
        Public Overrides Property Text As String
            Get
                If m_start = m_end Then Return m_story.Substring(m_start, Math.Min(m_start + 1, m_story.Length))
                Return MyBase.Text
            End Get
            Set(value As String)
                MyBase.Text = value
            End Set
        End Property

        ''' <summary>ホストまたはコードが選択を変えたとき</summary>
        Public Shadows Sub SetRange(Start As Integer, [End] As Integer)
            Dim blnChanged As Boolean = (Start <> m_start OrElse [End] <> m_end)
            MyBase.SetRange(Start, [End])
            If blnChanged Then RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Public Sub TypeText(Text As String)
            Me.Text = Text.Replace(vbLf, ChrW(11))
            Collapse(WdCollapseDirection.wdCollapseEnd)
        End Sub

        ''' <summary>
        ''' This is empty here, while Word's ClearFormatting removes the selection's character and
        ''' paragraph formatting.
        ''' </summary>
        Public Sub ClearFormatting()
        End Sub

        Private Shared m_fmtCopied As CharFmt? = Nothing

        Public Sub CopyFormat()
            m_fmtCopied = m_story.GetFmt(m_start, m_start + 1, Function(f) f, CharFmt.Default)
        End Sub

        Public Sub PasteFormat()
            If m_fmtCopied.HasValue Then m_story.SetFmt(m_start, m_end, Sub(a) a(0) = m_fmtCopied.Value)
        End Sub

        ''' <summary>HTML をコピーした後（アドインの WebBrowser など）はクリップボードのテキストを貼り付ける（段落は vbCr）</summary>
        Public Sub PasteAndFormat(Type As WdRecoveryType)
            ' Type is ignored. When HTML is on the clipboard, only its plain text is inserted, so
            ' the formatting Word would keep is lost. Without HTML, the in-process copy from
            ' Range.Copy is pasted instead.
            If Not Windows.Forms.Clipboard.ContainsData(Windows.Forms.DataFormats.Html) Then
                Paste()
                Return
            End If
            Text = Windows.Forms.Clipboard.GetText().Replace(vbCrLf, vbCr).Replace(vbLf, vbCr)
            Collapse(WdCollapseDirection.wdCollapseEnd)
        End Sub

        Public Sub InsertFile(FileName As String, Optional Range As Object = Nothing, Optional ConfirmConversions As Object = Nothing,
                              Optional Link As Object = Nothing, Optional Attachment As Object = Nothing)
            ' Range, ConfirmConversions, Link and Attachment are ignored, and the file's text
            ' replaces the selection. A .docx contributes only its paragraph text and inline
            ' pictures, without formatting, whereas Word keeps the file's formatting and honours
            ' these options.
            Dim lstPics As New List(Of Tuple(Of Integer, String, Byte()))
            Text = Story.ReadText(FileName, lstPics)
            ' .docx の行内の図は InlineShape として置く
            For Each pic As Tuple(Of Integer, String, Byte()) In lstPics
                m_story.m_shapes.Add(New InlineShape(New Range(m_story, m_start + pic.Item1, m_start + pic.Item1 + 1), pic.Item2, pic.Item3))
            Next
            Collapse(WdCollapseDirection.wdCollapseEnd)
        End Sub

        ''' <summary>wdGoToPage(1)/wdGoToSection(0) の先頭へ（ページのない文書では文書の先頭）</summary>
        Public Function [GoTo](Optional What As Object = Nothing, Optional Which As Object = Nothing,
                               Optional Count As Object = Nothing, Optional Name As Object = Nothing) As Range
            SetRange(0, 0)
            Return Duplicate()
        End Function
    End Class

    Public Class Find
        Private ReadOnly m_rng As Range
        Private m_lastStart As Integer = -1
        Private m_lastEnd As Integer = -1

        Friend Sub New(rng As Range)
            m_rng = rng
        End Sub

        Public Property Text As String = ""
        Public Property Forward As Boolean = True
        Public Property Wrap As WdFindWrap = WdFindWrap.wdFindStop
        Public Property MatchPrefix As Boolean = False
        Public ReadOnly Property Replacement As New Replacement

        ''' <summary>^p ^l ^t ^^ を文字に直す</summary>
        Private Shared Function Special(str As String) As String
            ' Only ^p, ^l, ^t and ^^ are translated. Word's other special codes are searched here
            ' as literal text.
            Return If(str, "").Replace("^^", ChrW(0)).Replace("^p", vbCr).Replace("^l", ChrW(11)).Replace("^t", vbTab).Replace(ChrW(0), "^")
        End Function

        Private Function IsMatch(strAll As String, i As Integer) As Boolean
            If Not MatchPrefix OrElse i = 0 Then Return True
            Dim c As Char = strAll(i - 1)
            Return Not Char.IsLetterOrDigit(c)
        End Function

        ''' <summary>[intFrom, intTo) で探す</summary>
        Private Function Search(strAll As String, strFind As String, intFrom As Integer, intTo As Integer) As Integer
            If Forward Then
                Dim i As Integer = intFrom
                Do
                    i = strAll.IndexOf(strFind, i, StringComparison.Ordinal)
                    If i < 0 OrElse i + strFind.Length > intTo Then Return -1
                    If IsMatch(strAll, i) Then Return i
                    i += 1
                Loop
            Else
                Dim i As Integer = intTo - strFind.Length
                Do
                    If i < intFrom Then Return -1
                    i = strAll.LastIndexOf(strFind, i, StringComparison.Ordinal)
                    If i < intFrom Then Return -1
                    If IsMatch(strAll, i) Then Return i
                    i -= 1
                Loop
            End If
        End Function

        ''' <summary>
        ''' 範囲内を探す。見つかると範囲はその文字列になる。前回の一致の範囲からは、その後（前）を文書の端まで探す。
        ''' Replace:=wdReplaceAll は範囲内の全てを置き換える。
        ''' </summary>
        Public Function Execute(Optional FindText As Object = Nothing, Optional MatchCase As Object = Nothing,
                                Optional MatchWholeWord As Object = Nothing, Optional MatchWildcards As Object = Nothing,
                                Optional MatchSoundsLike As Object = Nothing, Optional MatchAllWordForms As Object = Nothing,
                                Optional Forward As Object = Nothing, Optional Wrap As Object = Nothing, Optional Format As Object = Nothing,
                                Optional ReplaceWith As Object = Nothing, Optional Replace As Object = Nothing) As Boolean
            ' Matching is always ordinal and case-sensitive. MatchCase, MatchWholeWord,
            ' MatchWildcards, MatchSoundsLike, MatchAllWordForms and Format are ignored, whereas
            ' Word matches case-insensitively unless MatchCase is set.
            If FindText IsNot Nothing Then Me.Text = CStr(FindText)
            If Forward IsNot Nothing Then Me.Forward = CBool(Forward)
            If Wrap IsNot Nothing Then Me.Wrap = CType(Wrap, WdFindWrap)
            If ReplaceWith IsNot Nothing Then Replacement.Text = CStr(ReplaceWith)
            Dim intReplace As Integer = If(Replace Is Nothing, WdReplace.wdReplaceNone, CInt(Replace))
            Dim strFind As String = Special(Me.Text)
            If strFind = "" Then Return False
            Dim story As Story = m_rng.m_story
            Dim strNew As String = Special(Replacement.Text)

            If intReplace = WdReplace.wdReplaceAll Then
                Dim intFrom As Integer = m_rng.Start
                Dim intTo As Integer = If(m_rng.Start = m_rng.End, story.Length, m_rng.End)
                Dim blnFound As Boolean = False
                Dim saveForward As Boolean = Me.Forward
                Me.Forward = True
                Do
                    Dim i As Integer = Search(story.Text, strFind, intFrom, intTo)
                    If i < 0 Then Exit Do
                    blnFound = True
                    story.Replace(i, i + strFind.Length, strNew)
                    intTo += strNew.Length - strFind.Length
                    intFrom = i + strNew.Length
                Loop
                Me.Forward = saveForward
                Return blnFound
            End If

            Dim intS As Integer, intE As Integer
            If m_rng.Start = m_lastStart AndAlso m_rng.End = m_lastEnd Then
                If Me.Forward Then intS = m_rng.End : intE = story.Length Else intS = 0 : intE = m_rng.Start
            ElseIf m_rng.Start = m_rng.End Then
                If Me.Forward Then intS = m_rng.Start : intE = story.Length Else intS = 0 : intE = m_rng.Start
            Else
                intS = m_rng.Start : intE = m_rng.End
            End If
            Dim intHit As Integer = Search(story.Text, strFind, intS, intE)
            ' Only wdFindContinue starts this second search, so wdFindAsk behaves like wdFindStop
            ' here. Word would instead ask the user whether to continue from the other end.
            If intHit < 0 AndAlso Me.Wrap = WdFindWrap.wdFindContinue Then
                intHit = Search(story.Text, strFind, 0, story.Length)
            End If
            If intHit < 0 Then Return False
            If intReplace = WdReplace.wdReplaceOne Then
                story.Replace(intHit, intHit + strFind.Length, strNew)
                m_rng.SetRange(intHit, intHit + strNew.Length)
            Else
                m_rng.SetRange(intHit, intHit + strFind.Length)
            End If
            m_lastStart = m_rng.Start
            m_lastEnd = m_rng.End
            Return True
        End Function
    End Class

    Public Class Replacement
        Public Property Text As String = ""
    End Class

    Public Class Font
        Private ReadOnly m_rng As Range

        Friend Sub New(rng As Range)
            m_rng = rng
        End Sub

        Private Function GetV(Of T)(fn As Func(Of CharFmt, T), undef As T) As T
            Return m_rng.m_story.GetFmt(m_rng.m_start, m_rng.m_end, fn, undef)
        End Function

        Private Sub SetV(act As Action(Of CharFmt()))
            m_rng.m_story.SetFmt(m_rng.m_start, m_rng.m_end, act)
        End Sub

        Public Property Name As String
            Get
                Return GetV(Function(f) f.Name, "")
            End Get
            Set(value As String)
                SetV(Sub(a) a(0).Name = value)
            End Set
        End Property

        Public Property Size As Single
            Get
                Return GetV(Function(f) f.Size, CSng(WdConstants.wdUndefined))
            End Get
            Set(value As Single)
                SetV(Sub(a) a(0).Size = value)
            End Set
        End Property

        Public Property ColorIndex As WdColorIndex
            Get
                Return GetV(Function(f) f.ColorIndex, WdColorIndex.wdUndefined)
            End Get
            Set(value As WdColorIndex)
                SetV(Sub(a) a(0).ColorIndex = value)
            End Set
        End Property

        ''' <summary>
        ''' Color is read-only here and is derived from ColorIndex through IndexColor. In Word,
        ''' Font.Color can also be set and can hold any RGB value.
        ''' </summary>
        Public ReadOnly Property Color As WdColor
            Get
                Dim idx As WdColorIndex = ColorIndex
                If idx = WdColorIndex.wdAuto Then Return WdColor.wdColorAutomatic
                If idx = WdColorIndex.wdUndefined Then Return WdColor.wdUndefined
                Dim c As Drawing.Color = Document.IndexColor(idx)
                Return CType(c.R Or (CInt(c.G) << 8) Or (CInt(c.B) << 16), WdColor)
            End Get
        End Property

        Public Property UnderlineColor As WdColor
            Get
                Return GetV(Function(f) f.UnderlineColor, WdColor.wdUndefined)
            End Get
            Set(value As WdColor)
                SetV(Sub(a) a(0).UnderlineColor = value)
            End Set
        End Property

        Public Property Position As Integer
            Get
                Return GetV(Function(f) f.Position, WdConstants.wdUndefined)
            End Get
            Set(value As Integer)
                SetV(Sub(a) a(0).Position = value)
            End Set
        End Property
    End Class

    Public Class Shading
        Private ReadOnly m_rng As Range

        Friend Sub New(rng As Range)
            m_rng = rng
        End Sub

        Public Property BackgroundPatternColor As WdColor
            Get
                Return m_rng.m_story.GetFmt(m_rng.m_start, m_rng.m_end, Function(f) f.Shading, WdColor.wdUndefined)
            End Get
            Set(value As WdColor)
                m_rng.m_story.SetFmt(m_rng.m_start, m_rng.m_end, Sub(a) a(0).Shading = value)
            End Set
        End Property
    End Class

    Public Class Paragraph
        Private ReadOnly m_rng As Range

        Friend Sub New(rng As Range)
            m_rng = rng
        End Sub

        Public ReadOnly Property Range As Range
            Get
                Return m_rng
            End Get
        End Property
    End Class

    ''' <summary>範囲にかかる段落</summary>
    Public Class Paragraphs
        Implements IEnumerable
        Private ReadOnly m_lst As New List(Of Paragraph)

        Friend Sub New(rng As Range)
            Dim story As Story = rng.m_story
            Dim intPos As Integer = story.PrevPara(rng.Start + 1)
            Do
                Dim intNext As Integer = story.NextPara(intPos)
                m_lst.Add(New Paragraph(New Range(story, intPos, intNext)))
                intPos = intNext
            Loop While intPos < rng.End AndAlso intPos < story.Length
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_lst.Count
            End Get
        End Property

        Public ReadOnly Property First As Paragraph
            Get
                Return m_lst(0)
            End Get
        End Property

        Public ReadOnly Property Last As Paragraph
            Get
                Return m_lst(m_lst.Count - 1)
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Integer) As Paragraph
            Get
                Return m_lst(Index - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_lst.GetEnumerator()
        End Function
    End Class

    Public Class ParagraphFormat
        Public Property LineSpacingRule As WdLineSpacing = WdLineSpacing.wdLineSpaceSingle
    End Class

    ''' <summary>自動番号（プレーン文書にはないので空）</summary>
    Public Class ListFormat
        Public ReadOnly Property ListString As String = ""
        Public Sub RemoveNumbers(Optional NumberType As Object = Nothing)
        End Sub
    End Class

    ''' <summary>フィールド（プレーン文書にはないので常に空）</summary>
    Public Class Fields
        Implements IEnumerable
        Public ReadOnly Property Count As Integer = 0
        Default Public ReadOnly Property Item(index As Integer) As Field
            Get
                Return New Field() {}(index - 1)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return New Field() {}.GetEnumerator()
        End Function
    End Class

    Public Class Field
        Public ReadOnly Property Type As WdFieldType
        Public ReadOnly Property Result As Range
        Public Sub [Select]()
        End Sub
        Public Sub Unlink()
        End Sub
    End Class

    ''' <summary>図（一文字 ChrW(1) を占める）</summary>
    Public Class InlineShape
        Friend ReadOnly m_rng As Range
        Private ReadOnly m_strFile As String
        Private ReadOnly m_size As Drawing.SizeF
        ''' <summary>文書に入れた図の中身</summary>
        Friend ReadOnly m_data As Byte()

        ''' <summary>strFile の図（data があればその中身、strFile は .docx の部品名）</summary>
        Friend Sub New(rng As Range, strFile As String, Optional data As Byte() = Nothing)
            m_rng = rng
            m_strFile = strFile
            m_data = If(data, IO.File.ReadAllBytes(strFile))
            Using img As Drawing.Image = Drawing.Image.FromStream(New IO.MemoryStream(m_data))
                m_size = New Drawing.SizeF(img.Width * 72.0F / img.HorizontalResolution, img.Height * 72.0F / img.VerticalResolution)
            End Using
        End Sub

        ''' <summary>wdInlineShapePicture(3)</summary>
        Public ReadOnly Property Type As Integer = 3

        Public ReadOnly Property Range As Range
            Get
                Return m_rng.Duplicate()
            End Get
        End Property

        Public ReadOnly Property FileName As String
            Get
                Return m_strFile
            End Get
        End Property

        ''' <summary>
        ''' Setting Width or Height is ignored here, and both always report the image's own size in
        ''' points from its resolution. Word resizes the picture instead.
        ''' </summary>
        Public Property Width As Single
            Get
                Return m_size.Width
            End Get
            Set(value As Single)
            End Set
        End Property

        Public Property Height As Single
            Get
                Return m_size.Height
            End Get
            Set(value As Single)
            End Set
        End Property

        Public Sub Delete()
            m_rng.Text = ""
        End Sub
    End Class

    Public Class InlineShapes
        Implements IEnumerable
        Private ReadOnly m_rng As Range

        Friend Sub New(rng As Range)
            m_rng = rng
        End Sub

        Private Function List() As List(Of InlineShape)
            Return m_rng.m_story.m_shapes.Where(Function(s) s.m_rng.InRange(m_rng)).OrderBy(Function(s) s.m_rng.Start).ToList()
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return List().Count
            End Get
        End Property

        ''' <summary>範囲（省略時はこの範囲）の位置に図を置く</summary>
        Public Function AddPicture(FileName As String, Optional LinkToFile As Object = Nothing,
                                   Optional SaveWithDocument As Object = Nothing, Optional Range As Object = Nothing) As InlineShape
            ' LinkToFile and SaveWithDocument are ignored. The file's bytes are always read and
            ' kept with the shape, even where Word would only link to the file.
            Dim rng As Range = If(TryCast(Range, Range), m_rng).Duplicate()
            rng.Text = ChrW(1)
            Dim shp As New InlineShape(rng, FileName)
            m_rng.m_story.m_shapes.Add(shp)
            Return shp
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List().GetEnumerator()
        End Function
    End Class

    Public Class Table
    End Class

    ''' <summary>文書全体の一つのセクション</summary>
    Public Class Section
        Private ReadOnly m_doc As Document
        Private ReadOnly m_hf As HeadersFooters

        Friend Sub New(doc As Document)
            m_doc = doc
            m_hf = New HeadersFooters(doc)
        End Sub

        Public ReadOnly Property Range As Range
            Get
                Return m_doc.Content
            End Get
        End Property

        Public ReadOnly Property Headers As HeadersFooters
            Get
                Return m_hf
            End Get
        End Property
    End Class

    Public Class Sections
        Implements IEnumerable
        Private ReadOnly m_sec As Section

        Friend Sub New(sec As Section)
            m_sec = sec
        End Sub

        Public ReadOnly Property Count As Integer = 1

        Default Public ReadOnly Property Item(Index As Integer) As Section
            Get
                If Index <> 1 Then Throw New ArgumentOutOfRangeException(NameOf(Index))
                Return m_sec
            End Get
        End Property

        Public ReadOnly Property First As Section
            Get
                Return m_sec
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return New Section() {m_sec}.GetEnumerator()
        End Function
    End Class

    ''' <summary>セクションのヘッダー（主・先頭ページ・偶数ページ）、それぞれ別の文字列</summary>
    Public Class HeadersFooters
        Implements IEnumerable
        Private ReadOnly m_lst As New List(Of HeaderFooter)

        Friend Sub New(doc As Document)
            For i As Integer = 1 To 3
                m_lst.Add(New HeaderFooter(doc))
            Next
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_lst.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As WdHeaderFooterIndex) As HeaderFooter
            Get
                Return m_lst(Index - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_lst.GetEnumerator()
        End Function
    End Class

    Public Class HeaderFooter
        Private ReadOnly m_story As Story

        Friend Sub New(doc As Document)
            m_story = New Story(doc)
            m_story.Replace(0, 0, vbCr)
        End Sub

        Public ReadOnly Property Range As Range
            Get
                Return New Range(m_story, 0, m_story.Length)
            End Get
        End Property

        Public Property LinkToPrevious As Boolean = True
    End Class

    Public Enum WdConstants
        wdUndefined = 9999999
    End Enum

    Public Enum WdColor
        wdColorAutomatic = -16777216
        wdColorBlack = 0
        wdColorRed = 255
        wdColorYellow = 65535
        wdColorLime = 52377
        wdColorLightOrange = 39423
        wdColorAqua = 13421619
        wdColorLavender = 16751052
        wdColorLightGreen = 13434828
        wdColorLightTurquoise = 16777164
        wdColorPaleBlue = 16764057
        wdColorPink = 16711935
        wdColorPlum = 6697881
        wdColorSeaGreen = 6723891
        wdColorTurquoise = 16776960
        wdColorGray40 = 10066329
        wdColorLightBlue = 16737843
        wdColorRose = 13408767
        wdColorBlue = 16711680
        wdColorWhite = 16777215
        wdUndefined = 9999999
    End Enum

    Public Enum WdColorIndex
        wdAuto = 0
        wdNoHighlight = 0
        wdBlack = 1
        wdBlue = 2
        wdTurquoise = 3
        wdBrightGreen = 4
        wdPink = 5
        wdRed = 6
        wdYellow = 7
        wdWhite = 8
        wdDarkBlue = 9
        wdTeal = 10
        wdGreen = 11
        wdViolet = 12
        wdDarkRed = 13
        wdDarkYellow = 14
        wdGray50 = 15
        wdGray25 = 16
        wdUndefined = 9999999
    End Enum

    Public Enum WdCollapseDirection
        wdCollapseEnd = 0
        wdCollapseStart = 1
    End Enum

    Public Enum WdUnits
        wdCharacter = 1
        wdWord = 2
        wdSentence = 3
        wdParagraph = 4
        wdLine = 5
        wdStory = 6
        wdSection = 8
    End Enum

    Public Enum WdFindWrap
        wdFindStop = 0
        wdFindContinue = 1
        wdFindAsk = 2
    End Enum

    Public Enum WdReplace
        wdReplaceNone = 0
        wdReplaceOne = 1
        wdReplaceAll = 2
    End Enum

    Public Enum WdBreakType
        wdSectionBreakNextPage = 2
        wdPageBreak = 7
    End Enum

    Public Enum WdFieldType
        wdFieldSequence = 12
        wdFieldAutoNumOutline = 52
        wdFieldAutoNumLegal = 53
        wdFieldAutoNum = 54
    End Enum

    Public Enum WdHeaderFooterIndex
        wdHeaderFooterPrimary = 1
        wdHeaderFooterFirstPage = 2
        wdHeaderFooterEvenPages = 3
    End Enum

    Public Enum WdSeekView
        wdSeekMainDocument = 0
        wdSeekPrimaryHeader = 1
        wdSeekCurrentPageHeader = 9
    End Enum

    Public Enum WdViewType
        wdNormalView = 1
        wdPrintView = 3
    End Enum

    Public Enum WdAlertLevel
        wdAlertsAll = -1
        wdAlertsNone = 0
    End Enum

    Public Enum WdLineSpacing
        wdLineSpaceSingle = 0
    End Enum

    Public Enum WdRecoveryType
        wdFormatSurroundingFormattingWithEmphasis = 20
    End Enum

    Public Enum WdSaveFormat
        wdFormatHTML = 8
    End Enum

    Public Enum WdSaveOptions
        wdDoNotSaveChanges = 0
    End Enum

    Public Enum WdSpecialPane
        wdPaneNone = 0
    End Enum

    Public Enum WdUnderline
        wdUnderlineNone = 0
        wdUnderlineSingle = 1
    End Enum

End Namespace

' 代替部品（スタンドイン）: System.Windows.Forms.WebBrowser
'   Mono の WebBrowser には描画エンジンがなく、DocumentText を設定しても Document は Nothing のまま
'   （ExecCommand もクリップボードも使えない）。本コードが呼ぶメンバーだけを同じ名前空間のソースとして組み込み、
'   文書は HtmlDocument.vb の簡単な DOM に読む。描画エンジンは作らない：本文のテキストを読み取り専用の
'   TextBox に表示し、その選択を文書の選択とする。リンク（a 要素）の文字をクリックすると要素の Click が起きる。
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Namespace Global.System.Windows.Forms

    Public Class WebBrowser
        Inherits Control

        Private m_doc As HtmlDocument
        Private m_state As WebBrowserReadyState = WebBrowserReadyState.Uninitialized
        Private m_url As Uri
        ''' <summary>本文の表示</summary>
        Private ReadOnly m_txtView As TextBox
        Private m_objActiveX As Object

        Public Event DocumentCompleted As WebBrowserDocumentCompletedEventHandler
        Public Event Navigating As WebBrowserNavigatingEventHandler

        ''' <summary>
        ''' Stored only: no script runs in this stub, so setting it suppresses nothing, unlike the
        ''' real control's script error dialogs.
        ''' </summary>
        Public Property ScriptErrorsSuppressed As Boolean
        ''' <summary>描画エンジンの右クリックメニュー（ないので、表示には ContextMenuStrip だけが出る）</summary>
        Public Property IsWebBrowserContextMenuEnabled As Boolean = True
        ''' <summary>描画エンジンのショートカットキー（ないので使わない）</summary>
        Public Property WebBrowserShortcutsEnabled As Boolean = True

        ''' <summary>この代替部品の版（描画エンジンの版ではない）</summary>
        Public ReadOnly Property Version As Version = New Version(1, 0)

        Public Sub New()
            m_txtView = New TextBox() With {.Multiline = True, .ReadOnly = True, .HideSelection = False,
                                             .ScrollBars = ScrollBars.Vertical, .Dock = DockStyle.Fill,
                                             .BackColor = SystemColors.Window}
            Controls.Add(m_txtView)
            AddHandler m_txtView.MouseUp, Sub(s, e) TakeViewSelection()
            AddHandler m_txtView.KeyUp, Sub(s, e) TakeViewSelection()
            AddHandler m_txtView.MouseClick, AddressOf View_MouseClick
            AddHandler m_txtView.PreviewKeyDown, Sub(s, e) OnPreviewKeyDown(e)
            AddHandler m_txtView.GotFocus, Sub(s, e) OnGotFocus(e)
        End Sub

        Public ReadOnly Property Document As HtmlDocument
            Get
                Return m_doc
            End Get
        End Property

        Public ReadOnly Property ReadyState As WebBrowserReadyState
            Get
                Return m_state
            End Get
        End Property

        Public ReadOnly Property Url As Uri
            Get
                Return m_url
            End Get
        End Property

        ''' <summary>文書の HTML（読むと今の DOM を書き出す）。設定すると文書を読み込む</summary>
        Public Property DocumentText As String
            Get
                Return If(m_doc Is Nothing, "", m_doc.GetHtml())
            End Get
            Set(value As String)
                Load("" & value, New Uri("about:blank"), "utf-8")
            End Set
        End Property

        ''' <summary>
        ''' ActiveX の代わり：本コードの IOleObject 宣言（PatStoryCommon）を実装した WebBrowserOleObject
        ''' （このファイルと同じ代替部品、組み込む側の名前空間にある）
        ''' </summary>
        Public ReadOnly Property ActiveXInstance As Object
            Get
                If m_objActiveX Is Nothing Then
                    Dim t As Type = GetType(WebBrowser).Assembly.GetTypes().FirstOrDefault(Function(x) x.Name = "WebBrowserOleObject")
                    ' When the assembly holds no type of that name, this stays Nothing on every
                    ' read, whereas the real property returns the browser's own ActiveX object.
                    If t IsNot Nothing Then m_objActiveX = Activator.CreateInstance(t, True)
                End If
                Return m_objActiveX
            End Get
        End Property

        ''' <summary>about:blank かファイル（文字コードは BOM、meta の charset、なければ UTF-8）を読み込む</summary>
        Public Sub Navigate(urlString As String)
            Dim url As New Uri(urlString)
            Dim e As New WebBrowserNavigatingEventArgs(url, "")
            RaiseEvent Navigating(Me, e)
            If e.Cancel Then Return

            If Not url.IsFile Then
                ' Any URL that is not a file, http included, gives an empty document here, where
                ' the real control would download the page.
                Load("", url, "utf-8")
                Return
            End If
            ' The file is read before Navigate returns, whereas the real control loads
            ' asynchronously after Navigate has returned.
            Dim abyt() As Byte = File.ReadAllBytes(url.LocalPath)
            Dim enc As Encoding = Nothing
            If abyt.Length >= 3 AndAlso abyt(0) = &HEF AndAlso abyt(1) = &HBB AndAlso abyt(2) = &HBF Then
                enc = Encoding.UTF8
            ElseIf abyt.Length >= 2 AndAlso abyt(0) = &HFF AndAlso abyt(1) = &HFE Then
                enc = Encoding.Unicode
            Else
                Dim m As Match = Regex.Match(Encoding.ASCII.GetString(abyt), "<meta[^>]*charset\s*=\s*[""']?([\w-]+)", RegexOptions.IgnoreCase)
                Try
                    If m.Success Then enc = Encoding.GetEncoding(m.Groups(1).Value)
                Catch ex As ArgumentException
                End Try
            End If
            If enc Is Nothing Then enc = Encoding.UTF8
            Load(enc.GetString(abyt).TrimStart(ChrW(&HFEFF)), url, enc.WebName)
        End Sub

        Private Sub Load(strHtml As String, url As Uri, strEncoding As String)
            m_url = url
            m_doc = New HtmlDocument(Me, strHtml, strEncoding)
            ' ReadyState jumps straight to Complete, while the real control passes through Loading
            ' and Interactive first.
            m_state = WebBrowserReadyState.Complete
            RefreshView()
            If IsHandleCreated Then
                BeginInvoke(New Action(Sub() RaiseEvent DocumentCompleted(Me, New WebBrowserDocumentCompletedEventArgs(url))))
            Else
                ' Before the handle exists, DocumentCompleted is raised inside Navigate or the
                ' DocumentText setter itself, whereas the real control raises it later from its
                ' message loop.
                RaiseEvent DocumentCompleted(Me, New WebBrowserDocumentCompletedEventArgs(url))
            End If
        End Sub

#Region "表示"

        ''' <summary>本文のテキストを表示する（変わったときだけ）</summary>
        Friend Sub RefreshView()
            Dim strText As String = If(m_doc Is Nothing, "", m_doc.Map.Text)
            If m_txtView.Text <> strText Then
                m_txtView.Text = strText
                If m_doc IsNot Nothing Then
                    Dim intStart, intEnd As Integer
                    m_doc.GetSelection(intStart, intEnd)
                    ShowSelection(intStart, intEnd)
                End If
            End If
        End Sub

        Friend Sub ShowSelection(intStart As Integer, intEnd As Integer)
            If m_txtView.Text.Length < intEnd Then Return
            m_txtView.Select(intStart, intEnd - intStart)
            m_txtView.ScrollToCaret()
        End Sub

        Friend Sub FocusView()
            If Not m_txtView.Focused Then m_txtView.Focus()
        End Sub

        ''' <summary>利用者が選んだ範囲を文書の選択にする</summary>
        Private Sub TakeViewSelection()
            If m_doc Is Nothing OrElse m_txtView.Text <> m_doc.Map.Text Then Return
            Dim intStart As Integer = m_txtView.SelectionStart
            m_doc.TakeSelection(intStart, Math.Min(intStart + m_txtView.SelectedText.Length, m_txtView.Text.Length))
        End Sub

        ''' <summary>a 要素の文字のクリックは、その要素の Click</summary>
        Private Sub View_MouseClick(sender As Object, e As MouseEventArgs)
            If m_doc Is Nothing OrElse e.Button <> MouseButtons.Left Then Return
            Dim map As HtmlDocument.TextMap = m_doc.Map
            Dim intPos As Integer = m_txtView.GetCharIndexFromPosition(e.Location)
            If intPos < 0 OrElse intPos >= map.Length OrElse Not map.IsText(intPos) Then Return
            Dim elm As HtmlElement = map.Node(intPos).Parent
            While elm IsNot Nothing
                If elm.m_strTag = "a" Then
                    elm.RaiseClick()
                    Return
                End If
                elm = elm.Parent
            End While
        End Sub

        Protected Overrides Sub OnContextMenuStripChanged(e As EventArgs)
            MyBase.OnContextMenuStripChanged(e)
            m_txtView.ContextMenuStrip = ContextMenuStrip
        End Sub

#End Region

    End Class

End Namespace

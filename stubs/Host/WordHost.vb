' Stand-in for Word as the host of the add-in, which can't be had here.
' WordHost.exe <文書.txt> [/dump]: opens a UTF-8 text document, loads PatStoryCW.dll from its own folder the way VSTO
' does (constructor with the factory, Initialize, InitializeDataBindings, the ribbons, FinishInitialization = Startup,
' the ribbon's Load), shows the document, the ribbon and the task panes; closing it runs Shutdown.
' /dump prints the ribbon after its Load and closes.
Imports System.IO
Imports Microsoft.Office.Tools
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.VisualStudio.Tools.Applications.Runtime
Imports Word = Microsoft.Office.Interop.Word

Public Class WordHost
    Inherits Form

    Private Const ADDIN_DLL As String = "PatStoryCW.dll"

    Private ReadOnly m_app As New Word.Application
    Private ReadOnly m_doc As Word.Document
    Private ReadOnly m_factory As Microsoft.Office.Tools.Word.ApplicationFactory
    Private ReadOnly m_blnDump As Boolean
    Private m_addIn As AddInBase
    Private m_rm As RibbonManager

    Private ReadOnly m_tabs As New TabControl With {.Dock = DockStyle.Top, .Height = 160}
    Private ReadOnly m_rtb As New RichTextBox With {.Dock = DockStyle.Fill, .HideSelection = False, .AcceptsTab = True,
                                                    .Font = New Font("Noto Sans CJK SC", 11)}
    Private ReadOnly m_pnlPanes As New Panel With {.Dock = DockStyle.Right, .Width = 0}
    Private ReadOnly m_dicPanes As New Dictionary(Of CustomTaskPane, Panel)
    ''' <summary>リボンの表示を部品の状態に合わせる処理</summary>
    Private ReadOnly m_lstRefresh As New List(Of Action)
    ''' <summary>
    ''' The ribbon is redrawn from its controls' properties only on this 300 ms tick and after each
    ''' action taken through Perform. So a property the add-in changes can show up to a tick late,
    ''' whereas Word updates its ribbon as soon as the property is set.
    ''' </summary>
    Private ReadOnly m_timer As New Timer With {.Interval = 300}

    Private m_strShown As String = ""
    Private m_blnUpdating As Boolean = False
    Private m_blnDocDirty As Boolean = True
    Private m_blnSelDirty As Boolean = False

    <STAThread>
    Public Shared Function Main(args As String()) As Integer
        If args.Length = 0 Then
            Console.Error.WriteLine("usage: WordHost.exe <document.txt> [/dump]")
            Return 2
        End If
        ' VSTO のように add-in を専用の AppDomain で動かす（構成ファイルは add-in の .dll.config、エントリアセンブリなし）
        Dim setup As New AppDomainSetup With {.ApplicationBase = AppDomain.CurrentDomain.BaseDirectory,
                                              .ConfigurationFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ADDIN_DLL & ".config")}
        Dim dom As AppDomain = AppDomain.CreateDomain(ADDIN_DLL, Nothing, setup)
        Dim runner As Runner = CType(dom.CreateInstanceAndUnwrap(GetType(Runner).Assembly.FullName, GetType(Runner).FullName), Runner)
        Return runner.Run(Path.GetFullPath(args(0)), args.Contains("/dump"))
    End Function

    Private Class Runner
        Inherits MarshalByRefObject

        Public Function Run(strFile As String, blnDump As Boolean) As Integer
            Application.EnableVisualStyles()
            Dim frm As New WordHost(strFile, blnDump)
            Application.Run(frm)
            Return If(frm.m_addIn Is Nothing, 1, 0)
        End Function
    End Class

    Public Sub New(strFile As String, blnDump As Boolean)
        m_blnDump = blnDump
        m_doc = m_app.Documents.Open(strFile)
        Text = m_doc.Name & " - WordHost"
        Size = New Size(1200, 800)
        Controls.Add(m_rtb)
        Controls.Add(m_pnlPanes)
        Controls.Add(m_tabs)
        m_doc.ActiveWindow.HostForm = Me
        m_doc.ActiveWindow.PointProvider = AddressOf GetPoint
        AddHandler m_doc.ContentChanged, Sub() m_blnDocDirty = True
        AddHandler m_doc.ActiveWindow.Selection.Changed, Sub() If Not m_blnUpdating Then m_blnSelDirty = True
        AddHandler m_doc.ActiveWindow.ScrollRequested, AddressOf ScrollTo
        AddHandler m_doc.ActiveWindow.FocusRequested, Sub() m_rtb.Focus()
        AddHandler m_rtb.TextChanged, AddressOf rtb_TextChanged
        AddHandler m_rtb.SelectionChanged, AddressOf rtb_SelectionChanged
        AddHandler Application.Idle, AddressOf ShowDocument
        AddHandler m_timer.Tick, Sub() RefreshRibbon()
        m_factory = New Microsoft.Office.Tools.Word.ApplicationFactory(m_app)
        ShowDocument(Nothing, Nothing)
    End Sub

#Region "add-in"

    ''' <summary>VSTO の順で add-in を起こす：New(factory)、Initialize、InitializeDataBindings、リボン、FinishInitialization（Startup）</summary>
    Private Sub LoadAddIn()
        Dim asm As Reflection.Assembly = Reflection.Assembly.LoadFrom(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ADDIN_DLL))
        Dim typAddIn As Type = asm.GetExportedTypes().First(Function(t) t.IsDefined(GetType(StartupObjectAttribute), False))
        Dim addIn As AddInBase = CType(Activator.CreateInstance(typAddIn, m_factory, Nothing), AddInBase)
        Dim ep As IEntryPoint = addIn
        ep.Initialize(Nothing)
        ep.InitializeDataBindings()
        m_rm = AddInBase.CreateRibbons(addIn)
        ep.FinishInitialization()
        m_addIn = addIn
        If m_factory.CustomTaskPanes IsNot Nothing Then
            AddHandler m_factory.CustomTaskPanes.PaneAdded, AddressOf PaneAdded
            AddHandler m_factory.CustomTaskPanes.PaneRemoved, AddressOf PaneRemoved
        End If
    End Sub

    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        Try
            m_blnDocDirty = True
            LoadAddIn()
            BuildRibbon()
            m_rm.OnLoad()
            RefreshRibbon()
            m_timer.Start()
        Catch ex As Exception
            Console.Error.WriteLine(ex.ToString())
            If Not m_blnDump Then MessageBox.Show(Me, ex.ToString(), "WordHost", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        If m_blnDump Then
            DumpRibbon()
            Close()
        End If
    End Sub

    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        m_timer.Stop()
        m_doc.Close()
        If m_addIn IsNot Nothing Then CType(m_addIn, IEntryPoint).OnShutdown()
        MyBase.OnFormClosed(e)
    End Sub

#End Region

#Region "ribbon"

    Private Sub BuildRibbon()
        For Each rbn As RibbonBase In m_rm.Ribbons
            For Each tab As RibbonTab In rbn.Tabs
                ' Each RibbonTab becomes its own page, titled with its Label or else its Name. A
                ' tab whose ControlId names a built-in Office tab is not merged into that tab, as
                ' Word does; it is shown here as a separate page.
                Dim page As New TabPage(If(tab.Label <> "", tab.Label, tab.Name)) With {.Tag = m_tabs.TabPages.Count}
                Dim flp As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .WrapContents = False, .AutoScroll = True}
                page.Controls.Add(flp)
                m_tabs.TabPages.Add(page)
                Dim tabX As RibbonTab = tab
                ' 部品のないタブ（空の組み込みタブ）は Word と同じく出さない
                m_lstRefresh.Add(Sub() SetTabVisible(page, tabX.Visible AndAlso tabX.Groups.Count > 0))
                For Each grp As RibbonGroup In tab.Groups
                    Dim box As New GroupBox With {.Text = grp.Label, .Height = 110}
                    flp.Controls.Add(box)
                    Dim grpX As RibbonGroup = grp
                    m_lstRefresh.Add(Sub()
                                         box.Visible = grpX.Visible
                                         box.Text = grpX.Label
                                         LayoutGroup(box)
                                     End Sub)
                    For Each ctl As RibbonControl In grp.Items
                        Dim c As Control = MakeControl(ctl)
                        If c IsNot Nothing Then box.Controls.Add(c)
                    Next
                Next
            Next
        Next
    End Sub

    ''' <summary>グループの部品を 3 段ずつの列に並べる</summary>
    Private Sub LayoutGroup(box As GroupBox)
        Dim intX As Integer = 6, intRow As Integer = 0, intColW As Integer = 0
        For Each c As Control In box.Controls
            If Not DirectCast(c.Tag, RibbonControl).Visible Then Continue For
            If TypeOf c.Tag Is RibbonSeparator Then
                ' 区切りは縦線で次の列へ
                If intRow > 0 Then intX += intColW + 6 : intRow = 0 : intColW = 0
                c.Location = New Point(intX, 16)
                intX += 8
                Continue For
            End If
            c.Location = New Point(intX, 16 + intRow * 28)
            intColW = Math.Max(intColW, c.Width)
            intRow += 1
            If intRow = 3 Then intX += intColW + 6 : intRow = 0 : intColW = 0
        Next
        box.Width = Math.Max(intX + intColW + 6, TextRenderer.MeasureText(box.Text, box.Font).Width + 16)
    End Sub

    ''' <summary>TabPage に Visible はないので外して戻す</summary>
    Private Sub SetTabVisible(page As TabPage, blnVisible As Boolean)
        If blnVisible = m_tabs.TabPages.Contains(page) Then Return
        If blnVisible Then
            Dim intIdx As Integer = m_tabs.TabPages.Cast(Of TabPage).Count(Function(p) CInt(p.Tag) < CInt(page.Tag))
            m_tabs.TabPages.Insert(intIdx, page)
        Else
            ' 選ばれているタブは外す前に隣のタブへ選び替える（Mono は外した後の選び直しでページを出さない）
            If m_tabs.SelectedTab Is page AndAlso m_tabs.TabCount > 1 Then
                m_tabs.SelectedIndex = If(m_tabs.SelectedIndex = 0, 1, 0)
            End If
            m_tabs.TabPages.Remove(page)
        End If
    End Sub

    Private Function MakeControl(ctl As RibbonControl) As Control
        Dim c As Control
        If TypeOf ctl Is RibbonButton Then
            ' Buttons show only their label in this stub. Image, ShowImage, ControlSize, ScreenTip
            ' and SuperTip are never drawn, unlike Word, which draws the image and shows the tips
            ' on hover.
            c = New Button With {.AutoSize = True}
            AddHandler c.Click, Sub() Perform(ctl)
        ElseIf TypeOf ctl Is RibbonCheckBox Then
            Dim chk As New CheckBox With {.AutoSize = True, .AutoCheck = False}
            AddHandler chk.Click, Sub() Perform(ctl)
            m_lstRefresh.Add(Sub() chk.Checked = DirectCast(ctl, RibbonCheckBox).Checked)
            c = chk
        ElseIf TypeOf ctl Is RibbonDropDown Then
            Dim ddn As RibbonDropDown = DirectCast(ctl, RibbonDropDown)
            Dim cbo As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 160}
            AddHandler cbo.SelectionChangeCommitted, Sub() Perform(ctl, ddn.Items(cbo.SelectedIndex))
            m_lstRefresh.Add(Sub()
                                 Dim astr As String() = ddn.Items.Select(Function(i) i.Label).ToArray()
                                 If Not astr.SequenceEqual(cbo.Items.Cast(Of String)) Then
                                     cbo.Items.Clear()
                                     cbo.Items.AddRange(astr)
                                 End If
                                 If cbo.SelectedIndex <> ddn.Items.IndexOf(ddn.SelectedItem) Then cbo.SelectedIndex = ddn.Items.IndexOf(ddn.SelectedItem)
                             End Sub)
            c = cbo
        ElseIf TypeOf ctl Is RibbonMenu Then
            Dim mnu As RibbonMenu = DirectCast(ctl, RibbonMenu)
            Dim cms As New ContextMenuStrip
            c = New Button With {.AutoSize = True}
            AddHandler cms.Opening, Sub()
                                        cms.Items.Clear()
                                        FillMenu(cms.Items, mnu)
                                    End Sub
            AddHandler c.Click, Sub(s, e) cms.Show(DirectCast(s, Control), New Point(0, DirectCast(s, Control).Height))
        ElseIf TypeOf ctl Is RibbonSeparator Then
            c = New Label With {.Width = 2, .Height = 80, .BorderStyle = BorderStyle.Fixed3D}
        Else
            Return Nothing
        End If
        c.Tag = ctl
        If TypeOf ctl IsNot RibbonSeparator Then
            m_lstRefresh.Add(Sub()
                                 If TypeOf c IsNot ComboBox Then c.Text = ctl.Label
                                 c.Enabled = ctl.Enabled
                                 c.Visible = ctl.Visible
                             End Sub)
        End If
        Return c
    End Function

    Private Sub FillMenu(items As ToolStripItemCollection, mnu As RibbonMenu)
        For Each ctl As RibbonControl In mnu.Items
            If Not ctl.Visible Then Continue For
            If TypeOf ctl Is RibbonSeparator Then
                items.Add(New ToolStripSeparator)
            ElseIf TypeOf ctl Is RibbonMenu Then
                Dim sub1 As New ToolStripMenuItem(ctl.Label) With {.Enabled = ctl.Enabled}
                FillMenu(sub1.DropDownItems, DirectCast(ctl, RibbonMenu))
                items.Add(sub1)
            Else
                Dim ctlX As RibbonControl = ctl
                Dim tsi As New ToolStripMenuItem(ctl.Label, Nothing, Sub() Perform(ctlX)) With {.Enabled = ctl.Enabled}
                If TypeOf ctl Is RibbonCheckBox Then tsi.Checked = DirectCast(ctl, RibbonCheckBox).Checked
                items.Add(tsi)
            End If
        Next
    End Sub

    ''' <summary>クリック・選択を add-in のイベントへ</summary>
    Private Sub Perform(ctl As RibbonControl, Optional item As RibbonDropDownItem = Nothing)
        Try
            m_rm.OnAction(ctl, item)
        Catch ex As Exception
            MessageBox.Show(Me, ex.ToString(), "WordHost", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        RefreshRibbon()
    End Sub

    Private Sub RefreshRibbon()
        For Each act As Action In m_lstRefresh
            act()
        Next
    End Sub

    ''' <summary>リボンを標準出力へ（タブ・グループ・部品、ラベルと状態）</summary>
    Private Sub DumpRibbon()
        If m_rm Is Nothing Then Return
        For Each rbn As RibbonBase In m_rm.Ribbons
            Console.WriteLine("ribbon " & rbn.Name)
            For Each tab As RibbonTab In rbn.Tabs
                DumpLine(1, tab)
                For Each grp As RibbonGroup In tab.Groups
                    DumpLine(2, grp)
                    DumpItems(3, grp.Items)
                Next
            Next
        Next
    End Sub

    Private Sub DumpItems(intLevel As Integer, items As IEnumerable(Of RibbonControl))
        For Each ctl As RibbonControl In items
            If TypeOf ctl Is RibbonSeparator Then Continue For
            DumpLine(intLevel, ctl)
            If TypeOf ctl Is RibbonMenu Then DumpItems(intLevel + 1, DirectCast(ctl, RibbonMenu).Items)
            If TypeOf ctl Is RibbonDropDown Then
                For Each item As RibbonDropDownItem In DirectCast(ctl, RibbonDropDown).Items
                    Console.WriteLine("{0}item ""{1}""", New String(" "c, intLevel * 2 + 2), item.Label)
                Next
            End If
        Next
    End Sub

    Private Sub DumpLine(intLevel As Integer, ctl As RibbonControl)
        Console.WriteLine("{0}{1} {2} ""{3}"" enabled={4} visible={5}", New String(" "c, intLevel * 2),
                          ctl.GetType().Name.Replace("Ribbon", "").ToLower(), ctl.Name, ctl.Label, ctl.Enabled, ctl.Visible)
    End Sub

#End Region

#Region "task panes"

    Private Sub PaneAdded(pane As CustomTaskPane)
        AddHandler pane.VisibleChanged, Sub() LayoutPanes()
        AddHandler pane.LayoutChanged, Sub() LayoutPanes()
        Dim pnl As New Panel With {.Dock = DockStyle.Left, .Width = pane.Width, .BorderStyle = BorderStyle.FixedSingle}
        Dim lbl As New Label With {.Dock = DockStyle.Top, .Text = pane.Title, .Height = 24, .TextAlign = ContentAlignment.MiddleLeft}
        Dim btn As New Button With {.Dock = DockStyle.Right, .Text = "×", .Width = 24}
        AddHandler btn.Click, Sub() pane.Visible = False
        lbl.Controls.Add(btn)
        pane.Control.Dock = DockStyle.Fill
        pnl.Controls.Add(pane.Control)
        pnl.Controls.Add(lbl)
        m_dicPanes.Add(pane, pnl)
        LayoutPanes()
    End Sub

    Private Sub PaneRemoved(pane As CustomTaskPane)
        Dim pnl As Panel = Nothing
        If m_dicPanes.TryGetValue(pane, pnl) Then
            m_dicPanes.Remove(pane)
            m_pnlPanes.Controls.Remove(pnl)
            pnl.Controls.Remove(pane.Control)
            pnl.Dispose()
        End If
        LayoutPanes()
    End Sub

    ''' <summary>見えている作業ウィンドウを文書の右に並べる</summary>
    Private Sub LayoutPanes()
        ' Visible panes are placed side by side at the right of the document, each at its pane's
        ' Width. No other dock position is honoured, whereas Word can also dock a task pane left,
        ' top or bottom, or let it float.
        Dim intWidth As Integer = 0
        m_pnlPanes.SuspendLayout()
        For Each kv As KeyValuePair(Of CustomTaskPane, Panel) In m_dicPanes
            Dim blnShow As Boolean = kv.Key.Visible
            If blnShow Then
                kv.Value.Width = kv.Key.Width
                intWidth += kv.Key.Width
                If Not m_pnlPanes.Controls.Contains(kv.Value) Then m_pnlPanes.Controls.Add(kv.Value)
            ElseIf m_pnlPanes.Controls.Contains(kv.Value) Then
                m_pnlPanes.Controls.Remove(kv.Value)
            End If
        Next
        m_pnlPanes.Width = intWidth
        m_pnlPanes.ResumeLayout()
    End Sub

#End Region

#Region "document"

    ''' <summary>
    ''' The view differs from Word's rendering here. Carriage returns become line feeds, and
    ''' characters 11 and 1 are shown as ↵ and ▣, which FromView maps back, so typing either symbol
    ''' stores that control character in the document.
    ''' </summary>
    Private Shared Function ToView(str As String) As String
        Return str.Replace(vbCr, vbLf).Replace(ChrW(11), "↵").Replace(ChrW(1), "▣")
    End Function

    Private Shared Function FromView(str As String) As String
        Return str.Replace(vbLf, vbCr).Replace("↵", ChrW(11)).Replace("▣", ChrW(1))
    End Function

    ''' <summary>文書が変わっていれば表示し直す（文字・色・選択）</summary>
    Private Sub ShowDocument(sender As Object, e As EventArgs)
        If m_doc.Application.Documents.Count = 0 Then Return
        Dim sel As Word.Selection = m_doc.ActiveWindow.Selection
        If m_rtb.SelectionStart <> sel.Start OrElse m_rtb.SelectionLength <> sel.End - sel.Start Then m_blnSelDirty = True
        If Not m_blnDocDirty AndAlso Not m_blnSelDirty Then Return
        m_blnUpdating = True
        Try
            If m_blnDocDirty Then
                m_blnDocDirty = False
                m_strShown = ToView(m_doc.Content.Text)
                m_rtb.Text = m_strShown
                ' Only each character's highlight and font colour reach the view; other Word
                ' formatting, such as fonts, sizes and styles, is not shown. Neighbouring
                ' characters with the same colour pair are coloured in one selection.
                Dim aclr As KeyValuePair(Of Color, Color)() = m_doc.GetCharColors()
                Dim i As Integer = 0
                While i < aclr.Length
                    Dim j As Integer = i
                    While j < aclr.Length AndAlso aclr(j).Equals(aclr(i))
                        j += 1
                    End While
                    If Not aclr(i).Key.IsEmpty OrElse Not aclr(i).Value.IsEmpty Then
                        m_rtb.Select(i, j - i)
                        ' 蛍光ペン・網掛けは太字で（Mono の RichTextBox は背景色を描かない）、文字色がなければ暗くしたその色で
                        If Not aclr(i).Key.IsEmpty Then
                            m_rtb.SelectionBackColor = aclr(i).Key
                            m_rtb.SelectionFont = New Font(m_rtb.Font, FontStyle.Bold)
                            m_rtb.SelectionColor = ControlPaint.Dark(aclr(i).Key)
                        End If
                        If Not aclr(i).Value.IsEmpty Then m_rtb.SelectionColor = aclr(i).Value
                    End If
                    i = j
                End While
            End If
            m_blnSelDirty = False
            m_rtb.Select(sel.Start, sel.End - sel.Start)
        Finally
            m_blnUpdating = False
        End Try
    End Sub

    ''' <summary>入力を文書へ：前後の一致を除いた部分を置き換える</summary>
    Private Sub rtb_TextChanged(sender As Object, e As EventArgs)
        If m_blnUpdating Then Return
        Dim strNew As String = m_rtb.Text
        Dim intPre As Integer = 0
        Dim intMax As Integer = Math.Min(strNew.Length, m_strShown.Length)
        While intPre < intMax AndAlso strNew(intPre) = m_strShown(intPre)
            intPre += 1
        End While
        Dim intSuf As Integer = 0
        While intSuf < intMax - intPre AndAlso strNew(strNew.Length - 1 - intSuf) = m_strShown(m_strShown.Length - 1 - intSuf)
            intSuf += 1
        End While
        m_blnUpdating = True
        Try
            m_doc.Range(intPre, m_strShown.Length - intSuf).Text = FromView(strNew.Substring(intPre, strNew.Length - intSuf - intPre))
            m_strShown = strNew
            m_blnDocDirty = False
        Finally
            m_blnUpdating = False
        End Try
        rtb_SelectionChanged(Nothing, Nothing)
    End Sub

    Private Sub rtb_SelectionChanged(sender As Object, e As EventArgs)
        If m_blnUpdating Then Return
        m_doc.ActiveWindow.Selection.SetRange(m_rtb.SelectionStart, m_rtb.SelectionStart + m_rtb.SelectionLength)
    End Sub

    Private Sub ScrollTo(rng As Word.Range)
        If rng Is Nothing Then Return
        ShowDocument(Nothing, Nothing)
        m_blnUpdating = True
        m_rtb.Select(rng.Start, 0)
        m_rtb.ScrollToCaret()
        m_blnUpdating = False
        m_blnSelDirty = True
    End Sub

    ''' <summary>文字位置の画面上の位置（Window.GetPoint）</summary>
    Private Function GetPoint(intPos As Integer) As Rectangle
        ' Word's Window.GetPoint reports the screen rectangle of a given range; this returns a
        ' 1-pixel-wide box of the view font's height at a single character position. A position at
        ' or past the end is clamped to the last character, or to 0 when the text is empty.
        Dim pt As Point = m_rtb.PointToScreen(m_rtb.GetPositionFromCharIndex(Math.Min(intPos, Math.Max(0, m_rtb.TextLength - 1))))
        Return New Rectangle(pt, New Size(1, m_rtb.Font.Height))
    End Function

#End Region

End Class

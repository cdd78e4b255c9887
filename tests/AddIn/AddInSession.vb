Imports System.Diagnostics
Imports System.Threading
Imports System.Windows.Forms
Imports Microsoft.Office.Tools.Ribbon
Imports Word = Microsoft.Office.Interop.Word

''' <summary>
''' The add-in loaded by the Word stand-in's host (WordHost) on a document, in this process, on a UI thread of its
''' own. The test thread drives it: Click runs a ribbon control's handler (the handlers run behind the licence gate,
''' whatever the control's Enabled state); ClickAsync starts one that opens a modal dialog, which WaitForm then finds.
''' </summary>
Public Class AddInSession
    Implements IDisposable

    Private ReadOnly m_thread As Thread
    Private m_host As WordHost.WordHost
    Private ReadOnly m_ready As New ManualResetEventSlim(False)
    Private m_exStart As Exception

    ''' <summary>
    ''' The run's registry (test.sh gives it a scratch one) names this folder as the phrase engine's (server.exe is
    ''' built here), and the engine's firewall notice is already dismissed in the user settings.
    ''' </summary>
    Shared Sub New()
        Using key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\TorneTix\PATSTORY_AI")
            key.SetValue("Path", OutDir)
        End Using
        Dim strUser = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), My.Application.Info.CompanyName, "PatStoryCW")
        Directory.CreateDirectory(strUser)
        If Not File.Exists(Path.Combine(strUser, "PatStoryCW_ini.xml")) Then
            File.WriteAllText(Path.Combine(strUser, "PatStoryCW_ini.xml"), "<PARAMS><param><AI_WIN_FIREWALL>1</AI_WIN_FIREWALL></param></PARAMS>")
        End If
    End Sub

    ''' <summary>Opens a UTF-8 text document (lines are paragraphs) in the host, which loads the add-in.</summary>
    Public Sub New(strDocText As String)
        Dim strFile = Path.Combine(NewTempDir(), "doc.txt")
        File.WriteAllText(strFile, strDocText)
        m_thread = New Thread(
            Sub()
                Try
                    ' Mono's WindowsFormsSynchronizationContext posts (BackgroundWorker events, Post) through one control made
                    ' on the first UI thread of the process; each session has a UI thread of its own, so it takes a new one.
                    Dim ctlPost As New Control
                    ctlPost.CreateControl()
                    GetType(WindowsFormsSynchronizationContext).GetField("invoke_control", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)?.SetValue(Nothing, ctlPost)
                    m_host = New WordHost.WordHost(strFile, False)
                    AddHandler m_host.Shown, Sub() m_host.BeginInvoke(New Action(Sub() m_ready.Set()))
                    Application.Run(m_host)
                Catch ex As Exception
                    m_exStart = ex
                    m_ready.Set()
                End Try
            End Sub)
        m_thread.SetApartmentState(ApartmentState.STA)
        m_thread.IsBackground = True
        m_thread.Start()
        If Not m_ready.Wait(120000) Then Throw New TimeoutException("The host did not start.")
        If m_exStart IsNot Nothing Then Throw New Exception("The host failed to start.", m_exStart)
        WaitEngine(True)
    End Sub

    ''' <summary>
    ''' Waits up to a minute until the phrase engine (a process named server) listens on its port, or with blnUp
    ''' False, until none runs. The add-in waits only for the process to exist, and ends it without waiting for it
    ''' to exit; the stand-in takes a moment before it listens.
    ''' </summary>
    Public Shared Sub WaitEngine(blnUp As Boolean)
        Dim dtEnd = Now.AddSeconds(60)
        Do While Now < dtEnd AndAlso Process.GetProcessesByName("server").Length > 0
            If blnUp Then
                Try
                    Using tc As New Net.Sockets.TcpClient("127.0.0.1", 46145)
                        Return
                    End Using
                Catch ex As Net.Sockets.SocketException
                End Try
            End If
            Thread.Sleep(200)
        Loop
    End Sub

    Public ReadOnly Property Host As WordHost.WordHost
        Get
            Return m_host
        End Get
    End Property

    Public ReadOnly Property Document As Word.Document
        Get
            Return DirectCast(GetField("m_doc"), Word.Document)
        End Get
    End Property

    ''' <summary>The document's whole text, paragraphs ending in vbCr.</summary>
    Public ReadOnly Property Text As String
        Get
            Return OnUI(Function() Document.Content.Text)
        End Get
    End Property

    Private Function GetField(strName As String) As Object
        Return GetType(WordHost.WordHost).GetField(strName, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(m_host)
    End Function

    ''' <summary>Runs fn on the UI thread; a handler still blocked after two minutes (an unexpected modal box) fails the test.</summary>
    Public Function OnUI(Of T)(fn As Func(Of T)) As T
        Dim ar = m_host.BeginInvoke(fn)
        If Not ar.AsyncWaitHandle.WaitOne(120000) Then
            Throw New TimeoutException("The UI thread is blocked: " & String.Join(", ", Application.OpenForms.OfType(Of Form)().Select(
                Function(f) f.Text & " " & CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(f)))))
        End If
        Return DirectCast(m_host.EndInvoke(ar), T)
    End Function

    Public Sub OnUI(act As Action)
        OnUI(Function()
                 act()
                 Return True
             End Function)
    End Sub

    ''' <summary>The ribbon control of that name (in any ribbon, group, menu).</summary>
    Public Function Control(strName As String) As RibbonControl
        Dim rm = DirectCast(GetField("m_rm"), RibbonManager)
        For Each rbn In rm.Ribbons
            Dim fld = rbn.GetType().GetField(strName, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.IgnoreCase)
            If fld IsNot Nothing Then Return DirectCast(fld.GetValue(rbn), RibbonControl)
            Dim prop = rbn.GetType().GetProperty(strName, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.IgnoreCase)
            If prop IsNot Nothing Then Return DirectCast(prop.GetValue(rbn), RibbonControl)
        Next
        Throw New ArgumentException("No ribbon control " & strName)
    End Function

    ''' <summary>Raises the control's click (or a drop-down's selection) and waits for its handler.</summary>
    Public Sub Click(strName As String, Optional item As RibbonDropDownItem = Nothing)
        Dim ctl = Control(strName)
        Dim rm = DirectCast(GetField("m_rm"), RibbonManager)
        OnUI(Sub() RaiseBehindGate(rm, ctl, item))
    End Sub

    ''' <summary>Starts the control's handler without waiting (for handlers that open modal dialogs).</summary>
    Public Sub ClickAsync(strName As String, Optional item As RibbonDropDownItem = Nothing)
        Dim ctl = Control(strName)
        Dim rm = DirectCast(GetField("m_rm"), RibbonManager)
        m_host.BeginInvoke(New Action(Sub() RaiseBehindGate(rm, ctl, item)))
    End Sub

    ' The stand-in's ribbon raises no event of a disabled control (the licence gate disables most): enable it first.
    Private Shared Sub RaiseBehindGate(rm As RibbonManager, ctl As RibbonControl, item As RibbonDropDownItem)
        ctl.Enabled = True
        rm.OnAction(ctl, item)
    End Sub

    ''' <summary>Waits for an open form (a dialog, a message box) that fits, and returns it.</summary>
    Public Function WaitForm(Of T As Form)(Optional fits As Func(Of T, Boolean) = Nothing, Optional intSeconds As Integer = 60) As T
        Dim dtEnd = Now.AddSeconds(intSeconds)
        Do While Now < dtEnd
            Dim frm = OnUI(Function() Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible AndAlso (fits Is Nothing OrElse fits(f))))
            If frm IsNot Nothing Then Return frm
            Thread.Sleep(200)
        Loop
        Throw New TimeoutException("No form " & GetType(T).Name & " opened.")
    End Function

    ''' <summary>Lets the UI thread run what is queued (idle handlers, timers).</summary>
    Public Sub Settle()
        OnUI(Sub() Application.DoEvents())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If m_host IsNot Nothing AndAlso m_thread.IsAlive Then
            m_host.BeginInvoke(New Action(Sub()
                                              For Each frm In Application.OpenForms.OfType(Of Form)().Where(Function(f) f IsNot m_host).ToList()
                                                  frm.Close()
                                              Next
                                              m_host.Close()
                                          End Sub))
            m_thread.Join(30000)
        End If
        WaitEngine(False)
        ' VSTO loads each add-in in an AppDomain of its own: Globals takes its factory and add-in once. The next
        ' session in this process loads the add-in anew, so they are cleared here.
        Dim tGlobals = GetType(PatStoryCW.ThisAddIn_CW).Assembly.GetType("PatStoryCW.Globals")
        For Each strField In {"_factory", "_ThisAddIn_CW", "_ThisRibbonCollection"}
            tGlobals.GetField(strField, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).SetValue(Nothing, Nothing)
        Next
    End Sub

End Class

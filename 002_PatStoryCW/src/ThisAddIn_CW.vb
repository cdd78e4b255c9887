Imports Microsoft.Office.Interop.Word
Imports Microsoft.Office.Tools
Imports System.Windows.Forms

''' <summary>
''' Runs the Word add-in's startup and shutdown. On Startup it reads a schema-bearing XML file into
''' DataTable fields, loads user parameters, installs the keyboard hook, sets Ready and raises
''' Started; on Shutdown it ends the clsAILink service and releases the hook if it was set.
''' SetFunctionAvailable turns a UserInfo's availability and product ID into three feature flags,
''' and GetRefWordsCtrl finds the ctrRefWords_CW task pane tied to the active document window.
''' subFormPositionSave and subFormPositionSet share one dictionary keyed by form name, so a dialog
''' can reopen where it last was. Initialize runs the host setup steps in a fixed order, and
''' OnShutdown disposes the smart tag and task pane collections.
''' </summary>
<Microsoft.VisualStudio.Tools.Applications.Runtime.StartupObjectAttribute(0), _
 System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
Public NotInheritable Class ThisAddIn_CW
    Inherits Microsoft.Office.Tools.AddInBase
    Implements DRALARAAddin_BL.IIBRAddIn
    ''' <summary>
    ''' Becomes True only after every startup step through SetHook has succeeded; an exception
    ''' anywhere in ThisAddIn_Startup leaves it False.
    ''' </summary>
    Private m_blnReady As Boolean = False

    ''' <summary>
    ''' Indicates that ThisAddIn_CW is totally initialized
    ''' </summary>
    ''' <remarks></remarks>
    Event Started(ByVal sender As ThisAddIn_CW, ByVal e As EventArgs)

    ''' <summary>
    ''' 對話窗視窗最後 toggle 前的 top/left 資料保存
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_dicFormPosition As New Dictionary(Of String, KeyValuePair(Of Integer, Integer))


    ''' <summary>
    ''' Keyboard intercepting
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AllowHook As Boolean = False

    ''' <summary>
    ''' Supporting both optional functions
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AllowUse_App As Boolean = False

    ''' <summary>
    ''' Supporting both optional superior functions
    ''' </summary>
    ''' <remarks></remarks>
    Public Property AllowUse_App_N As Boolean = False

    ''' <summary>
    ''' Supporting only checking function
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AllowUse_Chk As Boolean = False

    ''' <summary>
    ''' Exposes m_blnReady so code that attaches to Started after the event has already been raised
    ''' can still check whether startup completed.
    ''' </summary>
    Public ReadOnly Property Ready As Boolean
        Get
            Return m_blnReady
        End Get
    End Property

    ''' <summary>
    ''' Setup the set of function availables
    ''' </summary>
    ''' <remarks></remarks>
    Public Function SetFunctionAvailable(ByVal ui As DRALARAAddin_BL.UserInfo) As Boolean _
        Implements DRALARAAddin_BL.IIBRAddIn.SetFunctionAvailable
        ' All three flags start False, so a product ID matching no Case turns every feature off
        ' instead of keeping earlier values; for example, Available True with ProductID "C99" sets
        ' all three to False and still returns True.
        Dim blnAllowUse_App As Boolean = False
        Dim blnAllowUse_App_N As Boolean = False
        Dim blnAllowUse_Chk As Boolean = False

        ' When ui is not Available, the method returns False and leaves the current Allow flags
        ' exactly as they were.
        If ui.Available Then
            ' C01 enables App only, C02 and C03 enable Chk only, C12 and C13 enable both App and
            ' Chk, and C0N enables App_N alone.
            Select Case ui.ProductID
                Case "C01"
                    blnAllowUse_App = True
                Case "C02", "C03"
                    blnAllowUse_Chk = True
                Case "C12", "C13"
                    blnAllowUse_Chk = True
                    blnAllowUse_App = True
                Case "C0N"
                    blnAllowUse_App_N = True
            End Select
            ' The three flags are written together after the Select, so each successful call fully
            ' replaces the previous set.
            With Me
                .AllowUse_App = blnAllowUse_App
                .AllowUse_App_N = blnAllowUse_App_N
                .AllowUse_Chk = blnAllowUse_Chk
            End With
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' hook on keyboard typing
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetHook()
        ' AllowHook is the guard that keeps InterceptKeys.SetHook from being installed twice, and
        ' ThisAddIn_Shutdown reads the same flag to decide whether ReleaseHook is needed.
        If Not AllowHook Then
            InterceptKeys.SetHook()
            AllowHook = True
        End If
    End Sub

    ''' <summary>
    ''' Get one ctrRefWords_CW object if it exists, in cpTarget the corresponing container
    ''' </summary>
    ''' <param name="cpTarget">The corresponding container if existed; may be Nothing</param>
    ''' <param name="blnPainEnabledOnly">True (default): to cancel getting the existing one if it is in super-type;</param>
    ''' <returns>Nothing if it does not exist</returns>
    ''' <remarks></remarks>
    Public Function GetRefWordsCtrl(ByRef cpTarget As CustomTaskPane, Optional ByVal blnPainEnabledOnly As Boolean = True) As ctrRefWords_CW
        ' The ByRef argument is cleared first, so every path that returns Nothing also leaves
        ' cpTarget Nothing.
        cpTarget = Nothing
        ' Word needs an open document for ActiveDocument, and panes are matched against that
        ' document's active window rather than against the document.
        Dim win As Microsoft.Office.Interop.Word.Window = Application.ActiveDocument.ActiveWindow
        '查找 win 對應的 pnl
        For Each vstoPanel As CustomTaskPane In CustomTaskPanes
            '如果 vstoPanel 與當前 win 有關聯
            If TypeOf vstoPanel.Control Is ctrRefWords_CW AndAlso _
                vstoPanel.Window IsNot Nothing AndAlso _
                vstoPanel.Window.Equals(win) Then
                '獲得現存物件
                Dim ctrFunction As ctrRefWords_CW = vstoPanel.Control
                '只保護本身類別產生物件，上層類別的本身函式需啟用

                If ctrFunction.AllowInsertWord OrElse Not blnPainEnabledOnly Then
                    ' With blnPainEnabledOnly False, the matching pane is returned whatever its
                    ' AllowInsertWord value, and cpTarget receives its container.
                    cpTarget = vstoPanel
                    Return ctrFunction
                Else
                    ' The first pane attached to this window decides the result: if its
                    ' AllowInsertWord is False and blnPainEnabledOnly is True, Nothing is returned
                    ' without checking later panes.
                    Return Nothing
                End If
            End If
        Next

        ' Reached when no pane with a ctrRefWords_CW control is attached to the active window.
        Return Nothing
    End Function

    ''' <summary>
    ''' 記錄視窗最後 toggle 前的 top/left ，以便下次同一視窗外觀產生時維持原位置
    ''' </summary>
    ''' <param name="fmObj">視窗物件</param>
    ''' <remarks>
    ''' 20171031_106386:
    ''' 於 WIN8 & Word2013查PN為Y的Rapid案件時，修改字號僅雙重編號法現View上的【插入段落編號】可點選，
    ''' 但無作用，但回單號清單後至該案即可使用該功能。
    ''' </remarks>
    Public Sub subFormPositionSave(ByVal fmObj As Form)
        Try
            ' A minimized form's Top and Left do not give its restored position, so saving is
            ' skipped and any position already stored for this name is kept.
            If fmObj.WindowState = FormWindowState.Minimized Then Exit Sub

            ' Key holds Top and Value holds Left; subFormPositionSet reads them in the same order.
            Dim thisPos As New KeyValuePair(Of Integer, Integer)(fmObj.Top, fmObj.Left)

            ' Removing before Add replaces an existing entry, because Add throws on a duplicate
            ' key. Since forms are keyed by Name, two forms with the same Name share one saved
            ' position.
            If m_dicFormPosition.ContainsKey(fmObj.Name) Then
                m_dicFormPosition.Remove(fmObj.Name)
            End If
            m_dicFormPosition.Add(fmObj.Name, thisPos)
        Catch ex As Exception
            ' Failures are reported through ShowErr instead of propagating to the caller.
            clsPatStory_Msg_CW.ShowErr("subFormPositionSave", ex)
        End Try
    End Sub

    ''' <summary>
    ''' 視窗最後 toggle 前的 top/left 設定為該視窗開啟時的top/left，以便下次同一視窗外觀產生時維持原位置
    ''' </summary>
    ''' <param name="fmObj">視窗物件</param>
    ''' <remarks>
    ''' 20171031_106386:
    ''' 於 WIN8 & Word2013查PN為Y的Rapid案件時，修改字號僅雙重編號法現View上的【插入段落編號】可點選，
    ''' 但無作用，但回單號清單後至該案即可使用該功能。
    ''' </remarks>
    Public Sub subFormPositionSet(ByVal fmObj As Form)
        Try
            ' With no saved entry, the form keeps whatever position it already has.
            If m_dicFormPosition.ContainsKey(fmObj.Name) Then
                Dim intRangeY As Integer = 20
                Dim thisPos As KeyValuePair(Of Integer, Integer) = m_dicFormPosition(fmObj.Name)
                ' Only the width and height of the screen that currently holds the form are used;
                ' that screen's origin is not taken into account.
                Dim s As Screen = Screen.FromControl(fmObj)
                Dim screenH As Integer = s.Bounds.Height
                Dim screenW As Integer = s.Bounds.Width
                ' The saved corner is applied only if it lies more than 20 pixels above the bottom
                ' and left of the right edge. On a 1920x1080 screen, Top 1070 fails (1070 ≥ 1060)
                ' and the form stays put, while Top 500 with Left 1800 passes. Negative values are
                ' not rejected.
                If thisPos.Key < (screenH - intRangeY) AndAlso thisPos.Value < (screenW - intRangeY) Then
                    fmObj.Top = thisPos.Key
                    fmObj.Left = thisPos.Value
                End If
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("subFormPositionSet", ex)
        End Try
    End Sub

    Private Sub ThisAddIn_Startup(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Startup

        Try

            Dim dsInnerTable As New DataSet()

            ' ReadSchema builds the tables from the schema stored in PatStoryInfo.tmp under the
            ' base path. A missing file or an unreadable schema goes to the Catch below, leaving
            ' Ready False.
            dsInnerTable.ReadXml(IO.Path.Combine(clsUtil_CW.GetBasePath(), "PatStoryInfo.tmp"), XmlReadMode.ReadSchema)
            ' Looking up a table by a name the file lacks returns Nothing, so any of these fields
            ' can end up Nothing without raising an error here.
            m_dtFormInfo = dsInnerTable.Tables("COMMON_FORM_INFO")
            m_dtFormName = dsInnerTable.Tables("FORM_NAME")
            m_dtDocKeyword = dsInnerTable.Tables("DOC_KEYWORD")
            m_dtDocItem = dsInnerTable.Tables("DOC_ITEM")
            m_dtDocName = dsInnerTable.Tables("DOC_NAME")
            m_dtFeePayment = dsInnerTable.Tables("FEE_PAYMENT")

            m_dtSpecialNote = dsInnerTable.Tables("SPECIAL_NOTE")

            m_htParaUser = clsUtil_CW.GetAppUserPara("")
            'キー入力の監視（リボンの SetInit がショートカットキーを設定する）
            SetHook()
            '初始完成
            m_blnReady = True
            ' Started is raised only after the tables, user parameters and hook are all in place
            ' and Ready is True.
            RaiseEvent Started(Me, New EventArgs)

        Catch ex As Exception
            ' Any startup failure is reported with this method's name and swallowed, so Word keeps
            ' running the add-in, but Ready stays False and Started never fires.
            clsPatStory_Msg_CW.ShowErr("ThisAddIn_CW.ThisAddIn_Startup", ex)
        End Try

    End Sub

    Private Sub ThisAddIn_Shutdown() Handles Me.Shutdown

        ' Service_end is called on every shutdown, including after a failed startup.
        clsAILink.Service_end(False)
        ' The hook is released only if SetHook installed it, matching the guard in SetHook.
        If AllowHook Then
            InterceptKeys.ReleaseHook()
        End If

    End Sub

#Region "VSTO 2012 產生的程式碼"

    ''' <summary>
    ''' Created in InitializeControls and disposed in OnShutdown; GetRefWordsCtrl searches it for
    ''' panes tied to a window.
    ''' </summary>
    Friend WithEvents CustomTaskPanes As Microsoft.Office.Tools.CustomTaskPaneCollection

    Friend WithEvents VstoSmartTags As Microsoft.Office.Tools.SmartTagCollection

    ''' <summary>
    ''' Set in Initialize from the host item; GetRefWordsCtrl uses it to reach the active document's
    ''' window.
    ''' </summary>
    Friend WithEvents Application As Microsoft.Office.Interop.Word.Application

    <System.Diagnostics.DebuggerNonUserCode(), _
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Sub New(ByVal factory As Global.Microsoft.Office.Tools.Word.ApplicationFactory, ByVal serviceProvider As Global.System.IServiceProvider)
        MyBase.New(factory, serviceProvider, "AddIn", "ThisAddIn")
        ' Globals.Factory must be set here because InitializeControls later creates the task pane
        ' and smart tag collections through it.
        Globals.Factory = factory
    End Sub

    <System.Diagnostics.DebuggerNonUserCode(), _
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
     System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "12.0.0.0")> _
    Protected Overrides Sub Initialize()
        ' Order matters here. Application and Globals.ThisAddIn_CW are set before anything else
        ' runs, and InitializeControls must create the collections before BeginInitialization and
        ' EndInitialization call into them.
        MyBase.Initialize()
        Me.Application = Me.GetHostItem(Of Global.Microsoft.Office.Interop.Word.Application)(GetType(Global.Microsoft.Office.Interop.Word.Application), "Application")
        Globals.ThisAddIn_CW = Me
        Global.System.Windows.Forms.Application.EnableVisualStyles()
        Me.InitializeCachedData()
        Me.InitializeControls()
        Me.InitializeComponents()
        Me.InitializeData()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode(), _
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
     System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "12.0.0.0")> _
    Protected Overrides Sub FinishInitialization()
        ' OnStartup raises the Startup event, which is what runs ThisAddIn_Startup.
        Me.OnStartup()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode(), _
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
     System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "12.0.0.0")> _
    Protected Overrides Sub InitializeDataBindings()
        ' Binding is bracketed by BeginInit on the add-in and both collections; EndInitialization
        ' closes them in reverse order.
        Me.BeginInitialization()
        Me.BindToData()
        Me.EndInitialization()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode(), _
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
     System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "12.0.0.0")> _
    Private Sub InitializeCachedData()
        ' Without a data host there is nothing to restore; with one, cached members are filled
        ' only once its cache is initialized.
        If (Me.DataHost Is Nothing) Then
            Return
        End If
        If Me.DataHost.IsCacheInitialized Then
            Me.DataHost.FillCachedData(Me)
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCode(), _
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
     System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "12.0.0.0")> _
    Private Sub InitializeData()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode(), _
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
     System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "12.0.0.0")> _
    Private Sub BindToData()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode(), _
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Sub StartCaching(ByVal MemberName As String)
        ' Passes this add-in and the member name to DataHost; StopCaching, IsCached and NeedsFill
        ' below forward the same pair.
        Me.DataHost.StartCaching(Me, MemberName)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode(), _
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Sub StopCaching(ByVal MemberName As String)
        Me.DataHost.StopCaching(Me, MemberName)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode(), _
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Function IsCached(ByVal MemberName As String) As Boolean
        Return Me.DataHost.IsCached(Me, MemberName)
    End Function

    <System.Diagnostics.DebuggerNonUserCode(), _
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
     System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "12.0.0.0")> _
    Private Sub BeginInitialization()
        Me.BeginInit()
        Me.CustomTaskPanes.BeginInit()
        Me.VstoSmartTags.BeginInit()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode(), _
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
     System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "12.0.0.0")> _
    Private Sub EndInitialization()
        Me.VstoSmartTags.EndInit()
        Me.CustomTaskPanes.EndInit()
        Me.EndInit()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode(), _
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
     System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "12.0.0.0")> _
    Private Sub InitializeControls()
        ' Both collections are created with this add-in as owner, and this is the only place in
        ' the class that assigns them.
        Me.CustomTaskPanes = Globals.Factory.CreateCustomTaskPaneCollection(Nothing, Nothing, "CustomTaskPanes", "CustomTaskPanes", Me)
        Me.VstoSmartTags = Globals.Factory.CreateSmartTagCollection(Nothing, Nothing, "VstoSmartTags", "VstoSmartTags", Me)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode(), _
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
     System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "12.0.0.0")> _
    Private Sub InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode(), _
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Function NeedsFill(ByVal MemberName As String) As Boolean
        Return Me.DataHost.NeedsFill(Me, MemberName)
    End Function

    <System.Diagnostics.DebuggerNonUserCode(), _
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
     System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "12.0.0.0")> _
    Protected Overrides Sub OnShutdown()
        ' Disposal here pairs with creation in InitializeControls and runs before the base class
        ' shutdown.
        CType(Me.VstoSmartTags, Global.System.IDisposable).Dispose()
        CType(Me.CustomTaskPanes, Global.System.IDisposable).Dispose()
        MyBase.OnShutdown()
    End Sub
#End Region

End Class

' Stand-in for Office core enums (Microsoft.Office.Core), the Office Tools add-in model (Microsoft.Office.Tools,
' Microsoft.Office.Tools.Word) and the VSTO runtime attributes (Microsoft.VisualStudio.Tools.Applications.Runtime),
' which can't be had here. Only the members the add-in calls, plus the entry points the host calls the way VSTO does.
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace Microsoft.Office.Core

    Public Enum RibbonControlSize
        RibbonControlSizeRegular = 0
        RibbonControlSizeLarge = 1
    End Enum

    Public Enum MsoCTPDockPosition
        msoCTPDockPositionLeft = 0
        msoCTPDockPositionTop = 1
        msoCTPDockPositionRight = 2
        msoCTPDockPositionBottom = 3
        msoCTPDockPositionFloating = 4
    End Enum

    Public Enum MsoCTPDockPositionRestrict
        msoCTPDockPositionRestrictNone = 0
        msoCTPDockPositionRestrictNoChange = 1
        msoCTPDockPositionRestrictNoHorizontal = 2
        msoCTPDockPositionRestrictNoVertical = 3
    End Enum

End Namespace

Namespace Microsoft.VisualStudio.Tools.Applications.Runtime

    <AttributeUsage(AttributeTargets.Class)>
    Public NotInheritable Class StartupObjectAttribute
        Inherits Attribute
        Public ReadOnly Property Index As Integer
        Public Sub New(index As Integer)
            Me.Index = index
        End Sub
    End Class

    ''' <summary>文書にキャッシュしたデータ（このホストは持たないので DataHost は Nothing）</summary>
    Public Interface ICachedDataProvider
        ReadOnly Property IsCacheInitialized As Boolean
        Sub FillCachedData(hostItem As Object)
        Sub StartCaching(hostItem As Object, memberName As String)
        Sub StopCaching(hostItem As Object, memberName As String)
        Function IsCached(hostItem As Object, memberName As String) As Boolean
        Function NeedsFill(hostItem As Object, memberName As String) As Boolean
    End Interface

    ''' <summary>ホストが add-in を起動・終了する入口</summary>
    Public Interface IEntryPoint
        Sub Initialize(serviceProvider As IServiceProvider)
        Sub InitializeDataBindings()
        Sub FinishInitialization()
        Sub OnShutdown()
    End Interface

End Namespace

Namespace Microsoft.Office.Tools

    ''' <summary>Office add-in の基底クラス</summary>
    Public MustInherit Class AddInBase
        Implements Microsoft.VisualStudio.Tools.Applications.Runtime.IEntryPoint

        Private ReadOnly m_factory As Microsoft.Office.Tools.Word.ApplicationFactory

        Public Event Startup As EventHandler
        Public Event Shutdown As EventHandler

        Protected Sub New(factory As Microsoft.Office.Tools.Word.ApplicationFactory, serviceProvider As IServiceProvider,
                          primaryCookie As String, identifier As String)
            ' Only the factory is kept. The serviceProvider, primaryCookie and identifier
            ' arguments are ignored here, whereas VSTO uses them to reach the host's services and
            ' items.
            m_factory = factory
        End Sub

        Protected ReadOnly Property DataHost As Microsoft.VisualStudio.Tools.Applications.Runtime.ICachedDataProvider = Nothing

        Protected Overridable Sub Initialize()
        End Sub

        Protected Overridable Sub InitializeDataBindings()
        End Sub

        Protected Overridable Sub FinishInitialization()
        End Sub

        Protected Overridable Sub OnStartup()
            RaiseEvent Startup(Me, EventArgs.Empty)
        End Sub

        Protected Overridable Sub OnShutdown()
            RaiseEvent Shutdown(Me, EventArgs.Empty)
        End Sub

        Protected Sub BeginInit()
        End Sub

        Protected Sub EndInit()
        End Sub

        ''' <summary>ホストのオブジェクト（"Application" は Word アプリケーション）</summary>
        Protected Function GetHostItem(Of T)(type As Type, cookie As String) As T
            ' The type and cookie arguments are ignored, so every call returns the factory's Word
            ' Application cast to T. VSTO instead resolves the host item that the cookie names.
            Return CType(CObj(m_factory.Application), T)
        End Function

        ''' <summary>この add-in の全てのリボン（引数なしの New を持つ RibbonBase の派生クラス）</summary>
        Protected Overridable Function CreateRibbonObjects() As Microsoft.Office.Tools.Ribbon.RibbonBase()
            Return (From t In Me.GetType().Assembly.GetTypes()
                    Where GetType(Microsoft.Office.Tools.Ribbon.RibbonBase).IsAssignableFrom(t) AndAlso Not t.IsAbstract AndAlso t.GetConstructor(Type.EmptyTypes) IsNot Nothing
                    Select CType(Activator.CreateInstance(t), Microsoft.Office.Tools.Ribbon.RibbonBase)).ToArray()
        End Function

        ''' <summary>リボンをまとめて Load とコントロールのクリックを送るもの（ホストが呼ぶ）</summary>
        Protected Friend Overridable Function CreateRibbonExtensibilityObject() As Object
            Return New Microsoft.Office.Tools.Ribbon.RibbonManager(CreateRibbonObjects())
        End Function

        Private Sub EntryInitialize(serviceProvider As IServiceProvider) Implements Microsoft.VisualStudio.Tools.Applications.Runtime.IEntryPoint.Initialize
            Initialize()
        End Sub

        Private Sub EntryInitializeDataBindings() Implements Microsoft.VisualStudio.Tools.Applications.Runtime.IEntryPoint.InitializeDataBindings
            InitializeDataBindings()
        End Sub

        Private Sub EntryFinishInitialization() Implements Microsoft.VisualStudio.Tools.Applications.Runtime.IEntryPoint.FinishInitialization
            FinishInitialization()
        End Sub

        Private Sub EntryOnShutdown() Implements Microsoft.VisualStudio.Tools.Applications.Runtime.IEntryPoint.OnShutdown
            OnShutdown()
        End Sub

        ''' <summary>ホスト用：リボンを作る</summary>
        Public Shared Function CreateRibbons(addIn As AddInBase) As Microsoft.Office.Tools.Ribbon.RibbonManager
            Return CType(addIn.CreateRibbonExtensibilityObject(), Microsoft.Office.Tools.Ribbon.RibbonManager)
        End Function
    End Class

    ''' <summary>文書ウィンドウの横に置く作業ウィンドウ</summary>
    Public Class CustomTaskPane
        Private m_blnVisible As Boolean = False
        Private m_intWidth As Integer = 200

        Public Event VisibleChanged As EventHandler
        ''' <summary>ホスト用：幅・位置が変わった</summary>
        Public Event LayoutChanged As EventHandler

        Friend Sub New(control As UserControl, title As String, window As Object)
            Me.Control = control
            Me.Title = title
            Me.Window = window
        End Sub

        Public ReadOnly Property Control As UserControl
        Public ReadOnly Property Title As String
        Public ReadOnly Property Window As Object

        Public Property Visible As Boolean
            Get
                Return m_blnVisible
            End Get
            Set(value As Boolean)
                If value = m_blnVisible Then Return
                m_blnVisible = value
                RaiseEvent VisibleChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Width As Integer
            Get
                Return m_intWidth
            End Get
            Set(value As Integer)
                m_intWidth = value
                RaiseEvent LayoutChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property DockPosition As Microsoft.Office.Core.MsoCTPDockPosition = Microsoft.Office.Core.MsoCTPDockPosition.msoCTPDockPositionRight
        Public Property DockPositionRestrict As Microsoft.Office.Core.MsoCTPDockPositionRestrict

        Friend Sub Close()
            Visible = False
            Control.Dispose()
        End Sub
    End Class

    Public Class CustomTaskPaneCollection
        Implements IEnumerable, IDisposable

        Private ReadOnly m_lst As New List(Of CustomTaskPane)

        ''' <summary>ホスト用：作業ウィンドウが増えた・減った</summary>
        Public Event PaneAdded(pane As CustomTaskPane)
        Public Event PaneRemoved(pane As CustomTaskPane)

        Public Function Add(control As UserControl, title As String, Optional window As Object = Nothing) As CustomTaskPane
            Dim pane As New CustomTaskPane(control, title, window)
            m_lst.Add(pane)
            RaiseEvent PaneAdded(pane)
            Return pane
        End Function

        Public Function Remove(customTaskPane As CustomTaskPane) As Boolean
            If Not m_lst.Remove(customTaskPane) Then Return False
            RaiseEvent PaneRemoved(customTaskPane)
            customTaskPane.Close()
            Return True
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return m_lst.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As CustomTaskPane
            Get
                Return m_lst(index)
            End Get
        End Property

        Public Sub BeginInit()
        End Sub

        Public Sub EndInit()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_lst.ToArray().GetEnumerator()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            For Each pane As CustomTaskPane In m_lst.ToArray()
                Remove(pane)
            Next
        End Sub
    End Class

    ''' <summary>スマートタグ（add-in は使わない）</summary>
    Public Class SmartTagCollection
        Implements IDisposable
        Public Sub BeginInit()
        End Sub
        Public Sub EndInit()
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace

Namespace Microsoft.Office.Tools.Word

    ''' <summary>Word のオブジェクトから Office Tools のオブジェクトを作る</summary>
    Public Class ApplicationFactory
        Private ReadOnly m_app As Microsoft.Office.Interop.Word.Application
        Private ReadOnly m_rf As New Microsoft.Office.Tools.Ribbon.RibbonFactory
        Private ReadOnly m_docs As New Dictionary(Of Microsoft.Office.Interop.Word.Document, Document)

        ''' <summary>ホスト用：add-in が作った作業ウィンドウの集まり</summary>
        Public Property CustomTaskPanes As Microsoft.Office.Tools.CustomTaskPaneCollection

        Public Sub New(app As Microsoft.Office.Interop.Word.Application)
            m_app = app
        End Sub

        Public ReadOnly Property Application As Microsoft.Office.Interop.Word.Application
            Get
                Return m_app
            End Get
        End Property

        Public Function GetRibbonFactory() As Microsoft.Office.Tools.Ribbon.RibbonFactory
            Return m_rf
        End Function

        Public Function GetVstoObject(document As Microsoft.Office.Interop.Word.Document) As Document
            Dim doc As Document = Nothing
            If Not m_docs.TryGetValue(document, doc) Then
                doc = New Document(document)
                m_docs.Add(document, doc)
            End If
            Return doc
        End Function

        Public Function CreateCustomTaskPaneCollection(serviceProvider As IServiceProvider, container As IContainer,
                                                       primaryCookie As String, identifier As String, owner As Object) As Microsoft.Office.Tools.CustomTaskPaneCollection
            CustomTaskPanes = New Microsoft.Office.Tools.CustomTaskPaneCollection
            Return CustomTaskPanes
        End Function

        Public Function CreateSmartTagCollection(serviceProvider As IServiceProvider, container As IContainer,
                                                 primaryCookie As String, identifier As String, owner As Object) As Microsoft.Office.Tools.SmartTagCollection
            Return New Microsoft.Office.Tools.SmartTagCollection
        End Function
    End Class

    ''' <summary>Word 文書の Office Tools 側（選択の変化と文書を閉じたときのイベント）</summary>
    Public Class Document
        Private ReadOnly m_doc As Microsoft.Office.Interop.Word.Document

        Public Event SelectionChange As SelectionEventHandler
        Public Event Shutdown As EventHandler

        Friend Sub New(doc As Microsoft.Office.Interop.Word.Document)
            m_doc = doc
            AddHandler doc.Closed, Sub() RaiseEvent Shutdown(Me, EventArgs.Empty)
            AddHandler doc.ActiveWindow.Selection.Changed, Sub() RaiseEvent SelectionChange(Me, New SelectionEventArgs(doc.ActiveWindow.Selection))
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return m_doc.Name
            End Get
        End Property
    End Class

    Public Delegate Sub SelectionEventHandler(sender As Object, e As SelectionEventArgs)

    Public Class SelectionEventArgs
        Inherits EventArgs
        Public ReadOnly Property Selection As Microsoft.Office.Interop.Word.Selection
        Public Sub New(selection As Microsoft.Office.Interop.Word.Selection)
            Me.Selection = selection
        End Sub
    End Class

    ''' <summary>拡張メソッドの置き場（add-in は Imports するだけ）</summary>
    Public Module Extensions
    End Module

End Namespace

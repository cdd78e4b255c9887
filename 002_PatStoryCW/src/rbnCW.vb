Imports System.Net.Http
Imports System.Net.Http.Headers

Imports System.IO.Compression

Imports Newtonsoft.Json

Imports Microsoft.Office.Interop

Imports Microsoft.Office.Tools
Imports Microsoft.Office.Tools.Word

Imports Microsoft.Office.Core
Imports System.Windows

Partial Public Class rbnCW
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        ' Chains to the parameterless constructor so the ribbon factory and InitializeComponent
        ' run before the ribbon is registered with the container.
        MyClass.New()

        'Windows フォーム コンポーネント デザイナーでの作業をサポートするために必要です
        If (Not container Is Nothing) Then
            ' Registering with the container means it disposes this ribbon along with its other
            ' components.
            container.Add(Me)
        End If

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New(Globals.Factory.GetRibbonFactory())

        'コンポーネント初期化呼び出しは、 Windows フォーム コンポーネント デザイナーで必要です。
        InitializeComponent()

    End Sub

    'コンポーネントをクリーンアップするために、Dispose をオーバーライドします
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False the call comes from the finalizer, and managed components
            ' must not be touched then.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' In Finally so the base ribbon is released even if disposing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'コンポーネント デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents tabCheckCW As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents grpALL_Chk As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents grpEtc_Chk As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents Group1 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents grpFig_Chk As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents Group_test As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents grpSupport_Chk As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents Group2 As Microsoft.Office.Tools.Ribbon.RibbonGroup

    ''' <summary>
    ''' A Shared event keeps every attached handler alive until it is removed, whichever ribbon
    ''' instance raised it.
    ''' </summary>
    Public Shared Event SampleWordConfigChanged As SampleWordConfigChangedEventHandler
    Public Property ThemeSetting As EditThemeSetting

    ''' <summary>
    ''' Keyed by window, so two windows on the same document keep separate sign-name state.
    ''' </summary>
    Public m_dicDocBySignName As Dictionary(Of Word.Window, SignNameInfo2) = New Dictionary(Of Word.Window, SignNameInfo2)

    Private Const MSG_REMOVE_SUPB_FORMAT As String = "在现行的例句读取功能中，对象文档内的上标、下标文字等格式信息未被反映在取入目标DB中。请知晓。"

    ''' <summary>
    ''' Per-window flags, each looked up by a string key.
    ''' </summary>
    Private m_dicPaste As Dictionary(Of Word.Window, Dictionary(Of String, Boolean)) = New Dictionary(Of Word.Window, Dictionary(Of String, Boolean))

    ''' <summary>
    ''' Stays Nothing until assigned, so readers must check it first.
    ''' </summary>
    Private m_sk As ShortCutKeyInfo = Nothing
End Class

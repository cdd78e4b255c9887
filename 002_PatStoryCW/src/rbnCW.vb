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
    ''' One SignNameInfo2 per Word window. StartR adds the entry before creating a reference-sign
    ''' pane, and refreshes an existing pane only when its window has an entry.
    ''' Keyed by window, so two windows on the same document keep separate sign-name state.
    ''' </summary>
    Public m_dicDocBySignName As Dictionary(Of Word.Window, SignNameInfo2) = New Dictionary(Of Word.Window, SignNameInfo2)

    ''' <summary>
    ''' Per-window flags, each looked up by a string key.
    ''' </summary>
    Private m_dicPaste As Dictionary(Of Word.Window, Dictionary(Of String, Boolean)) = New Dictionary(Of Word.Window, Dictionary(Of String, Boolean))

    ''' <summary>
    ''' Stays Nothing until assigned, so readers must check it first.
    ''' </summary>
    Private m_sk As ShortCutKeyInfo = Nothing

    ''' <summary>
    ''' 現在の項目（GetFormSign が最初に並べる）。設定されない間は空の項目で、並べ替えは起きない。
    ''' </summary>
    Friend m_pr As New clsPatStory_DocCommon_CW.PSItemData("", "", "", "")

    ''' <summary>
    ''' ダイアログ・メッセージの親ウィンドウ（アクティブな Word ウィンドウ）。ウィンドウがない場合は Nothing。
    ''' </summary>
    Friend Shadows ReadOnly Property Parent As System.Windows.Forms.IWin32Window
        Get
            Try
                Return New clsPatStoryCW_BL.WordWindow(WordHanleUtility.GetHandleByWordWindow(Globals.ThisAddIn_CW.Application.ActiveWindow))
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property
End Class

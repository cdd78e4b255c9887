' Holds the dialog's state fields and builds the form from a Word window, ribbon, document range
' and claim data. The constructor stores those four arguments before it calls SetInit. It then
' records the page to show and the claim number, and only after all of that does it mark the form
' ready.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Word

Partial Public Class dlgCheckClaim_CW
    Inherits System.Windows.Forms.Form

#Region "Variable"
    'Designerファイル以外でのコントロールの追加はInitializeComponentの直下に記載
#Region " Member "
    Private m_blnCloseWithTree As Boolean = True
    Private m_intClaimNo As Integer = 0
    ''' <summary>直近の選択ノードに紐づく依存請求項番号の一覧</summary>
    Private m_lstCurrentDependRoot As New List(Of Integer)
    Private m_lstClaimNode As New List(Of ClaimNode)
    Private m_blnDoubleClick As Boolean = False
    Private m_lstNodeColor As New List(Of NodeColor)
    Private m_spg As SHOW_PAGE = SHOW_PAGE.ClaimTree
    Private m_intScrollPos As Integer = 0
    Private m_blnLoaded As Boolean = False
    Private m_blnRequireAutoScroll As Boolean = False
    Private m_lstCheckWordFormID As New List(Of String)
    Private m_intTreePrintPageCnt As Integer = 0
    Private m_lstPrintPageInfo As New List(Of TreePrintPageInfo)
    Private m_blnShown As Boolean = False
    Private m_blnShowTree As Boolean = False
    Private m_blnNoClaimData As Boolean = False
    ''' <summary>
    ''' Each Word range is paired with a Word color index.
    ''' </summary>
    Private m_dicOldHighlight As New Dictionary(Of Word.Range, Word.WdColorIndex)
    Private m_blnReady As Boolean = False
    ''' <summary>
    ''' The default is a single full-width (ideographic) space, not an ASCII space.
    ''' </summary>
    Private m_strSepSignName As String = "　"
    Private m_src As SORTED_REPEAT_COL = SORTED_REPEAT_COL.Sign
    ''' <summary>
    ''' Fourteen Word colors in a fixed order; any code that indexes into it must stay below 14.
    ''' </summary>
    Private m_ARY_COLOR3 As Word.WdColor() = {Word.WdColor.wdColorYellow, Word.WdColor.wdColorLightGreen, Word.WdColor.wdColorTurquoise, Word.WdColor.wdColorPaleBlue, Word.WdColor.wdColorAqua, Word.WdColor.wdColorLightTurquoise, Word.WdColor.wdColorLightOrange, Word.WdColor.wdColorPlum, Word.WdColor.wdColorRed, Word.WdColor.wdColorPink, Word.WdColor.wdColorLavender, Word.WdColor.wdColorLime, Word.WdColor.wdColorLightBlue, Word.WdColor.wdColorSeaGreen}
    Private m_lstSpecWordList As New List(Of KeyValuePair(Of String, List(Of WordGridData)))
    Private m_lstSimilarWord As New List(Of SimilarWordInfo)
    Private m_dicSimBaseWordInfo As New Dictionary(Of String, Boolean)
    Private m_cel As New List(Of String)
    Private m_lstSelectedCell As New List(Of System.Windows.Forms.DataGridViewCell)
    Private m_intEllipsisWidth As Integer = 0
    Private m_blnClosing As Boolean = False
    Private m_lstClaimWordChk As New List(Of String)
    Private m_blnWordChange As Boolean = False
#End Region

#End Region

    ''' <summary>
    ''' This becomes True only as the last statement of the constructor.
    ''' </summary>
    Public ReadOnly Property Ready As Boolean
        Get
            Return m_blnReady
        End Get
    End Property

    Public ReadOnly Property CurrentDependRootList As List(Of Integer)
        Get
            ' Returns the field's own list rather than a copy, so any change a caller makes is
            ' also seen by the form.
            Return m_lstCurrentDependRoot
        End Get
    End Property

    Public Sub New(spg As SHOW_PAGE, oWin As Word.Window, rbn As rbnCW, drg As clsPatStoryCW_BL.DocRange, clm As clsPatStory_DocCommon_CW.ClaimData, Optional intClaimNo As Integer = 0)
        InitializeComponent()
        m_oWin = oWin
        m_rbn = rbn
        m_drg = drg
        m_clm = clm
        ' SetInit runs while m_spg still holds ClaimTree and m_intClaimNo holds 0, because the spg
        ' and intClaimNo arguments are assigned only after this call.
        SetInit()
        m_spg = spg
        m_intClaimNo = intClaimNo
        m_blnReady = True
    End Sub
End Class

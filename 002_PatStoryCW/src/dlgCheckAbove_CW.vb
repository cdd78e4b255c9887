Imports Word = Microsoft.Office.Interop.Word

''' <summary>
''' 前提用語（「所述」等の付いた語句）の抽出
''' AboveWord：請求項の前提用語、ClaimEtcWord：引用される請求項の主題（カテゴリ）
''' </summary>
Public Class dlgCheckAbove_CW

    Private m_oWin As Word.Window
    Private m_lstAboveWord As New List(Of String)
    Private m_lstClaimEtcWord As New List(Of String)
    Private m_blnReady As Boolean = False

    ''' <summary>
    ''' The constructor builds both word lists at once, so AboveWord, ClaimEtcWord and Ready can be
    ''' read right after construction; the list view is filled only when blnShow is True.
    ''' </summary>
    Public Sub New(oWin As Word.Window, rbn As rbnCW, oDR As clsPatStoryCW_BL.DocRange,
                   ClaimD As clsPatStory_DocCommon_CW.ClaimData, blnShow As Boolean)
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()
        ' The window is stored before the early exit, so FormClosed can still reactivate it when
        ' ClaimD is Nothing.
        m_oWin = oWin
        ' With no claim data both lists stay empty and Ready stays False.
        If ClaimD Is Nothing Then Exit Sub

        Dim infClaimWords As New clsPatStory_Common_CW_BL.ClaimWordsInfo(True)
        ' Empty words are dropped and duplicates removed.
        m_lstAboveWord = (From sw In clsPatStory_DocCommon_CW.GetWordsFromDocText(ClaimD.Text, infClaimWords, clsPatStory_DocCommon_CW.WORD_TYPE.WithAboveWordOnly, False, oWin, rbn)
                          Where sw.Word <> ""
                          Select sw.Word Distinct).ToList

        Dim chk As New clsPatStory2BL_CW.ClaimCheck(oDR.SpecificationDocData, ClaimD, False, Nothing, True, Nothing, True, oWin, rbn)
        ' This must run after the above words are gathered: a category already in m_lstAboveWord
        ' is excluded, so no word is in both lists. The "" & makes a Nothing category empty, so it
        ' is skipped.
        m_lstClaimEtcWord = (From cdi In chk.ClaimDependInfoList
                             Where "" & cdi.Category <> "" AndAlso Not m_lstAboveWord.Contains(cdi.Category)
                             Select cdi.Category Distinct).ToList

        ' Ready is True when either list has at least one entry.
        m_blnReady = m_lstAboveWord.Count > 0 OrElse m_lstClaimEtcWord.Count > 0
        If blnShow Then
            For Each strWord As String In m_lstAboveWord
                ' The second column shows which list a word came from.
                lvwWords.Items.Add(strWord).SubItems.Add("所述")
            Next
            For Each strWord As String In m_lstClaimEtcWord
                lvwWords.Items.Add(strWord).SubItems.Add("权利要求")
            Next
        End If
    End Sub

    ''' <summary>前提用語</summary>
    Public ReadOnly Property AboveWord As List(Of String)
        Get
            Return m_lstAboveWord
        End Get
    End Property

    ''' <summary>引用される請求項の主題</summary>
    Public ReadOnly Property ClaimEtcWord As List(Of String)
        Get
            Return m_lstClaimEtcWord
        End Get
    End Property

    Public ReadOnly Property Ready As Boolean
        Get
            Return m_blnReady
        End Get
    End Property

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub dlgCheckAbove_CW_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Closing returns focus to the Word window given to the constructor.
        WordHanleUtility.ActiveWordWindow(m_oWin)
    End Sub

End Class

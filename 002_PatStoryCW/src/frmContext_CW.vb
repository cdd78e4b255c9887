' Shows a pop-up menu of candidate words and reports the user's choice through TargetWordSelected.
' When shown, the form turns off the InterceptKeys hook, opens the menu at its corner and selects
' the first item. Clicking an item, typing a character, pressing Delete or Backspace, or calling
' CancelSelect each raise the event with a different PasteTargetWordInfo. Closing the menu turns
' the hook back on and closes the form.
Imports PatStoryCW.PatStoryCommon
Imports System.Windows.Forms

Public Class frmContext_CW
    ''' <summary>
    ''' Set once closing has begun, so CancelSelect does not raise the event a second time.
    ''' </summary>
    Private m_blnClosing As Boolean = False

    ' 調査した単語が選択された時に発生するイベント
    Public Event TargetWordSelected(sender As Object, e As TargetWordSelectedEventArgs)

    ''' <summary>
    ''' Last key handled in PreviewKeyDown, used to skip an identical key event that follows it
    ''' directly.
    ''' </summary>
    Private m_keyPrev As Keys = Keys.None

    Private Sub cmn_Closed(sender As Object, _
        e As ToolStripDropDownClosedEventArgs) Handles cmn.Closed
        InterceptKeys.AllHook = True
        CloseForm()
    End Sub

    Public Class PasteTargetWordInfo
        ''' <summary>
        ''' The null character means no typed character goes with the selection.
        ''' </summary>
        Public Property AdditionalChar As Char = ControlChars.NullChar

        Private m_strWord As String
        Private m_intKeyLength As Integer
        Public Sub New(strWord As String, intKeyLength As Integer)
            m_strWord = strWord
            m_intKeyLength = intKeyLength
        End Sub
        Public ReadOnly Property SelectedWord As String
            Get
                Return m_strWord
            End Get
        End Property
        Public ReadOnly Property KeyLength As Integer
            Get
                Return m_intKeyLength
            End Get
        End Property
    End Class

    Public Class TargetWordSelectedEventArgs
        Inherits EventArgs

        Private m_inf As PasteTargetWordInfo

        Public Sub New(inf As PasteTargetWordInfo)
            m_inf = inf
        End Sub
        Public ReadOnly Property SelectedWordInfo As PasteTargetWordInfo
            Get
                Return m_inf
            End Get
        End Property
    End Class

    Private m_strKeyWordPart As String
    ''' <summary>
    ''' Each pair's key is the word shown in the menu, and its value is the key length stored in
    ''' that item's Tag.
    ''' </summary>
    Public Sub New(strKeyWordPart As String, _
        lstWord As List(Of KeyValuePair(Of String, Integer)))
        InitializeComponent()
        m_strKeyWordPart = strKeyWordPart
        Dim cmi As ToolStripMenuItem
        For Each pr In lstWord
            Dim strWord As String = pr.Key
            Dim intKeyLen As Integer = pr.Value
            Dim inf As New PasteTargetWordInfo(strWord, intKeyLen)
            cmi = New ToolStripMenuItem(strWord)
            cmi.Tag = inf
            cmn.Items.Add(cmi)
            AddHandler cmi.Click, AddressOf cmi_Click
        Next
    End Sub

    Private Sub frmContext_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        InterceptKeys.AllHook = False
        ' Focus goes to the dummy text box before the menu opens and takes keyboard focus itself.
        txtDmy.Focus()
        cmn.Show(Me, 0, 0)
        cmn.Select()
        cmn.Items(0).Select()
    End Sub

    Private Sub cmn_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles cmn.KeyPress
        Dim ch As Char = e.KeyChar
        If ch = " " Then
            'データビューで直接入力された場合
            Dim cmiNext As ToolStripMenuItem = Nothing '次の候補
            If cmn.Items.Count > 0 Then
                cmiNext = DirectCast(cmn.Items(0), ToolStripMenuItem)
            End If
            ' Stops one item before the end. If the last item is selected, cmiNext keeps item 0,
            ' so Space wraps around to the top.
            For i As Integer = 0 To cmn.Items.Count - 2
                Dim cmi As ToolStripMenuItem = DirectCast(cmn.Items(i), ToolStripMenuItem)
                If cmi.Selected Then
                    '次の候補を選択
                    cmiNext = DirectCast(cmn.Items(i + 1), ToolStripMenuItem)
                    Exit For
                End If
            Next
            If cmiNext IsNot Nothing Then
                cmiNext.Select()
            End If
        Else
            '元の単語に文字を追加する場合を想定して、キー長をキーワードの長さにする
            Dim inf As New PasteTargetWordInfo(m_strKeyWordPart, m_strKeyWordPart.Length)
            inf.AdditionalChar = e.KeyChar
            RaiseEvent TargetWordSelected(Me, New TargetWordSelectedEventArgs(inf))
            cmn.Close()
        End If
    End Sub

    ''' <summary>
    ''' The info comes from the Tag set in the constructor, not from the item text.
    ''' </summary>
    Private Sub cmi_Click(sender As Object, e As EventArgs)
        Dim cmi As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Dim strSelectedWord As String = cmi.Text
        Dim inf As PasteTargetWordInfo = DirectCast(cmi.Tag, PasteTargetWordInfo)
        RaiseEvent TargetWordSelected(Me, New TargetWordSelectedEventArgs(inf))
    End Sub

    Private Sub cmn_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles cmn.PreviewKeyDown
        Dim key As Keys = e.KeyData
        ' An event with the same key as the last one is ignored and the memory is cleared, so
        ' pressing Back twice acts on only the first press.
        If key = m_keyPrev Then
            m_keyPrev = Keys.None
            Return
        End If
        Select Case key
            Case Keys.Delete, Keys.Back
                'データビューでキーを直接削除した時はキャンセル
                '単語を選択した元の単語に文字を追加したいとき 
                'キー長をキーワードの長さにする
                Dim inf As New PasteTargetWordInfo(m_strKeyWordPart, m_strKeyWordPart.Length)
                RaiseEvent TargetWordSelected(Me, New TargetWordSelectedEventArgs(inf))
                cmn.Close()
        End Select
        m_keyPrev = key
    End Sub

    Public Sub CancelSelect()
        If m_blnClosing Then Return
        ' An empty word with key length 0 reports that nothing was chosen.
        Dim inf As New PasteTargetWordInfo("", 0)
        RaiseEvent TargetWordSelected(Me, New TargetWordSelectedEventArgs(inf))
        CloseForm()
    End Sub

    Private Sub CloseForm()
        m_blnClosing = True
        ' Close is queued with BeginInvoke, so it runs after the current event handler has
        ' returned.
        Me.BeginInvoke(New Action(AddressOf Me.Close))
    End Sub

End Class

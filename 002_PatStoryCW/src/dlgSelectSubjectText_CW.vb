Imports Word = Microsoft.Office.Interop.Word

''' <summary>
''' 主題テキストの選択（モードレス）
''' 文書上で引用するテキストを選択して OK を押すと、CloseForm で呼出し元が選択範囲を処理する
''' </summary>
Public Class dlgSelectSubjectText_CW

    Public Delegate Sub CloseFormEventHandler(sender As Object, e As CloseFormEventArgs)
    ''' <summary>
    ''' Raised from FormClosed with the button result. Because the dialog is modeless, the caller
    ''' handles the selection here rather than from a ShowDialog return value.
    ''' </summary>
    Public Event CloseForm As CloseFormEventHandler

    Public Class CloseFormEventArgs
        Inherits EventArgs
        Private m_dr As DialogResult
        Public Sub New(dr As DialogResult)
            m_dr = dr
        End Sub
        Public ReadOnly Property DialogResult As DialogResult
            Get
                Return m_dr
            End Get
        End Property
    End Class

    Private m_oWin As Word.Window
    Private m_strTargetItemID As String
    ''' <summary>
    ''' Stays Cancel unless OK was pressed, so closing the window by any other means reports Cancel.
    ''' </summary>
    Private m_dr As DialogResult = DialogResult.Cancel

    Public Sub New(oWin As Word.Window, strTargetItemID As String)
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()
        m_oWin = oWin
        m_strTargetItemID = strTargetItemID
        lblMsg.Text = clsUtil_CW.GetStringFormat("请在文档中选择要引用的文本，然后单击[OK]。（{0}）", GetItemName(strTargetItemID))
    End Sub

    ''' <summary>
    ''' 選択できるテキストがある（文書が空でない）
    ''' </summary>
    Public ReadOnly Property Available As Boolean
        Get
            ' A document holding only whitespace or line breaks counts as empty.
            Return m_oWin IsNot Nothing AndAlso clsUtil_CW.TrimMultiLine("" & m_oWin.Document.Content.Text) <> ""
        End Get
    End Property

    Private Shared Function GetItemName(strItemID As String) As String
        Select Case strItemID
            Case "SUMMARY"
                Return "说明书摘要"
            Case "FORM"
                Return "CLAIM UP"
            Case "OUTLINE"
                Return "发明内容"
            Case "EFFECT"
                Return "有益效果"
            Case Else
                ' An unknown ID is shown as is in the prompt.
                Return strItemID
        End Select
    End Function

    Private Sub dlgSelectSubjectText_CW_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ShowSelText()
        ' The timer polls the Word selection, so the text box and the OK button follow selection
        ' changes made while the dialog is open.
        timSel.Start()
    End Sub

    ''' <summary>
    ''' 文書の選択テキストを表示
    ''' </summary>
    Private Sub ShowSelText()
        Dim strSel As String = "" & m_oWin.Selection.Range.Text
        ' The text is assigned only when it has changed, so the box is not rewritten on every
        ' tick.
        If txtSelText.Text <> strSel Then txtSelText.Text = strSel
        ' OK is enabled only when the selection contains non-whitespace text.
        cmdOK.Enabled = clsUtil_CW.TrimMultiLine(strSel) <> ""
    End Sub

    Private Sub timSel_Tick(sender As Object, e As EventArgs) Handles timSel.Tick
        Try
            ShowSelText()
        Catch ex As Exception
            ' Any error while reading the selection stops polling for good, and the last shown
            ' text stays.
            timSel.Stop()
        End Try
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        m_dr = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        m_dr = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub dlgSelectSubjectText_CW_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' The timer stops before the event is raised, so no tick reads the window after closing.
        timSel.Stop()
        RaiseEvent CloseForm(Me, New CloseFormEventArgs(m_dr))
    End Sub

End Class

''' <summary>
''' 主題テキストの一覧
''' </summary>
Public Class SubjectTextList
    Inherits List(Of String)
End Class

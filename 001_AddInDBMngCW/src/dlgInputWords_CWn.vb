' Shows a dialog that asks for a list of words and splits the entered text into an array. The
' constructor fills the caption and label from a title and optional example, and seeds the text
' box. OK normalises the text and stores the pieces, read through Words after ShowDialog returns
' OK.
Imports System.Text.RegularExpressions

Public Class dlgInputWords_CWn

    '**************************************************************************
    '   メンバー変数
    '**************************************************************************

    Private m_strWords As String    ' 単語

    ''' <summary>
    ''' Stays Nothing until OK is parsed successfully, so Cancel leaves it unset.
    ''' </summary>
    Private m_astrWords() As String

    '**************************************************************************
    '   コンストラクタ
    '       Param:
    '           strTitle    メッセージに表示する増殖
    '**************************************************************************
    Public Sub New(ByVal strTitle As String, Optional ByVal strWords As String = "", Optional ByVal strExample As String = "")

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()


        Dim strLabel As String
        If strExample = "" Then
            strLabel = strTitle
        Else
            strLabel = strTitle & "　（例：" & strExample & "等）"
        End If

        ' 初期値の設定
        m_strWords = strWords
        Me.txtWords.Text = m_strWords

        ' The designer's caption and label text act as templates that receive the title and label.
        Me.Text = clsUtil_CW.GetStringFormat(Me.Text, strTitle)
        Me.lblWords.Text = clsUtil_CW.GetStringFormat(Me.lblWords.Text, strLabel)


    End Sub

    '**************************************************************************
    '   Property:   Words
    '   入力された単語
    '**************************************************************************
    Public ReadOnly Property Words() As String()
        Get
            Return m_astrWords
        End Get
    End Property

    '**************************************************************************
    '   Subroutine: cmdOK_Click
    '   OK Button クリック
    '**************************************************************************
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            ' 入力された単語を取得
            Dim strWords As String = Trim(Me.txtWords.Text)
            strWords = clsUtil_CW.ConvCrLfToLf(strWords)

            ' Half-width and full-width spaces both act as separators, like line breaks; tabs are
            ' not split.
            strWords = Replace(strWords, " ", vbLf)
            strWords = Replace(strWords, "　", vbLf)

            ' Prefixing "" keeps a Nothing result from the VB Replace calls on empty text out of
            ' Regex.Replace; runs of breaks collapse to one.
            strWords = Regex.Replace("" & strWords, "\n+", vbLf)

            strWords = Regex.Replace("" & strWords, "^\n+", "")
            strWords = Regex.Replace("" & strWords, "\n+$", "")

            ' E.g. "a  b\n\nc" gives {"a","b","c"}; empty input gives one empty string.
            m_astrWords = Split(strWords, vbLf)

            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()

        Catch ex As Exception
            ' On failure the dialog stays open with no result set.
            clsLog_CW.WriteLog(Me.Name & "::dlgInputWords.cmdOK_Click", clsLog_CW.ERR_LEVEL.ERR, ex.ToString)

        End Try
    End Sub

    '**************************************************************************
    '   Subroutine: cmdCancel_Click
    '   Cancel Button クリック
    '**************************************************************************
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()

        Catch ex As Exception
            clsLog_CW.WriteLog(Me.Name & "::dlgInputWords.cmdCancel_Click", clsLog_CW.ERR_LEVEL.ERR, ex.ToString)

        End Try
    End Sub

End Class

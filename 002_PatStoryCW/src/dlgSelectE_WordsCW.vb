' Pulls candidate English abbreviations out of a reference text, lists them unchecked in a grid,
' and returns the rows the user ticks. The constructor calls SetForm, which strips tags and
' bracketed segments, masks excluded words, long English word runs and separators, then keeps
' capitalised tokens that are not already known. Known words are the passed array, or the WORD
' column of the claim word table when none are passed. Callers can read NoData right after
' construction and should read Words once the dialog returns OK. OK closes the dialog only after
' CheckdgvWords finds a checked row.
Option Explicit On

Imports System.Text.RegularExpressions

Public Class dlgSelectE_WordsCW

    '20180725 ADD START
#Region "定数"
    'ツールチップ
    ''' <summary>
    ''' ツールチップ(すべて選択ボタン)
    ''' </summary>
    Private Const TIP_ALL_CHECK As String = "作为追加对象选择全部的被提取略称。"
    ''' <summary>
    ''' ツールチップ(すべて解除ボタン)
    ''' </summary>
    Private Const TIP_ALL_UNCHECK As String = "取消已选择的被提取略称。"
    ''' <summary>
    ''' ツールチップ(略称行)
    ''' </summary>
    Private Const TIP_DOUBLE_CLICK_EDIT As String = "双击之后可以编辑内容。"
#End Region
    '20180725 ADD END

#Region "プロパティ変数"

    '★追加
    ''' <summary>
    ''' 抽出結果が0件であることを表すフラグ
    ''' </summary>
    Private m_blnNoData As Boolean = False

#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="strRef"></param>
    ''' <param name="astrWords"></param>
    Public Sub New(ByVal strRef As String, ByVal ParamArray astrWords() As String)

        InitializeComponent()

        '20180725 ADD START
        tip.SetToolTip(cmdAllCheck, TIP_ALL_CHECK)
        tip.SetToolTip(cmdAllUnCheck, TIP_ALL_UNCHECK)
        tip.SetToolTip(cmdOK, "保存输入内容，并关闭界面")
        tip.SetToolTip(cmdCancel, "放弃输入内容，并关闭界面")
        '20180725 ADD END

        'フォーム初期化
        clsPatStory_Common_CW_BL.SetGridElementSizeByDpi(dgvWords)
        ' The grid is filled and NoData is decided during construction, so the zero-result message
        ' appears before the form is ever shown.
        SetForm(strRef, astrWords)

    End Sub
#End Region

#Region "プロパティ"
    ''' <summary>
    ''' 抽出結果が0件であることを表すフラグ(読取専用)
    ''' </summary>
    ReadOnly Property NoData() As Boolean
        Get
            Return m_blnNoData
        End Get
    End Property

    ''' <summary>
    ''' グリッドから取得した抽出文字列一覧を配列にし返す(読取専用)
    ''' </summary>
    ReadOnly Property Words() As String()
        Get
            ' The list is rebuilt from the grid's current cells on every read, so it includes any
            ' text the user edited by double-clicking.
            Dim strWork As String = ""
            Dim row As DataGridViewRow

            Dim lstWords As New List(Of String)

            For Each row In dgvWords.Rows
                If row.Cells(COL_ADD.Index).Value = True Then
                    ' Concatenating with "" turns an empty cell into "", so blank rows are
                    ' dropped. If edits create duplicate words, only the first is kept, in grid
                    ' order.
                    strWork = "" & row.Cells(COL_WORD.Index).Value
                    If strWork <> "" AndAlso Not lstWords.Exists(Function(x) x = strWork) Then
                        lstWords.Add(strWork)
                    End If
                End If
            Next

            Return lstWords.ToArray
        End Get
    End Property

#End Region

#Region "イベント"

    '全部選択ボタンが押された場合
    Private Sub cmdAllCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAllCheck.Click
        Try
            'すべてのチェックボックスにチェックがセットされる
            SetAllCheck(True)

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectE_WordsW.cmdAllCheck_Click", ex)

        End Try

    End Sub

    '全部解除ボタンが押された場合
    Private Sub cmdAllUnCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAllUnCheck.Click
        Try
            'すべてのチェックボックスのチェックが解除される
            SetAllCheck(False)

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectE_WordsW.cmdAllUnCheck_Click", ex)

        End Try
    End Sub

    '追加ボタンが押された場合
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try

            'チェックボックスがすべて未チェックの場合にエラーメッセージを出力
            If CheckdgvWords() = True Then

                ' DialogResult is set only when validation passes. Otherwise the dialog stays open
                ' after CheckdgvWords has shown its message.
                Me.DialogResult = DialogResult.OK
                '閉じる
                Me.Close()

            End If

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectE_WordsW.cmdOK_Click", ex)

        End Try

    End Sub

    ''' <summary>
    ''' DataGridViewのデータがコミットされる前に値を参照するメソッド
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgvWords_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvWords.CurrentCellDirtyStateChanged

        Try

            ' チェックボックスセルがクリックされた場合、コミットを行う
            If ((dgvWords.IsCurrentCellDirty = True) AndAlso (TypeOf dgvWords.Columns(dgvWords.CurrentCell.ColumnIndex) Is DataGridViewCheckBoxColumn)) Then
                dgvWords.CommitEdit(DataGridViewDataErrorContexts.Commit)
            End If

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectE_WordsW.dgvWords_CurrentCellDirtyStateChanged", ex)

        End Try

    End Sub

#End Region

#Region "フォーム関数"
    ''' <summary>
    ''' フォーム初期化時等にデータセットする
    ''' </summary>
    ''' <param name="strRef">対象文字列</param>
    ''' <param name="astrWords">既に選択されている略称組</param>
    Private Sub SetForm(ByVal strRef As String, ByVal ParamArray astrWords() As String)

        Dim w_strWord As String
        Dim w_dt As DataTable

        ' This one object supplies both the known word table, read through its default member, and
        ' the dtExcept exclusion table.
        Dim w_WordsInfo As New clsPatStory_Common_CW_BL.ClaimWordsInfo(True)
        Dim w_lstExtract As New List(Of String)
        Dim w_lstExists As List(Of String)
        'ｸﾞﾘｯﾄﾞのクリア
        dgvWords.Rows.Clear()

        Dim w_strTarget As String
        Dim w_strPattern As String
        Dim w_MC As MatchCollection
        Dim w_M As Match

        '特定の文字列を除去する処理
        w_strTarget = "" & strRef
        ' Removing tags joins the text around them, e.g. "AB<br>C" becomes "ABC". Text inside 【】
        ' is discarded entirely.
        w_strTarget = Regex.Replace("" & w_strTarget, "<[^>]*>", "")
        w_strTarget = Regex.Replace("" & w_strTarget, "【[^】]*】", "")

        '新たに取得する文字列一覧をクリア
        w_lstExtract.Clear()

        ' With no words passed, the known list comes from the table. Otherwise only the passed
        ' words are treated as already known.
        If astrWords.Length = 0 Then
            '引数なしは強制的にデータベース請求項略称異議を取得する
            w_lstExists = New List(Of String)
            w_dt = w_WordsInfo(False)
            For i As Integer = 0 To w_dt.Rows.Count - 1
                w_lstExists.Add(w_dt.Rows(i).Item("WORD"))
            Next
        Else
            'パラメータがある場合は、対象文字列にデータベースの略称が含まれている場合は消してしまう
            w_lstExists = astrWords.ToList
        End If

        '除外文字列一覧を取得
        For Each row As DataRow In From r As DataRow In w_WordsInfo.dtExcept.Rows Where clsUtil_CW.ConvStrToBln(r.Item("USE"))
            ' Only rows whose USE converts to True become exclusions. Blank words are skipped so
            ' Replace never searches for an empty string.
            w_strWord = "" & row("WORD")
            If w_strWord <> "" Then
                w_lstExtract.Add(w_strWord)
            End If
        Next

        '除外文字列を検索対象から削除
        w_lstExtract = w_lstExtract.OrderByDescending(Function(c) c.Length).ToList
        For i As Integer = 0 To w_lstExtract.Count - 1
            w_strWord = w_lstExtract(i)
            w_strTarget = Replace(w_strTarget, w_strWord, "＠")
        Next

        '文字のつながっている単語(英文)を削除（検索対象から削除）
        w_strTarget = Regex.Replace("" & w_strTarget, "[A-Za-zＡ-Ｚａ-ｚ][A-Za-zＡ-Ｚａ-ｚ\-－ 　]{3,}[A-Za-zＡ-Ｚａ-ｚ\-－][A-Za-zＡ-Ｚａ-ｚ]", "＠")
        ' Middle dots and ellipses become "＠" so they split tokens, just as masked words do.
        w_strTarget = Regex.Replace("" & w_strTarget, "[・…]", "＠")

        '略称一覧を取得
        w_strPattern = "([A-Z][A-Za-z/\-]*[A-Za-z]*)+"
        w_lstExtract.Clear()
        w_MC = Regex.Matches("" & w_strTarget, w_strPattern)

        For Each w_M In w_MC
            w_strWord = Trim(w_M.Value)
            ' Single-character matches, repeats and known words are skipped, using exact string
            ' equality.
            If w_strWord.Length > 1 AndAlso Not w_lstExtract.Exists(Function(x) x = w_strWord) AndAlso Not w_lstExists.Exists(Function(x) x = w_strWord) Then
                w_lstExtract.Add(w_strWord)
            End If
        Next

        '抽出文字ソートして追加
        w_lstExtract = (From w_strWork In w_lstExtract Order By w_strWork).ToList
        For i As Integer = 0 To w_lstExtract.Count - 1
            w_strWord = w_lstExtract(i)
            dgvWords.Rows.Add(False, w_strWord)
            dgvWords.Rows(dgvWords.Rows.Count - 1).Cells(COL_WORD.Index).ToolTipText = TIP_DOUBLE_CLICK_EDIT
        Next

        '0件の場合は終了
        If dgvWords.Rows.Count = 0 Then
            '抽出0の場合
            clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.Info, "确认", "无法抽取{0}。", "英文略称")
            ' The grid is empty here, so Words returns an empty array.
            m_blnNoData = True
        End If

    End Sub

    Private Sub SetAllCheck(ByVal blnVal As Boolean)
        '全てのチェックボックスのチェック状態を設定
        For i As Integer = 0 To dgvWords.Rows.Count - 1
            ' Every row is set, including rows whose word was edited to blank. CheckdgvWords
            ' unchecks those again.
            dgvWords.Rows(i).Cells(COL_ADD.Index).Value = blnVal
        Next
    End Sub

    Private Function CheckdgvWords() As Boolean
        Dim flg As Boolean = False
        Dim strWork As String

        For i As Integer = 0 To dgvWords.Rows.Count - 1
            With dgvWords.Rows(i)
                ' The trimmed text is written back, so Words also sees it. A row emptied by
                ' editing is unchecked and cannot count as a selection.
                strWork = Trim("" & .Cells(COL_WORD.Index).Value)
                .Cells(COL_WORD.Index).Value = strWork
                If strWork = "" Then
                    .Cells(COL_ADD.Index).Value = False
                End If

                ' The flag becomes true if any non-blank row is checked, e.g. two rows with only
                ' the second checked.
                flg = flg OrElse .Cells(COL_ADD.Index).Value
            End With
        Next

        If Not flg Then
            ' The message names the checkbox column by its header text.
            clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.Info, "输入错误", "请选择""{0}""。", COL_ADD.HeaderText)
        End If

        Return flg

    End Function

#End Region

End Class

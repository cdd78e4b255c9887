''' <summary>
''' Dialog that lists key/replacement word pairs in a grid with a checkbox column and, on OK, hands
''' the checked pairs back through m_lstAddWords. The constructor fills the grid via SetForm. The
''' check-all buttons and the dirty-state handler commit checkbox edits at once, so CheckdgvWords
''' reads current values. With the delete flag set, every row starts checked and tinted, and the
''' title, header and button text change. Callers should read m_lstAddWords only after
''' DialogResult.OK.
''' </summary>
Public Class dlgSelectDel_WordsCW
    ''' <summary>
    ''' Filled only by CheckdgvWords, and emptied there again when no row qualifies.
    ''' </summary>
    Public m_lstAddWords As New List(Of KeyValuePair(Of String, String))

    Sub New(lstReplaceWord As List(Of KeyValuePair(Of String, String)), Optional ByVal blnDelFlg As Boolean = False)
        InitializeComponent()
        SetForm(lstReplaceWord, blnDelFlg)
    End Sub

    Private Sub dlgSelectDel_Words_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Try
            ' On failed validation the dialog stays open so the user can adjust the checks.
            If Me.CheckdgvWords Then
                Me.DialogResult = DialogResult.OK
                Me.Close()
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectDel_WordsCW.cmdOK_Click", ex)
        End Try
    End Sub


    Private Sub cmdAllCheck_Click(sender As Object, e As EventArgs) Handles cmdAllCheck.Click
        Try
            Me.SetAllCheck(True)
            ' Pushes any pending cell edit into the grid right after the values are set.
            Me.dgvWords.CommitEdit( _
                            DataGridViewDataErrorContexts.Commit)

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectDel_WordsCW.cmdAllCheck_Click", ex)
        End Try
    End Sub

    Private Sub cmdAllUnCheck_Click(sender As Object, e As EventArgs) Handles cmdAllUnCheck.Click
        Try
            Me.SetAllCheck(False)
            Me.dgvWords.CommitEdit( _
                            DataGridViewDataErrorContexts.Commit)

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectDel_WordsCW.cmdAllUnCheck_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' A checkbox click otherwise stays uncommitted until the cell loses focus. Committing here
    ''' keeps Value current for OK.
    ''' </summary>
    Private Sub dgvWords_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles dgvWords.CurrentCellDirtyStateChanged

        Try
            'セルの値がコミットされていない時に発生する
            If dgvWords.IsCurrentCellDirty Then
                'チェックボックスの列か調べる
                If TypeOf dgvWords.Columns( _
                        dgvWords.CurrentCell.ColumnIndex) _
                        Is DataGridViewCheckBoxColumn Then
                    'すぐにコミットする
                    Me.dgvWords.CommitEdit( _
                            DataGridViewDataErrorContexts.Commit)
                End If
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectE_WordsCW.dgvWords_CurrentCellDirtyStateChanged", ex)
        End Try
    End Sub

    Private Sub SetForm(lstReplaceWord As List(Of KeyValuePair(Of String, String)),
                        ByVal blnDelFlg As Boolean)

        Me.dgvWords.Rows.Clear()

        Dim strRepl As String
        Dim strSign As String = ""
        Dim lstWord As New List(Of String)

        For Each r In lstReplaceWord
            '置換対象語句
            Dim strWord As String = r.Key
            '置換後
            strRepl = r.Value

            ' Cells follow the column order: checkbox set to blnDelFlg, an always-empty sign cell,
            ' the key, then the replacement. Rows.Add returns the new row index, which the
            ' colouring below uses.
            Dim i = Me.dgvWords.Rows.Add(blnDelFlg, strSign, strWord, strRepl)

            If blnDelFlg Then
                '一覧を変更する
                Me.dgvWords.Rows(i).DefaultCellStyle.BackColor = Color.LightSalmon
                Me.dgvWords.Rows(i).DefaultCellStyle.SelectionBackColor = Color.LightSalmon
            End If
        Next
        ' Stops the first added row from appearing selected.
        Me.dgvWords.ClearSelection()

        If blnDelFlg Then
            Me.Text = "请选择要进行删除或替换的词语。"
            Me.dgvWords.Columns(Me.COL_ADD.Index).HeaderText = "对象"
            Me.cmdOK.Text = "OK"
        End If
    End Sub

    Private Function CheckdgvWords() As Boolean
        Dim blnRtn As Boolean = False
        Dim strRepl As String
        Dim strWord As String

        For i As Integer = 0 To Me.dgvWords.Rows.Count - 1
            With Me.dgvWords.Rows(i)
                '置換対象語句を全角半角文字のみで再保持
                strWord = Trim("" & .Cells(COL_WORD.Index).Value)

                '置換後
                strRepl = "" & .Cells(COL_REPL.Index).Value

                'セット
                .Cells(COL_WORD.Index).Value = strWord

                'キーが未指定の場合、置換対象から外す
                If strWord = "" Then
                    ' A blank key is forced unchecked, so it is never returned and never satisfies
                    ' the one-checked-row rule.
                    .Cells(COL_ADD.Index).Value = False
                End If

                If .Cells(COL_ADD.Index).Value = True Then
                    '追加
                    Me.m_lstAddWords.Add(
                         New KeyValuePair(Of String, String)(strWord, strRepl))
                End If

                '正常値チェック
                blnRtn = Not (Not blnRtn AndAlso Not .Cells(COL_ADD.Index).Value)
            End With
        Next

        If Not blnRtn Then
            '追加対象を選択
            Me.m_lstAddWords.Clear()
            ' Reached when no row ends checked, including when every checked row had a blank key.
            clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.Information, "输入错误",
                                             "请选择""{0}""。", Me.COL_ADD.HeaderText)
        End If

        Return blnRtn

    End Function

    Private Sub SetAllCheck(blnVal As Boolean)

        For i As Integer = 0 To Me.dgvWords.Rows.Count - 1
            ' Sets the cell values directly. The button handlers commit the edit afterwards.
            Me.dgvWords.Rows(i).Cells(Me.COL_ADD.Index).Value = blnVal
        Next

    End Sub
End Class

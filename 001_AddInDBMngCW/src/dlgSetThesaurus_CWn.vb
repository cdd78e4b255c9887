''' <summary>
'''  同義語設定・編集
''' </summary>
''' <remarks></remarks>
Public Class dlgSetThesaurus_CWn
#Region "Field.宣言"
    ''' <summary>
    ''' Column names for the small DataTable that cboMethod is bound to: KEY_ID holds the search
    ''' method value and KEY_TEXT the label shown in the list.
    ''' </summary>
    Private Const KEY_ID As String = "ID"
    Private Const KEY_TEXT As String = "TEXT"

    ''' <summary>検索する語句</summary>
    Private m_strWord As String
    ''' <summary>変換可能文書のTEXT内に含まれる語句リスト</summary>
    Private m_lstRefWord As List(Of String)

    ''' <summary>対象語句のグループNoリスト</summary>
    Private m_lstGroup As New List(Of Integer)
    ''' <summary>ロード中はTrue</summary>
    Private m_blnLoad As Boolean = True
    ''' <summary>作業可能になったらTrue</summary>
    Private m_blnAvailable As Boolean = False

    ''' <summary>
    ''' Grid-relative point where a mouse press began in dgvRef. Point.Empty means no drag is
    ''' pending. CellMouseDown sets it, MouseMove starts a drag from it, and both CellMouseUp and a
    ''' finished drag reset it.
    ''' </summary>
    Private m_poiMouseDown As Point = Point.Empty

    ''' <summary>Mdbのパス</summary>
    Private m_strDBPath As String = ""

    ''' <summary>
    ''' Search methods offered in cboMethod. SetdgvRef tests Exact, First and Last by name; Include,
    ''' and any other value, falls to its Case Else substring test.
    ''' </summary>
    Private Enum THESAURUS_SEARCH_TYPE As Integer
        First = 0
        Last = 1
        Include = 2
        Exact = 3
    End Enum
#End Region

#Region "Constructor.コンストラクタ"
    ''' <summary>
    ''' 同義語設定・編集ダイアログクラス
    ''' </summary>
    ''' <param name="strWord">検索する語句</param>
    ''' <param name="lstRefWord">変換可能文書のTEXT内に含まれる語句リスト</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal strWord As String, ByVal lstRefWord As List(Of String), strPath As String)
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.DialogResult = Windows.Forms.DialogResult.Cancel

        ' The comparisons below use this word. It is also excluded from the reference list, so the
        ' word can never be offered as its own synonym.
        Me.m_strWord = strWord
        '分析・文書を参照している
        Me.m_lstRefWord = (From s As String In lstRefWord Where s <> Me.m_strWord Order By s).ToList
        ' The path must be stored before SetInit runs, because SetInit connects to the database
        ' with it during construction.
        m_strDBPath = strPath
        ' SetInit has no Catch, so an exception from it escapes the constructor after its Finally
        ' has reset the load flag and the buttons.
        Call SetInit()
    End Sub
#End Region

#Region "Property.プロパティ"
    ''' <summary>
    ''' 作業可能かを返す
    ''' </summary>
    ''' <value></value>
    ''' <returns>True:作業可能、False:作業不能</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Available() As Boolean
        Get
            ' Becomes True only when SetInit has connected and run both queries. It stays False
            ' when DBConnect returns Nothing, so a caller can check it before showing the dialog.
            Return m_blnAvailable
        End Get
    End Property
#End Region

#Region "Function.ファンクション"
    ''' <summary>
    ''' 指定された語句リストを同義語とする
    ''' </summary>
    ''' <param name="lstWords">設定する語句リスト</param>
    ''' <param name="strPath">Mdbのパス</param>
    ''' <returns>True:成功、False:失敗</returns>
    ''' <remarks></remarks>
    Public Shared Function SetThesaurus(ByVal lstWords As List(Of String), ByVal strPath As String) As Boolean
        ' Passes an empty target to the private overload. With no target, at least two entries are
        ' required, and every group touched by any listed word is merged whole.
        Return SetThesaurus(lstWords, "", strPath)
    End Function

    ''' <summary>
    ''' 指定された語句リストの同義語解除を行う
    ''' </summary>
    ''' <param name="lstWords">設定する語句リスト</param>
    ''' <param name="strPath">Mdbのパス</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function DelThesaurus(ByVal lstWords As List(Of String), ByVal strPath As String) As Boolean
        ' The empty target passed here is replaced inside the overload by the first non-empty word
        ' of the list.
        Return DelThesaurus(lstWords, "", strPath)
    End Function
#End Region

#Region "Method.処理・メソッド"
    ''' <summary>
    ''' 検索ボタンクリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSearch.Click
        Try
            ' Rebuilds the reference grid from the current key and method. The grid is not
            ' searched incrementally as the key is typed.
            Call Me.SetdgvRef()
        Catch ex As Exception
            Call clsLog_CW.WriteLog(Me.Name + "::dlgSetThesaurus.cmdSearch_Click", _
                                    clsLog_CW.ERR_LEVEL.ERR, ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' 登録リストに追加ボタンクリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdAddThesaurus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddThesaurus.Click
        Try
            Call Me.AddThesaurusFromRef()
        Catch ex As Exception
            Call clsLog_CW.WriteLog(Me.Name + "::dlgSetThesaurus.cmdAddThesaurus_Click", _
                                    clsLog_CW.ERR_LEVEL.ERR, ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' 登録リストに削除ボタンクリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdDelThesaurus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelThesaurus.Click
        Try
            Call Me.RemoveThesaurus()
        Catch ex As Exception
            Call clsLog_CW.WriteLog(Me.Name + "::dlgSetThesaurus.cmdDelThesaurus_Click", _
                                    clsLog_CW.ERR_LEVEL.ERR, ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' その他の語句の追加ボタンクリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdAddOtherWord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddOtherWord.Click
        Try
            ' The input dialog is titled with the word being edited. Cancel leaves the list
            ' unchanged; otherwise its words go through the same trimming and duplicate filtering
            ' as grid selections.
            Using dlg As New dlgInputWords_CWn(clsUtil_CW.GetStringFormat("「{0}」のシソーラス", New String() {Me.m_strWord}), "", "")
                If dlg.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
                Call Me.AddThesaurus(dlg.Words)     '作成後、追加
            End Using
        Catch ex As Exception
            Call clsLog_CW.WriteLog(Me.Name + "::dlgSetThesaurus.cmdAddOtherWord_Click", _
                                    clsLog_CW.ERR_LEVEL.ERR, ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' OKボタンクリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            ' Writes to the database before the dialog closes. If the write throws, the error is
            ' logged, DialogResult keeps the Cancel set in the constructor, and the dialog stays
            ' open.
            Call Me.UpdateWords()
            '閉じる
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            Call clsLog_CW.WriteLog(Me.Name + "::dlgSetThesaurus.cmdOK_Click", _
                                    clsLog_CW.ERR_LEVEL.ERR, ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' 参照文献のGrid内をダブルクリックした場合に同義語として追加する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgvRef_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvRef.CellDoubleClick
        Try
            ' Adds every selected row of dgvRef, not only the cell that was double-clicked.
            Call Me.AddThesaurusFromRef()
        Catch ex As Exception
            Call clsLog_CW.WriteLog(Me.Name + "::dlgSetThesaurus.dgvRef_CellDoubleClick", _
                                    clsLog_CW.ERR_LEVEL.ERR, ex.ToString())
        End Try
    End Sub

    Private Sub dgvRef_CellMouseUp(sender As System.Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvRef.CellMouseUp
        Try
            m_poiMouseDown = System.Drawing.Point.Empty
        Catch ex As Exception
            Call clsLog_CW.WriteLog(Me.Name & "::dlgSetThesaurus.dgvRef_CellMouseUp", _
                                    clsLog_CW.ERR_LEVEL.ERR, ex.ToString())
        End Try
    End Sub

    Private Sub dgvRef_CellMouseDown(sender As System.Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvRef.CellMouseDown
        Try
            ' GetCellDisplayRectangle is relative to the grid and e.X/e.Y are relative to the
            ' cell, so their sum gives a grid point in the same space as MouseMove. For example, a
            ' cell at (100,40) clicked at (5,7) gives (105,47).
            Dim rcCell As Rectangle = dgvRef.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, False)
            m_poiMouseDown = New Point(rcCell.X + e.X, rcCell.Y + e.Y)
        Catch ex As Exception
            Call clsLog_CW.WriteLog(Me.Name & "::dlgSetThesaurus.dgvRef_MouseDown", _
                                    clsLog_CW.ERR_LEVEL.ERR, ex.ToString())
        End Try
    End Sub

    Private Sub dgvRef_MouseMove(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles dgvRef.MouseMove
        Dim dde As DragDropEffects
        Dim rcDragSource As Rectangle
        Const strMODULE_NAME = "::dlgSetThesaurus.dgvRef_MouseMove"

        Try
            If Not m_poiMouseDown.IsEmpty Then
                ' Builds a box of SystemInformation.DragSize centred on the press point. With a
                ' 4x4 size and a press at (105,47), the box spans x 103–106 and y 45–48, so moving
                ' to (108,47) leaves it and starts the drag.
                rcDragSource = New Rectangle(CInt(m_poiMouseDown.X - SystemInformation.DragSize.Width / 2), CInt(m_poiMouseDown.Y - SystemInformation.DragSize.Height / 2), _
                                       SystemInformation.DragSize.Width, SystemInformation.DragSize.Height)

                If Not rcDragSource.Contains(e.X, e.Y) Then

                    '*** ドラッグ処理開始
                    dde = dgvRef.DoDragDrop(dgvRef, DragDropEffects.Copy)
                    m_poiMouseDown = Point.Empty
                End If
            End If

        Catch ex As Exception
            Call clsLog_CW.WriteLog(Me.Name & strMODULE_NAME, clsLog_CW.ERR_LEVEL.ERR, ex.ToString())
        End Try

    End Sub

    Private Sub dgvThesaurus_DragOver(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles dgvThesaurus.DragOver
        Try

            ' Only a drag whose payload is this dialog's dgvRef shows the Copy cursor; any other
            ' data shows None.
            Dim dgv As DataGridView = DirectCast(e.Data.GetData(GetType(DataGridView)), DataGridView)
            If dgv IsNot Nothing AndAlso dgv.Equals(Me.dgvRef) Then
                e.Effect = DragDropEffects.Copy

            Else
                e.Effect = DragDropEffects.None
            End If

        Catch ex As Exception
            Call clsLog_CW.WriteLog(Me.Name + "::dlgSetThesaurus.dgvRef_DragOver", _
                                    clsLog_CW.ERR_LEVEL.ERR, ex.ToString())

        End Try

    End Sub


    Private Sub dgvThesaurus_DragDrop(sender As System.Object, e As System.Windows.Forms.DragEventArgs) Handles dgvThesaurus.DragDrop

        Try
            Dim dgv As DataGridView = DirectCast(e.Data.GetData(GetType(DataGridView)), DataGridView)
            If dgv IsNot Nothing AndAlso dgv.Equals(Me.dgvRef) Then
                ' The drop re-reads dgvRef's current selection rather than anything carried in the
                ' drag data.
                Me.AddThesaurusFromRef()
            End If

        Catch ex As Exception
            Call clsLog_CW.WriteLog(Me.Name + "::dlgSetThesaurus.dgvThesaurus_DragDrop", _
                                    clsLog_CW.ERR_LEVEL.ERR, ex.ToString())

        End Try

    End Sub


    ''' <summary>
    ''' データグリッドの選択が変わった場合
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgv_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgvThesaurus.SelectionChanged, dgvRef.SelectionChanged
        Try
            ' Both grids share this handler, so any selection change re-evaluates the add and
            ' remove buttons.
            Call Me.SetcmdEnabled()
        Catch ex As Exception
            Call clsLog_CW.WriteLog(Me.Name + "::dlgSetThesaurus.dgv_SelectionChanged", _
                                    clsLog_CW.ERR_LEVEL.ERR, ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' 初期化
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetInit()
        Dim clsDB As clsDB_MDB_CW = Nothing

        Dim dtb As DataTable
        Dim strSQL As System.Text.StringBuilder
        Try
            '-----------------------
            '*** 各項目をセット
            '-----------------------
            'ロード中はTrue
            Me.m_blnLoad = True

            Me.lblWord.Text = Me.m_strWord

            Dim dtbMethod As New DataTable
            With dtbMethod
                ' The ID column is typed as the enum, so cboMethod.SelectedValue can be cast
                ' straight back to THESAURUS_SEARCH_TYPE in SetdgvRef.
                .Columns.Add(KEY_ID, GetType(THESAURUS_SEARCH_TYPE))
                .Columns.Add(KEY_TEXT, GetType(String))

                ' The row order here sets the order of the drop-down and is independent of the
                ' enum's numeric values.
                .Rows.Add(THESAURUS_SEARCH_TYPE.Exact, "完全一致")
                .Rows.Add(THESAURUS_SEARCH_TYPE.First, "前方一致")
                .Rows.Add(THESAURUS_SEARCH_TYPE.Last, "後方一致")
                .Rows.Add(THESAURUS_SEARCH_TYPE.Include, "中間一致")

                .AcceptChanges()
            End With
            Me.cboMethod.DataSource = dtbMethod
            Me.cboMethod.ValueMember = KEY_ID
            Me.cboMethod.DisplayMember = KEY_TEXT
            ' Include is preselected, so a typed key matches anywhere in a word until the user
            ' picks another method.
            Me.cboMethod.SelectedValue = THESAURUS_SEARCH_TYPE.Include

            '参照文献のGrid内をセット
            Call Me.SetdgvRef()


            '-----------------------------
            '*** Mdbへ接続
            '-----------------------------
            clsDB = clsPatStory_DBCommon_CW.DBConnect(m_strDBPath, New AddInDBMng_BL_CW.WordWindow(m_hWndZ), True, False, True)
            ' Returning here still runs the Finally, but leaves the thesaurus grid empty and
            ' Available False.
            If clsDB Is Nothing Then    'DB接続エラー
                Exit Sub
            End If

            '-----------------------
            '*** 対象語句のリストの作成
            '-----------------------
            Call Me.dgvThesaurus.Rows.Clear()

            ' Mdbから関連語の取得
            strSQL = New System.Text.StringBuilder

            strSQL.Remove(0, strSQL.Length)

            ' The subquery collects every group that contains the word. The outer query lists the
            ' distinct words of those groups, filtered by the flagged comparison on the same word.
            strSQL.Append(" SELECT DISTINCT TH_WORD")
            strSQL.Append(" FROM T_THESAURUS")
            strSQL.Append(" WHERE TH_WORD " + clsUtil_CW.ConvSQLChar_WhereEqual(Me.m_strWord, True))
            strSQL.Append(" AND   TH_GROUP IN (")
            strSQL.Append(" SELECT TH_GROUP")
            strSQL.Append(" FROM T_THESAURUS")
            strSQL.Append(" WHERE TH_WORD " + clsUtil_CW.ConvSQLChar_WhereEqual(Me.m_strWord, False) + ")")
            strSQL.Append(" ORDER BY TH_WORD")

            dtb = clsDB.GetDataTable(strSQL.ToString())

            For i As Integer = 0 To dtb.Rows.Count - 1
                ' Concatenating with "" turns a DBNull value into an empty string before it is
                ' added as a row.
                Me.dgvThesaurus.Rows.Add("" & dtb.Rows(i).Item("TH_WORD"))
            Next i

            If Me.dgvThesaurus.Rows.Count > 0 Then
                ' Selecting the first row enables the remove button as soon as the dialog opens
                ' with existing synonyms.
                Me.dgvThesaurus.Rows(0).Selected = True
            End If

            ' Mdbから関連語の取得
            strSQL.Remove(0, strSQL.Length)

            ' Collects the group numbers that currently contain the word being edited.
            strSQL.Append(" SELECT DISTINCT TH_GROUP")
            strSQL.Append(" FROM T_THESAURUS")
            strSQL.Append(" WHERE TH_WORD " + clsUtil_CW.ConvSQLChar_WhereEqual(Me.m_strWord, False))

            dtb = clsDB.GetDataTable(strSQL.ToString())

            For i As Integer = 0 To dtb.Rows.Count - 1
                ' The values are appended without clearing first; SetInit is only called from the
                ' constructor.
                Me.m_lstGroup.Add(dtb.Rows(i).Item("TH_GROUP"))
            Next i

            'なにがしらの処理が行えるとき
            Me.m_blnAvailable = True

        Finally
            ' This runs even after the early Exit Sub above, so the connection is released and the
            ' flags are reset in every path.
            If clsDB IsNot Nothing Then
                Call clsDB.DBDisConnect()
            End If

            'ロード中フラグ解除
            Me.m_blnLoad = False

            'ボタンの入力可不可をセット
            Call Me.SetcmdEnabled()

        End Try

    End Sub
#End Region

#Region "Method.処理・メソッド"
    ''' <summary>
    ''' 参照文献のGrid内を更新
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetdgvRef()
        ' Saves the caller's load flag and restores it in Finally. During SetInit it stays True,
        ' and a later search-button call returns it to False.
        Dim blnLoad As Boolean
        Try
            blnLoad = Me.m_blnLoad
            Me.m_blnLoad = True
            '
            Call Me.dgvRef.Rows.Clear()

            Dim strWord As String
            ' The key is trimmed and written back, so the box shows exactly the key that was
            ' applied.
            strWord = Trim(Me.txtSearchKey.Text)
            Me.txtSearchKey.Text = strWord


            Dim lstRefWord As List(Of String)

            ' An empty key lists the whole reference list. The variable then refers to the same
            ' list object, which is only read.
            If strWord = "" Then
                '全件
                lstRefWord = Me.m_lstRefWord

            Else
                ' The key is escaped, so regex characters in it match literally. Each test is
                ' case-sensitive and follows the method chosen in the combo box.
                Select Case CType(Me.cboMethod.SelectedValue, THESAURUS_SEARCH_TYPE)
                    Case THESAURUS_SEARCH_TYPE.Exact
                        ' FindAll returns a new list. Prefixing "" guards a Nothing entry. With
                        ' the key "ab": Exact keeps only "ab", First keeps "abc", Last keeps
                        ' "cab", and the substring case keeps "xaby".
                        lstRefWord = Me.m_lstRefWord.FindAll(Function(x As String) String.Equals("" & x, strWord, StringComparison.Ordinal))
                    Case THESAURUS_SEARCH_TYPE.First
                        lstRefWord = Me.m_lstRefWord.FindAll(Function(x As String) ("" & x).StartsWith(strWord, StringComparison.Ordinal))
                    Case THESAURUS_SEARCH_TYPE.Last
                        lstRefWord = Me.m_lstRefWord.FindAll(Function(x As String) ("" & x).EndsWith(strWord, StringComparison.Ordinal))
                    Case Else
                        lstRefWord = Me.m_lstRefWord.FindAll(Function(x As String) System.Text.RegularExpressions.Regex.IsMatch("" & x, System.Text.RegularExpressions.Regex.Escape(strWord)))
                End Select

            End If


            ' Rows keep the sorted order that was fixed in the constructor.
            For Each strItem As String In lstRefWord
                Call Me.dgvRef.Rows.Add(strItem)
            Next

            '各ボタンの使用可不可をセット
            Call Me.SetcmdEnabled()

        Finally
            Me.m_blnLoad = blnLoad
        End Try

    End Sub

    ''' <summary>
    ''' 各ボタンの使用可不可をセット
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetcmdEnabled()

        '登録リストより削除 
        Me.cmdDelThesaurus.Enabled = (Me.dgvThesaurus.SelectedRows.Count > 0)
        '登録リストに追加
        Me.cmdAddThesaurus.Enabled = (Me.dgvRef.SelectedRows.Count > 0)

    End Sub
    ''' <summary>
    ''' 参照ユーザー参照文献の語句を類似語として追加
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AddThesaurusFromRef()
        Dim aryWord As List(Of String)

        Dim drvRows As DataGridViewRow
        Dim strWord As String

        aryWord = New List(Of String)

        ' SelectedRows only holds whole selected rows, so what is picked up depends on the grid's
        ' selection mode.
        For Each drvRows In Me.dgvRef.SelectedRows
            strWord = "" & drvRows.Cells(COL_REF.Index).Value
            aryWord.Add(strWord)
        Next

        '同義語の追加
        If aryWord.Count > 0 Then
            ' Converted to an array so it goes through the same routine as words typed in the
            ' input dialog.
            Call Me.AddThesaurus(aryWord.ToArray())
        End If
    End Sub

    ''' <summary>
    ''' 同義語の追加
    ''' </summary>
    ''' <param name="astrWord">語句群</param>
    ''' <remarks></remarks>
    Private Sub AddThesaurus(ByVal astrWord() As String)
        Dim strWord As String
        Dim lngCnt As Long
        Dim i As Int32
        Dim blnFirst As Boolean

        blnFirst = False
        For i = 0 To astrWord.Length - 1
            ' Each word is trimmed before the checks. Empty words, the edited word itself, and
            ' words already in the grid are skipped.
            strWord = Trim(astrWord(i))

            '除外条件
            '空
            If strWord = "" Then Continue For
            'オリジナルの語句
            If strWord = Me.m_strWord Then Continue For

            '既存データがある
            lngCnt = (From drv As DataGridViewRow In Me.dgvThesaurus.Rows _
                     Where drv.Cells(Me.COL_THS.Index).Value = strWord).Count

            If lngCnt > 0 Then Continue For

            '追加
            Call Me.dgvThesaurus.Rows.Add(strWord)
            ' Only the first word actually added clears the old selection. Afterwards just the
            ' newly added rows are selected; if nothing was added, the selection is untouched.
            If blnFirst = False Then
                Call Me.dgvThesaurus.ClearSelection()
                blnFirst = True
            End If
            Me.dgvThesaurus.Rows(Me.dgvThesaurus.Rows.Count - 1).Selected = True

        Next i

        Call Me.SetcmdEnabled()
    End Sub

    ''' <summary>
    ''' 登録リストからの削除処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RemoveThesaurus()
        Dim lst As List(Of DataGridViewRow)

        Dim lngIndex As Int32
        Dim lngCount As Int32

        ' Snapshots the selection into a list, because removing rows changes SelectedRows while it
        ' is being iterated.
        lst = (From drv As DataGridViewRow In Me.dgvThesaurus.SelectedRows).ToList

        For Each drv As DataGridViewRow In lst
            lngIndex = drv.Index
            Call Me.dgvThesaurus.Rows.Remove(drv)
            lngCount = Me.dgvThesaurus.Rows.Count
            If lngCount > 0 Then
                ' After a removal, the row now at the same index is selected, or the last row if
                ' the index ran past the end. For example, with A,B,C,D and B removed, C is
                ' selected; with D removed, C is selected.
                If lngIndex >= lngCount Then lngIndex = lngCount - 1
                Me.dgvThesaurus.Rows(lngIndex).Selected = True
            End If
        Next

        Call Me.SetcmdEnabled()
    End Sub

    ''' <summary>
    ''' Mdbへの保存
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateWords()
        ' The list always starts with the edited word. It is passed as the target, so its current
        ' group is replaced rather than merged.
        Dim wrdList As New List(Of String)
        Dim drv As DataGridViewRow

        Dim strWord As String

        '検索する語句
        wrdList.Add(Me.m_strWord)

        ' Blank cells are dropped. If every row was removed, the list holds only the edited word.
        For Each drv In Me.dgvThesaurus.Rows
            strWord = Trim("" & drv.Cells(Me.COL_THS.Index).Value)
            If strWord <> "" Then wrdList.Add(strWord)
        Next

        ' The result is ignored; exceptions reach cmdOK_Click. With only the edited word, every
        ' group containing it is deleted and nothing is inserted, which dissolves its synonyms.
        Call SetThesaurus(wrdList, Me.m_strWord, Me.m_strDBPath)
    End Sub

    ''' <summary>
    ''' 指定された語句リストを同義語とする
    ''' </summary>
    ''' <param name="lstWords">設定する語句リスト</param>
    ''' <returns>True:設定成功、False:設定失敗</returns>
    ''' <remarks></remarks>
    Private Shared Function SetThesaurus(ByVal lstWords As List(Of String), ByVal strTargetWord As String, ByVal strPath As String) As Boolean
        Dim strSQL As New System.Text.StringBuilder()
        Dim clsDB As clsDB_MDB_CW
        Dim word As String

        Dim blnRet As Boolean
        Dim dtbHit As DataTable
        Dim grCount As Integer = lstWords.Count

        ' Returns False without connecting for an empty list, or for a single entry with no
        ' target. The counts include blank entries.
        If grCount = 0 OrElse (strTargetWord = "" AndAlso grCount < 2) Then
            Return False
        End If

        clsDB = clsPatStory_DBCommon_CW.DBConnect(strPath, New AddInDBMng_BL_CW.WordWindow(m_hWndZ), True, False, True)
        If clsDB Is Nothing Then    'DB接続エラー
            Return False
        End If

        Try
            ' All deletes and inserts share one transaction. Any exception rolls it back and is
            ' rethrown, and Finally disconnects in both paths.
            clsDB.BeginTransaction()

            Dim grList As New List(Of Integer)
            Dim retList As New List(Of String)

            Dim checkGroupStr As String = ""
            ' Builds a quoted, comma-separated list for the IN clause from the non-empty words.
            ' These words also seed the result list.
            For Each word In lstWords

                If word <> "" Then
                    If checkGroupStr <> "" Then checkGroupStr = checkGroupStr & ","
                    checkGroupStr = checkGroupStr & clsUtil_CW.ConvSQLChar(word)
                    retList.Add(word)
                End If
            Next word

            If checkGroupStr <> "" Then
                strSQL.Remove(0, strSQL.Length)

                strSQL.Append(" SELECT TH_GROUP")
                strSQL.Append("      , TH_WORD")
                strSQL.Append(" FROM T_THESAURUS")
                strSQL.Append(" WHERE TH_GROUP IN (")
                strSQL.Append(" SELECT TH_GROUP")
                strSQL.Append(" FROM T_THESAURUS")
                ' Fetches every row of every group that contains any listed word.
                strSQL.Append(" WHERE TH_WORD IN (" & checkGroupStr & "))")

                dtbHit = clsDB.GetDataTable(strSQL.ToString())

                Dim overrideGroupList As New List(Of Integer)

                If strTargetWord <> "" Then
                    ' Groups that hold the target are marked. Their other members are not carried
                    ' over unless they are in the list, so words removed in the grid drop out.
                    overrideGroupList.AddRange((From r As DataRow In dtbHit.Rows
                                           Where "" & r.Item("TH_WORD") = strTargetWord
                                           Select (CType(r.Item("TH_GROUP"), Integer))).ToList())
                End If

                For Each r As DataRow In dtbHit.Rows

                    Dim nowGroupNo As Integer = r.Item("TH_GROUP")
                    Dim nowWord As String = "" & r.Item("TH_WORD")

                    grList.Add(nowGroupNo)


                    ' Members of the other touched groups are merged in. For example, target "car"
                    ' in group 3 {car, auto, vehicle} and list {car, auto, motor} with group 7
                    ' {motor, engine} gives {auto, car, engine, motor}.
                    If overrideGroupList.Contains(nowGroupNo) = False Then
                        retList.Add(nowWord)
                    End If

                Next r

            End If


            ' Distinct removes duplicates from the merge. Sorting only fixes the insert order.
            retList = (From r As String In retList Order By r Distinct).ToList()
            grList = (From r As Integer In grList Order By r Distinct).ToList()

            'Mdb更新(トランザクション処理)
            blnRet = True

            Dim maxNo As Integer

            '既存語句の消去
            If grList.Count = 0 Then
                '空きのグループ番号の取得
                strSQL.Remove(0, strSQL.Length)

                strSQL.Append(" SELECT MAX(TH_GROUP) AS MAX_NO")
                strSQL.Append(" FROM T_THESAURUS")

                dtbHit = clsDB.GetDataTable(strSQL.ToString())
                If dtbHit.Rows.Count > 0 Then
                    ' MAX over an empty table is null; it is passed through NullToZero before 1 is
                    ' added to form a new group number.
                    maxNo = clsUtil_CW.NullToZero(dtbHit.Rows(0)("MAX_NO")) + 1
                End If

            Else
                ' grList is sorted ascending, so the smallest touched group number is reused. In
                ' the example above, the merged group becomes 3.
                maxNo = grList(0)


                'すでに他の語句が登録されている場合
                '既存のグループリストを取得
                Dim strGroup As String = ""
                For Each int As Integer In grList
                    If Not strGroup = "" Then strGroup = strGroup & ","
                    strGroup = strGroup & int.ToString
                Next
                '該当グループの削除
                strSQL.Remove(0, strSQL.Length)
                strSQL.Append(" DELETE FROM T_THESAURUS")
                ' Whole groups are deleted, including words that are reinserted just below from
                ' retList.
                strSQL.Append(" WHERE TH_GROUP IN (" & strGroup & ")")

                clsDB.ExecuteNonQuery(strSQL.ToString())
            End If

            '対象語句が存在しない場合同義語設定なし
            If lstWords.Count > 1 Then
                '新規語句の追加
                For Each words As String In retList
                    strSQL.Remove(0, strSQL.Length)
                    strSQL.Append(" INSERT INTO T_THESAURUS")
                    strSQL.Append(" (TH_GROUP")
                    strSQL.Append(" ,TH_WORD)")
                    strSQL.Append(" VALUES ")
                    strSQL.Append(" (" + clsUtil_CW.ConvSQLNum(maxNo))
                    ' Each word is cut to 255 characters before insertion.
                    strSQL.Append(" ," + clsUtil_CW.ConvSQLChar(Strings.Left(words, 255)) + ")")
                    clsDB.ExecuteNonQuery(strSQL.ToString())
                Next
            Else
                ' A single word with no existing group writes nothing and reports False. If groups
                ' were deleted, it still reports True.
                If grList.Count = 0 Then
                    'なにもなかった場合は、更新なし
                    blnRet = False
                End If
            End If


            clsDB.Commit()

            Return blnRet

        Catch ex As Exception
            '例外が発生した時はロールバックする
            clsDB.Rollback()
            Throw ex
        Finally
            If clsDB IsNot Nothing Then
                Call clsDB.DBDisConnect()
            End If
        End Try

    End Function


    ''' <summary>
    ''' 指定された語句リストの同義語解除を行う
    ''' </summary>
    ''' <param name="lstWords">設定する語句リスト</param>
    ''' <param name="strTargetWord">対象の単語</param>
    ''' <param name="strPath">Mdbのパス</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function DelThesaurus(ByVal lstWords As List(Of String), ByVal strTargetWord As String, ByVal strPath As String) As Boolean
        Dim strSQL As New System.Text.StringBuilder()
        Dim clsDB As clsDB_MDB_CW
        Dim word As String
        Dim retWord As String
        Dim retGroupNo As Integer
        Dim grList As List(Of Integer)
        Dim grCount As Integer = lstWords.Count

        ' At least two entries are required. retWordList(1) is read below, so two non-empty words
        ' are needed, or the index access throws inside the Try and is rolled back and rethrown.
        If grCount < 2 Then Return False


        Dim lngCnt As Integer = 0
        For lngCnt = 0 To lstWords.Count - 1
            Dim strWord As String = lstWords(lngCnt)
            If lstWords.Contains(strWord) = False Then
                lstWords.Add(strWord)
            End If
        Next

        strSQL = New System.Text.StringBuilder()

        clsDB = clsPatStory_DBCommon_CW.DBConnect(strPath, New AddInDBMng_BL_CW.WordWindow(m_hWndZ), True, False, True)
        If clsDB Is Nothing Then    'DB接続エラー
            Return False
        End If

        Try
            Dim retWordList As New List(Of String)
            Dim overrideGroup As Integer
            clsDB.BeginTransaction()
            grList = New List(Of Integer)

            '調査語句的に一つしかないので調べる
            Dim grListStr As String = ""
            For Each word In lstWords
                If word <> "" Then
                    If grListStr <> "" Then grListStr = grListStr & ","
                    grListStr = grListStr & clsUtil_CW.ConvSQLChar(word)
                    retWordList.Add(word)
                End If
            Next

            ' The first non-empty word becomes the target, so any target passed in is not used.
            Dim grListStr1 As String = clsUtil_CW.ConvSQLChar(retWordList(0))
            strTargetWord = retWordList(0)


            Dim dtbHit2 As DataTable = Nothing

            If grListStr <> "" Then
                strSQL.Remove(0, strSQL.Length)

                strSQL.Append(" SELECT TH_GROUP")
                strSQL.Append("      , TH_WORD")
                strSQL.Append(" FROM T_THESAURUS")
                strSQL.Append(" WHERE TH_GROUP IN (")
                strSQL.Append(" SELECT TH_GROUP")
                strSQL.Append(" FROM T_THESAURUS")
                ' Fetches every row of each group that contains the first word.
                strSQL.Append(" WHERE TH_WORD = " & grListStr1 & ")")

                dtbHit2 = clsDB.GetDataTable(strSQL.ToString())
                Dim dblMUNo2 As New List(Of Integer)

                If strTargetWord <> "" Then
                    dblMUNo2.AddRange((From r As DataRow In dtbHit2.Rows
                                       Where "" & r.Item("TH_WORD") = strTargetWord
                                       Select (CType(r.Item("TH_GROUP"), Integer))).ToList())
                End If

                For Each r As DataRow In dtbHit2.Rows

                    retGroupNo = r.Item("TH_GROUP")
                    retWord = "" & r.Item("TH_WORD")

                    ' Keeps only the groups that contain both the first and the second word.
                    If retWord = retWordList(1) Then
                        grList.Add(retGroupNo)
                    End If
                Next r
            End If

            grList = (From r As Integer In grList Order By r Distinct).ToList()

            Dim blnRet As Boolean = True

            If grList.Count = 0 Then

                blnRet = False

            Else
                '――対象の語句のグループを取得
                overrideGroup = grList(0)

                'すでに他の語句が登録されている場合
                '既存のグループリストを取得
                Dim qq = (From r As DataRow In dtbHit2.Rows
                          Where (CType(r.Item("TH_GROUP"), Integer) = overrideGroup) AndAlso (("" & r.Item("TH_WORD")) <> retWordList(0)) AndAlso (("" & r.Item("TH_WORD")) <> retWordList(1))
                          Select r.Item("TH_WORD")).Count()

                Dim qqrrr = "TH_WORD = " & grListStr1

                ' The first word is always removed. The second is removed too when no other member
                ' remains. For example, {A,B,C} minus A,B leaves {B,C}, while {A,B} disappears
                ' entirely.
                If qq = 0 Then
                    qqrrr = qqrrr & " OR TH_WORD = " & clsUtil_CW.ConvSQLChar(retWordList(1))

                End If
                '該当語句の削除
                strSQL.Remove(0, strSQL.Length)
                strSQL.Append(" DELETE FROM T_THESAURUS")
                strSQL.Append(" WHERE TH_GROUP = " & overrideGroup & " And ( ")
                strSQL.Append(qqrrr & " )")

                clsDB.ExecuteNonQuery(strSQL.ToString())

            End If


            ' Committed even when no shared group was found and nothing was deleted; the False
            ' result reports that case.
            clsDB.Commit()

            Return blnRet

        Catch ex As Exception
            '例外が発生した時はロールバックする
            clsDB.Rollback()
            Throw ex
        Finally
            If clsDB IsNot Nothing Then
                Call clsDB.DBDisConnect()
            End If
        End Try
    End Function
#End Region

End Class

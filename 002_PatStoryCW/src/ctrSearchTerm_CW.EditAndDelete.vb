' Part of a user control that fills, deletes and pastes data for three grids backed by
' T_SUPER_LOW, T_EXAMPLE and T_TERM. SetdgvTerm_Low collects the terms below the selected dgvTerm
' row into dgvTerm_Low. The three Del...Data routines share one flow: collect the distinct
' selected rows, confirm, send one batch of SQL through clsPatStoryCW_DB.GetDBResult, then remove
' the grid rows and refresh the buttons with SetModBtnEnabled. SetText hands the held selected
' text to PasteHtml, and GetWhereInSuperLowAlias fills alias placeholders in a WHERE fragment. All
' SQL is built as text with the ConvSQLChar helpers.
Imports System.Text

Imports PatStoryCW.AddInDB_BL_CW
Imports PatStoryCW.clsUtil_CW
Imports Word = Microsoft.Office.Interop.Word

Partial Public Class ctrSearchTerm_CW
    Inherits System.Windows.Forms.UserControl

    Public Enum SEARCH_TYPE
        SuperLow
        Example
        Term
    End Enum

    Private Delegate Sub SelectedCells(cels As IEnumerable(Of DataGridViewCell))

    ''' <summary>
    ''' Fills dgvTerm_Low with the terms reachable downward from the term in row intRow of dgvTerm,
    ''' up to five levels deep in T_SUPER_LOW, each level adding one more self-join. A level only
    ''' counts if every link in its chain has DELETE_FLG false, so a flagged link hides everything
    ''' beneath it. Example: with rows (A,B) and (B,C), selecting A yields B from the first SELECT
    ''' and C from the second, where a matches (A,B) and b matches (B,C) through b.WORD_SUPER =
    ''' a.WORD_LOW.
    ''' </summary>
    Private Sub SetdgvTerm_Low(intRow As Integer)

        Dim oDbResult As DBResult = Nothing

        Dim oData As DataTable

        Dim oStb As New StringBuilder
        Dim oParaInfo As ParaInfo

        ' Recorded before the query runs, so it stays set even when the lookup fails below.
        m_intSelectedRow = intRow

        oStb.Remove(0, oStb.Length)
        oStb.Append(" SELECT WORD_LOW")
        oStb.Append(",WORD_NOTE")
        oStb.Append(" FROM T_SUPER_LOW")
        oStb.Append(" WHERE WORD_SUPER " & ConvSQLChar_WhereEqual(dgvTerm.Rows(intRow).Cells(COL_TERM.Name).Value, False))
        oStb.Append(" AND DELETE_FLG " & ConvSQLChar_WhereEqual(ConvBlnToStr(False), False))

        ' UNION rather than UNION ALL drops duplicate (WORD_LOW, WORD_NOTE) pairs, so a term
        ' reachable by two paths or at two depths appears once.
        oStb.Append(" UNION")
        oStb.Append(" SELECT b.WORD_LOW")
        oStb.Append(",b.WORD_NOTE")
        oStb.Append(" FROM T_SUPER_LOW b")
        oStb.Append(" INNER JOIN T_SUPER_LOW a")
        oStb.Append(" ON b.WORD_SUPER = a.WORD_LOW")
        oStb.Append(" WHERE a.WORD_SUPER " & ConvSQLChar_WhereEqual(dgvTerm.Rows(intRow).Cells(COL_TERM.Name).Value, False))
        oStb.Append(" AND a.DELETE_FLG " & ConvSQLChar_WhereEqual(ConvBlnToStr(False), False))
        oStb.Append(" AND b.DELETE_FLG " & ConvSQLChar_WhereEqual(ConvBlnToStr(False), False))

        oStb.Append(" UNION")
        oStb.Append(" SELECT c.WORD_LOW")
        oStb.Append(",c.WORD_NOTE")
        oStb.Append(" FROM (T_SUPER_LOW c")
        oStb.Append(" INNER JOIN T_SUPER_LOW b")
        oStb.Append(" ON c.WORD_SUPER = b.WORD_LOW)")
        oStb.Append(" INNER JOIN T_SUPER_LOW a")
        oStb.Append(" ON b.WORD_SUPER = a.WORD_LOW")
        oStb.Append(" WHERE a.WORD_SUPER " & ConvSQLChar_WhereEqual(dgvTerm.Rows(intRow).Cells(COL_TERM.Name).Value, False))
        oStb.Append(" AND a.DELETE_FLG " & ConvSQLChar_WhereEqual(ConvBlnToStr(False), False))
        oStb.Append(" AND b.DELETE_FLG " & ConvSQLChar_WhereEqual(ConvBlnToStr(False), False))
        oStb.Append(" AND c.DELETE_FLG " & ConvSQLChar_WhereEqual(ConvBlnToStr(False), False))

        oStb.Append(" UNION")
        oStb.Append(" SELECT d.WORD_LOW")
        oStb.Append(",d.WORD_NOTE")
        oStb.Append(" FROM ((T_SUPER_LOW d")
        oStb.Append(" INNER JOIN T_SUPER_LOW c")
        oStb.Append(" ON d.WORD_SUPER = c.WORD_LOW)")
        oStb.Append(" INNER JOIN T_SUPER_LOW b")
        oStb.Append(" ON c.WORD_SUPER = b.WORD_LOW)")
        oStb.Append(" INNER JOIN T_SUPER_LOW a")
        oStb.Append(" ON b.WORD_SUPER = a.WORD_LOW")
        oStb.Append(" WHERE a.WORD_SUPER " & ConvSQLChar_WhereEqual(dgvTerm.Rows(intRow).Cells(COL_TERM.Name).Value, False))
        oStb.Append(" AND a.DELETE_FLG " & ConvSQLChar_WhereEqual(ConvBlnToStr(False), False))
        oStb.Append(" AND b.DELETE_FLG " & ConvSQLChar_WhereEqual(ConvBlnToStr(False), False))
        oStb.Append(" AND c.DELETE_FLG " & ConvSQLChar_WhereEqual(ConvBlnToStr(False), False))
        oStb.Append(" AND d.DELETE_FLG " & ConvSQLChar_WhereEqual(ConvBlnToStr(False), False))

        oStb.Append(" UNION")
        oStb.Append(" SELECT e.WORD_LOW")
        oStb.Append(",e.WORD_NOTE")
        ' Deepest level, a chain of five rows e to a; terms more than five levels down are never
        ' returned.
        oStb.Append(" FROM (((T_SUPER_LOW e")
        oStb.Append(" INNER JOIN T_SUPER_LOW d")
        oStb.Append(" ON e.WORD_SUPER = d.WORD_LOW)")
        oStb.Append(" INNER JOIN T_SUPER_LOW c")
        oStb.Append(" ON d.WORD_SUPER = c.WORD_LOW)")
        oStb.Append(" INNER JOIN T_SUPER_LOW b")
        oStb.Append(" ON c.WORD_SUPER = b.WORD_LOW)")
        oStb.Append(" INNER JOIN T_SUPER_LOW a")
        oStb.Append(" ON b.WORD_SUPER = a.WORD_LOW")
        oStb.Append(" WHERE a.WORD_SUPER " & ConvSQLChar_WhereEqual(dgvTerm.Rows(intRow).Cells(COL_TERM.Name).Value, False))
        oStb.Append(" AND a.DELETE_FLG " & ConvSQLChar_WhereEqual(ConvBlnToStr(False), False))
        oStb.Append(" AND b.DELETE_FLG " & ConvSQLChar_WhereEqual(ConvBlnToStr(False), False))
        oStb.Append(" AND c.DELETE_FLG " & ConvSQLChar_WhereEqual(ConvBlnToStr(False), False))
        oStb.Append(" AND d.DELETE_FLG " & ConvSQLChar_WhereEqual(ConvBlnToStr(False), False))
        oStb.Append(" AND e.DELETE_FLG " & ConvSQLChar_WhereEqual(ConvBlnToStr(False), False))

        ' Sorts the whole union, mixing all levels together by term.
        oStb.Append(" ORDER BY WORD_LOW")

        oParaInfo = New ParaInfo
        oParaInfo.Type = REQ_TYPE.SelectSQL
        oParaInfo.AddPara("SQL", oStb.ToString)

        '結果_問合せ実行
        oDbResult = clsPatStoryCW_DB.GetDBResult(oParaInfo, m_oWin)
        ' On a failed query the method returns before SetBeforeSearchCond, so dgvTerm_Low keeps
        ' the rows it had.
        If oDbResult Is Nothing Then Exit Sub

        oData = oDbResult.GetTable("DATA")

        SetBeforeSearchCond(dgvTerm_Low, lblMsg_Term_Low, Nothing)

        For inti As Integer = 0 To oData.Rows.Count - 1
            ' Concatenating with an empty string turns DBNull columns into empty text.
            dgvTerm_Low.Rows.Add("" & oData.Rows(inti).Item("WORD_LOW"), "" & oData.Rows(inti).Item("WORD_NOTE"))
        Next

        SetAfterSearchCond(dgvTerm_Low, lblMsg_Term_Low, Nothing)

        '検索されたデータがある場合
        If oData.Rows.Count > 0 Then
            ' The first cell is selected only when rows exist, so an empty result never indexes
            ' row 0.
            dgvTerm_Low.Rows(0).Cells(0).Selected = True
        End If

    End Sub

    ''' <summary>
    ''' Each grid's edit and delete buttons are enabled exactly when that grid has at least one row;
    ''' the delete routines call this after removing rows.
    ''' </summary>
    Private Sub SetModBtnEnabled()
        Dim blnEnabled As Boolean = dgvSuperLow.Rows.Count > 0
        cmdEdit_SuperLow.Enabled = blnEnabled
        cmdDel_SuperLow.Enabled = blnEnabled

        blnEnabled = dgvExample.Rows.Count > 0
        cmdEdit_Example.Enabled = blnEnabled
        cmdDel_Example.Enabled = blnEnabled

        blnEnabled = dgvTerm.Rows.Count > 0
        cmdEdit_Term.Enabled = blnEnabled
        cmdDel_Term.Enabled = blnEnabled
    End Sub

    ''' <summary>
    ''' Deletes the selected rows of dgvSuperLow, each identified by its WORD_SUPER and WORD_LOW
    ''' values. Each row gets two statements: rows with USER_DIV true are deleted outright, while
    ''' rows with USER_DIV false only get DELETE_FLG set. Flagged rows stay in the table, but
    ''' lookups that filter on DELETE_FLG, such as SetdgvTerm_Low, skip them.
    ''' </summary>
    Private Sub DelSuperLowData()
        Dim oDbResult As DBResult

        Dim oCels As DataGridViewSelectedCellCollection = dgvSuperLow.SelectedCells
        Dim intDelIdxList As New List(Of Integer)

        For Each oCel As DataGridViewCell In oCels
            Dim intRow As Integer = oCel.RowIndex
            ' Several selected cells can share one row, so each row index is kept once, and
            ' negative indexes are skipped.
            If intRow >= 0 AndAlso Not intDelIdxList.Exists(Function(x) x = intRow) Then
                intDelIdxList.Add(intRow)
            End If
        Next

        ' With nothing selected there is no dialog and no query.
        If intDelIdxList.Count = 0 Then Exit Sub

        ' Descending order keeps indexes valid for the RemoveAt loop: with rows 1 and 3 selected,
        ' removing 3 first leaves row 1 in place, whereas removing 1 first would shift the old row
        ' 3 to index 2.
        intDelIdxList = intDelIdxList.OrderByDescending(Function(c) c).ToList

        Dim oRes = clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.WQUERY, "确认", "删除选择行的内容。" & vbCrLf & _
                        "（如果被删除就无法恢复）" & vbCrLf & _
                        "是否可以？")
        ' Only Cancel stops the delete; any other dialog result goes on.
        If oRes = DialogResult.Cancel Then Exit Sub

        Dim oParaInfo As New ParaInfo

        oParaInfo.Type = REQ_TYPE.ExecuteSQL

        Dim oStb As New StringBuilder

        For intIdx As Integer = 0 To intDelIdxList.Count - 1

            Dim intRow As Integer = intDelIdxList(intIdx)

            oStb.Remove(0, oStb.Length)
            oStb.Append(" DELETE FROM T_SUPER_LOW")
            oStb.Append(" WHERE WORD_SUPER " & ConvSQLChar_WhereEqual(dgvSuperLow.Rows(intRow).Cells(COL_SUPER.Name).Value, False))
            oStb.Append(" AND WORD_LOW " & ConvSQLChar_WhereEqual(dgvSuperLow.Rows(intRow).Cells(COL_LOW.Name).Value, False))
            oStb.Append(" AND USER_DIV " & ConvSQLChar_WhereEqual(ConvBlnToStr(True), False))
            ' Statements are queued on the one ParaInfo and reach the database together in the
            ' single GetDBResult call after the loop.
            oParaInfo.AddExecuteSQL(oStb.ToString, TransactSQLInfo.TRANSACT_SQL_TYPE.Execute)

            oStb.Remove(0, oStb.Length)
            oStb.Append(" UPDATE T_SUPER_LOW SET")
            oStb.Append(" DELETE_FLG = " & ConvSQLChar(ConvBlnToStr(True)))
            oStb.Append(" WHERE WORD_SUPER " & ConvSQLChar_WhereEqual(dgvSuperLow.Rows(intRow).Cells(COL_SUPER.Name).Value, False))
            oStb.Append(" AND WORD_LOW " & ConvSQLChar_WhereEqual(dgvSuperLow.Rows(intRow).Cells(COL_LOW.Name).Value, False))
            oStb.Append(" AND USER_DIV " & ConvSQLChar_WhereEqual(ConvBlnToStr(False), False))
            oParaInfo.AddExecuteSQL(oStb.ToString, TransactSQLInfo.TRANSACT_SQL_TYPE.Execute)

        Next

        '結果_問合せ実行
        oDbResult = clsPatStoryCW_DB.GetDBResult(oParaInfo, m_oWin)
        ' When GetDBResult returns Nothing, no grid row is removed and the buttons are not
        ' refreshed.
        If oDbResult Is Nothing Then Exit Sub

        For intIdx As Integer = 0 To intDelIdxList.Count - 1

            Dim intRow As Integer = intDelIdxList(intIdx)

            dgvSuperLow.Rows.RemoveAt(intRow)

        Next

        SetModBtnEnabled()

        ' The completion message fills {0} with the delete button's caption.
        clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.MSG, "完成", "已处理为{0}。", cmdDel_SuperLow.Text)

    End Sub

    ''' <summary>
    ''' Same flow as DelSuperLowData for T_EXAMPLE, except that rows are identified by the ID cell,
    ''' whose value is appended directly after "ID = " rather than through ConvSQLChar_WhereEqual.
    ''' </summary>
    Private Sub DelExampleData()
        Dim oDbResult As DBResult

        Dim oCels As DataGridViewSelectedCellCollection = dgvExample.SelectedCells
        Dim intDelIdxList As New List(Of Integer)

        For Each oCel As DataGridViewCell In oCels
            Dim intRow As Integer = oCel.RowIndex
            If intRow >= 0 AndAlso Not intDelIdxList.Exists(Function(x) x = intRow) Then
                intDelIdxList.Add(intRow)
            End If
        Next

        If intDelIdxList.Count = 0 Then Exit Sub

        intDelIdxList = intDelIdxList.OrderByDescending(Function(c) c).ToList

        Dim oRes = clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.WQUERY, "确认", "删除选择行的内容。" & vbCrLf & _
                        "（如果被删除就无法恢复）" & vbCrLf & _
                        "是否可以？")
        If oRes = DialogResult.Cancel Then Exit Sub

        Dim oParaInfo As New ParaInfo

        oParaInfo.Type = REQ_TYPE.ExecuteSQL

        Dim oStb As New StringBuilder

        For intIdx As Integer = 0 To intDelIdxList.Count - 1

            Dim intRow As Integer = intDelIdxList(intIdx)

            oStb.Remove(0, oStb.Length)
            oStb.Append(" DELETE FROM T_EXAMPLE")
            oStb.Append(" WHERE ID = " & dgvExample.Rows(intRow).Cells(COL_ID_EXAMPLE.Name).Value)
            oStb.Append(" AND USER_DIV " & ConvSQLChar_WhereEqual(ConvBlnToStr(True), False))
            oParaInfo.AddExecuteSQL(oStb.ToString, TransactSQLInfo.TRANSACT_SQL_TYPE.Execute)

            oStb.Remove(0, oStb.Length)
            oStb.Append(" UPDATE T_EXAMPLE SET")
            oStb.Append(" DELETE_FLG = " & ConvSQLChar(ConvBlnToStr(True)))
            oStb.Append(" WHERE ID = " & dgvExample.Rows(intRow).Cells(COL_ID_EXAMPLE.Name).Value)
            oStb.Append(" AND USER_DIV " & ConvSQLChar_WhereEqual(ConvBlnToStr(False), False))
            oParaInfo.AddExecuteSQL(oStb.ToString, TransactSQLInfo.TRANSACT_SQL_TYPE.Execute)

        Next

        '結果_問合せ実行
        oDbResult = clsPatStoryCW_DB.GetDBResult(oParaInfo, m_oWin)
        If oDbResult Is Nothing Then Exit Sub

        For intIdx As Integer = 0 To intDelIdxList.Count - 1

            Dim intRow As Integer = intDelIdxList(intIdx)

            dgvExample.Rows.RemoveAt(intRow)

        Next

        SetModBtnEnabled()

        clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.MSG, "完成", "已处理为{0}。", cmdDel_Example.Text)

    End Sub

    ''' <summary>
    ''' Same flow for T_TERM, also keyed by the ID cell, with one extra step for the dependent grid
    ''' below.
    ''' </summary>
    Private Sub DelTermData()
        Dim oDbResult As DBResult

        Dim oCels As DataGridViewSelectedCellCollection = dgvTerm.SelectedCells
        Dim intDelIdxList As New List(Of Integer)

        For Each oCel As DataGridViewCell In oCels
            Dim intRow As Integer = oCel.RowIndex
            If intRow >= 0 AndAlso Not intDelIdxList.Exists(Function(x) x = intRow) Then
                intDelIdxList.Add(intRow)
            End If
        Next

        If intDelIdxList.Count = 0 Then Exit Sub

        intDelIdxList = intDelIdxList.OrderByDescending(Function(c) c).ToList

        Dim oRes = clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.WQUERY, "确认", "删除选择行的内容。" & vbCrLf & _
                        "（如果被删除就无法恢复）" & vbCrLf & _
                        "是否可以？")
        If oRes = DialogResult.Cancel Then Exit Sub

        Dim oParaInfo As New ParaInfo

        oParaInfo.Type = REQ_TYPE.ExecuteSQL

        Dim oStb As New StringBuilder

        For intIdx As Integer = 0 To intDelIdxList.Count - 1

            Dim intRow As Integer = intDelIdxList(intIdx)

            oStb.Remove(0, oStb.Length)
            oStb.Append(" DELETE FROM T_TERM")
            oStb.Append(" WHERE ID = " & dgvTerm.Rows(intRow).Cells(COL_ID_TERM.Name).Value)
            oStb.Append(" AND USER_DIV " & ConvSQLChar_WhereEqual(ConvBlnToStr(True), False))
            oParaInfo.AddExecuteSQL(oStb.ToString, TransactSQLInfo.TRANSACT_SQL_TYPE.Execute)

            oStb.Remove(0, oStb.Length)
            oStb.Append(" UPDATE T_TERM SET")
            oStb.Append(" DELETE_FLG = " & ConvSQLChar(ConvBlnToStr(True)))
            oStb.Append(" WHERE ID = " & dgvTerm.Rows(intRow).Cells(COL_ID_TERM.Name).Value)
            oStb.Append(" AND USER_DIV " & ConvSQLChar_WhereEqual(ConvBlnToStr(False), False))
            oParaInfo.AddExecuteSQL(oStb.ToString, TransactSQLInfo.TRANSACT_SQL_TYPE.Execute)

        Next

        '結果_問合せ実行
        oDbResult = clsPatStoryCW_DB.GetDBResult(oParaInfo, m_oWin)
        If oDbResult Is Nothing Then Exit Sub

        For intIdx As Integer = 0 To intDelIdxList.Count - 1

            Dim intRow As Integer = intDelIdxList(intIdx)

            dgvTerm.Rows.RemoveAt(intRow)

        Next

        ' dgvTerm_Low lists the terms below a dgvTerm row, so it is cleared once no term rows
        ' remain; while rows remain it keeps its last lookup.
        If dgvTerm.Rows.Count = 0 Then dgvTerm_Low.Rows.Clear()

        SetModBtnEnabled()

        clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.MSG, "完成", "已处理为{0}。", cmdDel_Term.Text)

    End Sub

    ''' <summary>
    ''' Pastes m_strSelectedText into the target chosen in cboPasteTarget; blnPasteAfter is true
    ''' exactly when the last-position radio button is checked.
    ''' </summary>
    Private Sub SetText()

        Dim blnPasteAfter As Boolean = rdoSelect_Pos_Last.Checked
        ' intPosIdx is 1 only when the last-position radio is checked and the Example tab is
        ' active; in every other case it is 0 and the text is trimmed below.
        Dim intPosIdx As Integer = If(rdoSelect_Pos_Last.Checked AndAlso tabSearch.SelectedTab.Equals(tpgExample), 1, 0)

        '行の最初を選択の場合
        '空白行を削除
        If intPosIdx = 0 Then
            ' The trimmed result overwrites the field itself, so later uses of m_strSelectedText
            ' see the trimmed text.
            m_strSelectedText = clsUtil_CW.TrimMultiLine(m_strSelectedText)
        End If

        ' Prefixing an empty string turns a Nothing SelectedValue into empty text.
        Dim strPasteTargregtId As String = "" & cboPasteTarget.SelectedValue

        PasteHtml(m_strSelectedText, blnPasteAfter, strPasteTargregtId, False)

    End Sub

    ''' <summary>
    ''' Puts the caller's table aliases in place of the ALIAS_KEY_SUPER and ALIAS_KEY_LOW
    ''' placeholders in a WHERE fragment, so one condition template can be used under different
    ''' aliases. Replace substitutes every occurrence. The super key is replaced first, so any
    ''' ALIAS_KEY_LOW text inside strAliasSuper is then replaced as well.
    ''' </summary>
    Private Shared Function GetWhereInSuperLowAlias(strWHERE As String, _
                                                    strAliasSuper As String, _
                                                    strAliasLow As String) As String

        Dim strRtn As String = strWHERE

        strRtn = Replace(strRtn, ALIAS_KEY_SUPER, strAliasSuper)
        strRtn = Replace(strRtn, ALIAS_KEY_LOW, strAliasLow)

        Return strRtn

    End Function

End Class

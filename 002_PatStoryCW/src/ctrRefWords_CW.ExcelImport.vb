' Fills the dgvWord grid with sign/name pairs, either from a list passed in or from one column of
' an Excel sheet. subExcelRead collects the start row, column and mode from dlgExcelIn_CW and a
' file from an OpenFileDialog, then copies that file under m_strFilePath. Read_excel drives a
' hidden Excel instance through late-bound COM to gather the trimmed cell texts. Words not seen
' before are added to the grid, m_lstSignNamePair, m_lstSignNameCopy, m_lstALLName_Filter and the
' ribbon's SignNameInfo2 entry kept for m_oWin. m_blnLoaded is False while an import runs.
Imports System.IO
Imports System.Text.RegularExpressions

Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Word

Partial Public Class ctrRefWords_CW
    Inherits System.Windows.Forms.UserControl

#Region "字段"

    'Ribbon


#End Region

#Region "子函数 "
    ''' <summary>
    ''' 标记-项目名称  增加到 dgv
    ''' </summary>
    ''' <param name="lstAdd">List(Of KeyValuePair(Of 标记, 项目名称))</param>
    ''' <remarks>Test OK</remarks>
    Private Sub subAddListShow(ByVal lstAdd As List(Of KeyValuePair(Of String, String)))

        ''是否有新的 标记-项目名称
        Dim blnHaveNewMaster As Boolean = False
        ''保存到模板中的 标记-项目名称 项目名称lst
        Dim lstNew As List(Of KeyValuePair(Of String, String))
        ' newName and newSign remember the first pair added in this call, so that after sorting
        ' the grid its row can be found again, selected and scrolled into view.
        Dim newName As String = ""
        Dim newSign As String = ""
        lstNew = New List(Of KeyValuePair(Of String, String))


        For Each sign_name As KeyValuePair(Of String, String) In lstAdd

            ' CheckSign stays empty and the name is taken from the pair's Key, so every row added
            ' here has an empty sign and the pair's Value is not read.
            Dim CheckSign As String = ""
            Dim CheckName As String = sign_name.Key

            ''有无相同的 标记-项目名称
            Dim blnHave As Boolean = False

            ''检查此 标记-项目名称 是否已登録
            For Each row As DataGridViewRow In dgvWord.Rows
                ' The new-row placeholder and rows with both sign and name blank are skipped;
                ' matching is by name alone, so a name already present under any sign counts as
                ' registered.
                If row.IsNewRow = False Then
                    Dim sign As String = "" & dgvWord(COL_SIGN.Index, row.Index).Value
                    Dim ProName As String = "" & dgvWord(COL_NAME.Index, row.Index).Value
                    If sign = "" AndAlso ProName = "" Then

                    Else
                        If ProName = CheckName Then
                            blnHave = True
                            Exit For
                        End If
                    End If

                End If
            Next

            ''未发现
            If blnHave = False Then
                ' The sign and name are written again into the last two columns, after two False
                ' flags and the group value Non.
                dgvWord.Rows.Add(CheckSign, CheckName, False, False, SIGN_NAME_IN_GROUP.Non, CheckSign, CheckName)
                ''有新增
                blnHaveNewMaster = True
                lstNew.Add(New KeyValuePair(Of String, String)(CheckSign, CheckName))
                If newName = "" Then
                    newName = CheckName
                    newSign = CheckSign
                End If

            End If

            ' The filter list is checked on the exact sign+name pair, separately from the grid
            ' check, so a name already in the grid can still be added here if the list lacks that
            ' pair; the list never gets the same pair twice.
            Dim findIndex As Integer = m_lstALLName_Filter.FindIndex(Function(pair As SignPair) pair.m_strSign = CheckSign AndAlso pair.m_strName = CheckName)
            If findIndex = -1 Then
                m_lstALLName_Filter.Add(New SignPair(CheckSign, CheckName, False))
            End If

        Next


        '' Ribbon->Dict_Sign_Word_info 增加 标记-项目名称
        If lstNew.Count > 0 Then
            ' The ribbon entry is looked up by m_oWin; with no entry, the new pairs reach only the
            ' grid and the filter list.
            Dim objSignNameInfo2 As rbnCW.SignNameInfo2 = Nothing
            If m_rbn.m_dicDocBySignName.ContainsKey(m_oWin) Then
                objSignNameInfo2 = m_rbn.m_dicDocBySignName.Item(m_oWin)
                objSignNameInfo2.subSignNameAdd(lstNew)
            End If
        End If

        ' Sorting comes before the search because it changes row indices.
        If blnHaveNewMaster Then

            ''显示排序
            SortGrid(RefDocWordsDgvSortComparer.SORT_TYPE.Sign)

            For Each row As DataGridViewRow In dgvWord.Rows
                If row.IsNewRow = False Then


                    ' Example: keys "A" and "B", neither in the grid, give newName "A"; after the
                    ' sort, the row with an empty sign and name "A" gets the selection.
                    If newSign = "" & dgvWord(COL_SIGN.Index, row.Index).Value AndAlso newName = "" & dgvWord(COL_NAME.Index, row.Index).Value Then

                        ''已登録
                        dgvWord.ClearSelection()
                        row.Cells(COL_NAME.Index).Selected = True

                        ' The grid scrolls only when the row is off screen, so a visible row keeps
                        ' the current scroll position.
                        If row.Displayed = False Then
                            dgvWord.FirstDisplayedScrollingRowIndex = row.Index
                        End If
                        Exit For
                    End If
                End If
            Next

        End If

    End Sub
    ''' <summary>
    ''' XML文档未保存时 保存确认
    ''' </summary>
    Private Sub subSaveXmlConfirm()

        Dim blnEdited As Boolean = False


        Try
            ' The scan stops at the first row whose COL_EDITED cell converts to True.
            For Each row As DataGridViewRow In dgvWord.Rows
                If row.IsNewRow = False Then
                    If CBool(dgvWord(COL_EDITED.Index, row.Index).Value) Then
                        blnEdited = True
                        Exit For
                    End If
                End If
            Next

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrRefWords_CW.doc_Shutdown", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Log输出 debug
    ''' </summary>
    ''' <param name="strMsg"></param>
    Private Sub WriteDebugLog(strFuncName As String, strMsg As String)
        ' Messages are dropped unless debug mode is on; when on, they are logged at DBG level.
        If m_blnDebugMode = False Then Return

        clsLog_CW.WriteLog(strFuncName, clsLog_CW.ERR_LEVEL.DBG, strMsg)
    End Sub


#End Region

#Region "子函数 Excel"

    Private Sub subExcelRead()
        '行
        Dim intExcel_y As Integer = -1
        '列 开始
        Dim intExcel_ex As Integer = -1
        '列 结束
        Dim intExcel_e As Integer = -1

        Dim strExcelPath As String = ""

        Dim copyfile As String = ""

        Using objEx As New dlgExcelIn_CW

            If objEx.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
                Return
            End If

            ' The start row, the column and the mode all come from the dialog; a value below zero
            ' in any of them stops the import after the file is chosen, with an input-error
            ' message.
            intExcel_y = objEx.excel_strat
            intExcel_e = objEx.excel_e
            intExcel_ex = objEx.mode

        End Using


        Using openfile As New OpenFileDialog
            'フィルタ
            openfile.Filter = "Exce文件(*.xls,*.xlsx)|*.xls;*.xlsx"
            'フィルタの初期表示番号
            openfile.FilterIndex = 1
            'Dialogのタイトル
            openfile.Title = "请选择要读取的文件。"
            'selectボタンクリック時Dialog表示
            If openfile.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            Else
                'savePathに選択ファイルパス（フルパス）が代入される
                strExcelPath = openfile.FileName
            End If
        End Using
        '未选择就退出
        If strExcelPath = "" Then Exit Sub


        ''文件格式 xls吗？
        Dim findExtension As String = Path.GetExtension(strExcelPath)

        ' The extension check ignores case, so ".XLSX" passes as well as ".xlsx".
        If findExtension.ToUpper = "." + "xls".ToUpper() OrElse findExtension.ToUpper = "." + "xlsx".ToUpper() Then
            'Excel读取 
        Else
            clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.WAR, "文件格式不正确", "请再次操作。")
            Exit Sub


        End If


        If intExcel_y < 0 OrElse intExcel_ex < 0 OrElse intExcel_e < 0 Then
            clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.WAR, "输入错误", "请再次操作。")
            Exit Sub
        End If

        If File.Exists(strExcelPath) = True Then
            '相同文件存在的话 覆盖
            copyfile = Me.m_strFilePath + Me.m_EX_file + "" & findExtension
            ' The chosen file is only read by File.Copy; Excel opens the copy, which overwrites
            ' any earlier copy with the same name and is deleted in the Finally block.
            File.Copy(strExcelPath, copyfile, True)
        Else
            clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.ERR_MUST, "文件不存在", clsUtil_CW.GetStringFormat("未发现文件。" + vbCrLf + "（{0}）", strExcelPath))
            Exit Sub
        End If

        Dim h_Frm As frmWait_CW
        h_Frm = Nothing
        h_Frm = New frmWait_CW(Me)
        h_Frm.ShowMsg("处理中．．．", False)

        h_Frm.Update()
        ' Set back to True in the Finally block; the early exits above leave it as it was.
        m_blnLoaded = False
        ' An Exit Sub inside this Try still runs Finally, so the copy is deleted, the wait form is
        ' closed and m_blnLoaded is restored on every path after this point.
        Try

            Dim lstWord As List(Of String)
            lstWord = New List(Of String)

            '读取Excel
            If Me.Read_excel(copyfile, intExcel_y, intExcel_e, lstWord) = False Then
                clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.WAR, "输入错误", "请再次操作。")
                Exit Sub
            End If

            If lstWord.Count > 0 Then
                ' Mode 1 replaces the grid and both pair lists with the sheet's words; any other
                ' mode appends to them.
                If intExcel_ex = 1 Then
                    dgvWord.Rows.Clear()

                    ''保存用
                    m_lstSignNamePair.Clear()
                    m_lstSignNameCopy.Clear()

                End If

                Dim objSignNameInfo2 As rbnCW.SignNameInfo2 = Nothing
                If m_rbn.m_dicDocBySignName.ContainsKey(m_oWin) Then
                    objSignNameInfo2 = m_rbn.m_dicDocBySignName.Item(m_oWin)
                End If

                For Each strWord As String In lstWord
                    Dim strTmpWord As String = strWord
                    '未登録
                    If m_lstSignNamePair.Exists(Function(pair As KeyValuePair(Of String, String)) pair.Value = strTmpWord) = False Then
                        m_lstSignNamePair.Add(New KeyValuePair(Of String, String)("", strTmpWord))
                        m_lstSignNameCopy.Add(New KeyValuePair(Of String, String)("", strTmpWord))

                        ' Rows from Excel carry True in the fourth column and the Excel group,
                        ' unlike rows from subAddListShow.
                        dgvWord.Rows.Add("", strTmpWord, False, True, SIGN_NAME_IN_GROUP.Excel, "", strTmpWord)

                        ' Here the filter list is matched on name only, so an existing entry with
                        ' any sign blocks the add.
                        Dim findIndex As Integer = m_lstALLName_Filter.FindIndex(Function(pair As SignPair) pair.m_strName = strTmpWord)
                        If findIndex = -1 Then
                            m_lstALLName_Filter.Add(New SignPair("", strTmpWord, True))
                        End If

                        If objSignNameInfo2 IsNot Nothing Then
                            objSignNameInfo2.subSignNameAdd2("", strTmpWord)
                        End If

                    End If

                Next

                '排序 sort  SortGrid
                Dim DGV_SORT As RefDocWordsDgvSortComparer.SORT_TYPE = RefDocWordsDgvSortComparer.SORT_TYPE.Sign
                ' The current sort is kept: an ascending glyph on the name column means sort by
                ' word, otherwise by sign.
                If COL_NAME.HeaderCell.SortGlyphDirection = SortOrder.Ascending Then
                    DGV_SORT = RefDocWordsDgvSortComparer.SORT_TYPE.Word
                End If
                SortGrid(DGV_SORT)

            End If


        Catch ex As Exception
            ' Errors are only logged; the user sees no message, and words added before the failure
            ' stay in the grid.
            clsLog_CW.WriteLog(Me.Name + "::subExcelRead", clsLog_CW.ERR_LEVEL.ERR, ex.ToString)

        Finally

            ''删除备份用的文件
            File.Delete(copyfile)

            If h_Frm IsNot Nothing AndAlso h_Frm.IsDisposed = False Then
                h_Frm.Close()
                h_Frm.Dispose()
            End If

            m_blnLoaded = True
        End Try

    End Sub

    ''' <summary>
    ''' Appends the words of one column to lstWord in row order, starting at intExcel_y; intExcel_Ex
    ''' is the column number. Returns False only when a COM call throws.
    ''' </summary>
    Private Function Read_excel(copyfile As String, intExcel_y As Integer, intExcel_Ex As Integer, lstWord As List(Of String)) As Boolean
        Dim blnret As Boolean = False

        Dim excel_y As Integer = intExcel_y
        Dim excel_Ex As Integer = intExcel_Ex
        Dim ExcelApp As Object = Nothing
        Dim ExcelWbs As Object = Nothing
        Dim ExcelWb As Object = Nothing
        Dim objRng As Object = Nothing
        Dim ExcelSheet As Object = Nothing

        Dim objUsed As Object

        Try
            ' A separate hidden Excel instance is created; the Finally block closes the workbook
            ' without saving, quits Excel and releases every COM reference so no Excel process is
            ' left running.
            ExcelApp = CreateObject("Excel.Application")
            ExcelApp.Visible = False
            ExcelWbs = ExcelApp.Workbooks

            ExcelWb = ExcelWbs.open(copyfile)

            ExcelSheet = ExcelWb.ActiveSheet

            Dim cntWord_pre As Integer = -1

            Dim cntWord As Integer = 0
            Dim cntSign As Integer = 0
            Dim rngAdd As String = ""


            Dim UserSignSpecial As String = "%%%"
            '单元格内的分行符
            Dim SignEnter As String = vbCrLf

            '最终行取得
            Dim intRow_e As Integer = 0
            Dim strWords As String = ""

            objUsed = Nothing
            objUsed = ExcelSheet.UsedRange
            If objUsed IsNot Nothing Then
                Dim strExcelUsedRng As String = objUsed.Address(False, False)

                clsUtil_CW.MRComObject(objUsed)

                ' The last used row comes from the UsedRange address: "A1:C42" gives 42 through
                ' the trailing-digits match. A single-cell address such as "A1" has no colon, so
                ' intRow_e stays 0 and nothing is read.
                If strExcelUsedRng.Contains(":") Then
                    Dim regexText As New Regex("\d+$")
                    '符合字符串的part的最终行 取得
                    Dim matchText As Match = regexText.Match(strExcelUsedRng)

                    ''符合字符串的part的最终行 取得
                    Integer.TryParse(matchText.Value, intRow_e)

                End If

            End If

            '指定行数迄今执行
            If intRow_e > 0 Then
                ' The row read is excel_y, which advances by one each pass in step with i; a start
                ' row past intRow_e reads nothing.
                For i As Integer = excel_y To intRow_e

                    Dim cell As Object = ExcelSheet.Cells(excel_y, excel_Ex)

                    Dim objRngN As Object = Nothing
                    Dim objRngS As Object = Nothing
                    Dim cellsSign As Object = Nothing

                    ''项目名称
                    Dim ProName As String = cell.Value
                    If ProName Is Nothing Then ProName = ""


                    'セルは結合しているか
                    If cell.MergeCells = True Then
                        objRngS = cell.MergeArea
                        '最初に検索の場合
                        If rngAdd <> objRngS.Address(False, False) Then
                            rngAdd = objRngS.Address(False, False)
                            objRngN = ExcelSheet.Range(rngAdd)
                            cellsSign = objRngN.Cells
                            cntSign = cellsSign.Count

                            Dim range_value As String = ""

                            For iSign As Integer = 0 To cntSign - 1

                                Dim cellSign As Object = Nothing

                                cellSign = cellsSign.Item(iSign + 1)

                                Dim cell_value As String = cellSign.Value

                                If cell_value IsNot Nothing AndAlso cell_value.Length > 0 Then
                                    range_value = range_value + cell_value + SignEnter
                                End If
                                clsUtil_CW.MRComObject(cellSign)
                            Next


                            ProName = range_value
                        Else
                            ProName = ""
                        End If
                        '最終のセル
                    Else
                        ' Leaving a merged area clears rngAdd, so a later merged area is read
                        ' afresh and this row counts toward the empty-row stop.
                        rngAdd = ""
                    End If
                    clsUtil_CW.MRComObject(objRngS)
                    clsUtil_CW.MRComObject(cellsSign)

                    objRngS = Nothing
                    cellsSign = Nothing
                    clsUtil_CW.MRComObject(objRngS)
                    clsUtil_CW.MRComObject(cellsSign)

                    clsUtil_CW.MRComObject(objRngN)
                    clsUtil_CW.MRComObject(cell)

                    ' Trim also strips the trailing vbCrLf added while joining merged cells.
                    ProName = ProName.Trim
                    cntWord = ProName.Length
                    If cntWord > 0 Then
                        lstWord.Add(ProName)
                    End If


                    ' Stop at the second empty row in a row; continuation rows of a merged area
                    ' keep the count of the row before them.
                    If cntWord_pre = 0 AndAlso cntWord = 0 Then
                        Exit For
                    End If

                    excel_y = excel_y + 1
                    ' Example with A5:A7 merged: row 5 sets the previous count to 3, rows 6 and 7
                    ' keep it at 3, an empty unmerged row 8 sets it to 0, and an empty row 9 ends
                    ' the loop.
                    If cntWord > 0 OrElse rngAdd = "" Then cntWord_pre = cntWord

                Next
            End If

            ' True is set only after the loop ends without an exception, including when intRow_e
            ' is 0.
            blnret = True

        Catch ex As Exception
            clsLog_CW.WriteLog(Me.Name + "::read_excel", clsLog_CW.ERR_LEVEL.ERR, ex.ToString)
        Finally

            clsUtil_CW.MRComObject(ExcelSheet)

            ' Close(False) discards any change to the copied workbook, so no save prompt can block
            ' the hidden instance.
            If ExcelWb IsNot Nothing Then
                ExcelWb.Close(False)
            End If
            clsUtil_CW.MRComObject(ExcelWb)
            clsUtil_CW.MRComObject(ExcelWbs)

            If ExcelApp IsNot Nothing Then
                ExcelApp.Quit()
            End If

            clsUtil_CW.MRComObject(ExcelApp)

        End Try

        Return blnret

    End Function


#End Region

End Class

' Implements a Word task-pane search panel with three tabs (aliases, examples, terms), each backed
' by a DataGridView. Buttons either call the matching search or delete routine or open a modal add
' or edit dialog keyed by the selected row. Double-clicking a cell or pressing the set button puts
' grid text into m_strSelectedText and then calls SetText. Switching tabs saves the chosen tab to
' the user parameters. Moving the current cell in the term grid starts a timer whose tick loads
' dependent terms into dgvTerm_Low. Every handler catches exceptions and reports them through
' ShowErr with its own name.
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports Word = Microsoft.Office.Interop.Word

Partial Public Class ctrSearchTerm_CW
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' The position radio-button handler calls SetrdoSelectEnabled only while this flag is True;
    ''' CheckedChanged events are ignored while it is False.
    ''' </summary>
    Dim m_blnInitalized As Boolean = False

    Dim m_poiMouseDown As Point = Point.Empty

    Dim m_intSelectedRow As Integer = -1

    ''' <summary>
    ''' While True, dgvTerm_CurrentCellChanged returns at once, so no timer starts and dgvTerm_Low
    ''' is not reloaded.
    ''' </summary>
    Dim m_blnModTerm As Boolean = False
    ''' <summary>
    ''' Text handed to SetText, filled by the double-click handlers and by cmdSet_Click on the
    ''' example tab.
    ''' </summary>
    Dim m_strSelectedText As String = ""

    Dim m_blnSearching As Boolean = False 'True: 正在检索中, False: 检索已经完成

    ''' <summary>
    ''' Exposes the Word window given to this pane, which the add and edit dialogs below also
    ''' receive as m_oWin.
    ''' </summary>
    Public ReadOnly Property TargetWindow As Word.Window
        Get
            Return m_oWin
        End Get
    End Property

    '构造函数
    ' rbn: 打开页面上的Ribbon
    ' oWin: 打开页面的对应的Window
    Public Sub New(ByVal rbn As rbnCW, ByVal oWin As Word.Window)
        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        SetInit(rbn, oWin)
    End Sub

    '选择数据库
    Private Sub cmdSelectDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectDB.Click

        Try
            '选择数据库
            clsPatStoryCW_DB.SetUpDB(Me.Parent)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrSearchTerm.cmdSelectDB_Click", ex)
        End Try

    End Sub

    '数据登入
    Private Sub cmdImportTermData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImportTermData.Click

        Try

            ' Built from m_oWin's window handle and used only as the owner of the error message
            ' below.
            Dim wwin = New clsPatStoryCW_BL.WordWindow(WordHanleUtility.GetHandleByWordWindow(m_oWin))

            '检测当前连接的数据库是否可以使用
            Dim oDBParaInfo = New AddInDB_BL_CW.ParaInfo
            ' Asks only whether the connected database can be used, so the import dialog opens
            ' only for a usable database.
            oDBParaInfo.Type = AddInDB_BL_CW.REQ_TYPE.AvailableDB

            Dim oDBResult As AddInDB_BL_CW.DBResult = clsPatStoryCW_DB.GetDBResult(oDBParaInfo, Me)
            ' A Nothing result means the availability check itself failed, so an error is shown
            ' and the import is skipped.
            If oDBResult Is Nothing Then
                Call clsPatStory_Msg_CW.ShowMsg(wwin, clsPatStory_Msg_CW.MSG_TYPE.ERR, "错误", _
                        "数据登录时出现错误。")
                Exit Sub
            End If

            ' 判断打开的数据库是否可用
            If Not oDBResult.Available Then
                ' No message is shown here; an unavailable database simply ends the click.
                Exit Sub
            End If

            ' Using disposes the dialog once the modal ShowDialog returns.
            Using dlg = New dlgImportTermDataW_CW(Me, False)
                dlg.ShowDialog(Me)
            End Using

        Catch ex As System.Exception
            clsPatStory_Msg_CW.ShowErr("ctrSearchTerm.cmdImportTermData_Click", ex)
        End Try

    End Sub

#Region "1_SuperLow: 俗称、简称、别名"
    Private Sub cmdSearch_SuperLow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSearch_SuperLow.Click
        Try
            SearachSuperLowData()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrSearchTerm.cmdSearch_SuperLow_Click", ex)
        End Try
    End Sub

    Private Sub cmdAdd_SuperLow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd_SuperLow.Click
        Try
            ' Add passes an empty key, while Edit passes the selected row's COL_SUPER text to the
            ' same dialog.
            Using dlg = New dlgModSuperLowW(m_oWin, "")
                dlg.ShowDialog(Me)
            End Using
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrSearchTerm.cmdAdd_SuperLow_Click", ex)
        End Try
    End Sub

    Private Sub cmdEdit_SuperLow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdit_SuperLow.Click
        Try
            ' Edit works on the row of the first selected cell; no selection or a negative row
            ' index ends the click quietly.
            If dgvSuperLow.SelectedCells.Count = 0 Then
                Exit Sub
            End If

            Dim intRow = dgvSuperLow.SelectedCells(0).RowIndex
            If intRow < 0 Then
                Exit Sub
            End If

            ' Prefixing with "" converts the cell object to a string, so an empty cell gives an
            ' empty key instead of Nothing.
            Using dlg = New dlgModSuperLowW(m_oWin, "" & dgvSuperLow.Rows(intRow).Cells(COL_SUPER.Name).Value)
                dlg.ShowDialog(Me)
            End Using
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrSearchTerm.cmdEdit_SuperLow_Click", ex)
        End Try
    End Sub

    Private Sub cmdDel_SuperLow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDel_SuperLow.Click
        Try
            DelSuperLowData()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrSearchTerm.cmdDel_SuperLow_Click", ex)
        End Try
    End Sub
    Private Sub cmdSearch_Example_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSearch_Example.Click
        Try
            SearachExampleData()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrSearchTerm.cmdSearch_Example_Click", ex)
        End Try
    End Sub

    Private Sub cmdAdd_Example_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd_Example.Click
        Try
            ' Add passes -1 as the ID, while Edit passes the row's COL_ID_EXAMPLE value.
            Using dlg = New dlgModExampleW_CW(m_oWin, -1)
                dlg.ShowDialog(Me)
            End Using
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrSearchTerm.cmdAdd_Example_Click", ex)
        End Try
    End Sub

    Private Sub cmdEdit_Example_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdit_Example.Click
        Try
            If dgvExample.SelectedCells.Count = 0 Then
                Exit Sub
            End If

            Dim intRow = dgvExample.SelectedCells(0).RowIndex
            If intRow < 0 Then
                Exit Sub
            End If

            ' The ID cell value is passed as an object and converted implicitly to the dialog's
            ' parameter type.
            Using dlg = New dlgModExampleW_CW(m_oWin, dgvExample.Rows(intRow).Cells(COL_ID_EXAMPLE.Name).Value)
                dlg.ShowDialog(Me)
            End Using

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrSearchTerm.cmdEdit_Example_Click", ex)
        End Try
    End Sub

    Private Sub cmdDel_Example_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDel_Example.Click
        Try
            DelExampleData()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrSearchTerm.cmdDel_Example_Click", ex)
        End Try
    End Sub

    Private Sub cmdSearch_Term_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSearch_Term.Click
        Try
            SearachTermData()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrSearchTerm.cmdSearch_Term_Click", ex)
        End Try
    End Sub

    Private Sub cmdAdd_Term_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd_Term.Click
        Try
            ' As with examples, -1 is used for a new term, and Edit passes the COL_ID_TERM value.
            Using dlg = New dlgModTermW(m_oWin, -1)
                dlg.ShowDialog(Me)
            End Using
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrSearchTerm.cmdAdd_Term_Click", ex)
        End Try
    End Sub

    Private Sub cmdEdit_Term_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdit_Term.Click
        Try


            If dgvTerm.SelectedCells.Count = 0 Then
                Exit Sub
            End If

            Dim intRow = dgvTerm.SelectedCells(0).RowIndex
            If intRow < 0 Then
                Exit Sub
            End If

            Using dlg = New dlgModTermW(m_oWin, dgvTerm.Rows(intRow).Cells(COL_ID_TERM.Name).Value)
                dlg.ShowDialog(Me)
            End Using

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrSearchTerm.cmdEdit_Term_Click", ex)
        End Try
    End Sub

    Private Sub cmdDel_Term_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDel_Term.Click
        Try
            DelTermData()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrSearchTerm.cmdDel_Term_Click", ex)
        End Try
    End Sub

    Private Sub cmdSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSet.Click
        Try
            ' On the example tab, text is taken only when the current cell is in the COL_EXAMPLE
            ' column. On the other tabs, SetText uses whatever m_strSelectedText already holds.
            If tabSearch.SelectedTab.Equals(tpgExample) Then
                Dim oCell As DataGridViewCell = dgvExample.CurrentCell
                If oCell Is Nothing Then
                    Exit Sub
                End If

                Dim nRow = oCell.RowIndex
                If nRow < 0 Then
                    Exit Sub
                End If
                Dim nCol = oCell.ColumnIndex

                If nCol = COL_EXAMPLE.Index Then

                    Dim content = "" & dgvExample.Rows(nRow).Cells(COL_EXAMPLE.Name).Value


                    ' Each newline together with the whitespace after it, including further
                    ' newlines, collapses to one LF. Every LF then becomes CRLF plus an
                    ' ideographic space U+3000, which indents each following line. For example,
                    ' "A" LF LF "  B" becomes "A" LF "B" and then "A" CRLF U+3000 "B" before the
                    ' multi-line trim.
                    content = clsUtil_CW.ConvCrLfToLf(content)
                    content = Regex.Replace("" & content, "\n\s*", vbLf)
                    content = clsUtil_CW.TrimMultiLine(Replace(content, vbLf, vbCrLf & ChrW(&H3000)))

                    m_strSelectedText = content

                Else
                    Exit Sub
                End If
            End If

            SetText()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrSearchTerm.cmdSet_Click", ex)
        End Try

    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        ' CloseCtrl does all the closing work; this handler has no error trap of its own.
        CloseCtrl()
    End Sub

    ''' <summary>
    ''' This handler is shared by the alias, dependent-term and term grids. It copies the clicked
    ''' cell's text from any column, and a header row index of -1 is ignored.
    ''' </summary>
    Private Sub dgv_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvSuperLow.CellDoubleClick, dgvTerm_Low.CellDoubleClick, dgvTerm.CellDoubleClick
        Try

            Dim nRow = e.RowIndex
            If nRow < 0 Then
                Exit Sub
            End If

            Dim dgv As DataGridView = sender
            Dim content = "" & dgv.Rows(nRow).Cells(e.ColumnIndex).Value

            m_strSelectedText = content
            SetText()

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrSearchTerm.dgvExample_CellDoubleClick", ex)
        End Try
    End Sub

    Private Sub dgvExample_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvExample.CellDoubleClick
        Try
            Dim nRow = e.RowIndex
            ' Unlike the other grids, only the example text column reacts, and its text is
            ' normalized the same way as in cmdSet_Click.
            If nRow < 0 OrElse Not e.ColumnIndex = COL_EXAMPLE.Index Then
                Exit Sub
            End If

            Dim content = "" & dgvExample.Rows(nRow).Cells(COL_EXAMPLE.Name).Value

            content = clsUtil_CW.ConvCrLfToLf(content)
            content = Regex.Replace("" & content, "\n\s*", vbLf)
            content = clsUtil_CW.TrimMultiLine(Replace(content, vbLf, vbCrLf & ChrW(&H3000)))

            m_strSelectedText = content

            SetText()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrSearchTerm.dgvExample_CellDoubleClick", ex)
        End Try
    End Sub

    Private Sub dgv_CellEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvSuperLow.CellEnter, dgvTerm_Low.CellEnter, dgvTerm.CellEnter
        Try
            Dim dgv As DataGridView = sender
            ' dgvTerm_Low with no selected cell skips SetCopyText. Every other grid, and
            ' dgvTerm_Low with a selection, always refreshes it.
            If dgv.Equals(dgvTerm_Low) AndAlso dgvTerm_Low.SelectedCells.Count = 0 Then
            Else
                SetCopyText(dgv)
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrSearchTerm.dgv_CellEnter", ex)
        End Try
    End Sub

    Private Sub tabSearch_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tabSearch.SelectedIndexChanged
        Try
            ' If the tab name matches none of the cases, SuperLow is saved as the default.
            Dim nDefault = SEARCH_TYPE.SuperLow
            Select Case tabSearch.SelectedTab.Name

                Case tpgSuperLow.Name
                    nDefault = SEARCH_TYPE.SuperLow
                    SetCopyText(dgvSuperLow)
                Case tpgExample.Name
                    nDefault = SEARCH_TYPE.Example
                    SetCopyText(dgvExample)
                Case tpgTerm.Name
                    nDefault = SEARCH_TYPE.Term
                    SetCopyText(dgvTerm)
            End Select

            ' The chosen tab is stored as an integer under DEFAULT_SEARCH_TAB and written out at
            ' once on every tab switch.
            m_htParaUser.Item("DEFAULT_SEARCH_TAB") = CInt(nDefault)
            clsUtil_CW.SaveAppUserPara(m_htParaUser)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrSearchTerm.tabSearch_SelectedIndexChanged", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by both position radio buttons.
    ''' </summary>
    Private Sub rdoSelect_Pos_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoSelect_Pos_Carret.CheckedChanged, rdoSelect_Pos_Last.CheckedChanged
        Try
            If m_blnInitalized Then
                SetrdoSelectEnabled()
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrSearchTerm.rdoSelect_Pos_CheckedChanged", ex)
        End Try
    End Sub

    Private Sub dgvTerm_CurrentCellChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgvTerm.CurrentCellChanged
        '单元行发生变化时
        If m_blnModTerm Then Return

        ' An empty grid or no selection starts no timer, so dgvTerm_Low keeps its previous rows.
        If dgvTerm.Rows.Count = 0 Then Return

        If dgvTerm.SelectedCells.Count = 0 Then Return

        ' Loading dependent terms is deferred to tim_Tick about one second after the cell change.
        tim.Interval = 1000
        tim.Start()
    End Sub

    Private Sub tim_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tim.Tick
        ' Stopping first makes the timer fire once per start instead of repeating every second.
        tim.Stop()
        ' A tick pending when the last rows were deleted finds no current cell.
        If dgvTerm.CurrentCell Is Nothing Then Return
        '查询依存词语
        SetdgvTerm_Low(dgvTerm.CurrentCell.RowIndex)
    End Sub


#End Region

    '此用户控件相关文档关闭时前的处理（由ThisAdin发生“Shutdown”事件时触发）
    Private Sub doc_Shutdown()

        Try
            ' 将此user控件从自定义窗格中去掉
            ' 此user控件由Contol生成时会自动追加到自定的窗格中，因此此操作必须实施，否则会出现问题。
            Globals.ThisAddIn_CW.CustomTaskPanes.Remove(m_cp)
        Catch ex As Exception
            ' Errors while removing the pane are reported rather than passed on to the shutdown
            ' caller.
            clsPatStory_Msg_CW.ShowErr("ctrSearchTerm.doc_Shutdown", ex)
        End Try

    End Sub

End Class

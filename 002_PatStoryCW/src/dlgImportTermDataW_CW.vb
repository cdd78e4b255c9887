' Lets the user bulk-load one of three kinds of term data (super/low word chains, method example
' sentences, or patent terms with readings) from one sheet of an .xls workbook into the database.
' The user picks a file and a sheet, then maps each target field row in dgvTerm to a sheet column
' through the ITEM_NAME_EXCEL combo column, whose choices come from a schema-only query. On
' import, CheckInputData validates the mapping on the UI thread, and CheckExcelData runs on a
' worker thread to fetch, trim, fill down and validate the rows into m_dtExcel while collecting
' problems in m_dtErr; the user then reviews the errors or confirms the data. ImportTermData turns
' each row into records, and AddLineData, UpdateData and AddData queue their SQL on one ParaInfo,
' which is sent in a single call. The m_blnLoadData flag stops programmatic combo changes from
' triggering grid rebuilds, and m_blnThErr carries failures from the worker back to the click
' handler.
Imports System.Text
Imports System.Text.RegularExpressions

Public Class dlgImportTermDataW_CW
    ''' <summary>
    ''' Pairs a database column name with the value to store in it; AddData and UpdateData paste
    ''' Field verbatim into the SQL, so it must be one of the grid's field keys, such as WORD_SUPER
    ''' or TERM_WORD.
    ''' </summary>
    Private Class ImportData
        Private m_strField As String    '取价的操作面名
        Private m_strValue As String    '取价的数据
        Public Sub New(ByVal strField As String, ByVal strValue As String)
            m_strField = strField
            m_strValue = strValue
        End Sub

        Public ReadOnly Property Field() As String
            Get
                Return m_strField
            End Get
        End Property
        Public ReadOnly Property Value() As String
            Get
                Return m_strValue
            End Get
        End Property
    End Class

    '提示
    Private Const TIP_OPEN_EXCEL_FILE As String = "打开用在一次性读取的用语例文数据的Excel文件 。"
    Private Const TIP_IMPORT As String = "一次性读取用语例文数据。"

    '页面名
    Private Const TABLE_SUPER_LOW_NAME As String = "上位／下位语"
    Private Const TABLE_EXAMPLE_NAME As String = "测定法等例文"
    Private Const TABLE_TERM_NAME As String = "专利技术用语"
    Private Const TABLE_SPECIFICATION_NAME As String = "说明书例文"
    Private Const TABLE_SPEC_HEADER_NAME As String = "说明书例文页眉"
    Private Const TABLE_THESAURUS_NAME As String = "词库"    '词库

    '项目名
    Private Const COL_SUPER_NAME As String = "上位词"
    Private Const COL_LOW_NAME As String = "下位词"
    Private Const COL_NOTE_NAME As String = "备注"
    Private Const COL_METHOD_NAME As String = "方法"
    Private Const COL_EXAMPLE_NAME As String = "例文"
    Private Const COL_TERM_NAME As String = "用语"
    Private Const COL_KANA_NAME As String = "读"
    Private Const COL_MEAN_NAME As String = "解释"
    Private Const COL_HEADER_ID_NAME As String = "页眉 ID"
    Private Const COL_SOURCE_NAME As String = "来源"
    Private Const COL_DOC_NO_NAME As String = "公报号"
    Private Const COL_PATENT_NAME_NAME As String = "发明／实用新型的名称"
    Private Const COL_FORM_KEY_NAME As String = "界面按钮"
    Private Const COL_PARAGRAPH_NAME As String = "段落号"
    Private Const COL_SENTENCE_NAME As String = "句子号"
    Private Const COL_ID_NAME As String = "ID"
    Private Const COL_USER_DIV_NAME As String = "用户区分"
    Private Const COL_DELETE_FLAG_NAME As String = "删除标识"
    Private Const COL_GROUP_NAME As String = "组"
    Private Const COL_WORD_NAME As String = "语句"

    Private Const CBO_ID_KEY As String = "ID"
    Private Const CBO_TEXT_KEY As String = "TEXT"

    ''' <summary>
    ''' Deepest low-word level offered: SetdgvTerm creates rows WORD_LOW1 to WORD_LOW4, and
    ''' CheckInputData, CheckExcelData and ImportTermData all scan levels up to this bound, so
    ''' changing it changes the grid and the level arrays together.
    ''' </summary>
    Private Const LOW_DATA_NEST_MAX As Integer = 4

    ''' <summary>
    ''' Set while code changes the combos or the grid, so the SelectedIndexChanged handlers return
    ''' at once; SetdgvTerm and SetdgvComboBox save and restore it, while SetInit and
    ''' SetImportExcelInfo force it back to False.
    ''' </summary>
    Private m_blnLoadData As Boolean = False    '数据读取
    ''' <summary>
    ''' Written by the worker thread in CheckExcelData and by ImportTermData, and read by
    ''' cmdImport_Click after Join; it is reset at the start of each import.
    ''' </summary>
    Private m_blnThErr As Boolean = False   '线程中发生的错误是否标识

    ''' <summary>
    ''' Holds rows of ROW_NO, ITEM_NAME, ITEM_NAME_EXCEL and ERR_MSG; ROW_NO is DBNull for
    ''' whole-sheet or mapping errors and otherwise holds the 1-based index of the fetched row.
    ''' </summary>
    Private m_dtErr As DataTable    '检测时错误信息
    ''' <summary>
    ''' Holds the checked, non-blank rows built by CheckExcelData; they are shown for confirmation
    ''' and then read by ImportTermData. Its columns are named by the grid display names, not by the
    ''' sheet headers.
    ''' </summary>
    Private m_dtExcel As DataTable
    ''' <summary>
    ''' Cleared at the start of each check, then keyed by the display name of every field whose
    ''' value went through the min/max range check.
    ''' </summary>
    Private m_htFld_Num As New Hashtable    '数值的时候，被判断为升值的项目

    '在combobox中及所选择的页面
    Private m_strSheet As String

    '在combobox中及所选择的文件元素
    Private m_sType As ctrSearchTerm_CW.SEARCH_TYPE
    ''' <summary>
    ''' Supplies TargetWindow for the database calls and, in SetInit, the selected tab that picks
    ''' the default data type.
    ''' </summary>
    Private m_ctrParent As ctrSearchTerm_CW

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="ctrParent">親コントロール</param>
    ''' <remarks>
    ''' </remarks>
    Public Sub New(ByVal ctrParent As ctrSearchTerm_CW, Optional ByVal blnForTCheck As Boolean = False)
        InitializeComponent()

        ' Must be stored before SetInit runs, because SetInit reads m_ctrParent.tabSearch to
        ' choose the default type.
        m_ctrParent = ctrParent
        ' When blnForTCheck is True, cboType offers only the super/low word type.
        SetInit(blnForTCheck)
    End Sub

    ''' <summary>
    ''' 打开Excel文件
    ''' </summary>
    ''' <param name="sender">引发事件的对象。</param>
    ''' <param name="e">事件的数据</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub cmdOpenExcelFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpenExcelFile.Click
        Try
            ' Exceptions thrown while choosing the file or reading its sheets are shown in an
            ' error dialog instead of escaping the event.
            SetImportExcelInfo()
        Catch ex As Exception
            Call clsPatStory_Msg_CW.ShowErr(Me, "dlgImportTermData.cmdOpenExcelFile_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' 数据的读取
    ''' </summary>
    ''' <param name="sender">引发事件的对象。</param>
    ''' <param name="e">事件的数据</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub cmdImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImport.Click
        ' The worker runs CheckExcelData, which takes its type and sheet from m_sType and
        ' m_strSheet rather than from the combos, so both fields are set before Start.
        Dim thCheck As New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf CheckExcelData)) 'Excel数据的检测线程
        ' Progress window shown during the check; the Finally block closes it on every exit path,
        ' including the early Exit Sub returns inside the Try.
        Dim fm As frmWait_CW = New frmWait_CW(Me)        '处理中画面

        Try
            Dim blnImportData As Boolean

            '由异常线程发生的错误的初始化
            m_blnThErr = False

            '错误的初始化
            m_dtErr.Rows.Clear()

            '输入数据的检测
            If Not CheckInputData() Then
                ' Failed input checks have already shown their own message and moved the focus, so
                ' the handler just returns.
                Exit Sub
            End If

            '专利技术用语和例文区分
            m_sType = CType(cboType.SelectedValue, ctrSearchTerm_CW.SEARCH_TYPE)

            'Excel的页面名
            m_strSheet = cboSheet.Text

            '数据检测处理
            fm.ShowMsg("正在检查读取数据．．．", False)

            ' *** 线程开始
            thCheck.IsBackground = True
            ' IsBackground keeps the worker from holding the process open if the application exits
            ' during a check.
            thCheck.Start()

            '处理中画面的更新
            fm.Update()
            ' The wait form and the dialog are painted before Join, because Join blocks this UI
            ' thread until CheckExcelData returns and nothing repaints during the check.
            Me.Update()

            ' *** 线程结束
            '    ( 等待线程的结束 )
            thCheck.Join()

            Me.Update()

            '是否有线程异常的发生
            If m_blnThErr Then
                ' A worker exception or a failed data fetch takes precedence over per-row errors,
                ' because m_dtErr may be only partly filled in that case.
                Call clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.ERR, "错误", "数据检测时出现错误。")
                Exit Sub
            End If

            ' Any collected error, whether from the mapping or from a row, blocks the import: the
            ' list is shown and nothing is written.
            If m_dtErr.Rows.Count > 0 Then
                Using dlgErr As New dlgShowImportErr_CW(Nothing, "", "")
                    dlgErr.ShowDlg(m_dtErr)
                End Using
                Exit Sub
            End If

            '再确认数据读取
            Using dlg As New dlgConfirmImportedData_CW(Nothing, "", "")
                ' Cancel in the confirmation dialog leaves the database untouched, since
                ' ImportTermData has not yet queued any SQL.
                If dlg.ShowDlg(m_dtExcel) = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
            End Using

            'DBに取り込む
            blnImportData = ImportTermData()

            Me.Update()

            ' ImportTermData reports a missing database result through m_blnThErr too, reusing the
            ' flag that was cleared at the start of this handler.
            If m_blnThErr Then
                Call clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.ERR, "错误", "数据登录时出现错误。")
                Exit Sub
            End If

            ' A False result without the flag means the database layer returned a result whose
            ' Available was False; no message is shown in that case.
            If blnImportData Then
                Call clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.NONE, "完成", "{0}已完成。", _
                                                                                    cmdImport.Text)

                ' Rebuilding the grid after a successful import clears every column mapping.
                Call SetdgvTerm()

                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If

        Catch ex As Exception
            Call clsPatStory_Msg_CW.ShowErr(Me, "dlgImportTermData.cmdImport_Click", ex)
        Finally
            ' fm may already be disposed by this point, so it is closed only while it is still
            ' alive.
            If Not (fm Is Nothing) Then
                If Not fm.IsDisposed Then
                    fm.Close()
                End If
            End If
        End Try
    End Sub

    ''' <summary>
    ''' 页面名的选择是否发生了变动
    ''' </summary>
    ''' <param name="sender">引发事件的对象。</param>
    ''' <param name="e">事件的数据</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub cboSheet_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSheet.SelectedIndexChanged
        Try
            ' Ignores programmatic sheet changes, such as SetImportExcelInfo selecting index 0;
            ' that method calls SetdgvComboBox itself.
            If m_blnLoadData Then Exit Sub

            ' A new sheet brings new column names, so the mapping list and every chosen mapping
            ' are reset.
            Call SetdgvComboBox()

        Catch ex As Exception
            Call clsPatStory_Msg_CW.ShowErr(Me, "dlgImportTermData.cboSheet_SelectedIndexChanged", ex)
        End Try
    End Sub

    ''' <summary>
    ''' 数据类型的模式
    ''' </summary>
    ''' <param name="sender">引发事件的对象。</param>
    ''' <param name="e">事件的数据</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub cboType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboType.SelectedIndexChanged
        Try
            ' Ignored during SetInit, which sets the default type and then builds the grid itself.
            If m_blnLoadData Then Exit Sub

            ' Changing the type replaces the whole set of target field rows, so the existing
            ' mappings are discarded.
            Call SetdgvTerm()

        Catch ex As Exception
            Call clsPatStory_Msg_CW.ShowErr(Me, "dlgImportTermData.cboSheet_SelectedIndexChanged", ex)
        End Try
    End Sub

    ''' <summary>
    ''' dgvTerm中节点类型，所属地发生变动的时候
    ''' </summary>
    ''' <param name="sender">引发事件的对象。</param>
    ''' <param name="e">事件的数据</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub dgvItems_CellEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvTerm.CellEnter
        Dim blnChange As Boolean

        Try
            Dim dgv As DataGridView = CType(sender, DataGridView)

            ' Entering any combo-box cell sends F4, which opens that cell's drop-down so a sheet
            ' column can be picked with one click.
            If TypeOf (dgv.Columns(e.ColumnIndex)) Is DataGridViewComboBoxColumn Then
                blnChange = True
            End If

            If blnChange Then
                SendKeys.Send("{F4}")
            End If

        Catch ex As Exception
            Call clsPatStory_Msg_CW.ShowErr(Me, "dlgImportTermData.dgvItems_CellEnter", ex)
        End Try
    End Sub

    ''' <summary>
    ''' dgvItems_DataError(Empty)(Import时)
    ''' </summary>
    ''' <param name="sender">引发事件的对象。</param>
    ''' <param name="e">事件的数据</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub dgvItems_DataError(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgvTerm.DataError
    End Sub

    ''' <summary>
    ''' 初始化设置
    ''' </summary>
    ''' <param name="blnForTCheck">检测结果</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub SetInit(ByVal blnForTCheck As Boolean)
        Dim dr As DataRow
        Dim dt As New DataTable

        Try
            ' Keeps the combo changes below, including setting cboType.SelectedValue, from firing
            ' the change handlers; the Finally block resets the flag to False.
            m_blnLoadData = True

            Call tip.SetToolTip(cmdOpenExcelFile, TIP_OPEN_EXCEL_FILE)    '打开Excel文件
            Call tip.SetToolTip(cmdImport, TIP_IMPORT)    '数据的读取
            Call tip.SetToolTip(cmdClose, "关闭该窗口。")

            '根据dpi设置调整控件的大小
            Call clsPatStory_Common_CW_BL.SetGridElementSizeByDpi(dgvTerm)

            'Excel文件名
            Me.lblExcelFile.Text = ""

            'Excel的页面名
            cboSheet.Items.Clear()

            '输入数据的类型
            cboType.Items.Clear()

            '表示数据中的数据一览
            dgvTerm.Rows.Clear()

            '数据类型
            dt.Columns.Add(CBO_ID_KEY, GetType(System.Int32))
            dt.Columns.Add(CBO_TEXT_KEY, GetType(System.String))

            ' The super/low type is offered in every case; the other two types are added only when
            ' blnForTCheck is False.
            If True Then
                dr = dt.NewRow
                dr(CBO_ID_KEY) = ctrSearchTerm_CW.SEARCH_TYPE.SuperLow
                dr(CBO_TEXT_KEY) = TABLE_SUPER_LOW_NAME
                dt.Rows.Add(dr)
            End If

            ')当是检测的结果，根据表单不一样所导数据的类型也会有所不同
            '）测试方法等的例文，专利技术用语。
            If Not blnForTCheck Then
                dr = dt.NewRow
                dr(CBO_ID_KEY) = ctrSearchTerm_CW.SEARCH_TYPE.Example
                dr(CBO_TEXT_KEY) = TABLE_EXAMPLE_NAME
                dt.Rows.Add(dr)

                dr = dt.NewRow
                dr(CBO_ID_KEY) = ctrSearchTerm_CW.SEARCH_TYPE.Term
                dr(CBO_TEXT_KEY) = TABLE_TERM_NAME
                dt.Rows.Add(dr)
            End If

            ' Binding the ID column as ValueMember makes SelectedValue return the integer value of
            ' SEARCH_TYPE, which the Select Case statements and CType compare against.
            Me.cboType.DataSource = dt
            Me.cboType.DisplayMember = CBO_TEXT_KEY
            Me.cboType.ValueMember = CBO_ID_KEY

            '对应检查错误的面，显示必要的数据类型 20-06-26
            Dim stDefaultType As ctrSearchTerm_CW.SEARCH_TYPE = ctrSearchTerm_CW.SEARCH_TYPE.SuperLow
            ' Matching the parent's current tab opens the dialog on the type the user was viewing;
            ' any other tab falls back to super/low.
            If m_ctrParent.tabSearch.SelectedTab.Equals(m_ctrParent.tpgExample) Then
                stDefaultType = ctrSearchTerm_CW.SEARCH_TYPE.Example
            ElseIf m_ctrParent.tabSearch.SelectedTab.Equals(m_ctrParent.tpgTerm) Then
                stDefaultType = ctrSearchTerm_CW.SEARCH_TYPE.Term
            End If

            ' m_blnLoadData is still True, so this does not trigger SetdgvTerm. SetdgvTerm is
            ' called explicitly below.
            ' The value is passed as the column's type (Int32): Mono matches an enum against no row.
            Me.cboType.SelectedValue = CInt(stDefaultType)

            '错误数据
            m_dtErr = New DataTable
            ' ROW_NO stays DBNull for errors about the mapping or about the sheet as a whole.
            m_dtErr.Columns.Add("ROW_NO", GetType(System.Int32))
            m_dtErr.Columns.Add("ITEM_NAME", GetType(System.String))        '操作面的项目的插入名
            m_dtErr.Columns.Add("ITEM_NAME_EXCEL", GetType(System.String))
            m_dtErr.Columns.Add("ERR_MSG", GetType(System.String))

            '数据一览的设置
            Call SetdgvTerm()

        Finally
            m_blnLoadData = False
        End Try
    End Sub

    ''' <summary>
    ''' 数据一览的设置
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub SetdgvTerm()
        Dim blnLoadData As Boolean

        Try
            ' Saves the caller's guard value, so that a call nested inside SetInit does not switch
            ' the guard off early.
            blnLoadData = m_blnLoadData
            m_blnLoadData = True

            '在表格中组合框的初始化
            ITEM_NAME_EXCEL.Items.Clear()
            ' An empty first item means "not mapped"; every later check skips a row whose
            ' ITEM_NAME_EXCEL is empty.
            ITEM_NAME_EXCEL.Items.Add("")

            '清空表格中的数据
            dgvTerm.Rows.Clear()

            ' With no type selected the grid stays empty and SetdgvComboBox is not reached.
            If cboType.SelectedIndex < 0 Then Exit Sub

            ' Each row is added by position: a field key, a required flag, two empty values, a
            ' length figure, a False flag and the display name. The field key becomes the database
            ' column, and the display name becomes the query alias and the m_dtExcel column name.
            Select Case cboType.SelectedValue
                Case ctrSearchTerm_CW.SEARCH_TYPE.SuperLow
                    dgvTerm.Rows.Add("WORD_SUPER", True, "", "", 255, False, COL_SUPER_NAME)
                    ' Levels 1 to LOW_DATA_NEST_MAX get the keys WORD_LOW1 to WORD_LOW4, and only
                    ' level 1 is required (i = 1 is True only once). For i = 3 the display name is
                    ' 下位词3(下位词2の下位词) under the key WORD_LOW3.
                    For i As Integer = 1 To LOW_DATA_NEST_MAX
                        Dim strName As String
                        strName = COL_LOW_NAME & i
                        If i > 1 Then
                            strName &= "(下位词" & i - 1 & "の下位词)"
                        End If
                        strName = strName
                        dgvTerm.Rows.Add("WORD_LOW" & i, i = 1, "", "", 255, False, strName)
                    Next
                    ' The note is optional; ImportTermData stores it with each super/low pair.
                    dgvTerm.Rows.Add("WORD_NOTE", False, "", "", 255, False, COL_NOTE_NAME)
                Case ctrSearchTerm_CW.SEARCH_TYPE.Example
                    dgvTerm.Rows.Add("EX_TITLE", True, "", "", 255, False, COL_METHOD_NAME)
                    dgvTerm.Rows.Add("EX_SENTENCE", True, "", "", 65536, False, COL_EXAMPLE_NAME)
                Case ctrSearchTerm_CW.SEARCH_TYPE.Term
                    dgvTerm.Rows.Add("TERM_WORD", True, "", "", 255, False, COL_TERM_NAME)
                    dgvTerm.Rows.Add("TERM_KANA", True, "", "", 255, False, COL_KANA_NAME)
                    dgvTerm.Rows.Add("TERM_MEAN", True, "", "", 255, False, COL_MEAN_NAME)
                    ' In the term type the example sentence is optional, while in the example type
                    ' it is required.
                    dgvTerm.Rows.Add("EX_SENTENCE", False, "", "", 65536, False, COL_EXAMPLE_NAME)
            End Select

            '将必需项目的色彩变為可区分
            Dim style As DataGridViewCellStyle
            Dim dataGridViewRow As DataGridViewRow
            ' Required rows get a tint on the display-name cell for both the normal and the
            ' selection background, so the mark stays visible when the cell is selected.
            For i As Integer = 0 To dgvTerm.Rows.Count - 1
                dataGridViewRow = dgvTerm.Rows(i)

                '必需项目的设置
                If dataGridViewRow.Cells(Me.REQUIRED_ITEM.Name).Value Then

                    '背景色
                    style = dataGridViewRow.Cells(Me.ITEM_NAME.Name).Style
                    style.BackColor = Color.LightGoldenrodYellow
                    style.SelectionBackColor = Color.LightGoldenrodYellow

                    style = Nothing
                End If
            Next

            ' Refills the mapping list from the current sheet, so it matches the new rows, and
            ' re-evaluates whether import can be enabled.
            Call SetdgvComboBox()

        Finally
            m_blnLoadData = blnLoadData
        End Try
    End Sub

    ''' <summary>
    ''' 设置导入Excel文件的相关信息
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub SetImportExcelInfo()
        Try
            ' Set for the whole method, so selecting the first sheet below does not trigger a
            ' second SetdgvComboBox call; the Finally block resets it to False, even on Cancel.
            m_blnLoadData = True

            Dim strExcelFile As String
            '文件选择
            Using dlgOpen As New OpenFileDialog
                ' The filter offers only the .xls format.
                dlgOpen.Filter = "Excel 97-2003文件(*.xls)|*.xls"
                dlgOpen.FilterIndex = 1
                dlgOpen.Title = "请选择要读取的文件。"

                '选择要存储的文件
                If dlgOpen.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
                    ' Cancel leaves the previous file, sheets and mappings as they were.
                    Exit Sub
                End If
                strExcelFile = dlgOpen.FileName
            End Using

            'Excelファイルのテーブルスキーマを取得する
            Dim paraSC As New AddInDB_BL_CW.ParaInfo
            paraSC.Type = AddInDB_BL_CW.REQ_TYPE.ExcelSchema
            paraSC.AddPara("EXCEL_FILE", strExcelFile)
            Dim ds_SC As AddInDB_BL_CW.DBResult
            ds_SC = clsPatStoryCW_DB.GetDBResult(paraSC, m_ctrParent.TargetWindow)
            ' On a null schema result an error is shown and the method returns before the sheet
            ' list or the file label are touched.
            If ds_SC Is Nothing Then
                ' エラー
                Call clsPatStory_Msg_CW.ShowMsg(m_ctrParent, clsPatStory_Msg_CW.MSG_TYPE.ERR, "错误", "数据检测时出现错误。")
                Exit Sub
            End If
            Dim dt_SC As DataTable = ds_SC.GetTable("DATA")

            'テーブル(シート)名
            Dim drSheet() As DataRow
            ' Only rows whose TABLE_TYPE is TABLE are candidates for sheets.
            drSheet = dt_SC.Select("TABLE_TYPE = 'TABLE'")
            Me.cboSheet.Items.Clear()
            For i As Integer = 0 To drSheet.Length - 1
                Dim strSheetName As String
                strSheetName = CType(drSheet(i)("TABLE_NAME"), String)
                ' Worksheets are listed with a trailing $, which is stripped for display; for
                ' example Sheet1$ appears as Sheet1, and names without the $ are skipped.
                If Strings.Right(strSheetName, 1) = "$" Then
                    strSheetName = Strings.Left(strSheetName, Len(strSheetName) - 1)
                    Me.cboSheet.Items.Add(strSheetName)
                End If
            Next
            ' The first sheet is preselected; with no sheets the combo stays empty and
            ' SetdgvComboBox exits at its sheet check.
            If Me.cboSheet.Items.Count > 0 Then
                Me.cboSheet.SelectedIndex = 0
            End If

            'Excel文件
            Me.lblExcelFile.Text = strExcelFile

            ' Runs after the label is set, because SetdgvComboBox and the later queries read the
            ' file path from lblExcelFile.
            Call SetdgvComboBox()

        Finally
            m_blnLoadData = False
        End Try
    End Sub

    ''' <summary>
    ''' 设置Combo
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub SetdgvComboBox()
        Dim blnLoadData As Boolean
        Dim i As Integer
        Dim sqlExcel As New StringBuilder
        Try
            ' Saves the caller's guard value, so that nesting inside SetdgvTerm or
            ' SetImportExcelInfo keeps their guard in place.
            blnLoadData = m_blnLoadData
            m_blnLoadData = True

            'Excel文件被选择了么
            If (Me.lblExcelFile.Text = "") OrElse (Me.cboSheet.SelectedIndex < 0) Then Exit Sub

            'ComboBox的初始化
            For i = 0 To Me.dgvTerm.Rows.Count - 1
                ' Clears the mapped values before the item list is rebuilt, so no cell holds a
                ' column name that the new list lacks.
                Me.dgvTerm.Rows(i).Cells(Me.ITEM_NAME_EXCEL.Name).Value = ""
            Next

            Me.ITEM_NAME_EXCEL.Items.Clear()
            Me.ITEM_NAME_EXCEL.Items.Add("")

            If Me.cboSheet.SelectedIndex >= 0 Then
                'Select命令（不捕获数据）
                'Excel文件中，ColumnName
                sqlExcel.Remove(0, sqlExcel.Length)
                sqlExcel.Append(" SELECT *")
                sqlExcel.Append(" FROM " & clsUtil_CW.GetExecTableName(Me.cboSheet.Text))  'テーブル名
                ' WHERE 1=0 returns no rows, only the column set, which is all the mapping list
                ' needs.
                sqlExcel.Append(" WHERE 1=0")

                '参数的设置
                Dim para As New AddInDB_BL_CW.ParaInfo
                para.Type = AddInDB_BL_CW.REQ_TYPE.SelectSQL_Excel
                para.AddPara("EXCEL_FILE", Me.lblExcelFile.Text)
                para.AddPara("SQL", sqlExcel.ToString())

                'Command的再现
                Dim dsResult As AddInDB_BL_CW.DBResult
                dsResult = clsPatStoryCW_DB.GetDBResult(para, m_ctrParent.TargetWindow)
                ' On failure the list holds only the empty item, so no field can be mapped until a
                ' sheet or file is chosen again.
                If dsResult Is Nothing Then
                    '错误
                    Call clsPatStory_Msg_CW.ShowMsg(m_ctrParent, clsPatStory_Msg_CW.MSG_TYPE.ERR, "错误", "数据检测时出现错误。")
                    Exit Sub
                End If

                '数据检测
                Dim dtResult As DataTable
                dtResult = dsResult.GetTable("DATA")

                '解析Excel项目名
                For Each column As DataColumn In dtResult.Columns

                    Dim strItemName As String = CType(column.ColumnName, System.String)

                    ' Each sheet column name becomes a mapping choice, in the sheet's column
                    ' order.
                    Me.ITEM_NAME_EXCEL.Items.Add(strItemName)
                Next
            End If
        Finally
            ' Runs on every exit path, so the import button reflects the current file label and
            ' grid row count even after an early return.
            SetcmdImportEnabled()
            '処理の終了
            m_blnLoadData = blnLoadData
        End Try
    End Sub

    ''' <summary>
    ''' Excel数据的读取按钮的设置
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub SetcmdImportEnabled()
        ' Enabled only when a file path is shown and the grid has at least one row; CheckInputData
        ' checks the sheet choice later.
        Me.cmdImport.Enabled = CBool(If((Me.lblExcelFile.Text = "") OrElse (Me.dgvTerm.Rows.Count <= 0), 0, 1))
    End Sub

    ''' <summary>
    ''' 输入数据的检测
    ''' </summary>
    ''' <returns>检测结果</returns>
    ''' <remarks>
    ''' </remarks>
    Private Function CheckInputData() As Boolean
        ' Filled while walking the grid, so the low-level gap check below can look up any level's
        ' mapping by its field key.
        Dim htFld_ItemExcel As New Hashtable      '操作面名   ・Excel操作面名的HashTable( key :  "操作面面名"  , value : "插入名")

        '页面名的选择检测
        If Not clsCheckCtrl_CW.ChkComboBoxNotNull(Me.cboSheet, clsCheckCtrl_CW.COMBOBOX_CHECK_DATA.ITEM, lblSheet.Text) Then
            Return False
        End If

        '数据类型的选择检测
        If Not clsCheckCtrl_CW.ChkComboBoxNotNull(Me.cboType, clsCheckCtrl_CW.COMBOBOX_CHECK_DATA.VALUE, lblType.Text) Then
            Return False
        End If

        ' Stops at the first required field, in grid order, that has no column mapped, and puts
        ' the cursor on its mapping cell.
        For i As Integer = 0 To Me.dgvTerm.Rows.Count - 1
            Dim dgvRow As DataGridViewRow 'DataGridViewRow

            dgvRow = Me.dgvTerm.Rows(i)
            htFld_ItemExcel("" & dgvRow.Cells(Me.FIELD_NAME.Name).Value) = "" & dgvRow.Cells(Me.ITEM_NAME_EXCEL.Name).Value

            '数据是否有被选择
            If dgvRow.Cells(Me.REQUIRED_ITEM.Name).Value AndAlso _
                                                        "" & dgvRow.Cells(Me.ITEM_NAME_EXCEL.Name).Value = "" Then

                Call clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.ERR, "输入错误", _
                    "请选择""{0}""。", dgvRow.Cells(Me.ITEM_NAME.Name).Value)

                '焦点移动
                Me.dgvTerm.Focus()

                Me.dgvTerm.CurrentCell = dgvRow.Cells(Me.ITEM_NAME_EXCEL.Name)

                Return False
            End If

            dgvRow = Nothing
        Next

        '上位／下位语的时候，下位词的选择欠缺
        If Me.cboType.SelectedValue = ctrSearchTerm_CW.SEARCH_TYPE.SuperLow Then
            Dim match As Match
            Dim intLow As Integer

            For i As Integer = 0 To Me.dgvTerm.Rows.Count - 1
                Dim dgvRow As DataGridViewRow '　DataGridViewRow

                dgvRow = Me.dgvTerm.Rows(i)

                '检查是否是操作面
                match = Regex.Match("" & dgvRow.Cells(Me.FIELD_NAME.Name).Value, "^" & Regex.Escape("WORD_LOW") & "(\d+)$")
                ' Only rows whose key is WORD_LOW followed by digits take part; WORD_SUPER and
                ' WORD_NOTE do not match the pattern.
                If match.Success Then
                    ' Flags a gap in the level chain, meaning a level that is not mapped while the
                    ' next one is. For example, WORD_LOW2 empty with WORD_LOW3 mapped fails; level
                    ' 4 is excluded because there is no deeper level to compare.
                    If Integer.TryParse("" & match.Groups(1).Value, intLow) AndAlso _
                        intLow > 0 AndAlso intLow < LOW_DATA_NEST_MAX AndAlso _
                        htFld_ItemExcel("WORD_LOW" & intLow) = "" AndAlso _
                        htFld_ItemExcel("WORD_LOW" & (intLow + 1)) <> "" Then

                        Call clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.ERR, "输入错误", _
                            "选择""{0}""时，请选择""{1}""。", "WORD_LOW" & (intLow + 1), "WORD_LOW" & intLow)

                        '焦点移动
                        Me.dgvTerm.Focus()

                        Me.dgvTerm.CurrentCell = dgvRow.Cells(Me.ITEM_NAME_EXCEL.Name)

                        Return False
                    End If
                End If

                dgvRow = Nothing
            Next
        End If

        Return True
    End Function

    ''' <summary>
    ''' Excel数据的检测
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub CheckExcelData()
        Dim blnAddV As Boolean       '行中有数据
        Dim blnValid As Boolean      '项目的检测结果

        Dim drTerm_Grid As DataGridViewRow       '数据一览的行
        Dim drExcel As DataRow           ' Excel操作数据
        Dim drNew As DataRow             ' ExcelData一览的新行

        Dim idxExcel As Integer
        Dim intDefaultRowIdx As Integer
        Dim intLevel As Integer
        Dim objNum As Object

        Dim strValue As String
        Dim strField_Value As String

        Dim dsResult As AddInDB_BL_CW.DBResult
        Dim dtResult As DataTable
        Dim para As AddInDB_BL_CW.ParaInfo

        Dim sSqlExcel As String = ""
        Dim sb As New StringBuilder
        ' Keyed by sheet column name. Each value starts as the column name itself and is replaced
        ' by the grid field key once a grid row maps that column, which is what the level search
        ' below tests with ContainsValue.
        Dim htFld_Excel As New Hashtable        'HashTable( key : "Excel项目名" , value : "操作面名")
        Dim htFld_ItemName As New Hashtable     'HashTable( key : "操作面名" , value : "项目名")
        ' Remembers, per level key, the parent value from the previous non-blank row; the
        ' fill-down uses it for blank parents.
        Dim htPFld_Value As New Hashtable       '前一行的上位数据
        Dim strFieldKey As String = ""       '操作面名的key值
        Dim ds_Excel As New DataSet             'Excel的DataTable
        ' Level keys from WORD_SUPER down to the deepest mapped low level; it stays empty unless
        ' the type is super/low and a low level is mapped.
        Dim strILevel(-1) As String
        '------------------------------------
        '      处理开始
        '------------------------------------
        Try
            '------------------------------------
            '        初始化
            '------------------------------------
            m_htFld_Num.Clear()
            htFld_Excel.Clear()
            htFld_ItemName.Clear()

            '------------------------------------
            '     Excel数据的项目名的取得
            '------------------------------------
            'selectcommand的设置
            sb.Remove(0, sb.Length)
            ' Runs a schema-only query again, so the mapped names are checked against the sheet as
            ' it is now on disk rather than against the list loaded earlier.
            sb.Append(" SELECT * ")
            sb.Append(" FROM " & clsUtil_CW.GetExecTableName(m_strSheet))
            sb.Append(" WHERE 1=0")

            '参数的设置
            para = New AddInDB_BL_CW.ParaInfo
            para.Type = AddInDB_BL_CW.REQ_TYPE.SelectSQL_Excel
            para.AddPara("EXCEL_FILE", Me.lblExcelFile.Text)
            para.AddPara("SQL", sb.ToString())

            'Command的再现
            dsResult = clsPatStoryCW_DB.GetDBResult(para, m_ctrParent.TargetWindow)

            If dsResult Is Nothing Then
                '错误
                Call clsPatStory_Msg_CW.ShowMsg(m_ctrParent, clsPatStory_Msg_CW.MSG_TYPE.ERR, "错误", "数据检测时出现错误。")
                Exit Sub
            End If

            dtResult = dsResult.GetTable("DATA")

            'Excel内所有存在的数据列
            For Each column As DataColumn In dtResult.Columns
                htFld_Excel("" & column.ColumnName) = "" & column.ColumnName
            Next

            '------------------------------------------
            '        Excel数据的相关检测
            '------------------------------------------
            For i As Integer = 0 To Me.dgvTerm.Rows.Count - 1
                drTerm_Grid = Me.dgvTerm.Rows(i)

                '操作面名 - 项目名
                htFld_ItemName("" & drTerm_Grid.Cells(Me.FIELD_NAME.Name).Value) = "" & drTerm_Grid.Cells(Me.ITEM_NAME.Name).Value

                'Excel的项目名
                strField_Value = "" & drTerm_Grid.Cells(Me.ITEM_NAME_EXCEL.Name).Value

                'Excel数据一览的操作面名的选择了么
                If strField_Value = "" Then GoTo NEXT_ITEM

                ' A mapped column missing from the sheet adds one error with no row number and
                ' ends the whole check at the first such field.
                If htFld_Excel.ContainsKey(strField_Value) Then
                    '在Excel数据内存在
                    htFld_Excel(strField_Value) = "" & drTerm_Grid.Cells(Me.FIELD_NAME.Name).Value
                Else
                    'Excel数据内不存在的错误
                    Call m_dtErr.Rows.Add({DBNull.Value, _
                                            drTerm_Grid.Cells(Me.ITEM_NAME.Name).Value, _
                                            drTerm_Grid.Cells(Me.ITEM_NAME_EXCEL.Name).Value, _
                                            clsUtil_CW.GetStringFormat("在参考的Excel文件中，未能找到""{0}""", drTerm_Grid.Cells(Me.ITEM_NAME_EXCEL.Name).Value)})

                    Exit Sub
                End If
NEXT_ITEM:
            Next

            '在上位／下位语的时候位层数的整理
            If Me.m_sType = ctrSearchTerm_CW.SEARCH_TYPE.SuperLow Then         '上位/下位

                '层数--
                For intDefaultRowIdx = LOW_DATA_NEST_MAX To 1 Step -1

                    strFieldKey = "WORD_LOW" & intDefaultRowIdx

                    ' Scanning from level 4 upward finds the deepest mapped low level; with
                    ' WORD_LOW1 and WORD_LOW2 mapped, strILevel becomes WORD_SUPER, WORD_LOW1,
                    ' WORD_LOW2.
                    If htFld_Excel.ContainsValue(strFieldKey) Then
                        '在选择的层数的操作面名存在的情况下
                        ReDim strILevel(intDefaultRowIdx)
                        strILevel(0) = "WORD_SUPER"     '上位词的插入面名

                        For j As Integer = 1 To intDefaultRowIdx
                            strILevel(j) = "WORD_LOW" & j
                        Next
                        Exit For
                    End If
                Next
            End If

            ' Builds "column AS display name" for each mapped row, in grid order. Every type has a
            ' required field that CheckInputData has already checked, so at least one column is
            ' selected.
            For i As Integer = 0 To Me.dgvTerm.Rows.Count - 1
                drTerm_Grid = Me.dgvTerm.Rows(i)

                'Excel的项目名
                strField_Value = "" & drTerm_Grid.Cells(Me.ITEM_NAME_EXCEL.Name).Value

                If strField_Value <> "" Then

                    If sSqlExcel = "" Then
                        sSqlExcel = "SELECT "
                    Else
                        sSqlExcel &= ", "
                    End If

                    '   ・Excel项目名 AS 项目名
                    sSqlExcel &= clsUtil_CW.GetExceFieldName(strField_Value) & _
                        " AS " & clsUtil_CW.GetExceFieldName(drTerm_Grid.Cells(Me.ITEM_NAME.Name).Value)
                End If

                drTerm_Grid = Nothing
            Next

            '------------------------------------
            '      Excel数据的一览制作
            '------------------------------------
            'selectcommand的设置
            sb.Remove(0, sb.Length)
            ' The full query has no WHERE clause, so it fetches every row of the sheet, blank rows
            ' included.
            sb.Append(sSqlExcel & _
                               " FROM " & clsUtil_CW.GetExecTableName(m_strSheet))

            '参数的设置
            para = New AddInDB_BL_CW.ParaInfo
            para.Type = AddInDB_BL_CW.REQ_TYPE.SelectSQL_Excel
            para.AddPara("EXCEL_FILE", Me.lblExcelFile.Text)
            para.AddPara("SQL", sb.ToString())

            'Command的再现
            dsResult = clsPatStoryCW_DB.GetDBResult(para, m_ctrParent.TargetWindow)

            ' A failed fetch here is reported only through m_blnThErr, which the click handler
            ' turns into its error message.
            If dsResult Is Nothing Then
                '错误
                m_blnThErr = True
                Exit Sub
            End If

            dtResult = dsResult.GetTable("DATA")

            '项目名的列的追加
            For i As Integer = 0 To Me.dgvTerm.Rows.Count - 1
                drTerm_Grid = Me.dgvTerm.Rows(i)

                strField_Value = "" & drTerm_Grid.Cells(Me.ITEM_NAME.Name).Value

                ' Adds an empty string column for each unmapped display name, so a lookup by any
                ' grid row's display name finds a column; the level fill-down relies on this.
                If strField_Value <> "" AndAlso Not dtResult.Columns.Contains(strField_Value) Then
                    dtResult.Columns.Add(strField_Value, GetType(System.String))
                End If
            Next

            'ExcelData一览数据
            m_dtExcel = dtResult.Clone

            ' m_dtExcel has the same columns as dtResult but no rows; only rows with a non-blank
            ' value are copied in below, after trimming, fill-down and normalization.
            For idxExcel = 0 To dtResult.Rows.Count - 1
                drExcel = dtResult.Rows(idxExcel)

                blnAddV = False

                '去掉前后空白，检查是否有数据
                For Each item As Object In dtResult.Columns
                    ' Trims every cell in place, so the blank test, the checks and the
                    ' confirmation dialog all see the trimmed text.
                    drExcel(item.ColumnName) = Trim("" & drExcel(item.ColumnName))
                    If "" & drExcel(item.ColumnName) <> "" Then
                        blnAddV = True
                    End If
                Next

                ' Completely blank rows are dropped without a message but still advance idxExcel,
                ' so the row numbers in error messages keep their position among the fetched rows.
                If blnAddV Then

                    '上位／下位语的场合
                    If Me.m_sType = ctrSearchTerm_CW.SEARCH_TYPE.SuperLow Then

                        '上位词为空的时候，使用前一行的上位词
                        For intLevel = strILevel.Length - 1 To 1 Step -1
                            ' Walks from the deepest level upward: a blank parent whose child has
                            ' a value takes the previous row's parent. For example, after a row A,
                            ' B, C, a row holding only D at level 2 first gets B at level 1 and
                            ' then A at the top.
                            If "" & drExcel(htFld_ItemName(strILevel(intLevel - 1))) = "" Then
                                If "" & drExcel(htFld_ItemName(strILevel(intLevel))) <> "" Then
                                    drExcel(htFld_ItemName(strILevel(intLevel - 1))) = "" & htPFld_Value(strILevel(intLevel - 1))
                                End If
                            End If
                            ' The remembered parent is overwritten on every non-blank row, even
                            ' with an empty string when neither the parent nor the child was
                            ' filled.
                            htPFld_Value(strILevel(intLevel - 1)) = drExcel(htFld_ItemName(strILevel(intLevel - 1)))
                        Next
                    End If

                    ' Checks run only for mapped fields, in grid order. A failing check adds one
                    ' error row and skips the remaining checks for that field, but the row is
                    ' still copied into m_dtExcel.
                    For k As Integer = 0 To Me.dgvTerm.Rows.Count - 1
                        drTerm_Grid = Me.dgvTerm.Rows(k)

                        If "" & drTerm_Grid.Cells(Me.ITEM_NAME_EXCEL.Name).Value <> "" Then
                            blnValid = True

                            strValue = Trim("" & drExcel(drTerm_Grid.Cells(Me.ITEM_NAME.Name).Value))
                            strFieldKey = strFieldKey & strValue & vbTab

                            '换行的整理
                            If "" & drTerm_Grid.Cells(Me.FIELD_NAME.Name).Value = "EX_SENTENCE" OrElse _
                                "" & drTerm_Grid.Cells(Me.FIELD_NAME.Name).Value = "TERM_MEAN" Then
                                ' Sentence and meaning fields keep their line breaks, converted in
                                ' two steps into one form; every other field is flattened to a
                                ' single line.
                                strValue = clsUtil_CW.ConvLfToCrLf(clsUtil_CW.ConvCrLfToLf(strValue))
                            Else
                                strValue = clsUtil_CW.RemoveCrLf(strValue)
                            End If

                            drExcel(drTerm_Grid.Cells(Me.ITEM_NAME.Name).Value) = clsUtil_CW.BlankToDBNull(strValue)

                            '必需项目的检测
                            If drTerm_Grid.Cells(Me.REQUIRED_ITEM.Name).Value AndAlso strValue = "" Then
                                ' A required field that is blank after trimming and normalization
                                ' is reported with the 1-based row index.
                                Call m_dtErr.Rows.Add({idxExcel + 1, _
                                                drTerm_Grid.Cells(Me.ITEM_NAME.Name).Value, _
                                                drTerm_Grid.Cells(Me.ITEM_NAME_EXCEL.Name).Value, _
                                                clsUtil_CW.GetStringFormat("必需输入""{0}""。", drTerm_Grid.Cells(Me.ITEM_NAME.Name).Value)})
                                blnValid = False
                            End If

                            If blnValid AndAlso strValue <> "" Then

                                '数值的检测
                                If blnValid AndAlso "" & drTerm_Grid.Cells(Me.MIN_VALUE.Name).Value <> "" AndAlso _
                                    "" & drTerm_Grid.Cells(Me.MAX_VALUE.Name).Value <> "" Then

                                    m_htFld_Num(drTerm_Grid.Cells(Me.ITEM_NAME.Name).Value) = drTerm_Grid.Cells(Me.ITEM_NAME.Name).Value

                                    ' Range checking applies only when both bounds are filled: the
                                    ' value must parse as a number and lie between them inclusive,
                                    ' so with bounds 1 and 10 the value 10 passes and 10.5 fails.
                                    If IsNumeric(strValue) Then
                                        objNum = CDbl(strValue) - 0
                                        If objNum < CDec(drTerm_Grid.Cells(Me.MIN_VALUE.Name).Value) Then
                                            Call m_dtErr.Rows.Add({idxExcel + 1, _
                                                    drTerm_Grid.Cells(Me.ITEM_NAME.Name).Value, _
                                                    drTerm_Grid.Cells(Me.ITEM_NAME_EXCEL.Name).Value, _
                                                    clsUtil_CW.GetStringFormat("输入""{0}""时，按照{1}以上的数值输入。", drTerm_Grid.Cells(Me.ITEM_NAME.Name).Value, CDec(drTerm_Grid.Cells(Me.MIN_VALUE.Name).Value))})
                                            blnValid = False
                                        ElseIf objNum > CDec(drTerm_Grid.Cells(Me.MAX_VALUE.Name).Value) Then
                                            Call m_dtErr.Rows.Add({idxExcel + 1, _
                                                    drTerm_Grid.Cells(Me.ITEM_NAME.Name).Value, _
                                                    drTerm_Grid.Cells(Me.ITEM_NAME_EXCEL.Name).Value, _
                                                    clsUtil_CW.GetStringFormat("输入""{0}""时，按照{1}以下的数值输入。", drTerm_Grid.Cells(Me.ITEM_NAME.Name).Value, CDec(drTerm_Grid.Cells(Me.MAX_VALUE.Name).Value))})
                                            blnValid = False
                                        End If
                                    Else
                                        '错误
                                        Call m_dtErr.Rows.Add({idxExcel + 1, _
                                                    drTerm_Grid.Cells(Me.ITEM_NAME.Name).Value, _
                                                    drTerm_Grid.Cells(Me.ITEM_NAME_EXCEL.Name).Value, _
                                                    clsUtil_CW.GetStringFormat("输入""{0}""时，按照数值输入。", drTerm_Grid.Cells(Me.ITEM_NAME.Name).Value)})
                                        blnValid = False
                                    End If
                                End If

                                '在指定句子长的情况下,超过文字数的情况下
                                If blnValid AndAlso "" & drTerm_Grid.Cells(Me.TEXT_LENGTH.Name).Value <> "" AndAlso _
                                    Len(strValue) > CInt(drTerm_Grid.Cells(Me.TEXT_LENGTH.Name).Value) Then
                                    ' Len counts characters, so with a limit of 255 a value of 256
                                    ' characters fails.
                                    Call m_dtErr.Rows.Add({idxExcel + 1, _
                                                    drTerm_Grid.Cells(Me.ITEM_NAME.Name).Value, _
                                                    drTerm_Grid.Cells(Me.ITEM_NAME_EXCEL.Name).Value, _
                                                    clsUtil_CW.GetStringFormat("输入「{0}」时，在{1}文字以内输入。", drTerm_Grid.Cells(Me.ITEM_NAME.Name).Value, CDec(drTerm_Grid.Cells(Me.TEXT_LENGTH.Name).Value))})
                                    blnValid = False
                                End If

                                '日付的检测
                                If blnValid AndAlso drTerm_Grid.Cells(Me.IS_DATE.Name).Value Then
                                    If clsUtil_CW.IsDateValue(strValue) Then
                                        ' A valid date is written back in yyyy/MM/dd form; in a
                                        ' .NET custom format the / becomes the current culture's
                                        ' date separator.
                                        drExcel(drTerm_Grid.Cells(Me.ITEM_NAME.Name).Value) = CDate(strValue).ToString("yyyy/MM/dd")
                                    Else
                                        'エラー
                                        Call m_dtErr.Rows.Add({idxExcel + 1, _
                                                    drTerm_Grid.Cells(Me.ITEM_NAME.Name).Value, _
                                                    drTerm_Grid.Cells(Me.ITEM_NAME_EXCEL.Name).Value, _
                                                    clsUtil_CW.GetStringFormat("""{0}""被识别为一个日期。", drTerm_Grid.Cells(Me.ITEM_NAME.Name).Value)})
                                        blnValid = False
                                    End If
                                End If

                                '读的时候，片假名的检测
                                If blnValid AndAlso Me.m_sType = ctrSearchTerm_CW.SEARCH_TYPE.Term AndAlso _
                                    "" & drTerm_Grid.Cells(Me.FIELD_NAME.Name).Value = "TERM_KANA" Then
                                    '片假名的变换
                                    strValue = StrConv(strValue, VbStrConv.Wide Or VbStrConv.Katakana, 1041)

                                    ' The reading is first widened and turned into katakana under
                                    ' the Japanese locale (1041), so hiragana or half-width kana
                                    ' input passes, while Latin letters or digits still fail.
                                    If Regex.IsMatch("" & strValue, "^\p{IsKatakana}+$") Then
                                        drExcel(drTerm_Grid.Cells(Me.ITEM_NAME.Name).Value) = strValue
                                    Else
                                        'エラー
                                        Call m_dtErr.Rows.Add({idxExcel + 1, _
                                                    drTerm_Grid.Cells(Me.ITEM_NAME.Name).Value, _
                                                    drTerm_Grid.Cells(Me.ITEM_NAME_EXCEL.Name).Value, _
                                                    clsUtil_CW.GetStringFormat("输入「{0}」时，请输入片假名。", drTerm_Grid.Cells(Me.ITEM_NAME.Name).Value)})
                                        blnValid = False
                                    End If
                                End If
                            End If
                        End If
                    Next

                    'ExcelData一览数据
                    drNew = m_dtExcel.NewRow
                    ' Copies every column, including the unmapped display-name columns, so
                    ' m_dtExcel has one column per grid row.
                    For Each item As Object In dtResult.Columns
                        drNew(item.ColumnName) = drExcel(item.ColumnName)
                    Next
                    m_dtExcel.Rows.Add(drNew)
                End If
            Next

            Call m_dtExcel.AcceptChanges()

            ' If no row has any value at all, a single sheet-wide error is reported, and it blocks
            ' the import like any other error.
            If m_dtExcel.Rows.Count = 0 Then
                Call m_dtErr.Rows.Add({DBNull.Value, _
                                        "全项目", _
                                        "「" & m_strSheet & "」页面全体", _
                                        "数据不存在"})
                Exit Sub
            End If

        Catch ex As Exception
            Call clsLog_CW.WriteLog("dlgImportTermData.CheckExcelData", clsLog_CW.ERR_LEVEL.ERR, ex.ToString)

            ' Exceptions thrown on this worker thread are caught, logged and signalled through
            ' m_blnThErr, so the click handler shows its generic message after Join.
            m_blnThErr = True
        End Try
    End Sub

    ''' <summary>
    ''' 用语数据的读取
    ''' </summary>
    ''' <returns>检测结果</returns>
    ''' <remarks>
    ''' </remarks>
    Private Function ImportTermData() As Boolean
        Dim strILevel() As String
        Dim dbResult As AddInDB_BL_CW.DBResult
        Dim htFld_ItemExcel As New Hashtable                    'HashTable( key : "项目名" , value : "操作面名")
        Dim htFld_ItemName As New Hashtable                     'HashTable( key : "操作面名" , value : "项目名")
        Dim importLineDataList As New List(Of ImportData)  '取价的项目名和取排的值
        ReDim strILevel(-1)

        Dim dgvRow As DataGridViewRow
        Dim drExcel As DataRow           ' Excel操作数据
        Dim strSuperValue As String
        Dim strLowValue As String

        ' Only mapped rows enter the two lookups, so unmapped fields are neither written nor used
        ' to choose the level depth.
        For i As Integer = 0 To Me.dgvTerm.Rows.Count - 1
            dgvRow = Me.dgvTerm.Rows(i)
            If "" & dgvRow.Cells(Me.ITEM_NAME_EXCEL.Name).Value <> "" Then
                htFld_ItemExcel("" & dgvRow.Cells(Me.ITEM_NAME.Name).Value) = "" & dgvRow.Cells(Me.FIELD_NAME.Name).Value
                htFld_ItemName("" & dgvRow.Cells(Me.FIELD_NAME.Name).Value) = "" & dgvRow.Cells(Me.ITEM_NAME.Name).Value
            End If
        Next

        '在上位／下位语的时候
        If Me.m_sType = ctrSearchTerm_CW.SEARCH_TYPE.SuperLow Then
            Dim strFieldKey As String

            '层数--
            For intLevel As Integer = LOW_DATA_NEST_MAX To 1 Step -1

                strFieldKey = "WORD_LOW" & intLevel

                ' Repeats the deepest-level search of CheckExcelData but tests the mapped field
                ' keys directly; mapping WORD_LOW1 to WORD_LOW3 gives WORD_SUPER through
                ' WORD_LOW3.
                If htFld_ItemName.ContainsKey(strFieldKey) Then
                    '在选择的层数的操作面名存在的情况下
                    ReDim strILevel(intLevel)
                    strILevel(0) = "WORD_SUPER"     '上位词的插入面名

                    For j As Integer = 1 To intLevel
                        strILevel(j) = "WORD_LOW" & j
                    Next
                    Exit For
                End If
            Next

        End If

        ' One ParaInfo collects the statements for every row and is sent once, after the loop.
        Dim para As New AddInDB_BL_CW.ParaInfo
        para.Type = AddInDB_BL_CW.REQ_TYPE.ExecuteSQL

        For idxExcel As Integer = 0 To m_dtExcel.Rows.Count - 1
            drExcel = m_dtExcel.Rows(idxExcel)

            ' The record list is cleared for each row on the non-hierarchical path and again for
            ' each level pair on the super/low path.
            importLineDataList.Clear()

            '在上位／下位语的场合
            If Me.m_sType = ctrSearchTerm_CW.SEARCH_TYPE.SuperLow Then

                ' Each adjacent level pair becomes one super/low record. For a row A, B, C over
                ' three levels, the pairs (A, B) and (B, C) are written; identical neighbours are
                ' skipped but the walk goes on, and the first pair with a blank side ends it.
                For intLevel As Integer = 1 To strILevel.Length - 1
                    importLineDataList.Clear()

                    strSuperValue = "" & drExcel(htFld_ItemName(strILevel(intLevel - 1)))
                    strLowValue = "" & drExcel(htFld_ItemName(strILevel(intLevel)))

                    '上位词和下位词的检测
                    If strSuperValue <> "" AndAlso strLowValue <> "" Then
                        If strSuperValue <> strLowValue Then
                            importLineDataList.Add(New ImportData("WORD_SUPER", strSuperValue))
                            importLineDataList.Add(New ImportData("WORD_LOW", strLowValue))

                            '备注
                            If htFld_ItemName.ContainsKey("WORD_NOTE") Then
                                ' The row's note, when it is mapped and non-blank, is repeated on
                                ' every pair from that row.
                                If "" & drExcel(htFld_ItemName("WORD_NOTE")) <> "" Then
                                    importLineDataList.Add(New ImportData("WORD_NOTE", "" & drExcel(htFld_ItemName("WORD_NOTE"))))
                                End If
                            End If

                            AddLineData(para, importLineDataList)
                        End If
                    Else
                        Exit For
                    End If
                Next
            Else
                '将操作面内必要的数据一一传递
                For Each key As Object In htFld_ItemExcel.Keys
                    ' Non-hierarchical types write one record per row holding every mapped field;
                    ' Hashtable key order sets the column order in the generated SQL.
                    importLineDataList.Add(New ImportData(htFld_ItemExcel(key), "" & drExcel(key)))
                Next

                AddLineData(para, importLineDataList)
            End If
        Next idxExcel

        ' Passes Me rather than the parent's TargetWindow. A null result sets m_blnThErr and
        ' returns False; otherwise the result's Available decides success.
        dbResult = clsPatStoryCW_DB.GetDBResult(para, Me)
        If dbResult Is Nothing Then
            m_blnThErr = True
            Return False
        Else
            Return dbResult.Available
        End If
    End Function

    ''' <summary>
    ''' Queues four statements for one record: flag the matching non-user rows as deleted, count the
    ''' matching user rows, update them, and insert a new row. The key fields chosen below form the
    ''' match condition the statements share.
    ''' </summary>
    Private Sub AddLineData(ByVal pi As AddInDB_BL_CW.ParaInfo, ByVal lstImportData As List(Of ImportData))
        Dim sb As StringBuilder
        Dim strTableName As String  '数据的类型
        Dim strWhere As String = ""

        ' The table follows m_sType; any type other than Example or Term goes to the super/low
        ' table.
        Select Case m_sType
            Case ctrSearchTerm_CW.SEARCH_TYPE.Example
                strTableName = "T_EXAMPLE"
            Case ctrSearchTerm_CW.SEARCH_TYPE.Term
                strTableName = "T_TERM"
            Case Else
                strTableName = "T_SUPER_LOW"
        End Select

        '检测相同数据的条件
        For i = 0 To lstImportData.Count - 1
            Dim fld As String
            fld = lstImportData(i).Field

            ' Only key fields join the match condition: both words for super/low, title and
            ' sentence for examples, and the word alone for terms. Other fields, such as the note,
            ' reading or meaning, are written but not matched.
            If m_sType = ctrSearchTerm_CW.SEARCH_TYPE.SuperLow AndAlso _
                    (fld = "WORD_SUPER" OrElse fld = "WORD_LOW") Then

            ElseIf m_sType = ctrSearchTerm_CW.SEARCH_TYPE.Example AndAlso _
                    (fld = "EX_TITLE" OrElse fld = "EX_SENTENCE") Then

            ElseIf m_sType = ctrSearchTerm_CW.SEARCH_TYPE.Term AndAlso _
                    (fld = "TERM_WORD") Then

            Else
                Continue For
            End If

            ' Each condition starts with AND, so strWhere can be appended directly after the
            ' USER_DIV test in the flag, count and update statements.
            strWhere &= " AND " & fld & " " & clsUtil_CW.ConvSQLChar_WhereEqual(lstImportData(i).Value, False)
        Next

        '既存データの削除
        sb = New StringBuilder
        sb.Remove(0, sb.Length)
        ' Matching rows whose USER_DIV is False get DELETE_FLG set instead of being removed; the
        ' update below touches only rows whose USER_DIV is True.
        sb.Append(" UPDATE " & strTableName & " SET")
        sb.Append(" DELETE_FLG = " & clsUtil_CW.ConvSQLChar(clsUtil_CW.ConvBlnToStr(True)))
        sb.Append(" WHERE USER_DIV " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))
        sb.Append(strWhere)
        pi.AddExecuteSQL(sb.ToString, AddInDB_BL_CW.TransactSQLInfo.TRANSACT_SQL_TYPE.Execute)

        '数据检测
        sb.Remove(0, sb.Length)
        sb.Append(" SELECT COUNT(*) AS CNT")
        sb.Append(" FROM " & strTableName)
        sb.Append(" WHERE USER_DIV " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(True), False))
        sb.Append(strWhere)
        ' The count is queued before the update and the insert. The NoData, ExecCondNot and
        ' ExecCond tags are interpreted by the database layer, which decides from them between
        ' updating existing matches and inserting.
        pi.AddExecuteSQL(sb.ToString, AddInDB_BL_CW.TransactSQLInfo.TRANSACT_SQL_TYPE.NoData)

        'データがある場合, 更新
        UpdateData(pi, strTableName, lstImportData, strWhere)

        'データがない場合，登録
        AddData(pi, strTableName, lstImportData)
    End Sub

    ''' <summary>
    ''' A new row gets USER_DIV True and DELETE_FLG False around the imported fields; the column
    ''' list and the value list are built from the same list in the same order, so they line up.
    ''' </summary>
    Private Sub AddData(ByVal pi As AddInDB_BL_CW.ParaInfo, ByVal strTable As String, ByVal lstImportData As List(Of ImportData))
        Dim sb As New StringBuilder
        sb.Remove(0, sb.Length)
        sb.Append(" INSERT INTO " & strTable)
        sb.Append(" (USER_DIV")
        For i = 0 To lstImportData.Count - 1
            sb.Append(" ," & lstImportData(i).Field)
        Next
        sb.Append(" ,DELETE_FLG)")

        sb.Append(" VALUES ")
        sb.Append(" (" & clsUtil_CW.ConvSQLChar(clsUtil_CW.ConvBlnToStr(True)))

        For i = 0 To lstImportData.Count - 1
            sb.Append(" ," & clsUtil_CW.ConvSQLChar(lstImportData(i).Value))
        Next
        sb.Append(" ," & clsUtil_CW.ConvSQLChar(clsUtil_CW.ConvBlnToStr(False)) & ")")
        pi.AddExecuteSQL(sb.ToString, AddInDB_BL_CW.TransactSQLInfo.TRANSACT_SQL_TYPE.ExecCond)
    End Sub

    ''' <summary>
    ''' Rewrites every field of the record on the matching USER_DIV True rows, sets USER_DIV True
    ''' and clears DELETE_FLG, so a matching row that had been flagged as deleted becomes active
    ''' again.
    ''' </summary>
    Private Sub UpdateData(ByVal pi As AddInDB_BL_CW.ParaInfo, ByVal strTable As String, ByVal lstImportData As List(Of ImportData), ByVal strWhere As String)
        Dim sb As New StringBuilder
        sb.Remove(0, sb.Length)
        sb.Append(" UPDATE " & strTable & " SET")
        sb.Append(" USER_DIV = " & clsUtil_CW.ConvSQLChar(clsUtil_CW.ConvBlnToStr(True)))
        For i = 0 To lstImportData.Count - 1
            sb.Append(" ," & lstImportData(i).Field & " = " _
                                    & clsUtil_CW.ConvSQLChar(lstImportData(i).Value))
        Next
        sb.Append(",DELETE_FLG = " & clsUtil_CW.ConvSQLChar(clsUtil_CW.ConvBlnToStr(False)))

        ' The ID subquery uses the same condition as the count in AddLineData, so the update and
        ' the count see the same rows.
        sb.Append(" WHERE ID IN (")
        sb.Append(" SELECT ID")
        sb.Append(" FROM " & strTable)
        sb.Append(" WHERE USER_DIV " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(True), False))
        sb.Append(strWhere & ")")

        pi.AddExecuteSQL(sb.ToString, AddInDB_BL_CW.TransactSQLInfo.TRANSACT_SQL_TYPE.ExecCondNot)
    End Sub
End Class

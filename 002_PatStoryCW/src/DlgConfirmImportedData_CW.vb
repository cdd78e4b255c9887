' Shows Excel data read for import in a grid so the user can confirm or cancel the read before it
' goes ahead. The constructor does one of two things: it hooks the caller's handler to the help
' button and stores the help key and hash returned by the IHelpButtonControlForm properties, or it
' hides the help button. Callers use ShowDlg, which puts the row count into the message label,
' sets the button tooltips, binds the table through setdgvImportData and returns the modal result.
Imports System.ComponentModel

Public Partial Class dlgConfirmImportedData_CW
    Implements clsPatStory_Common_CW_BL.IHelpButtonControlForm

    Const TIP_EXEC_OK As String = "进行数据的读取。"
    Const TIP_EXEC_CANCEL As String = "停止数据的读取。"

    Private Const COL_PATENT_TYPE_EXCEL As String = "PATENT_TYPE_EXCEL"
    Private Const COL_PATENT_TYPE_VALUE As String = "PATENT_TYPE_VALUE"

    Private m_strHelpKey As String = ""
    Private m_strHash As String = ""
    Public Sub New(Optional ByVal evh As CancelEventHandler = Nothing, Optional ByVal strHelpKey As String = "", Optional ByVal strHash As String = "")

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Call clsPatStory_Common_CW_BL.SetGridElementSizeByDpi(dgvImportData)

        ' With no handler, the help button is hidden and HelpKey and Hash keep their empty
        ' defaults; otherwise title-bar help clicks go to the caller's handler.
        If evh Is Nothing Then
            '在本dlg中不能显示的情况下(F12开始时)
            Me.HelpButton = False
        Else
            '在本dlg显示
            AddHandler HelpButtonClicked, evh
            m_strHelpKey = strHelpKey
            m_strHash = strHash
        End If


    End Sub

    Public ReadOnly Property HelpKey As String Implements clsPatStory_Common_CW_BL.IHelpButtonControlForm.HelpKey
        Get
            Return Me.m_strHelpKey
        End Get
    End Property
    Public ReadOnly Property Hash As String Implements clsPatStory_Common_CW_BL.IHelpButtonControlForm.Hash
        Get
            Return Me.m_strHash
        End Get
    End Property
    ''' <summary>
    ''' 読み込まれたExcelデータをチェックする
    ''' </summary>
    ''' <param name="dtExcel">Excel読み込みデータ</param>
    ''' <returns>ダイアログの結果</returns>
    ''' <remarks></remarks>
    Public Function ShowDlg(ByVal dtExcel As DataTable) As DialogResult
        ' The label's existing text is passed with the row count to GetStringFormat, so a 25-row
        ' table supplies "25".
        lblMsg.Text = clsUtil_CW.GetStringFormat(lblMsg.Text, CStr(dtExcel.Rows.Count))

        '「OK（確認）」ボタンのツールチップ設定
        tip.SetToolTip(cmdOK, TIP_EXEC_OK)
        '「CANCEL（取消）」ボタンのツールチップ設定
        tip.SetToolTip(cmdCancel, TIP_EXEC_CANCEL)

        Call Me.setdgvImportData(dtExcel)

        Return ShowDialog()

    End Function

    ''' <summary>
    ''' 画面表示用データの設定
    ''' </summary>
    ''' <param name="dtExcel">Excel読み込みデータ</param>
    ''' <remarks></remarks>
    Private Sub setdgvImportData(ByVal dtExcel As DataTable)
        Dim col As DataGridViewColumn
        dgvImportData.Rows.Clear()
        dgvImportData.Columns.Clear()

        dgvImportData.DataSource = dtExcel


        ' Binding creates the columns from the DataTable, so this loop sizes them: the two
        ' long-text columns get width 400 with wrapping, and all others get 200.
        For Each col In dgvImportData.Columns
            If col.Name = "EX_SENTENCE" OrElse col.Name = "TERM_MEAN" Then
                col.Width = 400
                col.DefaultCellStyle.WrapMode = DataGridViewTriState.True
            Else
                col.Width = 200
            End If
        Next
    End Sub

End Class

''' <summary>
''' A dialog that lists import errors in a grid. The constructor sizes the grid for the screen DPI
''' and, if a cancel-style handler is passed, wires it to the form's help button and keeps the help
''' key and hash that the HelpKey and Hash properties expose. ShowDlg copies the rows of the given
''' DataTable into the grid and then shows the dialog modally; the close button just closes it.
''' </summary>
Public Class dlgShowImportErr_CW
	Implements clsPatStory_Common_CW_BL.IHelpButtonControlForm

#Region "メンバー変数"

    Private m_strHelpKey As String = ""
    Private m_strHash As String = ""

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New(Optional evh As System.ComponentModel.CancelEventHandler = Nothing, Optional strHelpKey As String = "", Optional strHash As String = "")
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Call clsPatStory_Common_CW_BL.SetGridElementSizeByDpi(dgvErrMsg)

        ' With no handler the help button is hidden and the help key and hash stay empty.
        If evh Is Nothing Then
            Me.HelpButton = False
        Else
            AddHandler HelpButtonClicked, evh
            m_strHelpKey = strHelpKey
            m_strHash = strHash
        End If

    End Sub
    Public ReadOnly Property HelpKey() As String Implements clsPatStory_Common_CW_BL.IHelpButtonControlForm.HelpKey
        Get
            Return m_strHelpKey
        End Get
    End Property

    Public ReadOnly Property Hash() As String Implements clsPatStory_Common_CW_BL.IHelpButtonControlForm.Hash
        Get
            Return m_strHash
        End Get
    End Property
#End Region

#Region "表示処理"

    ''' <summary>
    ''' エラー一覧を表示
    ''' </summary>
    ''' <remarks></remarks>
	Public Sub ShowDlg(ByVal dtErr As DataTable)
		tip.SetToolTip(Me.cmdClose, "关闭该窗口。")

		Me.SetdgvErrMsg(dtErr)

		' Blocks until the user closes the dialog.
		Me.ShowDialog()

	End Sub

	Private Sub cmdClose_Click(sender As System.Object, e As System.EventArgs) Handles cmdClose.Click
		Try
			Me.Close()
		Catch ex As Exception
			Call clsPatStory_Msg_CW.ShowErr(Me, "dlgShowImportErr.cmdClose_Click", ex)
		End Try
	End Sub

	Private Sub SetdgvErrMsg(ByVal dtErr As DataTable)

		Me.dgvErrMsg.Rows.Clear()

		For intLoop As Integer = 0 To dtErr.Rows.Count - 1
			Dim r As DataRow = dtErr.Rows(intLoop)
			' Each row's values go into the grid cells in column order, so the table's columns
			' must match the grid's columns.
			dgvErrMsg.Rows.Add(r.ItemArray)

		Next

	End Sub


#End Region

End Class

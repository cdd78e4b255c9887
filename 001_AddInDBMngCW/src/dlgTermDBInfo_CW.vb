' Lets the user pick an existing term database file or create a new one by copying the system
' database, and returns the chosen path. The constructor sets the window mode and calls SetForm,
' which fills the text box from the current DBPath. The create and browse buttons only change
' txtFileName.Text. OK runs DataCheck before that text is stored in m_strDBFile and exposed
' through DBFile. CreateNewDBFile runs the copy step without showing the dialog.
Imports System.IO
Imports System.Windows.Forms
Imports AddInDBMng_CW.clsPatStory_Common_CW_BL
Imports AddInDBMng_CW.clsPatStory_DBCommon_CW

Public Class dlgTermDBInfo_CW
    Implements IHelpButtonControlForm

#Region "変数宣言"
    Private Const TIP_CREATE_NEW_DB As String = "新建{0}。"
    Private Const TIP_REF_DB As String = "选择巳制作的{0}。"
    Private m_strDBFile As String = ""
    Private m_strHelpKey As String = ""
    Private m_strHash As String = ""
#End Region

    ''' <summary>
    ''' With no help handler, the form acts as a standalone window: no help button, a taskbar entry,
    ''' and centred on screen. Otherwise the handler is attached to HelpButtonClicked, and the help
    ''' key and hash are kept for the interface properties.
    ''' </summary>
    Public Sub New(Optional ByVal evh As System.ComponentModel.CancelEventHandler = Nothing, _
            Optional ByVal strHelpKey As String = "", _
            Optional ByVal strHash As String = "")
        InitializeComponent()
        If (evh Is Nothing) Then
            Me.HelpButton = False
            Me.ShowInTaskbar = True
            Me.StartPosition = FormStartPosition.CenterScreen
        Else
            AddHandler Me.HelpButtonClicked, evh
            m_strHelpKey = strHelpKey
            m_strHash = strHash
        End If
        SetForm()
    End Sub

#Region "パラメータ"
    Public ReadOnly Property DBFile() As String
        Get
            DBFile = m_strDBFile
        End Get
    End Property

    Public ReadOnly Property HelpKey() As String _
            Implements clsPatStory_Common_CW_BL.IHelpButtonControlForm.HelpKey
        Get
            HelpKey = m_strHelpKey
        End Get
    End Property

    Public ReadOnly Property Hash() As String _
            Implements clsPatStory_Common_CW_BL.IHelpButtonControlForm.Hash
        Get
            Hash = m_strHash
        End Get
    End Property
#End Region

#Region "公開処理"
    ''' <summary>
    ''' The text box is cleared first so that a cancelled save dialog returns "" rather than an
    ''' earlier path. For example, cancel gives "", and saving as C:\a.dbf returns C:\a.dbf and
    ''' assigns it to DBPath. Copy errors are not caught here and reach the caller.
    ''' </summary>
    Public Function CreateNewDBFile() As String
        txtFileName.Text = ""
        CopyNewUserDataBase()
        CreateNewDBFile = txtFileName.Text
        If (CreateNewDBFile <> "") Then
            Dim term As New clsPatStory_DBCommon_CW.DRALARATermDB
            term.DBPath = CreateNewDBFile
        End If
    End Function
#End Region

#Region "イベント処理"
    ''' <summary>
    ''' Copy failures are shown as an error message, and the form stays open.
    ''' </summary>
    Private Sub cmdCreateNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCreateNew.Click
        Try
            CopyNewUserDataBase()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgTermDBInfo.cmdCreateNew_Click", ex)
        End Try
    End Sub

    Private Sub cmdRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRef.Click
        Dim term As New clsPatStory_DBCommon_CW.DRALARATermDB
        Try
            Using dlg As New OpenFileDialog()
                dlg.Filter = "dbfファイル(*.dbf)|*.dbf"
                dlg.FilterIndex = 1
                clsUtil_CW.SetFileDlg_FileInfo(CStr(term.DBPath), dlg, True)
                ' On Cancel the text box keeps its previous path.
                If (dlg.ShowDialog(Me) = DialogResult.Cancel) Then
                    Exit Sub
                End If
                txtFileName.Text = dlg.FileName
            End Using
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgTermDBInfo.cmdRef_Click", ex)
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            ' If validation fails, the dialog stays open so the user can correct the path.
            If Not DataCheck() Then
                Exit Sub
            End If
            Dim term As New clsPatStory_DBCommon_CW.DRALARATermDB
            term.DBPath = txtFileName.Text
            m_strDBFile = txtFileName.Text
            term.DBPath = m_strDBFile
            ' Setting DialogResult closes the modal dialog with OK, and the flag then marks the
            ' term database as changed.
            DialogResult = DialogResult.OK
            clsPatStory_DBCommon_CW.IsModifyTermDB = True

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgTermDBInfo.cmdOK_Click", ex)
        End Try
    End Sub
#End Region

#Region "内部処理"
    Private Sub SetForm()
        Dim term As New clsPatStory_DBCommon_CW.DRALARATermDB
        Dim strText As String = Application.ProductName
        Dim strFormText As String
        ' The window title depends on the running product name, and the same title is inserted
        ' into the {0} of both button tooltips.
        If strText = "PatStory3" OrElse strText = "PatStory5" Then
            strFormText = "词库数据库"
        Else
            strFormText = "说明书例文和用语数据库"
        End If
        Me.Text = strFormText
        tip.SetToolTip(Me.cmdCreateNew, clsUtil_CW.GetStringFormat(TIP_CREATE_NEW_DB, strFormText))
        tip.SetToolTip(Me.cmdRef, clsUtil_CW.GetStringFormat(TIP_REF_DB, strFormText))
        tip.SetToolTip(Me.cmdOK, "保存输入内容，并关闭界面")
        tip.SetToolTip(Me.cmdCancel, "放弃输入内容，并关闭界面")
        txtFileName.Text = CStr(term.DBPath)
    End Sub

    Private Sub CopyNewUserDataBase()
        Dim strNewDBFileName As String
        Dim term As New clsPatStory_DBCommon_CW.DRALARATermDB

        'ダイアログの表示
        Using dlg As New SaveFileDialog()
            dlg.Title = "另存数据库文件"
            dlg.Filter = "dbfファイル(*.dbf)|*.dbf"
            dlg.FilterIndex = 1
            ' The file name set here is then replaced by the default name on the next line,
            ' because FileName is assigned afterwards.
            clsUtil_CW.SetFileDlg_FileInfo(CStr(term.DBPath), dlg, True)
            'デフォルトのファイル名
            dlg.FileName = "ExampleDB.dbf"
            If (dlg.ShowDialog = DialogResult.Cancel) Then
                Exit Sub
            End If
            strNewDBFileName = dlg.FileName
        End Using 'ダイアログの始末
        'ファイルを新規名へコピー
        File.Copy(clsPatStory_DBCommon_CW.GetSystemTermDBName, strNewDBFileName, True)
        txtFileName.Text = strNewDBFileName
    End Sub

    Private Function DataCheck() As Boolean
        DataCheck = False
        ' A disabled text box skips every check and returns True. Otherwise the checks run in
        ' order (non-empty after trimming, file exists, usable term database) and stop at the
        ' first failure, leaving the result False.
        If (txtFileName.Enabled = True) Then
            txtFileName.Text = Trim(txtFileName.Text)
            If Not clsCheckCtrl_CW.ChkTextBoxNotNull(txtFileName, Me.lblFileName.Text) Then
                Exit Function
            End If
            Dim strFileName As String = txtFileName.Text
            If (Not File.Exists(strFileName)) Then
                clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.stp, "文件不存在", _
                            clsUtil_CW.GetStringFormat("未发现文件。" & vbNewLine & _
                            "（{0}）", strFileName))
                Exit Function
            End If
            If (Not clsPatStory_DBCommon_CW.IsAvailableTermDataBase(strFileName, Me, True)) Then
                Exit Function
            End If
        End If
        DataCheck = True
    End Function
#End Region

End Class

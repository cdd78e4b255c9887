' Shows a dialog that lets the user pick specification example files to import, either by scanning
' one folder (optionally with subfolders) or by choosing files directly, and exposes the result
' through Files and ReqImportImage. Its initial state comes from the shared user settings
' m_htParaUser, and DataCheck_Set writes the last folder and the subfolder choice back before
' saving them. The OK button closes the dialog only after DataCheck_Set has filled m_lstFiles. The
' add-in flag set in the constructor decides which Word extensions are searched for and which
' filter the file picker offers.
Imports PatStoryCW.clsPatStory_Common_CW_BL
Imports PatStoryCW.modPatStoryCW
Imports System.IO

Public Class dlgSelectSpecFiles_CW
    Implements IHelpButtonControlForm

    Private Const TIP_REF_FOLDER As String = "显示用来选择存有说明书例文的文件夹的对话框"
    Private Const TIP_EXEC As String = "执行说明书例文文件的一次性读入。"
    Private m_lstFiles As New List(Of String)
    Private m_strHelpKey As String = ""
    Private m_strHash As String = ""
    Private m_blnIsAddIn As Boolean = False

    ''' <summary>
    ''' Passing no help handler puts the dialog in add-in mode: the help button is hidden and
    ''' m_blnIsAddIn is later passed to AvailableWordExtension and
    ''' GetFileDialogFilter_PatStoryData_AllowText. In that mode the help key and hash stay empty.
    ''' </summary>
    Public Sub New(Optional evh As System.ComponentModel.CancelEventHandler = Nothing, _
                   Optional strHelpKey As String = "", Optional strHash As String = "")

        ' 本调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        If evh Is Nothing Then
            Me.m_blnIsAddIn = True
            Me.HelpButton = False
        Else
            AddHandler Me.HelpButtonClicked, evh
            Me.m_strHelpKey = strHelpKey
            Me.m_strHash = strHash
        End If
        SetForm()
    End Sub

    ''' <summary>
    ''' ToArray returns a new array on each read, so callers cannot change m_lstFiles through it;
    ''' the array is empty until DataCheck_Set has succeeded.
    ''' </summary>
    Public ReadOnly Property Files() As String()
        Get
            Return m_lstFiles.ToArray
        End Get
    End Property

    Public ReadOnly Property ReqImportImage() As Boolean
        Get
            Return Me.chkImportImg.Checked
        End Get
    End Property

    ''' <summary>
    ''' ヘルプ・キー
    ''' </summary>
    Public ReadOnly Property HelpKey() As String Implements IHelpButtonControlForm.HelpKey
        Get
            Return Me.m_strHelpKey
        End Get
    End Property

    ''' <summary>
    ''' ヘルプファイルのハッシュ値
    ''' </summary>
    Public ReadOnly Property Hash() As String Implements IHelpButtonControlForm.Hash
        Get
            Return Me.m_strHash
        End Get
    End Property

    ''' <summary>
    ''' 「参考...」按钮的单击事件
    ''' </summary>
    Private Sub cmdRef_Click(sender As Object, e As EventArgs) Handles cmdRef.Click

        Try
            ' The typed path seeds the browser only when it is non-empty and the folder exists;
            ' otherwise the dialog opens at its own default.
            Dim strPath As String = Trim(Me.txtPath.Text)
            Using cdlg As New FolderBrowserDialog
                ' 标题
                cdlg.Description = "请选择已保存对应文件的文件夹。"
                ' 初期选择的文件夹（最初保留"txtPath"已被输入的数据，否则，反复最后所选择的文件夹）
                If strPath <> "" AndAlso Directory.Exists(strPath) Then
                    cdlg.SelectedPath = strPath
                End If
                cdlg.ShowNewFolderButton = False
                ' DialogBox显示
                If cdlg.ShowDialog(Me) = DialogResult.Cancel Then
                    ' Cancelling leaves txtPath exactly as it was.
                    Exit Sub
                End If
                ' 反复被选中的文件夹
                Me.txtPath.Text = cdlg.SelectedPath
            End Using

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectSpecFiles.cmdRef_Click", ex)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' "OK"按钮的单击事件
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click

        Try
            ' A False result keeps the dialog open so the user can correct the input; only success
            ' sets DialogResult.OK for the caller.
            If DataCheck_Set() = False Then
                Exit Sub
            Else
                Me.DialogResult = DialogResult.OK
                Me.Close()
            End If

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectSpecFiles.cmdOK_Click", ex)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' 单选按钮"选择指定文件夹/指定文件"的"CheckChanged"事件
    ''' </summary>
    Private Sub rdo_CheckedChanged(sender As Object, e As EventArgs) Handles rdoSelectFolder.CheckedChanged, rdoSelectFiles.CheckedChanged

        Try
            SetpnlPathEnabled()

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectSpecFiles.rdo_CheckedChanged", ex)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' 窗体设定
    ''' </summary>
    Private Sub SetForm()
        ' 各个控件的TIP（ToolTip）设定
        Me.tip.SetToolTip(Me.cmdRef, dlgSelectSpecFiles_CW.TIP_REF_FOLDER)
        Me.tip.SetToolTip(Me.cmdOK, dlgSelectSpecFiles_CW.TIP_EXEC)
        Me.tip.SetToolTip(Me.cmdCancel, "放弃输入内容，并关闭界面")

        ' 文件夹的初期显示
        Me.txtPath.Text = m_htParaUser("LATEST_IMPORT_SPEC_DATA_PATH")

        ' 检索子文件夹的设定初值
        If m_htParaUser("IMPORT_SPEC_DATA_SEARCH_SUBFOLDER") <> "" Then
            ' An empty stored value leaves the checkbox at its designer default instead of forcing
            ' it to False.
            Me.chkSearchSubFolder.Checked = clsUtil_CW.ConvStrToBln(m_htParaUser("IMPORT_SPEC_DATA_SEARCH_SUBFOLDER"))
        End If

        '图片数据的导入与否
        If m_htParaUser("IMPORT_SPEC_IMG_DATA") <> "" Then
            Me.chkImportImg.Checked = clsUtil_CW.ConvStrToBln(m_htParaUser("IMPORT_SPEC_IMG_DATA"))
        End If

        ' 单选按钮 （选择"指定每个文件夹"）
        Me.rdoSelectFolder.Checked = True
        ' Called directly because setting Checked raises no CheckedChanged event if the button is
        ' already checked, and the panel must still match.
        SetpnlPathEnabled()

    End Sub

    ''' <summary>
    ''' "pnlPath"的Enabled设定
    ''' </summary>
    Private Sub SetpnlPathEnabled()

        Me.pnlPath.Enabled = Me.rdoSelectFolder.Checked

    End Sub

    ''' <summary>
    ''' 数据的检查
    ''' </summary>
    ''' <returns>True: Normality、False: Abnormality</returns>
    Private Function DataCheck_Set() As Boolean

        Try
            ' 列表的初期化
            m_lstFiles.Clear()

            If Me.rdoSelectFolder.Checked = True Then
                Me.txtPath.Text = Trim(Me.txtPath.Text)
                ' 空白检测
                If clsCheckCtrl_CW.ChkTextBoxNotNull(Me.txtPath, Me.lblPath.Text) = False Then
                    Return False
                End If
                ' 「文件夹」的存在检测
                Dim strDir As String = Me.txtPath.Text
                If Directory.Exists(strDir) = False Then
                    clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.WAR, "文档不存在", "未发现文档。" & vbCrLf & "（{0}）", strDir)
                    Me.txtPath.Focus()
                    Return False
                End If
                ' 文件的检索方法（subfolders=>allDirectories,else=>TopDirectoryOnly）
                Dim option1 As IO.SearchOption
                ' For example, with the checkbox set, a file in strDir\sub\a.txt is found; without
                ' it, only files directly in strDir are found.
                If Me.chkSearchSubFolder.Checked Then option1 = SearchOption.AllDirectories Else option1 = SearchOption.TopDirectoryOnly
                ' 文本文件
                Me.m_lstFiles.AddRange(clsUtil_CW.GetFilesInDir(strDir, "*.txt", option1))
                ' 各种文件的导入（*.htm*, *.doc, *.docx, *.docm, *.pdf, *.psf, *.xml）
                m_lstFiles.AddRange(clsUtil_CW.GetFilesInDir(strDir, "*.htm*", option1))
                ' None skips all Word files, Docx adds .doc, .docx and .docm, and any other value
                ' adds only .doc.
                Dim option2 As AVAILABLE_WORD_FILE_EXT = clsPatStory_Common_CW_BL.AvailableWordExtension(Me.m_blnIsAddIn)
                If Not option2 = AVAILABLE_WORD_FILE_EXT.None Then
                    ' The Where keeps only exact, case-insensitive extension matches, so a file
                    ' such as a.docx that the "*.doc" pattern may also return is listed only once,
                    ' under its own search.
                    m_lstFiles.AddRange(clsUtil_CW.GetFilesInDir(strDir, "*.doc", option1).Where(Function(c) LCase(Path.GetExtension(c)) = LCase(".doc")))
                    If option2 = AVAILABLE_WORD_FILE_EXT.Docx Then
                        m_lstFiles.AddRange(clsUtil_CW.GetFilesInDir(strDir, "*.docx", option1).Where(Function(c) LCase(Path.GetExtension(c)) = LCase(".docx")))
                        m_lstFiles.AddRange(clsUtil_CW.GetFilesInDir(strDir, "*.docm", option1).Where(Function(c) LCase(Path.GetExtension(c)) = LCase(".docm")))
                    End If
                End If
                m_lstFiles.AddRange(clsUtil_CW.GetFilesInDir(strDir, "*.pdf", option1))
                m_lstFiles.AddRange(clsUtil_CW.GetFilesInDir(strDir, "*.psf", option1))
                m_lstFiles.AddRange(clsUtil_CW.GetFilesInDir(strDir, "*.xml", option1))
                ' File的存在检测
                If m_lstFiles.Count = 0 Then
                    clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.WAR, "文件不存在", "目标文件不存在。")
                    Me.txtPath.Focus()
                    Return False
                End If

                ' 文件的路径（记录到application_temp.txt）
                m_htParaUser("LATEST_IMPORT_SPEC_DATA_PATH") = strDir
                ' 检索子文件夹的设定
                m_htParaUser("IMPORT_SPEC_DATA_SEARCH_SUBFOLDER") = clsUtil_CW.ConvBlnToStr(Me.chkSearchSubFolder.Checked)

            Else
                ' Files mode: the list is filled from the picker instead of from a folder scan.
                Me.rdoSelectFiles.Checked = True
                ' 文件选择
                Using cdlg As New OpenFileDialog
                    cdlg.Filter = clsPatStory_Common_CW_BL.GetFileDialogFilter_PatStoryData_AllowText(m_blnIsAddIn)
                    cdlg.Multiselect = True
                    cdlg.FilterIndex = 1
                    ' The picker opens in the folder remembered from the last successful import.
                    Call clsUtil_CW.SetFileDlg_FileInfo(m_htParaUser("LATEST_IMPORT_SPEC_DATA_PATH"), cdlg, True)
                    ' DialogBox显示
                    If cdlg.ShowDialog(Me) = DialogResult.Cancel Then
                        ' Cancelling the picker counts as a failed check, so the dialog stays open
                        ' with the radio choice unchanged.
                        Return False
                    End If
                    m_lstFiles.AddRange(cdlg.FileNames)

                    If m_lstFiles.Count > 0 Then
                        ' 文件的路径（记录到application_temp.txt）
                        m_htParaUser("LATEST_IMPORT_SPEC_DATA_PATH") = Path.GetDirectoryName(Me.m_lstFiles(0))
                    End If
                End Using
            End If

            '将用户的设置信息保存在xml文件中
            clsUtil_CW.SaveAppUserPara(m_htParaUser)

            Return True

        Catch ex As Exception
            ' Errors here are logged and shown to the user. The caller sees False and the dialog
            ' stays open.
            Call clsLog_CW.WriteLog("dlgSelectSpecFiles.DataCheck_Set", clsLog_CW.ERR_LEVEL.ERR, ex.ToString)
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectSpecFiles.DataCheck_Set", ex)
            Return False
        End Try

    End Function

End Class

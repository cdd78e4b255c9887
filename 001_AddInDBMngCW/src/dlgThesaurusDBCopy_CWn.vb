' Dialog where the user browses for two .dbf files, one per text box. OK succeeds only if the
' first path exists on disk. Callers read that first path through oldFileName once ShowDialog
' returns OK. Both browse buttons open in the folder derived from the thesaurus database path.
Option Strict On

Public Class dlgThesaurusDBCopy_CWn

    Public ReadOnly Property oldFileName As String
        Get
            Return txtFileName1.Text
        End Get
    End Property

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click

        ' Only the first box is validated. A missing file shows a message and returns, so the
        ' dialog stays open with no result set.
        If IO.File.Exists(txtFileName1.Text) = False Then
            clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.Information, "无对象文件", "未发现文件。" & vbCrLf & "（{0}）", txtFileName1.Text)
            Return
        End If

        ' DialogResult is set before Close so that the caller's ShowDialog returns OK rather than
        ' Cancel.
        Me.DialogResult = Windows.Forms.DialogResult.OK

        Me.Close()

    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click

        Me.DialogResult = Windows.Forms.DialogResult.Cancel

        Me.Close()

    End Sub

    Private Sub cmdRef1_Click(sender As Object, e As EventArgs) Handles cmdRef1.Click

        ' This instance is created only to read its DBPath, which seeds the file dialog's starting
        ' location.
        Dim objThesaurusDB As New clsPatStory_DBCommon_CW.DRALARATermDB

        Try

            Using FileDlg As New OpenFileDialog()

                FileDlg.Filter = "dbfファイル(*.dbf)|*.dbf"
                FileDlg.FilterIndex = 1

                ' 文件选择器初始化
                clsUtil_CW.SetFileDlg_FileInfo(CStr(objThesaurusDB.DBPath), FileDlg, True)

                ' Cancelling leaves the text box unchanged.
                If FileDlg.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
                    Return
                End If

                txtFileName1.Text = FileDlg.FileName

            End Using

        Catch ex As Exception
            ' The method name passed here tags the error report shown to the user.
            clsPatStory_Msg_CW.ShowErr(Me, "dlgThesaurusDBCopy_Wn.cmdRef1_Click", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Same flow as cmdRef1, but the chosen path goes into the second text box.
    ''' </summary>
    Private Sub cmdRef2_Click(sender As Object, e As EventArgs) Handles cmdRef2.Click

        Dim objThesaurusDB As New clsPatStory_DBCommon_CW.DRALARATermDB

        Try

            Using FileDlg As New OpenFileDialog

                FileDlg.Filter = "dbfファイル(*.dbf)|*.dbf"
                FileDlg.FilterIndex = 1

                ' 文件选择器设置初始化
                clsUtil_CW.SetFileDlg_FileInfo(CStr(objThesaurusDB.DBPath), FileDlg, True)

                If FileDlg.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
                    Return
                End If

                txtFileName2.Text = FileDlg.FileName

            End Using

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgThesaurusDBCopy_Wn.cmdRef2_Click", ex)
        End Try

    End Sub

End Class

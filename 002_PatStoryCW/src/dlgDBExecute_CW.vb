''' <summary>
''' Modal dialog that, once shown, runs the external AddInDBMng_CW.exe and exposes its outcome
''' through Result. GetDBResult fills the caller's ParaInfo with the series name, a temporary result
''' path and this window's handle, then saves it as XML to a second temporary file and passes that
''' file's path to the process. On exit code 0, Result is built from the result file; on any other
''' code or on an exception it stays Nothing. The dialog closes itself afterwards in every case.
''' </summary>
Public Class dlgDBExecute_CW
    Private Const DB_MNG_EXE As String = "AddInDBMng_CW.exe"

    Private m_pi As AddInDB_BL_CW.ParaInfo
    Private m_rst As AddInDB_BL_CW.DBResult = Nothing

    Public Sub New(ByVal pi As AddInDB_BL_CW.ParaInfo)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        m_pi = pi
    End Sub

    Public ReadOnly Property Result As AddInDB_BL_CW.DBResult
        Get
            Return m_rst
        End Get
    End Property

    Private Sub dlgDBExecute_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        '表示後起動
        GetDBResult()
    End Sub

    Private Sub GetDBResult()
        Try
            Dim ai As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo = My.Application.Info
            Dim sn As String = ai.AssemblyName
            ' The comparison ignores case, so PatStoryCWn and PatStoryCW produce the same Series.
            If UCase(sn) = UCase("PatStoryCWn") Then sn = "PatStoryCW"
            m_pi.Series = sn
            Using ft As New clsUtil_CW.TempFile("", False)
                Dim fn As String = ft.FileName
                m_pi.ResultPath = fn
                m_pi.OwnerHandle = Me.Handle
                Using tf As New clsUtil_CW.TempFile("", False)
                    Dim fpi As String = tf.FileName
                    m_pi.SaveXml(fpi)

                    Dim fDB As String = IO.Path.Combine(clsUtil_CW.GetBasePath, DB_MNG_EXE)
                    Dim psi As New ProcessStartInfo(fDB)
                    psi.Arguments = """" & fpi & """"
                    Dim n As Integer
                    Using proc As Process = Process.Start(psi)
                        Call proc.WaitForExit()
                        n = proc.ExitCode
                    End Using
                    If n = 0 Then
                        m_rst = New AddInDB_BL_CW.DBResult(fn)
                    End If
                End Using
            End Using
        Catch ex As Exception
            Call clsPatStory_Msg_CW.ShowErr(Me, "dlgDBExecute.GetDBResult", ex)
            m_rst = Nothing
        Finally
            Me.Close()
        End Try
    End Sub

End Class

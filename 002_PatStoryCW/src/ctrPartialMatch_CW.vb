''' <summary>
''' A user control that holds the partial-match settings: a check box turns partial matching on, and
''' a button edits the three values in a dialog. On construction, SetInit renames old keys in the
''' shared m_htParaUser table and saves it. It then builds m_pmp from the stored values. Toggling
''' the box, or accepting the dialog, runs SetParamChanged, which raises ParamChanged and writes
''' m_pmp back to the table. While this happens the check box stays disabled until the next
''' Application.Idle.
''' </summary>
Public Class ctrPartialMatch_CW
    Dim m_blnLoading As Boolean = False
    Dim m_pmp As PatStoryCW.clsPatStory_Common_CW_BL.PartialMatchPara
    Dim m_snc As IAsyncResult

    Public Event ParamChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SetInit()

    End Sub
    ''' <summary>
    ''' Returns Nothing when the box is unchecked, so callers can read Nothing as partial matching
    ''' being off.
    ''' </summary>
    Public ReadOnly Property PartialMatchPara() As clsPatStory_Common_CW_BL.PartialMatchPara
        Get
            If chkPartialMatch.Checked Then

                Return m_pmp
            Else
                Return Nothing
            End If

        End Get
    End Property
    ''' <summary>
    ''' Re-enables the check box that SetParamChanged disabled, once the queued messages have been
    ''' processed.
    ''' </summary>
    Private Sub App_Idle(ByVal sender As Object, ByVal e As System.EventArgs)
        chkPartialMatch.Enabled = True

    End Sub

    ''' <summary>
    ''' Application.Idle is static, so without this the application would keep the disposed control
    ''' alive and keep calling App_Idle on it.
    ''' </summary>
    Private Sub ctrPartialMatch_CW_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        RemoveHandler Application.Idle, AddressOf App_Idle
    End Sub


    Private Sub chkPartialMatch_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPartialMatch.CheckedChanged

        Try

            SetParamChanged()
        Catch ex As Exception
            ' Errors are shown only when the control sits on a form; otherwise they are dropped.
            If Me.ParentForm IsNot Nothing Then

                clsPatStory_Msg_CW.ShowErr(Me.ParentForm, "ctrPartialMatch.chkPartialMatch_CheckedChanged", ex)
            End If
        End Try

    End Sub

    Private Sub cmdSetPartialMatch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSetPartialMatch.Click
        Try
            ' The dialog starts from the current m_pmp, which is replaced only on OK, so Cancel
            ' keeps the old values.
            Using dlg As dlgSetPartialMatchPara_CW = New dlgSetPartialMatchPara_CW(m_pmp)

                If dlg.ShowDialog(Me.ParentForm) = System.Windows.Forms.DialogResult.OK Then
                    m_pmp = dlg.PartialMatchPara
                    SetParamChanged()
                End If
            End Using
        Catch ex As Exception
            If Me.ParentForm IsNot Nothing Then

                clsPatStory_Msg_CW.ShowErr(Me.ParentForm, "ctrPartialMatch.cmdSetPartialMatch_Click", ex)
            End If
        End Try
    End Sub

    Private Sub SetInit()
        Dim blnRet As Boolean = False
        Dim intTopRet As Integer = 0
        Dim intendRet As Integer = 0

        Try
            '格式转换
            If modPatStoryCW.m_htParaUser.ContainsKey("PARAM_USER_REQ_UNMATCH_WORD_LENGTH") Then
                modPatStoryCW.m_htParaUser.Item("REQ_UNMATCH_WORD_LENGTH") = modPatStoryCW.m_htParaUser.Item("PARAM_USER_REQ_UNMATCH_WORD_LENGTH")
                modPatStoryCW.m_htParaUser.Remove("PARAM_USER_REQ_UNMATCH_WORD_LENGTH")

            End If
            If modPatStoryCW.m_htParaUser.ContainsKey("PARAM_USER_ALLOW_UNMATCH_TOP_WORD_LENGTH") Then
                modPatStoryCW.m_htParaUser.Item("ALLOW_UNMATCH_TOP_WORD_LENGTH") = modPatStoryCW.m_htParaUser.Item("PARAM_USER_ALLOW_UNMATCH_TOP_WORD_LENGTH")
                modPatStoryCW.m_htParaUser.Remove("PARAM_USER_ALLOW_UNMATCH_TOP_WORD_LENGTH")

            End If
            If modPatStoryCW.m_htParaUser.ContainsKey("PARAM_USER_ALLOW_UNMATCH_end_WORD_LENGTH") Then
                modPatStoryCW.m_htParaUser.Item("ALLOW_UNMATCH_END_WORD_LENGTH") = modPatStoryCW.m_htParaUser.Item("PARAM_USER_ALLOW_UNMATCH_end_WORD_LENGTH")
                modPatStoryCW.m_htParaUser.Remove("PARAM_USER_ALLOW_UNMATCH_end_WORD_LENGTH")

            End If

            AddHandler Application.Idle, AddressOf App_Idle
            clsUtil_CW.SaveAppUserPara(modPatStoryCW.m_htParaUser)


            blnRet = clsUtil_CW.ConvStrToBln(modPatStoryCW.m_htParaUser.Item("REQ_UNMATCH_WORD_LENGTH"))
            ' Concatenating with "" turns a missing entry into an empty string, so TryParse fails
            ' and leaves 0.
            Integer.TryParse("" & modPatStoryCW.m_htParaUser.Item("ALLOW_UNMATCH_TOP_WORD_LENGTH"), intTopRet)
            Integer.TryParse("" & modPatStoryCW.m_htParaUser.Item("ALLOW_UNMATCH_END_WORD_LENGTH"), intendRet)
            m_pmp = New clsPatStory_Common_CW_BL.PartialMatchPara(blnRet, intTopRet, intendRet)
            SetcmdEnabled()
        Catch ex As Exception
            ' On any failure the values fall back to not required, with top and end lengths of 1.
            m_pmp = New clsPatStory_Common_CW_BL.PartialMatchPara(False, 1, 1)

        End Try

    End Sub

    Private Sub SetcmdEnabled()
        cmdSetPartialMatch.Enabled = chkPartialMatch.Checked

    End Sub

    Private Sub SetParamChanged()
        ' Refresh repaints the disabled state at once, before listeners run, which blocks repeated
        ' toggling until App_Idle runs.
        chkPartialMatch.Enabled = False
        chkPartialMatch.Refresh()
        SetcmdEnabled()
        ' Listeners run before the table is updated below, so during the event they still see the
        ' old stored values.
        RaiseEvent ParamChanged(Me, New System.EventArgs)
        If chkPartialMatch.Checked Then
            If m_pmp IsNot Nothing Then

                modPatStoryCW.m_htParaUser.Item("REQ_UNMATCH_WORD_LENGTH") = clsUtil_CW.ConvBlnToStr(m_pmp.ReqUnmatchWordLength)
                modPatStoryCW.m_htParaUser.Item("ALLOW_UNMATCH_TOP_WORD_LENGTH") = m_pmp.AllowUnmatchTopWordLength
                modPatStoryCW.m_htParaUser.Item("ALLOW_UNMATCH_END_WORD_LENGTH") = m_pmp.AllowUnmatchEndWordLength
            End If
        End If
        clsUtil_CW.SaveAppUserPara(modPatStoryCW.m_htParaUser)

    End Sub


    End Class

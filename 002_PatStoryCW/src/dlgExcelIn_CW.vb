''' <summary>
''' A dialog that collects a start row, an entry column letter and an overwrite flag, and exposes
''' them as integer properties for the caller to read after it closes. On load it fills the column
''' list and restores the overwrite choice from the shared user parameter table. Both OK and Cancel
''' write that choice back and save the table before closing with the matching DialogResult. Form
''' position is restored on load and saved on close.
''' </summary>
Public Class dlgExcelIn_CW
    Public ReadOnly Property excel_strat As Integer
        Get
            ' Items are "1" to "5", so index plus one is the row number; text typed that matches
            ' no item leaves SelectedIndex at -1, so the typed number is read as the row itself.
            Dim nRow As Integer
            If CB_strat.SelectedIndex < 0 AndAlso Integer.TryParse(CB_strat.Text, nRow) Then
                Return nRow
            End If
            Return CB_strat.SelectedIndex + 1
        End Get
    End Property
    ''' <summary>
    ''' Items are the letters A to Z, so index plus one is the column number, e.g. "C" at index 2
    ''' gives 3.
    ''' </summary>
    Public ReadOnly Property excel_e As Integer
        Get
            Return CB_Entry.SelectedIndex + 1
        End Get
    End Property
    Public ReadOnly Property mode As Integer
        Get
            ' Returns 1 only when Overwrite is checked, otherwise 0.
            Dim rtn As Integer = 0
            If RB_Overwrite.Checked = True Then
                rtn = 1
            End If
            Return rtn
        End Get
    End Property

    Private Sub dlgTransType_Load(sender As Object, e As EventArgs) Handles Me.Load

        Dim strADD_word As String
        Dim sTemp As String
        For n As Integer = 1 To 26
            ' For n from 1 to 26, 64 + n yields "A" through "Z".
            strADD_word = Chr(64 + n)  '//26
            CB_Entry.Items.Add(strADD_word)
        Next
        ' Starting both lists at index 0 makes the properties return 1 rather than 0 by default.
        CB_Entry.SelectedIndex = 0
        CB_strat.SelectedIndex = 0

        ' Prefixing "" turns a missing entry into an empty string, so the radio button keeps its
        ' default state.
        sTemp = "" & m_htParaUser("USE_EXCEL_MODE")
        If sTemp <> "" Then
            RB_Overwrite.Checked = clsUtil_CW.ConvStrToBln(sTemp)
        End If

        Call Globals.ThisAddIn_CW.subFormPositionSet(Me)

    End Sub

    Private Sub dlgTransType_wn_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed


        Try
            Call Globals.ThisAddIn_CW.subFormPositionSave(Me)

        Catch ex As Exception
            Call clsPatStory_Msg_CW.ShowErr("dlgExcelIn_CW.FormClosed", ex)

        End Try
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Try

            m_htParaUser("USE_EXCEL_MODE") = clsUtil_CW.ConvBlnToStr(RB_Overwrite.Checked)

            clsUtil_CW.SaveAppUserPara(m_htParaUser)

            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            Call clsLog_CW.WriteLog(Me.Name & "::dlgExcelIn_CW.cmdOK_Click", clsLog_CW.ERR_LEVEL.ERR, ex.ToString)
        End Try
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Try
            ' Cancel also stores the overwrite choice.
            m_htParaUser("USE_EXCEL_MODE") = clsUtil_CW.ConvBlnToStr(RB_Overwrite.Checked)
            clsUtil_CW.SaveAppUserPara(m_htParaUser)


            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
            Call clsLog_CW.WriteLog(Me.Name & "::dlgExcelIn_CW.cmdOK_Click", clsLog_CW.ERR_LEVEL.ERR, ex.ToString)
        End Try
    End Sub
End Class

''' <summary>
''' Dialog for editing partial-match settings. The constructor fills a checkbox and two numeric
''' controls from a given settings object, or from defaults. PartialMatchPara builds a new settings
''' object from the controls' current values on each read. The panel with the length controls is
''' enabled only while the checkbox is checked.
''' </summary>
Public Class dlgSetPartialMatchPara_CW
    ''' <summary>
    ''' Stays False during SetInit, so the CheckedChanged event raised when the checkbox is set
    ''' there does nothing until loading finishes.
    ''' </summary>
    Private m_blnLoaded As Boolean = False

    Public ReadOnly Property PartialMatchPara() As clsPatStory_Common_CW_BL.PartialMatchPara
        Get
            Return New clsPatStory_Common_CW_BL.PartialMatchPara( _
                        Me.chkReqUnmatchWordLength.Checked, _
                        CInt(Me.numAllowUnmatchTopWordLength.Value), _
                        CInt(Me.numAllowUnmatchEndWordLength.Value))
        End Get
    End Property

    Public Sub New(ByVal pmp As clsPatStory_Common_CW_BL.PartialMatchPara)
        InitializeComponent()

        SetInit(pmp)
    End Sub

    Private Sub SetInit(ByVal pmp As clsPatStory_Common_CW_BL.PartialMatchPara)
        Try
            If pmp Is Nothing Then
                ' When no settings are passed, the requirement is off and both allowed lengths are
                ' 1.
                pmp = New clsPatStory_Common_CW_BL.PartialMatchPara(False, 1, 1)
            End If

            Me.chkReqUnmatchWordLength.Checked = pmp.ReqUnmatchWordLength
            ' Assigning a value outside a NumericUpDown's Minimum and Maximum throws
            ' ArgumentOutOfRangeException, but the Finally block still runs.
            Me.numAllowUnmatchTopWordLength.Value = pmp.AllowUnmatchTopWordLength
            Me.numAllowUnmatchEndWordLength.Value = pmp.AllowUnmatchEndWordLength
        Finally
            ' Applied here because the change handler was skipped while loading, so the panel
            ' state must be synced to the checkbox once.
            SetCtrlEnabled()
            m_blnLoaded = True
        End Try
    End Sub
    Private Sub SetCtrlEnabled()
        Me.pnlReqUnmatchWordLength.Enabled = Me.chkReqUnmatchWordLength.Checked
    End Sub
    Private Sub chkReqUnmatchWordLength_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkReqUnmatchWordLength.CheckedChanged
        If Not m_blnLoaded Then Exit Sub

        Call SetCtrlEnabled()
    End Sub

End Class

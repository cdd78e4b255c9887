Partial Public Class clsPatStory_Common_CW_BL

#Region "ヘルプボタンを持つフォームのインターフェース"
    ''' <summary>
    ''' The help-button click handler reads HelpKey and Hash from this interface and passes them to
    ''' ShowHelp.
    ''' </summary>
    Public Interface IHelpButtonControlForm
        ReadOnly Property HelpKey() As String
        ReadOnly Property Hash() As String
    End Interface
#End Region

End Class

Partial Class ctrSearchTerm_CW
    Inherits System.Windows.Forms.UserControl

End Class

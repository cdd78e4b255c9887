Partial Class dlgCheckClaim_CW
    Inherits System.Windows.Forms.Form

End Class

' Holds the dialog's enums: SHOW_PAGE names which page to show, with NoChange as zero, and
' SORTED_REPEAT_COL indexes the name and sign columns.
Option Explicit On
Partial Public Class dlgCheckClaim_CW
    Inherits System.Windows.Forms.Form

    Public Enum SHOW_PAGE
        NoChange = 0
        ClaimTree = 1
        CheckClaimWords = 2
        BatchCheck = 3
        Repeat = 4
        Fluctuation = 5
    End Enum

#Region "自定义类（SORTED_REPEAT_COL）"
    Private Enum SORTED_REPEAT_COL
        Name = 0
        Sign = 1
    End Enum
#End Region

End Class

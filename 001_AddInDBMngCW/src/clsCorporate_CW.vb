''' <summary>
''' Holds one compile-time Boolean flag, set False, for callers to branch on.
''' </summary>
Public Class clsCorporate_CW
    Public Const IS_CORPORATE As Boolean = False

End Class

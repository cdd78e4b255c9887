Option Strict Off
Option Explicit On

''' <summary>
''' 語句チェックの対象とする明細書の項目（項目ID）
''' </summary>
Public Class ClaimRef

    ''' <summary>対象の項目ID</summary>
    Public Property CHECK_NO As String

    Public Sub New(ByVal strCheckNo As String)
        CHECK_NO = strCheckNo
    End Sub

    ''' <summary>
    ''' 対象の項目か
    ''' </summary>
    Public Overloads Function Equals(ByVal itm As clsPatStory_DocCommon_CW.PSItemData) As Boolean
        Return itm.ID = CHECK_NO
    End Function

End Class

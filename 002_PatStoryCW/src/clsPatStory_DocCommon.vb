' Declares shared enumerations on the partial document class, plus a holder class of nested
' exception types that only pass their message to ApplicationException.
Imports PatStoryCW.clsUtil_CW

Imports WF = Microsoft.Office.Interop.Word.WdFieldType

Partial Public Class clsPatStory_DocCommon_CW

#Region "項目番号チェックの警告レベル定義"
    ''' <summary>
    ''' Members take 0, 1, 2 in order, so Err compares greater than Warn and Ok.
    ''' </summary>
    Public Enum IMAGE_NO_CHECK_LEVEL As Integer
        Ok
        Warn
        Err
    End Enum
#End Region

#Region "現在のカーソル位置の特許区分を調べるための定数、列挙体定義"
    ''' <summary>
    ''' None is 0, the default an unassigned variable of this type holds.
    ''' </summary>
    Public Enum TOKU_JITSU_TYPE As Integer
        None
        TokkyoOnly
        JitsuyoOnly
        Mixed
    End Enum
#End Region

    Private Enum SIGN_CHAR_TYPE As Integer
        Numeric
        AlphaBet
        Greek
        Unknown
    End Enum

    Private Enum FOMULA_NO_TYPE As Integer
        Numeric
        UpperI
        Loweri
        UnKnown
    End Enum

    ''' <summary>
    ''' Sign equals WithSignOnly (1) and WithAbove equals WithAboveWordOnly (2), so each alias
    ''' compares equal to its partner.
    ''' </summary>
    Public Enum WORD_TYPE As Integer
        AllWord
        WithSignOnly
        WithAboveWordOnly
        Sign = WithSignOnly
        WithAbove = WithAboveWordOnly
    End Enum

End Class

''' <summary>
''' Catch the nested types by qualified name, e.g. clsPatStory_Exception_CW.MDBLockedException.
''' </summary>
Public Class clsPatStory_Exception_CW
    Public Class MDBNotFoundException : Inherits ApplicationException
        Public Sub New(strMsg As String)
            MyBase.New(strMsg)
        End Sub
    End Class

    Public Class MDBLockedException : Inherits ApplicationException
        Public Sub New(strMsg As String)
            MyBase.New(strMsg)
        End Sub
    End Class
    Public Class FileNotAvailableException : Inherits ApplicationException
        Public Sub New(strMsg As String)
            MyBase.New(strMsg)
        End Sub
    End Class

    ''' <summary>
    ''' This type is distinct from System.IO.FileNotFoundException, so a handler for one does not
    ''' catch the other.
    ''' </summary>
    Public Class FileNotFoundException : Inherits ApplicationException
        Public Sub New(strMsg As String)
            MyBase.New(strMsg)
        End Sub
    End Class

    Public Class ExcelNotFoundException : Inherits ApplicationException
        Public Sub New(strMsg As String)
            MyBase.New(strMsg)
        End Sub
    End Class
    Public Class ExcelNotAvailableException : Inherits ApplicationException
        Public Sub New(strMsg As String)
            MyBase.New(strMsg)
        End Sub
    End Class
    Public Class FileUsingOtherProcessException : Inherits ApplicationException
        Public Sub New(strMsg As String)
            MyBase.New(strMsg)
        End Sub
    End Class
End Class

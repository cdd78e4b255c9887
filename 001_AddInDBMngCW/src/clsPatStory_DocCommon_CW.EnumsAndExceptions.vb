' Declares the enums nested in the partial class clsPatStory_DocCommon_CW and a container class of
' exception types. Each exception derives from ApplicationException and only forwards its message
' to the base constructor, so callers can tell failures apart by type alone.
Option Explicit On

Imports System.IO
Imports Ionic.Zip

Imports AddInDBMng_CW.clsUtil_CW
Imports AddInDBMng_CW.clsDB_CW
Imports AddInDBMng_CW.clsDocument_CW
Imports AddInDBMng_CW.clsImport_CW
Imports AddInDBMng_CW.clsImageDBAccess_CW
Imports AddInDBMng_CW.clsImageFile_CW
Imports AddInDBMng_CW.clsPatStory_Exception_CW

Partial Public Class clsPatStory_DocCommon_CW
    '図番不備のレベル
    Public Enum IMAGE_NO_CHECK_LEVEL
        ''' <summary>
        ''' These take the implicit values 0, 1 and 2 in declaration order, so reordering them
        ''' changes every stored or compared number.
        ''' </summary>
        Ok
        Warn
        Err
    End Enum

    Public Enum TOKU_JITSU_TYPE
        ''' <summary>
        ''' Mixed equals TokkyoOnly Or JitsuyoOnly (1 Or 2 = 3), which holds only while the two
        ''' single kinds keep these explicit values.
        ''' </summary>
        None = 0
        TokkyoOnly = 1
        JitsuyoOnly = 2
        Mixed = 3
    End Enum

    Public Enum WORD_TYPE
        AllWord
        WithSignOnly            '記号付きのみ
        WithAboveWordOnly       '数式の作成に不要だが、例えば ① など記号付きで無い場合にその上にある単語も含める
    End Enum

    ''' <summary>
    ''' Being Private, this enum and the next are visible only inside the parts of this partial
    ''' class.
    ''' </summary>
    Private Enum SIGN_CHAR_TYPE
        Numeric                 '数字
        AlphaBet                'アルファベット
        Greek                   'ギリシャ文字
        Unknown                 '不明
    End Enum

    Private Enum FOMULA_NO_TYPE
        Numeric                 '数字
        UpperI                  '大文字のアルファベット
        Loweri                  '小文字のアルファベット
        UnKnown                 '不明
    End Enum

End Class

''' <summary>
''' The Imports of this class at the top of the file lets its nested exception names be written
''' unqualified.
''' </summary>
Public Class clsPatStory_Exception_CW
    Public Class MDBNotFoundException
        Inherits System.ApplicationException

        ''' <summary>
        ''' Only a message is accepted, so no inner exception is kept.
        ''' </summary>
        Public Sub New(ByVal strMsg As String)
            MyBase.New(strMsg)
        End Sub
    End Class
    Public Class MDBLockedException
        Inherits System.ApplicationException

        Public Sub New(ByVal strMsg As String)
            MyBase.New(strMsg)
        End Sub
    End Class

    Public Class FileNotAvailableException
        Inherits System.ApplicationException

        Public Sub New(ByVal strMsg As String)
            MyBase.New(strMsg)
        End Sub
    End Class

    Public Class FileNotFoundException
        Inherits System.ApplicationException

        Public Sub New(ByVal strMsg As String)
            MyBase.New(strMsg)
        End Sub
    End Class

    Public Class ExcelNotFoundException
        Inherits System.ApplicationException

        Public Sub New(ByVal strMsg As String)
            MyBase.New(strMsg)
        End Sub
    End Class

    Public Class ExcelNotAvailableException
        Inherits System.ApplicationException

        Public Sub New(ByVal strMsg As String)
            MyBase.New(strMsg)
        End Sub
    End Class

    Public Class FileUsingOtherProcessException
        Inherits System.ApplicationException

        Public Sub New(ByVal strMsg As String)
            MyBase.New(strMsg)
        End Sub
    End Class
End Class

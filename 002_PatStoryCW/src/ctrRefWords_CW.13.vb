Option Explicit On
Option Infer On

Imports Microsoft.Office.Interop
Imports Microsoft.Vbe.Interop
Imports Microsoft.Office.Core

Partial Public Class ctrRefWords_CW
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' When a reference sign or name is inserted into the text.
    ''' </summary>
    Private Enum SIGN_NAME_INSERT_TIMING
        Enter = 0
        FixPeriod = 1
        FixPunc = 2
    End Enum


    ''' <summary>
    ''' Source of sign-name groups; Non selects no source.
    ''' </summary>
    Private Enum SIGN_NAME_IN_GROUP
        Non = 0
        Auto = 1
        Xml = 2
        Excel = 3
    End Enum

End Class 'ctrRefWords_CW

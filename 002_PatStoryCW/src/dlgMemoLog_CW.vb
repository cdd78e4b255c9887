' Writes the memo text typed into the dialog to the log at debug level, then shows a completion
' message. If logging or the message fails, the error is reported instead. The dialog closes in
' either case.
Option Strict Off
Option Explicit On

Imports System

Public Class dlgMemoLog_CW

    '------------------------------------------------------------------------------------------
    '   Description : OKボタンクリック
    '      Argument : sender     , ByVal , Object  , オブジェクト
    '      Argument : e          , ByVal , EventArgs  , EventArgs
    '         Notes : 
    '------------------------------------------------------------------------------------------
    Private Sub cmdOK_Click(sender As System.Object, e As System.EventArgs) Handles cmdOK.Click

        Try
            clsLog_CW.WriteLog("dlgMemoLog.cmdOK_Click", clsLog_CW.ERR_LEVEL.DBG, txtMemo.Text)

            Call clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.INF, "完成" _
                                                         , "メモをログに書き込みました。")

        Catch ex As Exception
            Call clsPatStory_Msg_CW.ShowErr(Me, "dlgMemoLog.cmdOK_Click", ex)
            Exit Sub
        Finally
            ' This Finally block also runs after the Exit Sub in the Catch, so the dialog closes
            ' on success and on failure alike.
            Me.Close()
        End Try

    End Sub

    '------------------------------------------------------------------------------------------
    '   Description : キャンセルボタンクリック
    '      Argument : sender     , ByVal , Object  , オブジェクト
    '      Argument : e          , ByVal , EventArgs  , EventArgs
    '         Notes : 
    '------------------------------------------------------------------------------------------
    Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub


End Class

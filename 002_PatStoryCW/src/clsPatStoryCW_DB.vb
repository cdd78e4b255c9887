Imports System.Windows.Forms
Imports Word = Microsoft.Office.Interop.Word

''' <summary>
''' データベース処理（AddInDBMng_CW.exe への要求ファイルの受け渡し。処理は dlgDBExecute_CW）
''' </summary>
Public Class clsPatStoryCW_DB

    ''' <summary>
    ''' 要求を AddInDBMng_CW.exe で実行して結果を返す
    ''' </summary>
    ''' <param name="pi">要求</param>
    ''' <param name="owner">Word.Window またはフォーム・コントロール（表示のオーナー）</param>
    ''' <returns>実行に失敗した場合は Nothing</returns>
    Public Shared Function GetDBResult(pi As AddInDB_BL_CW.ParaInfo, owner As Object) As AddInDB_BL_CW.DBResult
        ' ShowDialog needs an IWin32Window owner, and a Word window is not one, so it is wrapped
        ' by its window handle.
        Dim wnd As IWin32Window
        If TypeOf owner Is Word.Window Then
            wnd = New clsPatStoryCW_BL.WordWindow(WordHanleUtility.GetHandleByWordWindow(DirectCast(owner, Word.Window)))
        Else
            ' Any other owner must implement IWin32Window, or this cast throws.
            wnd = DirectCast(owner, IWin32Window)
        End If
        ' The dialog runs the request while shown. Result is read after ShowDialog returns and
        ' before Using disposes the dialog.
        Using dlg As New dlgDBExecute_CW(pi)
            dlg.ShowDialog(wnd)
            Return dlg.Result
        End Using
    End Function

    ''' <summary>
    ''' 明細書例文・用語のデータベースの選択・新規作成（AddInDBMng_CW.exe の dlgTermDBInfo_CW）
    ''' </summary>
    Public Shared Sub SetUpDB(owner As IWin32Window)
        Dim pi As New AddInDB_BL_CW.ParaInfo
        ' Only the request type is set, with no table or parameter attached.
        pi.Type = AddInDB_BL_CW.REQ_TYPE.SetUpDB
        ' Only a Nothing result counts as failure. Any other result is not inspected further.
        If GetDBResult(pi, owner) Is Nothing Then
            clsPatStory_Msg_CW.ShowMsg(owner, clsPatStory_Msg_CW.MSG_TYPE.ERR, "错误", "数据库设定时出现错误。")
        End If
    End Sub

    ''' <summary>
    ''' 明細書例文ファイルの一括読込（Word 文書は HTML に変換して渡す）
    ''' </summary>
    Public Shared Sub ImportSpecData(win As Word.Window)
        Dim wnd As New clsPatStoryCW_BL.WordWindow(WordHanleUtility.GetHandleByWordWindow(win))
        Using dlg As New dlgSelectSpecFiles_CW()
            ' Cancelling leaves before the settings are saved or any file is converted.
            If dlg.ShowDialog(wnd) <> DialogResult.OK Then Exit Sub

            ' The image choice is saved to the user settings before the import runs, so it is kept
            ' even when the import fails.
            m_htParaUser("IMPORT_SPEC_IMG_DATA") = clsUtil_CW.ConvBlnToStr(dlg.ReqImportImage)
            clsUtil_CW.SaveAppUserPara(m_htParaUser)

            '変換した HTML は読込が終わるまで残す
            Using tf As New clsUtil_CW.TempFolder
                Dim dt As New DataTable(AddInDB_BL_CW.IMPORT_DOC_TABLE_NAME)
                dt.Columns.Add(AddInDB_BL_CW.IMPORT_DOC_KEY_ORG_FILE, GetType(String))
                dt.Columns.Add(AddInDB_BL_CW.IMPORT_DOC_KEY_CONV_FILE, GetType(String))
                ' intNo counts only Word files, so the converted names run 1.htm, 2.htm in dialog
                ' order, e.g. a.docx, b.txt, c.doc give 1.htm, no file, 2.htm.
                Dim intNo As Integer = 0
                For Each strFile As String In dlg.Files
                    Dim strConv As String = ""
                    Select Case LCase(IO.Path.GetExtension(strFile))
                        Case ".doc", ".docx", ".docm"
                            intNo += 1
                            strConv = IO.Path.Combine(tf.CurrentPath, intNo & ".htm")
                            clsPatStoryCW_BL.SaveDocToHtml(win, strFile, strConv)
                    End Select
                    ' Every selected file gets a row. Files that are not Word documents get an
                    ' empty converted path.
                    dt.Rows.Add(strFile, strConv)
                Next

                Dim pi As New AddInDB_BL_CW.ParaInfo
                pi.Type = AddInDB_BL_CW.REQ_TYPE.ImportDocData
                pi.AddTable(dt, AddInDB_BL_CW.IMPORT_DOC_TABLE_NAME)
                pi.AddPara(AddInDB_BL_CW.PARA_KEY_REQ_IMAGE, clsUtil_CW.ConvBlnToStr(dlg.ReqImportImage))
                ' win is passed rather than wnd, so GetDBResult builds its own wrapper from the
                ' Word window.
                Dim rst As AddInDB_BL_CW.DBResult = GetDBResult(pi, win)
                If rst Is Nothing Then
                    clsPatStory_Msg_CW.ShowMsg(wnd, clsPatStory_Msg_CW.MSG_TYPE.ERR, "错误", "读取说明书例文时出现错误。")
                ElseIf rst.Message <> "" Then
                    clsPatStory_Msg_CW.ShowMsg(wnd, clsPatStory_Msg_CW.MSG_TYPE.INF, "确认", rst.Message)
                End If
            End Using
        End Using
    End Sub

End Class

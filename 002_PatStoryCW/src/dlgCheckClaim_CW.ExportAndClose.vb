' Highlights chosen keywords in the Word document, exports the active tab's grid or the checked
' warning rows as CSV, calls back into the reference-words task pane, and cleans up when the
' dialog closes. ShowWordLocationSub checks each keyword against the words in m_lstSpecWordList
' and splits the results into exact keywords and longer containing words. It passes both lists to
' fncHighlight_Multi and scrolls the window to the range that call returns. ExportListCSV picks
' the grid from the selected tab and hands the batch-check tab to ExportWarnCSV, which first needs
' IsSelectedWarnList to find a checked row. CloseForm saves a setting, removes old highlights,
' sets m_blnClosing and reactivates the Word window before closing; doc_Shutdown also leads into
' it.
Imports System.Text.RegularExpressions

Imports Microsoft.Office.Tools.Word
Imports Word = Microsoft.Office.Interop.Word

Partial Public Class dlgCheckClaim_CW
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 対象アイテムにカーソルを充てた後、キーワードにハイライトを入れる
    ''' </summary>
    ''' <param name="lstKeyWord">キーワードリスト</param>
    ''' <param name="blnMatchExact">exact検索を絶対的に要求する場合は、True</param>
    Private Sub ShowWordLocationSub(
                            ByVal lstKeyWord As List(Of String), _
                            ByVal blnMatchExact As Boolean, _
                    Optional ByVal blnContainOrdinalWord As Boolean = True, _
                    Optional ByVal blnHilightForFluct As Boolean = False)
        ' lstExactMatch holds keywords to highlight as given, and lstHilightMatch holds longer
        ' spec-list words that contain a keyword.
        Dim lstExactMatch As New List(Of String)
        Dim lstHilightMatch As New List(Of String)

        ' When blnHilightForFluct is True, every keyword goes straight to lstExactMatch and no
        ' containing words are gathered.
        If blnHilightForFluct = False Then
            ' All WordGridData from every entry of m_lstSpecWordList are flattened into one list,
            ' so each keyword is checked against a single collection.
            Dim lstWordData As New List(Of WordGridData)
            For Each kvp In m_lstSpecWordList
                lstWordData.AddRange(kvp.Value)
            Next
            ' 存在するキーワードのみ、パターンを作成
            For i As Integer = 0 To lstKeyWord.Count - 1
                Dim myKeyWord = lstKeyWord(i)
                ' A keyword is skipped unless some word, with its ordinal removed, equals it when
                ' full- and half-width forms are ignored.
                If lstWordData.Exists( _
                    Function(c) clsUtil_CW.CompareIgnoreWidth(c.WordWithoutOrdinal, myKeyWord)) = False Then Continue For

                ' Keywords are only added when blnMatchExact is True. With blnMatchExact False and
                ' blnHilightForFluct False, lstExactMatch stays empty and nothing is highlighted.
                If blnMatchExact Then
                    lstExactMatch.Add(myKeyWord)
                    Dim strKeyWordEx = clsUtil_CW.GetWideNarrowPattern(myKeyWord, True)
                    ' The pattern needs at least one extra character before or after the keyword.
                    ' For keyword "AB", the words "XAB" and "ABY" qualify, but "AB" alone cannot.
                    strKeyWordEx = "(.+" & strKeyWordEx & "|" & strKeyWordEx & ".+)"
                    ' The flag decides whether the full word or WordWithoutOrdinal is both tested
                    ' and collected.
                    If blnContainOrdinalWord Then   ' 序数詞を含む場合
                        lstHilightMatch.AddRange( _
                            (From c In lstWordData Where clsUtil_CW.CompareIgnoreWidth_RegExp(c.Word, strKeyWordEx) _
                                    Select c.Word))
                    Else    ' 序数詞を含まない場合
                        lstHilightMatch.AddRange( _
                            (From c In lstWordData Where clsUtil_CW.CompareIgnoreWidth_RegExp(c.WordWithoutOrdinal, strKeyWordEx) _
                                    Select c.WordWithoutOrdinal))
                    End If
                End If
            Next
        Else
            lstExactMatch.AddRange(lstKeyWord)
        End If

        ' A copy is iterated so that removing items from lstHilightMatch does not change the list
        ' being looped over.
        Dim lstHilightMatch_Copy As New List(Of String)
        lstHilightMatch_Copy.AddRange(lstHilightMatch)

        For i As Integer = 0 To lstHilightMatch_Copy.Count - 1
            For k As Integer = 0 To lstKeyWord.Count - 1
                ' Containing words that equal a keyword are dropped so they are not highlighted
                ' twice. Each occurrence in the copy triggers one Remove, so duplicates are
                ' removed as well.
                If lstKeyWord(k) = lstHilightMatch_Copy(i) Then
                    lstHilightMatch.Remove(lstHilightMatch_Copy(i))
                    Exit For
                End If
            Next
        Next
        ' Highlighting and scrolling run only when at least one keyword survived the filtering.
        If lstExactMatch.Count > 0 Then
            Dim rngFound As Word.Range = Nothing

            ' Distinct collapses duplicates that arise when several keywords match the same word.
            lstHilightMatch = lstHilightMatch.Distinct.ToList

            ' A returned Nothing means no range was found, so no scrolling takes place.
            rngFound = fncHighlight_Multi(lstExactMatch, lstHilightMatch)
            ' ハイライト箇所が見える位置にスクロールする
            If rngFound IsNot Nothing Then
                Dim selectWord As Word.Selection = m_oWin.Selection
                Dim rngCurrSel As Word.Range = selectWord.FormattedText
                m_oWin.ScrollIntoView(rngFound)
            End If
        End If
    End Sub

    ''' <summary>
    ''' In claim mode only the key "CLAIM" is accepted; otherwise any non-empty key except "CLAIM"
    ''' is accepted, so "" is rejected in both modes.
    ''' </summary>
    Private Function IsAvailableID(strItemKey As String, ByVal blnIsClaim As Boolean) As Boolean
        Dim blnRet As Boolean
        If blnIsClaim Then
            blnRet = (strItemKey = "CLAIM")
        Else
            blnRet = (strItemKey <> "CLAIM" AndAlso strItemKey <> "")
        End If
        Return blnRet
    End Function

    ''' <summary>
    ''' The panel's enabled state follows the checkbox, so its controls are usable only while the
    ''' option is on.
    ''' </summary>
    Private Sub SetLengthDiffCtrlEnabled()
        pnlLengthDiff.Enabled = chkShowWordLengthDiff.Checked
    End Sub

    Private Sub SetUnmatchPartCtrlEnabled()
        pnlUnmatchPart.Enabled = chkUnmatchPart.Checked
    End Sub

    ''' <summary>
    ''' 変動語を検索するチェック項目をクリアする
    ''' </summary>
    Private Sub UncheckDiffSearchItems()
        ' m_blnLoaded is lowered while the checkboxes change, and the Finally block restores the
        ' previous value even if a setter throws.
        Dim blnOldLoaded = m_blnLoaded
        Try
            m_blnLoaded = False
            chkOnlyHilight.Checked = False
            chkShowWordLengthDiff.Checked = False
        Finally
            m_blnLoaded = blnOldLoaded
        End Try
    End Sub

    ''' <summary>
    ''' 「特定単語一覧」、「近似単語一覧」、「表記ゆれ一覧」をCSV書き出し
    ''' </summary>
    Private Sub ExportListCSV()
        Dim wordList As DataGridView
        '-------------------------------------
        '選択されたTabPageを取得する
        Dim tabSelected = Me.tabCheckClaim.SelectedTab
        ' The tab caption becomes the default file name and appears in the completion message.
        Dim strSelectedTabName As String = tabSelected.Text
        '-------------------------------------
        '出力ファイル選ぶ
        Dim strSaveFile As String
        Using dlg As New SaveFileDialog
            dlg.Filter = "CSV格式(*.csv)|*.csv"
            dlg.FilterIndex = 1
            dlg.FileName = strSelectedTabName & ".csv"
            ' Cancelling leaves before any file is opened.
            If dlg.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
            strSaveFile = dlg.FileName
        End Using
        '-------------------------------------
        If tabSelected.Equals(Me.tpgFluctuation) Then
            wordList = Me.dgvFluctuation
        ElseIf tabSelected.Equals(Me.tpgRepeat) Then
            wordList = Me.dgvRepeat
        ElseIf tabSelected.Equals(Me.tpgBatchCheck) Then
            ExportWarnCSV(strSaveFile)
            Exit Sub
        ElseIf tabSelected.Equals(Me.tpgClaimTree) Then
            wordList = Me.dgvErr
        Else
            wordList = Me.dgvWords
        End If

        ' An empty grid shows a notice and no file is created, even though a path was chosen.
        If wordList.RowCount = 0 Then
            clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.INF, "通知", _
                               "无要保存的信息。")
            Exit Sub
        End If

        Try
            ' False overwrites an existing file. GetEncoding("UTF-8") writes a byte order mark at
            ' the start.
            Using wtr As New System.IO.StreamWriter(strSaveFile, False, System.Text.Encoding.GetEncoding("UTF-8"))
                '-------------------------------------
                Dim row As DataGridViewRow
                Dim iRow As Integer
                Dim strLine As String = ""
                For Each cell As DataGridViewColumn In wordList.Columns
                    If strLine <> "" Then
                        strLine = strLine & ","
                    End If
                    ' Every field is quoted with inner quotes escaped, so commas inside values do
                    ' not split columns.
                    strLine = strLine & """" & clsUtil_CW.ConvEscDoubleQuot(cell.HeaderText) & """"
                Next

                wtr.WriteLine(strLine)

                For iRow = 0 To wordList.Rows.Count - 1
                    row = wordList.Rows(iRow)
                    strLine = ""
                    For Each cell As DataGridViewColumn In wordList.Columns
                        If strLine <> "" Then
                            strLine = strLine & ","
                        End If
                        ' Cells are read by each column's Index to stay aligned with the header
                        ' row. Convert.ToString turns a Nothing value into an empty field.
                        strLine = strLine & """" & clsUtil_CW.ConvEscDoubleQuot(Convert.ToString(row.Cells(cell.Index).Value)) & """"
                    Next
                    wtr.WriteLine(strLine)
                Next

            End Using
        Catch ex As Exception
            ' Any write failure, whatever its cause, is rethrown as FileUsingOtherProcessException
            ' carrying the original message.
            Throw New clsPatStory_Exception_CW.FileUsingOtherProcessException(ex.Message)
        End Try

        clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.INF, "完成", _
                           "输出{0}。", strSelectedTabName)

    End Sub
    ''' <summary>
    ''' An empty strFile makes the method ask for a path itself; ExportListCSV always supplies one.
    ''' </summary>
    Private Sub ExportWarnCSV(ByVal strFile As String)
        ' The selection is checked first, so with nothing checked neither a dialog nor a file is
        ' produced.
        If Me.IsSelectedWarnList() = False Then
            Exit Sub
        End If

        Dim row As DataGridViewRow
        Dim irow As Integer
        Dim strLine As String

        If strFile = "" Then
            Using dlg As New SaveFileDialog
                dlg.Filter = "CSV格式(*.csv)|*.csv"
                dlg.FilterIndex = 1
                If dlg.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                End If
                strFile = dlg.FileName
            End Using
        End If

        Try
            Using wtr As New System.IO.StreamWriter(strFile, False, System.Text.Encoding.GetEncoding("UTF-8"))
                '-------------------------------------
                Dim strDocName = m_doc.Name
                ' A trailing .doc or .docx is stripped, so "spec.docx" becomes "spec". The leading
                ' "" & turns Nothing into an empty string.
                strDocName = Regex.Replace("" & strDocName, "\.(doc|docx)$", "")
                ' The output starts with a file-name line, followed by a three-column header row.
                wtr.WriteLine("""" & clsUtil_CW.ConvEscDoubleQuot("文件名：" & strDocName) & """")
                strLine = """" & clsUtil_CW.ConvEscDoubleQuot(COL_DOC_NAME.HeaderText) & """," & _
                    """" & clsUtil_CW.ConvEscDoubleQuot(COL_ITEM_NAME.HeaderText) & """," & _
                    """" & clsUtil_CW.ConvEscDoubleQuot(COL_ITEM_MSG.HeaderText) & """"
                wtr.WriteLine(strLine)
                For irow = 0 To dgvMsg.Rows.Count - 1
                    row = dgvMsg.Rows(irow)
                    ' Only rows whose check cell is True are written; CBool of Nothing gives
                    ' False.
                    If CBool(row.Cells(DGV_CHECK.Index).Value) Then
                        strLine = """" & clsUtil_CW.ConvEscDoubleQuot(row.Cells(COL_DOC_NAME.Index).Value) & """," & _
                            """" & clsUtil_CW.ConvEscDoubleQuot(row.Cells(COL_ITEM_NAME.Index).Value) & """," & _
                            """" & clsUtil_CW.ConvEscDoubleQuot(row.Cells(COL_ITEM_MSG.Index).Value) & """"
                        wtr.WriteLine(strLine)
                    End If

                Next
            End Using
        Catch ex As Exception
            Throw New clsPatStory_Exception_CW.FileUsingOtherProcessException(ex.Message)
        End Try

        clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.INF, "完成", _
                           "输出{0}。", New String() {"警告信息列表"})
    End Sub

    Private Function IsSelectedWarnList() As Boolean
        ' Counts the rows whose check cell is True and warns the user when the count is zero.
        If (From c As DataGridViewRow In (From r In dgvMsg.Rows.Cast(Of Object)() Select DirectCast(r, DataGridViewRow)) Where CBool(c.Cells(DGV_CHECK.Index).Value) = True).Count = 0 Then
            clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.WAR, "确认", _
                    "没选择警告消息。")
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' PatStory_CW 参照鈕帰り機能
    ''' </summary>
    Private Function fncRefWord_Back(ByVal kvpOrg As KeyValuePair(Of String, String), ByVal kvpNew As KeyValuePair(Of String, String)) As Integer
        ' Returns 100 when there is no active window, 10 when the sign-name call was made, and 0
        ' otherwise.
        Dim ctrlRefWords_Pane As Microsoft.Office.Tools.CustomTaskPane
        Dim ctrlRefWords As ctrRefWords_CW
        Dim iRet As Integer = 0

        Dim adinThis As ThisAddIn_CW = Globals.ThisAddIn_CW
        Dim appWord As Microsoft.Office.Interop.Word.Application = adinThis.Application

        Dim WordActWin As Microsoft.Office.Interop.Word.Window
        WordActWin = appWord.ActiveDocument.ActiveWindow
        If WordActWin Is Nothing Then Return 100

        ctrlRefWords_Pane = Nothing
        ' The control actually used is taken from the pane afterwards, so nothing is done when no
        ' pane is found.
        ctrlRefWords = adinThis.GetRefWordsCtrl(ctrlRefWords_Pane, False)
        If (ctrlRefWords_Pane) IsNot Nothing Then
            ctrlRefWords = ctrlRefWords_Pane.Control
            If ctrlRefWords.IsDisposed = False Then
                ' The call is made only when the ribbon holds sign-name info for this dialog's
                ' window.
                If (m_rbn.m_dicDocBySignName.ContainsKey(m_oWin)) Then
                    Dim sgnInfo2 As rbnCW.SignNameInfo2 = m_rbn.m_dicDocBySignName.Item(m_oWin)
                    ctrlRefWords.SignName_Bakck(sgnInfo2, kvpOrg, kvpNew)
                    iRet = 10
                End If
            End If
        End If
        Return iRet
    End Function

    ''' <summary>
    ''' 「關閉」時クリーンナップ
    ''' </summary>
    Private Sub CloseForm()
        Try
            ' Each cleanup step has its own Try, so a failure in one does not skip the rest and
            ' Me.Close still runs.
            m_htParaUser.Item("CHECK_ALLABOVEWORD") = clsUtil_CW.ConvBlnToStr(Me.chkAllAboveWord.Checked)
            clsUtil_CW.SaveAppUserPara(m_htParaUser)
        Catch ex As Exception
        End Try

        Try
            If m_dicOldHighlight.Count > 0 Then
                clsPatStory2BL_CW.subDelHighlight(m_dicOldHighlight)
            End If
        Catch ex As Exception
        End Try

        ' m_blnClosing is set before the Word window is reactivated and the form closes.
        m_blnClosing = True

        Try
            WordHanleUtility.ActiveWordWindow(m_oWin)
        Catch ex As Exception
        End Try

        Me.Close()
    End Sub

    Private Sub doc_Shutdown(sender As Object, e As EventArgs)
        ' Matches the EventHandler signature so a document shutdown closes the dialog through the
        ' same cleanup.
        CloseForm()
    End Sub

End Class

' Loads and saves lists of sign/name pairs as XML and reconciles them with the word grid dgvWord
' and with the per-window SignNameInfo2 held in m_rbn for m_oWin. Reading runs in this order:
' subListComparison snapshots the grid into m_lstSignNamePair and reports it to SignNameInfo2,
' fncReadXML parses the file into m_lstSignPairXml, and subXmlListShow merges those pairs into the
' grid by replacing or appending. Saving writes the grid rows, then either entries re-read from
' the existing file or entries from m_lstALLName_Filter. m_lstSignNameCopy stores the pairs at the
' last load and serves as the baseline for the next comparison.
Imports System.Text.RegularExpressions

Partial Public Class ctrRefWords_CW
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Returns True for the Keys values from D0 through Z, NumPad0 through Divide (which covers
    ''' Multiply, Add, Separator, Subtract and Decimal), OemSemicolon through OemBackslash, and
    ''' Space.
    ''' </summary>
    Private Function IsDocInputKey(ByVal key As Keys) As Boolean
        Return (key >= Keys.D0 AndAlso key <= Keys.Z) OrElse
               (key >= Keys.NumPad0 AndAlso key <= Keys.Divide) OrElse
               (key >= Keys.OemSemicolon AndAlso key <= Keys.OemBackslash) OrElse
               key = Keys.Space
    End Function

    ''' <summary>
    ''' Lets the user pick an XML file and merges its pairs into the grid. The current grid is
    ''' compared before the file is read, so edits made since the last load reach SignNameInfo2
    ''' first.
    ''' </summary>
    Private Sub subReadList()

        Dim strFile As String = ""

        Using objDlg As New OpenFileDialog
            objDlg.Filter = XML_FILE
            ' When several files are selected, FileName returns only the first one, so only that
            ' file is read.
            objDlg.Multiselect = True
            objDlg.FilterIndex = 1

            If (objDlg.ShowDialog(Me.Parent) = Windows.Forms.DialogResult.Cancel) Then
                Exit Sub
            End If

            strFile = objDlg.FileName
        End Using

        ' If the path is missing, the method returns before any state changes and before
        ' SelectWordDoc.
        If IO.File.Exists(strFile) = False Then
            Exit Sub
        End If

        Call subListComparison()

        m_lstSignPairXml.Clear()
        ' If the file has no TG_KTY elements, the result is an empty list and the grid is left as
        ' it is.
        m_lstSignPairXml = fncReadXML(strFile)

        If m_lstSignPairXml.Count > 0 Then

            Call subXmlListShow()

            '交集的场合重新再过滤一次
            If chkFilter_Sign.Checked = True Then
                Call FilterGridData()
            End If

            ' subPartMatch is called only when Abbreviated_OnOff returns True, so the argument it
            ' receives is always True.
            Dim bolAbbre As Boolean = Abbreviated_OnOff()
            If bolAbbre = False Then

            Else
                Call subPartMatch(bolAbbre)
            End If
            Call SetSignForeColor()
            ' Sets the baseline for the next subListComparison. If the user cancelled in
            ' subXmlListShow, this is the snapshot taken before loading; otherwise it is the
            ' merged list.
            m_lstSignNameCopy.Clear()
            m_lstSignNameCopy.AddRange(m_lstSignNamePair)

        End If

        Call SelectWordDoc(True)
    End Sub

    ''' <summary>
    ''' Collects every TG_KTY element at any depth under the root. Each one supplies a sign from its
    ''' ITME_KEY attribute (empty if the attribute is absent), a name from the text of its first
    ''' TG_STR descendant, and a flag from its first TG_CHK descendant. Setting XmlResolver to
    ''' Nothing stops the load from resolving external DTDs or entities.
    ''' </summary>
    Private Function fncReadXML(strFile) As List(Of SignPair)
        Dim lstResult As New List(Of SignPair)
        Dim xmldoc As New Xml.XmlDocument
        xmldoc.XmlResolver = Nothing
        xmldoc.Load(strFile)
        Dim rootElement As Xml.XmlElement = xmldoc.DocumentElement
        Dim xmlNodes As Xml.XmlNodeList = rootElement.GetElementsByTagName(TG_KTY)

        If xmlNodes.Count <= 0 Then
            Return lstResult
        End If

        Dim strKey As String = ""
        Dim strName As String = ""
        ' These variables are declared outside the loop. An element without a TG_STR or TG_CHK
        ' child therefore keeps the name or flag of the element read before it.
        Dim bolChk As Boolean = False

        For Each xmlElem As Xml.XmlElement In xmlNodes
            strKey = xmlElem.GetAttribute(ITME_KEY)
            Dim xmlStrNote As Xml.XmlNodeList = xmlElem.GetElementsByTagName(TG_STR)
            If xmlStrNote.Count > 0 Then
                strName = xmlStrNote(0).InnerText
            End If
            Dim xmlChkNote As Xml.XmlNodeList = xmlElem.GetElementsByTagName(TG_CHK)

            If xmlChkNote.Count > 0 Then
                Dim strChk As String = xmlChkNote(0).InnerText
                bolChk = clsUtil_CW.ConvStrToBln(strChk)
            End If

            ' Pairs are de-duplicated by name only. The first sign seen is kept and the flags are
            ' ORed together. For example, ("A","x",False) followed by ("B","x",True) produces a
            ' single pair ("A","x",True).
            Dim index As Integer = lstResult.FindIndex(Function(val) val.m_strName = strName)
            If index < 0 Then
                ' The Key attribute is carried over as the sign of the loaded pair.
                lstResult.Add(New SignPair(strKey, strName, bolChk))
            Else
                If lstResult(index).m_blnChk = False Then
                    If bolChk = True Then
                        lstResult(index).m_blnChk = bolChk
                    End If
                End If
            End If
        Next

        Return lstResult
    End Function

    ''' <summary>
    ''' Writes the grid and related pairs to an XML file. OverwritePrompt is off because the code
    ''' asks its own question: Yes overwrites, No appends by first reading the existing entries into
    ''' lstDelData, and Cancel aborts.
    ''' </summary>
    Private Sub subSaveList()
        Dim lstDelData As List(Of SignPair)
        Dim strFile As String = ""
        Using objDlg As New SaveFileDialog
            objDlg.FileName = ""
            objDlg.Filter = XML_FILE
            objDlg.FilterIndex = 1
            objDlg.OverwritePrompt = False
            If (objDlg.ShowDialog() = Windows.Forms.DialogResult.Cancel) Then
                Exit Sub
            End If
            strFile = objDlg.FileName
        End Using

        lstDelData = New List(Of SignPair)
        If IO.File.Exists(strFile) Then
            Dim msg = clsPatStory_Msg_CW.MSG_TYPE.QUERY_YN
            Dim ret = clsPatStory_Msg_CW.ShowMsg(msg, "确认", "存在相同的文件，要覆盖保存吗？" + vbCrLf +
                                        "如果想追加保存，请选择" + ChrW(&H201C) + "否" + ChrW(&H201D) + "。")

            Select Case ret
                Case Windows.Forms.DialogResult.Yes
                Case Windows.Forms.DialogResult.No
                    ' For an append, the file's current entries are kept in memory and written
                    ' back after the grid rows, because Save replaces the whole file.
                    lstDelData = fncReadXML(strFile)
                Case Else
                    Exit Sub
            End Select
        End If

        If m_lstALLName_Filter.Count > 0 Then
            ' Adds filter entries that lstDelData does not already contain, so they are written in
            ' the second loop.
            lstDelData.AddRange(m_lstALLName_Filter.Where(Function(val) Not lstDelData.Contains(val)).Select(Function(val) val).ToList)
        End If

        Dim xmlDom As New Xml.XmlDocument
        Dim xmlRoot As Xml.XmlElement = xmlDom.CreateElement("root")
        xmlDom.AppendChild(xmlRoot)

        ' A grid row is skipped when both of its cells are blank or when lstDelData already holds
        ' the same sign and name, so no pair is written twice.
        For Each dgvRow As DataGridViewRow In dgvWord.Rows
            If dgvRow.IsNewRow = False Then
                ' Concatenating with "" turns a Nothing cell value into an empty string.
                Dim strKey As String = "" & dgvWord(COL_SIGN.Index, dgvRow.Index).Value
                Dim strName As String = "" & dgvWord(COL_NAME.Index, dgvRow.Index).Value
                strKey = strKey.Trim()
                strName = strName.Trim()
                Dim strChk = "" & dgvWord(COL_EDITED.Index, dgvRow.Index).Value
                If ("" = strKey AndAlso "" = strName) Then
                    Continue For
                End If

                If lstDelData.Exists(Function(val) val.m_strSign = strKey AndAlso val.m_strName = strName) Then
                    Continue For
                End If

                ' A signed row whose name matches an unsigned entry in lstDelData gives that entry
                ' its sign and is then skipped. For example, the file entry ("","alpha") plus the
                ' row ("K1","alpha") is written once as ("K1","alpha"), using the entry's flag
                ' rather than the row's.
                If ("" <> strKey) Then
                    Dim bolfind As Boolean = False
                    For i As Integer = 0 To lstDelData.Count - 1
                        Dim pair = lstDelData(i)
                        If (pair.m_strName = strName _
                         AndAlso "" = pair.m_strSign) Then

                            pair.m_strSign = strKey
                            bolfind = True
                            Exit For
                        End If
                    Next
                    If (bolfind) Then
                        Continue For
                    End If
                End If

                Dim xmlWordsElem As Xml.XmlElement = xmlDom.CreateElement(TG_KTY)
                xmlWordsElem.SetAttribute(ITME_KEY, strKey)
                xmlRoot.AppendChild(xmlWordsElem)

                Dim xmlWordsNote As Xml.XmlElement = xmlDom.CreateElement(TG_STR)
                xmlWordsElem.AppendChild(xmlWordsNote)
                Dim xmlWordsText As Xml.XmlNode = xmlDom.CreateNode(Xml.XmlNodeType.Text, "", "")
                xmlWordsText.Value = strName
                xmlWordsNote.AppendChild(xmlWordsText)

                Dim xmlCheckNote As Xml.XmlElement = xmlDom.CreateElement(TG_CHK)
                xmlWordsElem.AppendChild(xmlCheckNote)
                Dim xmlCheckText As Xml.XmlNode = xmlDom.CreateNode(Xml.XmlNodeType.Text, "", "")
                xmlCheckText.Value = clsUtil_CW.ConvBlnToStr(strChk)
                xmlCheckNote.AppendChild(xmlCheckText)

            End If
        Next

        ' The entries in lstDelData are written after all grid rows, so the file lists grid pairs
        ' first and then re-read or filter pairs.
        For Each pair In lstDelData
            Dim m_strSign As String = pair.m_strSign
            Dim m_strName As String = pair.m_strName
            Dim m_blnChk As String = pair.m_blnChk
            Dim xmlWordsElem As Xml.XmlElement = xmlDom.CreateElement(TG_KTY)
            xmlWordsElem.SetAttribute(ITME_KEY, m_strSign)
            xmlRoot.AppendChild(xmlWordsElem)

            Dim xmlWordsNote As Xml.XmlElement = xmlDom.CreateElement(TG_STR)
            xmlWordsElem.AppendChild(xmlWordsNote)
            Dim xmlWordsText As Xml.XmlNode = xmlDom.CreateNode(Xml.XmlNodeType.Text, "", "")
            xmlWordsText.Value = m_strName
            xmlWordsNote.AppendChild(xmlWordsText)

            Dim xmlCheckNote As Xml.XmlElement = xmlDom.CreateElement(TG_CHK)
            xmlWordsElem.AppendChild(xmlCheckNote)
            Dim xmlCheckText As Xml.XmlNode = xmlDom.CreateNode(Xml.XmlNodeType.Text, "", "")
            xmlCheckText.Value = clsUtil_CW.ConvBlnToStr(m_blnChk)
            xmlCheckNote.AppendChild(xmlCheckText)
        Next

        ' Save replaces the whole file. Appending works only because the old entries were re-read
        ' above.
        xmlDom.Save(strFile)

        Call SelectWordDoc(True)
    End Sub

    ''' <summary>
    ''' Merges m_lstSignPairXml into the grid. Yes (1) keeps only the rows that match a loaded name
    ''' and adds any missing names; No (2) keeps every row and appends names that are not yet shown;
    ''' Cancel returns with nothing changed.
    ''' </summary>
    Private Sub subXmlListShow()
        Dim bolEdit As Boolean = False
        Dim intResult As Integer = 0
        Dim lstSignName As New List(Of KeyValuePair(Of String, String))
        Dim msgInfo As String

        msgInfo = "要以文件中登记的短语(登记短语)为基准来变更关键词管理表吗？" + vbCrLf +
            ChrW(&H3000) + "是：将关键词管理表的内容更新为登记短语" + vbCrLf +
            ChrW(&H3000) + ChrW(&H3000) + ChrW(&H3000) + "（登记短语以外的列表内容将被删除）。" + vbCrLf +
            ChrW(&H3000) + "否：将登记短语增加到关键词管理表中。" + vbCrLf +
            "取消：中断处理。"
        Select Case clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.QUERY_YNC, "确认", msgInfo)
            Case Windows.Forms.DialogResult.Yes : intResult = 1
            Case Windows.Forms.DialogResult.No : intResult = 2
            Case Else : Exit Sub
        End Select

        ' Stays Nothing when the current window has no entry, in which case no bookmark data is
        ' updated.
        Dim nowSignNameInfo2 As rbnCW.SignNameInfo2 = Nothing

        If m_rbn.m_dicDocBySignName.ContainsKey(m_oWin) Then
            nowSignNameInfo2 = m_rbn.m_dicDocBySignName(m_oWin)
        End If

        Dim lstName As New List(Of String)
        If intResult = 1 Then

            bolEdit = True
            Dim delText As New List(Of String)
            If nowSignNameInfo2 IsNot Nothing Then
                ' 更新Commets列表时，删除当前书签中【已更改的内容/删除的内容】
                nowSignNameInfo2.m_lstSignNameInfo.Clear()

                delText = m_rbn.GetlstDelUpText(m_oWin)
            End If

            Dim strPattern As String = ""
            ' Names are joined longest first so the alternation prefers the longer match. For
            ' example, "ab" and "abc" become "(abc|ab)", and "xabc" matches "abc" rather than
            ' "ab".
            Dim lstPartMatchstr = m_lstSignPairXml.OrderByDescending(Function(val) val.m_strName.Length).Select(Function(val) val.m_strName).ToList()
            For Each str As String In lstPartMatchstr
                If 0 < strPattern.Length Then
                    strPattern += "|"
                End If
                strPattern += Regex.Escape(str)
            Next

            strPattern = "(" + strPattern + ")"
            strPattern = clsPatStoryCW_BL.Escape_minus(strPattern)

            ' The loop runs backwards because rows are removed by index as it goes.
            For idx As Integer = dgvWord.Rows.Count - 1 To 0 Step -1
                Dim dgvRow As DataGridViewRow = dgvWord.Rows(idx)

                If Not dgvRow.IsNewRow Then

                    Dim strKey As String = "" & dgvWord(COL_SIGN.Index, dgvRow.Index).Value
                    Dim strName As String = "" & dgvWord(COL_NAME.Index, dgvRow.Index).Value
                    strName = strName.Trim()
                    If ("" = strKey AndAlso "" = strName) Then
                        Continue For
                    End If
                    Dim strLast As String = ""
                    ' A row with a sign must match at the end of its name, while an unsigned row
                    ' may match anywhere. With "(abc|ab)", the signed name "the abc" keeps "abc",
                    ' and the signed name "abc tool" fails and its row is removed.
                    If 0 < strKey.Length Then
                        strLast = "$"
                    End If
                    Dim matMain As Match = Regex.Match("" & strName, strPattern & strLast)
                    If matMain.Success Then
                        Dim strValue As String = matMain.Value

                        ' The name cell is cut down to the matched text, and the row is marked as
                        ' belonging to the Xml group.
                        dgvWord(COL_NAME.Index, dgvRow.Index).Value = strValue
                        dgvWord(COL_GROUP.Index, dgvRow.Index).Value = SIGN_NAME_IN_GROUP.Xml
                        dgvWord(COL_BASE_NAME.Index, dgvRow.Index).Value = strValue
                        ' A matched name is taken out of the pending list, so the loop further
                        ' down adds rows only for loaded names that matched no row. Remove drops
                        ' the first occurrence only.
                        If lstPartMatchstr.Contains(strValue) Then
                            lstPartMatchstr.Remove(strValue)
                        End If
                        Dim lstIdx = lstSignName.Find(Function(val) val.Key = strKey AndAlso val.Value = strValue)

                        ' Find returns a default pair, with a Value of Nothing, when there is no
                        ' match, so this test means the sign/name pair has not been recorded yet.
                        If lstIdx.Value Is Nothing Then
                            lstSignName.Add(New KeyValuePair(Of String, String)(strKey, strValue))
                            lstName.Add(strValue)
                        End If
                    Else
                        ' An unmatched row is dropped. Its name plus sign goes into delText, its
                        ' replacement in the bookmark data is cleared, and its matching filter
                        ' entry is removed.
                        dgvWord.Rows.RemoveAt(idx)
                        If ("" <> strName) Then
                            delText.Add(strName & strKey)
                            If nowSignNameInfo2 IsNot Nothing Then
                                Call subDelReplace_Change(nowSignNameInfo2, strName, "")
                            End If
                        End If
                        Dim i As Integer = m_lstALLName_Filter.FindIndex(Function(val) val.m_strSign = strKey AndAlso val.m_strName = strName)
                        If (-1 = i) Then
                            Continue For
                        End If
                        m_lstALLName_Filter.RemoveAt(i)
                    End If
                End If
            Next
            ' Each loaded name that matched no row becomes a new unsigned Xml row. It is also
            ' added to the filter list if that list has no entry with the same name.
            For Each str As String In lstPartMatchstr
                If Not lstName.Contains(str) Then
                    lstName.Add(str)
                    dgvWord.Rows.Add("", str, False, False, SIGN_NAME_IN_GROUP.Xml, "", str)
                    lstSignName.Add(New KeyValuePair(Of String, String)("", str))
                    Dim i As Integer = m_lstALLName_Filter.FindIndex(Function(val) val.m_strName = str)
                    If (-1 = i) Then
                        m_lstALLName_Filter.Add(New SignPair("", str, False))
                    End If
                End If
            Next

            ' Removes later rows that repeat the name and sign of an earlier row, so the earliest
            ' copy is kept. Because the loop walks backwards and removes only at idx, the rows
            ' above keep their indexes.
            For idx As Integer = dgvWord.Rows.Count - 1 To 1 Step -1
                Dim dgvRow As DataGridViewRow = dgvWord.Rows(idx)
                If Not dgvRow.IsNewRow Then
                    Dim strName As String = "" & dgvWord(COL_NAME.Index, dgvRow.Index).Value
                    Dim strSign As String = "" & dgvWord(COL_SIGN.Index, dgvRow.Index).Value

                    For i As Integer = idx - 1 To 0 Step -1
                        Dim dgvRowUp As DataGridViewRow = dgvWord.Rows(i)
                        If Not dgvRowUp.IsNewRow Then
                            Dim strNameUp As String = "" & dgvWord(COL_NAME.Index, dgvRowUp.Index).Value
                            Dim strSignUp As String = "" & dgvWord(COL_SIGN.Index, dgvRowUp.Index).Value
                            If (strName = strNameUp AndAlso strSign = strSignUp) Then
                                dgvWord.Rows.RemoveAt(idx)
                                Exit For
                            End If
                        End If
                    Next
                End If
            Next
        Else
            ' The append path first records every non-blank row that is already in the grid, so
            ' names that are present are not added again.
            For Each dgvRow As DataGridViewRow In dgvWord.Rows
                If Not dgvRow.IsNewRow Then
                    Dim strKey As String = "" & dgvWord(COL_SIGN.Index, dgvRow.Index).Value
                    Dim strName As String = "" & dgvWord(COL_NAME.Index, dgvRow.Index).Value

                    If ("" = strKey AndAlso "" = strName) Then
                        Continue For
                    End If
                    lstName.Add(strName)
                    lstSignName.Add(New KeyValuePair(Of String, String)(strKey, strName))
                End If
            Next
            For Idx As Integer = 0 To m_lstSignPairXml.Count - 1
                Dim strName As String = "" & m_lstSignPairXml(Idx).m_strName

                If Not lstName.Contains(strName) Then
                    lstName.Add(strName)
                    dgvWord.Rows.Add("", strName, False, False, SIGN_NAME_IN_GROUP.Xml, "", strName)
                    lstSignName.Add(New KeyValuePair(Of String, String)("", strName))
                    ' 增加了登录缩略语句时编辑行标记为true。
                    bolEdit = True

                    Dim i As Integer = m_lstALLName_Filter.FindIndex(Function(val) val.m_strName = strName)
                    If (-1 = i) Then
                        m_lstALLName_Filter.Add(New SignPair("", strName, False))
                    End If
                End If
            Next

            ' Filter entries whose names are not shown are added back with their own sign and flag
            ' in the Non group.
            For Each pair In m_lstALLName_Filter
                Dim strName As String = pair.m_strName
                If Not lstName.Contains(strName) Then
                    lstName.Add(strName)
                    dgvWord.Rows.Add(pair.m_strSign, pair.m_strName, False, pair.m_blnChk, SIGN_NAME_IN_GROUP.Non, pair.m_strSign, pair.m_strName)
                    lstSignName.Add(New KeyValuePair(Of String, String)(pair.m_strSign, pair.m_strName))
                End If
            Next
        End If

        ' The new pair list replaces the snapshot taken by subListComparison and becomes the
        ' source for m_lstSignNameCopy in subReadList.
        m_lstSignNamePair = lstSignName

        If nowSignNameInfo2 IsNot Nothing Then
            Call nowSignNameInfo2.subSignNameAdd(lstSignName)
        End If

        ' The sort and the first-cell selection run only when the replace path was chosen or a row
        ' was added.
        If bolEdit Then
            Dim sortType = RefDocWordsDgvSortComparer.SORT_TYPE.Sign
            SortGrid(sortType)
            dgvWord.ClearSelection()
            dgvWord.Rows(0).Cells(0).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds m_lstSignNamePair from the non-blank grid rows (names are trimmed, signs are not).
    ''' It then passes those pairs and the m_lstSignNameCopy baseline to the window's SignNameInfo2
    ''' so changes since the last load can be applied.
    ''' </summary>
    Private Sub subListComparison()
        ' With no rows, m_lstSignNamePair keeps its previous contents and SignNameInfo2 is not
        ' notified.
        If dgvWord.Rows.Count = 0 Then
            Exit Sub
        End If

        m_lstSignNamePair.Clear()
        For Each dgvRow As DataGridViewRow In dgvWord.Rows
            If Not dgvRow.IsNewRow Then
                Dim strKey As String = "" & dgvWord(COL_SIGN.Index, dgvRow.Index).Value
                Dim strName As String = "" & dgvWord(COL_NAME.Index, dgvRow.Index).Value

                strName = strName.Trim()

                If ("" = strKey AndAlso "" = strName) Then
                    Continue For
                End If

                m_lstSignNamePair.Add(New KeyValuePair(Of String, String)(strKey, strName))
            End If
        Next

        Dim nowSignNameInfo2 As rbnCW.SignNameInfo2 = Nothing

        If m_rbn.m_dicDocBySignName.ContainsKey(m_oWin) Then
            nowSignNameInfo2 = m_rbn.m_dicDocBySignName(m_oWin)
            Dim lstSignNameNow As New List(Of KeyValuePair(Of String, String))
            lstSignNameNow.AddRange(m_lstSignNamePair)

            ' When the sign filter is checked, unsigned filter entries are added to the current
            ' list so the comparison treats them as present.
            If chkFilter_Sign.Checked = True Then
                For Each pair In m_lstALLName_Filter
                    If pair.m_strSign = "" Then
                        lstSignNameNow.Add(New KeyValuePair(Of String, String)(pair.m_strSign, pair.m_strName))
                    End If
                Next
            End If

            Call nowSignNameInfo2.subSignNameCompADD(lstSignNameNow, m_lstSignNameCopy)
        End If

    End Sub

    ''' <summary>
    ''' Runs a comparison first so SignNameInfo2 reflects the grid. It then offers the words in
    ''' m_lstReplaceWord for deletion and passes the chosen ones to both subReplaceCompDEL and
    ''' subAddListShow.
    ''' </summary>
    Private Sub subDelList()
        Call subListComparison()
        ' If the window has nothing to show, an information message appears and the method returns
        ' without opening the dialog.
        If m_rbn(m_oWin).Count = 0 Then
            Call MessageBox.Show("没有显示的语句。", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            SelectWordDoc(True)
            Exit Sub
        End If

        Dim nowSignNameInfo2 As rbnCW.SignNameInfo2 = Nothing

        If m_rbn.m_dicDocBySignName.ContainsKey(m_oWin) Then
            nowSignNameInfo2 = m_rbn.m_dicDocBySignName(m_oWin)

            Using dlg As New dlgSelectDel_WordsCW(nowSignNameInfo2.m_lstReplaceWord, False)
                Dim ret As System.Windows.Forms.DialogResult = dlg.ShowDialog(Me)

                If (ret = System.Windows.Forms.DialogResult.OK) Then

                    Dim lstDel = dlg.m_lstAddWords
                    If nowSignNameInfo2 IsNot Nothing Then
                        Call nowSignNameInfo2.subReplaceCompDEL(lstDel)
                    End If

                    If lstDel.Count > 0 Then
                        Call subAddListShow(lstDel)
                    End If

                End If
            End Using
        End If
        ' Runs once the dialog closes, whatever its result, and also when the window has no
        ' SignNameInfo2.
        Call SelectWordDoc(True)
    End Sub
End Class

' Rebuilds the sign/name grid of this control and the ribbon's sign-name list for the current
' window. subPartMatch(True) joins the claim text with the sign-explanation, reference-sign and
' technical-term passages of the specification and summary. It counts how often each grid name
' occurs with and without its sign, and folds names that occur once into a shorter name they end
' or begin with, renaming or removing grid rows. subPartMatch(False) restores the grid from
' m_lstALLName_Filter, which both methods fill, and FilterGridData hides or re-adds unsigned rows.
' Both methods then refill m_lstSignNamePair, copy it to m_lstSignNameCopy and push it to the
' ribbon entry for m_oWin.
Option Explicit On
Imports System.Text
Imports System.Text.RegularExpressions
Imports VBIDE
Imports Microsoft.Office.Tools.Word
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Word


Partial Public Class ctrRefWords_CW
    Inherits System.Windows.Forms.UserControl

    'ツールバー上の　符号・名称のdic
    'ツールバー上の　符号・名称のコピー

    Private Sub subPartMatch(ByVal blnOn As Boolean)
        ' Every branch rebuilds the pair list from scratch; the list is copied to
        ' m_lstSignNameCopy and the ribbon at the end.
        m_lstSignNamePair.Clear()

        'ｸﾞﾘｯﾄﾞと文書からデータを取得
        If blnOn Then
            ' Names of grid rows whose sign is empty, kept unique.
            Dim lst_NoSignName As New List(Of String)
            ' Unique pairs of rows that have a sign; the key is the sign and the value is the
            ' name.
            Dim lstExList As New List(Of KeyValuePair(Of String, String))

            Dim infWordList As New clsPatStory_Common_CW_BL.ClaimWordsInfo(True)
            Dim lst_NoDup As List(Of clsPatStory_DocCommon_CW.SampledWord) = Nothing

            ' Values of the "exclude" column of the word-info table, passed on to
            ' GetWordsFromDocText below.
            Dim lst2 As List(Of String) = (From r As DataRow In infWordList(True).Rows Select CStr(r("exclude"))).ToList

            '画面表示されている文書からデータを取得
            Dim strDocText As String = clsPatStoryCW_BL.GetDocTextData(m_oWin)

            Using oDocText As New clsDocText_CW(False)
                oDocText.GetDocDataFromText(strDocText)

                Dim specData As New clsPatStory_DocCommon_CW.SpecificationData(oDocText.SpecificationText(True), True, False, Nothing)
                Dim claimData As New clsPatStory_DocCommon_CW.ClaimData(oDocText.ClaimText(True), False, Nothing)
                Dim sumData As New clsPatStory_DocCommon_CW.SummaryData(oDocText.SummaryText(True), False, Nothing)

                '請求の範囲,要約,明細書の一文を取得を、ひとつの文字列にする
                Dim sbText As New StringBuilder
                For Each oPSItem As clsPatStory_DocCommon_CW.PSItemData In claimData.ClaimList
                    ' Each claim item is added with every SUPB_PTN match removed, ignoring case,
                    ' and ends with a line feed so items stay on separate lines.
                    sbText.Append("" & System.Text.RegularExpressions.Regex.Replace("" & oPSItem.Text, SUPB_PTN, "", RegexOptions.IgnoreCase) & vbLf)
                Next

                '明細書、要約書から一文を取得
                Dim oHakken_Spec As List(Of clsPatStory_DocCommon_CW.PSItemData) = specData.SpecificationItemList.FindAll(Function(oPSItem) oPSItem.BlockType = clsPatStory_DocCommon_CW.BlockType_Spec.EXPLANATION_OF_SIGN OrElse oPSItem.BlockType = clsPatStory_DocCommon_CW.BlockType_Spec.REFERENCE_SIGNS_LIST OrElse oPSItem.BlockType = clsPatStory_DocCommon_CW.BlockType_Spec.TECHNICAL_TERMS) 'oHakken_Specが処理対象の一文のリストである
                ' Only these three block types of the specification and summary are searched, so
                ' names used elsewhere in the description do not add to the counts.
                oHakken_Spec.AddRange(sumData.SummaryList.FindAll(Function(oPSItem) oPSItem.BlockType = clsPatStory_DocCommon_CW.BlockType_Sum.EXPLANATION_OF_SIGN OrElse oPSItem.BlockType = clsPatStory_DocCommon_CW.BlockType_Sum.REFERENCE_SIGNS_LIST OrElse oPSItem.BlockType = clsPatStory_DocCommon_CW.BlockType_Sum.TECHNICAL_TERMS)) 'oHakken_Specが処理対象の一文のリストである
                For Each oPSItem As clsPatStory_DocCommon_CW.PSItemData In oHakken_Spec
                    sbText.Append("" & System.Text.RegularExpressions.Regex.Replace("" & oPSItem.Text(), SUPB_PTN, "", RegexOptions.IgnoreCase) & vbLf)
                Next

                ' From here on strDocText holds only the joined passages, and both word extraction
                ' and occurrence counting search this text.
                strDocText = sbText.ToString
            End Using

            ' First pass over the grid: every row is remembered in m_lstALLName_Filter, which the
            ' off branch and FilterGridData use to restore rows, and rows are split into unsigned
            ' names and signed pairs.
            For Each dgvRow As DataGridViewRow In dgvWord.Rows
                If dgvRow.IsNewRow = False Then
                    Dim strSign As String = "" & dgvWord.Item(COL_SIGN.Index, dgvRow.Index).Value
                    Dim strName As String = "" & dgvWord.Item(COL_NAME.Index, dgvRow.Index).Value
                    Dim blnChange As Boolean = CBool(dgvWord.Item(COL_EDITED.Index, dgvRow.Index).Value)

                    ' An existing entry with the same sign and name only has its edited flag
                    ' refreshed, so repeated calls add no duplicates.
                    Dim intIdx_Filter As Integer = m_lstALLName_Filter.FindIndex(Function(anno) anno.m_strSign = strSign AndAlso anno.m_strName = strName)
                    If intIdx_Filter = -1 Then
                        m_lstALLName_Filter.Add(New SignPair(strSign, strName, blnChange))
                    Else
                        m_lstALLName_Filter(intIdx_Filter).m_blnChk = blnChange
                    End If

                    If strSign = "" Then
                        If lst_NoSignName.Contains(strName) = False Then
                            lst_NoSignName.Add(strName)
                        End If
                    Else
                        Dim intIdx_Ex As Integer = lstExList.FindIndex(Function(oPair) oPair.Key = strSign AndAlso oPair.Value = strName)
                        If intIdx_Ex = -1 Then
                            lstExList.Add(New KeyValuePair(Of String, String)(strSign, strName))
                        End If
                    End If
                End If
            Next

            lst_NoDup = clsPatStory_DocCommon_CW.GetWordsFromDocText(strDocText, infWordList, clsPatStory_DocCommon_CW.WORD_TYPE.WithAboveWordOnly, False, m_oWin, m_rbn, Nothing, lst2)

            Dim lst_Name As New List(Of String)
            ' Only extracted words of type WithAbove are kept, most frequent first.
            lst_Name = (From oK In lst_NoDup Where oK.Type = clsPatStory_DocCommon_CW.WORD_TYPE.WithAbove Order By oK.Count Descending Select oK.Word).ToList

            Dim dicCutoffWord As Dictionary(Of String, String) = clsPatStoryCW_BL.GetCutOffWordDic(lst_Name, False)

            ' lst_Name becomes the distinct keys of the cut-off dictionary, longest first; it
            ' later decides which one-occurrence names are treated as part words.
            lst_Name = (From oK In dicCutoffWord Order By oK.Key.Length Descending Select oK.Key).Distinct.ToList

            Dim strText_Remove As String = strDocText

            Dim lst_DupName As New List(Of String)
            Dim lst_PartWord As New List(Of String)
            Dim lst_LongName As New List(Of String)
            Dim lst_Part As New List(Of String)
            Dim dicLong As New Dictionary(Of String, String)
            Dim dicPart As New Dictionary(Of String, String)

            ' Longer signs come first, so name+"10a" is counted and blanked before name+"10",
            ' which would otherwise also match inside it.
            lstExList = (From oPair As KeyValuePair(Of String, String) In lstExList Order By oPair.Key.Length Descending Select oPair).ToList

            For Each oPair As KeyValuePair(Of String, String) In lstExList
                ' The searched text is the name directly followed by its sign, escaped so both
                ' match literally.
                Dim str As String = oPair.Value & oPair.Key
                Dim strPttn As String = Regex.Escape(str)
                strPttn = clsPatStoryCW_BL.Escape_minus(strPttn)

                Dim mc As MatchCollection = System.Text.RegularExpressions.Regex.Matches("" & strText_Remove, strPttn)

                ' A name+sign found zero or one time makes the name a long-name candidate; two or
                ' more make it a shared (dup) name. For example, "gear12" found three times puts
                ' "gear" in lst_DupName.
                If mc.Count < 2 Then
                    lst_LongName.Add(oPair.Value)
                Else
                    lst_DupName.Add(oPair.Value)
                End If

                ' Each match is overwritten with full-width spaces of the same length. Keeping the
                ' length unchanged keeps the indexes of the remaining matches valid, and the
                ' blanks stop later, shorter patterns from counting the same occurrence again.
                For Each m_Long As Match In mc
                    Dim intIdx As Integer = m_Long.Index
                    Dim intLen As Integer = m_Long.Length

                    '明細書、要約書中のマッチした文字列の位置を、全角スペースに置換する
                    Dim strRep As String = clsUtil_CW.RepeatString("　", intLen)
                    ' Left takes the first intIdx characters, since the regex index is 0-based,
                    ' while Mid is 1-based, so Mid from intIdx+intLen+1 resumes right after the
                    ' match.
                    strText_Remove = Microsoft.VisualBasic.Left(strText_Remove, intIdx) & strRep & Mid(strText_Remove, intIdx + intLen + 1)
                Next
            Next
            '重複するものを、削除
            lst_DupName = (From oK As String In lst_DupName Order By oK.Length Descending Distinct).ToList

            ' Maps each long name to the longest dup name it ends with. For example, "first gear"
            ' found once and "gear" found twice give dicLong("first gear") = "gear". Only the
            ' first hit is stored, and lst_DupName is sorted longest first.
            For Each strLong As String In lst_LongName
                If dicLong.ContainsKey(strLong) = False Then
                    For Each strDup As String In lst_DupName
                        Dim strPttn_Dup As String = Regex.Escape(strDup)
                        strPttn_Dup = clsPatStoryCW_BL.Escape_minus(strPttn_Dup)
                        If Regex.IsMatch("" & strLong, strPttn_Dup & "$") AndAlso strLong <> strDup AndAlso dicLong.ContainsKey(strLong) = False Then
                            dicLong.Add(strLong, strDup)
                        End If
                    Next
                End If
            Next

            ' Unsigned names are taken longest first, so a longer name blanks its occurrences
            ' before a shorter name inside it is counted.
            lst_NoSignName = (From oK As String In lst_NoSignName Order By oK.Length Descending Distinct).ToList

            For Each strNoSign As String In lst_NoSignName
                Dim strPttn_Name As String = Regex.Escape(strNoSign)
                strPttn_Name = clsPatStoryCW_BL.Escape_minus(strPttn_Name)

                ' Counting runs on text where signed occurrences and longer unsigned names have
                ' already been blanked.
                Dim mc_Name As MatchCollection = Regex.Matches("" & strText_Remove, strPttn_Name)

                ' Below two free occurrences, membership in lst_DupName and in lst_LongName each
                ' add one. For example, zero matches plus membership in lst_LongName gives 1, so
                ' the name goes to lst_Part, while a total of 2 or more sends it to lst_PartWord.
                If mc_Name.Count < 2 Then
                    Dim strCount As String = CStr(mc_Name.Count)
                    If lst_DupName.Contains(strNoSign) Then strCount = CStr(CDbl(strCount) + 1)
                    If lst_LongName.Contains(strNoSign) Then strCount = CStr(CDbl(strCount) + 1)
                    If CDbl(strCount) < 2 Then
                        lst_Part.Add(strNoSign)
                    Else
                        lst_PartWord.Add(strNoSign)
                    End If
                Else
                    lst_PartWord.Add(strNoSign)
                End If

                For Each m_Name As Match In mc_Name
                    Dim intIdx_Name As Integer = m_Name.Index
                    Dim intLen_Name As Integer = m_Name.Length

                    Dim strRep_Name As String = clsUtil_CW.RepeatString("　", intLen_Name)
                    strText_Remove = Microsoft.VisualBasic.Left(strText_Remove, intIdx_Name) & strRep_Name & Mid(strText_Remove, intIdx_Name + intLen_Name + 1)
                Next
            Next

            ' A dup name never stays a candidate for shortening; it moves to the part words
            ' instead.
            For Each strDupName As String In lst_DupName
                If lst_Part.Contains(strDupName) Then
                    lst_PartWord.Add(strDupName)
                    lst_Part.Remove(strDupName)
                End If
            Next

            ' Any candidate that is also in the cut-off word list moves to the part words in the
            ' same way, so it is never shortened.
            For Each strWord As String In lst_Name
                If lst_Part.Contains(strWord) Then
                    lst_PartWord.Add(strWord)
                    lst_Part.Remove(strWord)
                End If
            Next

            '重複していなくて、部分であるものを、見つける
            lst_PartWord = (From oK As String In lst_PartWord Order By oK.Length Descending Distinct).ToList
            ' Maps each remaining candidate to the longest part word it starts with (IndexOf = 0),
            ' e.g. "gear member" to "gear". dicLong matches on the end of a name, while dicPart
            ' matches on the start.
            For Each strLongName As String In lst_Part
                For Each PartName As String In lst_PartWord
                    Dim IdxPart As Integer = strLongName.IndexOf(PartName)
                    If IdxPart = 0 AndAlso strLongName <> PartName AndAlso dicPart.ContainsKey(strLongName) = False Then
                        dicPart.Add(strLongName, PartName)
                    End If
                Next
            Next
            ' With no mapping at all, the grid is left unchanged and only its pairs are
            ' registered, in the Else branch.
            If (dicPart.Count > 0 OrElse dicLong.Count > 0) Then

                Dim lstName As New List(Of String)
                Dim lstSignName As New List(Of String)
                Dim lstHilight As New List(Of Integer)

                ' The grid is walked bottom-up, so the lowest row with a given name survives and
                ' the indexes gathered in lstHilight are in descending order.
                For i As Integer = dgvWord.Rows.Count - 1 To 0 Step -1
                    Dim dgvRow As DataGridViewRow = dgvWord.Rows(i)
                    If dgvRow.IsNewRow = False Then
                        Dim strSign As String = "" & dgvWord.Item(COL_SIGN.Index, dgvRow.Index).Value
                        Dim strName As String = "" & dgvWord.Item(COL_NAME.Index, dgvRow.Index).Value
                        Dim blnReturn As Boolean = False

                        ' Unsigned rows are matched against dicPart and deduplicated by name
                        ' alone; signed rows use dicLong and are deduplicated by name+sign.
                        If strSign = "" Then
                            If dicPart.ContainsKey(strName) = True Then
                                Dim strChange As String = dicPart(strName)
                                ' If the shortened name already belongs to a row further down,
                                ' this row is dropped. If its highlight column is checked, its
                                ' highlight entry, keyed by name+sign, is removed first, and
                                ' blnReturn keeps the row out of the pair list.
                                If lstName.Contains(strChange) Then
                                    If CBool(dgvWord.Item(COL_HILIGHT.Index, i).Value) = True Then
                                        clsPatStory2BL_CW.subDelHighlight(m_dicOldHighlight, strName & strSign)
                                    End If
                                    lstHilight.Add(i)
                                    blnReturn = True
                                Else
                                    ' Otherwise the row is renamed in both the name and base-name
                                    ' columns, and the checks that follow use the new name.
                                    dgvWord.Item(COL_NAME.Index, dgvRow.Index).Value = strChange
                                    dgvWord.Item(COL_BASE_NAME.Index, dgvRow.Index).Value = strChange
                                    lstName.Add(strChange)
                                    strName = strChange
                                End If
                            Else
                                ' Unmapped duplicates are dropped as well, but blnReturn stays
                                ' False; their pair is already registered, so FindIndex prevents a
                                ' second entry.
                                If lstName.Contains(strName) = True Then
                                    If CBool(dgvWord.Item(COL_HILIGHT.Index, i).Value) = True Then
                                        clsPatStory2BL_CW.subDelHighlight(m_dicOldHighlight, strName & strSign)
                                    End If
                                    lstHilight.Add(i)
                                Else
                                    lstName.Add(strName)
                                End If
                            End If

                        Else
                            If dicLong.ContainsKey(strName) = True Then
                                Dim strChange As String = dicLong(strName)
                                ' The same rule is keyed by name+sign, so one shortened name under
                                ' different signs keeps separate rows.
                                If lstSignName.Contains(strChange & strSign) Then
                                    If CBool(dgvWord.Item(COL_HILIGHT.Index, i).Value) = True Then
                                        clsPatStory2BL_CW.subDelHighlight(m_dicOldHighlight, strName & strSign)
                                    End If
                                    lstHilight.Add(i)
                                    blnReturn = True
                                Else
                                    dgvWord.Item(COL_NAME.Index, dgvRow.Index).Value = strChange
                                    dgvWord.Item(COL_BASE_NAME.Index, dgvRow.Index).Value = strChange
                                    lstSignName.Add(strChange & strSign)
                                    strName = strChange
                                End If
                            Else
                                If lstSignName.Contains(strName & strSign) = True Then
                                    If CBool(dgvWord.Item(COL_HILIGHT.Index, i).Value) = True Then
                                        clsPatStory2BL_CW.subDelHighlight(m_dicOldHighlight, strName & strSign)
                                    End If
                                    lstHilight.Add(i)
                                Else
                                    lstSignName.Add(strName & strSign)
                                End If
                            End If

                        End If

                        If blnReturn = False Then
                            Dim intIdx_dgv As Integer = m_lstSignNamePair.FindIndex(Function(anno) anno.Key = strSign AndAlso anno.Value = strName)
                            If intIdx_dgv = -1 Then
                                m_lstSignNamePair.Add(New KeyValuePair(Of String, String)(strSign, strName))

                            End If
                        End If
                    End If
                Next

                ' The indexes are descending, so each removal leaves the indexes still pending
                ' unchanged.
                For j As Integer = 0 To lstHilight.Count - 1
                    dgvWord.Rows.RemoveAt(lstHilight(j))
                Next
            Else
                For Each dgvRow As DataGridViewRow In dgvWord.Rows
                    If dgvRow.IsNewRow = False Then
                        Dim strSign As String = "" & dgvWord.Item(COL_SIGN.Index, dgvRow.Index).Value
                        Dim strName As String = "" & dgvWord.Item(COL_NAME.Index, dgvRow.Index).Value
                        Dim intIdx_dgv As Integer = m_lstSignNamePair.FindIndex(Function(anno) anno.Key = strSign AndAlso anno.Value = strName)
                        If intIdx_dgv = -1 Then
                            m_lstSignNamePair.Add(New KeyValuePair(Of String, String)(strSign, strName))
                        End If
                    End If
                Next
            End If

        Else

            ' Off branch: the grid is rebuilt entirely from remembered rows, with the third column
            ' False, the group column SIGN_NAME_IN_GROUP.Non and the sign and name repeated into
            ' the last two columns.
            dgvWord.Rows.Clear()

            For Each oFilADD As SignPair In m_lstALLName_Filter
                dgvWord.Rows.Add(oFilADD.m_strSign, oFilADD.m_strName, False, oFilADD.m_blnChk, SIGN_NAME_IN_GROUP.Non, oFilADD.m_strSign, oFilADD.m_strName)
                m_lstSignNamePair.Add(New KeyValuePair(Of String, String)(oFilADD.m_strSign, oFilADD.m_strName))
            Next

            ' All stored highlights are deleted and the dictionary is emptied.
            clsPatStory2BL_CW.subDelHighlight(m_dicOldHighlight)
            m_dicOldHighlight.Clear()
            ' The remembered rows are discarded only when CharExclude_OnOff returns False and the
            ' sign filter is unchecked; otherwise they stay for the next restore.
            Dim blnEnableChange As Boolean = CharExclude_OnOff()
            If blnEnableChange = False AndAlso chkFilter_Sign.Checked = False Then
                m_lstALLName_Filter.Clear()
            End If
        End If

        m_lstSignNameCopy.Clear()
        m_lstSignNameCopy.AddRange(m_lstSignNamePair)

        'ﾘﾎﾞﾝ上の符号と名称のdicにセット
        m_rbn.GetlstSignNameInfo(m_oWin).Clear()
        '↓***2011/08/18　DgvとlstSignNameInfoで差分が出ないように変更　***
        Dim oSign As rbnCW.SignNameInfo2 = Nothing
        ' If the ribbon has no entry for this window, its list simply stays cleared.
        If m_rbn.m_dicDocBySignName.ContainsKey(m_oWin) = True Then
            oSign = m_rbn.m_dicDocBySignName(m_oWin)
            oSign.subSignNameAdd(m_lstSignNamePair)
        End If
        '↑***2011/08/18　DgvとlstSignNameInfoで差分が出ないように変更　***
    End Sub


    ''' <summary>
    ''' Applies the sign-filter checkbox to the grid, then refreshes the pair list, its copy and the
    ''' ribbon entry the same way subPartMatch does.
    ''' </summary>
    Private Sub FilterGridData()
        ' subListComparison runs before m_lstSignNamePair is cleared below.
        subListComparison()

        m_lstSignNamePair.Clear()
        If chkFilter_Sign.Checked = True Then
            Dim lstRemove As List(Of Integer) = New List(Of Integer)
            For Each dgvRow As DataGridViewRow In dgvWord.Rows
                If dgvRow.IsNewRow = False Then
                    Dim blnChange As Boolean = CBool(dgvWord.Item(COL_EDITED.Index, dgvRow.Index).Value)
                    Dim strSign As String = "" & dgvWord.Item(COL_SIGN.Index, dgvRow.Index).Value
                    Dim strName As String = "" & dgvWord.Item(COL_NAME.Index, dgvRow.Index).Value
                    ' Trimmed values are used for the blank check, the pair and the filter record,
                    ' but the cells themselves keep their text.
                    strSign = strSign.Trim
                    strName = strName.Trim
                    ' Rows with a blank name are skipped entirely: they are neither removed nor
                    ' remembered.
                    If strName = "" OrElse (strSign & strName).Length = 0 Then Continue For

                    ' With the filter checked, unsigned rows are removed from the grid but still
                    ' recorded in m_lstALLName_Filter, so they can be restored later.
                    If strSign = "" Then
                        lstRemove.Add(dgvRow.Index)
                    Else
                        m_lstSignNamePair.Add(New KeyValuePair(Of String, String)(strSign, strName))
                    End If

                    Dim intIdx_Filter As Integer = m_lstALLName_Filter.FindIndex(Function(anno) anno.m_strSign = strSign AndAlso anno.m_strName = strName)
                    If intIdx_Filter = -1 Then
                        m_lstALLName_Filter.Add(New SignPair(strSign, strName, blnChange))
                    Else
                        m_lstALLName_Filter(intIdx_Filter).m_blnChk = blnChange
                    End If
                End If
            Next
            ' The indexes were collected top-down, so removal runs from the end to keep the
            ' earlier indexes valid.
            For j As Integer = lstRemove.Count - 1 To 0 Step -1
                dgvWord.Rows.RemoveAt(lstRemove(j))
            Next
        Else
            ' With the filter unchecked, current rows are registered and then remembered rows
            ' whose name is absent are re-added. The check is by name only, so a remembered entry
            ' is skipped when its name is present under any sign.
            Dim lstName As New List(Of String)
            For Each dgvRow As DataGridViewRow In dgvWord.Rows
                If dgvRow.IsNewRow = False Then
                    Dim strSign As String = "" & dgvWord.Item(COL_SIGN.Index, dgvRow.Index).Value
                    ' Here only the name is trimmed; the sign is used as stored.
                    Dim strName As String = Trim("" & dgvWord.Item(COL_NAME.Index, dgvRow.Index).Value)
                    If strName.Length > 0 Then
                        lstName.Add(strName)
                        m_lstSignNamePair.Add(New KeyValuePair(Of String, String)(strSign, strName))
                    End If
                End If
            Next
            For Each oFilADD As SignPair In m_lstALLName_Filter
                If lstName.Contains(oFilADD.m_strName) = False Then
                    dgvWord.Rows.Add(oFilADD.m_strSign, oFilADD.m_strName, False, oFilADD.m_blnChk, SIGN_NAME_IN_GROUP.Non, oFilADD.m_strSign, oFilADD.m_strName)
                    m_lstSignNamePair.Add(New KeyValuePair(Of String, String)(oFilADD.m_strSign, oFilADD.m_strName))
                End If
            Next
        End If

        m_lstSignNameCopy.Clear()
        m_lstSignNameCopy.AddRange(m_lstSignNamePair)

        'ﾘﾎﾞﾝ上の符号と名称のdicにセット
        m_rbn.GetlstSignNameInfo(m_oWin).Clear()
        '↓***2011/08/18　DgvとlstSignNameInfoで差分が出ないように変更　***
        Dim oSign As rbnCW.SignNameInfo2 = Nothing
        If m_rbn.m_dicDocBySignName.ContainsKey(m_oWin) = True Then
            oSign = m_rbn.m_dicDocBySignName(m_oWin)
            oSign.subSignNameAdd(m_lstSignNamePair)
        End If
        '↑***2011/08/18　DgvとlstSignNameInfoで差分が出ないように変更　***
    End Sub

End Class

' Builds and maintains the sign/name comparison list shown in the dgvWord grid for the active Word
' window. SetKeyWord first gathers the names already confirmed in the grid and in
' m_lstALLName_Filter. It then takes the source text: either the claims plus the specification and
' summary items that pass SignNotEmpty, or only the current selection. From that text it collects
' the document's sign-name pairs, then the names without signs that remain once those pairs are
' cut out. The result either replaces m_lstSignNamePair and the grid or is appended to them, and
' is mirrored into m_lstALLName_Filter, m_lstSignNameCopy and the per-window SignNameInfo2 that
' m_rbn holds. subAllClear and subHighlight_AllClear reset that shared state, and the two _OnOff
' functions tell SetKeyWord whether to reapply the character-exclude and abbreviation views after
' a rebuild.
Imports Microsoft.Office.Interop
Imports System
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.DataGridView
Imports PatStoryCW.clsPatStoryCW_BL
Imports PatStoryCW.clsPatStory_DocCommon_CW
Imports PatStoryCW.clsPatStory2BL_CW
Imports PatStoryCW.clsPatStory_Common_CW_BL
Imports PatStoryCW.clsPatStory_Msg_CW
Imports PatStoryCW.clsUtil_CW
Imports PatStoryCW.clsComFunc_CW
Imports PatStoryCW.clsDocText_CW


Partial Public Class ctrRefWords_CW
    Inherits System.Windows.Forms.UserControl

#Region "[CONST]"
#End Region


    '1レコード = キー:符号, データ:符号名  　※数字の少ない順


    ''' <summary>
    ''' 変換前後の対比表を作成
    ''' </summary>
    ''' <param name="blnAdd"></param>
    ''' <remarks></remarks>
    Private Sub SetKeyWord(ByVal blnAdd As Boolean, ByVal blnStart As Boolean)
        ' blnAdd True merges newly found entries into the existing list and grid, while False
        ' rebuilds both from scratch. blnStart only affects the sort chosen at the end. The wait
        ' form is shown before any work and closed in Finally, so it disappears even when an error
        ' is reported.
        Dim deciCircleSuji As New TextWordList
        Dim frmWait As frmWait_CW = Nothing
        frmWait = New frmWait_CW(Me)
        frmWait.ShowMsg("处理中．．．", False)
        frmWait.Update()
        Dim oDocRange As DocRange
        Dim lstKeyWord As List(Of String)
        Dim strSign_Name As String
        Dim lstSignName_Grid As List(Of KeyValuePair(Of String, String))
        Dim lstName_Grid As List(Of String)
        Dim lstSign_DGV As List(Of String)

        Dim oRow As DataGridViewRow
        Dim blnEdited As Boolean
        Dim strName As String
        Dim strSign As String

        Try
            subListComparison()
            lstSignName_Grid = New List(Of KeyValuePair(Of String, String))
            lstSign_DGV = New List(Of String)
            lstName_Grid = New List(Of String)
            ' Rows the user edited, and rows in group 3, count as confirmed. Their name goes to
            ' lstSign_DGV, which later becomes extra key words, and their pair goes to
            ' lstSignName_Grid. Every non-empty name, confirmed or not, goes to lstName_Grid for
            ' the name-merging step.
            For Each oRow In dgvWord.Rows
                If oRow.IsNewRow = True Then Continue For
                blnEdited = CType(dgvWord(COL_EDITED.Index, oRow.Index).Value, Boolean)
                strName = "" & dgvWord(COL_NAME.Index, oRow.Index).Value
                strName = strName.Trim
                Dim intGroupNo As Integer = -1
                If strName.Length = 0 Then Continue For
                lstName_Grid.Add(strName)
                ' TryParse writes 0 when the group cell is blank or not a number, so such rows
                ' depend on the edited flag alone.
                Integer.TryParse("" & dgvWord(COL_GROUP.Index, oRow.Index).Value, intGroupNo)
                ' 編集済みの符号名グループも対象とする
                If blnEdited = True OrElse intGroupNo = 3 Then
                    strSign = "" & dgvWord(COL_SIGN.Index, oRow.Index).Value
                    strSign = strSign.Trim
                    strName = strName.Trim

                    lstSign_DGV.Add(strName)
                    lstSignName_Grid.Add(New KeyValuePair(Of String, String)(strSign, strName))
                End If
            Next

            ' (2) 一覧表Filterパターンの結合
            Dim lstALLName_Filter As New List(Of KeyValuePair(Of String, String))
            ' Entries kept from the previous run are handled like grid rows. Checked ones count as
            ' confirmed. Unchecked ones, and those without a name, are carried into the new list
            ' only when adding, so a full refresh drops them.
            For Each xPair In m_lstALLName_Filter
                If xPair.m_strName.Length = 0 Then      '尚
                    If blnAdd Then
                        ' どちらかにはセット
                        lstALLName_Filter.Add(New KeyValuePair(Of String, String)(xPair.m_strSign,
                                                                           xPair.m_strName))     '尚 個別追加
                    End If
                Else
                    lstName_Grid.Add(xPair.m_strName)
                    If xPair.m_blnChk Then
                        lstSign_DGV.Add(xPair.m_strName)
                        lstSignName_Grid.Add(New KeyValuePair(Of String, String)(xPair.m_strSign,
                                                                                 xPair.m_strName))
                    Else
                        If blnAdd Then      '尚 個別追加
                            lstALLName_Filter.Add(New KeyValuePair(Of String, String)(xPair.m_strSign,
                                                                               xPair.m_strName))
                        End If
                    End If
                End If
            Next
            If blnAdd = True Then
                ' 何もしない
            Else
                ' On a full refresh the old filter list is emptied here and refilled further down
                ' from the rows that the rebuild adds.
                m_lstALLName_Filter.Clear()
            End If

            oDocRange = New clsPatStoryCW_BL.DocRange(m_oWin, False)

            Dim strAllText As String = ""
            ' cmdAscending is enabled only when working on a selection. Without one, each claim
            ' text and each kept specification or summary item has its SUPB_PTN matches removed,
            ' ignoring case, and ends with a line feed.
            If m_rngSelect Is Nothing Then
                cmdAscending.Enabled = False
                strAllText = clsPatStoryCW_BL.GetDocTextData(m_oWin)

                Using oDocTextData As New clsDocText_CW(False)
                    Call oDocTextData.GetDocDataFromText(strAllText)
                    Dim oSpeciData As New clsPatStory_DocCommon_CW.SpecificationData(oDocTextData.SpecificationText(True), True, False, Nothing)
                    Dim oClaimData As New clsPatStory_DocCommon_CW.ClaimData(oDocTextData.ClaimText(True), False, Nothing)
                    Dim oSummaryData As New clsPatStory_DocCommon_CW.SummaryData(oDocTextData.SummaryText(True), False, Nothing)

                    Dim sbText As New StringBuilder
                    For Each oItem In oClaimData.ClaimList
                        sbText.Append(Regex.Replace("" & oItem.Text, SUPB_PTN, "", RegexOptions.IgnoreCase) & vbLf)
                    Next
                    Dim lstTemp As List(Of clsPatStory_DocCommon_CW.PSItemData) = oSpeciData.SpecificationItemList.FindAll(AddressOf SignNotEmpty)
                    lstTemp.AddRange(oSummaryData.SummaryList.FindAll(AddressOf SignNotEmpty))
                    For Each oItem In lstTemp
                        sbText.Append(Regex.Replace("" & oItem.Text, SUPB_PTN, "", RegexOptions.IgnoreCase) & vbLf)
                    Next

                    strAllText = sbText.ToString
                End Using
            Else
                cmdAscending.Enabled = True
                strAllText = m_rngSelect.Text
            End If

            ' (1) 請求の範囲から取得した符号をかき集める
            Dim oClaimWords As New clsPatStory_Common_CW_BL.ClaimWordsInfo(True)
            ' Key words start as the name column of the claim-word table. They then gain the
            ' sign-type words found in the claim text and the confirmed grid names, and are sorted
            ' longest first before being passed to GetTextWordList.
            lstKeyWord = (From drClaim As DataRow In oClaimWords.Item(True).Rows Select CType(drClaim.Item(clsPatStory_Common_CW_BL.ClaimWords._strName), String)).ToList

            If oDocRange IsNot Nothing Then
                If oDocRange.ClaimDocData IsNot Nothing Then
                    Dim lstClaimWordItems As List(Of clsPatStory_DocCommon_CW.SampledWord) = GetWordsFromDocText(oDocRange.ClaimDocData.Text, oClaimWords, clsPatStory_DocCommon_CW.WORD_TYPE.WithAboveWordOnly, False, m_oWin, m_rbn, Nothing, Nothing)
                    Dim lstClaimWords2 As List(Of String) = (From currWord As clsPatStory_DocCommon_CW.SampledWord In lstClaimWordItems
                                                             Where currWord.Type = WORD_TYPE.Sign
                                                             Select currWord.Word).ToList

                    If lstClaimWords2.Count > 0 Then lstKeyWord.AddRange(lstClaimWords2)
                End If
            End If

            lstKeyWord.AddRange(lstSign_DGV)
            lstKeyWord = (From abc As String In lstKeyWord Order By abc.Length Descending).ToList
            Dim lstDocSign As New List(Of SignNameInfo)
            strSign_Name = GetFormSign(m_oWin, m_rbn, oDocRange, oClaimWords, lstDocSign)

            Dim blnSignFind As Boolean
            For Each oFormSign As SignNameInfo In lstDocSign
                blnSignFind = False

                Dim strNameNow As String = ""
                Dim strSignNow As String = ""
                ' Each original spelling is split into name and sign. If it equals Name & Sign,
                ' the split is direct. Otherwise the sign is a trailing run of two or more
                ' alphanumeric signs joined by a listed separator, allowing hyphen parts, prime
                ' marks and brackets. For example "弹簧10、11" gives sign "10、11" and name "弹簧".
                For i As Integer = 0 To oFormSign.OriginalSignNameList.Count - 1
                    Dim strSS As String = oFormSign.OriginalSignNameList(i)
                    strNameNow = ""
                    strSignNow = ""
                    If strSS = oFormSign.Name & oFormSign.Sign Then
                        strNameNow = oFormSign.Name
                        strSignNow = oFormSign.Sign
                    Else
                        Dim mNow2 As Match = Regex.Match("" & strSS, "(?<SIGN>[\(（]?[\dA-Za-z]+(\-[\dA-Za-z]+)*['’]?((乃至|[，,、､和的或与至到及～‐－―\-])[\dA-Za-z]+(\-[\dA-Za-z]+)*['’]?)+[\)）]?)$")
                        If mNow2.Success Then
                            strSignNow = mNow2.Value
                            strNameNow = Strings.Left(strSS, strSS.Length - strSignNow.Length)
                        End If
                    End If

                    ' Regex.Escape turns this into a plain substring test, so only spellings
                    ' present in the source text are added. When neither split applied, the
                    ' entry's own name and sign are used instead.
                    If Regex.IsMatch("" & strAllText, Regex.Escape(strSS)) Then
                        If strNameNow = "" AndAlso strSignNow = "" Then
                            strNameNow = oFormSign.Name
                            strSignNow = oFormSign.Sign
                        End If
                        Dim kvSign As New KeyValuePair(Of String, String)(strSignNow, strNameNow)
                        lstALLName_Filter.Add(kvSign)
                        blnSignFind = True
                    End If
                Next

                ' When any spelling was found, the canonical (Sign, Name) pair is also made sure
                ' to be present. Find returns a default pair whose Value is Nothing on a miss, and
                ' that is what the test detects.
                If blnSignFind = True Then
                    Dim kvFind = lstALLName_Filter.Find(Function(kvNow) kvNow.Key = oFormSign.Sign AndAlso kvNow.Value = oFormSign.Name)
                    If kvFind.Value Is Nothing Then
                        Dim kvNameNow As New KeyValuePair(Of String, String)(oFormSign.Sign, oFormSign.Name)
                        lstALLName_Filter.Add(kvNameNow)
                    End If
                End If
            Next

            Dim strTextSubDel2 = strAllText

            ' 長い名称から固有の個所を除く
            Dim WK_lstName = (From kv As KeyValuePair(Of String, String) In lstALLName_Filter
                              Order By kv.Value.Length Descending).ToList

            For Each kvzz In WK_lstName
                strTextSubDel2 = Regex.Replace("" & strTextSubDel2, Regex.Escape(kvzz.Value & kvzz.Key), vbCrLf)
            Next


            ' Words found in the leftover text become candidates for names without signs. They are
            ' deduplicated and ordered longest first.
            Dim deciCircleSuji2 As TextWordList = clsPatStory_DocCommon_CW.GetTextWordList(strTextSubDel2, False, True, lstKeyWord, False, Nothing, Nothing)
            Dim lstKeyX As New List(Of String)
            lstKeyX.AddRange(deciCircleSuji2.WordList)

            Dim lstKey2 As New List(Of String)
            lstKey2 = (From cval As String In lstKeyX Order By cval.Length Descending Distinct).ToList

            Dim strXX As String = ""
            ' Words ending in one of the listed document-structure terms, and the lone character
            ' 图, are skipped. The rest are joined into one alternation built with
            ' GetWideNarrowPattern. Because longer words come first, where a long and a short word
            ' both match at a position, the longer alternative wins.
            For Each abc As String In lstKey2
                If Regex.IsMatch("" & abc, "(结构示意图|实施方案|实施方式|权利要求|实施例|参见图|参阅图|附图|如图|权利|要求|说明|发明)$") Then
                    Continue For
                ElseIf Regex.IsMatch("" & abc, "^图$") Then
                    '単語が｢图｣だった場合
                    Continue For
                End If
                If strXX <> "" Then
                    strXX = strXX & "|"
                End If
                strXX = strXX & clsUtil_CW.GetWideNarrowPattern(abc, True)
            Next

            Dim lstTextNum As New List(Of String)
            If strXX <> "" Then
                strXX = "(" & strXX & ")"
                Dim mcNow As MatchCollection
                ' Each distinct matched text becomes a name without a sign.
                mcNow = Regex.Matches("" & strTextSubDel2, strXX)
                For Each mNow As Match In mcNow
                    Dim strM As String = mNow.Value
                    If lstTextNum.Contains(strM) = False Then
                        lstTextNum.Add(strM)
                    End If
                Next
                ' Each distinct matched text enters the list with an empty sign.
                lstALLName_Filter.AddRange(From str As String In lstTextNum
                                           Select New KeyValuePair(Of String, String)("", str))
            End If

            Dim o_clsSignName As rbnCW.SignNameInfo2 = Nothing
            If m_rbn.m_dicDocBySignName.ContainsKey(m_oWin) = True Then
                o_clsSignName = m_rbn.m_dicDocBySignName(m_oWin)
            End If

            ' After subSignNameDel runs against the source text, the list is sorted by
            ' GetSignNumSortKey of the sign, then by name, and deduplicated. The same pair can
            ' arrive from several spellings.
            If o_clsSignName IsNot Nothing Then
                o_clsSignName.subSignNameDel(lstALLName_Filter, strAllText, "")
            End If
            lstALLName_Filter = (From kv As KeyValuePair(Of String, String) In lstALLName_Filter
                                 Order By GetSignNumSortKey(kv.Key), kv.Value
                                 Distinct).ToList

            Dim lstNameOnly = (From kv As KeyValuePair(Of String, String) In lstALLName_Filter
                               Where kv.Value.Length > 0
                               Order By kv.Value, kv.Key.Length).ToList

            ' With chkKeepGet on, a found name that contains a grid name is renamed to the longest
            ' such grid name, keeping its sign. For example, name "第一弹簧" with sign "10" becomes
            ' "弹簧" with sign "10" when the grid holds "弹簧". The old name plus sign goes into the
            ' window's delete-text list and subDelReplace_Change. Empty names never match, because
            ' grid names are never empty. The list is deduplicated again afterwards, since
            ' renaming can create repeats.
            If chkKeepGet.Checked = True Then
                lstName_Grid = (From abc As String In lstName_Grid Order By abc.Length Descending Distinct).ToList
                Dim lstDelUpText As List(Of String) = m_rbn.GetlstDelUpText(m_oWin)

                For i As Integer = 0 To lstALLName_Filter.Count - 1
                    Dim kv As KeyValuePair(Of String, String) = lstALLName_Filter(i)
                    Dim strKeyNameNow As String = kv.Value

                    Dim strFindName As String = ""
                    Dim lstSameName As List(Of String) = (From abc As String In lstName_Grid
                                                          Where strKeyNameNow.Contains(abc)
                                                          Distinct).ToList

                    If lstSameName.Count > 0 Then
                        strFindName = lstSameName(0)
                        If strKeyNameNow <> strFindName Then

                            Dim kvFind As New KeyValuePair(Of String, String)(kv.Key, strFindName)
                            lstALLName_Filter(i) = kvFind

                            If o_clsSignName IsNot Nothing Then
                                If strKeyNameNow <> "" Then
                                    lstDelUpText.Add(strKeyNameNow & kv.Key)
                                    subDelReplace_Change(o_clsSignName, strKeyNameNow, strFindName)
                                End If
                            End If
                        End If
                    End If
                Next

                ' 符号名を重複整理
                lstALLName_Filter = (From kv As KeyValuePair(Of String, String) In lstALLName_Filter
                                     Order By GetSignNumSortKey(kv.Key), kv.Value
                                     Distinct).ToList
            End If

            If blnAdd Then
                ' 符号が同じもの
                ' 方針
                '［（a）既に目録にある場合削除］
                '　・既に目録にある場合、変換前後の対比表に出力しなくする
                '［（b）既に目録にない場合追加］
                '　・既に目録にない場合、変換前後の対比表に出力する

                For Each kv As KeyValuePair(Of String, String) In m_lstSignNamePair
                    ' Drops a new entry whose sign and name are already listed; a miss removes
                    ' nothing. After this, lstALLName_Filter holds only the new entries.
                    Dim kvFind As KeyValuePair(Of String, String) = lstALLName_Filter.Find(Function(kvNow) kvNow.Key = kv.Key AndAlso kvNow.Value = kv.Value)
                    lstALLName_Filter.Remove(kvFind)
                Next

                m_lstSignNamePair.AddRange(lstALLName_Filter)
            Else
                ' A full refresh makes m_lstSignNamePair refer to the new list object itself.
                m_lstSignNamePair = lstALLName_Filter
            End If

            ' 任意ｿｰﾄ一覧
            m_lstSignNameCopy.Clear()
            ' The copy used for free sorting is refilled from the full pair list, and the window's
            ' SignNameInfo list is emptied.
            m_lstSignNameCopy.AddRange(m_lstSignNamePair)

            m_rbn.GetlstSignNameInfo(m_oWin).Clear() ' clr

            ' In add mode, pairs confirmed before the run are stored so that a re-found pair keeps
            ' its edited mark in the new row. In a full refresh the dictionary stays empty, so no
            ' new row is marked edited.
            Dim oSignNameDic As New Dictionary(Of KeyValuePair(Of String, String), String)

            If blnAdd Then
                For Each kv As KeyValuePair(Of String, String) In lstSignName_Grid
                    If oSignNameDic.ContainsKey(kv) = False Then
                        oSignNameDic.Add(kv, kv.Value)
                    End If
                Next
            End If

            ' MsWord_Dic設定
            If blnAdd = False Then
                ' A full refresh clears the Word highlights, the stored colours and all rows
                ' before the rows are rebuilt, also when it finds nothing. When adding, the new
                ' rows are appended to the existing ones.
                subDelHighlight(m_dicOldHighlight)
                m_dicOldHighlight.Clear()
                dgvWord.Rows.Clear()
            End If
            If lstALLName_Filter.Count > 0 Then
                For Each kvSignName In lstALLName_Filter
                    Dim blnEdited2 As Boolean = oSignNameDic.ContainsKey(kvSignName)

                    ' Sign and name are written twice, with the last two values repeating them
                    ' after the highlight flag, the edited flag and the Auto group. Each new row
                    ' is mirrored in m_lstALLName_Filter: a missing pair is added, and an existing
                    ' one gets its check flag from the edited state.
                    dgvWord.Rows.Add(kvSignName.Key, kvSignName.Value, False, blnEdited2, SIGN_NAME_IN_GROUP.Auto, kvSignName.Key, kvSignName.Value)
                    Dim intIndex As Integer = m_lstALLName_Filter.FindIndex(Function(spNow) spNow.m_strSign = kvSignName.Key AndAlso spNow.m_strName = kvSignName.Value)
                    If intIndex = -1 Then
                        m_lstALLName_Filter.Add(New SignPair(kvSignName.Key, kvSignName.Value, blnEdited2))
                    Else
                        m_lstALLName_Filter(intIndex).m_blnChk = blnEdited2
                    End If
                Next

                If dgvWord.Rows.Count > 0 Then
                    Dim eType As RefDocWordsDgvSortComparer.SORT_TYPE = RefDocWordsDgvSortComparer.SORT_TYPE.Sign

                    ' Rows are sorted by sign, except on the first run over a selection, which
                    ' uses display order. The first cell is then selected.
                    If blnStart = True AndAlso m_rngSelect IsNot Nothing Then eType = RefDocWordsDgvSortComparer.SORT_TYPE.Display
                    SortGrid(eType)
                    dgvWord.ClearSelection()
                    dgvWord.Rows(0).Cells(0).Selected = True
                End If

                ' The window's SignNameInfo2 gets the whole accumulated list when adding and the
                ' new list on a full refresh. If nothing new was found, the confirmed grid pairs
                ' are passed instead.
                If o_clsSignName IsNot Nothing Then
                    If blnAdd = True Then
                        o_clsSignName.subSignNameAdd(m_lstSignNamePair)
                    Else
                        o_clsSignName.subSignNameAdd(lstALLName_Filter)
                    End If
                End If
            Else
                If o_clsSignName IsNot Nothing Then
                    o_clsSignName.subSignNameAdd(lstSignName_Grid)
                End If
            End If

            ' The sign filter, character exclusion and abbreviation views are reapplied to the new
            ' rows, each only when its control is on.
            If chkFilter_Sign.Checked = True Then
                FilterGridData()
            End If

            Dim blnCE As Boolean = CharExclude_OnOff()
            If blnCE = True Then Call subPartChar(blnCE)
            Dim blnAB As Boolean = Abbreviated_OnOff()
            If blnAB = True Then Call subPartMatch(blnAB)

        Catch ex As Exception
            Call ShowErr(Me, "SetKeyWord", ex)
        Finally
            ' Finally runs whether or not an error was shown, so sign colours are reset and the
            ' wait form is closed in both cases.
            Call SetSignForeColor()

            'ウェイトフォーム閉じる
            frmWait.Close()

            Me.Update()
        End Try
    End Sub

    ''' <summary>
    ''' 全削除
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subAllClear()
        ' Empties every list this control shares with the ribbon for this window, and the grid
        ' rows. Word highlights are removed only when chkKeepHilight is off, so they can outlast
        ' the list. SelectWordDoc(True) runs last.
        m_lstSignNamePair.Clear()
        m_lstSignNameCopy.Clear()
        m_rbn.GetlstSignNameInfo(m_oWin).Clear() ' clr
        m_lstALLName_Filter.Clear()
        m_lstSignPairXml.Clear()
        dgvWord.Rows.Clear()
        m_rbn.GetlstDelUpText(m_oWin).Clear()

        If chkKeepHilight.Checked = False Then subHighlight_AllClear()
        Call SelectWordDoc(True)
    End Sub

    ''' <summary>
    ''' ハイライト全解除
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subHighlight_AllClear()
        ' Word上の選択色変え削除
        subDelHighlight(m_dicOldHighlight)
        ' The dictionary of old colours is cleared only after subDelHighlight has used it.
        ' m_blnGridSetting is True while the loop changes cells and is set back to False at the
        ' end.
        m_dicOldHighlight.Clear()
        m_blnGridSetting = True
        Dim r As DataGridViewRow
        For Each r In dgvWord.Rows
            If r.IsNewRow = True Then Continue For
            Dim cellZ As DataGridViewCell = dgvWord(COL_HILIGHT.Index, r.Index)
            Dim blnZ1 As Boolean = CType(cellZ.Value, Boolean)
            ' A checked highlight cell takes the name cell's back colour. Its selection colour
            ' becomes LightYellow when the row uses that default and White otherwise, and the cell
            ' is then unchecked.
            If blnZ1 = True Then
                Dim backColor As Color = dgvWord(COL_NAME.Index, r.Index).Style.BackColor
                cellZ.Style.BackColor = backColor
                If r.DefaultCellStyle.BackColor = Color.LightYellow Then
                    cellZ.Style.SelectionBackColor = r.DefaultCellStyle.BackColor
                Else
                    cellZ.Style.SelectionBackColor = Color.White
                End If
                cellZ.Value = Not blnZ1
            End If
        Next
        m_blnGridSetting = False
    End Sub

    ''' <summary>
    ''' Returns True only when the grid has at least two rows, row 1 is a data row, and
    ''' cmdAbbreviated shows m_BtOnkColor. A single data row plus the new row gives False.
    ''' </summary>
    Private Function Abbreviated_OnOff() As Boolean
        Dim blnValue As Boolean = False
        If dgvWord.Rows.Count > 1 Then
            Dim hea As DataGridViewRow = dgvWord.Rows(1)
            If hea.IsNewRow = False Then
                If cmdAbbreviated.BackColor = m_BtOnkColor Then
                    blnValue = True
                Else
                    blnValue = False
                End If
            End If
        End If
        Return blnValue
    End Function

    ''' <summary>
    ''' Same test for cmdCharExclude, except only row 0 must be a data row, so one data row is
    ''' enough.
    ''' </summary>
    Private Function CharExclude_OnOff() As Boolean
        Dim blnValue As Boolean = False
        If dgvWord.Rows.Count > 0 Then
            Dim hea As DataGridViewRow = dgvWord.Rows(0)
            If hea.IsNewRow = False Then
                If cmdCharExclude.BackColor = m_BtOnkColor Then
                    blnValue = True
                Else
                    blnValue = False
                End If
            End If
        End If
        Return blnValue
    End Function

End Class

' Replaces words in the active Word window using the word grid, and keeps the grid's base columns
' in step with the document. subInsert builds rename pairs from each row (base name+sign to
' current name+sign) and from the words m_rbn tracks for the window. It lets the user confirm the
' pairs in a dialog. It then replaces every found range inside one custom undo record, highlights
' the new text, moves any saved highlight colour onto it and marks the affected rows as applied.
' subGridConfirm commits the current name and sign into the base columns, removes duplicate rows
' and clears the tracked list. subInsertWordUpdate fills empty base names, and
' subDelReplace_Change rewrites a SignNameInfo2 replacement list when a name changes.
Option Strict Off
Imports Microsoft.Office.Interop.Word
Imports Microsoft.Office.Core
Imports VB = Microsoft.VisualBasic

Partial Public Class ctrRefWords_CW
    Inherits System.Windows.Forms.UserControl

    Private Sub subInsert()

        Dim lstPat As New List(Of KeyValuePair(Of String, String))
        Dim lstRowIndex As New List(Of KeyValuePair(Of String, Integer))
        Dim lstBaseWord As New List(Of String)
        Dim blnSomeSelection As Boolean = False
        Dim oRngFind As Range = Nothing
        Dim strPattern As String = ""
        Dim oRngSel As Selection = m_oWin.Selection

        ' An empty selection, or one whose trimmed text is shorter than two characters, makes the
        ' whole document the search area. Otherwise only the selection is searched, and
        ' blnSomeSelection makes it be re-selected at the end.
        If oRngSel.Start = oRngSel.End OrElse _
            clsUtil_CW.TrimMultiLine(oRngSel.Text).Length < 2 Then
            Dim docTemp As Document = m_oWin.Document
            m_rngSelect = docTemp.Range.Duplicate
        Else
            m_rngSelect = oRngSel.Range.Duplicate
            blnSomeSelection = True
        End If

        For Each row As DataGridViewRow In dgvWord.Rows
            If row.IsNewRow Then
                Continue For
            End If
            Dim strSIGN As String = "" & dgvWord(COL_SIGN.Index,
                                                  row.Index).Value
            Dim strNAME As String = "" & dgvWord(COL_NAME.Index,
                                                  row.Index).Value
            Dim strBASE_SIGN As String = "" & dgvWord(COL_BASE_SIGN.Index,
                                                  row.Index).Value
            Dim strBASE_NAME As String = "" & dgvWord(COL_BASE_NAME.Index,
                                                  row.Index).Value
            ' The current word trims both parts but the base word does not, so trailing spaces in
            ' the base columns make a row differ. For example, NAME "Bolt " and SIGN "10" give
            ' "Bolt10".
            Dim strWordName As String = strNAME.Trim & strSIGN.Trim
            Dim strBaseName As String = strBASE_NAME & strBASE_SIGN

            ' Every base word is kept, even empty or unchanged ones, because they later serve as
            ' longer words that contain a pattern.
            lstBaseWord.Add(strBaseName)
            If strBaseName = "" OrElse strWordName = strBaseName Then
                Continue For
            End If
            lstPat.Add(New KeyValuePair(Of String, String)(strBaseName, strWordName))
            ' The key joins the base and new words, so rows with exactly this pair can be found
            ' again after the replacement.
            lstRowIndex.Add(New KeyValuePair(Of String, Integer)(strBaseName & strWordName, row.Index))
        Next

        Dim lstOldSign As List(Of KeyValuePair(Of String, String)) = m_rbn(m_oWin)
        Dim lstWord As List(Of String) = m_rbn.GetlstDelUpText(m_oWin)
        ' Tracked words are taken longest first, without duplicates.
        lstWord = (From p In lstWord Order By p.Length Descending Select p).Distinct.ToList
        For Each strWord As String In lstWord
            Dim indx As Integer
            If strWord = "" Then
                indx = -1
            Else
                ' A missing key makes Find return a default pair whose Value is Nothing, so grid
                ' pairs take priority over tracked words.
                Dim kvPat As KeyValuePair(Of String, String) = lstPat.Find(Function(p) p.Key = strWord)
                If kvPat.Value Is Nothing Then
                    Dim strValue As String = ""
                    ' A tracked word takes the value stored for it in lstOldSign. Otherwise its
                    ' replacement is the empty string, which deletes it.
                    Dim kvOld As KeyValuePair(Of String, String) = lstOldSign.Find(Function(p) p.Key = strWord)
                    If kvOld.Value Is Nothing Then
                    Else
                        strValue = kvOld.Value
                    End If
                    lstPat.Add(New KeyValuePair(Of String, String)(strWord, strValue))
                End If
            End If
        Next

        If lstPat.Count = 0 Then
            clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.WAR, "确认", "没有要进行删除或替换的词语。")
            Exit Sub
        End If

        ' Only the pairs the dialog returns on OK are kept; cancelling leaves lstPat empty and the
        ' method exits.
        Using dlgW As New dlgSelectDel_WordsCW(lstPat, True)
            lstPat.Clear()
            If dlgW.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                Dim lstAdd As List(Of KeyValuePair(Of String, String)) = dlgW.m_lstAddWords
                If lstAdd.Count > 0 Then
                    lstPat.AddRange(lstAdd)
                End If
            End If
        End Using

        If lstPat.Count = 0 Then
            Exit Sub
        End If

        Dim appBase As ThisAddIn_CW = Globals.ThisAddIn_CW
        Dim record As UndoRecord = appBase.Application.UndoRecord
        ' All edits go into one custom undo record, so a single Undo reverts them; Finally closes
        ' the record even after an error.
        record.StartCustomRecord("RefWords_Replace_Insert") 'Undo セット開始

        Dim f As frmWait_CW = Nothing
        f = New frmWait_CW(Me)
        f.ShowMsg("处理中．．．", False)
        f.Update()
        Try
            Dim lstWordNext As New List(Of String)
            For Each pat As KeyValuePair(Of String, String) In lstPat
                Dim strPatW As String = pat.Key
                ' Each pattern collects the base words containing it: pattern "Bolt" picks up base
                ' "Bolt10". These longer words go to GetRngBatch separately from the patterns.
                Dim tmp As List(Of String) = (From p In lstBaseWord
                         Where p.IndexOf(strPatW) >= 0).Distinct.ToList

                lstWordNext.AddRange(tmp)
            Next
            lstWordNext = (From p In lstWordNext Order By p.Length Descending Select p).Distinct.ToList

            Dim dicRng As New Dictionary(Of String, List(Of Range))
            Dim lstText As List(Of String) = (From p In lstPat
                Order By p.Key.Length Descending
                Distinct
                Select p.Key).ToList
            ' GetRngBatch fills dicRng with the ranges found for each text, searching a copy of
            ' the stored search area.
            clsPatStory2BL_CW.GetRngBatch(m_oWin, m_rngSelect.Duplicate, lstText, lstWordNext, dicRng)

            For Each strPat As String In dicRng.Keys
                ' The found text is mapped back to the first pair with that key; text without a
                ' pair is skipped.
                Dim indx As Integer = lstPat.FindIndex(Function(r)
                                                           Return r.Key = strPat
                                                       End Function)
                If indx < 0 Then
                    Continue For
                End If

                Dim strChgTo As String = lstPat(indx).Value
                Dim lstRng As List(Of Range) = dicRng(strPat)
                For Each oRng As Range In lstRng
                    If oRng Is Nothing OrElse oRng.Text Is Nothing OrElse
                            oRng.Text.Length = 0 OrElse
                            oRng Is Nothing Then
                        Continue For
                    End If

                    ' The replacement is made on a copy, so oRng keeps its start while oRngNew
                    ' ends up spanning the inserted text.
                    Dim oRngNew As Range = oRng.Duplicate
                    oRngNew.Text = strChgTo

                    clsPatStoryCW_BL.SetPasteRangeCond(oRngNew.Duplicate, WdColorIndex.wdBlue)

                    If Me.m_dicOldHighlight IsNot Nothing Then
                        ' Saved highlights are matched by start position only, and the colour is
                        ' re-keyed to a copy of the new range so it covers the replaced text.
                        Dim oRngOld As Range = (From p As Range In m_dicOldHighlight.Keys
                                        Where p.Start = oRngNew.Start).FirstOrDefault

                        If oRngOld IsNot Nothing Then
                            Dim dfc As WdColorIndex = m_dicOldHighlight(oRngOld)
                            Me.m_dicOldHighlight.Remove(oRngOld)
                            If Not Me.m_dicOldHighlight.ContainsKey(oRngNew) Then
                                Me.m_dicOldHighlight.Add(oRngNew.Duplicate, dfc)
                            End If
                        End If
                    End If

                    ' Stretching oRng to the end of the inserted text lets it stand for the
                    ' replacement when choosing where to scroll.
                    oRng.End = oRngNew.End
                    ' Rows whose pair matches this replacement get their base columns set to the
                    ' trimmed current values, so they are no longer pending. Replacements that
                    ' come from tracked words have no row and update nothing.
                    Dim lstRowIndxDel As List(Of Integer) = (From p In lstRowIndex Where p.Key = strPat & strChgTo _
                                          Select p.Value).ToList

                    For Each indxDel As Integer In lstRowIndxDel
                        Dim strBase_SIGN As String = "" & dgvWord(COL_SIGN.Index,
                                                  indxDel).Value
                        Dim strBase_NAME As String = "" & dgvWord(COL_NAME.Index,
                                                  indxDel).Value

                        dgvWord(COL_BASE_SIGN.Index, indxDel).Value = strBase_SIGN.Trim
                        dgvWord(COL_BASE_NAME.Index, indxDel).Value = strBase_NAME.Trim
                    Next

                    ' The earliest replaced range is kept so the window can scroll to it.
                    If oRngFind Is Nothing Then
                        oRngFind = oRng
                    Else
                        If oRngFind.Start > oRng.Start Then
                            oRngFind = oRng
                        End If
                    End If
                Next
            Next

            If blnSomeSelection Then
                m_rngSelect.Select()
            End If

            If oRngFind IsNot Nothing Then
                m_oWin.ScrollIntoView(oRngFind)
            End If
            ' For each applied pattern, the first equal entry is removed from the list that
            ' GetlstDelUpText returns for this window.
            lstWord = m_rbn.GetlstDelUpText(m_oWin)
            For Each pat As KeyValuePair(Of String, String) In lstPat
                Dim indx As Integer = lstWord.FindIndex(Function(p) p = pat.Key)
                If indx > -1 Then
                    lstWord.RemoveAt(indx)
                End If
            Next
        Finally
            record.EndCustomRecord() 'Undo セット終了
            f.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Makes the grid's current state the new baseline and drops rows that repeat an earlier
    ''' name+sign.
    ''' </summary>
    Private Sub subGridConfirm()

        Dim lstW As New List(Of String)
        Dim lstDel As New List(Of Integer)
        For Each row As DataGridViewRow In dgvWord.Rows
            If row.IsNewRow Then
                Continue For
            End If
            Dim strSIGN As String = "" & dgvWord(COL_SIGN.Index, row.Index).Value
            Dim strNAME As String = "" & dgvWord(COL_NAME.Index, row.Index).Value
            Dim strBASE_SIGN As String = "" & dgvWord(COL_BASE_SIGN.Index, row.Index).Value
            Dim strBASE_NAME As String = "" & dgvWord(COL_BASE_NAME.Index, row.Index).Value

            strSIGN = strSIGN.Trim
            strNAME = strNAME.Trim
            ' The base columns are compared with the trimmed values and written only when they
            ' differ.
            If strNAME = strBASE_NAME Then
            Else
                dgvWord(COL_BASE_NAME.Index, row.Index).Value = strNAME
            End If

            If strSIGN = strBASE_SIGN Then
            Else
                dgvWord(COL_BASE_SIGN.Index, row.Index).Value = strSIGN
            End If

            ' The first row with a given name+sign is kept; later rows with the same name+sign are
            ' marked for removal.
            If Not lstW.Contains(strNAME & strSIGN) Then
                lstW.Add(strNAME & strSIGN)
            Else
                lstDel.Add(row.Index)
            End If
        Next

        ' lstDel is in ascending row order, so removing from the end keeps the remaining indexes
        ' valid; rows 2 and 5 are removed as 5, then 2.
        For i As Integer = lstDel.Count - 1 To 0 Step -1
            Dim index As Integer = lstDel(i)
            dgvWord.Rows.RemoveAt(index)
        Next

        m_rbn.GetlstDelUpText(m_oWin).Clear()
    End Sub

    ''' <summary>
    ''' Rows whose untrimmed name equals strWord exactly and whose base name is empty get the name
    ''' as their base. subInsert then treats them as unchanged; rows that already have a base keep
    ''' it.
    ''' </summary>
    Private Sub subInsertWordUpdate(strWord As String)

        For Each row As DataGridViewRow In dgvWord.Rows
            If row.IsNewRow Then
                Continue For
            End If
            Dim strNAME As String = "" & dgvWord(COL_NAME.Index, row.Index).Value
            If strNAME <> strWord Then
                Continue For
            End If

            Dim strBaseName As String = "" & dgvWord(COL_BASE_NAME.Index, row.Index).Value
            If strBaseName <> "" Then
                Continue For
            End If
            dgvWord(COL_BASE_NAME.Index, row.Index).Value = strNAME
        Next

    End Sub

    ''' <summary>
    ''' Updates the replacement pairs when the name strOrgName is changed to strNewName.
    ''' </summary>
    Private Sub subDelReplace_Change(snInfo As rbnCW.SignNameInfo2, strOrgName As String, strNewName As String)

        Dim lst As List(Of KeyValuePair(Of String, String)) = snInfo.m_lstReplaceWord.FindAll(Function(r)
                                                                         Return r.Key = strOrgName
                                                                     End Function)

        ' With no pair keyed by the original name, org to new is added, unless the original
        ' already appears as the value of some pair; then nothing changes.
        If lst.Count = 0 Then
            If snInfo.m_lstReplaceWord.Exists(Function(r)
                                                  Return r.Value = strOrgName
                                              End Function) Then
            Else
                snInfo.m_lstReplaceWord.Add(New KeyValuePair(Of String, String)(strOrgName, strNewName))
            End If
        Else

            ' All pairs keyed by the original name collapse into one org-to-new pair, added at the
            ' end on the first pass. Every occurrence of the original name is also removed from
            ' m_lstDelUpText. The loop then removes each old pair, so pairs (A,B) and (A,C)
            ' renamed to D leave only (A,D).
            For i As Integer = 0 To lst.Count - 1
                Dim r As KeyValuePair(Of String, String) = lst(i)
                If i = 0 Then
                    snInfo.m_lstReplaceWord.Add(New KeyValuePair(Of String, String)(r.Key, strNewName))
                    Dim lstDelUpText As List(Of String) = snInfo.m_lstDelUpText.FindAll(Function(w)
                                                                                            Return w = strOrgName
                                                                                        End Function)
                    For Each strW As String In lstDelUpText
                        snInfo.m_lstDelUpText.Remove(strW)
                    Next
                End If

                snInfo.m_lstReplaceWord.Remove(r)
            Next
        End If

    End Sub

End Class

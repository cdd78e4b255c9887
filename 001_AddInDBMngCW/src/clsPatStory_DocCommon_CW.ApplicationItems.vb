Option Strict Off
Option Explicit On

Imports System.Text.RegularExpressions
Imports System.Web
Imports AddInDBMng_CW.clsPatStory_DocCommon_CW

Partial Public Class clsPatStory_DocCommon_CW

  Partial Public Class ApplicationData

#Region "ApplicationData Partial"
    ''' <summary>
    ''' Reads the application text into this object's properties and appends rows to the inventor,
    ''' applicant, agent, priority and Paris priority tables. When blnChkDoc is True, it also
    ''' records format warnings in m_dtc. The tables are not cleared here, so their existing rows
    ''' are kept and also checked.
    ''' </summary>
    Private Sub GetApplicationItemData(ByVal strText As String, ByVal blnExistFigure As Boolean, ByVal blnChkDoc As Boolean)

      ' drRow is reused for every table row built in the loop and then for every row read back in
      ' the checks after it.
      Dim drRow As DataRow
      ' psDataCol holds the top-level items parsed from the text; the DOC_LIST, INVENTOR,
      ' APPLICANT, AGENT, PRIORITY, PRIORITY_PARIS and FEE_PAYMENT branches also walk each item's
      ' ChildItemList.
      Dim psDataCol As List(Of PSItemData)
      Dim psData As PSItemData
      ' psDataColParen is reused inside FEE_PAYMENT: first for the payment-method children, then
      ' for the FEE children.
      Dim psDataColParen As List(Of PSItemData)
      Dim strValue As String
      Dim strValue2 As String
      Dim strColumn As String
      Dim strTmp As String
      Dim pat As String
      Dim strChkTmp As String
      Dim strFileName As String
      Dim strFileName2 As String
      Dim strDocTitleTmp As String = ""
      Dim strTitle As String

      Dim blnIsTokkyo As Boolean
      Dim pdi As clsPatStory_Common_CW_BL.PatentDocID
      ' hsTmp maps item IDs to the display names used as labels and message text in the warnings.
      Dim hsTmp As Hashtable = Nothing
      Dim strWK As String
      Dim m As Match
      Dim blnContinue As Boolean
      Dim strPriorityInternational As String
      Dim blnPriorityInternational As Boolean
      ' dbNameTokkyo receives the result of each DataTable.Select below, whichever lookup table it
      ' comes from: special notes, document names or fee payments.
      Dim dbNameTokkyo() As DataRow
      Dim blnIsRiji As Boolean


      '文字列の前後空白をトリム
      strText = clsUtil_CW.RemoveTextTag(strText, True)
      ' Tags are removed before HtmlDecode runs, so text such as &lt; that decodes to < is not
      ' passed through RemoveTextTag afterwards.
      strText = HttpUtility.HtmlDecode(clsUtil_CW.TrimMultiLine(strText))

      ' The type is found first because DataCheck and the item-name hash both depend on
      ' blnIsTokkyo.
      m_typTokuJitsu = CheckTokuJitsuKeyWord("APPLICATION", strText)
      blnIsTokkyo = IsTokkyoType(m_typTokuJitsu)

      ' GetDocTitle is given m_strDocTitle along with the text, and its result is the title passed
      ' on to GetItemData.
      strDocTitleTmp = GetDocTitle("APPLICATION", strText, m_strDocTitle)

      ' The simple name is the fallback only when the text has no title, and only then is
      ' m_strDocTitleTMP set.
      If strDocTitleTmp = "" Then
        strDocTitleTmp = clsPatStory_Common_CW_BL.GetSimpleDocName("APPLICATION")
        m_strDocTitleTMP = strDocTitleTmp
      End If

      ' m_dtc and hsTmp are created only when checking. Every later read of hsTmp sits inside a
      ' blnChkDoc branch, so hsTmp stays Nothing otherwise.
      If blnChkDoc = True Then
        m_dtc = New DataCheck(blnIsTokkyo)
        hsTmp = ItemNameHash(blnIsTokkyo)
      End If

      'アイテム取得 
      psDataCol = GetItemData("APPLICATION", _
                              "DOC_APPLICATION", _
                              strDocTitleTmp, _
                              strText, _
                              m_dtc, _
                              Nothing)


      '「【引用形成】」があり、図面がない
      If (blnExistFigure = True) Then
        ' This warns only when figures exist, the quoted item is absent, and a warning for the
        ' document item is already in the list. Without that earlier warning, nothing is added.
        If psDataCol.Exists(Function(itm As PSItemData) (itm.ID = ITEM_NAME_APPLICATION_QUOTED_DEF)) = False Then
          If blnChkDoc = True Then
            If m_dtc.WarnList.Exists(Function(itm As DataCheckWarn) (itm.DocName = DOC_NAME_APPLICATION AndAlso itm.ItemID = ITEM_NAME_APPLICATION_DOC)) = True Then
              With m_dtc
                ' The warning is filed under DOC_LIST with that item's display name as its label,
                ' while its message names the figure entry of the document list.
                .AddWarn("APPLICATION",
                      "DOC_LIST",
                      hsTmp("DOC_LIST"), DataCheckWarn.CHECK_TYPE.Format, DataCheckWarn.MEDIUM_TYPE.Both, DataCheckWarn.WARN_TYPE.Others, clsUtil_CW.GetStringFormat("项""{0}""尚未描述。", hsTmp("DOC_LIST_FIGURE")), Nothing, Nothing, False)
              End With
            End If
          End If
        End If
      End If

      Dim item1 As String
      Dim item2 As String
      ' Items are handled in the order GetItemData returned them, so table rows are numbered in
      ' that same order.
      For i As Integer = 0 To psDataCol.Count - 1
        item1 = psDataCol(i).Text
        item2 = psDataCol(i).ItemName
        ' Concatenating with "" turns a Nothing item name into an empty string, so the Regex calls
        ' below always get a string.
        strTmp = "" & item2
        ' strFileName2 drops a leading 【文件名】 label and its spaces and is used as the label in
        ' warnings. strFileName is wrapped in 「」 when text follows 】: "【X】abc" becomes "「【X】abc」".
        strFileName2 = Regex.Replace(strTmp, "^\s*【文件名】\s*", "")
        strFileName = item2
        If Regex.IsMatch("" & strFileName, "】[\s\S]+$") Then
          strFileName = "「" & strFileName & "」"
        End If
        ' An item whose ID has no Case here is read but changes no property and adds no row.
        Select Case psDataCol(i).ID
          Case "DOCUMENT_NO"
            ' The same PatentDocID parsing, with the patent/utility flag, normalizes both
            ' DOCUMENT_NO and APP_NO.
            pdi = New clsPatStory_Common_CW_BL.PatentDocID(item1, blnIsTokkyo, False)
            ' DocumentNo takes the number as normalized by PatentDocID, not the raw item text.
            DocumentNo = pdi.DocumentNo

          Case "APP_NO"
            '特許願_出願番号
            pdi = New clsPatStory_Common_CW_BL.PatentDocID(item1, blnIsTokkyo, False)
            ' The application number goes to the field m_strAppNo rather than to a property.
            m_strAppNo = pdi.DocumentNo

          Case "SPECIAL_NOTE"
            '特許願_国際出願に関する特別の記載
            SpecialNote = item1
            If blnChkDoc = True Then
              ' A special note that matches a fixed phrase in m_dtSpecialNote is flagged, using
              ' that row's IS_TOKKYO.
              dbNameTokkyo = m_dtSpecialNote.Select("TEXT  " & clsUtil_CW.ConvSQLChar_WhereEqual(item1, False))
              ' Only the first matching row is read, and its IS_TOKKYO is passed to AddWarn as the
              ' last argument.
              If dbNameTokkyo.Length > 0 Then
                With m_dtc
                  .AddWarn("APPLICATION", _
                         "SPECIAL_NOTE", _
                         strFileName2, DataCheckWarn.CHECK_TYPE.Format, DataCheckWarn.MEDIUM_TYPE.Both, DataCheckWarn.WARN_TYPE.Warning, _
                         clsUtil_CW.GetStringFormat("专利/实用新型中混合有固有语句。 " & vbCrLf & """{0}""", "「" & item1 & "」"),
                         item1, Nothing, _
                         clsUtil_CW.ConvStrToBln(CStr(dbNameTokkyo(0)("IS_TOKKYO"))))
                End With
              End If
            End If

          Case "SEIRI_NO"
            'SeiriNo
            '一番目のデータを使

            If psDataCol.Exists(Function(itm As PSItemData) itm.ID = ITEM_NAME_APPLICATION_SEIRI_NO_PRIORITY) = False Then
              ' Left keeps at most the first 10 characters, so the 13-character "AB-1234567890"
              ' becomes "AB-1234567", while shorter text is kept whole. If several SEIRI_NO items
              ' exist, each assignment replaces the one before.
              SeiriNo = Left(item1, 10)
            End If

          Case "SUBMIT_DATE"
            '特許願_作成年月日

            strValue = item1
            ' Only parsable dates are rewritten as yyyy/MM/dd. Unparsable text is kept as it is,
            ' stored in SubmitDate and flagged. Empty text is neither changed nor flagged.
            If clsUtil_CW.IsDateValue(strValue) = True Then
              'yyyy/MM/dd
              strValue = clsUtil_CW.GetFormatDate(strValue, "yyyy/MM/dd", False, False)
            End If

            If blnChkDoc = True Then
              If strValue <> "" Then
                ' The date is tested again after the reformat, so only text that failed the first
                ' test reaches this warning.
                If clsUtil_CW.IsDateValue(strValue) = False Then

                  With m_dtc
                    .AddWarn("APPLICATION", _
                             "SUBMIT_DATE", _
                             strFileName2, DataCheckWarn.CHECK_TYPE.Format, DataCheckWarn.MEDIUM_TYPE.Both, DataCheckWarn.WARN_TYPE.Error, _
                             clsUtil_CW.GetStringFormat("""{0}""被识别为一个日期。", strFileName2), Nothing, Nothing, _
                             False)
                  End With
                End If
              End If
            End If
            ' SubmitDate is assigned whether or not checking is on and whether or not the warning
            ' fired.
            SubmitDate = strValue

          Case "IPC"
            'IPC
            item1 = clsUtil_CW.ConvLfToCrLf(item1)
            ' IPC is stored after ConvLfToCrLf, the same conversion applied to letter numbers in
            ' the DOC_LIST branch.
            IPC = item1

          Case "DOC_LIST"
            '書類名
            For j As Integer = 0 To psDataCol(i).ChildItemList.Count - 1
              psData = psDataCol(i).ChildItemList(j)
              Select Case psData.ID
                Case "LETTER_NO"
                  '整理番号 
                  item1 = psData.Text
                  item1 = clsUtil_CW.ConvLfToCrLf(item1)
                  AppendLetterNo(item1)
              End Select
            Next

          Case "INVENTOR"
            ' An item with no children adds no row. An empty INVENTOR item therefore leaves the
            ' table unchanged and can still lead to the missing-inventor warning after the loop.
            If psDataCol(i).ChildItemList.Count > 0 Then
              drRow = GetDefaultNewRow(m_dtInventorInfo)
              ' IDX is the row count plus one, so numbering is 1-based and continues after any
              ' rows already in the table.
              drRow("IDX") = m_dtInventorInfo.Rows.Count + 1

              For j As Integer = 0 To psDataCol(i).ChildItemList.Count - 1
                psData = psDataCol(i).ChildItemList(j)
                strColumn = psData.ID

                ' The later inventor check reads the INVENTOR column, so INVENTOR_NAME is renamed
                ' to it. Children whose ID is not a column are dropped.
                If strColumn = "INVENTOR_NAME" Then
                  strColumn = "INVENTOR"
                End If

                If drRow.Table.Columns.Contains(strColumn) = True Then
                  drRow(strColumn) = psData.Text
                End If
              Next

              ' The row is added before the next INVENTOR item is read, which is why the next IDX
              ' is one higher. AcceptChanges then marks every row in the table as Unchanged, so
              ' none of them reports itself as Added.
              m_dtInventorInfo.Rows.Add(drRow)
              m_dtInventorInfo.AcceptChanges()
            End If

          Case "APPLICANT"
            If psDataCol(i).ChildItemList.Count > 0 Then
              drRow = GetDefaultNewRow(m_dtApplicantInfo)
              drRow("IDX") = m_dtApplicantInfo.Rows.Count + 1
              ' Every applicant row is marked as a company, whatever the text says.
              drRow("IS_COMPANY") = clsUtil_CW.ConvBlnToStr(True)
              For j As Integer = 0 To psDataCol(i).ChildItemList.Count - 1
                psData = psDataCol(i).ChildItemList(j)
                ' Children are copied after IS_COMPANY is set, so a child whose ID is IS_COMPANY
                ' would replace the True value.
                If drRow.Table.Columns.Contains(psData.ID) = True Then
                  drRow(psData.ID) = psData.Text
                End If
              Next

              m_dtApplicantInfo.Rows.Add(drRow)
              m_dtApplicantInfo.AcceptChanges()
            End If

          Case "AGENT", "AGENT_APPOINT"
            '代理人情報

            If psDataCol(i).ChildItemList.Count > 0 Then
              drRow = GetDefaultNewRow(m_dtAgentInfo)
              ' Agents and appointed agents share one IDX sequence because both go to
              ' m_dtAgentInfo.
              drRow("IDX") = m_dtAgentInfo.Rows.Count + 1
              ' Both item kinds share one table, and IS_APPOINT tells them apart.
              drRow("IS_APPOINT") = clsUtil_CW.ConvBlnToStr(psDataCol(i).ID = "AGENT_APPOINT")

              For j As Integer = 0 To psDataCol(i).ChildItemList.Count - 1
                psData = psDataCol(i).ChildItemList(j)
                strColumn = psData.ID
                Select Case strColumn
                  ' These children only mark the agent kind: their ID goes to AGENT_TYPE and their
                  ' text is discarded.
                  Case "LOWYER", "PAT_LOWYER"

                    ' If both children appear, the later one in the list decides AGENT_TYPE.
                    drRow("AGENT_TYPE") = strColumn

                  Case Else

                    If drRow.Table.Columns.Contains(strColumn) = True Then
                      ' Other children whose ID matches a column, such as AGENT_NAME,
                      ' AGENT_ADDRESS or DISC_NO, are copied here, and those are the columns
                      ' checked after the loop.
                      drRow(strColumn) = psData.Text
                    End If

                End Select

              Next
              m_dtAgentInfo.Rows.Add(drRow)
              m_dtAgentInfo.AcceptChanges()
            End If

          Case "PRIORITY"
            '優先権主張

            blnPriorityInternational = False
            ' Both values are reset for each PRIORITY item, so one row's international flag and
            ' document-name match never carry into the next row.
            strPriorityInternational = ""

            If psDataCol(i).ChildItemList.Count > 0 Then
              drRow = GetDefaultNewRow(m_dtPriority)
              drRow("IDX") = m_dtPriority.Rows.Count + 1

              For j As Integer = 0 To psDataCol(i).ChildItemList.Count - 1
                psData = psDataCol(i).ChildItemList(j)

                strColumn = psData.ID
                strValue = psData.Text
                Select Case strColumn
                  ' Renamed so the value lands in the table's SEIRI_NO column.
                  Case "SEIRI_NO_PRIORITY"
                    strColumn = "SEIRI_NO"

                  ' International numbers share the APPLICATION_NO column with domestic ones, and
                  ' only the flag marks them.
                  Case "INTERNATIONAL_APPLICATION_NO"
                    blnPriorityInternational = True
                    strColumn = "APPLICATION_NO"

                  Case "APPLICATION_DATE"
                    '出願日アイテムを基に出願の種類と出願の種類を取得
                    dbNameTokkyo = m_dtDocName.Select("ID  " & clsUtil_CW.ConvSQLChar_WhereEqual("APPLICATION", False))
                    If dbNameTokkyo.Length > 0 Then
                      For l As Integer = 0 To dbNameTokkyo.Length - 1
                        ' The pattern is 提出的, optional whitespace, the escaped name, then only
                        ' dots or whitespace up to the end; inside the brackets the dot is
                        ' literal. For a name N, "2020/1/5提出的N." matches: the suffix is cut away
                        ' to leave "2020/1/5", and that row's IS_TOKKYO is stored. The first name
                        ' that matches ends the search.
                        strTmp = Regex.Escape("提出的") & "\s*" & Regex.Escape(CStr(dbNameTokkyo(l)("NAME"))) & "[.\s]*$"
                        m = Regex.Match("" & strValue, strTmp)
                        If m.Success = True Then
                          strPriorityInternational = "" & dbNameTokkyo(l)("IS_TOKKYO")
                          strValue = Regex.Replace("" & strValue, strTmp, "")
                          drRow("IS_TOKKYO") = strPriorityInternational
                          Exit For
                        End If
                      Next
                    End If

                    '出願日の場合
                    If clsUtil_CW.IsDateValue(strValue) = True Then
                      ' The date test runs only after the suffix is removed, so it sees just the
                      ' date part.
                      strValue = clsUtil_CW.GetFormatDate(strValue, "yyyy/MM/dd", False, False)
                    End If

                  Case Else

                End Select

                '整理番号名称_優先権主張用 
                If drRow.Table.Columns.Contains(strColumn) = True Then
                  ' An INTERNATIONAL_APPLICATION_NO and a domestic number in the same item both
                  ' write APPLICATION_NO, so the later child's value is kept, while the flag stays
                  ' True once set.
                  drRow(strColumn) = strValue
                End If
              Next

              ' IS_PCT is written once, after all children, from the flag; the PRIORITY check
              ' after the loop reads it back as blnIsRiji.
              drRow("IS_PCT") = clsUtil_CW.ConvBlnToStr(blnPriorityInternational)
              m_dtPriority.Rows.Add(drRow)
              m_dtPriority.AcceptChanges()
            End If

          Case "PRIORITY_PARIS"
            '優先権主張

            If psDataCol(i).ChildItemList.Count > 0 Then
              ' PRIORITY_PARIS rows go to their own table and are numbered separately from
              ' PRIORITY rows.
              drRow = GetDefaultNewRow(m_dtPriority_Paris)
              drRow("IDX") = m_dtPriority_Paris.Rows.Count + 1

              For j As Integer = 0 To psDataCol(i).ChildItemList.Count - 1
                psData = psDataCol(i).ChildItemList(j)

                strColumn = psData.ID
                strValue = psData.Text
                Select Case strColumn
                  ' Paris numbers are renamed to the APPLICATION_NO column. Unlike the PRIORITY
                  ' branch, this branch has no international flag and no document-name suffix.
                  Case "APPLICATION_NO_PARIS"
                    strColumn = "APPLICATION_NO"
                  Case "APPLICATION_DATE"
                    If clsUtil_CW.IsDateValue(strValue) = True Then
                      ' Parsable dates become yyyy/MM/dd. Any other text is stored as entered and
                      ' is flagged by the PRIORITY_PARIS check after the loop.
                      strValue = clsUtil_CW.GetFormatDate(strValue, "yyyy/MM/dd", False, False)
                    End If
                  Case Else

                End Select

                '整理番号名称_優先権主張用
                If drRow.Table.Columns.Contains(strColumn) = True Then
                  drRow(strColumn) = strValue
                End If
              Next

              m_dtPriority_Paris.Rows.Add(drRow)
              m_dtPriority_Paris.AcceptChanges()
            End If

          Case "PAYMENT_YEAR"
            '○年分 

            item1 = clsUtil_CW.TrimMultiLine(item1)
            ' Only a range starting at year 1 passes, written with either 1 or fullwidth １, e.g.
            ' "从第1年份到第3年份". The value is checked but not stored.
            pat = "^从第[1１]年份到第(\d+)年份$"
            item1 = clsUtil_CW.TrimMultiLine(item1)
            If blnChkDoc = True Then
              ' The captured last year is never read, so "从第1年份到第5年份" and "从第１年份到第3年份" both pass.
              ' "从第2年份到第3年份" is flagged because the range must start at year 1, and the anchors
              ' make any surrounding text fail too.
              If Regex.IsMatch("" & item1, pat) = False Then
                With m_dtc
                  .AddWarn("APPLICATION", _
                           "PAYMENT_YEAR", _
                           strFileName2, DataCheckWarn.CHECK_TYPE.Format, DataCheckWarn.MEDIUM_TYPE.Both, DataCheckWarn.WARN_TYPE.Others, _
                           "请填写如""前三个从第一年的价值年""。", item1, Nothing, False)
                End With
              End If
            End If

          Case "FEE_PAYMENT"

            ' A FEE_PAYMENT item with no children at all skips every check here, including the
            ' missing-method warning.
            If psDataCol(i).ChildItemList.Count > 0 Then
              ' item1 is cleared first. When no payment-method child is found it stays empty, and
              ' the SHOW_FEE checks below are skipped.
              item1 = ""
              ' No payment-method child is an error. More than one is also an error, but the first
              ' is still used.
              psDataColParen = psDataCol(i).ChildItemList.Where(Function(itm As PSItemData) itm.ID = ITEM_NAME_APPLICATION_NAYBE_BOT).ToList

              If psDataColParen.Count = 0 Then
                If blnChkDoc = True Then
                  With m_dtc
                    .AddWarn("APPLICATION", _
                           "FEE_PAYMENT", _
                            strFileName2, DataCheckWarn.CHECK_TYPE.Format, DataCheckWarn.MEDIUM_TYPE.Both, DataCheckWarn.WARN_TYPE.Error, _
                            clsUtil_CW.GetStringFormat("{0}之后无输入。", strFileName), Nothing, Nothing, False)
                  End With
                End If

              Else
                If blnChkDoc = True Then
                  If psDataColParen.Count > 1 Then
                    With m_dtc
                      .AddWarn("APPLICATION", _
                               "FEE_PAYMENT", _
                               strFileName2, DataCheckWarn.CHECK_TYPE.Format, DataCheckWarn.MEDIUM_TYPE.Both, DataCheckWarn.WARN_TYPE.Error, _
                               clsUtil_CW.GetStringFormat("""{0}""被输入为多数。", strFileName & "的项目"), Nothing, Nothing, False)
                    End With
                  End If
                End If
                ' The chosen method's ID becomes FeePaymentType and its text becomes FeeAccountNo.
                psData = psDataColParen(0)
                item1 = psData.ID
                FeePaymentType = item1
                FeeAccountNo = psData.Text

              End If

              ' The SHOW_FEE rules run only when checking is on and a payment method was found.
              If blnChkDoc = True Then
                If item1 <> "" Then
                  ' SHOW_FEE for the chosen payment method decides whether a FEE child is required
                  ' (True) or forbidden (False). If the method ID has no row in m_dtFeePayment,
                  ' neither rule is checked.
                  dbNameTokkyo = m_dtFeePayment.Select("ID  " & clsUtil_CW.ConvSQLChar_WhereEqual(item1, False))

                  If dbNameTokkyo.Length > 0 Then
                    ' SHOW_FEE is read from the first row whose ID equals the method ID.
                    blnContinue = clsUtil_CW.ConvStrToBln(CStr(dbNameTokkyo(0)("SHOW_FEE")))

                    ' From here on, psDataColParen holds the FEE children instead of the payment
                    ' methods.
                    psDataColParen = psDataCol(i).ChildItemList.Where(Function(itm As PSItemData) itm.ID = ITEM_NAME_APPLICATION_FEE).ToList

                    ' The required case takes the FEE name from hsTmp because no FEE child exists
                    ' to supply it; the forbidden case uses the first FEE child's own ItemName.
                    If psDataColParen.Count = 0 AndAlso blnContinue = True Then
                      With m_dtc
                        .AddWarn("APPLICATION",
                               "FEE_PAYMENT",
                               strFileName2, DataCheckWarn.CHECK_TYPE.Format, DataCheckWarn.MEDIUM_TYPE.Both, DataCheckWarn.WARN_TYPE.Error,
                                clsUtil_CW.GetStringFormat("输入{0}时，请输入{1}。", strFileName, hsTmp("FEE")), Nothing, Nothing, False)
                      End With

                    ElseIf psDataColParen.Count > 0 AndAlso blnContinue = False Then
                      With m_dtc
                        .AddWarn("APPLICATION",
                               "FEE_PAYMENT",
                               strFileName2, DataCheckWarn.CHECK_TYPE.Format, DataCheckWarn.MEDIUM_TYPE.Both, DataCheckWarn.WARN_TYPE.Error,
                                clsUtil_CW.GetStringFormat("输入{0}时，不能输入{1}。", strFileName, psDataColParen(0).ItemName), Nothing, Nothing, False)
                      End With
                    End If

                  End If

                  If psDataColParen.Count > 0 Then
                    dbNameTokkyo = m_dtFeePayment.Select("ID  " & clsUtil_CW.ConvSQLChar_WhereEqual(item1, False))
                    If dbNameTokkyo.Length > 0 Then
                      blnContinue = clsUtil_CW.ConvStrToBln(CStr(dbNameTokkyo(0)("SHOW_FEE")))
                    Else
                      blnContinue = False
                    End If

                  End If
                End If
              End If

            End If

        End Select
      Next

      ' Row numbers in these messages are the row index plus one, counted over the whole table.
      If blnChkDoc = True Then
        ' Each check below runs over every row in its table, including rows that were there before
        ' this call.
        strTitle = hsTmp("INVENTOR")
        ' An empty table is an Error-level warning, while a missing field inside a row is only
        ' WARN_TYPE.Others.
        If m_dtInventorInfo.Rows.Count = 0 Then
          '0cカウント
          With m_dtc
            .AddWarn("APPLICATION",
                     "INVENTOR",
                               strTitle, DataCheckWarn.CHECK_TYPE.Format, DataCheckWarn.MEDIUM_TYPE.Both, DataCheckWarn.WARN_TYPE.Error, _
                               clsUtil_CW.GetStringFormat("项""{0}""尚未描述。", strTitle), Nothing, Nothing, False)
          End With
        Else

          For k As Integer = 0 To m_dtInventorInfo.Rows.Count - 1

            drRow = m_dtInventorInfo.Rows(k)
            ' Concatenating with "" and trimming treats DBNull, Nothing and whitespace-only values
            ' alike as empty.
            strChkTmp = Trim("" & drRow("INVENTOR_ADDRESS"))
            If strChkTmp = "" Then
              strColumn = hsTmp("INVENTOR_ADDRESS")
              ' The prefix counts rows from one, so the third row, k = 2, gives "（3行目）".
              strWK = "（" & (k + 1) & "行目）" & clsUtil_CW.GetStringFormat("项""{0}""尚未描述。", {strColumn})
              m_dtc.AddWarn("APPLICATION", "INVENTOR", strTitle,
                            DataCheckWarn.CHECK_TYPE.Format,
                            DataCheckWarn.MEDIUM_TYPE.Both,
                            DataCheckWarn.WARN_TYPE.Others, strWK, Nothing, Nothing, False)
            End If

            ' The INVENTOR column is filled from INVENTOR_NAME children by the rename in the loop,
            ' and the warning labels it with the INVENTOR_NAME display name.
            strChkTmp = Trim("" & drRow("INVENTOR"))
            If strChkTmp = "" Then
              strColumn = hsTmp("INVENTOR_NAME")
              strWK = "（" & (k + 1) & "行目）" & clsUtil_CW.GetStringFormat("项""{0}""尚未描述。", {strColumn})
              m_dtc.AddWarn("APPLICATION", "INVENTOR", strTitle,
                            DataCheckWarn.CHECK_TYPE.Format,
                            DataCheckWarn.MEDIUM_TYPE.Both,
                            DataCheckWarn.WARN_TYPE.Others, strWK, Nothing, Nothing, False)
            End If
          Next

        End If

        strTitle = hsTmp("APPLICANT")
        If m_dtApplicantInfo.Rows.Count = 0 Then
          '0cカウント
          With m_dtc
            .AddWarn("APPLICATION",
                     "APPLICANT",
                               strTitle, DataCheckWarn.CHECK_TYPE.Format, DataCheckWarn.MEDIUM_TYPE.Both, DataCheckWarn.WARN_TYPE.Error, _
                               clsUtil_CW.GetStringFormat("项""{0}""尚未描述。", strTitle), Nothing, Nothing, False)
          End With
        Else

          For k As Integer = 0 To m_dtApplicantInfo.Rows.Count - 1


            drRow = m_dtApplicantInfo.Rows(k)
            strChkTmp = Trim("" & drRow("APPLICANT_ADDRESS"))
            ' An applicant needs either an address or DISC_NO, and either one is enough.
            If strChkTmp = "" Then
              ' DISC_NO is read only when the address is empty.
              strChkTmp = Trim("" & drRow("DISC_NO"))
              If strChkTmp = "" Then
                ' The message names both fields because filling either one clears it.
                strWK = "（" & (k + 1) & "行目）" & clsUtil_CW.GetStringFormat("项{0}或{1}尚未描述。", {CStr(hsTmp("DISC_NO")), CStr(hsTmp("APPLICANT_ADDRESS"))})
                m_dtc.AddWarn("APPLICATION", "APPLICANT", strTitle,
                              DataCheckWarn.CHECK_TYPE.Format,
                              DataCheckWarn.MEDIUM_TYPE.Both,
                              DataCheckWarn.WARN_TYPE.Others, strWK, Nothing, Nothing, False)
              End If
            End If

            strChkTmp = Trim("" & drRow("APPLICANT_NAME"))
            If strChkTmp = "" Then
              strColumn = hsTmp("APPLICANT_NAME")
              strWK = "（" & (k + 1) & "行目）" & clsUtil_CW.GetStringFormat("项""{0}""尚未描述。", {strColumn})
              m_dtc.AddWarn("APPLICATION", "APPLICANT", strTitle,
                            DataCheckWarn.CHECK_TYPE.Format,
                            DataCheckWarn.MEDIUM_TYPE.Both,
                            DataCheckWarn.WARN_TYPE.Others, strWK, Nothing, Nothing, False)
            End If
          Next

        End If

        ' Unlike inventors and applicants, having no agent rows is not a warning.
        strTitle = hsTmp("AGENT")
        ' Every agent row, appointed or not, gets the same address-or-DISC_NO check and name
        ' check.
        For k As Integer = 0 To m_dtAgentInfo.Rows.Count - 1


          drRow = m_dtAgentInfo.Rows(k)
          strChkTmp = Trim("" & drRow("AGENT_ADDRESS"))
          If strChkTmp = "" Then
            strChkTmp = Trim("" & drRow("DISC_NO"))
            If strChkTmp = "" Then
              strWK = "（" & (k + 1) & "行目）" & clsUtil_CW.GetStringFormat("项{0}或{1}尚未描述。", {CStr(hsTmp("DISC_NO")), CStr(hsTmp("AGENT_ADDRESS"))})
              m_dtc.AddWarn("APPLICATION", "AGENT", strTitle,
                            DataCheckWarn.CHECK_TYPE.Format,
                            DataCheckWarn.MEDIUM_TYPE.Both,
                            DataCheckWarn.WARN_TYPE.Others, strWK, Nothing, Nothing, False)
            End If
          End If

          strChkTmp = Trim("" & drRow("AGENT_NAME"))
          If strChkTmp = "" Then
            strColumn = hsTmp("AGENT_NAME")
            strWK = "（" & (k + 1) & "行目）" & clsUtil_CW.GetStringFormat("项""{0}""尚未描述。", {strColumn})
            m_dtc.AddWarn("APPLICATION", "AGENT", strTitle,
                          DataCheckWarn.CHECK_TYPE.Format,
                          DataCheckWarn.MEDIUM_TYPE.Both,
                          DataCheckWarn.WARN_TYPE.Others, strWK, Nothing, Nothing, False)
          End If

        Next

        strTitle = hsTmp("PRIORITY_PARIS")


        Dim strTarget As String
        For k As Integer = 0 To m_dtPriority_Paris.Rows.Count - 1
          drRow = m_dtPriority_Paris.Rows(k)
          ' Each Paris row needs a country name and a date.
          strChkTmp = Trim("" & drRow("COUNTRY_NAME"))
          If strChkTmp = "" Then
            strColumn = hsTmp("COUNTRY_NAME")
            strWK = "（" & (k + 1) & "行目）" & clsUtil_CW.GetStringFormat("项""{0}""尚未描述。", {strColumn})
            m_dtc.AddWarn("APPLICATION", "PRIORITY_PARIS", strTitle,
                          DataCheckWarn.CHECK_TYPE.Format,
                          DataCheckWarn.MEDIUM_TYPE.Both,
                          DataCheckWarn.WARN_TYPE.Others, strWK, Nothing, Nothing, False)
          End If
          strChkTmp = Trim("" & drRow("APPLICATION_DATE"))
          strColumn = hsTmp("APPLICATION_DATE")
          If strChkTmp = "" Then
            strWK = "（" & (k + 1) & "行目）" & clsUtil_CW.GetStringFormat("项""{0}""尚未描述。", {strColumn})
            m_dtc.AddWarn("APPLICATION", "PRIORITY_PARIS", strTitle,
                          DataCheckWarn.CHECK_TYPE.Format,
                          DataCheckWarn.MEDIUM_TYPE.Both,
                          DataCheckWarn.WARN_TYPE.Others, strWK, Nothing, Nothing, False)
          ElseIf clsUtil_CW.IsDateValue(strChkTmp) = False Then
            strWK = "（" & (k + 1) & "行目）" & clsUtil_CW.GetStringFormat(Regex.Replace("""{0}""被识别为一个日期。", "[「」]", ""), {strColumn})
            m_dtc.AddWarn("APPLICATION", "PRIORITY_PARIS", strTitle,
                          DataCheckWarn.CHECK_TYPE.Format,
                          DataCheckWarn.MEDIUM_TYPE.Both,
                          DataCheckWarn.WARN_TYPE.Others, strWK, Nothing, Nothing, False)
          End If
        Next

        strTitle = hsTmp("PRIORITY")
        '優先権主張
        For k As Integer = 0 To m_dtPriority.Rows.Count - 1

          drRow = m_dtPriority.Rows(k)

          ' strValue2 keeps the trimmed number for the date check further down.
          strValue2 = Trim("" & drRow("APPLICATION_NO"))
          ' IS_PCT was set True by the loop only when the item had an INTERNATIONAL_APPLICATION_NO
          ' child.
          blnIsRiji = clsUtil_CW.ConvStrToBln("" & drRow("IS_PCT"))
          If strValue2 = "" Then

            strTarget = hsTmp("APPLICATION_NO")

            ' With no application number, a PCT row asks for the number. Any other row must
            ' instead have an IS_TOKKYO value that matches an APPLICATION row in m_dtDocName.
            If blnIsRiji = True Then
              strWK = "（" & (k + 1) & "行目）" & clsUtil_CW.GetStringFormat("{0}的情况下，请输入{1}。", {"前申请为PCT申请", strTarget})

              '書類名が決定されないためメッセージに書類名は入らない
              m_dtc.AddWarn("APPLICATION", "PRIORITY", strTitle,
                            DataCheckWarn.CHECK_TYPE.Format,
                            DataCheckWarn.MEDIUM_TYPE.Both,
                            DataCheckWarn.WARN_TYPE.Others, strWK, Nothing, Nothing, False)

            Else

              ' The loop writes IS_TOKKYO only when the date ended with a document name from
              ' m_dtDocName. Otherwise the column keeps the value GetDefaultNewRow gave it, and
              ' this lookup decides whether that value matches a known APPLICATION kind.
              dbNameTokkyo = m_dtDocName.Select("ID  " & clsUtil_CW.ConvSQLChar_WhereEqual("APPLICATION", False) & " AND IS_TOKKYO  " & clsUtil_CW.ConvSQLChar_WhereEqual(drRow("IS_TOKKYO"), False))
              If dbNameTokkyo.Length = 0 Then
                m_dtc.AddWarn("APPLICATION", "PRIORITY", strTitle,
                              DataCheckWarn.CHECK_TYPE.Format,
                              DataCheckWarn.MEDIUM_TYPE.Both,
                              DataCheckWarn.WARN_TYPE.Others, "（" & (k + 1) & "行目）不明确申请号时，请先选择申请的种类（专利/实用新型）。", Nothing, Nothing, False)

              End If


            End If
          End If
          ' The date check runs for every row, whether or not the number check above fired.
          strChkTmp = Trim("" & drRow("APPLICATION_DATE"))
          strTarget = hsTmp("APPLICATION_DATE")
          If strChkTmp = "" Then
            ' A missing priority date is flagged only for a PCT row or when the application number
            ' is also empty. A row with a number but no date passes.
            If blnIsRiji = True OrElse strValue2 = "" Then
              strWK = "（" & (k + 1) & "行目）" & clsUtil_CW.GetStringFormat("项""{0}""尚未描述。", {strTarget})
              m_dtc.AddWarn("APPLICATION", "PRIORITY", strTitle,
                            DataCheckWarn.CHECK_TYPE.Format,
                            DataCheckWarn.MEDIUM_TYPE.Both,
                            DataCheckWarn.WARN_TYPE.Others, strWK, Nothing, Nothing, False)
            End If

          ElseIf clsUtil_CW.IsDateValue(strChkTmp) = False Then
            ' An unparsable date is flagged even when the number is present, unlike a missing
            ' date.
            strWK = "（" & (k + 1) & "行目）" & clsUtil_CW.GetStringFormat(Regex.Replace("""{0}""被识别为一个日期。", "[「」]", ""), {strTarget})
            m_dtc.AddWarn("APPLICATION", "PRIORITY", strTitle,
                          DataCheckWarn.CHECK_TYPE.Format,
                          DataCheckWarn.MEDIUM_TYPE.Both,
                          DataCheckWarn.WARN_TYPE.Others, strWK, Nothing, Nothing, False)
          End If
        Next

        ' For a utility-model-only document, the PAYMENT_YEAR item is required.
        If m_typTokuJitsu = TOKU_JITSU_TYPE.JitsuyoOnly Then
          ' Only top-level items are searched, and any PAYMENT_YEAR item counts as present,
          ' including one the format check flagged.
          If psDataCol.Exists(Function(itm As PSItemData) (itm.ID = ITEM_NAME_APPLICATION_PAYMENT_YEAR)) = False Then
            strTarget = hsTmp("PAYMENT_YEAR")
            With m_dtc
              .AddWarn("APPLICATION",
                         "PAYMENT_YEAR",
                         hsTmp("PAYMENT_YEAR"), DataCheckWarn.CHECK_TYPE.Format, DataCheckWarn.MEDIUM_TYPE.Both, DataCheckWarn.WARN_TYPE.Others, _
                         clsUtil_CW.GetStringFormat("{0}的情况下，请输入{1}。", "实用新型", strTarget), Nothing, Nothing, False)
            End With
          End If
        End If

      End If

    End Sub
#End Region

  End Class
End Class

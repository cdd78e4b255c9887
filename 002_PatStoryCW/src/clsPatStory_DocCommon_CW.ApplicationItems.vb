' Parses the text of an application document into ApplicationData's properties and data tables
' and, when blnChkDoc is True, records format warnings in m_dtc. The text is cleaned and
' HTML-decoded and classified by patent or utility-model type. GetItemData then splits it into
' PSItemData items. One loop sends each item by ID to either a scalar property or a new row in the
' inventor, applicant, agent, priority or Paris-priority table. A second pass then checks those
' tables row by row for blank or malformed columns, so it relies on the loop having run first and
' on m_dtc and htDocItem, which exist only when checking is on.
Imports PatStoryCW.clsPatStory_Common_CW_BL
Imports PatStoryCW.clsUtil_CW
Imports System.Text.RegularExpressions
Imports System.Web
Partial Public Class clsPatStory_DocCommon_CW
    Partial Class ApplicationData
        ''' <summary>
        ''' Fills this object's fields from one application document. strText is the raw document
        ''' text. blnExistFigure says whether the application has figures, and turns on the DOC_LIST
        ''' presence check. blnChkDoc turns on every warning, including the table checks after the
        ''' loop. Rows are appended to the m_dt tables and never cleared here, so the IDX numbers
        ''' and later checks cover whatever rows those tables already held.
        ''' </summary>
        Private Sub GetApplicationItemData(strText As String, blnExistFigure As Boolean, blnChkDoc As Boolean)
            Dim strTitleAlter As String = ""
            ' Tags are removed before HTML decoding. Entity-encoded angle brackets therefore
            ' survive as literal text rather than being taken for tags by RemoveTextTag.
            strText = RemoveTextTag(strText, True)
            strText = HttpUtility.HtmlDecode(TrimMultiLine(strText))

            ' m_typTokuJitsu is kept as shared state. It is read again in the final check, which
            ' requires PAYMENT_YEAR for the JitsuyoOnly type.
            m_typTokuJitsu = CheckTokuJitsuKeyWord("APPLICATION", strText)
            Dim blnTokkyoType As Boolean = IsTokkyoType(m_typTokuJitsu)
            ' When no title is found in the text, the generic name for APPLICATION is used and
            ' also stored in m_strDocTitleTMP. A found title leaves m_strDocTitleTMP untouched.
            strTitleAlter = GetDocTitle("APPLICATION", strText, m_strDocTitle)
            If strTitleAlter = "" Then
                strTitleAlter = GetSimpleDocName("APPLICATION")
                m_strDocTitleTMP = strTitleAlter
            End If
            Dim htDocItem As Hashtable = Nothing
            If blnChkDoc Then
                m_dtc = New PatStoryCW.clsPatStory_DocCommon_CW.DataCheck(blnTokkyoType)
                htDocItem = PatStoryCW.clsPatStory_DocCommon_CW.ItemNameHash(blnTokkyoType)
            End If
            ' The item list returned here drives everything below. Each PSItemData carries an ID,
            ' ItemName, Text and, for grouped items, a ChildItemList.
            Dim ilsApp As List(Of PatStoryCW.clsPatStory_DocCommon_CW.PSItemData) = GetItemData("APPLICATION", "DOC_APPLICATION", strTitleAlter, strText,
                                                                                      m_dtc, Nothing)
            ' A document with figures must contain a DOC_LIST item. The warning is added only when
            ' m_dtc does not already hold a DOC_LIST warning, so the same problem is not reported
            ' twice.
            If blnExistFigure AndAlso Not ilsApp.Exists(Function(x As PSItemData) x.ID = "DOC_LIST") Then
                If blnChkDoc AndAlso Not m_dtc.WarnList.Exists(
                                                              Function(x As PatStoryCW.clsPatStory_DocCommon_CW.DataCheckWarn)
                                                                  Return x.ItemID = "DOC_LIST"
                                                              End Function) Then
                    m_dtc.AddWarn("APPLICATION", "DOC_LIST", htDocItem("DOC_LIST"),
                                     PatStoryCW.clsPatStory_DocCommon_CW.DataCheckWarn.CHECK_TYPE.Format,
                                     PatStoryCW.clsPatStory_DocCommon_CW.DataCheckWarn.MEDIUM_TYPE.Both,
                                     PatStoryCW.clsPatStory_DocCommon_CW.DataCheckWarn.WARN_TYPE.Others,
                                      GetStringFormat("项""{0}""尚未描述。",
                                               htDocItem("DOC_LIST_FIGURE")), Nothing, Nothing, False)
                End If
            End If


            ' Items are handled in document order. For repeated IDs such as INVENTOR, that order
            ' sets the IDX numbering of the rows they produce.
            For i As Integer = 0 To ilsApp.Count - 1
                With ilsApp(i)
                    Dim strText1 As String = .Text
                    Dim strFirstColName As String = .ItemName
                    ' strFileName is the item name with a leading 【文件名】 label and the spaces
                    ' around it removed. It is used as the location shown in warnings. For
                    ' example, "  【文件名】 ABC" becomes "ABC", and a name without the label stays
                    ' unchanged.
                    Dim strFileName As String = Regex.Replace("" & strFirstColName, "^\s*【文件名】\s*", "")
                    Dim strReplaceText As String = strFirstColName
                    ' The name is wrapped in 「」 only when something follows a closing 】. For
                    ' example, "【X】Y" becomes "「【X】Y」", while "【X】" stays as it is. This wrapped
                    ' form is used only in the FEE_PAYMENT messages.
                    If Regex.IsMatch("" & strReplaceText, "】[\s\S]+$") Then
                        strReplaceText = "「" & strReplaceText & "」"
                    End If
                    Select Case .ID
                        Case "DOCUMENT_NO"
                            ' DOCUMENT_NO and APP_NO go through the same PatentDocID parse, with
                            ' the document's patent/utility type, but land in different fields:
                            ' the public DocumentNo property and the private m_strAppNo.
                            Dim paDocNo As PatentDocID = New PatentDocID(strText1, blnTokkyoType, False)
                            Me.DocumentNo = paDocNo.DocumentNo
                        Case "APP_NO"
                            Dim paDocNo As PatentDocID = New PatentDocID(strText1, blnTokkyoType, False)
                            Me.m_strAppNo = paDocNo.DocumentNo
                        Case "SPECIAL_NOTE"
                            Me.SpecialNote = strText1
                            If blnChkDoc Then
                                ' The special note is matched against the m_dtSpecialNote table,
                                ' with the filter built by ConvSQLChar_WhereEqual. On a match the
                                ' warning uses the IS_TOKKYO flag of the first matching row.
                                Dim dr As DataRow() = m_dtSpecialNote.Select("TEXT  " & ConvSQLChar_WhereEqual(strText1, False))
                                If dr.Length > 0 Then
                                    m_dtc.AddWarn("APPLICATION", "SPECIAL_NOTE", strFileName,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.CHECK_TYPE.Format,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.MEDIUM_TYPE.Both,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.WARN_TYPE.Inappropriate,
                                                 GetStringFormat("专利/实用新型中混合有固有语句。 " & vbCrLf & """{0}""", "「" & strText1 & "」"),
                                                  strText1, Nothing, clsUtil_CW.ConvStrToBln(dr(0)("IS_TOKKYO")))
                                End If
                            End If
                        Case "SEIRI_NO"
                            ' The reference number is taken only when no PATENT_TYPE item exists
                            ' anywhere in the list. It is cut to its first 10 characters by Left,
                            ' and shorter text is kept whole.
                            If Not ilsApp.Exists(Function(x As PSItemData) x.ID = "PATENT_TYPE") Then
                                SeiriNo = Left(strText1, 10)
                            End If
                        Case "SUBMIT_DATE"
                            Dim strDate As String = strText1
                            ' A recognisable date is normalised to yyyy/MM/dd. Anything else is
                            ' kept as typed.
                            If ClsUtil_CW.IsDateValue(strDate) Then
                                strDate = GetFormatDate(strDate, "yyyy/MM/dd", False, False)
                            End If
                            ' An empty date gives no warning here. A non-empty value that still
                            ' fails IsDateValue after the attempt above is warned about, and the
                            ' raw text is still stored in SubmitDate.
                            If blnChkDoc AndAlso strDate <> "" AndAlso Not ClsUtil_CW.IsDateValue(strDate) Then
                                m_dtc.AddWarn("APPLICATION", "SUBMIT_DATE", strFileName,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.CHECK_TYPE.Format,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.MEDIUM_TYPE.Both,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.WARN_TYPE.Hollow,
                                                 GetStringFormat("""{0}""被识别为一个日期。",
                                                  strFileName),
                                                  Nothing, Nothing, False
                                                 )
                            End If
                            SubmitDate = strDate

                        Case "IPC"
                            ' Line feeds are converted to CR LF before storing, so multi-line IPC
                            ' text uses one kind of line ending.
                            strText1 = ConvLfToCrLf(strText1)
                            IPC = strText1
                        Case "DOC_LIST"

                            ' Only LETTER_NO children are used, and each one is passed to
                            ' AppendLetterNo in order. Children with other IDs are ignored.
                            ' strText1 is reused as scratch and is not read again for this item.
                            For k As Integer = 0 To .ChildItemList.Count - 1
                                Dim psda As PSItemData = .ChildItemList(k)
                                If psda.ID = "LETTER_NO" Then
                                    strText1 = psda.Text
                                    strText1 = ConvLfToCrLf(strText1)
                                    AppendLetterNo(strText1)
                                End If
                            Next
                        Case "INVENTOR"
                            ' Each INVENTOR item produces one row, and an item with no children
                            ' adds none. IDX is 1-based from the current row count: with 2 rows
                            ' already present, the new row gets IDX 3.
                            If .ChildItemList.Count > 0 Then
                                Dim dr2 As DataRow = GetDefaultNewRow(m_dtInventorInfo)
                                dr2("IDX") = m_dtInventorInfo.Rows.Count + 1
                                For k As Integer = 0 To .ChildItemList.Count - 1
                                    Dim psda As PSItemData = .ChildItemList(k)
                                    Dim strColName As String
                                    strColName = psda.ID
                                    ' The child ID INVENTOR_NAME maps to the INVENTOR column,
                                    ' which the name check after the loop reads. Other child IDs
                                    ' must match column names exactly or are dropped. A repeated
                                    ' ID overwrites the earlier value.
                                    If strColName = "INVENTOR_NAME" Then
                                        strColName = "INVENTOR"
                                    End If
                                    If dr2.Table.Columns.Contains(strColName) Then
                                        dr2(strColName) = psda.Text
                                    End If
                                Next
                                m_dtInventorInfo.Rows.Add(dr2)
                                ' AcceptChanges marks the new row as unchanged, so the table holds
                                ' no pending additions after each item.
                                m_dtInventorInfo.AcceptChanges()
                            End If
                        Case "APPLICANT"
                            If .ChildItemList.Count > 0 Then
                                Dim dr2 As DataRow = GetDefaultNewRow(m_dtApplicantInfo)
                                dr2("IDX") = m_dtApplicantInfo.Rows.Count + 1
                                ' IS_COMPANY starts as True for every applicant row. Only a child
                                ' whose ID is IS_COMPANY can overwrite it.
                                dr2("IS_COMPANY") = ConvBlnToStr(True)
                                For k As Integer = 0 To .ChildItemList.Count - 1
                                    Dim psda As PSItemData = .ChildItemList(k)

                                    If dr2.Table.Columns.Contains(psda.ID) Then
                                        dr2(psda.ID) = psda.Text
                                    End If
                                Next
                                m_dtApplicantInfo.Rows.Add(dr2)
                                m_dtApplicantInfo.AcceptChanges()
                            End If
                        Case "AGENT", "AGENT_APPOINT"
                            If .ChildItemList.Count > 0 Then
                                Dim dr2 As DataRow = GetDefaultNewRow(m_dtAgentInfo)
                                dr2("IDX") = m_dtAgentInfo.Rows.Count + 1
                                ' AGENT and AGENT_APPOINT items share one table. The item ID
                                ' decides the IS_APPOINT flag for the row.
                                dr2("IS_APPOINT") = ConvBlnToStr(.ID = "AGENT_APPOINT")
                                For k As Integer = 0 To .ChildItemList.Count - 1
                                    Dim psda As PSItemData = .ChildItemList(k)
                                    Dim strColName As String = psda.ID
                                    Select Case strColName
                                        ' For LOWYER and PAT_LOWYER children, the child ID itself
                                        ' is stored as AGENT_TYPE and its text is discarded. If
                                        ' both appear, the later one wins.
                                        Case "LOWYER", "PAT_LOWYER"
                                            dr2("AGENT_TYPE") = strColName
                                        Case Else
                                            If dr2.Table.Columns.Contains(strColName) Then
                                                dr2(strColName) = psda.Text
                                            End If
                                    End Select
                                Next
                                m_dtAgentInfo.Rows.Add(dr2)
                                m_dtAgentInfo.AcceptChanges()
                            End If
                        Case "PRIORITY"
                            ' blnPCT and strTokkyoFlag are reset for each PRIORITY item, so a PCT
                            ' number in one priority row does not mark the next.
                            Dim blnPCT As Boolean = False
                            Dim strTokkyoFlag As String = ""
                            If .ChildItemList.Count > 0 Then
                                Dim dr2 As DataRow = GetDefaultNewRow(m_dtPriority)
                                dr2("IDX") = m_dtPriority.Rows.Count + 1
                                For k As Integer = 0 To .ChildItemList.Count - 1
                                    Dim psda As PSItemData = .ChildItemList(k)
                                    Dim strColName As String = psda.ID
                                    Dim strColText As String = psda.Text
                                    Select Case strColName
                                        ' Child IDs are renamed to the table's column names.
                                        ' SEIRI_NO_PRIORITY becomes SEIRI_NO. An international
                                        ' application number is stored as APPLICATION_NO and also
                                        ' sets IS_PCT on the row.
                                        Case "SEIRI_NO_PRIORITY"
                                            strColName = "SEIRI_NO"
                                        Case "INTERNATIONAL_APPLICATION_NO"
                                            blnPCT = True
                                            dr2("IS_PCT") = ConvBlnToStr(blnPCT)
                                            strColName = "APPLICATION_NO"
                                        Case "APPLICATION_DATE"
                                            ' Each APPLICATION row in m_dtDocName gives a pattern:
                                            ' 提出的, optional whitespace, the escaped doc name, then
                                            ' trailing dots or whitespace up to the end. For
                                            ' example, "<date> 提出的 NAME." with NAME in that table
                                            ' keeps only the date part and records that row's
                                            ' IS_TOKKYO.
                                            Dim dr As DataRow() = m_dtDocName.Select("ID  " & ConvSQLChar_WhereEqual("APPLICATION", False))
                                            If dr.Length > 0 Then
                                                For j As Integer = 0 To dr.Length - 1
                                                    Dim strReg1 As String = Regex.Escape("提出的") & "\s*" &
                                                        Regex.Escape(dr(j)("NAME")) & "[.\s]*$"
                                                    Dim rg As Match =
                                                        Regex.Match(strColText & "", strReg1)
                                                    If rg.Success Then
                                                        strTokkyoFlag = "" & dr(j)("IS_TOKKYO")
                                                        strColText = Regex.Replace(strColText & "", strReg1, "")
                                                        dr2("IS_TOKKYO") = strTokkyoFlag
                                                        ' Only the first matching doc name is used.
                                                        ' IS_TOKKYO is set on the row only through this
                                                        ' match, and the empty-number check after the loop
                                                        ' reads it.
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                            ' Date formatting runs after the suffix is removed. A
                                            ' date followed by the doc-name phrase therefore still
                                            ' parses.
                                            If ClsUtil_CW.IsDateValue(strColText) Then
                                                strColText = GetFormatDate(strColText, "yyyy/MM/dd", False, False)
                                            End If

                                    End Select
                                    If dr2.Table.Columns.Contains(strColName) Then
                                        dr2(strColName) = strColText
                                    End If
                                Next
                                m_dtPriority.Rows.Add(dr2)
                                m_dtPriority.AcceptChanges()
                            End If
                        Case "PRIORITY_PARIS"
                            If .ChildItemList.Count > 0 Then
                                Dim dr2 As DataRow = GetDefaultNewRow(m_dtPriority_Paris)
                                dr2("IDX") = m_dtPriority_Paris.Rows.Count + 1
                                For k As Integer = 0 To .ChildItemList.Count - 1
                                    Dim psda As PSItemData = .ChildItemList(k)
                                    Dim strColName As String = psda.ID
                                    Dim strColText As String = psda.Text

                                    Select Case strColName
                                        ' Paris-priority rows get the same column renaming and
                                        ' date normalisation as PRIORITY rows, but without the PCT
                                        ' flag or the doc-name suffix handling.
                                        Case "APPLICATION_NO_PARIS"
                                            strColName = "APPLICATION_NO"
                                        Case "APPLICATION_DATE"
                                            If clsUtil_CW.IsDateValue(strColText) Then
                                                strColText = GetFormatDate(strColText, "yyyy/MM/dd", False, False)
                                            End If
                                    End Select
                                    If dr2.Table.Columns.Contains(strColName) Then
                                        dr2(strColName) = strColText
                                    End If
                                Next
                                m_dtPriority_Paris.Rows.Add(dr2)
                                m_dtPriority_Paris.AcceptChanges()
                            End If
                        Case "PAYMENT_YEAR"
                            strText1 = TrimMultiLine(strText1)
                            ' The pattern accepts only "从第1年份到第N年份", with the 1 in half-width or
                            ' full-width form and N as one or more digits. For example,
                            ' "从第１年份到第3年份" passes, while a range starting at year 2 is warned
                            ' about. The text is not stored anywhere.
                            Dim strFormat As String = "^从第[1１]年份到第(\d+)年份$"
                            strText1 = TrimMultiLine(strText1)
                            If blnChkDoc AndAlso Not Regex.IsMatch(strText1 & "", strFormat) Then
                                m_dtc.AddWarn("APPLICATION", "PAYMENT_YEAR", strFileName,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.CHECK_TYPE.Format,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.MEDIUM_TYPE.Both,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.WARN_TYPE.Others,
                                                 "请填写如""前三个从第一年的价值年""。",
                                                  strText1, Nothing, False)
                            End If
                        Case "FEE_PAYMENT"
                            If .ChildItemList.Count > 0 Then
                                Dim strItemID1 As String = ""
                                ' Children with ItemRowSeq 0 are the payment-method lines, and
                                ' children with a higher ItemRowSeq are the fee lines checked
                                ' further down.
                                Dim lsJf As List(Of PSItemData) = .ChildItemList.
                                    Where(Function(x As PSItemData) x.ItemRowSeq = 0).ToList()

                                ' With no method line, FeePaymentType and FeeAccountNo keep their
                                ' previous values and strItemID1 stays empty, so the fee-line
                                ' check below is skipped.
                                If lsJf.Count = 0 Then
                                    If blnChkDoc Then
                                        m_dtc.AddWarn("APPLICATION", "FEE_PAYMENT", strFileName,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.CHECK_TYPE.Format,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.MEDIUM_TYPE.Both,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.WARN_TYPE.Hollow,
                                                 GetStringFormat("{0}之后无输入。",
                                                  strReplaceText),
                                                  Nothing, Nothing, False
                                                 )
                                    End If
                                Else
                                    ' With several method lines a warning is raised, but the first
                                    ' one is still used. Its ID becomes FeePaymentType and its
                                    ' text FeeAccountNo.
                                    If blnChkDoc AndAlso lsJf.Count > 1 Then
                                        m_dtc.AddWarn("APPLICATION", "FEE_PAYMENT", strFileName,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.CHECK_TYPE.Format,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.MEDIUM_TYPE.Both,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.WARN_TYPE.Hollow,
                                                 GetStringFormat("""{0}""被输入为多数。",
                                                  strReplaceText & "的项目"),
                                                  Nothing, Nothing, False
                                                 )
                                    End If
                                    Dim psda As PSItemData = lsJf(0)
                                    strItemID1 = psda.ID
                                    FeePaymentType = strItemID1
                                    FeeAccountNo = psda.Text
                                End If

                                '必要であれば
                                If blnChkDoc AndAlso strItemID1 <> "" Then
                                    ' The method's SHOW_FEE flag in m_dtFeePayment decides whether
                                    ' fee lines are required or forbidden. A method ID missing
                                    ' from that table skips both checks.
                                    Dim dr As DataRow() = m_dtFeePayment.Select("ID  " & ConvSQLChar_WhereEqual(strItemID1, False))
                                    If dr.Length > 0 Then
                                        Dim blnShowCostNum As Boolean = ConvStrToBln(dr(0)("SHOW_FEE"))
                                        lsJf = .ChildItemList.
                                                Where(Function(x As PSItemData) x.ItemRowSeq > 0).ToList()
                                        ' Fee lines required but absent, or present but forbidden,
                                        ' give a warning. The second message names the first
                                        ' offending child. The two valid combinations give no
                                        ' warning.
                                        If lsJf.Count = 0 AndAlso blnShowCostNum Then
                                            m_dtc.AddWarn("APPLICATION", "FEE_PAYMENT", strFileName,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.CHECK_TYPE.Format,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.MEDIUM_TYPE.Both,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.WARN_TYPE.Hollow,
                                                 GetStringFormat("输入{0}时，请输入{1}。",
                                                  strReplaceText, htDocItem("FEE")),
                                                  Nothing, Nothing, False)

                                        ElseIf lsJf.Count > 0 AndAlso Not blnShowCostNum Then
                                            m_dtc.AddWarn("APPLICATION", "FEE_PAYMENT", strFileName,
                                                   clsPatStory_DocCommon_CW.DataCheckWarn.CHECK_TYPE.Format,
                                                   clsPatStory_DocCommon_CW.DataCheckWarn.MEDIUM_TYPE.Both,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.WARN_TYPE.Hollow,
                                                 GetStringFormat("输入{0}时，不能输入{1}。",
                                                  strReplaceText,
                                                  lsJf(0).ItemName),
                                                  Nothing, Nothing, False
                                                 )
                                        End If
                                    End If
                                End If
                            End If
                    End Select
                End With
            Next


            ' The table checks run after the loop, so they see every row it added. Row numbers in
            ' the messages are i + 1 and carry the "行目" suffix.
            If blnChkDoc Then
                Dim itemError As String = htDocItem("INVENTOR")
                ' A document without any inventor row gets a single warning. Otherwise each row is
                ' checked for a blank address and a blank name, and each blank field gives its own
                ' warning.
                If m_dtInventorInfo.Rows.Count = 0 Then
                    m_dtc.AddWarn("APPLICATION", "INVENTOR", itemError,
                                             clsPatStory_DocCommon_CW.DataCheckWarn.CHECK_TYPE.Format,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.MEDIUM_TYPE.Both,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.WARN_TYPE.Hollow,
                                                 GetStringFormat("项""{0}""尚未描述。",
                                                  itemError), Nothing, Nothing, False)
                Else
                    For i As Integer = 0 To m_dtInventorInfo.Rows.Count - 1
                        Dim dr As DataRow = m_dtInventorInfo.Rows(i)
                        Dim strValue As String = Trim("" & dr.Item("INVENTOR_ADDRESS"))
                        Dim strDescItem, strDescMsg As String
                        If strValue = "" Then
                            strDescItem = htDocItem("INVENTOR_ADDRESS")
                            strDescMsg = "（" & (i + 1) & "行目）" & GetStringFormat("项""{0}""尚未描述。",
                                                          strDescItem)
                            m_dtc.AddWarn("APPLICATION", "INVENTOR", itemError,
                                             clsPatStory_DocCommon_CW.DataCheckWarn.CHECK_TYPE.Format,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.MEDIUM_TYPE.Both,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.WARN_TYPE.Others,
                                                  strDescMsg, Nothing, Nothing, False)

                        End If
                        ' The INVENTOR column is checked here because the loop stored
                        ' INVENTOR_NAME children under that column name.
                        strValue = Trim("" & dr.Item("INVENTOR"))
                        If strValue = "" Then
                            strDescItem = htDocItem("INVENTOR_NAME")
                            strDescMsg = "（" & (i + 1) & "行目）" & GetStringFormat("项""{0}""尚未描述。",
                                                          strDescItem)
                            m_dtc.AddWarn("APPLICATION", "INVENTOR", itemError,
                                             clsPatStory_DocCommon_CW.DataCheckWarn.CHECK_TYPE.Format,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.MEDIUM_TYPE.Both,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.WARN_TYPE.Others,
                                                  strDescMsg, Nothing, Nothing, False)

                        End If

                    Next
                End If

#Region "申请人チェック"
                itemError = htDocItem("APPLICANT")
                ' Applicants are required in the same way as inventors, so an empty table gives a
                ' single warning.
                If m_dtApplicantInfo.Rows.Count = 0 Then
                    m_dtc.AddWarn("APPLICATION", "APPLICANT", itemError,
                                             clsPatStory_DocCommon_CW.DataCheckWarn.CHECK_TYPE.Format,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.MEDIUM_TYPE.Both,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.WARN_TYPE.Hollow,
                                                 GetStringFormat("项""{0}""尚未描述。",
                                                  itemError), Nothing, Nothing, False)
                Else
                    For i As Integer = 0 To m_dtApplicantInfo.Rows.Count - 1
                        Dim dr As DataRow = m_dtApplicantInfo.Rows(i)
                        ' A row needs either an address or a DISC_NO value. Only when both are
                        ' blank is one warning raised, naming both fields.
                        If Trim("" & dr.Item("APPLICANT_ADDRESS")) = "" AndAlso Trim("" & dr.Item("DISC_NO")) = "" Then
                            Dim strAddressMsg As String = "（" & (i + 1) & "行目）" & GetStringFormat("项{0}或{1}尚未描述。",
                                            htDocItem("DISC_NO"), htDocItem("APPLICANT_ADDRESS"))
                            m_dtc.AddWarn("APPLICATION", "APPLICANT", itemError,
                                             clsPatStory_DocCommon_CW.DataCheckWarn.CHECK_TYPE.Format,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.MEDIUM_TYPE.Both,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.WARN_TYPE.Others,
                                                  strAddressMsg, Nothing, Nothing, False)

                        End If
                        Dim strValue As String = Trim("" & dr.Item("APPLICANT_NAME"))
                        Dim strDescItem, strDescMsg As String
                        If strValue = "" Then
                            strDescItem = htDocItem("APPLICANT_NAME")
                            strDescMsg = "（" & (i + 1) & "行目）" & GetStringFormat("项""{0}""尚未描述。",
                                                          strDescItem)
                            m_dtc.AddWarn("APPLICATION", "APPLICANT", itemError,
                                             clsPatStory_DocCommon_CW.DataCheckWarn.CHECK_TYPE.Format,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.MEDIUM_TYPE.Both,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.WARN_TYPE.Others,
                                                  strDescMsg, Nothing, Nothing, False)

                        End If

                    Next
                End If
#End Region

#Region "代理人チェック"
                ' Agents are optional, so no warning is raised for an empty agent table. Each
                ' agent row that does exist gets the same address-or-DISC_NO check and name check
                ' as applicants.
                itemError = htDocItem("AGENT")
                For i As Integer = 0 To m_dtAgentInfo.Rows.Count - 1
                    Dim dr As DataRow = m_dtAgentInfo.Rows(i)
                    If Trim("" & dr.Item("AGENT_ADDRESS")) = "" AndAlso Trim("" & dr.Item("DISC_NO")) = "" Then
                        Dim strAddressMsg As String = "（" & (i + 1) & "行目）" & GetStringFormat("项{0}或{1}尚未描述。",
                                            htDocItem("DISC_NO"), htDocItem("AGENT_ADDRESS"))
                        m_dtc.AddWarn("APPLICATION", "AGENT", itemError,
                                         clsPatStory_DocCommon_CW.DataCheckWarn.CHECK_TYPE.Format,
                                              clsPatStory_DocCommon_CW.DataCheckWarn.MEDIUM_TYPE.Both,
                                              clsPatStory_DocCommon_CW.DataCheckWarn.WARN_TYPE.Others,
                                              strAddressMsg, Nothing, Nothing, False)

                    End If
                    Dim strValue As String = Trim("" & dr.Item("AGENT_NAME"))
                    Dim strDescItem, strDescMsg As String
                    If strValue = "" Then
                        strDescItem = htDocItem("AGENT_NAME")
                        strDescMsg = "（" & (i + 1) & "行目）" & GetStringFormat("项""{0}""尚未描述。",
                                                      strDescItem)
                        m_dtc.AddWarn("APPLICATION", "AGENT", itemError,
                                         clsPatStory_DocCommon_CW.DataCheckWarn.CHECK_TYPE.Format,
                                              clsPatStory_DocCommon_CW.DataCheckWarn.MEDIUM_TYPE.Both,
                                              clsPatStory_DocCommon_CW.DataCheckWarn.WARN_TYPE.Others,
                                              strDescMsg, Nothing, Nothing, False)

                    End If

                Next

#End Region

#Region "パリ条約による優先権"
                itemError = htDocItem("PRIORITY_PARIS")
                ' Each Paris-priority row must have a country name and an application date. A date
                ' that is present but fails IsDateValue gets a separate warning from a blank one.
                For i As Integer = 0 To m_dtPriority_Paris.Rows.Count - 1
                    Dim dr As DataRow = m_dtPriority_Paris.Rows(i)
                    Dim strValue As String = Trim("" & dr.Item("COUNTRY_NAME"))
                    Dim strDescItem, strDescMsg As String
                    If strValue = "" Then
                        strDescItem = htDocItem("COUNTRY_NAME")
                        strDescMsg = "（" & (i + 1) & "行目）" & GetStringFormat("项""{0}""尚未描述。",
                                                      strDescItem)
                        m_dtc.AddWarn("APPLICATION", "PRIORITY_PARIS", itemError,
                                         clsPatStory_DocCommon_CW.DataCheckWarn.CHECK_TYPE.Format,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.MEDIUM_TYPE.Both,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.WARN_TYPE.Others,
                                                  strDescMsg, Nothing, Nothing, False)

                    End If
                    strValue = Trim("" & dr.Item("APPLICATION_DATE"))
                    strDescItem = htDocItem("APPLICATION_DATE")
                    If strValue = "" Then
                        strDescMsg = "（" & (i + 1) & "行目）" & GetStringFormat("项""{0}""尚未描述。",
                                                      strDescItem)
                        m_dtc.AddWarn("APPLICATION", "PRIORITY_PARIS", itemError,
                                         clsPatStory_DocCommon_CW.DataCheckWarn.CHECK_TYPE.Format,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.MEDIUM_TYPE.Both,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.WARN_TYPE.Others,
                                                  strDescMsg, Nothing, Nothing, False)

                    ElseIf Not ClsUtil_CW.IsDateValue(strValue) Then
                        strDescMsg = "（" & (i + 1) & "行目）" & GetStringFormat(Regex.Replace("""{0}""被识别为一个日期。", "[「」]", ""),
                                                      strDescItem)
                        m_dtc.AddWarn("APPLICATION", "PRIORITY_PARIS", itemError,
                                         clsPatStory_DocCommon_CW.DataCheckWarn.CHECK_TYPE.Format,
                                              clsPatStory_DocCommon_CW.DataCheckWarn.MEDIUM_TYPE.Both,
                                              clsPatStory_DocCommon_CW.DataCheckWarn.WARN_TYPE.Others,
                                              strDescMsg, Nothing, Nothing, False)

                    End If
                Next
#End Region

#Region "優先権"
                itemError = htDocItem("PRIORITY")
                ' Checks on PRIORITY rows depend on IS_PCT and on the application number. The
                ' number decides which date rules apply.
                For i As Integer = 0 To m_dtPriority.Rows.Count - 1
                    Dim dr As DataRow = m_dtPriority.Rows(i)
                    Dim strAppNo As String = Trim("" & dr.Item("APPLICATION_NO"))
                    Dim strDescItem, strDescMsg As String
                    Dim blnPCT As Boolean = ConvStrToBln("" & dr.Item("IS_PCT"))
                    If strAppNo = "" Then
                        strDescItem = htDocItem("APPLICATION_NO")
                        ' When the number is blank, a PCT row is told to enter the number. A
                        ' non-PCT row is warned only when m_dtDocName has no APPLICATION entry
                        ' whose IS_TOKKYO equals the row's IS_TOKKYO, which was set only by a
                        ' matched date suffix.
                        If blnPCT Then
                            strDescMsg = "（" & (i + 1) & "行目）" & GetStringFormat("{0}的情况下，请输入{1}。",
                                                      "前申请为PCT申请", strDescItem)
                            m_dtc.AddWarn("APPLICATION", "PRIORITY", itemError,
                                             clsPatStory_DocCommon_CW.DataCheckWarn.CHECK_TYPE.Format,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.MEDIUM_TYPE.Both,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.WARN_TYPE.Others,
                                                  strDescMsg, Nothing, Nothing, False)
                        Else
                            Dim dr1 As DataRow() = m_dtDocName.Select("ID  " & ConvSQLChar_WhereEqual("APPLICATION", False) &
                                                                      " AND IS_TOKKYO  " & ConvSQLChar_WhereEqual(dr("IS_TOKKYO"), False))
                            If dr1.Length = 0 Then
                                m_dtc.AddWarn("APPLICATION", "PRIORITY", itemError,
                                             clsPatStory_DocCommon_CW.DataCheckWarn.CHECK_TYPE.Format,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.MEDIUM_TYPE.Both,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.WARN_TYPE.Others,
                                                  "（" & (i + 1) & "行目）不明确申请号时，请先选择申请的种类（专利/实用新型）。",
                                                  Nothing, Nothing, False)
                            End If

                        End If

                    End If

                    Dim strValue As String = Trim("" & dr.Item("APPLICATION_DATE"))
                    strDescItem = htDocItem("APPLICATION_DATE")
                    ' A blank date is reported only for PCT rows or rows with no number. A non-PCT
                    ' row with a number may leave the date empty without a warning.
                    If strValue = "" Then
                        If blnPCT OrElse strAppNo = "" Then
                            strDescMsg = "（" & (i + 1) & "行目）" & GetStringFormat("项""{0}""尚未描述。",
                                                          strDescItem)
                            m_dtc.AddWarn("APPLICATION", "PRIORITY", itemError,
                                             clsPatStory_DocCommon_CW.DataCheckWarn.CHECK_TYPE.Format,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.MEDIUM_TYPE.Both,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.WARN_TYPE.Others,
                                                  strDescMsg, Nothing, Nothing, False)
                        End If

                    ElseIf Not ClsUtil_CW.IsDateValue(strValue) Then
                        strDescMsg = "（" & (i + 1) & "行目）" & GetStringFormat(Regex.Replace("""{0}""被识别为一个日期。", "[「」]", ""),
                                                      strDescItem)
                        m_dtc.AddWarn("APPLICATION", "PRIORITY", itemError,
                                         clsPatStory_DocCommon_CW.DataCheckWarn.CHECK_TYPE.Format,
                                              clsPatStory_DocCommon_CW.DataCheckWarn.MEDIUM_TYPE.Both,
                                              clsPatStory_DocCommon_CW.DataCheckWarn.WARN_TYPE.Others,
                                              strDescMsg, Nothing, Nothing, False)

                    End If
                Next
#End Region


                ' A utility-model-only document must contain a PAYMENT_YEAR item. Its absence is
                ' reported once, after all the table checks.
                If m_typTokuJitsu = clsPatStory_DocCommon_CW.TOKU_JITSU_TYPE.JitsuyoOnly AndAlso
                    Not ilsApp.Exists(Function(x As PSItemData) x.ID = "PAYMENT_YEAR") Then
                    Dim strItemName As String = htDocItem("PAYMENT_YEAR")
                    m_dtc.AddWarn("APPLICATION", "PAYMENT_YEAR", htDocItem("PAYMENT_YEAR"),
                                             clsPatStory_DocCommon_CW.DataCheckWarn.CHECK_TYPE.Format,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.MEDIUM_TYPE.Both,
                                                  clsPatStory_DocCommon_CW.DataCheckWarn.WARN_TYPE.Others,
                                                GetStringFormat("{0}的情况下，请输入{1}。",
                                                      "实用新型", strItemName), Nothing, Nothing, False)


                End If
            End If
        End Sub

    End Class

End Class

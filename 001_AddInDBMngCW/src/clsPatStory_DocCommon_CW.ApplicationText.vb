' Builds the text of a patent or utility-model application form as lines of 【heading】 plus value,
' joined by line feeds, in a fixed section order. Sections run from the document header, through
' inventors, applicants, agents, Paris and domestic priority claims, years paid and fees, to the
' list of submitted items and the general power-of-attorney numbers. The values come from
' ApplicationData's string members and DataTables; display names for the form and section headings
' come from DocNameHash, chosen by the patent/utility flag. A single width variable is reset per
' section so the values in that section line up. The call rewrites m_strSubmitDate and calls
' SortdtAgentInfoTable before it reads the agent rows.
Option Strict Off
Option Explicit On

Imports System.Text.RegularExpressions

Partial Public Class clsPatStory_DocCommon_CW

    Partial Public Class ApplicationData
        '''     <summary>
        '''     出願書のテキストを生成します。
        '''     </summary>
        '''     <param name="blnIsTokkyo">特許の出願の場合：True  実案の出願の場合：False</param>
        '''     <param name="blnExistFigure">有図面の場合は True, 無の場合は False</param>
        '''     <param name="intClaimCnt">請求項数</param>
        Public Function GetApplicationText(ByVal blnIsTokkyo As Boolean, ByVal blnExistFigure As Boolean, ByVal intClaimCnt As Integer) As String
            Dim i As Integer
            ' Counted in characters, not bytes, because Len counts UTF-16 units. Each section
            ' resets it, and the applicant, agent and priority loops reset it again for every row.
            Dim iTextLen As Integer '項目テキストの長さ
            Dim strText As String
            Dim hashNames As Hashtable
            Dim strTmp As String
            Dim aryData() As String
            Dim drTmp() As DataRow
            Dim dr As DataRow
            Dim blnFirst As Boolean
            Dim blnIsPct As Boolean
            Dim strName As String
            Dim strApplicationNo As String
            Dim strApplicationDate As String
            ' This variable is reused to hold the reference number, the special note and each
            ' row's identification or reference number.
            Dim strSeiriNo As String
            Dim strPosition As String
            Dim strAgentType As String
            Dim strYears As String

            ' The keys used below are APPLICATION, INVENTOR, APPLICANT, AGENT, AGENT_APPOINT,
            ' PRIORITY_PARIS, PRIORITY, SPECIFICATION, CLAIM, SUMMARY and FIGURE. A key missing
            ' from a Hashtable yields Nothing, which concatenates as an empty string.
            hashNames = clsPatStory_DocCommon_CW.DocNameHash(blnIsTokkyo)

            '長さを取得
            If m_strIPC = "" AndAlso m_strSpecialNote = "" Then
                ' Every heading is padded with full-width spaces to iTextLen characters, then one
                ' more as a separator. With IPC or a special note present, "文件名" gets 6 - 3 = 3
                ' spaces plus 1.
                iTextLen = Len("整理号")
            Else
                ' The width is 6, so "特别记载事项" and "国际专利分类" get no padding and "整理号" gets 3 spaces.
                iTextLen = Len("国际专利分类")
            End If

            '出願書
            strText = "【文件名】" & clsUtil_CW.RepeatString("　", iTextLen - Len("文件名")) & "　" & _
                    hashNames.Item("APPLICATION") & vbLf

            '整理号
            strSeiriNo = m_strSeiriNo
            ' The reference number line is written only when it is non-empty.
            If strSeiriNo <> "" Then
                strText = strText & "【整理号】" & clsUtil_CW.RepeatString("　", iTextLen - Len("整理号")) & "　" & strSeiriNo & vbLf
            End If

            '特別記載事項
            strSeiriNo = m_strSpecialNote
            ' The special note is written only when present, and it is written after the reference
            ' number.
            If strSeiriNo <> "" Then
                strText = strText & "【特别记载事项】" & clsUtil_CW.RepeatString("　", iTextLen - Len("特别记载事项")) & "　" & strSeiriNo & vbLf
            End If

            ' 提出日
            If m_strSubmitDate <> "" Then
                ' Only text that parses as a date is converted to the era format. Any other text
                ' is written as typed.
                If clsUtil_CW.IsDateValue(m_strSubmitDate) Then
                    ' The converted text is stored back into the member field, so the field holds
                    ' the formatted date after this call.
                    m_strSubmitDate = clsUtil_CW.GetFormatDate(m_strSubmitDate, "ggy年M月d日", True, True)   '日付和暦変換
                End If
                strText = strText & "【提交日】" & clsUtil_CW.RepeatString("　", iTextLen - Len("提交日")) & "　" & m_strSubmitDate & vbLf
            End If

            ' The recipient line has a fixed value and is always written.
            strText = strText & "【收件人】" & clsUtil_CW.RepeatString("　", iTextLen - Len("收件人")) & "　" & "专利局局长" & vbLf

            ' 国際特許分類
            strTmp = clsUtil_CW.TrimMultiLine(clsUtil_CW.ConvCrLfToLf(m_strIPC))
            ' Line breaks are normalised to LF and the text is trimmed first, so a value of only
            ' whitespace produces no IPC lines.
            If strTmp <> "" Then
                aryData = Split(strTmp, vbLf)
                blnFirst = True
                For i = 0 To aryData.Length - 1
                    ' Blank lines between classification codes are skipped.
                    If Not aryData(i) = "" Then
                        strTmp = "【国际专利分类】" & clsUtil_CW.RepeatString("　", iTextLen - Len("国际专利分类")) & "　"
                        ' Only the first code carries the heading. Later codes are indented by
                        ' spaces equal in length to the heading plus its padding and separator,
                        ' which is 8 + 0 + 1 = 9 here, so all the codes align.
                        If blnFirst Then
                            blnFirst = False
                            strText = strText & strTmp
                        Else
                            strText = strText & clsUtil_CW.RepeatString("　", Len(strTmp))
                        End If
                        strText = strText & aryData(i) & vbLf
                    End If
                Next
            End If

            ' 発明者情報  ※発明者情報がない場合は生成しない
            If Not m_dtInventorInfo Is Nothing Then
                ' Len("地址或住址") = 5, so "名字" gets 3 spaces of padding.
                iTextLen = Len("地址或住址")

                ' An existing table with no rows still emits one inventor block with empty
                ' headings, as a template to fill in. A table that is Nothing emits nothing.
                If m_dtInventorInfo.Rows.Count = 0 Then
                    strText = strText & "【" & hashNames.Item("INVENTOR") & "】" & vbLf
                    strText = strText & "　【地址或住址】" & vbLf
                    strText = strText & "　【名字】" & vbLf
                Else
                    For i = 0 To m_dtInventorInfo.Rows.Count - 1
                        strText = strText & "【" & hashNames.Item("INVENTOR") & "】" & vbLf
                        dr = m_dtInventorInfo.Rows(i)
                        strText = strText & "　【地址或住址】" & clsUtil_CW.RepeatString("　", iTextLen - Len("地址或住址")) & "　" & dr.Item("INVENTOR_ADDRESS") & vbLf
                        strText = strText & "　【名字】" & clsUtil_CW.RepeatString("　", iTextLen - Len("名字")) & "　" & dr.Item("INVENTOR") & vbLf
                    Next
                End If
            End If

            'APPLICANT: 出願人  ※出願人情報がない場合は生成しない
            If Not m_dtApplicantInfo Is Nothing Then
                ' As with inventors, zero rows gives one empty applicant template, and that
                ' template includes the identification-number heading.
                If m_dtApplicantInfo.Rows.Count = 0 Then
                    strText = strText & "【" & hashNames.Item("APPLICANT") & "】" & vbLf
                    strText = strText & "　【识别号】" & vbLf
                    strText = strText & "　【地址或住址】" & vbLf
                    strText = strText & "　【名字或称呼】" & vbLf
                Else
                    For i = 0 To m_dtApplicantInfo.Rows.Count - 1
                        strText = strText & "【" & hashNames.Item("APPLICANT") & "】" & vbLf
                        dr = m_dtApplicantInfo.Rows(i)
                        ' 識別番号
                        strSeiriNo = "" & dr.Item("DISC_NO")
                        '出願書 定型フォーマット対応
                        If "" & dr.Item("APPLICANT_NAME_FOREIGN") <> "" Then
                            ' The width is 10 when a foreign-language name exists, or when there
                            ' is no identification number but a foreign address exists, so the
                            ' "original text" headings get no padding. Every other row uses width
                            ' 5.
                            iTextLen = Len("名字或称呼的原文记载")
                        ElseIf Not (strSeiriNo <> "") AndAlso "" & dr.Item("APPLICANT_ADDRESS_FOREIGN") <> "" Then
                            iTextLen = Len("地址或住址的原文记载")
                        Else
                            If "" & dr.Item("APPLICANT_FAX") <> "" Then
                                iTextLen = Len("地址或住址")
                            Else
                                iTextLen = Len("地址或住址")
                            End If
                        End If
                        ' An identification number replaces the address. When DISC_NO is set,
                        ' neither the address nor the foreign address is written.
                        If strSeiriNo <> "" Then
                            strText = strText & "　【识别号】" & clsUtil_CW.RepeatString("　", iTextLen - Len("识别号")) & "　" & strSeiriNo & vbLf
                        Else
                            ' 住所又は居所
                            strText = strText & "　【地址或住址】" & clsUtil_CW.RepeatString("　", iTextLen - Len("地址或住址")) & "　" & dr.Item("APPLICANT_ADDRESS") & vbLf
                            ' Concatenating with "" turns a DBNull column value into an empty
                            ' string, so the emptiness checks also treat nulls as absent.
                            strTmp = "" & dr.Item("APPLICANT_ADDRESS_FOREIGN")
                            If strTmp <> "" Then
                                strText = strText & "　【地址或住址的原文记载】" & clsUtil_CW.RepeatString("　", iTextLen - Len("地址或住址的原文记载")) & "　" & strTmp & vbLf
                            End If
                        End If

                        '-----------------------------------------------------------------------------------------------
                        ' 名前
                        strText = strText & "　【名字或称呼】" & clsUtil_CW.RepeatString("　", iTextLen - Len("名字或称呼")) & "　" & dr.Item("APPLICANT_NAME") & vbLf

                        ' The foreign-language name line goes directly under the name it
                        ' annotates.
                        strTmp = "" & dr.Item("APPLICANT_NAME_FOREIGN")
                        If strTmp <> "" Then
                            strText = strText & "　【名字或称呼的原文记载】" & clsUtil_CW.RepeatString("　", iTextLen - Len("名字或称呼的原文记载")) & "　" & strTmp & vbLf
                        End If
                        '★会社の場合、代表者名設定
                        If clsUtil_CW.ConvStrToBln("" & dr.Item("IS_COMPANY")) Then
                            If "" & dr.Item("PRESIDENT") <> "" Then
                                strText = strText & "　【代表】" & clsUtil_CW.RepeatString("　", iTextLen - Len("代表")) & "　" & dr.Item("PRESIDENT") & vbLf
                            End If
                        End If
                        ' 国籍
                        strTmp = "" & dr.Item("COUNTRY")
                        ' Nationality, telephone and fax are each optional and keep this order.
                        If strTmp <> "" Then
                            strText = strText & "　【国籍】" & clsUtil_CW.RepeatString("　", iTextLen - Len("国籍")) & "　" & strTmp & vbLf
                        End If
                        ' 電話番号
                        strTmp = "" & dr.Item("APPLICANT_TEL")
                        If strTmp <> "" Then
                            strText = strText & "　【电话号】" & clsUtil_CW.RepeatString("　", iTextLen - Len("电话号")) & "　" & strTmp & vbLf
                        End If
                        ' FAX番号
                        strTmp = "" & dr.Item("APPLICANT_FAX")
                        If strTmp <> "" Then
                            strText = strText & "　【传真号】" & clsUtil_CW.RepeatString("　", iTextLen - Len("传真号")) & "　" & strTmp & vbLf
                        End If
                    Next
                End If
            End If


            ' 代理人情報  ※代理人情報がない場合は生成しない
            If (Not m_dtAgentInfo Is Nothing) AndAlso m_dtAgentInfo.Rows.Count > 0 Then

                ' This runs before the loop, so the rows are read by index in whatever order that
                ' call leaves the table.
                SortdtAgentInfoTable()

                For i = 0 To m_dtAgentInfo.Rows.Count - 1
                    dr = m_dtAgentInfo.Rows(i)
                    ' CStr raises InvalidCastException on DBNull, so IS_APPOINT must hold a value
                    ' for every agent row. The flag only chooses the heading key, AGENT_APPOINT or
                    ' AGENT.
                    blnIsPct = clsUtil_CW.ConvStrToBln(CStr(dr.Item("IS_APPOINT")))
                    If blnIsPct Then
                        strName = "AGENT_APPOINT"
                    Else
                        strName = "AGENT"
                    End If
                    strText = strText & "【" & hashNames.Item(strName) & "】" & vbLf
                    ' 識別番号
                    strSeiriNo = "" & dr.Item("DISC_NO")

                    '-----------------------------------------------------------------------------------------------
                    ' 住所 or 居所
                    '-----------------------------------------------------------------------------------------------
                    If "" & dr.Item("AGENT_FAX") <> "" Then
                        ' The width is 5 for every agent row.
                        iTextLen = Len("地址或住址")
                    Else
                        iTextLen = Len("地址或住址")
                    End If

                    ' As for applicants, an identification number takes the place of the address
                    ' line.
                    If strSeiriNo <> "" Then
                        strText = strText & "　【识别号】" & clsUtil_CW.RepeatString("　", iTextLen - Len("识别号")) & "　" & strSeiriNo & vbLf
                    Else
                        strText = strText & "　【地址或住址】" & clsUtil_CW.RepeatString("　", iTextLen - Len("地址或住址")) & "　" & dr.Item("AGENT_ADDRESS") & vbLf
                    End If

                    strAgentType = "" & dr.Item("AGENT_TYPE")
                    ' The codes are matched exactly as spelled. Any other value, including empty,
                    ' writes no position line.
                    Select Case strAgentType
                        Case "LOWYER"
                            strPosition = "律师"
                        Case "PAT_LOWYER"
                            strPosition = "专利代理人"
                        Case Else
                            strPosition = ""
                    End Select
                    If strPosition <> "" Then
                        ' The position line is a heading with no value.
                        strText = strText & "　【" & strPosition & "】" & vbLf
                    End If

                    '-----------------------------------------------------------------------------------------------
                    ' 氏名 or 名称
                    strText = strText & "　【姓名或名称】" & clsUtil_CW.RepeatString("　", iTextLen - Len("姓名或名称")) & "　" & dr.Item("AGENT_NAME") & vbLf

                    '★会社の場合、代理人／代表者名設定
                    If ("" & dr.Item("AGENT_TYPE")) = "" AndAlso ("" & dr.Item("PRESIDENT")) <> "" Then
                        strText = strText & "　【代表】" & clsUtil_CW.RepeatString("　", iTextLen - Len("代表")) & "　" & dr.Item("PRESIDENT") & vbLf
                    End If

                    '-----------------------------------------------------------------------------------------------
                    ' TEL
                    strTmp = "" & dr.Item("AGENT_TEL")
                    If strTmp <> "" Then
                        strText = strText & "　【电话号】" & clsUtil_CW.RepeatString("　", iTextLen - Len("电话号")) & "　" & strTmp & vbLf
                    End If

                    '-----------------------------------------------------------------------------------------------
                    ' FAX
                    strTmp = "" & dr.Item("AGENT_FAX")
                    If strTmp <> "" Then
                        strText = strText & "　【传真号】" & clsUtil_CW.RepeatString("　", iTextLen - Len("传真号")) & "　" & strTmp & vbLf
                    End If

                    ' A contact address, when present, is the last line of each agent block.
                    strTmp = "" & dr.Item("AGENT_CONTACT_INFO")
                    If strTmp <> "" Then
                        strText = strText & "　【联系地址】" & clsUtil_CW.RepeatString("　", iTextLen - Len("联系地址")) & "　" & strTmp & vbLf
                    End If

                Next
            End If

            ' 優先権に基づくパリ条約による先の申請情報
            If (Not m_dtPriority_Paris Is Nothing) AndAlso m_dtPriority_Paris.Rows.Count > 0 Then

                '-----------------------------------------------------------------------------------------------
                '優先権に基づくパリ条約による先の申請
                '-----------------------------------------------------------------------------------------------

                For i = 0 To m_dtPriority_Paris.Rows.Count - 1
                    ' Each Paris priority row becomes its own block under the same heading.
                    strText = strText & "【" & hashNames.Item("PRIORITY_PARIS") & "】" & vbLf

                    dr = m_dtPriority_Paris.Rows(i)

                    ' 国名
                    If ("" & dr.Item("OFFER_CERTIFICATE")) <> "" Then
                        ' The width is the longest heading this row will print. With a certificate
                        ' country it is 14, so "国名" gets 12 spaces. With only an offering-office
                        ' number it is 11, and otherwise it is 3. The closing ")" is half-width
                        ' here and in the heading printed below, so the two lengths match.
                        iTextLen = Len("优先权证明文件提供国（机关)")
                    ElseIf ("" & dr.Item("APPLICATION_NO_OFFER")) <> "" Then
                        iTextLen = Len("提供国（机关）的申请号")
                    Else
                        iTextLen = Len("申请号")
                    End If

                    ' The country name is written even when it is empty.
                    strText = strText & "　【国名】" & clsUtil_CW.RepeatString("　", iTextLen - Len("国名")) & "　" & dr.Item("COUNTRY_NAME") & vbLf

                    ' 申請日 必須
                    strText = strText & "　【申请日】" & clsUtil_CW.RepeatString("　", iTextLen - Len("申请日")) & "　" & clsUtil_CW.GetFormatDate(dr.Item("APPLICATION_DATE"), "yyyy年M月d日", True, False) & vbLf
                    ' 申請番号
                    strTmp = "" & dr.Item("APPLICATION_NO")
                    ' Application number, certificate country and offering-office number are
                    ' optional and keep this order.
                    If strTmp <> "" Then
                        strText = strText & "　【申请号】" & clsUtil_CW.RepeatString("　", iTextLen - Len("申请号")) & "　" & strTmp & vbLf
                    End If
                    '優先権証明書提供国（機関の）
                    strTmp = "" & dr.Item("OFFER_CERTIFICATE")
                    If strTmp <> "" Then
                        strText = strText & "　【优先权证明文件提供国（机关)】" & clsUtil_CW.RepeatString("　", iTextLen - Len("优先权证明文件提供国（机关)")) & "　" & strTmp & vbLf
                    End If

                    '提供国（機関の）申請番号
                    strTmp = "" & dr.Item("APPLICATION_NO_OFFER")
                    If strTmp <> "" Then
                        strText = strText & "　【提供国（机关）的申请号】" & clsUtil_CW.RepeatString("　", iTextLen - Len("提供国（机关）的申请号")) & "　" & strTmp & vbLf
                    End If
                Next
            End If


            ' 優先権申請
            If (Not m_dtPriority Is Nothing) AndAlso m_dtPriority.Rows.Count > 0 Then

                For i = 0 To m_dtPriority.Rows.Count - 1
                    ' Each domestic priority row becomes its own block.
                    strText = strText & "【" & hashNames.Item("PRIORITY") & "】" & vbLf
                    dr = m_dtPriority.Rows(i)
                    blnIsPct = clsUtil_CW.ConvStrToBln(CStr(dr.Item("IS_PCT")))
                    If blnIsPct Then
                        ' A PCT row uses width 5 for "国际申请号"; other rows use 3.
                        iTextLen = Len("国际申请号")
                    Else
                        iTextLen = Len("申请号")
                    End If

                    ' 出願番号
                    strApplicationNo = "" & dr.Item("APPLICATION_NO")
                    ' A PCT row always writes the international number heading, even with no
                    ' number. A non-PCT row writes its number only when one exists.
                    If (strApplicationNo <> "") OrElse (blnIsPct) Then
                        If blnIsPct Then
                            strName = "国际申请号"
                        Else
                            strName = "申请号"
                        End If
                        strText = strText & "　【" & strName & "】" & clsUtil_CW.RepeatString("　", iTextLen - Len(strName)) & "　" & strApplicationNo & vbLf
                    End If
                    ' 出願日
                    strApplicationDate = "" & dr.Item("APPLICATION_DATE")
                    ' The date line is skipped in only one case: a non-PCT row that has a number
                    ' but no date.
                    If (strApplicationDate <> "") OrElse (strApplicationNo = "") OrElse blnIsPct Then
                        strTmp = clsUtil_CW.GetFormatDate(strApplicationDate, "ggy年M月d日", True, True)   '日付和暦変換
                        ' A non-PCT row with no number refers to the earlier filing by date and
                        ' document name. The name is the first row of m_dtDocName whose ID is
                        ' APPLICATION and whose IS_TOKKYO matches this row, giving for example the
                        ' date followed by "提出的" and that name.
                        If (Not blnIsPct) AndAlso (strApplicationNo = "") Then
                            drTmp = m_dtDocName.Select("ID  " & clsUtil_CW.ConvSQLChar_WhereEqual("APPLICATION", False) & " AND IS_TOKKYO  " & clsUtil_CW.ConvSQLChar_WhereEqual(dr.Item("IS_TOKKYO"), False))
                            ' When no name matches, only the date is written.
                            If drTmp.Length > 0 Then
                                strTmp = strTmp & "提出的" & drTmp(0).Item("NAME")
                            End If
                        End If
                        strText = strText & "　【申请日】" & clsUtil_CW.RepeatString("　", iTextLen - Len("申请日")) & "　" & strTmp & vbLf
                    End If

                    '-----------------------------------------------------------------------------------------------
                    ' 整理番号
                    strSeiriNo = "" & dr.Item("SEIRI_NO")
                    ' The reference number is written only for a non-PCT row without an
                    ' application number, where it identifies the earlier filing.
                    If strSeiriNo <> "" AndAlso strApplicationNo = "" AndAlso Not blnIsPct Then
                        strText = strText & "　【整理号】" & clsUtil_CW.RepeatString("　", iTextLen - Len("整理号")) & "　" & strSeiriNo & vbLf
                    End If
                Next
            End If

            '実案出願の場合は、納付年分を３にする
            If Not blnIsTokkyo Then
                ' Under Option Strict Off the number is stored as the string "3".
                strYears = 3
                If strYears = "" Then strYears = "　"
                ' The {0} placeholder takes strYears. This line has no width padding, just one
                ' full-width space after the heading.
                strText = strText & "【缴纳年份】　" & clsUtil_CW.GetStringFormat("从第1年份到第{0}年份", strYears) & vbLf
            End If

            ' 手数料情報
            drTmp = m_dtFeePayment.Select("ID " & clsUtil_CW.ConvSQLChar_WhereEqual(Me.m_strFeePaymentType, False))
            If drTmp.Length > 0 AndAlso clsUtil_CW.ConvStrToBln(CStr(drTmp(0).Item("SHOW_FEE_INFO"))) Then

                ' 手数料情報
                strText = strText & "【手续费的显示】" & vbLf

                ' 口座番号
                strTmp = "【" & drTmp(0).Item("ACCOUNT_NAME") & "】"
                iTextLen = Len(strTmp)

                ' 支払金額
                If clsUtil_CW.ConvStrToBln(CStr(drTmp(0).Item("SHOW_FEE"))) Then
                    strName = "【缴纳金额】"
                    ' The width grows to fit "【缴纳金额】" (6). With a three-character account name, 5
                    ' < 6, so the account heading gets 1 space of padding and the amount heading
                    ' gets none.
                    If iTextLen < Len(strName) Then
                        iTextLen = Len(strName)
                    End If
                Else
                    strName = ""
                End If

                ' The padding goes after the closing bracket, and the line is indented by a
                ' full-width space.
                strText = strText & "　" & strTmp & clsUtil_CW.RepeatString("　", iTextLen - Len(strTmp)) & "　" & m_strFeeAccountNo & vbLf
                If strName <> "" Then
                    ' The amount is whatever CalcFee returns for the application type and the
                    ' claim count passed to this function.
                    strText = strText & "　" & strName & clsUtil_CW.RepeatString("　", iTextLen - Len(strName)) & "　" & CalcFee(blnIsTokkyo, intClaimCnt, False) & vbLf
                End If
            End If


            strText = strText & "【提交物件目录】" & vbLf
            ' The width is the length of the claims document name. The padding follows each name
            ' so the count "１" lines up.
            iTextLen = Len(hashNames.Item("CLAIM"))

            ' Specification, claims and abstract are always listed, each with a fixed count of
            ' full-width "１".
            strText = strText & "　【物件名】　" & hashNames.Item("SPECIFICATION") & clsUtil_CW.RepeatString("　", iTextLen - Len(hashNames.Item("SPECIFICATION"))) & "　" & "１" & vbLf
            strText = strText & "　【物件名】　" & hashNames.Item("CLAIM") & clsUtil_CW.RepeatString("　", iTextLen - Len(hashNames.Item("CLAIM"))) & "　" & "１" & vbLf
            strText = strText & "　【物件名】　" & hashNames.Item("SUMMARY") & clsUtil_CW.RepeatString("　", iTextLen - Len(hashNames.Item("SUMMARY"))) & "　" & "１" & vbLf

            ' The drawings entry is added only when the caller reports that figures exist.
            If blnExistFigure Then
                strText = strText & "　【物件名】　" & hashNames.Item("FIGURE") & clsUtil_CW.RepeatString("　", iTextLen - Len(hashNames.Item("FIGURE"))) & "　" & "１" & vbLf
            End If

            '委任状
            strTmp = clsUtil_CW.ConvCrLfToLf(m_strLetterNos)
            ' m_strLetterNos holds one number per line. Unlike IPC codes, each number gets its own
            ' heading line.
            aryData = Split(strTmp, vbLf)
            For Each s As String In aryData
                ' Lines of only whitespace are skipped, but a kept number is written untrimmed.
                If Trim(s) <> "" Then
                    strText = strText & "　【总委托书号】　" & s & vbLf
                End If
            Next


            '末尾の空白行を除去
            strText = Regex.Replace("" & strText, "\s+$", "")

            ' In .NET, \s also matches the ideographic space, so the final line feed and any
            ' trailing full-width spaces are removed, and the result never ends in a line break.
            Return strText
        End Function

    End Class

End Class

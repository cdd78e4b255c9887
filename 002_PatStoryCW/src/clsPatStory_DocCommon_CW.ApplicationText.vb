' Builds the plain-text body of an application form from the fields and DataTables held by
' ApplicationData. Each line is a bracketed label, full-width-space padding and a value, joined
' with vbLf. Sections come in a fixed order: header fields, classification, inventors, applicants,
' agents, two kinds of priority claims, fee information, the list of submitted items and letter
' numbers. Document titles come from DocNameHash, keyed by blnIsTokkyo. The method has two side
' effects: it rewrites m_strSubmitDate with its formatted form, and it calls SortdtAgentInfoTable
' before reading the agent rows.
Option Explicit On
Imports Microsoft.Office.Interop.Word
Imports System.Runtime.InteropServices
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Tools
Imports Microsoft.Office.Tools.Word
Imports System.Math
Imports System.Text.RegularExpressions

Imports PatStoryCW.clsUtil_CW
Imports IRSCW.clsIrs_CW

Partial Public Class clsPatStory_DocCommon_CW

#Region "申请书里的函数"

    Partial Public Class ApplicationData
        ''' <summary>
        ''' blnIsTokkyo picks the document-name table, and when False it adds the payment-years
        ''' line. blnExistFigure adds the figure item. intClaimCnt is used only when passed to
        ''' CalcFee. Padding is strLen minus the label length in characters, so values in one block
        ''' line up.
        ''' </summary>
        Public Function GetApplicationText(ByVal blnIsTokkyo As Boolean, ByVal blnExistFigure As Boolean, ByVal intClaimCnt As Integer) As String
            Dim hsDoc As Hashtable = clsPatStory_DocCommon_CW.DocNameHash(blnIsTokkyo)
            Dim i As Integer
            Dim temp As String
            Dim drDoc As DataRow

            Dim drs() As DataRow
            Dim strLen As Integer

            ' With IPC and special note both empty, the widest header label is three characters;
            ' otherwise it is six. For example, with an IPC present, 【文件名】 gets 6−3=3 padding
            ' spaces plus the separator space.
            If m_strIPC = "" AndAlso m_strSpecialNote = "" Then
                strLen = Len("整理号")
            Else
                strLen = Len("国际专利分类")
            End If

            '文件名
            GetApplicationText = "【文件名】" & clsUtil_CW.RepeatString("　", strLen - VB.Strings.Len("文件名")) & "　" & hsDoc("APPLICATION") & vbLf
            '整理号
            temp = m_strSeiriNo
            If temp <> "" Then GetApplicationText &= "【整理号】" & clsUtil_CW.RepeatString("　", strLen - VB.Strings.Len("整理号")) & "　" & temp & vbLf
            '特別記載事項
            temp = m_strSpecialNote
            If temp <> "" Then GetApplicationText &= "【特别记载事项】" & clsUtil_CW.RepeatString("　", strLen - VB.Strings.Len("特别记载事项")) & "　" & temp & vbLf
            '提交日
            If m_strSubmitDate <> "" Then
                ' Overwrites the member itself, so the formatted date stays in m_strSubmitDate
                ' after this call returns.
                If clsUtil_CW.IsDateValue(m_strSubmitDate) Then m_strSubmitDate = clsUtil_CW.GetFormatDate(m_strSubmitDate, "ggy年M月d日", True, True)

                GetApplicationText &= "【提交日】" & clsUtil_CW.RepeatString("　", strLen - VB.Strings.Len("提交日")) & "　" & m_strSubmitDate & vbLf
            End If
            '受取人
            GetApplicationText &= "【收件人】" & clsUtil_CW.RepeatString("　", strLen - Len("收件人")) & "　" & "专利局局长" & vbLf
            '国際特許分類
            temp = clsUtil_CW.TrimMultiLine(clsUtil_CW.ConvCrLfToLf(m_strIPC))
            ' A classification that is empty after trimming adds nothing. strLen was chosen from
            ' the raw m_strIPC, so whitespace-only input still widens the header labels to six.
            If temp <> "" Then
                Dim sTemp() As String
                sTemp = VB.Strings.Split(temp, vbLf)

                Dim bIsTitle As Boolean = True
                ' Only the first non-blank line carries the label. Later lines are indented by
                ' Len(temp) spaces so the codes line up. With strLen 6, temp is 8 label
                ' characters, 0 padding and 1 separator, so continuation lines get 9 spaces. Blank
                ' lines are skipped.
                For i = 0 To sTemp.Length - 1
                    If sTemp(i) <> "" Then
                        temp = "【国际专利分类】" & clsUtil_CW.RepeatString("　", strLen - Len("国际专利分类")) & "　"
                        If bIsTitle Then
                            bIsTitle = False
                            GetApplicationText &= temp
                        Else
                            GetApplicationText &= clsUtil_CW.RepeatString("　", Len(temp))
                        End If
                        GetApplicationText &= sTemp(i) & vbLf
                    End If
                Next
            End If

            '発明者データ
            If Not m_dtInventorInfo Is Nothing Then
                ' The inventor block uses its own width of five. For example, 【名字】 gets 5−2=3
                ' spaces.
                strLen = Len("地址或住址")
                ' A table with no rows still yields an empty inventor skeleton. A Nothing table
                ' yields no inventor section at all.
                If m_dtInventorInfo.Rows.Count = 0 Then
                    GetApplicationText &= "【" & hsDoc("INVENTOR") & "】" & vbLf
                    GetApplicationText &= "　【地址或住址】" & vbLf
                    GetApplicationText &= "　【名字】" & vbLf
                Else
                    For i = 0 To m_dtInventorInfo.Rows.Count - 1
                        GetApplicationText &= "【" & hsDoc("INVENTOR") & "】" & vbLf
                        drDoc = m_dtInventorInfo.Rows(i)
                        GetApplicationText &= "　【地址或住址】" & clsUtil_CW.RepeatString("　", strLen - VB.Strings.Len("地址或住址")) & "　" & drDoc("INVENTOR_ADDRESS") & vbLf
                        GetApplicationText &= "　【名字】" & clsUtil_CW.RepeatString("　", strLen - VB.Strings.Len("名字")) & "　" & drDoc("INVENTOR") & vbLf
                    Next
                End If
            End If

            '出願人データ
            If Not m_dtApplicantInfo Is Nothing Then
                If m_dtApplicantInfo.Rows.Count = 0 Then
                    GetApplicationText &= "【" & hsDoc("APPLICANT") & "】" & vbLf
                    GetApplicationText &= "　【识别号】" & vbLf
                    GetApplicationText &= "　【地址或住址】" & vbLf
                    GetApplicationText &= "　【名字或称呼】" & vbLf
                Else
                    For i = 0 To m_dtApplicantInfo.Rows.Count - 1
                        GetApplicationText &= "【" & hsDoc("APPLICANT") & "】" & vbLf
                        drDoc = m_dtApplicantInfo.Rows(i)
                        ' Prefixing "" turns DBNull cells into empty strings before comparing,
                        ' here and throughout the rows.
                        temp = "" & drDoc("DISC_NO")
                        ' The width is chosen per row from the longest label that row will print.
                        ' It is ten when a foreign name is present, or when there is no ID and a
                        ' foreign address is present; otherwise it is five. The fax branch gives
                        ' the same width as the default branch.
                        If "" & drDoc("APPLICANT_NAME_FOREIGN") <> "" Then
                            strLen = Len("名字或称呼的原文记载")
                        ElseIf temp = "" AndAlso "" & drDoc("APPLICANT_ADDRESS_FOREIGN") <> "" Then
                            strLen = Len("地址或住址的原文记载")
                        ElseIf "" & drDoc("APPLICANT_FAX") <> "" Then
                            strLen = Len("地址或住址")
                        Else
                            strLen = Len("地址或住址")
                        End If

                        '識別番号
                        If temp <> "" Then
                            GetApplicationText &= "　【识别号】" & clsUtil_CW.RepeatString("　", strLen - Len("识别号")) & "　" & temp & vbLf
                        Else '識別番号がない場合、住所の記載
                            GetApplicationText &= "　【地址或住址】" & clsUtil_CW.RepeatString("　", strLen - VB.Strings.Len("地址或住址")) & "　" & drDoc("APPLICANT_ADDRESS") & vbLf
                            '住所（原文）
                            temp = "" & drDoc("APPLICANT_ADDRESS_FOREIGN")
                            If temp <> "" Then
                                GetApplicationText &= "　【地址或住址的原文记载】" & clsUtil_CW.RepeatString("　", strLen - VB.Strings.Len("地址或住址的原文记载")) & "　" & temp & vbLf
                            End If
                        End If
                        '名称
                        GetApplicationText &= "　【名字或称呼】" & clsUtil_CW.RepeatString("　", strLen - VB.Strings.Len("名字或称呼")) & "　" & drDoc("APPLICANT_NAME") & vbLf
                        '名称（原文）
                        temp = "" & drDoc("APPLICANT_NAME_FOREIGN")
                        If temp <> "" Then
                            GetApplicationText &= "　【名字或称呼的原文记载】" & clsUtil_CW.RepeatString("　", strLen - VB.Strings.Len("名字或称呼的原文记载")) & "　" & temp & vbLf
                        End If
                        '代表者
                        If ConvStrToBln("" & drDoc("IS_COMPANY")) Then
                            If "" & drDoc("PRESIDENT") <> "" Then GetApplicationText &= "　【代表】" & clsUtil_CW.RepeatString("　", strLen - VB.Strings.Len("代表")) & "　" & drDoc("PRESIDENT") & vbLf
                        End If
                        '国籍
                        temp = "" & drDoc("COUNTRY")
                        If temp <> "" Then GetApplicationText &= "　【国籍】" & clsUtil_CW.RepeatString("　", strLen - Len("国籍")) & "　" & temp & vbLf
                        '电话号
                        temp = "" & drDoc("APPLICANT_TEL")
                        If temp <> "" Then GetApplicationText &= "　【电话号】" & clsUtil_CW.RepeatString("　", strLen - Len("电话号")) & "　" & temp & vbLf
                        '传真号
                        temp = "" & drDoc("APPLICANT_FAX")
                        If temp <> "" Then GetApplicationText &= "　【传真号】" & clsUtil_CW.RepeatString("　", strLen - Len("传真号")) & "　" & temp & vbLf
                    Next
                End If
            End If

            '代理人データ
            If Not m_dtAgentInfo Is Nothing AndAlso m_dtAgentInfo.Rows.Count > 0 Then

                ' The sort runs before the loop because rows are emitted in their current table
                ' order.
                Call SortdtAgentInfoTable() '先按照委任状的顺序排列
                For i = 0 To m_dtAgentInfo.Rows.Count - 1
                    drDoc = m_dtAgentInfo.Rows(i)
                    ' The flag only chooses which document-name key titles the agent block.
                    If ConvStrToBln(drDoc("IS_APPOINT")) Then
                        temp = "AGENT_APPOINT"
                    Else
                        temp = "AGENT"
                    End If

                    GetApplicationText &= "【" & hsDoc(temp) & "】" & vbLf

                    '識別番号
                    temp = "" & drDoc("DISC_NO")
                    ' Both branches give width five, so agent labels always pad to five
                    ' characters.
                    If "" & drDoc("AGENT_FAX") <> "" Then
                        strLen = Len("地址或住址")
                    Else
                        strLen = Len("地址或住址")
                    End If
                    If temp <> "" Then
                        GetApplicationText &= "　【识别号】" & clsUtil_CW.RepeatString("　", strLen - Len("识别号")) & "　" & temp & vbLf
                    Else
                        '住所
                        GetApplicationText &= "　【地址或住址】" & clsUtil_CW.RepeatString("　", strLen - VB.Strings.Len("地址或住址")) & "　" & drDoc("AGENT_ADDRESS") & vbLf
                    End If
                    '代理人の種類
                    Select Case "" & drDoc("AGENT_TYPE")
                        Case "LOWYER"
                            temp = "律师"
                        Case "PAT_LOWYER"
                            temp = "专利代理人"
                        Case Else
                            temp = ""
                    End Select
                    If temp <> "" Then GetApplicationText &= "　【" & temp & "】" & vbLf
                    '姓名（代理人の名称）
                    GetApplicationText &= "　【姓名或名称】" & clsUtil_CW.RepeatString("　", strLen - VB.Strings.Len("姓名或名称")) & "　" & drDoc("AGENT_NAME") & vbLf

                    ' A representative is printed only for agents with no type code.
                    If "" & drDoc("AGENT_TYPE") = "" AndAlso "" & drDoc("PRESIDENT") <> "" Then
                        GetApplicationText &= "　【代表】" & clsUtil_CW.RepeatString("　", strLen - VB.Strings.Len("代表")) & "　" & drDoc("PRESIDENT") & vbLf
                    End If
                    '电话号
                    temp = "" & drDoc("AGENT_TEL")
                    If temp <> "" Then GetApplicationText &= "　【电话号】" & clsUtil_CW.RepeatString("　", strLen - Len("电话号")) & "　" & temp & vbLf
                    '传真号
                    temp = "" & drDoc("AGENT_FAX")
                    If temp <> "" Then GetApplicationText &= "　【传真号】" & clsUtil_CW.RepeatString("　", strLen - Len("传真号")) & "　" & temp & vbLf
                    '联系信息
                    temp = "" & drDoc("AGENT_CONTACT_INFO")
                    If temp <> "" Then GetApplicationText &= "　【联系地址】" & clsUtil_CW.RepeatString("　", strLen - Len("联系地址")) & "　" & temp & vbLf
                Next
            End If

            '優先権の主張
            If Not m_dtPriority_Paris Is Nothing AndAlso m_dtPriority_Paris.Rows.Count > 0 Then
                For i = 0 To m_dtPriority_Paris.Rows.Count - 1
                    GetApplicationText &= "【" & hsDoc("PRIORITY_PARIS") & "】" & vbLf
                    drDoc = m_dtPriority_Paris.Rows(i)

                    ' The width is the longest optional label present in the row. A certificate
                    ' country gives 14, which also covers the 11-character offer number label.
                    ' Otherwise the offer number gives 11. Otherwise the width is 3, so 【国名】 gets
                    ' one padding space.
                    If "" & drDoc("OFFER_CERTIFICATE") <> "" Then
                        strLen = Len("优先权证明文件提供国（机关)")
                    ElseIf "" & drDoc("APPLICATION_NO_OFFER") <> "" Then
                        strLen = Len("提供国（机关）的申请号")
                    Else
                        strLen = Len("申请号")
                    End If
                    '国名
                    GetApplicationText &= "　【国名】" & clsUtil_CW.RepeatString("　", strLen - VB.Strings.Len("国名")) & "　" & drDoc("COUNTRY_NAME") & vbLf

                    '出願日
                    GetApplicationText &= "　【申请日】" & clsUtil_CW.RepeatString("　", strLen - VB.Strings.Len("申请日")) & "　" & clsUtil_CW.GetFormatDate(drDoc("APPLICATION_DATE"), "yyyy年M月d日", True, False) & vbLf
                    '出願番号
                    temp = "" & drDoc("APPLICATION_NO")
                    If temp <> "" Then GetApplicationText &= "　【申请号】" & clsUtil_CW.RepeatString("　", strLen - VB.Strings.Len("申请号")) & "　" & temp & vbLf
                    '証明文件提供国
                    temp = "" & drDoc("OFFER_CERTIFICATE")
                    If temp <> "" Then GetApplicationText &= "　【优先权证明文件提供国（机关)】" & clsUtil_CW.RepeatString("　", strLen - VB.Strings.Len("优先权证明文件提供国（机关)")) & "　" & temp & vbLf
                    '所提供国（机关）的申请号
                    temp = "" & drDoc("APPLICATION_NO_OFFER")
                    If temp <> "" Then GetApplicationText &= "　【提供国（机关）的申请号】" & clsUtil_CW.RepeatString("　", strLen - VB.Strings.Len("提供国（机关）的申请号")) & "　" & temp & vbLf
                Next
            End If

            'PCT優先権の主張
            If Not m_dtPriority Is Nothing AndAlso m_dtPriority.Rows.Count > 0 Then
                For i = 0 To m_dtPriority.Rows.Count - 1
                    GetApplicationText &= "【" & hsDoc("PRIORITY") & "】" & vbLf
                    drDoc = m_dtPriority.Rows(i)
                    ' PCT rows use the five-character 国际申请号 label. Domestic rows use the
                    ' three-character 申请号 label.
                    Dim bPct As Boolean = ConvStrToBln(drDoc("IS_PCT"))
                    If bPct Then
                        strLen = Len("国际申请号")
                    Else
                        strLen = Len("申请号")
                    End If
                    Dim strAppNo As String = "" & drDoc("APPLICATION_NO")
                    ' A PCT row prints its number line even when the number is empty.
                    If strAppNo <> "" OrElse bPct Then
                        Dim templeHead As String
                        If bPct Then
                            templeHead = "国际申请号"
                        Else
                            templeHead = "申请号"
                        End If
                        GetApplicationText &= "　【" & templeHead & "】" & clsUtil_CW.RepeatString("　", strLen - VB.Strings.Len(templeHead)) & "　" & strAppNo & vbLf
                    End If

                    Dim strOpinion As String
                    temp = "" & drDoc("APPLICATION_DATE")
                    ' The date line is skipped only for a domestic row that has a number but no
                    ' date. A PCT row in that state still prints a date line, built from the empty
                    ' date. A row with a date, or with no number, always prints it.
                    If temp <> "" OrElse strAppNo = "" Then '出願日
                    ElseIf Not bPct Then
                        GoTo PrintApplicationDate
                    End If
                    strOpinion = clsUtil_CW.GetFormatDate(temp, "ggy年M月d日", True, True)
                    '既存のデータは「○年○月○日提出的」となる、新しく入力したのデータ場合、「提出的」は含まない。
                    If Not bPct AndAlso strAppNo = "" Then
                        drs = m_dtDocName.Select("ID  " & ConvSQLChar_WhereEqual("APPLICATION", False) & " AND IS_TOKKYO  " & ConvSQLChar_WhereEqual(drDoc("IS_TOKKYO"), False))
                        If drs.Length > 0 Then
                            strOpinion &= "提出的" & drs(0)("NAME")
                        End If
                    End If

                    GetApplicationText &= "　【申请日】" & clsUtil_CW.RepeatString("　", strLen - VB.Strings.Len("申请日")) & "　" & strOpinion & vbLf

' The reference-number line below runs for every row, whether or not the date was skipped.
PrintApplicationDate:
                    '整理番号
                    temp = "" & drDoc("SEIRI_NO")
                    ' The reference number is shown only for domestic rows with no application
                    ' number.
                    If temp <> "" AndAlso strAppNo = "" AndAlso Not bPct Then
                        GetApplicationText &= "　【整理号】" & clsUtil_CW.RepeatString("　", strLen - VB.Strings.Len("整理号")) & "　" & temp & vbLf
                    End If
                Next
            End If

            '手数料に関する情報
            If (Not blnIsTokkyo) Then '実用の場合、納付年分の指定
                temp = "3"
                If temp = "" Then temp = "　"
                GetApplicationText &= "【缴纳年份】" & "　" & GetStringFormat("从第1年份到第{0}年份", temp) & vbLf
            End If

            'PAYMENTから情報を抽出する
            drs = m_dtFeePayment.Select("ID " & ConvSQLChar_WhereEqual(m_strFeePaymentType, False))
            If drs.Length > 0 AndAlso ConvStrToBln(drs(0)("SHOW_FEE_INFO")) Then
                GetApplicationText &= "【手续费的显示】" & vbLf
                temp = "【" & drs(0)("ACCOUNT_NAME") & "】"
                Dim HeadStringLength As Integer
                ' Here the width includes the brackets. It is the larger of the account label and
                ' 【缴纳金额】 (6) when the amount is shown. For example, an account label of 8
                ' characters pads the amount line by 2.
                HeadStringLength = VB.Strings.Len(temp)
                Dim strPryFeeTemp As String 'strPryFeeTempは優先金額のタイトル
                If ConvStrToBln(drs(0)("SHOW_FEE")) Then '優先金額を印字する場合
                    strPryFeeTemp = "【缴纳金额】"
                    If HeadStringLength < VB.Strings.Len(strPryFeeTemp) Then HeadStringLength = VB.Strings.Len(strPryFeeTemp)
                Else '優先金額を印字しない場合
                    strPryFeeTemp = ""
                End If
                GetApplicationText &= "　" & temp & clsUtil_CW.RepeatString("　", HeadStringLength - VB.Strings.Len(temp)) & "　" & m_strFeeAccountNo & vbLf
                '優先金額
                If strPryFeeTemp <> "" Then
                    ' The amount comes from CalcFee, using the same Tokkyo flag and claim count
                    ' passed to this method.
                    GetApplicationText &= "　" & strPryFeeTemp & clsUtil_CW.RepeatString("　", HeadStringLength - VB.Strings.Len(strPryFeeTemp)) & "　" & CalcFee(blnIsTokkyo, intClaimCnt, False) & vbLf
                End If
            End If

            '提出物件目録
            GetApplicationText &= "【提交物件目录】" & vbLf
            ' Item names are padded to the length of the claims document name, so the count "１"
            ' lines up. Specification, claims and summary are always listed; the figure item is
            ' listed only when blnExistFigure is True.
            strLen = VB.Strings.Len(hsDoc("CLAIM"))
            GetApplicationText &= "　【物件名】" & "　" & hsDoc("SPECIFICATION") & clsUtil_CW.RepeatString("　", strLen - VB.Strings.Len(hsDoc("SPECIFICATION"))) & "　" & "１" & vbLf
            GetApplicationText &= "　【物件名】" & "　" & hsDoc("CLAIM") & clsUtil_CW.RepeatString("　", strLen - VB.Strings.Len(hsDoc("CLAIM"))) & "　" & "１" & vbLf
            GetApplicationText &= "　【物件名】" & "　" & hsDoc("SUMMARY") & clsUtil_CW.RepeatString("　", strLen - VB.Strings.Len(hsDoc("SUMMARY"))) & "　" & "１" & vbLf

            If blnExistFigure Then
                GetApplicationText &= "　【物件名】" & "　" & hsDoc("FIGURE") & clsUtil_CW.RepeatString("　", strLen - VB.Strings.Len(hsDoc("FIGURE"))) & "　" & "１" & vbLf
            End If

            '総委任状番号
            temp = clsUtil_CW.ConvCrLfToLf(m_strLetterNos)
            ' After CRLF is normalised to LF, each non-blank line becomes one letter-number entry.
            ' The line is written untrimmed.
            Dim strNo() As String = VB.Strings.Split(temp, vbLf)
            For Each sNo As String In strNo
                If VB.Strings.Trim(sNo) <> "" Then
                    GetApplicationText &= "　【总委托书号】" & "　" & sNo & vbLf
                End If
            Next

            '改行は除去する

            GetApplicationText = "" & GetApplicationText
            ' Removes all trailing whitespace, including the final vbLf and any trailing
            ' full-width spaces, since .NET's \s matches Unicode spaces. For example, "…１" & vbLf
            ' ends as "…１".
            GetApplicationText = Regex.Replace(GetApplicationText, "\s+$", "")
        End Function

    End Class

#End Region

End Class

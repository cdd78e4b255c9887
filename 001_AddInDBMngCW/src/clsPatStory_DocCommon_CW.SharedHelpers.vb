' Shared helpers for patent document text: converting "第" ordinals between Chinese and Arabic
' digits, masking reserved numbered references with full-width spaces, tidying HTML paragraphs,
' checking and exporting document images, parsing image numbers and building replacement pairs.
' Title checks and the patent/utility-model keyword classification combine flags into a
' TOKU_JITSU_TYPE. Several methods read the shared keyword tables m_dtDocKeyword and m_dtDocName.
' GetDocItemNameHash rebuilds the name hash tables from them and then clears
' m_blnEmptyDocItemNameHash.
Imports System.Drawing.Imaging
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports System.IO
Imports System.Environment
Imports Ionic.Zip

Partial Public Class clsPatStory_DocCommon_CW

    Private Shared Function ConvCCharNoToArabic(ByVal strText As String) As String
        Dim strOld As String
        Dim lst As List(Of KeyValuePair(Of String, String))
        strOld = strText
        ' Only "第" followed by a single numeral is rewritten, so "第三章" becomes "第3章" but "第十二"
        ' becomes "第10二".
        lst = GetArabicCCharPair()
        For Each kvp As KeyValuePair(Of String, String) In lst
            strText = Replace(strText, "第" & kvp.Key, "第" & kvp.Value)
        Next
        Return strText
    End Function
    Private Shared Function ConvArabicNoToCChar(ByVal strText As String) As String
        Dim strOld As String
        Dim lst As List(Of KeyValuePair(Of String, String))
        strOld = strText
        ' The pair list starts at 十/10, so "第10" is converted before "第1" can turn it into "第一0".
        lst = GetArabicCCharPair()
        For Each kvp As KeyValuePair(Of String, String) In lst
            strText = Replace(strText, "第" & kvp.Value, "第" & kvp.Key, 1, -1, CompareMethod.Text)
        Next
        Return strText
    End Function
    Private Shared Function GetArabicCCharPair() As List(Of KeyValuePair(Of String, String))
        Dim lst As New List(Of KeyValuePair(Of String, String))
        ' The order matters to ConvArabicNoToCChar: the two-digit "10" must come before "1".
        lst.Add(New KeyValuePair(Of String, String)("十", "10"))
        lst.Add(New KeyValuePair(Of String, String)("九", "9"))
        lst.Add(New KeyValuePair(Of String, String)("八", "8"))
        lst.Add(New KeyValuePair(Of String, String)("七", "7"))
        lst.Add(New KeyValuePair(Of String, String)("六", "6"))
        lst.Add(New KeyValuePair(Of String, String)("五", "5"))
        lst.Add(New KeyValuePair(Of String, String)("四", "4"))
        lst.Add(New KeyValuePair(Of String, String)("三", "3"))
        lst.Add(New KeyValuePair(Of String, String)("二", "2"))
        lst.Add(New KeyValuePair(Of String, String)("一", "1"))
        Return lst
    End Function
    ''' <summary>
    ''' Returns True only when both subscripts are in the same class (single digit 1-9, single
    ''' uppercase or single lowercase letter) and the first sorts before the second. For example
    ''' "1","2" gives True, "a","B" gives False. A first value outside these classes skips the class
    ''' test and is compared directly.
    ''' </summary>
    Private Shared Function ReratedSubScript(strSubScript1 As String, strSubScript2 As String) As Boolean
        If Regex.IsMatch("" & strSubScript1, "^[1-9]$") Then
            If Regex.IsMatch("" & strSubScript2, "^[1-9]$") = False Then
                Return False
            End If
        ElseIf Regex.IsMatch("" & strSubScript1, "^[A-Z]$") Then
            If Regex.IsMatch("" & strSubScript2, "^[A-Z]$") = False Then
                Return False
            End If
        ElseIf Regex.IsMatch("" & strSubScript1, "^[a-z]$") Then
            If Regex.IsMatch("" & strSubScript2, "^[a-z]$") = False Then
                Return False
            End If
        End If
        Return strSubScript1 < strSubScript2
    End Function
    Public Shared Function ReplaceReservedNumWordToWideSpace(ByVal strText As String) As String
        Dim arrFuncList As New List(Of String)
        Dim arrTargetList As New List(Of String)
        Dim arrNamesReservedKeyword As Data.DataRow()
        Dim intIndex As Integer
        Dim intPos As Integer
        Dim g As MatchCollection
        Dim m As Match
        Dim strSearch As String
        Dim strBefore As String
        Dim r As String
        Dim strPatern As String
        Dim strText1 As String
        Dim strText2 As String

        ' strText1 collects the marker insertions and the date masking. strText2 then carries the
        ' remaining masking passes.
        strText1 = strText

        '漢字・カタカナに続く「图」「表」「化」「数」の直後に半角数字がある場合、区切り文字列を挿入する
        arrFuncList.Clear()
        arrFuncList.Add("图")
        arrFuncList.Add("表")
        arrFuncList.Add("化")
        arrFuncList.Add("数")
        ' A CJK or katakana run followed by 图/表/化/数 and digits is usually an ordinary word like
        ' "变化1". The marker inserted before the digits stops the keyword pattern below from
        ' masking it.
        strSearch = "(?<BEFORE>[\p{IsKatakana}\p{IsCJKUnifiedIdeographs}]+)(?<TARGET>[图表化数])(?<AFTER>\d+)"
        g = Regex.Matches("" & strText, strSearch)
        For Each m In g
            strBefore = m.Groups("BEFORE").Value
            ' A run ending in 到, ・ or … is kept as a real reference, for example the "到图3" in
            ' "图1到图3", so no marker is inserted.
            If Regex.IsMatch("" & strBefore, "(到|[・…])$") = False Then
                ' Replace rewrites every occurrence of the matched text, not only this match.
                strText1 = Replace(strText1, m.Value, strBefore & m.Groups("TARGET").Value & "＃＆＠＆＄＃" & m.Groups("AFTER").Value)
            End If
        Next

        '半角数字に「年」「月」「日」「时」「分」「秒」が続いている場合、全角スペースに置き換える
        arrFuncList.Clear()
        arrFuncList.Add("年")
        arrFuncList.Add("月")
        arrFuncList.Add("日")
        arrFuncList.Add("时")
        arrFuncList.Add("分")
        arrFuncList.Add("秒")
        arrFuncList = arrFuncList.OrderByDescending(Function(val) val.Length).ToList()
        r = ""
        For Each strVal As String In arrFuncList
            If r <> "" Then
                r &= "|"
            End If
            r &= strVal
        Next
        ' For example "2006年" becomes five full-width spaces.
        r = "\d+(" & r & ")"
        strText1 = Regex.Replace("" & strText1, r, AddressOf GetWideSpaceByMatchLength)

        '検索対象キーワードを取得する
        arrFuncList.Clear()
        arrFuncList.Add("图")
        arrFuncList.Add("表")
        arrFuncList.Add("化")
        arrFuncList.Add("数")
        arrFuncList.Add("公式")
        arrFuncList.Add("数式")
        arrFuncList.Add("公式")
        arrFuncList.Add("化学式")
        arrFuncList.Add("权利要求")
        arrFuncList.Add("【")
        arrFuncList.Add("专利文献")
        arrFuncList.Add("非专利文献")
        arrFuncList.Add("实施方式")
        arrFuncList.Add("方式")
        arrFuncList.Add("号")
        arrFuncList.Add("下记")
        arrFuncList.Add("以下")
        arrFuncList.Add("条件")
        arrFuncList.Add("例")
        arrFuncList.Add("式")
        arrFuncList.Add("第")
        ' Further keyword prefixes come from table rows whose KEYWORD contains the "{0}"
        ' placeholder. The text before the placeholder is taken with 【】 removed, and it must be
        ' non-empty (intPos > 1).
        arrNamesReservedKeyword = modAddInDBMng_StartUpCW.m_dtDocKeyword.Select("KEYWORD LIKE '%" & clsUtil_CW.ConvEscSingleQuot("{0}") & "%'")
        For intIndex = 0 To arrNamesReservedKeyword.Length - 1
            strText2 = "" & arrNamesReservedKeyword(intIndex)("KEYWORD")
            strText2 = Replace(strText2, "【", "")
            strText2 = Replace(strText2, "】", "")
            intPos = InStr(strText2, "{0}")
            If intPos > 1 Then
                strText2 = Left(strText2, intPos - 1)
                If strText2 <> "第" AndAlso arrFuncList.Contains(strText2) = False Then
                    arrFuncList.Add(strText2)
                End If
            End If
        Next

        ' Longest-first ordering makes the alternation try the longest keyword at a given position
        ' first.
        arrFuncList = arrFuncList.OrderByDescending(Function(val) val.Length).ToList()

        '機能キーワードの後に続く番号を検索する
        r = ""
        For Each strVal As String In arrFuncList
            If r <> "" Then
                r &= "|"
            End If
            ' Escaped because table keywords may contain regex metacharacters.
            r &= Regex.Escape(strVal)
        Next
        r = "" & "(" & r & ")[ 　]*"

        '番号を連結する接続詞リストを取得する
        arrTargetList.Clear()
        arrTargetList.Add("或")
        arrTargetList.Add("以及")
        arrTargetList.Add("或是")
        arrTargetList.Add("例如")
        arrTargetList.Add("从")
        arrTargetList.Add("到")
        arrTargetList.Add("～")
        arrTargetList.Add("、")
        arrTargetList.Add(",")
        arrTargetList.Add("，")
        arrTargetList.Add("・")
        arrTargetList = arrTargetList.OrderByDescending(Function(val) val.Length).ToList()
        strPatern = ""
        For Each strVal As String In arrTargetList
            If strPatern <> "" Then
                strPatern &= "|"
            End If
            strPatern &= strVal
        Next

        ' A keyword, optional half- or full-width spaces, a number or parenthesized number, then
        ' any chain of connector plus number. For example "权利要求1或2" is six characters and becomes
        ' six full-width spaces. "图1、图2" is masked as two separate matches, because the connector
        ' must be followed directly by a number.
        r &= "([\(（]\d+[\)）]|\d+)((" & strPatern & ")([\(（]\d+[\)）]|\d+))*"
        strText2 = Regex.Replace("" & strText1, r, AddressOf GetWideSpaceByMatchLength)

        '「5对6」のような表記は数式の可能性が高いので、全角スペースに置き換える
        r = "\d+对\d+"
        strText2 = Regex.Replace("" & strText2, r, AddressOf GetWideSpaceByMatchLength)

        '特开2006-519876　等の表示を全角スペースに置換する
        arrFuncList.Clear()
        arrFuncList.Add("特开")
        arrFuncList.Add("实开")
        arrFuncList.Add("特愿")
        arrFuncList.Add("实愿")
        arrFuncList.Add("特表")
        arrFuncList.Add("实表")
        arrFuncList.Add("特公")
        arrFuncList.Add("实公")
        arrFuncList.Add("再表")
        arrFuncList = arrFuncList.OrderByDescending(Function(val) val.Length).ToList()
        r = ""
        For Each strVal As String In arrFuncList
            If r <> "" Then
                r &= "|"
            End If
            r &= strVal
        Next
        ' Matches a publication prefix, an optional 昭/平 era, then digits and hyphens. For example
        ' "特开2006-519876" is masked entirely.
        r = "" & "(" & r & ")(昭|平)?[\d\-－]+"
        strText2 = Regex.Replace("" & strText2, r, AddressOf GetWideSpaceByMatchLength)

        '「Copyright」～「reserved.」の文字列を全角スペースで置き換える
        r = "(Copyright)[\d\s\w]*(reserved\.)"
        ' Case-sensitive, and the text between the two words may contain only digits, whitespace
        ' and word characters.
        strText2 = Regex.Replace("" & strText2, r, AddressOf GetWideSpaceByMatchLength)

        '挿入した区切り文字列を取り除いた文字列を返す
        Return Replace(strText2, "＃＆＠＆＄＃", "")

    End Function

    ''' <summary>
    ''' Used as the MatchEvaluator for every masking pass: one full-width space per matched
    ''' character.
    ''' </summary>
    Public Shared Function GetWideSpaceByMatchLength(m As Match) As String
        Return clsUtil_CW.RepeatString("　", m.Length)
    End Function
    ''' <summary>
    ''' An empty list is False and two or more images count as present without inspection. A single
    ''' entry counts only if it is a Figure with text or its temp file exists.
    ''' </summary>
    Public Shared Function ExistDocImageInList(lst As List(Of DocDataImage)) As Boolean
        Select Case lst.Count
            Case 0
                Return False
            Case 1
                Dim img As ImageInfo
                img = lst(0).Image
                If img IsNot Nothing Then
                    If img.ImageType = clsPatStory_Common_CW_BL.IMAGE_TYPE.Figure AndAlso img.Text <> "" Then
                        Return True
                    End If
                    If img.TempFile IsNot Nothing Then
                        If img.TempFile.ExistTempFile = True Then
                            Return True
                        End If
                    End If
                End If
                Return False
            Case Else
                Return True
        End Select
    End Function
    ''' <summary>
    ''' Returns silently when there is no image or the dialog is cancelled. The suggested file name
    ''' is the image type name followed by the image number.
    ''' </summary>
    Public Shared Sub SaveImageFile(docImg As DocDataImage, Optional blnExecPaint As Boolean = True)
        Dim imgFormat As ImageFormat
        Dim bm As Bitmap
        Dim img As ImageInfo
        Dim f As clsUtil_CW.TempFile
        Dim strFilePath As String
        Dim psi As ProcessStartInfo

        If docImg Is Nothing Then
            Exit Sub
        End If
        If docImg.ExistImage = False Then
            Exit Sub
        End If
        img = docImg.Image
        f = img.TempFile
        Using sv As New SaveFileDialog()
            sv.FileName = clsPatStory_Common_CW_BL.GetImageName(img.ImageType, False) & docImg.ImageNo
            sv.Filter = "GIF文件(*.gif)|*.gif|PNG文件(*.png)|*.png|JPEG文件(*.jpg)|*.jpg;*.jpeg|位图文件(*.bmp)|*.bmp"
            sv.FilterIndex = 1
            If sv.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
            strFilePath = sv.FileName
        End Using
        ' The format follows the chosen extension, and any extension not listed is saved as BMP.
        Select Case LCase(Path.GetExtension(strFilePath))
            Case ".gif"
                imgFormat = Drawing.Imaging.ImageFormat.Gif
            Case ".png"
                imgFormat = Drawing.Imaging.ImageFormat.Png
            Case ".jpg", ".jpeg"
                imgFormat = Drawing.Imaging.ImageFormat.Jpeg
            Case Else
                imgFormat = Drawing.Imaging.ImageFormat.Bmp
        End Select
        ' The source is the image's temp file. Disposing in Finally releases the loaded bitmap
        ' even if Save throws.
        bm = New Bitmap(f.FileName)
        Try
            bm.Save(strFilePath, imgFormat)
        Finally
            bm.Dispose()
        End Try
        If blnExecPaint = True Then
            psi = New ProcessStartInfo("MsPaint.exe")
            psi.WindowStyle = ProcessWindowStyle.Normal
            ' The path is quoted so Paint receives it as one argument even when it contains
            ' spaces.
            psi.Arguments = """" & strFilePath & """"
            Process.Start(psi)
        End If

    End Sub
    ''' <summary>
    ''' Splits a leading run of digits from the rest. For example "12a" returns 12 with suffix "a",
    ''' and "a1" returns 0 with suffix "a1". Digits too large for Integer also return 0, with the
    ''' whole string as suffix.
    ''' </summary>
    Public Shared Function GetNumPartOfImageNo(strNo As String, Optional ByRef strSuffix As String = "") As Integer
        Dim intNum As Integer
        Dim g As Match
        Dim strNumPart As String

        intNum = 0
        g = Regex.Match("" & strNo, "^\d+")
        If g.Success = True Then
            strNumPart = g.Value
            If Integer.TryParse(strNumPart, intNum) Then
                strSuffix = Mid(strNo, g.Length + 1)
            Else
                intNum = 0
                strSuffix = strNo
            End If
        Else
            strSuffix = strNo
        End If
        Return intNum
    End Function
    Public Shared Function GetReplTargetList(strText As String, strOrg As String, strRep As String) As List(Of KeyValuePair(Of String, String))
        Dim kvp As KeyValuePair(Of String, String)
        Dim m As Match
        Dim intIndex As Integer
        Dim g As MatchCollection
        Dim strPatern As String
        Dim m2 As Match
        Dim strAfter As String
        Dim strBefore As String

        GetReplTargetList = New List(Of KeyValuePair(Of String, String))
        ' Only the first "】" followed by a character is used. A "】" at the end of strOrg, or none
        ' at all, takes the Else branch and gives the single pair (strOrg, strRep).
        m = Regex.Match("" & strOrg, "】.")
        If m.Success Then
            ' m.Index is zero-based, so Left(strOrg, intIndex) ends with "】" and Mid from intIndex
            ' + 1 is everything after it.
            intIndex = m.Index + 1
            strPatern = "" _
                      & Regex.Escape("" & Left(strOrg, intIndex)) _
                      & "(\s*)" _
                      & Regex.Escape("" & Mid(strOrg, intIndex + 1))
            ' The pattern lets any whitespace follow that "】" in the text. For example with strOrg
            ' "【图1】图像", the text "【图1】  图像" matches with group 1 = "  ".
            g = Regex.Matches("" & strText, strPatern)
            For Each m2 In g
                strBefore = m2.Value
                ' The captured whitespace is inserted after every "】" in strRep, so the
                ' replacement keeps the text's original spacing. No match yields an empty list.
                strAfter = Replace(strRep, "】", "】" & m2.Groups(1).Value)
                GetReplTargetList.Add(New KeyValuePair(Of String, String)(strBefore, strAfter))
            Next
        Else
            GetReplTargetList.Add(New KeyValuePair(Of String, String)(strOrg, strRep))
        End If
    End Function
    ''' <summary>
    ''' Adds a NotWrite warning when the title does not begin, after optional whitespace, with
    ''' "【文件名】". Otherwise it looks for a keyword row whose KEYWORD equals the whole title. A row
    ''' with a non-empty IS_TOKKYO adds a Mixed warning carrying that flag as a boolean. Titles not
    ''' in the table add nothing.
    ''' </summary>
    Public Shared Sub AvailableDocTitle(strDocID As String, strDocTitle As String, dtc As DataCheck)
        Dim dr As Data.DataRow
        Dim strIsTokkyo As String

        If dtc Is Nothing Then
            Exit Sub
        End If
        If Regex.IsMatch("" & strDocTitle, "^\s*【文件名】") = False Then
            dtc.AddWarn(strDocID, "TITLE", "【文件名】", DataCheckWarn.CHECK_TYPE.Usage, DataCheckWarn.MEDIUM_TYPE.Warn, DataCheckWarn.WARN_TYPE.NotWrite, clsUtil_CW.GetStringFormat("项""{0}""尚未描述。", New String() {"【文件名】"}), Nothing, Nothing, False)
            Exit Sub
        End If
        dr = (From dr1 As Data.DataRow In modAddInDBMng_StartUpCW.m_dtDocKeyword.Rows Where "" & dr1("KEYWORD") = strDocTitle).FirstOrDefault
        If dr IsNot Nothing Then
            strIsTokkyo = "" & dr("IS_TOKKYO")
            If strIsTokkyo <> "" Then
                dtc.AddWarn(strDocID, "TITLE", "【文件名】", DataCheckWarn.CHECK_TYPE.Usage, DataCheckWarn.MEDIUM_TYPE.Warn, DataCheckWarn.WARN_TYPE.Mixed, clsUtil_CW.GetStringFormat("专利/实用新型中混合有固有语句。 " & vbCrLf & """{0}""", New String() {strDocTitle}), strDocTitle, Nothing, clsUtil_CW.ConvStrToBln(strIsTokkyo))
            End If
        End If
    End Sub
    ''' <summary>
    ''' None is neutral and yields the other value, and equal values pass through. Any two different
    ''' non-None values, for example TokkyoOnly and JitsuyoOnly, or Mixed and TokkyoOnly, give
    ''' Mixed.
    ''' </summary>
    Public Shared Function MargeTokuJitsuType(typ1 As TOKU_JITSU_TYPE, typ2 As TOKU_JITSU_TYPE) As TOKU_JITSU_TYPE
        If typ1 = typ2 Then
            Return typ1
        End If
        If typ1 = TOKU_JITSU_TYPE.None Then
            Return typ2
        End If
        If typ2 = TOKU_JITSU_TYPE.None Then
            Return typ1
        End If
        Return TOKU_JITSU_TYPE.Mixed
    End Function
    Public Shared Function IsTokkyoType(typ As TOKU_JITSU_TYPE) As Boolean
        ' None is treated as patent, so only JitsuyoOnly and Mixed return False.
        If typ = TOKU_JITSU_TYPE.None OrElse typ = TOKU_JITSU_TYPE.TokkyoOnly Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Shared Function CheckTokuJitsuKeyWord(strDocID As String, strText As String) As TOKU_JITSU_TYPE
        Dim blnTokujitsuJouKey As Boolean
        Dim blnTokuJitsuKey As Boolean
        Dim typRet As TOKU_JITSU_TYPE

        ' Both keyword checks always run. True only gives TokkyoOnly, False only gives
        ' JitsuyoOnly, both give Mixed, and neither leaves None.
        typRet = TOKU_JITSU_TYPE.None
        blnTokujitsuJouKey = ExistTokujitsuKeyWord(strDocID, strText, True)
        blnTokuJitsuKey = ExistTokujitsuKeyWord(strDocID, strText, False)
        If blnTokujitsuJouKey = True Then
            If blnTokuJitsuKey Then
                typRet = TOKU_JITSU_TYPE.Mixed
            Else
                typRet = TOKU_JITSU_TYPE.TokkyoOnly
            End If
        Else
            If blnTokuJitsuKey Then
                typRet = TOKU_JITSU_TYPE.JitsuyoOnly
            End If
        End If
        Return typRet
    End Function
    Public Shared Function RemoveEmptyParagraph(ByVal strBody As String, Optional ByVal blnKeepOnePTag As Boolean = True)
        Dim strText As String
        strText = strBody
        ' The passes run in this order. First, paragraphs holding only br, &nbsp; or whitespace
        ' are dropped.
        strText = Regex.Replace("" & strText, "<p(\s+[^>]*)?>(<br(\s+[^>]*)?/?>|&nbsp;|\s)*</p(\s+[^>]*)?>", "", RegexOptions.IgnoreCase)
        ' Leading br, &nbsp; and whitespace after an opening p are dropped, and the tag becomes a
        ' bare "<p>". For example "<p class=x>&nbsp;<br/>text</p>" becomes "<p>text</p>".
        strText = Regex.Replace("" & strText, "<p(\s+[^>]*)?>((&nbsp;|\s)*<br(\s+[^>]*)?/?>)+", "<p>", RegexOptions.IgnoreCase)
        ' Trailing br runs before a closing p are removed. Whitespace left before the tag is
        ' handled by the next pass.
        strText = Regex.Replace("" & strText, "(<br(\s+[^>]*)?/?>(&nbsp;|\s)*)+</p(\s+[^>]*)?>", "</p>", RegexOptions.IgnoreCase)
        strText = Regex.Replace("" & strText, "(&nbsp;|\s)+</p(\s+[^>]*)?>", "</p>", RegexOptions.IgnoreCase)
        ' An all-blank result becomes one "<p>&nbsp;</p>" paragraph, or an empty string when
        ' blnKeepOnePTag is False.
        If clsUtil_CW.TrimMultiLine(strText) = "" Then
            If blnKeepOnePTag = True Then
                Return "<p>" & "&nbsp;" & "</p>"
            Else
                Return ""
            End If
        Else
            Return strText
        End If
    End Function

    ''' <summary>
    ''' Only the span tags themselves go, and their content stays. For example "&lt;span
    ''' style='x'&gt;A&lt;/span&gt;" becomes "A". A tag such as "&lt;spanx&gt;" is not matched.
    ''' </summary>
    Public Shared Function RemoveSpanTag(strHtml As String) As String
        Return Regex.Replace("" & strHtml, "</?span(\s+[^>]*)?>", "", RegexOptions.IgnoreCase)
    End Function
    Public Shared Function GetFigNos(strNos As String) As List(Of String)
        Dim arrString As List(Of String)

        ' Every "图" is removed. ListSignData then receives the list followed by a full-width space
        ' and "Dummy", split on line feeds and full-width spaces. Only entries it classifies as
        ' LIST_STRING are returned, ordered by SortKey.
        strNos = Replace(strNos, "图", "")
        GetFigNos = New List(Of String)
        Dim sdLst As New ListSignData(strNos & "　" & "Dummy", vbLf, "　", True)

        arrString = (From d As SignData In sdLst.List Where d.StringType = SignData.STRING_TYPE.LIST_STRING Order By d.SortKey Select CType(d, SignData).MainString).ToList
        Return arrString
    End Function
    Public Shared Function GetNameForSearch(ByVal strName As String) As String
        Dim strOld As String
        strOld = strName
        ' For example "▼ 图 1" becomes "图1".
        Return Regex.Replace("" & strName, "[▼▲\s]", "")
    End Function
    Private Shared Sub GetDocItemNameHash()
        GetDocItemNameHashSub(True, m_htDocName_T, m_htItemName_T)
        GetDocItemNameHashSub(False, m_htDocName_J, m_htItemName_J)
        ' The flag is cleared only after both the patent (True) and utility-model (False) table
        ' pairs have been rebuilt.
        m_blnEmptyDocItemNameHash = False
    End Sub
    Private Shared Sub GetDocItemNameHashSub(blnIsTokkyo As Boolean, ByRef htDocName As Hashtable, ByRef htItemName As Hashtable)
        Dim arrDocs As Data.DataRow()
        Dim i As Integer
        Dim strID As String
        Dim j As Integer
        Dim strName As String
        Dim k As Integer
        Dim s As String
        Dim arrNoReserveds As Data.DataRow()

        ' New tables are assigned through ByRef, so the caller's fields are replaced rather than
        ' merged.
        htDocName = New Hashtable
        htItemName = New Hashtable
        arrDocs = m_dtDocName.Select("IS_TOKKYO " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(blnIsTokkyo), False))
        For j = 0 To arrDocs.Length - 1
            strID = "" & arrDocs(j)("ID")
            ' The first NAME per ID wins. Later rows with the same ID are ignored because a
            ' missing key reads as "".
            If "" & htDocName(strID) = "" Then
                htDocName(strID) = "" & arrDocs(j)("NAME")
            End If
        Next
        ' IDs of doc-title keywords are collected into a NOT IN list, so titles never appear as
        ' item names.
        arrNoReserveds = m_dtDocKeyword.Select("IS_DOC_TITLE " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(True), False))
        s = " NOT IN ("
        For i = 0 To arrNoReserveds.Length - 1
            If i > 0 Then
                s &= ","
            End If
            s &= clsUtil_CW.ConvSQLChar("" & arrNoReserveds(i)("ID"))
        Next
        s &= ")"
        ' Item rows must have IS_TOKKYO blank or equal to the requested kind, IS_PCT blank or
        ' false, and IS_REGACY false.
        arrDocs = m_dtDocKeyword.Select("(IS_TOKKYO = ''  OR IS_TOKKYO " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(blnIsTokkyo), False) & ") AND (IS_PCT = ''  OR IS_PCT " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False) & ") AND IS_REGACY " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False) & " AND ID " & s)

        For k = 0 To arrDocs.Length - 1
            strID = "" & arrDocs(k)("ID")
            strName = "" & arrDocs(k)("KEYWORD")
            If strName <> "" Then
                strName = Replace(strName, "{0}", "")
                ' After "{0}" is removed, a keyword with text after its "】" is wrapped in 「」,
                ' while one ending in "】" is stored as is. A later row with the same ID overwrites
                ' the earlier one.
                If Regex.IsMatch("" & strName, "】[\s\S]+$") Then
                    strName = "「" & strName & "」"
                End If
                htItemName(strID) = strName
            End If
        Next
    End Sub
End Class

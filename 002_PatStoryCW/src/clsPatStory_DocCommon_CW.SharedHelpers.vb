' Shared text and data helpers for patent documents, mostly driven by regular expressions and by
' the shared keyword and document-name tables m_dtDocKeyword and m_dtDocName.
' ReplaceReservedNumWordToWideSpace blanks out numbers that belong to fixed expressions such as
' figure references, dates and publication numbers, using GetWideSpaceByMatchLength as its match
' evaluator. Other helpers tidy HTML paragraphs, split image and figure numbers, and save a
' document image through a save dialog. The TOKU_JITSU_TYPE helpers detect and merge keyword
' types. GetDocItemNameHash must run before the per-type name hashtables it fills are read.
Option Strict Off
Option Explicit On
Imports System.Text.RegularExpressions
Imports System.Drawing.Imaging

Partial Public Class clsPatStory_DocCommon_CW

    ''' <summary>
    ''' Replaces each "第" plus numeral with "第" plus digits, e.g. "第三" becomes "第3"; the pairs are
    ''' applied in list order, so "十" is handled before the single numerals.
    ''' </summary>
    Private Shared Function ConvCCharNoToArabic(ByVal strText As String) As String
        Dim strRetText As String = strText
        Dim lstPair As List(Of KeyValuePair(Of String, String)) = GetArabicCCharPair()
        For Each kv As KeyValuePair(Of String, String) In lstPair
            strRetText = Replace(strRetText, "第" & kv.Key, "第" & kv.Value, 1, -1, vbBinaryCompare)
        Next
        Return strRetText
    End Function

    ''' <summary>
    ''' Inverse of ConvCCharNoToArabic; because "10" is tried before "1", "第10" becomes "第十" rather
    ''' than "第一0".
    ''' </summary>
    Private Shared Function ConvArabicNoToCChar(ByVal strText As String) As String
        Dim strRetText As String = strText
        Dim lstPair As List(Of KeyValuePair(Of String, String)) = GetArabicCCharPair()
        For Each kv As KeyValuePair(Of String, String) In lstPair
            strRetText = Replace(strRetText, "第" & kv.Value, "第" & kv.Key, 1, -1, vbTextCompare)
        Next
        Return strRetText
    End Function

    ''' <summary>
    ''' Pairs are ordered from ten down to one; both converters depend on this order so that the
    ''' two-digit "10" is matched before "1".
    ''' </summary>
    Private Shared Function GetArabicCCharPair() As List(Of KeyValuePair(Of String, String))
        Dim lst As New List(Of KeyValuePair(Of String, String))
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
    ''' When the first subscript is a single digit, uppercase letter or lowercase letter, the second
    ''' must be of the same kind or the result is False; otherwise the two strings are simply
    ''' compared, e.g. ("1","2") gives True, ("A","b") gives False and ("a","c") gives True.
    ''' </summary>
    Private Shared Function ReratedSubScript(ByVal strSubScript1 As String, ByVal strSubScript2 As String) As Boolean

        If Regex.IsMatch("" & strSubScript1, "^[1-9]$") Then
            If Not Regex.IsMatch("" & strSubScript2, "^[1-9]$") Then Return False
        ElseIf Regex.IsMatch("" & strSubScript1, "^[A-Z]$") Then
            If Not Regex.IsMatch("" & strSubScript2, "^[A-Z]$") Then Return False
        ElseIf Regex.IsMatch("" & strSubScript1, "^[a-z]$") Then
            If Not Regex.IsMatch("" & strSubScript2, "^[a-z]$") Then Return False
        End If
        Return (strSubScript1 < strSubScript2)

    End Function

    ''' <summary>
    ''' Replaces numbers that belong to reserved expressions with one full-width space per
    ''' character, so a later numeric scan of the text no longer sees them; the passes run in a
    ''' fixed order, and each blanked span keeps its length.
    ''' </summary>
    Public Shared Function ReplaceReservedNumWordToWideSpace(ByVal strText As String) As String

        Dim drReservedNumWords As DataRow()
        Dim strReservedNumWord As String
        Dim ctr As Integer
        Dim intPos As Integer
        Dim colStrReservedNumWord As List(Of String) = New List(Of String)
        Dim colStrReservedWithNumWord As List(Of String) = New List(Of String)
        Dim mc As MatchCollection
        Dim strPattern As String
        Dim m As Match
        Dim strKei As String
        Dim strKeyword As String
        Dim strSep As String
        Dim strMatchText As String = strText

        colStrReservedNumWord.Clear()
        colStrReservedNumWord.Add("图")
        colStrReservedNumWord.Add("表")
        colStrReservedNumWord.Add("化")
        colStrReservedNumWord.Add("数")

        ' A katakana or ideograph run directly before 图/表/化/数 and digits, e.g. "结构图1", gets a
        ' marker inserted between the word and the number. The later reserved-word pass then
        ' cannot see "图" next to the digits, so such numbers survive; runs ending in 到, ・ or … are
        ' left alone so ranges still match.
        strPattern = "(?<BEFORE>[\p{IsKatakana}\p{IsCJKUnifiedIdeographs}]+)" &
            "(?<TARGET>[图表化数])(?<AFTER>\d+)"
        mc = Regex.Matches("" & strText, strPattern)
        For Each m In mc
            strKei = m.Groups("BEFORE").Value
            If Not Regex.IsMatch("" & strKei, "(到|[・…])$") Then
                strMatchText = Replace(strMatchText, m.Value, strKei & m.Groups("TARGET").Value & "＃＆＠＆＄＃" & m.Groups("AFTER").Value,
                                     1, -1, vbBinaryCompare)
            End If
        Next

        '年月日時分秒(時間表現)は、数値部を含めて全角化( * 2017.08.31)
        colStrReservedNumWord.Clear()
        colStrReservedNumWord.Add("年")
        colStrReservedNumWord.Add("月")
        colStrReservedNumWord.Add("日")
        colStrReservedNumWord.Add("时")
        colStrReservedNumWord.Add("分")
        colStrReservedNumWord.Add("秒")
        ' Longest words first so the regex alternation prefers the longer word; the resulting
        ' pattern blanks digits plus unit, e.g. "2017年" becomes five full-width spaces.
        colStrReservedNumWord = colStrReservedNumWord.OrderByDescending(
                                Function(item As String) item.Length).ToList()
        strPattern = ""
        For Each strReservedNumWord In colStrReservedNumWord
            If strPattern <> "" Then strPattern = strPattern & "|"
            strPattern = strPattern & strReservedNumWord
        Next
        strPattern = "\d+(" & strPattern & ")"
        strMatchText = Regex.Replace("" & strMatchText, strPattern, AddressOf GetWideSpaceByMatchLength)

        colStrReservedNumWord.Clear()
        colStrReservedNumWord.Add("图")
        colStrReservedNumWord.Add("表")
        colStrReservedNumWord.Add("化")
        colStrReservedNumWord.Add("数")
        colStrReservedNumWord.Add("公式")
        colStrReservedNumWord.Add("数式")
        colStrReservedNumWord.Add("公式")
        colStrReservedNumWord.Add("化学式")
        colStrReservedNumWord.Add("权利要求")
        colStrReservedNumWord.Add("【")
        colStrReservedNumWord.Add("专利文献")
        colStrReservedNumWord.Add("非专利文献")
        colStrReservedNumWord.Add("实施方式")
        colStrReservedNumWord.Add("方式")
        colStrReservedNumWord.Add("号")
        colStrReservedNumWord.Add("下记")
        colStrReservedNumWord.Add("以下")
        colStrReservedNumWord.Add("条件")
        colStrReservedNumWord.Add("例")
        colStrReservedNumWord.Add("式")
        colStrReservedNumWord.Add("第")

        ' Adds prefixes of keyword templates containing "{0}": brackets are removed and the text
        ' before "{0}" is kept, e.g. "【权利要求{0}】" yields "权利要求"; templates starting with "{0}"
        ' (intPos = 1), "第" and duplicates are skipped.
        drReservedNumWords = m_dtDocKeyword.Select("KEYWORD LIKE '%" &
                        clsUtil_CW.ConvEscSingleQuot("{0}") & "%'")
        For ctr = 0 To drReservedNumWords.Length - 1
            strKeyword = "" & drReservedNumWords(ctr)("KEYWORD")
            strKeyword = Replace(strKeyword, "【", "", 1, -1, CompareMethod.Binary)
            strKeyword = Replace(strKeyword, "】", "", 1, -1, CompareMethod.Binary)
            intPos = InStr(strKeyword, "{0}")
            If intPos > 1 Then
                strKeyword = Left(strKeyword, intPos - 1)
                If strKeyword <> "第" AndAlso Not colStrReservedNumWord.Contains(strKeyword) Then
                    colStrReservedNumWord.Add(strKeyword)
                End If
            End If
        Next ctr

        ' Sorting by length matters here, e.g. "非专利文献" must be tried before "专利文献" and "化学式"
        ' before "式", or the shorter word would win the alternation.
        colStrReservedNumWord = colStrReservedNumWord.OrderByDescending(
                                Function(item As String) item.Length).ToList()

        strPattern = ""
        For Each strReservedNumWord In colStrReservedNumWord
            If strPattern <> "" Then strPattern = strPattern & "|"
            strPattern = strPattern & Regex.Escape(strReservedNumWord)
        Next
        ' Reserved word, optional half- or full-width spaces, then the number part appended below.
        strPattern = "(" & strPattern & ")[ 　]*"

        '数値接続詞：或は以下（「数値接続詞」参照）
        colStrReservedWithNumWord.Clear()
        colStrReservedWithNumWord.Add("或")
        colStrReservedWithNumWord.Add("以及")
        colStrReservedWithNumWord.Add("或是")
        colStrReservedWithNumWord.Add("例如")
        colStrReservedWithNumWord.Add("从")
        colStrReservedWithNumWord.Add("到")
        colStrReservedWithNumWord.Add("～")
        colStrReservedWithNumWord.Add("、")
        colStrReservedWithNumWord.Add(",")
        colStrReservedWithNumWord.Add("，")
        colStrReservedWithNumWord.Add("・")
        colStrReservedWithNumWord = colStrReservedWithNumWord.OrderByDescending(
                                Function(item As String) item.Length).ToList()
        strSep = ""
        For Each strReservedWithNumWord As String In colStrReservedWithNumWord
            If strSep <> "" Then strSep = strSep & "|"
            strSep = strSep & strReservedWithNumWord
        Next

        ' A number or a parenthesised number, optionally followed by more numbers joined by the
        ' connectors above, e.g. "图1、2" (4 characters) becomes 4 full-width spaces, and "式(1)或(2)"
        ' is blanked as a whole.
        strPattern = strPattern & "([\(（]\d+[\)）]|\d+)((" & strSep & ")([\(（]\d+[\)）]|\d+))*"
        strMatchText = Regex.Replace("" & strMatchText, strPattern, AddressOf GetWideSpaceByMatchLength)

        ' Ratios such as "1对2" are blanked as three full-width spaces.
        strPattern = "\d+" & "对" & "\d+"
        strMatchText = Regex.Replace("" & strMatchText, strPattern, AddressOf GetWideSpaceByMatchLength)

        colStrReservedNumWord.Clear()

        colStrReservedNumWord.Add("特开")
        colStrReservedNumWord.Add("实开")
        colStrReservedNumWord.Add("特愿")
        colStrReservedNumWord.Add("实愿")
        colStrReservedNumWord.Add("特表")
        colStrReservedNumWord.Add("实表")
        colStrReservedNumWord.Add("特公")
        colStrReservedNumWord.Add("实公")
        colStrReservedNumWord.Add("再表")

        colStrReservedNumWord = colStrReservedNumWord.OrderByDescending(
            Function(item As String) item.Length).ToList()

        strPattern = ""
        For Each strPrefixWord As String In colStrReservedNumWord
            If strPattern <> "" Then strPattern = strPattern & "|"
            strPattern = strPattern & strPrefixWord
        Next

        ' Publication numbers with an optional era character and digits or hyphens, e.g.
        ' "特开平11-123456" (12 characters) becomes 12 full-width spaces.
        strPattern = "(" & strPattern & ")(昭|平)?[\d\-－]+"
        strMatchText = Regex.Replace("" & strMatchText, strPattern, AddressOf GetWideSpaceByMatchLength)

        strPattern = "(Copyright)[\d\s\w]*(reserved\.)"
        strMatchText = Regex.Replace("" & strMatchText, strPattern, AddressOf GetWideSpaceByMatchLength)

        'AddDocNumFigNo用のパターンに「図」のみあった場合に罫線が消えてしまう不具合対応用ダミー
        strMatchText = Replace(strMatchText, "＃＆＠＆＄＃", "", 1, -1, CompareMethod.Binary)

        ' The marker from the first pass is gone by here, so figure references protected by it
        ' come back unchanged.
        ReplaceReservedNumWordToWideSpace = strMatchText

    End Function

    ''' <summary>
    ''' Match evaluator shared by the passes above: returns as many full-width spaces as the match
    ''' has characters.
    ''' </summary>
    Public Shared Function GetWideSpaceByMatchLength(m As Match) As String
        Return clsUtil_CW.RepeatString("　", m.Length)
    End Function


    ''' <summary>
    ''' With two or more entries the list counts as having images without any check. A single entry
    ''' counts only if it is a figure with text, or if its temp file exists.
    ''' </summary>
    Public Shared Function ExistDocImageInList(ByVal lst As List(Of DocDataImage)) As Boolean
        Select Case lst.Count
            Case 0
                Return False
            Case 1
                Dim img As ImageInfo = lst(0).Image
                If img IsNot Nothing Then
                    If img.ImageType = clsPatStory_Common_CW_BL.IMAGE_TYPE.Figure _
                            AndAlso img.Text <> "" Then
                        Return True
                    End If
                    If img.TempFile IsNot Nothing AndAlso img.TempFile.ExistTempFile() Then
                        Return True
                    Else
                        'テンポラリファイルが存在しないファイルの場合
                        Return False
                    End If
                End If
                Return False
            Case Else
                Return True
        End Select
    End Function

    ''' <summary>
    ''' Lets the user save the document image under a chosen name and format, then optionally opens
    ''' the saved file in Paint.
    ''' </summary>
    Public Shared Sub SaveImageFile(ByVal docImg As DocDataImage, _
                                    Optional blnExecPaint As Boolean = True)
        Dim img As ImageInfo
        Dim tf As clsUtil_CW.TempFile
        Dim orgBmp As Bitmap
        Dim strFileName As String
        Dim imfFormat As ImageFormat
        Dim strExt As String

        ' Exits quietly for a missing document or one without an image, before any dialog is
        ' shown.
        If docImg Is Nothing OrElse Not docImg.ExistImage Then Exit Sub
        img = docImg.Image
        tf = img.TempFile

        '保存先決定
        Using dlg As New SaveFileDialog
            ' Default name is the image-type name followed by the image number; filter index 1
            ' preselects GIF.
            dlg.FileName = clsPatStory_Common_CW_BL.GetImageName(img.ImageType, False) & docImg.ImageNo
            dlg.Filter = "GIF文件(*.gif)|*.gif|PNG文件(*.png)|*.png|JPEG文件(*.jpg)|*.jpg;*.jpeg|位图文件(*.bmp)|*.bmp"
            dlg.FilterIndex = 1
            If dlg.ShowDialog() = DialogResult.Cancel Then Exit Sub
            strFileName = dlg.FileName
        End Using
        '画像保存
        strExt = LCase(IO.Path.GetExtension(strFileName))
        ' The format follows the chosen extension; any other extension, including none, is saved
        ' as BMP.
        If strExt = ".gif" Then
            imfFormat = ImageFormat.Gif
        ElseIf strExt = ".png" Then
            imfFormat = ImageFormat.Png
        ElseIf strExt = ".jpg" OrElse strExt = ".jpeg" Then
            imfFormat = ImageFormat.Jpeg
        Else
            imfFormat = ImageFormat.Bmp
        End If
        ' The image is loaded from the temp file and written in the new format; Finally disposes
        ' the bitmap so the temp file is released even if Save throws.
        orgBmp = New Bitmap(tf.FileName)
        Try
            orgBmp.Save(strFileName, imfFormat)
        Finally
            orgBmp.Dispose()
        End Try

        'ペイントで開く処理
        If blnExecPaint Then
            Dim psi As New ProcessStartInfo("MsPaint.exe")
            psi.WindowStyle = ProcessWindowStyle.Normal
            ' The path is quoted so that names containing spaces reach Paint as one argument.
            psi.Arguments = """" & strFileName & """"
            Process.Start(psi)
        End If

    End Sub

    ''' <summary>
    ''' 画像番号の数値部(先頭部)を取得します
    ''' </summary>
    ''' <param name="strNo">画像番号</param>
    ''' <param name="strSuffix">番号の変換(整数化)が可能なときは数値部以降の文字列、
    '''  その他(変換が可能な数値部が先頭に存在しない場合)は、strNoの内容が
    '''  返されます。</param>
    ''' <returns>変換後の整数</returns>
    ''' <remarks></remarks>
    Public Shared Function GetNumPartOfImageNo(strNo As String, _
            Optional ByRef strSuffix As String = "") As Integer
        ' Examples: "12a" returns 12 with suffix "a"; "abc" returns 0 with suffix "abc"; a digit
        ' run too large for Integer returns 0 with the whole input as suffix.
        Dim intRetNo As Integer = 0
        Dim strNum As String
        Dim m As Match

        m = Regex.Match("" & strNo, "^\d+")
        If m.Success Then
            strNum = m.Value
            If Integer.TryParse(strNum, intRetNo) Then
                '変換できた場合
                strSuffix = Mid(strNo, m.Length + 1)
            Else
                '変換できない場合
                intRetNo = 0
                strSuffix = strNo
            End If
        Else
            strSuffix = strNo
        End If

        GetNumPartOfImageNo = intRetNo
    End Function

    '入力値の置換対象文字列の一覧、戻り=(置換前文字列,置換後文字列)
    Public Shared Function GetReplTargetList(ByVal strText As String, _
            ByVal strOrg As String, ByVal strRep As String) As List(Of KeyValuePair(Of String, String))

        ' When strOrg contains "】" followed by a character, each occurrence in strText that has
        ' any whitespace after that "】" is paired with strRep, with the same whitespace put after
        ' every "】" in strRep. Example: strOrg "【A】B" found as "【A】 B" gives ("【A】 B", strRep with
        ' "】 "). No occurrence gives an empty list.
        GetReplTargetList = New List(Of KeyValuePair(Of String, String))
        Dim m As Match = Regex.Match("" & strOrg, "】.")
        Dim intPos As Integer
        Dim mc As MatchCollection
        Dim strPattern As String
        Dim com As Match
        Dim strReplOrg As String
        Dim strReplRep As String

        If m.Success Then
            ' m.Index is the zero-based index of "】", so intPos counts characters up to and
            ' including it; only the first "】" that has a character after it splits the pattern.
            intPos = m.Index + 1
            strPattern = Regex.Escape("" & Left(strOrg, intPos)) & _
                    "(\s*)" & _
                    Regex.Escape("" & Mid(strOrg, intPos + 1))
            mc = Regex.Matches("" & strText, strPattern)
            For Each com In mc
                strReplOrg = com.Value
                strReplRep = Replace(strRep, "】", "】" & com.Groups(1).Value, _
                        1, -1, vbBinaryCompare)
                GetReplTargetList.Add(New KeyValuePair(Of String, String)(strReplOrg, strReplRep))
            Next
        Else
            ' Without a "】" followed by text the pair is returned unchanged, even if strText does
            ' not contain it.
            GetReplTargetList.Add(New KeyValuePair(Of String, String)(strOrg, strRep))
        End If

    End Function

    ''' <summary>
    ''' Records warnings in dtc for a document title; with no DataCheck nothing is checked.
    ''' </summary>
    Public Shared Sub AvailableDocTitle(ByVal strDocID As String, _
            ByVal strDocTitle As String, ByVal dtc As DataCheck)

        Dim drKeyword As DataRow
        Dim strTokkyo As String

        If dtc Is Nothing Then Exit Sub

        ' A title that does not start, after optional whitespace, with 【文件名】 gets a NotMatch
        ' warning and no further check.
        If Not Regex.IsMatch("" & strDocTitle, "^\s*【文件名】") Then
            dtc.AddWarn(strDocID, "TITLE", "【文件名】", DataCheckWarn.CHECK_TYPE.Warn, _
                    DataCheckWarn.MEDIUM_TYPE.Low, DataCheckWarn.WARN_TYPE.NotMatch, _
                    clsUtil_CW.GetStringFormat("项""{0}""尚未描述。", "【文件名】"), Nothing, Nothing, False)
            Exit Sub
        End If

        ' Takes the first keyword whose bracketed form starts the title; VB Like is used, so
        ' wildcard characters inside a keyword act as wildcards.
        drKeyword = (From dr As DataRow In m_dtDocKeyword.Rows _
                        Where strDocTitle Like "【" & dr("KEYWORD") & "】*").FirstOrDefault()

        If Not drKeyword Is Nothing Then
            '特許・実用でどちらとも使えるならスルー
            strTokkyo = "" & drKeyword("IS_TOKKYO")
            ' An empty IS_TOKKYO means the keyword is usable for both types; otherwise a warning
            ' is added with the flag converted to Boolean.
            If strTokkyo <> "" Then
                dtc.AddWarn(strDocID, "TITLE", "【文件名】", DataCheckWarn.CHECK_TYPE.Warn, _
                        DataCheckWarn.MEDIUM_TYPE.Low, DataCheckWarn.WARN_TYPE.IllegalNotice, _
                        clsUtil_CW.GetStringFormat("专利/实用新型中混合有固有语句。 " & vbCrLf & """{0}""", strDocTitle), _
                        strDocTitle, Nothing, clsUtil_CW.ConvStrToBln(strTokkyo))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Merges two types: equal types stay, None gives way to the other, and two different non-None
    ''' types give Mixed, e.g. TokkyoOnly with JitsuyoOnly gives Mixed.
    ''' </summary>
    Public Shared Function MargeTokuJitsuType(ByVal typ1 As TOKU_JITSU_TYPE, _
                    ByVal typ2 As TOKU_JITSU_TYPE) As TOKU_JITSU_TYPE
        If typ1 = typ2 Then
            Return typ1
        ElseIf typ1 = TOKU_JITSU_TYPE.None Then
            Return typ2
        ElseIf typ2 = TOKU_JITSU_TYPE.None Then
            Return typ1
        Else
            Return TOKU_JITSU_TYPE.Mixed
        End If
    End Function

    ''' <summary>
    ''' None counts as the Tokkyo type here, so a text with no keywords of either kind is treated
    ''' like TokkyoOnly.
    ''' </summary>
    Public Shared Function IsTokkyoType(ByVal typ As TOKU_JITSU_TYPE) As Boolean
        Select Case typ
            Case TOKU_JITSU_TYPE.None, TOKU_JITSU_TYPE.TokkyoOnly
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Checks both keyword kinds separately and maps the pair of results: both give Mixed, one
    ''' gives that Only type, neither leaves None.
    ''' </summary>
    Public Shared Function CheckTokuJitsuKeyWord(ByVal strDocID As String, ByVal strText As String) As TOKU_JITSU_TYPE
        Dim existJitsuyoKey As Boolean
        Dim existTokkyoKey As Boolean
        Dim retType As TOKU_JITSU_TYPE = TOKU_JITSU_TYPE.None

        existTokkyoKey = ExistTokujitsuKeyWord(strDocID, strText, True)
        existJitsuyoKey = ExistTokujitsuKeyWord(strDocID, strText, False)

        If existTokkyoKey Then
            If existJitsuyoKey Then
                retType = TOKU_JITSU_TYPE.Mixed
            Else
                retType = TOKU_JITSU_TYPE.TokkyoOnly
            End If
        Else
            If existJitsuyoKey Then
                retType = TOKU_JITSU_TYPE.JitsuyoOnly
            End If
        End If

        Return retType

    End Function

    ''' <summary>
    ''' Four passes run in order: remove paragraphs holding only breaks, &amp;nbsp; or whitespace;
    ''' drop breaks right after an opening p; drop breaks before a closing p; then trim trailing
    ''' blanks. Example: "&lt;p&gt;&lt;br&gt;text&lt;br&gt;&lt;br&gt;&lt;/p&gt;" becomes
    ''' "&lt;p&gt;text&lt;/p&gt;".
    ''' </summary>
    Public Shared Function RemoveEmptyParagraph(ByVal strBody As String, _
                Optional ByVal blnKeepOnePTag As Boolean = True)
        ' (2006.10.17)対応として追加－段落内改行が連続してタグと数字が一致しない
        Dim strRet As String = strBody

        '空白段落の除去
        strRet = Regex.Replace("" & strRet, _
                "<p(\s+[^>]*)?>(<br(\s+[^>]*)?/?>|&nbsp;|\s)*</p(\s+[^>]*)?>", _
                "", RegexOptions.IgnoreCase)

        '連続改行を1つに
        strRet = Regex.Replace("" & strRet, _
                    "<p(\s+[^>]*)?>((&nbsp;|\s)*<br(\s+[^>]*)?/?>)+", _
                    "<p>", RegexOptions.IgnoreCase)

        '途中または末尾に連続した改行は1つに
        strRet = Regex.Replace("" & strRet, _
            "(<br(\s+[^>]*)?/?>(&nbsp;|\s)*)+</p(\s+[^>]*)?>", _
            "</p>", RegexOptions.IgnoreCase)

        '最終的な残りの空白文字を除去
        strRet = Regex.Replace("" & strRet, _
                "(&nbsp;|\s)+</p(\s+[^>]*)?>", _
                "</p>", RegexOptions.IgnoreCase)

        '空段落の除去した結果、上記改行が先頭など空段落の初めにあった場合
        If clsUtil_CW.TrimMultiLine(strRet) = "" Then
            ' Body left blank: keep a single empty paragraph, or return an empty string when
            ' blnKeepOnePTag is False.
            If blnKeepOnePTag Then
                Return "<p>&nbsp;</p>"
            Else
                Return ""
            End If
        Else
            Return strRet
        End If


    End Function

    ''' <summary>
    ''' Removes opening and closing span tags in any case and keeps their content.
    ''' </summary>
    Public Shared Function RemoveSpanTag(ByVal strHtml As String) As String
        RemoveSpanTag = Regex.Replace("" & strHtml, _
            "</?span(\s+[^>]*)?>", "", RegexOptions.IgnoreCase)
    End Function

    ''' <summary>
    ''' Drops "图" from the numbers, parses them with line feed and full-width space as separators,
    ''' keeps only purely numeric signs without letters, sorts them by numeric key and returns sign
    ''' type plus number.
    ''' </summary>
    Public Shared Function GetFigNos(ByVal strNos As String) As List(Of String)
        Dim lstRet As New List(Of String)
        Dim objList As ListSignData
        strNos = Replace(strNos, "图", "")
        objList = New ListSignData(strNos & "　Dummy", vbLf, "　", True)
        '出力の印象部順序変換
        Return Linq.Enumerable.Select(Linq.Enumerable.OrderBy(From sign As SignData _
                    In objList.List _
                    Where sign.NumSortKey.Kind = clsPatStory_Common_CW_BL.SignNumSortKey.KindNum.Number _
                    And Not sign.NumSortKey.ExistAlfa, _
                    Function(obj As SignData) obj.NumSortKey), _
                    Function(o As SignData) o.SignType & o.NumSortKey.Number).ToList()

    End Function

    ''' <summary>
    ''' Drops ▼, ▲ and all whitespace so names can be compared regardless of these marks and
    ''' spacing.
    ''' </summary>
    Public Shared Function GetNameForSearch(ByVal strName As String) As String

        GetNameForSearch = strName
        Return (Regex.Replace("" & strName, "[▼▲\s]", ""))

    End Function

    ''' <summary>
    ''' 文書名/項目名の場合分けテーブル抽出
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared Sub GetDocItemNameHash()

        ' Builds the Tokkyo tables first and the Jitsuyo tables second, and only then clears the
        ' empty flag, so the flag is not cleared while either pair is still being built.
        GetDocItemNameHashSub(True, m_htDocName_T, m_htItemName_T)
        GetDocItemNameHashSub(False, m_htDocName_J, m_htItemName_J)
        m_blnEmptyDocItemNameHash = False

    End Sub

    ''' <summary>
    ''' Replaces both hashtables passed ByRef with new ones, so the caller's fields hold only the
    ''' rows chosen for this type.
    ''' </summary>
    Private Shared Sub GetDocItemNameHashSub(ByVal blnIsTokkyo As Boolean, _
            ByRef htDocName As Hashtable, ByRef htItemName As Hashtable)

        Dim drList As DataRow()
        Dim strDocID As String
        Dim strNumKey As String
        Dim drItemKeys As DataRow()
        Dim ctr As Integer
        Dim strItemID As String
        Dim strItemKey As String

        htDocName = New Hashtable
        htItemName = New Hashtable

        '文書名検索
        drList = m_dtDocName.Select("IS_TOKKYO " & _
                clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(blnIsTokkyo), False))
        ' For a duplicated ID the first non-empty name is kept; later rows only fill an ID whose
        ' name is still empty.
        For ctr = 0 To drList.Length - 1
            strDocID = "" & drList(ctr)("ID")
            If "" & htDocName(strDocID) = "" Then
                htDocName(strDocID) = "" & drList(ctr)("NAME")
            End If
        Next ctr

        '項目名検索
        drList = m_dtDocKeyword.Select("IS_DOC_TITLE " & _
                 clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(True), False))
        ' Builds an ID exclusion list from all document-title keywords so that document names are
        ' not also loaded as item names.
        strNumKey = " NOT IN ("
        For ctr = 0 To drList.Length - 1
            If ctr > 0 Then strNumKey = strNumKey & ","
            strNumKey = strNumKey & clsUtil_CW.ConvSQLChar("" & drList(ctr)("ID"))
        Next ctr
        strNumKey = strNumKey & ")"

        ' Item rows must have an empty or matching IS_TOKKYO, an empty or False IS_PCT, and a
        ' False IS_REGACY.
        drItemKeys = m_dtDocKeyword.Select("(IS_TOKKYO = ''  OR IS_TOKKYO " & _
                clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(blnIsTokkyo), False) & _
                ") AND (IS_PCT = ''  OR IS_PCT " & _
                clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False) & _
                ") AND IS_REGACY " & _
                clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False) & _
                " AND ID " & strNumKey)

        For ctr = 0 To drItemKeys.Length - 1
            strItemID = "" & drItemKeys(ctr)("ID")
            strItemKey = "" & drItemKeys(ctr)("KEYWORD")
            If strItemKey = "" Then Continue For
            ' "{0}" is removed; a keyword that continues after "】" is wrapped in 「」, e.g.
            ' "【A】B{0}" becomes "「【A】B」", while "【权利要求{0}】" becomes "【权利要求】" unwrapped.
            strItemKey = Replace(strItemKey, "{0}", "")
            If Regex.IsMatch("" & strItemKey, _
                    "】[\s\S]+$") Then
                strItemKey = "「" & strItemKey & "」"
            End If
            ' A later row with the same ID overwrites the earlier item name.
            htItemName(strItemID) = strItemKey

        Next ctr


    End Sub


End Class
